<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dbaoraout
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Me.MdiParent = dbamdi
		dbamdi.Show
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
    Public WithEvents txtref As System.Windows.Forms.TextBox
    Public WithEvents chkauto As System.Windows.Forms.CheckBox
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents lblsecs As System.Windows.Forms.Label
    Public WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencell As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mened As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menref As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menclear As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menvarh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtref = New System.Windows.Forms.TextBox()
        Me.chkauto = New System.Windows.Forms.CheckBox()
        Me.comabort = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblsecs = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mened = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencell = New System.Windows.Forms.ToolStripMenuItem()
        Me.menview = New System.Windows.Forms.ToolStripMenuItem()
        Me.menref = New System.Windows.Forms.ToolStripMenuItem()
        Me.menclear = New System.Windows.Forms.ToolStripMenuItem()
        Me.menvarh = New System.Windows.Forms.ToolStripMenuItem()
        Me.menh = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.xg = New Xceed.Grid.GridControl()
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.statmsg.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtref
        '
        Me.txtref.AcceptsReturn = True
        Me.txtref.BackColor = System.Drawing.SystemColors.Window
        Me.txtref.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtref.Enabled = False
        Me.txtref.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtref.Location = New System.Drawing.Point(306, 26)
        Me.txtref.MaxLength = 0
        Me.txtref.Name = "txtref"
        Me.txtref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtref.Size = New System.Drawing.Size(38, 23)
        Me.txtref.TabIndex = 5
        '
        'chkauto
        '
        Me.chkauto.AutoSize = True
        Me.chkauto.BackColor = System.Drawing.Color.Transparent
        Me.chkauto.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkauto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkauto.Location = New System.Drawing.Point(178, 28)
        Me.chkauto.Name = "chkauto"
        Me.chkauto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkauto.Size = New System.Drawing.Size(125, 19)
        Me.chkauto.TabIndex = 4
        Me.chkauto.Text = "Auto Refresh every"
        Me.chkauto.UseVisualStyleBackColor = False
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(397, 27)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(66, 23)
        Me.comabort.TabIndex = 3
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        Me.comabort.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.statmsg.Location = New System.Drawing.Point(0, 371)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(754, 22)
        Me.statmsg.TabIndex = 1
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'lblsecs
        '
        Me.lblsecs.AutoSize = True
        Me.lblsecs.BackColor = System.Drawing.Color.Transparent
        Me.lblsecs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblsecs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblsecs.Location = New System.Drawing.Point(349, 29)
        Me.lblsecs.Name = "lblsecs"
        Me.lblsecs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblsecs.Size = New System.Drawing.Size(29, 15)
        Me.lblsecs.TabIndex = 6
        Me.lblsecs.Text = "secs"
        Me.lblsecs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.mened, Me.menview, Me.menh})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(856, 28)
        Me.MainMenu1.TabIndex = 7
        Me.MainMenu1.Visible = False
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menprint, Me.CloseToolStripMenuItem})
        Me.menfile.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.menfile.MergeIndex = 1
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 24)
        Me.menfile.Text = "&File"
        '
        'menprint
        '
        Me.menprint.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.menprint.MergeIndex = 11
        Me.menprint.Name = "menprint"
        Me.menprint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.menprint.Size = New System.Drawing.Size(167, 22)
        Me.menprint.Text = "Print Data"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'mened
        '
        Me.mened.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mensel, Me.mencopy, Me.mencell})
        Me.mened.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.mened.MergeIndex = 2
        Me.mened.Name = "mened"
        Me.mened.Size = New System.Drawing.Size(39, 24)
        Me.mened.Text = "&Edit"
        '
        'mensel
        '
        Me.mensel.Name = "mensel"
        Me.mensel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mensel.Size = New System.Drawing.Size(172, 22)
        Me.mensel.Text = "Select All"
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mencopy.Size = New System.Drawing.Size(172, 22)
        Me.mencopy.Text = "Copy Cells"
        '
        'mencell
        '
        Me.mencell.Name = "mencell"
        Me.mencell.Size = New System.Drawing.Size(172, 22)
        Me.mencell.Text = "Display cell"
        '
        'menview
        '
        Me.menview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menref, Me.menclear, Me.menvarh})
        Me.menview.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.menview.MergeIndex = 3
        Me.menview.Name = "menview"
        Me.menview.Size = New System.Drawing.Size(44, 24)
        Me.menview.Text = "&View"
        '
        'menref
        '
        Me.menref.Name = "menref"
        Me.menref.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menref.Size = New System.Drawing.Size(223, 22)
        Me.menref.Text = "Refresh"
        '
        'menclear
        '
        Me.menclear.Name = "menclear"
        Me.menclear.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.menclear.Size = New System.Drawing.Size(223, 22)
        Me.menclear.Text = "Clear Grid"
        '
        'menvarh
        '
        Me.menvarh.Name = "menvarh"
        Me.menvarh.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.menvarh.Size = New System.Drawing.Size(223, 22)
        Me.menvarh.Text = "Variable Row Height"
        '
        'menh
        '
        Me.menh.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp})
        Me.menh.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.menh.MergeIndex = 100
        Me.menh.Name = "menh"
        Me.menh.Size = New System.Drawing.Size(44, 24)
        Me.menh.Text = "&Help"
        '
        'menhelp
        '
        Me.menhelp.Name = "menhelp"
        Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menhelp.Size = New System.Drawing.Size(118, 22)
        Me.menhelp.Text = "Help"
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 0)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(754, 25)
        Me.ts.TabIndex = 8
        '
        'xg
        '
        Me.xg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.xg.ContextMenuStrip = Me.cms
        Me.xg.DataRowTemplate = Me.dataRowTemplate1
        Me.xg.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xg.Location = New System.Drawing.Point(0, 0)
        Me.xg.Name = "xg"
        Me.xg.SingleClickEdit = True
        Me.xg.Size = New System.Drawing.Size(731, 301)
        Me.xg.TabIndex = 9
        '
        'cms
        '
        Me.cms.Name = "cms"
        Me.cms.Size = New System.Drawing.Size(61, 4)
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.AllowColumnReorder = False
        Me.ColumnManagerRow1.AllowSort = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.xg)
        Me.Panel1.Location = New System.Drawing.Point(6, 60)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(733, 303)
        Me.Panel1.TabIndex = 10
        '
        'dbaoraout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(754, 393)
        Me.Controls.Add(Me.comabort)
        Me.Controls.Add(Me.lblsecs)
        Me.Controls.Add(Me.txtref)
        Me.Controls.Add(Me.chkauto)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.Panel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 42)
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "dbaoraout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "DBMS Output"
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents cms As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents xg As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
