<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaenv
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaenv))
        Me.btnok = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.rb1 = New System.Windows.Forms.RadioButton
        Me.rb2 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rb3 = New System.Windows.Forms.RadioButton
        Me.sc = New System.Windows.Forms.SplitContainer
        Me.xg = New Xceed.Grid.GridControl
        Me.btndel = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.bntsetval = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtname = New System.Windows.Forms.TextBox
        Me.txtval = New System.Windows.Forms.TextBox
        Me.chkup = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnok
        '
        Me.btnok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnok.Location = New System.Drawing.Point(308, 515)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(110, 31)
        Me.btnok.TabIndex = 2
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(11, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(407, 14)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Use this window to view or update your environment variables " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Checked = True
        Me.rb1.Location = New System.Drawing.Point(21, 13)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(71, 19)
        Me.rb1.TabIndex = 5
        Me.rb1.TabStop = True
        Me.rb1.Text = "Machine"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(133, 13)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(48, 19)
        Me.rb2.TabIndex = 6
        Me.rb2.Text = "User"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb3)
        Me.GroupBox1.Controls.Add(Me.rb1)
        Me.GroupBox1.Controls.Add(Me.rb2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 39)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.Location = New System.Drawing.Point(224, 13)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(65, 19)
        Me.rb3.TabIndex = 7
        Me.rb3.Text = "Process"
        Me.rb3.UseVisualStyleBackColor = True
        '
        'sc
        '
        Me.sc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc.Location = New System.Drawing.Point(12, 71)
        Me.sc.Name = "sc"
        Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc.Panel1
        '
        Me.sc.Panel1.Controls.Add(Me.xg)
        '
        'sc.Panel2
        '
        Me.sc.Panel2.Controls.Add(Me.btndel)
        Me.sc.Panel2.Controls.Add(Me.Label3)
        Me.sc.Panel2.Controls.Add(Me.bntsetval)
        Me.sc.Panel2.Controls.Add(Me.Label2)
        Me.sc.Panel2.Controls.Add(Me.txtname)
        Me.sc.Panel2.Controls.Add(Me.txtval)
        Me.sc.Size = New System.Drawing.Size(673, 435)
        Me.sc.SplitterDistance = 241
        Me.sc.SplitterWidth = 5
        Me.sc.TabIndex = 10
        '
        'xg
        '
        Me.xg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xg.Location = New System.Drawing.Point(0, 0)
        Me.xg.Name = "xg"
        Me.xg.Size = New System.Drawing.Size(671, 239)
        Me.xg.TabIndex = 0
        '
        'btndel
        '
        Me.btndel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btndel.Location = New System.Drawing.Point(265, 107)
        Me.btndel.Name = "btndel"
        Me.btndel.Size = New System.Drawing.Size(190, 31)
        Me.btndel.TabIndex = 7
        Me.btndel.Text = "Delete Value"
        Me.btndel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(361, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(292, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Change to another value to create a new variable"
        '
        'bntsetval
        '
        Me.bntsetval.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bntsetval.Location = New System.Drawing.Point(23, 107)
        Me.bntsetval.Name = "bntsetval"
        Me.bntsetval.Size = New System.Drawing.Size(190, 31)
        Me.bntsetval.TabIndex = 5
        Me.bntsetval.Text = "Update or Create Value"
        Me.bntsetval.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(26, 142)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(631, 52)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'txtname
        '
        Me.txtname.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtname.Location = New System.Drawing.Point(23, 8)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(332, 23)
        Me.txtname.TabIndex = 1
        '
        'txtval
        '
        Me.txtval.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtval.Location = New System.Drawing.Point(23, 38)
        Me.txtval.Multiline = True
        Me.txtval.Name = "txtval"
        Me.txtval.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtval.Size = New System.Drawing.Size(630, 62)
        Me.txtval.TabIndex = 0
        '
        'chkup
        '
        Me.chkup.AutoSize = True
        Me.chkup.Location = New System.Drawing.Point(494, 39)
        Me.chkup.Name = "chkup"
        Me.chkup.Size = New System.Drawing.Size(128, 19)
        Me.chkup.TabIndex = 11
        Me.chkup.Text = "Show Update panel"
        Me.chkup.UseVisualStyleBackColor = True
        '
        'dbaenv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(697, 555)
        Me.Controls.Add(Me.chkup)
        Me.Controls.Add(Me.sc)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnok)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "dbaenv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Environment Variables"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel2.ResumeLayout(False)
        Me.sc.Panel2.PerformLayout()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb3 As System.Windows.Forms.RadioButton
    Friend WithEvents sc As System.Windows.Forms.SplitContainer
    Private WithEvents xg As Xceed.Grid.GridControl
    Friend WithEvents bntsetval As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents txtval As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkup As System.Windows.Forms.CheckBox
    Friend WithEvents btndel As System.Windows.Forms.Button
End Class
