Imports System.IO
Imports System.Reflection

''' <summary>
''' Each test asks for help through the library and reads what the help viewer was asked to open
''' from the file named in HELP_VIEWER_LOG. That file grows within one test, so later checks read
''' its last line.
''' </summary>
Public Class HelpTests
    ''' <summary>
    ''' A new file name per instance keeps one test's requests out of another's.
    ''' </summary>
    Private ReadOnly viewerLog As String = Path.Combine(Root, "viewer-" & Guid.NewGuid.ToString("N") & ".log")
    Private ReadOnly mainHelp As String = ProgramFolder & "AmosReference.chm"

    Public Sub New()
        NewRegistry()
        Environment.SetEnvironmentVariable("HELP_VIEWER_LOG", viewerLog)
    End Sub

    ''' <summary>
    ''' What the viewer stand-in was asked to show, once it has recorded count lines (it runs apart).
    ''' </summary>
    Private Function ViewerAsked(ByVal count As Integer) As String()
        ' Polls up to 200 times 50 ms apart, about 10 seconds, and returns what it read even if
        ' short, so the assertion then shows the lines it got.
        Dim lines As String() = {}
        For i As Integer = 1 To 200
            If File.Exists(viewerLog) Then lines = File.ReadAllLines(viewerLog)
            If lines.Length >= count Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Raises a control's event as Windows Forms does, through its protected On... method.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal onEvent As String, ByVal e As EventArgs)
        ' The method is found on Control but invoked on c, so an override in a derived form runs.
        GetType(Control).GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    <Fact>
    Public Sub F1AsksForThePageOfTheControlUnderThePointerOrOfTheForm()
        Using about As New formclass_frmAbout()
            about.Show()
            Application.DoEvents()
            Cursor.Position = about.cmdCopyrights.PointToScreen(New Point(60, 16))
            Raise(about, "OnKeyUp", New KeyEventArgs(Keys.F1))
            Assert.Equal({mainHelp & "::/c1-about-copyrights.htm"}, ViewerAsked(1))

            Cursor.Position = about.PointToScreen(New Point(5, 5))
            Raise(about, "OnKeyUp", New KeyEventArgs(Keys.F1))
            Assert.Equal(mainHelp & "::/c1-about-box.htm", ViewerAsked(2).Last)
        End Using
    End Sub

    <Fact>
    Public Sub HelpButtonClickAsksForThePageOfTheControl()
        ' The help button's click on a control comes with the left mouse button down.
        Dim mouseState As FieldInfo = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("MouseState", BindingFlags.Static Or BindingFlags.NonPublic)
        Using about As New formclass_frmAbout()
            about.Show()
            ' The handler reads the mouse state from Mono's X11 back end, where Left makes the
            ' request count as a help-button click; it is reset in Finally because every form
            ' shares it.
            mouseState.SetValue(Nothing, MouseButtons.Left)
            Try
                Raise(about.cmdOK, "OnHelpRequested", New HelpEventArgs(Point.Empty))
            Finally
                mouseState.SetValue(Nothing, MouseButtons.None)
            End Try
            Assert.Equal({mainHelp & "::/c1-about-ok.htm"}, ViewerAsked(1))
        End Using
    End Sub

    <Fact>
    Public Sub ShowCallsAskForTheirPageInTheHelpFileThatHoldsIt()
        ' A Tag starting with see- names the page after those letters; context ID 3470 maps to a
        ' page listed for the auxiliary help file, which is opened instead of the main one.
        Dim b As New Button With {.Name = "Thing", .Tag = "see-Other"}
        HelpHelper.ShowByControl(b, "p-")
        Assert.Equal(mainHelp & "::/p-Other.htm", ViewerAsked(1).Last)
        HelpHelper.ShowByContextID(b, "3470")
        Assert.Equal(ProgramFolder & "AuxiliaryReference.chm::/aux-page.htm", ViewerAsked(2).Last)
        HelpHelper.ShowByFileName(b, "later-page.htm")
        Assert.Equal(mainHelp & "::/later-page.htm", ViewerAsked(3).Last)
    End Sub

    <Fact>
    Public Sub TagsGiveThePageOfAControl()
        ' The form's help ID 3460 is the fallback for a control whose help ID is 0.
        Dim f As New Form With {.Tag = "/3460"}
        Dim b As New Button With {.Name = "Go", .Tag = "/0/3461/"}
        Dim t As New TextBox With {.Tag = "/0/5555/"}
        f.Controls.AddRange({b, t, New Panel(), New TabControl()})
        ' The help ID is the Tag's second part: 3461 gives its page whatever the third part holds,
        ' 0 falls back to the form's page, and an ID the context file lacks gives prefix plus
        ' control Name.
        Assert.Equal("c1-about-copyrights.htm", HelpHelper.GetHelpSubFile(b, "p-"))
        b.Tag = "/3462/999/"
        Assert.Equal("c1-about-ok.htm", HelpHelper.GetHelpSubFile(b, "p-"))
        b.Tag = "/0/0/"
        Assert.Equal("c1-about-box.htm", HelpHelper.GetHelpSubFile(b, "p-"))
        b.Tag = "/0/5555/"
        Assert.Equal("p-Go.htm", HelpHelper.GetHelpSubFile(b, "p-"))
        b.Tag = "see-Other"
        Assert.Equal("p-Other.htm", HelpHelper.GetHelpSubFile(b, "p-"))
        ' The text box has the unknown ID but no Name, and the panel and tab control have neither
        ' Tag nor Name, so each gives an empty string.
        For Each c As Control In f.Controls
            If Not c Is b Then Assert.Equal("", HelpHelper.GetHelpSubFile(c, "p-"))
        Next
        Dim n As New NumericUpDown With {.Name = "Count"}
        ' The inner edit part of a NumericUpDown takes the NumericUpDown's Name.
        Assert.Equal("p-Count.htm", HelpHelper.GetHelpSubFile(n.Controls(0), "p-"))
    End Sub

    <Fact>
    Public Sub PagesListedInTheProjectFileAreInTheAuxiliaryHelpFile()
        ' Pages are matched by exact name with case ignored; a page merely starting with aux-
        ' stays in the main file.
        Assert.Equal(ProgramFolder & "AuxiliaryReference.chm", HelpHelper.GetHelpFileName("aux-page.htm"))
        Assert.Equal(ProgramFolder & "AuxiliaryReference.chm", HelpHelper.GetHelpFileName("AUX-PAGE.htm"))
        Assert.Equal(mainHelp, HelpHelper.GetHelpFileName("aux-options.htm"))
        Assert.Equal(mainHelp, HelpHelper.GetHelpFileName("later-page.htm"))
        Assert.Equal(mainHelp, HelpHelper.GetHelpFileName("notes.htm"))
    End Sub

    <Fact>
    Public Sub ContextHelperReadsTheContextIDFileAndShowsItsPages()
        Dim h As New CContextHelper()
        ' Until GetContextIDs reads a file, no ID maps to a page.
        Assert.Null(h.HtmFileNameFromContextID("3461"))
        h.GetContextIDs("AmosReference")
        Assert.True(h.HaveHelpFile())
        Assert.Equal("c1-about-copyrights.htm", h.HtmFileNameFromContextID("3461"))
        ' A page name containing commas comes back whole.
        Assert.Equal("page,with,commas.htm", h.HtmFileNameFromContextID("7"))
        ' The ms-its form joins file and page with :: and a backslash; an unknown ID gives
        ' Nothing.
        Assert.Equal("ms-its:" & mainHelp & "::\c1-about-copyrights.htm", h.msitsNameFromContextID("3461"))
        Assert.Null(h.msitsNameFromContextID("9999"))

        h.SetParentWindow(0, New Form())
        h.ShowByContextID("3461")
        Assert.Equal(mainHelp & "::/c1-about-copyrights.htm", ViewerAsked(1).Last)
        ' An explicit help file is used as given, and ShowContents asks for the file with no page.
        h.ShowByFileName("x.htm", "/elsewhere/Other.chm")
        Assert.Equal("/elsewhere/Other.chm::/x.htm", ViewerAsked(2).Last)
        h.ShowContents()
        Assert.Equal(mainHelp, ViewerAsked(3).Last)

        h.GetContextIDs("AmosApps")
        Assert.False(h.HaveHelpFile())
    End Sub

    <Fact>
    Public Sub MonitorFollowsTheActiveFormAndItsControl()
        ' WaitFor pumps messages until the monitor shows the watched control's resource ID.
        Using about As New formclass_frmAbout(), monitor As New formclass_frmHelpMonitor()
            monitor.HelpMonitorControl = about.cmdCopyrights
            monitor.Show()
            about.Show()
            about.Activate()
            WaitFor(Function() monitor.ResourceID.Text = "3461")
            Assert.Equal("About Zenrara", monitor.FormCaption.Text)
            Assert.Equal("3460", monitor.FormHelpID.Text)
            ' List1 holds the text of each control on the active form, in the form's control
            ' order.
            Assert.Equal({"&Copyrights", "&OK", about.AboutLabel.Text}, monitor.List1.Items.Cast(Of String)())
            Assert.Equal("&Copyrights", monitor.ControlCaption.Text)

            monitor.HelpMonitorControl = about.cmdOK
            WaitFor(Function() monitor.ResourceID.Text = "3462")
            ' Watching cmdOK selects its row, index 1.
            Assert.Equal(1, monitor.List1.SelectedIndex)
            monitor.checkKeepOnTop.Checked = False
            monitor.checkKeepOnTop.Checked = True
        End Using
    End Sub

    ''' <summary>
    ''' Up to 100 rounds of 50 ms, about 5 seconds; it never fails itself, the assertion after it
    ''' does.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        For i As Integer = 1 To 100
            Application.DoEvents()
            If condition() Then Exit For
            Threading.Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>
    ''' These libc calls create and remove the marker file; &amp;O644 is octal, read-write for the
    ''' owner and read-only for others.
    ''' </summary>
    Private Declare Function creat Lib "libc.so.6" (ByVal path As String, ByVal mode As Integer) As Integer
    Private Declare Function close Lib "libc.so.6" (ByVal fd As Integer) As Integer
    Private Declare Function unlink Lib "libc.so.6" (ByVal path As String) As Integer

    <Fact>
    Public Sub LoggingWindowKeepsTheLast40LinesWhereTheMarkerExists()
        ' Without the marker file remarks are dropped and the window stays hidden.
        Using off As New formclass_frmLogging()
            off.ShowRemark("not shown")
            Assert.Equal(0, off.List1.Items.Count)
            Assert.False(off.Visible)
        End Using

        ' Mono takes the marker's Windows path as a file of that name in the current folder.
        Dim marker As String = "C:\ZZDebuggingZenrara\3.14159"
        close(creat(marker, &O644))
        Try
            Using logging As New formclass_frmLogging()
                For i As Integer = 1 To 45
                    logging.ShowRemark("line " & i)
                Next
                Assert.True(logging.Visible)
                Assert.Equal(40, logging.List1.Items.Count)
                Assert.Equal("line 6", logging.List1.Items(0))
                logging.RED()
                Assert.Equal(Color.Red.ToArgb, logging.List1.BackColor.ToArgb)
                Assert.True(logging.TopMost)
            End Using
        Finally
            ' Removed in Finally so later windows start without the marker.
            unlink(marker)
        End Try
    End Sub
End Class
