Imports System.IO

''' <summary>
''' Each test starts from a new registry made by the constructor, which xUnit runs for every test.
''' </summary>
Public Class RegistryTests
    Private ReadOnly reg As New CRegSettings()

    Public Sub New()
        NewRegistry()
    End Sub

    <Fact>
    Public Sub ValuesComeBackAsTheyWereSaved()
        ' Save calls return True on success; a missing value or a missing section gives the
        ' default passed in.
        Assert.True(reg.SaveSetting_Renamed("Options", "Name", "Sample"))
        Assert.Equal("Sample", reg.GetSetting_Renamed("Options", "Name"))
        Assert.Equal("none", reg.GetSetting_Renamed("Options", "Missing", "none"))
        Assert.Equal("none", reg.GetSetting_Renamed("NoSection", "Name", "none"))

        Assert.True(reg.SaveSettingB("Options", "Flag", True))
        Assert.True(reg.GetSettingB("Options", "Flag"))
        reg.SaveSettingB("Options", "Flag", False)
        Assert.False(reg.GetSettingB("Options", "Flag", True))

        ' GetSettingD reads "1,5" as 1.5, taking the comma as decimal separator; a number saved by
        ' SaveSettingD comes back through GetSettingI.
        reg.SaveSetting_Renamed("Options", "Comma", "1,5")
        Assert.Equal(1.5, reg.GetSettingD("Options", "Comma"))
        reg.SaveSettingD("Options", "Count", 42)
        Assert.Equal(42, reg.GetSettingI("Options", "Count"))

        ' Binary and DWORD values read back as strings: bytes x, y, 0 give "xy" without the zero,
        ' and the DWORD's bytes come low byte first, 0x61 then 0x62, followed by one Chr(0).
        Assert.True(reg.SaveBinary("Options", "Bytes", New Byte() {AscW("x"c), AscW("y"c), 0}))
        Assert.Equal("xy", reg.GetSetting_Renamed("Options", "Bytes"))
        Assert.True(reg.SaveDword("Options", "Word", &H6261))
        Assert.Equal("ab" & Chr(0), reg.GetSetting_Renamed("Options", "Word"))

        ' A value named * is kept apart and does not overwrite Name.
        reg.SaveSetting_Renamed("Options", "*", "default")
        Assert.Equal("default", reg.GetSetting_Renamed("Options", "*"))
        Assert.Equal("Sample", reg.GetSetting_Renamed("Options", "Name"))
    End Sub

    <Fact>
    Public Sub EnumerationRunsToTheEndCode()
        ' Values come in name order, a before b, whatever order they were saved in; an index past
        ' the last gives the end code, a missing section the error code, and subsections are
        ' listed by EnumerateKeys only.
        reg.SaveSetting_Renamed("List", "b", "2")
        reg.SaveSetting_Renamed("List", "a", "1")
        reg.SaveSetting_Renamed("List\Inner", "c", "3")
        Assert.Equal("a", reg.EnumerateValues("List", 0, "END", "ERR"))
        Assert.Equal("b", reg.EnumerateValues("List", 1, "END", "ERR"))
        Assert.Equal("END", reg.EnumerateValues("List", 2, "END", "ERR"))
        Assert.Equal("Inner", reg.EnumerateKeys("List", 0, "END", "ERR"))
        Assert.Equal("END", reg.EnumerateKeys("List", 1, "END", "ERR"))
        Assert.Equal("ERR", reg.EnumerateValues("Missing", 0, "END", "ERR"))
    End Sub

    <Fact>
    Public Sub DeletingRemovesAValueThenASection()
        reg.SaveSetting_Renamed("Gone", "a", "1")
        reg.SaveSetting_Renamed("Gone", "b", "2")
        ' Deleting a value already gone returns False, and reading it gives an empty string.
        Assert.True(reg.DeleteSetting_Renamed("Gone", "a"))
        Assert.Equal("", reg.GetSetting_Renamed("Gone", "a"))
        Assert.Equal("2", reg.GetSetting_Renamed("Gone", "b"))
        Assert.False(reg.DeleteSetting_Renamed("Gone", "a"))

        reg.SaveSetting_Renamed("Gone\Inner", "c", "3")
        ' A section is deleted only when no subsection is left, and its values go with it.
        Assert.False(reg.DeleteSetting_Renamed("Gone"))
        reg.DeleteSetting_Renamed("Gone\Inner")
        Assert.True(reg.DeleteSetting_Renamed("Gone"))
        Assert.Equal("", reg.GetSetting_Renamed("Gone", "b"))
    End Sub

    <Fact>
    Public Sub LocalMachineIsKeptApartFromCurrentUser()
        reg.SaveSetting_Renamed("Hive", "Where", "user")
        Dim machine As New CRegSettings()
        ' SetHKey moves this object to the machine hive, so the two objects keep separate values
        ' under one section name.
        machine.SetHKey(CRegSettings.RegSettingsHKey.LocalMachine)
        Assert.Equal("", machine.GetSetting_Renamed("Hive", "Where"))
        machine.SaveSetting_Renamed("Hive", "Where", "machine")
        Assert.Equal("user", reg.GetSetting_Renamed("Hive", "Where"))
        Assert.Equal("machine", machine.GetSetting_Renamed("Hive", "Where"))
    End Sub

    <Fact>
    Public Sub FontSettingsComeBackToTheControl()
        Dim dialog As New FontDialog()
        dialog.Font = New Font(FontFamily.GenericSerif, 14, FontStyle.Bold Or FontStyle.Underline)
        dialog.Color = Color.Red
        ' Name, size, style and color are saved under Fonts and applied to the Label by
        ' GetFontSettingsFromRegistry.
        Lib_FontDialog.SaveFontSettings(dialog, "Fonts", reg)

        Dim c As New Label()
        Lib_FontDialog.GetFontSettingsFromRegistry(c, "Fonts", reg)
        Assert.Equal(dialog.Font.Name, c.Font.Name)
        Assert.Equal(14.0F, c.Font.SizeInPoints)
        Assert.True(c.Font.Bold)
        Assert.True(c.Font.Underline)
        Assert.False(c.Font.Italic)
        Assert.Equal(Color.Red.ToArgb, c.ForeColor.ToArgb)
    End Sub
End Class

''' <summary>
''' GetPaths reads its folders from the registry set up in the constructor.
''' </summary>
Public Class PathTests
    Public Sub New()
        NewRegistry()
    End Sub

    <Fact>
    Public Sub FoldersComeFromTheLocaleManagerKey()
        Assert.Equal(ProgramFolder, GetPaths.ProgramPath())
        Assert.Equal(ProgramFolder, GetPaths.GetHelpPath())
        Assert.Equal(ClientFolder, GetPaths.GetClientPath())
        Assert.Equal(ClientFolder & "Examples\", GetPaths.ExamplesPath())
        Assert.Equal(ClientFolder & "Templates\", GetPaths.TemplateDirectory())
        ' TemplateDirectory and PluginsPath create their folders; PluginsPath is called here only
        ' for that.
        Assert.True(Directory.Exists(ClientFolder & "Templates"))
        GetPaths.PluginsPath()
        Assert.True(Directory.Exists(ClientFolder & "Plugins"))
        Assert.True(Directory.Exists(GetPaths.GetAmosTempPath()))
    End Sub
End Class

Public Class NativeHelperTests
    <Fact>
    Public Sub HashIsStableForOneTextAndDiffersForAnother()
        ' MD5 of "jf60.1428575.263157some text", its four Integers from the last to the first.
        Dim first As String = Lib_Digress.HashOfString("some text")
        Assert.Equal("DA0A21518E95E6983ECE0FC2E03A82D8", first)
        ' The same text hashes the same on a second call, and other text differs.
        Assert.Equal(first, Lib_Digress.HashOfString("some text"))
        Assert.NotEqual(first, Lib_Digress.HashOfString("other text"))
    End Sub

    <Fact>
    Public Sub StringsAreClassified()
        ' Codes seen here: 1 positive whole number, 2 zero, 3 negative, 4 a fraction or a number
        ' beyond Integer's range (3000000000 > 2147483647), 26 the empty string.
        Assert.Equal(1, Conversions.classify_string("12", 1))
        Assert.Equal(2, Conversions.classify_string("0", 1))
        Assert.Equal(3, Conversions.classify_string("-3", 1))
        Assert.Equal(4, Conversions.classify_string("2.5", 1))
        Assert.Equal(4, Conversions.classify_string("3000000000", 1))
        Assert.Equal(26, Conversions.classify_string("", 1))
        Assert.True(Conversions.IsDouble("2.5"))
        Assert.False(Conversions.IsDouble("abc"))
    End Sub

    <Fact>
    Public Sub ComputerNameIsTheHostName()
        Dim host As String = Net.Dns.GetHostName()
        ' Compared with the first 15 characters, the length limit of a NetBIOS computer name.
        Assert.Equal(Left(host, 15), Lib_ComputerName.ComputerName())
    End Sub

    <Fact>
    Public Sub GuidsAreWellFormedAndNew()
        Dim a As String = lib_GetGuid.GetGUIDWithHyphensAndBraces()
        Dim b As String = lib_GetGuid.GetGUIDWithHyphensAndBraces()
        ' Uppercase hex in 8-4-4-4-12 groups inside braces; two calls give different values.
        Assert.Matches("^\{[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}\}$", a)
        Assert.Matches("^\{[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}\}$", b)
        Assert.NotEqual(a, b)
    End Sub
End Class
