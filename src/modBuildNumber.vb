' Holds fixed build and version numbers and turns CURRENT_VERSION into dotted display text.
Option Compare Text
Option Strict Off
Option Explicit On

Imports rr.Libraries.general 

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module modBuildNumber

    Private Const m_BuildNumber As Integer = 848
    Public Const CURRENT_VERSION As Integer = 600

    Public Function GetBuildNumberInSource() As Integer
        GetBuildNumberInSource = m_BuildNumber
    End Function

    Public Function GetReleaseForLicensing() As Double
        GetReleaseForLicensing = 6
    End Function

    Public Function GetFullVersionForDisplay() As String
        Dim E As String
        E = CStr(modBuildNumber.CURRENT_VERSION)
        ' The last two digits become the second and third parts, and all earlier digits become the
        ' first. So 600 gives "6.0.0", and 1234 would give "12.3.4".
        E = Mid(E, 1, Len(E) - 2) & "." _
           & Mid(E, Len(E) - 1, 1) & "." _
            & Mid(E, Len(E), 1)
        GetFullVersionForDisplay = E
    End Function

End Module
End Namespace
