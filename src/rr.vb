Option Strict On
Option Explicit On

Imports rr.Libraries.General

Namespace ClassLibrary1.rr

''' <summary>
''' A dialog of the library that hands out the ToolTip it holds, as CContextHelper.TooltipProviderFromForm asks.
''' </summary>
Public Interface AmosForm
    Function GetTooltipProvider() As System.Windows.Forms.ToolTip
End Interface

''' <summary>
''' Resource IDs of controls, read from their Tags, and the translation of their captions.
''' </summary>
Public Module ResourceIDs

    ''' <summary>
    ''' The resource ID is the third "/" part of the control's Tag, 0 where there is none.
    ''' </summary>
    Public Function MakeResourceID(ByVal c As System.Windows.Forms.Control) As Integer
        Return CContextHelper.GetWhatsThisContextID(c)
    End Function

    ''' <summary>
    ''' Every control on f whose resource ID is neither 0 nor 999 gets its Text through xr.
    ''' </summary>
    Public Sub LocalizeControls(ByVal f As System.Windows.Forms.Form)
        For Each c As System.Windows.Forms.Control In su.GetControlsOnControl(f)
            Dim id As Integer = MakeResourceID(c)
            If id <> 0 AndAlso id <> 999 Then c.Text = Global.rr.XR.xr(CStr(id) & "_" & c.Text)
        Next
    End Sub

End Module
End Namespace

Namespace rr.XR

''' <summary>
''' Localized strings. A string is written "id_English text", e.g. "341_Build". The string table of
''' the current UI culture is the file "&lt;culture&gt;.txt" in GetPaths.GetLocalesPath(), one "id,text"
''' line per string, e.g. "de-DE.txt" holding "341,Build-Nummer".
''' </summary>
Public Module XRStrings

    Public Function xr(ByVal s As String) As String
        Dim i As Integer = s.IndexOf("_"c)
        Dim table As String = ClassLibrary1.GetPaths.GetLocalesPath() & Globalization.CultureInfo.CurrentUICulture.Name & ".txt"
        If i > 0 AndAlso su.file_exists(table) Then
            Dim key As String = s.Substring(0, i) & ","
            For Each line As String In IO.File.ReadLines(table)
                If line.StartsWith(key, StringComparison.Ordinal) Then Return line.Substring(key.Length)
            Next
        End If
        Return s.Substring(i + 1)
    End Function

    Public Function xrMacro(ByVal s As String, ByVal a As String) As String
        Return Macro(xr(s), a)
    End Function

    Public Sub xrMsgBox(ByVal s As String)
        MsgBox(xr(s))
    End Sub

    Public Function Macro(ByVal s As String, ByVal a As String) As String
        Return Replace(s, "%1", a)
    End Function

    Public Function Macro2(ByVal s As String, ByVal a As String, ByVal b As String) As String
        Return Replace(Macro(s, a), "%2", b)
    End Function

End Module
End Namespace
