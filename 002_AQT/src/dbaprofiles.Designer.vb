<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaprofiles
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
        Me.xgprof = New Xceed.Grid.GridControl()
        Me.sc1 = New System.Windows.Forms.SplitContainer()
        Me.chkcpu = New System.Windows.Forms.CheckBox()
        Me.xgdet = New Xceed.Grid.GridControl()
        Me.pnlbot = New System.Windows.Forms.Panel()
        Me.btnclear = New System.Windows.Forms.Button()
        Me.btnref = New System.Windows.Forms.Button()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.stat = New System.Windows.Forms.StatusStrip()
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.btnsize = New System.Windows.Forms.Button()
        Me.txtsize = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblstat = New System.Windows.Forms.Label()
        Me.btnoff = New System.Windows.Forms.Button()
        Me.btnon = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menfileT = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menclose = New System.Windows.Forms.ToolStripMenuItem()
        Me.menview = New System.Windows.Forms.ToolStripMenuItem()
        Me.menref = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.xgprof, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc1.Panel1.SuspendLayout()
        Me.sc1.Panel2.SuspendLayout()
        Me.sc1.SuspendLayout()
        CType(Me.xgdet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlbot.SuspendLayout()
        Me.stat.SuspendLayout()
        Me.pnltop.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'xgprof
        '
        Me.xgprof.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgprof.Location = New System.Drawing.Point(0, 0)
        Me.xgprof.Margin = New System.Windows.Forms.Padding(0)
        Me.xgprof.Name = "xgHist"
        Me.xgprof.Size = New System.Drawing.Size(367, 381)
        Me.xgprof.TabIndex = 1
        '
        'sc1
        '
        Me.sc1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc1.Location = New System.Drawing.Point(10, 81)
        Me.sc1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.sc1.Name = "sc1"
        '
        'sc1.Panel1
        '
        Me.sc1.Panel1.Controls.Add(Me.xgprof)
        '
        'sc1.Panel2
        '
        Me.sc1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.sc1.Panel2.Controls.Add(Me.chkcpu)
        Me.sc1.Panel2.Controls.Add(Me.xgdet)
        Me.sc1.Size = New System.Drawing.Size(777, 383)
        Me.sc1.SplitterDistance = 369
        Me.sc1.SplitterWidth = 5
        Me.sc1.TabIndex = 0
        '
        'chkcpu
        '
        Me.chkcpu.AutoSize = True
        Me.chkcpu.Location = New System.Drawing.Point(15, 357)
        Me.chkcpu.Name = "chkcpu"
        Me.chkcpu.Size = New System.Drawing.Size(115, 19)
        Me.chkcpu.TabIndex = 2
        Me.chkcpu.Text = "Show CPU Times"
        Me.chkcpu.UseVisualStyleBackColor = True
        '
        'xgdet
        '
        Me.xgdet.Location = New System.Drawing.Point(0, 0)
        Me.xgdet.Margin = New System.Windows.Forms.Padding(0)
        Me.xgdet.Name = "xgHist"
        Me.xgdet.Size = New System.Drawing.Size(401, 350)
        Me.xgdet.TabIndex = 1
        '
        'pnlbot
        '
        Me.pnlbot.BackColor = System.Drawing.SystemColors.Control
        Me.pnlbot.Controls.Add(Me.btnclear)
        Me.pnlbot.Controls.Add(Me.btnref)
        Me.pnlbot.Controls.Add(Me.btnclose)
        Me.pnlbot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbot.Location = New System.Drawing.Point(0, 470)
        Me.pnlbot.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pnlbot.Name = "pnlbot"
        Me.pnlbot.Size = New System.Drawing.Size(794, 48)
        Me.pnlbot.TabIndex = 1
        '
        'btnclear
        '
        Me.btnclear.Location = New System.Drawing.Point(343, 13)
        Me.btnclear.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnclear.Name = "btnclear"
        Me.btnclear.Size = New System.Drawing.Size(92, 27)
        Me.btnclear.TabIndex = 2
        Me.btnclear.Text = "Clear Profiles"
        Me.btnclear.UseVisualStyleBackColor = True
        '
        'btnref
        '
        Me.btnref.Location = New System.Drawing.Point(10, 13)
        Me.btnref.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnref.Name = "btnref"
        Me.btnref.Size = New System.Drawing.Size(88, 27)
        Me.btnref.TabIndex = 1
        Me.btnref.Text = "Refresh (F5)"
        Me.btnref.UseVisualStyleBackColor = True
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnclose.Location = New System.Drawing.Point(709, 13)
        Me.btnclose.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(78, 27)
        Me.btnclose.TabIndex = 0
        Me.btnclose.Text = "Close"
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'stat
        '
        Me.stat.BackColor = System.Drawing.SystemColors.Control
        Me.stat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
        Me.stat.Location = New System.Drawing.Point(0, 518)
        Me.stat.Name = "stat"
        Me.stat.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.stat.Size = New System.Drawing.Size(794, 22)
        Me.stat.TabIndex = 2
        Me.stat.Text = "StatusStrip1"
        '
        'statmsg
        '
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(777, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnltop
        '
        Me.pnltop.BackColor = System.Drawing.SystemColors.Control
        Me.pnltop.Controls.Add(Me.btnsize)
        Me.pnltop.Controls.Add(Me.txtsize)
        Me.pnltop.Controls.Add(Me.Label1)
        Me.pnltop.Controls.Add(Me.lblstat)
        Me.pnltop.Controls.Add(Me.btnoff)
        Me.pnltop.Controls.Add(Me.btnon)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 24)
        Me.pnltop.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(794, 51)
        Me.pnltop.TabIndex = 3
        '
        'btnsize
        '
        Me.btnsize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsize.Location = New System.Drawing.Point(748, 17)
        Me.btnsize.Name = "btnsize"
        Me.btnsize.Size = New System.Drawing.Size(38, 21)
        Me.btnsize.TabIndex = 5
        Me.btnsize.Text = "..."
        Me.btnsize.UseVisualStyleBackColor = True
        '
        'txtsize
        '
        Me.txtsize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtsize.Location = New System.Drawing.Point(657, 16)
        Me.txtsize.Name = "txtsize"
        Me.txtsize.ReadOnly = True
        Me.txtsize.Size = New System.Drawing.Size(86, 23)
        Me.txtsize.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(587, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Profile Size"
        '
        'lblstat
        '
        Me.lblstat.AutoSize = True
        Me.lblstat.ForeColor = System.Drawing.Color.Blue
        Me.lblstat.Location = New System.Drawing.Point(304, 16)
        Me.lblstat.Name = "lblstat"
        Me.lblstat.Size = New System.Drawing.Size(41, 15)
        Me.lblstat.TabIndex = 2
        Me.lblstat.Text = "Label1"
        Me.lblstat.Visible = False
        '
        'btnoff
        '
        Me.btnoff.Location = New System.Drawing.Point(159, 12)
        Me.btnoff.Name = "btnoff"
        Me.btnoff.Size = New System.Drawing.Size(113, 23)
        Me.btnoff.TabIndex = 1
        Me.btnoff.Text = "Set Profiling Off"
        Me.btnoff.UseVisualStyleBackColor = True
        '
        'btnon
        '
        Me.btnon.Location = New System.Drawing.Point(12, 12)
        Me.btnon.Name = "btnon"
        Me.btnon.Size = New System.Drawing.Size(113, 23)
        Me.btnon.TabIndex = 0
        Me.btnon.Text = "Set Profiling On"
        Me.btnon.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menfileT, Me.menview})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(794, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menfileT
        '
        Me.menfileT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Menclose})
        Me.menfileT.Name = "menfileT"
        Me.menfileT.Size = New System.Drawing.Size(37, 20)
        Me.menfileT.Text = "File"
        '
        'Menclose
        '
        Me.Menclose.Name = "Menclose"
        Me.Menclose.Size = New System.Drawing.Size(103, 22)
        Me.Menclose.Text = "Close"
        '
        'menview
        '
        Me.menview.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menref})
        Me.menview.Name = "menview"
        Me.menview.Size = New System.Drawing.Size(44, 20)
        Me.menview.Text = "View"
        '
        'menref
        '
        Me.menref.Name = "menref"
        Me.menref.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.menref.Size = New System.Drawing.Size(132, 22)
        Me.menref.Text = "Refresh"
        '
        'dbaprofiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(794, 540)
        Me.Controls.Add(Me.pnltop)
        Me.Controls.Add(Me.sc1)
        Me.Controls.Add(Me.pnlbot)
        Me.Controls.Add(Me.stat)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "dbaprofiles"
        Me.Text = "MySQL Profiler"
        CType(Me.xgprof, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc1.Panel1.ResumeLayout(False)
        Me.sc1.Panel2.ResumeLayout(False)
        Me.sc1.Panel2.PerformLayout()
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc1.ResumeLayout(False)
        CType(Me.xgdet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlbot.ResumeLayout(False)
        Me.stat.ResumeLayout(False)
        Me.stat.PerformLayout()
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents xgprof As Xceed.Grid.GridControl
    Friend WithEvents sc1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlbot As System.Windows.Forms.Panel
    Friend WithEvents btnref As System.Windows.Forms.Button
    Friend WithEvents btnclose As System.Windows.Forms.Button
    Friend WithEvents stat As System.Windows.Forms.StatusStrip
    Friend WithEvents statmsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents lblstat As System.Windows.Forms.Label
    Friend WithEvents btnoff As System.Windows.Forms.Button
    Friend WithEvents btnon As System.Windows.Forms.Button
    Private WithEvents xgdet As Xceed.Grid.GridControl
    Friend WithEvents btnclear As System.Windows.Forms.Button
    Friend WithEvents btnsize As System.Windows.Forms.Button
    Friend WithEvents txtsize As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menfileT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menref As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkcpu As System.Windows.Forms.CheckBox
End Class
