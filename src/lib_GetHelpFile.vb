' Builds the path of the fixed reference .chm in the help folder. It shows a not-found message
' when the file is missing and returns the path either way.
Option Compare Text
Option Explicit On
Option Strict On

Imports rr.XR 
Imports rr.Libraries.General

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Friend Module Lib_GetHelpFile

    Public Function GetMainHelpFileChm() As String
        Dim f As String
        f = GetPaths.GetHelpPath & "AmosReference.chm"

        Dim b As Boolean
        b = su.file_exists(f)
        If b = False Then
            xrMsgBox("382_The help file could not be found.")
        End If
        GetMainHelpFileChm = f
    End Function

End Module
End Namespace
