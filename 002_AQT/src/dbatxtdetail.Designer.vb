<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dbatxtdetail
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
	Public WithEvents sb As System.Windows.Forms.StatusStrip
	Public WithEvents comrefresh As System.Windows.Forms.Button
	Public WithEvents comcancel As System.Windows.Forms.Button
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents txtvalue As System.Windows.Forms.TextBox
	Public WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfontb As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfonts As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menfont As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.sb = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.comrefresh = New System.Windows.Forms.Button()
        Me.comcancel = New System.Windows.Forms.Button()
        Me.comok = New System.Windows.Forms.Button()
        Me.txtvalue = New System.Windows.Forms.TextBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfont = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfontb = New System.Windows.Forms.ToolStripMenuItem()
        Me.menfonts = New System.Windows.Forms.ToolStripMenuItem()
        Me.sb.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'sb
        '
        Me.sb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.sb.Location = New System.Drawing.Point(0, 252)
        Me.sb.Name = "sb"
        Me.sb.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sb.Size = New System.Drawing.Size(614, 22)
        Me.sb.TabIndex = 3
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'comrefresh
        '
        Me.comrefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comrefresh.BackColor = System.Drawing.SystemColors.Control
        Me.comrefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.comrefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comrefresh.Location = New System.Drawing.Point(271, 200)
        Me.comrefresh.Name = "comrefresh"
        Me.comrefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comrefresh.Size = New System.Drawing.Size(104, 38)
        Me.comrefresh.TabIndex = 2
        Me.comrefresh.Text = "Refresh"
        Me.comrefresh.UseVisualStyleBackColor = True
        '
        'comcancel
        '
        Me.comcancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comcancel.BackColor = System.Drawing.SystemColors.Control
        Me.comcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcancel.Location = New System.Drawing.Point(448, 200)
        Me.comcancel.Name = "comcancel"
        Me.comcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcancel.Size = New System.Drawing.Size(104, 38)
        Me.comcancel.TabIndex = 1
        Me.comcancel.Text = "Cancel"
        Me.comcancel.UseVisualStyleBackColor = True
        '
        'comok
        '
        Me.comok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comok.BackColor = System.Drawing.SystemColors.Control
        Me.comok.Cursor = System.Windows.Forms.Cursors.Default
        Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comok.Location = New System.Drawing.Point(104, 200)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(104, 38)
        Me.comok.TabIndex = 0
        Me.comok.Text = "OK"
        Me.comok.UseVisualStyleBackColor = True
        '
        'txtvalue
        '
        Me.txtvalue.AcceptsReturn = True
        Me.txtvalue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtvalue.BackColor = System.Drawing.SystemColors.Window
        Me.txtvalue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtvalue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtvalue.Location = New System.Drawing.Point(9, 31)
        Me.txtvalue.MaxLength = 0
        Me.txtvalue.Multiline = True
        Me.txtvalue.Name = "txtvalue"
        Me.txtvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtvalue.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtvalue.Size = New System.Drawing.Size(592, 151)
        Me.txtvalue.TabIndex = 4
        '
        'MainMenu1
        '
        Me.MainMenu1.BackColor = System.Drawing.SystemColors.Control
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menclose, Me.menfont})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(614, 24)
        Me.MainMenu1.TabIndex = 5
        '
        'menclose
        '
        Me.menclose.Name = "menclose"
        Me.menclose.Size = New System.Drawing.Size(48, 20)
        Me.menclose.Text = "&Close"
        '
        'menfont
        '
        Me.menfont.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfontb, Me.menfonts})
        Me.menfont.Name = "menfont"
        Me.menfont.Size = New System.Drawing.Size(43, 20)
        Me.menfont.Text = "&Font"
        '
        'menfontb
        '
        Me.menfontb.Name = "menfontb"
        Me.menfontb.Size = New System.Drawing.Size(113, 22)
        Me.menfontb.Text = "&Bigger"
        '
        'menfonts
        '
        Me.menfonts.Name = "menfonts"
        Me.menfonts.Size = New System.Drawing.Size(113, 22)
        Me.menfonts.Text = "&Smaller"
        '
        'dbatxtdetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(614, 274)
        Me.Controls.Add(Me.sb)
        Me.Controls.Add(Me.comrefresh)
        Me.Controls.Add(Me.comcancel)
        Me.Controls.Add(Me.comok)
        Me.Controls.Add(Me.txtvalue)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(3, 41)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbatxtdetail"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Detail"
        Me.sb.ResumeLayout(False)
        Me.sb.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
#End Region
End Class
