Partial Class dbajobs
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mendir = New System.Windows.Forms.ToolStripMenuItem
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem
        Me.menview = New System.Windows.Forms.ToolStripMenuItem
        Me.menjobs = New System.Windows.Forms.ToolStripMenuItem
        Me.menhist = New System.Windows.Forms.ToolStripMenuItem
        Me.menscheduler = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.menref = New System.Windows.Forms.ToolStripMenuItem
        Me.menH = New System.Windows.Forms.ToolStripMenuItem
        Me.menpurgeH = New System.Windows.Forms.ToolStripMenuItem
        Me.mendel = New System.Windows.Forms.ToolStripMenuItem
        Me.mensave = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.menhistF = New System.Windows.Forms.ToolStripMenuItem
        Me.sc1 = New System.Windows.Forms.SplitContainer
        Me.xgJobs = New Xceed.Grid.GridControl
        Me.panelJ = New System.Windows.Forms.Panel
        Me.menrefM = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tc = New System.Windows.Forms.TabControl
        Me.tpj = New System.Windows.Forms.TabPage
        Me.pnldet = New System.Windows.Forms.Panel
        Me.btnviewlog = New System.Windows.Forms.Button
        Me.btneditsql = New System.Windows.Forms.Button
        Me.btnfix = New System.Windows.Forms.Button
        Me.lblfix = New System.Windows.Forms.Label
        Me.btnviewsql = New System.Windows.Forms.Button
        Me.btnbat1 = New System.Windows.Forms.Button
        Me.chkappend = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtlogfile = New System.Windows.Forms.TextBox
        Me.txtsqlfile = New System.Windows.Forms.TextBox
        Me.txtbatfile = New System.Windows.Forms.TextBox
        Me.txtjob = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnsched = New System.Windows.Forms.Button
        Me.btnrun = New System.Windows.Forms.Button
        Me.btndeljob = New System.Windows.Forms.Button
        Me.lbldet = New System.Windows.Forms.Label
        Me.tph = New System.Windows.Forms.TabPage
        Me.sc2 = New System.Windows.Forms.SplitContainer
        Me.btnrefH = New System.Windows.Forms.Button
        Me.xghist = New Xceed.Grid.GridControl
        Me.lblhist = New System.Windows.Forms.Label
        Me.pnlhist = New System.Windows.Forms.Panel
        Me.btndeljobhist = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chklog = New System.Windows.Forms.CheckBox
        Me.chkfiles = New System.Windows.Forms.CheckBox
        Me.txtlog2 = New System.Windows.Forms.TextBox
        Me.tpf = New System.Windows.Forms.TabPage
        Me.lblfiles = New System.Windows.Forms.Label
        Me.pnlfiles = New System.Windows.Forms.Panel
        Me.xgfiles = New Xceed.Grid.GridControl
        Me.pnlfile = New System.Windows.Forms.Panel
        Me.btnfiled = New System.Windows.Forms.Button
        Me.btnfileopen = New System.Windows.Forms.Button
        Me.btnfilesamp = New System.Windows.Forms.Button
        Me.tps = New System.Windows.Forms.TabPage
        Me.pnlsched = New System.Windows.Forms.Panel
        Me.Label15 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rb1 = New System.Windows.Forms.RadioButton
        Me.rb3 = New System.Windows.Forms.RadioButton
        Me.rb2 = New System.Windows.Forms.RadioButton
        Me.txttaskpwd = New System.Windows.Forms.TextBox
        Me.chkrunwhenposs = New System.Windows.Forms.CheckBox
        Me.lblpwd = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.chksecopt = New System.Windows.Forms.CheckBox
        Me.lbluserid = New System.Windows.Forms.Label
        Me.txttaskuserid = New System.Windows.Forms.TextBox
        Me.btnselactaction = New System.Windows.Forms.Button
        Me.gbmonth = New System.Windows.Forms.GroupBox
        Me.lstdaysofm = New System.Windows.Forms.CheckedListBox
        Me.lstmons = New System.Windows.Forms.CheckedListBox
        Me.chkslastday = New System.Windows.Forms.CheckBox
        Me.gbweek = New System.Windows.Forms.GroupBox
        Me.lstdays = New System.Windows.Forms.CheckedListBox
        Me.btntasksel = New System.Windows.Forms.Button
        Me.cmbtaskfreq = New System.Windows.Forms.ComboBox
        Me.txttasktime = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.lbltname = New System.Windows.Forms.Label
        Me.txttaskname = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txttaskdesc = New System.Windows.Forms.TextBox
        Me.lblbatfile = New System.Windows.Forms.Label
        Me.txttaskaction = New System.Windows.Forms.TextBox
        Me.chktaskenabled = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblsched = New System.Windows.Forms.Label
        Me.pnlsche = New System.Windows.Forms.Panel
        Me.btnsdisable = New System.Windows.Forms.Button
        Me.btnsdel = New System.Windows.Forms.Button
        Me.btnsadd = New System.Windows.Forms.Button
        Me.tpl = New System.Windows.Forms.TabPage
        Me.btnsmall = New System.Windows.Forms.Button
        Me.btnbig = New System.Windows.Forms.Button
        Me.txtlog = New System.Windows.Forms.TextBox
        Me.lbllog = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnclose = New System.Windows.Forms.Button
        Me.btnok = New System.Windows.Forms.Button
        Me.ts = New System.Windows.Forms.ToolStrip
        Me.mendel2 = New System.Windows.Forms.ToolStripMenuItem
        Me.cmhist = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc1.Panel1.SuspendLayout()
        Me.sc1.Panel2.SuspendLayout()
        Me.sc1.SuspendLayout()
        CType(Me.xgJobs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelJ.SuspendLayout()
        Me.tc.SuspendLayout()
        Me.tpj.SuspendLayout()
        Me.pnldet.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tph.SuspendLayout()
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc2.Panel1.SuspendLayout()
        Me.sc2.Panel2.SuspendLayout()
        Me.sc2.SuspendLayout()
        CType(Me.xghist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlhist.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpf.SuspendLayout()
        Me.pnlfiles.SuspendLayout()
        CType(Me.xgfiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlfile.SuspendLayout()
        Me.tps.SuspendLayout()
        Me.pnlsched.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.gbmonth.SuspendLayout()
        Me.gbweek.SuspendLayout()
        Me.pnlsche.SuspendLayout()
        Me.tpl.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.cmhist.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 627)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(804, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statmsg
        '
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(789, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.menview, Me.menH})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(804, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mendir, Me.menclose})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'mendir
        '
        Me.mendir.Name = "mendir"
        Me.mendir.Size = New System.Drawing.Size(187, 22)
        Me.mendir.Text = "Open Batch Directory"
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(187, 22)
        Me.menclose.Text = "Close"
        '
        'menview
        '
        Me.menview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menjobs, Me.menhist, Me.menscheduler, Me.ToolStripSeparator1, Me.menref})
        Me.menview.Name = "menview"
        Me.menview.Size = New System.Drawing.Size(44, 20)
        Me.menview.Text = "View"
        '
        'menjobs
        '
        Me.menjobs.Checked = True
        Me.menjobs.CheckOnClick = True
        Me.menjobs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.menjobs.Name = "menjobs"
        Me.menjobs.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.J), System.Windows.Forms.Keys)
        Me.menjobs.Size = New System.Drawing.Size(155, 22)
        Me.menjobs.Text = "Jobs"
        '
        'menhist
        '
        Me.menhist.CheckOnClick = True
        Me.menhist.Name = "menhist"
        Me.menhist.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.menhist.Size = New System.Drawing.Size(155, 22)
        Me.menhist.Text = "History"
        '
        'menscheduler
        '
        Me.menscheduler.CheckOnClick = True
        Me.menscheduler.Name = "menscheduler"
        Me.menscheduler.Size = New System.Drawing.Size(155, 22)
        Me.menscheduler.Text = "Scheduler"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(152, 6)
        '
        'menref
        '
        Me.menref.Name = "menref"
        Me.menref.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menref.Size = New System.Drawing.Size(155, 22)
        Me.menref.Text = "Refresh"
        '
        'menH
        '
        Me.menH.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menpurgeH, Me.mendel, Me.mensave, Me.ToolStripSeparator2, Me.menhistF})
        Me.menH.Name = "menH"
        Me.menH.Size = New System.Drawing.Size(57, 20)
        Me.menH.Text = "History"
        '
        'menpurgeH
        '
        Me.menpurgeH.Name = "menpurgeH"
        Me.menpurgeH.Size = New System.Drawing.Size(233, 22)
        Me.menpurgeH.Text = "Purge History"
        '
        'mendel
        '
        Me.mendel.Name = "mendel"
        Me.mendel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mendel.Size = New System.Drawing.Size(233, 22)
        Me.mendel.Text = "Delete selected entries"
        '
        'mensave
        '
        Me.mensave.Name = "mensave"
        Me.mensave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mensave.Size = New System.Drawing.Size(233, 22)
        Me.mensave.Text = "Save History"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(230, 6)
        '
        'menhistF
        '
        Me.menhistF.CheckOnClick = True
        Me.menhistF.Name = "menhistF"
        Me.menhistF.Size = New System.Drawing.Size(233, 22)
        Me.menhistF.Text = "Show Full File Names"
        '
        'sc1
        '
        Me.sc1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.sc1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc1.Location = New System.Drawing.Point(0, 49)
        Me.sc1.Name = "sc1"
        Me.sc1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc1.Panel1
        '
        Me.sc1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.sc1.Panel1.Controls.Add(Me.xgJobs)
        Me.sc1.Panel1.Controls.Add(Me.panelJ)
        '
        'sc1.Panel2
        '
        Me.sc1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.sc1.Panel2.Controls.Add(Me.tc)
        Me.sc1.Size = New System.Drawing.Size(804, 578)
        Me.sc1.SplitterDistance = 233
        Me.sc1.TabIndex = 10
        '
        'xgJobs
        '
        Me.xgJobs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xgJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgJobs.Location = New System.Drawing.Point(0, 0)
        Me.xgJobs.Name = "xgJobs"
        Me.xgJobs.SingleClickEdit = True
        Me.xgJobs.Size = New System.Drawing.Size(804, 233)
        Me.xgJobs.TabIndex = 5
        '
        'panelJ
        '
        Me.panelJ.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.panelJ.Controls.Add(Me.menrefM)
        Me.panelJ.Controls.Add(Me.Label2)
        Me.panelJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelJ.Location = New System.Drawing.Point(0, 0)
        Me.panelJ.Name = "panelJ"
        Me.panelJ.Size = New System.Drawing.Size(804, 0)
        Me.panelJ.TabIndex = 11
        '
        'menrefM
        '
        Me.menrefM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.menrefM.Image = My.Resources.Resources.refresh
        Me.menrefM.Location = New System.Drawing.Point(765, 9)
        Me.menrefM.Name = "menrefM"
        Me.menrefM.Size = New System.Drawing.Size(27, 23)
        Me.menrefM.TabIndex = 17
        Me.menrefM.TabStop = False
        Me.menrefM.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(804, 40)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Batch Jobs"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tc
        '
        Me.tc.Controls.Add(Me.tpj)
        Me.tc.Controls.Add(Me.tph)
        Me.tc.Controls.Add(Me.tpf)
        Me.tc.Controls.Add(Me.tps)
        Me.tc.Controls.Add(Me.tpl)
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.Size = New System.Drawing.Size(804, 341)
        Me.tc.TabIndex = 7
        '
        'tpj
        '
        Me.tpj.Controls.Add(Me.pnldet)
        Me.tpj.Controls.Add(Me.Panel3)
        Me.tpj.Controls.Add(Me.lbldet)
        Me.tpj.Location = New System.Drawing.Point(4, 26)
        Me.tpj.Name = "tpj"
        Me.tpj.Padding = New System.Windows.Forms.Padding(3)
        Me.tpj.Size = New System.Drawing.Size(796, 311)
        Me.tpj.TabIndex = 0
        Me.tpj.Tag = "d"
        Me.tpj.Text = "Details"
        Me.tpj.UseVisualStyleBackColor = True
        '
        'pnldet
        '
        Me.pnldet.AutoScroll = True
        Me.pnldet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnldet.Controls.Add(Me.btnviewlog)
        Me.pnldet.Controls.Add(Me.btneditsql)
        Me.pnldet.Controls.Add(Me.btnfix)
        Me.pnldet.Controls.Add(Me.lblfix)
        Me.pnldet.Controls.Add(Me.btnviewsql)
        Me.pnldet.Controls.Add(Me.btnbat1)
        Me.pnldet.Controls.Add(Me.chkappend)
        Me.pnldet.Controls.Add(Me.Label6)
        Me.pnldet.Controls.Add(Me.txtlogfile)
        Me.pnldet.Controls.Add(Me.txtsqlfile)
        Me.pnldet.Controls.Add(Me.txtbatfile)
        Me.pnldet.Controls.Add(Me.txtjob)
        Me.pnldet.Controls.Add(Me.Label5)
        Me.pnldet.Controls.Add(Me.Label4)
        Me.pnldet.Controls.Add(Me.Label3)
        Me.pnldet.Controls.Add(Me.Label1)
        Me.pnldet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnldet.Location = New System.Drawing.Point(3, 33)
        Me.pnldet.Name = "pnldet"
        Me.pnldet.Size = New System.Drawing.Size(790, 218)
        Me.pnldet.TabIndex = 6
        '
        'btnviewlog
        '
        Me.btnviewlog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnviewlog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnviewlog.Location = New System.Drawing.Point(666, 99)
        Me.btnviewlog.Name = "btnviewlog"
        Me.btnviewlog.Size = New System.Drawing.Size(54, 21)
        Me.btnviewlog.TabIndex = 21
        Me.btnviewlog.Text = "Edit"
        Me.btnviewlog.UseVisualStyleBackColor = True
        Me.btnviewlog.Visible = False
        '
        'btneditsql
        '
        Me.btneditsql.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btneditsql.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneditsql.Location = New System.Drawing.Point(726, 70)
        Me.btneditsql.Name = "btneditsql"
        Me.btneditsql.Size = New System.Drawing.Size(55, 21)
        Me.btneditsql.TabIndex = 20
        Me.btneditsql.Text = "SQL"
        Me.ToolTip1.SetToolTip(Me.btneditsql, "Edit in SQL window")
        Me.btneditsql.UseVisualStyleBackColor = True
        '
        'btnfix
        '
        Me.btnfix.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnfix.Location = New System.Drawing.Point(383, 158)
        Me.btnfix.Name = "btnfix"
        Me.btnfix.Size = New System.Drawing.Size(57, 22)
        Me.btnfix.TabIndex = 14
        Me.btnfix.Text = "Fix"
        Me.btnfix.UseVisualStyleBackColor = True
        Me.btnfix.Visible = False
        '
        'lblfix
        '
        Me.lblfix.AutoSize = True
        Me.lblfix.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblfix.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfix.ForeColor = System.Drawing.Color.Red
        Me.lblfix.Location = New System.Drawing.Point(20, 160)
        Me.lblfix.Name = "lblfix"
        Me.lblfix.Size = New System.Drawing.Size(45, 17)
        Me.lblfix.TabIndex = 13
        Me.lblfix.Text = "Error: "
        Me.lblfix.Visible = False
        '
        'btnviewsql
        '
        Me.btnviewsql.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnviewsql.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnviewsql.Location = New System.Drawing.Point(666, 70)
        Me.btnviewsql.Name = "btnviewsql"
        Me.btnviewsql.Size = New System.Drawing.Size(54, 21)
        Me.btnviewsql.TabIndex = 11
        Me.btnviewsql.Text = "Edit"
        Me.btnviewsql.UseVisualStyleBackColor = True
        '
        'btnbat1
        '
        Me.btnbat1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnbat1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnbat1.Location = New System.Drawing.Point(666, 42)
        Me.btnbat1.Name = "btnbat1"
        Me.btnbat1.Size = New System.Drawing.Size(54, 21)
        Me.btnbat1.TabIndex = 10
        Me.btnbat1.Text = "Edit"
        Me.btnbat1.UseVisualStyleBackColor = True
        '
        'chkappend
        '
        Me.chkappend.AutoSize = True
        Me.chkappend.Location = New System.Drawing.Point(120, 134)
        Me.chkappend.Name = "chkappend"
        Me.chkappend.Size = New System.Drawing.Size(15, 14)
        Me.chkappend.TabIndex = 9
        Me.chkappend.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(20, 133)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 15)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Append Log File"
        '
        'txtlogfile
        '
        Me.txtlogfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtlogfile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtlogfile.Location = New System.Drawing.Point(120, 98)
        Me.txtlogfile.Name = "txtlogfile"
        Me.txtlogfile.ReadOnly = True
        Me.txtlogfile.Size = New System.Drawing.Size(540, 23)
        Me.txtlogfile.TabIndex = 7
        '
        'txtsqlfile
        '
        Me.txtsqlfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtsqlfile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsqlfile.Location = New System.Drawing.Point(120, 69)
        Me.txtsqlfile.Name = "txtsqlfile"
        Me.txtsqlfile.ReadOnly = True
        Me.txtsqlfile.Size = New System.Drawing.Size(540, 23)
        Me.txtsqlfile.TabIndex = 6
        '
        'txtbatfile
        '
        Me.txtbatfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtbatfile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbatfile.Location = New System.Drawing.Point(120, 41)
        Me.txtbatfile.Name = "txtbatfile"
        Me.txtbatfile.ReadOnly = True
        Me.txtbatfile.Size = New System.Drawing.Size(540, 23)
        Me.txtbatfile.TabIndex = 5
        '
        'txtjob
        '
        Me.txtjob.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtjob.Location = New System.Drawing.Point(120, 13)
        Me.txtjob.Name = "txtjob"
        Me.txtjob.ReadOnly = True
        Me.txtjob.Size = New System.Drawing.Size(307, 23)
        Me.txtjob.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 101)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 15)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Log File"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "SQL File"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Batch File"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Job Name"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnsched)
        Me.Panel3.Controls.Add(Me.btnrun)
        Me.Panel3.Controls.Add(Me.btndeljob)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(3, 251)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(790, 57)
        Me.Panel3.TabIndex = 19
        '
        'btnsched
        '
        Me.btnsched.AutoSize = True
        Me.btnsched.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsched.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnsched.Location = New System.Drawing.Point(134, 9)
        Me.btnsched.Name = "btnsched"
        Me.btnsched.Size = New System.Drawing.Size(108, 34)
        Me.btnsched.TabIndex = 17
        Me.btnsched.Text = "Schedule Job"
        Me.btnsched.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnsched.UseVisualStyleBackColor = True
        '
        'btnrun
        '
        Me.btnrun.AutoSize = True
        Me.btnrun.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnrun.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnrun.Location = New System.Drawing.Point(8, 9)
        Me.btnrun.Name = "btnrun"
        Me.btnrun.Size = New System.Drawing.Size(108, 34)
        Me.btnrun.TabIndex = 16
        Me.btnrun.Text = "Run Job Now"
        Me.btnrun.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnrun.UseVisualStyleBackColor = True
        '
        'btndeljob
        '
        Me.btndeljob.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btndeljob.AutoSize = True
        Me.btndeljob.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btndeljob.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btndeljob.Location = New System.Drawing.Point(684, 9)
        Me.btndeljob.Name = "btndeljob"
        Me.btndeljob.Size = New System.Drawing.Size(93, 34)
        Me.btndeljob.TabIndex = 18
        Me.btndeljob.Text = "Delete Job"
        Me.btndeljob.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btndeljob.UseVisualStyleBackColor = True
        '
        'lbldet
        '
        Me.lbldet.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lbldet.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbldet.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbldet.Location = New System.Drawing.Point(3, 3)
        Me.lbldet.Name = "lbldet"
        Me.lbldet.Size = New System.Drawing.Size(790, 30)
        Me.lbldet.TabIndex = 10
        Me.lbldet.Text = "Details of Job"
        Me.lbldet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tph
        '
        Me.tph.Controls.Add(Me.sc2)
        Me.tph.Location = New System.Drawing.Point(4, 26)
        Me.tph.Name = "tph"
        Me.tph.Padding = New System.Windows.Forms.Padding(3)
        Me.tph.Size = New System.Drawing.Size(796, 311)
        Me.tph.TabIndex = 1
        Me.tph.Tag = "h"
        Me.tph.Text = "History"
        Me.tph.UseVisualStyleBackColor = True
        '
        'sc2
        '
        Me.sc2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc2.Location = New System.Drawing.Point(3, 3)
        Me.sc2.Name = "sc2"
        '
        'sc2.Panel1
        '
        Me.sc2.Panel1.Controls.Add(Me.btnrefH)
        Me.sc2.Panel1.Controls.Add(Me.xghist)
        Me.sc2.Panel1.Controls.Add(Me.lblhist)
        Me.sc2.Panel1.Controls.Add(Me.pnlhist)
        '
        'sc2.Panel2
        '
        Me.sc2.Panel2.Controls.Add(Me.txtlog2)
        Me.sc2.Panel2Collapsed = True
        Me.sc2.Size = New System.Drawing.Size(790, 305)
        Me.sc2.SplitterDistance = 213
        Me.sc2.TabIndex = 16
        '
        'btnrefH
        '
        Me.btnrefH.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnrefH.Image = My.Resources.Resources.refresh
        Me.btnrefH.Location = New System.Drawing.Point(758, 3)
        Me.btnrefH.Name = "btnrefH"
        Me.btnrefH.Size = New System.Drawing.Size(27, 23)
        Me.btnrefH.TabIndex = 18
        Me.btnrefH.TabStop = False
        Me.btnrefH.UseVisualStyleBackColor = True
        '
        'xghist
        '
        Me.xghist.BackColor = System.Drawing.SystemColors.Menu
        Me.xghist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xghist.ClipCurrentCellSelection = True
        Me.xghist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xghist.Location = New System.Drawing.Point(0, 30)
        Me.xghist.Name = "xgJobs"
        Me.xghist.SingleClickEdit = True
        Me.xghist.Size = New System.Drawing.Size(790, 231)
        Me.xghist.TabIndex = 5
        '
        'lblhist
        '
        Me.lblhist.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblhist.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblhist.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhist.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblhist.Location = New System.Drawing.Point(0, 0)
        Me.lblhist.Name = "lblhist"
        Me.lblhist.Size = New System.Drawing.Size(790, 30)
        Me.lblhist.TabIndex = 7
        Me.lblhist.Text = "Job History"
        Me.lblhist.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlhist
        '
        Me.pnlhist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlhist.Controls.Add(Me.btndeljobhist)
        Me.pnlhist.Controls.Add(Me.GroupBox1)
        Me.pnlhist.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlhist.Location = New System.Drawing.Point(0, 261)
        Me.pnlhist.Name = "pnlhist"
        Me.pnlhist.Size = New System.Drawing.Size(790, 44)
        Me.pnlhist.TabIndex = 15
        '
        'btndeljobhist
        '
        Me.btndeljobhist.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btndeljobhist.AutoSize = True
        Me.btndeljobhist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btndeljobhist.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btndeljobhist.Location = New System.Drawing.Point(686, 8)
        Me.btndeljobhist.Name = "btndeljobhist"
        Me.btndeljobhist.Size = New System.Drawing.Size(93, 27)
        Me.btndeljobhist.TabIndex = 19
        Me.btndeljobhist.Text = "Delete History"
        Me.btndeljobhist.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btndeljobhist.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chklog)
        Me.GroupBox1.Controls.Add(Me.chkfiles)
        Me.GroupBox1.Location = New System.Drawing.Point(4, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(241, 36)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'chklog
        '
        Me.chklog.AutoSize = True
        Me.chklog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklog.Location = New System.Drawing.Point(6, 12)
        Me.chklog.Name = "chklog"
        Me.chklog.Size = New System.Drawing.Size(99, 19)
        Me.chklog.TabIndex = 3
        Me.chklog.Text = "Show Log File"
        Me.chklog.UseVisualStyleBackColor = True
        '
        'chkfiles
        '
        Me.chkfiles.AutoSize = True
        Me.chkfiles.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkfiles.Location = New System.Drawing.Point(116, 12)
        Me.chkfiles.Name = "chkfiles"
        Me.chkfiles.Size = New System.Drawing.Size(118, 19)
        Me.chkfiles.TabIndex = 2
        Me.chkfiles.Text = "Show Export Files"
        Me.chkfiles.UseVisualStyleBackColor = True
        '
        'txtlog2
        '
        Me.txtlog2.BackColor = System.Drawing.Color.White
        Me.txtlog2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtlog2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtlog2.Location = New System.Drawing.Point(0, 0)
        Me.txtlog2.Multiline = True
        Me.txtlog2.Name = "txtlog2"
        Me.txtlog2.ReadOnly = True
        Me.txtlog2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtlog2.Size = New System.Drawing.Size(96, 100)
        Me.txtlog2.TabIndex = 12
        Me.txtlog2.TabStop = False
        '
        'tpf
        '
        Me.tpf.Controls.Add(Me.lblfiles)
        Me.tpf.Controls.Add(Me.pnlfiles)
        Me.tpf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tpf.Location = New System.Drawing.Point(4, 26)
        Me.tpf.Name = "tpf"
        Me.tpf.Size = New System.Drawing.Size(796, 311)
        Me.tpf.TabIndex = 2
        Me.tpf.Tag = "f"
        Me.tpf.Text = "Files"
        Me.tpf.UseVisualStyleBackColor = True
        '
        'lblfiles
        '
        Me.lblfiles.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblfiles.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblfiles.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblfiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblfiles.Location = New System.Drawing.Point(0, 0)
        Me.lblfiles.Name = "lblfiles"
        Me.lblfiles.Size = New System.Drawing.Size(796, 30)
        Me.lblfiles.TabIndex = 8
        Me.lblfiles.Text = "Exported Files"
        Me.lblfiles.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlfiles
        '
        Me.pnlfiles.Controls.Add(Me.xgfiles)
        Me.pnlfiles.Controls.Add(Me.pnlfile)
        Me.pnlfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlfiles.Location = New System.Drawing.Point(0, 0)
        Me.pnlfiles.Name = "pnlfiles"
        Me.pnlfiles.Size = New System.Drawing.Size(796, 311)
        Me.pnlfiles.TabIndex = 9
        '
        'xgfiles
        '
        Me.xgfiles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xgfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgfiles.Location = New System.Drawing.Point(0, 0)
        Me.xgfiles.Name = "xgFiles"
        Me.xgfiles.SingleClickEdit = True
        Me.xgfiles.Size = New System.Drawing.Size(796, 266)
        Me.xgfiles.TabIndex = 5
        '
        'pnlfile
        '
        Me.pnlfile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlfile.Controls.Add(Me.btnfiled)
        Me.pnlfile.Controls.Add(Me.btnfileopen)
        Me.pnlfile.Controls.Add(Me.btnfilesamp)
        Me.pnlfile.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlfile.Location = New System.Drawing.Point(0, 266)
        Me.pnlfile.Name = "pnlfile"
        Me.pnlfile.Size = New System.Drawing.Size(796, 45)
        Me.pnlfile.TabIndex = 6
        '
        'btnfiled
        '
        Me.btnfiled.AutoSize = True
        Me.btnfiled.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnfiled.Location = New System.Drawing.Point(195, 8)
        Me.btnfiled.Name = "btnfiled"
        Me.btnfiled.Size = New System.Drawing.Size(103, 27)
        Me.btnfiled.TabIndex = 2
        Me.btnfiled.Text = "Goto directory"
        Me.btnfiled.UseVisualStyleBackColor = True
        '
        'btnfileopen
        '
        Me.btnfileopen.AutoSize = True
        Me.btnfileopen.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnfileopen.Location = New System.Drawing.Point(113, 8)
        Me.btnfileopen.Name = "btnfileopen"
        Me.btnfileopen.Size = New System.Drawing.Size(73, 27)
        Me.btnfileopen.TabIndex = 1
        Me.btnfileopen.Text = "Open File"
        Me.btnfileopen.UseVisualStyleBackColor = True
        '
        'btnfilesamp
        '
        Me.btnfilesamp.AutoSize = True
        Me.btnfilesamp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnfilesamp.Location = New System.Drawing.Point(6, 8)
        Me.btnfilesamp.Name = "btnfilesamp"
        Me.btnfilesamp.Size = New System.Drawing.Size(96, 27)
        Me.btnfilesamp.TabIndex = 0
        Me.btnfilesamp.Text = "Show Sample"
        Me.btnfilesamp.UseVisualStyleBackColor = True
        '
        'tps
        '
        Me.tps.AutoScroll = True
        Me.tps.Controls.Add(Me.pnlsched)
        Me.tps.Controls.Add(Me.lblsched)
        Me.tps.Controls.Add(Me.pnlsche)
        Me.tps.Location = New System.Drawing.Point(4, 26)
        Me.tps.Name = "tps"
        Me.tps.Size = New System.Drawing.Size(796, 311)
        Me.tps.TabIndex = 3
        Me.tps.Tag = "sch"
        Me.tps.Text = "Schedule"
        Me.tps.UseVisualStyleBackColor = True
        '
        'pnlsched
        '
        Me.pnlsched.AutoScroll = True
        Me.pnlsched.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlsched.Controls.Add(Me.Label15)
        Me.pnlsched.Controls.Add(Me.Panel2)
        Me.pnlsched.Controls.Add(Me.txttaskpwd)
        Me.pnlsched.Controls.Add(Me.chkrunwhenposs)
        Me.pnlsched.Controls.Add(Me.lblpwd)
        Me.pnlsched.Controls.Add(Me.Label7)
        Me.pnlsched.Controls.Add(Me.Label13)
        Me.pnlsched.Controls.Add(Me.chksecopt)
        Me.pnlsched.Controls.Add(Me.lbluserid)
        Me.pnlsched.Controls.Add(Me.txttaskuserid)
        Me.pnlsched.Controls.Add(Me.btnselactaction)
        Me.pnlsched.Controls.Add(Me.gbmonth)
        Me.pnlsched.Controls.Add(Me.gbweek)
        Me.pnlsched.Controls.Add(Me.btntasksel)
        Me.pnlsched.Controls.Add(Me.cmbtaskfreq)
        Me.pnlsched.Controls.Add(Me.txttasktime)
        Me.pnlsched.Controls.Add(Me.Label14)
        Me.pnlsched.Controls.Add(Me.lbltname)
        Me.pnlsched.Controls.Add(Me.txttaskname)
        Me.pnlsched.Controls.Add(Me.Label8)
        Me.pnlsched.Controls.Add(Me.txttaskdesc)
        Me.pnlsched.Controls.Add(Me.lblbatfile)
        Me.pnlsched.Controls.Add(Me.txttaskaction)
        Me.pnlsched.Controls.Add(Me.chktaskenabled)
        Me.pnlsched.Controls.Add(Me.Label10)
        Me.pnlsched.Controls.Add(Me.Label11)
        Me.pnlsched.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlsched.Location = New System.Drawing.Point(0, 30)
        Me.pnlsched.Name = "pnlsched"
        Me.pnlsched.Size = New System.Drawing.Size(796, 236)
        Me.pnlsched.TabIndex = 24
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(191, 323)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(368, 15)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "When you use this option, you must also enter the userid / password"
        Me.Label15.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.LightGray
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.rb1)
        Me.Panel2.Controls.Add(Me.rb3)
        Me.Panel2.Controls.Add(Me.rb2)
        Me.Panel2.Location = New System.Drawing.Point(23, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(438, 40)
        Me.Panel2.TabIndex = 46
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rb1.Location = New System.Drawing.Point(9, 9)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(131, 21)
        Me.rb1.TabIndex = 0
        Me.rb1.TabStop = True
        Me.rb1.Text = "Properties of Task"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rb3.Location = New System.Drawing.Point(312, 9)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(109, 21)
        Me.rb3.TabIndex = 2
        Me.rb3.TabStop = True
        Me.rb3.Text = "Add New Task"
        Me.rb3.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rb2.Location = New System.Drawing.Point(156, 9)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(140, 21)
        Me.rb2.TabIndex = 1
        Me.rb2.TabStop = True
        Me.rb2.Text = "Update/Delete Task"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'txttaskpwd
        '
        Me.txttaskpwd.Enabled = False
        Me.txttaskpwd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttaskpwd.Location = New System.Drawing.Point(170, 290)
        Me.txttaskpwd.Name = "txttaskpwd"
        Me.txttaskpwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txttaskpwd.Size = New System.Drawing.Size(173, 23)
        Me.txttaskpwd.TabIndex = 40
        '
        'chkrunwhenposs
        '
        Me.chkrunwhenposs.AutoSize = True
        Me.chkrunwhenposs.Location = New System.Drawing.Point(170, 232)
        Me.chkrunwhenposs.Name = "chkrunwhenposs"
        Me.chkrunwhenposs.Size = New System.Drawing.Size(15, 14)
        Me.chkrunwhenposs.TabIndex = 45
        Me.chkrunwhenposs.UseVisualStyleBackColor = True
        '
        'lblpwd
        '
        Me.lblpwd.AutoSize = True
        Me.lblpwd.Enabled = False
        Me.lblpwd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpwd.Location = New System.Drawing.Point(22, 293)
        Me.lblpwd.Name = "lblpwd"
        Me.lblpwd.Size = New System.Drawing.Size(57, 15)
        Me.lblpwd.TabIndex = 39
        Me.lblpwd.Text = "Password"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(22, 231)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 15)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Run if schedule missed?"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(22, 321)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(143, 15)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "Run when not logged on?"
        '
        'chksecopt
        '
        Me.chksecopt.AutoSize = True
        Me.chksecopt.Location = New System.Drawing.Point(170, 323)
        Me.chksecopt.Name = "chksecopt"
        Me.chksecopt.Size = New System.Drawing.Size(15, 14)
        Me.chksecopt.TabIndex = 41
        Me.chksecopt.UseVisualStyleBackColor = True
        '
        'lbluserid
        '
        Me.lbluserid.AutoSize = True
        Me.lbluserid.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbluserid.Location = New System.Drawing.Point(22, 261)
        Me.lbluserid.Name = "lbluserid"
        Me.lbluserid.Size = New System.Drawing.Size(40, 15)
        Me.lbluserid.TabIndex = 34
        Me.lbluserid.Text = "Userid"
        '
        'txttaskuserid
        '
        Me.txttaskuserid.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttaskuserid.Location = New System.Drawing.Point(170, 256)
        Me.txttaskuserid.Name = "txttaskuserid"
        Me.txttaskuserid.Size = New System.Drawing.Size(173, 23)
        Me.txttaskuserid.TabIndex = 33
        '
        'btnselactaction
        '
        Me.btnselactaction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnselactaction.AutoSize = True
        Me.btnselactaction.Location = New System.Drawing.Point(710, 114)
        Me.btnselactaction.Name = "btnselactaction"
        Me.btnselactaction.Size = New System.Drawing.Size(33, 27)
        Me.btnselactaction.TabIndex = 32
        Me.btnselactaction.Text = "..."
        Me.btnselactaction.UseVisualStyleBackColor = True
        Me.btnselactaction.Visible = False
        '
        'gbmonth
        '
        Me.gbmonth.Controls.Add(Me.lstdaysofm)
        Me.gbmonth.Controls.Add(Me.lstmons)
        Me.gbmonth.Controls.Add(Me.chkslastday)
        Me.gbmonth.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbmonth.ForeColor = System.Drawing.Color.Blue
        Me.gbmonth.Location = New System.Drawing.Point(385, 143)
        Me.gbmonth.Name = "gbmonth"
        Me.gbmonth.Size = New System.Drawing.Size(378, 176)
        Me.gbmonth.TabIndex = 31
        Me.gbmonth.TabStop = False
        Me.gbmonth.Text = "Monthly Schedule"
        '
        'lstdaysofm
        '
        Me.lstdaysofm.CheckOnClick = True
        Me.lstdaysofm.ColumnWidth = 60
        Me.lstdaysofm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstdaysofm.FormattingEnabled = True
        Me.lstdaysofm.Location = New System.Drawing.Point(120, 21)
        Me.lstdaysofm.MultiColumn = True
        Me.lstdaysofm.Name = "lstdaysofm"
        Me.lstdaysofm.Size = New System.Drawing.Size(252, 130)
        Me.lstdaysofm.TabIndex = 30
        '
        'lstmons
        '
        Me.lstmons.CheckOnClick = True
        Me.lstmons.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstmons.FormattingEnabled = True
        Me.lstmons.Location = New System.Drawing.Point(6, 21)
        Me.lstmons.Name = "lstmons"
        Me.lstmons.Size = New System.Drawing.Size(108, 130)
        Me.lstmons.TabIndex = 32
        '
        'chkslastday
        '
        Me.chkslastday.AutoSize = True
        Me.chkslastday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkslastday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkslastday.Location = New System.Drawing.Point(123, 157)
        Me.chkslastday.Name = "chkslastday"
        Me.chkslastday.Size = New System.Drawing.Size(122, 19)
        Me.chkslastday.TabIndex = 31
        Me.chkslastday.Text = "Last day of month"
        Me.chkslastday.UseVisualStyleBackColor = True
        '
        'gbweek
        '
        Me.gbweek.Controls.Add(Me.lstdays)
        Me.gbweek.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbweek.ForeColor = System.Drawing.Color.Blue
        Me.gbweek.Location = New System.Drawing.Point(208, 150)
        Me.gbweek.Name = "gbweek"
        Me.gbweek.Size = New System.Drawing.Size(160, 174)
        Me.gbweek.TabIndex = 30
        Me.gbweek.TabStop = False
        Me.gbweek.Text = "Weekly Schedule"
        '
        'lstdays
        '
        Me.lstdays.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstdays.FormattingEnabled = True
        Me.lstdays.Location = New System.Drawing.Point(15, 20)
        Me.lstdays.Name = "lstdays"
        Me.lstdays.Size = New System.Drawing.Size(134, 130)
        Me.lstdays.TabIndex = 0
        '
        'btntasksel
        '
        Me.btntasksel.AutoSize = True
        Me.btntasksel.Location = New System.Drawing.Point(346, 197)
        Me.btntasksel.Name = "btntasksel"
        Me.btntasksel.Size = New System.Drawing.Size(33, 27)
        Me.btntasksel.TabIndex = 29
        Me.btntasksel.Text = "..."
        Me.btntasksel.UseVisualStyleBackColor = True
        '
        'cmbtaskfreq
        '
        Me.cmbtaskfreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbtaskfreq.FormattingEnabled = True
        Me.cmbtaskfreq.Items.AddRange(New Object() {"Single Run", "Daily", "Weekly", "Monthly"})
        Me.cmbtaskfreq.Location = New System.Drawing.Point(170, 166)
        Me.cmbtaskfreq.Name = "cmbtaskfreq"
        Me.cmbtaskfreq.Size = New System.Drawing.Size(173, 25)
        Me.cmbtaskfreq.TabIndex = 27
        '
        'txttasktime
        '
        Me.txttasktime.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttasktime.Location = New System.Drawing.Point(170, 200)
        Me.txttasktime.Name = "txttasktime"
        Me.txttasktime.Size = New System.Drawing.Size(173, 23)
        Me.txttasktime.TabIndex = 26
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(22, 203)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 15)
        Me.Label14.TabIndex = 17
        Me.Label14.Text = "Start Time"
        '
        'lbltname
        '
        Me.lbltname.AutoSize = True
        Me.lbltname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltname.Location = New System.Drawing.Point(22, 58)
        Me.lbltname.Name = "lbltname"
        Me.lbltname.Size = New System.Drawing.Size(64, 15)
        Me.lbltname.TabIndex = 10
        Me.lbltname.Text = "Task Name"
        '
        'txttaskname
        '
        Me.txttaskname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttaskname.Location = New System.Drawing.Point(170, 55)
        Me.txttaskname.Name = "txttaskname"
        Me.txttaskname.Size = New System.Drawing.Size(212, 23)
        Me.txttaskname.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(22, 87)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 15)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Task Description"
        '
        'txttaskdesc
        '
        Me.txttaskdesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txttaskdesc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttaskdesc.Location = New System.Drawing.Point(170, 84)
        Me.txttaskdesc.Name = "txttaskdesc"
        Me.txttaskdesc.Size = New System.Drawing.Size(489, 23)
        Me.txttaskdesc.TabIndex = 13
        '
        'lblbatfile
        '
        Me.lblbatfile.AutoSize = True
        Me.lblbatfile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbatfile.Location = New System.Drawing.Point(22, 118)
        Me.lblbatfile.Name = "lblbatfile"
        Me.lblbatfile.Size = New System.Drawing.Size(93, 15)
        Me.lblbatfile.TabIndex = 14
        Me.lblbatfile.Text = "Batch File to run"
        '
        'txttaskaction
        '
        Me.txttaskaction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txttaskaction.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttaskaction.Location = New System.Drawing.Point(170, 114)
        Me.txttaskaction.Name = "txttaskaction"
        Me.txttaskaction.Size = New System.Drawing.Size(534, 23)
        Me.txttaskaction.TabIndex = 15
        '
        'chktaskenabled
        '
        Me.chktaskenabled.AutoSize = True
        Me.chktaskenabled.Location = New System.Drawing.Point(170, 146)
        Me.chktaskenabled.Name = "chktaskenabled"
        Me.chktaskenabled.Size = New System.Drawing.Size(15, 14)
        Me.chktaskenabled.TabIndex = 19
        Me.chktaskenabled.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(22, 173)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 15)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "How often?"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(22, 145)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 15)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Enabled?"
        '
        'lblsched
        '
        Me.lblsched.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblsched.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblsched.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsched.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblsched.Location = New System.Drawing.Point(0, 0)
        Me.lblsched.Name = "lblsched"
        Me.lblsched.Size = New System.Drawing.Size(796, 30)
        Me.lblsched.TabIndex = 9
        Me.lblsched.Text = "Details of Scheduled Task"
        Me.lblsched.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlsche
        '
        Me.pnlsche.BackColor = System.Drawing.Color.Transparent
        Me.pnlsche.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlsche.Controls.Add(Me.btnsdisable)
        Me.pnlsche.Controls.Add(Me.btnsdel)
        Me.pnlsche.Controls.Add(Me.btnsadd)
        Me.pnlsche.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlsche.Location = New System.Drawing.Point(0, 266)
        Me.pnlsche.Name = "pnlsche"
        Me.pnlsche.Size = New System.Drawing.Size(796, 45)
        Me.pnlsche.TabIndex = 8
        '
        'btnsdisable
        '
        Me.btnsdisable.AutoSize = True
        Me.btnsdisable.Location = New System.Drawing.Point(150, 9)
        Me.btnsdisable.Name = "btnsdisable"
        Me.btnsdisable.Size = New System.Drawing.Size(99, 27)
        Me.btnsdisable.TabIndex = 4
        Me.btnsdisable.Text = "Disable Task"
        Me.btnsdisable.UseVisualStyleBackColor = True
        '
        'btnsdel
        '
        Me.btnsdel.AutoSize = True
        Me.btnsdel.Location = New System.Drawing.Point(281, 9)
        Me.btnsdel.Name = "btnsdel"
        Me.btnsdel.Size = New System.Drawing.Size(110, 27)
        Me.btnsdel.TabIndex = 3
        Me.btnsdel.Text = "Delete Task"
        Me.btnsdel.UseVisualStyleBackColor = True
        '
        'btnsadd
        '
        Me.btnsadd.AutoSize = True
        Me.btnsadd.Enabled = False
        Me.btnsadd.Location = New System.Drawing.Point(6, 9)
        Me.btnsadd.Name = "btnsadd"
        Me.btnsadd.Size = New System.Drawing.Size(115, 27)
        Me.btnsadd.TabIndex = 2
        Me.btnsadd.Text = "Add Task"
        Me.btnsadd.UseVisualStyleBackColor = True
        '
        'tpl
        '
        Me.tpl.Controls.Add(Me.btnsmall)
        Me.tpl.Controls.Add(Me.btnbig)
        Me.tpl.Controls.Add(Me.txtlog)
        Me.tpl.Controls.Add(Me.lbllog)
        Me.tpl.Location = New System.Drawing.Point(4, 26)
        Me.tpl.Name = "tpl"
        Me.tpl.Padding = New System.Windows.Forms.Padding(3)
        Me.tpl.Size = New System.Drawing.Size(796, 311)
        Me.tpl.TabIndex = 4
        Me.tpl.Tag = "log"
        Me.tpl.Text = "Log"
        Me.tpl.UseVisualStyleBackColor = True
        '
        'btnsmall
        '
        Me.btnsmall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsmall.Location = New System.Drawing.Point(761, 6)
        Me.btnsmall.Name = "btnsmall"
        Me.btnsmall.Size = New System.Drawing.Size(27, 23)
        Me.btnsmall.TabIndex = 13
        Me.btnsmall.TabStop = False
        Me.btnsmall.UseVisualStyleBackColor = True
        '
        'btnbig
        '
        Me.btnbig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnbig.Location = New System.Drawing.Point(728, 6)
        Me.btnbig.Name = "btnbig"
        Me.btnbig.Size = New System.Drawing.Size(27, 23)
        Me.btnbig.TabIndex = 12
        Me.btnbig.TabStop = False
        Me.btnbig.UseVisualStyleBackColor = True
        '
        'txtlog
        '
        Me.txtlog.BackColor = System.Drawing.Color.White
        Me.txtlog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtlog.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtlog.Location = New System.Drawing.Point(3, 33)
        Me.txtlog.Multiline = True
        Me.txtlog.Name = "txtlog"
        Me.txtlog.ReadOnly = True
        Me.txtlog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtlog.Size = New System.Drawing.Size(790, 275)
        Me.txtlog.TabIndex = 11
        Me.txtlog.TabStop = False
        '
        'lbllog
        '
        Me.lbllog.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lbllog.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllog.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbllog.Location = New System.Drawing.Point(3, 3)
        Me.lbllog.Name = "lbllog"
        Me.lbllog.Size = New System.Drawing.Size(790, 30)
        Me.lbllog.TabIndex = 10
        Me.lbllog.Text = "Log File"
        Me.lbllog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnclose)
        Me.Panel1.Controls.Add(Me.btnok)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 627)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(804, 0)
        Me.Panel1.TabIndex = 3
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnclose.Location = New System.Drawing.Point(305, 2)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(64, 25)
        Me.btnclose.TabIndex = 1
        Me.btnclose.Text = "Close"
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(12, 6)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(64, 25)
        Me.btnok.TabIndex = 0
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 24)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(804, 25)
        Me.ts.TabIndex = 4
        Me.ts.Text = "ToolStrip1"
        '
        'mendel2
        '
        Me.mendel2.Name = "mendel2"
        Me.mendel2.Size = New System.Drawing.Size(191, 22)
        Me.mendel2.Text = "Delete selected entries"
        '
        'cmhist
        '
        Me.cmhist.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mendel2})
        Me.cmhist.Name = "cmhist"
        Me.cmhist.Size = New System.Drawing.Size(192, 26)
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.ReshowDelay = 100
        '
        'dbajobs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(804, 649)
        Me.Controls.Add(Me.sc1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "dbajobs"
        Me.Text = "Batch Jobs"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.sc1.Panel1.ResumeLayout(False)
        Me.sc1.Panel2.ResumeLayout(False)
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc1.ResumeLayout(False)
        CType(Me.xgJobs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelJ.ResumeLayout(False)
        Me.tc.ResumeLayout(False)
        Me.tpj.ResumeLayout(False)
        Me.pnldet.ResumeLayout(False)
        Me.pnldet.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tph.ResumeLayout(False)
        Me.sc2.Panel1.ResumeLayout(False)
        Me.sc2.Panel2.ResumeLayout(False)
        Me.sc2.Panel2.PerformLayout()
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc2.ResumeLayout(False)
        CType(Me.xghist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlhist.ResumeLayout(False)
        Me.pnlhist.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpf.ResumeLayout(False)
        Me.pnlfiles.ResumeLayout(False)
        CType(Me.xgfiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlfile.ResumeLayout(False)
        Me.pnlfile.PerformLayout()
        Me.tps.ResumeLayout(False)
        Me.pnlsched.ResumeLayout(False)
        Me.pnlsched.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.gbmonth.ResumeLayout(False)
        Me.gbmonth.PerformLayout()
        Me.gbweek.ResumeLayout(False)
        Me.pnlsche.ResumeLayout(False)
        Me.pnlsche.PerformLayout()
        Me.tpl.ResumeLayout(False)
        Me.tpl.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.cmhist.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
