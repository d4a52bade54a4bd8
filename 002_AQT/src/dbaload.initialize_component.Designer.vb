Partial Class dbaload
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comdown = New System.Windows.Forms.Button()
        Me.comup = New System.Windows.Forms.Button()
        Me.comreset = New System.Windows.Forms.Button()
        Me.Comdef = New System.Windows.Forms.Button()
        Me._comabove_2 = New System.Windows.Forms.Button()
        Me._comabove_0 = New System.Windows.Forms.Button()
        Me.comedit = New System.Windows.Forms.Button()
        Me._comload_0 = New System.Windows.Forms.Button()
        Me._comload_1 = New System.Windows.Forms.Button()
        Me.comrefresh = New System.Windows.Forms.Button()
        Me.ss = New System.Windows.Forms.TabControl()
        Me._ss_TabPage0 = New System.Windows.Forms.TabPage()
        Me._frm_4 = New System.Windows.Forms.GroupBox()
        Me.gpdelim = New System.Windows.Forms.GroupBox()
        Me.txtdelim = New System.Windows.Forms.TextBox()
        Me.rbdelim3 = New System.Windows.Forms.RadioButton()
        Me.txthex = New System.Windows.Forms.TextBox()
        Me.rbdelim2 = New System.Windows.Forms.RadioButton()
        Me.rbdelim1 = New System.Windows.Forms.RadioButton()
        Me.rbdelim0 = New System.Windows.Forms.RadioButton()
        Me.cmbencoding = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me._cmbfile_0 = New System.Windows.Forms.ComboBox()
        Me.comviewf = New System.Windows.Forms.Button()
        Me.chkrowflag = New System.Windows.Forms.CheckBox()
        Me.txtsdelim = New System.Windows.Forms.TextBox()
        Me._comview_0 = New System.Windows.Forms.Button()
        Me._comselfile_0 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.tvsource = New System.Windows.Forms.TreeView()
        Me._frm_2 = New System.Windows.Forms.GroupBox()
        Me._comsel_1 = New System.Windows.Forms.Button()
        Me._cmbdbs_1 = New System.Windows.Forms.ComboBox()
        Me._cmbtable_1 = New System.Windows.Forms.ComboBox()
        Me.chksametab1 = New System.Windows.Forms.CheckBox()
        Me.chksametab2 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me._ss_TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtmsg = New System.Windows.Forms.TextBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnscan = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me._comssel_1 = New System.Windows.Forms.Button()
        Me._comssel_0 = New System.Windows.Forms.Button()
        Me.xgTab = New Xceed.Grid.GridControl()
        Me.drtT = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.btnauto = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.xgSource = New Xceed.Grid.GridControl()
        Me.drtS = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow2 = New Xceed.Grid.ColumnManagerRow()
        Me._ss_TabPage2 = New System.Windows.Forms.TabPage()
        Me.gpfunc = New System.Windows.Forms.GroupBox()
        Me.txtcolfunc5 = New System.Windows.Forms.TextBox()
        Me.txtcoltype5 = New System.Windows.Forms.TextBox()
        Me.txtcolfunc4 = New System.Windows.Forms.TextBox()
        Me.txtcolfunc3 = New System.Windows.Forms.TextBox()
        Me.txtcolfunc2 = New System.Windows.Forms.TextBox()
        Me.txtcolfunc1 = New System.Windows.Forms.TextBox()
        Me.txtcoltype4 = New System.Windows.Forms.TextBox()
        Me.txtcoltype3 = New System.Windows.Forms.TextBox()
        Me.txtcoltype2 = New System.Windows.Forms.TextBox()
        Me.txtcoltype1 = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.FramePlus1 = New System.Windows.Forms.GroupBox()
        Me.chkbulk = New System.Windows.Forms.CheckBox()
        Me.txtbulk = New System.Windows.Forms.TextBox()
        Me.chkidentity = New System.Windows.Forms.CheckBox()
        Me._chkmode_1 = New System.Windows.Forms.CheckBox()
        Me.chkscript = New System.Windows.Forms.CheckBox()
        Me._chkmode_0 = New System.Windows.Forms.CheckBox()
        Me.txtkey = New System.Windows.Forms.TextBox()
        Me.comkey = New System.Windows.Forms.Button()
        Me.cmbmode = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.frmtab = New System.Windows.Forms.GroupBox()
        Me.chkdropwarn = New System.Windows.Forms.CheckBox()
        Me.txtdbname = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtnumrows = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtmapping = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.chkreview = New System.Windows.Forms.CheckBox()
        Me.txttspace = New System.Windows.Forms.TextBox()
        Me.chkdrop = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.FramePlus3 = New System.Windows.Forms.GroupBox()
        Me._optcommit_0 = New System.Windows.Forms.RadioButton()
        Me.txtcomm = New System.Windows.Forms.TextBox()
        Me._optcommit_1 = New System.Windows.Forms.RadioButton()
        Me._optcommit_2 = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.FramePlus2 = New System.Windows.Forms.GroupBox()
        Me.txtignore = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkremcom = New System.Windows.Forms.CheckBox()
        Me.chkrtrim = New System.Windows.Forms.CheckBox()
        Me.chkdelwarn = New System.Windows.Forms.CheckBox()
        Me.chktruncR = New System.Windows.Forms.CheckBox()
        Me.chktrunc = New System.Windows.Forms.CheckBox()
        Me.chkcommadec = New System.Windows.Forms.CheckBox()
        Me.chkdel = New System.Windows.Forms.CheckBox()
        Me.txtsrow = New System.Windows.Forms.TextBox()
        Me.txtmaxrows = New System.Windows.Forms.TextBox()
        Me.chknull = New System.Windows.Forms.CheckBox()
        Me.chktodate = New System.Windows.Forms.CheckBox()
        Me.chkfblank = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me._ss_TabPage3 = New System.Windows.Forms.TabPage()
        Me.btndef = New System.Windows.Forms.Button()
        Me.FramePlus5 = New System.Windows.Forms.GroupBox()
        Me._comviewoutfile_1 = New System.Windows.Forms.Button()
        Me.FramePlus6 = New System.Windows.Forms.GroupBox()
        Me.framedup = New System.Windows.Forms.Panel()
        Me._optdup_1 = New System.Windows.Forms.RadioButton()
        Me._optdupstop_0 = New System.Windows.Forms.RadioButton()
        Me._optdup_0 = New System.Windows.Forms.RadioButton()
        Me._optdupstop_1 = New System.Windows.Forms.RadioButton()
        Me.txtdup = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.FramePlus7 = New System.Windows.Forms.GroupBox()
        Me.frameother = New System.Windows.Forms.Panel()
        Me._optotherstop_0 = New System.Windows.Forms.RadioButton()
        Me._optotherstop_1 = New System.Windows.Forms.RadioButton()
        Me._optother_1 = New System.Windows.Forms.RadioButton()
        Me._optother_0 = New System.Windows.Forms.RadioButton()
        Me.txterr = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me._comseloutfile_1 = New System.Windows.Forms.Button()
        Me._txtoutfile_1 = New System.Windows.Forms.TextBox()
        Me._comviewoutfile_2 = New System.Windows.Forms.Button()
        Me._comseloutfile_2 = New System.Windows.Forms.Button()
        Me._txtoutfile_2 = New System.Windows.Forms.TextBox()
        Me._comviewoutfile_0 = New System.Windows.Forms.Button()
        Me._comseloutfile_0 = New System.Windows.Forms.Button()
        Me._txtoutfile_0 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tpx = New System.Windows.Forms.TabPage()
        Me.gbxml = New System.Windows.Forms.GroupBox()
        Me.lblxml = New System.Windows.Forms.Label()
        Me.cmbxmlE = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cmbxml = New System.Windows.Forms.ComboBox()
        Me.btneditxml = New System.Windows.Forms.Button()
        Me.btnviewxml = New System.Windows.Forms.Button()
        Me.btnselxml = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.gbjson = New System.Windows.Forms.GroupBox()
        Me.lbljson = New System.Windows.Forms.Label()
        Me.cmbjsonE = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.cmbjson = New System.Windows.Forms.ComboBox()
        Me.btneditjson = New System.Windows.Forms.Button()
        Me.btnviewjson = New System.Windows.Forms.Button()
        Me.btnseljson = New System.Windows.Forms.Button()
        Me.Label39 = New System.Windows.Forms.Label()
        Me._frm_5 = New System.Windows.Forms.GroupBox()
        Me.chkxlraw = New System.Windows.Forms.CheckBox()
        Me.chkxldates = New System.Windows.Forms.CheckBox()
        Me.chkro = New System.Windows.Forms.CheckBox()
        Me.chkxlnative = New System.Windows.Forms.CheckBox()
        Me.txtecellc = New System.Windows.Forms.TextBox()
        Me.txtecellr = New System.Windows.Forms.TextBox()
        Me.txtscellc = New System.Windows.Forms.TextBox()
        Me.txtscellr = New System.Windows.Forms.TextBox()
        Me._comselfile_1 = New System.Windows.Forms.Button()
        Me._comview_1 = New System.Windows.Forms.Button()
        Me.chkrowflag_xl = New System.Windows.Forms.CheckBox()
        Me._cmbfile_1 = New System.Windows.Forms.ComboBox()
        Me.cmbsheet = New System.Windows.Forms.ComboBox()
        Me.comact = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me._frm_3 = New System.Windows.Forms.GroupBox()
        Me.txtquery = New System.Windows.Forms.TextBox()
        Me._cmbdbs_2 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.framebut = New System.Windows.Forms.Panel()
        Me.comexit = New System.Windows.Forms.Button()
        Me.comabort = New System.Windows.Forms.Button()
        Me.comscript = New System.Windows.Forms.Button()
        Me.chkcreate = New System.Windows.Forms.CheckBox()
        Me._cmbtable_0 = New System.Windows.Forms.ComboBox()
        Me._cmbdbs_0 = New System.Windows.Forms.ComboBox()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me._comsel_0 = New System.Windows.Forms.Button()
        Me.lblmode = New System.Windows.Forms.Label()
        Me.lblwarning = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menopen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menviewload = New System.Windows.Forms.ToolStripMenuItem()
        Me.x = New System.Windows.Forms.ToolStripSeparator()
        Me.menbatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menht = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ss.SuspendLayout()
        Me._ss_TabPage0.SuspendLayout()
        Me._frm_4.SuspendLayout()
        Me.gpdelim.SuspendLayout()
        Me._frm_2.SuspendLayout()
        Me._ss_TabPage1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.xgTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.drtT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.drtS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ss_TabPage2.SuspendLayout()
        Me.gpfunc.SuspendLayout()
        Me.FramePlus1.SuspendLayout()
        Me.frmtab.SuspendLayout()
        Me.FramePlus3.SuspendLayout()
        Me.FramePlus2.SuspendLayout()
        Me._ss_TabPage3.SuspendLayout()
        Me.FramePlus5.SuspendLayout()
        Me.FramePlus6.SuspendLayout()
        Me.framedup.SuspendLayout()
        Me.FramePlus7.SuspendLayout()
        Me.frameother.SuspendLayout()
        Me.tpx.SuspendLayout()
        Me.gbxml.SuspendLayout()
        Me.gbjson.SuspendLayout()
        Me._frm_5.SuspendLayout()
        Me._frm_3.SuspendLayout()
        Me.framebut.SuspendLayout()
        Me.statmsg.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'comdown
        '
        Me.comdown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comdown.AutoSize = True
        Me.comdown.BackColor = System.Drawing.SystemColors.Control
        Me.comdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdown.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdown.Location = New System.Drawing.Point(149, 245)
        Me.comdown.Name = "comdown"
        Me.comdown.Size = New System.Drawing.Size(48, 25)
        Me.comdown.TabIndex = 133
        Me.comdown.Text = "Down"
        Me.ToolTip1.SetToolTip(Me.comdown, "Move row down")
        Me.comdown.UseVisualStyleBackColor = True
        '
        'comup
        '
        Me.comup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comup.AutoSize = True
        Me.comup.BackColor = System.Drawing.SystemColors.Control
        Me.comup.Cursor = System.Windows.Forms.Cursors.Default
        Me.comup.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comup.Location = New System.Drawing.Point(111, 245)
        Me.comup.Name = "comup"
        Me.comup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comup.Size = New System.Drawing.Size(32, 25)
        Me.comup.TabIndex = 132
        Me.comup.Text = "Up"
        Me.ToolTip1.SetToolTip(Me.comup, "Move row up")
        Me.comup.UseVisualStyleBackColor = True
        '
        'comreset
        '
        Me.comreset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comreset.AutoSize = True
        Me.comreset.BackColor = System.Drawing.SystemColors.Control
        Me.comreset.Cursor = System.Windows.Forms.Cursors.Default
        Me.comreset.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comreset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comreset.Location = New System.Drawing.Point(307, 245)
        Me.comreset.Name = "comreset"
        Me.comreset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comreset.Size = New System.Drawing.Size(45, 25)
        Me.comreset.TabIndex = 84
        Me.comreset.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.comreset, "Reset columns")
        Me.comreset.UseVisualStyleBackColor = True
        '
        'Comdef
        '
        Me.Comdef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Comdef.AutoSize = True
        Me.Comdef.BackColor = System.Drawing.SystemColors.Control
        Me.Comdef.Cursor = System.Windows.Forms.Cursors.Default
        Me.Comdef.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Comdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Comdef.Location = New System.Drawing.Point(246, 245)
        Me.Comdef.Name = "Comdef"
        Me.Comdef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Comdef.Size = New System.Drawing.Size(55, 25)
        Me.Comdef.TabIndex = 62
        Me.Comdef.Text = "Default"
        Me.ToolTip1.SetToolTip(Me.Comdef, "Add extra rows to match columns being loaded")
        Me.Comdef.UseVisualStyleBackColor = True
        '
        '_comabove_2
        '
        Me._comabove_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._comabove_2.AutoSize = True
        Me._comabove_2.BackColor = System.Drawing.SystemColors.Control
        Me._comabove_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comabove_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comabove_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comabove_2.Location = New System.Drawing.Point(55, 245)
        Me._comabove_2.Name = "_comabove_2"
        Me._comabove_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comabove_2.Size = New System.Drawing.Size(50, 25)
        Me._comabove_2.TabIndex = 63
        Me._comabove_2.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me._comabove_2, "Delete row")
        Me._comabove_2.UseVisualStyleBackColor = True
        '
        '_comabove_0
        '
        Me._comabove_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._comabove_0.AutoSize = True
        Me._comabove_0.BackColor = System.Drawing.SystemColors.Control
        Me._comabove_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comabove_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comabove_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comabove_0.Location = New System.Drawing.Point(3, 245)
        Me._comabove_0.Name = "_comabove_0"
        Me._comabove_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comabove_0.Size = New System.Drawing.Size(46, 25)
        Me._comabove_0.TabIndex = 64
        Me._comabove_0.Text = "Insert"
        Me.ToolTip1.SetToolTip(Me._comabove_0, "Insert a new row")
        Me._comabove_0.UseVisualStyleBackColor = True
        '
        'comedit
        '
        Me.comedit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comedit.AutoSize = True
        Me.comedit.BackColor = System.Drawing.SystemColors.Control
        Me.comedit.Cursor = System.Windows.Forms.Cursors.Default
        Me.comedit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comedit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comedit.Location = New System.Drawing.Point(203, 245)
        Me.comedit.Name = "comedit"
        Me.comedit.Size = New System.Drawing.Size(37, 25)
        Me.comedit.TabIndex = 135
        Me.comedit.Text = "Edit"
        Me.ToolTip1.SetToolTip(Me.comedit, "Edit Load Specification")
        Me.comedit.UseVisualStyleBackColor = True
        '
        '_comload_0
        '
        Me._comload_0.BackColor = System.Drawing.SystemColors.Control
        Me._comload_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comload_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comload_0.Location = New System.Drawing.Point(172, 4)
        Me._comload_0.Name = "_comload_0"
        Me._comload_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comload_0.Size = New System.Drawing.Size(94, 29)
        Me._comload_0.TabIndex = 0
        Me._comload_0.Text = "Load Data"
        Me.ToolTip1.SetToolTip(Me._comload_0, "Run the Data Loader")
        Me._comload_0.UseVisualStyleBackColor = True
        '
        '_comload_1
        '
        Me._comload_1.BackColor = System.Drawing.SystemColors.Control
        Me._comload_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comload_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comload_1.Location = New System.Drawing.Point(294, 4)
        Me._comload_1.Name = "_comload_1"
        Me._comload_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comload_1.Size = New System.Drawing.Size(94, 29)
        Me._comload_1.TabIndex = 1
        Me._comload_1.Text = "Preview"
        Me.ToolTip1.SetToolTip(Me._comload_1, "Show the data that will be loaded")
        Me._comload_1.UseVisualStyleBackColor = True
        '
        'comrefresh
        '
        Me.comrefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comrefresh.AutoSize = True
        Me.comrefresh.BackColor = System.Drawing.SystemColors.Control
        Me.comrefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.comrefresh.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comrefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comrefresh.Location = New System.Drawing.Point(159, 245)
        Me.comrefresh.Name = "comrefresh"
        Me.comrefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comrefresh.Size = New System.Drawing.Size(82, 25)
        Me.comrefresh.TabIndex = 10
        Me.comrefresh.Text = "Refresh Cols"
        Me.ToolTip1.SetToolTip(Me.comrefresh, "Reload columns")
        Me.comrefresh.UseVisualStyleBackColor = True
        '
        'ss
        '
        Me.ss.Anchor = CType(((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ss.Controls.Add(Me._ss_TabPage0)
        Me.ss.Controls.Add(Me._ss_TabPage1)
        Me.ss.Controls.Add(Me._ss_TabPage2)
        Me.ss.Controls.Add(Me._ss_TabPage3)
        Me.ss.Controls.Add(Me.tpx)
        Me.ss.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ss.ItemSize = New System.Drawing.Size(42, 25)
        Me.ss.Location = New System.Drawing.Point(9, 100)
        Me.ss.Name = "ss"
        Me.ss.SelectedIndex = 3
        Me.ss.Size = New System.Drawing.Size(897, 414)
        Me.ss.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ss, "Show the Load Using Inserts script")
        '
        '_ss_TabPage0
        '
        Me._ss_TabPage0.Controls.Add(Me._frm_4)
        Me._ss_TabPage0.Controls.Add(Me.tvsource)
        Me._ss_TabPage0.Controls.Add(Me._frm_2)
        Me._ss_TabPage0.Location = New System.Drawing.Point(4, 29)
        Me._ss_TabPage0.Name = "_ss_TabPage0"
        Me._ss_TabPage0.Size = New System.Drawing.Size(889, 381)
        Me._ss_TabPage0.TabIndex = 0
        Me._ss_TabPage0.Text = "Source"
        '
        '_frm_4
        '
        Me._frm_4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._frm_4.BackColor = System.Drawing.SystemColors.Control
        Me._frm_4.Controls.Add(Me.gpdelim)
        Me._frm_4.Controls.Add(Me.cmbencoding)
        Me._frm_4.Controls.Add(Me.Label31)
        Me._frm_4.Controls.Add(Me._cmbfile_0)
        Me._frm_4.Controls.Add(Me.comviewf)
        Me._frm_4.Controls.Add(Me.chkrowflag)
        Me._frm_4.Controls.Add(Me.txtsdelim)
        Me._frm_4.Controls.Add(Me._comview_0)
        Me._frm_4.Controls.Add(Me._comselfile_0)
        Me._frm_4.Controls.Add(Me.Label5)
        Me._frm_4.Controls.Add(Me.Label23)
        Me._frm_4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_4.ForeColor = System.Drawing.Color.Blue
        Me._frm_4.Location = New System.Drawing.Point(218, 48)
        Me._frm_4.Name = "_frm_4"
        Me._frm_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._frm_4.Size = New System.Drawing.Size(651, 308)
        Me._frm_4.TabIndex = 32
        Me._frm_4.TabStop = False
        Me._frm_4.Tag = "F"
        Me._frm_4.Text = "Load data from File"
        '
        'gpdelim
        '
        Me.gpdelim.Controls.Add(Me.txtdelim)
        Me.gpdelim.Controls.Add(Me.rbdelim3)
        Me.gpdelim.Controls.Add(Me.txthex)
        Me.gpdelim.Controls.Add(Me.rbdelim2)
        Me.gpdelim.Controls.Add(Me.rbdelim1)
        Me.gpdelim.Controls.Add(Me.rbdelim0)
        Me.gpdelim.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpdelim.Location = New System.Drawing.Point(7, 65)
        Me.gpdelim.Name = "gpdelim"
        Me.gpdelim.Size = New System.Drawing.Size(292, 128)
        Me.gpdelim.TabIndex = 26
        Me.gpdelim.TabStop = False
        Me.gpdelim.Text = "Column Delimiter"
        '
        'txtdelim
        '
        Me.txtdelim.AcceptsReturn = True
        Me.txtdelim.BackColor = System.Drawing.SystemColors.Window
        Me.txtdelim.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdelim.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdelim.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdelim.Location = New System.Drawing.Point(104, 97)
        Me.txtdelim.MaxLength = 0
        Me.txtdelim.Name = "txtdelim"
        Me.txtdelim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdelim.Size = New System.Drawing.Size(68, 23)
        Me.txtdelim.TabIndex = 18
        '
        'rbdelim3
        '
        Me.rbdelim3.AutoSize = True
        Me.rbdelim3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbdelim3.Location = New System.Drawing.Point(12, 97)
        Me.rbdelim3.Name = "rbdelim3"
        Me.rbdelim3.Size = New System.Drawing.Size(86, 19)
        Me.rbdelim3.TabIndex = 17
        Me.rbdelim3.TabStop = True
        Me.rbdelim3.Text = "Other value"
        Me.rbdelim3.UseVisualStyleBackColor = True
        '
        'txthex
        '
        Me.txthex.AcceptsReturn = True
        Me.txthex.BackColor = System.Drawing.SystemColors.Window
        Me.txthex.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txthex.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthex.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txthex.Location = New System.Drawing.Point(104, 70)
        Me.txthex.MaxLength = 0
        Me.txthex.Name = "txthex"
        Me.txthex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txthex.Size = New System.Drawing.Size(68, 23)
        Me.txthex.TabIndex = 16
        '
        'rbdelim2
        '
        Me.rbdelim2.AutoSize = True
        Me.rbdelim2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbdelim2.Location = New System.Drawing.Point(12, 70)
        Me.rbdelim2.Name = "rbdelim2"
        Me.rbdelim2.Size = New System.Drawing.Size(77, 19)
        Me.rbdelim2.TabIndex = 2
        Me.rbdelim2.TabStop = True
        Me.rbdelim2.Text = "Hex value"
        Me.rbdelim2.UseVisualStyleBackColor = True
        '
        'rbdelim1
        '
        Me.rbdelim1.AutoSize = True
        Me.rbdelim1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbdelim1.Location = New System.Drawing.Point(12, 47)
        Me.rbdelim1.Name = "rbdelim1"
        Me.rbdelim1.Size = New System.Drawing.Size(43, 19)
        Me.rbdelim1.TabIndex = 1
        Me.rbdelim1.TabStop = True
        Me.rbdelim1.Text = "Tab"
        Me.rbdelim1.UseVisualStyleBackColor = True
        '
        'rbdelim0
        '
        Me.rbdelim0.AutoSize = True
        Me.rbdelim0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbdelim0.Location = New System.Drawing.Point(12, 22)
        Me.rbdelim0.Name = "rbdelim0"
        Me.rbdelim0.Size = New System.Drawing.Size(100, 19)
        Me.rbdelim0.TabIndex = 0
        Me.rbdelim0.TabStop = True
        Me.rbdelim0.Text = "Comma (CSV)"
        Me.rbdelim0.UseVisualStyleBackColor = True
        '
        'cmbencoding
        '
        Me.cmbencoding.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbencoding.FormattingEnabled = True
        Me.cmbencoding.Location = New System.Drawing.Point(108, 255)
        Me.cmbencoding.Name = "cmbencoding"
        Me.cmbencoding.Size = New System.Drawing.Size(222, 23)
        Me.cmbencoding.TabIndex = 24
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(4, 258)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(78, 15)
        Me.Label31.TabIndex = 23
        Me.Label31.Text = "File encoding"
        '
        '_cmbfile_0
        '
        Me._cmbfile_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmbfile_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbfile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbfile_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbfile_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbfile_0.Location = New System.Drawing.Point(9, 36)
        Me._cmbfile_0.Name = "_cmbfile_0"
        Me._cmbfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbfile_0.Size = New System.Drawing.Size(488, 23)
        Me._cmbfile_0.TabIndex = 19
        '
        'comviewf
        '
        Me.comviewf.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comviewf.BackColor = System.Drawing.SystemColors.Control
        Me.comviewf.Cursor = System.Windows.Forms.Cursors.Default
        Me.comviewf.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comviewf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comviewf.Location = New System.Drawing.Point(536, 36)
        Me.comviewf.Name = "comviewf"
        Me.comviewf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comviewf.Size = New System.Drawing.Size(48, 22)
        Me.comviewf.TabIndex = 18
        Me.comviewf.Text = "Edit"
        Me.comviewf.UseVisualStyleBackColor = True
        '
        'chkrowflag
        '
        Me.chkrowflag.BackColor = System.Drawing.SystemColors.Control
        Me.chkrowflag.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkrowflag.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkrowflag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkrowflag.Location = New System.Drawing.Point(7, 225)
        Me.chkrowflag.Name = "chkrowflag"
        Me.chkrowflag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkrowflag.Size = New System.Drawing.Size(188, 20)
        Me.chkrowflag.TabIndex = 16
        Me.chkrowflag.Text = "First line has Column Names"
        Me.chkrowflag.UseVisualStyleBackColor = False
        '
        'txtsdelim
        '
        Me.txtsdelim.AcceptsReturn = True
        Me.txtsdelim.BackColor = System.Drawing.SystemColors.Window
        Me.txtsdelim.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsdelim.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsdelim.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsdelim.Location = New System.Drawing.Point(108, 196)
        Me.txtsdelim.MaxLength = 0
        Me.txtsdelim.Name = "txtsdelim"
        Me.txtsdelim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsdelim.Size = New System.Drawing.Size(47, 23)
        Me.txtsdelim.TabIndex = 15
        '
        '_comview_0
        '
        Me._comview_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comview_0.BackColor = System.Drawing.SystemColors.Control
        Me._comview_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comview_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comview_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comview_0.Location = New System.Drawing.Point(590, 36)
        Me._comview_0.Name = "_comview_0"
        Me._comview_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comview_0.Size = New System.Drawing.Size(48, 22)
        Me._comview_0.TabIndex = 14
        Me._comview_0.Text = "View"
        Me._comview_0.UseVisualStyleBackColor = True
        '
        '_comselfile_0
        '
        Me._comselfile_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comselfile_0.BackColor = System.Drawing.SystemColors.Control
        Me._comselfile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comselfile_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comselfile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comselfile_0.Location = New System.Drawing.Point(501, 36)
        Me._comselfile_0.Name = "_comselfile_0"
        Me._comselfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comselfile_0.Size = New System.Drawing.Size(29, 22)
        Me._comselfile_0.TabIndex = 13
        Me._comselfile_0.Text = "..."
        Me._comselfile_0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 199)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(94, 20)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "String Delimiter"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(7, 19)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(66, 20)
        Me.Label23.TabIndex = 20
        Me.Label23.Text = "File name"
        '
        'tvsource
        '
        Me.tvsource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvsource.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvsource.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvsource.Indent = 16
        Me.tvsource.Location = New System.Drawing.Point(9, 12)
        Me.tvsource.Name = "tvsource"
        Me.tvsource.Size = New System.Drawing.Size(199, 352)
        Me.tvsource.TabIndex = 9
        '
        '_frm_2
        '
        Me._frm_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._frm_2.BackColor = System.Drawing.SystemColors.Control
        Me._frm_2.Controls.Add(Me._comsel_1)
        Me._frm_2.Controls.Add(Me._cmbdbs_1)
        Me._frm_2.Controls.Add(Me._cmbtable_1)
        Me._frm_2.Controls.Add(Me.chksametab1)
        Me._frm_2.Controls.Add(Me.chksametab2)
        Me._frm_2.Controls.Add(Me.Label2)
        Me._frm_2.Controls.Add(Me.Label18)
        Me._frm_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_2.ForeColor = System.Drawing.Color.Blue
        Me._frm_2.Location = New System.Drawing.Point(212, 12)
        Me._frm_2.Name = "_frm_2"
        Me._frm_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._frm_2.Size = New System.Drawing.Size(651, 181)
        Me._frm_2.TabIndex = 23
        Me._frm_2.TabStop = False
        Me._frm_2.Tag = "T"
        Me._frm_2.Text = "Load data from Table"
        '
        '_comsel_1
        '
        Me._comsel_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comsel_1.BackColor = System.Drawing.SystemColors.Control
        Me._comsel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comsel_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comsel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comsel_1.Location = New System.Drawing.Point(616, 22)
        Me._comsel_1.Name = "_comsel_1"
        Me._comsel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comsel_1.Size = New System.Drawing.Size(29, 22)
        Me._comsel_1.TabIndex = 28
        Me._comsel_1.Text = "..."
        Me._comsel_1.UseVisualStyleBackColor = True
        '
        '_cmbdbs_1
        '
        Me._cmbdbs_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbdbs_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbdbs_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbdbs_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbdbs_1.Location = New System.Drawing.Point(83, 57)
        Me._cmbdbs_1.Name = "_cmbdbs_1"
        Me._cmbdbs_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbdbs_1.Size = New System.Drawing.Size(224, 23)
        Me._cmbdbs_1.TabIndex = 27
        '
        '_cmbtable_1
        '
        Me._cmbtable_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmbtable_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbtable_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbtable_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbtable_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbtable_1.Location = New System.Drawing.Point(84, 22)
        Me._cmbtable_1.Name = "_cmbtable_1"
        Me._cmbtable_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbtable_1.Size = New System.Drawing.Size(529, 23)
        Me._cmbtable_1.TabIndex = 26
        '
        'chksametab1
        '
        Me.chksametab1.AutoSize = True
        Me.chksametab1.BackColor = System.Drawing.SystemColors.Control
        Me.chksametab1.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksametab1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chksametab1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksametab1.Location = New System.Drawing.Point(9, 99)
        Me.chksametab1.Name = "chksametab1"
        Me.chksametab1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksametab1.Size = New System.Drawing.Size(282, 19)
        Me.chksametab1.TabIndex = 25
        Me.chksametab1.Text = "Use same schema and table name as target table"
        Me.chksametab1.UseVisualStyleBackColor = False
        '
        'chksametab2
        '
        Me.chksametab2.AutoSize = True
        Me.chksametab2.BackColor = System.Drawing.SystemColors.Control
        Me.chksametab2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksametab2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chksametab2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksametab2.Location = New System.Drawing.Point(9, 134)
        Me.chksametab2.Name = "chksametab2"
        Me.chksametab2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksametab2.Size = New System.Drawing.Size(215, 19)
        Me.chksametab2.TabIndex = 24
        Me.chksametab2.Text = "Use same table name as target table"
        Me.chksametab2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(9, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(68, 15)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "in Database"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(9, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(34, 15)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "Table"
        '
        '_ss_TabPage1
        '
        Me._ss_TabPage1.Controls.Add(Me.txtmsg)
        Me._ss_TabPage1.Controls.Add(Me.SplitContainer1)
        Me._ss_TabPage1.Location = New System.Drawing.Point(4, 29)
        Me._ss_TabPage1.Name = "_ss_TabPage1"
        Me._ss_TabPage1.Size = New System.Drawing.Size(889, 381)
        Me._ss_TabPage1.TabIndex = 1
        Me._ss_TabPage1.Text = "Mapping"
        '
        'txtmsg
        '
        Me.txtmsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtmsg.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtmsg.Location = New System.Drawing.Point(12, 290)
        Me.txtmsg.Multiline = True
        Me.txtmsg.Name = "txtmsg"
        Me.txtmsg.Size = New System.Drawing.Size(989, 44)
        Me.txtmsg.TabIndex = 133
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnscan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label29)
        Me.SplitContainer1.Panel1.Controls.Add(Me._comssel_1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.comrefresh)
        Me.SplitContainer1.Panel1.Controls.Add(Me._comssel_0)
        Me.SplitContainer1.Panel1.Controls.Add(Me.xgTab)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnauto)
        Me.SplitContainer1.Panel2.Controls.Add(Me.comedit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label30)
        Me.SplitContainer1.Panel2.Controls.Add(Me.comdown)
        Me.SplitContainer1.Panel2.Controls.Add(Me.comup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.comreset)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Comdef)
        Me.SplitContainer1.Panel2.Controls.Add(Me.xgSource)
        Me.SplitContainer1.Panel2.Controls.Add(Me._comabove_2)
        Me.SplitContainer1.Panel2.Controls.Add(Me._comabove_0)
        Me.SplitContainer1.Size = New System.Drawing.Size(1040, 279)
        Me.SplitContainer1.SplitterDistance = 441
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 132
        '
        'btnscan
        '
        Me.btnscan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnscan.AutoSize = True
        Me.btnscan.BackColor = System.Drawing.SystemColors.Control
        Me.btnscan.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnscan.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnscan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnscan.Location = New System.Drawing.Point(247, 245)
        Me.btnscan.Name = "btnscan"
        Me.btnscan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnscan.Size = New System.Drawing.Size(42, 25)
        Me.btnscan.TabIndex = 132
        Me.btnscan.Text = "Scan"
        Me.ToolTip1.SetToolTip(Me.btnscan, "Reload columns")
        Me.btnscan.UseVisualStyleBackColor = True
        Me.btnscan.Visible = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Blue
        Me.Label29.Location = New System.Drawing.Point(3, 7)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(234, 15)
        Me.Label29.TabIndex = 131
        Me.Label29.Text = "This shows you the columns being loaded"
        '
        '_comssel_1
        '
        Me._comssel_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._comssel_1.AutoSize = True
        Me._comssel_1.BackColor = System.Drawing.SystemColors.Control
        Me._comssel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comssel_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comssel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comssel_1.Location = New System.Drawing.Point(74, 245)
        Me._comssel_1.Name = "_comssel_1"
        Me._comssel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comssel_1.Size = New System.Drawing.Size(79, 25)
        Me._comssel_1.TabIndex = 59
        Me._comssel_1.Text = "DeSelect All"
        Me.ToolTip1.SetToolTip(Me._comssel_1, "Select no columns")
        Me._comssel_1.UseVisualStyleBackColor = True
        '
        '_comssel_0
        '
        Me._comssel_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._comssel_0.AutoSize = True
        Me._comssel_0.BackColor = System.Drawing.SystemColors.Control
        Me._comssel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comssel_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comssel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comssel_0.Location = New System.Drawing.Point(3, 245)
        Me._comssel_0.Name = "_comssel_0"
        Me._comssel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comssel_0.Size = New System.Drawing.Size(65, 25)
        Me._comssel_0.TabIndex = 60
        Me._comssel_0.Text = "Select All"
        Me.ToolTip1.SetToolTip(Me._comssel_0, "Select all columns")
        Me._comssel_0.UseVisualStyleBackColor = True
        '
        'xgTab
        '
        Me.xgTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgTab.DataRowTemplate = Me.drtT
        Me.xgTab.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgTab.Location = New System.Drawing.Point(0, 28)
        Me.xgTab.Name = "xgTab"
        Me.xgTab.Size = New System.Drawing.Size(435, 206)
        Me.xgTab.TabIndex = 130
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.AllowSort = False
        '
        'btnauto
        '
        Me.btnauto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnauto.AutoSize = True
        Me.btnauto.BackColor = System.Drawing.SystemColors.Control
        Me.btnauto.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnauto.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnauto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnauto.Location = New System.Drawing.Point(358, 245)
        Me.btnauto.Name = "btnauto"
        Me.btnauto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnauto.Size = New System.Drawing.Size(43, 25)
        Me.btnauto.TabIndex = 136
        Me.btnauto.Text = "Auto"
        Me.ToolTip1.SetToolTip(Me.btnauto, "Auto match columns")
        Me.btnauto.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Blue
        Me.Label30.Location = New System.Drawing.Point(3, 6)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(226, 15)
        Me.Label30.TabIndex = 134
        Me.Label30.Text = "This specifies the data for your columns"
        '
        'xgSource
        '
        Me.xgSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xgSource.DataRowTemplate = Me.drtS
        Me.xgSource.FixedHeaderRows.Add(Me.ColumnManagerRow2)
        Me.xgSource.Location = New System.Drawing.Point(0, 28)
        Me.xgSource.Name = "xgSource"
        Me.xgSource.Size = New System.Drawing.Size(411, 206)
        Me.xgSource.TabIndex = 131
        '
        'ColumnManagerRow2
        '
        Me.ColumnManagerRow2.AllowSort = False
        '
        '_ss_TabPage2
        '
        Me._ss_TabPage2.AutoScroll = True
        Me._ss_TabPage2.Controls.Add(Me.gpfunc)
        Me._ss_TabPage2.Controls.Add(Me.FramePlus1)
        Me._ss_TabPage2.Controls.Add(Me.frmtab)
        Me._ss_TabPage2.Controls.Add(Me.FramePlus3)
        Me._ss_TabPage2.Controls.Add(Me.FramePlus2)
        Me._ss_TabPage2.Location = New System.Drawing.Point(4, 29)
        Me._ss_TabPage2.Name = "_ss_TabPage2"
        Me._ss_TabPage2.Size = New System.Drawing.Size(889, 381)
        Me._ss_TabPage2.TabIndex = 2
        Me._ss_TabPage2.Text = "Options"
        '
        'gpfunc
        '
        Me.gpfunc.Controls.Add(Me.txtcolfunc5)
        Me.gpfunc.Controls.Add(Me.txtcoltype5)
        Me.gpfunc.Controls.Add(Me.txtcolfunc4)
        Me.gpfunc.Controls.Add(Me.txtcolfunc3)
        Me.gpfunc.Controls.Add(Me.txtcolfunc2)
        Me.gpfunc.Controls.Add(Me.txtcolfunc1)
        Me.gpfunc.Controls.Add(Me.txtcoltype4)
        Me.gpfunc.Controls.Add(Me.txtcoltype3)
        Me.gpfunc.Controls.Add(Me.txtcoltype2)
        Me.gpfunc.Controls.Add(Me.txtcoltype1)
        Me.gpfunc.Controls.Add(Me.Label36)
        Me.gpfunc.Controls.Add(Me.Label35)
        Me.gpfunc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpfunc.ForeColor = System.Drawing.Color.Blue
        Me.gpfunc.Location = New System.Drawing.Point(464, 208)
        Me.gpfunc.Name = "gpfunc"
        Me.gpfunc.Size = New System.Drawing.Size(346, 224)
        Me.gpfunc.TabIndex = 80
        Me.gpfunc.TabStop = False
        Me.gpfunc.Text = "Column Functions"
        '
        'txtcolfunc5
        '
        Me.txtcolfunc5.AcceptsReturn = True
        Me.txtcolfunc5.BackColor = System.Drawing.SystemColors.Window
        Me.txtcolfunc5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcolfunc5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolfunc5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcolfunc5.Location = New System.Drawing.Point(155, 162)
        Me.txtcolfunc5.MaxLength = 0
        Me.txtcolfunc5.Name = "txtcolfunc5"
        Me.txtcolfunc5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcolfunc5.Size = New System.Drawing.Size(175, 23)
        Me.txtcolfunc5.TabIndex = 9
        '
        'txtcoltype5
        '
        Me.txtcoltype5.AcceptsReturn = True
        Me.txtcoltype5.BackColor = System.Drawing.SystemColors.Window
        Me.txtcoltype5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcoltype5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcoltype5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcoltype5.Location = New System.Drawing.Point(14, 162)
        Me.txtcoltype5.MaxLength = 0
        Me.txtcoltype5.Name = "txtcoltype5"
        Me.txtcoltype5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcoltype5.Size = New System.Drawing.Size(122, 23)
        Me.txtcoltype5.TabIndex = 8
        '
        'txtcolfunc4
        '
        Me.txtcolfunc4.AcceptsReturn = True
        Me.txtcolfunc4.BackColor = System.Drawing.SystemColors.Window
        Me.txtcolfunc4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcolfunc4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolfunc4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcolfunc4.Location = New System.Drawing.Point(155, 132)
        Me.txtcolfunc4.MaxLength = 0
        Me.txtcolfunc4.Name = "txtcolfunc4"
        Me.txtcolfunc4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcolfunc4.Size = New System.Drawing.Size(175, 23)
        Me.txtcolfunc4.TabIndex = 7
        '
        'txtcolfunc3
        '
        Me.txtcolfunc3.AcceptsReturn = True
        Me.txtcolfunc3.BackColor = System.Drawing.SystemColors.Window
        Me.txtcolfunc3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcolfunc3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolfunc3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcolfunc3.Location = New System.Drawing.Point(155, 102)
        Me.txtcolfunc3.MaxLength = 0
        Me.txtcolfunc3.Name = "txtcolfunc3"
        Me.txtcolfunc3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcolfunc3.Size = New System.Drawing.Size(175, 23)
        Me.txtcolfunc3.TabIndex = 5
        '
        'txtcolfunc2
        '
        Me.txtcolfunc2.AcceptsReturn = True
        Me.txtcolfunc2.BackColor = System.Drawing.SystemColors.Window
        Me.txtcolfunc2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcolfunc2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolfunc2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcolfunc2.Location = New System.Drawing.Point(155, 72)
        Me.txtcolfunc2.MaxLength = 0
        Me.txtcolfunc2.Name = "txtcolfunc2"
        Me.txtcolfunc2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcolfunc2.Size = New System.Drawing.Size(175, 23)
        Me.txtcolfunc2.TabIndex = 3
        '
        'txtcolfunc1
        '
        Me.txtcolfunc1.AcceptsReturn = True
        Me.txtcolfunc1.BackColor = System.Drawing.SystemColors.Window
        Me.txtcolfunc1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcolfunc1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolfunc1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcolfunc1.Location = New System.Drawing.Point(155, 40)
        Me.txtcolfunc1.MaxLength = 0
        Me.txtcolfunc1.Name = "txtcolfunc1"
        Me.txtcolfunc1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcolfunc1.Size = New System.Drawing.Size(175, 23)
        Me.txtcolfunc1.TabIndex = 1
        '
        'txtcoltype4
        '
        Me.txtcoltype4.AcceptsReturn = True
        Me.txtcoltype4.BackColor = System.Drawing.SystemColors.Window
        Me.txtcoltype4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcoltype4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcoltype4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcoltype4.Location = New System.Drawing.Point(14, 132)
        Me.txtcoltype4.MaxLength = 0
        Me.txtcoltype4.Name = "txtcoltype4"
        Me.txtcoltype4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcoltype4.Size = New System.Drawing.Size(122, 23)
        Me.txtcoltype4.TabIndex = 6
        '
        'txtcoltype3
        '
        Me.txtcoltype3.AcceptsReturn = True
        Me.txtcoltype3.BackColor = System.Drawing.SystemColors.Window
        Me.txtcoltype3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcoltype3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcoltype3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcoltype3.Location = New System.Drawing.Point(14, 102)
        Me.txtcoltype3.MaxLength = 0
        Me.txtcoltype3.Name = "txtcoltype3"
        Me.txtcoltype3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcoltype3.Size = New System.Drawing.Size(122, 23)
        Me.txtcoltype3.TabIndex = 4
        '
        'txtcoltype2
        '
        Me.txtcoltype2.AcceptsReturn = True
        Me.txtcoltype2.BackColor = System.Drawing.SystemColors.Window
        Me.txtcoltype2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcoltype2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcoltype2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcoltype2.Location = New System.Drawing.Point(14, 70)
        Me.txtcoltype2.MaxLength = 0
        Me.txtcoltype2.Name = "txtcoltype2"
        Me.txtcoltype2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcoltype2.Size = New System.Drawing.Size(122, 23)
        Me.txtcoltype2.TabIndex = 2
        '
        'txtcoltype1
        '
        Me.txtcoltype1.AcceptsReturn = True
        Me.txtcoltype1.BackColor = System.Drawing.SystemColors.Window
        Me.txtcoltype1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcoltype1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcoltype1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcoltype1.Location = New System.Drawing.Point(14, 42)
        Me.txtcoltype1.MaxLength = 0
        Me.txtcoltype1.Name = "txtcoltype1"
        Me.txtcoltype1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcoltype1.Size = New System.Drawing.Size(122, 23)
        Me.txtcoltype1.TabIndex = 0
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(152, 22)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(54, 15)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "Function"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(10, 22)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(77, 15)
        Me.Label35.TabIndex = 0
        Me.Label35.Text = "Column Type"
        '
        'FramePlus1
        '
        Me.FramePlus1.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus1.Controls.Add(Me.chkbulk)
        Me.FramePlus1.Controls.Add(Me.txtbulk)
        Me.FramePlus1.Controls.Add(Me.chkidentity)
        Me.FramePlus1.Controls.Add(Me._chkmode_1)
        Me.FramePlus1.Controls.Add(Me.chkscript)
        Me.FramePlus1.Controls.Add(Me._chkmode_0)
        Me.FramePlus1.Controls.Add(Me.txtkey)
        Me.FramePlus1.Controls.Add(Me.comkey)
        Me.FramePlus1.Controls.Add(Me.cmbmode)
        Me.FramePlus1.Controls.Add(Me.Label28)
        Me.FramePlus1.Controls.Add(Me.Label27)
        Me.FramePlus1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus1.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus1.Location = New System.Drawing.Point(12, 13)
        Me.FramePlus1.Name = "FramePlus1"
        Me.FramePlus1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus1.Size = New System.Drawing.Size(435, 189)
        Me.FramePlus1.TabIndex = 50
        Me.FramePlus1.TabStop = False
        Me.FramePlus1.Text = "Load Method"
        '
        'chkbulk
        '
        Me.chkbulk.AutoSize = True
        Me.chkbulk.BackColor = System.Drawing.SystemColors.Control
        Me.chkbulk.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkbulk.Enabled = False
        Me.chkbulk.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkbulk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkbulk.Location = New System.Drawing.Point(9, 107)
        Me.chkbulk.Name = "chkbulk"
        Me.chkbulk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkbulk.Size = New System.Drawing.Size(197, 19)
        Me.chkbulk.TabIndex = 132
        Me.chkbulk.Text = "Use Bulk Inserts. Max insert rows"
        Me.ToolTip1.SetToolTip(Me.chkbulk, "This method may not work for some databases")
        Me.chkbulk.UseVisualStyleBackColor = False
        '
        'txtbulk
        '
        Me.txtbulk.AcceptsReturn = True
        Me.txtbulk.BackColor = System.Drawing.SystemColors.Window
        Me.txtbulk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtbulk.Enabled = False
        Me.txtbulk.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbulk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtbulk.Location = New System.Drawing.Point(212, 105)
        Me.txtbulk.MaxLength = 0
        Me.txtbulk.Name = "txtbulk"
        Me.txtbulk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtbulk.Size = New System.Drawing.Size(46, 23)
        Me.txtbulk.TabIndex = 131
        '
        'chkidentity
        '
        Me.chkidentity.AutoSize = True
        Me.chkidentity.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkidentity.ForeColor = System.Drawing.Color.Black
        Me.chkidentity.Location = New System.Drawing.Point(10, 157)
        Me.chkidentity.Name = "chkidentity"
        Me.chkidentity.Size = New System.Drawing.Size(262, 19)
        Me.chkidentity.TabIndex = 129
        Me.chkidentity.Text = "For Sybase/SQL Server, use IDENTITY_INSERT "
        Me.chkidentity.UseVisualStyleBackColor = True
        '
        '_chkmode_1
        '
        Me._chkmode_1.AutoSize = True
        Me._chkmode_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkmode_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkmode_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkmode_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkmode_1.Location = New System.Drawing.Point(9, 132)
        Me._chkmode_1.Name = "_chkmode_1"
        Me._chkmode_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkmode_1.Size = New System.Drawing.Size(198, 19)
        Me._chkmode_1.TabIndex = 128
        Me._chkmode_1.Text = "Update using Update statements"
        Me._chkmode_1.UseVisualStyleBackColor = False
        '
        'chkscript
        '
        Me.chkscript.AutoSize = True
        Me.chkscript.BackColor = System.Drawing.SystemColors.Control
        Me.chkscript.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkscript.Enabled = False
        Me.chkscript.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkscript.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkscript.Location = New System.Drawing.Point(281, 95)
        Me.chkscript.Name = "chkscript"
        Me.chkscript.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkscript.Size = New System.Drawing.Size(105, 19)
        Me.chkscript.TabIndex = 126
        Me.chkscript.Text = "Generate script"
        Me.chkscript.UseVisualStyleBackColor = False
        '
        '_chkmode_0
        '
        Me._chkmode_0.AutoSize = True
        Me._chkmode_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkmode_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkmode_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkmode_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkmode_0.Location = New System.Drawing.Point(9, 82)
        Me._chkmode_0.Name = "_chkmode_0"
        Me._chkmode_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkmode_0.Size = New System.Drawing.Size(177, 19)
        Me._chkmode_0.TabIndex = 125
        Me._chkmode_0.Text = "Load using Insert statements"
        Me._chkmode_0.UseVisualStyleBackColor = False
        '
        'txtkey
        '
        Me.txtkey.AcceptsReturn = True
        Me.txtkey.BackColor = System.Drawing.SystemColors.Window
        Me.txtkey.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtkey.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkey.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtkey.Location = New System.Drawing.Point(137, 50)
        Me.txtkey.MaxLength = 0
        Me.txtkey.Name = "txtkey"
        Me.txtkey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtkey.Size = New System.Drawing.Size(252, 23)
        Me.txtkey.TabIndex = 3
        '
        'comkey
        '
        Me.comkey.BackColor = System.Drawing.SystemColors.Control
        Me.comkey.Cursor = System.Windows.Forms.Cursors.Default
        Me.comkey.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comkey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comkey.Location = New System.Drawing.Point(398, 51)
        Me.comkey.Name = "comkey"
        Me.comkey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comkey.Size = New System.Drawing.Size(28, 22)
        Me.comkey.TabIndex = 89
        Me.comkey.Text = "..."
        Me.comkey.UseVisualStyleBackColor = True
        '
        'cmbmode
        '
        Me.cmbmode.BackColor = System.Drawing.SystemColors.Window
        Me.cmbmode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbmode.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbmode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbmode.Location = New System.Drawing.Point(137, 20)
        Me.cmbmode.Name = "cmbmode"
        Me.cmbmode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbmode.Size = New System.Drawing.Size(252, 23)
        Me.cmbmode.TabIndex = 2
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(9, 23)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(132, 20)
        Me.Label28.TabIndex = 124
        Me.Label28.Text = "Mode"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(6, 53)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(122, 20)
        Me.Label27.TabIndex = 91
        Me.Label27.Text = "Key (for updating)"
        '
        'frmtab
        '
        Me.frmtab.BackColor = System.Drawing.SystemColors.Control
        Me.frmtab.Controls.Add(Me.chkdropwarn)
        Me.frmtab.Controls.Add(Me.txtdbname)
        Me.frmtab.Controls.Add(Me.Label34)
        Me.frmtab.Controls.Add(Me.txtnumrows)
        Me.frmtab.Controls.Add(Me.Label33)
        Me.frmtab.Controls.Add(Me.txtmapping)
        Me.frmtab.Controls.Add(Me.Label32)
        Me.frmtab.Controls.Add(Me.chkreview)
        Me.frmtab.Controls.Add(Me.txttspace)
        Me.frmtab.Controls.Add(Me.chkdrop)
        Me.frmtab.Controls.Add(Me.Label14)
        Me.frmtab.Enabled = False
        Me.frmtab.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmtab.ForeColor = System.Drawing.Color.Blue
        Me.frmtab.Location = New System.Drawing.Point(464, 13)
        Me.frmtab.Name = "frmtab"
        Me.frmtab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmtab.Size = New System.Drawing.Size(346, 189)
        Me.frmtab.TabIndex = 60
        Me.frmtab.TabStop = False
        Me.frmtab.Text = "Create Table Options"
        '
        'chkdropwarn
        '
        Me.chkdropwarn.AutoSize = True
        Me.chkdropwarn.BackColor = System.Drawing.SystemColors.Control
        Me.chkdropwarn.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdropwarn.Enabled = False
        Me.chkdropwarn.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdropwarn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdropwarn.Location = New System.Drawing.Point(182, 45)
        Me.chkdropwarn.Name = "chkdropwarn"
        Me.chkdropwarn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdropwarn.Size = New System.Drawing.Size(155, 19)
        Me.chkdropwarn.TabIndex = 89
        Me.chkdropwarn.Text = "Prompt before dropping"
        Me.chkdropwarn.UseVisualStyleBackColor = False
        '
        'txtdbname
        '
        Me.txtdbname.AcceptsReturn = True
        Me.txtdbname.BackColor = System.Drawing.SystemColors.Window
        Me.txtdbname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdbname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbname.Location = New System.Drawing.Point(99, 95)
        Me.txtdbname.MaxLength = 0
        Me.txtdbname.Name = "txtdbname"
        Me.txtdbname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbname.Size = New System.Drawing.Size(122, 23)
        Me.txtdbname.TabIndex = 3
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(6, 98)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(74, 15)
        Me.Label34.TabIndex = 88
        Me.Label34.Text = "DB2 z/OS DB"
        '
        'txtnumrows
        '
        Me.txtnumrows.BackColor = System.Drawing.SystemColors.Window
        Me.txtnumrows.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtnumrows.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtnumrows.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtnumrows.Location = New System.Drawing.Point(99, 156)
        Me.txtnumrows.MaxLength = 0
        Me.txtnumrows.Name = "txtnumrows"
        Me.txtnumrows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtnumrows.Size = New System.Drawing.Size(79, 23)
        Me.txtnumrows.TabIndex = 5
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(6, 159)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(83, 15)
        Me.Label33.TabIndex = 86
        Me.Label33.Text = "# rows to scan"
        '
        'txtmapping
        '
        Me.txtmapping.AcceptsReturn = True
        Me.txtmapping.BackColor = System.Drawing.SystemColors.Window
        Me.txtmapping.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmapping.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmapping.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmapping.Location = New System.Drawing.Point(99, 125)
        Me.txtmapping.MaxLength = 0
        Me.txtmapping.Name = "txtmapping"
        Me.txtmapping.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmapping.Size = New System.Drawing.Size(238, 23)
        Me.txtmapping.TabIndex = 4
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(6, 129)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(82, 15)
        Me.Label32.TabIndex = 84
        Me.Label32.Text = "Type mapping"
        '
        'chkreview
        '
        Me.chkreview.AutoSize = True
        Me.chkreview.BackColor = System.Drawing.SystemColors.Control
        Me.chkreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkreview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkreview.Location = New System.Drawing.Point(8, 20)
        Me.chkreview.Name = "chkreview"
        Me.chkreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkreview.Size = New System.Drawing.Size(170, 19)
        Me.chkreview.TabIndex = 0
        Me.chkreview.Text = "Review SQL before creating"
        Me.chkreview.UseVisualStyleBackColor = False
        '
        'txttspace
        '
        Me.txttspace.AcceptsReturn = True
        Me.txttspace.BackColor = System.Drawing.SystemColors.Window
        Me.txttspace.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txttspace.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txttspace.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txttspace.Location = New System.Drawing.Point(99, 68)
        Me.txttspace.MaxLength = 0
        Me.txttspace.Name = "txttspace"
        Me.txttspace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txttspace.Size = New System.Drawing.Size(173, 23)
        Me.txttspace.TabIndex = 2
        '
        'chkdrop
        '
        Me.chkdrop.AutoSize = True
        Me.chkdrop.BackColor = System.Drawing.SystemColors.Control
        Me.chkdrop.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdrop.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdrop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdrop.Location = New System.Drawing.Point(8, 45)
        Me.chkdrop.Name = "chkdrop"
        Me.chkdrop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdrop.Size = New System.Drawing.Size(164, 19)
        Me.chkdrop.TabIndex = 1
        Me.chkdrop.Text = "Drop table before creating"
        Me.chkdrop.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(6, 71)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(64, 15)
        Me.Label14.TabIndex = 83
        Me.Label14.Text = "Tablespace"
        '
        'FramePlus3
        '
        Me.FramePlus3.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus3.Controls.Add(Me._optcommit_0)
        Me.FramePlus3.Controls.Add(Me.txtcomm)
        Me.FramePlus3.Controls.Add(Me._optcommit_1)
        Me.FramePlus3.Controls.Add(Me._optcommit_2)
        Me.FramePlus3.Controls.Add(Me.Label15)
        Me.FramePlus3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus3.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus3.Location = New System.Drawing.Point(464, 439)
        Me.FramePlus3.Name = "FramePlus3"
        Me.FramePlus3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus3.Size = New System.Drawing.Size(346, 55)
        Me.FramePlus3.TabIndex = 90
        Me.FramePlus3.TabStop = False
        Me.FramePlus3.Text = "Commit Frequency"
        '
        '_optcommit_0
        '
        Me._optcommit_0.AutoSize = True
        Me._optcommit_0.BackColor = System.Drawing.SystemColors.Control
        Me._optcommit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optcommit_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optcommit_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optcommit_0.Location = New System.Drawing.Point(5, 25)
        Me._optcommit_0.Name = "_optcommit_0"
        Me._optcommit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optcommit_0.Size = New System.Drawing.Size(79, 19)
        Me._optcommit_0.TabIndex = 0
        Me._optcommit_0.TabStop = True
        Me._optcommit_0.Text = "Every Row"
        Me._optcommit_0.UseVisualStyleBackColor = False
        '
        'txtcomm
        '
        Me.txtcomm.AcceptsReturn = True
        Me.txtcomm.BackColor = System.Drawing.SystemColors.Window
        Me.txtcomm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcomm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcomm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcomm.Location = New System.Drawing.Point(248, 22)
        Me.txtcomm.MaxLength = 0
        Me.txtcomm.Name = "txtcomm"
        Me.txtcomm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcomm.Size = New System.Drawing.Size(56, 23)
        Me.txtcomm.TabIndex = 3
        '
        '_optcommit_1
        '
        Me._optcommit_1.AutoSize = True
        Me._optcommit_1.BackColor = System.Drawing.SystemColors.Control
        Me._optcommit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optcommit_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optcommit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optcommit_1.Location = New System.Drawing.Point(92, 25)
        Me._optcommit_1.Name = "_optcommit_1"
        Me._optcommit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optcommit_1.Size = New System.Drawing.Size(98, 19)
        Me._optcommit_1.TabIndex = 1
        Me._optcommit_1.TabStop = True
        Me._optcommit_1.Text = "Once finished"
        Me._optcommit_1.UseVisualStyleBackColor = False
        '
        '_optcommit_2
        '
        Me._optcommit_2.AutoSize = True
        Me._optcommit_2.BackColor = System.Drawing.SystemColors.Control
        Me._optcommit_2.Checked = True
        Me._optcommit_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optcommit_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optcommit_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optcommit_2.Location = New System.Drawing.Point(198, 25)
        Me._optcommit_2.Name = "_optcommit_2"
        Me._optcommit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optcommit_2.Size = New System.Drawing.Size(53, 19)
        Me._optcommit_2.TabIndex = 2
        Me._optcommit_2.TabStop = True
        Me._optcommit_2.Text = "Every"
        Me._optcommit_2.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(310, 25)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(32, 15)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "rows"
        '
        'FramePlus2
        '
        Me.FramePlus2.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus2.Controls.Add(Me.txtignore)
        Me.FramePlus2.Controls.Add(Me.Label3)
        Me.FramePlus2.Controls.Add(Me.chkremcom)
        Me.FramePlus2.Controls.Add(Me.chkrtrim)
        Me.FramePlus2.Controls.Add(Me.chkdelwarn)
        Me.FramePlus2.Controls.Add(Me.chktruncR)
        Me.FramePlus2.Controls.Add(Me.chktrunc)
        Me.FramePlus2.Controls.Add(Me.chkcommadec)
        Me.FramePlus2.Controls.Add(Me.chkdel)
        Me.FramePlus2.Controls.Add(Me.txtsrow)
        Me.FramePlus2.Controls.Add(Me.txtmaxrows)
        Me.FramePlus2.Controls.Add(Me.chknull)
        Me.FramePlus2.Controls.Add(Me.chktodate)
        Me.FramePlus2.Controls.Add(Me.chkfblank)
        Me.FramePlus2.Controls.Add(Me.Label6)
        Me.FramePlus2.Controls.Add(Me.Label13)
        Me.FramePlus2.Controls.Add(Me.Label26)
        Me.FramePlus2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus2.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus2.Location = New System.Drawing.Point(12, 208)
        Me.FramePlus2.Name = "FramePlus2"
        Me.FramePlus2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus2.Size = New System.Drawing.Size(435, 316)
        Me.FramePlus2.TabIndex = 70
        Me.FramePlus2.TabStop = False
        Me.FramePlus2.Text = "General Options"
        '
        'txtignore
        '
        Me.txtignore.AcceptsReturn = True
        Me.txtignore.BackColor = System.Drawing.SystemColors.Window
        Me.txtignore.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtignore.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtignore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtignore.Location = New System.Drawing.Point(119, 149)
        Me.txtignore.MaxLength = 0
        Me.txtignore.Name = "txtignore"
        Me.txtignore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtignore.Size = New System.Drawing.Size(292, 23)
        Me.txtignore.TabIndex = 93
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(9, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 15)
        Me.Label3.TabIndex = 92
        Me.Label3.Text = "Ignore lines where "
        '
        'chkremcom
        '
        Me.chkremcom.AutoSize = True
        Me.chkremcom.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkremcom.ForeColor = System.Drawing.Color.Black
        Me.chkremcom.Location = New System.Drawing.Point(9, 256)
        Me.chkremcom.Name = "chkremcom"
        Me.chkremcom.Size = New System.Drawing.Size(230, 19)
        Me.chkremcom.TabIndex = 91
        Me.chkremcom.Text = "Remove commas from numeric values"
        Me.chkremcom.UseVisualStyleBackColor = True
        '
        'chkrtrim
        '
        Me.chkrtrim.AutoSize = True
        Me.chkrtrim.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkrtrim.ForeColor = System.Drawing.Color.Black
        Me.chkrtrim.Location = New System.Drawing.Point(10, 74)
        Me.chkrtrim.Name = "chkrtrim"
        Me.chkrtrim.Size = New System.Drawing.Size(245, 19)
        Me.chkrtrim.TabIndex = 2
        Me.chkrtrim.Text = "Remove trailing spaces from string values"
        Me.chkrtrim.UseVisualStyleBackColor = True
        '
        'chkdelwarn
        '
        Me.chkdelwarn.AutoSize = True
        Me.chkdelwarn.BackColor = System.Drawing.SystemColors.Control
        Me.chkdelwarn.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdelwarn.Enabled = False
        Me.chkdelwarn.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdelwarn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdelwarn.Location = New System.Drawing.Point(262, 178)
        Me.chkdelwarn.Name = "chkdelwarn"
        Me.chkdelwarn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdelwarn.Size = New System.Drawing.Size(149, 19)
        Me.chkdelwarn.TabIndex = 90
        Me.chkdelwarn.Text = "Prompt before deleting"
        Me.chkdelwarn.UseVisualStyleBackColor = False
        '
        'chktruncR
        '
        Me.chktruncR.AutoSize = True
        Me.chktruncR.Enabled = False
        Me.chktruncR.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chktruncR.ForeColor = System.Drawing.Color.Black
        Me.chktruncR.Location = New System.Drawing.Point(286, 282)
        Me.chktruncR.Name = "chktruncR"
        Me.chktruncR.Size = New System.Drawing.Size(100, 19)
        Me.chktruncR.TabIndex = 75
        Me.chktruncR.Text = "Report on this"
        Me.chktruncR.UseVisualStyleBackColor = True
        '
        'chktrunc
        '
        Me.chktrunc.AutoSize = True
        Me.chktrunc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chktrunc.ForeColor = System.Drawing.Color.Black
        Me.chktrunc.Location = New System.Drawing.Point(9, 282)
        Me.chktrunc.Name = "chktrunc"
        Me.chktrunc.Size = New System.Drawing.Size(216, 19)
        Me.chktrunc.TabIndex = 74
        Me.chktrunc.Text = "Truncate char columns to col length"
        Me.chktrunc.UseVisualStyleBackColor = True
        '
        'chkcommadec
        '
        Me.chkcommadec.AutoSize = True
        Me.chkcommadec.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkcommadec.ForeColor = System.Drawing.Color.Black
        Me.chkcommadec.Location = New System.Drawing.Point(9, 230)
        Me.chkcommadec.Name = "chkcommadec"
        Me.chkcommadec.Size = New System.Drawing.Size(291, 19)
        Me.chkcommadec.TabIndex = 7
        Me.chkcommadec.Text = "Replace commas with fullstops for numeric values"
        Me.chkcommadec.UseVisualStyleBackColor = True
        '
        'chkdel
        '
        Me.chkdel.AutoSize = True
        Me.chkdel.BackColor = System.Drawing.SystemColors.Control
        Me.chkdel.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdel.Location = New System.Drawing.Point(9, 178)
        Me.chkdel.Name = "chkdel"
        Me.chkdel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdel.Size = New System.Drawing.Size(217, 19)
        Me.chkdel.TabIndex = 5
        Me.chkdel.Text = "Delete table contents before loading"
        Me.chkdel.UseVisualStyleBackColor = False
        '
        'txtsrow
        '
        Me.txtsrow.AcceptsReturn = True
        Me.txtsrow.BackColor = System.Drawing.SystemColors.Window
        Me.txtsrow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsrow.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtsrow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsrow.Location = New System.Drawing.Point(162, 17)
        Me.txtsrow.MaxLength = 0
        Me.txtsrow.Name = "txtsrow"
        Me.txtsrow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsrow.Size = New System.Drawing.Size(122, 23)
        Me.txtsrow.TabIndex = 0
        '
        'txtmaxrows
        '
        Me.txtmaxrows.AcceptsReturn = True
        Me.txtmaxrows.BackColor = System.Drawing.SystemColors.Window
        Me.txtmaxrows.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmaxrows.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmaxrows.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmaxrows.Location = New System.Drawing.Point(162, 46)
        Me.txtmaxrows.MaxLength = 0
        Me.txtmaxrows.Name = "txtmaxrows"
        Me.txtmaxrows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmaxrows.Size = New System.Drawing.Size(122, 23)
        Me.txtmaxrows.TabIndex = 1
        '
        'chknull
        '
        Me.chknull.AutoSize = True
        Me.chknull.BackColor = System.Drawing.SystemColors.Control
        Me.chknull.Cursor = System.Windows.Forms.Cursors.Default
        Me.chknull.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chknull.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chknull.Location = New System.Drawing.Point(9, 102)
        Me.chknull.Name = "chknull"
        Me.chknull.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chknull.Size = New System.Drawing.Size(410, 19)
        Me.chknull.TabIndex = 3
        Me.chknull.Text = "When loading from Files and Excel Files, treat zero-length values as NULL"
        Me.chknull.UseVisualStyleBackColor = False
        '
        'chktodate
        '
        Me.chktodate.AutoSize = True
        Me.chktodate.BackColor = System.Drawing.SystemColors.Control
        Me.chktodate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chktodate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chktodate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chktodate.Location = New System.Drawing.Point(9, 205)
        Me.chktodate.Name = "chktodate"
        Me.chktodate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chktodate.Size = New System.Drawing.Size(200, 19)
        Me.chktodate.TabIndex = 6
        Me.chktodate.Text = "Use TO_DATE function with Dates"
        Me.chktodate.UseVisualStyleBackColor = False
        '
        'chkfblank
        '
        Me.chkfblank.AutoSize = True
        Me.chkfblank.BackColor = System.Drawing.SystemColors.Control
        Me.chkfblank.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkfblank.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkfblank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkfblank.Location = New System.Drawing.Point(9, 127)
        Me.chkfblank.Name = "chkfblank"
        Me.chkfblank.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkfblank.Size = New System.Drawing.Size(328, 19)
        Me.chkfblank.TabIndex = 4
        Me.chkfblank.Text = "Ignore blank lines when loading from Files and Excel Files"
        Me.chkfblank.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(9, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(88, 15)
        Me.Label6.TabIndex = 73
        Me.Label6.Text = "Start From Row"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(9, 46)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(147, 15)
        Me.Label13.TabIndex = 72
        Me.Label13.Text = "Maximum rows to process"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(292, 49)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(76, 20)
        Me.Label26.TabIndex = 71
        Me.Label26.Text = "0 for no limit"
        '
        '_ss_TabPage3
        '
        Me._ss_TabPage3.Controls.Add(Me.btndef)
        Me._ss_TabPage3.Controls.Add(Me.FramePlus5)
        Me._ss_TabPage3.Location = New System.Drawing.Point(4, 29)
        Me._ss_TabPage3.Name = "_ss_TabPage3"
        Me._ss_TabPage3.Size = New System.Drawing.Size(889, 381)
        Me._ss_TabPage3.TabIndex = 3
        Me._ss_TabPage3.Text = "Error Handling"
        '
        'btndef
        '
        Me.btndef.Location = New System.Drawing.Point(19, 245)
        Me.btndef.Name = "btndef"
        Me.btndef.Size = New System.Drawing.Size(150, 24)
        Me.btndef.TabIndex = 94
        Me.btndef.Text = "Use default file names"
        Me.btndef.UseVisualStyleBackColor = True
        '
        'FramePlus5
        '
        Me.FramePlus5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FramePlus5.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus5.Controls.Add(Me._comviewoutfile_1)
        Me.FramePlus5.Controls.Add(Me.FramePlus6)
        Me.FramePlus5.Controls.Add(Me.FramePlus7)
        Me.FramePlus5.Controls.Add(Me._comseloutfile_1)
        Me.FramePlus5.Controls.Add(Me._txtoutfile_1)
        Me.FramePlus5.Controls.Add(Me._comviewoutfile_2)
        Me.FramePlus5.Controls.Add(Me._comseloutfile_2)
        Me.FramePlus5.Controls.Add(Me._txtoutfile_2)
        Me.FramePlus5.Controls.Add(Me._comviewoutfile_0)
        Me.FramePlus5.Controls.Add(Me._comseloutfile_0)
        Me.FramePlus5.Controls.Add(Me._txtoutfile_0)
        Me.FramePlus5.Controls.Add(Me.Label8)
        Me.FramePlus5.Controls.Add(Me.Label11)
        Me.FramePlus5.Controls.Add(Me.Label10)
        Me.FramePlus5.Controls.Add(Me.Label9)
        Me.FramePlus5.Controls.Add(Me.Label7)
        Me.FramePlus5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus5.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus5.Location = New System.Drawing.Point(19, 16)
        Me.FramePlus5.Name = "FramePlus5"
        Me.FramePlus5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus5.Size = New System.Drawing.Size(854, 223)
        Me.FramePlus5.TabIndex = 93
        Me.FramePlus5.TabStop = False
        Me.FramePlus5.Text = "Error Handling"
        '
        '_comviewoutfile_1
        '
        Me._comviewoutfile_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comviewoutfile_1.BackColor = System.Drawing.SystemColors.Control
        Me._comviewoutfile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comviewoutfile_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comviewoutfile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comviewoutfile_1.Location = New System.Drawing.Point(788, 186)
        Me._comviewoutfile_1.Name = "_comviewoutfile_1"
        Me._comviewoutfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comviewoutfile_1.Size = New System.Drawing.Size(57, 22)
        Me._comviewoutfile_1.TabIndex = 110
        Me._comviewoutfile_1.Text = "View"
        Me._comviewoutfile_1.UseVisualStyleBackColor = True
        '
        'FramePlus6
        '
        Me.FramePlus6.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus6.Controls.Add(Me.framedup)
        Me.FramePlus6.Controls.Add(Me._optdupstop_0)
        Me.FramePlus6.Controls.Add(Me._optdupstop_1)
        Me.FramePlus6.Controls.Add(Me.txtdup)
        Me.FramePlus6.Controls.Add(Me.Label25)
        Me.FramePlus6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramePlus6.Location = New System.Drawing.Point(159, 48)
        Me.FramePlus6.Name = "FramePlus6"
        Me.FramePlus6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus6.Size = New System.Drawing.Size(482, 45)
        Me.FramePlus6.TabIndex = 97
        Me.FramePlus6.TabStop = False
        '
        'framedup
        '
        Me.framedup.Controls.Add(Me._optdup_0)
        Me.framedup.Controls.Add(Me._optdup_1)
        Me.framedup.Location = New System.Drawing.Point(330, 14)
        Me.framedup.Name = "framedup"
        Me.framedup.Size = New System.Drawing.Size(150, 27)
        Me.framedup.TabIndex = 99
        '
        '_optdup_1
        '
        Me._optdup_1.AutoSize = True
        Me._optdup_1.BackColor = System.Drawing.SystemColors.Control
        Me._optdup_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optdup_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optdup_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optdup_1.Location = New System.Drawing.Point(78, 5)
        Me._optdup_1.Name = "_optdup_1"
        Me._optdup_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optdup_1.Size = New System.Drawing.Size(70, 19)
        Me._optdup_1.TabIndex = 100
        Me._optdup_1.TabStop = True
        Me._optdup_1.Text = "Rollback"
        Me._optdup_1.UseVisualStyleBackColor = False
        '
        '_optdupstop_0
        '
        Me._optdupstop_0.AutoSize = True
        Me._optdupstop_0.BackColor = System.Drawing.SystemColors.Control
        Me._optdupstop_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optdupstop_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optdupstop_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optdupstop_0.Location = New System.Drawing.Point(2, 18)
        Me._optdupstop_0.Name = "_optdupstop_0"
        Me._optdupstop_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optdupstop_0.Size = New System.Drawing.Size(74, 19)
        Me._optdupstop_0.TabIndex = 102
        Me._optdupstop_0.TabStop = True
        Me._optdupstop_0.Text = "Continue"
        Me._optdupstop_0.UseVisualStyleBackColor = False
        '
        '_optdup_0
        '
        Me._optdup_0.AutoSize = True
        Me._optdup_0.BackColor = System.Drawing.SystemColors.Control
        Me._optdup_0.Checked = True
        Me._optdup_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optdup_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optdup_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optdup_0.Location = New System.Drawing.Point(3, 6)
        Me._optdup_0.Name = "_optdup_0"
        Me._optdup_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optdup_0.Size = New System.Drawing.Size(69, 19)
        Me._optdup_0.TabIndex = 99
        Me._optdup_0.TabStop = True
        Me._optdup_0.Text = "Commit"
        Me._optdup_0.UseVisualStyleBackColor = False
        '
        '_optdupstop_1
        '
        Me._optdupstop_1.AutoSize = True
        Me._optdupstop_1.BackColor = System.Drawing.SystemColors.Control
        Me._optdupstop_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optdupstop_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optdupstop_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optdupstop_1.Location = New System.Drawing.Point(89, 18)
        Me._optdupstop_1.Name = "_optdupstop_1"
        Me._optdupstop_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optdupstop_1.Size = New System.Drawing.Size(76, 19)
        Me._optdupstop_1.TabIndex = 103
        Me._optdupstop_1.TabStop = True
        Me._optdupstop_1.Text = "Stop after"
        Me._optdupstop_1.UseVisualStyleBackColor = False
        '
        'txtdup
        '
        Me.txtdup.AcceptsReturn = True
        Me.txtdup.BackColor = System.Drawing.SystemColors.Window
        Me.txtdup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdup.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdup.Location = New System.Drawing.Point(171, 16)
        Me.txtdup.MaxLength = 0
        Me.txtdup.Name = "txtdup"
        Me.txtdup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdup.Size = New System.Drawing.Size(84, 23)
        Me.txtdup.TabIndex = 98
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(261, 20)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(60, 15)
        Me.Label25.TabIndex = 104
        Me.Label25.Text = "errors and"
        '
        'FramePlus7
        '
        Me.FramePlus7.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus7.Controls.Add(Me._optotherstop_0)
        Me.FramePlus7.Controls.Add(Me._optotherstop_1)
        Me.FramePlus7.Controls.Add(Me.frameother)
        Me.FramePlus7.Controls.Add(Me.txterr)
        Me.FramePlus7.Controls.Add(Me.Label24)
        Me.FramePlus7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramePlus7.Location = New System.Drawing.Point(159, 133)
        Me.FramePlus7.Name = "FramePlus7"
        Me.FramePlus7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus7.Size = New System.Drawing.Size(482, 45)
        Me.FramePlus7.TabIndex = 111
        Me.FramePlus7.TabStop = False
        '
        'frameother
        '
        Me.frameother.Controls.Add(Me._optother_0)
        Me.frameother.Controls.Add(Me._optother_1)
        Me.frameother.Location = New System.Drawing.Point(330, 14)
        Me.frameother.Name = "frameother"
        Me.frameother.Size = New System.Drawing.Size(150, 27)
        Me.frameother.TabIndex = 113
        '
        '_optotherstop_0
        '
        Me._optotherstop_0.AutoSize = True
        Me._optotherstop_0.BackColor = System.Drawing.SystemColors.Control
        Me._optotherstop_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optotherstop_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optotherstop_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optotherstop_0.Location = New System.Drawing.Point(7, 18)
        Me._optotherstop_0.Name = "_optotherstop_0"
        Me._optotherstop_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optotherstop_0.Size = New System.Drawing.Size(74, 19)
        Me._optotherstop_0.TabIndex = 117
        Me._optotherstop_0.TabStop = True
        Me._optotherstop_0.Text = "Continue"
        Me._optotherstop_0.UseVisualStyleBackColor = False
        '
        '_optotherstop_1
        '
        Me._optotherstop_1.AutoSize = True
        Me._optotherstop_1.BackColor = System.Drawing.SystemColors.Control
        Me._optotherstop_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optotherstop_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optotherstop_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optotherstop_1.Location = New System.Drawing.Point(94, 18)
        Me._optotherstop_1.Name = "_optotherstop_1"
        Me._optotherstop_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optotherstop_1.Size = New System.Drawing.Size(76, 19)
        Me._optotherstop_1.TabIndex = 116
        Me._optotherstop_1.TabStop = True
        Me._optotherstop_1.Text = "Stop after"
        Me._optotherstop_1.UseVisualStyleBackColor = False
        '
        '_optother_1
        '
        Me._optother_1.AutoSize = True
        Me._optother_1.BackColor = System.Drawing.SystemColors.Control
        Me._optother_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optother_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optother_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optother_1.Location = New System.Drawing.Point(78, 2)
        Me._optother_1.Name = "_optother_1"
        Me._optother_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optother_1.Size = New System.Drawing.Size(70, 19)
        Me._optother_1.TabIndex = 114
        Me._optother_1.TabStop = True
        Me._optother_1.Text = "Rollback"
        Me._optother_1.UseVisualStyleBackColor = False
        '
        '_optother_0
        '
        Me._optother_0.AutoSize = True
        Me._optother_0.BackColor = System.Drawing.SystemColors.Control
        Me._optother_0.Checked = True
        Me._optother_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optother_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optother_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optother_0.Location = New System.Drawing.Point(3, 4)
        Me._optother_0.Name = "_optother_0"
        Me._optother_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optother_0.Size = New System.Drawing.Size(69, 19)
        Me._optother_0.TabIndex = 113
        Me._optother_0.TabStop = True
        Me._optother_0.Text = "Commit"
        Me._optother_0.UseVisualStyleBackColor = False
        '
        'txterr
        '
        Me.txterr.AcceptsReturn = True
        Me.txterr.BackColor = System.Drawing.SystemColors.Window
        Me.txterr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txterr.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txterr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txterr.Location = New System.Drawing.Point(171, 15)
        Me.txterr.MaxLength = 0
        Me.txterr.Name = "txterr"
        Me.txterr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txterr.Size = New System.Drawing.Size(84, 23)
        Me.txterr.TabIndex = 112
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(261, 20)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(60, 15)
        Me.Label24.TabIndex = 118
        Me.Label24.Text = "errors and"
        '
        '_comseloutfile_1
        '
        Me._comseloutfile_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comseloutfile_1.BackColor = System.Drawing.SystemColors.Control
        Me._comseloutfile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comseloutfile_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comseloutfile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comseloutfile_1.Location = New System.Drawing.Point(754, 185)
        Me._comseloutfile_1.Name = "_comseloutfile_1"
        Me._comseloutfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comseloutfile_1.Size = New System.Drawing.Size(29, 22)
        Me._comseloutfile_1.TabIndex = 109
        Me._comseloutfile_1.Text = "..."
        Me._comseloutfile_1.UseVisualStyleBackColor = True
        '
        '_txtoutfile_1
        '
        Me._txtoutfile_1.AcceptsReturn = True
        Me._txtoutfile_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._txtoutfile_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtoutfile_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtoutfile_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtoutfile_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtoutfile_1.Location = New System.Drawing.Point(159, 185)
        Me._txtoutfile_1.MaxLength = 0
        Me._txtoutfile_1.Name = "_txtoutfile_1"
        Me._txtoutfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtoutfile_1.Size = New System.Drawing.Size(592, 23)
        Me._txtoutfile_1.TabIndex = 108
        '
        '_comviewoutfile_2
        '
        Me._comviewoutfile_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comviewoutfile_2.BackColor = System.Drawing.SystemColors.Control
        Me._comviewoutfile_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comviewoutfile_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comviewoutfile_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comviewoutfile_2.Location = New System.Drawing.Point(788, 22)
        Me._comviewoutfile_2.Name = "_comviewoutfile_2"
        Me._comviewoutfile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comviewoutfile_2.Size = New System.Drawing.Size(57, 22)
        Me._comviewoutfile_2.TabIndex = 107
        Me._comviewoutfile_2.Text = "View"
        Me._comviewoutfile_2.UseVisualStyleBackColor = True
        '
        '_comseloutfile_2
        '
        Me._comseloutfile_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comseloutfile_2.BackColor = System.Drawing.SystemColors.Control
        Me._comseloutfile_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comseloutfile_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comseloutfile_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comseloutfile_2.Location = New System.Drawing.Point(754, 23)
        Me._comseloutfile_2.Name = "_comseloutfile_2"
        Me._comseloutfile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comseloutfile_2.Size = New System.Drawing.Size(29, 22)
        Me._comseloutfile_2.TabIndex = 106
        Me._comseloutfile_2.Text = "..."
        Me._comseloutfile_2.UseVisualStyleBackColor = True
        '
        '_txtoutfile_2
        '
        Me._txtoutfile_2.AcceptsReturn = True
        Me._txtoutfile_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._txtoutfile_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtoutfile_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtoutfile_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtoutfile_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtoutfile_2.Location = New System.Drawing.Point(159, 22)
        Me._txtoutfile_2.MaxLength = 0
        Me._txtoutfile_2.Name = "_txtoutfile_2"
        Me._txtoutfile_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtoutfile_2.Size = New System.Drawing.Size(592, 23)
        Me._txtoutfile_2.TabIndex = 105
        '
        '_comviewoutfile_0
        '
        Me._comviewoutfile_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comviewoutfile_0.BackColor = System.Drawing.SystemColors.Control
        Me._comviewoutfile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comviewoutfile_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comviewoutfile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comviewoutfile_0.Location = New System.Drawing.Point(788, 102)
        Me._comviewoutfile_0.Name = "_comviewoutfile_0"
        Me._comviewoutfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comviewoutfile_0.Size = New System.Drawing.Size(57, 22)
        Me._comviewoutfile_0.TabIndex = 96
        Me._comviewoutfile_0.Text = "View"
        Me._comviewoutfile_0.UseVisualStyleBackColor = True
        '
        '_comseloutfile_0
        '
        Me._comseloutfile_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comseloutfile_0.BackColor = System.Drawing.SystemColors.Control
        Me._comseloutfile_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comseloutfile_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comseloutfile_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comseloutfile_0.Location = New System.Drawing.Point(754, 102)
        Me._comseloutfile_0.Name = "_comseloutfile_0"
        Me._comseloutfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comseloutfile_0.Size = New System.Drawing.Size(29, 22)
        Me._comseloutfile_0.TabIndex = 95
        Me._comseloutfile_0.Text = "..."
        Me._comseloutfile_0.UseVisualStyleBackColor = True
        '
        '_txtoutfile_0
        '
        Me._txtoutfile_0.AcceptsReturn = True
        Me._txtoutfile_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._txtoutfile_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtoutfile_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtoutfile_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtoutfile_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtoutfile_0.Location = New System.Drawing.Point(159, 102)
        Me._txtoutfile_0.MaxLength = 0
        Me._txtoutfile_0.Name = "_txtoutfile_0"
        Me._txtoutfile_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtoutfile_0.Size = New System.Drawing.Size(592, 23)
        Me._txtoutfile_0.TabIndex = 94
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(9, 185)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(132, 20)
        Me.Label8.TabIndex = 123
        Me.Label8.Text = "Write Error rows to"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(9, 157)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(76, 20)
        Me.Label11.TabIndex = 122
        Me.Label11.Text = "Other Errors"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(9, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(141, 20)
        Me.Label10.TabIndex = 121
        Me.Label10.Text = "Duplicate Row Errors"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(9, 28)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(132, 20)
        Me.Label9.TabIndex = 120
        Me.Label9.Text = "Write Error report to"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(9, 102)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(132, 20)
        Me.Label7.TabIndex = 119
        Me.Label7.Text = "Write Duplicate rows to"
        '
        'tpx
        '
        Me.tpx.Controls.Add(Me.gbxml)
        Me.tpx.Controls.Add(Me.gbjson)
        Me.tpx.Controls.Add(Me._frm_5)
        Me.tpx.Controls.Add(Me._frm_3)
        Me.tpx.Location = New System.Drawing.Point(4, 29)
        Me.tpx.Name = "tpx"
        Me.tpx.Padding = New System.Windows.Forms.Padding(3)
        Me.tpx.Size = New System.Drawing.Size(889, 381)
        Me.tpx.TabIndex = 4
        Me.tpx.Text = "TabPage1"
        Me.tpx.UseVisualStyleBackColor = True
        '
        'gbxml
        '
        Me.gbxml.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxml.BackColor = System.Drawing.SystemColors.Control
        Me.gbxml.Controls.Add(Me.lblxml)
        Me.gbxml.Controls.Add(Me.cmbxmlE)
        Me.gbxml.Controls.Add(Me.Label41)
        Me.gbxml.Controls.Add(Me.ComboBox3)
        Me.gbxml.Controls.Add(Me.Label42)
        Me.gbxml.Controls.Add(Me.cmbxml)
        Me.gbxml.Controls.Add(Me.btneditxml)
        Me.gbxml.Controls.Add(Me.btnviewxml)
        Me.gbxml.Controls.Add(Me.btnselxml)
        Me.gbxml.Controls.Add(Me.Label43)
        Me.gbxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxml.ForeColor = System.Drawing.Color.Blue
        Me.gbxml.Location = New System.Drawing.Point(6, 94)
        Me.gbxml.Name = "gbxml"
        Me.gbxml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gbxml.Size = New System.Drawing.Size(709, 277)
        Me.gbxml.TabIndex = 40
        Me.gbxml.TabStop = False
        Me.gbxml.Tag = "F"
        Me.gbxml.Text = "Load data from XML"
        '
        'lblxml
        '
        Me.lblxml.AutoSize = True
        Me.lblxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblxml.Location = New System.Drawing.Point(331, 57)
        Me.lblxml.Name = "lblxml"
        Me.lblxml.Size = New System.Drawing.Size(0, 15)
        Me.lblxml.TabIndex = 28
        '
        'cmbxmlE
        '
        Me.cmbxmlE.BackColor = System.Drawing.SystemColors.Window
        Me.cmbxmlE.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbxmlE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbxmlE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbxmlE.Location = New System.Drawing.Point(97, 55)
        Me.cmbxmlE.Name = "cmbxmlE"
        Me.cmbxmlE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbxmlE.Size = New System.Drawing.Size(222, 23)
        Me.cmbxmlE.TabIndex = 27
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(13, 58)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(50, 15)
        Me.Label41.TabIndex = 26
        Me.Label41.Text = "Element"
        '
        'ComboBox3
        '
        Me.ComboBox3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(97, 88)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(222, 23)
        Me.ComboBox3.TabIndex = 24
        Me.ComboBox3.Visible = False
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(13, 91)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(78, 15)
        Me.Label42.TabIndex = 23
        Me.Label42.Text = "File encoding"
        Me.Label42.Visible = False
        '
        'cmbxml
        '
        Me.cmbxml.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbxml.BackColor = System.Drawing.SystemColors.Window
        Me.cmbxml.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbxml.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbxml.Location = New System.Drawing.Point(97, 22)
        Me.cmbxml.Name = "cmbxml"
        Me.cmbxml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbxml.Size = New System.Drawing.Size(467, 23)
        Me.cmbxml.TabIndex = 19
        '
        'btneditxml
        '
        Me.btneditxml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btneditxml.BackColor = System.Drawing.SystemColors.Control
        Me.btneditxml.Cursor = System.Windows.Forms.Cursors.Default
        Me.btneditxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneditxml.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btneditxml.Location = New System.Drawing.Point(603, 22)
        Me.btneditxml.Name = "btneditxml"
        Me.btneditxml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btneditxml.Size = New System.Drawing.Size(48, 22)
        Me.btneditxml.TabIndex = 18
        Me.btneditxml.Text = "Edit"
        Me.btneditxml.UseVisualStyleBackColor = True
        '
        'btnviewxml
        '
        Me.btnviewxml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnviewxml.BackColor = System.Drawing.SystemColors.Control
        Me.btnviewxml.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnviewxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnviewxml.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnviewxml.Location = New System.Drawing.Point(657, 22)
        Me.btnviewxml.Name = "btnviewxml"
        Me.btnviewxml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnviewxml.Size = New System.Drawing.Size(48, 22)
        Me.btnviewxml.TabIndex = 14
        Me.btnviewxml.Text = "View"
        Me.btnviewxml.UseVisualStyleBackColor = True
        '
        'btnselxml
        '
        Me.btnselxml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnselxml.BackColor = System.Drawing.SystemColors.Control
        Me.btnselxml.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnselxml.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnselxml.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnselxml.Location = New System.Drawing.Point(568, 22)
        Me.btnselxml.Name = "btnselxml"
        Me.btnselxml.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnselxml.Size = New System.Drawing.Size(29, 22)
        Me.btnselxml.TabIndex = 13
        Me.btnselxml.Text = "..."
        Me.btnselxml.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(13, 25)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(58, 15)
        Me.Label43.TabIndex = 20
        Me.Label43.Text = "File name"
        '
        'gbjson
        '
        Me.gbjson.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbjson.BackColor = System.Drawing.SystemColors.Control
        Me.gbjson.Controls.Add(Me.lbljson)
        Me.gbjson.Controls.Add(Me.cmbjsonE)
        Me.gbjson.Controls.Add(Me.Label38)
        Me.gbjson.Controls.Add(Me.ComboBox1)
        Me.gbjson.Controls.Add(Me.Label37)
        Me.gbjson.Controls.Add(Me.cmbjson)
        Me.gbjson.Controls.Add(Me.btneditjson)
        Me.gbjson.Controls.Add(Me.btnviewjson)
        Me.gbjson.Controls.Add(Me.btnseljson)
        Me.gbjson.Controls.Add(Me.Label39)
        Me.gbjson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbjson.ForeColor = System.Drawing.Color.Blue
        Me.gbjson.Location = New System.Drawing.Point(21, 18)
        Me.gbjson.Name = "gbjson"
        Me.gbjson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gbjson.Size = New System.Drawing.Size(709, 277)
        Me.gbjson.TabIndex = 39
        Me.gbjson.TabStop = False
        Me.gbjson.Tag = "F"
        Me.gbjson.Text = "Load data from JSON"
        '
        'lbljson
        '
        Me.lbljson.AutoSize = True
        Me.lbljson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbljson.Location = New System.Drawing.Point(331, 57)
        Me.lbljson.Name = "lbljson"
        Me.lbljson.Size = New System.Drawing.Size(0, 15)
        Me.lbljson.TabIndex = 28
        '
        'cmbjsonE
        '
        Me.cmbjsonE.BackColor = System.Drawing.SystemColors.Window
        Me.cmbjsonE.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbjsonE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbjsonE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbjsonE.Location = New System.Drawing.Point(97, 55)
        Me.cmbjsonE.Name = "cmbjsonE"
        Me.cmbjsonE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbjsonE.Size = New System.Drawing.Size(222, 23)
        Me.cmbjsonE.TabIndex = 27
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(13, 58)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(50, 15)
        Me.Label38.TabIndex = 26
        Me.Label38.Text = "Element"
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(97, 88)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(222, 23)
        Me.ComboBox1.TabIndex = 24
        Me.ComboBox1.Visible = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label37.Location = New System.Drawing.Point(13, 91)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(78, 15)
        Me.Label37.TabIndex = 23
        Me.Label37.Text = "File encoding"
        Me.Label37.Visible = False
        '
        'cmbjson
        '
        Me.cmbjson.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbjson.BackColor = System.Drawing.SystemColors.Window
        Me.cmbjson.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbjson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbjson.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbjson.Location = New System.Drawing.Point(97, 22)
        Me.cmbjson.Name = "cmbjson"
        Me.cmbjson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbjson.Size = New System.Drawing.Size(467, 23)
        Me.cmbjson.TabIndex = 19
        '
        'btneditjson
        '
        Me.btneditjson.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btneditjson.BackColor = System.Drawing.SystemColors.Control
        Me.btneditjson.Cursor = System.Windows.Forms.Cursors.Default
        Me.btneditjson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneditjson.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btneditjson.Location = New System.Drawing.Point(603, 22)
        Me.btneditjson.Name = "btneditjson"
        Me.btneditjson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btneditjson.Size = New System.Drawing.Size(48, 22)
        Me.btneditjson.TabIndex = 18
        Me.btneditjson.Text = "Edit"
        Me.btneditjson.UseVisualStyleBackColor = True
        '
        'btnviewjson
        '
        Me.btnviewjson.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnviewjson.BackColor = System.Drawing.SystemColors.Control
        Me.btnviewjson.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnviewjson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnviewjson.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnviewjson.Location = New System.Drawing.Point(657, 22)
        Me.btnviewjson.Name = "btnviewjson"
        Me.btnviewjson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnviewjson.Size = New System.Drawing.Size(48, 22)
        Me.btnviewjson.TabIndex = 14
        Me.btnviewjson.Text = "View"
        Me.btnviewjson.UseVisualStyleBackColor = True
        '
        'btnseljson
        '
        Me.btnseljson.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnseljson.BackColor = System.Drawing.SystemColors.Control
        Me.btnseljson.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnseljson.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnseljson.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnseljson.Location = New System.Drawing.Point(568, 22)
        Me.btnseljson.Name = "btnseljson"
        Me.btnseljson.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnseljson.Size = New System.Drawing.Size(29, 22)
        Me.btnseljson.TabIndex = 13
        Me.btnseljson.Text = "..."
        Me.btnseljson.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(13, 25)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(58, 15)
        Me.Label39.TabIndex = 20
        Me.Label39.Text = "File name"
        '
        '_frm_5
        '
        Me._frm_5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._frm_5.BackColor = System.Drawing.SystemColors.Control
        Me._frm_5.Controls.Add(Me.chkxlraw)
        Me._frm_5.Controls.Add(Me.chkxldates)
        Me._frm_5.Controls.Add(Me.chkro)
        Me._frm_5.Controls.Add(Me.chkxlnative)
        Me._frm_5.Controls.Add(Me.txtecellc)
        Me._frm_5.Controls.Add(Me.txtecellr)
        Me._frm_5.Controls.Add(Me.txtscellc)
        Me._frm_5.Controls.Add(Me.txtscellr)
        Me._frm_5.Controls.Add(Me._comselfile_1)
        Me._frm_5.Controls.Add(Me._comview_1)
        Me._frm_5.Controls.Add(Me.chkrowflag_xl)
        Me._frm_5.Controls.Add(Me._cmbfile_1)
        Me._frm_5.Controls.Add(Me.cmbsheet)
        Me._frm_5.Controls.Add(Me.comact)
        Me._frm_5.Controls.Add(Me.Label22)
        Me._frm_5.Controls.Add(Me.Label21)
        Me._frm_5.Controls.Add(Me.Label19)
        Me._frm_5.Controls.Add(Me.Label16)
        Me._frm_5.Controls.Add(Me.Label20)
        Me._frm_5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_5.ForeColor = System.Drawing.Color.Blue
        Me._frm_5.Location = New System.Drawing.Point(163, 29)
        Me._frm_5.Name = "_frm_5"
        Me._frm_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._frm_5.Size = New System.Drawing.Size(657, 272)
        Me._frm_5.TabIndex = 38
        Me._frm_5.TabStop = False
        Me._frm_5.Tag = "X"
        Me._frm_5.Text = "Load data from Excel Worksheet"
        '
        'chkxlraw
        '
        Me.chkxlraw.AutoSize = True
        Me.chkxlraw.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkxlraw.ForeColor = System.Drawing.Color.Black
        Me.chkxlraw.Location = New System.Drawing.Point(9, 193)
        Me.chkxlraw.Name = "chkxlraw"
        Me.chkxlraw.Size = New System.Drawing.Size(103, 19)
        Me.chkxlraw.TabIndex = 55
        Me.chkxlraw.Text = "Use raw values"
        Me.chkxlraw.UseVisualStyleBackColor = True
        '
        'chkxldates
        '
        Me.chkxldates.AutoSize = True
        Me.chkxldates.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkxldates.ForeColor = System.Drawing.Color.Black
        Me.chkxldates.Location = New System.Drawing.Point(9, 243)
        Me.chkxldates.Name = "chkxldates"
        Me.chkxldates.Size = New System.Drawing.Size(214, 19)
        Me.chkxldates.TabIndex = 54
        Me.chkxldates.Text = "Format Date values as yyyy-mm-dd"
        Me.chkxldates.UseVisualStyleBackColor = True
        '
        'chkro
        '
        Me.chkro.AutoSize = True
        Me.chkro.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkro.ForeColor = System.Drawing.Color.Black
        Me.chkro.Location = New System.Drawing.Point(9, 218)
        Me.chkro.Name = "chkro"
        Me.chkro.Size = New System.Drawing.Size(182, 19)
        Me.chkro.TabIndex = 53
        Me.chkro.Text = "Open Worksheet as ReadOnly"
        Me.chkro.UseVisualStyleBackColor = True
        '
        'chkxlnative
        '
        Me.chkxlnative.AutoSize = True
        Me.chkxlnative.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkxlnative.ForeColor = System.Drawing.Color.Black
        Me.chkxlnative.Location = New System.Drawing.Point(9, 168)
        Me.chkxlnative.Name = "chkxlnative"
        Me.chkxlnative.Size = New System.Drawing.Size(250, 19)
        Me.chkxlnative.TabIndex = 52
        Me.chkxlnative.Text = "Use Native Excel interface (recommended)"
        Me.chkxlnative.UseVisualStyleBackColor = True
        '
        'txtecellc
        '
        Me.txtecellc.AcceptsReturn = True
        Me.txtecellc.BackColor = System.Drawing.SystemColors.Window
        Me.txtecellc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtecellc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtecellc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtecellc.Location = New System.Drawing.Point(345, 102)
        Me.txtecellc.MaxLength = 0
        Me.txtecellc.Name = "txtecellc"
        Me.txtecellc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtecellc.Size = New System.Drawing.Size(47, 23)
        Me.txtecellc.TabIndex = 44
        '
        'txtecellr
        '
        Me.txtecellr.AcceptsReturn = True
        Me.txtecellr.BackColor = System.Drawing.SystemColors.Window
        Me.txtecellr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtecellr.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtecellr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtecellr.Location = New System.Drawing.Point(280, 102)
        Me.txtecellr.MaxLength = 0
        Me.txtecellr.Name = "txtecellr"
        Me.txtecellr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtecellr.Size = New System.Drawing.Size(47, 23)
        Me.txtecellr.TabIndex = 43
        '
        'txtscellc
        '
        Me.txtscellc.AcceptsReturn = True
        Me.txtscellc.BackColor = System.Drawing.SystemColors.Window
        Me.txtscellc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtscellc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtscellc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscellc.Location = New System.Drawing.Point(196, 102)
        Me.txtscellc.MaxLength = 0
        Me.txtscellc.Name = "txtscellc"
        Me.txtscellc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscellc.Size = New System.Drawing.Size(38, 23)
        Me.txtscellc.TabIndex = 42
        '
        'txtscellr
        '
        Me.txtscellr.AcceptsReturn = True
        Me.txtscellr.BackColor = System.Drawing.SystemColors.Window
        Me.txtscellr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtscellr.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtscellr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtscellr.Location = New System.Drawing.Point(149, 102)
        Me.txtscellr.MaxLength = 0
        Me.txtscellr.Name = "txtscellr"
        Me.txtscellr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtscellr.Size = New System.Drawing.Size(38, 23)
        Me.txtscellr.TabIndex = 41
        '
        '_comselfile_1
        '
        Me._comselfile_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comselfile_1.BackColor = System.Drawing.SystemColors.Control
        Me._comselfile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comselfile_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comselfile_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comselfile_1.Location = New System.Drawing.Point(618, 28)
        Me._comselfile_1.Name = "_comselfile_1"
        Me._comselfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comselfile_1.Size = New System.Drawing.Size(31, 22)
        Me._comselfile_1.TabIndex = 46
        Me._comselfile_1.Text = "..."
        Me._comselfile_1.UseVisualStyleBackColor = True
        '
        '_comview_1
        '
        Me._comview_1.BackColor = System.Drawing.SystemColors.Control
        Me._comview_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comview_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._comview_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comview_1.Location = New System.Drawing.Point(373, 55)
        Me._comview_1.Name = "_comview_1"
        Me._comview_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comview_1.Size = New System.Drawing.Size(57, 22)
        Me._comview_1.TabIndex = 45
        Me._comview_1.Text = "View"
        Me._comview_1.UseVisualStyleBackColor = True
        '
        'chkrowflag_xl
        '
        Me.chkrowflag_xl.BackColor = System.Drawing.SystemColors.Control
        Me.chkrowflag_xl.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkrowflag_xl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkrowflag_xl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkrowflag_xl.Location = New System.Drawing.Point(9, 138)
        Me.chkrowflag_xl.Name = "chkrowflag_xl"
        Me.chkrowflag_xl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkrowflag_xl.Size = New System.Drawing.Size(236, 23)
        Me.chkrowflag_xl.TabIndex = 39
        Me.chkrowflag_xl.Text = "First Row has Column Names"
        Me.chkrowflag_xl.UseVisualStyleBackColor = False
        '
        '_cmbfile_1
        '
        Me._cmbfile_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmbfile_1.BackColor = System.Drawing.SystemColors.Window
        Me._cmbfile_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbfile_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbfile_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbfile_1.Location = New System.Drawing.Point(84, 28)
        Me._cmbfile_1.Name = "_cmbfile_1"
        Me._cmbfile_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbfile_1.Size = New System.Drawing.Size(528, 23)
        Me._cmbfile_1.TabIndex = 38
        '
        'cmbsheet
        '
        Me.cmbsheet.BackColor = System.Drawing.SystemColors.Window
        Me.cmbsheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbsheet.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbsheet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbsheet.Location = New System.Drawing.Point(84, 55)
        Me.cmbsheet.Name = "cmbsheet"
        Me.cmbsheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbsheet.Size = New System.Drawing.Size(280, 23)
        Me.cmbsheet.Sorted = True
        Me.cmbsheet.TabIndex = 40
        '
        'comact
        '
        Me.comact.BackColor = System.Drawing.SystemColors.Control
        Me.comact.Cursor = System.Windows.Forms.Cursors.Default
        Me.comact.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comact.Location = New System.Drawing.Point(382, 223)
        Me.comact.Name = "comact"
        Me.comact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comact.Size = New System.Drawing.Size(94, 22)
        Me.comact.TabIndex = 37
        Me.comact.Text = "Activate Excel"
        Me.comact.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(9, 102)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(141, 20)
        Me.Label22.TabIndex = 51
        Me.Label22.Text = "Worksheet Active Area"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(401, 102)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(71, 20)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "(row,col)"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(252, 102)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(20, 20)
        Me.Label19.TabIndex = 49
        Me.Label19.Text = "to"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(9, 55)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(76, 20)
        Me.Label16.TabIndex = 48
        Me.Label16.Text = "Worksheet"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(9, 28)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(66, 20)
        Me.Label20.TabIndex = 47
        Me.Label20.Text = "Excel File"
        '
        '_frm_3
        '
        Me._frm_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._frm_3.BackColor = System.Drawing.SystemColors.Control
        Me._frm_3.Controls.Add(Me.txtquery)
        Me._frm_3.Controls.Add(Me._cmbdbs_2)
        Me._frm_3.Controls.Add(Me.Label12)
        Me._frm_3.Controls.Add(Me.Label17)
        Me._frm_3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_3.ForeColor = System.Drawing.Color.Blue
        Me._frm_3.Location = New System.Drawing.Point(75, 86)
        Me._frm_3.Name = "_frm_3"
        Me._frm_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._frm_3.Size = New System.Drawing.Size(789, 260)
        Me._frm_3.TabIndex = 31
        Me._frm_3.TabStop = False
        Me._frm_3.Tag = "Q"
        Me._frm_3.Text = "Load data from Query"
        '
        'txtquery
        '
        Me.txtquery.AcceptsReturn = True
        Me.txtquery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtquery.BackColor = System.Drawing.SystemColors.Window
        Me.txtquery.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtquery.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtquery.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtquery.Location = New System.Drawing.Point(22, 51)
        Me.txtquery.MaxLength = 0
        Me.txtquery.Multiline = True
        Me.txtquery.Name = "txtquery"
        Me.txtquery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtquery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtquery.Size = New System.Drawing.Size(759, 144)
        Me.txtquery.TabIndex = 33
        '
        '_cmbdbs_2
        '
        Me._cmbdbs_2.BackColor = System.Drawing.SystemColors.Window
        Me._cmbdbs_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbdbs_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmbdbs_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbdbs_2.Location = New System.Drawing.Point(177, 205)
        Me._cmbdbs_2.Name = "_cmbdbs_2"
        Me._cmbdbs_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbdbs_2.Size = New System.Drawing.Size(224, 23)
        Me._cmbdbs_2.TabIndex = 32
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(19, 208)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(152, 15)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "Run query against database"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(19, 28)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(62, 15)
        Me.Label17.TabIndex = 34
        Me.Label17.Text = "Query text"
        '
        'framebut
        '
        Me.framebut.BackColor = System.Drawing.Color.Transparent
        Me.framebut.Controls.Add(Me._comload_0)
        Me.framebut.Controls.Add(Me._comload_1)
        Me.framebut.Controls.Add(Me.comexit)
        Me.framebut.Controls.Add(Me.comabort)
        Me.framebut.Controls.Add(Me.comscript)
        Me.framebut.Cursor = System.Windows.Forms.Cursors.Default
        Me.framebut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.framebut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framebut.Location = New System.Drawing.Point(0, 520)
        Me.framebut.Name = "framebut"
        Me.framebut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framebut.Size = New System.Drawing.Size(918, 39)
        Me.framebut.TabIndex = 52
        Me.framebut.Text = "FramePlus1"
        '
        'comexit
        '
        Me.comexit.BackColor = System.Drawing.SystemColors.Control
        Me.comexit.Cursor = System.Windows.Forms.Cursors.Default
        Me.comexit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comexit.Location = New System.Drawing.Point(649, 4)
        Me.comexit.Name = "comexit"
        Me.comexit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comexit.Size = New System.Drawing.Size(94, 29)
        Me.comexit.TabIndex = 4
        Me.comexit.Text = "Close"
        Me.comexit.UseVisualStyleBackColor = True
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comabort.Enabled = False
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(411, 4)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(94, 29)
        Me.comabort.TabIndex = 2
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        '
        'comscript
        '
        Me.comscript.BackColor = System.Drawing.SystemColors.Control
        Me.comscript.Cursor = System.Windows.Forms.Cursors.Default
        Me.comscript.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comscript.Location = New System.Drawing.Point(532, 4)
        Me.comscript.Name = "comscript"
        Me.comscript.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comscript.Size = New System.Drawing.Size(94, 29)
        Me.comscript.TabIndex = 3
        Me.comscript.Text = "Show Script"
        Me.comscript.UseVisualStyleBackColor = True
        Me.comscript.Visible = False
        '
        'chkcreate
        '
        Me.chkcreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkcreate.AutoSize = True
        Me.chkcreate.BackColor = System.Drawing.Color.Transparent
        Me.chkcreate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkcreate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkcreate.Location = New System.Drawing.Point(788, 40)
        Me.chkcreate.Name = "chkcreate"
        Me.chkcreate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkcreate.Size = New System.Drawing.Size(114, 19)
        Me.chkcreate.TabIndex = 6
        Me.chkcreate.Text = "Create new table"
        Me.chkcreate.UseVisualStyleBackColor = False
        '
        '_cmbtable_0
        '
        Me._cmbtable_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cmbtable_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbtable_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbtable_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbtable_0.Location = New System.Drawing.Point(176, 38)
        Me._cmbtable_0.Name = "_cmbtable_0"
        Me._cmbtable_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbtable_0.Size = New System.Drawing.Size(571, 23)
        Me._cmbtable_0.TabIndex = 4
        '
        '_cmbdbs_0
        '
        Me._cmbdbs_0.BackColor = System.Drawing.SystemColors.Window
        Me._cmbdbs_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmbdbs_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cmbdbs_0.Location = New System.Drawing.Point(176, 66)
        Me._cmbdbs_0.Name = "_cmbdbs_0"
        Me._cmbdbs_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmbdbs_0.Size = New System.Drawing.Size(224, 23)
        Me._cmbdbs_0.TabIndex = 9
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.statmsg.Location = New System.Drawing.Point(0, 559)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(918, 22)
        Me.statmsg.TabIndex = 6
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(901, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_comsel_0
        '
        Me._comsel_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._comsel_0.BackColor = System.Drawing.SystemColors.Control
        Me._comsel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comsel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comsel_0.Location = New System.Drawing.Point(753, 38)
        Me._comsel_0.Name = "_comsel_0"
        Me._comsel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comsel_0.Size = New System.Drawing.Size(29, 22)
        Me._comsel_0.TabIndex = 5
        Me._comsel_0.Text = "..."
        Me._comsel_0.UseVisualStyleBackColor = True
        '
        'lblmode
        '
        Me.lblmode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblmode.AutoSize = True
        Me.lblmode.BackColor = System.Drawing.Color.Transparent
        Me.lblmode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblmode.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmode.ForeColor = System.Drawing.Color.Blue
        Me.lblmode.Location = New System.Drawing.Point(803, 68)
        Me.lblmode.Name = "lblmode"
        Me.lblmode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblmode.Size = New System.Drawing.Size(83, 15)
        Me.lblmode.TabIndex = 7
        Me.lblmode.Text = "Update mode"
        '
        'lblwarning
        '
        Me.lblwarning.AutoSize = True
        Me.lblwarning.BackColor = System.Drawing.Color.Yellow
        Me.lblwarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblwarning.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblwarning.Location = New System.Drawing.Point(408, 70)
        Me.lblwarning.Name = "lblwarning"
        Me.lblwarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblwarning.Size = New System.Drawing.Size(52, 15)
        Me.lblwarning.TabIndex = 10
        Me.lblwarning.Text = "Warning"
        Me.lblwarning.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(100, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(69, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "in database"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(44, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(116, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Load data into table"
        '
        'MainMenu1
        '
        Me.MainMenu1.BackColor = System.Drawing.SystemColors.Control
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.menht})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(918, 24)
        Me.MainMenu1.TabIndex = 128
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menopen, Me.mensave, Me.menviewload, Me.x, Me.menbatch, Me.ToolStripSeparator1, Me.menclose})
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "&File"
        '
        'menopen
        '
        Me.menopen.Name = "menopen"
        Me.menopen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.menopen.Size = New System.Drawing.Size(208, 22)
        Me.menopen.Text = "Open Load Script"
        '
        'mensave
        '
        Me.mensave.Name = "mensave"
        Me.mensave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mensave.Size = New System.Drawing.Size(208, 22)
        Me.mensave.Text = "Save Load Script"
        '
        'menviewload
        '
        Me.menviewload.Name = "menviewload"
        Me.menviewload.Size = New System.Drawing.Size(208, 22)
        Me.menviewload.Text = "View Load Script"
        '
        'x
        '
        Me.x.Name = "x"
        Me.x.Size = New System.Drawing.Size(205, 6)
        '
        'menbatch
        '
        Me.menbatch.Name = "menbatch"
        Me.menbatch.Size = New System.Drawing.Size(208, 22)
        Me.menbatch.Text = "Create Batch Job"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(205, 6)
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(208, 22)
        Me.menclose.Text = "Close"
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
        Me.menhelp.Size = New System.Drawing.Size(118, 22)
        Me.menhelp.Text = "H&elp"
        '
        'dbaload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.comabort
        Me.ClientSize = New System.Drawing.Size(918, 581)
        Me.Controls.Add(Me.lblmode)
        Me.Controls.Add(Me.framebut)
        Me.Controls.Add(Me.chkcreate)
        Me.Controls.Add(Me._cmbtable_0)
        Me.Controls.Add(Me._cmbdbs_0)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me._comsel_0)
        Me.Controls.Add(Me.lblwarning)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(482, 376)
        Me.Name = "dbaload"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Data Loader"
        Me.ss.ResumeLayout(False)
        Me._ss_TabPage0.ResumeLayout(False)
        Me._frm_4.ResumeLayout(False)
        Me._frm_4.PerformLayout()
        Me.gpdelim.ResumeLayout(False)
        Me.gpdelim.PerformLayout()
        Me._frm_2.ResumeLayout(False)
        Me._frm_2.PerformLayout()
        Me._ss_TabPage1.ResumeLayout(False)
        Me._ss_TabPage1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.xgTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drtT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drtS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ss_TabPage2.ResumeLayout(False)
        Me.gpfunc.ResumeLayout(False)
        Me.gpfunc.PerformLayout()
        Me.FramePlus1.ResumeLayout(False)
        Me.FramePlus1.PerformLayout()
        Me.frmtab.ResumeLayout(False)
        Me.frmtab.PerformLayout()
        Me.FramePlus3.ResumeLayout(False)
        Me.FramePlus3.PerformLayout()
        Me.FramePlus2.ResumeLayout(False)
        Me.FramePlus2.PerformLayout()
        Me._ss_TabPage3.ResumeLayout(False)
        Me.FramePlus5.ResumeLayout(False)
        Me.FramePlus5.PerformLayout()
        Me.FramePlus6.ResumeLayout(False)
        Me.FramePlus6.PerformLayout()
        Me.framedup.ResumeLayout(False)
        Me.framedup.PerformLayout()
        Me.FramePlus7.ResumeLayout(False)
        Me.FramePlus7.PerformLayout()
        Me.frameother.ResumeLayout(False)
        Me.frameother.PerformLayout()
        Me.tpx.ResumeLayout(False)
        Me.gbxml.ResumeLayout(False)
        Me.gbxml.PerformLayout()
        Me.gbjson.ResumeLayout(False)
        Me.gbjson.PerformLayout()
        Me._frm_5.ResumeLayout(False)
        Me._frm_5.PerformLayout()
        Me._frm_3.ResumeLayout(False)
        Me._frm_3.PerformLayout()
        Me.framebut.ResumeLayout(False)
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
