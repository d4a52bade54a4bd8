<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbacomp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Call Form_Initialize_Renamed()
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
	Public WithEvents _optby_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optby_1 As System.Windows.Forms.RadioButton
	Public WithEvents FramePlus2 As System.Windows.Forms.Panel
	Public WithEvents _txtfile_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtfile_1 As System.Windows.Forms.TextBox
	Public WithEvents _comsel_1 As System.Windows.Forms.Button
	Public WithEvents _cmbdbs_1 As System.Windows.Forms.ComboBox
	Public WithEvents txtdbs As System.Windows.Forms.TextBox
	Public WithEvents lblinfo1 As System.Windows.Forms.Label
	Public WithEvents lblinfo2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents _frmcomp_0 As System.Windows.Forms.Panel
	Public WithEvents comabort As System.Windows.Forms.Button
	Public WithEvents statmsg As System.Windows.Forms.StatusStrip
	Public dlgOpen As System.Windows.Forms.OpenFileDialog
	Public dlgSave As System.Windows.Forms.SaveFileDialog
	Public dlgFont As System.Windows.Forms.FontDialog
	Public dlgColor As System.Windows.Forms.ColorDialog
	Public dlgPrint As System.Windows.Forms.PrintDialog
	Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mens As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menc As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mene As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menpd As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menprintt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menprev As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mennext As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._frmcomp_0 = New System.Windows.Forms.Panel
		Me.FramePlus2 = New System.Windows.Forms.Panel
		Me._optby_0 = New System.Windows.Forms.RadioButton
		Me._optby_1 = New System.Windows.Forms.RadioButton
		Me._txtfile_0 = New System.Windows.Forms.TextBox
		Me._txtfile_1 = New System.Windows.Forms.TextBox
		Me._comsel_1 = New System.Windows.Forms.Button
		Me._cmbdbs_1 = New System.Windows.Forms.ComboBox
		Me.txtdbs = New System.Windows.Forms.TextBox
		Me.lblinfo1 = New System.Windows.Forms.Label
		Me.lblinfo2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.comabort = New System.Windows.Forms.Button
		Me.statmsg = New System.Windows.Forms.StatusStrip
		Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
		Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
		Me.dlgSave = New System.Windows.Forms.SaveFileDialog
		Me.dlgFont = New System.Windows.Forms.FontDialog
		Me.dlgColor = New System.Windows.Forms.ColorDialog
		Me.dlgPrint = New System.Windows.Forms.PrintDialog
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.menexit = New System.Windows.Forms.ToolStripMenuItem
		Me.mene = New System.Windows.Forms.ToolStripMenuItem
		Me.mens = New System.Windows.Forms.ToolStripMenuItem
		Me.menc = New System.Windows.Forms.ToolStripMenuItem
		Me.menprintt = New System.Windows.Forms.ToolStripMenuItem
		Me.menpd = New System.Windows.Forms.ToolStripMenuItem
		Me.menprev = New System.Windows.Forms.ToolStripMenuItem
		Me.mennext = New System.Windows.Forms.ToolStripMenuItem
		Me.menhelpt = New System.Windows.Forms.ToolStripMenuItem
		Me.menhelp = New System.Windows.Forms.ToolStripMenuItem
		Me.xgcomp = New Xceed.Grid.GridControl
		Me.dataRowTemplate1 = New Xceed.Grid.DataRow
		Me.GroupByRow1 = New Xceed.Grid.GroupByRow
		Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
		Me._frmcomp_0.SuspendLayout()
		Me.FramePlus2.SuspendLayout()
		Me.statmsg.SuspendLayout()
		Me.MainMenu1.SuspendLayout()
		CType(Me.xgcomp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_frmcomp_0
		'
		Me._frmcomp_0.BackColor = System.Drawing.SystemColors.Control
		Me._frmcomp_0.Controls.Add(Me.FramePlus2)
		Me._frmcomp_0.Controls.Add(Me._txtfile_0)
		Me._frmcomp_0.Controls.Add(Me._txtfile_1)
		Me._frmcomp_0.Controls.Add(Me._comsel_1)
		Me._frmcomp_0.Controls.Add(Me._cmbdbs_1)
		Me._frmcomp_0.Controls.Add(Me.txtdbs)
		Me._frmcomp_0.Controls.Add(Me.lblinfo1)
		Me._frmcomp_0.Controls.Add(Me.lblinfo2)
		Me._frmcomp_0.Controls.Add(Me.Label1)
		Me._frmcomp_0.Controls.Add(Me.Label2)
		Me._frmcomp_0.Controls.Add(Me.Label3)
		Me._frmcomp_0.Controls.Add(Me.Label4)
		Me._frmcomp_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._frmcomp_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmcomp_0.Location = New System.Drawing.Point(9, 35)
		Me._frmcomp_0.Name = "_frmcomp_0"
		Me._frmcomp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._frmcomp_0.Size = New System.Drawing.Size(808, 74)
		Me._frmcomp_0.TabIndex = 3
		'
		'FramePlus2
		'
		Me.FramePlus2.BackColor = System.Drawing.SystemColors.Control
		Me.FramePlus2.Controls.Add(Me._optby_0)
		Me.FramePlus2.Controls.Add(Me._optby_1)
		Me.FramePlus2.Cursor = System.Windows.Forms.Cursors.Default
		Me.FramePlus2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FramePlus2.Location = New System.Drawing.Point(667, 6)
		Me.FramePlus2.Name = "FramePlus2"
		Me.FramePlus2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FramePlus2.Size = New System.Drawing.Size(139, 57)
		Me.FramePlus2.TabIndex = 13
		Me.FramePlus2.Text = "Compare by"
		'
		'_optby_0
		'
		Me._optby_0.AutoSize = True
		Me._optby_0.BackColor = System.Drawing.SystemColors.Control
		Me._optby_0.Checked = True
		Me._optby_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optby_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optby_0.Location = New System.Drawing.Point(6, 5)
		Me._optby_0.Name = "_optby_0"
		Me._optby_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optby_0.Size = New System.Drawing.Size(115, 19)
		Me._optby_0.TabIndex = 15
		Me._optby_0.TabStop = True
		Me._optby_0.Tag = "0"
		Me._optby_0.Text = "Column Number"
		Me._optby_0.UseVisualStyleBackColor = False
		'
		'_optby_1
		'
		Me._optby_1.AutoSize = True
		Me._optby_1.BackColor = System.Drawing.SystemColors.Control
		Me._optby_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optby_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optby_1.Location = New System.Drawing.Point(6, 32)
		Me._optby_1.Name = "_optby_1"
		Me._optby_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optby_1.Size = New System.Drawing.Size(103, 19)
		Me._optby_1.TabIndex = 14
		Me._optby_1.TabStop = True
		Me._optby_1.Tag = "1"
		Me._optby_1.Text = "Column Name"
		Me._optby_1.UseVisualStyleBackColor = False
		'
		'_txtfile_0
		'
		Me._txtfile_0.AcceptsReturn = True
		Me._txtfile_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtfile_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtfile_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtfile_0.Location = New System.Drawing.Point(101, 9)
		Me._txtfile_0.MaxLength = 0
		Me._txtfile_0.Name = "_txtfile_0"
		Me._txtfile_0.ReadOnly = True
		Me._txtfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtfile_0.Size = New System.Drawing.Size(243, 23)
		Me._txtfile_0.TabIndex = 8
		Me._txtfile_0.Tag = "0"
		'
		'_txtfile_1
		'
		Me._txtfile_1.AcceptsReturn = True
		Me._txtfile_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtfile_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtfile_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtfile_1.Location = New System.Drawing.Point(101, 37)
		Me._txtfile_1.MaxLength = 0
		Me._txtfile_1.Name = "_txtfile_1"
		Me._txtfile_1.ReadOnly = True
		Me._txtfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtfile_1.Size = New System.Drawing.Size(243, 23)
		Me._txtfile_1.TabIndex = 7
		Me._txtfile_1.Tag = "1"
		'
		'_comsel_1
		'
		Me._comsel_1.BackColor = System.Drawing.SystemColors.Control
		Me._comsel_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._comsel_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._comsel_1.Location = New System.Drawing.Point(348, 37)
		Me._comsel_1.Name = "_comsel_1"
		Me._comsel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._comsel_1.Size = New System.Drawing.Size(29, 20)
		Me._comsel_1.TabIndex = 6
		Me._comsel_1.Tag = "1"
		Me._comsel_1.Text = "..."
		Me._comsel_1.UseVisualStyleBackColor = True
		'
		'_cmbdbs_1
		'
		Me._cmbdbs_1.BackColor = System.Drawing.SystemColors.Window
		Me._cmbdbs_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmbdbs_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._cmbdbs_1.Location = New System.Drawing.Point(500, 37)
		Me._cmbdbs_1.Name = "_cmbdbs_1"
		Me._cmbdbs_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmbdbs_1.Size = New System.Drawing.Size(159, 23)
		Me._cmbdbs_1.TabIndex = 5
		'
		'txtdbs
		'
		Me.txtdbs.AcceptsReturn = True
		Me.txtdbs.BackColor = System.Drawing.SystemColors.Window
		Me.txtdbs.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtdbs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtdbs.Location = New System.Drawing.Point(500, 9)
		Me.txtdbs.MaxLength = 0
		Me.txtdbs.Name = "txtdbs"
		Me.txtdbs.ReadOnly = True
		Me.txtdbs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtdbs.Size = New System.Drawing.Size(159, 23)
		Me.txtdbs.TabIndex = 4
		'
		'lblinfo1
		'
		Me.lblinfo1.BackColor = System.Drawing.Color.Transparent
		Me.lblinfo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblinfo1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblinfo1.Location = New System.Drawing.Point(386, 9)
		Me.lblinfo1.Name = "lblinfo1"
		Me.lblinfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblinfo1.Size = New System.Drawing.Size(85, 20)
		Me.lblinfo1.TabIndex = 17
		'
		'lblinfo2
		'
		Me.lblinfo2.BackColor = System.Drawing.Color.Transparent
		Me.lblinfo2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblinfo2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblinfo2.Location = New System.Drawing.Point(386, 37)
		Me.lblinfo2.Name = "lblinfo2"
		Me.lblinfo2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblinfo2.Size = New System.Drawing.Size(85, 20)
		Me.lblinfo2.TabIndex = 16
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(17, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(77, 20)
		Me.Label1.TabIndex = 12
		Me.Label1.Text = "Compare"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(17, 37)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(77, 20)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "To"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(482, 12)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(20, 20)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "in"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(482, 40)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(20, 20)
		Me.Label4.TabIndex = 9
		Me.Label4.Text = "in"
		'
		'comabort
		'
		Me.comabort.BackColor = System.Drawing.SystemColors.Control
		Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
		Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comabort.Location = New System.Drawing.Point(712, 37)
		Me.comabort.Name = "comabort"
		Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comabort.Size = New System.Drawing.Size(76, 24)
		Me.comabort.TabIndex = 1
		Me.comabort.Text = "Abort"
		Me.comabort.UseVisualStyleBackColor = False
		Me.comabort.Visible = False
		'
		'statmsg
		'
		Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
		Me.statmsg.Location = New System.Drawing.Point(0, 469)
		Me.statmsg.Name = "statmsg"
		Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
		Me.statmsg.Size = New System.Drawing.Size(829, 22)
		Me.statmsg.TabIndex = 0
		'
		'ToolStripStatusLabel1
		'
		Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
		Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
		Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
		'
		'MainMenu1
		'
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menexit, Me.mene, Me.menprintt, Me.menprev, Me.mennext, Me.menhelpt})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
		Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
		Me.MainMenu1.Size = New System.Drawing.Size(829, 24)
		Me.MainMenu1.TabIndex = 4
		'
		'menexit
		'
		Me.menexit.Name = "menexit"
		Me.menexit.Size = New System.Drawing.Size(48, 20)
		Me.menexit.Text = "&Close"
		'
		'mene
		'
		Me.mene.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mens, Me.menc})
		Me.mene.Name = "mene"
		Me.mene.Size = New System.Drawing.Size(39, 20)
		Me.mene.Text = "&Edit"
		'
		'mens
		'
		Me.mens.Name = "mens"
		Me.mens.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
		Me.mens.Size = New System.Drawing.Size(172, 22)
		Me.mens.Text = "Select All"
		'
		'menc
		'
		Me.menc.Name = "menc"
		Me.menc.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
		Me.menc.Size = New System.Drawing.Size(172, 22)
		Me.menc.Text = "Copy Cells"
		'
		'menprintt
		'
		Me.menprintt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menpd})
		Me.menprintt.Name = "menprintt"
		Me.menprintt.Size = New System.Drawing.Size(44, 20)
		Me.menprintt.Text = "&Print"
		'
		'menpd
		'
		Me.menpd.Name = "menpd"
		Me.menpd.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
		Me.menpd.Size = New System.Drawing.Size(167, 22)
		Me.menpd.Text = "Print &Data"
		'
		'menprev
		'
		Me.menprev.Name = "menprev"
		Me.menprev.Size = New System.Drawing.Size(42, 20)
		Me.menprev.Text = "P&rev"
		'
		'mennext
		'
		Me.mennext.Name = "mennext"
		Me.mennext.Size = New System.Drawing.Size(44, 20)
		Me.mennext.Text = "&Next"
		'
		'menhelpt
		'
		Me.menhelpt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp})
		Me.menhelpt.Name = "menhelpt"
		Me.menhelpt.Size = New System.Drawing.Size(44, 20)
		Me.menhelpt.Text = "&Help"
		'
		'menhelp
		'
		Me.menhelp.Name = "menhelp"
		Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
		Me.menhelp.Size = New System.Drawing.Size(118, 22)
		Me.menhelp.Text = "H&elp"
		'
		'xgcomp
		'
		Me.xgcomp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.xgcomp.DataRowTemplate = Me.dataRowTemplate1
		Me.xgcomp.FixedHeaderRows.Add(Me.GroupByRow1)
		Me.xgcomp.FixedHeaderRows.Add(Me.ColumnManagerRow1)
		Me.xgcomp.Location = New System.Drawing.Point(10, 115)
		Me.xgcomp.Name = "xgcomp"
		Me.xgcomp.Size = New System.Drawing.Size(804, 329)
		Me.xgcomp.TabIndex = 5
		'
		'GroupByRow1
		'
		Me.GroupByRow1.Visible = False
		'
		'dbacomp
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(829, 491)
		Me.Controls.Add(Me.xgcomp)
		Me.Controls.Add(Me._frmcomp_0)
		Me.Controls.Add(Me.comabort)
		Me.Controls.Add(Me.statmsg)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(271, 75)
		Me.MainMenuStrip = Me.MainMenu1
		Me.Name = "dbacomp"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me._frmcomp_0.ResumeLayout(False)
		Me._frmcomp_0.PerformLayout()
		Me.FramePlus2.ResumeLayout(False)
		Me.FramePlus2.PerformLayout()
		Me.statmsg.ResumeLayout(False)
		Me.statmsg.PerformLayout()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		CType(Me.xgcomp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
	Private WithEvents xgcomp As Xceed.Grid.GridControl
	Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
	Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
	Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
#End Region
End Class
