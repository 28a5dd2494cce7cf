' Reads the computer name into a preallocated buffer with the ANSI GetComputerNameA call. It
' returns the name cut by su.shorten_cstring, or "" when the call returns 0.
Option Compare Text
Option Strict Off
Option Explicit On
Imports rr.Libraries.General
Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module Lib_ComputerName

    Public Declare Function GetComputerName Lib "kernel32" _
        Alias "GetComputerNameA" (ByVal lpBuffer As String, _
        ByRef nSize As Integer) As Integer

    Private Const MAX_COMPUTERNAME_LENGTH As Integer = 15

    Public Function ComputerName() As String
        Dim L As Integer, S As String, I As Integer

        ' The size passed is 16 characters, 15 for the name plus the terminator. The buffer is one
        ' longer.
        L = MAX_COMPUTERNAME_LENGTH + 1
        S = New String("X"c, L + 1)
        I = GetComputerName(S, L)
        If I = 0 Then
            ComputerName = ""
        Else
            ComputerName = su.shorten_cstring(S)
        End If
    End Function
End Module
End Namespace
