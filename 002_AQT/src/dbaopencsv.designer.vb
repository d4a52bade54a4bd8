<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaopencsv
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
        Me.sc1 = New System.Windows.Forms.SplitContainer()
        Me.chkmult = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chktypes = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.pnlfile = New System.Windows.Forms.Panel()
        Me.btnsel = New System.Windows.Forms.Button()
        Me.txtfname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtmaxlines = New System.Windows.Forms.TextBox()
        Me.cmbencoding = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtsdelim = New System.Windows.Forms.TextBox()
        Me.cmbdelim = New System.Windows.Forms.ComboBox()
        Me.chkcolnames = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sc2 = New System.Windows.Forms.SplitContainer()
        Me.txtfile = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.xg = New Xceed.Grid.GridControl()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btncan = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mn = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menht = New System.Windows.Forms.ToolStripMenuItem()
        Me.menh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc1.Panel1.SuspendLayout()
        Me.sc1.Panel2.SuspendLayout()
        Me.sc1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlfile.SuspendLayout()
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc2.Panel1.SuspendLayout()
        Me.sc2.Panel2.SuspendLayout()
        Me.sc2.SuspendLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.mn.SuspendLayout()
        Me.SuspendLayout()
        '
        'sc1
        '
        Me.sc1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc1.BackColor = System.Drawing.Color.Gray
        Me.sc1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc1.Location = New System.Drawing.Point(10, 26)
        Me.sc1.Name = "sc1"
        Me.sc1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc1.Panel1
        '
        Me.sc1.Panel1.AutoScroll = True
        Me.sc1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.sc1.Panel1.Controls.Add(Me.chkmult)
        Me.sc1.Panel1.Controls.Add(Me.Label11)
        Me.sc1.Panel1.Controls.Add(Me.chktypes)
        Me.sc1.Panel1.Controls.Add(Me.GroupBox1)
        Me.sc1.Panel1.Controls.Add(Me.pnlfile)
        Me.sc1.Panel1.Controls.Add(Me.Label9)
        Me.sc1.Panel1.Controls.Add(Me.txtsdelim)
        Me.sc1.Panel1.Controls.Add(Me.cmbdelim)
        Me.sc1.Panel1.Controls.Add(Me.chkcolnames)
        Me.sc1.Panel1.Controls.Add(Me.Label3)
        Me.sc1.Panel1.Controls.Add(Me.Label2)
        '
        'sc1.Panel2
        '
        Me.sc1.Panel2.Controls.Add(Me.sc2)
        Me.sc1.Size = New System.Drawing.Size(713, 559)
        Me.sc1.SplitterDistance = 268
        Me.sc1.TabIndex = 0
        '
        'chkmult
        '
        Me.chkmult.AutoSize = True
        Me.chkmult.Location = New System.Drawing.Point(11, 239)
        Me.chkmult.Name = "chkmult"
        Me.chkmult.Size = New System.Drawing.Size(272, 19)
        Me.chkmult.TabIndex = 19
        Me.chkmult.Text = "Delimiter can appear multiple successive times"
        Me.chkmult.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(299, 216)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(251, 15)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "De-select if there are errors displaying the data"
        '
        'chktypes
        '
        Me.chktypes.AutoSize = True
        Me.chktypes.Location = New System.Drawing.Point(11, 216)
        Me.chktypes.Name = "chktypes"
        Me.chktypes.Size = New System.Drawing.Size(228, 19)
        Me.chktypes.TabIndex = 17
        Me.chktypes.Text = "Use correct data types in grid columns"
        Me.chktypes.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.rb2)
        Me.GroupBox1.Controls.Add(Me.rb1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(701, 40)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 15)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Data From...."
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(220, 13)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(77, 19)
        Me.rb2.TabIndex = 3
        Me.rb2.Text = "Clipboard"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Checked = True
        Me.rb1.Location = New System.Drawing.Point(133, 13)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(43, 19)
        Me.rb1.TabIndex = 2
        Me.rb1.TabStop = True
        Me.rb1.Text = "File"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'pnlfile
        '
        Me.pnlfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlfile.Controls.Add(Me.btnsel)
        Me.pnlfile.Controls.Add(Me.txtfname)
        Me.pnlfile.Controls.Add(Me.Label1)
        Me.pnlfile.Controls.Add(Me.Label8)
        Me.pnlfile.Controls.Add(Me.Label4)
        Me.pnlfile.Controls.Add(Me.Label5)
        Me.pnlfile.Controls.Add(Me.txtmaxlines)
        Me.pnlfile.Controls.Add(Me.cmbencoding)
        Me.pnlfile.Location = New System.Drawing.Point(0, 42)
        Me.pnlfile.Name = "pnlfile"
        Me.pnlfile.Size = New System.Drawing.Size(702, 91)
        Me.pnlfile.TabIndex = 15
        '
        'btnsel
        '
        Me.btnsel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsel.Location = New System.Drawing.Point(664, 5)
        Me.btnsel.Name = "btnsel"
        Me.btnsel.Size = New System.Drawing.Size(31, 22)
        Me.btnsel.TabIndex = 9
        Me.btnsel.Text = "..."
        Me.btnsel.UseVisualStyleBackColor = True
        '
        'txtfname
        '
        Me.txtfname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtfname.Location = New System.Drawing.Point(133, 5)
        Me.txtfname.Name = "txtfname"
        Me.txtfname.Size = New System.Drawing.Size(525, 23)
        Me.txtfname.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File Name"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(299, 67)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 15)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "0 for no limit"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "File encoding"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 15)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Max Records"
        '
        'txtmaxlines
        '
        Me.txtmaxlines.Location = New System.Drawing.Point(133, 64)
        Me.txtmaxlines.Name = "txtmaxlines"
        Me.txtmaxlines.Size = New System.Drawing.Size(66, 23)
        Me.txtmaxlines.TabIndex = 11
        '
        'cmbencoding
        '
        Me.cmbencoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbencoding.FormattingEnabled = True
        Me.cmbencoding.Location = New System.Drawing.Point(133, 34)
        Me.cmbencoding.Name = "cmbencoding"
        Me.cmbencoding.Size = New System.Drawing.Size(135, 23)
        Me.cmbencoding.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(299, 140)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(269, 15)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Select or enter delimiter.  0xnn for a hex delimiter."
        '
        'txtsdelim
        '
        Me.txtsdelim.Location = New System.Drawing.Point(133, 166)
        Me.txtsdelim.Name = "txtsdelim"
        Me.txtsdelim.Size = New System.Drawing.Size(55, 23)
        Me.txtsdelim.TabIndex = 8
        '
        'cmbdelim
        '
        Me.cmbdelim.FormattingEnabled = True
        Me.cmbdelim.Location = New System.Drawing.Point(133, 137)
        Me.cmbdelim.Name = "cmbdelim"
        Me.cmbdelim.Size = New System.Drawing.Size(135, 23)
        Me.cmbdelim.TabIndex = 6
        '
        'chkcolnames
        '
        Me.chkcolnames.AutoSize = True
        Me.chkcolnames.Location = New System.Drawing.Point(11, 194)
        Me.chkcolnames.Name = "chkcolnames"
        Me.chkcolnames.Size = New System.Drawing.Size(177, 19)
        Me.chkcolnames.TabIndex = 4
        Me.chkcolnames.Text = "First line has Column Names"
        Me.chkcolnames.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 169)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "String Delimiter"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Column Delimiter"
        '
        'sc2
        '
        Me.sc2.BackColor = System.Drawing.Color.Gray
        Me.sc2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sc2.Location = New System.Drawing.Point(0, 0)
        Me.sc2.Name = "sc2"
        '
        'sc2.Panel1
        '
        Me.sc2.Panel1.Controls.Add(Me.txtfile)
        Me.sc2.Panel1.Controls.Add(Me.Label6)
        '
        'sc2.Panel2
        '
        Me.sc2.Panel2.Controls.Add(Me.xg)
        Me.sc2.Panel2.Controls.Add(Me.Label7)
        Me.sc2.Size = New System.Drawing.Size(711, 285)
        Me.sc2.SplitterDistance = 351
        Me.sc2.TabIndex = 0
        '
        'txtfile
        '
        Me.txtfile.BackColor = System.Drawing.SystemColors.Window
        Me.txtfile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtfile.Location = New System.Drawing.Point(0, 23)
        Me.txtfile.Multiline = True
        Me.txtfile.Name = "txtfile"
        Me.txtfile.ReadOnly = True
        Me.txtfile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtfile.Size = New System.Drawing.Size(351, 262)
        Me.txtfile.TabIndex = 0
        Me.txtfile.WordWrap = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(351, 23)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Sample of File"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'xg
        '
        Me.xg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xg.Location = New System.Drawing.Point(0, 23)
        Me.xg.Name = "xgsub"
        Me.xg.Size = New System.Drawing.Size(356, 262)
        Me.xg.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(356, 23)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Sample of Grid"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btncan)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 592)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(735, 47)
        Me.Panel1.TabIndex = 2
        '
        'btncan
        '
        Me.btncan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btncan.Location = New System.Drawing.Point(650, 9)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(75, 27)
        Me.btncan.TabIndex = 1
        Me.btncan.Text = "Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(14, 9)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 27)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 639)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(735, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statmsg
        '
        Me.statmsg.BackColor = System.Drawing.SystemColors.Control
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(720, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mn
        '
        Me.mn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.menht})
        Me.mn.Location = New System.Drawing.Point(0, 0)
        Me.mn.Name = "mn"
        Me.mn.Size = New System.Drawing.Size(735, 24)
        Me.mn.TabIndex = 4
        Me.mn.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'menht
        '
        Me.menht.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menh})
        Me.menht.Name = "menht"
        Me.menht.Size = New System.Drawing.Size(44, 20)
        Me.menht.Text = "&Help"
        '
        'menh
        '
        Me.menh.Name = "menh"
        Me.menh.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.menh.Size = New System.Drawing.Size(118, 22)
        Me.menh.Text = "H&elp"
        '
        'dbaopencsv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(735, 661)
        Me.Controls.Add(Me.sc1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.mn)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenuStrip = Me.mn
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "dbaopencsv"
        Me.Text = "Open CSV File"
        Me.sc1.Panel1.ResumeLayout(False)
        Me.sc1.Panel1.PerformLayout()
        Me.sc1.Panel2.ResumeLayout(False)
        CType(Me.sc1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlfile.ResumeLayout(False)
        Me.pnlfile.PerformLayout()
        Me.sc2.Panel1.ResumeLayout(False)
        Me.sc2.Panel1.PerformLayout()
        Me.sc2.Panel2.ResumeLayout(False)
        CType(Me.sc2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc2.ResumeLayout(False)
        CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.mn.ResumeLayout(False)
        Me.mn.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents sc1 As System.Windows.Forms.SplitContainer
    Friend WithEvents sc2 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtfile As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtmaxlines As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnsel As System.Windows.Forms.Button
    Friend WithEvents txtsdelim As System.Windows.Forms.TextBox
    Friend WithEvents cmbencoding As System.Windows.Forms.ComboBox
    Friend WithEvents cmbdelim As System.Windows.Forms.ComboBox
    Friend WithEvents txtfname As System.Windows.Forms.TextBox
    Friend WithEvents chkcolnames As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents xg As Xceed.Grid.GridControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlfile As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chktypes As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statmsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkmult As System.Windows.Forms.CheckBox
    Friend WithEvents mn As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menh As System.Windows.Forms.ToolStripMenuItem
End Class
