Option Compare Text
Imports Microsoft.VisualBasic

Imports VB = Microsoft.VisualBasic
Namespace ClassLibrary1
Partial Public Class formclass_frmAbout
	Inherits System.Windows.Forms.Form
    Implements rr.AmosForm
	Private frmCopyrights As formclass_frmCopyrights
    ' Prefix for the help
    Private Const HelpPrefix As String = "c1-about-"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	
	Private Sub cmdCopyrights_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopyrights.Click
        Try
            If frmCopyrights Is Nothing Then
                frmCopyrights = New formclass_frmCopyrights()
            End If
            Call Microsoft.VisualBasic.Compatibility.VB6.Support.ShowForm(frmCopyrights, Microsoft.VisualBasic.Compatibility.VB6.FormShowConstants.Modal, Me)
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            ' Hiding instead of closing keeps this instance alive, so it can be shown again.
            Me.Hide()
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Sub formclass_frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            With AboutLabel
                ' Chr(13) & Chr(10) is a CR LF line break, so the label starts with a blank line.
                ' This first assignment replaces any designer text, and later lines append to it.
                .Text = Chr(13) & Chr(10) & "Zenrara " & GetFullVersionForDisplay()
                .Text = .Text & " (" & xr("341_Build") & " " & GetBuildNumberInSource() & ")"
                .Text = .Text & Chr(13) & Chr(10) & xrMacro("40231_Copyright %1 Jane Q. Sample", "1983-2005")
                ' Builds the runtime version as major.minor only, for example 4.0.
                .Text = .Text & Chr(13) & Chr(10) & xrMacro("999_.NET Framework Version %1", CStr(System.Environment.Version.Major) + "." + CStr(System.Environment.Version.Minor))
                .Text = .Text & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                .Text = .Text & Chr(13) & Chr(10) & "Example Analytics Ltd."
                .Text = .Text & Chr(13) & Chr(10) & "100 Sample Road Ste. 1-001"
                .Text = .Text & Chr(13) & Chr(10) & "Sampletown, ST 00000 USA"
                .Text = .Text & Chr(13) & Chr(10) & "http://stats-vendor.example"
            End With

            'add in localizations
            LocalizeControls(Me)

            ' Add context-sensitive help
            HelpHelper.AddHelpRequestedHandlers(Me, AddressOf HandleHelpRequested)

        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Indents multi-line text: the first line gets K spaces and each later line gets K+1. Example:
    ''' "a" CR LF "b" with K=2 gives "  a" CR LF "   b". Any Chr(1) already in S also becomes an
    ''' indented line break.
    ''' </summary>
    Private Function AddMargin(ByVal S As String, ByVal K As Integer) As String
        Dim s1 As String

        s1 = replace_every_string(S, Chr(13) & Chr(10), Chr(1))
        s1 = replace_every_string(s1, Chr(1), Chr(13) & Chr(10) & Space(K + 1))
        AddMargin = Space(K) & s1
        Exit Function

    End Function

#Region "Help"

    Private Sub form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Key releases and help requests both pass HelpPrefix, so each help path resolves topics
        ' under the same prefix.
        HelpHelper.KeyUpHelpGEHandler(Me, HelpPrefix, e)
    End Sub

    Private Sub HandleHelpRequested(ByVal sender As Object, _
            ByVal hlpevent As HelpEventArgs)
        HelpHelper.HandleHelpRequestedGEHandler(HelpPrefix, sender, hlpevent)
    End Sub

#End Region

#Region "AmosForm Interface"

    Public Overloads Function GetTooltipProvider() As System.Windows.Forms.ToolTip Implements rr.AmosForm.GetTooltipProvider
        GetTooltipProvider = ToolTip1
    End Function

#End Region

End Class
End Namespace
