<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaabout2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaabout2))
        Me.btnok = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlabout = New System.Windows.Forms.Panel()
        Me.lblarch = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnupd = New AQT.UserButton()
        Me.btnnew = New AQT.UserButton()
        Me.lbldate = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblbuild = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblversion = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnreg = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblDisclaimer = New System.Windows.Forms.Label()
        Me.pnlcopy = New System.Windows.Forms.Panel()
        Me.btnweb = New AQT.UserButton()
        Me.btneula = New AQT.UserButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lbllicmsg = New System.Windows.Forms.Label()
        Me.prog = New System.Windows.Forms.ProgressBar()
        Me.lblusing = New System.Windows.Forms.Label()
        Me.lbledition = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlver = New System.Windows.Forms.Panel()
        Me.btnpurch3 = New AQT.UserButton()
        Me.btneval11 = New AQT.UserButton()
        Me.lblver2 = New System.Windows.Forms.Label()
        Me.lblver1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblver3 = New System.Windows.Forms.Label()
        Me.pnltrial = New System.Windows.Forms.Panel()
        Me.btnpurch = New AQT.UserButton()
        Me.btneval = New AQT.UserButton()
        Me.lbltrial2 = New System.Windows.Forms.Label()
        Me.lbltrial3 = New System.Windows.Forms.Label()
        Me.lbltrial1 = New System.Windows.Forms.Label()
        Me.lbltrialhead = New System.Windows.Forms.Label()
        Me.pnleval = New System.Windows.Forms.Panel()
        Me.btneval3 = New AQT.UserButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.pnlbeta = New System.Windows.Forms.Panel()
        Me.lblbuild2 = New System.Windows.Forms.Label()
        Me.btnv11trial = New AQT.UserButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pnlext = New System.Windows.Forms.Panel()
        Me.btnpurch2 = New AQT.UserButton()
        Me.btnevalX = New AQT.UserButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlline = New System.Windows.Forms.Panel()
        Me.lbldays = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.PictureBox()
        Me.tim = New System.Windows.Forms.Timer(Me.components)
        Me.pnlabout.SuspendLayout()
        Me.pnlcopy.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlver.SuspendLayout()
        Me.pnltrial.SuspendLayout()
        Me.pnleval.SuspendLayout()
        Me.pnlbeta.SuspendLayout()
        Me.pnlext.SuspendLayout()
        CType(Me.pb1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(11, 3)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(75, 26)
        Me.btnok.TabIndex = 1
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 32.0!)
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(178, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(429, 59)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Advanced Query Tool"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlabout
        '
        Me.pnlabout.BackColor = System.Drawing.Color.White
        Me.pnlabout.Controls.Add(Me.lblarch)
        Me.pnlabout.Controls.Add(Me.Label4)
        Me.pnlabout.Controls.Add(Me.btnupd)
        Me.pnlabout.Controls.Add(Me.btnnew)
        Me.pnlabout.Controls.Add(Me.lbldate)
        Me.pnlabout.Controls.Add(Me.Label12)
        Me.pnlabout.Controls.Add(Me.lblbuild)
        Me.pnlabout.Controls.Add(Me.Label8)
        Me.pnlabout.Controls.Add(Me.lblversion)
        Me.pnlabout.Controls.Add(Me.Label3)
        Me.pnlabout.Location = New System.Drawing.Point(18, 192)
        Me.pnlabout.Name = "pnlabout"
        Me.pnlabout.Size = New System.Drawing.Size(325, 200)
        Me.pnlabout.TabIndex = 3
        '
        'lblarch
        '
        Me.lblarch.AutoSize = True
        Me.lblarch.Location = New System.Drawing.Point(127, 99)
        Me.lblarch.Name = "lblarch"
        Me.lblarch.Size = New System.Drawing.Size(13, 15)
        Me.lblarch.TabIndex = 31
        Me.lblarch.Text = "x"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 17)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Architecture:"
        '
        'btnupd
        '
        Me.btnupd.AutoSize = True
        Me.btnupd.BackColor = System.Drawing.Color.Transparent
        Me.btnupd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnupd.FlatAppearance.BorderSize = 0
        Me.btnupd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnupd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnupd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnupd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnupd.Image = Global.AQT.My.Resources.Resources.help
        Me.btnupd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnupd.Location = New System.Drawing.Point(9, 123)
        Me.btnupd.Name = "btnupd"
        Me.btnupd.Size = New System.Drawing.Size(147, 30)
        Me.btnupd.TabIndex = 29
        Me.btnupd.TabStop = False
        Me.btnupd.Text = "Check for Updates"
        Me.btnupd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnupd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnupd.UseVisualStyleBackColor = False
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
        Me.btnnew.Image = Global.AQT.My.Resources.Resources.help
        Me.btnnew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnnew.Location = New System.Drawing.Point(9, 158)
        Me.btnnew.Name = "btnnew"
        Me.btnnew.Size = New System.Drawing.Size(147, 30)
        Me.btnnew.TabIndex = 28
        Me.btnnew.TabStop = False
        Me.btnnew.Text = "What's New"
        Me.btnnew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnnew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnnew.UseVisualStyleBackColor = False
        '
        'lbldate
        '
        Me.lbldate.AutoSize = True
        Me.lbldate.Location = New System.Drawing.Point(127, 71)
        Me.lbldate.Name = "lbldate"
        Me.lbldate.Size = New System.Drawing.Size(74, 15)
        Me.lbldate.TabIndex = 24
        Me.lbldate.Text = "AQT v10.1.1c"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(9, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 17)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Build Date:"
        '
        'lblbuild
        '
        Me.lblbuild.AutoSize = True
        Me.lblbuild.Location = New System.Drawing.Point(127, 42)
        Me.lblbuild.Name = "lblbuild"
        Me.lblbuild.Size = New System.Drawing.Size(74, 15)
        Me.lblbuild.TabIndex = 22
        Me.lblbuild.Text = "AQT v10.1.1c"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(9, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 17)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Build Number:"
        '
        'lblversion
        '
        Me.lblversion.AutoSize = True
        Me.lblversion.Location = New System.Drawing.Point(127, 15)
        Me.lblversion.Name = "lblversion"
        Me.lblversion.Size = New System.Drawing.Size(74, 15)
        Me.lblversion.TabIndex = 1
        Me.lblversion.Text = "AQT v10.1.1c"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Product Version:"
        '
        'btnreg
        '
        Me.btnreg.AutoSize = True
        Me.btnreg.Location = New System.Drawing.Point(548, 3)
        Me.btnreg.Name = "btnreg"
        Me.btnreg.Size = New System.Drawing.Size(135, 26)
        Me.btnreg.TabIndex = 4
        Me.btnreg.Text = "Registration Details"
        Me.btnreg.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(241, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(327, 21)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "The simple and fast cross-database query tool"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(9, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(297, 38)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Copyright 1999-2024  Zalvitra Associates Ltd. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "All rights reserv" & _
            "ed."
        '
        'lblDisclaimer
        '
        Me.lblDisclaimer.BackColor = System.Drawing.Color.Transparent
        Me.lblDisclaimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDisclaimer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisclaimer.ForeColor = System.Drawing.Color.Black
        Me.lblDisclaimer.Location = New System.Drawing.Point(9, 47)
        Me.lblDisclaimer.Name = "lblDisclaimer"
        Me.lblDisclaimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDisclaimer.Size = New System.Drawing.Size(297, 63)
        Me.lblDisclaimer.TabIndex = 14
        Me.lblDisclaimer.Text = "This program, the design and concept are copyright Zalvitra Associates Limited, P.O" & _
            ". Box 100, Sampletown, Exampleland (www.vendor.example)."
        '
        'pnlcopy
        '
        Me.pnlcopy.BackColor = System.Drawing.Color.White
        Me.pnlcopy.Controls.Add(Me.btnweb)
        Me.pnlcopy.Controls.Add(Me.btneula)
        Me.pnlcopy.Controls.Add(Me.lblDisclaimer)
        Me.pnlcopy.Controls.Add(Me.Label7)
        Me.pnlcopy.Location = New System.Drawing.Point(368, 192)
        Me.pnlcopy.Name = "pnlcopy"
        Me.pnlcopy.Size = New System.Drawing.Size(325, 200)
        Me.pnlcopy.TabIndex = 17
        '
        'btnweb
        '
        Me.btnweb.AutoSize = True
        Me.btnweb.BackColor = System.Drawing.Color.Transparent
        Me.btnweb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnweb.FlatAppearance.BorderSize = 0
        Me.btnweb.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnweb.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnweb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnweb.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnweb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnweb.Image = Global.AQT.My.Resources.Resources.help
        Me.btnweb.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnweb.Location = New System.Drawing.Point(9, 140)
        Me.btnweb.Name = "btnweb"
        Me.btnweb.Size = New System.Drawing.Size(185, 30)
        Me.btnweb.TabIndex = 22
        Me.btnweb.TabStop = False
        Me.btnweb.Text = "https://www.dbtool.example"
        Me.btnweb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnweb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnweb.UseVisualStyleBackColor = False
        '
        'btneula
        '
        Me.btneula.AutoSize = True
        Me.btneula.BackColor = System.Drawing.Color.Transparent
        Me.btneula.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btneula.FlatAppearance.BorderSize = 0
        Me.btneula.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btneula.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btneula.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btneula.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneula.Image = Global.AQT.My.Resources.Resources.info32
        Me.btneula.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btneula.Location = New System.Drawing.Point(9, 105)
        Me.btneula.Name = "btneula"
        Me.btneula.Size = New System.Drawing.Size(191, 30)
        Me.btneula.TabIndex = 21
        Me.btneula.TabStop = False
        Me.btneula.Text = "End User License Agreement"
        Me.btneula.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btneula.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btneula.UseVisualStyleBackColor = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Button1)
        Me.Panel4.Controls.Add(Me.lbllicmsg)
        Me.Panel4.Controls.Add(Me.btnok)
        Me.Panel4.Controls.Add(Me.btnreg)
        Me.Panel4.Controls.Add(Me.prog)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 415)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(699, 38)
        Me.Panel4.TabIndex = 20
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(490, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(52, 26)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Mode"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'lbllicmsg
        '
        Me.lbllicmsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbllicmsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllicmsg.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllicmsg.Location = New System.Drawing.Point(188, 3)
        Me.lbllicmsg.Name = "lbllicmsg"
        Me.lbllicmsg.Size = New System.Drawing.Size(283, 24)
        Me.lbllicmsg.TabIndex = 5
        Me.lbllicmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbllicmsg.Visible = False
        '
        'prog
        '
        Me.prog.Location = New System.Drawing.Point(202, 6)
        Me.prog.Name = "prog"
        Me.prog.Size = New System.Drawing.Size(270, 20)
        Me.prog.TabIndex = 5
        Me.prog.Visible = False
        '
        'lblusing
        '
        Me.lblusing.AutoSize = True
        Me.lblusing.BackColor = System.Drawing.Color.Transparent
        Me.lblusing.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblusing.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblusing.ForeColor = System.Drawing.Color.Black
        Me.lblusing.Location = New System.Drawing.Point(182, 8)
        Me.lblusing.Name = "lblusing"
        Me.lblusing.Size = New System.Drawing.Size(170, 32)
        Me.lblusing.TabIndex = 21
        Me.lblusing.Text = "You are using..."
        Me.lblusing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbledition
        '
        Me.lbledition.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbledition.Font = New System.Drawing.Font("Segoe UI Semibold", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbledition.ForeColor = System.Drawing.Color.White
        Me.lbledition.Location = New System.Drawing.Point(239, 140)
        Me.lbledition.Name = "lbledition"
        Me.lbledition.Size = New System.Drawing.Size(256, 32)
        Me.lbledition.TabIndex = 22
        Me.lbledition.Text = "Standard Edition"
        Me.lbledition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.SlateBlue
        Me.Label10.Location = New System.Drawing.Point(613, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 40)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "v11"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(582, 34)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 20)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "TM"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.pnlver)
        Me.Panel3.Controls.Add(Me.pnlext)
        Me.Panel3.Controls.Add(Me.pnltrial)
        Me.Panel3.Controls.Add(Me.pnlcopy)
        Me.Panel3.Controls.Add(Me.pnlline)
        Me.Panel3.Controls.Add(Me.lbldays)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.lbledition)
        Me.Panel3.Controls.Add(Me.lblusing)
        Me.Panel3.Controls.Add(Me.pb1)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.pnleval)
        Me.Panel3.Controls.Add(Me.pnlabout)
        Me.Panel3.Controls.Add(Me.pnlbeta)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(701, 455)
        Me.Panel3.TabIndex = 25
        '
        'pnlver
        '
        Me.pnlver.BackColor = System.Drawing.Color.White
        Me.pnlver.Controls.Add(Me.btnpurch3)
        Me.pnlver.Controls.Add(Me.btneval11)
        Me.pnlver.Controls.Add(Me.lblver2)
        Me.pnlver.Controls.Add(Me.lblver1)
        Me.pnlver.Controls.Add(Me.Label5)
        Me.pnlver.Controls.Add(Me.lblver3)
        Me.pnlver.Location = New System.Drawing.Point(380, 175)
        Me.pnlver.Name = "pnlver"
        Me.pnlver.Size = New System.Drawing.Size(320, 200)
        Me.pnlver.TabIndex = 27
        '
        'btnpurch3
        '
        Me.btnpurch3.AutoSize = True
        Me.btnpurch3.BackColor = System.Drawing.Color.Transparent
        Me.btnpurch3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnpurch3.FlatAppearance.BorderSize = 0
        Me.btnpurch3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnpurch3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnpurch3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnpurch3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnpurch3.Image = Global.AQT.My.Resources.Resources.help
        Me.btnpurch3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch3.Location = New System.Drawing.Point(6, 155)
        Me.btnpurch3.Name = "btnpurch3"
        Me.btnpurch3.Size = New System.Drawing.Size(205, 25)
        Me.btnpurch3.TabIndex = 30
        Me.btnpurch3.TabStop = False
        Me.btnpurch3.Text = "How to Purchase a License"
        Me.btnpurch3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnpurch3.UseVisualStyleBackColor = False
        '
        'btneval11
        '
        Me.btneval11.AutoSize = True
        Me.btneval11.BackColor = System.Drawing.Color.Transparent
        Me.btneval11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btneval11.FlatAppearance.BorderSize = 0
        Me.btneval11.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btneval11.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btneval11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btneval11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneval11.Image = Global.AQT.My.Resources.Resources.help
        Me.btneval11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btneval11.Location = New System.Drawing.Point(6, 120)
        Me.btneval11.Name = "btneval11"
        Me.btneval11.Size = New System.Drawing.Size(127, 31)
        Me.btneval11.TabIndex = 29
        Me.btneval11.TabStop = False
        Me.btneval11.Text = "Find out more"
        Me.btneval11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btneval11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btneval11.UseVisualStyleBackColor = False
        '
        'lblver2
        '
        Me.lblver2.BackColor = System.Drawing.Color.Transparent
        Me.lblver2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblver2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblver2.ForeColor = System.Drawing.Color.Black
        Me.lblver2.Location = New System.Drawing.Point(6, 79)
        Me.lblver2.Name = "lblver2"
        Me.lblver2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblver2.Size = New System.Drawing.Size(308, 44)
        Me.lblver2.TabIndex = 22
        Me.lblver2.Text = "You have a 30 day trial of AQT v11, after which time AQT will revert to Evaluation" & _
            " Mode " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblver1
        '
        Me.lblver1.BackColor = System.Drawing.Color.Transparent
        Me.lblver1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblver1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblver1.ForeColor = System.Drawing.Color.Black
        Me.lblver1.Location = New System.Drawing.Point(6, 37)
        Me.lblver1.Name = "lblver1"
        Me.lblver1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblver1.Size = New System.Drawing.Size(308, 38)
        Me.lblver1.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(287, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "You are running evaluation mode of AQT v11"
        '
        'lblver3
        '
        Me.lblver3.BackColor = System.Drawing.Color.Red
        Me.lblver3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblver3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblver3.ForeColor = System.Drawing.Color.White
        Me.lblver3.Location = New System.Drawing.Point(6, 79)
        Me.lblver3.Name = "lblver3"
        Me.lblver3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblver3.Size = New System.Drawing.Size(304, 36)
        Me.lblver3.TabIndex = 23
        Me.lblver3.Text = "Your trial of AQT v11 has expired. AQT will run in evaluation mode"
        Me.lblver3.Visible = False
        '
        'pnltrial
        '
        Me.pnltrial.BackColor = System.Drawing.Color.White
        Me.pnltrial.Controls.Add(Me.btnpurch)
        Me.pnltrial.Controls.Add(Me.btneval)
        Me.pnltrial.Controls.Add(Me.lbltrial2)
        Me.pnltrial.Controls.Add(Me.lbltrial3)
        Me.pnltrial.Controls.Add(Me.lbltrial1)
        Me.pnltrial.Controls.Add(Me.lbltrialhead)
        Me.pnltrial.Location = New System.Drawing.Point(4, 215)
        Me.pnltrial.Name = "pnltrial"
        Me.pnltrial.Size = New System.Drawing.Size(325, 200)
        Me.pnltrial.TabIndex = 26
        '
        'btnpurch
        '
        Me.btnpurch.AutoSize = True
        Me.btnpurch.BackColor = System.Drawing.Color.Transparent
        Me.btnpurch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnpurch.FlatAppearance.BorderSize = 0
        Me.btnpurch.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnpurch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnpurch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnpurch.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnpurch.Image = Global.AQT.My.Resources.Resources.help
        Me.btnpurch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch.Location = New System.Drawing.Point(9, 150)
        Me.btnpurch.Name = "btnpurch"
        Me.btnpurch.Size = New System.Drawing.Size(212, 30)
        Me.btnpurch.TabIndex = 27
        Me.btnpurch.TabStop = False
        Me.btnpurch.Text = "How to Purchase a License"
        Me.btnpurch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnpurch.UseVisualStyleBackColor = False
        '
        'btneval
        '
        Me.btneval.AutoSize = True
        Me.btneval.BackColor = System.Drawing.Color.Transparent
        Me.btneval.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btneval.FlatAppearance.BorderSize = 0
        Me.btneval.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btneval.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btneval.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btneval.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneval.Image = Global.AQT.My.Resources.Resources.help
        Me.btneval.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btneval.Location = New System.Drawing.Point(9, 120)
        Me.btneval.Name = "btneval"
        Me.btneval.Size = New System.Drawing.Size(132, 30)
        Me.btneval.TabIndex = 26
        Me.btneval.TabStop = False
        Me.btneval.Text = "Find out more"
        Me.btneval.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btneval.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btneval.UseVisualStyleBackColor = False
        '
        'lbltrial2
        '
        Me.lbltrial2.BackColor = System.Drawing.Color.Transparent
        Me.lbltrial2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltrial2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltrial2.ForeColor = System.Drawing.Color.Black
        Me.lbltrial2.Location = New System.Drawing.Point(9, 85)
        Me.lbltrial2.Name = "lbltrial2"
        Me.lbltrial2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltrial2.Size = New System.Drawing.Size(308, 45)
        Me.lbltrial2.TabIndex = 25
        Me.lbltrial2.Text = "All of the features of AQT are available, however some have limited functionality." & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lbltrial3
        '
        Me.lbltrial3.BackColor = System.Drawing.Color.Red
        Me.lbltrial3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltrial3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltrial3.ForeColor = System.Drawing.Color.White
        Me.lbltrial3.Location = New System.Drawing.Point(9, 85)
        Me.lbltrial3.Name = "lbltrial3"
        Me.lbltrial3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltrial3.Size = New System.Drawing.Size(304, 45)
        Me.lbltrial3.TabIndex = 24
        Me.lbltrial3.Text = "Your trial of AQT has expired. Please purchase a license or remove it from your c" & _
            "omputer."
        Me.lbltrial3.Visible = False
        '
        'lbltrial1
        '
        Me.lbltrial1.BackColor = System.Drawing.Color.Transparent
        Me.lbltrial1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbltrial1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltrial1.ForeColor = System.Drawing.Color.Black
        Me.lbltrial1.Location = New System.Drawing.Point(10, 43)
        Me.lbltrial1.Name = "lbltrial1"
        Me.lbltrial1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbltrial1.Size = New System.Drawing.Size(308, 40)
        Me.lbltrial1.TabIndex = 21
        Me.lbltrial1.Text = "You may use this for 30 days after which time you must purchase a license or remo" & _
            "ve it from your computer."
        '
        'lbltrialhead
        '
        Me.lbltrialhead.AutoSize = True
        Me.lbltrialhead.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltrialhead.Location = New System.Drawing.Point(9, 9)
        Me.lbltrialhead.Name = "lbltrialhead"
        Me.lbltrialhead.Size = New System.Drawing.Size(203, 17)
        Me.lbltrialhead.TabIndex = 0
        Me.lbltrialhead.Text = "This is evaluation mode of AQT"
        '
        'pnleval
        '
        Me.pnleval.BackColor = System.Drawing.Color.White
        Me.pnleval.Controls.Add(Me.btneval3)
        Me.pnleval.Controls.Add(Me.Label13)
        Me.pnleval.Controls.Add(Me.Label15)
        Me.pnleval.Controls.Add(Me.Label16)
        Me.pnleval.Location = New System.Drawing.Point(117, 184)
        Me.pnleval.Name = "pnleval"
        Me.pnleval.Size = New System.Drawing.Size(325, 200)
        Me.pnleval.TabIndex = 28
        '
        'btneval3
        '
        Me.btneval3.AutoSize = True
        Me.btneval3.BackColor = System.Drawing.Color.Transparent
        Me.btneval3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btneval3.FlatAppearance.BorderSize = 0
        Me.btneval3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btneval3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btneval3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btneval3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btneval3.Image = Global.AQT.My.Resources.Resources.help
        Me.btneval3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btneval3.Location = New System.Drawing.Point(5, 141)
        Me.btneval3.Name = "btneval3"
        Me.btneval3.Size = New System.Drawing.Size(132, 30)
        Me.btneval3.TabIndex = 26
        Me.btneval3.TabStop = False
        Me.btneval3.Text = "Find out more"
        Me.btneval3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btneval3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btneval3.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(9, 87)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(296, 49)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Some of the features of AQT will have limited functionality." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(10, 43)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(298, 44)
        Me.Label15.TabIndex = 21
        Me.Label15.Text = "The License Server has denied your request to run AQT. As a result, AQT will run " & _
            "in Evaluation Mode."
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(9, 9)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(225, 17)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "You are in evaluation mode of AQT"
        '
        'pnlbeta
        '
        Me.pnlbeta.BackColor = System.Drawing.Color.White
        Me.pnlbeta.Controls.Add(Me.lblbuild2)
        Me.pnlbeta.Controls.Add(Me.btnv11trial)
        Me.pnlbeta.Controls.Add(Me.Label14)
        Me.pnlbeta.Controls.Add(Me.Label17)
        Me.pnlbeta.Controls.Add(Me.Label18)
        Me.pnlbeta.Location = New System.Drawing.Point(42, 168)
        Me.pnlbeta.Name = "pnlbeta"
        Me.pnlbeta.Size = New System.Drawing.Size(325, 200)
        Me.pnlbeta.TabIndex = 31
        '
        'lblbuild2
        '
        Me.lblbuild2.AutoSize = True
        Me.lblbuild2.Location = New System.Drawing.Point(6, 137)
        Me.lblbuild2.Name = "lblbuild2"
        Me.lblbuild2.Size = New System.Drawing.Size(0, 15)
        Me.lblbuild2.TabIndex = 30
        '
        'btnv11trial
        '
        Me.btnv11trial.AutoSize = True
        Me.btnv11trial.BackColor = System.Drawing.Color.Transparent
        Me.btnv11trial.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnv11trial.FlatAppearance.BorderSize = 0
        Me.btnv11trial.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnv11trial.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnv11trial.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnv11trial.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnv11trial.Image = Global.AQT.My.Resources.Resources.help
        Me.btnv11trial.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnv11trial.Location = New System.Drawing.Point(3, 157)
        Me.btnv11trial.Name = "btnv11trial"
        Me.btnv11trial.Size = New System.Drawing.Size(153, 31)
        Me.btnv11trial.TabIndex = 29
        Me.btnv11trial.TabStop = False
        Me.btnv11trial.Text = "What's new in AQT v11"
        Me.btnv11trial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnv11trial.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnv11trial.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(6, 82)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(308, 62)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "This is a time-limited trial and will cease working past the expiry date. Check ou" & _
            "r website for regular updates to the beta." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(6, 37)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(308, 45)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = "This Beta of AQT v11 allows you to trial the features of AQT v11. "
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(9, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(175, 17)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "This is the Beta of AQT v11"
        '
        'pnlext
        '
        Me.pnlext.BackColor = System.Drawing.Color.White
        Me.pnlext.Controls.Add(Me.btnpurch2)
        Me.pnlext.Controls.Add(Me.btnevalX)
        Me.pnlext.Controls.Add(Me.Label6)
        Me.pnlext.Controls.Add(Me.Label9)
        Me.pnlext.Location = New System.Drawing.Point(13, 180)
        Me.pnlext.Name = "pnlext"
        Me.pnlext.Size = New System.Drawing.Size(325, 200)
        Me.pnlext.TabIndex = 28
        '
        'btnpurch2
        '
        Me.btnpurch2.AutoSize = True
        Me.btnpurch2.BackColor = System.Drawing.Color.Transparent
        Me.btnpurch2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnpurch2.FlatAppearance.BorderSize = 0
        Me.btnpurch2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnpurch2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnpurch2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnpurch2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnpurch2.Image = Global.AQT.My.Resources.Resources.help
        Me.btnpurch2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch2.Location = New System.Drawing.Point(3, 160)
        Me.btnpurch2.Name = "btnpurch2"
        Me.btnpurch2.Size = New System.Drawing.Size(204, 30)
        Me.btnpurch2.TabIndex = 28
        Me.btnpurch2.TabStop = False
        Me.btnpurch2.Text = "How to Purchase a License"
        Me.btnpurch2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnpurch2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnpurch2.UseVisualStyleBackColor = False
        '
        'btnevalX
        '
        Me.btnevalX.AutoSize = True
        Me.btnevalX.BackColor = System.Drawing.Color.Transparent
        Me.btnevalX.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnevalX.FlatAppearance.BorderSize = 0
        Me.btnevalX.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.btnevalX.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnevalX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnevalX.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnevalX.Image = Global.AQT.My.Resources.Resources.help
        Me.btnevalX.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnevalX.Location = New System.Drawing.Point(3, 130)
        Me.btnevalX.Name = "btnevalX"
        Me.btnevalX.Size = New System.Drawing.Size(147, 30)
        Me.btnevalX.TabIndex = 27
        Me.btnevalX.TabStop = False
        Me.btnevalX.Text = "Find out more"
        Me.btnevalX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnevalX.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnevalX.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(6, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(305, 101)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = resources.GetString("Label6.Text")
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(312, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "You are about to use an Extended Edition feature"
        '
        'pnlline
        '
        Me.pnlline.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlline.Location = New System.Drawing.Point(0, 405)
        Me.pnlline.Name = "pnlline"
        Me.pnlline.Size = New System.Drawing.Size(699, 1)
        Me.pnlline.TabIndex = 29
        Me.pnlline.Visible = False
        '
        'lbldays
        '
        Me.lbldays.AutoSize = True
        Me.lbldays.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldays.Location = New System.Drawing.Point(516, 150)
        Me.lbldays.Name = "lbldays"
        Me.lbldays.Size = New System.Drawing.Size(75, 17)
        Me.lbldays.TabIndex = 25
        Me.lbldays.Text = "Day 5 of 30"
        Me.lbldays.Visible = False
        '
        'pb1
        '
        Me.pb1.BackColor = System.Drawing.Color.Transparent
        Me.pb1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pb1.Location = New System.Drawing.Point(13, 18)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(163, 144)
        Me.pb1.TabIndex = 3
        Me.pb1.TabStop = False
        '
        'tim
        '
        '
        'dbaabout2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(701, 455)
        Me.Controls.Add(Me.Panel3)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaabout2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About AQT"
        Me.pnlabout.ResumeLayout(False)
        Me.pnlabout.PerformLayout()
        Me.pnlcopy.ResumeLayout(False)
        Me.pnlcopy.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlver.ResumeLayout(False)
        Me.pnlver.PerformLayout()
        Me.pnltrial.ResumeLayout(False)
        Me.pnltrial.PerformLayout()
        Me.pnleval.ResumeLayout(False)
        Me.pnleval.PerformLayout()
        Me.pnlbeta.ResumeLayout(False)
        Me.pnlbeta.PerformLayout()
        Me.pnlext.ResumeLayout(False)
        Me.pnlext.PerformLayout()
        CType(Me.pb1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlabout As System.Windows.Forms.Panel
    Friend WithEvents btnreg As System.Windows.Forms.Button
    Friend WithEvents lblversion As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblDisclaimer As System.Windows.Forms.Label
    Friend WithEvents pnlcopy As System.Windows.Forms.Panel
    Friend WithEvents pb1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblusing As System.Windows.Forms.Label
    Friend WithEvents lbledition As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lbldays As System.Windows.Forms.Label
    Friend WithEvents pnltrial As System.Windows.Forms.Panel
    Friend WithEvents lbltrialhead As System.Windows.Forms.Label
    Public WithEvents lbltrial1 As System.Windows.Forms.Label
    Friend WithEvents pnlext As System.Windows.Forms.Panel
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlver As System.Windows.Forms.Panel
    Public WithEvents lblver1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblbuild As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents prog As System.Windows.Forms.ProgressBar
    Friend WithEvents tim As System.Windows.Forms.Timer
    Public WithEvents lblver2 As System.Windows.Forms.Label
    Public WithEvents lblver3 As System.Windows.Forms.Label
    Public WithEvents lbltrial2 As System.Windows.Forms.Label
    Public WithEvents lbltrial3 As System.Windows.Forms.Label
    Friend WithEvents lbllicmsg As System.Windows.Forms.Label
    Friend WithEvents lblarch As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlline As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btneula As UserButton
    Friend WithEvents btnweb As UserButton
    Friend WithEvents btnnew As UserButton
    Friend WithEvents btnupd As UserButton
    Friend WithEvents btnpurch As UserButton
    Friend WithEvents btnpurch2 As UserButton
    Friend WithEvents btnpurch3 As UserButton
    Friend WithEvents btneval As UserButton
    Friend WithEvents btnevalX As UserButton
    Friend WithEvents btneval11 As UserButton
    Friend WithEvents pnleval As System.Windows.Forms.Panel
    Friend WithEvents btneval3 As UserButton
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents pnlbeta As System.Windows.Forms.Panel
    Friend WithEvents btnv11trial As UserButton
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblbuild2 As System.Windows.Forms.Label
End Class
