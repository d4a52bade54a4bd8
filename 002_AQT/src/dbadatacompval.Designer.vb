<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dbadatacompval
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
	Public WithEvents _statmsg_Panel2 As System.Windows.Forms.ToolStripStatusLabel
	Public WithEvents statmsg As System.Windows.Forms.StatusStrip
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents _unival_0 As System.Windows.Forms.TextBox
	Public WithEvents _unival_1 As System.Windows.Forms.TextBox    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.statmsg = New System.Windows.Forms.StatusStrip()
        Me._statmsg_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me._statmsg_Panel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.comok = New System.Windows.Forms.Button()
        Me._unival_0 = New System.Windows.Forms.TextBox()
        Me._unival_1 = New System.Windows.Forms.TextBox()
        Me.statmsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._statmsg_Panel1, Me._statmsg_Panel2})
        Me.statmsg.Location = New System.Drawing.Point(0, 339)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(539, 25)
        Me.statmsg.TabIndex = 3
        '
        '_statmsg_Panel1
        '
        Me._statmsg_Panel1.AutoSize = False
        Me._statmsg_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._statmsg_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statmsg_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._statmsg_Panel1.Name = "_statmsg_Panel1"
        Me._statmsg_Panel1.Size = New System.Drawing.Size(441, 25)
        Me._statmsg_Panel1.Spring = True
        Me._statmsg_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_statmsg_Panel2
        '
        Me._statmsg_Panel2.AutoSize = False
        Me._statmsg_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me._statmsg_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._statmsg_Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me._statmsg_Panel2.Name = "_statmsg_Panel2"
        Me._statmsg_Panel2.Size = New System.Drawing.Size(81, 25)
        Me._statmsg_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'comok
        '
        Me.comok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comok.BackColor = System.Drawing.SystemColors.Control
        Me.comok.Cursor = System.Windows.Forms.Cursors.Default
        Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comok.Location = New System.Drawing.Point(212, 300)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(113, 29)
        Me.comok.TabIndex = 2
        Me.comok.Text = "OK"
        Me.comok.UseVisualStyleBackColor = True
        '
        '_unival_0
        '
        Me._unival_0.AcceptsReturn = True
        Me._unival_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._unival_0.BackColor = System.Drawing.SystemColors.Window
        Me._unival_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._unival_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._unival_0.Location = New System.Drawing.Point(10, 9)
        Me._unival_0.MaxLength = 0
        Me._unival_0.Multiline = True
        Me._unival_0.Name = "_unival_0"
        Me._unival_0.ReadOnly = True
        Me._unival_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._unival_0.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._unival_0.Size = New System.Drawing.Size(250, 280)
        Me._unival_0.TabIndex = 0
        '
        '_unival_1
        '
        Me._unival_1.AcceptsReturn = True
        Me._unival_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._unival_1.BackColor = System.Drawing.SystemColors.Window
        Me._unival_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._unival_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._unival_1.Location = New System.Drawing.Point(277, 9)
        Me._unival_1.MaxLength = 0
        Me._unival_1.Multiline = True
        Me._unival_1.Name = "_unival_1"
        Me._unival_1.ReadOnly = True
        Me._unival_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._unival_1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._unival_1.Size = New System.Drawing.Size(250, 280)
        Me._unival_1.TabIndex = 1
        '
        'dbadatacompval
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(539, 364)
        Me.Controls.Add(Me.statmsg)
        Me.Controls.Add(Me.comok)
        Me.Controls.Add(Me._unival_0)
        Me.Controls.Add(Me._unival_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 16)
        Me.Name = "dbadatacompval"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Compare Detail"
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents _statmsg_Panel1 As System.Windows.Forms.ToolStripStatusLabel
#End Region 
End Class
