Option Strict On
Option Explicit On

Namespace rr.Libraries.General

''' <summary>
''' String, file and window helpers shared by the library.
''' </summary>
Public Module su

    ''' <summary>
    ''' Replaces until none is left, so runs collapse: "a    b", "  ", " " gives "a b".
    ''' </summary>
    Public Function replace_every_string(ByVal s As String, ByVal find As String, ByVal replacement As String) As String
        Do While s.Contains(find)
            s = s.Replace(find, replacement)
        Loop
        Return s
    End Function

    ''' <summary>
    ''' The text before the first Chr(0).
    ''' </summary>
    Public Function shorten_cstring(ByVal s As String) As String
        Dim i As Integer = s.IndexOf(Chr(0))
        If i = -1 Then Return s
        Return s.Substring(0, i)
    End Function

    Public Function file_exists(ByVal path As String) As Boolean
        Return IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' Creates the folder and its parents; a folder that exists is left as it is.
    ''' </summary>
    Public Sub MakeDirectory(ByVal path As String)
        IO.Directory.CreateDirectory(path)
    End Sub

    ''' <summary>
    ''' "" stays ""; otherwise s ends with exactly one separator.
    ''' </summary>
    Public Function append_separator(ByVal s As String) As String
        If s = "" Then Return s
        Dim t As String = s.TrimEnd("\"c, "/"c)
        If t.Length < s.Length Then Return t & s.Substring(t.Length, 1)
        Return s & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' True only where the development tree exists.
    ''' </summary>
    Public Function OnDevelopmentMachine() As Boolean
        Return IO.Directory.Exists("C:\a\")
    End Function

    Public Sub really_bring_to_top(ByVal f As System.Windows.Forms.Form, ByVal topmost As Boolean)
        f.BringToFront()
        f.TopMost = topmost
    End Sub

    ''' <summary>
    ''' Every control on c, those inside containers included, each before the controls it holds.
    ''' </summary>
    Public Function GetControlsOnControl(ByVal c As System.Windows.Forms.Control) As ClassLibrary1.MyControlCollection
        Dim all As New ClassLibrary1.MyControlCollection
        For Each child As System.Windows.Forms.Control In c.Controls
            all.Add(child)
            For Each inner As System.Windows.Forms.Control In GetControlsOnControl(child)
                all.Add(inner)
            Next
        Next
        Return all
    End Function

    Public Sub ErrorMsgBox(ByVal s As String)
        MsgBox(s, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' This program's folder in the user's application data, created where missing, ending in a
    ''' separator.
    ''' </summary>
    Public Function GetAppDataPath() As String
        Dim s As String = append_separator(System.Windows.Forms.Application.UserAppDataPath)
        MakeDirectory(s)
        Return s
    End Function

End Module
End Namespace
