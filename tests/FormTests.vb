Imports System.Globalization
Imports System.IO

''' <summary>
''' The constructor gives each test a new registry, since xUnit builds a new instance of the class
''' for every test.
''' </summary>
Public Class FormTests
    Public Sub New()
        NewRegistry()
    End Sub

    <Fact>
    Public Sub AboutBoxShowsVersionAndOpensCopyrights()
        Using about As New formclass_frmAbout()
            about.Show()
            Assert.Contains("Zenrara 6.0.0 (Build 848)", about.AboutLabel.Text)
            Assert.Contains("Copyright 1983-2005 Jane Q. Sample", about.AboutLabel.Text)
            Assert.Contains(".NET Framework Version " & Environment.Version.Major & "." & Environment.Version.Minor, about.AboutLabel.Text)

            ' The Copyrights box is modal: a timer reads it and closes it from within its loop.
            Dim notices As String = Nothing
            ' The timer ticks on the UI thread inside the dialog's modal loop; it stops itself
            ' first so it reads the box once, and closing the box lets PerformClick return.
            Dim timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           If f.Name = "formclass_frmCopyrights" Then
                                               timer.Stop()
                                               notices = f.Controls("Text1").Text
                                               f.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            about.cmdCopyrights.PerformClick()
            Assert.Equal("Portions copyright 1997 Jordan Sample." & vbCrLf & vbCrLf &
                         "Portions copyright 1997 SoftCircuits Programming." & vbCrLf & vbCrLf &
                         "Portions copyright 1995 SPSS, Inc." & vbCrLf & vbCrLf &
                         "Portions copyright 1993-1998 Visual Components, Inc.", notices)
        End Using
    End Sub

    <Fact>
    Public Sub StringsComeFromTheTableOfTheUICulture()
        Dim locales As String = Path.Combine(ProgramFolder, "Locales")
        Directory.CreateDirectory(locales)
        ' Each line is ID, comma, text: 341 replaces the Build word, 3461 the button caption, and
        ' 40231 carries %1, which receives the years. cmdOK has no line and keeps its English
        ' caption.
        File.WriteAllLines(Path.Combine(locales, "de-DE.txt"), {"341,Bau", "3461,&Rechte", "40231,Rechte %1"})
        Dim before As CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
            Using about As New formclass_frmAbout()
                about.Show()
                Assert.Equal("&Rechte", about.cmdCopyrights.Text)
                Assert.Equal("&OK", about.cmdOK.Text)
                Assert.Contains("(Bau 848)", about.AboutLabel.Text)
                Assert.Contains("Rechte 1983-2005", about.AboutLabel.Text)
            End Using
        Finally
            ' The culture is per thread and is put back so later tests read English strings.
            Threading.Thread.CurrentThread.CurrentUICulture = before
        End Try
    End Sub

    <Fact>
    Public Sub LogIsWrittenAndTrimmed()
        Dim log As String = GetPaths.LogDirectory() & "zenrara.log"
        ' A log of 40002 characters still gets the new entry at its end.
        File.WriteAllText(log, New String("x"c, 40000) & vbCrLf)
        LogWriter.WriteLog("first entry")
        Assert.EndsWith("first entry" & vbCrLf, File.ReadAllText(log))

        ' 700 lines of 100 characters make 70000; after one write the file is cut to about 32000,
        ' keeping its end with the new entry.
        File.WriteAllText(log, String.Concat(Enumerable.Repeat(New String("y"c, 98) & vbCrLf, 700)))
        LogWriter.WriteLog("last entry")
        Dim text As String = File.ReadAllText(log)
        Assert.InRange(text.Length, 32000, 32200)
        Assert.EndsWith("last entry" & vbCrLf, text)
    End Sub
End Class
