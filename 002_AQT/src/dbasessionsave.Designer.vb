<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbasessionsave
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
        Me.btnsave = New System.Windows.Forms.Button()
        Me.btnmore = New System.Windows.Forms.Button()
        Me.btnno = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnnosave = New System.Windows.Forms.Button()
        Me.btnhelp = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtdesc = New System.Windows.Forms.TextBox()
        Me.txtsessname = New System.Windows.Forms.TextBox()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb0 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnsave
        '
        Me.btnsave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsave.Location = New System.Drawing.Point(302, 10)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(70, 29)
        Me.btnsave.TabIndex = 5
        Me.btnsave.Text = "&Yes"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'btnmore
        '
        Me.btnmore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnmore.Location = New System.Drawing.Point(454, 10)
        Me.btnmore.Name = "btnmore"
        Me.btnmore.Size = New System.Drawing.Size(70, 29)
        Me.btnmore.TabIndex = 6
        Me.btnmore.Text = "&More ..."
        Me.btnmore.UseVisualStyleBackColor = True
        '
        'btnno
        '
        Me.btnno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnno.Location = New System.Drawing.Point(378, 10)
        Me.btnno.Name = "btnno"
        Me.btnno.Size = New System.Drawing.Size(70, 29)
        Me.btnno.TabIndex = 7
        Me.btnno.Text = "&No"
        Me.btnno.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel2.Controls.Add(Me.btnnosave)
        Me.Panel2.Controls.Add(Me.btnhelp)
        Me.Panel2.Controls.Add(Me.btnno)
        Me.Panel2.Controls.Add(Me.btnmore)
        Me.Panel2.Controls.Add(Me.btnsave)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 182)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(540, 47)
        Me.Panel2.TabIndex = 13
        '
        'btnnosave
        '
        Me.btnnosave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnnosave.Location = New System.Drawing.Point(99, 10)
        Me.btnnosave.Name = "btnnosave"
        Me.btnnosave.Size = New System.Drawing.Size(121, 29)
        Me.btnnosave.TabIndex = 9
        Me.btnnosave.Text = "E&xit without saving"
        Me.btnnosave.UseVisualStyleBackColor = True
        '
        'btnhelp
        '
        Me.btnhelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnhelp.AutoSize = True
        Me.btnhelp.Location = New System.Drawing.Point(226, 10)
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Size = New System.Drawing.Size(70, 29)
        Me.btnhelp.TabIndex = 8
        Me.btnhelp.Text = "&Help"
        Me.btnhelp.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(540, 44)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Do you want to save your session and exit AQT?"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtdesc)
        Me.Panel1.Controls.Add(Me.txtsessname)
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(28, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(492, 60)
        Me.Panel1.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Description"
        '
        'txtdesc
        '
        Me.txtdesc.Location = New System.Drawing.Point(99, 35)
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.Size = New System.Drawing.Size(386, 23)
        Me.txtdesc.TabIndex = 3
        '
        'txtsessname
        '
        Me.txtsessname.Location = New System.Drawing.Point(99, 5)
        Me.txtsessname.Name = "txtsessname"
        Me.txtsessname.Size = New System.Drawing.Size(279, 23)
        Me.txtsessname.TabIndex = 2
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(28, 72)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(117, 19)
        Me.rb1.TabIndex = 13
        Me.rb1.Text = "Save Session as...."
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb0
        '
        Me.rb0.AutoSize = True
        Me.rb0.Checked = True
        Me.rb0.Location = New System.Drawing.Point(28, 47)
        Me.rb0.Name = "rb0"
        Me.rb0.Size = New System.Drawing.Size(52, 19)
        Me.rb0.TabIndex = 14
        Me.rb0.TabStop = True
        Me.rb0.Text = "Save "
        Me.rb0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(150, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(303, 15)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Your Session will be restored the next time you start AQT"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(150, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(213, 15)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Your Session will be saved permanently"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.rb0)
        Me.Panel3.Controls.Add(Me.rb1)
        Me.Panel3.Controls.Add(Me.Panel1)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Location = New System.Drawing.Point(0, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(540, 176)
        Me.Panel3.TabIndex = 14
        Me.Panel3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(80, -3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(281, 47)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Do you want to save your session and exit AQT?"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AQT.My.Resources.Resources.quest40
        Me.PictureBox1.Location = New System.Drawing.Point(17, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(47, 46)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'dbasessionsave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(540, 229)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel3)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbasessionsave"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Save Session"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnsave As System.Windows.Forms.Button
    Private WithEvents btnmore As System.Windows.Forms.Button
    Private WithEvents btnno As System.Windows.Forms.Button
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents btnhelp As System.Windows.Forms.Button
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtdesc As System.Windows.Forms.TextBox
    Private WithEvents txtsessname As System.Windows.Forms.TextBox
    Private WithEvents rb1 As System.Windows.Forms.RadioButton
    Private WithEvents rb0 As System.Windows.Forms.RadioButton
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents btnnosave As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
End Class
