' Wraps a WinForms TextBox so it accepts only a decimal within fixed bounds. The value is
' committed on Enter or when focus leaves, and it steps with the Up and Down keys or a scroll
' event. Every commit goes through ForceValidAndMakeChange, which clamps the text into range,
' stores the result as the fallback for the next bad entry, and raises Change. Step size and
' display format both follow the digits typed after the current culture's decimal separator, so
' stepping keeps the precision the user chose.
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> Public Class CTextBoxDecimal

    Public Event Change()
    Private WithEvents theTextBox As TextBox

    ''' <summary>
    ''' Shared by every instance and set once through SetErrorProvider, which must happen before
    ''' TestValidDecimalBounded runs.
    ''' </summary>
    Private Shared theErrorProvider As System.Windows.Forms.ErrorProvider
    Private lowerBound As Decimal
    Private upperbound As Decimal
    ''' <summary>
    ''' Restored when the text cannot be parsed; each successful commit overwrites it with the
    ''' committed value.
    ''' </summary>
    Private defaultValue As Decimal

    Public Shared Sub SetErrorProvider(ByVal xErrorProvider As ErrorProvider)
        theErrorProvider = xErrorProvider
    End Sub

    Sub New(ByVal tb As TextBox, ByVal xLowerBound As Decimal, ByVal xUpperBound As Decimal, ByVal xDefaultValue As Decimal)
        theTextBox = tb
        lowerBound = xLowerBound
        upperbound = xUpperBound
        defaultValue = xDefaultValue
    End Sub

    ''' <summary>
    ''' Builds a format string that keeps as many decimals as s shows, measured from the last
    ''' culture decimal separator: with "." as separator, "12.50" gives "#.00" and "7" gives "0".
    ''' </summary>
    Private Function MatchingFormatString(ByVal s As String) As String
        Dim iDecSep As Integer = s.LastIndexOf(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        If iDecSep = -1 Then
            Return "0"
        Else
            Return "#." + New String("0"c, s.Length - iDecSep - 1)
        End If
    End Function

    Private Sub TheTextBox_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles theTextBox.KeyUp
        Try

            ' Enter commits with plain formatting, while Up and Down step by one unit of the last
            ' typed decimal place; exceptions, such as from non-numeric text, go to GEHandler.
            If e.KeyCode = Keys.Enter Then
                ForceValidAndMakeChange(False)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Up Then
                IncrementTextBox(True)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down Then
                IncrementTextBox(False)
                e.Handled = True
            End If
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' "12.50" has two digits after the separator, so the step is 0.1 to the power 2, that is 0.01;
    ''' text without a separator steps by 1.
    ''' </summary>
    Private Function IncrementValue(ByVal s As String) As Decimal
        Const decOne As Decimal = CDec(1.0#)
        Dim iDecSep As Integer = s.LastIndexOf(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

        If iDecSep = -1 Then
            Return decOne
        Else
            Dim n As Integer = s.Length - iDecSep - 1
            Return CDec(Math.Pow(0.1, CDbl(n)))
        End If
    End Function

    ''' <summary>
    ''' Text that fails to parse or lies outside the bounds is ignored, leaving both the fallback
    ''' and the box unchanged.
    ''' </summary>
    Sub SetDefaultValue(ByVal s As String)
        If IsValidDecimal(s) Then
            defaultValue = CDec(s)
            theTextBox.Text = s
        End If
    End Sub

    Sub IncrementTextBox(ByVal increase As Boolean)
        Dim s As String = theTextBox.Text
        ' Throws when the text is not a number; the KeyUp handler catches that, but scroll callers
        ' get the exception.
        Dim CurrentValue As Decimal = CDec(s)

        Dim delta As Decimal

        If increase Then
            delta = IncrementValue(s)
        Else
            delta = -IncrementValue(s)
        End If

        ' Example: "12.50" stepped up becomes 12.51, formatted with "#.00" as "12.51"; the clamp
        ' below keeps that format if it has to move the value.
        theTextBox.Text = Format(CurrentValue + delta, MatchingFormatString(s))

        ForceValidAndMakeChange(True)
    End Sub

    Sub IncrementTextBox(ByVal e As ScrollEventArgs)
        ' Decrement scroll types raise the value and increment types lower it; other types, such
        ' as thumb moves, change nothing.
        If (e.Type = ScrollEventType.LargeDecrement) _
               Or (e.Type = ScrollEventType.SmallDecrement) Then
            IncrementTextBox(True)
        ElseIf (e.Type = ScrollEventType.LargeIncrement) _
                Or (e.Type = ScrollEventType.SmallIncrement) Then
            IncrementTextBox(False)
        End If
    End Sub


    ''' <summary>
    ''' Clamping comes first, so the CDec below reads an in-range number and the stored fallback is
    ''' always one the bounds allow.
    ''' </summary>
    Private Sub ForceValidAndMakeChange(ByVal PreserveFormat As Boolean)
        ForceValidDecimalBounded(PreserveFormat)
        defaultValue = CDec(theTextBox.Text)
        RaiseEvent Change()
    End Sub

    Private Sub TheTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles theTextBox.Leave
        Try
            ForceValidAndMakeChange(False)
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub


    Private Function IsValidDecimal(ByVal s As String) As Boolean
        Try
            ' Parsed as Decimal and then compared as Double; text that Decimal cannot parse
            ' returns False through the Catch.
            Dim d As Double = CDec(s)

            If d < CDbl(lowerBound) Then Return False
            If d > CDbl(upperbound) Then Return False

        Catch exc As Exception
            Return False
        End Try

        Return True
    End Function

    Sub TestValidDecimalBounded(ByVal ctrl As Control, ByVal lowerBound As Double, ByVal upperBound As Double, _
                                ByVal defaultValue As Double, _
                                ByVal preserveFormat As Boolean)
        Dim inError As Boolean = False
        Try
            Dim myValue As Double
            myValue = Convert.ToDouble(ctrl.Text)
            If myValue < lowerBound Then
                inError = True
            ElseIf myValue > upperBound Then
                inError = True
            End If
        Catch ex As Exception
            inError = True
        End Try
        If inError Then
            ' Decimal.MaxValue as the upper bound is treated as no upper limit, so the message
            ' names only the lower bound.
            If upperBound = Decimal.MaxValue Then
                theErrorProvider.SetError(ctrl, Macro("Please enter a value of %1 or more,", CStr(lowerBound)))
            Else
                theErrorProvider.SetError(ctrl, Macro2("Please enter a decimal number between %1 and %2.", CStr(lowerBound), CStr(upperBound)))
            End If

        Else
            theErrorProvider.SetError(ctrl, "")
        End If
    End Sub

    Private Sub ForceValidDecimalBounded(ByVal preserveFormat As Boolean)
        Dim myValue As Double
        Try
            ' Empty or non-numeric text fails here and lands in the Catch, which restores the last
            ' committed value. With bounds 0 to 10, "12.5" becomes "10" and "-3" becomes "0".
            myValue = Convert.ToDecimal(theTextBox.Text)
            If myValue < lowerBound Then
                If preserveFormat Then
                    theTextBox.Text = Format(lowerBound, MatchingFormatString(theTextBox.Text))
                Else
                    theTextBox.Text = lowerBound
                End If
            ElseIf myValue > upperbound Then
                If preserveFormat Then
                    theTextBox.Text = Format(upperbound, MatchingFormatString(theTextBox.Text))
                Else
                    theTextBox.Text = upperbound
                End If
            End If
        Catch
            theTextBox.Text = defaultValue
        End Try
    End Sub

End Class
End Namespace
