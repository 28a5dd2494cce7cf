Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Folders of one test run. The library keeps the program's paths for the whole process once it has
''' read them, so every registry that a test makes holds the same ones.
''' </summary>
Friend Module TestFolders
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "classlibrary1-tests-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly ProgramFolder As String = Path.Combine(Root, "program") & Path.DirectorySeparatorChar
    Public ReadOnly ClientFolder As String = Path.Combine(Root, "client") & Path.DirectorySeparatorChar

    ''' <summary>
    ''' Points the registry stand-in at a new folder of its own, holding the program's paths under
    ''' HKEY_LOCAL_MACHINE, and gives that folder. The program folder holds small help files, and
    ''' help goes to the viewer stand-in.
    ''' </summary>
    Public Function NewRegistry() As String
        Dim folder As String = Path.Combine(Root, "registry-" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("REGISTRY_STUB_DIR", folder)
        Directory.CreateDirectory(ProgramFolder)
        File.WriteAllLines(ProgramFolder & "AmosReference.ContextID", {"3460,c1-about-box", "3461,c1-about-copyrights", "3462,c1-about-ok", "3470,aux-page", "7,page,with,commas"})
        File.WriteAllText(ProgramFolder & "AmosReference.chm", "")
        File.WriteAllLines(ProgramFolder & "AuxiliaryReference.hhp", {"[OPTIONS]", "aux-options.htm", "[FILES]", "Pages\Aux-Page.htm", "notes.txt", "[ALIAS]", "later-page.htm"})
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestFolders).Assembly.Location), "../../../../stubs/help-viewer")))
        Dim reg As New CRegSettings()
        reg.SetHKey(CRegSettings.RegSettingsHKey.LocalMachine)
        reg.SaveSetting_Renamed("Locale Manager", "Path", ProgramFolder)
        reg.SaveSetting_Renamed("Locale Manager", "ClientPath", ClientFolder)
        Return folder
    End Function
End Module
