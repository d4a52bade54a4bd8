<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbarowcol
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents lstvals As System.Windows.Forms.ListBox
    Public WithEvents comex As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comvals As System.Windows.Forms.Button
    Public WithEvents comreturn As System.Windows.Forms.Button
    Public WithEvents _statcol_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents _statcol_Panel2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents _statcol_Panel3 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statcol As System.Windows.Forms.StatusStrip
    Public WithEvents _statmsg_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents txtvalue As System.Windows.Forms.TextBox
    Public WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menedit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreload As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstvals = New System.Windows.Forms.ListBox
        Me.comex = New System.Windows.Forms.Button
        Me.comabort = New System.Windows.Forms.Button
        Me.comvals = New System.Windows.Forms.Button
        Me.comreturn = New System.Windows.Forms.Button
        Me.statcol = New System.Windows.Forms.StatusStrip
        Me._statcol_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me._statcol_Panel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me._statcol_Panel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.statmsg = New System.Windows.Forms.StatusStrip
        Me._statmsg_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.txtvalue = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem
        Me.menedit = New System.Windows.Forms.ToolStripMenuItem
        Me.menSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mencut = New System.Windows.Forms.ToolStripMenuItem
        Me.mencopy = New System.Windows.Forms.ToolStripMenuItem
        Me.menpaste = New System.Windows.Forms.ToolStripMenuItem
        Me.menFind = New System.Windows.Forms.ToolStripMenuItem
        Me.menFindNext = New System.Windows.Forms.ToolStripMenuItem
        Me.menreload = New System.Windows.Forms.ToolStripMenuItem
        Me.ts = New System.Windows.Forms.ToolStrip
        Me.sc = New System.Windows.Forms.SplitContainer
        Me.pnlbot = New System.Windows.Forms.Panel
        Me.statcol.SuspendLayout()
        Me.statmsg.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        Me.pnlbot.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstvals
        '
        Me.lstvals.BackColor = System.Drawing.SystemColors.Window
        Me.lstvals.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstvals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvals.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstvals.ItemHeight = 15
        Me.lstvals.Location = New System.Drawing.Point(0, 0)
        Me.lstvals.Name = "lstvals"
        Me.lstvals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstvals.Size = New System.Drawing.Size(303, 346)
        Me.lstvals.TabIndex = 3
        '
        'comex
        '
        Me.comex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comex.BackColor = System.Drawing.SystemColors.Control
        Me.comex.Cursor = System.Windows.Forms.Cursors.Default
        Me.comex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comex.Location = New System.Drawing.Point(626, 5)
        Me.comex.Name = "comex"
        Me.comex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comex.Size = New System.Drawing.Size(118, 29)
        Me.comex.TabIndex = 6
        Me.comex.Text = "Extended Get Vals"
        Me.comex.UseVisualStyleBackColor = True
        '
        'comabort
        '
        Me.comabort.BackColor = System.Drawing.SystemColors.Control
        Me.comabort.Cursor = System.Windows.Forms.Cursors.Default
        Me.comabort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comabort.Enabled = False
        Me.comabort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comabort.Location = New System.Drawing.Point(474, 3)
        Me.comabort.Name = "comabort"
        Me.comabort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comabort.Size = New System.Drawing.Size(51, 23)
        Me.comabort.TabIndex = 1
        Me.comabort.TabStop = False
        Me.comabort.Text = "Abort"
        Me.comabort.UseVisualStyleBackColor = False
        Me.comabort.Visible = False
        '
        'comvals
        '
        Me.comvals.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comvals.BackColor = System.Drawing.SystemColors.Control
        Me.comvals.Cursor = System.Windows.Forms.Cursors.Default
        Me.comvals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comvals.Location = New System.Drawing.Point(526, 5)
        Me.comvals.Name = "comvals"
        Me.comvals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comvals.Size = New System.Drawing.Size(94, 29)
        Me.comvals.TabIndex = 5
        Me.comvals.Text = "Get Values"
        Me.comvals.UseVisualStyleBackColor = True
        '
        'comreturn
        '
        Me.comreturn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comreturn.BackColor = System.Drawing.SystemColors.Control
        Me.comreturn.Cursor = System.Windows.Forms.Cursors.Default
        Me.comreturn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comreturn.Location = New System.Drawing.Point(183, 5)
        Me.comreturn.Name = "comreturn"
        Me.comreturn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comreturn.Size = New System.Drawing.Size(105, 29)
        Me.comreturn.TabIndex = 4
        Me.comreturn.Text = "Return"
        Me.comreturn.UseVisualStyleBackColor = True
        '
        'statcol
        '
        Me.statcol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._statcol_Panel1, Me._statcol_Panel2, Me._statcol_Panel3})
        Me.statcol.Location = New System.Drawing.Point(0, 451)
        Me.statcol.Name = "statcol"
        Me.statcol.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statcol.Size = New System.Drawing.Size(844, 25)
        Me.statcol.TabIndex = 8
        '
        '_statcol_Panel1
        '
        Me._statcol_Panel1.AutoSize = False
        Me._statcol_Panel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me._statcol_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statcol_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._statcol_Panel1.Name = "_statcol_Panel1"
        Me._statcol_Panel1.Size = New System.Drawing.Size(147, 25)
        Me._statcol_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_statcol_Panel2
        '
        Me._statcol_Panel2.AutoSize = False
        Me._statcol_Panel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me._statcol_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statcol_Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me._statcol_Panel2.Name = "_statcol_Panel2"
        Me._statcol_Panel2.Size = New System.Drawing.Size(121, 25)
        Me._statcol_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_statcol_Panel3
        '
        Me._statcol_Panel3.AutoSize = False
        Me._statcol_Panel3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me._statcol_Panel3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statcol_Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me._statcol_Panel3.Name = "_statcol_Panel3"
        Me._statcol_Panel3.Size = New System.Drawing.Size(559, 25)
        Me._statcol_Panel3.Spring = True
        Me._statcol_Panel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._statmsg_Panel1})
        Me.statmsg.Location = New System.Drawing.Point(0, 476)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(844, 22)
        Me.statmsg.TabIndex = 7
        '
        '_statmsg_Panel1
        '
        Me._statmsg_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statmsg_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._statmsg_Panel1.Name = "_statmsg_Panel1"
        Me._statmsg_Panel1.Size = New System.Drawing.Size(0, 0)
        Me._statmsg_Panel1.Spring = True
        Me._statmsg_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtvalue
        '
        Me.txtvalue.AcceptsReturn = True
        Me.txtvalue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtvalue.BackColor = System.Drawing.SystemColors.Window
        Me.txtvalue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtvalue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtvalue.Location = New System.Drawing.Point(0, 0)
        Me.txtvalue.MaxLength = 0
        Me.txtvalue.Multiline = True
        Me.txtvalue.Name = "txtvalue"
        Me.txtvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtvalue.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtvalue.Size = New System.Drawing.Size(509, 345)
        Me.txtvalue.TabIndex = 2
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menclose, Me.menedit, Me.menreload})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(844, 24)
        Me.MainMenu1.TabIndex = 9
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(48, 20)
        Me.menclose.Text = "&Close"
        '
        'menedit
        '
        Me.menedit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menSelectAll, Me.mencut, Me.mencopy, Me.menpaste, Me.menFind, Me.menFindNext})
        Me.menedit.Name = "menedit"
        Me.menedit.Size = New System.Drawing.Size(39, 20)
        Me.menedit.Text = "&Edit"
        '
        'menSelectAll
        '
        Me.menSelectAll.Name = "menSelectAll"
        Me.menSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.menSelectAll.Size = New System.Drawing.Size(164, 22)
        Me.menSelectAll.Text = "&Select All"
        '
        'mencut
        '
        Me.mencut.Name = "mencut"
        Me.mencut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mencut.Size = New System.Drawing.Size(164, 22)
        Me.mencut.Text = "&Cut"
        '
        'mencopy
        '
        Me.mencopy.Name = "mencopy"
        Me.mencopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mencopy.Size = New System.Drawing.Size(164, 22)
        Me.mencopy.Text = "&Copy"
        '
        'menpaste
        '
        Me.menpaste.Name = "menpaste"
        Me.menpaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.menpaste.Size = New System.Drawing.Size(164, 22)
        Me.menpaste.Text = "&Paste"
        '
        'menFind
        '
        Me.menFind.Name = "menFind"
        Me.menFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.menFind.Size = New System.Drawing.Size(164, 22)
        Me.menFind.Text = "&Find"
        '
        'menFindNext
        '
        Me.menFindNext.Enabled = False
        Me.menFindNext.Name = "menFindNext"
        Me.menFindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.menFindNext.Size = New System.Drawing.Size(164, 22)
        Me.menFindNext.Text = "Find &Next"
        '
        'menreload
        '
        Me.menreload.Name = "menreload"
        Me.menreload.Size = New System.Drawing.Size(55, 20)
        Me.menreload.Text = "&Reload"
        '
        'ts
        '
        Me.ts.Location = New System.Drawing.Point(0, 24)
        Me.ts.Name = "ts"
        Me.ts.Size = New System.Drawing.Size(844, 25)
        Me.ts.TabIndex = 10
        '
        'sc
        '
        Me.sc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc.Location = New System.Drawing.Point(13, 57)
        Me.sc.Name = "sc"
        '
        'sc.Panel1
        '
        Me.sc.Panel1.Controls.Add(Me.txtvalue)
        '
        'sc.Panel2
        '
        Me.sc.Panel2.Controls.Add(Me.lstvals)
        Me.sc.Size = New System.Drawing.Size(817, 346)
        Me.sc.SplitterDistance = 509
        Me.sc.SplitterWidth = 5
        Me.sc.TabIndex = 11
        '
        'pnlbot
        '
        Me.pnlbot.BackColor = System.Drawing.SystemColors.Control
        Me.pnlbot.Controls.Add(Me.comreturn)
        Me.pnlbot.Controls.Add(Me.comex)
        Me.pnlbot.Controls.Add(Me.comvals)
        Me.pnlbot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbot.Location = New System.Drawing.Point(0, 413)
        Me.pnlbot.Name = "pnlbot"
        Me.pnlbot.Size = New System.Drawing.Size(844, 38)
        Me.pnlbot.TabIndex = 12
        '
        'dbarowcol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.comabort
        Me.ClientSize = New System.Drawing.Size(844, 498)
        Me.Controls.Add(Me.pnlbot)
        Me.Controls.Add(Me.sc)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.comabort)
        Me.Controls.Add(Me.statcol)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Location = New System.Drawing.Point(4, 39)
        Me.MainMenuStrip = Me.MainMenu1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbarowcol"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.statcol.ResumeLayout(False)
        Me.statcol.PerformLayout()
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel1.PerformLayout()
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.pnlbot.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents menSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menFindNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sc As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlbot As System.Windows.Forms.Panel
#End Region 
End Class
