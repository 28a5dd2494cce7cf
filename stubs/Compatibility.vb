' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, which is not
' to be had here): only the members that the library calls.
Option Strict On
Option Explicit On

Imports System.Drawing

Namespace Microsoft.VisualBasic.Compatibility.VB6

Public Enum FormShowConstants
    Modeless = 0
    Modal = 1
End Enum

Public Class Support

    Public Shared Function FontChangeName(ByVal f As Font, ByVal name As String) As Font
        Return New Font(name, f.SizeInPoints, f.Style, GraphicsUnit.Point, f.GdiCharSet)
    End Function

    Public Shared Function FontChangeSize(ByVal f As Font, ByVal size As Single) As Font
        Return New Font(f.FontFamily, size, f.Style, GraphicsUnit.Point, f.GdiCharSet)
    End Function

    Public Shared Function FontChangeBold(ByVal f As Font, ByVal value As Boolean) As Font
        Return FontChangeStyle(f, FontStyle.Bold, value)
    End Function

    Public Shared Function FontChangeItalic(ByVal f As Font, ByVal value As Boolean) As Font
        Return FontChangeStyle(f, FontStyle.Italic, value)
    End Function

    Public Shared Function FontChangeStrikeout(ByVal f As Font, ByVal value As Boolean) As Font
        Return FontChangeStyle(f, FontStyle.Strikeout, value)
    End Function

    Public Shared Function FontChangeUnderline(ByVal f As Font, ByVal value As Boolean) As Font
        Return FontChangeStyle(f, FontStyle.Underline, value)
    End Function

    Private Shared Function FontChangeStyle(ByVal f As Font, ByVal style As FontStyle, ByVal value As Boolean) As Font
        If value Then Return New Font(f, f.Style Or style)
        Return New Font(f, f.Style And Not style)
    End Function

    ''' <summary>
    ''' Modal shows the form as a dialog of owner; Modeless shows it owned by owner.
    ''' </summary>
    Public Shared Sub ShowForm(ByVal f As System.Windows.Forms.Form, ByVal style As FormShowConstants, ByVal owner As System.Windows.Forms.Form)
        If style = FormShowConstants.Modal Then
            f.ShowDialog(owner)
        Else
            f.Show(owner)
        End If
    End Sub

End Class
End Namespace
