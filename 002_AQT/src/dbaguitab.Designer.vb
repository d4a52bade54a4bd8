<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaguitab
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		cols_sorted_by_name = False
		txtboxes = New Collection
		chkboxes = New Collection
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
	Public WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menselnone As System.Windows.Forms.ToolStripMenuItem
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public tt As System.Windows.Forms.ToolTip
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaguitab))
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.menselall = New System.Windows.Forms.ToolStripMenuItem
        Me.menselnone = New System.Windows.Forms.ToolStripMenuItem
        Me.mensort = New System.Windows.Forms.ToolStripMenuItem
        Me.mensortc = New System.Windows.Forms.ToolStripMenuItem
        Me.mensortn = New System.Windows.Forms.ToolStripMenuItem
        Me.menfilter = New System.Windows.Forms.ToolStripTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.MainMenu1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tt
        '
        Me.tt.AutoPopDelay = 5000
        Me.tt.InitialDelay = 200
        Me.tt.ReshowDelay = 100
        Me.tt.ShowAlways = True
        '
        'MainMenu1
        '
        Me.MainMenu1.BackColor = System.Drawing.Color.LightGray
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menselall, Me.menselnone, Me.mensort, Me.menfilter})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(0)
        Me.MainMenu1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MainMenu1.Size = New System.Drawing.Size(225, 24)
        Me.MainMenu1.TabIndex = 2
        '
        'menselall
        '
        Me.menselall.BackColor = System.Drawing.Color.Transparent
        Me.menselall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menselall.Name = "menselall"
        Me.menselall.Padding = New System.Windows.Forms.Padding(0)
        Me.menselall.Size = New System.Drawing.Size(25, 24)
        Me.menselall.Text = "&All"
        '
        'menselnone
        '
        Me.menselnone.BackColor = System.Drawing.Color.Transparent
        Me.menselnone.Name = "menselnone"
        Me.menselnone.Padding = New System.Windows.Forms.Padding(0)
        Me.menselnone.Size = New System.Drawing.Size(40, 24)
        Me.menselnone.Text = "&None"
        '
        'mensort
        '
        Me.mensort.BackColor = System.Drawing.Color.Transparent
        Me.mensort.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mensortc, Me.mensortn})
        Me.mensort.Name = "mensort"
        Me.mensort.Padding = New System.Windows.Forms.Padding(0)
        Me.mensort.Size = New System.Drawing.Size(32, 24)
        Me.mensort.Text = "&Sort"
        '
        'mensortc
        '
        Me.mensortc.Name = "mensortc"
        Me.mensortc.Size = New System.Drawing.Size(180, 22)
        Me.mensortc.Text = "by &Column Number"
        '
        'mensortn
        '
        Me.mensortn.Name = "mensortn"
        Me.mensortn.Size = New System.Drawing.Size(180, 22)
        Me.mensortn.Text = "by &Name"
        '
        'menfilter
        '
        Me.menfilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.menfilter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menfilter.ForeColor = System.Drawing.Color.DarkGray
        Me.menfilter.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.menfilter.Name = "menfilter"
        Me.menfilter.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.menfilter.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.menfilter.Size = New System.Drawing.Size(46, 24)
        Me.menfilter.Text = "Filter"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(225, 285)
        Me.Panel1.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(481, 269)
        Me.Panel2.TabIndex = 0
        '
        'dbaguitab
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(225, 309)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 42)
        Me.MainMenuStrip = Me.MainMenu1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaguitab"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "x"
        Me.Text = "Child"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents mensort As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents mensortc As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mensortn As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menfilter As System.Windows.Forms.ToolStripTextBox
#End Region
End Class
