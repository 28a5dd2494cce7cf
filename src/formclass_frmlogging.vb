' Shows recent log messages in a list on a debug window, but only when a marker file exists on
' disk. Logging checks for that file once and caches the answer. When the file exists and the
' window is hidden, Logging titles the window after the calling assembly, shows it and pins it on
' top. ShowRemark keeps a rolling list of messages, and RED turns the list red and brings the
' window forward.
Option Strict Off
Option Explicit On

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Partial Public Class formclass_frmLogging

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps at most 40 entries by dropping the oldest first. For example, with 40 items, item 0 is
    ''' removed and the new message is added at the end, so the count stays 40.
    ''' </summary>
    Public Sub ShowRemark(ByVal S As String)
        ' Calling Logging here also shows the window on first use if the marker file exists.
        If (Logging = False) Then Exit Sub
        With List1
            If (.Items.Count >= 40) Then .Items.RemoveAt(0)
            .Items.Add(S)
        End With
        ' Refresh repaints the list immediately instead of waiting for the next paint message.
        Me.List1.Refresh()
    End Sub
    Public Sub RED()
        List1.BackColor = System.Drawing.Color.Red
        really_bring_to_top(Me, True)
    End Sub
    Private log_file_exists As Boolean
    Private lookat_log_file_yet As Boolean
    Public Function Logging() As Boolean
        ' Disk is checked only on the first call. Later calls reuse the cached result, so creating
        ' or deleting the file afterwards has no effect on this instance.
        If (lookat_log_file_yet = False) Then
            log_file_exists = file_exists("C:\ZZDebuggingZenrara\3.14159")
        End If
        lookat_log_file_yet = True


        If (log_file_exists) AndAlso (Me.Visible = False) Then
            ' GetCallingAssembly names the assembly whose method called Logging.
            Me.Text = System.Reflection.Assembly.GetCallingAssembly.GetName.Name
            ' Show and TopMost are guarded separately, so a failed Show still lets TopMost be
            ' attempted.
            Try
                Try
                    Me.Show()
                Catch ex As Exception
                    GEHandler(ex)
                End Try
                Try
                    Me.TopMost = True
                Catch ex As Exception
                    GEHandler(ex)
                End Try
            Catch ex As Exception
            End Try
        End If
        Logging = log_file_exists
    End Function

    Private Sub formclass_frmLogging_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub
End Class
End Namespace
