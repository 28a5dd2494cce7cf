Namespace ClassLibrary1
Partial Class formclass_frmAbout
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCopyrights As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents AboutLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formclass_frmAbout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCopyrights = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.AboutLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdCopyrights
        '
        Me.cmdCopyrights.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopyrights.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopyrights.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopyrights.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopyrights.Location = New System.Drawing.Point(240, 144)
        Me.cmdCopyrights.Name = "cmdCopyrights"
        Me.cmdCopyrights.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopyrights.Size = New System.Drawing.Size(105, 33)
        Me.cmdCopyrights.TabIndex = 1
        Me.cmdCopyrights.Tag = "/0/3461/View additional copyright information"
        Me.cmdCopyrights.Text = "&Copyrights"
        Me.ToolTip1.SetToolTip(Me.cmdCopyrights, "View additional copyright information")
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(240, 104)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(105, 33)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Tag = "/58/3462/Save changes and close"
        Me.cmdOK.Text = "&OK"
        Me.ToolTip1.SetToolTip(Me.cmdOK, "Save changes and close")
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(276, 32)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(32, 32)
        Me.Image1.TabIndex = 6
        Me.Image1.TabStop = False
        Me.Image1.Tag = "//999/"
        '
        'AboutLabel
        '
        Me.AboutLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AboutLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AboutLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AboutLabel.Location = New System.Drawing.Point(24, 24)
        Me.AboutLabel.Name = "AboutLabel"
        Me.AboutLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AboutLabel.Size = New System.Drawing.Size(248, 161)
        Me.AboutLabel.TabIndex = 3
        Me.AboutLabel.Tag = "///"
        Me.AboutLabel.Text = "Label2"
        '
        'formclass_frmAbout
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(361, 191)
        Me.Controls.Add(Me.cmdCopyrights)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.AboutLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(349, 182)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formclass_frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "/3460"
        Me.Text = "About Zenrara"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
