' Lets the user pick a control's font and color through a FontDialog and keeps the choice in a
' CRegSettings section. SetFont copies the control's font and color into the dialog, shows it, and
' writes the result to the section. It then applies the result to the control by reading the
' section back, so the registry is the path from dialog to control. GetFontSettingsFromRegistry
' can also run alone to restore saved settings.
Option Strict On
Option Explicit On 

Imports System.Drawing.Text
Imports System.Drawing

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Module Lib_FontDialog


    Public Sub SetFont(ByVal C As Control, ByVal fontDialog1 As Windows.Forms.FontDialog, ByVal Section As String, ByVal reg As CRegSettings)


        Dim f As Font = C.Font
        With fontDialog1
            ' Each FontChange call returns a changed font, so the dialog's font is rebuilt from
            ' the control's font one property at a time.
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeSize(.Font, f.SizeInPoints)
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeBold(.Font, f.Bold)
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeItalic(.Font, f.Italic)
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeName(.Font, f.Name)
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeStrikeout(.Font, f.Strikeout)
            .Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeUnderline(.Font, f.Underline)
            .ShowEffects = True
            .ShowColor = True
            ' A failure setting Color is ignored, so the dialog still opens.
            Try
                .Color = C.ForeColor
            Catch ex As Exception

            End Try
        End With
        Try

            ' ShowDialog's result is not read, so settings are saved and re-applied however the
            ' dialog closes. After Cancel, they are the values copied from the control.
            fontDialog1.ShowDialog()
            SaveFontSettings(fontDialog1, Section, reg)
            GetFontSettingsFromRegistry(C, Section, reg)

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Each key falls back to the control's current value, except FontSize, which falls back to 10
    ''' points. An error in the font steps goes to GEHandler and skips the rest, while a color error
    ''' alone is ignored.
    ''' </summary>
    Public Sub GetFontSettingsFromRegistry(ByVal C As Control, ByVal Section As String, ByVal reg As CRegSettings)
        Try

            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeName(C.Font, reg.GetSetting_Renamed(Section, "FontName", C.Font.Name))
            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeBold(C.Font, reg.GetSettingB(Section, "FontBold", C.Font.Bold))
            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeItalic(C.Font, reg.GetSettingB(Section, "FontItalic", C.Font.Italic))
            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeSize(C.Font, CSng(reg.GetSettingD(Section, "FontSize", 10)))
            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeStrikeout(C.Font, reg.GetSettingB(Section, "FontStrikethrough", C.Font.Strikeout))
            C.Font = Microsoft.VisualBasic.Compatibility.VB6.Support.FontChangeUnderline(C.Font, reg.GetSettingB(Section, "FontUnderline", C.Font.Underline))
            Try
                C.ForeColor = Color.FromArgb(reg.GetSettingI(Section, "FontColor", C.ForeColor.ToArgb))
            Catch e As Exception

            End Try
        Catch ex As Exception
            GEHandler(ex)
        End Try


    End Sub
    Public Sub SaveFontSettings(ByVal fontDialog1 As Windows.Forms.FontDialog, ByVal Section As String, ByVal reg As CRegSettings)

        With fontDialog1
            reg.SaveSetting_Renamed(Section, "FontName", .Font.Name)
            reg.SaveSettingB(Section, "FontBold", .Font.Bold)
            reg.SaveSettingB(Section, "FontItalic", .Font.Italic)
            ' Size is stored in points and read back as a Double. Color is stored as the ARGB
            ' integer's text and read back with GetSettingI.
            reg.SaveSettingD(Section, "FontSize", .Font.SizeInPoints)
            reg.SaveSettingB(Section, "FontStrikethrough", .Font.Strikeout)
            reg.SaveSettingB(Section, "FontUnderline", .Font.Underline)
            reg.SaveSetting_Renamed(Section, "FontColor", .Color.ToArgb.ToString)

        End With
    End Sub

    Public Sub CopyFont(ByVal Source As Control, ByVal target As Control)
        ' Assigns the same Font instance, not a copy.
        target.Font = Source.Font
        target.ForeColor = Source.ForeColor
    End Sub
End Module
End Namespace
