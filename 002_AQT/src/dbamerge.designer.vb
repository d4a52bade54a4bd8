Partial Class dbamerge
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtinto As System.Windows.Forms.TextBox
    Friend WithEvents btnsel As System.Windows.Forms.Button
    Friend WithEvents txtfrom As System.Windows.Forms.TextBox
    Friend WithEvents cmbdbs As System.Windows.Forms.ComboBox
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents btnselfrom As System.Windows.Forms.Button
    Friend WithEvents gbinto As System.Windows.Forms.GroupBox
    Friend WithEvents txtcols1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtid1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbfrom As System.Windows.Forms.GroupBox
    Friend WithEvents txtcols2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtid2 As System.Windows.Forms.TextBox
    Friend WithEvents pnlbot As System.Windows.Forms.Panel
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents btnclose As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statmsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnselpk1 As System.Windows.Forms.Button
    Friend WithEvents btnselpk2 As System.Windows.Forms.Button
    Friend WithEvents gbM As System.Windows.Forms.GroupBox
    Friend WithEvents rbMN As System.Windows.Forms.RadioButton
    Friend WithEvents rbMD As System.Windows.Forms.RadioButton
    Friend WithEvents rbMU As System.Windows.Forms.RadioButton
    Friend WithEvents gbN As System.Windows.Forms.GroupBox
    Friend WithEvents rbNN As System.Windows.Forms.RadioButton
    Friend WithEvents rbNI As System.Windows.Forms.RadioButton
    Private WithEvents xgM As Xceed.Grid.GridControl
    Private WithEvents xgN As Xceed.Grid.GridControl
    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents tp0 As System.Windows.Forms.TabPage
    Friend WithEvents txtquery As System.Windows.Forms.TextBox
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents pnlM As System.Windows.Forms.Panel
    Friend WithEvents pnlN As System.Windows.Forms.Panel
    Friend WithEvents txtandM As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtandN As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnautoM As System.Windows.Forms.Button
    Friend WithEvents btnautoN As System.Windows.Forms.Button
    Friend WithEvents txtM As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtN As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnsql As System.Windows.Forms.Button
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents pnlora As System.Windows.Forms.Panel
    Friend WithEvents txtorawhere As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents chkshowM As System.Windows.Forms.CheckBox
    Friend WithEvents chkshowN As System.Windows.Forms.CheckBox
    Friend WithEvents pnlM2 As System.Windows.Forms.Panel
    Friend WithEvents pnlN2 As System.Windows.Forms.Panel
    Friend WithEvents btncolnames As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.sc = New System.Windows.Forms.SplitContainer()
        Me.pnlbot = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.mn = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menht = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnok = New System.Windows.Forms.Button()
        Me.btnsql = New System.Windows.Forms.Button()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.gbinto = New System.Windows.Forms.GroupBox()
        Me.gbfrom = New System.Windows.Forms.GroupBox()
        Me.tc = New System.Windows.Forms.TabControl()
        Me.ec = New Syncfusion.Windows.Forms.Edit.EditControl()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtinto = New System.Windows.Forms.TextBox()
        Me.btnsel = New System.Windows.Forms.Button()
        Me.cmbdbs = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtid1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtcols1 = New System.Windows.Forms.TextBox()
        Me.btnselpk1 = New System.Windows.Forms.Button()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.txtfrom = New System.Windows.Forms.TextBox()
        Me.txtquery = New System.Windows.Forms.TextBox()
        Me.btnselfrom = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtid2 = New System.Windows.Forms.TextBox()
        Me.txtcols2 = New System.Windows.Forms.TextBox()
        Me.btnselpk2 = New System.Windows.Forms.Button()
        Me.tp0 = New System.Windows.Forms.TabPage()
        Me.tp1 = New System.Windows.Forms.TabPage()
        Me.tp2 = New System.Windows.Forms.TabPage()
        Me.gbM = New System.Windows.Forms.GroupBox()
        Me.rbMU = New System.Windows.Forms.RadioButton()
        Me.rbMD = New System.Windows.Forms.RadioButton()
        Me.rbMN = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtandM = New System.Windows.Forms.TextBox()
        Me.pnlora = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkoradel = New System.Windows.Forms.CheckBox()
        Me.txtorawhere = New System.Windows.Forms.TextBox()
        Me.pnlM = New System.Windows.Forms.Panel()
        Me.xgM = New Xceed.Grid.GridControl()
        Me.pnlM2 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtM = New System.Windows.Forms.TextBox()
        Me.btnautoM = New System.Windows.Forms.Button()
        Me.chkshowM = New System.Windows.Forms.CheckBox()
        Me.gbN = New System.Windows.Forms.GroupBox()
        Me.rbNI = New System.Windows.Forms.RadioButton()
        Me.rbNN = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtandN = New System.Windows.Forms.TextBox()
        Me.pnlN = New System.Windows.Forms.Panel()
        Me.xgN = New Xceed.Grid.GridControl()
        Me.pnlN2 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtN = New System.Windows.Forms.TextBox()
        Me.btnautoN = New System.Windows.Forms.Button()
        Me.chkshowN = New System.Windows.Forms.CheckBox()
        Me.pnlcoln = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtcolnames = New System.Windows.Forms.TextBox()
        Me.btncolnames = New System.Windows.Forms.Button()
        Me.gb1 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmb1 = New System.Windows.Forms.ComboBox()
        Me.rb1U = New System.Windows.Forms.RadioButton()
        Me.rb1D = New System.Windows.Forms.RadioButton()
        Me.rb1I = New System.Windows.Forms.RadioButton()
        Me.rb1N = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtwhere1 = New System.Windows.Forms.TextBox()
        Me.pnl1o = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rb1del = New System.Windows.Forms.RadioButton()
        Me.txt1del = New System.Windows.Forms.TextBox()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.xg1 = New Xceed.Grid.GridControl()
        Me.pnl12 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.bntnauto1 = New System.Windows.Forms.Button()
        Me.chk1 = New System.Windows.Forms.CheckBox()
        Me.gb2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmb2 = New System.Windows.Forms.ComboBox()
        Me.rb2u = New System.Windows.Forms.RadioButton()
        Me.rb2d = New System.Windows.Forms.RadioButton()
        Me.rb2i = New System.Windows.Forms.RadioButton()
        Me.rb2n = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtwhere2 = New System.Windows.Forms.TextBox()
        Me.pnl2o = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rb2del = New System.Windows.Forms.RadioButton()
        Me.txt2del = New System.Windows.Forms.TextBox()
        Me.pnl2 = New System.Windows.Forms.Panel()
        Me.xg2 = New Xceed.Grid.GridControl()
        Me.pnl22 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.btnauto2 = New System.Windows.Forms.Button()
        Me.chk2 = New System.Windows.Forms.CheckBox()
        Me.gbsql = New System.Windows.Forms.GroupBox()
        Me.chktop = New System.Windows.Forms.CheckBox()
        Me.txttop = New System.Windows.Forms.TextBox()
        Me.chktopP = New System.Windows.Forms.CheckBox()
        Me.chkoutput = New System.Windows.Forms.CheckBox()
        Me.txtoutput = New System.Windows.Forms.TextBox()
        Me.gbora = New System.Windows.Forms.GroupBox()
        Me.chkerrors = New System.Windows.Forms.CheckBox()
        Me.txterrtab = New System.Windows.Forms.TextBox()
        Me.btnselerr = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txterrreason = New System.Windows.Forms.TextBox()
        Me.chkreject = New System.Windows.Forms.CheckBox()
        Me.txtreject = New System.Windows.Forms.TextBox()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        Me.pnlbot.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.mn.SuspendLayout()
        Me.gbinto.SuspendLayout()
        Me.gbfrom.SuspendLayout()
        Me.tc.SuspendLayout()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tp0.SuspendLayout()
        Me.tp1.SuspendLayout()
        Me.tp2.SuspendLayout()
        Me.gbM.SuspendLayout()
        Me.pnlora.SuspendLayout()
        Me.pnlM.SuspendLayout()
        CType(Me.xgM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlM2.SuspendLayout()
        Me.gbN.SuspendLayout()
        Me.pnlN.SuspendLayout()
        CType(Me.xgN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlN2.SuspendLayout()
        Me.pnlcoln.SuspendLayout()
        Me.gb1.SuspendLayout()
        Me.pnl1o.SuspendLayout()
        Me.pnl1.SuspendLayout()
        CType(Me.xg1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl12.SuspendLayout()
        Me.gb2.SuspendLayout()
        Me.pnl2o.SuspendLayout()
        Me.pnl2.SuspendLayout()
        CType(Me.xg2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl22.SuspendLayout()
        Me.gbsql.SuspendLayout()
        Me.gbora.SuspendLayout()
        Me.SuspendLayout()
        '
        'sc
        '
        Me.sc.Panel1.Controls.Add(Me.gbinto)
        Me.sc.Panel1.Controls.Add(Me.gbfrom)
        Me.sc.Panel1.Controls.Add(Me.tc)
        Me.sc.Panel2.Controls.Add(Me.ec)
        Me.sc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc.Location = New System.Drawing.Point(0, 24)
        Me.sc.Name = "sc"
        Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.sc.Size = New System.Drawing.Size(900, 650)
        Me.sc.SplitterDistance = 470
        Me.sc.TabIndex = 0
        '
        'pnlbot
        '
        Me.pnlbot.Controls.Add(Me.btnok)
        Me.pnlbot.Controls.Add(Me.btnsql)
        Me.pnlbot.Controls.Add(Me.btnclose)
        Me.pnlbot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbot.Location = New System.Drawing.Point(0, 674)
        Me.pnlbot.Name = "pnlbot"
        Me.pnlbot.Size = New System.Drawing.Size(900, 40)
        Me.pnlbot.TabIndex = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 714)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(900, 22)
        Me.StatusStrip1.TabIndex = 2
        '
        'mn
        '
        Me.mn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.menht})
        Me.mn.Location = New System.Drawing.Point(0, 0)
        Me.mn.Name = "mn"
        Me.mn.Size = New System.Drawing.Size(900, 24)
        Me.mn.TabIndex = 3
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menexit})
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "&File"
        '
        'menexit
        '
        Me.menexit.Name = "menexit"
        Me.menexit.Size = New System.Drawing.Size(180, 22)
        Me.menexit.Text = "E&xit"
        '
        'menht
        '
        Me.menht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp})
        Me.menht.Name = "menht"
        Me.menht.Size = New System.Drawing.Size(44, 20)
        Me.menht.Text = "&Help"
        '
        'menhelp
        '
        Me.menhelp.Name = "menhelp"
        Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menhelp.Size = New System.Drawing.Size(180, 22)
        Me.menhelp.Text = "&Help"
        '
        'statmsg
        '
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(885, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(10, 6)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(120, 29)
        Me.btnok.TabIndex = 0
        Me.btnok.Text = "Run Merge"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'btnsql
        '
        Me.btnsql.Location = New System.Drawing.Point(390, 6)
        Me.btnsql.Name = "btnsql"
        Me.btnsql.Size = New System.Drawing.Size(120, 29)
        Me.btnsql.TabIndex = 1
        Me.btnsql.Text = "Edit in SQL Window"
        Me.btnsql.UseVisualStyleBackColor = True
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnclose.Location = New System.Drawing.Point(800, 6)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(90, 29)
        Me.btnclose.TabIndex = 2
        Me.btnclose.Text = "Close"
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'gbinto
        '
        Me.gbinto.Controls.Add(Me.Label2)
        Me.gbinto.Controls.Add(Me.txtinto)
        Me.gbinto.Controls.Add(Me.btnsel)
        Me.gbinto.Controls.Add(Me.cmbdbs)
        Me.gbinto.Controls.Add(Me.Label4)
        Me.gbinto.Controls.Add(Me.txtid1)
        Me.gbinto.Controls.Add(Me.Label6)
        Me.gbinto.Controls.Add(Me.txtcols1)
        Me.gbinto.Controls.Add(Me.btnselpk1)
        Me.gbinto.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbinto.Location = New System.Drawing.Point(5, 3)
        Me.gbinto.Name = "gbinto"
        Me.gbinto.Size = New System.Drawing.Size(890, 80)
        Me.gbinto.TabIndex = 0
        Me.gbinto.Text = "Merge into (target table)"
        '
        'gbfrom
        '
        Me.gbfrom.Controls.Add(Me.rb1)
        Me.gbfrom.Controls.Add(Me.rb2)
        Me.gbfrom.Controls.Add(Me.txtfrom)
        Me.gbfrom.Controls.Add(Me.txtquery)
        Me.gbfrom.Controls.Add(Me.btnselfrom)
        Me.gbfrom.Controls.Add(Me.Label1)
        Me.gbfrom.Controls.Add(Me.txtid2)
        Me.gbfrom.Controls.Add(Me.txtcols2)
        Me.gbfrom.Controls.Add(Me.btnselpk2)
        Me.gbfrom.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbfrom.Location = New System.Drawing.Point(5, 88)
        Me.gbfrom.Name = "gbfrom"
        Me.gbfrom.Size = New System.Drawing.Size(890, 105)
        Me.gbfrom.TabIndex = 1
        Me.gbfrom.Text = "Merge from (source)"
        '
        'tc
        '
        Me.tc.Controls.Add(Me.tp0)
        Me.tc.Controls.Add(Me.tp1)
        Me.tc.Controls.Add(Me.tp2)
        Me.tc.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tc.Location = New System.Drawing.Point(5, 198)
        Me.tc.Name = "tc"
        Me.tc.Size = New System.Drawing.Size(890, 260)
        Me.tc.TabIndex = 2
        '
        'ec
        '
        Me.ec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ec.Location = New System.Drawing.Point(0, 0)
        Me.ec.Name = "ec"
        Me.ec.Size = New System.Drawing.Size(900, 176)
        Me.ec.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Table"
        '
        'txtinto
        '
        Me.txtinto.Location = New System.Drawing.Point(60, 20)
        Me.txtinto.Name = "txtinto"
        Me.txtinto.Size = New System.Drawing.Size(420, 23)
        Me.txtinto.TabIndex = 1
        '
        'btnsel
        '
        Me.btnsel.Location = New System.Drawing.Point(484, 19)
        Me.btnsel.Name = "btnsel"
        Me.btnsel.Size = New System.Drawing.Size(30, 25)
        Me.btnsel.TabIndex = 2
        Me.btnsel.Text = "..."
        Me.btnsel.UseVisualStyleBackColor = True
        '
        'cmbdbs
        '
        Me.cmbdbs.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cmbdbs.Location = New System.Drawing.Point(530, 20)
        Me.cmbdbs.Name = "cmbdbs"
        Me.cmbdbs.Size = New System.Drawing.Size(350, 23)
        Me.cmbdbs.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Alias"
        '
        'txtid1
        '
        Me.txtid1.Location = New System.Drawing.Point(60, 49)
        Me.txtid1.Name = "txtid1"
        Me.txtid1.Size = New System.Drawing.Size(60, 23)
        Me.txtid1.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(130, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 15)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Match (ON) columns"
        '
        'txtcols1
        '
        Me.txtcols1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtcols1.Location = New System.Drawing.Point(250, 49)
        Me.txtcols1.Name = "txtcols1"
        Me.txtcols1.Size = New System.Drawing.Size(594, 23)
        Me.txtcols1.TabIndex = 7
        '
        'btnselpk1
        '
        Me.btnselpk1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnselpk1.Location = New System.Drawing.Point(850, 48)
        Me.btnselpk1.Name = "btnselpk1"
        Me.btnselpk1.Size = New System.Drawing.Size(30, 25)
        Me.btnselpk1.TabIndex = 8
        Me.btnselpk1.Text = "..."
        Me.btnselpk1.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Checked = True
        Me.rb1.Location = New System.Drawing.Point(8, 21)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(52, 19)
        Me.rb1.TabIndex = 0
        Me.rb1.TabStop = True
        Me.rb1.Text = "Table"
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(8, 44)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(57, 19)
        Me.rb2.TabIndex = 1
        Me.rb2.Text = "Query"
        '
        'txtfrom
        '
        Me.txtfrom.Location = New System.Drawing.Point(80, 20)
        Me.txtfrom.Name = "txtfrom"
        Me.txtfrom.Size = New System.Drawing.Size(400, 23)
        Me.txtfrom.TabIndex = 2
        '
        'txtquery
        '
        Me.txtquery.Location = New System.Drawing.Point(80, 20)
        Me.txtquery.Multiline = True
        Me.txtquery.Name = "txtquery"
        Me.txtquery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtquery.Size = New System.Drawing.Size(400, 48)
        Me.txtquery.TabIndex = 3
        Me.txtquery.Visible = False
        '
        'btnselfrom
        '
        Me.btnselfrom.Location = New System.Drawing.Point(484, 19)
        Me.btnselfrom.Name = "btnselfrom"
        Me.btnselfrom.Size = New System.Drawing.Size(30, 25)
        Me.btnselfrom.TabIndex = 4
        Me.btnselfrom.Text = "..."
        Me.btnselfrom.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Alias"
        '
        'txtid2
        '
        Me.txtid2.Location = New System.Drawing.Point(60, 74)
        Me.txtid2.Name = "txtid2"
        Me.txtid2.Size = New System.Drawing.Size(60, 23)
        Me.txtid2.TabIndex = 6
        '
        'txtcols2
        '
        Me.txtcols2.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtcols2.Location = New System.Drawing.Point(250, 74)
        Me.txtcols2.Name = "txtcols2"
        Me.txtcols2.Size = New System.Drawing.Size(594, 23)
        Me.txtcols2.TabIndex = 7
        '
        'btnselpk2
        '
        Me.btnselpk2.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnselpk2.Location = New System.Drawing.Point(850, 73)
        Me.btnselpk2.Name = "btnselpk2"
        Me.btnselpk2.Size = New System.Drawing.Size(30, 25)
        Me.btnselpk2.TabIndex = 8
        Me.btnselpk2.Text = "..."
        Me.btnselpk2.UseVisualStyleBackColor = True
        '
        'tp0
        '
        Me.tp0.Controls.Add(Me.gbM)
        Me.tp0.Controls.Add(Me.gbN)
        Me.tp0.Location = New System.Drawing.Point(4, 24)
        Me.tp0.Name = "tp0"
        Me.tp0.Size = New System.Drawing.Size(882, 232)
        Me.tp0.TabIndex = 0
        Me.tp0.Text = "When Matched / Not Matched"
        Me.tp0.UseVisualStyleBackColor = True
        '
        'tp1
        '
        Me.tp1.Controls.Add(Me.gb1)
        Me.tp1.Controls.Add(Me.gb2)
        Me.tp1.Location = New System.Drawing.Point(4, 24)
        Me.tp1.Name = "tp1"
        Me.tp1.Size = New System.Drawing.Size(882, 232)
        Me.tp1.TabIndex = 1
        Me.tp1.Text = "Extra Clauses"
        Me.tp1.UseVisualStyleBackColor = True
        '
        'tp2
        '
        Me.tp2.Controls.Add(Me.gbsql)
        Me.tp2.Controls.Add(Me.gbora)
        Me.tp2.Location = New System.Drawing.Point(4, 24)
        Me.tp2.Name = "tp2"
        Me.tp2.Size = New System.Drawing.Size(882, 232)
        Me.tp2.TabIndex = 2
        Me.tp2.Text = "Options"
        Me.tp2.UseVisualStyleBackColor = True
        '
        'gbM
        '
        Me.gbM.Controls.Add(Me.rbMU)
        Me.gbM.Controls.Add(Me.rbMD)
        Me.gbM.Controls.Add(Me.rbMN)
        Me.gbM.Controls.Add(Me.Label10)
        Me.gbM.Controls.Add(Me.txtandM)
        Me.gbM.Controls.Add(Me.pnlora)
        Me.gbM.Controls.Add(Me.pnlM)
        Me.gbM.Controls.Add(Me.pnlM2)
        Me.gbM.Location = New System.Drawing.Point(5, 5)
        Me.gbM.Name = "gbM"
        Me.gbM.Size = New System.Drawing.Size(421, 217)
        Me.gbM.TabIndex = 0
        Me.gbM.Text = "When Matched"
        '
        'rbMU
        '
        Me.rbMU.AutoSize = True
        Me.rbMU.Checked = True
        Me.rbMU.Location = New System.Drawing.Point(8, 20)
        Me.rbMU.Name = "rbMU"
        Me.rbMU.Size = New System.Drawing.Size(70, 19)
        Me.rbMU.TabIndex = 0
        Me.rbMU.Text = "Update"
        '
        'rbMD
        '
        Me.rbMD.AutoSize = True
        Me.rbMD.Checked = False
        Me.rbMD.Location = New System.Drawing.Point(85, 20)
        Me.rbMD.Name = "rbMD"
        Me.rbMD.Size = New System.Drawing.Size(70, 19)
        Me.rbMD.TabIndex = 1
        Me.rbMD.Text = "Delete"
        '
        'rbMN
        '
        Me.rbMN.AutoSize = True
        Me.rbMN.Checked = False
        Me.rbMN.Location = New System.Drawing.Point(162, 20)
        Me.rbMN.Name = "rbMN"
        Me.rbMN.Size = New System.Drawing.Size(70, 19)
        Me.rbMN.TabIndex = 2
        Me.rbMN.Text = "Do nothing"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 50)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(28, 15)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "And"
        '
        'txtandM
        '
        Me.txtandM.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtandM.Location = New System.Drawing.Point(50, 47)
        Me.txtandM.Name = "txtandM"
        Me.txtandM.Size = New System.Drawing.Size(363, 23)
        Me.txtandM.TabIndex = 4
        '
        'pnlora
        '
        Me.pnlora.Controls.Add(Me.Label15)
        Me.pnlora.Controls.Add(Me.chkoradel)
        Me.pnlora.Controls.Add(Me.txtorawhere)
        Me.pnlora.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlora.Location = New System.Drawing.Point(5, 72)
        Me.pnlora.Name = "pnlora"
        Me.pnlora.Size = New System.Drawing.Size(411, 25)
        Me.pnlora.TabIndex = 5
        Me.pnlora.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(44, 15)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Oracle:"
        '
        'chkoradel
        '
        Me.chkoradel.AutoSize = True
        Me.chkoradel.Location = New System.Drawing.Point(50, 3)
        Me.chkoradel.Name = "chkoradel"
        Me.chkoradel.Size = New System.Drawing.Size(93, 19)
        Me.chkoradel.TabIndex = 1
        Me.chkoradel.Text = "Delete where"
        '
        'txtorawhere
        '
        Me.txtorawhere.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtorawhere.Location = New System.Drawing.Point(150, 1)
        Me.txtorawhere.Name = "txtorawhere"
        Me.txtorawhere.Size = New System.Drawing.Size(258, 23)
        Me.txtorawhere.TabIndex = 2
        '
        'pnlM
        '
        Me.pnlM.Controls.Add(Me.xgM)
        Me.pnlM.Location = New System.Drawing.Point(5, 100)
        Me.pnlM.Name = "pnlM"
        Me.pnlM.Size = New System.Drawing.Size(411, 57)
        Me.pnlM.TabIndex = 6
        '
        'xgM
        '
        Me.xgM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgM.Location = New System.Drawing.Point(0, 0)
        Me.xgM.Name = "xgM"
        Me.xgM.Size = New System.Drawing.Size(411, 57)
        Me.xgM.TabIndex = 1
        '
        'pnlM2
        '
        Me.pnlM2.Controls.Add(Me.Label12)
        Me.pnlM2.Controls.Add(Me.txtM)
        Me.pnlM2.Controls.Add(Me.btnautoM)
        Me.pnlM2.Controls.Add(Me.chkshowM)
        Me.pnlM2.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlM2.Location = New System.Drawing.Point(5, 160)
        Me.pnlM2.Name = "pnlM2"
        Me.pnlM2.Size = New System.Drawing.Size(411, 54)
        Me.pnlM2.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 15)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Update from"
        '
        'txtM
        '
        Me.txtM.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtM.Location = New System.Drawing.Point(80, 2)
        Me.txtM.Name = "txtM"
        Me.txtM.Size = New System.Drawing.Size(328, 23)
        Me.txtM.TabIndex = 1
        '
        'btnautoM
        '
        Me.btnautoM.Location = New System.Drawing.Point(0, 28)
        Me.btnautoM.Name = "btnautoM"
        Me.btnautoM.Size = New System.Drawing.Size(90, 25)
        Me.btnautoM.TabIndex = 2
        Me.btnautoM.Text = "Auto Match"
        Me.btnautoM.UseVisualStyleBackColor = True
        '
        'chkshowM
        '
        Me.chkshowM.AutoSize = True
        Me.chkshowM.Location = New System.Drawing.Point(100, 31)
        Me.chkshowM.Name = "chkshowM"
        Me.chkshowM.Size = New System.Drawing.Size(126, 19)
        Me.chkshowM.TabIndex = 3
        Me.chkshowM.Text = "Show selected only"
        '
        'gbN
        '
        Me.gbN.Controls.Add(Me.rbNI)
        Me.gbN.Controls.Add(Me.rbNN)
        Me.gbN.Controls.Add(Me.Label11)
        Me.gbN.Controls.Add(Me.txtandN)
        Me.gbN.Controls.Add(Me.pnlN)
        Me.gbN.Controls.Add(Me.pnlN2)
        Me.gbN.Location = New System.Drawing.Point(456, 5)
        Me.gbN.Name = "gbN"
        Me.gbN.Size = New System.Drawing.Size(421, 217)
        Me.gbN.TabIndex = 1
        Me.gbN.Text = "When Not Matched"
        '
        'rbNI
        '
        Me.rbNI.AutoSize = True
        Me.rbNI.Checked = True
        Me.rbNI.Location = New System.Drawing.Point(8, 20)
        Me.rbNI.Name = "rbNI"
        Me.rbNI.Size = New System.Drawing.Size(70, 19)
        Me.rbNI.TabIndex = 0
        Me.rbNI.Text = "Insert"
        '
        'rbNN
        '
        Me.rbNN.AutoSize = True
        Me.rbNN.Checked = False
        Me.rbNN.Location = New System.Drawing.Point(85, 20)
        Me.rbNN.Name = "rbNN"
        Me.rbNN.Size = New System.Drawing.Size(70, 19)
        Me.rbNN.TabIndex = 1
        Me.rbNN.Text = "Do nothing"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(28, 15)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "And"
        '
        'txtandN
        '
        Me.txtandN.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtandN.Location = New System.Drawing.Point(50, 47)
        Me.txtandN.Name = "txtandN"
        Me.txtandN.Size = New System.Drawing.Size(363, 23)
        Me.txtandN.TabIndex = 3
        '
        'pnlN
        '
        Me.pnlN.Controls.Add(Me.xgN)
        Me.pnlN.Controls.Add(Me.pnlcoln)
        Me.pnlN.Location = New System.Drawing.Point(5, 75)
        Me.pnlN.Name = "pnlN"
        Me.pnlN.Size = New System.Drawing.Size(411, 57)
        Me.pnlN.TabIndex = 4
        '
        'xgN
        '
        Me.xgN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgN.Location = New System.Drawing.Point(0, 0)
        Me.xgN.Name = "xgN"
        Me.xgN.Size = New System.Drawing.Size(411, 57)
        Me.xgN.TabIndex = 1
        '
        'pnlN2
        '
        Me.pnlN2.Controls.Add(Me.Label13)
        Me.pnlN2.Controls.Add(Me.txtN)
        Me.pnlN2.Controls.Add(Me.btnautoN)
        Me.pnlN2.Controls.Add(Me.chkshowN)
        Me.pnlN2.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlN2.Location = New System.Drawing.Point(5, 160)
        Me.pnlN2.Name = "pnlN2"
        Me.pnlN2.Size = New System.Drawing.Size(411, 54)
        Me.pnlN2.TabIndex = 5
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 5)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 15)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Insert from"
        '
        'txtN
        '
        Me.txtN.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtN.Location = New System.Drawing.Point(80, 2)
        Me.txtN.Name = "txtN"
        Me.txtN.Size = New System.Drawing.Size(328, 23)
        Me.txtN.TabIndex = 1
        '
        'btnautoN
        '
        Me.btnautoN.Location = New System.Drawing.Point(0, 28)
        Me.btnautoN.Name = "btnautoN"
        Me.btnautoN.Size = New System.Drawing.Size(90, 25)
        Me.btnautoN.TabIndex = 2
        Me.btnautoN.Text = "Auto Match"
        Me.btnautoN.UseVisualStyleBackColor = True
        '
        'chkshowN
        '
        Me.chkshowN.AutoSize = True
        Me.chkshowN.Location = New System.Drawing.Point(100, 31)
        Me.chkshowN.Name = "chkshowN"
        Me.chkshowN.Size = New System.Drawing.Size(126, 19)
        Me.chkshowN.TabIndex = 3
        Me.chkshowN.Text = "Show selected only"
        '
        'pnlcoln
        '
        Me.pnlcoln.Controls.Add(Me.Label16)
        Me.pnlcoln.Controls.Add(Me.txtcolnames)
        Me.pnlcoln.Controls.Add(Me.btncolnames)
        Me.pnlcoln.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlcoln.Location = New System.Drawing.Point(0, 0)
        Me.pnlcoln.Name = "pnlcoln"
        Me.pnlcoln.Size = New System.Drawing.Size(411, 28)
        Me.pnlcoln.TabIndex = 0
        Me.pnlcoln.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(84, 15)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Column names"
        '
        'txtcolnames
        '
        Me.txtcolnames.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtcolnames.Location = New System.Drawing.Point(95, 2)
        Me.txtcolnames.Name = "txtcolnames"
        Me.txtcolnames.Size = New System.Drawing.Size(277, 23)
        Me.txtcolnames.TabIndex = 1
        '
        'btncolnames
        '
        Me.btncolnames.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btncolnames.Location = New System.Drawing.Point(377, 1)
        Me.btncolnames.Name = "btncolnames"
        Me.btncolnames.Size = New System.Drawing.Size(30, 25)
        Me.btncolnames.TabIndex = 2
        Me.btncolnames.Text = "..."
        Me.btncolnames.UseVisualStyleBackColor = True
        '
        'gb1
        '
        Me.gb1.Controls.Add(Me.Label8)
        Me.gb1.Controls.Add(Me.cmb1)
        Me.gb1.Controls.Add(Me.rb1U)
        Me.gb1.Controls.Add(Me.rb1D)
        Me.gb1.Controls.Add(Me.rb1I)
        Me.gb1.Controls.Add(Me.rb1N)
        Me.gb1.Controls.Add(Me.Label7)
        Me.gb1.Controls.Add(Me.txtwhere1)
        Me.gb1.Controls.Add(Me.pnl1o)
        Me.gb1.Controls.Add(Me.pnl1)
        Me.gb1.Controls.Add(Me.pnl12)
        Me.gb1.Location = New System.Drawing.Point(5, 5)
        Me.gb1.Name = "gb1"
        Me.gb1.Size = New System.Drawing.Size(421, 217)
        Me.gb1.TabIndex = 0
        Me.gb1.Text = "Extra clause 1"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 15)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "When"
        '
        'cmb1
        '
        Me.cmb1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb1.Location = New System.Drawing.Point(50, 19)
        Me.cmb1.Name = "cmb1"
        Me.cmb1.Size = New System.Drawing.Size(150, 23)
        Me.cmb1.TabIndex = 1
        '
        'rb1U
        '
        Me.rb1U.AutoSize = True
        Me.rb1U.Checked = False
        Me.rb1U.Location = New System.Drawing.Point(210, 20)
        Me.rb1U.Name = "rb1U"
        Me.rb1U.Size = New System.Drawing.Size(70, 19)
        Me.rb1U.TabIndex = 2
        Me.rb1U.Text = "Update"
        '
        'rb1D
        '
        Me.rb1D.AutoSize = True
        Me.rb1D.Checked = False
        Me.rb1D.Location = New System.Drawing.Point(287, 20)
        Me.rb1D.Name = "rb1D"
        Me.rb1D.Size = New System.Drawing.Size(70, 19)
        Me.rb1D.TabIndex = 3
        Me.rb1D.Text = "Delete"
        '
        'rb1I
        '
        Me.rb1I.AutoSize = True
        Me.rb1I.Checked = False
        Me.rb1I.Location = New System.Drawing.Point(364, 20)
        Me.rb1I.Name = "rb1I"
        Me.rb1I.Size = New System.Drawing.Size(70, 19)
        Me.rb1I.TabIndex = 4
        Me.rb1I.Text = "Insert"
        '
        'rb1N
        '
        Me.rb1N.AutoSize = True
        Me.rb1N.Checked = True
        Me.rb1N.Location = New System.Drawing.Point(441, 20)
        Me.rb1N.Name = "rb1N"
        Me.rb1N.Size = New System.Drawing.Size(70, 19)
        Me.rb1N.TabIndex = 5
        Me.rb1N.Text = "Nothing"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "And"
        '
        'txtwhere1
        '
        Me.txtwhere1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtwhere1.Location = New System.Drawing.Point(50, 47)
        Me.txtwhere1.Name = "txtwhere1"
        Me.txtwhere1.Size = New System.Drawing.Size(363, 23)
        Me.txtwhere1.TabIndex = 7
        '
        'pnl1o
        '
        Me.pnl1o.Controls.Add(Me.Label3)
        Me.pnl1o.Controls.Add(Me.rb1del)
        Me.pnl1o.Controls.Add(Me.txt1del)
        Me.pnl1o.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnl1o.Location = New System.Drawing.Point(5, 72)
        Me.pnl1o.Name = "pnl1o"
        Me.pnl1o.Size = New System.Drawing.Size(411, 25)
        Me.pnl1o.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Oracle:"
        '
        'rb1del
        '
        Me.rb1del.AutoSize = True
        Me.rb1del.Location = New System.Drawing.Point(50, 3)
        Me.rb1del.Name = "rb1del"
        Me.rb1del.Size = New System.Drawing.Size(93, 19)
        Me.rb1del.TabIndex = 1
        Me.rb1del.Text = "Delete where"
        '
        'txt1del
        '
        Me.txt1del.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt1del.Location = New System.Drawing.Point(150, 1)
        Me.txt1del.Name = "txt1del"
        Me.txt1del.Size = New System.Drawing.Size(258, 23)
        Me.txt1del.TabIndex = 2
        '
        'pnl1
        '
        Me.pnl1.Controls.Add(Me.xg1)
        Me.pnl1.Location = New System.Drawing.Point(5, 100)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(411, 57)
        Me.pnl1.TabIndex = 9
        '
        'xg1
        '
        Me.xg1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xg1.Location = New System.Drawing.Point(0, 0)
        Me.xg1.Name = "xg1"
        Me.xg1.Size = New System.Drawing.Size(411, 57)
        Me.xg1.TabIndex = 1
        '
        'pnl12
        '
        Me.pnl12.Controls.Add(Me.Label5)
        Me.pnl12.Controls.Add(Me.txt1)
        Me.pnl12.Controls.Add(Me.bntnauto1)
        Me.pnl12.Controls.Add(Me.chk1)
        Me.pnl12.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnl12.Location = New System.Drawing.Point(5, 160)
        Me.pnl12.Name = "pnl12"
        Me.pnl12.Size = New System.Drawing.Size(411, 54)
        Me.pnl12.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 15)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "From"
        '
        'txt1
        '
        Me.txt1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt1.Location = New System.Drawing.Point(80, 2)
        Me.txt1.Name = "txt1"
        Me.txt1.Size = New System.Drawing.Size(328, 23)
        Me.txt1.TabIndex = 1
        '
        'bntnauto1
        '
        Me.bntnauto1.Location = New System.Drawing.Point(0, 28)
        Me.bntnauto1.Name = "bntnauto1"
        Me.bntnauto1.Size = New System.Drawing.Size(90, 25)
        Me.bntnauto1.TabIndex = 2
        Me.bntnauto1.Text = "Auto Match"
        Me.bntnauto1.UseVisualStyleBackColor = True
        '
        'chk1
        '
        Me.chk1.AutoSize = True
        Me.chk1.Location = New System.Drawing.Point(100, 31)
        Me.chk1.Name = "chk1"
        Me.chk1.Size = New System.Drawing.Size(126, 19)
        Me.chk1.TabIndex = 3
        Me.chk1.Text = "Show selected only"
        '
        'gb2
        '
        Me.gb2.Controls.Add(Me.Label9)
        Me.gb2.Controls.Add(Me.cmb2)
        Me.gb2.Controls.Add(Me.rb2u)
        Me.gb2.Controls.Add(Me.rb2d)
        Me.gb2.Controls.Add(Me.rb2i)
        Me.gb2.Controls.Add(Me.rb2n)
        Me.gb2.Controls.Add(Me.Label18)
        Me.gb2.Controls.Add(Me.txtwhere2)
        Me.gb2.Controls.Add(Me.pnl2o)
        Me.gb2.Controls.Add(Me.pnl2)
        Me.gb2.Controls.Add(Me.pnl22)
        Me.gb2.Location = New System.Drawing.Point(456, 5)
        Me.gb2.Name = "gb2"
        Me.gb2.Size = New System.Drawing.Size(421, 217)
        Me.gb2.TabIndex = 0
        Me.gb2.Text = "Extra clause 2"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 15)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "When"
        '
        'cmb2
        '
        Me.cmb2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb2.Location = New System.Drawing.Point(50, 19)
        Me.cmb2.Name = "cmb2"
        Me.cmb2.Size = New System.Drawing.Size(150, 23)
        Me.cmb2.TabIndex = 1
        '
        'rb2u
        '
        Me.rb2u.AutoSize = True
        Me.rb2u.Checked = False
        Me.rb2u.Location = New System.Drawing.Point(210, 20)
        Me.rb2u.Name = "rb2u"
        Me.rb2u.Size = New System.Drawing.Size(70, 19)
        Me.rb2u.TabIndex = 2
        Me.rb2u.Text = "Update"
        '
        'rb2d
        '
        Me.rb2d.AutoSize = True
        Me.rb2d.Checked = False
        Me.rb2d.Location = New System.Drawing.Point(287, 20)
        Me.rb2d.Name = "rb2d"
        Me.rb2d.Size = New System.Drawing.Size(70, 19)
        Me.rb2d.TabIndex = 3
        Me.rb2d.Text = "Delete"
        '
        'rb2i
        '
        Me.rb2i.AutoSize = True
        Me.rb2i.Checked = False
        Me.rb2i.Location = New System.Drawing.Point(364, 20)
        Me.rb2i.Name = "rb2i"
        Me.rb2i.Size = New System.Drawing.Size(70, 19)
        Me.rb2i.TabIndex = 4
        Me.rb2i.Text = "Insert"
        '
        'rb2n
        '
        Me.rb2n.AutoSize = True
        Me.rb2n.Checked = True
        Me.rb2n.Location = New System.Drawing.Point(441, 20)
        Me.rb2n.Name = "rb2n"
        Me.rb2n.Size = New System.Drawing.Size(70, 19)
        Me.rb2n.TabIndex = 5
        Me.rb2n.Text = "Nothing"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 50)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(28, 15)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "And"
        '
        'txtwhere2
        '
        Me.txtwhere2.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtwhere2.Location = New System.Drawing.Point(50, 47)
        Me.txtwhere2.Name = "txtwhere2"
        Me.txtwhere2.Size = New System.Drawing.Size(363, 23)
        Me.txtwhere2.TabIndex = 7
        '
        'pnl2o
        '
        Me.pnl2o.Controls.Add(Me.Label14)
        Me.pnl2o.Controls.Add(Me.rb2del)
        Me.pnl2o.Controls.Add(Me.txt2del)
        Me.pnl2o.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnl2o.Location = New System.Drawing.Point(5, 72)
        Me.pnl2o.Name = "pnl2o"
        Me.pnl2o.Size = New System.Drawing.Size(411, 25)
        Me.pnl2o.TabIndex = 8
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 5)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 15)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Oracle:"
        '
        'rb2del
        '
        Me.rb2del.AutoSize = True
        Me.rb2del.Location = New System.Drawing.Point(50, 3)
        Me.rb2del.Name = "rb2del"
        Me.rb2del.Size = New System.Drawing.Size(93, 19)
        Me.rb2del.TabIndex = 1
        Me.rb2del.Text = "Delete where"
        '
        'txt2del
        '
        Me.txt2del.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt2del.Location = New System.Drawing.Point(150, 1)
        Me.txt2del.Name = "txt2del"
        Me.txt2del.Size = New System.Drawing.Size(258, 23)
        Me.txt2del.TabIndex = 2
        '
        'pnl2
        '
        Me.pnl2.Controls.Add(Me.xg2)
        Me.pnl2.Location = New System.Drawing.Point(5, 100)
        Me.pnl2.Name = "pnl2"
        Me.pnl2.Size = New System.Drawing.Size(411, 57)
        Me.pnl2.TabIndex = 9
        '
        'xg2
        '
        Me.xg2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xg2.Location = New System.Drawing.Point(0, 0)
        Me.xg2.Name = "xg2"
        Me.xg2.Size = New System.Drawing.Size(411, 57)
        Me.xg2.TabIndex = 1
        '
        'pnl22
        '
        Me.pnl22.Controls.Add(Me.Label17)
        Me.pnl22.Controls.Add(Me.txt2)
        Me.pnl22.Controls.Add(Me.btnauto2)
        Me.pnl22.Controls.Add(Me.chk2)
        Me.pnl22.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnl22.Location = New System.Drawing.Point(5, 160)
        Me.pnl22.Name = "pnl22"
        Me.pnl22.Size = New System.Drawing.Size(411, 54)
        Me.pnl22.TabIndex = 10
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 5)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 15)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "From"
        '
        'txt2
        '
        Me.txt2.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt2.Location = New System.Drawing.Point(80, 2)
        Me.txt2.Name = "txt2"
        Me.txt2.Size = New System.Drawing.Size(328, 23)
        Me.txt2.TabIndex = 1
        '
        'btnauto2
        '
        Me.btnauto2.Location = New System.Drawing.Point(0, 28)
        Me.btnauto2.Name = "btnauto2"
        Me.btnauto2.Size = New System.Drawing.Size(90, 25)
        Me.btnauto2.TabIndex = 2
        Me.btnauto2.Text = "Auto Match"
        Me.btnauto2.UseVisualStyleBackColor = True
        '
        'chk2
        '
        Me.chk2.AutoSize = True
        Me.chk2.Location = New System.Drawing.Point(100, 31)
        Me.chk2.Name = "chk2"
        Me.chk2.Size = New System.Drawing.Size(126, 19)
        Me.chk2.TabIndex = 3
        Me.chk2.Text = "Show selected only"
        '
        'gbsql
        '
        Me.gbsql.Controls.Add(Me.chktop)
        Me.gbsql.Controls.Add(Me.txttop)
        Me.gbsql.Controls.Add(Me.chktopP)
        Me.gbsql.Controls.Add(Me.chkoutput)
        Me.gbsql.Controls.Add(Me.txtoutput)
        Me.gbsql.Location = New System.Drawing.Point(5, 5)
        Me.gbsql.Name = "gbsql"
        Me.gbsql.Size = New System.Drawing.Size(421, 110)
        Me.gbsql.TabIndex = 0
        Me.gbsql.Text = "SQL Server"
        '
        'chktop
        '
        Me.chktop.AutoSize = True
        Me.chktop.Location = New System.Drawing.Point(10, 22)
        Me.chktop.Name = "chktop"
        Me.chktop.Size = New System.Drawing.Size(46, 19)
        Me.chktop.TabIndex = 0
        Me.chktop.Text = "Top"
        '
        'txttop
        '
        Me.txttop.Location = New System.Drawing.Point(80, 20)
        Me.txttop.Name = "txttop"
        Me.txttop.Size = New System.Drawing.Size(80, 23)
        Me.txttop.TabIndex = 1
        '
        'chktopP
        '
        Me.chktopP.AutoSize = True
        Me.chktopP.Location = New System.Drawing.Point(170, 22)
        Me.chktopP.Name = "chktopP"
        Me.chktopP.Size = New System.Drawing.Size(66, 19)
        Me.chktopP.TabIndex = 2
        Me.chktopP.Text = "Percent"
        '
        'chkoutput
        '
        Me.chkoutput.AutoSize = True
        Me.chkoutput.Location = New System.Drawing.Point(10, 52)
        Me.chkoutput.Name = "chkoutput"
        Me.chkoutput.Size = New System.Drawing.Size(64, 19)
        Me.chkoutput.TabIndex = 3
        Me.chkoutput.Text = "Output"
        '
        'txtoutput
        '
        Me.txtoutput.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtoutput.Location = New System.Drawing.Point(80, 50)
        Me.txtoutput.Name = "txtoutput"
        Me.txtoutput.Size = New System.Drawing.Size(330, 23)
        Me.txtoutput.TabIndex = 4
        '
        'gbora
        '
        Me.gbora.Controls.Add(Me.chkerrors)
        Me.gbora.Controls.Add(Me.txterrtab)
        Me.gbora.Controls.Add(Me.btnselerr)
        Me.gbora.Controls.Add(Me.Label20)
        Me.gbora.Controls.Add(Me.txterrreason)
        Me.gbora.Controls.Add(Me.chkreject)
        Me.gbora.Controls.Add(Me.txtreject)
        Me.gbora.Location = New System.Drawing.Point(456, 5)
        Me.gbora.Name = "gbora"
        Me.gbora.Size = New System.Drawing.Size(421, 110)
        Me.gbora.TabIndex = 1
        Me.gbora.Text = "Oracle"
        '
        'chkerrors
        '
        Me.chkerrors.AutoSize = True
        Me.chkerrors.Location = New System.Drawing.Point(10, 22)
        Me.chkerrors.Name = "chkerrors"
        Me.chkerrors.Size = New System.Drawing.Size(100, 19)
        Me.chkerrors.TabIndex = 0
        Me.chkerrors.Text = "Log errors into"
        '
        'txterrtab
        '
        Me.txterrtab.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txterrtab.Location = New System.Drawing.Point(120, 20)
        Me.txterrtab.Name = "txterrtab"
        Me.txterrtab.Size = New System.Drawing.Size(255, 23)
        Me.txterrtab.TabIndex = 1
        '
        'btnselerr
        '
        Me.btnselerr.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnselerr.Location = New System.Drawing.Point(380, 19)
        Me.btnselerr.Name = "btnselerr"
        Me.btnselerr.Size = New System.Drawing.Size(30, 25)
        Me.btnselerr.TabIndex = 2
        Me.btnselerr.Text = "..."
        Me.btnselerr.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(28, 52)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(44, 15)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "Reason"
        '
        'txterrreason
        '
        Me.txterrreason.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txterrreason.Location = New System.Drawing.Point(120, 49)
        Me.txterrreason.Name = "txterrreason"
        Me.txterrreason.Size = New System.Drawing.Size(290, 23)
        Me.txterrreason.TabIndex = 4
        '
        'chkreject
        '
        Me.chkreject.AutoSize = True
        Me.chkreject.Enabled = False
        Me.chkreject.Location = New System.Drawing.Point(10, 80)
        Me.chkreject.Name = "chkreject"
        Me.chkreject.Size = New System.Drawing.Size(84, 19)
        Me.chkreject.TabIndex = 5
        Me.chkreject.Text = "Reject limit"
        '
        'txtreject
        '
        Me.txtreject.Enabled = False
        Me.txtreject.Location = New System.Drawing.Point(120, 78)
        Me.txtreject.Name = "txtreject"
        Me.txtreject.Size = New System.Drawing.Size(80, 23)
        Me.txtreject.TabIndex = 6
        '
        'dbamerge
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(900, 736)
        Me.MainMenuStrip = Me.mn
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "Merge Table"
        Me.CancelButton = Me.btnclose
        Me.Controls.Add(Me.sc)
        Me.Controls.Add(Me.pnlbot)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.mn)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "dbamerge"
        Me.gbora.ResumeLayout(False)
        Me.gbora.PerformLayout()
        Me.gbsql.ResumeLayout(False)
        Me.gbsql.PerformLayout()
        Me.pnl22.ResumeLayout(False)
        Me.pnl22.PerformLayout()
        CType(Me.xg2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl2.ResumeLayout(False)
        Me.pnl2.PerformLayout()
        Me.pnl2o.ResumeLayout(False)
        Me.pnl2o.PerformLayout()
        Me.gb2.ResumeLayout(False)
        Me.gb2.PerformLayout()
        Me.pnl12.ResumeLayout(False)
        Me.pnl12.PerformLayout()
        CType(Me.xg1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl1.ResumeLayout(False)
        Me.pnl1.PerformLayout()
        Me.pnl1o.ResumeLayout(False)
        Me.pnl1o.PerformLayout()
        Me.gb1.ResumeLayout(False)
        Me.gb1.PerformLayout()
        Me.pnlcoln.ResumeLayout(False)
        Me.pnlcoln.PerformLayout()
        Me.pnlN2.ResumeLayout(False)
        Me.pnlN2.PerformLayout()
        CType(Me.xgN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlN.ResumeLayout(False)
        Me.pnlN.PerformLayout()
        Me.gbN.ResumeLayout(False)
        Me.gbN.PerformLayout()
        Me.pnlM2.ResumeLayout(False)
        Me.pnlM2.PerformLayout()
        CType(Me.xgM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlM.ResumeLayout(False)
        Me.pnlM.PerformLayout()
        Me.pnlora.ResumeLayout(False)
        Me.pnlora.PerformLayout()
        Me.gbM.ResumeLayout(False)
        Me.gbM.PerformLayout()
        Me.tp2.ResumeLayout(False)
        Me.tp2.PerformLayout()
        Me.tp1.ResumeLayout(False)
        Me.tp1.PerformLayout()
        Me.tp0.ResumeLayout(False)
        Me.tp0.PerformLayout()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tc.ResumeLayout(False)
        Me.gbfrom.ResumeLayout(False)
        Me.gbfrom.PerformLayout()
        Me.gbinto.ResumeLayout(False)
        Me.gbinto.PerformLayout()
        Me.mn.ResumeLayout(False)
        Me.mn.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlbot.ResumeLayout(False)
        Me.pnlbot.PerformLayout()
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
