' Keeps a WinForms TextBox holding an integer inside fixed bounds, committing on Enter, on
' validation and on focus loss, and stepping by one on scroll events. Every commit clamps the text
' into range, falls back to the last committed value when the text is not an integer, stores the
' result as the new fallback and raises Change. The error provider is shared by all instances and
' is set through SetErrorProvider.
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> Public Class CTextBoxInteger

    Public Event Change()
    Private WithEvents theTextBox As TextBox

    Private Shared theErrorProvider As System.Windows.Forms.ErrorProvider
    Private lowerBound As Integer
    Private upperbound As Integer
    ''' <summary>
    ''' Fallback for unparseable text; replaced on every commit, so it tracks the last accepted
    ''' integer.
    ''' </summary>
    Private defaultValue As Integer

    Public Shared Sub SetErrorProvider(ByVal xErrorProvider As ErrorProvider)
        theErrorProvider = xErrorProvider
    End Sub

    Sub New(ByVal tb As TextBox, ByVal xLowerBound As Integer, ByVal xUpperBound As Integer, ByVal xDefaultValue As Integer)
        theTextBox = tb
        lowerBound = xLowerBound
        upperbound = xUpperBound
        defaultValue = xDefaultValue
    End Sub

    ''' <summary>
    ''' Both Validating and Leave commit, so leaving the box can raise Change twice.
    ''' </summary>
    Private Sub theTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles theTextBox.Validating
        Try
            ForceValidAndMakeChange()

        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Sub theTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles theTextBox.Leave
        Try
            ForceValidAndMakeChange()
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Sub theTextBox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles theTextBox.KeyUp

        Try


            If e.KeyCode = Keys.Enter Then
                ForceValidAndMakeChange()
                e.Handled = True
            End If

        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Throws on non-integer text before the event type is even checked.
    ''' </summary>
    Sub IncrementTextBox(ByVal e As ScrollEventArgs)
        Dim i As Integer = CInt(theTextBox.Text)
        Dim increment As Integer

        ' Decrement types add 1 and increment types subtract 1, while any other type leaves the
        ' text untouched. Example: "5" with SmallDecrement becomes "6" and is then clamped.
        If (e.Type = ScrollEventType.LargeDecrement) _
               Or (e.Type = ScrollEventType.SmallDecrement) Then
            increment = 1
        ElseIf (e.Type = ScrollEventType.LargeIncrement) _
                Or (e.Type = ScrollEventType.SmallIncrement) Then
            increment = -1
        Else
            Exit Sub
        End If
        theTextBox.Text = CStr(i + increment)

        ForceValidAndMakeChange()
    End Sub

    Private Sub ForceValidAndMakeChange()
        ForceValidIntegerBounded()
        ' The clamp has just written an integer string into the box, so this conversion reads the
        ' value that was actually committed.
        defaultValue = CInt(theTextBox.Text)
        RaiseEvent Change()
    End Sub

    Private Sub TestValidIntegerBounded(ByVal ctrl As Control, ByVal lowerBound As Integer, ByVal upperBound As Integer, _
                                        ByVal defaultValue As Integer)
        Dim inError As Boolean = False
        Try
            Dim myValue As Integer
            myValue = Convert.ToInt32(ctrl.Text)
            If myValue < lowerBound Then
                inError = True
            ElseIf myValue > upperBound Then
                inError = True
            End If
        Catch ex As Exception
            inError = True
        End Try
        If inError Then
            ' Integer.MaxValue as the upper bound is treated as no upper limit, so the message
            ' mentions only the lower bound.
            If upperBound = Integer.MaxValue Then
                theErrorProvider.SetError(ctrl, Macro("Please enter an integer of %1 or more,", CStr(lowerBound)))
            Else
                theErrorProvider.SetError(ctrl, Macro2("Please enter an integer between %1 and %2.", CStr(lowerBound), CStr(upperBound)))
            End If

        Else
            theErrorProvider.SetError(ctrl, "")
        End If
    End Sub

    Private Sub ForceValidIntegerBounded()
        Dim myValue As Integer
        Try
            ' Empty, fractional or overflowing text such as "3.5" or "99999999999" fails here and
            ' lands in the Catch. With bounds 1 to 10, "15" becomes "10".
            myValue = Convert.ToInt32(theTextBox.Text)
            If myValue < lowerBound Then
                theTextBox.Text = CStr(lowerBound)
            ElseIf myValue > upperbound Then
                theTextBox.Text = CStr(upperbound)
            End If
        Catch
            theTextBox.Text = CStr(defaultValue)
        End Try
    End Sub

End Class
End Namespace
