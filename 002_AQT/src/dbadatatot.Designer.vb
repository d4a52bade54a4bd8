<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbadatatot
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
	Public WithEvents statmsg As System.Windows.Forms.StatusStrip
	Public WithEvents txtfooter As System.Windows.Forms.TextBox
	Public WithEvents comhelp As System.Windows.Forms.Button
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents comcan As System.Windows.Forms.Button
	Public WithEvents frame1 As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.statmsg = New System.Windows.Forms.StatusStrip
		Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
		Me.txtfooter = New System.Windows.Forms.TextBox
		Me.frame1 = New System.Windows.Forms.Panel
		Me.comhelp = New System.Windows.Forms.Button
		Me.comok = New System.Windows.Forms.Button
		Me.comcan = New System.Windows.Forms.Button
		Me.xg = New Xceed.Grid.GridControl
		Me.dataRowTemplate1 = New Xceed.Grid.DataRow
		Me.GroupByRow1 = New Xceed.Grid.GroupByRow
		Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
		Me.ckbTextRow = New System.Windows.Forms.CheckBox
		Me.chkscoll = New System.Windows.Forms.CheckBox
		Me.statmsg.SuspendLayout()
		Me.frame1.SuspendLayout()
		CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'statmsg
		'
		Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
		Me.statmsg.Location = New System.Drawing.Point(0, 484)
		Me.statmsg.Name = "statmsg"
		Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
		Me.statmsg.Size = New System.Drawing.Size(595, 22)
		Me.statmsg.TabIndex = 9
		'
		'ToolStripStatusLabel1
		'
		Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
		Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
		'
		'txtfooter
		'
		Me.txtfooter.AcceptsReturn = True
		Me.txtfooter.BackColor = System.Drawing.SystemColors.Window
		Me.txtfooter.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtfooter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtfooter.Location = New System.Drawing.Point(9, 348)
		Me.txtfooter.MaxLength = 0
		Me.txtfooter.Multiline = True
		Me.txtfooter.Name = "txtfooter"
		Me.txtfooter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtfooter.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtfooter.Size = New System.Drawing.Size(574, 80)
		Me.txtfooter.TabIndex = 5
		'
		'frame1
		'
		Me.frame1.BackColor = System.Drawing.SystemColors.Control
		Me.frame1.Controls.Add(Me.comhelp)
		Me.frame1.Controls.Add(Me.comok)
		Me.frame1.Controls.Add(Me.comcan)
		Me.frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frame1.Location = New System.Drawing.Point(9, 434)
		Me.frame1.Name = "frame1"
		Me.frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frame1.Size = New System.Drawing.Size(586, 47)
		Me.frame1.TabIndex = 1
		Me.frame1.Text = "FramePlus1"
		'
		'comhelp
		'
		Me.comhelp.BackColor = System.Drawing.SystemColors.Control
		Me.comhelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.comhelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comhelp.Location = New System.Drawing.Point(269, 9)
		Me.comhelp.Name = "comhelp"
		Me.comhelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comhelp.Size = New System.Drawing.Size(94, 29)
		Me.comhelp.TabIndex = 10
		Me.comhelp.Text = "Help"
		Me.comhelp.UseVisualStyleBackColor = True
		'
		'comok
		'
		Me.comok.BackColor = System.Drawing.SystemColors.Control
		Me.comok.Cursor = System.Windows.Forms.Cursors.Default
		Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comok.Location = New System.Drawing.Point(0, 9)
		Me.comok.Name = "comok"
		Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comok.Size = New System.Drawing.Size(94, 29)
		Me.comok.TabIndex = 3
		Me.comok.Text = "OK"
		Me.comok.UseVisualStyleBackColor = True
		'
		'comcan
		'
		Me.comcan.BackColor = System.Drawing.SystemColors.Control
		Me.comcan.Cursor = System.Windows.Forms.Cursors.Default
		Me.comcan.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comcan.Location = New System.Drawing.Point(480, 9)
		Me.comcan.Name = "comcan"
		Me.comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comcan.Size = New System.Drawing.Size(94, 29)
		Me.comcan.TabIndex = 2
		Me.comcan.Text = "Cancel"
		Me.comcan.UseVisualStyleBackColor = True
		'
		'xg
		'
		Me.xg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.xg.DataRowTemplate = Me.dataRowTemplate1
		Me.xg.FixedHeaderRows.Add(Me.GroupByRow1)
		Me.xg.FixedHeaderRows.Add(Me.ColumnManagerRow1)
		Me.xg.Location = New System.Drawing.Point(9, 9)
		Me.xg.Name = "xg"
		Me.xg.SingleClickEdit = True
		Me.xg.Size = New System.Drawing.Size(574, 300)
		Me.xg.TabIndex = 10
		'
		'ckbTextRow
		'
		Me.ckbTextRow.AutoSize = True
		Me.ckbTextRow.Location = New System.Drawing.Point(12, 319)
		Me.ckbTextRow.Name = "ckbTextRow"
		Me.ckbTextRow.Size = New System.Drawing.Size(115, 19)
		Me.ckbTextRow.TabIndex = 11
		Me.ckbTextRow.Text = "Show as text row"
		Me.ckbTextRow.UseVisualStyleBackColor = True
		'
		'chkscoll
		'
		Me.chkscoll.AutoSize = True
		Me.chkscoll.Checked = True
		Me.chkscoll.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkscoll.Location = New System.Drawing.Point(192, 319)
		Me.chkscoll.Name = "chkscoll"
		Me.chkscoll.Size = New System.Drawing.Size(180, 19)
		Me.chkscoll.TabIndex = 12
		Me.chkscoll.Text = "Show when group collapsed?"
		Me.chkscoll.UseVisualStyleBackColor = True
		'
		'dbadatatot
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(595, 506)
		Me.Controls.Add(Me.chkscoll)
		Me.Controls.Add(Me.ckbTextRow)
		Me.Controls.Add(Me.txtfooter)
		Me.Controls.Add(Me.xg)
		Me.Controls.Add(Me.statmsg)
		Me.Controls.Add(Me.frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dbadatatot"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Group Calculations"
		Me.statmsg.ResumeLayout(False)
		Me.statmsg.PerformLayout()
		Me.frame1.ResumeLayout(False)
		CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ckbTextRow As System.Windows.Forms.CheckBox
	Friend WithEvents chkscoll As System.Windows.Forms.CheckBox
	Private WithEvents xg As Xceed.Grid.GridControl
	Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
	Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
	Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
#End Region
End Class
