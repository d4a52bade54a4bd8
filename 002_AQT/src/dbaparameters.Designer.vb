<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dbaparameters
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
	Public WithEvents cmbind As System.Windows.Forms.ComboBox
	Public WithEvents chkparms As System.Windows.Forms.CheckBox
	Public WithEvents comhelp As System.Windows.Forms.Button
	Public WithEvents comcan As System.Windows.Forms.Button
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents fp As System.Windows.Forms.Panel
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmbind = New System.Windows.Forms.ComboBox
		Me.chkparms = New System.Windows.Forms.CheckBox
		Me.fp = New System.Windows.Forms.Panel
		Me.comdel = New System.Windows.Forms.Button
		Me.comhelp = New System.Windows.Forms.Button
		Me.comcan = New System.Windows.Forms.Button
		Me.comok = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.xg = New Xceed.Grid.GridControl
		Me.dataRowTemplate1 = New Xceed.Grid.DataRow
		Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
		Me.InsertionRow1 = New Xceed.Grid.InsertionRow
		Me.chksave = New System.Windows.Forms.CheckBox
		fp.SuspendLayout()
		CType(xg, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(InsertionRow1, System.ComponentModel.ISupportInitialize).BeginInit()
		SuspendLayout()
		cmbind.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmbind.BackColor = System.Drawing.SystemColors.Window
		cmbind.Cursor = System.Windows.Forms.Cursors.Default
		cmbind.ForeColor = System.Drawing.SystemColors.WindowText
		cmbind.Location = New System.Drawing.Point(426, 7)
		cmbind.Name = "cmbind"
		cmbind.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmbind.Size = New System.Drawing.Size(67, 23)
		cmbind.TabIndex = 6
		chkparms.AutoSize = True
		chkparms.BackColor = System.Drawing.SystemColors.Control
		chkparms.Cursor = System.Windows.Forms.Cursors.Default
		chkparms.ForeColor = System.Drawing.SystemColors.ControlText
		chkparms.Location = New System.Drawing.Point(12, 9)
		chkparms.Name = "chkparms"
		chkparms.RightToLeft = System.Windows.Forms.RightToLeft.No
		chkparms.Size = New System.Drawing.Size(123, 19)
		chkparms.TabIndex = 4
		chkparms.Text = "Enable Parameters"
		chkparms.UseVisualStyleBackColor = False
		fp.BackColor = System.Drawing.SystemColors.Control
		fp.Controls.Add(comdel)
		fp.Controls.Add(comhelp)
		fp.Controls.Add(comcan)
		fp.Controls.Add(comok)
		fp.Cursor = System.Windows.Forms.Cursors.Default
		fp.Dock = System.Windows.Forms.DockStyle.Bottom
		fp.ForeColor = System.Drawing.SystemColors.ControlText
		fp.Location = New System.Drawing.Point(0, 414)
		fp.Name = "fp"
		fp.RightToLeft = System.Windows.Forms.RightToLeft.No
		fp.Size = New System.Drawing.Size(505, 47)
		fp.TabIndex = 1
		comdel.BackColor = System.Drawing.SystemColors.Control
		comdel.Cursor = System.Windows.Forms.Cursors.Default
		comdel.ForeColor = System.Drawing.SystemColors.ControlText
		comdel.Location = New System.Drawing.Point(125, 9)
		comdel.Name = "comdel"
		comdel.RightToLeft = System.Windows.Forms.RightToLeft.No
		comdel.Size = New System.Drawing.Size(76, 29)
		comdel.TabIndex = 8
		comdel.Text = "Delete"
		comdel.UseVisualStyleBackColor = True
		comhelp.BackColor = System.Drawing.SystemColors.Control
		comhelp.Cursor = System.Windows.Forms.Cursors.Default
		comhelp.ForeColor = System.Drawing.SystemColors.ControlText
		comhelp.Location = New System.Drawing.Point(227, 9)
		comhelp.Name = "comhelp"
		comhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		comhelp.Size = New System.Drawing.Size(76, 29)
		comhelp.TabIndex = 7
		comhelp.Text = "Help"
		comhelp.UseVisualStyleBackColor = True
		comcan.BackColor = System.Drawing.SystemColors.Control
		comcan.Cursor = System.Windows.Forms.Cursors.Default
		comcan.DialogResult = System.Windows.Forms.DialogResult.Cancel
		comcan.ForeColor = System.Drawing.SystemColors.ControlText
		comcan.Location = New System.Drawing.Point(325, 9)
		comcan.Name = "comcan"
		comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
		comcan.Size = New System.Drawing.Size(76, 29)
		comcan.TabIndex = 3
		comcan.Text = "Cancel"
		comcan.UseVisualStyleBackColor = True
		comok.BackColor = System.Drawing.SystemColors.Control
		comok.Cursor = System.Windows.Forms.Cursors.Default
		comok.ForeColor = System.Drawing.SystemColors.ControlText
		comok.Location = New System.Drawing.Point(19, 9)
		comok.Name = "comok"
		comok.RightToLeft = System.Windows.Forms.RightToLeft.No
		comok.Size = New System.Drawing.Size(76, 29)
		comok.TabIndex = 2
		comok.Text = "OK"
		comok.UseVisualStyleBackColor = True
		Label1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Label1.AutoSize = True
		Label1.BackColor = System.Drawing.SystemColors.Control
		Label1.Cursor = System.Windows.Forms.Cursors.Default
		Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Label1.Location = New System.Drawing.Point(283, 10)
		Label1.Name = "Label1"
		Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Label1.Size = New System.Drawing.Size(137, 15)
		Label1.TabIndex = 5
		Label1.Text = "Indicate parameters with"
		xg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		xg.DataRowTemplate = Me.dataRowTemplate1
		xg.FixedHeaderRows.Add(Me.ColumnManagerRow1)
		xg.FooterRows.Add(Me.InsertionRow1)
		xg.Location = New System.Drawing.Point(9, 40)
		xg.Name = "xg"
		xg.Size = New System.Drawing.Size(483, 343)
		xg.TabIndex = 7
		chksave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		chksave.AutoSize = True
		chksave.BackColor = System.Drawing.SystemColors.Control
		chksave.Cursor = System.Windows.Forms.Cursors.Default
		chksave.ForeColor = System.Drawing.SystemColors.ControlText
		chksave.Location = New System.Drawing.Point(9, 390)
		chksave.Name = "chksave"
		chksave.RightToLeft = System.Windows.Forms.RightToLeft.No
		chksave.Size = New System.Drawing.Size(271, 19)
		chksave.TabIndex = 8
		chksave.Text = "Remember parameter values between sessions"
		chksave.UseVisualStyleBackColor = False
		Me.AcceptButton = Me.comok
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.comcan
		Me.ClientSize = New System.Drawing.Size(505, 461)
		Me.Controls.Add(chksave)
		Me.Controls.Add(xg)
		Me.Controls.Add(cmbind)
		Me.Controls.Add(chkparms)
		Me.Controls.Add(fp)
		Me.Controls.Add(Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(4, 30)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dbaparameters"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "User-Defined Parameters"
		fp.ResumeLayout(False)
		CType(xg, System.ComponentModel.ISupportInitialize).EndInit()
		CType(dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(InsertionRow1, System.ComponentModel.ISupportInitialize).EndInit()
		ResumeLayout(False)
		PerformLayout()
	End Sub
	Public WithEvents comdel As System.Windows.Forms.Button
	Private WithEvents xg As Xceed.Grid.GridControl
	Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
	Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
	Private WithEvents InsertionRow1 As Xceed.Grid.InsertionRow
	Public WithEvents chksave As System.Windows.Forms.CheckBox
#End Region
End Class
