Option Strict Off
Option Explicit On

Imports aqtinterface.aqtinterface
Imports Microsoft.Win32.TaskScheduler

Imports Syncfusion.Windows.Forms.Edit
Imports System.Net.Mime.MediaTypeNames
Imports Xceed.Grid
Imports System.Text

Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaoptions))
        Me.pict1427.Location = New System.Drawing.Point(10, 13)
        Me.pict1427.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict1427.Name = "pict1427"
        Me.pict1427.Size = New System.Drawing.Size(478, 448)
        Me.pict1427.TabIndex = 0
        Me.pict1427.Tag = "assoc"
        '
        'chkdefqry
        '
        Me.chkdefqry.AutoSize = True
        Me.chkdefqry.BackColor = System.Drawing.Color.Transparent
        Me.chkdefqry.Enabled = False
        Me.chkdefqry.Location = New System.Drawing.Point(395, 196)
        Me.chkdefqry.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefqry.Name = "chkdefqry"
        Me.chkdefqry.Size = New System.Drawing.Size(15, 14)
        Me.chkdefqry.TabIndex = 26
        Me.chkdefqry.UseVisualStyleBackColor = False
        '
        'chkassqry
        '
        Me.chkassqry.AutoSize = True
        Me.chkassqry.BackColor = System.Drawing.Color.Transparent
        Me.chkassqry.Location = New System.Drawing.Point(295, 197)
        Me.chkassqry.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassqry.Name = "chkassqry"
        Me.chkassqry.Size = New System.Drawing.Size(15, 14)
        Me.chkassqry.TabIndex = 25
        Me.chkassqry.UseVisualStyleBackColor = False
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.BackColor = System.Drawing.Color.Transparent
        Me.Label100.Location = New System.Drawing.Point(24, 197)
        Me.Label100.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(130, 15)
        Me.Label100.TabIndex = 24
        Me.Label100.Text = "QMF Query Files (*.qry)"
        '
        'btnassrem
        '
        Me.btnassrem.Location = New System.Drawing.Point(252, 234)
        Me.btnassrem.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnassrem.Name = "btnassrem"
        Me.btnassrem.Size = New System.Drawing.Size(102, 28)
        Me.btnassrem.TabIndex = 23
        Me.btnassrem.Text = "Remove all"
        Me.btnassrem.UseVisualStyleBackColor = True
        '
        'chkdefxcf
        '
        Me.chkdefxcf.AutoSize = True
        Me.chkdefxcf.BackColor = System.Drawing.Color.Transparent
        Me.chkdefxcf.Enabled = False
        Me.chkdefxcf.Location = New System.Drawing.Point(395, 169)
        Me.chkdefxcf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefxcf.Name = "chkdefxcf"
        Me.chkdefxcf.Size = New System.Drawing.Size(15, 14)
        Me.chkdefxcf.TabIndex = 22
        Me.chkdefxcf.UseVisualStyleBackColor = False
        '
        'chkassxcf
        '
        Me.chkassxcf.AutoSize = True
        Me.chkassxcf.BackColor = System.Drawing.Color.Transparent
        Me.chkassxcf.Location = New System.Drawing.Point(295, 168)
        Me.chkassxcf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassxcf.Name = "chkassxcf"
        Me.chkassxcf.Size = New System.Drawing.Size(15, 14)
        Me.chkassxcf.TabIndex = 21
        Me.chkassxcf.UseVisualStyleBackColor = False
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.BackColor = System.Drawing.Color.Transparent
        Me.Label71.Location = New System.Drawing.Point(24, 169)
        Me.Label71.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(97, 15)
        Me.Label71.TabIndex = 20
        Me.Label71.Text = "Chart Files (*.xcf)"
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.ForeColor = System.Drawing.Color.Blue
        Me.Label70.Location = New System.Drawing.Point(24, 286)
        Me.Label70.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(431, 153)
        Me.Label70.TabIndex = 19
        Me.Label70.Text = resources.GetString("Label70.Text")
        '
        'chkdefxls
        '
        Me.chkdefxls.AutoSize = True
        Me.chkdefxls.BackColor = System.Drawing.Color.Transparent
        Me.chkdefxls.Enabled = False
        Me.chkdefxls.Location = New System.Drawing.Point(395, 142)
        Me.chkdefxls.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefxls.Name = "chkdefxls"
        Me.chkdefxls.Size = New System.Drawing.Size(15, 14)
        Me.chkdefxls.TabIndex = 18
        Me.chkdefxls.UseVisualStyleBackColor = False
        '
        'chkdefdbf
        '
        Me.chkdefdbf.AutoSize = True
        Me.chkdefdbf.BackColor = System.Drawing.Color.Transparent
        Me.chkdefdbf.Enabled = False
        Me.chkdefdbf.Location = New System.Drawing.Point(395, 119)
        Me.chkdefdbf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefdbf.Name = "chkdefdbf"
        Me.chkdefdbf.Size = New System.Drawing.Size(15, 14)
        Me.chkdefdbf.TabIndex = 17
        Me.chkdefdbf.UseVisualStyleBackColor = False
        '
        'chkdefmdb
        '
        Me.chkdefmdb.AutoSize = True
        Me.chkdefmdb.BackColor = System.Drawing.Color.Transparent
        Me.chkdefmdb.Enabled = False
        Me.chkdefmdb.Location = New System.Drawing.Point(395, 96)
        Me.chkdefmdb.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefmdb.Name = "chkdefmdb"
        Me.chkdefmdb.Size = New System.Drawing.Size(15, 14)
        Me.chkdefmdb.TabIndex = 16
        Me.chkdefmdb.UseVisualStyleBackColor = False
        '
        'chkdefddl
        '
        Me.chkdefddl.AutoSize = True
        Me.chkdefddl.BackColor = System.Drawing.Color.Transparent
        Me.chkdefddl.Enabled = False
        Me.chkdefddl.Location = New System.Drawing.Point(395, 71)
        Me.chkdefddl.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefddl.Name = "chkdefddl"
        Me.chkdefddl.Size = New System.Drawing.Size(15, 14)
        Me.chkdefddl.TabIndex = 15
        Me.chkdefddl.UseVisualStyleBackColor = False
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.BackColor = System.Drawing.Color.Transparent
        Me.Label69.Font = New System.Drawing.Font("Segoe UI", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.ForeColor = System.Drawing.Color.Blue
        Me.Label69.Location = New System.Drawing.Point(381, 18)
        Me.Label69.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(49, 15)
        Me.Label69.TabIndex = 14
        Me.Label69.Text = "Default"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Font = New System.Drawing.Font("Segoe UI", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.ForeColor = System.Drawing.Color.Blue
        Me.Label68.Location = New System.Drawing.Point(258, 18)
        Me.Label68.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(91, 15)
        Me.Label68.TabIndex = 13
        Me.Label68.Text = "File Association"
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Location = New System.Drawing.Point(24, 71)
        Me.Label67.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(91, 15)
        Me.Label67.TabIndex = 12
        Me.Label67.Text = "DDL Files (*.ddl)"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Location = New System.Drawing.Point(24, 96)
        Me.Label66.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(209, 15)
        Me.Label66.TabIndex = 11
        Me.Label66.Text = "MS Access Databases (*.mdb, *.accdb)"
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.BackColor = System.Drawing.Color.Transparent
        Me.Label65.Location = New System.Drawing.Point(24, 119)
        Me.Label65.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(107, 15)
        Me.Label65.TabIndex = 10
        Me.Label65.Text = "FoxPro Files (*.dbf)"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Location = New System.Drawing.Point(24, 142)
        Me.Label64.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(127, 15)
        Me.Label64.TabIndex = 9
        Me.Label64.Text = "Excel Files (*.xls, *.xlsx)"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Location = New System.Drawing.Point(24, 45)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(88, 15)
        Me.Label63.TabIndex = 8
        Me.Label63.Text = "SQL Files (*.sql)"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Font = New System.Drawing.Font("Segoe UI", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.Blue
        Me.Label62.Location = New System.Drawing.Point(24, 18)
        Me.Label62.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(55, 15)
        Me.Label62.TabIndex = 7
        Me.Label62.Text = "File Type"
        '
        'chkdefsql
        '
        Me.chkdefsql.AutoSize = True
        Me.chkdefsql.BackColor = System.Drawing.Color.Transparent
        Me.chkdefsql.Enabled = False
        Me.chkdefsql.Location = New System.Drawing.Point(395, 45)
        Me.chkdefsql.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdefsql.Name = "chkdefsql"
        Me.chkdefsql.Size = New System.Drawing.Size(15, 14)
        Me.chkdefsql.TabIndex = 6
        Me.chkdefsql.UseVisualStyleBackColor = False
        '
        'btnassoc
        '
        Me.btnassoc.Location = New System.Drawing.Point(27, 234)
        Me.btnassoc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnassoc.Name = "btnassoc"
        Me.btnassoc.Size = New System.Drawing.Size(199, 28)
        Me.btnassoc.TabIndex = 5
        Me.btnassoc.Text = "Show existing File Assocation info"
        Me.btnassoc.UseVisualStyleBackColor = True
        '
        'chkassxl
        '
        Me.chkassxl.AutoSize = True
        Me.chkassxl.BackColor = System.Drawing.Color.Transparent
        Me.chkassxl.Location = New System.Drawing.Point(295, 142)
        Me.chkassxl.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassxl.Name = "chkassxl"
        Me.chkassxl.Size = New System.Drawing.Size(15, 14)
        Me.chkassxl.TabIndex = 4
        Me.chkassxl.UseVisualStyleBackColor = False
        '
        'chkassdbf
        '
        Me.chkassdbf.AutoSize = True
        Me.chkassdbf.BackColor = System.Drawing.Color.Transparent
        Me.chkassdbf.Location = New System.Drawing.Point(295, 118)
        Me.chkassdbf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassdbf.Name = "chkassdbf"
        Me.chkassdbf.Size = New System.Drawing.Size(15, 14)
        Me.chkassdbf.TabIndex = 3
        Me.chkassdbf.UseVisualStyleBackColor = False
        '
        'chkassddl
        '
        Me.chkassddl.AutoSize = True
        Me.chkassddl.BackColor = System.Drawing.Color.Transparent
        Me.chkassddl.Location = New System.Drawing.Point(295, 70)
        Me.chkassddl.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassddl.Name = "chkassddl"
        Me.chkassddl.Size = New System.Drawing.Size(15, 14)
        Me.chkassddl.TabIndex = 2
        Me.chkassddl.UseVisualStyleBackColor = False
        '
        'chkasssql
        '
        Me.chkasssql.AutoSize = True
        Me.chkasssql.BackColor = System.Drawing.Color.Transparent
        Me.chkasssql.Location = New System.Drawing.Point(295, 45)
        Me.chkasssql.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkasssql.Name = "chkasssql"
        Me.chkasssql.Size = New System.Drawing.Size(15, 14)
        Me.chkasssql.TabIndex = 1
        Me.chkasssql.UseVisualStyleBackColor = False
        '
        'chkassacc
        '
        Me.chkassacc.AutoSize = True
        Me.chkassacc.BackColor = System.Drawing.Color.Transparent
        Me.chkassacc.Location = New System.Drawing.Point(295, 94)
        Me.chkassacc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkassacc.Name = "chkassacc"
        Me.chkassacc.Size = New System.Drawing.Size(15, 14)
        Me.chkassacc.TabIndex = 0
        Me.chkassacc.UseVisualStyleBackColor = False
        '
        'TabPage28
        '
        Me.TabPage28.Controls.Add(Me.pict1428)
        Me.TabPage28.Location = New System.Drawing.Point(4, 24)
        Me.TabPage28.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage28.Name = "TabPage28"
        Me.TabPage28.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage28.Size = New System.Drawing.Size(512, 562)
        Me.TabPage28.TabIndex = 27
        Me.TabPage28.Text = "Grid Appearance"
        Me.TabPage28.UseVisualStyleBackColor = True
        '
        'pict1428
        '
        Me.pict1428.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict1428.Controls.Add(Me.GroupBox8)
        Me.pict1428.Controls.Add(Me.txtadjcolwidth)
        Me.pict1428.Controls.Add(Me.Label99)
        Me.pict1428.Controls.Add(Me.GroupBox1)
        Me.pict1428.Controls.Add(Me.chkfixedsplit)
        Me.pict1428.Controls.Add(Me.txtmaxcolwidth)
        Me.pict1428.Controls.Add(Me.txtmaxrowheight)
        Me.pict1428.Controls.Add(Me.txtminrowheight)
        Me.pict1428.Controls.Add(Me.chkdragsel)
        Me.pict1428.Controls.Add(Me.chkrowid)
        Me.pict1428.Controls.Add(Me.chkgrp)
        Me.pict1428.Controls.Add(Me.chkshowv)
        Me.pict1428.Controls.Add(Me._Label15_2)
        Me.pict1428.Controls.Add(Me._Label15_1)
        Me.pict1428.Controls.Add(Me._Label15_0)
        Me.pict1428.Location = New System.Drawing.Point(6, 6)
        Me.pict1428.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict1428.Name = "pict1428"
        Me.pict1428.Size = New System.Drawing.Size(493, 527)
        Me.pict1428.TabIndex = 0
        Me.pict1428.Tag = "dispa"
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox8.Controls.Add(Me.chkcapI)
        Me.GroupBox8.Controls.Add(Me.chkcapB)
        Me.GroupBox8.Controls.Add(Me.cmbcapalign)
        Me.GroupBox8.Controls.Add(Me.txtcapsamp)
        Me.GroupBox8.Controls.Add(Me.Label109)
        Me.GroupBox8.Controls.Add(Me.Label108)
        Me.GroupBox8.Controls.Add(Me.btncapcolor)
        Me.GroupBox8.Controls.Add(Me.btncapback)
        Me.GroupBox8.Controls.Add(Me.btncapfore)
        Me.GroupBox8.Controls.Add(Me.btncapdef)
        Me.GroupBox8.Controls.Add(Me.btncapfont)
        Me.GroupBox8.Controls.Add(Me.txtcapfonts)
        Me.GroupBox8.Controls.Add(Me.txtcapfont)
        Me.GroupBox8.Controls.Add(Me.Label106)
        Me.GroupBox8.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox8.Location = New System.Drawing.Point(16, 380)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(451, 132)
        Me.GroupBox8.TabIndex = 334
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Caption Style"
        '
        'chkcapI
        '
        Me.chkcapI.AutoSize = True
        Me.chkcapI.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkcapI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkcapI.Location = New System.Drawing.Point(289, 51)
        Me.chkcapI.Name = "chkcapI"
        Me.chkcapI.Size = New System.Drawing.Size(51, 19)
        Me.chkcapI.TabIndex = 349
        Me.chkcapI.Text = "Italic"
        Me.chkcapI.UseVisualStyleBackColor = True
        '
        'chkcapB
        '
        Me.chkcapB.AutoSize = True
        Me.chkcapB.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkcapB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkcapB.Location = New System.Drawing.Point(233, 51)
        Me.chkcapB.Name = "chkcapB"
        Me.chkcapB.Size = New System.Drawing.Size(50, 19)
        Me.chkcapB.TabIndex = 348
        Me.chkcapB.Text = "Bold"
        Me.chkcapB.UseVisualStyleBackColor = True
        '
        'cmbcapalign
        '
        Me.cmbcapalign.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbcapalign.FormattingEnabled = True
        Me.cmbcapalign.Items.AddRange(New Object() {"Left", "Center", "Right"})
        Me.cmbcapalign.Location = New System.Drawing.Point(68, 54)
        Me.cmbcapalign.Name = "cmbcapalign"
        Me.cmbcapalign.Size = New System.Drawing.Size(89, 23)
        Me.cmbcapalign.TabIndex = 347
        '
        'txtcapsamp
        '
        Me.txtcapsamp.BackColor = System.Drawing.SystemColors.Window
        Me.txtcapsamp.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtcapsamp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtcapsamp.Location = New System.Drawing.Point(68, 85)
        Me.txtcapsamp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcapsamp.Name = "txtcapsamp"
        Me.txtcapsamp.ReadOnly = True
        Me.txtcapsamp.Size = New System.Drawing.Size(156, 23)
        Me.txtcapsamp.TabIndex = 346
        Me.txtcapsamp.Text = "Sample"
        '
        'Label109
        '
        Me.Label109.AutoSize = True
        Me.Label109.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label109.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label109.Location = New System.Drawing.Point(16, 88)
        Me.Label109.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(36, 15)
        Me.Label109.TabIndex = 345
        Me.Label109.Text = "Color"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label108.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label108.Location = New System.Drawing.Point(17, 57)
        Me.Label108.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(35, 15)
        Me.Label108.TabIndex = 344
        Me.Label108.Text = "Align"
        '
        'btncapcolor
        '
        Me.btncapcolor.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncapcolor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncapcolor.Location = New System.Drawing.Point(343, 84)
        Me.btncapcolor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncapcolor.Name = "btncapcolor"
        Me.btncapcolor.Size = New System.Drawing.Size(60, 23)
        Me.btncapcolor.TabIndex = 343
        Me.btncapcolor.Text = "Default"
        Me.btncapcolor.UseVisualStyleBackColor = True
        '
        'btncapback
        '
        Me.btncapback.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncapback.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncapback.Location = New System.Drawing.Point(289, 85)
        Me.btncapback.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncapback.Name = "btncapback"
        Me.btncapback.Size = New System.Drawing.Size(43, 23)
        Me.btncapback.TabIndex = 342
        Me.btncapback.Text = "Back"
        Me.btncapback.UseVisualStyleBackColor = True
        '
        'btncapfore
        '
        Me.btncapfore.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncapfore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncapfore.Location = New System.Drawing.Point(228, 85)
        Me.btncapfore.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncapfore.Name = "btncapfore"
        Me.btncapfore.Size = New System.Drawing.Size(53, 23)
        Me.btncapfore.TabIndex = 341
        Me.btncapfore.Text = "Fore"
        Me.btncapfore.UseVisualStyleBackColor = True
        '
        'btncapdef
        '
        Me.btncapdef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncapdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncapdef.Location = New System.Drawing.Point(343, 21)
        Me.btncapdef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncapdef.Name = "btncapdef"
        Me.btncapdef.Size = New System.Drawing.Size(60, 23)
        Me.btncapdef.TabIndex = 339
        Me.btncapdef.Text = "Default"
        Me.btncapdef.UseVisualStyleBackColor = True
        '
        'btncapfont
        '
        Me.btncapfont.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncapfont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncapfont.Location = New System.Drawing.Point(285, 21)
        Me.btncapfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncapfont.Name = "btncapfont"
        Me.btncapfont.Size = New System.Drawing.Size(31, 20)
        Me.btncapfont.TabIndex = 338
        Me.btncapfont.Text = "..."
        Me.btncapfont.UseVisualStyleBackColor = True
        '
        'txtcapfonts
        '
        Me.txtcapfonts.BackColor = System.Drawing.SystemColors.Window
        Me.txtcapfonts.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtcapfonts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtcapfonts.Location = New System.Drawing.Point(233, 22)
        Me.txtcapfonts.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcapfonts.Name = "txtcapfonts"
        Me.txtcapfonts.ReadOnly = True
        Me.txtcapfonts.Size = New System.Drawing.Size(35, 23)
        Me.txtcapfonts.TabIndex = 337
        '
        'txtcapfont
        '
        Me.txtcapfont.BackColor = System.Drawing.SystemColors.Window
        Me.txtcapfont.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtcapfont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtcapfont.Location = New System.Drawing.Point(66, 22)
        Me.txtcapfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcapfont.Name = "txtcapfont"
        Me.txtcapfont.ReadOnly = True
        Me.txtcapfont.Size = New System.Drawing.Size(158, 23)
        Me.txtcapfont.TabIndex = 334
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label106.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label106.Location = New System.Drawing.Point(16, 25)
        Me.Label106.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(31, 15)
        Me.Label106.TabIndex = 333
        Me.Label106.Text = "Font"
        '
        'txtadjcolwidth
        '
        Me.txtadjcolwidth.AcceptsReturn = True
        Me.txtadjcolwidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtadjcolwidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtadjcolwidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtadjcolwidth.Location = New System.Drawing.Point(388, 134)
        Me.txtadjcolwidth.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtadjcolwidth.MaxLength = 0
        Me.txtadjcolwidth.Name = "txtadjcolwidth"
        Me.txtadjcolwidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtadjcolwidth.Size = New System.Drawing.Size(72, 23)
        Me.txtadjcolwidth.TabIndex = 333
        '
        'Label99
        '
        Me.Label99.AutoSize = True
        Me.Label99.BackColor = System.Drawing.Color.White
        Me.Label99.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label99.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label99.Location = New System.Drawing.Point(257, 138)
        Me.Label99.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label99.Name = "Label99"
        Me.Label99.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label99.Size = New System.Drawing.Size(123, 15)
        Me.Label99.TabIndex = 332
        Me.Label99.Text = "Adjust column widths"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.txtfontscript)
        Me.GroupBox1.Controls.Add(Me.txtfontS)
        Me.GroupBox1.Controls.Add(Me.btnfontdef)
        Me.GroupBox1.Controls.Add(Me.btnfont)
        Me.GroupBox1.Controls.Add(Me.txtfont)
        Me.GroupBox1.Controls.Add(Me.Label80)
        Me.GroupBox1.Controls.Add(Me.btndefh)
        Me.GroupBox1.Controls.Add(Me.txtcolorh)
        Me.GroupBox1.Controls.Add(Me.btncolorh)
        Me.GroupBox1.Controls.Add(Me.Label79)
        Me.GroupBox1.Controls.Add(Me.btncfdef)
        Me.GroupBox1.Controls.Add(Me.txtcolorf)
        Me.GroupBox1.Controls.Add(Me.btncfback)
        Me.GroupBox1.Controls.Add(Me.Label78)
        Me.GroupBox1.Controls.Add(Me.btnseldef)
        Me.GroupBox1.Controls.Add(Me.txtsel)
        Me.GroupBox1.Controls.Add(Me.btnselback)
        Me.GroupBox1.Controls.Add(Me.btnselfore)
        Me.GroupBox1.Controls.Add(Me.Label76)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.comstylef)
        Me.GroupBox1.Controls.Add(Me.cmbstyle)
        Me.GroupBox1.Controls.Add(Me.comstylee)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(16, 194)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(451, 175)
        Me.GroupBox1.TabIndex = 331
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Grid Style"
        '
        'txtfontscript
        '
        Me.txtfontscript.BackColor = System.Drawing.SystemColors.Window
        Me.txtfontscript.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtfontscript.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtfontscript.Location = New System.Drawing.Point(407, 84)
        Me.txtfontscript.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtfontscript.Name = "txtfontscript"
        Me.txtfontscript.ReadOnly = True
        Me.txtfontscript.Size = New System.Drawing.Size(35, 23)
        Me.txtfontscript.TabIndex = 337
        Me.txtfontscript.Visible = False
        '
        'txtfontS
        '
        Me.txtfontS.BackColor = System.Drawing.SystemColors.Window
        Me.txtfontS.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtfontS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtfontS.Location = New System.Drawing.Point(233, 50)
        Me.txtfontS.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtfontS.Name = "txtfontS"
        Me.txtfontS.ReadOnly = True
        Me.txtfontS.Size = New System.Drawing.Size(44, 23)
        Me.txtfontS.TabIndex = 336
        '
        'btnfontdef
        '
        Me.btnfontdef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnfontdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnfontdef.Location = New System.Drawing.Point(343, 45)
        Me.btnfontdef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnfontdef.Name = "btnfontdef"
        Me.btnfontdef.Size = New System.Drawing.Size(60, 23)
        Me.btnfontdef.TabIndex = 335
        Me.btnfontdef.Text = "Default"
        Me.btnfontdef.UseVisualStyleBackColor = True
        '
        'btnfont
        '
        Me.btnfont.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnfont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnfont.Location = New System.Drawing.Point(285, 50)
        Me.btnfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnfont.Name = "btnfont"
        Me.btnfont.Size = New System.Drawing.Size(31, 20)
        Me.btnfont.TabIndex = 334
        Me.btnfont.Text = "..."
        Me.btnfont.UseVisualStyleBackColor = True
        '
        'txtfont
        '
        Me.txtfont.BackColor = System.Drawing.SystemColors.Window
        Me.txtfont.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtfont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtfont.Location = New System.Drawing.Point(66, 50)
        Me.txtfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtfont.Name = "txtfont"
        Me.txtfont.ReadOnly = True
        Me.txtfont.Size = New System.Drawing.Size(158, 23)
        Me.txtfont.TabIndex = 333
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label80.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label80.Location = New System.Drawing.Point(8, 53)
        Me.Label80.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(31, 15)
        Me.Label80.TabIndex = 332
        Me.Label80.Text = "Font"
        '
        'btndefh
        '
        Me.btndefh.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btndefh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btndefh.Location = New System.Drawing.Point(343, 107)
        Me.btndefh.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btndefh.Name = "btndefh"
        Me.btndefh.Size = New System.Drawing.Size(60, 23)
        Me.btndefh.TabIndex = 331
        Me.btndefh.Text = "Default"
        Me.btndefh.UseVisualStyleBackColor = True
        '
        'txtcolorh
        '
        Me.txtcolorh.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtcolorh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtcolorh.Location = New System.Drawing.Point(232, 111)
        Me.txtcolorh.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcolorh.Name = "txtcolorh"
        Me.txtcolorh.Size = New System.Drawing.Size(73, 23)
        Me.txtcolorh.TabIndex = 330
        Me.txtcolorh.Text = "Sample"
        '
        'btncolorh
        '
        Me.btncolorh.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncolorh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncolorh.Location = New System.Drawing.Point(173, 110)
        Me.btncolorh.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncolorh.Name = "btncolorh"
        Me.btncolorh.Size = New System.Drawing.Size(43, 23)
        Me.btncolorh.TabIndex = 329
        Me.btncolorh.Text = "Back"
        Me.btncolorh.UseVisualStyleBackColor = True
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label79.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label79.Location = New System.Drawing.Point(8, 112)
        Me.Label79.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(123, 15)
        Me.Label79.TabIndex = 328
        Me.Label79.Text = "Highlighted row color"
        '
        'btncfdef
        '
        Me.btncfdef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncfdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncfdef.Location = New System.Drawing.Point(343, 137)
        Me.btncfdef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncfdef.Name = "btncfdef"
        Me.btncfdef.Size = New System.Drawing.Size(60, 23)
        Me.btncfdef.TabIndex = 327
        Me.btncfdef.Text = "Default"
        Me.btncfdef.UseVisualStyleBackColor = True
        '
        'txtcolorf
        '
        Me.txtcolorf.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtcolorf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtcolorf.Location = New System.Drawing.Point(232, 140)
        Me.txtcolorf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcolorf.Name = "txtcolorf"
        Me.txtcolorf.Size = New System.Drawing.Size(73, 23)
        Me.txtcolorf.TabIndex = 326
        Me.txtcolorf.Text = "Sample"
        '
        'btncfback
        '
        Me.btncfback.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btncfback.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncfback.Location = New System.Drawing.Point(173, 137)
        Me.btncfback.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btncfback.Name = "btncfback"
        Me.btncfback.Size = New System.Drawing.Size(43, 23)
        Me.btncfback.TabIndex = 325
        Me.btncfback.Text = "Back"
        Me.btncfback.UseVisualStyleBackColor = True
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label78.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label78.Location = New System.Drawing.Point(8, 143)
        Me.Label78.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(111, 15)
        Me.Label78.TabIndex = 323
        Me.Label78.Text = "Fixed-column color"
        '
        'btnseldef
        '
        Me.btnseldef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnseldef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnseldef.Location = New System.Drawing.Point(343, 75)
        Me.btnseldef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnseldef.Name = "btnseldef"
        Me.btnseldef.Size = New System.Drawing.Size(60, 23)
        Me.btnseldef.TabIndex = 322
        Me.btnseldef.Text = "Default"
        Me.btnseldef.UseVisualStyleBackColor = True
        '
        'txtsel
        '
        Me.txtsel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtsel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtsel.Location = New System.Drawing.Point(232, 78)
        Me.txtsel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsel.Name = "txtsel"
        Me.txtsel.Size = New System.Drawing.Size(73, 23)
        Me.txtsel.TabIndex = 320
        Me.txtsel.Text = "Sample"
        '
        'btnselback
        '
        Me.btnselback.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnselback.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnselback.Location = New System.Drawing.Point(173, 78)
        Me.btnselback.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnselback.Name = "btnselback"
        Me.btnselback.Size = New System.Drawing.Size(43, 23)
        Me.btnselback.TabIndex = 319
        Me.btnselback.Text = "Back"
        Me.btnselback.UseVisualStyleBackColor = True
        '
        'btnselfore
        '
        Me.btnselfore.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnselfore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnselfore.Location = New System.Drawing.Point(122, 79)
        Me.btnselfore.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnselfore.Name = "btnselfore"
        Me.btnselfore.Size = New System.Drawing.Size(43, 23)
        Me.btnselfore.TabIndex = 318
        Me.btnselfore.Text = "Fore"
        Me.btnselfore.UseVisualStyleBackColor = True
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label76.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label76.Location = New System.Drawing.Point(8, 83)
        Me.Label76.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(85, 15)
        Me.Label76.TabIndex = 317
        Me.Label76.Text = "Selection color"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(8, 18)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(32, 15)
        Me.Label17.TabIndex = 312
        Me.Label17.Text = "Style"
        '
        'comstylef
        '
        Me.comstylef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comstylef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comstylef.Location = New System.Drawing.Point(232, 15)
        Me.comstylef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comstylef.Name = "comstylef"
        Me.comstylef.Size = New System.Drawing.Size(102, 23)
        Me.comstylef.TabIndex = 315
        Me.comstylef.Text = "Load from file"
        Me.comstylef.UseVisualStyleBackColor = True
        '
        'cmbstyle
        '
        Me.cmbstyle.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmbstyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbstyle.FormattingEnabled = True
        Me.cmbstyle.Location = New System.Drawing.Point(66, 17)
        Me.cmbstyle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmbstyle.Name = "cmbstyle"
        Me.cmbstyle.Size = New System.Drawing.Size(158, 23)
        Me.cmbstyle.TabIndex = 313
        '
        'comstylee
        '
        Me.comstylee.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comstylee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comstylee.Location = New System.Drawing.Point(343, 13)
        Me.comstylee.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comstylee.Name = "comstylee"
        Me.comstylee.Size = New System.Drawing.Size(82, 23)
        Me.comstylee.TabIndex = 314
        Me.comstylee.Text = "Edit Styles"
        Me.comstylee.UseVisualStyleBackColor = True
        '
        'chkfixedsplit
        '
        Me.chkfixedsplit.AutoSize = True
        Me.chkfixedsplit.BackColor = System.Drawing.Color.White
        Me.chkfixedsplit.Location = New System.Drawing.Point(16, 84)
        Me.chkfixedsplit.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkfixedsplit.Name = "chkfixedsplit"
        Me.chkfixedsplit.Size = New System.Drawing.Size(174, 19)
        Me.chkfixedsplit.TabIndex = 330
        Me.chkfixedsplit.Text = "Show Fixed-Column Splitter"
        Me.chkfixedsplit.UseVisualStyleBackColor = False
        '
        'txtmaxcolwidth
        '
        Me.txtmaxcolwidth.AcceptsReturn = True
        Me.txtmaxcolwidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtmaxcolwidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmaxcolwidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmaxcolwidth.Location = New System.Drawing.Point(160, 139)
        Me.txtmaxcolwidth.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtmaxcolwidth.MaxLength = 0
        Me.txtmaxcolwidth.Name = "txtmaxcolwidth"
        Me.txtmaxcolwidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmaxcolwidth.Size = New System.Drawing.Size(72, 23)
        Me.txtmaxcolwidth.TabIndex = 326
        '
        'txtmaxrowheight
        '
        Me.txtmaxrowheight.AcceptsReturn = True
        Me.txtmaxrowheight.BackColor = System.Drawing.SystemColors.Window
        Me.txtmaxrowheight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtmaxrowheight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtmaxrowheight.Location = New System.Drawing.Point(388, 160)
        Me.txtmaxrowheight.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtmaxrowheight.MaxLength = 0
        Me.txtmaxrowheight.Name = "txtmaxrowheight"
        Me.txtmaxrowheight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtmaxrowheight.Size = New System.Drawing.Size(72, 23)
        Me.txtmaxrowheight.TabIndex = 325
        '
        'txtminrowheight
        '
        Me.txtminrowheight.AcceptsReturn = True
        Me.txtminrowheight.BackColor = System.Drawing.SystemColors.Window
        Me.txtminrowheight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtminrowheight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtminrowheight.Location = New System.Drawing.Point(160, 165)
        Me.txtminrowheight.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtminrowheight.MaxLength = 0
        Me.txtminrowheight.Name = "txtminrowheight"
        Me.txtminrowheight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtminrowheight.Size = New System.Drawing.Size(72, 23)
        Me.txtminrowheight.TabIndex = 324
        '
        'chkdragsel
        '
        Me.chkdragsel.AutoSize = True
        Me.chkdragsel.BackColor = System.Drawing.Color.White
        Me.chkdragsel.Location = New System.Drawing.Point(16, 109)
        Me.chkdragsel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdragsel.Name = "chkdragsel"
        Me.chkdragsel.Size = New System.Drawing.Size(123, 19)
        Me.chkdragsel.TabIndex = 321
        Me.chkdragsel.Text = "Enable drag-select"
        Me.chkdragsel.UseVisualStyleBackColor = False
        '
        'chkrowid
        '
        Me.chkrowid.AutoSize = True
        Me.chkrowid.BackColor = System.Drawing.Color.White
        Me.chkrowid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkrowid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkrowid.Location = New System.Drawing.Point(16, 15)
        Me.chkrowid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkrowid.Name = "chkrowid"
        Me.chkrowid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkrowid.Size = New System.Drawing.Size(133, 19)
        Me.chkrowid.TabIndex = 323
        Me.chkrowid.Text = "Show Row Numbers"
        Me.chkrowid.UseVisualStyleBackColor = False
        '
        'chkgrp
        '
        Me.chkgrp.AutoSize = True
        Me.chkgrp.BackColor = System.Drawing.Color.White
        Me.chkgrp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkgrp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkgrp.Location = New System.Drawing.Point(16, 38)
        Me.chkgrp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkgrp.Name = "chkgrp"
        Me.chkgrp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkgrp.Size = New System.Drawing.Size(132, 19)
        Me.chkgrp.TabIndex = 322
        Me.chkgrp.Text = "Show Group-by box"
        Me.chkgrp.UseVisualStyleBackColor = False
        '
        'chkshowv
        '
        Me.chkshowv.AutoSize = True
        Me.chkshowv.BackColor = System.Drawing.Color.White
        Me.chkshowv.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkshowv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkshowv.Location = New System.Drawing.Point(16, 60)
        Me.chkshowv.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkshowv.Name = "chkshowv"
        Me.chkshowv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkshowv.Size = New System.Drawing.Size(132, 19)
        Me.chkshowv.TabIndex = 321
        Me.chkshowv.Text = "Variable Row Height"
        Me.chkshowv.UseVisualStyleBackColor = False
        '
        '_Label15_2
        '
        Me._Label15_2.AutoSize = True
        Me._Label15_2.BackColor = System.Drawing.Color.White
        Me._Label15_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label15_2.Location = New System.Drawing.Point(255, 163)
        Me._Label15_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label15_2.Name = "_Label15_2"
        Me._Label15_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_2.Size = New System.Drawing.Size(122, 15)
        Me._Label15_2.TabIndex = 329
        Me._Label15_2.Text = "Maximum row height"
        '
        '_Label15_1
        '
        Me._Label15_1.AutoSize = True
        Me._Label15_1.BackColor = System.Drawing.Color.White
        Me._Label15_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label15_1.Location = New System.Drawing.Point(12, 167)
        Me._Label15_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label15_1.Name = "_Label15_1"
        Me._Label15_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_1.Size = New System.Drawing.Size(120, 15)
        Me._Label15_1.TabIndex = 328
        Me._Label15_1.Text = "Minimum row height"
        '
        '_Label15_0
        '
        Me._Label15_0.AutoSize = True
        Me._Label15_0.BackColor = System.Drawing.Color.White
        Me._Label15_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label15_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label15_0.Location = New System.Drawing.Point(13, 141)
        Me._Label15_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label15_0.Name = "_Label15_0"
        Me._Label15_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label15_0.Size = New System.Drawing.Size(139, 15)
        Me._Label15_0.TabIndex = 327
        Me._Label15_0.Text = "Maximum column width"
        '
        'TabPage29
        '
        Me.TabPage29.Controls.Add(Me.pict1517)
        Me.TabPage29.Location = New System.Drawing.Point(4, 24)
        Me.TabPage29.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage29.Name = "TabPage29"
        Me.TabPage29.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage29.Size = New System.Drawing.Size(512, 562)
        Me.TabPage29.TabIndex = 28
        Me.TabPage29.Text = "Advanced"
        Me.TabPage29.UseVisualStyleBackColor = True
        '
        'pict1517
        '
        Me.pict1517.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict1517.Controls.Add(Me.chkmultresult)
        Me.pict1517.Controls.Add(Me.chknoparms)
        Me.pict1517.Controls.Add(Me.chkbindts)
        Me.pict1517.Controls.Add(Me.chkuint)
        Me.pict1517.Controls.Add(Me.chkmultenab)
        Me.pict1517.Controls.Add(Me.Label6)
        Me.pict1517.Controls.Add(Me.chkgetall)
        Me.pict1517.Controls.Add(Me.chkexecdirect)
        Me.pict1517.Controls.Add(Me.chknative)
        Me.pict1517.Location = New System.Drawing.Point(12, 10)
        Me.pict1517.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict1517.Name = "pict1517"
        Me.pict1517.Size = New System.Drawing.Size(537, 318)
        Me.pict1517.TabIndex = 0
        Me.pict1517.Tag = "techadv"
        '
        'chkmultresult
        '
        Me.chkmultresult.AutoSize = True
        Me.chkmultresult.BackColor = System.Drawing.Color.White
        Me.chkmultresult.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkmultresult.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkmultresult.Location = New System.Drawing.Point(191, 151)
        Me.chkmultresult.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkmultresult.Name = "chkmultresult"
        Me.chkmultresult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkmultresult.Size = New System.Drawing.Size(329, 19)
        Me.chkmultresult.TabIndex = 251
        Me.chkmultresult.Text = "Allow multiple result-sets for Sybase, SQL Server, Teradata"
        Me.chkmultresult.UseVisualStyleBackColor = False
        '
        'chknoparms
        '
        Me.chknoparms.AutoSize = True
        Me.chknoparms.BackColor = System.Drawing.Color.White
        Me.chknoparms.Location = New System.Drawing.Point(10, 197)
        Me.chknoparms.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chknoparms.Name = "chknoparms"
        Me.chknoparms.Size = New System.Drawing.Size(377, 19)
        Me.chknoparms.TabIndex = 250
        Me.chknoparms.Text = "Use brackets when running a Stored Procedure with no parameters"
        Me.chknoparms.UseVisualStyleBackColor = False
        '
        'chkbindts
        '
        Me.chkbindts.AutoSize = True
        Me.chkbindts.BackColor = System.Drawing.Color.White
        Me.chkbindts.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkbindts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkbindts.Location = New System.Drawing.Point(10, 102)
        Me.chkbindts.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkbindts.Name = "chkbindts"
        Me.chkbindts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkbindts.Size = New System.Drawing.Size(188, 19)
        Me.chkbindts.TabIndex = 249
        Me.chkbindts.Text = "Bind Timestamp cols to strings"
        Me.chkbindts.UseVisualStyleBackColor = False
        '
        'chkuint
        '
        Me.chkuint.AutoSize = True
        Me.chkuint.BackColor = System.Drawing.Color.White
        Me.chkuint.Location = New System.Drawing.Point(10, 173)
        Me.chkuint.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkuint.Name = "chkuint"
        Me.chkuint.Size = New System.Drawing.Size(165, 19)
        Me.chkuint.TabIndex = 248
        Me.chkuint.Text = "Support unsigned integers"
        Me.chkuint.UseVisualStyleBackColor = False
        '
        'chkmultenab
        '
        Me.chkmultenab.AutoSize = True
        Me.chkmultenab.BackColor = System.Drawing.Color.White
        Me.chkmultenab.Location = New System.Drawing.Point(10, 150)
        Me.chkmultenab.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkmultenab.Name = "chkmultenab"
        Me.chkmultenab.Size = New System.Drawing.Size(165, 19)
        Me.chkmultenab.TabIndex = 247
        Me.chkmultenab.Text = "Enable multiple result-sets"
        Me.chkmultenab.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(5, 10)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(490, 32)
        Me.Label6.TabIndex = 246
        Me.Label6.Text = "Only use these options on advice from Zalvitra technical support. They can be usef" &
    "ul if you are having trouble displaying some data."
        '
        'chkgetall
        '
        Me.chkgetall.AutoSize = True
        Me.chkgetall.BackColor = System.Drawing.Color.White
        Me.chkgetall.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkgetall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkgetall.Location = New System.Drawing.Point(10, 126)
        Me.chkgetall.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkgetall.Name = "chkgetall"
        Me.chkgetall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkgetall.Size = New System.Drawing.Size(105, 19)
        Me.chkgetall.TabIndex = 244
        Me.chkgetall.Text = "Use GetData all"
        Me.chkgetall.UseVisualStyleBackColor = False
        '
        'chkexecdirect
        '
        Me.chkexecdirect.AutoSize = True
        Me.chkexecdirect.BackColor = System.Drawing.Color.White
        Me.chkexecdirect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkexecdirect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkexecdirect.Location = New System.Drawing.Point(10, 49)
        Me.chkexecdirect.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkexecdirect.Name = "chkexecdirect"
        Me.chkexecdirect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkexecdirect.Size = New System.Drawing.Size(124, 19)
        Me.chkexecdirect.TabIndex = 245
        Me.chkexecdirect.Text = "Use SQLExecDirect"
        Me.chkexecdirect.UseVisualStyleBackColor = False
        '
        'chknative
        '
        Me.chknative.AutoSize = True
        Me.chknative.BackColor = System.Drawing.Color.White
        Me.chknative.Cursor = System.Windows.Forms.Cursors.Default
        Me.chknative.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chknative.Location = New System.Drawing.Point(10, 77)
        Me.chknative.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chknative.Name = "chknative"
        Me.chknative.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chknative.Size = New System.Drawing.Size(141, 19)
        Me.chknative.TabIndex = 243
        Me.chknative.Text = "Bind all cols to strings"
        Me.chknative.UseVisualStyleBackColor = False
        '
        'TabPage30
        '
        Me.TabPage30.Controls.Add(Me.pict1611)
        Me.TabPage30.Location = New System.Drawing.Point(4, 24)
        Me.TabPage30.Name = "TabPage30"
        Me.TabPage30.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage30.Size = New System.Drawing.Size(512, 562)
        Me.TabPage30.TabIndex = 29
        Me.TabPage30.Text = "Row Update"
        Me.TabPage30.UseVisualStyleBackColor = True
        '
        'pict1611
        '
        Me.pict1611.Controls.Add(Me.chkfks)
        Me.pict1611.Location = New System.Drawing.Point(11, 6)
        Me.pict1611.Name = "pict1611"
        Me.pict1611.Size = New System.Drawing.Size(433, 277)
        Me.pict1611.TabIndex = 2
        Me.pict1611.Tag = "rowupdate"
        '
        'chkfks
        '
        Me.chkfks.AutoSize = True
        Me.chkfks.Location = New System.Drawing.Point(10, 16)
        Me.chkfks.Name = "chkfks"
        Me.chkfks.Size = New System.Drawing.Size(179, 19)
        Me.chkfks.TabIndex = 1
        Me.chkfks.Text = "Get Values from Foreign Keys"
        Me.chkfks.UseVisualStyleBackColor = True
        '
        'TabPage31
        '
        Me.TabPage31.Controls.Add(Me.pict1807)
        Me.TabPage31.Location = New System.Drawing.Point(4, 24)
        Me.TabPage31.Name = "TabPage31"
        Me.TabPage31.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage31.Size = New System.Drawing.Size(512, 562)
        Me.TabPage31.TabIndex = 30
        Me.TabPage31.Text = "DL"
        Me.TabPage31.UseVisualStyleBackColor = True
        '
        'pict1807
        '
        Me.pict1807.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict1807.Controls.Add(Me.chkdlbox)
        Me.pict1807.Controls.Add(Me.chkldlprompt)
        Me.pict1807.Controls.Add(Me.comdldef)
        Me.pict1807.Controls.Add(Me.txtdlmode)
        Me.pict1807.Controls.Add(Me.Label98)
        Me.pict1807.Controls.Add(Me.btndldir)
        Me.pict1807.Controls.Add(Me.Label97)
        Me.pict1807.Controls.Add(Me.txtdldir)
        Me.pict1807.Controls.Add(Me.Label96)
        Me.pict1807.Controls.Add(Me.txtdlprof)
        Me.pict1807.Controls.Add(Me.Label95)
        Me.pict1807.Location = New System.Drawing.Point(25, 26)
        Me.pict1807.Name = "pict1807"
        Me.pict1807.Size = New System.Drawing.Size(521, 288)
        Me.pict1807.TabIndex = 0
        Me.pict1807.Tag = "dl"
        '
        'chkdlbox
        '
        Me.chkdlbox.AutoSize = True
        Me.chkdlbox.BackColor = System.Drawing.Color.Transparent
        Me.chkdlbox.Location = New System.Drawing.Point(19, 76)
        Me.chkdlbox.Name = "chkdlbox"
        Me.chkdlbox.Size = New System.Drawing.Size(165, 19)
        Me.chkdlbox.TabIndex = 11
        Me.chkdlbox.Text = "Show import progress box"
        Me.chkdlbox.UseVisualStyleBackColor = False
        '
        'chkldlprompt
        '
        Me.chkldlprompt.AutoSize = True
        Me.chkldlprompt.BackColor = System.Drawing.Color.Transparent
        Me.chkldlprompt.Location = New System.Drawing.Point(19, 101)
        Me.chkldlprompt.Name = "chkldlprompt"
        Me.chkldlprompt.Size = New System.Drawing.Size(174, 19)
        Me.chkldlprompt.TabIndex = 10
        Me.chkldlprompt.Text = "Prompt when files imported"
        Me.chkldlprompt.UseVisualStyleBackColor = False
        '
        'comdldef
        '
        Me.comdldef.Location = New System.Drawing.Point(462, 127)
        Me.comdldef.Name = "comdldef"
        Me.comdldef.Size = New System.Drawing.Size(56, 22)
        Me.comdldef.TabIndex = 9
        Me.comdldef.Text = "Default"
        Me.comdldef.UseVisualStyleBackColor = True
        '
        'txtdlmode
        '
        Me.txtdlmode.Location = New System.Drawing.Point(167, 49)
        Me.txtdlmode.Name = "txtdlmode"
        Me.txtdlmode.Size = New System.Drawing.Size(123, 23)
        Me.txtdlmode.TabIndex = 8
        '
        'Label98
        '
        Me.Label98.AutoSize = True
        Me.Label98.BackColor = System.Drawing.Color.Transparent
        Me.Label98.Location = New System.Drawing.Point(17, 52)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(144, 15)
        Me.Label98.TabIndex = 7
        Me.Label98.Text = "Default existing-file mode"
        '
        'btndldir
        '
        Me.btndldir.Location = New System.Drawing.Point(417, 127)
        Me.btndldir.Name = "btndldir"
        Me.btndldir.Size = New System.Drawing.Size(39, 22)
        Me.btndldir.TabIndex = 6
        Me.btndldir.Text = "..."
        Me.btndldir.UseVisualStyleBackColor = True
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.BackColor = System.Drawing.Color.Transparent
        Me.Label97.ForeColor = System.Drawing.Color.Blue
        Me.Label97.Location = New System.Drawing.Point(159, 155)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(256, 15)
        Me.Label97.TabIndex = 5
        Me.Label97.Text = "(if blank, will go to the Saved Queries directory)"
        '
        'txtdldir
        '
        Me.txtdldir.Location = New System.Drawing.Point(167, 128)
        Me.txtdldir.Name = "txtdldir"
        Me.txtdldir.Size = New System.Drawing.Size(244, 23)
        Me.txtdldir.TabIndex = 4
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.BackColor = System.Drawing.Color.Transparent
        Me.Label96.Location = New System.Drawing.Point(17, 131)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(86, 15)
        Me.Label96.TabIndex = 3
        Me.Label96.Text = "Local Directory"
        '
        'txtdlprof
        '
        Me.txtdlprof.Location = New System.Drawing.Point(167, 20)
        Me.txtdlprof.Name = "txtdlprof"
        Me.txtdlprof.Size = New System.Drawing.Size(251, 23)
        Me.txtdlprof.TabIndex = 1
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.BackColor = System.Drawing.Color.Transparent
        Me.Label95.Location = New System.Drawing.Point(17, 21)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(76, 15)
        Me.Label95.TabIndex = 0
        Me.Label95.Text = "Profile Name"
        '
        'TabPage32
        '
        Me.TabPage32.Controls.Add(Me.pict2398)
        Me.TabPage32.Location = New System.Drawing.Point(4, 24)
        Me.TabPage32.Name = "TabPage32"
        Me.TabPage32.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage32.Size = New System.Drawing.Size(512, 562)
        Me.TabPage32.TabIndex = 31
        Me.TabPage32.Text = "Save Sessions"
        Me.TabPage32.UseVisualStyleBackColor = True
        '
        'pict2398
        '
        Me.pict2398.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pict2398.Controls.Add(Me.GroupBox9)
        Me.pict2398.Controls.Add(Me.gbysessA)
        Me.pict2398.Controls.Add(Me.gbysessO)
        Me.pict2398.Controls.Add(Me.gbysess)
        Me.pict2398.Location = New System.Drawing.Point(10, 7)
        Me.pict2398.Name = "pict2398"
        Me.pict2398.Size = New System.Drawing.Size(484, 549)
        Me.pict2398.TabIndex = 0
        Me.pict2398.Tag = "sess"
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox9.Controls.Add(Me.cmbstartsess64)
        Me.GroupBox9.Controls.Add(Me.Label111)
        Me.GroupBox9.Controls.Add(Me.Label110)
        Me.GroupBox9.Controls.Add(Me.cmbstartsess32)
        Me.GroupBox9.Controls.Add(Me.Label107)
        Me.GroupBox9.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox9.Location = New System.Drawing.Point(20, 270)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(411, 105)
        Me.GroupBox9.TabIndex = 11
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Open a particular Session when AQT starts?"
        '
        'cmbstartsess64
        '
        Me.cmbstartsess64.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbstartsess64.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbstartsess64.FormattingEnabled = True
        Me.cmbstartsess64.Location = New System.Drawing.Point(143, 52)
        Me.cmbstartsess64.Name = "cmbstartsess64"
        Me.cmbstartsess64.Size = New System.Drawing.Size(192, 23)
    End Sub

End Class
