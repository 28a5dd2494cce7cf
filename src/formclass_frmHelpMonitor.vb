Option Compare Text

Namespace ClassLibrary1
<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Public Class formclass_frmHelpMonitor
    Implements rr.AmosForm

	Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

	Private MeIsLoaded As Boolean = False
	Private CurrentF As System.Windows.Forms.Form
	Private PreviousF As System.Windows.Forms.Form
	Private PreviousC As System.Windows.Forms.Control
	Const ColorPlain As Integer = &H8000000F
	Const ColorHighlight As Integer = &H80000018
	Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
	Public HelpMonitorControl As Control
	Private ControlsOnList As IntegerCollection ' the controls actually put onto the list
	Private ListPositions As IntegerCollection ' the positions of the controls on the list
	Private Sub really_bring_to_top_noactivate(ByVal F As Form, ByVal topmost_Renamed As Boolean)
		
		'UPGRADE_WARNING: Couldn't resolve default property of object F.Handle. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If topmost_Renamed = True Then
			' -1 places the window in the topmost band and -2 takes it out again. Flags &H50
			' combine SWP_NOACTIVATE and SWP_SHOWWINDOW, so the monitor never takes focus from the
			' form it is watching. Passing its own position and size leaves it where it is.
			SetWindowPos(F.Handle.ToInt32, -1, F.Left, F.Top, F.Width, F.Height, &H50)
		Else
			SetWindowPos(F.Handle.ToInt32, -2, F.Left, F.Top, F.Width, F.Height, &H50)
		End If
	End Sub
	
	Private Sub checkKeepOnTop_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles checkKeepOnTop.CheckStateChanged
		Try
			
			' Load sets the check box before MeIsLoaded is True, so this handler ignores that
			' first change.
			If MeIsLoaded = False Then Exit Sub
			
			If checkKeepOnTop.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				really_bring_to_top_noactivate(Me, False)
			Else
				really_bring_to_top_noactivate(Me, True)
			End If
		Catch ex As System.Exception
			GEHandler(ex)
		End Try
	End Sub
	
	Private Sub formclass_frmHelpMonitor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			
			' This overrides the designer interval of 1, so the monitor polls every 100 ms.
			Timer1.Interval = 100
			Timer1.Enabled = True
			checkKeepOnTop.CheckState = System.Windows.Forms.CheckState.Checked
			' The handler ignores that change during set-up, so the window is put on top here.
			really_bring_to_top_noactivate(Me, True)
			
			rr.LocalizeControls(Me)
			
			' This is set last so that change handlers fired during set-up stay inert.
			MeIsLoaded = True
		Catch ex As System.Exception
			GEHandler(ex)
		End Try
	End Sub
	
	Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
		Try
			
			If MeIsLoaded = False Then Exit Sub
			
			If List1.SelectedIndex <> -1 Then
				If Not CurrentF Is Nothing Then
					' ControlsOnList maps a list index to an index in CurrentF.Controls. Only
					' top-level controls of the form are covered.
					SetControlIDs(CurrentF.Controls.Item(ControlsOnList.Item(List1.SelectedIndex)))
				End If
			End If
		Catch ex As System.Exception
			GEHandler(ex)
		End Try
	End Sub
	
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Try
			
			Dim i As Integer
			Dim mysel As Integer
			Dim C As System.Windows.Forms.Control
			
			' we keep track of current focused form and control
			' but we ignore  frmrr, to make using easier
			If System.Windows.Forms.Form.ActiveForm Is Nothing Then Exit Sub
			'UPGRADE_WARNING: Couldn't resolve default property of object Screen.ActiveForm. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If System.Windows.Forms.Form.ActiveForm Is Me Then Exit Sub
			' The monitor's own window is never taken as CurrentF, so clicking in it keeps the
			' watched form.
			CurrentF = System.Windows.Forms.Form.ActiveForm
			C = HelpMonitorControl
			
			' Nothing refreshes until HelpMonitorControl or the active form differs from the one
			' seen on the last tick, so the list always belongs to CurrentF.
			If C Is PreviousC AndAlso CurrentF Is PreviousF Then
				' no change detected since last time
				Exit Sub
			End If
			
			If CurrentF Is PreviousF = False Then
				' form has changed
				
				' new form so we must set and clear all text items
				' and try to set a caption property to identify the active control
				FormCaption.Text = CurrentF.Text
				FormHelpID.Text = CStr(CContextHelper.GetHelpID(CurrentF))
				List1.Enabled = False
				List1.Items.Clear()
				ControlsOnList = New IntegerCollection
				ListPositions = New IntegerCollection
				For i = 0 To CurrentF.Controls.Count - 1
					Dim Description As String
					'UPGRADE_WARNING: Couldn't resolve default property of object DescriptiveString(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Description = DescriptiveString(CurrentF.Controls(i))
					' Controls with no caption or with resource ID "999" are left off the list.
					If Description <> "" And GetResourceID(CurrentF.Controls(i)) <> "999" Then
						List1.Items.Add(Description)
						ControlsOnList.Add(i)
						'UPGRADE_WARNING: Couldn't resolve default property of object CurrentF.Controls(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If CurrentF.Controls(i) Is C Then
							' If the watched control is not listed, mysel stays 0 and the first
							' entry is selected.
							mysel = List1.Items.Count - 1
						End If
						' ListPositions holds a 1-based list position per control index, or 0 when
						' the control is not listed. For example, controls 0, 1, 2 with 1 skipped
						' give 1, 0, 2, so the lookup below yields -1 and clears the selection.
						ListPositions.Add(List1.Items.Count)
					Else
						ListPositions.Add(0)
					End If
				Next 
				If List1.Items.Count > 0 Then
					List1.SelectedIndex = mysel
				End If
				List1.Enabled = True
			End If
			
			'** Check current control with resource ID
			For i = 0 To CurrentF.Controls.Count - 1
				'UPGRADE_WARNING: Couldn't resolve default property of object CurrentF.Controls(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If CurrentF.Controls(i) Is C Then
					'UPGRADE_WARNING: Couldn't resolve default property of object ListPositions.Item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					List1.SelectedIndex = ListPositions.Item(i) - 1
				End If
			Next 
			
			PreviousF = CurrentF
			PreviousC = C
		Catch ex As System.Exception
			GEHandler(ex)
		End Try
	End Sub
	
	''' <summary>
	''' This returns "" when reading Text fails.
	''' </summary>
	Function DescriptiveString(ByVal C As Control) As String
		DescriptiveString = ""
		
		On Error GoTo L0
		
		DescriptiveString = C.Text
L0: 
	End Function
	''' <summary>
	''' An ID of 0 is shown as an empty string.
	''' </summary>
	Function GetResourceID(ByVal C As Control) As String
		Dim i As Integer
		i = rr.MakeResourceID(C)
		If i = 0 Then
			GetResourceID = ""
		Else
			GetResourceID = CStr(i)
		End If
	End Function
	Sub SetControlIDs(ByVal C As Control)
		'UPGRADE_WARNING: Couldn't resolve default property of object DescriptiveString(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		ControlCaption.Text = DescriptiveString(C)
		ResourceID.Text = GetResourceID(C)
	End Sub
	
	Function GetTooltipProvider() As System.Windows.Forms.ToolTip Implements rr.AmosForm.GetTooltipProvider
		GetTooltipProvider = Nothing
	End Function
End Class
End Namespace
