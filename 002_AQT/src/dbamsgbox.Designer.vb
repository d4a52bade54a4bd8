<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dbamsgbox
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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
    Public WithEvents txtmsg As System.Windows.Forms.TextBox
    Public dlgFont As System.Windows.Forms.FontDialog
    Public WithEvents comok As System.Windows.Forms.Button
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mencopyall As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mencopysql As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mensel As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mencopyt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mensave As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menwrap_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menwrap_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menwrap_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menwrapt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_4 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_5 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_6 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_7 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_8 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_9 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _s_10 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents x As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mensendanother As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mensendto As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mensetfont As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfontpor As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfontd As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents a As System.Windows.Forms.ToolStripSeparator
	Public WithEvents fontbig As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents fontsmall As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfontt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Public WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents mencr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menxml As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents menxml2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tss1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents xgHex As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents menxmlf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents menxmlG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menviewhex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menebcdic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsj As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menjson As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mencmselall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mencmcopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mencmprint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents men72 As System.Windows.Forms.ToolStripMenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node0")
        Dim Config1 As Syncfusion.Windows.Forms.Edit.Implementation.Config.Config = New Syncfusion.Windows.Forms.Edit.Implementation.Config.Config()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtmsg = New System.Windows.Forms.TextBox()
        Me.dlgFont = New System.Windows.Forms.FontDialog()
        Me.comok = New System.Windows.Forms.Button()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopyall = New System.Windows.Forms.ToolStripMenuItem()
        Me._menwrap_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menwrap_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menwrap_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me._s_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopyt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopysql = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menwrapt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menviewhex = New System.Windows.Forms.ToolStripMenuItem()
        Me.menebcdic = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencr = New System.Windows.Forms.ToolStripMenuItem()
        Me.men72 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menxmlf = New System.Windows.Forms.ToolStripMenuItem()
        Me.menxml = New System.Windows.Forms.ToolStripMenuItem()
        Me.menxml2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.menxmlG = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsj = New System.Windows.Forms.ToolStripSeparator()
        Me.menjson = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensendto = New System.Windows.Forms.ToolStripMenuItem()
        Me.x = New System.Windows.Forms.ToolStripSeparator()
        Me.mensendanother = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfontt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensetfont = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfontpor = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfontd = New System.Windows.Forms.ToolStripMenuItem()
        Me.a = New System.Windows.Forms.ToolStripSeparator()
        Me.fontbig = New System.Windows.Forms.ToolStripMenuItem()
        Me.fontsmall = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.xgHex = New Xceed.Grid.GridControl()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.GroupByRow1 = New Xceed.Grid.GroupByRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.lblmsg = New System.Windows.Forms.Label()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.ec = New Syncfusion.Windows.Forms.Edit.EditControl()
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mencmselall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencmcopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencmprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.statmsg.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        CType(Me.xgHex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cm.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtmsg
        '
        Me.txtmsg.AcceptsReturn = True
        Me.txtmsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtmsg.BackColor = System.Drawing.SystemColors.Window
        Me.txtmsg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmsg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmsg.Location = New System.Drawing.Point(13, 56)
        Me.txtmsg.MaxLength = 0
        Me.txtmsg.Multiline = True
        Me.txtmsg.Name = "txtmsg"
        Me.txtmsg.ReadOnly = True
        Me.txtmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmsg.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtmsg.Size = New System.Drawing.Size(485, 146)
        Me.txtmsg.TabIndex = 3
        Me.txtmsg.WordWrap = False
        '
        'comok
        '
        Me.comok.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.comok.BackColor = System.Drawing.SystemColors.Control
        Me.comok.Cursor = System.Windows.Forms.Cursors.Default
        Me.comok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comok.Location = New System.Drawing.Point(205, 218)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(93, 33)
        Me.comok.TabIndex = 1
        Me.comok.Text = "OK"
        Me.comok.UseVisualStyleBackColor = True
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.statmsg.Location = New System.Drawing.Point(0, 261)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(513, 22)
        Me.statmsg.TabIndex = 0
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(496, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mencopy.Size = New System.Drawing.Size(249, 22)
        Me.mencopy.Text = "&Copy"
        '
        'mencopyall
        '
        Me.mencopyall.Name = "mencopyall"
        Me.mencopyall.Size = New System.Drawing.Size(249, 22)
        Me.mencopyall.Text = "Copy &All"
        '
        '_menwrap_0
        '
        Me._menwrap_0.Name = "_menwrap_0"
        Me._menwrap_0.Size = New System.Drawing.Size(311, 22)
        Me._menwrap_0.Text = "Text Wrapped"
        '
        '_menwrap_1
        '
        Me._menwrap_1.Name = "_menwrap_1"
        Me._menwrap_1.Size = New System.Drawing.Size(311, 22)
        Me._menwrap_1.Text = "Text not Wrapped"
        '
        '_menwrap_2
        '
        Me._menwrap_2.Name = "_menwrap_2"
        Me._menwrap_2.Size = New System.Drawing.Size(311, 22)
        Me._menwrap_2.Text = "Hex Viewer"
        '
        '_s_1
        '
        Me._s_1.Name = "_s_1"
        Me._s_1.Size = New System.Drawing.Size(130, 22)
        Me._s_1.Tag = "1"
        Me._s_1.Text = "s1"
        '
        '_s_2
        '
        Me._s_2.Name = "_s_2"
        Me._s_2.Size = New System.Drawing.Size(130, 22)
        Me._s_2.Tag = "2"
        Me._s_2.Text = "s2"
        '
        '_s_3
        '
        Me._s_3.Name = "_s_3"
        Me._s_3.Size = New System.Drawing.Size(130, 22)
        Me._s_3.Tag = "3"
        Me._s_3.Text = "s3"
        '
        '_s_4
        '
        Me._s_4.Name = "_s_4"
        Me._s_4.Size = New System.Drawing.Size(130, 22)
        Me._s_4.Tag = "4"
        Me._s_4.Text = "s4"
        '
        '_s_5
        '
        Me._s_5.Name = "_s_5"
        Me._s_5.Size = New System.Drawing.Size(130, 22)
        Me._s_5.Tag = "5"
        Me._s_5.Text = "S5"
        '
        '_s_6
        '
        Me._s_6.Name = "_s_6"
        Me._s_6.Size = New System.Drawing.Size(130, 22)
        Me._s_6.Tag = "6"
        Me._s_6.Text = "s6"
        '
        '_s_7
        '
        Me._s_7.Name = "_s_7"
        Me._s_7.Size = New System.Drawing.Size(130, 22)
        Me._s_7.Tag = "7"
        Me._s_7.Text = "s7"
        '
        '_s_8
        '
        Me._s_8.Name = "_s_8"
        Me._s_8.Size = New System.Drawing.Size(130, 22)
        Me._s_8.Tag = "8"
        Me._s_8.Text = "s8"
        '
        '_s_9
        '
        Me._s_9.Name = "_s_9"
        Me._s_9.Size = New System.Drawing.Size(130, 22)
        Me._s_9.Tag = "9"
        Me._s_9.Text = "s9"
        '
        '_s_10
        '
        Me._s_10.Name = "_s_10"
        Me._s_10.Size = New System.Drawing.Size(130, 22)
        Me._s_10.Tag = "10"
        Me._s_10.Text = "s10"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menclose, Me.mencopyt, Me.mensave, Me.menwrapt, Me.mensendto, Me.menfontt})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(513, 24)
        Me.MainMenu1.TabIndex = 6
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(48, 20)
        Me.menclose.Text = "&Close"
        '
        'mencopyt
        '
        Me.mencopyt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mencopy, Me.mencopyall, Me.mencopysql, Me.mensel})
        Me.mencopyt.Name = "mencopyt"
        Me.mencopyt.Size = New System.Drawing.Size(39, 20)
        Me.mencopyt.Text = "&Edit"
        '
        'mencopysql
        '
        Me.mencopysql.Name = "mencopysql"
        Me.mencopysql.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mencopysql.Size = New System.Drawing.Size(249, 22)
        Me.mencopysql.Text = "Copy to Run SQL window"
        '
        'mensel
        '
        Me.mensel.Name = "mensel"
        Me.mensel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mensel.Size = New System.Drawing.Size(249, 22)
        Me.mensel.Text = "&Select All"
        '
        'mensave
        '
        Me.mensave.Name = "mensave"
        Me.mensave.Size = New System.Drawing.Size(43, 20)
        Me.mensave.Text = "&Save"
        '
        'menwrapt
        '
        Me.menwrapt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._menwrap_0, Me._menwrap_1, Me.menviewhex, Me._menwrap_2, Me.menebcdic, Me.mencr, Me.men72, Me.tss1, Me.menxmlf, Me.menxml, Me.menxml2, Me.menxmlG, Me.tsj, Me.menjson})
        Me.menwrapt.Name = "menwrapt"
        Me.menwrapt.Size = New System.Drawing.Size(44, 20)
        Me.menwrapt.Text = "View"
        '
        'menviewhex
        '
        Me.menviewhex.Name = "menviewhex"
        Me.menviewhex.Size = New System.Drawing.Size(311, 22)
        Me.menviewhex.Text = "View in Hex"
        '
        'menebcdic
        '
        Me.menebcdic.Name = "menebcdic"
        Me.menebcdic.Size = New System.Drawing.Size(311, 22)
        Me.menebcdic.Text = "Convert EBCDIC to Ascii"
        '
        'mencr
        '
        Me.mencr.Name = "mencr"
        Me.mencr.Size = New System.Drawing.Size(311, 22)
        Me.mencr.Text = "Replace LF with CRLF"
        '
        'men72
        '
        Me.men72.Name = "men72"
        Me.men72.Size = New System.Drawing.Size(311, 22)
        Me.men72.Text = "Show as 72-byte lines"
        '
        'tss1
        '
        Me.tss1.Name = "tss1"
        Me.tss1.Size = New System.Drawing.Size(308, 6)
        '
        'menxmlf
        '
        Me.menxmlf.Name = "menxmlf"
        Me.menxmlf.Size = New System.Drawing.Size(311, 22)
        Me.menxmlf.Text = "Formatted XML"
        '
        'menxml
        '
        Me.menxml.Name = "menxml"
        Me.menxml.Size = New System.Drawing.Size(311, 22)
        Me.menxml.Text = "XML Viewer"
        '
        'menxml2
        '
        Me.menxml2.CheckOnClick = True
        Me.menxml2.Name = "menxml2"
        Me.menxml2.Size = New System.Drawing.Size(311, 22)
        Me.menxml2.Text = "View XML in Compact Mode"
        '
        'menxmlG
        '
        Me.menxmlG.Name = "menxmlG"
        Me.menxmlG.Size = New System.Drawing.Size(311, 22)
        Me.menxmlG.Text = "View XML in Grid (single-level structure only)"
        '
        'tsj
        '
        Me.tsj.Name = "tsj"
        Me.tsj.Size = New System.Drawing.Size(308, 6)
        '
        'menjson
        '
        Me.menjson.Name = "menjson"
        Me.menjson.Size = New System.Drawing.Size(311, 22)
        Me.menjson.Text = "Format JSON"
        '
        'mensendto
        '
        Me.mensendto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._s_1, Me._s_2, Me._s_3, Me._s_4, Me._s_5, Me._s_6, Me._s_7, Me._s_8, Me._s_9, Me._s_10, Me.x, Me.mensendanother})
        Me.mensendto.Name = "mensendto"
        Me.mensendto.Size = New System.Drawing.Size(58, 20)
        Me.mensendto.Text = "&View as"
        '
        'x
        '
        Me.x.Name = "x"
        Me.x.Size = New System.Drawing.Size(127, 6)
        '
        'mensendanother
        '
        Me.mensendanother.Name = "mensendanother"
        Me.mensendanother.Size = New System.Drawing.Size(130, 22)
        Me.mensendanother.Text = "Customize"
        '
        'menfontt
        '
        Me.menfontt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mensetfont, Me.menfontpor, Me.menfontd, Me.a, Me.fontbig, Me.fontsmall})
        Me.menfontt.Name = "menfontt"
        Me.menfontt.Size = New System.Drawing.Size(43, 20)
        Me.menfontt.Text = "&Font"
        '
        'mensetfont
        '
        Me.mensetfont.Name = "mensetfont"
        Me.mensetfont.Size = New System.Drawing.Size(193, 22)
        Me.mensetfont.Text = "Set Font"
        '
        'menfontpor
        '
        Me.menfontpor.Name = "menfontpor"
        Me.menfontpor.Size = New System.Drawing.Size(193, 22)
        Me.menfontpor.Text = "Non &Proportional Font"
        '
        'menfontd
        '
        Me.menfontd.Name = "menfontd"
        Me.menfontd.Size = New System.Drawing.Size(193, 22)
        Me.menfontd.Text = "&Default Font"
        '
        'a
        '
        Me.a.Name = "a"
        Me.a.Size = New System.Drawing.Size(190, 6)
        '
        'fontbig
        '
        Me.fontbig.Name = "fontbig"
        Me.fontbig.Size = New System.Drawing.Size(193, 22)
        Me.fontbig.Text = "&Bigger Font"
        '
        'fontsmall
        '
        Me.fontsmall.Name = "fontsmall"
        Me.fontsmall.Size = New System.Drawing.Size(193, 22)
        Me.fontsmall.Text = "&Smaller Font"
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 24)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(513, 25)
        Me.ts.TabIndex = 7
        '
        'xgHex
        '
        Me.xgHex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgHex.DataRowTemplate = Me.dataRowTemplate1
        Me.xgHex.FixedHeaderRows.Add(Me.GroupByRow1)
        Me.xgHex.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgHex.Location = New System.Drawing.Point(13, 56)
        Me.xgHex.Name = "xgHex"
        Me.xgHex.SingleClickEdit = True
        Me.xgHex.Size = New System.Drawing.Size(486, 146)
        Me.xgHex.TabIndex = 8
        '
        'GroupByRow1
        '
        Me.GroupByRow1.Visible = False
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.AllowColumnReorder = False
        '
        'lblmsg
        '
        Me.lblmsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblmsg.BackColor = System.Drawing.SystemColors.Control
        Me.lblmsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblmsg.Location = New System.Drawing.Point(9, 204)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmsg.Size = New System.Drawing.Size(542, 17)
        Me.lblmsg.TabIndex = 4
        Me.lblmsg.Visible = False
        '
        'tv
        '
        Me.tv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tv.Location = New System.Drawing.Point(14, 56)
        Me.tv.Name = "tv"
        TreeNode1.Name = "Node0"
        TreeNode1.Text = "Node0"
        Me.tv.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.tv.Size = New System.Drawing.Size(484, 145)
        Me.tv.TabIndex = 9
        '
        'ec
        '
        Me.ec.AllowDrop = True
        Me.ec.AllowZoom = False
        Me.ec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ec.BackColor = System.Drawing.Color.Transparent
        Me.ec.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ec.ChangedLinesMarkingLineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(98, Byte), Integer))
        Me.ec.CodeSnipptSize = New System.Drawing.Size(100, 100)
        Me.ec.Configurator = Config1
        Me.ec.ContextChoiceBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ec.ContextChoiceBorderColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(166, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ec.ContextChoiceForeColor = System.Drawing.SystemColors.InfoText
        Me.ec.ContextMenuStrip = Me.cm
        Me.ec.ContextPromptBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.ec.ContextTooltipBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(236, Byte), Integer)))
        Me.ec.IndicatorMarginBackColor = System.Drawing.Color.Empty
        Me.ec.LineNumbersColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ec.LineNumbersFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ec.Location = New System.Drawing.Point(14, 57)
        Me.ec.Name = "ec"
        Me.ec.RenderRightToLeft = False
        Me.ec.ScrollPosition = New System.Drawing.Point(0, 0)
        Me.ec.SelectionTextColor = System.Drawing.Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ec.ShowEndOfLine = False
        Me.ec.Size = New System.Drawing.Size(484, 144)
        Me.ec.StatusBarSettings.CoordsPanel.Width = 140
        Me.ec.StatusBarSettings.EncodingPanel.Width = 89
        Me.ec.StatusBarSettings.FileNamePanel.Width = 100
        Me.ec.StatusBarSettings.InsertPanel.Width = 33
        Me.ec.StatusBarSettings.Offcie2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.ec.StatusBarSettings.Offcie2010ColorScheme = Syncfusion.Windows.Forms.Office2010Theme.Blue
        Me.ec.StatusBarSettings.StatusPanel.Width = 70
        Me.ec.StatusBarSettings.TextPanel.AutoSize = True
        Me.ec.StatusBarSettings.TextPanel.Width = 6
        Me.ec.StatusBarSettings.VisualStyle = Syncfusion.Windows.Forms.Tools.Controls.StatusBar.VisualStyle.Default
        Me.ec.TabIndex = 33
        Me.ec.Text = vbCrLf & vbCrLf
        Me.ec.UseXPStyleBorder = True
        Me.ec.Visible = False
        Me.ec.VisualColumn = 1
        Me.ec.VScrollMode = Syncfusion.Windows.Forms.Edit.ScrollMode.Immediate
        Me.ec.ZoomFactor = 1.0!
        '
        'cm
        '
        Me.cm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mencmselall, Me.mencmcopy, Me.mencmprint})
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(163, 70)
        '
        'mencmselall
        '
        Me.mencmselall.Name = "mencmselall"
        Me.mencmselall.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mencmselall.Size = New System.Drawing.Size(162, 22)
        Me.mencmselall.Tag = "Selall"
        Me.mencmselall.Text = "Select all"
        '
        'mencmcopy
        '
        Me.mencmcopy.Name = "mencmcopy"
        Me.mencmcopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mencmcopy.Size = New System.Drawing.Size(162, 22)
        Me.mencmcopy.Tag = "Copy"
        Me.mencmcopy.Text = "Copy"
        '
        'mencmprint
        '
        Me.mencmprint.Name = "mencmprint"
        Me.mencmprint.Size = New System.Drawing.Size(162, 22)
        Me.mencmprint.Tag = "Print"
        Me.mencmprint.Text = "Print"
        '
        'dbamsgbox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(513, 283)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.comok)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.lblmsg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.txtmsg)
        Me.Controls.Add(Me.xgHex)
        Me.Controls.Add(Me.tv)
        Me.Controls.Add(Me.ec)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(11, 30)
        Me.MainMenuStrip = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "dbamsgbox"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Detail of a Data Value"
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.xgHex, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
