Option Strict

Imports ClassLibrary1.rr

Namespace ClassLibrary1
Friend Class formclass_frmCopyrights
    Inherits System.Windows.Forms.Form
    Implements AmosForm

    Private Const HelpPrefix As String = "c1-copyrights-"


    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Sub formclass_frmCopyrights_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim s As String
        Dim txt As String
        Try
            ' Holds two line breaks, so each notice is followed by a blank line.
            Const crlf As String = vbCrLf & vbCrLf
            s = xr("340_Portions copyright %1 %2")
            ' txt starts as Nothing, which VB string concatenation treats as an empty string.
            txt += Macro2(s, "1997", "Jordan Sample.")
            txt += crlf
            txt += Macro2(s, "1997", "SoftCircuits Programming.")
            txt += crlf
            txt += Macro2(s, "1995", "SPSS, Inc.")
            txt += crlf
            txt += Macro2(s, "1993-1998", "Visual Components, Inc.")
            Text1.Text = txt

            Text1.ReadOnly = True
            ' Clearing the selection leaves no text highlighted when the dialog opens.
            Text1.SelectionStart = 0
            Text1.SelectionLength = 0

            HCenterControl(Text1)
            HCenterControl(cmdClose)

            LocalizeControls(Me)


            HelpHelper.AddHelpRequestedHandlers(Me, AddressOf HandleHelpRequested)

        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub


    Sub HCenterControl(ByVal C As Control)
        With C
            ' Uses integer division of the spare width: a 300-pixel control in a 400-pixel client
            ' area gets a Left of 50.
            .Left = (.Parent.ClientRectangle.Width - .Width) \ 2
        End With
    End Sub

    Function GetTooltipProvider() As System.Windows.Forms.ToolTip Implements AmosForm.GetTooltipProvider
        Return Me.ToolTip1
    End Function

    Private Sub form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Passes each key release to the help helper together with this form's topic prefix.
        HelpHelper.KeyUpHelpGEHandler(Me, HelpPrefix, e)
    End Sub

    Private Sub HandleHelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        HelpHelper.HandleHelpRequestedGEHandler(HelpPrefix, sender, hlpevent)
    End Sub

End Class
End Namespace
