<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaoramsg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaoramsg))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnhelp = New System.Windows.Forms.Button()
        Me.btnacc = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkmsg = New System.Windows.Forms.CheckBox()
        Me.cmbdba = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(3)
        Me.Label1.Size = New System.Drawing.Size(513, 200)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(16, 305)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 40)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnhelp
        '
        Me.btnhelp.Location = New System.Drawing.Point(441, 305)
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Size = New System.Drawing.Size(88, 40)
        Me.btnhelp.TabIndex = 2
        Me.btnhelp.Text = "Help"
        Me.btnhelp.UseVisualStyleBackColor = True
        '
        'btnacc
        '
        Me.btnacc.Location = New System.Drawing.Point(211, 305)
        Me.btnacc.Name = "btnacc"
        Me.btnacc.Size = New System.Drawing.Size(122, 40)
        Me.btnacc.TabIndex = 4
        Me.btnacc.Text = "Check Authorities"
        Me.btnacc.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(17, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(511, 29)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Database Explorer slow for Oracle"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkmsg
        '
        Me.chkmsg.AutoSize = True
        Me.chkmsg.Location = New System.Drawing.Point(340, 270)
        Me.chkmsg.Name = "chkmsg"
        Me.chkmsg.Size = New System.Drawing.Size(189, 19)
        Me.chkmsg.TabIndex = 6
        Me.chkmsg.Text = "Don't show this message again"
        Me.chkmsg.UseVisualStyleBackColor = True
        '
        'cmbdba
        '
        Me.cmbdba.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbdba.FormattingEnabled = True
        Me.cmbdba.Items.AddRange(New Object() {"No", "Yes", "Auto"})
        Me.cmbdba.Location = New System.Drawing.Point(112, 266)
        Me.cmbdba.Name = "cmbdba"
        Me.cmbdba.Size = New System.Drawing.Size(87, 23)
        Me.cmbdba.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 269)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Use DBA Views?"
        '
        'dbaoramsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(545, 361)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbdba)
        Me.Controls.Add(Me.chkmsg)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnacc)
        Me.Controls.Add(Me.btnhelp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaoramsg"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Explorer for Oracle"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnhelp As System.Windows.Forms.Button
    Friend WithEvents btnacc As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkmsg As System.Windows.Forms.CheckBox
    Friend WithEvents cmbdba As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
