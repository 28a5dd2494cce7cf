' Finds an HTML help topic for a Windows Forms control and opens it in one of two compiled help
' files. Each display path, whether the F1 key handler, the HelpRequested handler or the ShowBy
' methods, gets a topic name, picks the file with GetHelpFileName and shows it through MyShowHelp,
' which ignores blank file names and swallows errors. GetHelpSubFile tries context IDs from the
' tag, then a "see-" tag, then the control's name. Two shared fields are filled on first use and
' kept afterwards: mContextHelper and the AuxiliarySubFiles list read from the auxiliary project
' file.
Option Compare Text
Option Strict On
Option Explicit On

Namespace ClassLibrary1

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class HelpHelper

#Region "local functions"
    ''' <summary>
    ''' Stays Nothing until InitializeAsNeeded builds it; each method that uses it, GetHelpSubFile
    ''' and ShowByContextID, calls InitializeAsNeeded first.
    ''' </summary>
    Private Shared mContextHelper As CContextHelper = Nothing
    Private Shared Sub InitializeAsNeeded()
        If mContextHelper Is Nothing Then
            mContextHelper = New CContextHelper
            mContextHelper.GetContextIDs("AmosReference")
        End If
    End Sub

    ''' <summary>
    ''' Callers append file names straight onto this folder, so it must end with its separator.
    ''' </summary>
    Private Shared Function GetTemporaryHelpFolder() As String
        If su.OnDevelopmentMachine Then
            Return "C:\Program Files\AuthorIT V4\Publishing\HTMLHelp\Auxiliary Reference Guide\"
        Else
            Return GetPaths.GetHelpPath
        End If
    End Function

    Public Shared Function GetTemporaryHelpFile() As String
        Return GetTemporaryHelpFolder() & "AuxiliaryReference.chm"
    End Function

    Public Shared Function GetHelpSubFile(ByVal theControl As Control, _
                                          ByVal prefix As String) _
                                          As String

        InitializeAsNeeded()
        ' A control whose parent is a NumericUpDown is swapped for that parent, so every later
        ' rule reads the NumericUpDown's Tag and Name instead.
        If TypeOf theControl.Parent Is NumericUpDown Then
            theControl = theControl.Parent
        End If

        Dim ContextIdentifier As Integer

        ' First, try getting context identifier from tag of control.
        If theControl.Tag IsNot Nothing Then
            ' The context-ID rules run only for tags that contain a slash; at each step both 0 and
            ' 999 count as no ID, so the next source is tried.
            If CStr(theControl.Tag).IndexOf("/") <> -1 Then
                ContextIdentifier = CContextHelper.GetWhatsThisContextID(theControl)

                ' Second, try getting context identifier from name of control.
                If ContextIdentifier = 0 Or ContextIdentifier = 999 Then
                    ContextIdentifier = CContextHelper.GetHelpID(theControl)
                End If
                ' Third, try getting context identifier from name of its parent form.
                If ContextIdentifier = 0 Or ContextIdentifier = 999 Then
                    Dim parent As Form = GetContainingForm(theControl)
                    If parent IsNot Nothing Then
                        ContextIdentifier = CContextHelper.GetHelpID(parent)
                    End If
                End If

                If ContextIdentifier <> 0 And ContextIdentifier <> 999 Then
                    Dim strHtmFileName As String = mContextHelper.HtmFileNameFromContextID(CStr(ContextIdentifier))
                    ' An empty name (the ID is not in the ID file) or a bare ".htm" (the ID maps to
                    ' no file name) means no page, so lookup falls through to the later rules.
                    If strHtmFileName <> "" AndAlso strHtmFileName.ToLower <> ".htm" Then
                        Return strHtmFileName
                    End If
                End If
            End If
        End If

        ' Also reached when the slash rules found no page. Example: Tag "see-Options" with prefix
        ' "dlg_" gives "dlg_Options.htm", since Substring(4) drops the four characters of "see-".
        If theControl.Tag IsNot Nothing Then
            If CStr(theControl.Tag).StartsWith("see-") Then
                Return prefix & CStr(theControl.Tag).Substring(4) & ".htm"
            End If
        End If

        ' We don't look for help on TextBox or Panel or TabControl.
        If Not TypeOf theControl Is TextBox AndAlso _
                Not TypeOf theControl Is Panel AndAlso _
                Not TypeOf theControl Is TabControl Then
            ' Example: a button named "btnOK" with prefix "dlg_" gives "dlg_btnOK.htm"; the
            ' excluded types get an empty string instead.
            Return prefix & theControl.Name & ".htm"
        End If
        Return ""   ' no help on this
    End Function

    ''' <summary>
    ''' Holds the lowercase base names of the topics listed in the project file's [FILES] section;
    ''' it is Nothing until the first lookup fills it and is not refilled after that, even when it
    ''' came out empty.
    ''' </summary>
    Private Shared AuxiliarySubFiles As System.Collections.Specialized.StringCollection

    Private Shared Sub FillAuxiliarySubFiles()
        AuxiliarySubFiles = New System.Collections.Specialized.StringCollection()
        Dim path As String = GetTemporaryHelpFolder() & "AuxiliaryReference.hhp"
        ' With no project file the list stays empty, so GetHelpFileName sends every topic to the
        ' main help file.
        If Not su.file_exists(path) Then Exit Sub
        ' Realize that actually the ContextId list is all we're really after.
        Dim hs As New System.IO.StreamReader(path)
        Dim s As String
        Dim p As New CPathDivide("")
        ' Skips ahead to the [FILES] header; under Option Compare Text the string comparison
        ' ignores case, so "[files]" matches too.
        Do
            s = hs.ReadLine
        Loop While s IsNot Nothing AndAlso s <> "[FILES]"
        Do
            s = hs.ReadLine
            ' The section ends at [ALIAS] or at end of file, so a file without [FILES] adds
            ' nothing.
            If s Is Nothing OrElse s = "[ALIAS]" Then Exit Do
            ' Lowered to match the lowered lookup in IsSubFileInAuxiliaryHelpFile;
            ' "Html\Intro.HTM" becomes "html\intro.htm" and is stored as "intro".
            s = s.ToLower
            If s.EndsWith(".htm") Then
                p.ReInitialize(s)
                AuxiliarySubFiles.Add(p.NameOnly)
            End If
        Loop
        hs.Close()
    End Sub

    Private Shared Function IsSubFileInAuxiliaryHelpFile(ByVal HelpSubFileName As String) As Boolean
        If AuxiliarySubFiles Is Nothing Then
            FillAuxiliarySubFiles()
        End If
        ' Only base names are compared, so "dlg_Options.htm" and "sub\dlg_options.htm" both match
        ' the entry "dlg_options".
        Dim p As New CPathDivide(HelpSubFileName)
        Return AuxiliarySubFiles.Contains(p.NameOnly.ToLower)
    End Function

    ''' <summary>
    ''' Given a help-subfile, return the name of the help-file in which that subfile resides.
    ''' </summary>
    Public Shared Function GetHelpFileName(ByVal HelpSubFileName As String) As String
        If IsSubFileInAuxiliaryHelpFile(HelpSubFileName) Then
            Return GetTemporaryHelpFile()
        Else
            Return Lib_GetHelpFile.GetMainHelpFileChm()
        End If
    End Function

    Private Shared Sub HelpForRegularToolBarButton(ByVal theToolBar As ToolBar, _
                                    ByVal prefix As String, _
                                    ByVal e As KeyEventArgs)
        e.Handled = False
        For Each button As ToolBarButton In theToolBar.Buttons
            If button.Visible Then
                ' A ToolBarButton is not a child control, so the pointer is tested against each
                ' visible button's Rectangle in toolbar client coordinates; the strict comparisons
                ' make a pointer on an edge miss.
                Dim p As Point = theToolBar.PointToClient(Cursor.Position)
                If p.X > button.Rectangle.X AndAlso _
                        p.X < button.Rectangle.Right AndAlso _
                        p.Y > button.Rectangle.Y AndAlso _
                        p.Y < button.Rectangle.Bottom Then
                    If button.Tag IsNot Nothing Then
                        ' GetHelpSubFile reads only a control's Tag and Name, so the button's tag
                        ' is copied onto the toolbar to make it resolve the button's topic; the
                        ' toolbar keeps that tag afterwards.
                        theToolBar.Tag = button.Tag
                        Dim filename As String = GetHelpSubFile(theToolBar, prefix)
                        If filename <> "" Then
                            MyShowHelp(GetContainingForm(theToolBar), GetHelpFileName(filename), filename)
                            BringContainingFormToFront(theToolBar)
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ' This is a wrapper around Help.ShowHelp() that avoids complaints if the name is blank.
    Private Shared Sub MyShowHelp(ByVal parent As Control, _
                                  ByVal helpFileName As String, _
                                  ByVal subFileName As String)
        ' Exceptions from ShowHelp are discarded, so callers go on to set Handled and bring the
        ' form forward even if nothing opened.
        Try
            If helpFileName <> "" Then
                System.Windows.Forms.Help.ShowHelp(parent, helpFileName, subFileName)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Public Shared Sub KeyUpHelpGEHandler( _
                            ByVal parentControl As Control, _
                            ByVal prefix As String, _
                            ByVal e As KeyEventArgs)
        ' Any exception from the lookup goes to GEHandler rather than leaving the key event.
        Try
            KeyUpHelp(parentControl, prefix, e)
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Private Shared Sub KeyUpHelp(ByVal parentControl As Control, _
                                 ByVal prefix As String, _
                                 ByVal e As KeyEventArgs)
        e.Handled = False
        ' Both F1 and Shift+F1 first look for a topic under the pointer; only plain F1 falls back
        ' to the containing form's own topic, so Shift+F1 with no hit leaves Handled False.
        If e.KeyData = (Keys.F1 Or Keys.Shift) OrElse _
           e.KeyData = Keys.F1 Then
            FindControlUnderMousePointer(parentControl, prefix, e)
            If e.Handled Then Exit Sub
            If TypeOf parentControl Is System.Windows.Forms.TabPage Then
                ' The parent of a TabPage is not the form -- it's the TabControl -- so we have to do a special
                ' searching for the control under the pointer.
                FindControlUnderMousePointer(GetContainingForm(parentControl), prefix, e)
            End If
            If e.Handled Then Exit Sub
            If e.KeyData = Keys.F1 Then
                ' The form itself goes through GetHelpSubFile, so its Tag or Name picks the page,
                ' and Handled is set even when that name is empty.
                Dim filename As String = GetHelpSubFile(GetContainingForm(parentControl), prefix)
                MyShowHelp(GetContainingForm(parentControl), GetHelpFileName(filename), filename)
                BringContainingFormToFront(parentControl)
                e.Handled = True
            End If
        End If
    End Sub

    Private Shared Sub FindControlUnderMousePointer(ByVal parentControl As Control, _
                                        ByVal prefix As String, _
                                        ByVal e As KeyEventArgs)
        Dim theControl As Control
        Dim helpItems As MyControlCollection = su.GetControlsOnControl(parentControl)
        Dim mouseLoc As Point
        mouseLoc = Cursor.Position
        ' Controls are tried in the collection's order, and the first one whose bounds hold the
        ' pointer and that yields a non-empty topic wins; container types and the toolbar dock
        ' area are never matched themselves.
        For Each theControl In helpItems
            If Not TypeOf theControl Is TabControl AndAlso _
               Not TypeOf theControl Is TabPage AndAlso _
               Not TypeOf theControl Is GroupBox AndAlso _
               Not TypeOf theControl Is Panel AndAlso _
               Not TypeOf theControl Is MdiClient AndAlso _
               theControl.ToString <> "Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea" Then
                If TypeOf theControl Is ToolBar Then
                    HelpForRegularToolBarButton(CType(theControl, ToolBar), prefix, e)
                    If e.Handled Then Exit Sub
                ElseIf theControl.Visible Then
                    Dim localmouse As Point = theControl.PointToClient(mouseLoc)
                    ' Bounds are checked in the control's client coordinates with strict tests, so
                    ' on a 100 by 20 control a pointer at local (0, 5) misses.
                    If localmouse.X > 0 AndAlso _
                       localmouse.X < theControl.Width AndAlso _
                       localmouse.Y > 0 AndAlso _
                       localmouse.Y < theControl.Height Then
                        Dim filename As String = GetHelpSubFile(theControl, prefix)
                        If filename <> "" Then
                            MyShowHelp(GetContainingForm(parentControl), GetHelpFileName(filename), filename)
                            BringContainingFormToFront(parentControl)
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next theControl
    End Sub

    Public Shared Sub HandleHelpRequestedGEHandler( _
                      ByVal helpPrefix As String, _
                      ByVal sender As Object, _
                      ByVal hlpevent As HelpEventArgs)
        Try
            Dim theControl As Control = DirectCast(sender, Control)
            ' This HelpRequested event handler also does title bar click help
            ' (MouseButtons.Left).
            If Control.MouseButtons = MouseButtons.Left Then
                Dim filename As String = GetHelpSubFile(theControl, helpPrefix)
                MyShowHelp(GetContainingForm(theControl), GetHelpFileName(filename), filename)
                hlpevent.Handled = True
            End If
            BringContainingFormToFront(theControl)
        Catch ex As Exception
            GEHandler(ex)
        End Try
    End Sub

    Public Shared Sub BringContainingFormToFront(ByVal aControl As Control)
        Dim parent As Form = GetContainingForm(aControl)
        If parent IsNot Nothing Then parent.BringToFront()
    End Sub

    ''' <summary>
    ''' Walks up Parent links until it meets a Form; a control on no form gives Nothing, which
    ''' BringContainingFormToFront checks before use.
    ''' </summary>
    Public Shared Function GetContainingForm(ByVal aControl As Control) As Form
        Dim parent As Control = aControl
        While parent IsNot Nothing AndAlso Not TypeOf parent Is Form
            parent = parent.Parent
        End While
        Return DirectCast(parent, Form)
    End Function


    Public Shared Sub AddHelpRequestedHandlers(ByVal theForm As Form, _
                                                ByVal HandleHelpRequested As HelpEventHandler)
        Dim theControl As Control
        ' Add the help event here for all controls that need the helpprovider and the help namespace
        ' to call it.
        Dim helpItems As MyControlCollection = su.GetControlsOnControl(theForm)
        Dim KeepControl As Boolean
        For Each theControl In helpItems
            KeepControl = False
            ' A "see-" tag attaches the handler even to a Panel or TabControl, which are otherwise
            ' left out; all other collected controls get it.
            If theControl.Tag IsNot Nothing AndAlso CStr(theControl.Tag).StartsWith("see-") Then
                KeepControl = True
            ElseIf Not TypeOf theControl Is Panel AndAlso _
                Not TypeOf theControl Is TabControl Then
                KeepControl = True
            End If
            If KeepControl Then
                AddHandler theControl.HelpRequested, HandleHelpRequested
            End If
        Next
    End Sub

    Public Shared Sub ShowByControl( _
                            ByVal aControl As Control, _
                            ByVal prefix As String)
        Dim strFileName As String = GetHelpSubFile( _
                            aControl, prefix)
        ' An empty topic is passed on as is, because MyShowHelp checks only the help file name.
        MyShowHelp(GetContainingForm(aControl), GetHelpFileName(strFileName), strFileName)
        BringContainingFormToFront(aControl)
    End Sub

    Public Shared Sub ShowByContextID(ByVal parentControl As Control, _
                                       ByVal strContextID As String)
        InitializeAsNeeded()
        Dim filename As String = mContextHelper.HtmFileNameFromContextID(strContextID)
        MyShowHelp(parentControl, GetHelpFileName(filename), filename)
    End Sub

    Public Shared Sub ShowByFileName(ByVal parentControl As Control, _
                                      ByVal htmFileName As String)
        ' No context lookup happens here, so the name may carry a folder; only its base name
        ' decides which help file is used.
        MyShowHelp(parentControl, GetHelpFileName(htmFileName), htmFileName)
    End Sub

End Class
End Namespace
