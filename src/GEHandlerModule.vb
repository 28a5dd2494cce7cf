' Sends exceptions to su.ErrorMsgBox at two levels of detail. The general handlers show the full
' exception text with type and stack trace, and the others show only the message, optionally after
' caller text and a blank line.
Option Compare Text
Option Strict On
Option Explicit On 
Imports rr.Libraries.general

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module GEHandlerModule

    Public Sub GEHandler(ByVal ex As System.Exception)
        su.ErrorMsgBox(ex.ToString)
    End Sub

    Public Sub ShowError(ByVal ex As System.Exception)
        su.ErrorMsgBox(ex.ToString)
    End Sub

    Public Sub ShowErrorNonTechnical(ByVal ex As System.Exception)
        su.ErrorMsgBox(ex.Message)
    End Sub

    Public Sub ShowErrorWithPreamble(ByVal preamble As String, ByVal ex As System.Exception)
        su.ErrorMsgBox(preamble & vbCrLf & vbCrLf & ex.Message)
    End Sub

End Module
End Namespace
