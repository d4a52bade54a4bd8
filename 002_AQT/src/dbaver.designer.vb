<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaver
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
        Me.btnok = New System.Windows.Forms.Button()
        Me.lblmsg = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtver = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtcurr = New System.Windows.Forms.TextBox()
        Me.pg = New System.Windows.Forms.ProgressBar()
        Me.btncan = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btndown = New System.Windows.Forms.Button()
        Me.btnnew = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(9, 187)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(125, 38)
        Me.btnok.TabIndex = 0
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'lblmsg
        '
        Me.lblmsg.ForeColor = System.Drawing.Color.Blue
        Me.lblmsg.Location = New System.Drawing.Point(9, 86)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(471, 30)
        Me.lblmsg.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "You are running AQT Version"
        '
        'txtver
        '
        Me.txtver.Location = New System.Drawing.Point(185, 18)
        Me.txtver.Name = "txtver"
        Me.txtver.ReadOnly = True
        Me.txtver.Size = New System.Drawing.Size(145, 23)
        Me.txtver.TabIndex = 3
        Me.txtver.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Latest AQT Version"
        '
        'txtcurr
        '
        Me.txtcurr.Location = New System.Drawing.Point(185, 54)
        Me.txtcurr.Name = "txtcurr"
        Me.txtcurr.ReadOnly = True
        Me.txtcurr.Size = New System.Drawing.Size(145, 23)
        Me.txtcurr.TabIndex = 5
        Me.txtcurr.TabStop = False
        '
        'pg
        '
        Me.pg.Location = New System.Drawing.Point(12, 156)
        Me.pg.Name = "pg"
        Me.pg.Size = New System.Drawing.Size(468, 18)
        Me.pg.TabIndex = 7
        '
        'btncan
        '
        Me.btncan.Location = New System.Drawing.Point(355, 187)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(125, 38)
        Me.btncan.TabIndex = 8
        Me.btncan.Text = "Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        Me.btncan.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PictureBox1.Location = New System.Drawing.Point(9, 180)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(464, 1)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btndown)
        Me.Panel1.Controls.Add(Me.btnnew)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.btncan)
        Me.Panel1.Controls.Add(Me.pg)
        Me.Panel1.Controls.Add(Me.txtcurr)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtver)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblmsg)
        Me.Panel1.Controls.Add(Me.btnok)
        Me.Panel1.Location = New System.Drawing.Point(12, 50)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(493, 249)
        Me.Panel1.TabIndex = 11
        '
        'btndown
        '
        Me.btndown.AutoSize = True
        Me.btndown.BackColor = System.Drawing.Color.Transparent
        Me.btndown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btndown.FlatAppearance.BorderSize = 0
        Me.btndown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btndown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btndown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btndown.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btndown.Image = My.Resources.Resources.help
        Me.btndown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btndown.Location = New System.Drawing.Point(393, 120)
        Me.btndown.Name = "btndown"
        Me.btndown.Size = New System.Drawing.Size(87, 30)
        Me.btndown.TabIndex = 30
        Me.btndown.Text = "Download"
        Me.btndown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btndown.UseVisualStyleBackColor = False
        Me.btndown.Visible = False
        '
        'btnnew
        '
        Me.btnnew.AutoSize = True
        Me.btnnew.BackColor = System.Drawing.Color.Transparent
        Me.btnnew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnnew.FlatAppearance.BorderSize = 0
        Me.btnnew.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnnew.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnnew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnnew.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnnew.Image = My.Resources.Resources.help
        Me.btnnew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnnew.Location = New System.Drawing.Point(9, 120)
        Me.btnnew.Name = "btnnew"
        Me.btnnew.Size = New System.Drawing.Size(111, 30)
        Me.btnnew.TabIndex = 29
        Me.btnnew.Text = "What's New"
        Me.btnnew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnnew.UseVisualStyleBackColor = False
        Me.btnnew.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(515, 40)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Check for Updates"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dbaver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(515, 314)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaver"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AQT Version Check"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtver As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtcurr As System.Windows.Forms.TextBox
    Friend WithEvents pg As System.Windows.Forms.ProgressBar
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnnew As System.Windows.Forms.Button
    Friend WithEvents btndown As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
