<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbavisexplain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Binding1 As Syncfusion.Windows.Forms.Diagram.Binding = New Syncfusion.Windows.Forms.Diagram.Binding()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbavisexplain))
        Me.diag = New Syncfusion.Windows.Forms.Diagram.Controls.Diagram(Me.components)
        Me.diagmodel = New Syncfusion.Windows.Forms.Diagram.Model(Me.components)
        Me.tc = New System.Windows.Forms.TabControl()
        Me.tp1 = New System.Windows.Forms.TabPage()
        Me.sc = New System.Windows.Forms.SplitContainer()
        Me.sc2 = New System.Windows.Forms.SplitContainer()
        Me.xgex = New Xceed.Grid.GridControl()
        Me.cmbq = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnzoomin = New System.Windows.Forms.Button()
        Me.btnzoomout = New System.Windows.Forms.Button()
        Me.tp2 = New System.Windows.Forms.TabPage()
        Me.btnformat = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btncomm = New System.Windows.Forms.Button()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb0 = New System.Windows.Forms.RadioButton()
        Me.txtsql = New System.Windows.Forms.TextBox()
        Me.tp3 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btndelpack = New System.Windows.Forms.Button()
        Me.btnrefpack = New System.Windows.Forms.Button()
        Me.btndelexpl = New System.Windows.Forms.Button()
        Me.btnexplpack = New System.Windows.Forms.Button()
        Me.scpack = New System.Windows.Forms.SplitContainer()
        Me.xgpack = New Xceed.Grid.GridControl()
        Me.GroupByRow1 = New Xceed.Grid.GroupByRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.tspack = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtpack = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbexpl = New System.Windows.Forms.ComboBox()
        Me.comleft = New System.Windows.Forms.Button()
        Me.comright = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.stat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblcost = New System.Windows.Forms.Label()
        Me.btndelone = New System.Windows.Forms.Button()
        Me.btndealall = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprintprev = New System.Windows.Forms.ToolStripMenuItem()
        Me.menprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.menexpgrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.menexport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menzoomin = New System.Windows.Forms.ToolStripMenuItem()
        Me.menzoomout = New System.Windows.Forms.ToolStripMenuItem()
        Me.menzoomnormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mendb2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.menind = New System.Windows.Forms.ToolStripMenuItem()
        Me.menformat = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.diag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tc.SuspendLayout()
        Me.tp1.SuspendLayout()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc2.Panel1.SuspendLayout()
        Me.sc2.Panel2.SuspendLayout()
        Me.sc2.SuspendLayout()
        CType(Me.xgex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.tp2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tp3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.scpack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scpack.Panel1.SuspendLayout()
        Me.scpack.Panel2.SuspendLayout()
        Me.scpack.SuspendLayout()
        CType(Me.xgpack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.tspack.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'diag
        '
        Me.diag.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Binding1.DefaultConnector = Nothing
        Binding1.DefaultNode = Nothing
        Binding1.Diagram = Me.diag
        Binding1.Id = Nothing
        Binding1.Label = CType(resources.GetObject("Binding1.Label"), System.Collections.Generic.List(Of String))
        Binding1.ParentId = Nothing
        Me.diag.Binding = Binding1
        Me.diag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.diag.Controller.Constraint = CType(3, Syncfusion.Windows.Forms.Diagram.Constraints)
        Me.diag.Controller.DefaultConnectorTool = CType(5, Syncfusion.Windows.Forms.Diagram.ConnectorTool)
        Me.diag.Controller.PasteOffset = New System.Drawing.SizeF(10.0!, 10.0!)
        Me.diag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.diag.EnableTouchMode = False
        Me.diag.HScroll = True
        Me.diag.LayoutManager = Nothing
        Me.diag.Location = New System.Drawing.Point(0, 0)
        Me.diag.Model = Me.diagmodel
        Me.diag.Name = "diag"
        Me.diag.ScrollVirtualBounds = CType(resources.GetObject("diag.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diag.Size = New System.Drawing.Size(657, 384)
        Me.diag.SmartSizeBox = False
        Me.diag.TabIndex = 0
        Me.diag.Text = "Diagram1"
        Me.diag.View.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.diag.View.ClientRectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.diag.View.Controller = Me.diag.Controller
        Me.diag.View.Grid.MinPixelSpacing = 4.0!
        Me.diag.View.Grid.Visible = False
        Me.diag.View.ScrollVirtualBounds = CType(resources.GetObject("resource.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diag.View.ZoomType = CType(0, Syncfusion.Windows.Forms.Diagram.ZoomType)
        Me.diag.VScroll = True
        '
        'diagmodel
        '
        Me.diagmodel.AlignmentType = CType(0, Syncfusion.Windows.Forms.Diagram.AlignmentType)
        Me.diagmodel.BackgroundStyle.PathBrushStyle = CType(1, Syncfusion.Windows.Forms.Diagram.PathGradientBrushStyle)
        Me.diagmodel.DocumentScale.DisplayName = "No Scale"
        Me.diagmodel.DocumentScale.Height = 1.0!
        Me.diagmodel.DocumentScale.Width = 1.0!
        Me.diagmodel.DocumentSize.Height = 1169.0!
        Me.diagmodel.DocumentSize.Width = 827.0!
        Me.diagmodel.LineStyle.DashPattern = Nothing
        Me.diagmodel.LineStyle.LineColor = System.Drawing.Color.Black
        Me.diagmodel.LogicalSize = New System.Drawing.SizeF(827.0!, 1169.0!)
        Me.diagmodel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.diagmodel.ShadowStyle.Color = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.diagmodel.ShadowStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer))
        '
        'tc
        '
        Me.tc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tc.Controls.Add(Me.tp1)
        Me.tc.Controls.Add(Me.tp2)
        Me.tc.Controls.Add(Me.tp3)
        Me.tc.Location = New System.Drawing.Point(14, 73)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.Size = New System.Drawing.Size(948, 444)
        Me.tc.TabIndex = 2
        '
        'tp1
        '
        Me.tp1.Controls.Add(Me.sc)
        Me.tp1.Location = New System.Drawing.Point(4, 24)
        Me.tp1.Name = "tp1"
        Me.tp1.Padding = New System.Windows.Forms.Padding(3)
        Me.tp1.Size = New System.Drawing.Size(940, 416)
        Me.tp1.TabIndex = 0
        Me.tp1.Text = "Explain"
        Me.tp1.UseVisualStyleBackColor = True
        '
        'sc
        '
        Me.sc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc.Location = New System.Drawing.Point(10, 7)
        Me.sc.Name = "sc"
        '
        'sc.Panel1
        '
        Me.sc.Panel1.Controls.Add(Me.diag)
        '
        'sc.Panel2
        '
        Me.sc.Panel2.Controls.Add(Me.sc2)
        Me.sc.Size = New System.Drawing.Size(921, 386)
        Me.sc.SplitterDistance = 659
        Me.sc.SplitterWidth = 5
        Me.sc.TabIndex = 4
        '
        'sc2
        '
        Me.sc2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc2.Location = New System.Drawing.Point(0, 0)
        Me.sc2.Name = "sc2"
        Me.sc2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc2.Panel1
        '
        Me.sc2.Panel1.Controls.Add(Me.xgex)
        Me.sc2.Panel1.Controls.Add(Me.cmbq)
        '
        'sc2.Panel2
        '
        Me.sc2.Panel2.Controls.Add(Me.Panel2)
        Me.sc2.Size = New System.Drawing.Size(255, 384)
        Me.sc2.SplitterDistance = 97
        Me.sc2.SplitterWidth = 5
        Me.sc2.TabIndex = 26
        '
        'xgex
        '
        Me.xgex.BackgroundImageAlignment = System.Drawing.ContentAlignment.BottomRight
        Me.xgex.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xgex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgex.Location = New System.Drawing.Point(0, 23)
        Me.xgex.Name = "xgex"
        Me.xgex.Size = New System.Drawing.Size(255, 74)
        Me.xgex.TabIndex = 23
        '
        'cmbq
        '
        Me.cmbq.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbq.FormattingEnabled = True
        Me.cmbq.Location = New System.Drawing.Point(0, 0)
        Me.cmbq.Name = "cmbq"
        Me.cmbq.Size = New System.Drawing.Size(255, 23)
        Me.cmbq.TabIndex = 24
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.btnzoomin)
        Me.Panel2.Controls.Add(Me.btnzoomout)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 246)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(255, 36)
        Me.Panel2.TabIndex = 26
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(160, 2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 30)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Normal Size"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnzoomin
        '
        Me.btnzoomin.Location = New System.Drawing.Point(3, 2)
        Me.btnzoomin.Name = "btnzoomin"
        Me.btnzoomin.Size = New System.Drawing.Size(72, 30)
        Me.btnzoomin.TabIndex = 1
        Me.btnzoomin.Text = "Zoom In"
        Me.btnzoomin.UseVisualStyleBackColor = True
        '
        'btnzoomout
        '
        Me.btnzoomout.Location = New System.Drawing.Point(81, 2)
        Me.btnzoomout.Name = "btnzoomout"
        Me.btnzoomout.Size = New System.Drawing.Size(73, 30)
        Me.btnzoomout.TabIndex = 2
        Me.btnzoomout.Text = "Zoom Out"
        Me.btnzoomout.UseVisualStyleBackColor = True
        '
        'tp2
        '
        Me.tp2.Controls.Add(Me.btnformat)
        Me.tp2.Controls.Add(Me.GroupBox1)
        Me.tp2.Controls.Add(Me.txtsql)
        Me.tp2.Location = New System.Drawing.Point(4, 24)
        Me.tp2.Name = "tp2"
        Me.tp2.Padding = New System.Windows.Forms.Padding(3)
        Me.tp2.Size = New System.Drawing.Size(940, 416)
        Me.tp2.TabIndex = 2
        Me.tp2.Text = "SQL"
        Me.tp2.UseVisualStyleBackColor = True
        '
        'btnformat
        '
        Me.btnformat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnformat.Location = New System.Drawing.Point(892, 519)
        Me.btnformat.Name = "btnformat"
        Me.btnformat.Size = New System.Drawing.Size(103, 32)
        Me.btnformat.TabIndex = 4
        Me.btnformat.Text = "Format SQL"
        Me.btnformat.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btncomm)
        Me.GroupBox1.Controls.Add(Me.rb2)
        Me.GroupBox1.Controls.Add(Me.rb1)
        Me.GroupBox1.Controls.Add(Me.rb0)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 356)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(898, 54)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Show"
        '
        'btncomm
        '
        Me.btncomm.Location = New System.Drawing.Point(345, 15)
        Me.btncomm.Name = "btncomm"
        Me.btncomm.Size = New System.Drawing.Size(139, 32)
        Me.btncomm.TabIndex = 3
        Me.btncomm.Text = "Update Comments"
        Me.btncomm.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(240, 22)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(84, 19)
        Me.rb2.TabIndex = 2
        Me.rb2.Text = "Comments"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(104, 22)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(104, 19)
        Me.rb1.TabIndex = 1
        Me.rb1.Text = "Optimized SQL"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb0
        '
        Me.rb0.AutoSize = True
        Me.rb0.Checked = True
        Me.rb0.Location = New System.Drawing.Point(17, 22)
        Me.rb0.Name = "rb0"
        Me.rb0.Size = New System.Drawing.Size(46, 19)
        Me.rb0.TabIndex = 0
        Me.rb0.TabStop = True
        Me.rb0.Text = "SQL"
        Me.rb0.UseVisualStyleBackColor = True
        '
        'txtsql
        '
        Me.txtsql.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtsql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtsql.Location = New System.Drawing.Point(23, 25)
        Me.txtsql.Multiline = True
        Me.txtsql.Name = "txtsql"
        Me.txtsql.ReadOnly = True
        Me.txtsql.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtsql.Size = New System.Drawing.Size(898, 325)
        Me.txtsql.TabIndex = 0
        '
        'tp3
        '
        Me.tp3.Controls.Add(Me.Panel3)
        Me.tp3.Controls.Add(Me.scpack)
        Me.tp3.Location = New System.Drawing.Point(4, 24)
        Me.tp3.Name = "tp3"
        Me.tp3.Padding = New System.Windows.Forms.Padding(3)
        Me.tp3.Size = New System.Drawing.Size(940, 416)
        Me.tp3.TabIndex = 3
        Me.tp3.Text = "Explained Packages"
        Me.tp3.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btndelpack)
        Me.Panel3.Controls.Add(Me.btnrefpack)
        Me.Panel3.Controls.Add(Me.btndelexpl)
        Me.Panel3.Controls.Add(Me.btnexplpack)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(3, 358)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(934, 55)
        Me.Panel3.TabIndex = 25
        '
        'btndelpack
        '
        Me.btndelpack.Location = New System.Drawing.Point(723, 13)
        Me.btndelpack.Name = "btndelpack"
        Me.btndelpack.Size = New System.Drawing.Size(191, 29)
        Me.btndelpack.TabIndex = 3
        Me.btndelpack.Text = "Delete All Entries for Package"
        Me.btndelpack.UseVisualStyleBackColor = True
        '
        'btnrefpack
        '
        Me.btnrefpack.Location = New System.Drawing.Point(188, 13)
        Me.btnrefpack.Name = "btnrefpack"
        Me.btnrefpack.Size = New System.Drawing.Size(127, 29)
        Me.btnrefpack.TabIndex = 2
        Me.btnrefpack.Text = "Refresh"
        Me.btnrefpack.UseVisualStyleBackColor = True
        '
        'btndelexpl
        '
        Me.btndelexpl.Location = New System.Drawing.Point(549, 13)
        Me.btndelexpl.Name = "btndelexpl"
        Me.btndelexpl.Size = New System.Drawing.Size(139, 29)
        Me.btndelexpl.TabIndex = 1
        Me.btndelexpl.Text = "Delete Statement"
        Me.btndelexpl.UseVisualStyleBackColor = True
        '
        'btnexplpack
        '
        Me.btnexplpack.Location = New System.Drawing.Point(16, 13)
        Me.btnexplpack.Name = "btnexplpack"
        Me.btnexplpack.Size = New System.Drawing.Size(127, 29)
        Me.btnexplpack.TabIndex = 0
        Me.btnexplpack.Text = "Show Explain"
        Me.btnexplpack.UseVisualStyleBackColor = True
        '
        'scpack
        '
        Me.scpack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scpack.Location = New System.Drawing.Point(3, 3)
        Me.scpack.Name = "scpack"
        Me.scpack.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scpack.Panel1
        '
        Me.scpack.Panel1.Controls.Add(Me.xgpack)
        Me.scpack.Panel1.Controls.Add(Me.Panel4)
        '
        'scpack.Panel2
        '
        Me.scpack.Panel2.Controls.Add(Me.txtpack)
        Me.scpack.Size = New System.Drawing.Size(934, 410)
        Me.scpack.SplitterDistance = 287
        Me.scpack.SplitterWidth = 5
        Me.scpack.TabIndex = 24
        '
        'xgpack
        '
        Me.xgpack.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.xgpack.BackgroundImageAlignment = System.Drawing.ContentAlignment.BottomRight
        Me.xgpack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xgpack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgpack.FixedHeaderRows.Add(Me.GroupByRow1)
        Me.xgpack.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgpack.Location = New System.Drawing.Point(0, 36)
        Me.xgpack.Name = "xgpack"
        Me.xgpack.SideMargin.Visible = False
        Me.xgpack.Size = New System.Drawing.Size(934, 251)
        Me.xgpack.TabIndex = 23
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.ShowFixedColumnSplitter = CType(0, Xceed.Grid.ShowFixedColumnSplitter)
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(934, 36)
        Me.Panel4.TabIndex = 24
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.tspack)
        Me.Panel5.Location = New System.Drawing.Point(708, 2)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(224, 29)
        Me.Panel5.TabIndex = 3
        '
        'tspack
        '
        Me.tspack.Enabled = False
        Me.tspack.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.tspack.Location = New System.Drawing.Point(0, 0)
        Me.tspack.Name = "tspack"
        Me.tspack.Size = New System.Drawing.Size(224, 25)
        Me.tspack.TabIndex = 0
        Me.tspack.Text = "ToolStrip1"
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(13, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(500, 19)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "This shows the Packages which have been Explained. Click on Help for more info."
        '
        'txtpack
        '
        Me.txtpack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtpack.Location = New System.Drawing.Point(0, 0)
        Me.txtpack.Multiline = True
        Me.txtpack.Name = "txtpack"
        Me.txtpack.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtpack.Size = New System.Drawing.Size(934, 118)
        Me.txtpack.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select Plan"
        '
        'cmbexpl
        '
        Me.cmbexpl.FormattingEnabled = True
        Me.cmbexpl.Location = New System.Drawing.Point(99, 1)
        Me.cmbexpl.Name = "cmbexpl"
        Me.cmbexpl.Size = New System.Drawing.Size(257, 23)
        Me.cmbexpl.TabIndex = 4
        '
        'comleft
        '
        Me.comleft.BackColor = System.Drawing.SystemColors.Control
        Me.comleft.Cursor = System.Windows.Forms.Cursors.Default
        Me.comleft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comleft.Location = New System.Drawing.Point(364, 0)
        Me.comleft.Name = "comleft"
        Me.comleft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comleft.Size = New System.Drawing.Size(20, 24)
        Me.comleft.TabIndex = 10
        Me.comleft.Text = "<"
        Me.comleft.UseVisualStyleBackColor = True
        '
        'comright
        '
        Me.comright.BackColor = System.Drawing.SystemColors.Control
        Me.comright.Cursor = System.Windows.Forms.Cursors.Default
        Me.comright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comright.Location = New System.Drawing.Point(387, 0)
        Me.comright.Name = "comright"
        Me.comright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comright.Size = New System.Drawing.Size(20, 24)
        Me.comright.TabIndex = 11
        Me.comright.Text = ">"
        Me.comright.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stat})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 565)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(976, 22)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'stat
        '
        Me.stat.Name = "stat"
        Me.stat.Size = New System.Drawing.Size(959, 17)
        Me.stat.Spring = True
        Me.stat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblcost
        '
        Me.lblcost.AutoSize = True
        Me.lblcost.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcost.ForeColor = System.Drawing.Color.Blue
        Me.lblcost.Location = New System.Drawing.Point(14, 29)
        Me.lblcost.Name = "lblcost"
        Me.lblcost.Size = New System.Drawing.Size(194, 24)
        Me.lblcost.TabIndex = 13
        Me.lblcost.Text = "Total Cost for Query is"
        '
        'btndelone
        '
        Me.btndelone.BackColor = System.Drawing.SystemColors.Control
        Me.btndelone.Cursor = System.Windows.Forms.Cursors.Default
        Me.btndelone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btndelone.Location = New System.Drawing.Point(414, -1)
        Me.btndelone.Name = "btndelone"
        Me.btndelone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btndelone.Size = New System.Drawing.Size(122, 29)
        Me.btndelone.TabIndex = 14
        Me.btndelone.Text = "Delete this Plan"
        Me.btndelone.UseVisualStyleBackColor = True
        '
        'btndealall
        '
        Me.btndealall.BackColor = System.Drawing.SystemColors.Control
        Me.btndealall.Cursor = System.Windows.Forms.Cursors.Default
        Me.btndealall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btndealall.Location = New System.Drawing.Point(546, -1)
        Me.btndealall.Name = "btndealall"
        Me.btndealall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btndealall.Size = New System.Drawing.Size(169, 29)
        Me.btndealall.TabIndex = 15
        Me.btndealall.Text = "Delete all Plans except this"
        Me.btndealall.UseVisualStyleBackColor = True
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfile, Me.ViewToolStripMenuItem, Me.mendb2, Me.HelpToolStripMenuItem})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(976, 24)
        Me.MainMenu1.TabIndex = 16
        Me.MainMenu1.Text = "MenuStrip1"
        '
        'menfile
        '
        Me.menfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menprintprev, Me.menprint, Me.menexpgrid, Me.menexport, Me.ToolStripSeparator1, Me.menclose})
        Me.menfile.Name = "menfile"
        Me.menfile.Size = New System.Drawing.Size(37, 20)
        Me.menfile.Text = "File"
        '
        'menprintprev
        '
        Me.menprintprev.Name = "menprintprev"
        Me.menprintprev.Size = New System.Drawing.Size(206, 22)
        Me.menprintprev.Text = "Print Preview"
        '
        'menprint
        '
        Me.menprint.Name = "menprint"
        Me.menprint.Size = New System.Drawing.Size(206, 22)
        Me.menprint.Text = "Print Diagram"
        '
        'menexpgrid
        '
        Me.menexpgrid.Name = "menexpgrid"
        Me.menexpgrid.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.menexpgrid.Size = New System.Drawing.Size(206, 22)
        Me.menexpgrid.Text = "Export Grid"
        '
        'menexport
        '
        Me.menexport.Name = "menexport"
        Me.menexport.Size = New System.Drawing.Size(206, 22)
        Me.menexport.Text = "Export Diagram as Image"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(203, 6)
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(206, 22)
        Me.menclose.Text = "Close"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menzoomin, Me.menzoomout, Me.menzoomnormal, Me.menpan})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'menzoomin
        '
        Me.menzoomin.Name = "menzoomin"
        Me.menzoomin.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.menzoomin.Size = New System.Drawing.Size(228, 22)
        Me.menzoomin.Text = "Zoom In"
        '
        'menzoomout
        '
        Me.menzoomout.Name = "menzoomout"
        Me.menzoomout.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.menzoomout.Size = New System.Drawing.Size(228, 22)
        Me.menzoomout.Text = "Zoom Out"
        '
        'menzoomnormal
        '
        Me.menzoomnormal.Name = "menzoomnormal"
        Me.menzoomnormal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.menzoomnormal.Size = New System.Drawing.Size(228, 22)
        Me.menzoomnormal.Text = "Zoom to Normal size"
        '
        'menpan
        '
        Me.menpan.Name = "menpan"
        Me.menpan.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.menpan.Size = New System.Drawing.Size(228, 22)
        Me.menpan.Text = "Pan Mode"
        '
        'mendb2
        '
        Me.mendb2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menind, Me.menformat})
        Me.mendb2.Name = "mendb2"
        Me.mendb2.Size = New System.Drawing.Size(40, 20)
        Me.mendb2.Text = "Db2"
        Me.mendb2.Visible = False
        '
        'menind
        '
        Me.menind.Name = "menind"
        Me.menind.Size = New System.Drawing.Size(191, 22)
        Me.menind.Text = "Run Index Advisor"
        '
        'menformat
        '
        Me.menformat.Name = "menformat"
        Me.menformat.Size = New System.Drawing.Size(191, 22)
        Me.menformat.Text = "Run Explain Formatter"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menhelp})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'menhelp
        '
        Me.menhelp.Name = "menhelp"
        Me.menhelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menhelp.Size = New System.Drawing.Size(118, 22)
        Me.menhelp.Text = "Help"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.comleft)
        Me.Panel1.Controls.Add(Me.btndealall)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btndelone)
        Me.Panel1.Controls.Add(Me.cmbexpl)
        Me.Panel1.Controls.Add(Me.comright)
        Me.Panel1.Location = New System.Drawing.Point(14, 525)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(724, 30)
        Me.Panel1.TabIndex = 17
        '
        'dbavisexplain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(976, 587)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblcost)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.tc)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "dbavisexplain"
        Me.Text = "Visual Explain"
        CType(Me.diag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tc.ResumeLayout(False)
        Me.tp1.ResumeLayout(False)
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.sc2.Panel1.ResumeLayout(False)
        Me.sc2.Panel2.ResumeLayout(False)
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc2.ResumeLayout(False)
        CType(Me.xgex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.tp2.ResumeLayout(False)
        Me.tp2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tp3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.scpack.Panel1.ResumeLayout(False)
        Me.scpack.Panel2.ResumeLayout(False)
        Me.scpack.Panel2.PerformLayout()
        CType(Me.scpack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scpack.ResumeLayout(False)
        CType(Me.xgpack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.tspack.ResumeLayout(False)
        Me.tspack.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents diag As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    Friend WithEvents diagmodel As Syncfusion.Windows.Forms.Diagram.Model
    Friend WithEvents btnzoomin As System.Windows.Forms.Button
    Friend WithEvents btnzoomout As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbexpl As System.Windows.Forms.ComboBox
    Public WithEvents comleft As System.Windows.Forms.Button
    Public WithEvents comright As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sc As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tp2 As System.Windows.Forms.TabPage
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtsql As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btncomm As System.Windows.Forms.Button
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb0 As System.Windows.Forms.RadioButton
    Private WithEvents xgex As Xceed.Grid.GridControl
    Friend WithEvents cmbq As System.Windows.Forms.ComboBox
    Friend WithEvents btnformat As System.Windows.Forms.Button
    Friend WithEvents lblcost As System.Windows.Forms.Label
    Public WithEvents btndelone As System.Windows.Forms.Button
    Public WithEvents btndealall As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menexport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menprintprev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menzoomin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menzoomout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menzoomnormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents sc2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents menpan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tp3 As System.Windows.Forms.TabPage
    Private WithEvents xgpack As Xceed.Grid.GridControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents scpack As System.Windows.Forms.SplitContainer
    Friend WithEvents txtpack As System.Windows.Forms.TextBox
    Friend WithEvents btnexplpack As System.Windows.Forms.Button
    Friend WithEvents btndelexpl As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnrefpack As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents tspack As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
    Friend WithEvents btndelpack As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menexpgrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mendb2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menformat As System.Windows.Forms.ToolStripMenuItem
End Class
