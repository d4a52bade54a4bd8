Partial Class dbadatacompM
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.tc = New System.Windows.Forms.TabControl()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.chktabs = New System.Windows.Forms.CheckBox()
    Me.chkreset = New System.Windows.Forms.CheckBox()
    Me.btnsel2 = New System.Windows.Forms.Button()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.txtdbs2 = New System.Windows.Forms.TextBox()
    Me.txtschema2 = New System.Windows.Forms.TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.chkshowsel = New System.Windows.Forms.CheckBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.txtmask = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.txtfilter = New System.Windows.Forms.TextBox()
    Me.xg = New Xceed.Grid.GridControl()
    Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.mengselall = New System.Windows.Forms.ToolStripMenuItem()
    Me.mengselnone = New System.Windows.Forms.ToolStripMenuItem()
    Me.menselsep = New System.Windows.Forms.ToolStripSeparator()
    Me.menmarksel = New System.Windows.Forms.ToolStripMenuItem()
    Me.menmarkunsel = New System.Windows.Forms.ToolStripMenuItem()
    Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
    Me.cmr = New Xceed.Grid.ColumnManagerRow()
    Me.btnsel1 = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.txtdbs1 = New System.Windows.Forms.TextBox()
    Me.txtschema1 = New System.Windows.Forms.TextBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.TabPage2 = New System.Windows.Forms.TabPage()
    Me.Label16 = New System.Windows.Forms.Label()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label15 = New System.Windows.Forms.Label()
    Me.chkscriptstop = New System.Windows.Forms.CheckBox()
    Me.pnlresync = New System.Windows.Forms.Panel()
    Me.btnlogview = New System.Windows.Forms.Button()
    Me.chklogerrs = New System.Windows.Forms.CheckBox()
    Me.btnsellog = New System.Windows.Forms.Button()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.txtlog = New System.Windows.Forms.TextBox()
    Me.cmbshowrpt = New System.Windows.Forms.ComboBox()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.cmbrunscript = New System.Windows.Forms.ComboBox()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.cmbshowscript = New System.Windows.Forms.ComboBox()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.cmbresync = New System.Windows.Forms.ComboBox()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.btnselscript = New System.Windows.Forms.Button()
    Me.txtscript = New System.Windows.Forms.TextBox()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.chkusesinglefile = New System.Windows.Forms.CheckBox()
    Me.btngoto2 = New System.Windows.Forms.Button()
    Me.btnselfile = New System.Windows.Forms.Button()
    Me.txtreportfile = New System.Windows.Forms.TextBox()
    Me.xgopts = New Xceed.Grid.GridControl()
    Me.DataRow1 = New Xceed.Grid.DataRow()
    Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
    Me.ss2 = New System.Windows.Forms.StatusStrip()
    Me.statcomp = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ss1 = New System.Windows.Forms.StatusStrip()
    Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
    Me.sc = New System.Windows.Forms.SplitContainer()
    Me.btnscriptR = New System.Windows.Forms.Button()
    Me.btnscript = New System.Windows.Forms.Button()
    Me.btnreport = New System.Windows.Forms.Button()
    Me.lblresult = New System.Windows.Forms.Label()
    Me.btnreset = New System.Windows.Forms.Button()
    Me.btnpause = New System.Windows.Forms.Button()
    Me.btnabort = New System.Windows.Forms.Button()
    Me.btnclose = New System.Windows.Forms.Button()
    Me.btnrpt = New System.Windows.Forms.Button()
    Me.btncomp = New System.Windows.Forms.Button()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
    Me.menopen = New System.Windows.Forms.ToolStripMenuItem()
    Me.mensave = New System.Windows.Forms.ToolStripMenuItem()
    Me.menview = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.menbatch = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.menviewI = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
    Me.mensel = New System.Windows.Forms.ToolStripMenuItem()
    Me.menselall = New System.Windows.Forms.ToolStripMenuItem()
    Me.menselnone = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.menselmarked = New System.Windows.Forms.ToolStripMenuItem()
    Me.menunsel = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.menretain = New System.Windows.Forms.ToolStripMenuItem()
    Me.menlast = New System.Windows.Forms.ToolStripMenuItem()
    Me.menviewT = New System.Windows.Forms.ToolStripMenuItem()
    Me.menscript = New System.Windows.Forms.ToolStripMenuItem()
    Me.menscriptU = New System.Windows.Forms.ToolStripMenuItem()
    Me.menscriptI = New System.Windows.Forms.ToolStripMenuItem()
    Me.menscriptD = New System.Windows.Forms.ToolStripMenuItem()
    Me.mendiff = New System.Windows.Forms.ToolStripMenuItem()
    Me.menhelpt = New System.Windows.Forms.ToolStripMenuItem()
    Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.btnvscript = New System.Windows.Forms.Button()
    Me.btnrscript = New System.Windows.Forms.Button()
    Me.pnlbot = New System.Windows.Forms.Panel()
    Me.tc.SuspendLayout()
    Me.TabPage1.SuspendLayout()
    CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.cm.SuspendLayout()
    CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmr, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TabPage2.SuspendLayout()
    Me.pnlresync.SuspendLayout()
    CType(Me.xgopts, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ss2.SuspendLayout()
    Me.ss1.SuspendLayout()
    CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.sc.Panel1.SuspendLayout()
    Me.sc.Panel2.SuspendLayout()
    Me.sc.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.pnlbot.SuspendLayout()
    Me.SuspendLayout()
    '
    'tc
    '
    Me.tc.Controls.Add(Me.TabPage1)
    Me.tc.Controls.Add(Me.TabPage2)
    Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tc.Location = New System.Drawing.Point(0, 0)
    Me.tc.Name = "tc"
    Me.tc.SelectedIndex = 0
    Me.tc.Size = New System.Drawing.Size(900, 400)
    Me.tc.TabIndex = 0
    '
    'TabPage1
    '
    Me.TabPage1.Controls.Add(Me.chktabs)
    Me.TabPage1.Controls.Add(Me.chkreset)
    Me.TabPage1.Controls.Add(Me.btnsel2)
    Me.TabPage1.Controls.Add(Me.Label3)
    Me.TabPage1.Controls.Add(Me.txtdbs2)
    Me.TabPage1.Controls.Add(Me.txtschema2)
    Me.TabPage1.Controls.Add(Me.Label4)
    Me.TabPage1.Controls.Add(Me.chkshowsel)
    Me.TabPage1.Controls.Add(Me.Label6)
    Me.TabPage1.Controls.Add(Me.txtmask)
    Me.TabPage1.Controls.Add(Me.Label5)
    Me.TabPage1.Controls.Add(Me.txtfilter)
    Me.TabPage1.Controls.Add(Me.xg)
    Me.TabPage1.Controls.Add(Me.btnsel1)
    Me.TabPage1.Controls.Add(Me.Label1)
    Me.TabPage1.Controls.Add(Me.txtdbs1)
    Me.TabPage1.Controls.Add(Me.txtschema1)
    Me.TabPage1.Controls.Add(Me.Label2)
    Me.TabPage1.Location = New System.Drawing.Point(4, 24)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage1.Size = New System.Drawing.Size(892, 372)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Tables"
    Me.TabPage1.UseVisualStyleBackColor = True
    '
    'chktabs
    '
    Me.chktabs.AutoSize = True
    Me.chktabs.Checked = True
    Me.chktabs.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chktabs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chktabs.Location = New System.Drawing.Point(678, 13)
    Me.chktabs.Name = "chktabs"
    Me.chktabs.Size = New System.Drawing.Size(136, 19)
    Me.chktabs.TabIndex = 53
    Me.chktabs.Text = "Compare Tables only"
    Me.chktabs.UseVisualStyleBackColor = True
    '
    'chkreset
    '
    Me.chkreset.AutoSize = True
    Me.chkreset.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkreset.Location = New System.Drawing.Point(452, 70)
    Me.chkreset.Name = "chkreset"
    Me.chkreset.Size = New System.Drawing.Size(153, 19)
    Me.chkreset.TabIndex = 52
    Me.chkreset.Text = "Start with new Script file"
    Me.chkreset.UseVisualStyleBackColor = True
    '
    'btnsel2
    '
    Me.btnsel2.Location = New System.Drawing.Point(608, 40)
    Me.btnsel2.Name = "btnsel2"
    Me.btnsel2.Size = New System.Drawing.Size(45, 20)
    Me.btnsel2.TabIndex = 51
    Me.btnsel2.Text = "..."
    Me.btnsel2.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(6, 40)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(110, 15)
    Me.Label3.TabIndex = 47
    Me.Label3.Text = "To tables in schema"
    '
    'txtdbs2
    '
    Me.txtdbs2.Location = New System.Drawing.Point(437, 37)
    Me.txtdbs2.Name = "txtdbs2"
    Me.txtdbs2.ReadOnly = True
    Me.txtdbs2.Size = New System.Drawing.Size(165, 23)
    Me.txtdbs2.TabIndex = 50
    Me.txtdbs2.TabStop = False
    '
    'txtschema2
    '
    Me.txtschema2.Location = New System.Drawing.Point(181, 37)
    Me.txtschema2.Name = "txtschema2"
    Me.txtschema2.ReadOnly = True
    Me.txtschema2.Size = New System.Drawing.Size(162, 23)
    Me.txtschema2.TabIndex = 48
    Me.txtschema2.TabStop = False
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(364, 40)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(67, 15)
    Me.Label4.TabIndex = 49
    Me.Label4.Text = "in database"
    '
    'chkshowsel
    '
    Me.chkshowsel.AutoSize = True
    Me.chkshowsel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkshowsel.Location = New System.Drawing.Point(265, 71)
    Me.chkshowsel.Name = "chkshowsel"
    Me.chkshowsel.Size = New System.Drawing.Size(162, 19)
    Me.chkshowsel.TabIndex = 46
    Me.chkshowsel.Text = "Only show selected tables"
    Me.chkshowsel.UseVisualStyleBackColor = True
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.Location = New System.Drawing.Point(6, 71)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(75, 15)
    Me.Label6.TabIndex = 45
    Me.Label6.Text = "Match tables"
    '
    'txtmask
    '
    Me.txtmask.Location = New System.Drawing.Point(103, 67)
    Me.txtmask.Name = "txtmask"
    Me.txtmask.Size = New System.Drawing.Size(102, 23)
    Me.txtmask.TabIndex = 44
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.Location = New System.Drawing.Point(648, 70)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(33, 15)
    Me.Label5.TabIndex = 43
    Me.Label5.Text = "Filter"
    '
    'txtfilter
    '
    Me.txtfilter.Location = New System.Drawing.Point(687, 67)
    Me.txtfilter.Name = "txtfilter"
    Me.txtfilter.Size = New System.Drawing.Size(111, 23)
    Me.txtfilter.TabIndex = 42
    '
    'xg
    '
    Me.xg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.xg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.xg.ContextMenuStrip = Me.cm
    Me.xg.DataRowTemplate = Me.dataRowTemplate1
    Me.xg.FixedHeaderRows.Add(Me.cmr)
    Me.xg.Location = New System.Drawing.Point(9, 93)
    Me.xg.Name = "xg"
    Me.xg.ScrollBars = Xceed.Grid.GridScrollBars.None
    Me.xg.Size = New System.Drawing.Size(869, 274)
    Me.xg.TabIndex = 41
    '
    'cm
    '
    Me.cm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mengselall, Me.mengselnone, Me.menselsep, Me.menmarksel, Me.menmarkunsel})
    Me.cm.Name = "cm"
    Me.cm.Size = New System.Drawing.Size(185, 98)
    '
    'mengselall
    '
    Me.mengselall.Name = "mengselall"
    Me.mengselall.Size = New System.Drawing.Size(184, 22)
    Me.mengselall.Text = "Select All"
    '
    'mengselnone
    '
    Me.mengselnone.Name = "mengselnone"
    Me.mengselnone.Size = New System.Drawing.Size(184, 22)
    Me.mengselnone.Text = "Select None"
    '
    'menselsep
    '
    Me.menselsep.Name = "menselsep"
    Me.menselsep.Size = New System.Drawing.Size(181, 6)
    '
    'menmarksel
    '
    Me.menmarksel.Name = "menmarksel"
    Me.menmarksel.Size = New System.Drawing.Size(184, 22)
    Me.menmarksel.Text = "Select highlighted"
    '
    'menmarkunsel
    '
    Me.menmarkunsel.Name = "menmarkunsel"
    Me.menmarkunsel.Size = New System.Drawing.Size(184, 22)
    Me.menmarkunsel.Text = "UnSelect highlighted"
    '
    'btnsel1
    '
    Me.btnsel1.Location = New System.Drawing.Point(608, 12)
    Me.btnsel1.Name = "btnsel1"
    Me.btnsel1.Size = New System.Drawing.Size(43, 20)
    Me.btnsel1.TabIndex = 40
    Me.btnsel1.Text = "..."
    Me.btnsel1.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(6, 14)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(147, 15)
    Me.Label1.TabIndex = 36
    Me.Label1.Text = "Compare tables in schema"
    '
    'txtdbs1
    '
    Me.txtdbs1.Location = New System.Drawing.Point(437, 11)
    Me.txtdbs1.Name = "txtdbs1"
    Me.txtdbs1.ReadOnly = True
    Me.txtdbs1.Size = New System.Drawing.Size(165, 23)
    Me.txtdbs1.TabIndex = 39
    Me.txtdbs1.TabStop = False
    '
    'txtschema1
    '
    Me.txtschema1.Location = New System.Drawing.Point(181, 11)
    Me.txtschema1.Name = "txtschema1"
    Me.txtschema1.ReadOnly = True
    Me.txtschema1.Size = New System.Drawing.Size(162, 23)
    Me.txtschema1.TabIndex = 37
    Me.txtschema1.TabStop = False
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(364, 14)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(67, 15)
    Me.Label2.TabIndex = 38
    Me.Label2.Text = "in database"
    '
    'TabPage2
    '
    Me.TabPage2.Controls.Add(Me.Label16)
    Me.TabPage2.Controls.Add(Me.Label10)
    Me.TabPage2.Controls.Add(Me.Label15)
    Me.TabPage2.Controls.Add(Me.chkscriptstop)
    Me.TabPage2.Controls.Add(Me.pnlresync)
    Me.TabPage2.Controls.Add(Me.cmbshowrpt)
    Me.TabPage2.Controls.Add(Me.Label13)
    Me.TabPage2.Controls.Add(Me.cmbrunscript)
    Me.TabPage2.Controls.Add(Me.Label12)
    Me.TabPage2.Controls.Add(Me.cmbshowscript)
    Me.TabPage2.Controls.Add(Me.Label11)
    Me.TabPage2.Controls.Add(Me.Label9)
    Me.TabPage2.Controls.Add(Me.cmbresync)
    Me.TabPage2.Controls.Add(Me.Label8)
    Me.TabPage2.Controls.Add(Me.Button2)
    Me.TabPage2.Controls.Add(Me.btnselscript)
    Me.TabPage2.Controls.Add(Me.txtscript)
    Me.TabPage2.Controls.Add(Me.Label7)
    Me.TabPage2.Controls.Add(Me.chkusesinglefile)
    Me.TabPage2.Controls.Add(Me.btngoto2)
    Me.TabPage2.Controls.Add(Me.btnselfile)
    Me.TabPage2.Controls.Add(Me.txtreportfile)
    Me.TabPage2.Controls.Add(Me.xgopts)
    Me.TabPage2.Location = New System.Drawing.Point(4, 22)
    Me.TabPage2.Name = "TabPage2"
    Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage2.Size = New System.Drawing.Size(892, 374)
    Me.TabPage2.TabIndex = 1
    Me.TabPage2.Text = "Options"
    Me.TabPage2.UseVisualStyleBackColor = True
    '
    'Label16
    '
    Me.Label16.AutoSize = True
    Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Label16.Location = New System.Drawing.Point(281, 140)
    Me.Label16.Name = "Label16"
    Me.Label16.Size = New System.Drawing.Size(13, 15)
    Me.Label16.TabIndex = 59
    Me.Label16.Text = ".."
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Label10.Location = New System.Drawing.Point(573, 41)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(13, 15)
    Me.Label10.TabIndex = 58
    Me.Label10.Text = ".."
    '
    'Label15
    '
    Me.Label15.AutoSize = True
    Me.Label15.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Label15.Location = New System.Drawing.Point(281, 115)
    Me.Label15.Name = "Label15"
    Me.Label15.Size = New System.Drawing.Size(175, 15)
    Me.Label15.TabIndex = 57
    Me.Label15.Text = "only if a using a single script file"
    '
    'chkscriptstop
    '
    Me.chkscriptstop.AutoSize = True
    Me.chkscriptstop.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chkscriptstop.Location = New System.Drawing.Point(491, 139)
    Me.chkscriptstop.Name = "chkscriptstop"
    Me.chkscriptstop.Size = New System.Drawing.Size(95, 19)
    Me.chkscriptstop.TabIndex = 56
    Me.chkscriptstop.Text = "Stop on error"
    Me.chkscriptstop.UseVisualStyleBackColor = True
    '
    'pnlresync
    '
    Me.pnlresync.Controls.Add(Me.btnlogview)
    Me.pnlresync.Controls.Add(Me.chklogerrs)
    Me.pnlresync.Controls.Add(Me.btnsellog)
    Me.pnlresync.Controls.Add(Me.Label14)
    Me.pnlresync.Controls.Add(Me.txtlog)
    Me.pnlresync.Location = New System.Drawing.Point(5, 161)
    Me.pnlresync.Name = "pnlresync"
    Me.pnlresync.Size = New System.Drawing.Size(863, 30)
    Me.pnlresync.TabIndex = 55
    '
    'btnlogview
    '
    Me.btnlogview.Location = New System.Drawing.Point(614, 4)
    Me.btnlogview.Name = "btnlogview"
    Me.btnlogview.Size = New System.Drawing.Size(58, 20)
    Me.btnlogview.TabIndex = 58
    Me.btnlogview.Text = "View"
    Me.btnlogview.UseVisualStyleBackColor = True
    '
    'chklogerrs
    '
    Me.chklogerrs.AutoSize = True
    Me.chklogerrs.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chklogerrs.Location = New System.Drawing.Point(689, 5)
    Me.chklogerrs.Name = "chklogerrs"
    Me.chklogerrs.Size = New System.Drawing.Size(104, 19)
    Me.chklogerrs.TabIndex = 57
    Me.chklogerrs.Text = "Only log errors"
    Me.chklogerrs.UseVisualStyleBackColor = True
    '
    'btnsellog
    '
    Me.btnsellog.Location = New System.Drawing.Point(563, 4)
    Me.btnsellog.Name = "btnsellog"
    Me.btnsellog.Size = New System.Drawing.Size(35, 20)
    Me.btnsellog.TabIndex = 53
    Me.btnsellog.Text = "..."
    Me.btnsellog.UseVisualStyleBackColor = True
    '
    'Label14
    '
    Me.Label14.AutoSize = True
    Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label14.Location = New System.Drawing.Point(6, 7)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(76, 15)
    Me.Label14.TabIndex = 52
    Me.Label14.Text = "Script log file"
    '
    'txtlog
    '
    Me.txtlog.Location = New System.Drawing.Point(154, 3)
    Me.txtlog.Name = "txtlog"
    Me.txtlog.Size = New System.Drawing.Size(404, 23)
    Me.txtlog.TabIndex = 42
    '
    'cmbshowrpt
    '
    Me.cmbshowrpt.FormattingEnabled = True
    Me.cmbshowrpt.Items.AddRange(New Object() {"No", "Prompt", "Yes"})
    Me.cmbshowrpt.Location = New System.Drawing.Point(159, 87)
    Me.cmbshowrpt.Name = "cmbshowrpt"
    Me.cmbshowrpt.Size = New System.Drawing.Size(116, 23)
    Me.cmbshowrpt.TabIndex = 54
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label13.Location = New System.Drawing.Point(10, 90)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(93, 15)
    Me.Label13.TabIndex = 53
    Me.Label13.Text = "Show Report file"
    '
    'cmbrunscript
    '
    Me.cmbrunscript.FormattingEnabled = True
    Me.cmbrunscript.Items.AddRange(New Object() {"No", "Prompt", "Yes"})
    Me.cmbrunscript.Location = New System.Drawing.Point(159, 137)
    Me.cmbrunscript.Name = "cmbrunscript"
    Me.cmbrunscript.Size = New System.Drawing.Size(116, 23)
    Me.cmbrunscript.TabIndex = 52
    '
    'Label12
    '
    Me.Label12.AutoSize = True
    Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label12.Location = New System.Drawing.Point(11, 139)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(80, 15)
    Me.Label12.TabIndex = 51
    Me.Label12.Text = "Run Script file"
    '
    'cmbshowscript
    '
    Me.cmbshowscript.FormattingEnabled = True
    Me.cmbshowscript.Items.AddRange(New Object() {"No", "Prompt", "Yes"})
    Me.cmbshowscript.Location = New System.Drawing.Point(159, 112)
    Me.cmbshowscript.Name = "cmbshowscript"
    Me.cmbshowscript.Size = New System.Drawing.Size(116, 23)
    Me.cmbshowscript.TabIndex = 50
    '
    'Label11
    '
    Me.Label11.AutoSize = True
    Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label11.Location = New System.Drawing.Point(10, 115)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(88, 15)
    Me.Label11.TabIndex = 49
    Me.Label11.Text = "Show Script file"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label9.Location = New System.Drawing.Point(11, 15)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(63, 15)
    Me.Label9.TabIndex = 47
    Me.Label9.Text = "Report File"
    '
    'cmbresync
    '
    Me.cmbresync.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbresync.FormattingEnabled = True
    Me.cmbresync.Location = New System.Drawing.Point(158, 38)
    Me.cmbresync.Name = "cmbresync"
    Me.cmbresync.Size = New System.Drawing.Size(403, 23)
    Me.cmbresync.TabIndex = 45
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label8.Location = New System.Drawing.Point(10, 41)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(127, 15)
    Me.Label8.TabIndex = 44
    Me.Label8.Text = "Generate Resync Script"
    '
    'Button2
    '
    Me.Button2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Button2.Location = New System.Drawing.Point(619, 66)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(59, 20)
    Me.Button2.TabIndex = 43
    Me.Button2.Text = "Goto dir"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'btnselscript
    '
    Me.btnselscript.Location = New System.Drawing.Point(568, 66)
    Me.btnselscript.Name = "btnselscript"
    Me.btnselscript.Size = New System.Drawing.Size(35, 20)
    Me.btnselscript.TabIndex = 42
    Me.btnselscript.Text = "..."
    Me.btnselscript.UseVisualStyleBackColor = True
    '
    'txtscript
    '
    Me.txtscript.Location = New System.Drawing.Point(158, 63)
    Me.txtscript.Name = "txtscript"
    Me.txtscript.Size = New System.Drawing.Size(404, 23)
    Me.txtscript.TabIndex = 41
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label7.Location = New System.Drawing.Point(10, 66)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(58, 15)
    Me.Label7.TabIndex = 40
    Me.Label7.Text = "Script File"
    '
    'chkusesinglefile
    '
    Me.chkusesinglefile.AutoSize = True
    Me.chkusesinglefile.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chkusesinglefile.Location = New System.Drawing.Point(694, 67)
    Me.chkusesinglefile.Name = "chkusesinglefile"
    Me.chkusesinglefile.Size = New System.Drawing.Size(145, 19)
    Me.chkusesinglefile.TabIndex = 39
    Me.chkusesinglefile.Text = "Use a single Script file?"
    Me.chkusesinglefile.UseVisualStyleBackColor = True
    '
    'btngoto2
    '
    Me.btngoto2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btngoto2.Location = New System.Drawing.Point(619, 11)
    Me.btngoto2.Name = "btngoto2"
    Me.btngoto2.Size = New System.Drawing.Size(59, 20)
    Me.btngoto2.TabIndex = 38
    Me.btngoto2.Text = "Goto dir"
    Me.btngoto2.UseVisualStyleBackColor = True
    '
    'btnselfile
    '
    Me.btnselfile.Location = New System.Drawing.Point(568, 12)
    Me.btnselfile.Name = "btnselfile"
    Me.btnselfile.Size = New System.Drawing.Size(35, 20)
    Me.btnselfile.TabIndex = 37
    Me.btnselfile.Text = "..."
    Me.btnselfile.UseVisualStyleBackColor = True
    '
    'txtreportfile
    '
    Me.txtreportfile.Location = New System.Drawing.Point(158, 12)
    Me.txtreportfile.Name = "txtreportfile"
    Me.txtreportfile.ReadOnly = True
    Me.txtreportfile.Size = New System.Drawing.Size(404, 23)
    Me.txtreportfile.TabIndex = 36
    '
    'xgopts
    '
    Me.xgopts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.xgopts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.xgopts.DataRowTemplate = Me.DataRow1
    Me.xgopts.FixedHeaderRows.Add(Me.ColumnManagerRow1)
    Me.xgopts.Location = New System.Drawing.Point(10, 195)
    Me.xgopts.Name = "xgopts"
    Me.xgopts.ScrollBars = Xceed.Grid.GridScrollBars.None
    Me.xgopts.Size = New System.Drawing.Size(860, 170)
    Me.xgopts.TabIndex = 34
    '
    'ss2
    '
    Me.ss2.BackColor = System.Drawing.SystemColors.Control
    Me.ss2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statcomp})
    Me.ss2.Location = New System.Drawing.Point(0, 612)
    Me.ss2.Name = "ss2"
    Me.ss2.Size = New System.Drawing.Size(924, 22)
    Me.ss2.TabIndex = 1
    '
    'statcomp
    '
    Me.statcomp.BackColor = System.Drawing.SystemColors.Control
    Me.statcomp.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Top
    Me.statcomp.Name = "statcomp"
    Me.statcomp.Size = New System.Drawing.Size(909, 17)
    Me.statcomp.Spring = True
    Me.statcomp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ss1
    '
    Me.ss1.BackColor = System.Drawing.SystemColors.Control
    Me.ss1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
    Me.ss1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
    Me.ss1.Location = New System.Drawing.Point(0, 590)
    Me.ss1.Name = "ss1"
    Me.ss1.Size = New System.Drawing.Size(924, 22)
    Me.ss1.TabIndex = 2
    '
    'statmsg
    '
    Me.statmsg.Name = "statmsg"
    Me.statmsg.Size = New System.Drawing.Size(909, 17)
    Me.statmsg.Spring = True
    Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'sc
    '
    Me.sc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.sc.BackColor = System.Drawing.SystemColors.Control
    Me.sc.Location = New System.Drawing.Point(12, 36)
    Me.sc.Name = "sc"
    Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'sc.Panel1
    '
    Me.sc.Panel1.Controls.Add(Me.tc)
    '
    'sc.Panel2
    '
    Me.sc.Panel2.Controls.Add(Me.btnscriptR)
    Me.sc.Panel2.Controls.Add(Me.btnscript)
    Me.sc.Panel2.Controls.Add(Me.btnreport)
    Me.sc.Panel2.Controls.Add(Me.lblresult)
    Me.sc.Size = New System.Drawing.Size(900, 502)
    Me.sc.SplitterDistance = 400
    Me.sc.TabIndex = 3
    '
    'btnscriptR
    '
    Me.btnscriptR.Location = New System.Drawing.Point(289, 62)
    Me.btnscriptR.Name = "btnscriptR"
    Me.btnscriptR.Size = New System.Drawing.Size(97, 22)
    Me.btnscriptR.TabIndex = 7
    Me.btnscriptR.Text = "Run Script File"
    Me.btnscriptR.UseVisualStyleBackColor = True
    Me.btnscriptR.Visible = False
    '
    'btnscript
    '
    Me.btnscript.Location = New System.Drawing.Point(173, 62)
    Me.btnscript.Name = "btnscript"
    Me.btnscript.Size = New System.Drawing.Size(97, 22)
    Me.btnscript.TabIndex = 2
    Me.btnscript.Text = "View Script File"
    Me.btnscript.UseVisualStyleBackColor = True
    Me.btnscript.Visible = False
    '
    'btnreport
    '
    Me.btnreport.Location = New System.Drawing.Point(15, 62)
    Me.btnreport.Name = "btnreport"
    Me.btnreport.Size = New System.Drawing.Size(142, 22)
    Me.btnreport.TabIndex = 1
    Me.btnreport.Text = "View Compare Report"
    Me.btnreport.UseVisualStyleBackColor = True
    '
    'lblresult
    '
    Me.lblresult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblresult.Location = New System.Drawing.Point(14, 10)
    Me.lblresult.Name = "lblresult"
    Me.lblresult.Size = New System.Drawing.Size(870, 39)
    Me.lblresult.TabIndex = 0
    Me.lblresult.Text = "Result"
    '
    'btnreset
    '
    Me.btnreset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnreset.BackColor = System.Drawing.SystemColors.Control
    Me.btnreset.Location = New System.Drawing.Point(229, 7)
    Me.btnreset.Name = "btnreset"
    Me.btnreset.Size = New System.Drawing.Size(88, 29)
    Me.btnreset.TabIndex = 26
    Me.btnreset.Text = "Reset"
    Me.btnreset.UseVisualStyleBackColor = False
    '
    'btnpause
    '
    Me.btnpause.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnpause.BackColor = System.Drawing.SystemColors.Control
    Me.btnpause.Location = New System.Drawing.Point(459, 7)
    Me.btnpause.Name = "btnpause"
    Me.btnpause.Size = New System.Drawing.Size(88, 29)
    Me.btnpause.TabIndex = 25
    Me.btnpause.Text = "Pause"
    Me.btnpause.UseVisualStyleBackColor = False
    Me.btnpause.Visible = False
    '
    'btnabort
    '
    Me.btnabort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnabort.BackColor = System.Drawing.SystemColors.Control
    Me.btnabort.Location = New System.Drawing.Point(342, 7)
    Me.btnabort.Name = "btnabort"
    Me.btnabort.Size = New System.Drawing.Size(88, 29)
    Me.btnabort.TabIndex = 24
    Me.btnabort.Text = "Abort"
    Me.btnabort.UseVisualStyleBackColor = False
    Me.btnabort.Visible = False
    '
    'btnclose
    '
    Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnclose.BackColor = System.Drawing.SystemColors.Control
    Me.btnclose.Location = New System.Drawing.Point(812, 7)
    Me.btnclose.Name = "btnclose"
    Me.btnclose.Size = New System.Drawing.Size(88, 29)
    Me.btnclose.TabIndex = 23
    Me.btnclose.Text = "Close"
    Me.btnclose.UseVisualStyleBackColor = False
    '
    'btnrpt
    '
    Me.btnrpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnrpt.BackColor = System.Drawing.SystemColors.Control
    Me.btnrpt.Enabled = False
    Me.btnrpt.Location = New System.Drawing.Point(100, 7)
    Me.btnrpt.Name = "btnrpt"
    Me.btnrpt.Size = New System.Drawing.Size(99, 29)
    Me.btnrpt.TabIndex = 22
    Me.btnrpt.Text = "View Report File"
    Me.btnrpt.UseVisualStyleBackColor = False
    '
    'btncomp
    '
    Me.btncomp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btncomp.BackColor = System.Drawing.SystemColors.Control
    Me.btncomp.Location = New System.Drawing.Point(12, 7)
    Me.btncomp.Name = "btncomp"
    Me.btncomp.Size = New System.Drawing.Size(70, 29)
    Me.btncomp.TabIndex = 21
    Me.btncomp.Text = "Compare"
    Me.btncomp.UseVisualStyleBackColor = False
    '
    'MenuStrip1
    '
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.mensel, Me.menviewT, Me.menhelpt})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(924, 24)
    Me.MenuStrip1.TabIndex = 27
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'menfile
    '
    Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menopen, Me.mensave, Me.menview, Me.ToolStripSeparator4, Me.menbatch, Me.ToolStripSeparator1, Me.menviewI, Me.ToolStripSeparator2, Me.menclose})
    Me.menfile.Name = "menfile"
    Me.menfile.Size = New System.Drawing.Size(37, 20)
    Me.menfile.Text = "&File"
    '
    'menopen
    '
    Me.menopen.Name = "menopen"
    Me.menopen.Size = New System.Drawing.Size(243, 22)
    Me.menopen.Text = "&Open Compare Script"
    '
    'mensave
    '
    Me.mensave.Name = "mensave"
    Me.mensave.Size = New System.Drawing.Size(243, 22)
    Me.mensave.Text = "&Save Compare Script"
    '
    'menview
    '
    Me.menview.Name = "menview"
    Me.menview.Size = New System.Drawing.Size(243, 22)
    Me.menview.Text = "&View Compare Script"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(240, 6)
    '
    'menbatch
    '
    Me.menbatch.Name = "menbatch"
    Me.menbatch.Size = New System.Drawing.Size(243, 22)
    Me.menbatch.Text = "Create Batch Job"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(240, 6)
    '
    'menviewI
    '
    Me.menviewI.Name = "menviewI"
    Me.menviewI.Size = New System.Drawing.Size(243, 22)
    Me.menviewI.Text = "View &individual Compare scripts"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(240, 6)
    '
    'menclose
    '
    Me.menclose.Name = "menclose"
    Me.menclose.Size = New System.Drawing.Size(243, 22)
    Me.menclose.Text = "&Close"
    '
    'mensel
    '
    Me.mensel.AccessibleName = ""
    Me.mensel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menselall, Me.menselnone, Me.ToolStripSeparator5, Me.menselmarked, Me.menunsel, Me.ToolStripSeparator3, Me.menretain, Me.menlast})
    Me.mensel.Name = "mensel"
    Me.mensel.Size = New System.Drawing.Size(50, 20)
    Me.mensel.Text = "&Select"
    '
    'menselall
    '
    Me.menselall.Name = "menselall"
    Me.menselall.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
    Me.menselall.Size = New System.Drawing.Size(292, 22)
    Me.menselall.Text = "Select &All"
    '
    'menselnone
    '
    Me.menselnone.Name = "menselnone"
    Me.menselnone.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
    Me.menselnone.Size = New System.Drawing.Size(292, 22)
    Me.menselnone.Text = "Select &None"
    '
    'ToolStripSeparator5
    '
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    Me.ToolStripSeparator5.Size = New System.Drawing.Size(289, 6)
    '
    'menselmarked
    '
    Me.menselmarked.Name = "menselmarked"
    Me.menselmarked.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
    Me.menselmarked.Size = New System.Drawing.Size(292, 22)
    Me.menselmarked.Text = "Select &highlighted entries"
    '
    'menunsel
    '
    Me.menunsel.Name = "menunsel"
    Me.menunsel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
    Me.menunsel.Size = New System.Drawing.Size(292, 22)
    Me.menunsel.Text = "&UnSelect highlighted entries"
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(289, 6)
    '
    'menretain
    '
    Me.menretain.CheckOnClick = True
    Me.menretain.Name = "menretain"
    Me.menretain.Size = New System.Drawing.Size(292, 22)
    Me.menretain.Text = "&Retain selection after compare run"
    '
    'menlast
    '
    Me.menlast.Enabled = False
    Me.menlast.Name = "menlast"
    Me.menlast.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
    Me.menlast.Size = New System.Drawing.Size(292, 22)
    Me.menlast.Text = "Select Tables used in last compare"
    '
    'menviewT
    '
    Me.menviewT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menscript, Me.menscriptU, Me.menscriptI, Me.menscriptD, Me.mendiff})
    Me.menviewT.Name = "menviewT"
    Me.menviewT.Size = New System.Drawing.Size(44, 20)
    Me.menviewT.Text = "&View"
    '
    'menscript
    '
    Me.menscript.Name = "menscript"
    Me.menscript.Size = New System.Drawing.Size(149, 22)
    Me.menscript.Text = "&Script File"
    '
    'menscriptU
    '
    Me.menscriptU.Name = "menscriptU"
    Me.menscriptU.Size = New System.Drawing.Size(149, 22)
    Me.menscriptU.Text = "&Update Script"
    '
    'menscriptI
    '
    Me.menscriptI.Name = "menscriptI"
    Me.menscriptI.Size = New System.Drawing.Size(149, 22)
    Me.menscriptI.Text = "&Insert Script"
    '
    'menscriptD
    '
    Me.menscriptD.Name = "menscriptD"
    Me.menscriptD.Size = New System.Drawing.Size(149, 22)
    Me.menscriptD.Text = "&Delete Script"
    '
    'mendiff
    '
    Me.mendiff.Name = "mendiff"
    Me.mendiff.Size = New System.Drawing.Size(149, 22)
    Me.mendiff.Text = "Difference &File"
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
    Me.menhelp.Text = "&Help"
    '
    'btnvscript
    '
    Me.btnvscript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnvscript.BackColor = System.Drawing.SystemColors.Control
    Me.btnvscript.Location = New System.Drawing.Point(579, 7)
    Me.btnvscript.Name = "btnvscript"
    Me.btnvscript.Size = New System.Drawing.Size(88, 29)
    Me.btnvscript.TabIndex = 28
    Me.btnvscript.Text = "View Script"
    Me.btnvscript.UseVisualStyleBackColor = False
    Me.btnvscript.Visible = False
    '
    'btnrscript
    '
    Me.btnrscript.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnrscript.BackColor = System.Drawing.SystemColors.Control
    Me.btnrscript.Location = New System.Drawing.Point(693, 7)
    Me.btnrscript.Name = "btnrscript"
    Me.btnrscript.Size = New System.Drawing.Size(88, 29)
    Me.btnrscript.TabIndex = 29
    Me.btnrscript.Text = "Run Script"
    Me.btnrscript.UseVisualStyleBackColor = False
    Me.btnrscript.Visible = False
    '
    'pnlbot
    '
    Me.pnlbot.Controls.Add(Me.btnrscript)
    Me.pnlbot.Controls.Add(Me.btnvscript)
    Me.pnlbot.Controls.Add(Me.btnreset)
    Me.pnlbot.Controls.Add(Me.btnpause)
    Me.pnlbot.Controls.Add(Me.btnabort)
    Me.pnlbot.Controls.Add(Me.btnclose)
    Me.pnlbot.Controls.Add(Me.btnrpt)
    Me.pnlbot.Controls.Add(Me.btncomp)
    Me.pnlbot.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlbot.Location = New System.Drawing.Point(0, 545)
    Me.pnlbot.Name = "pnlbot"
    Me.pnlbot.Size = New System.Drawing.Size(924, 45)
    Me.pnlbot.TabIndex = 30
    '
    'dbadatacompM
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(924, 634)
    Me.Controls.Add(Me.pnlbot)
    Me.Controls.Add(Me.sc)
    Me.Controls.Add(Me.ss1)
    Me.Controls.Add(Me.ss2)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MainMenuStrip = Me.MenuStrip1
    Me.Name = "dbadatacompM"
    Me.Text = "Compare all Tables in Schema"
    Me.tc.ResumeLayout(False)
    Me.TabPage1.ResumeLayout(False)
    Me.TabPage1.PerformLayout()
    CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
    Me.cm.ResumeLayout(False)
    CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmr, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TabPage2.ResumeLayout(False)
    Me.TabPage2.PerformLayout()
    Me.pnlresync.ResumeLayout(False)
    Me.pnlresync.PerformLayout()
    CType(Me.xgopts, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DataRow1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ss2.ResumeLayout(False)
    Me.ss2.PerformLayout()
    Me.ss1.ResumeLayout(False)
    Me.ss1.PerformLayout()
    Me.sc.Panel1.ResumeLayout(False)
    Me.sc.Panel2.ResumeLayout(False)
    CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
    Me.sc.ResumeLayout(False)
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.pnlbot.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub

End Class
