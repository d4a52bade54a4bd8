Partial Class dbarownew
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comupd = New System.Windows.Forms.Button()
        Me.picted = New System.Windows.Forms.Panel()
        Me._comex_0 = New System.Windows.Forms.Button()
        Me._comex_1 = New System.Windows.Forms.Button()
        Me._comex_2 = New System.Windows.Forms.Button()
        Me._comex_3 = New System.Windows.Forms.Button()
        Me._comex_5 = New System.Windows.Forms.Button()
        Me.chktdate = New System.Windows.Forms.CheckBox()
        Me._comex_4 = New System.Windows.Forms.Button()
        Me.comclose = New System.Windows.Forms.Button()
        Me.comcheck = New System.Windows.Forms.Button()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.comhow = New System.Windows.Forms.Button()
        Me.comabort = New System.Windows.Forms.Button()
        Me.compreview = New System.Windows.Forms.Button()
        Me._meninc_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._meninc_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menmode_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menmode_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menmode_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menmode_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menmode_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menvals_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menvals_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menvals_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menview = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfonti = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfond = New System.Windows.Forms.ToolStripMenuItem()
        Me.meneditm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.menselall = New System.Windows.Forms.ToolStripMenuItem()
        Me.xx = New System.Windows.Forms.ToolStripSeparator()
        Me.menextend = New System.Windows.Forms.ToolStripMenuItem()
        Me.menent = New System.Windows.Forms.ToolStripMenuItem()
        Me.menresize = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrunx = New System.Windows.Forms.ToolStripSeparator()
        Me.mensort = New System.Windows.Forms.ToolStripMenuItem()
        Me.x2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mendate = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.x9 = New System.Windows.Forms.ToolStripSeparator()
        Me.menquotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.menstype = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensetkey = New System.Windows.Forms.ToolStripMenuItem()
        Me.p = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.menrun = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprintt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprintd = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrowt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfirst = New System.Windows.Forms.ToolStripMenuItem()
        Me.comprev = New System.Windows.Forms.ToolStripMenuItem()
        Me.comnext = New System.Windows.Forms.ToolStripMenuItem()
        Me.menlast = New System.Windows.Forms.ToolStripMenuItem()
        Me.mengoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.x = New System.Windows.Forms.ToolStripSeparator()
        Me.menreload = New System.Windows.Forms.ToolStripMenuItem()
        Me.menmodet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencol = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentran = New System.Windows.Forms.ToolStripMenuItem()
        Me.menbegin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencom = New System.Windows.Forms.ToolStripMenuItem()
        Me.menroll = New System.Windows.Forms.ToolStripMenuItem()
        Me.menoptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelpt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentbcust = New System.Windows.Forms.ToolStripMenuItem()
        Me.xg = New Xceed.Grid.GridControl()
        Me.cmsEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cm_mencut = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menpaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menselall = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cm_menextend = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menent = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menresize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cm__menvals_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm__menvals_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm__menvals_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_mendate = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cm_menquotes = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menstype = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_menpk = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm_mensetkey = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cm__meninc_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cm__meninc_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cm_menrun = New System.Windows.Forms.ToolStripMenuItem()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.pictbut = New System.Windows.Forms.Panel()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.statupd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tssName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslType = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssl3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stattran = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblmsg = New System.Windows.Forms.Label()
        Me.picted.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsEdit.SuspendLayout()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pictbut.SuspendLayout()
        Me.statmsg.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'comupd
        '
        Me.comupd.BackColor = System.Drawing.SystemColors.Control
        Me.comupd.Cursor = System.Windows.Forms.Cursors.Default
        Me.comupd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comupd.Location = New System.Drawing.Point(15, 3)
        Me.comupd.Name = "comupd"
        Me.comupd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comupd.Size = New System.Drawing.Size(76, 29)
        Me.comupd.TabIndex = 3
        Me.comupd.Text = "Update"
        Me.ToolTip1.SetToolTip(Me.comupd, "You can also use F5")
        Me.comupd.UseVisualStyleBackColor = True
        '
        'picted
        '
        Me.picted.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picted.BackColor = System.Drawing.Color.Transparent
        Me.picted.Controls.Add(Me._comex_0)
        Me.picted.Controls.Add(Me._comex_1)
        Me.picted.Controls.Add(Me._comex_2)
        Me.picted.Controls.Add(Me._comex_3)
        Me.picted.Controls.Add(Me._comex_5)
        Me.picted.Controls.Add(Me.chktdate)
        Me.picted.Controls.Add(Me._comex_4)
        Me.picted.Cursor = System.Windows.Forms.Cursors.Default
        Me.picted.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picted.Location = New System.Drawing.Point(499, 69)
        Me.picted.Name = "picted"
        Me.picted.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picted.Size = New System.Drawing.Size(119, 220)
        Me.picted.TabIndex = 9
        Me.picted.TabStop = True
        '
        '_comex_0
        '
        Me._comex_0.BackColor = System.Drawing.SystemColors.Control
        Me._comex_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_0.Enabled = False
        Me._comex_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_0.Location = New System.Drawing.Point(5, 0)
        Me._comex_0.Name = "_comex_0"
        Me._comex_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_0.Size = New System.Drawing.Size(107, 29)
        Me._comex_0.TabIndex = 10
        Me._comex_0.Tag = "0"
        Me._comex_0.Text = "Extended Edit"
        Me._comex_0.UseVisualStyleBackColor = True
        '
        '_comex_1
        '
        Me._comex_1.BackColor = System.Drawing.SystemColors.Control
        Me._comex_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_1.Enabled = False
        Me._comex_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_1.Location = New System.Drawing.Point(6, 38)
        Me._comex_1.Name = "_comex_1"
        Me._comex_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_1.Size = New System.Drawing.Size(107, 29)
        Me._comex_1.TabIndex = 11
        Me._comex_1.Tag = "1"
        Me._comex_1.Text = "Get Values"
        Me._comex_1.UseVisualStyleBackColor = True
        '
        '_comex_2
        '
        Me._comex_2.BackColor = System.Drawing.SystemColors.Control
        Me._comex_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_2.Enabled = False
        Me._comex_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_2.Location = New System.Drawing.Point(5, 111)
        Me._comex_2.Name = "_comex_2"
        Me._comex_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_2.Size = New System.Drawing.Size(107, 29)
        Me._comex_2.TabIndex = 13
        Me._comex_2.Tag = "2"
        Me._comex_2.Text = "Get Constants"
        Me._comex_2.UseVisualStyleBackColor = True
        '
        '_comex_3
        '
        Me._comex_3.BackColor = System.Drawing.SystemColors.Control
        Me._comex_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_3.Enabled = False
        Me._comex_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_3.Location = New System.Drawing.Point(5, 148)
        Me._comex_3.Name = "_comex_3"
        Me._comex_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_3.Size = New System.Drawing.Size(107, 29)
        Me._comex_3.TabIndex = 14
        Me._comex_3.Tag = "3"
        Me._comex_3.Text = "Load from File"
        Me._comex_3.UseVisualStyleBackColor = True
        Me._comex_3.Visible = False
        '
        '_comex_5
        '
        Me._comex_5.BackColor = System.Drawing.SystemColors.Control
        Me._comex_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_5.Enabled = False
        Me._comex_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_5.Location = New System.Drawing.Point(5, 74)
        Me._comex_5.Name = "_comex_5"
        Me._comex_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_5.Size = New System.Drawing.Size(107, 29)
        Me._comex_5.TabIndex = 12
        Me._comex_5.Tag = "5"
        Me._comex_5.Text = "Ext Get Vals"
        Me._comex_5.UseVisualStyleBackColor = True
        '
        'chktdate
        '
        Me.chktdate.BackColor = System.Drawing.Color.Transparent
        Me.chktdate.Checked = True
        Me.chktdate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chktdate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chktdate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktdate.Location = New System.Drawing.Point(5, 185)
        Me.chktdate.Name = "chktdate"
        Me.chktdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chktdate.Size = New System.Drawing.Size(105, 24)
        Me.chktdate.TabIndex = 15
        Me.chktdate.Text = "Add to_date"
        Me.chktdate.UseVisualStyleBackColor = False
        Me.chktdate.Visible = False
        '
        '_comex_4
        '
        Me._comex_4.BackColor = System.Drawing.SystemColors.Control
        Me._comex_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comex_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comex_4.Location = New System.Drawing.Point(3, 150)
        Me._comex_4.Name = "_comex_4"
        Me._comex_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comex_4.Size = New System.Drawing.Size(107, 29)
        Me._comex_4.TabIndex = 12
        Me._comex_4.Tag = "4"
        Me._comex_4.Text = "Select Date"
        Me._comex_4.UseVisualStyleBackColor = True
        Me._comex_4.Visible = False
        '
        'comclose
        '
        Me.comclose.BackColor = System.Drawing.SystemColors.Control
        Me.comclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.comclose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comclose.Location = New System.Drawing.Point(472, 3)
        Me.comclose.Name = "comclose"
        Me.comclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comclose.Size = New System.Drawing.Size(76, 29)
        Me.comclose.TabIndex = 6
        Me.comclose.Text = "Close"
        Me.comclose.UseVisualStyleBackColor = True
        '
        'comcheck
        '
        Me.comcheck.BackColor = System.Drawing.SystemColors.Control
        Me.comcheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcheck.Location = New System.Drawing.Point(196, 3)
        Me.comcheck.Name = "comcheck"
        Me.comcheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcheck.Size = New System.Drawing.Size(104, 29)
        Me.comcheck.TabIndex = 2
        Me.comcheck.Text = "Check Number"
        Me.comcheck.UseVisualStyleBackColor = True
        '
        'comhow
        '
        Me.comhow.BackColor = System.Drawing.SystemColors.Control
        Me.comhow.Cursor = System.Windows.Forms.Cursors.Default
        Me.comhow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comhow.Location = New System.Drawing.Point(307, 3)
        Me.comhow.Name = "comhow"
        Me.comhow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comhow.Size = New System.Drawing.Size(76, 29)
        Me.comhow.TabIndex = 4
        Me.comhow.Text = "Hint"
        Me.comhow.UseVisualStyleBackColor = True
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comabort.Enabled = False
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(389, 3)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(76, 29)
        Me.comabort.TabIndex = 5
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        '
        'compreview
        '
        Me.compreview.BackColor = System.Drawing.SystemColors.Control
        Me.compreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.compreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.compreview.Location = New System.Drawing.Point(96, 3)
        Me.compreview.Name = "compreview"
        Me.compreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.compreview.Size = New System.Drawing.Size(94, 29)
        Me.compreview.TabIndex = 1
        Me.compreview.Text = "Preview SQL"
        Me.compreview.UseVisualStyleBackColor = True
        '
        '_meninc_0
        '
        Me._meninc_0.Name = "_meninc_0"
        Me._meninc_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me._meninc_0.Size = New System.Drawing.Size(219, 22)
        Me._meninc_0.Tag = "0"
        Me._meninc_0.Text = "Include All"
        '
        '_meninc_1
        '
        Me._meninc_1.Name = "_meninc_1"
        Me._meninc_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me._meninc_1.Size = New System.Drawing.Size(219, 22)
        Me._meninc_1.Tag = "1"
        Me._meninc_1.Text = "Include None"
        '
        '_menmode_0
        '
        Me._menmode_0.Name = "_menmode_0"
        Me._menmode_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me._menmode_0.Size = New System.Drawing.Size(188, 22)
        Me._menmode_0.Tag = "0"
        Me._menmode_0.Text = "&Display mode"
        '
        '_menmode_1
        '
        Me._menmode_1.Name = "_menmode_1"
        Me._menmode_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me._menmode_1.Size = New System.Drawing.Size(188, 22)
        Me._menmode_1.Tag = "1"
        Me._menmode_1.Text = "&Update mode"
        '
        '_menmode_2
        '
        Me._menmode_2.Name = "_menmode_2"
        Me._menmode_2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me._menmode_2.Size = New System.Drawing.Size(188, 22)
        Me._menmode_2.Tag = "2"
        Me._menmode_2.Text = "&Delete mode"
        '
        '_menmode_3
        '
        Me._menmode_3.Name = "_menmode_3"
        Me._menmode_3.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me._menmode_3.Size = New System.Drawing.Size(188, 22)
        Me._menmode_3.Tag = "3"
        Me._menmode_3.Text = "&Insert Dup"
        '
        '_menmode_4
        '
        Me._menmode_4.Name = "_menmode_4"
        Me._menmode_4.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me._menmode_4.Size = New System.Drawing.Size(188, 22)
        Me._menmode_4.Tag = "4"
        Me._menmode_4.Text = "Insert &New"
        '
        '_menvals_0
        '
        Me._menvals_0.Name = "_menvals_0"
        Me._menvals_0.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me._menvals_0.Size = New System.Drawing.Size(219, 22)
        Me._menvals_0.Tag = "0"
        Me._menvals_0.Text = "&Get Values"
        '
        '_menvals_1
        '
        Me._menvals_1.Name = "_menvals_1"
        Me._menvals_1.Size = New System.Drawing.Size(219, 22)
        Me._menvals_1.Tag = "1"
        Me._menvals_1.Text = "&Extended Get Values"
        '
        '_menvals_2
        '
        Me._menvals_2.Name = "_menvals_2"
        Me._menvals_2.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me._menvals_2.Size = New System.Drawing.Size(219, 22)
        Me._menvals_2.Tag = "2"
        Me._menvals_2.Text = "Get C&onstants"
        '
        'MainMenu1
        '
        Me.MainMenu1.BackColor = System.Drawing.SystemColors.Control
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menexit, Me.menview, Me.meneditm, Me.menprintt, Me.menrowt, Me.menmodet, Me.mencol, Me.mentran, Me.menoptions, Me.menhelpt, Me.mentb})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(618, 24)
        Me.MainMenu1.TabIndex = 19
        '
        'menexit
        '
        Me.menexit.Name = "menexit"
        Me.menexit.Size = New System.Drawing.Size(48, 20)
        Me.menexit.Text = "&Close"
        '
        'menview
        '
        Me.menview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfonti, Me.menfond})
        Me.menview.Name = "menview"
        Me.menview.Size = New System.Drawing.Size(44, 20)
        Me.menview.Text = "View"
        '
        'menfonti
        '
        Me.menfonti.Name = "menfonti"
        Me.menfonti.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up), System.Windows.Forms.Keys)
        Me.menfonti.Size = New System.Drawing.Size(213, 22)
        Me.menfonti.Text = "Increase Font"
        '
        'menfond
        '
        Me.menfond.Name = "menfond"
        Me.menfond.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down), System.Windows.Forms.Keys)
        Me.menfond.Size = New System.Drawing.Size(213, 22)
        Me.menfond.Text = "Decrease Font"
        '
        'meneditm
        '
        Me.meneditm.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mencut, Me.mencopy, Me.menpaste, Me.menselall, Me.xx, Me.menextend, Me.menent, Me.menresize, Me.menrunx, Me.mensort, Me.x2, Me._menvals_0, Me._menvals_1, Me._menvals_2, Me.mendate, Me.menfile, Me.x9, Me.menquotes, Me.menstype, Me.menpk, Me.mensetkey, Me.p, Me._meninc_0, Me._meninc_1, Me.ToolStripSeparator6, Me.menrun})
        Me.meneditm.Name = "meneditm"
        Me.meneditm.Size = New System.Drawing.Size(39, 20)
        Me.meneditm.Text = "&Edit"
        '
        'mencut
        '
        Me.mencut.Name = "mencut"
        Me.mencut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mencut.Size = New System.Drawing.Size(219, 22)
        Me.mencut.Text = "Cu&t"
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mencopy.Size = New System.Drawing.Size(219, 22)
        Me.mencopy.Text = "&Copy"
        '
        'menpaste
        '
        Me.menpaste.Name = "menpaste"
        Me.menpaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.menpaste.Size = New System.Drawing.Size(219, 22)
        Me.menpaste.Text = "&Paste"
        '
        'menselall
        '
        Me.menselall.Name = "menselall"
        Me.menselall.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.menselall.Size = New System.Drawing.Size(219, 22)
        Me.menselall.Text = "&Select all"
        '
        'xx
        '
        Me.xx.Name = "xx"
        Me.xx.Size = New System.Drawing.Size(216, 6)
        '
        'menextend
        '
        Me.menextend.Name = "menextend"
        Me.menextend.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.menextend.Size = New System.Drawing.Size(219, 22)
        Me.menextend.Text = "&Extended Edit"
        '
        'menent
        '
        Me.menent.Name = "menent"
        Me.menent.Size = New System.Drawing.Size(219, 22)
        Me.menent.Text = "Enter Key does NewLine"
        '
        'menresize
        '
        Me.menresize.Name = "menresize"
        Me.menresize.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.menresize.Size = New System.Drawing.Size(219, 22)
        Me.menresize.Text = "Resize Row Heights"
        '
        'menrunx
        '
        Me.menrunx.Name = "menrunx"
        Me.menrunx.Size = New System.Drawing.Size(216, 6)
        '
        'mensort
        '
        Me.mensort.CheckOnClick = True
        Me.mensort.Name = "mensort"
        Me.mensort.Size = New System.Drawing.Size(219, 22)
        Me.mensort.Text = "Enable sorting"
        '
        'x2
        '
        Me.x2.Name = "x2"
        Me.x2.Size = New System.Drawing.Size(216, 6)
        '
        'mendate
        '
        Me.mendate.Name = "mendate"
        Me.mendate.Size = New System.Drawing.Size(219, 22)
        Me.mendate.Text = "Select Date"
        Me.mendate.Visible = False
        '
        'menfile
        '
        Me.menfile.Name = "menfile"
        Me.menfile.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.menfile.Size = New System.Drawing.Size(219, 22)
        Me.menfile.Text = "Load Value from File"
        '
        'x9
        '
        Me.x9.Name = "x9"
        Me.x9.Size = New System.Drawing.Size(216, 6)
        '
        'menquotes
        '
        Me.menquotes.Name = "menquotes"
        Me.menquotes.Size = New System.Drawing.Size(219, 22)
        Me.menquotes.Text = "&Show Quotes"
        '
        'menstype
        '
        Me.menstype.Name = "menstype"
        Me.menstype.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.menstype.Size = New System.Drawing.Size(219, 22)
        Me.menstype.Text = "Show &Data Types"
        '
        'menpk
        '
        Me.menpk.Name = "menpk"
        Me.menpk.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.menpk.Size = New System.Drawing.Size(219, 22)
        Me.menpk.Text = "Show Primary Key"
        '
        'mensetkey
        '
        Me.mensetkey.Name = "mensetkey"
        Me.mensetkey.Size = New System.Drawing.Size(219, 22)
        Me.mensetkey.Text = "Set Key for Table"
        '
        'p
        '
        Me.p.Name = "p"
        Me.p.Size = New System.Drawing.Size(216, 6)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(216, 6)
        '
        'menrun
        '
        Me.menrun.Name = "menrun"
        Me.menrun.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menrun.Size = New System.Drawing.Size(219, 22)
        Me.menrun.Text = "&Run SQL"
        '
        'menprintt
        '
        Me.menprintt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menprintd})
        Me.menprintt.Name = "menprintt"
        Me.menprintt.Size = New System.Drawing.Size(44, 20)
        Me.menprintt.Text = "&Print"
        '
        'menprintd
        '
        Me.menprintd.Name = "menprintd"
        Me.menprintd.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.menprintd.Size = New System.Drawing.Size(167, 22)
        Me.menprintd.Text = "Print &Data"
        '
        'menrowt
        '
        Me.menrowt.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfirst, Me.comprev, Me.comnext, Me.menlast, Me.mengoto, Me.x, Me.menreload})
        Me.menrowt.Name = "menrowt"
        Me.menrowt.Size = New System.Drawing.Size(48, 20)
        Me.menrowt.Text = "&Goto "
        '
        'menfirst
        '
        Me.menfirst.Name = "menfirst"
        Me.menfirst.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.menfirst.Size = New System.Drawing.Size(192, 22)
        Me.menfirst.Text = "&First"
        '
        'comprev
        '
        Me.comprev.Name = "comprev"
        Me.comprev.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.comprev.Size = New System.Drawing.Size(192, 22)
        Me.comprev.Text = "&Prev"
        '
        'comnext
        '
        Me.comnext.Name = "comnext"
        Me.comnext.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.comnext.Size = New System.Drawing.Size(192, 22)
        Me.comnext.Text = "&Next"
        '
        'menlast
        '
        Me.menlast.Name = "menlast"
        Me.menlast.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.menlast.Size = New System.Drawing.Size(192, 22)
        Me.menlast.Text = "&Last"
        '
        'mengoto
        '
        Me.mengoto.Name = "mengoto"
        Me.mengoto.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mengoto.Size = New System.Drawing.Size(192, 22)
        Me.mengoto.Text = "Goto Row"
        '
        'x
        '
        Me.x.Name = "x"
        Me.x.Size = New System.Drawing.Size(189, 6)
        '
        'menreload
        '
        Me.menreload.Name = "menreload"
        Me.menreload.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.menreload.Size = New System.Drawing.Size(192, 22)
        Me.menreload.Text = "&Reload current"
        '
        'menmodet
        '
        Me.menmodet.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._menmode_0, Me._menmode_1, Me._menmode_2, Me._menmode_3, Me._menmode_4})
        Me.menmodet.Name = "menmodet"
        Me.menmodet.Size = New System.Drawing.Size(42, 20)
        Me.menmodet.Text = "&Row"
        '
        'mencol
        '
        Me.mencol.Name = "mencol"
        Me.mencol.Size = New System.Drawing.Size(62, 20)
        Me.mencol.Text = "&Column"
        Me.mencol.Visible = False
        '
        'mentran
        '
        Me.mentran.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menbegin, Me.mencom, Me.menroll})
        Me.mentran.Name = "mentran"
        Me.mentran.Size = New System.Drawing.Size(79, 20)
        Me.mentran.Text = "&Transaction"
        '
        'menbegin
        '
        Me.menbegin.Name = "menbegin"
        Me.menbegin.Size = New System.Drawing.Size(182, 22)
        Me.menbegin.Text = "&Begin Transaction"
        '
        'mencom
        '
        Me.mencom.Enabled = False
        Me.mencom.Name = "mencom"
        Me.mencom.Size = New System.Drawing.Size(182, 22)
        Me.mencom.Text = "&Commit Transaction"
        '
        'menroll
        '
        Me.menroll.Enabled = False
        Me.menroll.Name = "menroll"
        Me.menroll.Size = New System.Drawing.Size(182, 22)
        Me.menroll.Text = "&Rollback Transaction"
        '
        'menoptions
        '
        Me.menoptions.Name = "menoptions"
        Me.menoptions.Size = New System.Drawing.Size(61, 20)
        Me.menoptions.Text = "&Options"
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
        'mentb
        '
        Me.mentb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mentbcust})
        Me.mentb.Name = "mentb"
        Me.mentb.Size = New System.Drawing.Size(30, 20)
        Me.mentb.Text = "tb"
        Me.mentb.Visible = False
        '
        'mentbcust
        '
        Me.mentbcust.Name = "mentbcust"
        Me.mentbcust.Size = New System.Drawing.Size(130, 22)
        Me.mentbcust.Text = "Customize"
        '
        'xg
        '
        Me.xg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xg.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.xg.ContextMenuStrip = Me.cmsEdit
        Me.xg.DataRowTemplate = Me.dataRowTemplate1
        Me.xg.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xg.Location = New System.Drawing.Point(16, 68)
        Me.xg.Name = "xg"
        Me.xg.SingleClickEdit = True
        Me.xg.Size = New System.Drawing.Size(476, 276)
        Me.xg.TabIndex = 0
        '
        'cmsEdit
        '
        Me.cmsEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cm_mencut, Me.cm_mencopy, Me.cm_menpaste, Me.cm_menselall, Me.ToolStripSeparator1, Me.cm_menextend, Me.cm_menent, Me.cm_menresize, Me.ToolStripSeparator2, Me.cm__menvals_0, Me.cm__menvals_1, Me.cm__menvals_2, Me.cm_mendate, Me.cm_menfile, Me.ToolStripSeparator3, Me.cm_menquotes, Me.cm_menstype, Me.cm_menpk, Me.cm_mensetkey, Me.ToolStripSeparator4, Me.cm__meninc_0, Me.cm__meninc_1, Me.ToolStripSeparator5, Me.cm_menrun})
        Me.cmsEdit.Name = "ContextMenuStrip1"
        Me.cmsEdit.Size = New System.Drawing.Size(220, 452)
        '
        'cm_mencut
        '
        Me.cm_mencut.Name = "cm_mencut"
        Me.cm_mencut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.cm_mencut.Size = New System.Drawing.Size(219, 22)
        Me.cm_mencut.Text = "Cu&t"
        '
        'cm_mencopy
        '
        Me.cm_mencopy.Name = "cm_mencopy"
        Me.cm_mencopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.cm_mencopy.Size = New System.Drawing.Size(219, 22)
        Me.cm_mencopy.Text = "&Copy"
        '
        'cm_menpaste
        '
        Me.cm_menpaste.Name = "cm_menpaste"
        Me.cm_menpaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.cm_menpaste.Size = New System.Drawing.Size(219, 22)
        Me.cm_menpaste.Text = "&Paste"
        '
        'cm_menselall
        '
        Me.cm_menselall.Name = "cm_menselall"
        Me.cm_menselall.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.cm_menselall.Size = New System.Drawing.Size(219, 22)
        Me.cm_menselall.Text = "&Select all"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'cm_menextend
        '
        Me.cm_menextend.Name = "cm_menextend"
        Me.cm_menextend.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.cm_menextend.Size = New System.Drawing.Size(219, 22)
        Me.cm_menextend.Text = "&Extended Edit"
        '
        'cm_menent
        '
        Me.cm_menent.Name = "cm_menent"
        Me.cm_menent.Size = New System.Drawing.Size(219, 22)
        Me.cm_menent.Text = "Enter Key does NewLine"
        '
        'cm_menresize
        '
        Me.cm_menresize.Name = "cm_menresize"
        Me.cm_menresize.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.cm_menresize.Size = New System.Drawing.Size(219, 22)
        Me.cm_menresize.Text = "Resize Row Heights"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(216, 6)
        '
        'cm__menvals_0
        '
        Me.cm__menvals_0.Name = "cm__menvals_0"
        Me.cm__menvals_0.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.cm__menvals_0.Size = New System.Drawing.Size(219, 22)
        Me.cm__menvals_0.Text = "&Get Values"
        '
        'cm__menvals_1
        '
        Me.cm__menvals_1.Name = "cm__menvals_1"
        Me.cm__menvals_1.Size = New System.Drawing.Size(219, 22)
        Me.cm__menvals_1.Text = "&Extended Get Values"
        '
        'cm__menvals_2
        '
        Me.cm__menvals_2.Name = "cm__menvals_2"
        Me.cm__menvals_2.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.cm__menvals_2.Size = New System.Drawing.Size(219, 22)
        Me.cm__menvals_2.Text = "Get C&onstants"
        '
        'cm_mendate
        '
        Me.cm_mendate.Name = "cm_mendate"
        Me.cm_mendate.Size = New System.Drawing.Size(219, 22)
        Me.cm_mendate.Text = "Select Date"
        Me.cm_mendate.Visible = False
        '
        'cm_menfile
        '
        Me.cm_menfile.Name = "cm_menfile"
        Me.cm_menfile.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.cm_menfile.Size = New System.Drawing.Size(219, 22)
        Me.cm_menfile.Text = "Load Value from File"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(216, 6)
        '
        'cm_menquotes
        '
        Me.cm_menquotes.Name = "cm_menquotes"
        Me.cm_menquotes.Size = New System.Drawing.Size(219, 22)
        Me.cm_menquotes.Text = "&Show Quotes"
        '
        'cm_menstype
        '
        Me.cm_menstype.Name = "cm_menstype"
        Me.cm_menstype.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.cm_menstype.Size = New System.Drawing.Size(219, 22)
        Me.cm_menstype.Text = "Show &Data Types"
        '
        'cm_menpk
        '
        Me.cm_menpk.Name = "cm_menpk"
        Me.cm_menpk.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.cm_menpk.Size = New System.Drawing.Size(219, 22)
        Me.cm_menpk.Text = "Show Primary Key"
        '
        'cm_mensetkey
        '
        Me.cm_mensetkey.Name = "cm_mensetkey"
        Me.cm_mensetkey.Size = New System.Drawing.Size(219, 22)
        Me.cm_mensetkey.Text = "Set Key for Table"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(216, 6)
        '
        'cm__meninc_0
        '
        Me.cm__meninc_0.Name = "cm__meninc_0"
        Me.cm__meninc_0.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.cm__meninc_0.Size = New System.Drawing.Size(219, 22)
        Me.cm__meninc_0.Text = "Include All"
        '
        'cm__meninc_1
        '
        Me.cm__meninc_1.Name = "cm__meninc_1"
        Me.cm__meninc_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.cm__meninc_1.Size = New System.Drawing.Size(219, 22)
        Me.cm__meninc_1.Text = "Include None"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(216, 6)
        '
        'cm_menrun
        '
        Me.cm_menrun.Name = "cm_menrun"
        Me.cm_menrun.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.cm_menrun.Size = New System.Drawing.Size(219, 22)
        Me.cm_menrun.Text = "&Run SQL"
        '
        'dataRowTemplate1
        '
        '
        'ColumnManagerRow1
        '
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 24)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(618, 25)
        Me.ts.TabIndex = 22
        '
        'pictbut
        '
        Me.pictbut.Controls.Add(Me.compreview)
        Me.pictbut.Controls.Add(Me.comupd)
        Me.pictbut.Controls.Add(Me.comabort)
        Me.pictbut.Controls.Add(Me.comhow)
        Me.pictbut.Controls.Add(Me.comclose)
        Me.pictbut.Controls.Add(Me.comcheck)
        Me.pictbut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pictbut.Location = New System.Drawing.Point(0, 397)
        Me.pictbut.Name = "pictbut"
        Me.pictbut.Size = New System.Drawing.Size(618, 36)
        Me.pictbut.TabIndex = 23
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statupd})
        Me.statmsg.Location = New System.Drawing.Point(0, 455)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(618, 22)
        Me.statmsg.TabIndex = 24
        '
        'statupd
        '
        Me.statupd.BackColor = System.Drawing.SystemColors.Control
        Me.statupd.Name = "statupd"
        Me.statupd.Size = New System.Drawing.Size(601, 17)
        Me.statupd.Spring = True
        Me.statupd.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssName, Me.tsslType, Me.tssl3, Me.stattran})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 433)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(618, 22)
        Me.StatusStrip1.TabIndex = 25
        '
        'tssName
        '
        Me.tssName.BackColor = System.Drawing.SystemColors.Control
        Me.tssName.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.tssName.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tssName.Name = "tssName"
        Me.tssName.Size = New System.Drawing.Size(4, 17)
        Me.tssName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsslType
        '
        Me.tsslType.BackColor = System.Drawing.SystemColors.Control
        Me.tsslType.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.tsslType.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslType.Name = "tsslType"
        Me.tsslType.Size = New System.Drawing.Size(298, 17)
        Me.tsslType.Spring = True
        Me.tsslType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tssl3
        '
        Me.tssl3.BackColor = System.Drawing.SystemColors.Control
        Me.tssl3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.tssl3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tssl3.Name = "tssl3"
        Me.tssl3.Size = New System.Drawing.Size(298, 17)
        Me.tssl3.Spring = True
        Me.tssl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stattran
        '
        Me.stattran.BackColor = System.Drawing.Color.Red
        Me.stattran.ForeColor = System.Drawing.Color.White
        Me.stattran.Name = "stattran"
        Me.stattran.Size = New System.Drawing.Size(101, 17)
        Me.stattran.Text = "Transaction Mode"
        Me.stattran.Visible = False
        '
        'lblmsg
        '
        Me.lblmsg.AutoSize = True
        Me.lblmsg.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmsg.ForeColor = System.Drawing.Color.Blue
        Me.lblmsg.Location = New System.Drawing.Point(12, 377)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(391, 15)
        Me.lblmsg.TabIndex = 26
        Me.lblmsg.Text = "Note: use the UP Arrow and DOWN Arrow keys to move through the grid"
        '
        'dbarownew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(618, 477)
        Me.Controls.Add(Me.pictbut)
        Me.Controls.Add(Me.lblmsg)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.picted)
        Me.Controls.Add(Me.xg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(11, 18)
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "dbarownew"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Row Details"
        Me.picted.ResumeLayout(False)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsEdit.ResumeLayout(False)
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pictbut.ResumeLayout(False)
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
