<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbadatacompexp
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtfname = New System.Windows.Forms.TextBox()
        Me.txtsheet = New System.Windows.Forms.TextBox()
        Me.cmbformat = New System.Windows.Forms.ComboBox()
        Me.chknew = New System.Windows.Forms.CheckBox()
        Me.btnok = New System.Windows.Forms.Button()
        Me.btncan = New System.Windows.Forms.Button()
        Me.btnsel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select File"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Worksheet"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Excel File Format"
        '
        'txtfname
        '
        Me.txtfname.Location = New System.Drawing.Point(154, 12)
        Me.txtfname.Name = "txtfname"
        Me.txtfname.Size = New System.Drawing.Size(333, 23)
        Me.txtfname.TabIndex = 3
        '
        'txtsheet
        '
        Me.txtsheet.Location = New System.Drawing.Point(155, 47)
        Me.txtsheet.Name = "txtsheet"
        Me.txtsheet.Size = New System.Drawing.Size(210, 23)
        Me.txtsheet.TabIndex = 4
        '
        'cmbformat
        '
        Me.cmbformat.FormattingEnabled = True
        Me.cmbformat.Location = New System.Drawing.Point(154, 103)
        Me.cmbformat.Name = "cmbformat"
        Me.cmbformat.Size = New System.Drawing.Size(212, 23)
        Me.cmbformat.TabIndex = 5
        '
        'chknew
        '
        Me.chknew.AutoSize = True
        Me.chknew.Location = New System.Drawing.Point(14, 77)
        Me.chknew.Name = "chknew"
        Me.chknew.Size = New System.Drawing.Size(161, 19)
        Me.chknew.TabIndex = 6
        Me.chknew.Text = "Create New Sheet if exists"
        Me.chknew.UseVisualStyleBackColor = True
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(12, 221)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(133, 36)
        Me.btnok.TabIndex = 7
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'btncan
        '
        Me.btncan.Location = New System.Drawing.Point(403, 221)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(133, 36)
        Me.btncan.TabIndex = 8
        Me.btncan.Text = "Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        '
        'btnsel
        '
        Me.btnsel.Location = New System.Drawing.Point(493, 12)
        Me.btnsel.Name = "btnsel"
        Me.btnsel.Size = New System.Drawing.Size(43, 25)
        Me.btnsel.TabIndex = 9
        Me.btnsel.Text = "..."
        Me.btnsel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(15, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(340, 57)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "For both File and Worksheet you can specify:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<schema> this will be replaced with th" & _
    "e schema name" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<tname>   this will be replaced with the table name"
        '
        'dbadatacompexp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 266)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnsel)
        Me.Controls.Add(Me.btncan)
        Me.Controls.Add(Me.btnok)
        Me.Controls.Add(Me.chknew)
        Me.Controls.Add(Me.cmbformat)
        Me.Controls.Add(Me.txtsheet)
        Me.Controls.Add(Me.txtfname)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbadatacompexp"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtfname As System.Windows.Forms.TextBox
    Friend WithEvents txtsheet As System.Windows.Forms.TextBox
    Friend WithEvents cmbformat As System.Windows.Forms.ComboBox
    Friend WithEvents chknew As System.Windows.Forms.CheckBox
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents btnsel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
