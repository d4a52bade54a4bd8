Partial Friend Class admsing
    Inherits System.Windows.Forms.Form

    'REQUIRED BY THE WINDOWS FORM DESIGNER
    Private components As System.ComponentModel.Container
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents comdown As System.Windows.Forms.Button
    Public WithEvents comup As System.Windows.Forms.Button
    Public WithEvents comindrem As System.Windows.Forms.Button
    Public WithEvents comgdown As System.Windows.Forms.Button
    Public WithEvents comaddcol As System.Windows.Forms.Button
    Public WithEvents comgup As System.Windows.Forms.Button
    Public WithEvents statm As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statline As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents sctext As System.Windows.Forms.SplitContainer
    Public WithEvents tsed As System.Windows.Forms.ToolStrip
    Public WithEvents cmtb As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mencusttb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Public WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Public WithEvents cmed As System.Windows.Forms.ContextMenuStrip
    Public WithEvents xg0 As Xceed.Grid.GridControl
    Friend WithEvents conged As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mengcopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xg0_drt As Xceed.Grid.DataRow
    Public WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Public WithEvents xgindfk As Xceed.Grid.GridControl
    Public WithEvents DataRow2 As Xceed.Grid.DataRow
    Public WithEvents xgindfk_cmr As Xceed.Grid.ColumnManagerRow
    Public WithEvents xgindcol As Xceed.Grid.GridControl
    Public WithEvents DataRow1 As Xceed.Grid.DataRow
    Public WithEvents xgindcol_cmr As Xceed.Grid.ColumnManagerRow
    Public WithEvents xgcols As Xceed.Grid.GridControl
    Public WithEvents xgcols_drt As Xceed.Grid.DataRow
    Public WithEvents xgcols_cmr As Xceed.Grid.ColumnManagerRow
    Public WithEvents xg1 As Xceed.Grid.GridControl
    Public WithEvents xg1_drt As Xceed.Grid.DataRow
    Public WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Public WithEvents xg2 As Xceed.Grid.GridControl
    Public WithEvents xg2_drt As Xceed.Grid.DataRow
    Public WithEvents ColumnManagerRow3 As Xceed.Grid.ColumnManagerRow
    Public WithEvents mensaveparm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menopenparm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menclose As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(admsing))
        Dim Config1 As Syncfusion.Windows.Forms.Edit.Implementation.Config.Config = New Syncfusion.Windows.Forms.Edit.Implementation.Config.Config()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comprev = New System.Windows.Forms.Button()
        Me.comrun = New System.Windows.Forms.Button()
        Me.comref = New System.Windows.Forms.Button()
        Me.comcolref = New System.Windows.Forms.Button()
        Me.comdown = New System.Windows.Forms.Button()
        Me.comup = New System.Windows.Forms.Button()
        Me.comindrem = New System.Windows.Forms.Button()
        Me.comindadd = New System.Windows.Forms.Button()
        Me.chkdrop = New System.Windows.Forms.CheckBox()
        Me.frame1 = New System.Windows.Forms.Panel()
        Me.comgdown = New System.Windows.Forms.Button()
        Me.comaddcol = New System.Windows.Forms.Button()
        Me.comdelcol = New System.Windows.Forms.Button()
        Me.comabort = New System.Windows.Forms.Button()
        Me.comgup = New System.Windows.Forms.Button()
        Me.comexit = New System.Windows.Forms.Button()
        Me.txtdesc = New System.Windows.Forms.TextBox()
        Me.com = New System.Windows.Forms.Button()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.statm = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statline = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ss = New System.Windows.Forms.TabControl()
        Me._ss_TabPage0 = New System.Windows.Forms.TabPage()
        Me.picttext = New System.Windows.Forms.Panel()
        Me.sctext = New System.Windows.Forms.SplitContainer()
        Me.lblvcols = New System.Windows.Forms.Label()
        Me.tsed = New System.Windows.Forms.ToolStrip()
        Me.cmtb = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mencusttb = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ec = New Syncfusion.Windows.Forms.Edit.EditControl()
        Me.cmed = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblvt = New System.Windows.Forms.Label()
        Me._pictsg_0 = New System.Windows.Forms.Panel()
        Me.xg0 = New Xceed.Grid.GridControl()
        Me.conged = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mengcopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.xg0_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me._lblsg_0 = New System.Windows.Forms.Label()
        Me._pict_0 = New System.Windows.Forms.Panel()
        Me.pictind = New System.Windows.Forms.Panel()
        Me.xgindfk = New Xceed.Grid.GridControl()
        Me.DataRow2 = New Xceed.Grid.DataRow()
        Me.xgindfk_cmr = New Xceed.Grid.ColumnManagerRow()
        Me.xgindcol = New Xceed.Grid.GridControl()
        Me.DataRow1 = New Xceed.Grid.DataRow()
        Me.xgindcol_cmr = New Xceed.Grid.ColumnManagerRow()
        Me.xgcols = New Xceed.Grid.GridControl()
        Me.xgcols_drt = New Xceed.Grid.DataRow()
        Me.xgcols_cmr = New Xceed.Grid.ColumnManagerRow()
        Me.lblindfk = New System.Windows.Forms.Label()
        Me.lblindcol = New System.Windows.Forms.Label()
        Me.lblind = New System.Windows.Forms.Label()
        Me.compk = New System.Windows.Forms.Button()
        Me._comsel_0 = New System.Windows.Forms.Button()
        Me._ss_TabPage1 = New System.Windows.Forms.TabPage()
        Me._pict_1 = New System.Windows.Forms.Panel()
        Me._pictsg_1 = New System.Windows.Forms.Panel()
        Me.xg1 = New Xceed.Grid.GridControl()
        Me.xg1_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow2 = New Xceed.Grid.ColumnManagerRow()
        Me._lblsg_1 = New System.Windows.Forms.Label()
        Me._ss_TabPage2 = New System.Windows.Forms.TabPage()
        Me._pictsg_2 = New System.Windows.Forms.Panel()
        Me.xg2 = New Xceed.Grid.GridControl()
        Me.xg2_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow3 = New Xceed.Grid.ColumnManagerRow()
        Me._lblsg_2 = New System.Windows.Forms.Label()
        Me._pict_2 = New System.Windows.Forms.Panel()
        Me.lblselt = New System.Windows.Forms.Label()
        Me.lbltitle = New System.Windows.Forms.Label()
        Me._menbrak_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menbrak_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mencase_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mencase_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mencase_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mencomm_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mencomm_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menedfind_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menedfind_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._menedfind_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mentrans_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mentrans_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._mentrans_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensaveparm = New System.Windows.Forms.ToolStripMenuItem()
        Me.menopenparm = New System.Windows.Forms.ToolStripMenuItem()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mentb = New System.Windows.Forms.ToolStripMenuItem()
        Me.menalt = New System.Windows.Forms.ToolStripMenuItem()
        Me.menundoE = New System.Windows.Forms.ToolStripMenuItem()
        Me.menredoE = New System.Windows.Forms.ToolStripMenuItem()
        Me.mens = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprev = New System.Windows.Forms.ToolStripMenuItem()
        Me.menrun = New System.Windows.Forms.ToolStripMenuItem()
        Me.menedit = New System.Windows.Forms.ToolStripMenuItem()
        Me.menopen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensave = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.menline = New System.Windows.Forms.ToolStripMenuItem()
        Me.x1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menundo = New System.Windows.Forms.ToolStripMenuItem()
        Me.menredo = New System.Windows.Forms.ToolStripMenuItem()
        Me.x2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mencut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.hh = New System.Windows.Forms.ToolStripSeparator()
        Me.meneditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.menclear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensel = New System.Windows.Forms.ToolStripMenuItem()
        Me.j = New System.Windows.Forms.ToolStripSeparator()
        Me.mengoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menformat = New System.Windows.Forms.ToolStripMenuItem()
        Me.menunformat = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.sep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mencommb = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuncommb = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.menbook = New System.Windows.Forms.ToolStripMenuItem()
        Me.menbookn = New System.Windows.Forms.ToolStripMenuItem()
        Me.menbookp = New System.Windows.Forms.ToolStripMenuItem()
        Me.xx = New System.Windows.Forms.ToolStripSeparator()
        Me.mencaset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ment = New System.Windows.Forms.ToolStripMenuItem()
        Me.menh = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.frame1.SuspendLayout()
        Me.statmsg.SuspendLayout()
        Me.ss.SuspendLayout()
        Me._ss_TabPage0.SuspendLayout()
        Me.picttext.SuspendLayout()
        CType(Me.sctext, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sctext.Panel1.SuspendLayout()
        Me.sctext.Panel2.SuspendLayout()
        Me.sctext.SuspendLayout()
        Me.tsed.SuspendLayout()
        Me.cmtb.SuspendLayout()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pictsg_0.SuspendLayout()
        CType(Me.xg0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.conged.SuspendLayout()
        CType(Me.xg0_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pict_0.SuspendLayout()
        Me.pictind.SuspendLayout()
        CType(Me.xgindfk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgindfk_cmr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgindcol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgindcol_cmr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols_cmr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ss_TabPage1.SuspendLayout()
        Me._pictsg_1.SuspendLayout()
        CType(Me.xg1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xg1_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ss_TabPage2.SuspendLayout()
        Me._pictsg_2.SuspendLayout()
        CType(Me.xg2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xg2_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'comprev
        '
        Me.comprev.BackColor = System.Drawing.SystemColors.Control
        Me.comprev.Cursor = System.Windows.Forms.Cursors.Default
        Me.comprev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comprev.Location = New System.Drawing.Point(102, 3)
        Me.comprev.Name = "comprev"
        Me.comprev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comprev.Size = New System.Drawing.Size(94, 29)
        Me.comprev.TabIndex = 47
        Me.comprev.TabStop = False
        Me.comprev.Text = "Preview SQL"
        Me.ToolTip1.SetToolTip(Me.comprev, "View your changes before running them")
        Me.comprev.UseVisualStyleBackColor = True
        '
        'comrun
        '
        Me.comrun.BackColor = System.Drawing.SystemColors.Control
        Me.comrun.Cursor = System.Windows.Forms.Cursors.Default
        Me.comrun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comrun.Location = New System.Drawing.Point(0, 3)
        Me.comrun.Name = "comrun"
        Me.comrun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comrun.Size = New System.Drawing.Size(76, 29)
        Me.comrun.TabIndex = 45
        Me.comrun.TabStop = False
        Me.comrun.Text = "Run "
        Me.ToolTip1.SetToolTip(Me.comrun, "Apply changes to the database")
        Me.comrun.UseVisualStyleBackColor = True
        '
        'comref
        '
        Me.comref.BackColor = System.Drawing.SystemColors.Control
        Me.comref.Cursor = System.Windows.Forms.Cursors.Default
        Me.comref.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comref.Location = New System.Drawing.Point(220, 3)
        Me.comref.Name = "comref"
        Me.comref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comref.Size = New System.Drawing.Size(76, 29)
        Me.comref.TabIndex = 48
        Me.comref.TabStop = False
        Me.comref.Text = "Refresh"
        Me.ToolTip1.SetToolTip(Me.comref, "Reload object from database")
        Me.comref.UseVisualStyleBackColor = True
        '
        'comcolref
        '
        Me.comcolref.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.comcolref.BackColor = System.Drawing.SystemColors.Control
        Me.comcolref.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcolref.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcolref.Location = New System.Drawing.Point(3, 250)
        Me.comcolref.Name = "comcolref"
        Me.comcolref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcolref.Size = New System.Drawing.Size(129, 29)
        Me.comcolref.TabIndex = 33
        Me.comcolref.Text = "Load from View Text"
        Me.ToolTip1.SetToolTip(Me.comcolref, "Populate View Columns from the SQL text. You should redo this if you change your View Text")
        Me.comcolref.UseVisualStyleBackColor = True
        '
        'comdown
        '
        Me.comdown.BackColor = System.Drawing.SystemColors.Control
        Me.comdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdown.Location = New System.Drawing.Point(224, 126)
        Me.comdown.Name = "comdown"
        Me.comdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comdown.Size = New System.Drawing.Size(29, 29)
        Me.comdown.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.comdown, "Move down")
        Me.comdown.UseVisualStyleBackColor = True
        '
        'comup
        '
        Me.comup.BackColor = System.Drawing.SystemColors.Control
        Me.comup.Cursor = System.Windows.Forms.Cursors.Default
        Me.comup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comup.Location = New System.Drawing.Point(224, 98)
        Me.comup.Name = "comup"
        Me.comup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comup.Size = New System.Drawing.Size(29, 29)
        Me.comup.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.comup, "Move up")
        Me.comup.UseVisualStyleBackColor = True
        '
        'comindrem
        '
        Me.comindrem.BackColor = System.Drawing.SystemColors.Control
        Me.comindrem.Cursor = System.Windows.Forms.Cursors.Default
        Me.comindrem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comindrem.Location = New System.Drawing.Point(224, 46)
        Me.comindrem.Name = "comindrem"
        Me.comindrem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comindrem.Size = New System.Drawing.Size(29, 29)
        Me.comindrem.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.comindrem, "Remove column from index")
        Me.comindrem.UseVisualStyleBackColor = True
        '
        'comindadd
        '
        Me.comindadd.BackColor = System.Drawing.SystemColors.Control
        Me.comindadd.Cursor = System.Windows.Forms.Cursors.Default
        Me.comindadd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comindadd.Location = New System.Drawing.Point(224, 16)
        Me.comindadd.Name = "comindadd"
        Me.comindadd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comindadd.Size = New System.Drawing.Size(29, 29)
        Me.comindadd.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.comindadd, "Add column to index")
        Me.comindadd.UseVisualStyleBackColor = True
        '
        'chkdrop
        '
        Me.chkdrop.BackColor = System.Drawing.SystemColors.Control
        Me.chkdrop.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdrop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdrop.Location = New System.Drawing.Point(477, 39)
        Me.chkdrop.Name = "chkdrop"
        Me.chkdrop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdrop.Size = New System.Drawing.Size(122, 20)
        Me.chkdrop.TabIndex = 51
        Me.chkdrop.Text = "Replace if exists"
        Me.chkdrop.UseVisualStyleBackColor = True
        '
        'frame1
        '
        Me.frame1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.frame1.BackColor = System.Drawing.SystemColors.Control
        Me.frame1.Controls.Add(Me.comgdown)
        Me.frame1.Controls.Add(Me.comaddcol)
        Me.frame1.Controls.Add(Me.comdelcol)
        Me.frame1.Controls.Add(Me.comabort)
        Me.frame1.Controls.Add(Me.comref)
        Me.frame1.Controls.Add(Me.comgup)
        Me.frame1.Controls.Add(Me.comprev)
        Me.frame1.Controls.Add(Me.comexit)
        Me.frame1.Controls.Add(Me.comrun)
        Me.frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frame1.Location = New System.Drawing.Point(9, 577)
        Me.frame1.Name = "frame1"
        Me.frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame1.Size = New System.Drawing.Size(836, 39)
        Me.frame1.TabIndex = 43
        '
        'comgdown
        '
        Me.comgdown.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.comgdown.BackColor = System.Drawing.SystemColors.Control
        Me.comgdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.comgdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comgdown.Location = New System.Drawing.Point(660, 3)
        Me.comgdown.Name = "comgdown"
        Me.comgdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comgdown.Size = New System.Drawing.Size(75, 29)
        Me.comgdown.TabIndex = 52
        Me.comgdown.Text = "Down"
        Me.comgdown.UseVisualStyleBackColor = True
        Me.comgdown.Visible = False
        '
        'comaddcol
        '
        Me.comaddcol.BackColor = System.Drawing.SystemColors.Control
        Me.comaddcol.Cursor = System.Windows.Forms.Cursors.Default
        Me.comaddcol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comaddcol.Location = New System.Drawing.Point(423, 3)
        Me.comaddcol.Name = "comaddcol"
        Me.comaddcol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comaddcol.Size = New System.Drawing.Size(73, 29)
        Me.comaddcol.TabIndex = 50
        Me.comaddcol.Text = "Add Row"
        Me.comaddcol.UseVisualStyleBackColor = True
        Me.comaddcol.Visible = False
        '
        'comdelcol
        '
        Me.comdelcol.BackColor = System.Drawing.SystemColors.Control
        Me.comdelcol.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdelcol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdelcol.Location = New System.Drawing.Point(501, 3)
        Me.comdelcol.Name = "comdelcol"
        Me.comdelcol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comdelcol.Size = New System.Drawing.Size(72, 29)
        Me.comdelcol.TabIndex = 44
        Me.comdelcol.Text = "Del Row"
        Me.comdelcol.UseVisualStyleBackColor = True
        Me.comdelcol.Visible = False
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comabort.Enabled = False
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(325, 3)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(76, 29)
        Me.comabort.TabIndex = 49
        Me.comabort.TabStop = False
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = True
        '
        'comgup
        '
        Me.comgup.BackColor = System.Drawing.SystemColors.Control
        Me.comgup.Cursor = System.Windows.Forms.Cursors.Default
        Me.comgup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comgup.Location = New System.Drawing.Point(579, 3)
        Me.comgup.Name = "comgup"
        Me.comgup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comgup.Size = New System.Drawing.Size(75, 29)
        Me.comgup.TabIndex = 51
        Me.comgup.Text = "Up"
        Me.comgup.UseVisualStyleBackColor = True
        Me.comgup.Visible = False
        '
        'comexit
        '
        Me.comexit.BackColor = System.Drawing.SystemColors.Control
        Me.comexit.Cursor = System.Windows.Forms.Cursors.Default
        Me.comexit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comexit.Location = New System.Drawing.Point(741, 3)
        Me.comexit.Name = "comexit"
        Me.comexit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comexit.Size = New System.Drawing.Size(76, 29)
        Me.comexit.TabIndex = 46
        Me.comexit.TabStop = False
        Me.comexit.Text = "Close"
        Me.comexit.UseVisualStyleBackColor = True
        '
        'txtdesc
        '
        Me.txtdesc.AcceptsReturn = True
        Me.txtdesc.BackColor = System.Drawing.SystemColors.Control
        Me.txtdesc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdesc.Location = New System.Drawing.Point(9, 60)
        Me.txtdesc.MaxLength = 0
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.ReadOnly = True
        Me.txtdesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdesc.Size = New System.Drawing.Size(692, 16)
        Me.txtdesc.TabIndex = 41
        Me.txtdesc.TabStop = False
        Me.txtdesc.Text = "txtdesc"
        '
        'com
        '
        Me.com.BackColor = System.Drawing.SystemColors.Control
        Me.com.Cursor = System.Windows.Forms.Cursors.Default
        Me.com.ForeColor = System.Drawing.SystemColors.ControlText
        Me.com.Location = New System.Drawing.Point(607, 35)
        Me.com.Name = "com"
        Me.com.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.com.Size = New System.Drawing.Size(38, 23)
        Me.com.TabIndex = 13
        Me.com.TabStop = False
        Me.com.Text = "..."
        Me.com.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.com.UseVisualStyleBackColor = True
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statm, Me.statline})
        Me.statmsg.Location = New System.Drawing.Point(0, 623)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(951, 22)
        Me.statmsg.TabIndex = 0
        '
        'statm
        '
        Me.statm.BackColor = System.Drawing.SystemColors.Control
        Me.statm.Name = "statm"
        Me.statm.Size = New System.Drawing.Size(934, 17)
        Me.statm.Spring = True
        Me.statm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statline
        '
        Me.statline.BackColor = System.Drawing.SystemColors.Control
        Me.statline.Name = "statline"
        Me.statline.Size = New System.Drawing.Size(0, 17)
        '
        'ss
        '
        Me.ss.Controls.Add(Me._ss_TabPage0)
        Me.ss.Controls.Add(Me._ss_TabPage1)
        Me.ss.Controls.Add(Me._ss_TabPage2)
        Me.ss.ItemSize = New System.Drawing.Size(42, 18)
        Me.ss.Location = New System.Drawing.Point(9, 82)
        Me.ss.Name = "ss"
        Me.ss.Padding = New System.Drawing.Point(10, 3)
        Me.ss.SelectedIndex = 0
        Me.ss.Size = New System.Drawing.Size(856, 481)
        Me.ss.TabIndex = 1
        '
        '_ss_TabPage0
        '
        Me._ss_TabPage0.Controls.Add(Me.picttext)
        Me._ss_TabPage0.Controls.Add(Me._pictsg_0)
        Me._ss_TabPage0.Controls.Add(Me._pict_0)
        Me._ss_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._ss_TabPage0.Name = "_ss_TabPage0"
        Me._ss_TabPage0.Size = New System.Drawing.Size(848, 455)
        Me._ss_TabPage0.TabIndex = 0
        Me._ss_TabPage0.Text = "Tab 0"
        '
        'picttext
        '
        Me.picttext.BackColor = System.Drawing.SystemColors.Control
        Me.picttext.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picttext.Controls.Add(Me.sctext)
        Me.picttext.Cursor = System.Windows.Forms.Cursors.Default
        Me.picttext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picttext.Location = New System.Drawing.Point(9, 157)
        Me.picttext.Name = "picttext"
        Me.picttext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picttext.Size = New System.Drawing.Size(728, 290)
        Me.picttext.TabIndex = 32
        Me.picttext.TabStop = True
        '
        'sctext
        '
        Me.sctext.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.sctext.BackColor = System.Drawing.SystemColors.ControlDark
        Me.sctext.Location = New System.Drawing.Point(3, 3)
        Me.sctext.Name = "sctext"
        '
        'sctext.Panel1
        '
        Me.sctext.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.sctext.Panel1.Controls.Add(Me.lblvcols)
        Me.sctext.Panel1.Controls.Add(Me.comcolref)
        '
        'sctext.Panel2
        '
        Me.sctext.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.sctext.Panel2.Controls.Add(Me.tsed)
        Me.sctext.Panel2.Controls.Add(Me.ec)
        Me.sctext.Panel2.Controls.Add(Me.lblvt)
        Me.sctext.Size = New System.Drawing.Size(717, 279)
        Me.sctext.SplitterDistance = 239
        Me.sctext.SplitterWidth = 5
        Me.sctext.TabIndex = 44
        '
        'lblvcols
        '
        Me.lblvcols.AutoSize = True
        Me.lblvcols.BackColor = System.Drawing.SystemColors.Control
        Me.lblvcols.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblvcols.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblvcols.Location = New System.Drawing.Point(3, 0)
        Me.lblvcols.Name = "lblvcols"
        Me.lblvcols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblvcols.Size = New System.Drawing.Size(83, 15)
        Me.lblvcols.TabIndex = 35
        Me.lblvcols.Text = "View Columns"
        '
        'tsed
        '
        Me.tsed.ContextMenuStrip = Me.cmtb
        Me.tsed.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2})
        Me.tsed.Location = New System.Drawing.Point(0, 0)
        Me.tsed.Name = "tsed"
        Me.tsed.Size = New System.Drawing.Size(473, 25)
        Me.tsed.TabIndex = 44
        Me.tsed.Text = "ToolStrip1"
        '
        'cmtb
        '
        Me.cmtb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mencusttb})
        Me.cmtb.Name = "cmtb"
        Me.cmtb.Size = New System.Drawing.Size(131, 26)
        '
        'mencusttb
        '
        Me.mencusttb.Name = "mencusttb"
        Me.mencusttb.Size = New System.Drawing.Size(130, 22)
        Me.mencusttb.Text = "Customize"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        '
        'ec
        '
        Me.ec.AllowZoom = False
        Me.ec.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ec.ChangedLinesMarkingLineColor = System.Drawing.Color.FromArgb(255, 238, 98)
        Me.ec.CodeSnipptSize = New System.Drawing.Size(100, 100)
        Me.ec.Configurator = Config1
        Me.ec.ContextChoiceBackColor = System.Drawing.Color.FromArgb(255, 255, 255)
        Me.ec.ContextChoiceBorderColor = System.Drawing.Color.FromArgb(233, 166, 50)
        Me.ec.ContextChoiceForeColor = System.Drawing.SystemColors.InfoText
        Me.ec.ContextMenuStrip = Me.cmed
        Me.ec.ContextPromptBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(255, 255, 255))
        Me.ec.ContextTooltipBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(231, 232, 236))
        Me.ec.IndicatorMarginBackColor = System.Drawing.Color.Empty
        Me.ec.LineNumbersColor = System.Drawing.Color.FromArgb(0, 128, 128)
        Me.ec.LineNumbersFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ec.Location = New System.Drawing.Point(7, 48)
        Me.ec.Name = "ec"
        Me.ec.RenderRightToLeft = False
        Me.ec.ScrollPosition = New System.Drawing.Point(0, 0)
        Me.ec.SelectionTextColor = System.Drawing.Color.FromArgb(173, 214, 255)
        Me.ec.ShowEndOfLine = False
        Me.ec.Size = New System.Drawing.Size(456, 202)
        Me.ec.StatusBarSettings.CoordsPanel.Width = 163
        Me.ec.StatusBarSettings.EncodingPanel.Width = 103
        Me.ec.StatusBarSettings.FileNamePanel.Width = 116
        Me.ec.StatusBarSettings.InsertPanel.Width = 38
        Me.ec.StatusBarSettings.Offcie2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.ec.StatusBarSettings.Offcie2010ColorScheme = Syncfusion.Windows.Forms.Office2010Theme.Blue
        Me.ec.StatusBarSettings.StatusPanel.Width = 81
        Me.ec.StatusBarSettings.TextPanel.AutoSize = True
        Me.ec.StatusBarSettings.TextPanel.Width = 6
        Me.ec.StatusBarSettings.VisualStyle = Syncfusion.Windows.Forms.Tools.Controls.StatusBar.VisualStyle.Default
        Me.ec.TabIndex = 43
        Me.ec.Text = ""
        Me.ec.UseXPStyleBorder = True
        Me.ec.VisualColumn = 1
        Me.ec.VScrollMode = Syncfusion.Windows.Forms.Edit.ScrollMode.Immediate
        Me.ec.ZoomFactor = 1.0!
        '
        'cmed
        '
        Me.cmed.Name = "cmed"
        Me.cmed.Size = New System.Drawing.Size(61, 4)
        '
        'lblvt
        '
        Me.lblvt.BackColor = System.Drawing.SystemColors.Control
        Me.lblvt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblvt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblvt.Location = New System.Drawing.Point(3, 25)
        Me.lblvt.Name = "lblvt"
        Me.lblvt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblvt.Size = New System.Drawing.Size(197, 20)
        Me.lblvt.TabIndex = 34
        Me.lblvt.Text = "Text"
        '
        '_pictsg_0
        '
        Me._pictsg_0.BackColor = System.Drawing.SystemColors.Control
        Me._pictsg_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pictsg_0.Controls.Add(Me.xg0)
        Me._pictsg_0.Controls.Add(Me._lblsg_0)
        Me._pictsg_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._pictsg_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pictsg_0.Location = New System.Drawing.Point(37, 93)
        Me._pictsg_0.Name = "_pictsg_0"
        Me._pictsg_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pictsg_0.Size = New System.Drawing.Size(738, 157)
        Me._pictsg_0.TabIndex = 26
        Me._pictsg_0.TabStop = True
        '
        'xg0
        '
        Me.xg0.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.xg0.ContextMenuStrip = Me.conged
        Me.xg0.DataRowTemplate = Me.xg0_drt
        Me.xg0.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xg0.Location = New System.Drawing.Point(12, 20)
        Me.xg0.Name = "xg0"
        Me.xg0.Size = New System.Drawing.Size(717, 127)
        Me.xg0.TabIndex = 29
        '
        'conged
        '
        Me.conged.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mengcopy})
        Me.conged.Name = "conged"
        Me.conged.Size = New System.Drawing.Size(103, 26)
        '
        'mengcopy
        '
        Me.mengcopy.Name = "mengcopy"
        Me.mengcopy.Size = New System.Drawing.Size(102, 22)
        Me.mengcopy.Text = "Copy"
        '
        '_lblsg_0
        '
        Me._lblsg_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblsg_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._lblsg_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblsg_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblsg_0.Location = New System.Drawing.Point(9, 0)
        Me._lblsg_0.Name = "_lblsg_0"
        Me._lblsg_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblsg_0.Size = New System.Drawing.Size(701, 19)
        Me._lblsg_0.TabIndex = 28
        Me._lblsg_0.Text = "Label1"
        '
        '_pict_0
        '
        Me._pict_0.BackColor = System.Drawing.SystemColors.Control
        Me._pict_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pict_0.Controls.Add(Me.pictind)
        Me._pict_0.Controls.Add(Me.compk)
        Me._pict_0.Controls.Add(Me._comsel_0)
        Me._pict_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._pict_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pict_0.Location = New System.Drawing.Point(73, 16)
        Me._pict_0.Name = "_pict_0"
        Me._pict_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pict_0.Size = New System.Drawing.Size(745, 241)
        Me._pict_0.TabIndex = 7
        Me._pict_0.TabStop = True
        '
        'pictind
        '
        Me.pictind.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pictind.BackColor = System.Drawing.SystemColors.Control
        Me.pictind.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictind.Controls.Add(Me.comdown)
        Me.pictind.Controls.Add(Me.comup)
        Me.pictind.Controls.Add(Me.xgindfk)
        Me.pictind.Controls.Add(Me.xgindcol)
        Me.pictind.Controls.Add(Me.xgcols)
        Me.pictind.Controls.Add(Me.comindrem)
        Me.pictind.Controls.Add(Me.comindadd)
        Me.pictind.Controls.Add(Me.lblindfk)
        Me.pictind.Controls.Add(Me.lblindcol)
        Me.pictind.Controls.Add(Me.lblind)
        Me.pictind.Cursor = System.Windows.Forms.Cursors.Default
        Me.pictind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pictind.Location = New System.Drawing.Point(9, 35)
        Me.pictind.Name = "pictind"
        Me.pictind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pictind.Size = New System.Drawing.Size(724, 171)
        Me.pictind.TabIndex = 17
        Me.pictind.TabStop = True
        '
        'xgindfk
        '
        Me.xgindfk.DataRowTemplate = Me.DataRow2
        Me.xgindfk.FixedHeaderRows.Add(Me.xgindfk_cmr)
        Me.xgindfk.Location = New System.Drawing.Point(488, 21)
        Me.xgindfk.Name = "xgindfk"
        Me.xgindfk.Size = New System.Drawing.Size(227, 141)
        Me.xgindfk.TabIndex = 28
        '
        'xgindcol
        '
        Me.xgindcol.DataRowTemplate = Me.DataRow1
        Me.xgindcol.FixedHeaderRows.Add(Me.xgindcol_cmr)
        Me.xgindcol.Location = New System.Drawing.Point(260, 18)
        Me.xgindcol.Name = "xgindcol"
        Me.xgindcol.Size = New System.Drawing.Size(220, 145)
        Me.xgindcol.TabIndex = 27
        '
        'xgcols
        '
        Me.xgcols.DataRowTemplate = Me.xgcols_drt
        Me.xgcols.FixedHeaderRows.Add(Me.xgcols_cmr)
        Me.xgcols.Location = New System.Drawing.Point(10, 23)
        Me.xgcols.Name = "xgcols"
        Me.xgcols.Size = New System.Drawing.Size(206, 141)
        Me.xgcols.TabIndex = 26
        '
        'lblindfk
        '
        Me.lblindfk.BackColor = System.Drawing.SystemColors.Control
        Me.lblindfk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblindfk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblindfk.Location = New System.Drawing.Point(513, 0)
        Me.lblindfk.Name = "lblindfk"
        Me.lblindfk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblindfk.Size = New System.Drawing.Size(206, 20)
        Me.lblindfk.TabIndex = 25
        Me.lblindfk.Text = "Primary Key of Referenced Table"
        '
        'lblindcol
        '
        Me.lblindcol.BackColor = System.Drawing.SystemColors.Control
        Me.lblindcol.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblindcol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblindcol.Location = New System.Drawing.Point(261, 0)
        Me.lblindcol.Name = "lblindcol"
        Me.lblindcol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblindcol.Size = New System.Drawing.Size(244, 20)
        Me.lblindcol.TabIndex = 24
        Me.lblindcol.Text = "Columns in Key"
        '
        'lblind
        '
        Me.lblind.BackColor = System.Drawing.SystemColors.Control
        Me.lblind.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblind.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblind.Location = New System.Drawing.Point(9, 0)
        Me.lblind.Name = "lblind"
        Me.lblind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblind.Size = New System.Drawing.Size(206, 20)
        Me.lblind.TabIndex = 23
        Me.lblind.Text = "Available Columns"
        '
        'compk
        '
        Me.compk.BackColor = System.Drawing.SystemColors.Control
        Me.compk.Cursor = System.Windows.Forms.Cursors.Default
        Me.compk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.compk.Location = New System.Drawing.Point(642, 3)
        Me.compk.Name = "compk"
        Me.compk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.compk.Size = New System.Drawing.Size(85, 24)
        Me.compk.TabIndex = 40
        Me.compk.Text = "Specify Key"
        Me.compk.UseVisualStyleBackColor = True
        Me.compk.Visible = False
        '
        '_comsel_0
        '
        Me._comsel_0.BackColor = System.Drawing.SystemColors.Control
        Me._comsel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comsel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comsel_0.Location = New System.Drawing.Point(600, 3)
        Me._comsel_0.Name = "_comsel_0"
        Me._comsel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comsel_0.Size = New System.Drawing.Size(38, 24)
        Me._comsel_0.TabIndex = 15
        Me._comsel_0.TabStop = False
        Me._comsel_0.Text = "..."
        Me._comsel_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._comsel_0.UseVisualStyleBackColor = True
        Me._comsel_0.Visible = False
        '
        '_ss_TabPage1
        '
        Me._ss_TabPage1.Controls.Add(Me._pict_1)
        Me._ss_TabPage1.Controls.Add(Me._pictsg_1)
        Me._ss_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._ss_TabPage1.Name = "_ss_TabPage1"
        Me._ss_TabPage1.Size = New System.Drawing.Size(848, 455)
        Me._ss_TabPage1.TabIndex = 1
        Me._ss_TabPage1.Text = "Tab 1"
        '
        '_pict_1
        '
        Me._pict_1.BackColor = System.Drawing.SystemColors.Control
        Me._pict_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pict_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._pict_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pict_1.Location = New System.Drawing.Point(9, 3)
        Me._pict_1.Name = "_pict_1"
        Me._pict_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pict_1.Size = New System.Drawing.Size(819, 242)
        Me._pict_1.TabIndex = 2
        Me._pict_1.TabStop = True
        Me._pict_1.Visible = False
        '
        '_pictsg_1
        '
        Me._pictsg_1.BackColor = System.Drawing.SystemColors.Control
        Me._pictsg_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pictsg_1.Controls.Add(Me.xg1)
        Me._pictsg_1.Controls.Add(Me._lblsg_1)
        Me._pictsg_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._pictsg_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pictsg_1.Location = New System.Drawing.Point(9, 253)
        Me._pictsg_1.Name = "_pictsg_1"
        Me._pictsg_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pictsg_1.Size = New System.Drawing.Size(738, 172)
        Me._pictsg_1.TabIndex = 29
        Me._pictsg_1.TabStop = True
        '
        'xg1
        '
        Me.xg1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.xg1.ContextMenuStrip = Me.conged
        Me.xg1.DataRowTemplate = Me.xg1_drt
        Me.xg1.FixedHeaderRows.Add(Me.ColumnManagerRow2)
        Me.xg1.Location = New System.Drawing.Point(8, 21)
        Me.xg1.Name = "xg1"
        Me.xg1.Size = New System.Drawing.Size(722, 144)
        Me.xg1.TabIndex = 32
        '
        '_lblsg_1
        '
        Me._lblsg_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblsg_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblsg_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblsg_1.Location = New System.Drawing.Point(9, 0)
        Me._lblsg_1.Name = "_lblsg_1"
        Me._lblsg_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblsg_1.Size = New System.Drawing.Size(701, 20)
        Me._lblsg_1.TabIndex = 31
        Me._lblsg_1.Text = "Label1"
        '
        '_ss_TabPage2
        '
        Me._ss_TabPage2.Controls.Add(Me._pictsg_2)
        Me._ss_TabPage2.Controls.Add(Me._pict_2)
        Me._ss_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._ss_TabPage2.Name = "_ss_TabPage2"
        Me._ss_TabPage2.Size = New System.Drawing.Size(848, 455)
        Me._ss_TabPage2.TabIndex = 2
        Me._ss_TabPage2.Text = "Tab2"
        '
        '_pictsg_2
        '
        Me._pictsg_2.BackColor = System.Drawing.SystemColors.Control
        Me._pictsg_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pictsg_2.Controls.Add(Me.xg2)
        Me._pictsg_2.Controls.Add(Me._lblsg_2)
        Me._pictsg_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._pictsg_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pictsg_2.Location = New System.Drawing.Point(9, 194)
        Me._pictsg_2.Name = "_pictsg_2"
        Me._pictsg_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pictsg_2.Size = New System.Drawing.Size(738, 250)
        Me._pictsg_2.TabIndex = 36
        Me._pictsg_2.TabStop = True
        '
        'xg2
        '
        Me.xg2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.xg2.ContextMenuStrip = Me.conged
        Me.xg2.DataRowTemplate = Me.xg2_drt
        Me.xg2.FixedHeaderRows.Add(Me.ColumnManagerRow3)
        Me.xg2.Location = New System.Drawing.Point(3, 23)
        Me.xg2.Name = "xg2"
        Me.xg2.Size = New System.Drawing.Size(717, 203)
        Me.xg2.TabIndex = 39
        '
        '_lblsg_2
        '
        Me._lblsg_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblsg_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblsg_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblsg_2.Location = New System.Drawing.Point(0, 0)
        Me._lblsg_2.Name = "_lblsg_2"
        Me._lblsg_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblsg_2.Size = New System.Drawing.Size(701, 20)
        Me._lblsg_2.TabIndex = 38
        Me._lblsg_2.Text = "Label1"
        '
        '_pict_2
        '
        Me._pict_2.BackColor = System.Drawing.SystemColors.Control
        Me._pict_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pict_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._pict_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pict_2.Location = New System.Drawing.Point(9, 3)
        Me._pict_2.Name = "_pict_2"
        Me._pict_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pict_2.Size = New System.Drawing.Size(738, 183)
        Me._pict_2.TabIndex = 39
        Me._pict_2.TabStop = True
        Me._pict_2.Visible = False
        '
        'lblselt
        '
        Me.lblselt.AutoSize = True
        Me.lblselt.BackColor = System.Drawing.Color.Transparent
        Me.lblselt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblselt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblselt.Location = New System.Drawing.Point(668, 39)
        Me.lblselt.Name = "lblselt"
        Me.lblselt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblselt.Size = New System.Drawing.Size(41, 15)
        Me.lblselt.TabIndex = 14
        Me.lblselt.Text = "Label1"
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.Transparent
        Me.lbltitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbltitle.Location = New System.Drawing.Point(10, 37)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltitle.Size = New System.Drawing.Size(234, 20)
        Me.lbltitle.TabIndex = 16
        Me.lbltitle.Text = "lbltitle"
        '
        '_menbrak_0
        '
        Me._menbrak_0.Name = "_menbrak_0"
        Me._menbrak_0.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me._menbrak_0.Size = New System.Drawing.Size(272, 22)
        Me._menbrak_0.Tag = "brak"
        Me._menbrak_0.Text = "Find matching bracket"
        '
        '_menbrak_1
        '
        Me._menbrak_1.Name = "_menbrak_1"
        Me._menbrak_1.ShortcutKeys = System.Windows.Forms.Keys.F12 Or System.Windows.Forms.Keys.Shift
        Me._menbrak_1.Size = New System.Drawing.Size(272, 22)
        Me._menbrak_1.Tag = "braksel"
        Me._menbrak_1.Text = "Select to matching bracket"
        '
        '_mencase_0
        '
        Me._mencase_0.Name = "_mencase_0"
        Me._mencase_0.ShortcutKeys = System.Windows.Forms.Keys.L Or System.Windows.Forms.Keys.Control
        Me._mencase_0.Size = New System.Drawing.Size(174, 22)
        Me._mencase_0.Tag = "lcase"
        Me._mencase_0.Text = "Lower case"
        '
        '_mencase_1
        '
        Me._mencase_1.Name = "_mencase_1"
        Me._mencase_1.ShortcutKeys = System.Windows.Forms.Keys.U Or System.Windows.Forms.Keys.Control
        Me._mencase_1.Size = New System.Drawing.Size(174, 22)
        Me._mencase_1.Tag = "ucase"
        Me._mencase_1.Text = "Upper case"
        '
        '_mencase_2
        '
        Me._mencase_2.Name = "_mencase_2"
        Me._mencase_2.ShortcutKeys = System.Windows.Forms.Keys.M Or System.Windows.Forms.Keys.Control
        Me._mencase_2.Size = New System.Drawing.Size(174, 22)
        Me._mencase_2.Tag = "ccase"
        Me._mencase_2.Text = "Capitalize"
        '
        '_mencomm_0
        '
        Me._mencomm_0.Name = "_mencomm_0"
        Me._mencomm_0.Size = New System.Drawing.Size(272, 22)
        Me._mencomm_0.Tag = "comment"
        Me._mencomm_0.Text = "Comment text"
        '
        '_mencomm_1
        '
        Me._mencomm_1.Name = "_mencomm_1"
        Me._mencomm_1.Size = New System.Drawing.Size(272, 22)
        Me._mencomm_1.Tag = "uncomment"
        Me._mencomm_1.Text = "UnComment text"
        '
        '_menedfind_0
        '
        Me._menedfind_0.Name = "_menedfind_0"
        Me._menedfind_0.ShortcutKeys = System.Windows.Forms.Keys.F Or System.Windows.Forms.Keys.Control
        Me._menedfind_0.Size = New System.Drawing.Size(272, 22)
        Me._menedfind_0.Tag = "find"
        Me._menedfind_0.Text = "&Find"
        '
        '_menedfind_1
        '
        Me._menedfind_1.Name = "_menedfind_1"
        Me._menedfind_1.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me._menedfind_1.Size = New System.Drawing.Size(272, 22)
        Me._menedfind_1.Tag = "findnext"
        Me._menedfind_1.Text = "&Refind"
        '
        '_menedfind_2
        '
        Me._menedfind_2.Name = "_menedfind_2"
        Me._menedfind_2.ShortcutKeys = System.Windows.Forms.Keys.R Or System.Windows.Forms.Keys.Control
        Me._menedfind_2.Size = New System.Drawing.Size(272, 22)
        Me._menedfind_2.Tag = "replace"
        Me._menedfind_2.Text = "Replace"
        '
        '_mentrans_0
        '
        Me._mentrans_0.Name = "_mentrans_0"
        Me._mentrans_0.Size = New System.Drawing.Size(134, 22)
        Me._mentrans_0.Tag = "0"
        Me._mentrans_0.Text = "&Begin Trans"
        '
        '_mentrans_1
        '
        Me._mentrans_1.Enabled = False
        Me._mentrans_1.Name = "_mentrans_1"
        Me._mentrans_1.Size = New System.Drawing.Size(134, 22)
        Me._mentrans_1.Tag = "1"
        Me._mentrans_1.Text = "&Commit"
        '
        '_mentrans_2
        '
        Me._mentrans_2.Enabled = False
        Me._mentrans_2.Name = "_mentrans_2"
        Me._mentrans_2.Size = New System.Drawing.Size(134, 22)
        Me._mentrans_2.Tag = "2"
        Me._mentrans_2.Text = "&Rollback"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.mentb, Me.mens, Me.menedit, Me.ment, Me.menh})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(951, 24)
        Me.MainMenu1.TabIndex = 52
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mensaveparm, Me.menopenparm, Me.menclose})
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "&File"
        '
        'mensaveparm
        '
        Me.mensaveparm.Name = "mensaveparm"
        Me.mensaveparm.Size = New System.Drawing.Size(178, 22)
        Me.mensaveparm.Text = "Save Parameters"
        '
        'menopenparm
        '
        Me.menopenparm.Name = "menopenparm"
        Me.menopenparm.Size = New System.Drawing.Size(178, 22)
        Me.menopenparm.Text = "Retrieve Parameters"
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(178, 22)
        Me.menclose.Text = "Close"
        '
        'mentb
        '
        Me.mentb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menalt, Me.menundoE, Me.menredoE})
        Me.mentb.Name = "mentb"
        Me.mentb.Size = New System.Drawing.Size(44, 20)
        Me.mentb.Text = "View"
        '
        'menalt
        '
        Me.menalt.Name = "menalt"
        Me.menalt.Size = New System.Drawing.Size(137, 22)
        Me.menalt.Text = "Alter Object"
        '
        'menundoE
        '
        Me.menundoE.Name = "menundoE"
        Me.menundoE.Size = New System.Drawing.Size(137, 22)
        Me.menundoE.Text = "Undo"
        Me.menundoE.Visible = False
        '
        'menredoE
        '
        Me.menredoE.Name = "menredoE"
        Me.menredoE.Size = New System.Drawing.Size(137, 22)
        Me.menredoE.Text = "Redo"
        Me.menredoE.Visible = False
        '
        'mens
        '
        Me.mens.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menprev, Me.menrun})
        Me.mens.Name = "mens"
        Me.mens.Size = New System.Drawing.Size(49, 20)
        Me.mens.Text = "&Script"
        '
        'menprev
        '
        Me.menprev.Name = "menprev"
        Me.menprev.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.menprev.Size = New System.Drawing.Size(134, 22)
        Me.menprev.Text = "&Preview"
        '
        'menrun
        '
        Me.menrun.Name = "menrun"
        Me.menrun.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menrun.Size = New System.Drawing.Size(134, 22)
        Me.menrun.Text = "&Run"
        '
        'menedit
        '
        Me.menedit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menopen, Me.mensave, Me.menprint, Me.menline, Me.x1, Me.menundo, Me.menredo, Me.x2, Me.mencut, Me.mencopy, Me.menpaste, Me.hh, Me.meneditor, Me.menclear, Me.mensel, Me.j, Me._menedfind_0, Me._menedfind_1, Me._menedfind_2, Me.mengoto, Me.sep1, Me._menbrak_0, Me._menbrak_1, Me.sep2, Me.menformat, Me.menunformat, Me.sep3, Me._mencomm_0, Me._mencomm_1, Me.sep5, Me.mencommb, Me.menuncommb, Me.sep4, Me.menbook, Me.menbookn, Me.menbookp, Me.xx, Me.mencaset})
        Me.menedit.Name = "menedit"
        Me.menedit.Size = New System.Drawing.Size(39, 20)
        Me.menedit.Text = "&Edit"
        Me.menedit.Visible = False
        '
        'menopen
        '
        Me.menopen.Name = "menopen"
        Me.menopen.Size = New System.Drawing.Size(272, 22)
        Me.menopen.Tag = "open"
        Me.menopen.Text = "Open Text"
        '
        'mensave
        '
        Me.mensave.Name = "mensave"
        Me.mensave.Size = New System.Drawing.Size(272, 22)
        Me.mensave.Tag = "save"
        Me.mensave.Text = "Save Text"
        '
        'menprint
        '
        Me.menprint.Name = "menprint"
        Me.menprint.Size = New System.Drawing.Size(272, 22)
        Me.menprint.Tag = "print"
        Me.menprint.Text = "Print"
        '
        'menline
        '
        Me.menline.Name = "menline"
        Me.menline.Size = New System.Drawing.Size(272, 22)
        Me.menline.Tag = "rownum"
        Me.menline.Text = "Line Numbers"
        '
        'x1
        '
        Me.x1.Name = "x1"
        Me.x1.Size = New System.Drawing.Size(269, 6)
        '
        'menundo
        '
        Me.menundo.Name = "menundo"
        Me.menundo.ShortcutKeys = System.Windows.Forms.Keys.Z Or System.Windows.Forms.Keys.Control
        Me.menundo.Size = New System.Drawing.Size(272, 22)
        Me.menundo.Tag = "undo"
        Me.menundo.Text = "Undo"
        '
        'menredo
        '
        Me.menredo.Name = "menredo"
        Me.menredo.ShortcutKeys = System.Windows.Forms.Keys.Y Or System.Windows.Forms.Keys.Control
        Me.menredo.Size = New System.Drawing.Size(272, 22)
        Me.menredo.Tag = "redo"
        Me.menredo.Text = "Redo"
        '
        'x2
        '
        Me.x2.Name = "x2"
        Me.x2.Size = New System.Drawing.Size(269, 6)
        '
        'mencut
        '
        Me.mencut.Name = "mencut"
        Me.mencut.ShortcutKeys = System.Windows.Forms.Keys.X Or System.Windows.Forms.Keys.Control
        Me.mencut.Size = New System.Drawing.Size(272, 22)
        Me.mencut.Tag = "cut"
        Me.mencut.Text = "&Cut"
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.ShortcutKeys = System.Windows.Forms.Keys.C Or System.Windows.Forms.Keys.Control
        Me.mencopy.Size = New System.Drawing.Size(272, 22)
        Me.mencopy.Tag = "copy"
        Me.mencopy.Text = "&Copy"
        '
        'menpaste
        '
        Me.menpaste.Name = "menpaste"
        Me.menpaste.ShortcutKeys = System.Windows.Forms.Keys.V Or System.Windows.Forms.Keys.Control
        Me.menpaste.Size = New System.Drawing.Size(272, 22)
        Me.menpaste.Tag = "paste"
        Me.menpaste.Text = "&Paste"
        '
        'hh
        '
        Me.hh.Name = "hh"
        Me.hh.Size = New System.Drawing.Size(269, 6)
        '
        'meneditor
        '
        Me.meneditor.Name = "meneditor"
        Me.meneditor.Size = New System.Drawing.Size(272, 22)
        Me.meneditor.Tag = "editfile"
        Me.meneditor.Text = "Edit SQL using editor"
        '
        'menclear
        '
        Me.menclear.Name = "menclear"
        Me.menclear.ShortcutKeys = System.Windows.Forms.Keys.D Or System.Windows.Forms.Keys.Control
        Me.menclear.Size = New System.Drawing.Size(272, 22)
        Me.menclear.Tag = "cancel"
        Me.menclear.Text = "Clear Text"
        '
        'mensel
        '
        Me.mensel.Name = "mensel"
        Me.mensel.ShortcutKeys = System.Windows.Forms.Keys.A Or System.Windows.Forms.Keys.Control
        Me.mensel.Size = New System.Drawing.Size(272, 22)
        Me.mensel.Tag = "copyall"
        Me.mensel.Text = "Select all"
        '
        'j
        '
        Me.j.Name = "j"
        Me.j.Size = New System.Drawing.Size(269, 6)
        '
        'mengoto
        '
        Me.mengoto.Name = "mengoto"
        Me.mengoto.ShortcutKeys = System.Windows.Forms.Keys.I Or System.Windows.Forms.Keys.Control
        Me.mengoto.Size = New System.Drawing.Size(272, 22)
        Me.mengoto.Tag = "goto"
        Me.mengoto.Text = "Goto Line"
        '
        'sep1
        '
        Me.sep1.Name = "sep1"
        Me.sep1.Size = New System.Drawing.Size(269, 6)
        '
        'sep2
        '
        Me.sep2.Name = "sep2"
        Me.sep2.Size = New System.Drawing.Size(269, 6)
        '
        'menformat
        '
        Me.menformat.Name = "menformat"
        Me.menformat.Size = New System.Drawing.Size(272, 22)
        Me.menformat.Tag = "format"
        Me.menformat.Text = "Format text"
        '
        'menunformat
        '
        Me.menunformat.Name = "menunformat"
        Me.menunformat.Size = New System.Drawing.Size(272, 22)
        Me.menunformat.Tag = "unformat"
        Me.menunformat.Text = "UnFormat text"
        '
        'sep3
        '
        Me.sep3.Name = "sep3"
        Me.sep3.Size = New System.Drawing.Size(269, 6)
        '
        'sep5
        '
        Me.sep5.Name = "sep5"
        Me.sep5.Size = New System.Drawing.Size(269, 6)
        '
        'mencommb
        '
        Me.mencommb.Name = "mencommb"
        Me.mencommb.Size = New System.Drawing.Size(272, 22)
        Me.mencommb.Tag = "commb"
        Me.mencommb.Text = "Comment Block"
        '
        'menuncommb
        '
        Me.menuncommb.Name = "menuncommb"
        Me.menuncommb.Size = New System.Drawing.Size(272, 22)
        Me.menuncommb.Tag = "uncommb"
        Me.menuncommb.Text = "UnComment Block"
        '
        'sep4
        '
        Me.sep4.Name = "sep4"
        Me.sep4.Size = New System.Drawing.Size(269, 6)
        '
        'menbook
        '
        Me.menbook.Name = "menbook"
        Me.menbook.ShortcutKeys = System.Windows.Forms.Keys.F2 Or System.Windows.Forms.Keys.Shift
        Me.menbook.Size = New System.Drawing.Size(272, 22)
        Me.menbook.Tag = "book"
        Me.menbook.Text = "Toggle Bookmark"
        '
        'menbookn
        '
        Me.menbookn.Name = "menbookn"
        Me.menbookn.ShortcutKeys = System.Windows.Forms.Keys.F3 Or System.Windows.Forms.Keys.Shift
        Me.menbookn.Size = New System.Drawing.Size(272, 22)
        Me.menbookn.Tag = "booknext"
        Me.menbookn.Text = "Next Bookmark"
        '
        'menbookp
        '
        Me.menbookp.Name = "menbookp"
        Me.menbookp.ShortcutKeys = System.Windows.Forms.Keys.F4 Or System.Windows.Forms.Keys.Shift
        Me.menbookp.Size = New System.Drawing.Size(272, 22)
        Me.menbookp.Tag = "bookprev"
        Me.menbookp.Text = "Previous Bookmark"
        Me.menbookp.Visible = False
        '
        'xx
        '
        Me.xx.Name = "xx"
        Me.xx.Size = New System.Drawing.Size(269, 6)
        '
        'mencaset
        '
        Me.mencaset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mencase_0, Me._mencase_1, Me._mencase_2})
        Me.mencaset.Name = "mencaset"
        Me.mencaset.Size = New System.Drawing.Size(272, 22)
        Me.mencaset.Text = "Change case"
        '
        'ment
        '
        Me.ment.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mentrans_0, Me._mentrans_1, Me._mentrans_2})
        Me.ment.Name = "ment"
        Me.ment.Size = New System.Drawing.Size(79, 20)
        Me.ment.Text = "&Transaction"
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
        'admsing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.comabort
        Me.ClientSize = New System.Drawing.Size(951, 645)
        Me.Controls.Add(Me.frame1)
        Me.Controls.Add(Me.txtdesc)
        Me.Controls.Add(Me.chkdrop)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.com)
        Me.Controls.Add(Me.lbltitle)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.lblselt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 50)
        Me.Name = "admsing"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        Me.frame1.ResumeLayout(False)
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me._ss_TabPage0.ResumeLayout(False)
        Me.picttext.ResumeLayout(False)
        Me.sctext.Panel1.ResumeLayout(False)
        Me.sctext.Panel1.PerformLayout()
        Me.sctext.Panel2.ResumeLayout(False)
        Me.sctext.Panel2.PerformLayout()
        CType(Me.sctext, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sctext.ResumeLayout(False)
        Me.tsed.ResumeLayout(False)
        Me.tsed.PerformLayout()
        Me.cmtb.ResumeLayout(False)
        CType(Me.ec, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pictsg_0.ResumeLayout(False)
        CType(Me.xg0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.conged.ResumeLayout(False)
        CType(Me.xg0_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pict_0.ResumeLayout(False)
        Me.pictind.ResumeLayout(False)
        CType(Me.xgindfk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataRow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgindfk_cmr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgindcol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgindcol_cmr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols_cmr, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ss_TabPage1.ResumeLayout(False)
        Me._pictsg_1.ResumeLayout(False)
        CType(Me.xg1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xg1_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ss_TabPage2.ResumeLayout(False)
        Me._pictsg_2.ResumeLayout(False)
        CType(Me.xg2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xg2_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
