<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaoraoutq
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents menhelp As System.Windows.Forms.Button
	Public WithEvents comsel As System.Windows.Forms.Button
	Public WithEvents txtfunc As System.Windows.Forms.TextBox
	Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
	Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
	Public WithEvents fp As System.Windows.Forms.GroupBox
	Public WithEvents comcan As System.Windows.Forms.Button
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.menhelp = New System.Windows.Forms.Button()
        Me.fp = New System.Windows.Forms.GroupBox()
        Me.comsel = New System.Windows.Forms.Button()
        Me.txtfunc = New System.Windows.Forms.TextBox()
        Me._Option1_1 = New System.Windows.Forms.RadioButton()
        Me._Option1_0 = New System.Windows.Forms.RadioButton()
        Me.comcan = New System.Windows.Forms.Button()
        Me.comok = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.fp.SuspendLayout()
        Me.SuspendLayout()
        '
        'menhelp
        '
        Me.menhelp.BackColor = System.Drawing.SystemColors.Control
        Me.menhelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.menhelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.menhelp.Location = New System.Drawing.Point(149, 209)
        Me.menhelp.Name = "menhelp"
        Me.menhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.menhelp.Size = New System.Drawing.Size(85, 29)
        Me.menhelp.TabIndex = 8
        Me.menhelp.Text = "Help"
        Me.menhelp.UseVisualStyleBackColor = True
        '
        'fp
        '
        Me.fp.BackColor = System.Drawing.SystemColors.Control
        Me.fp.Controls.Add(Me.comsel)
        Me.fp.Controls.Add(Me.txtfunc)
        Me.fp.Controls.Add(Me._Option1_1)
        Me.fp.Controls.Add(Me._Option1_0)
        Me.fp.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fp.ForeColor = System.Drawing.Color.Blue
        Me.fp.Location = New System.Drawing.Point(9, 82)
        Me.fp.Name = "fp"
        Me.fp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fp.Size = New System.Drawing.Size(365, 121)
        Me.fp.TabIndex = 3
        Me.fp.TabStop = False
        Me.fp.Text = "Select Function"
        '
        'comsel
        '
        Me.comsel.AutoSize = True
        Me.comsel.BackColor = System.Drawing.SystemColors.Control
        Me.comsel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsel.Enabled = False
        Me.comsel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comsel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsel.Location = New System.Drawing.Point(169, 84)
        Me.comsel.Name = "comsel"
        Me.comsel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsel.Size = New System.Drawing.Size(57, 25)
        Me.comsel.TabIndex = 7
        Me.comsel.Text = "Select"
        Me.comsel.UseVisualStyleBackColor = True
        '
        'txtfunc
        '
        Me.txtfunc.AcceptsReturn = True
        Me.txtfunc.BackColor = System.Drawing.SystemColors.Window
        Me.txtfunc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtfunc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfunc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtfunc.Location = New System.Drawing.Point(19, 28)
        Me.txtfunc.MaxLength = 0
        Me.txtfunc.Name = "txtfunc"
        Me.txtfunc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtfunc.Size = New System.Drawing.Size(280, 23)
        Me.txtfunc.TabIndex = 6
        '
        '_Option1_1
        '
        Me._Option1_1.AutoSize = True
        Me._Option1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_1.Location = New System.Drawing.Point(19, 86)
        Me._Option1_1.Name = "_Option1_1"
        Me._Option1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_1.Size = New System.Drawing.Size(138, 19)
        Me._Option1_1.TabIndex = 5
        Me._Option1_1.TabStop = True
        Me._Option1_1.Tag = "1"
        Me._Option1_1.Text = "Use existing Function"
        Me._Option1_1.UseVisualStyleBackColor = False
        '
        '_Option1_0
        '
        Me._Option1_0.AutoSize = True
        Me._Option1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Option1_0.Checked = True
        Me._Option1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option1_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Option1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option1_0.Location = New System.Drawing.Point(19, 59)
        Me._Option1_0.Name = "_Option1_0"
        Me._Option1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option1_0.Size = New System.Drawing.Size(134, 19)
        Me._Option1_0.TabIndex = 4
        Me._Option1_0.TabStop = True
        Me._Option1_0.Tag = "0"
        Me._Option1_0.Text = "Create new Function"
        Me._Option1_0.UseVisualStyleBackColor = False
        '
        'comcan
        '
        Me.comcan.BackColor = System.Drawing.SystemColors.Control
        Me.comcan.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcan.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comcan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcan.Location = New System.Drawing.Point(289, 209)
        Me.comcan.Name = "comcan"
        Me.comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcan.Size = New System.Drawing.Size(85, 29)
        Me.comcan.TabIndex = 2
        Me.comcan.Text = "Cancel"
        Me.comcan.UseVisualStyleBackColor = True
        '
        'comok
        '
        Me.comok.BackColor = System.Drawing.SystemColors.Control
        Me.comok.Cursor = System.Windows.Forms.Cursors.Default
        Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comok.Location = New System.Drawing.Point(9, 209)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(85, 29)
        Me.comok.TabIndex = 1
        Me.comok.Text = "OK"
        Me.comok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(365, 66)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'dbaoraoutq
        '
        Me.AcceptButton = Me.comok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.comcan
        Me.ClientSize = New System.Drawing.Size(385, 254)
        Me.Controls.Add(Me.menhelp)
        Me.Controls.Add(Me.fp)
        Me.Controls.Add(Me.comcan)
        Me.Controls.Add(Me.comok)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaoraoutq"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create DBMS Function"
        Me.fp.ResumeLayout(False)
        Me.fp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
