<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbafavadd
    Inherits System.Windows.Forms.Form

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
	Public WithEvents _optfavtype_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optfavtype_0 As System.Windows.Forms.RadioButton
	Public WithEvents comnew As System.Windows.Forms.Button
	Public WithEvents comcan As System.Windows.Forms.Button
	Public WithEvents comok As System.Windows.Forms.Button
	Public WithEvents txtdesc As System.Windows.Forms.TextBox
	Public WithEvents tv As System.Windows.Forms.TreeView
	Public WithEvents txtqshort As System.Windows.Forms.TextBox
	Public WithEvents comquery As System.Windows.Forms.Button
	Public WithEvents txtquery As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents fpquery As System.Windows.Forms.GroupBox
	Public WithEvents txttype As System.Windows.Forms.TextBox
	Public WithEvents txtname As System.Windows.Forms.TextBox
	Public WithEvents comsel As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents fpobj As System.Windows.Forms.GroupBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._optfavtype_1 = New System.Windows.Forms.RadioButton
		Me._optfavtype_0 = New System.Windows.Forms.RadioButton
		Me.comnew = New System.Windows.Forms.Button
		Me.comcan = New System.Windows.Forms.Button
		Me.comok = New System.Windows.Forms.Button
		Me.txtdesc = New System.Windows.Forms.TextBox
		Me.tv = New System.Windows.Forms.TreeView
		Me.fpquery = New System.Windows.Forms.GroupBox
		Me.txtqshort = New System.Windows.Forms.TextBox
		Me.comquery = New System.Windows.Forms.Button
		Me.txtquery = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.fpobj = New System.Windows.Forms.GroupBox
		Me.txttype = New System.Windows.Forms.TextBox
		Me.txtname = New System.Windows.Forms.TextBox
		Me.comsel = New System.Windows.Forms.Button
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.optschema = New System.Windows.Forms.RadioButton
		Me.chkdbs = New System.Windows.Forms.CheckBox
		Me.fpquery.SuspendLayout()
		Me.fpobj.SuspendLayout()
		Me.SuspendLayout()
		'
		'_optfavtype_1
		'
		Me._optfavtype_1.AutoSize = True
		Me._optfavtype_1.BackColor = System.Drawing.SystemColors.Control
		Me._optfavtype_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optfavtype_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optfavtype_1.Location = New System.Drawing.Point(224, 8)
		Me._optfavtype_1.Name = "_optfavtype_1"
		Me._optfavtype_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optfavtype_1.Size = New System.Drawing.Size(175, 19)
		Me._optfavtype_1.TabIndex = 9
		Me._optfavtype_1.TabStop = True
		Me._optfavtype_1.Tag = "1"
		Me._optfavtype_1.Text = "Query, Saved Result or Chart"
		Me._optfavtype_1.UseVisualStyleBackColor = True
		'
		'_optfavtype_0
		'
		Me._optfavtype_0.AutoSize = True
		Me._optfavtype_0.BackColor = System.Drawing.SystemColors.Control
		Me._optfavtype_0.Checked = True
		Me._optfavtype_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optfavtype_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optfavtype_0.Location = New System.Drawing.Point(107, 8)
		Me._optfavtype_0.Name = "_optfavtype_0"
		Me._optfavtype_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optfavtype_0.Size = New System.Drawing.Size(111, 19)
		Me._optfavtype_0.TabIndex = 8
		Me._optfavtype_0.TabStop = True
		Me._optfavtype_0.Tag = "0"
		Me._optfavtype_0.Text = "Database Object"
		Me._optfavtype_0.UseVisualStyleBackColor = True
		'
		'comnew
		'
		Me.comnew.BackColor = System.Drawing.SystemColors.Control
		Me.comnew.Cursor = System.Windows.Forms.Cursors.Default
		Me.comnew.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comnew.Location = New System.Drawing.Point(447, 167)
		Me.comnew.Name = "comnew"
		Me.comnew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comnew.Size = New System.Drawing.Size(85, 29)
		Me.comnew.TabIndex = 6
		Me.comnew.Text = "New Folder"
		Me.comnew.UseVisualStyleBackColor = True
		'
		'comcan
		'
		Me.comcan.BackColor = System.Drawing.SystemColors.Control
		Me.comcan.Cursor = System.Windows.Forms.Cursors.Default
		Me.comcan.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.comcan.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comcan.Location = New System.Drawing.Point(447, 398)
		Me.comcan.Name = "comcan"
		Me.comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comcan.Size = New System.Drawing.Size(85, 29)
		Me.comcan.TabIndex = 5
		Me.comcan.Text = "Cancel"
		Me.comcan.UseVisualStyleBackColor = True
		'
		'comok
		'
		Me.comok.BackColor = System.Drawing.SystemColors.Control
		Me.comok.Cursor = System.Windows.Forms.Cursors.Default
		Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comok.Location = New System.Drawing.Point(9, 398)
		Me.comok.Name = "comok"
		Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comok.Size = New System.Drawing.Size(85, 29)
		Me.comok.TabIndex = 4
		Me.comok.Text = "OK"
		Me.comok.UseVisualStyleBackColor = True
		'
		'txtdesc
		'
		Me.txtdesc.AcceptsReturn = True
		Me.txtdesc.BackColor = System.Drawing.SystemColors.Window
		Me.txtdesc.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtdesc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtdesc.Location = New System.Drawing.Point(9, 369)
		Me.txtdesc.MaxLength = 0
		Me.txtdesc.Name = "txtdesc"
		Me.txtdesc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtdesc.Size = New System.Drawing.Size(434, 23)
		Me.txtdesc.TabIndex = 3
		'
		'tv
		'
		Me.tv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.tv.HideSelection = False
		Me.tv.Indent = 6
		Me.tv.LabelEdit = True
		Me.tv.Location = New System.Drawing.Point(13, 167)
		Me.tv.Name = "tv"
		Me.tv.Size = New System.Drawing.Size(430, 144)
		Me.tv.TabIndex = 0
		'
		'fpquery
		'
		Me.fpquery.BackColor = System.Drawing.SystemColors.Control
		Me.fpquery.Controls.Add(Me.txtqshort)
		Me.fpquery.Controls.Add(Me.comquery)
		Me.fpquery.Controls.Add(Me.txtquery)
		Me.fpquery.Controls.Add(Me.Label7)
		Me.fpquery.Controls.Add(Me.Label5)
		Me.fpquery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fpquery.Location = New System.Drawing.Point(9, 37)
		Me.fpquery.Name = "fpquery"
		Me.fpquery.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fpquery.Size = New System.Drawing.Size(500, 93)
		Me.fpquery.TabIndex = 16
		Me.fpquery.TabStop = False
		Me.fpquery.Visible = False
		'
		'txtqshort
		'
		Me.txtqshort.AcceptsReturn = True
		Me.txtqshort.BackColor = System.Drawing.SystemColors.Window
		Me.txtqshort.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtqshort.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtqshort.Location = New System.Drawing.Point(103, 46)
		Me.txtqshort.MaxLength = 0
		Me.txtqshort.Name = "txtqshort"
		Me.txtqshort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtqshort.Size = New System.Drawing.Size(206, 23)
		Me.txtqshort.TabIndex = 21
		'
		'comquery
		'
		Me.comquery.BackColor = System.Drawing.SystemColors.Control
		Me.comquery.Cursor = System.Windows.Forms.Cursors.Default
		Me.comquery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comquery.Location = New System.Drawing.Point(440, 19)
		Me.comquery.Name = "comquery"
		Me.comquery.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comquery.Size = New System.Drawing.Size(38, 22)
		Me.comquery.TabIndex = 18
		Me.comquery.Text = "..."
		Me.comquery.UseVisualStyleBackColor = True
		'
		'txtquery
		'
		Me.txtquery.AcceptsReturn = True
		Me.txtquery.BackColor = System.Drawing.SystemColors.Window
		Me.txtquery.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtquery.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtquery.Location = New System.Drawing.Point(103, 18)
		Me.txtquery.MaxLength = 0
		Me.txtquery.Name = "txtquery"
		Me.txtquery.ReadOnly = True
		Me.txtquery.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtquery.Size = New System.Drawing.Size(331, 23)
		Me.txtquery.TabIndex = 17
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(9, 46)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(76, 20)
		Me.Label7.TabIndex = 20
		Me.Label7.Text = "Short name"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(9, 18)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(85, 20)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "Query"
		'
		'fpobj
		'
		Me.fpobj.BackColor = System.Drawing.SystemColors.Control
		Me.fpobj.Controls.Add(Me.txttype)
		Me.fpobj.Controls.Add(Me.txtname)
		Me.fpobj.Controls.Add(Me.comsel)
		Me.fpobj.Controls.Add(Me.Label4)
		Me.fpobj.Controls.Add(Me.Label2)
		Me.fpobj.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fpobj.Location = New System.Drawing.Point(9, 37)
		Me.fpobj.Name = "fpobj"
		Me.fpobj.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fpobj.Size = New System.Drawing.Size(523, 93)
		Me.fpobj.TabIndex = 10
		Me.fpobj.TabStop = False
		'
		'txttype
		'
		Me.txttype.AcceptsReturn = True
		Me.txttype.BackColor = System.Drawing.SystemColors.Window
		Me.txttype.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txttype.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txttype.Location = New System.Drawing.Point(103, 46)
		Me.txttype.MaxLength = 0
		Me.txttype.Name = "txttype"
		Me.txttype.ReadOnly = True
		Me.txttype.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txttype.Size = New System.Drawing.Size(206, 23)
		Me.txttype.TabIndex = 14
		'
		'txtname
		'
		Me.txtname.AcceptsReturn = True
		Me.txtname.BackColor = System.Drawing.SystemColors.Window
		Me.txtname.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtname.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtname.Location = New System.Drawing.Point(103, 18)
		Me.txtname.MaxLength = 0
		Me.txtname.Name = "txtname"
		Me.txtname.ReadOnly = True
		Me.txtname.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtname.Size = New System.Drawing.Size(331, 23)
		Me.txtname.TabIndex = 12
		'
		'comsel
		'
		Me.comsel.BackColor = System.Drawing.SystemColors.Control
		Me.comsel.Cursor = System.Windows.Forms.Cursors.Default
		Me.comsel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.comsel.Location = New System.Drawing.Point(440, 19)
		Me.comsel.Name = "comsel"
		Me.comsel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.comsel.Size = New System.Drawing.Size(38, 22)
		Me.comsel.TabIndex = 11
		Me.comsel.Text = "..."
		Me.comsel.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(9, 46)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(85, 20)
		Me.Label4.TabIndex = 15
		Me.Label4.Text = "Object Type"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(9, 18)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(104, 20)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "Object Name"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(9, 9)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(104, 20)
		Me.Label6.TabIndex = 7
		Me.Label6.Text = "Type of Favorite"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(9, 351)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(300, 20)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "You can enter a description for your object"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(14, 144)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(290, 20)
		Me.Label1.TabIndex = 1
		Me.Label1.Text = "Select the folder you wish to create the object in"
		'
		'optschema
		'
		Me.optschema.AutoSize = True
		Me.optschema.BackColor = System.Drawing.SystemColors.Control
		Me.optschema.Checked = False
		Me.optschema.Cursor = System.Windows.Forms.Cursors.Default
		Me.optschema.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optschema.Location = New System.Drawing.Point(420, 8)
		Me.optschema.Name = "optschema"
		Me.optschema.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optschema.Size = New System.Drawing.Size(67, 19)
		Me.optschema.TabIndex = 17
		Me.optschema.TabStop = True
		Me.optschema.Text = "Schema"
		Me.optschema.UseVisualStyleBackColor = True
		'
		'chkdbs
		'
		Me.chkdbs.AutoSize = True
		Me.chkdbs.Location = New System.Drawing.Point(16, 318)
		Me.chkdbs.Name = "chkdbs"
		Me.chkdbs.Size = New System.Drawing.Size(144, 19)
		Me.chkdbs.TabIndex = 18
		Me.chkdbs.Text = "Show for all Databases"
		Me.chkdbs.UseVisualStyleBackColor = True
		'
		'dbafavadd
		'
		Me.AcceptButton = Me.comok
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.comcan
		Me.ClientSize = New System.Drawing.Size(538, 440)
		Me.Controls.Add(Me.chkdbs)
		Me.Controls.Add(Me.optschema)
		Me.Controls.Add(Me._optfavtype_1)
		Me.Controls.Add(Me._optfavtype_0)
		Me.Controls.Add(Me.comnew)
		Me.Controls.Add(Me.comcan)
		Me.Controls.Add(Me.comok)
		Me.Controls.Add(Me.txtdesc)
		Me.Controls.Add(Me.tv)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.fpobj)
		Me.Controls.Add(Me.fpquery)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dbafavadd"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Add to Favorites"
		Me.fpquery.ResumeLayout(False)
		Me.fpquery.PerformLayout()
		Me.fpobj.ResumeLayout(False)
		Me.fpobj.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public WithEvents optschema As System.Windows.Forms.RadioButton
    Friend WithEvents chkdbs As System.Windows.Forms.CheckBox
#End Region
End Class
