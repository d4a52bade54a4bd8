<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaaddparm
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
        Me.gbGeneral = New System.Windows.Forms.GroupBox()
        Me.pnlenv = New System.Windows.Forms.Panel()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.cmbenv = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.btnval = New System.Windows.Forms.Button()
        Me.cmbfunc = New System.Windows.Forms.ComboBox()
        Me.txtparmname = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtvalue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblvalue = New System.Windows.Forms.Label()
        Me.rbtype2 = New System.Windows.Forms.RadioButton()
        Me.rbtype1 = New System.Windows.Forms.RadioButton()
        Me.gblist = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkquotes = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtmaxrows = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlxl = New System.Windows.Forms.Panel()
        Me.btnselxl = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbsheet = New System.Windows.Forms.ComboBox()
        Me.txtexcel = New System.Windows.Forms.TextBox()
        Me.txtcolno = New System.Windows.Forms.TextBox()
        Me.txtstartrow = New System.Windows.Forms.TextBox()
        Me.txtdelim = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlq = New System.Windows.Forms.Panel()
        Me.btnlist2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbdbs = New System.Windows.Forms.ComboBox()
        Me.txtquery = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rbq2 = New System.Windows.Forms.RadioButton()
        Me.rbq1 = New System.Windows.Forms.RadioButton()
        Me.gbQuery = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.pnlsellist = New System.Windows.Forms.Panel()
        Me.chklimit = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtidparm = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnlist = New System.Windows.Forms.Button()
        Me.txtselect = New System.Windows.Forms.TextBox()
        Me.lbllist = New System.Windows.Forms.Label()
        Me.pnlfile = New System.Windows.Forms.Panel()
        Me.btnseldir = New System.Windows.Forms.Button()
        Me.txtfiletype = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtfiledir = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cmbseltype = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.chkpwd = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtdesc = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tshelp = New System.Windows.Forms.ToolStripButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PanelB = New System.Windows.Forms.Panel()
        Me.btntest = New System.Windows.Forms.Button()
        Me.btncan = New System.Windows.Forms.Button()
        Me.btnsave = New System.Windows.Forms.Button()
        Me.gbdate = New System.Windows.Forms.GroupBox()
        Me.cmbdateformat = New System.Windows.Forms.ComboBox()
        Me.chkprev = New System.Windows.Forms.CheckBox()
        Me.chkdate2 = New System.Windows.Forms.CheckBox()
        Me.cmbdate = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkdate1 = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.gbGeneral.SuspendLayout()
        Me.pnlenv.SuspendLayout()
        Me.gblist.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlxl.SuspendLayout()
        Me.pnlq.SuspendLayout()
        Me.gbQuery.SuspendLayout()
        Me.pnlsellist.SuspendLayout()
        Me.pnlfile.SuspendLayout()
        Me.pnltop.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.PanelB.SuspendLayout()
        Me.gbdate.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbGeneral
        '
        Me.gbGeneral.Controls.Add(Me.pnlenv)
        Me.gbGeneral.Controls.Add(Me.Label30)
        Me.gbGeneral.Controls.Add(Me.btnval)
        Me.gbGeneral.Controls.Add(Me.cmbfunc)
        Me.gbGeneral.Controls.Add(Me.txtparmname)
        Me.gbGeneral.Controls.Add(Me.Label2)
        Me.gbGeneral.Controls.Add(Me.txtvalue)
        Me.gbGeneral.Controls.Add(Me.Label1)
        Me.gbGeneral.Controls.Add(Me.lblvalue)
        Me.gbGeneral.Controls.Add(Me.rbtype2)
        Me.gbGeneral.Controls.Add(Me.rbtype1)
        Me.gbGeneral.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbGeneral.ForeColor = System.Drawing.Color.Blue
        Me.gbGeneral.Location = New System.Drawing.Point(14, 113)
        Me.gbGeneral.Name = "gbGeneral"
        Me.gbGeneral.Size = New System.Drawing.Size(626, 175)
        Me.gbGeneral.TabIndex = 0
        Me.gbGeneral.TabStop = False
        Me.gbGeneral.Text = "General"
        '
        'pnlenv
        '
        Me.pnlenv.Controls.Add(Me.Label32)
        Me.pnlenv.Controls.Add(Me.cmbenv)
        Me.pnlenv.Location = New System.Drawing.Point(3, 143)
        Me.pnlenv.Name = "pnlenv"
        Me.pnlenv.Size = New System.Drawing.Size(388, 29)
        Me.pnlenv.TabIndex = 40
        Me.pnlenv.Visible = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(7, 1)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(119, 15)
        Me.Label32.TabIndex = 39
        Me.Label32.Text = "Environment variable"
        '
        'cmbenv
        '
        Me.cmbenv.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbenv.FormattingEnabled = True
        Me.cmbenv.Location = New System.Drawing.Point(153, 1)
        Me.cmbenv.Name = "cmbenv"
        Me.cmbenv.Size = New System.Drawing.Size(187, 23)
        Me.cmbenv.TabIndex = 4
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(10, 116)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(116, 15)
        Me.Label30.TabIndex = 38
        Me.Label30.Text = "Set to a special value"
        '
        'btnval
        '
        Me.btnval.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnval.Location = New System.Drawing.Point(555, 84)
        Me.btnval.Name = "btnval"
        Me.btnval.Size = New System.Drawing.Size(31, 21)
        Me.btnval.TabIndex = 37
        Me.btnval.Text = "..."
        Me.btnval.UseVisualStyleBackColor = True
        '
        'cmbfunc
        '
        Me.cmbfunc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbfunc.FormattingEnabled = True
        Me.cmbfunc.Location = New System.Drawing.Point(156, 114)
        Me.cmbfunc.Name = "cmbfunc"
        Me.cmbfunc.Size = New System.Drawing.Size(187, 23)
        Me.cmbfunc.TabIndex = 3
        '
        'txtparmname
        '
        Me.txtparmname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtparmname.Location = New System.Drawing.Point(156, 54)
        Me.txtparmname.Name = "txtparmname"
        Me.txtparmname.Size = New System.Drawing.Size(187, 23)
        Me.txtparmname.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(10, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Parameter Type"
        '
        'txtvalue
        '
        Me.txtvalue.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvalue.Location = New System.Drawing.Point(156, 83)
        Me.txtvalue.Name = "txtvalue"
        Me.txtvalue.Size = New System.Drawing.Size(392, 23)
        Me.txtvalue.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Parameter Name"
        '
        'lblvalue
        '
        Me.lblvalue.AutoSize = True
        Me.lblvalue.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvalue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblvalue.Location = New System.Drawing.Point(10, 87)
        Me.lblvalue.Name = "lblvalue"
        Me.lblvalue.Size = New System.Drawing.Size(92, 15)
        Me.lblvalue.TabIndex = 11
        Me.lblvalue.Text = "Parameter Value"
        '
        'rbtype2
        '
        Me.rbtype2.AutoSize = True
        Me.rbtype2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtype2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtype2.Location = New System.Drawing.Point(364, 26)
        Me.rbtype2.Name = "rbtype2"
        Me.rbtype2.Size = New System.Drawing.Size(168, 19)
        Me.rbtype2.TabIndex = 1
        Me.rbtype2.Text = "Prompt the user for a value"
        Me.rbtype2.UseVisualStyleBackColor = True
        '
        'rbtype1
        '
        Me.rbtype1.AutoSize = True
        Me.rbtype1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtype1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbtype1.Location = New System.Drawing.Point(156, 26)
        Me.rbtype1.Name = "rbtype1"
        Me.rbtype1.Size = New System.Drawing.Size(172, 19)
        Me.rbtype1.TabIndex = 0
        Me.rbtype1.Text = "Set the parameter to a value"
        Me.rbtype1.UseVisualStyleBackColor = True
        '
        'gblist
        '
        Me.gblist.Controls.Add(Me.Panel1)
        Me.gblist.Controls.Add(Me.Label3)
        Me.gblist.Controls.Add(Me.Label14)
        Me.gblist.Controls.Add(Me.chkquotes)
        Me.gblist.Controls.Add(Me.Label13)
        Me.gblist.Controls.Add(Me.txtmaxrows)
        Me.gblist.Controls.Add(Me.Label12)
        Me.gblist.Controls.Add(Me.pnlxl)
        Me.gblist.Controls.Add(Me.txtcolno)
        Me.gblist.Controls.Add(Me.txtstartrow)
        Me.gblist.Controls.Add(Me.txtdelim)
        Me.gblist.Controls.Add(Me.Label11)
        Me.gblist.Controls.Add(Me.Label10)
        Me.gblist.Controls.Add(Me.Label9)
        Me.gblist.Controls.Add(Me.pnlq)
        Me.gblist.Controls.Add(Me.Label4)
        Me.gblist.Controls.Add(Me.rbq2)
        Me.gblist.Controls.Add(Me.rbq1)
        Me.gblist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gblist.ForeColor = System.Drawing.Color.Blue
        Me.gblist.Location = New System.Drawing.Point(658, 119)
        Me.gblist.Name = "gblist"
        Me.gblist.Size = New System.Drawing.Size(626, 270)
        Me.gblist.TabIndex = 2
        Me.gblist.TabStop = False
        Me.gblist.Text = "Set the parameter to a list of values"
        Me.gblist.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Location = New System.Drawing.Point(4, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(616, 51)
        Me.Panel1.TabIndex = 32
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(2, 26)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(611, 17)
        Me.Label28.TabIndex = 31
        Me.Label28.Text = "x"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(2, 7)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(611, 19)
        Me.Label27.TabIndex = 30
        Me.Label27.Text = "This allows you to set the parm to a list of values. You might use this in an IN " & _
    "clause. Example:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(423, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 15)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "0 for no limit"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(182, 242)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(192, 15)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Check this if using character values"
        '
        'chkquotes
        '
        Me.chkquotes.AutoSize = True
        Me.chkquotes.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkquotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkquotes.Location = New System.Drawing.Point(161, 243)
        Me.chkquotes.Name = "chkquotes"
        Me.chkquotes.Size = New System.Drawing.Size(15, 14)
        Me.chkquotes.TabIndex = 27
        Me.chkquotes.TabStop = False
        Me.chkquotes.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(8, 242)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 15)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Enclose values in quotes?"
        '
        'txtmaxrows
        '
        Me.txtmaxrows.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmaxrows.Location = New System.Drawing.Point(362, 208)
        Me.txtmaxrows.Name = "txtmaxrows"
        Me.txtmaxrows.Size = New System.Drawing.Size(53, 23)
        Me.txtmaxrows.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(249, 208)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 15)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Max rows"
        '
        'pnlxl
        '
        Me.pnlxl.Controls.Add(Me.btnselxl)
        Me.pnlxl.Controls.Add(Me.Label8)
        Me.pnlxl.Controls.Add(Me.Label7)
        Me.pnlxl.Controls.Add(Me.cmbsheet)
        Me.pnlxl.Controls.Add(Me.txtexcel)
        Me.pnlxl.Location = New System.Drawing.Point(7, 175)
        Me.pnlxl.Name = "pnlxl"
        Me.pnlxl.Size = New System.Drawing.Size(589, 67)
        Me.pnlxl.TabIndex = 17
        '
        'btnselxl
        '
        Me.btnselxl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnselxl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnselxl.Location = New System.Drawing.Point(529, 6)
        Me.btnselxl.Name = "btnselxl"
        Me.btnselxl.Size = New System.Drawing.Size(31, 21)
        Me.btnselxl.TabIndex = 28
        Me.btnselxl.Text = "..."
        Me.btnselxl.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(2, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 15)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Worksheet"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(3, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 15)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Excel File"
        '
        'cmbsheet
        '
        Me.cmbsheet.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbsheet.FormattingEnabled = True
        Me.cmbsheet.Location = New System.Drawing.Point(154, 37)
        Me.cmbsheet.Name = "cmbsheet"
        Me.cmbsheet.Size = New System.Drawing.Size(206, 23)
        Me.cmbsheet.TabIndex = 14
        '
        'txtexcel
        '
        Me.txtexcel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtexcel.Location = New System.Drawing.Point(154, 5)
        Me.txtexcel.Name = "txtexcel"
        Me.txtexcel.Size = New System.Drawing.Size(369, 23)
        Me.txtexcel.TabIndex = 13
        '
        'txtcolno
        '
        Me.txtcolno.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcolno.Location = New System.Drawing.Point(161, 179)
        Me.txtcolno.Name = "txtcolno"
        Me.txtcolno.Size = New System.Drawing.Size(53, 23)
        Me.txtcolno.TabIndex = 17
        '
        'txtstartrow
        '
        Me.txtstartrow.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtstartrow.Location = New System.Drawing.Point(161, 208)
        Me.txtstartrow.Name = "txtstartrow"
        Me.txtstartrow.Size = New System.Drawing.Size(53, 23)
        Me.txtstartrow.TabIndex = 19
        '
        'txtdelim
        '
        Me.txtdelim.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdelim.Location = New System.Drawing.Point(362, 179)
        Me.txtdelim.Name = "txtdelim"
        Me.txtdelim.Size = New System.Drawing.Size(53, 23)
        Me.txtdelim.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(249, 182)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 15)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Delimit values with"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(8, 208)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 15)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Start Row"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(8, 182)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(134, 15)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Get values from column"
        '
        'pnlq
        '
        Me.pnlq.Controls.Add(Me.btnlist2)
        Me.pnlq.Controls.Add(Me.Label6)
        Me.pnlq.Controls.Add(Me.Label5)
        Me.pnlq.Controls.Add(Me.cmbdbs)
        Me.pnlq.Controls.Add(Me.txtquery)
        Me.pnlq.Location = New System.Drawing.Point(7, 102)
        Me.pnlq.Name = "pnlq"
        Me.pnlq.Size = New System.Drawing.Size(589, 67)
        Me.pnlq.TabIndex = 14
        '
        'btnlist2
        '
        Me.btnlist2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnlist2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnlist2.Location = New System.Drawing.Point(529, 5)
        Me.btnlist2.Name = "btnlist2"
        Me.btnlist2.Size = New System.Drawing.Size(31, 21)
        Me.btnlist2.TabIndex = 27
        Me.btnlist2.Text = "..."
        Me.btnlist2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(3, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 15)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Database"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(3, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 15)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Query"
        '
        'cmbdbs
        '
        Me.cmbdbs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbdbs.FormattingEnabled = True
        Me.cmbdbs.Location = New System.Drawing.Point(154, 37)
        Me.cmbdbs.Name = "cmbdbs"
        Me.cmbdbs.Size = New System.Drawing.Size(206, 23)
        Me.cmbdbs.TabIndex = 16
        '
        'txtquery
        '
        Me.txtquery.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtquery.Location = New System.Drawing.Point(154, 5)
        Me.txtquery.Name = "txtquery"
        Me.txtquery.Size = New System.Drawing.Size(369, 23)
        Me.txtquery.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 15)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Get values from"
        '
        'rbq2
        '
        Me.rbq2.AutoSize = True
        Me.rbq2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbq2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbq2.Location = New System.Drawing.Point(195, 75)
        Me.rbq2.Name = "rbq2"
        Me.rbq2.Size = New System.Drawing.Size(73, 19)
        Me.rbq2.TabIndex = 7
        Me.rbq2.Text = "Excel File"
        Me.rbq2.UseVisualStyleBackColor = True
        '
        'rbq1
        '
        Me.rbq1.AutoSize = True
        Me.rbq1.Checked = True
        Me.rbq1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbq1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbq1.Location = New System.Drawing.Point(119, 75)
        Me.rbq1.Name = "rbq1"
        Me.rbq1.Size = New System.Drawing.Size(57, 19)
        Me.rbq1.TabIndex = 2
        Me.rbq1.TabStop = True
        Me.rbq1.Text = "Query"
        Me.rbq1.UseVisualStyleBackColor = True
        '
        'gbQuery
        '
        Me.gbQuery.Controls.Add(Me.Label31)
        Me.gbQuery.Controls.Add(Me.pnlsellist)
        Me.gbQuery.Controls.Add(Me.pnlfile)
        Me.gbQuery.Controls.Add(Me.cmbseltype)
        Me.gbQuery.Controls.Add(Me.Label22)
        Me.gbQuery.Controls.Add(Me.chkpwd)
        Me.gbQuery.Controls.Add(Me.Label18)
        Me.gbQuery.Controls.Add(Me.Label21)
        Me.gbQuery.Controls.Add(Me.txtdesc)
        Me.gbQuery.Controls.Add(Me.Label17)
        Me.gbQuery.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbQuery.ForeColor = System.Drawing.Color.Blue
        Me.gbQuery.Location = New System.Drawing.Point(658, 421)
        Me.gbQuery.Name = "gbQuery"
        Me.gbQuery.Size = New System.Drawing.Size(625, 275)
        Me.gbQuery.TabIndex = 1
        Me.gbQuery.TabStop = False
        Me.gbQuery.Text = "Query the user with"
        Me.gbQuery.Visible = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Blue
        Me.Label31.Location = New System.Drawing.Point(352, 32)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(235, 15)
        Me.Label31.TabIndex = 28
        Me.Label31.Text = "The name of the parm as shown to the user"
        '
        'pnlsellist
        '
        Me.pnlsellist.Controls.Add(Me.chklimit)
        Me.pnlsellist.Controls.Add(Me.Label26)
        Me.pnlsellist.Controls.Add(Me.Label25)
        Me.pnlsellist.Controls.Add(Me.txtidparm)
        Me.pnlsellist.Controls.Add(Me.Label19)
        Me.pnlsellist.Controls.Add(Me.btnlist)
        Me.pnlsellist.Controls.Add(Me.txtselect)
        Me.pnlsellist.Controls.Add(Me.lbllist)
        Me.pnlsellist.Location = New System.Drawing.Point(6, 178)
        Me.pnlsellist.Name = "pnlsellist"
        Me.pnlsellist.Size = New System.Drawing.Size(605, 91)
        Me.pnlsellist.TabIndex = 27
        Me.pnlsellist.Visible = False
        '
        'chklimit
        '
        Me.chklimit.AutoSize = True
        Me.chklimit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklimit.Location = New System.Drawing.Point(150, 34)
        Me.chklimit.Name = "chklimit"
        Me.chklimit.Size = New System.Drawing.Size(15, 14)
        Me.chklimit.TabIndex = 33
        Me.chklimit.TabStop = False
        Me.chklimit.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(7, 33)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(122, 15)
        Me.Label26.TabIndex = 32
        Me.Label26.Text = "User can enter a value"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(346, 61)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(250, 15)
        Me.Label25.TabIndex = 31
        Me.Label25.Text = "Name of second parm. See Help for more info"
        '
        'txtidparm
        '
        Me.txtidparm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtidparm.Location = New System.Drawing.Point(150, 58)
        Me.txtidparm.Name = "txtidparm"
        Me.txtidparm.Size = New System.Drawing.Size(187, 23)
        Me.txtidparm.TabIndex = 12
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(8, 61)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(46, 15)
        Me.Label19.TabIndex = 29
        Me.Label19.Text = "IDParm"
        '
        'btnlist
        '
        Me.btnlist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnlist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnlist.Location = New System.Drawing.Point(548, 5)
        Me.btnlist.Name = "btnlist"
        Me.btnlist.Size = New System.Drawing.Size(31, 21)
        Me.btnlist.TabIndex = 26
        Me.btnlist.Text = "..."
        Me.btnlist.UseVisualStyleBackColor = True
        '
        'txtselect
        '
        Me.txtselect.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtselect.Location = New System.Drawing.Point(150, 3)
        Me.txtselect.Name = "txtselect"
        Me.txtselect.Size = New System.Drawing.Size(391, 23)
        Me.txtselect.TabIndex = 11
        '
        'lbllist
        '
        Me.lbllist.AutoSize = True
        Me.lbllist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbllist.Location = New System.Drawing.Point(8, 6)
        Me.lbllist.Name = "lbllist"
        Me.lbllist.Size = New System.Drawing.Size(85, 15)
        Me.lbllist.TabIndex = 15
        Me.lbllist.Text = "Select from list"
        '
        'pnlfile
        '
        Me.pnlfile.Controls.Add(Me.btnseldir)
        Me.pnlfile.Controls.Add(Me.txtfiletype)
        Me.pnlfile.Controls.Add(Me.Label24)
        Me.pnlfile.Controls.Add(Me.txtfiledir)
        Me.pnlfile.Controls.Add(Me.Label23)
        Me.pnlfile.Location = New System.Drawing.Point(6, 109)
        Me.pnlfile.Name = "pnlfile"
        Me.pnlfile.Size = New System.Drawing.Size(600, 63)
        Me.pnlfile.TabIndex = 25
        Me.pnlfile.Visible = False
        '
        'btnseldir
        '
        Me.btnseldir.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnseldir.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnseldir.Location = New System.Drawing.Point(548, 1)
        Me.btnseldir.Name = "btnseldir"
        Me.btnseldir.Size = New System.Drawing.Size(31, 21)
        Me.btnseldir.TabIndex = 27
        Me.btnseldir.Text = "..."
        Me.btnseldir.UseVisualStyleBackColor = True
        '
        'txtfiletype
        '
        Me.txtfiletype.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfiletype.Location = New System.Drawing.Point(150, 34)
        Me.txtfiletype.Name = "txtfiletype"
        Me.txtfiletype.Size = New System.Drawing.Size(242, 23)
        Me.txtfiletype.TabIndex = 10
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(8, 37)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(52, 15)
        Me.Label24.TabIndex = 23
        Me.Label24.Text = "File Type"
        '
        'txtfiledir
        '
        Me.txtfiledir.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtfiledir.Location = New System.Drawing.Point(150, 1)
        Me.txtfiledir.Name = "txtfiledir"
        Me.txtfiledir.Size = New System.Drawing.Size(391, 23)
        Me.txtfiledir.TabIndex = 9
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(8, 4)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(76, 15)
        Me.Label23.TabIndex = 21
        Me.Label23.Text = "File Directory"
        '
        'cmbseltype
        '
        Me.cmbseltype.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbseltype.FormattingEnabled = True
        Me.cmbseltype.Items.AddRange(New Object() {"(none)", "List of values", "Select Date ", "Select Time", "Select Timestamp", "File Open dialog", "File Save dialog"})
        Me.cmbseltype.Location = New System.Drawing.Point(156, 85)
        Me.cmbseltype.Name = "cmbseltype"
        Me.cmbseltype.Size = New System.Drawing.Size(187, 23)
        Me.cmbseltype.TabIndex = 8
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(13, 88)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(98, 15)
        Me.Label22.TabIndex = 19
        Me.Label22.Text = "Prompt user with"
        '
        'chkpwd
        '
        Me.chkpwd.AutoSize = True
        Me.chkpwd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkpwd.Location = New System.Drawing.Point(156, 62)
        Me.chkpwd.Name = "chkpwd"
        Me.chkpwd.Size = New System.Drawing.Size(15, 14)
        Me.chkpwd.TabIndex = 8
        Me.chkpwd.TabStop = False
        Me.chkpwd.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(352, 88)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(259, 15)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "Show the user a drop-down list or other prompt"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(13, 61)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 15)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "Password field?"
        '
        'txtdesc
        '
        Me.txtdesc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdesc.Location = New System.Drawing.Point(156, 29)
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.Size = New System.Drawing.Size(187, 23)
        Me.txtdesc.TabIndex = 7
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(14, 32)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 15)
        Me.Label17.TabIndex = 12
        Me.Label17.Text = "Display Name"
        '
        'pnltop
        '
        Me.pnltop.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.pnltop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnltop.Controls.Add(Me.ts)
        Me.pnltop.Controls.Add(Me.Label15)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(1282, 46)
        Me.pnltop.TabIndex = 14
        '
        'ts
        '
        Me.ts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ts.BackColor = System.Drawing.Color.Transparent
        Me.ts.Dock = System.Windows.Forms.DockStyle.None
        Me.ts.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tshelp})
        Me.ts.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ts.Location = New System.Drawing.Point(1213, 4)
        Me.ts.Name = "ts"
        Me.ts.Padding = New System.Windows.Forms.Padding(0)
        Me.ts.Size = New System.Drawing.Size(59, 31)
        Me.ts.TabIndex = 8
        Me.ts.Text = "ToolStrip1"
        '
        'tshelp
        '
        Me.tshelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tshelp.Image = My.Resources.Resources.help24
        Me.tshelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tshelp.ImageTransparentColor = System.Drawing.Color.White
        Me.tshelp.Name = "tshelp"
        Me.tshelp.Size = New System.Drawing.Size(28, 28)
        '
        'Label15
        '
        Me.Label15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(1280, 40)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Add a Parameter to your Query"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label20.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(0, 3)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(1282, 38)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "You can add a parameter to your query. This can either be set to a value, or the " & _
    "user prompted for it. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Parameter custname (for example)" & _
    " can be used in your query as:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelB
        '
        Me.PanelB.Controls.Add(Me.btntest)
        Me.PanelB.Controls.Add(Me.btncan)
        Me.PanelB.Controls.Add(Me.btnsave)
        Me.PanelB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelB.Location = New System.Drawing.Point(0, 702)
        Me.PanelB.Name = "PanelB"
        Me.PanelB.Size = New System.Drawing.Size(1282, 36)
        Me.PanelB.TabIndex = 15
        '
        'btntest
        '
        Me.btntest.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btntest.Location = New System.Drawing.Point(288, 3)
        Me.btntest.Name = "btntest"
        Me.btntest.Size = New System.Drawing.Size(67, 25)
        Me.btntest.TabIndex = 2
        Me.btntest.Text = "Test"
        Me.btntest.UseVisualStyleBackColor = True
        '
        'btncan
        '
        Me.btncan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btncan.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncan.Location = New System.Drawing.Point(1203, 5)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(67, 25)
        Me.btncan.TabIndex = 1
        Me.btncan.Text = "Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        '
        'btnsave
        '
        Me.btnsave.AutoSize = True
        Me.btnsave.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsave.Location = New System.Drawing.Point(11, 3)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(101, 25)
        Me.btnsave.TabIndex = 0
        Me.btnsave.Text = "Add Parmeter"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'gbdate
        '
        Me.gbdate.Controls.Add(Me.cmbdateformat)
        Me.gbdate.Controls.Add(Me.chkprev)
        Me.gbdate.Controls.Add(Me.chkdate2)
        Me.gbdate.Controls.Add(Me.cmbdate)
        Me.gbdate.Controls.Add(Me.Label16)
        Me.gbdate.Controls.Add(Me.chkdate1)
        Me.gbdate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbdate.ForeColor = System.Drawing.Color.Blue
        Me.gbdate.Location = New System.Drawing.Point(14, 303)
        Me.gbdate.Name = "gbdate"
        Me.gbdate.Size = New System.Drawing.Size(625, 121)
        Me.gbdate.TabIndex = 35
        Me.gbdate.TabStop = False
        Me.gbdate.Text = "Date Functions"
        Me.gbdate.Visible = False
        '
        'cmbdateformat
        '
        Me.cmbdateformat.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbdateformat.FormattingEnabled = True
        Me.cmbdateformat.Items.AddRange(New Object() {"yyyy-MM-dd", "MM-dd-yyyy", "dd-MM-yyyy", "HH:mm:ss", "yyyy-MM-dd HH:mm:ss"})
        Me.cmbdateformat.Location = New System.Drawing.Point(156, 75)
        Me.cmbdateformat.Name = "cmbdateformat"
        Me.cmbdateformat.Size = New System.Drawing.Size(187, 23)
        Me.cmbdateformat.TabIndex = 36
        '
        'chkprev
        '
        Me.chkprev.AutoSize = True
        Me.chkprev.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkprev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkprev.Location = New System.Drawing.Point(364, 39)
        Me.chkprev.Name = "chkprev"
        Me.chkprev.Size = New System.Drawing.Size(71, 19)
        Me.chkprev.TabIndex = 35
        Me.chkprev.TabStop = False
        Me.chkprev.Text = "Previous"
        Me.chkprev.UseVisualStyleBackColor = True
        '
        'chkdate2
        '
        Me.chkdate2.AutoSize = True
        Me.chkdate2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdate2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdate2.Location = New System.Drawing.Point(15, 52)
        Me.chkdate2.Name = "chkdate2"
        Me.chkdate2.Size = New System.Drawing.Size(119, 19)
        Me.chkdate2.TabIndex = 6
        Me.chkdate2.TabStop = False
        Me.chkdate2.Text = "Set date to end of"
        Me.chkdate2.UseVisualStyleBackColor = True
        '
        'cmbdate
        '
        Me.cmbdate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbdate.FormattingEnabled = True
        Me.cmbdate.Items.AddRange(New Object() {"Hour", "Day", "Week", "Month", "Year"})
        Me.cmbdate.Location = New System.Drawing.Point(156, 35)
        Me.cmbdate.Name = "cmbdate"
        Me.cmbdate.Size = New System.Drawing.Size(187, 23)
        Me.cmbdate.TabIndex = 5
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(12, 83)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 15)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "Date Format"
        '
        'chkdate1
        '
        Me.chkdate1.AutoSize = True
        Me.chkdate1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdate1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdate1.Location = New System.Drawing.Point(15, 27)
        Me.chkdate1.Name = "chkdate1"
        Me.chkdate1.Size = New System.Drawing.Size(122, 19)
        Me.chkdate1.TabIndex = 5
        Me.chkdate1.TabStop = False
        Me.chkdate1.Text = "Set date to start of"
        Me.chkdate1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Label29)
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1282, 64)
        Me.Panel2.TabIndex = 36
        '
        'Label29
        '
        Me.Label29.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label29.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label29.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Blue
        Me.Label29.Location = New System.Drawing.Point(0, 40)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(1282, 20)
        Me.Label29.TabIndex = 30
        Me.Label29.Text = "x"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dbaaddparm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1282, 738)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.gbdate)
        Me.Controls.Add(Me.PanelB)
        Me.Controls.Add(Me.pnltop)
        Me.Controls.Add(Me.gbQuery)
        Me.Controls.Add(Me.gblist)
        Me.Controls.Add(Me.gbGeneral)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaaddparm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Parameter"
        Me.gbGeneral.ResumeLayout(False)
        Me.gbGeneral.PerformLayout()
        Me.pnlenv.ResumeLayout(False)
        Me.pnlenv.PerformLayout()
        Me.gblist.ResumeLayout(False)
        Me.gblist.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlxl.ResumeLayout(False)
        Me.pnlxl.PerformLayout()
        Me.pnlq.ResumeLayout(False)
        Me.pnlq.PerformLayout()
        Me.gbQuery.ResumeLayout(False)
        Me.gbQuery.PerformLayout()
        Me.pnlsellist.ResumeLayout(False)
        Me.pnlsellist.PerformLayout()
        Me.pnlfile.ResumeLayout(False)
        Me.pnlfile.PerformLayout()
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.PanelB.ResumeLayout(False)
        Me.PanelB.PerformLayout()
        Me.gbdate.ResumeLayout(False)
        Me.gbdate.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents rbtype2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtype1 As System.Windows.Forms.RadioButton
    Friend WithEvents gblist As System.Windows.Forms.GroupBox
    Friend WithEvents gbQuery As System.Windows.Forms.GroupBox
    Friend WithEvents cmbfunc As System.Windows.Forms.ComboBox
    Friend WithEvents txtparmname As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbsheet As System.Windows.Forms.ComboBox
    Friend WithEvents txtexcel As System.Windows.Forms.TextBox
    Friend WithEvents rbq2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtquery As System.Windows.Forms.TextBox
    Friend WithEvents rbq1 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlxl As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents pnlq As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbdbs As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtmaxrows As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtcolno As System.Windows.Forms.TextBox
    Friend WithEvents txtstartrow As System.Windows.Forms.TextBox
    Friend WithEvents txtdelim As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkquotes As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tshelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PanelB As System.Windows.Forms.Panel
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents lblvalue As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents pnlfile As System.Windows.Forms.Panel
    Friend WithEvents btnseldir As System.Windows.Forms.Button
    Friend WithEvents txtfiletype As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtfiledir As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cmbseltype As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chkpwd As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lbllist As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtdesc As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents pnlsellist As System.Windows.Forms.Panel
    Friend WithEvents btntest As System.Windows.Forms.Button
    Friend WithEvents gbdate As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbdate As System.Windows.Forms.ComboBox
    Friend WithEvents chkdate2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkdate1 As System.Windows.Forms.CheckBox
    Friend WithEvents chklimit As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtidparm As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnlist As System.Windows.Forms.Button
    Friend WithEvents txtselect As System.Windows.Forms.TextBox
    Friend WithEvents cmbenv As System.Windows.Forms.ComboBox
    Friend WithEvents chkprev As System.Windows.Forms.CheckBox
    Friend WithEvents btnlist2 As System.Windows.Forms.Button
    Friend WithEvents btnselxl As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnval As System.Windows.Forms.Button
    Friend WithEvents cmbdateformat As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents pnlenv As System.Windows.Forms.Panel
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtvalue As System.Windows.Forms.TextBox
End Class
