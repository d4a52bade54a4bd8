Friend Partial Class admconfig
    Inherits System.Windows.Forms.Form

    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents txtsquery As System.Windows.Forms.TextBox
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents txtddl As System.Windows.Forms.TextBox
    Public WithEvents _ss_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensaveas As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreload As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mengen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mensaveas = New System.Windows.Forms.ToolStripMenuItem()
        Me.menreload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.comadd = New System.Windows.Forms.Button()
        Me.comdel = New System.Windows.Forms.Button()
        Me.comup = New System.Windows.Forms.Button()
        Me.comdown = New System.Windows.Forms.Button()
        Me.ss = New System.Windows.Forms.TabControl()
        Me._ss_TabPage0 = New System.Windows.Forms.TabPage()
        Me._ss_TabPage1 = New System.Windows.Forms.TabPage()
        Me._ss_TabPage2 = New System.Windows.Forms.TabPage()
        Me._ss_TabPage3 = New System.Windows.Forms.TabPage()
        Me.cmbotype = New System.Windows.Forms.ComboBox()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage6 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage7 = New System.Windows.Forms.TabPage()
        Me._SSTab1_TabPage8 = New System.Windows.Forms.TabPage()
        Me.xgact = New Xceed.Grid.GridControl()
        Me.xgact_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.xginfo = New Xceed.Grid.GridControl()
        Me.xginfo_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow2 = New Xceed.Grid.ColumnManagerRow()
        Me.xgquery = New Xceed.Grid.GridControl()
        Me.xgquery_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow3 = New Xceed.Grid.ColumnManagerRow()
        Me.xgsquery = New Xceed.Grid.GridControl()
        Me.xgsquery_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow4 = New Xceed.Grid.ColumnManagerRow()
        Me.xgddl = New Xceed.Grid.GridControl()
        Me.xgddl_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow5 = New Xceed.Grid.ColumnManagerRow()
        Me.xgparm = New Xceed.Grid.GridControl()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow6 = New Xceed.Grid.ColumnManagerRow()
        Me.xgmon = New Xceed.Grid.GridControl()
        Me.xgmon_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow7 = New Xceed.Grid.ColumnManagerRow()
        Me.xgcols = New Xceed.Grid.GridControl()
        Me.xgcols_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow8 = New Xceed.Grid.ColumnManagerRow()
        Me.xgqueries = New Xceed.Grid.GridControl()
        Me.xgqueries_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow9 = New Xceed.Grid.ColumnManagerRow()
        Me.xgsql = New Xceed.Grid.GridControl()
        Me.xgsql_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow10 = New Xceed.Grid.ColumnManagerRow()
        Me.xgsect = New Xceed.Grid.GridControl()
        Me.xgsect_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow11 = New Xceed.Grid.ColumnManagerRow()
        Me.xgsub = New Xceed.Grid.GridControl()
        Me.xgsub_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow12 = New Xceed.Grid.ColumnManagerRow()
        Me.xgrel = New Xceed.Grid.GridControl()
        Me.xgrel_drt = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow13 = New Xceed.Grid.ColumnManagerRow()
        Me.txtquery = New System.Windows.Forms.TextBox()
        Me.txtsquery = New System.Windows.Forms.TextBox()
        Me.txtddl = New System.Windows.Forms.TextBox()
        Me.MainMenu1.SuspendLayout()
        Me.statmsg.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ss.SuspendLayout()
        Me._ss_TabPage0.SuspendLayout()
        Me._ss_TabPage1.SuspendLayout()
        Me._ss_TabPage2.SuspendLayout()
        Me._ss_TabPage3.SuspendLayout()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        Me._SSTab1_TabPage5.SuspendLayout()
        Me._SSTab1_TabPage6.SuspendLayout()
        Me._SSTab1_TabPage7.SuspendLayout()
        Me._SSTab1_TabPage8.SuspendLayout()
        CType(Me.xgact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgact_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xginfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xginfo_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgquery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgquery_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsquery, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsquery_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgddl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgddl_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgparm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgmon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgmon_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgqueries, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgqueries_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsql, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsql_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsect_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgsub_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgrel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xgrel_drt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menf})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(984, 24)
        Me.MainMenu1.TabIndex = 3
        '
        'menf
        '
        Me.menf.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mengen, Me.mensaveas, Me.menreload, Me.mencopy, Me.menexit})
        Me.menf.Name = "menf"
        Me.menf.Size = New System.Drawing.Size(37, 20)
        Me.menf.Text = "&File"
        '
        'mengen
        '
        Me.mengen.Name = "mengen"
        Me.mengen.Size = New System.Drawing.Size(200, 22)
        Me.mengen.Text = "&Generate Config Files"
        '
        'mensaveas
        '
        Me.mensaveas.Name = "mensaveas"
        Me.mensaveas.Size = New System.Drawing.Size(200, 22)
        Me.mensaveas.Text = "Save &As..."
        '
        'menreload
        '
        Me.menreload.Name = "menreload"
        Me.menreload.Size = New System.Drawing.Size(200, 22)
        Me.menreload.Text = "&Reload"
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.Size = New System.Drawing.Size(200, 22)
        Me.mencopy.Text = "&Copy Entry From..."
        '
        'menexit
        '
        Me.menexit.Name = "menexit"
        Me.menexit.Size = New System.Drawing.Size(200, 22)
        Me.menexit.Text = "E&xit"
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl})
        Me.statmsg.Location = New System.Drawing.Point(0, 639)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(984, 22)
        Me.statmsg.TabIndex = 2
        '
        'tsl
        '
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(969, 17)
        Me.tsl.Spring = True
        Me.tsl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.comadd)
        Me.Panel1.Controls.Add(Me.comdel)
        Me.Panel1.Controls.Add(Me.comup)
        Me.Panel1.Controls.Add(Me.comdown)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(0, 603)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(984, 36)
        Me.Panel1.TabIndex = 1
        '
        'comadd
        '
        Me.comadd.Location = New System.Drawing.Point(6, 5)
        Me.comadd.Name = "comadd"
        Me.comadd.Size = New System.Drawing.Size(200, 27)
        Me.comadd.TabIndex = 0
        Me.comadd.Text = "Add row"
        Me.ToolTip1.SetToolTip(Me.comadd, "Add a row to the current grid")
        Me.comadd.UseVisualStyleBackColor = True
        '
        'comdel
        '
        Me.comdel.Location = New System.Drawing.Point(212, 5)
        Me.comdel.Name = "comdel"
        Me.comdel.Size = New System.Drawing.Size(200, 27)
        Me.comdel.TabIndex = 1
        Me.comdel.Text = "Delete row"
        Me.ToolTip1.SetToolTip(Me.comdel, "Delete the current row of the current grid")
        Me.comdel.UseVisualStyleBackColor = True
        '
        'comup
        '
        Me.comup.Location = New System.Drawing.Point(418, 5)
        Me.comup.Name = "comup"
        Me.comup.Size = New System.Drawing.Size(60, 27)
        Me.comup.TabIndex = 2
        Me.comup.Text = "Up"
        Me.ToolTip1.SetToolTip(Me.comup, "Move row up")
        Me.comup.UseVisualStyleBackColor = True
        '
        'comdown
        '
        Me.comdown.Location = New System.Drawing.Point(484, 5)
        Me.comdown.Name = "comdown"
        Me.comdown.Size = New System.Drawing.Size(60, 27)
        Me.comdown.TabIndex = 3
        Me.comdown.Text = "Down"
        Me.ToolTip1.SetToolTip(Me.comdown, "Move row down")
        Me.comdown.UseVisualStyleBackColor = True
        '
        'ss
        '
        Me.ss.Controls.Add(Me._ss_TabPage0)
        Me.ss.Controls.Add(Me._ss_TabPage1)
        Me.ss.Controls.Add(Me._ss_TabPage2)
        Me.ss.Controls.Add(Me._ss_TabPage3)
        Me.ss.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ss.Location = New System.Drawing.Point(0, 24)
        Me.ss.Name = "ss"
        Me.ss.SelectedIndex = 0
        Me.ss.Size = New System.Drawing.Size(984, 579)
        Me.ss.TabIndex = 0
        '
        '_ss_TabPage0
        '
        Me._ss_TabPage0.Controls.Add(Me.SSTab1)
        Me._ss_TabPage0.Controls.Add(Me.xgact)
        Me._ss_TabPage0.Controls.Add(Me.cmbotype)
        Me._ss_TabPage0.Location = New System.Drawing.Point(4, 24)
        Me._ss_TabPage0.Name = "_ss_TabPage0"
        Me._ss_TabPage0.Size = New System.Drawing.Size(976, 551)
        Me._ss_TabPage0.TabIndex = 0
        Me._ss_TabPage0.Text = "Actions"
        Me._ss_TabPage0.UseVisualStyleBackColor = True
        '
        '_ss_TabPage1
        '
        Me._ss_TabPage1.Controls.Add(Me.xgquery)
        Me._ss_TabPage1.Controls.Add(Me.txtquery)
        Me._ss_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me._ss_TabPage1.Name = "_ss_TabPage1"
        Me._ss_TabPage1.Size = New System.Drawing.Size(976, 551)
        Me._ss_TabPage1.TabIndex = 1
        Me._ss_TabPage1.Text = "Queries"
        Me._ss_TabPage1.UseVisualStyleBackColor = True
        '
        '_ss_TabPage2
        '
        Me._ss_TabPage2.Controls.Add(Me.xgsquery)
        Me._ss_TabPage2.Controls.Add(Me.txtsquery)
        Me._ss_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me._ss_TabPage2.Name = "_ss_TabPage2"
        Me._ss_TabPage2.Size = New System.Drawing.Size(976, 551)
        Me._ss_TabPage2.TabIndex = 2
        Me._ss_TabPage2.Text = "System Queries"
        Me._ss_TabPage2.UseVisualStyleBackColor = True
        '
        '_ss_TabPage3
        '
        Me._ss_TabPage3.Controls.Add(Me.xgddl)
        Me._ss_TabPage3.Controls.Add(Me.txtddl)
        Me._ss_TabPage3.Location = New System.Drawing.Point(4, 24)
        Me._ss_TabPage3.Name = "_ss_TabPage3"
        Me._ss_TabPage3.Size = New System.Drawing.Size(976, 551)
        Me._ss_TabPage3.TabIndex = 3
        Me._ss_TabPage3.Text = "DDL"
        Me._ss_TabPage3.UseVisualStyleBackColor = True
        '
        'cmbotype
        '
        Me.cmbotype.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbotype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbotype.Location = New System.Drawing.Point(0, 0)
        Me.cmbotype.Name = "cmbotype"
        Me.cmbotype.Size = New System.Drawing.Size(976, 23)
        Me.cmbotype.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cmbotype, "Object type whose actions are shown")
        '
        'xgact
        '
        Me.xgact.DataRowTemplate = Me.xgact_drt
        Me.xgact.Dock = System.Windows.Forms.DockStyle.Top
        Me.xgact.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgact.Location = New System.Drawing.Point(0, 23)
        Me.xgact.Name = "xgact"
        Me.xgact.Size = New System.Drawing.Size(976, 220)
        Me.xgact.TabIndex = 1
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage5)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage6)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage7)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage8)
        Me.SSTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SSTab1.Location = New System.Drawing.Point(0, 243)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(976, 308)
        Me.SSTab1.TabIndex = 2
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.xginfo)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Info"
        Me._SSTab1_TabPage0.UseVisualStyleBackColor = True
        '
        'xginfo
        '
        Me.xginfo.DataRowTemplate = Me.xginfo_drt
        Me.xginfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xginfo.FixedHeaderRows.Add(Me.ColumnManagerRow2)
        Me.xginfo.Location = New System.Drawing.Point(0, 0)
        Me.xginfo.Name = "xginfo"
        Me.xginfo.Size = New System.Drawing.Size(968, 280)
        Me.xginfo.TabIndex = 0
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.xgcols)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Parameters"
        Me._SSTab1_TabPage1.UseVisualStyleBackColor = True
        '
        'xgcols
        '
        Me.xgcols.DataRowTemplate = Me.xgcols_drt
        Me.xgcols.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgcols.FixedHeaderRows.Add(Me.ColumnManagerRow8)
        Me.xgcols.Location = New System.Drawing.Point(0, 0)
        Me.xgcols.Name = "xgcols"
        Me.xgcols.Size = New System.Drawing.Size(968, 280)
        Me.xgcols.TabIndex = 0
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.xgqueries)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Queries"
        Me._SSTab1_TabPage2.UseVisualStyleBackColor = True
        '
        'xgqueries
        '
        Me.xgqueries.DataRowTemplate = Me.xgqueries_drt
        Me.xgqueries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgqueries.FixedHeaderRows.Add(Me.ColumnManagerRow9)
        Me.xgqueries.Location = New System.Drawing.Point(0, 0)
        Me.xgqueries.Name = "xgqueries"
        Me.xgqueries.Size = New System.Drawing.Size(968, 280)
        Me.xgqueries.TabIndex = 0
        '
        '_SSTab1_TabPage3
        '
        Me._SSTab1_TabPage3.Controls.Add(Me.xgsql)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "SQL"
        Me._SSTab1_TabPage3.UseVisualStyleBackColor = True
        '
        'xgsql
        '
        Me.xgsql.DataRowTemplate = Me.xgsql_drt
        Me.xgsql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgsql.FixedHeaderRows.Add(Me.ColumnManagerRow10)
        Me.xgsql.Location = New System.Drawing.Point(0, 0)
        Me.xgsql.Name = "xgsql"
        Me.xgsql.Size = New System.Drawing.Size(968, 280)
        Me.xgsql.TabIndex = 0
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.Controls.Add(Me.xgsect)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "Sections"
        Me._SSTab1_TabPage4.UseVisualStyleBackColor = True
        '
        'xgsect
        '
        Me.xgsect.DataRowTemplate = Me.xgsect_drt
        Me.xgsect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgsect.FixedHeaderRows.Add(Me.ColumnManagerRow11)
        Me.xgsect.Location = New System.Drawing.Point(0, 0)
        Me.xgsect.Name = "xgsect"
        Me.xgsect.Size = New System.Drawing.Size(968, 280)
        Me.xgsect.TabIndex = 0
        '
        '_SSTab1_TabPage5
        '
        Me._SSTab1_TabPage5.Controls.Add(Me.xgsub)
        Me._SSTab1_TabPage5.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage5.Name = "_SSTab1_TabPage5"
        Me._SSTab1_TabPage5.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage5.TabIndex = 5
        Me._SSTab1_TabPage5.Text = "Sub Objects"
        Me._SSTab1_TabPage5.UseVisualStyleBackColor = True
        '
        'xgsub
        '
        Me.xgsub.DataRowTemplate = Me.xgsub_drt
        Me.xgsub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgsub.FixedHeaderRows.Add(Me.ColumnManagerRow12)
        Me.xgsub.Location = New System.Drawing.Point(0, 0)
        Me.xgsub.Name = "xgsub"
        Me.xgsub.Size = New System.Drawing.Size(968, 280)
        Me.xgsub.TabIndex = 0
        '
        '_SSTab1_TabPage6
        '
        Me._SSTab1_TabPage6.Controls.Add(Me.xgrel)
        Me._SSTab1_TabPage6.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage6.Name = "_SSTab1_TabPage6"
        Me._SSTab1_TabPage6.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage6.TabIndex = 6
        Me._SSTab1_TabPage6.Text = "Related Objects"
        Me._SSTab1_TabPage6.UseVisualStyleBackColor = True
        '
        'xgrel
        '
        Me.xgrel.DataRowTemplate = Me.xgrel_drt
        Me.xgrel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgrel.FixedHeaderRows.Add(Me.ColumnManagerRow13)
        Me.xgrel.Location = New System.Drawing.Point(0, 0)
        Me.xgrel.Name = "xgrel"
        Me.xgrel.Size = New System.Drawing.Size(968, 280)
        Me.xgrel.TabIndex = 0
        '
        '_SSTab1_TabPage7
        '
        Me._SSTab1_TabPage7.Controls.Add(Me.xgmon)
        Me._SSTab1_TabPage7.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage7.Name = "_SSTab1_TabPage7"
        Me._SSTab1_TabPage7.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage7.TabIndex = 7
        Me._SSTab1_TabPage7.Text = "Monitor"
        Me._SSTab1_TabPage7.UseVisualStyleBackColor = True
        '
        'xgmon
        '
        Me.xgmon.DataRowTemplate = Me.xgmon_drt
        Me.xgmon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgmon.FixedHeaderRows.Add(Me.ColumnManagerRow7)
        Me.xgmon.Location = New System.Drawing.Point(0, 0)
        Me.xgmon.Name = "xgmon"
        Me.xgmon.Size = New System.Drawing.Size(968, 280)
        Me.xgmon.TabIndex = 0
        '
        '_SSTab1_TabPage8
        '
        Me._SSTab1_TabPage8.Controls.Add(Me.xgparm)
        Me._SSTab1_TabPage8.Location = New System.Drawing.Point(4, 24)
        Me._SSTab1_TabPage8.Name = "_SSTab1_TabPage8"
        Me._SSTab1_TabPage8.Size = New System.Drawing.Size(968, 280)
        Me._SSTab1_TabPage8.TabIndex = 8
        Me._SSTab1_TabPage8.Text = "Action Parms"
        Me._SSTab1_TabPage8.UseVisualStyleBackColor = True
        '
        'xgparm
        '
        Me.xgparm.DataRowTemplate = Me.dataRowTemplate1
        Me.xgparm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgparm.FixedHeaderRows.Add(Me.ColumnManagerRow6)
        Me.xgparm.Location = New System.Drawing.Point(0, 0)
        Me.xgparm.Name = "xgparm"
        Me.xgparm.Size = New System.Drawing.Size(968, 280)
        Me.xgparm.TabIndex = 0
        '
        'xgquery
        '
        Me.xgquery.DataRowTemplate = Me.xgquery_drt
        Me.xgquery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgquery.FixedHeaderRows.Add(Me.ColumnManagerRow3)
        Me.xgquery.Location = New System.Drawing.Point(0, 0)
        Me.xgquery.Name = "xgquery"
        Me.xgquery.Size = New System.Drawing.Size(976, 391)
        Me.xgquery.TabIndex = 0
        '
        'txtquery
        '
        Me.txtquery.AcceptsReturn = True
        Me.txtquery.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtquery.Location = New System.Drawing.Point(0, 391)
        Me.txtquery.Multiline = True
        Me.txtquery.Name = "txtquery"
        Me.txtquery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtquery.Size = New System.Drawing.Size(976, 160)
        Me.txtquery.TabIndex = 1
        Me.txtquery.WordWrap = False
        Me.ToolTip1.SetToolTip(Me.txtquery, "Double-click to edit in a larger window")
        '
        'xgsquery
        '
        Me.xgsquery.DataRowTemplate = Me.xgsquery_drt
        Me.xgsquery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgsquery.FixedHeaderRows.Add(Me.ColumnManagerRow4)
        Me.xgsquery.Location = New System.Drawing.Point(0, 0)
        Me.xgsquery.Name = "xgsquery"
        Me.xgsquery.Size = New System.Drawing.Size(976, 391)
        Me.xgsquery.TabIndex = 0
        '
        'txtsquery
        '
        Me.txtsquery.AcceptsReturn = True
        Me.txtsquery.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtsquery.Location = New System.Drawing.Point(0, 391)
        Me.txtsquery.Multiline = True
        Me.txtsquery.Name = "txtsquery"
        Me.txtsquery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtsquery.Size = New System.Drawing.Size(976, 160)
        Me.txtsquery.TabIndex = 1
        Me.txtsquery.WordWrap = False
        '
        'xgddl
        '
        Me.xgddl.DataRowTemplate = Me.xgddl_drt
        Me.xgddl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgddl.FixedHeaderRows.Add(Me.ColumnManagerRow5)
        Me.xgddl.Location = New System.Drawing.Point(0, 0)
        Me.xgddl.Name = "xgddl"
        Me.xgddl.Size = New System.Drawing.Size(976, 391)
        Me.xgddl.TabIndex = 0
        '
        'txtddl
        '
        Me.txtddl.AcceptsReturn = True
        Me.txtddl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtddl.Location = New System.Drawing.Point(0, 391)
        Me.txtddl.Multiline = True
        Me.txtddl.Name = "txtddl"
        Me.txtddl.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtddl.Size = New System.Drawing.Size(976, 160)
        Me.txtddl.TabIndex = 1
        Me.txtddl.WordWrap = False
        Me.ToolTip1.SetToolTip(Me.txtddl, "Double-click to edit in a larger window")
        '
        'admconfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(984, 661)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "admconfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "Administration Configuration"
        CType(Me.xgact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgact_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xginfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xginfo_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgquery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgquery_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsquery, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsquery_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgddl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgddl_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgparm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgmon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgmon_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgcols_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgqueries, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgqueries_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsql, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsql_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsect_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgsub_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgrel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xgrel_drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage5.ResumeLayout(False)
        Me._SSTab1_TabPage6.ResumeLayout(False)
        Me._SSTab1_TabPage7.ResumeLayout(False)
        Me._SSTab1_TabPage8.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me._ss_TabPage0.ResumeLayout(False)
        Me._ss_TabPage1.ResumeLayout(False)
        Me._ss_TabPage1.PerformLayout()
        Me._ss_TabPage2.ResumeLayout(False)
        Me._ss_TabPage2.PerformLayout()
        Me._ss_TabPage3.ResumeLayout(False)
        Me._ss_TabPage3.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
