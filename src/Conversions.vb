' Sorts a string into numeric classes 1 to 4, code 26 when empty, or a code from the native
' ClassifyNonNumericStringW; IsDouble and classify_string_monitor both route through
' classify_string, which runs the managed checks before any native call.
Option Strict On
Option Explicit On

Namespace ClassLibrary1

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class Conversions
    Public Shared Function IsDouble(ByVal s As String) As Boolean
        Dim rc As Integer = classify_string(s, 1)
        ' True for every code up to 4, which covers all four numeric classes.
        Return rc <= 4
    End Function

    Public Shared Function classify_string_monitor(ByVal x As String, ByVal K As Integer) As Integer
        Return classify_string(x, K)
    End Function
    ' Return values of classify_string:
    '1     Positive nonzero integer
    '2     Zero
    '3     Negative integer
    '4     Non-integer
    '26    Empty string
    ' Other values come from ClassifyNonNumericStringW.
    Public Shared Function classify_string(ByVal x As String, ByVal K As Integer) As Integer
        Dim Lx As Integer = Len(x)
        If Lx = 0 Then
            Return 26
        End If
        ' Example: "-4" is numeric and whole, giving 3, and "0.5" gives 4; K matters only on the
        ' native path.
        If IsNumeric(x) Then
            If IsInteger(x) Then
                If CDbl(x) > 0 Then
                    Return 1
                ElseIf CDbl(x) = 0 Then
                    Return 2
                Else
                    Return 3
                End If
            Else
                Return 4
            End If
        Else
            Return IFaceToClassifyNonNumericStringW(x, K)
        End If
    End Function


    Public Shared Function IsInteger(ByVal x As String) As Boolean
        ' A failure in either conversion jumps to L0, and "7.0" passes because CInt gives 7, which
        ' equals 7.0.
        On Error GoTo L0
        If CInt(x) = CDbl(x) Then Return True
L0:
        Return False
    End Function

    Public Shared Function IFaceToClassifyNonNumericStringW(ByVal x As String, ByVal K As Integer) As Integer
        ' Appending Chr(0) ends the UTF-16 bytes with a zero terminator, and b(0) goes by
        ' reference so the native side receives the start of the buffer.
        Dim b As Byte() = System.Text.Encoding.Unicode.GetBytes(x & Chr(0))
        Dim rc As Integer = ClassifyNonNumericStringW(b(0), K)
        Return rc
    End Function

    Public Declare Function ClassifyNonNumericStringW Lib "graphics.dll" (ByRef X As Byte, ByVal cp As Integer) As Integer

End Class
End Namespace
