' Keeps one pending error description that the next augmented message consumes. A save stores
' Err.Description or given text, and MakeAugmentedErrorMessage appends it after the caller's text
' with a blank line between.
Option Compare Text
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.ErrorObject
Imports rr.XR 
Imports rr.Libraries.General

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module Lib_ErrorMessages

    Public Function MakeAugmentedErrorMessage(ByVal s1 As String) As String
        If EDescription = "" Then
            MakeAugmentedErrorMessage = s1
        ElseIf s1 = "" Then
            MakeAugmentedErrorMessage = EDescription
        Else
            MakeAugmentedErrorMessage = s1 & vbCrLf & vbCrLf & EDescription
        End If
        ' Clearing means a later call with no new save returns s1 alone.
        EDescription = ""
    End Function
    Public Sub ShowAugmentedErrorMessage(ByVal s1 As String)
        MsgBox(MakeAugmentedErrorMessage(s1), MsgBoxStyle.SystemModal, "Amos")
    End Sub
    Private EDescription As String

    Public Sub SaveErrDescription()
        EDescription = Err.Description
    End Sub

    Public Sub SaveErrDescription(ByVal s As String)
        EDescription = s
    End Sub

End Module
End Namespace
