' Resolves the folders the application reads from and writes to. The install path and the client
' path come from two values under a LocalMachine registry section, and the other paths are fixed
' subfolders of one of them. Both registry results are cached in shared fields and the temporary
' path in a static local, so a lookup repeats only while its cached value is empty. Several
' getters pass their folder to MakeDirectory before returning it.
Option Compare Text
Option Strict On

Imports ClassLibrary1.rr
Imports System.Diagnostics.Process
Imports System.IO.Path

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class GetPaths

    ''' <summary>
    ''' An empty value means not yet loaded; each is filled on the first call of its getter.
    ''' </summary>
    Private Shared localPgmPath, localClientPath As String

    Const RegAppName As String = "Amos Graphics"
    Const RegSection As String = "Locale Manager"


    Public Shared Function ProgramPath() As String
        Dim settings As New CRegSettings()

        ' A settings object is created on every call but is only used when the cache is still
        ' empty.
        If localPgmPath = "" Then
            settings.SetHKey(CRegSettings.RegSettingsHKey.LocalMachine)

            localPgmPath = append_separator(settings.GetSetting_Renamed(RegSection, "Path", ""))
        End If

        Return localPgmPath
    End Function


    Public Shared Function GetClientPath() As String
        Dim settings As New CRegSettings()

        If localClientPath = "" Then
            settings.SetHKey(CRegSettings.RegSettingsHKey.LocalMachine)

            localClientPath = append_separator(settings.GetSetting_Renamed(RegSection, "ClientPath", ""))
        End If

        Return localClientPath
    End Function


    Public Shared Function ExamplesPath() As String
        Return GetClientPath() & "Examples\"
    End Function


    Public Shared ReadOnly Property instanceID() As String
        Get
            ' Produces "process" followed by the current process id, for example "process4312",
            ' and disposes the Process object once the id has been read.
            Dim p As System.Diagnostics.Process = GetCurrentProcess
            Dim s As String = "process" & CStr(p.Id)
            p.Dispose()
            Return s
        End Get
    End Property

    Public Shared Function TemplateDirectory() As String
        Dim s As String = GetClientPath() & "Templates\"

        MakeDirectory(s)
        Return s
    End Function

    Public Shared Function LogDirectory() As String
        Return su.GetAppDataPath
    End Function

    Public Shared Function PluginsPath() As String
        Const PluginsBuiltExternally As Boolean = False
        Dim s As String

        ' The constant is False and And does not short-circuit, so OnDevelopmentMachine still runs
        ' but the client Plugins folder is always chosen.
        If PluginsBuiltExternally And OnDevelopmentMachine() Then
            s = "c:\a\plugins\pluginsbin\"
        Else
            s = GetClientPath() & "Plugins\"
        End If

        MakeDirectory(s)

        Return s
    End Function

    Public Shared Function StandardPluginsPath() As String
        Const PluginsBuiltExternally As Boolean = False
        Dim s As String

        If PluginsBuiltExternally And OnDevelopmentMachine() Then
            s = "c:\a\plugins\standardpluginsbin\"
        Else
            s = GetClientPath() & "StandardPlugins\"
        End If

        MakeDirectory(s)

        Return s
    End Function

    Public Shared Function DatabasePath() As String
        Return GetClientPath()
    End Function

    Public Shared Function GetHelpPath() As String
        Return ProgramPath()
    End Function

    Public Shared Function GetTerminologyFile() As String
        ' Development machines use a fixed file, and everywhere else the file sits in the program
        ' folder.
        If OnDevelopmentMachine() Then
            Return "C:\a\AmosDistrib\terminology\terminology.xml"
        Else
            Return ProgramPath() & "terminology.xml"
        End If
    End Function

    Public Shared Function GetPopupsPath() As String
        Return ProgramPath() & "Popups\"
    End Function

    Public Shared Function GetLocalesPath() As String
        Return ProgramPath() & "Locales\"
    End Function

    Public Shared Function GetAmosTempPath() As String
        Static s As String = ""

        If s = "" Then
            ' Names a folder AmosTemp under the system temp path; the trailing backslash is added
            ' only after MakeDirectory, and the Static local keeps the result for later calls.
            s = append_separator(System.IO.Path.GetTempPath()) & "AmosTemp"
            MakeDirectory(s)
            s &= "\"
        End If

        Return s
    End Function

End Class
End Namespace
