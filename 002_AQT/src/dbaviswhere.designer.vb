<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaviswhere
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
        Dim Binding2 As Syncfusion.Windows.Forms.Diagram.Binding = New Syncfusion.Windows.Forms.Diagram.Binding()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaviswhere))
        Me.diag = New Syncfusion.Windows.Forms.Diagram.Controls.Diagram(Me.components)
        Me.diagmodel = New Syncfusion.Windows.Forms.Diagram.Model(Me.components)
        Me.oc = New Syncfusion.Windows.Forms.Diagram.Controls.OverviewControl(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtsql = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.mn = New System.Windows.Forms.MenuStrip()
        Me.menf = New System.Windows.Forms.ToolStripMenuItem()
        Me.menpp = New System.Windows.Forms.ToolStripMenuItem()
        Me.menp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mene = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mni = New System.Windows.Forms.ToolStripMenuItem()
        Me.mno = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnht = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblclause = New System.Windows.Forms.Label()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnin = New System.Windows.Forms.Button()
        Me.btnn = New System.Windows.Forms.Button()
        Me.bnto = New System.Windows.Forms.Button()
        CType(Me.diag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.mn.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'diag
        '
        Me.diag.BackColor = System.Drawing.Color.White
        Binding2.DefaultConnector = Nothing
        Binding2.DefaultNode = Nothing
        Binding2.Diagram = Me.diag
        Binding2.Id = Nothing
        Binding2.Label = CType(resources.GetObject("Binding2.Label"), System.Collections.Generic.List(Of String))
        Binding2.ParentId = Nothing
        Me.diag.Binding = Binding2
        Me.diag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.diag.Controller.Constraint = CType((Syncfusion.Windows.Forms.Diagram.Constraints.Resize Or Syncfusion.Windows.Forms.Diagram.Constraints.Move), Syncfusion.Windows.Forms.Diagram.Constraints)
        Me.diag.Controller.DefaultConnectorTool = Syncfusion.Windows.Forms.Diagram.ConnectorTool.OrgLineConnectorTool
        Me.diag.Controller.PasteOffset = New System.Drawing.SizeF(10.0!, 10.0!)
        Me.diag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.diag.EnableTouchMode = False
        Me.diag.HScroll = True
        Me.diag.LayoutManager = Nothing
        Me.diag.Location = New System.Drawing.Point(0, 0)
        Me.diag.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.diag.Model = Me.diagmodel
        Me.diag.Name = "diag"
        Me.diag.ScrollVirtualBounds = CType(resources.GetObject("diag.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diag.Size = New System.Drawing.Size(526, 430)
        Me.diag.SmartSizeBox = False
        Me.diag.TabIndex = 2
        Me.diag.Text = "Diagram1"
        Me.diag.View.BackgroundColor = System.Drawing.Color.White
        Me.diag.View.ClientRectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
        Me.diag.View.Controller = Me.diag.Controller
        Me.diag.View.Grid.MinPixelSpacing = 4.0!
        Me.diag.View.Grid.Visible = False
        Me.diag.View.ScrollVirtualBounds = CType(resources.GetObject("resource.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diag.View.ZoomType = Syncfusion.Windows.Forms.Diagram.ZoomType.Center
        Me.diag.VScroll = True
        '
        'diagmodel
        '
        Me.diagmodel.AlignmentType = Syncfusion.Windows.Forms.Diagram.AlignmentType.None
        Me.diagmodel.BackgroundStyle.PathBrushStyle = Syncfusion.Windows.Forms.Diagram.PathGradientBrushStyle.[Default]
        Me.diagmodel.BoundaryConstraintsEnabled = False
        CType(Me.diagmodel.DocumentScale, Syncfusion.Windows.Forms.Diagram.MeasureSize).DisplayName = "No Scale"
        Me.diagmodel.DocumentScale.Height = CType(1.0!, Single)
        Me.diagmodel.DocumentScale.Width = CType(1.0!, Single)
        Me.diagmodel.DocumentSize.Height = CType(1169.0!, Single)
        Me.diagmodel.DocumentSize.Width = CType(827.0!, Single)
        Me.diagmodel.LineStyle.DashPattern = Nothing
        Me.diagmodel.LineStyle.LineColor = System.Drawing.Color.Black
        Me.diagmodel.LogicalSize = New System.Drawing.SizeF(827.0!, 1169.0!)
        Me.diagmodel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.diagmodel.ShadowStyle.Color = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.diagmodel.ShadowStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(105, Byte), Integer))
        '
        'oc
        '
        Me.oc.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.oc.Diagram = Me.diag
        Me.oc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oc.ForeColor = System.Drawing.Color.Red
        Me.oc.Location = New System.Drawing.Point(0, 0)
        Me.oc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.oc.Name = "oc"
        Me.oc.Size = New System.Drawing.Size(273, 430)
        Me.oc.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Lavender
        Me.Panel2.Controls.Add(Me.txtsql)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 24)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(803, 111)
        Me.Panel2.TabIndex = 4
        '
        'txtsql
        '
        Me.txtsql.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtsql.Location = New System.Drawing.Point(0, 56)
        Me.txtsql.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsql.Multiline = True
        Me.txtsql.Name = "txtsql"
        Me.txtsql.ReadOnly = True
        Me.txtsql.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtsql.Size = New System.Drawing.Size(803, 55)
        Me.txtsql.TabIndex = 6
        Me.txtsql.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(156, 18)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(370, 20)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "This is a visual representation of your Where statement"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(13, 11)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(135, 30)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Visual Where"
        '
        'mn
        '
        Me.mn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menf, Me.mnv, Me.mnht})
        Me.mn.Location = New System.Drawing.Point(0, 0)
        Me.mn.Name = "mn"
        Me.mn.Size = New System.Drawing.Size(803, 24)
        Me.mn.TabIndex = 144
        Me.mn.Text = "MenuStrip1"
        '
        'menf
        '
        Me.menf.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menpp, Me.menp, Me.mene, Me.ToolStripSeparator1, Me.menc})
        Me.menf.Name = "menf"
        Me.menf.Size = New System.Drawing.Size(37, 20)
        Me.menf.Text = "File"
        '
        'menpp
        '
        Me.menpp.Name = "menpp"
        Me.menpp.Size = New System.Drawing.Size(206, 22)
        Me.menpp.Text = "Print Preview"
        '
        'menp
        '
        Me.menp.Name = "menp"
        Me.menp.Size = New System.Drawing.Size(206, 22)
        Me.menp.Text = "&Print Diagram"
        '
        'mene
        '
        Me.mene.Name = "mene"
        Me.mene.Size = New System.Drawing.Size(206, 22)
        Me.mene.Text = "&Export Diagram as Image"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(203, 6)
        '
        'menc
        '
        Me.menc.Name = "menc"
        Me.menc.Size = New System.Drawing.Size(206, 22)
        Me.menc.Text = "&Close"
        '
        'mnv
        '
        Me.mnv.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mni, Me.mno, Me.mnn, Me.mnp})
        Me.mnv.Name = "mnv"
        Me.mnv.Size = New System.Drawing.Size(44, 20)
        Me.mnv.Text = "View"
        '
        'mni
        '
        Me.mni.Name = "mni"
        Me.mni.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up), System.Windows.Forms.Keys)
        Me.mni.Size = New System.Drawing.Size(229, 22)
        Me.mni.Text = "Zoom In"
        '
        'mno
        '
        Me.mno.Name = "mno"
        Me.mno.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down), System.Windows.Forms.Keys)
        Me.mno.Size = New System.Drawing.Size(229, 22)
        Me.mno.Text = "Zoom Out"
        '
        'mnn
        '
        Me.mnn.Name = "mnn"
        Me.mnn.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnn.Size = New System.Drawing.Size(229, 22)
        Me.mnn.Text = "Zoom to Normal Size"
        '
        'mnp
        '
        Me.mnp.Name = "mnp"
        Me.mnp.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnp.Size = New System.Drawing.Size(229, 22)
        Me.mnp.Text = "Pan Mode"
        '
        'mnht
        '
        Me.mnht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnh})
        Me.mnht.Name = "mnht"
        Me.mnht.Size = New System.Drawing.Size(44, 20)
        Me.mnht.Text = "Help"
        '
        'mnh
        '
        Me.mnh.Name = "mnh"
        Me.mnh.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnh.Size = New System.Drawing.Size(118, 22)
        Me.mnh.Text = "Help"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblclause)
        Me.Panel3.Controls.Add(Me.btnclose)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 565)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(803, 39)
        Me.Panel3.TabIndex = 5
        '
        'lblclause
        '
        Me.lblclause.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblclause.Location = New System.Drawing.Point(3, 6)
        Me.lblclause.Name = "lblclause"
        Me.lblclause.Size = New System.Drawing.Size(623, 28)
        Me.lblclause.TabIndex = 2
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnclose.Location = New System.Drawing.Point(721, 6)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(70, 28)
        Me.btnclose.TabIndex = 0
        Me.btnclose.Text = "Close"
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 135)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.diag)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.oc)
        Me.SplitContainer1.Size = New System.Drawing.Size(803, 430)
        Me.SplitContainer1.SplitterDistance = 526
        Me.SplitContainer1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnin)
        Me.Panel1.Controls.Add(Me.btnn)
        Me.Panel1.Controls.Add(Me.bnto)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 397)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(273, 33)
        Me.Panel1.TabIndex = 4
        '
        'btnin
        '
        Me.btnin.Location = New System.Drawing.Point(6, 3)
        Me.btnin.Name = "btnin"
        Me.btnin.Size = New System.Drawing.Size(62, 25)
        Me.btnin.TabIndex = 1
        Me.btnin.Text = "Zoom In"
        Me.btnin.UseVisualStyleBackColor = True
        '
        'btnn
        '
        Me.btnn.Location = New System.Drawing.Point(153, 3)
        Me.btnn.Name = "btnn"
        Me.btnn.Size = New System.Drawing.Size(81, 25)
        Me.btnn.TabIndex = 3
        Me.btnn.Text = "Normal Size"
        Me.btnn.UseVisualStyleBackColor = True
        '
        'bnto
        '
        Me.bnto.Location = New System.Drawing.Point(74, 3)
        Me.bnto.Name = "bnto"
        Me.bnto.Size = New System.Drawing.Size(73, 25)
        Me.bnto.TabIndex = 2
        Me.bnto.Text = "Zoom Out"
        Me.bnto.UseVisualStyleBackColor = True
        '
        'dbaviswhere
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(803, 604)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.mn)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.mn
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "dbaviswhere"
        Me.Text = "Visual Where"
        CType(Me.diag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.diagmodel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.mn.ResumeLayout(False)
        Me.mn.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents diag As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    Friend WithEvents diagmodel As Syncfusion.Windows.Forms.Diagram.Model
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtsql As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents oc As Syncfusion.Windows.Forms.Diagram.Controls.OverviewControl
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnclose As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblclause As System.Windows.Forms.Label
    Friend WithEvents mn As System.Windows.Forms.MenuStrip
    Friend WithEvents menf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menpp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mno As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnin As System.Windows.Forms.Button
    Friend WithEvents btnn As System.Windows.Forms.Button
    Friend WithEvents bnto As System.Windows.Forms.Button
End Class
