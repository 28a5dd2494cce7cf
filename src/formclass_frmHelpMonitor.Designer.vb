Namespace ClassLibrary1
Partial Public Class formclass_frmHelpMonitor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	Public WithEvents _Label1_5 As System.Windows.Forms.Label
	Public WithEvents _Label1_0 As System.Windows.Forms.Label
	Public WithEvents ResourceID As System.Windows.Forms.TextBox
	Public WithEvents FormHelpID As System.Windows.Forms.TextBox
	Public WithEvents ControlCaption As System.Windows.Forms.TextBox
	Public WithEvents FormCaption As System.Windows.Forms.TextBox
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents checkKeepOnTop As System.Windows.Forms.CheckBox
	Public WithEvents _Label1_4 As System.Windows.Forms.Label
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
	'Warning!!! DO NOT MODIFY OR DELETE the following procedure
	'This procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formclass_frmHelpMonitor))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ResourceID = New System.Windows.Forms.TextBox
		Me.FormHelpID = New System.Windows.Forms.TextBox
		Me.ControlCaption = New System.Windows.Forms.TextBox
		Me.FormCaption = New System.Windows.Forms.TextBox
		Me.List1 = New System.Windows.Forms.ListBox
		Me.checkKeepOnTop = New System.Windows.Forms.CheckBox
		Me.Timer1 = New System.Windows.Forms.Timer(components)
		Me._Label1_0 = New System.Windows.Forms.Label
		Me._Label1_5 = New System.Windows.Forms.Label
		Me._Label1_4 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ResourceID.AcceptsReturn = True
		Me.ResourceID.AutoSize = False
		Me.ResourceID.BackColor = System.Drawing.SystemColors.Control
		Me.ResourceID.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ResourceID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ResourceID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ResourceID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ResourceID.Location = New System.Drawing.Point(0, 72)
		Me.ResourceID.MaxLength = 0
		Me.ResourceID.Name = "ResourceID"
		Me.ResourceID.ReadOnly = True
		Me.ResourceID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ResourceID.Size = New System.Drawing.Size(49, 20)
		Me.ResourceID.TabIndex = 7
		Me.ResourceID.Tag = "/0/0/"
		Me.ResourceID.Text = ""
		Me.ResourceID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.FormHelpID.AcceptsReturn = True
		Me.FormHelpID.AutoSize = False
		Me.FormHelpID.BackColor = System.Drawing.SystemColors.Control
		Me.FormHelpID.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.FormHelpID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.FormHelpID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormHelpID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FormHelpID.Location = New System.Drawing.Point(0, 24)
		Me.FormHelpID.MaxLength = 0
		Me.FormHelpID.Name = "FormHelpID"
		Me.FormHelpID.ReadOnly = True
		Me.FormHelpID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FormHelpID.Size = New System.Drawing.Size(49, 20)
		Me.FormHelpID.TabIndex = 6
		Me.FormHelpID.Tag = "/0/0/"
		Me.FormHelpID.Text = ""
		Me.FormHelpID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ControlCaption.AcceptsReturn = True
		Me.ControlCaption.AutoSize = False
		Me.ControlCaption.BackColor = System.Drawing.SystemColors.Control
		Me.ControlCaption.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ControlCaption.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ControlCaption.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ControlCaption.Location = New System.Drawing.Point(56, 72)
		Me.ControlCaption.MaxLength = 0
		Me.ControlCaption.Name = "ControlCaption"
		Me.ControlCaption.ReadOnly = True
		Me.ControlCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ControlCaption.Size = New System.Drawing.Size(265, 20)
		Me.ControlCaption.TabIndex = 5
		Me.ControlCaption.Tag = "/0/999/"
		Me.ControlCaption.Text = ""
		Me.FormCaption.AcceptsReturn = True
		Me.FormCaption.AutoSize = False
		Me.FormCaption.BackColor = System.Drawing.SystemColors.Control
		Me.FormCaption.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.FormCaption.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormCaption.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FormCaption.Location = New System.Drawing.Point(56, 24)
		Me.FormCaption.MaxLength = 0
		Me.FormCaption.Name = "FormCaption"
		Me.FormCaption.ReadOnly = True
		Me.FormCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FormCaption.Size = New System.Drawing.Size(265, 20)
		Me.FormCaption.TabIndex = 4
		Me.FormCaption.Tag = "/0/999/"
		Me.FormCaption.Text = ""
		Me.List1.BackColor = System.Drawing.SystemColors.Control
		Me.List1.Cursor = System.Windows.Forms.Cursors.Default
		Me.List1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List1.ItemHeight = 14
		Me.List1.Location = New System.Drawing.Point(56, 120)
		Me.List1.Name = "List1"
		Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List1.Size = New System.Drawing.Size(265, 60)
		Me.List1.TabIndex = 3
		Me.List1.Tag = "/0/999/"
		Me.checkKeepOnTop.BackColor = System.Drawing.SystemColors.Control
		Me.checkKeepOnTop.Cursor = System.Windows.Forms.Cursors.Default
		Me.checkKeepOnTop.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.checkKeepOnTop.ForeColor = System.Drawing.SystemColors.ControlText
		Me.checkKeepOnTop.Location = New System.Drawing.Point(56, 200)
		Me.checkKeepOnTop.Name = "checkKeepOnTop"
		Me.checkKeepOnTop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.checkKeepOnTop.Size = New System.Drawing.Size(161, 21)
		Me.checkKeepOnTop.TabIndex = 2
		Me.checkKeepOnTop.Tag = "/0/999/"
		Me.checkKeepOnTop.Text = "&Keep On Top"
		Me.Timer1.Interval = 1
		Me._Label1_0.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_0.Location = New System.Drawing.Point(56, 104)
		Me._Label1_0.Name = "_Label1_0"
		Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_0.Size = New System.Drawing.Size(193, 17)
		Me._Label1_0.TabIndex = 8
		Me._Label1_0.Tag = "//999/"
		Me._Label1_0.Text = "&All captions on form"
		Me._Label1_5.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_5.Location = New System.Drawing.Point(56, 56)
		Me._Label1_5.Name = "_Label1_5"
		Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_5.Size = New System.Drawing.Size(65, 17)
		Me._Label1_5.TabIndex = 1
		Me._Label1_5.Tag = "//999/"
		Me._Label1_5.Text = "Control"
		Me._Label1_4.BackColor = System.Drawing.SystemColors.Control
		Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._Label1_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._Label1_4.Location = New System.Drawing.Point(56, 8)
		Me._Label1_4.Name = "_Label1_4"
		Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Label1_4.Size = New System.Drawing.Size(65, 17)
		Me._Label1_4.TabIndex = 0
		Me._Label1_4.Tag = "//999/"
		Me._Label1_4.Text = "Form"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(333, 224)
		Me.Controls.Add(Me.ResourceID)
		Me.Controls.Add(Me.FormHelpID)
		Me.Controls.Add(Me.ControlCaption)
		Me.Controls.Add(Me.FormCaption)
		Me.Controls.Add(Me.List1)
		Me.Controls.Add(Me.checkKeepOnTop)
		Me.Controls.Add(Me._Label1_0)
		Me.Controls.Add(Me._Label1_5)
		Me.Controls.Add(Me._Label1_4)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(2, 18)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "formclass_frmHelpMonitor"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Tag = "999"
		Me.Text = "Resource IDs"
		Me.ResumeLayout(False)
	End Sub
End Class
End Namespace
