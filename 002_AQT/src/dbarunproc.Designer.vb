Imports Xceed
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Core
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Viewers
Imports Xceed.Utils.Collections
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbarunproc
    Inherits System.Windows.Forms.Form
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
    Public WithEvents comcancel As System.Windows.Forms.Button
    Public WithEvents comdef As System.Windows.Forms.Button
	Public WithEvents comsql As System.Windows.Forms.Button
	Public WithEvents comrun As System.Windows.Forms.Button
	Public WithEvents comabort As System.Windows.Forms.Button
	Public WithEvents frame1 As System.Windows.Forms.Panel
    Public WithEvents lstproc As System.Windows.Forms.ComboBox
    Public WithEvents comgo As System.Windows.Forms.Button
	Public WithEvents txtfilter As System.Windows.Forms.TextBox
	Public WithEvents statmsg As System.Windows.Forms.StatusStrip
	Public dlgOpen As System.Windows.Forms.OpenFileDialog
	Public dlgSave As System.Windows.Forms.SaveFileDialog
	Public dlgFont As System.Windows.Forms.FontDialog
	Public dlgColor As System.Windows.Forms.ColorDialog
	Public dlgPrint As System.Windows.Forms.PrintDialog
    Public WithEvents lblc As System.Windows.Forms.Label
    Public WithEvents label2 As System.Windows.Forms.Label
    Public WithEvents label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.frame1 = New System.Windows.Forms.Panel()
        Me.btnview = New System.Windows.Forms.Button()
        Me.btnEditParm = New System.Windows.Forms.Button()
        Me.comcancel = New System.Windows.Forms.Button()
        Me.comdef = New System.Windows.Forms.Button()
        Me.comsql = New System.Windows.Forms.Button()
        Me.comrun = New System.Windows.Forms.Button()
        Me.comabort = New System.Windows.Forms.Button()
        Me.lstproc = New System.Windows.Forms.ComboBox()
        Me.comgo = New System.Windows.Forms.Button()
        Me.txtfilter = New System.Windows.Forms.TextBox()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.statlabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.dlgFont = New System.Windows.Forms.FontDialog()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.dlgPrint = New System.Windows.Forms.PrintDialog()
        Me.lblc = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.xgParms = New Xceed.Grid.GridControl()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprnt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mengrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensgrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.menmultgrids = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menclearG = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhist = New System.Windows.Forms.ToolStripMenuItem()
        Me.mr = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpname = New System.Windows.Forms.ToolStripMenuItem()
        Me.mr2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentran = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentrans = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentransc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentransr = New System.Windows.Forms.ToolStripMenuItem()
        Me.menh = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lstsection = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.sc = New System.Windows.Forms.SplitContainer()
        Me.tc = New System.Windows.Forms.TabControl()
        Me.ConGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.conXglAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.conXgCol = New System.Windows.Forms.ToolStripMenuItem()
        Me.conXgRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrownum = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.conXgCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mencopytodisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentotals = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.menprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.frame1.SuspendLayout()
        Me.statmsg.SuspendLayout()
        CType(Me.xgParms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        Me.ConGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'frame1
        '
        Me.frame1.BackColor = System.Drawing.Color.Transparent
        Me.frame1.Controls.Add(Me.btnview)
        Me.frame1.Controls.Add(Me.btnEditParm)
        Me.frame1.Controls.Add(Me.comcancel)
        Me.frame1.Controls.Add(Me.comdef)
        Me.frame1.Controls.Add(Me.comsql)
        Me.frame1.Controls.Add(Me.comrun)
        Me.frame1.Controls.Add(Me.comabort)
        Me.frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.frame1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frame1.Location = New System.Drawing.Point(0, 307)
        Me.frame1.Name = "frame1"
        Me.frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame1.Size = New System.Drawing.Size(736, 38)
        Me.frame1.TabIndex = 8
        '
        'btnview
        '
        Me.btnview.BackColor = System.Drawing.SystemColors.Control
        Me.btnview.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnview.Location = New System.Drawing.Point(435, 5)
        Me.btnview.Name = "btnview"
        Me.btnview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnview.Size = New System.Drawing.Size(77, 29)
        Me.btnview.TabIndex = 15
        Me.btnview.Text = "View parm"
        Me.btnview.UseVisualStyleBackColor = True
        '
        'btnEditParm
        '
        Me.btnEditParm.BackColor = System.Drawing.SystemColors.Control
        Me.btnEditParm.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnEditParm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEditParm.Location = New System.Drawing.Point(354, 5)
        Me.btnEditParm.Name = "btnEditParm"
        Me.btnEditParm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnEditParm.Size = New System.Drawing.Size(73, 29)
        Me.btnEditParm.TabIndex = 14
        Me.btnEditParm.Text = "Edit parm"
        Me.btnEditParm.UseVisualStyleBackColor = True
        '
        'comcancel
        '
        Me.comcancel.BackColor = System.Drawing.SystemColors.Control
        Me.comcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcancel.Location = New System.Drawing.Point(655, 5)
        Me.comcancel.Name = "comcancel"
        Me.comcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcancel.Size = New System.Drawing.Size(60, 29)
        Me.comcancel.TabIndex = 13
        Me.comcancel.Text = "Close"
        Me.comcancel.UseVisualStyleBackColor = True
        '
        'comdef
        '
        Me.comdef.BackColor = System.Drawing.SystemColors.Control
        Me.comdef.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdef.Location = New System.Drawing.Point(169, 5)
        Me.comdef.Name = "comdef"
        Me.comdef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comdef.Size = New System.Drawing.Size(179, 29)
        Me.comdef.TabIndex = 12
        Me.comdef.Text = "Set parms to default values"
        Me.comdef.UseVisualStyleBackColor = True
        '
        'comsql
        '
        Me.comsql.BackColor = System.Drawing.SystemColors.Control
        Me.comsql.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsql.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsql.Location = New System.Drawing.Point(518, 5)
        Me.comsql.Name = "comsql"
        Me.comsql.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsql.Size = New System.Drawing.Size(131, 29)
        Me.comsql.TabIndex = 11
        Me.comsql.Text = "Copy to SQL Window"
        Me.comsql.UseVisualStyleBackColor = True
        '
        'comrun
        '
        Me.comrun.BackColor = System.Drawing.SystemColors.Control
        Me.comrun.Cursor = System.Windows.Forms.Cursors.Default
        Me.comrun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comrun.Location = New System.Drawing.Point(9, 5)
        Me.comrun.Name = "comrun"
        Me.comrun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comrun.Size = New System.Drawing.Size(75, 29)
        Me.comrun.TabIndex = 10
        Me.comrun.Text = "Run"
        Me.comrun.UseVisualStyleBackColor = True
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.Enabled = False
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(90, 5)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(73, 29)
        Me.comabort.TabIndex = 9
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        '
        'lstproc
        '
        Me.lstproc.BackColor = System.Drawing.SystemColors.Window
        Me.lstproc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstproc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstproc.Location = New System.Drawing.Point(78, 11)
        Me.lstproc.Name = "lstproc"
        Me.lstproc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstproc.Size = New System.Drawing.Size(252, 23)
        Me.lstproc.TabIndex = 5
        '
        'comgo
        '
        Me.comgo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comgo.BackColor = System.Drawing.SystemColors.Control
        Me.comgo.Cursor = System.Windows.Forms.Cursors.Default
        Me.comgo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comgo.Location = New System.Drawing.Point(679, 8)
        Me.comgo.Name = "comgo"
        Me.comgo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comgo.Size = New System.Drawing.Size(38, 23)
        Me.comgo.TabIndex = 4
        Me.comgo.Text = "Go"
        Me.comgo.UseVisualStyleBackColor = True
        '
        'txtfilter
        '
        Me.txtfilter.AcceptsReturn = True
        Me.txtfilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtfilter.BackColor = System.Drawing.SystemColors.Window
        Me.txtfilter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtfilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtfilter.Location = New System.Drawing.Point(589, 8)
        Me.txtfilter.MaxLength = 0
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtfilter.Size = New System.Drawing.Size(84, 23)
        Me.txtfilter.TabIndex = 3
        Me.txtfilter.TabStop = False
        '
        'statmsg
        '
        Me.statmsg.BackColor = System.Drawing.SystemColors.Control
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statlabel})
        Me.statmsg.Location = New System.Drawing.Point(0, 345)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(736, 22)
        Me.statmsg.TabIndex = 0
        '
        'statlabel
        '
        Me.statlabel.Name = "statlabel"
        Me.statlabel.Size = New System.Drawing.Size(719, 17)
        Me.statlabel.Spring = True
        Me.statlabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblc
        '
        Me.lblc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblc.BackColor = System.Drawing.Color.Transparent
        Me.lblc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblc.Location = New System.Drawing.Point(336, 12)
        Me.lblc.Name = "lblc"
        Me.lblc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblc.Size = New System.Drawing.Size(193, 20)
        Me.lblc.TabIndex = 6
        '
        'label2
        '
        Me.label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label2.AutoSize = True
        Me.label2.BackColor = System.Drawing.Color.Transparent
        Me.label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label2.Location = New System.Drawing.Point(550, 11)
        Me.label2.Name = "label2"
        Me.label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.label2.Size = New System.Drawing.Size(33, 15)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Filter"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.BackColor = System.Drawing.Color.Transparent
        Me.label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label1.Location = New System.Drawing.Point(6, 13)
        Me.label1.Name = "label1"
        Me.label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.label1.Size = New System.Drawing.Size(61, 15)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Procedure"
        '
        'xgParms
        '
        Me.xgParms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xgParms.DataRowTemplate = Me.dataRowTemplate1
        Me.xgParms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgParms.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgParms.Location = New System.Drawing.Point(0, 0)
        Me.xgParms.Name = "xgParms"
        Me.xgParms.SingleClickEdit = True
        Me.xgParms.Size = New System.Drawing.Size(736, 211)
        Me.xgParms.TabIndex = 10
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.mengrid, Me.menhist, Me.mr, Me.mentran, Me.menh})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(736, 24)
        Me.MenuStrip1.TabIndex = 36
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menprnt, Me.menclose})
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "&File"
        '
        'menprnt
        '
        Me.menprnt.Name = "menprnt"
        Me.menprnt.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.menprnt.Size = New System.Drawing.Size(140, 22)
        Me.menprnt.Text = "&Print"
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(140, 22)
        Me.menclose.Text = "&Close"
        '
        'mengrid
        '
        Me.mengrid.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mensgrid, Me.menmultgrids, Me.ToolStripSeparator1, Me.menclearG})
        Me.mengrid.Name = "mengrid"
        Me.mengrid.Size = New System.Drawing.Size(41, 20)
        Me.mengrid.Text = "Grid"
        '
        'mensgrid
        '
        Me.mensgrid.Checked = True
        Me.mensgrid.CheckOnClick = True
        Me.mensgrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mensgrid.Name = "mensgrid"
        Me.mensgrid.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mensgrid.Size = New System.Drawing.Size(189, 22)
        Me.mensgrid.Text = "Show Grid"
        '
        'menmultgrids
        '
        Me.menmultgrids.CheckOnClick = True
        Me.menmultgrids.Name = "menmultgrids"
        Me.menmultgrids.Size = New System.Drawing.Size(189, 22)
        Me.menmultgrids.Text = "Display Multiple Grids"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(186, 6)
        '
        'menclearG
        '
        Me.menclearG.Name = "menclearG"
        Me.menclearG.Size = New System.Drawing.Size(189, 22)
        Me.menclearG.Text = "Clear Grids"
        '
        'menhist
        '
        Me.menhist.Name = "menhist"
        Me.menhist.Size = New System.Drawing.Size(57, 20)
        Me.menhist.Text = "&History"
        '
        'mr
        '
        Me.mr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menpname, Me.mr2})
        Me.mr.Name = "mr"
        Me.mr.Size = New System.Drawing.Size(73, 20)
        Me.mr.Text = "&Procedure"
        '
        'menpname
        '
        Me.menpname.Name = "menpname"
        Me.menpname.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.menpname.Size = New System.Drawing.Size(234, 22)
        Me.menpname.Text = "Enter Procedure &name"
        '
        'mr2
        '
        Me.mr2.Name = "mr2"
        Me.mr2.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mr2.Size = New System.Drawing.Size(234, 22)
        Me.mr2.Text = "&Run"
        '
        'mentran
        '
        Me.mentran.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mentrans, Me.mentransc, Me.mentransr})
        Me.mentran.Name = "mentran"
        Me.mentran.Size = New System.Drawing.Size(79, 20)
        Me.mentran.Text = "&Transaction"
        '
        'mentrans
        '
        Me.mentrans.Name = "mentrans"
        Me.mentrans.Size = New System.Drawing.Size(134, 22)
        Me.mentrans.Text = "&Begin Trans"
        '
        'mentransc
        '
        Me.mentransc.Name = "mentransc"
        Me.mentransc.Size = New System.Drawing.Size(134, 22)
        Me.mentransc.Text = "&Commit"
        '
        'mentransr
        '
        Me.mentransr.Name = "mentransr"
        Me.mentransr.Size = New System.Drawing.Size(134, 22)
        Me.mentransr.Text = "&Rollback"
        '
        'menh
        '
        Me.menh.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp})
        Me.menh.Name = "menh"
        Me.menh.Size = New System.Drawing.Size(44, 20)
        Me.menh.Text = "&Help"
        '
        'menhelp
        '
        Me.menhelp.Name = "menhelp"
        Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menhelp.Size = New System.Drawing.Size(118, 22)
        Me.menhelp.Text = "H&elp"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lstsection)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.lstproc)
        Me.Panel1.Controls.Add(Me.comgo)
        Me.Panel1.Controls.Add(Me.txtfilter)
        Me.Panel1.Controls.Add(Me.lblc)
        Me.Panel1.Controls.Add(Me.label2)
        Me.Panel1.Controls.Add(Me.label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(736, 72)
        Me.Panel1.TabIndex = 37
        '
        'lstsection
        '
        Me.lstsection.BackColor = System.Drawing.SystemColors.Window
        Me.lstsection.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstsection.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstsection.Location = New System.Drawing.Point(78, 43)
        Me.lstsection.Name = "lstsection"
        Me.lstsection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstsection.Size = New System.Drawing.Size(252, 23)
        Me.lstsection.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(46, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Section"
        '
        'sc
        '
        Me.sc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc.Location = New System.Drawing.Point(0, 96)
        Me.sc.Name = "sc"
        Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc.Panel1
        '
        Me.sc.Panel1.Controls.Add(Me.xgParms)
        '
        'sc.Panel2
        '
        Me.sc.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.sc.Panel2.Controls.Add(Me.tc)
        Me.sc.Panel2Collapsed = True
        Me.sc.Size = New System.Drawing.Size(736, 211)
        Me.sc.SplitterDistance = 180
        Me.sc.TabIndex = 38
        '
        'tc
        '
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.ShowToolTips = True
        Me.tc.Size = New System.Drawing.Size(150, 46)
        Me.tc.TabIndex = 0
        '
        'ConGrid
        '
        Me.ConGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripSeparator3, Me.conXglAll, Me.conXgCol, Me.conXgRow, Me.ToolStripSeparator4, Me.ToolStripMenuItem10, Me.menrownum, Me.ToolStripSeparator8, Me.conXgCell, Me.ToolStripSeparator2, Me.mencopytodisplay, Me.mentotals, Me.ToolStripSeparator6, Me.menprint})
        Me.ConGrid.Name = "ConRel"
        Me.ConGrid.Size = New System.Drawing.Size(230, 254)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.ToolStripMenuItem3.Text = "&Show Row Detail"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(226, 6)
        '
        'conXglAll
        '
        Me.conXglAll.Name = "conXglAll"
        Me.conXglAll.Size = New System.Drawing.Size(229, 22)
        Me.conXglAll.Text = "Select All"
        '
        'conXgCol
        '
        Me.conXgCol.Name = "conXgCol"
        Me.conXgCol.Size = New System.Drawing.Size(229, 22)
        Me.conXgCol.Text = "Select Column"
        '
        'conXgRow
        '
        Me.conXgRow.Name = "conXgRow"
        Me.conXgRow.Size = New System.Drawing.Size(229, 22)
        Me.conXgRow.Text = "Select Row"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(226, 6)
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(229, 22)
        Me.ToolStripMenuItem10.Text = "&View"
        '
        'menrownum
        '
        Me.menrownum.Name = "menrownum"
        Me.menrownum.Size = New System.Drawing.Size(229, 22)
        Me.menrownum.Text = "Show Row Numbers"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(226, 6)
        '
        'conXgCell
        '
        Me.conXgCell.Name = "conXgCell"
        Me.conXgCell.Size = New System.Drawing.Size(229, 22)
        Me.conXgCell.Text = "Copy cells"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(226, 6)
        '
        'mencopytodisplay
        '
        Me.mencopytodisplay.Name = "mencopytodisplay"
        Me.mencopytodisplay.Size = New System.Drawing.Size(229, 22)
        Me.mencopytodisplay.Text = "Copy to Data Display window"
        '
        'mentotals
        '
        Me.mentotals.Name = "mentotals"
        Me.mentotals.Size = New System.Drawing.Size(229, 22)
        Me.mentotals.Text = "Show Totals"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(226, 6)
        '
        'menprint
        '
        Me.menprint.Name = "menprint"
        Me.menprint.Size = New System.Drawing.Size(229, 22)
        Me.menprint.Text = "Print"
        '
        'dbarunproc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(736, 367)
        Me.Controls.Add(Me.sc)
        Me.Controls.Add(Me.frame1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.statmsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 42)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "dbarunproc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Run Procedure"
        Me.frame1.ResumeLayout(False)
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        CType(Me.xgParms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.ConGrid.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents statlabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Public WithEvents menhist As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpname As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mr2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentran As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentrans As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentransc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentransr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menprnt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents btnEditParm As System.Windows.Forms.Button
    Private WithEvents xgParms As GridControl
    Private WithEvents dataRowTemplate1 As DataRow
    Private WithEvents ColumnManagerRow1 As ColumnManagerRow
    Public WithEvents btnview As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lstsection As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents sc As System.Windows.Forms.SplitContainer
    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents mengrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mensgrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menmultgrids As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menclearG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConGrid As System.Windows.Forms.ContextMenuStrip
    Public WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents conXglAll As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menrownum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents conXgCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mencopytodisplay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mentotals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents conXgCol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents conXgRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
#End Region
End Class
