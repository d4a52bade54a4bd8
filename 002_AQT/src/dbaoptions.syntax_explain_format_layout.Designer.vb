Partial Class dbaoptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Me.chkhighline.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhighline.Name = "chkhighline"
        Me.chkhighline.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhighline.Size = New System.Drawing.Size(144, 19)
        Me.chkhighline.TabIndex = 198
        Me.chkhighline.Text = "Highlight Current Line"
        Me.chkhighline.UseVisualStyleBackColor = False
        '
        'chksyntcol
        '
        Me.chksyntcol.AutoSize = True
        Me.chksyntcol.BackColor = System.Drawing.Color.Transparent
        Me.chksyntcol.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksyntcol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksyntcol.Location = New System.Drawing.Point(8, 514)
        Me.chksyntcol.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksyntcol.Name = "chksyntcol"
        Me.chksyntcol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksyntcol.Size = New System.Drawing.Size(213, 19)
        Me.chksyntcol.TabIndex = 197
        Me.chksyntcol.Text = "Highlight Table and Column names"
        Me.chksyntcol.UseVisualStyleBackColor = False
        Me.chksyntcol.Visible = False
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.BackColor = System.Drawing.Color.White
        Me.Label61.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label61.ForeColor = System.Drawing.Color.Blue
        Me.Label61.Location = New System.Drawing.Point(206, 183)
        Me.Label61.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label61.Size = New System.Drawing.Size(306, 15)
        Me.Label61.TabIndex = 196
        Me.Label61.Text = "Enable on each SQL window with View > Column Guides"
        '
        'txtcolg
        '
        Me.txtcolg.Location = New System.Drawing.Point(111, 180)
        Me.txtcolg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcolg.Name = "txtcolg"
        Me.txtcolg.Size = New System.Drawing.Size(90, 23)
        Me.txtcolg.TabIndex = 195
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.BackColor = System.Drawing.Color.Transparent
        Me.Label60.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label60.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label60.Location = New System.Drawing.Point(5, 183)
        Me.Label60.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label60.Size = New System.Drawing.Size(89, 15)
        Me.Label60.TabIndex = 194
        Me.Label60.Text = "Column Guides"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.BackColor = System.Drawing.Color.White
        Me.Label59.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label59.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Blue
        Me.Label59.Location = New System.Drawing.Point(5, 209)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label59.Size = New System.Drawing.Size(355, 15)
        Me.Label59.TabIndex = 193
        Me.Label59.Text = "For the above 2 options,  enter a comma-separated list, eg. 5,15,25"
        '
        'txttabstop
        '
        Me.txttabstop.Location = New System.Drawing.Point(111, 153)
        Me.txttabstop.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txttabstop.Name = "txttabstop"
        Me.txttabstop.Size = New System.Drawing.Size(90, 23)
        Me.txttabstop.TabIndex = 192
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.BackColor = System.Drawing.Color.White
        Me.Label58.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label58.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label58.Location = New System.Drawing.Point(5, 156)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label58.Size = New System.Drawing.Size(56, 15)
        Me.Label58.TabIndex = 191
        Me.Label58.Text = "Tab stops"
        '
        'btnsqlbc
        '
        Me.btnsqlbc.Location = New System.Drawing.Point(209, 126)
        Me.btnsqlbc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btnsqlbc.Name = "btnsqlbc"
        Me.btnsqlbc.Size = New System.Drawing.Size(30, 19)
        Me.btnsqlbc.TabIndex = 190
        Me.btnsqlbc.Text = "..."
        Me.btnsqlbc.UseVisualStyleBackColor = True
        '
        'txtbcolor
        '
        Me.txtbcolor.AcceptsReturn = True
        Me.txtbcolor.BackColor = System.Drawing.SystemColors.Window
        Me.txtbcolor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtbcolor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtbcolor.Location = New System.Drawing.Point(111, 126)
        Me.txtbcolor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtbcolor.MaxLength = 0
        Me.txtbcolor.Name = "txtbcolor"
        Me.txtbcolor.ReadOnly = True
        Me.txtbcolor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtbcolor.Size = New System.Drawing.Size(90, 23)
        Me.txtbcolor.TabIndex = 189
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.Color.White
        Me.Label57.Location = New System.Drawing.Point(5, 129)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(103, 15)
        Me.Label57.TabIndex = 187
        Me.Label57.Text = "Background Color"
        '
        'FramePlus15
        '
        Me.FramePlus15.AutoSize = True
        Me.FramePlus15.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus15.Controls.Add(Me.comsynreset2)
        Me.FramePlus15.Controls.Add(Me.comsynap)
        Me.FramePlus15.Controls.Add(Me.comsynreset)
        Me.FramePlus15.Controls.Add(Me.chksyntit)
        Me.FramePlus15.Controls.Add(Me.chksyntb)
        Me.FramePlus15.Controls.Add(Me._comsyntc_1)
        Me.FramePlus15.Controls.Add(Me._comsyntc_0)
        Me.FramePlus15.Controls.Add(Me.txtsyntfor)
        Me.FramePlus15.Controls.Add(Me.lstsyntc)
        Me.FramePlus15.Controls.Add(Me.Label25)
        Me.FramePlus15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FramePlus15.Location = New System.Drawing.Point(8, 273)
        Me.FramePlus15.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus15.Name = "FramePlus15"
        Me.FramePlus15.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus15.Size = New System.Drawing.Size(460, 236)
        Me.FramePlus15.TabIndex = 186
        Me.FramePlus15.TabStop = False
        Me.FramePlus15.Text = "Colors"
        '
        'comsynreset2
        '
        Me.comsynreset2.BackColor = System.Drawing.SystemColors.Control
        Me.comsynreset2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsynreset2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsynreset2.Location = New System.Drawing.Point(195, 143)
        Me.comsynreset2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comsynreset2.Name = "comsynreset2"
        Me.comsynreset2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsynreset2.Size = New System.Drawing.Size(155, 23)
        Me.comsynreset2.TabIndex = 202
        Me.comsynreset2.Text = "Reset all colors to Default"
        Me.comsynreset2.UseVisualStyleBackColor = True
        '
        'comsynap
        '
        Me.comsynap.BackColor = System.Drawing.SystemColors.Control
        Me.comsynap.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsynap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsynap.Location = New System.Drawing.Point(16, 176)
        Me.comsynap.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comsynap.Name = "comsynap"
        Me.comsynap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsynap.Size = New System.Drawing.Size(141, 23)
        Me.comsynap.TabIndex = 201
        Me.comsynap.Text = "Apply to SQL windows"
        Me.comsynap.UseVisualStyleBackColor = True
        '
        'comsynreset
        '
        Me.comsynreset.BackColor = System.Drawing.SystemColors.Control
        Me.comsynreset.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsynreset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsynreset.Location = New System.Drawing.Point(14, 143)
        Me.comsynreset.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comsynreset.Name = "comsynreset"
        Me.comsynreset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsynreset.Size = New System.Drawing.Size(160, 23)
        Me.comsynreset.TabIndex = 200
        Me.comsynreset.Text = "Reset this color to Default"
        Me.comsynreset.UseVisualStyleBackColor = True
        '
        'chksyntit
        '
        Me.chksyntit.AutoSize = True
        Me.chksyntit.BackColor = System.Drawing.SystemColors.Control
        Me.chksyntit.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksyntit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksyntit.Location = New System.Drawing.Point(373, 62)
        Me.chksyntit.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksyntit.Name = "chksyntit"
        Me.chksyntit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksyntit.Size = New System.Drawing.Size(51, 19)
        Me.chksyntit.TabIndex = 197
        Me.chksyntit.Text = "Italic"
        Me.chksyntit.UseVisualStyleBackColor = True
        '
        'chksyntb
        '
        Me.chksyntb.AutoSize = True
        Me.chksyntb.BackColor = System.Drawing.SystemColors.Control
        Me.chksyntb.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksyntb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksyntb.Location = New System.Drawing.Point(278, 62)
        Me.chksyntb.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksyntb.Name = "chksyntb"
        Me.chksyntb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksyntb.Size = New System.Drawing.Size(50, 19)
        Me.chksyntb.TabIndex = 196
        Me.chksyntb.Text = "Bold"
        Me.chksyntb.UseVisualStyleBackColor = True
        '
        '_comsyntc_1
        '
        Me._comsyntc_1.BackColor = System.Drawing.SystemColors.Control
        Me._comsyntc_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comsyntc_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comsyntc_1.Location = New System.Drawing.Point(373, 21)
        Me._comsyntc_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._comsyntc_1.Name = "_comsyntc_1"
        Me._comsyntc_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comsyntc_1.Size = New System.Drawing.Size(76, 20)
        Me._comsyntc_1.TabIndex = 193
        Me._comsyntc_1.Text = "Back color"
        Me._comsyntc_1.UseVisualStyleBackColor = True
        '
        '_comsyntc_0
        '
        Me._comsyntc_0.BackColor = System.Drawing.SystemColors.Control
        Me._comsyntc_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comsyntc_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comsyntc_0.Location = New System.Drawing.Point(277, 20)
        Me._comsyntc_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._comsyntc_0.Name = "_comsyntc_0"
        Me._comsyntc_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comsyntc_0.Size = New System.Drawing.Size(76, 21)
        Me._comsyntc_0.TabIndex = 189
        Me._comsyntc_0.Text = "Text color"
        Me._comsyntc_0.UseVisualStyleBackColor = True
        '
        'txtsyntfor
        '
        Me.txtsyntfor.AcceptsReturn = True
        Me.txtsyntfor.BackColor = System.Drawing.SystemColors.Window
        Me.txtsyntfor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsyntfor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsyntfor.Location = New System.Drawing.Point(120, 23)
        Me.txtsyntfor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsyntfor.MaxLength = 0
        Me.txtsyntfor.Name = "txtsyntfor"
        Me.txtsyntfor.ReadOnly = True
        Me.txtsyntfor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsyntfor.Size = New System.Drawing.Size(140, 23)
        Me.txtsyntfor.TabIndex = 188
        Me.txtsyntfor.Text = "Sample Text"
        '
        'lstsyntc
        '
        Me.lstsyntc.BackColor = System.Drawing.SystemColors.Window
        Me.lstsyntc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstsyntc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstsyntc.ItemHeight = 15
        Me.lstsyntc.Location = New System.Drawing.Point(16, 23)
        Me.lstsyntc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lstsyntc.Name = "lstsyntc"
        Me.lstsyntc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstsyntc.Size = New System.Drawing.Size(96, 94)
        Me.lstsyntc.TabIndex = 187
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(13, 202)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(315, 15)
        Me.Label25.TabIndex = 95
        Me.Label25.Text = "Note: these options are saved as soon as you change them"
        '
        'chksynttab
        '
        Me.chksynttab.AutoSize = True
        Me.chksynttab.BackColor = System.Drawing.Color.White
        Me.chksynttab.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksynttab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksynttab.Location = New System.Drawing.Point(8, 40)
        Me.chksynttab.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksynttab.Name = "chksynttab"
        Me.chksynttab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksynttab.Size = New System.Drawing.Size(153, 19)
        Me.chksynttab.TabIndex = 90
        Me.chksynttab.Text = "Replace Tab with Spaces"
        Me.chksynttab.UseVisualStyleBackColor = False
        '
        'txtsynts
        '
        Me.txtsynts.AcceptsReturn = True
        Me.txtsynts.BackColor = System.Drawing.SystemColors.Window
        Me.txtsynts.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsynts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsynts.Location = New System.Drawing.Point(272, 39)
        Me.txtsynts.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsynts.MaxLength = 0
        Me.txtsynts.Name = "txtsynts"
        Me.txtsynts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsynts.Size = New System.Drawing.Size(33, 23)
        Me.txtsynts.TabIndex = 89
        '
        'chksynti
        '
        Me.chksynti.AutoSize = True
        Me.chksynti.BackColor = System.Drawing.Color.White
        Me.chksynti.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksynti.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksynti.Location = New System.Drawing.Point(8, 71)
        Me.chksynti.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksynti.Name = "chksynti"
        Me.chksynti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksynti.Size = New System.Drawing.Size(136, 19)
        Me.chksynti.TabIndex = 88
        Me.chksynti.Text = "Automatic Indenting"
        Me.chksynti.UseVisualStyleBackColor = False
        '
        'txtsynfont
        '
        Me.txtsynfont.AcceptsReturn = True
        Me.txtsynfont.BackColor = System.Drawing.SystemColors.Window
        Me.txtsynfont.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsynfont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsynfont.Location = New System.Drawing.Point(85, 6)
        Me.txtsynfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsynfont.MaxLength = 0
        Me.txtsynfont.Name = "txtsynfont"
        Me.txtsynfont.ReadOnly = True
        Me.txtsynfont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsynfont.Size = New System.Drawing.Size(148, 23)
        Me.txtsynfont.TabIndex = 85
        '
        'txtsynfs
        '
        Me.txtsynfs.AcceptsReturn = True
        Me.txtsynfs.BackColor = System.Drawing.SystemColors.Window
        Me.txtsynfs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtsynfs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtsynfs.Location = New System.Drawing.Point(271, 3)
        Me.txtsynfs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtsynfs.MaxLength = 0
        Me.txtsynfs.Name = "txtsynfs"
        Me.txtsynfs.ReadOnly = True
        Me.txtsynfs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtsynfs.Size = New System.Drawing.Size(33, 23)
        Me.txtsynfs.TabIndex = 84
        '
        'comsyntf
        '
        Me.comsyntf.BackColor = System.Drawing.SystemColors.Control
        Me.comsyntf.Cursor = System.Windows.Forms.Cursors.Default
        Me.comsyntf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comsyntf.Location = New System.Drawing.Point(370, 6)
        Me.comsyntf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comsyntf.Name = "comsyntf"
        Me.comsyntf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comsyntf.Size = New System.Drawing.Size(33, 20)
        Me.comsyntf.TabIndex = 83
        Me.comsyntf.Text = "..."
        Me.comsyntf.UseVisualStyleBackColor = True
        '
        'chksynmbold
        '
        Me.chksynmbold.AutoSize = True
        Me.chksynmbold.BackColor = System.Drawing.Color.White
        Me.chksynmbold.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chksynmbold.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksynmbold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksynmbold.Location = New System.Drawing.Point(312, 7)
        Me.chksynmbold.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksynmbold.Name = "chksynmbold"
        Me.chksynmbold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksynmbold.Size = New System.Drawing.Size(50, 19)
        Me.chksynmbold.TabIndex = 82
        Me.chksynmbold.Text = "Bold"
        Me.chksynmbold.UseVisualStyleBackColor = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.White
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(200, 42)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(72, 15)
        Me.Label22.TabIndex = 91
        Me.Label22.Text = "Num spaces"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.White
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(8, 7)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(66, 15)
        Me.Label26.TabIndex = 87
        Me.Label26.Text = "Font Name"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.White
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(240, 7)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(27, 15)
        Me.Label27.TabIndex = 86
        Me.Label27.Text = "Size"
        '
        'pict48
        '
        Me.pict48.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict48.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pict48.Controls.Add(Me.GroupBox2)
        Me.pict48.Controls.Add(Me.Label19)
        Me.pict48.Controls.Add(Me.Label3)
        Me.pict48.Controls.Add(Me.FramePlus8)
        Me.pict48.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict48.Location = New System.Drawing.Point(5, 3)
        Me.pict48.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict48.Name = "pict48"
        Me.pict48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict48.Size = New System.Drawing.Size(548, 461)
        Me.pict48.TabIndex = 114
        Me.pict48.TabStop = True
        Me.pict48.Tag = "explain"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.Label115)
        Me.GroupBox2.Controls.Add(Me.chksetsqlid)
        Me.GroupBox2.Controls.Add(Me.lblsqlid)
        Me.GroupBox2.Controls.Add(Me.chkusevisualexplain)
        Me.GroupBox2.Controls.Add(Me.Label113)
        Me.GroupBox2.Controls.Add(Me.txtexqno)
        Me.GroupBox2.Controls.Add(Me.Label54)
        Me.GroupBox2.Controls.Add(Me.txtexs)
        Me.GroupBox2.Controls.Add(Me.Label53)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(8, 219)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(457, 169)
        Me.GroupBox2.TabIndex = 152
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "DB2"
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label115.ForeColor = System.Drawing.Color.Blue
        Me.Label115.Location = New System.Drawing.Point(262, 83)
        Me.Label115.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label115.Name = "Label115"
        Me.Label115.Size = New System.Drawing.Size(138, 15)
        Me.Label115.TabIndex = 229
        Me.Label115.Text = "(AQT will do a Set SQLID)"
        '
        'chksetsqlid
        '
        Me.chksetsqlid.AutoSize = True
        Me.chksetsqlid.BackColor = System.Drawing.SystemColors.Control
        Me.chksetsqlid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksetsqlid.Enabled = False
        Me.chksetsqlid.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chksetsqlid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksetsqlid.Location = New System.Drawing.Point(233, 83)
        Me.chksetsqlid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksetsqlid.Name = "chksetsqlid"
        Me.chksetsqlid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksetsqlid.Size = New System.Drawing.Size(15, 14)
        Me.chksetsqlid.TabIndex = 228
        Me.chksetsqlid.UseVisualStyleBackColor = True
        '
        'lblsqlid
        '
        Me.lblsqlid.AutoSize = True
        Me.lblsqlid.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsqlid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblsqlid.Location = New System.Drawing.Point(16, 82)
        Me.lblsqlid.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblsqlid.Name = "lblsqlid"
        Me.lblsqlid.Size = New System.Drawing.Size(203, 15)
        Me.lblsqlid.TabIndex = 227
        Me.lblsqlid.Text = "Run Explain under Plan table Schema"
        '
        'chkusevisualexplain
        '
        Me.chkusevisualexplain.AutoSize = True
        Me.chkusevisualexplain.BackColor = System.Drawing.SystemColors.Control
        Me.chkusevisualexplain.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkusevisualexplain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkusevisualexplain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkusevisualexplain.Location = New System.Drawing.Point(233, 111)
        Me.chkusevisualexplain.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkusevisualexplain.Name = "chkusevisualexplain"
        Me.chkusevisualexplain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkusevisualexplain.Size = New System.Drawing.Size(15, 14)
        Me.chkusevisualexplain.TabIndex = 226
        Me.chkusevisualexplain.UseVisualStyleBackColor = True
        '
        'Label113
        '
        Me.Label113.AutoSize = True
        Me.Label113.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label113.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label113.Location = New System.Drawing.Point(16, 110)
        Me.Label113.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label113.Name = "Label113"
        Me.Label113.Size = New System.Drawing.Size(171, 15)
        Me.Label113.TabIndex = 4
        Me.Label113.Text = "Use Visual Explain for DB2 z/OS"
        '
        'txtexqno
        '
        Me.txtexqno.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtexqno.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtexqno.Location = New System.Drawing.Point(233, 20)
        Me.txtexqno.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtexqno.Name = "txtexqno"
        Me.txtexqno.Size = New System.Drawing.Size(92, 23)
        Me.txtexqno.TabIndex = 3
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label54.Location = New System.Drawing.Point(16, 23)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(84, 15)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "Query number"
        '
        'txtexs
        '
        Me.txtexs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtexs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtexs.Location = New System.Drawing.Point(233, 49)
        Me.txtexs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtexs.Name = "txtexs"
        Me.txtexs.Size = New System.Drawing.Size(172, 23)
        Me.txtexs.TabIndex = 1
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label53.Location = New System.Drawing.Point(16, 52)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(174, 15)
        Me.Label53.TabIndex = 0
        Me.Label53.Text = "Plan table Schema for DB2 z/OS"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.White
        Me.Label19.ForeColor = System.Drawing.Color.Blue
        Me.Label19.Location = New System.Drawing.Point(8, 148)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(457, 58)
        Me.Label19.TabIndex = 151
        Me.Label19.Text = "These tables must exist, and ACCESS_CODE populated with data, in order for the Exp" &
    "lain feature to operate correctly."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(8, 122)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(349, 15)
        Me.Label3.TabIndex = 150
        Me.Label3.Text = "You must enter QUALIFIED table names (eg. MYSCHEMA.ACCESS_PLAN)"
        '
        'FramePlus8
        '
        Me.FramePlus8.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus8.Controls.Add(Me.comexpcr2)
        Me.FramePlus8.Controls.Add(Me.comexpcr1)
        Me.FramePlus8.Controls.Add(Me.txtidmscode)
        Me.FramePlus8.Controls.Add(Me.txtidmsplan)
        Me.FramePlus8.Controls.Add(Me.Label44)
        Me.FramePlus8.Controls.Add(Me.Label43)
        Me.FramePlus8.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus8.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus8.Location = New System.Drawing.Point(8, 16)
        Me.FramePlus8.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus8.Name = "FramePlus8"
        Me.FramePlus8.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus8.Size = New System.Drawing.Size(457, 97)
        Me.FramePlus8.TabIndex = 149
        Me.FramePlus8.TabStop = False
        Me.FramePlus8.Text = "IDMS Explain"
        '
        'comexpcr2
        '
        Me.comexpcr2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comexpcr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comexpcr2.Location = New System.Drawing.Point(389, 56)
        Me.comexpcr2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comexpcr2.Name = "comexpcr2"
        Me.comexpcr2.Size = New System.Drawing.Size(50, 23)
        Me.comexpcr2.TabIndex = 156
        Me.comexpcr2.Text = "Create"
        Me.comexpcr2.UseVisualStyleBackColor = True
        '
        'comexpcr1
        '
        Me.comexpcr1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comexpcr1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comexpcr1.Location = New System.Drawing.Point(389, 22)
        Me.comexpcr1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comexpcr1.Name = "comexpcr1"
        Me.comexpcr1.Size = New System.Drawing.Size(50, 23)
        Me.comexpcr1.TabIndex = 155
        Me.comexpcr1.Text = "Create"
        Me.comexpcr1.UseVisualStyleBackColor = True
        '
        'txtidmscode
        '
        Me.txtidmscode.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtidmscode.Location = New System.Drawing.Point(177, 56)
        Me.txtidmscode.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtidmscode.Name = "txtidmscode"
        Me.txtidmscode.Size = New System.Drawing.Size(204, 23)
        Me.txtidmscode.TabIndex = 154
        '
        'txtidmsplan
        '
        Me.txtidmsplan.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtidmsplan.Location = New System.Drawing.Point(177, 22)
        Me.txtidmsplan.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtidmsplan.Name = "txtidmsplan"
        Me.txtidmsplan.Size = New System.Drawing.Size(204, 23)
        Me.txtidmsplan.TabIndex = 153
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(8, 59)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(147, 15)
        Me.Label44.TabIndex = 152
        Me.Label44.Text = "ACCESS_CODE table name"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(8, 24)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(146, 15)
        Me.Label43.TabIndex = 150
        Me.Label43.Text = "ACCESS_PLAN table name"
        '
        'pict39
        '
        Me.pict39.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict39.Controls.Add(Me.txthex00)
        Me.pict39.Controls.Add(Me._chklay_1)
        Me.pict39.Controls.Add(Me._chklay_0)
        Me.pict39.Controls.Add(Me.txtunprint)
        Me.pict39.Controls.Add(Me.FramePlus20)
        Me.pict39.Controls.Add(Me.FramePlus19)
        Me.pict39.Controls.Add(Me.chkunprint)
        Me.pict39.Controls.Add(Me.FramePlus18)
        Me.pict39.Controls.Add(Me.FramePlus17)
        Me.pict39.Controls.Add(Me.FramePlus16)
        Me.pict39.Controls.Add(Me.chkhex0)
        Me.pict39.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict39.Location = New System.Drawing.Point(5, 3)
        Me.pict39.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict39.Name = "pict39"
        Me.pict39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict39.Size = New System.Drawing.Size(473, 480)
        Me.pict39.TabIndex = 65
        Me.pict39.TabStop = True
        Me.pict39.Tag = "data"
        '
        'txthex00
        '
        Me.txthex00.Location = New System.Drawing.Point(271, 357)
        Me.txthex00.Name = "txthex00"
        Me.txthex00.Size = New System.Drawing.Size(42, 23)
        Me.txthex00.TabIndex = 291
        '
        '_chklay_1
        '
        Me._chklay_1.AutoSize = True
        Me._chklay_1.BackColor = System.Drawing.Color.White
        Me._chklay_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chklay_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chklay_1.Location = New System.Drawing.Point(22, 441)
        Me._chklay_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chklay_1.Name = "_chklay_1"
        Me._chklay_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chklay_1.Size = New System.Drawing.Size(220, 19)
        Me._chklay_1.TabIndex = 288
        Me._chklay_1.Text = "Automatically apply Layout to Tables"
        Me._chklay_1.UseVisualStyleBackColor = False
        '
        '_chklay_0
        '
        Me._chklay_0.AutoSize = True
        Me._chklay_0.BackColor = System.Drawing.Color.White
        Me._chklay_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chklay_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chklay_0.Location = New System.Drawing.Point(22, 414)
        Me._chklay_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chklay_0.Name = "_chklay_0"
        Me._chklay_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chklay_0.Size = New System.Drawing.Size(228, 19)
        Me._chklay_0.TabIndex = 287
        Me._chklay_0.Text = "Automatically apply Layout to Queries"
        Me._chklay_0.UseVisualStyleBackColor = False
        '
        'txtunprint
        '
        Me.txtunprint.Location = New System.Drawing.Point(271, 385)
        Me.txtunprint.Name = "txtunprint"
        Me.txtunprint.Size = New System.Drawing.Size(42, 23)
        Me.txtunprint.TabIndex = 290
        '
        'FramePlus20
        '
        Me.FramePlus20.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus20.Controls.Add(Me.txthexmax)
        Me.FramePlus20.Controls.Add(Me.Label4)
        Me.FramePlus20.Controls.Add(Me.chkhexblank)
        Me.FramePlus20.Controls.Add(Me.chkebcdic)
        Me.FramePlus20.Controls.Add(Me._opt_bin_0)
        Me.FramePlus20.Controls.Add(Me._opt_bin_1)
        Me.FramePlus20.Controls.Add(Me._opt_bin_2)
        Me.FramePlus20.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus20.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus20.Location = New System.Drawing.Point(16, 208)
        Me.FramePlus20.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus20.Name = "FramePlus20"
        Me.FramePlus20.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus20.Size = New System.Drawing.Size(435, 135)
        Me.FramePlus20.TabIndex = 215
        Me.FramePlus20.TabStop = False
        Me.FramePlus20.Text = "How to display binary columns"
        '
        'txthexmax
        '
        Me.txthexmax.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthexmax.Location = New System.Drawing.Point(149, 101)
        Me.txthexmax.Name = "txthexmax"
        Me.txthexmax.Size = New System.Drawing.Size(64, 23)
        Me.txthexmax.TabIndex = 273
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(13, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 15)
        Me.Label4.TabIndex = 272
        Me.Label4.Text = "Max size of Hex display"
        '
        'chkhexblank
        '
        Me.chkhexblank.AutoSize = True
        Me.chkhexblank.BackColor = System.Drawing.SystemColors.Control
        Me.chkhexblank.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhexblank.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkhexblank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhexblank.Location = New System.Drawing.Point(16, 75)
        Me.chkhexblank.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhexblank.Name = "chkhexblank"
        Me.chkhexblank.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhexblank.Size = New System.Drawing.Size(251, 19)
        Me.chkhexblank.TabIndex = 271
        Me.chkhexblank.Text = "For Hex display add a space between bytes"
        Me.chkhexblank.UseVisualStyleBackColor = True
        '
        'chkebcdic
        '
        Me.chkebcdic.AutoSize = True
        Me.chkebcdic.BackColor = System.Drawing.SystemColors.Control
        Me.chkebcdic.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkebcdic.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkebcdic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkebcdic.Location = New System.Drawing.Point(16, 51)
        Me.chkebcdic.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkebcdic.Name = "chkebcdic"
        Me.chkebcdic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkebcdic.Size = New System.Drawing.Size(148, 19)
        Me.chkebcdic.TabIndex = 270
        Me.chkebcdic.Text = "Convert Ebcdic to Ascii"
        Me.chkebcdic.UseVisualStyleBackColor = True
        '
        '_opt_bin_0
        '
        Me._opt_bin_0.AutoSize = True
        Me._opt_bin_0.BackColor = System.Drawing.SystemColors.Control
        Me._opt_bin_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_bin_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_bin_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_bin_0.Location = New System.Drawing.Point(16, 24)
        Me._opt_bin_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_bin_0.Name = "_opt_bin_0"
        Me._opt_bin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_bin_0.Size = New System.Drawing.Size(50, 19)
        Me._opt_bin_0.TabIndex = 218
        Me._opt_bin_0.TabStop = True
        Me._opt_bin_0.Text = "Ascii"
        Me._opt_bin_0.UseVisualStyleBackColor = True
        '
        '_opt_bin_1
        '
        Me._opt_bin_1.AutoSize = True
        Me._opt_bin_1.BackColor = System.Drawing.SystemColors.Control
        Me._opt_bin_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_bin_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_bin_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_bin_1.Location = New System.Drawing.Point(72, 24)
        Me._opt_bin_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_bin_1.Name = "_opt_bin_1"
        Me._opt_bin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_bin_1.Size = New System.Drawing.Size(46, 19)
        Me._opt_bin_1.TabIndex = 217
        Me._opt_bin_1.TabStop = True
        Me._opt_bin_1.Text = "Hex"
        Me._opt_bin_1.UseVisualStyleBackColor = True
        '
        '_opt_bin_2
        '
        Me._opt_bin_2.AutoSize = True
        Me._opt_bin_2.BackColor = System.Drawing.SystemColors.Control
        Me._opt_bin_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_bin_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_bin_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_bin_2.Location = New System.Drawing.Point(128, 24)
        Me._opt_bin_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_bin_2.Name = "_opt_bin_2"
        Me._opt_bin_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_bin_2.Size = New System.Drawing.Size(56, 19)
        Me._opt_bin_2.TabIndex = 216
        Me._opt_bin_2.TabStop = True
        Me._opt_bin_2.Text = "Smart"
        Me._opt_bin_2.UseVisualStyleBackColor = True
        '
        'FramePlus19
        '
        Me.FramePlus19.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus19.Controls.Add(Me._opt_num_1)
        Me.FramePlus19.Controls.Add(Me._opt_num_0)
        Me.FramePlus19.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus19.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus19.Location = New System.Drawing.Point(223, 13)
        Me.FramePlus19.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus19.Name = "FramePlus19"
        Me.FramePlus19.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus19.Size = New System.Drawing.Size(228, 75)
        Me.FramePlus19.TabIndex = 212
        Me.FramePlus19.TabStop = False
        Me.FramePlus19.Text = "Numeric Values"
        '
        '_opt_num_1
        '
        Me._opt_num_1.AutoSize = True
        Me._opt_num_1.BackColor = System.Drawing.SystemColors.Control
        Me._opt_num_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_num_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_num_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_num_1.Location = New System.Drawing.Point(8, 43)
        Me._opt_num_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_num_1.Name = "_opt_num_1"
        Me._opt_num_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_num_1.Size = New System.Drawing.Size(89, 19)
        Me._opt_num_1.TabIndex = 214
        Me._opt_num_1.TabStop = True
        Me._opt_num_1.Text = "Right Justify"
        Me._opt_num_1.UseVisualStyleBackColor = True
        '
        '_opt_num_0
        '
        Me._opt_num_0.AutoSize = True
        Me._opt_num_0.BackColor = System.Drawing.SystemColors.Control
        Me._opt_num_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_num_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_num_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_num_0.Location = New System.Drawing.Point(8, 18)
        Me._opt_num_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_num_0.Name = "_opt_num_0"
        Me._opt_num_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_num_0.Size = New System.Drawing.Size(81, 19)
        Me._opt_num_0.TabIndex = 213
        Me._opt_num_0.TabStop = True
        Me._opt_num_0.Text = "Left Justify"
        Me._opt_num_0.UseVisualStyleBackColor = True
        '
        'chkunprint
        '
        Me.chkunprint.AutoSize = True
        Me.chkunprint.BackColor = System.Drawing.Color.White
        Me.chkunprint.Location = New System.Drawing.Point(22, 387)
        Me.chkunprint.Name = "chkunprint"
        Me.chkunprint.Size = New System.Drawing.Size(202, 19)
        Me.chkunprint.TabIndex = 289
        Me.chkunprint.Text = "Display unprintable characters as "
        Me.chkunprint.UseVisualStyleBackColor = False
        '
        'FramePlus18
        '
        Me.FramePlus18.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus18.Controls.Add(Me._txtdateformat_1)
        Me.FramePlus18.Controls.Add(Me._txttimeformat_1)
        Me.FramePlus18.Controls.Add(Me._Label4_1)
        Me.FramePlus18.Controls.Add(Me._Label5_1)
        Me.FramePlus18.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus18.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus18.Location = New System.Drawing.Point(223, 104)
        Me.FramePlus18.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus18.Name = "FramePlus18"
        Me.FramePlus18.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus18.Size = New System.Drawing.Size(228, 89)
        Me.FramePlus18.TabIndex = 207
        Me.FramePlus18.TabStop = False
        Me.FramePlus18.Text = "Format of Informix date/time literals"
        '
        '_txtdateformat_1
        '
        Me._txtdateformat_1.AcceptsReturn = True
        Me._txtdateformat_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtdateformat_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtdateformat_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtdateformat_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtdateformat_1.Location = New System.Drawing.Point(56, 21)
        Me._txtdateformat_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._txtdateformat_1.MaxLength = 0
        Me._txtdateformat_1.Name = "_txtdateformat_1"
        Me._txtdateformat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtdateformat_1.Size = New System.Drawing.Size(89, 23)
        Me._txtdateformat_1.TabIndex = 209
        '
        '_txttimeformat_1
        '
        Me._txttimeformat_1.AcceptsReturn = True
        Me._txttimeformat_1.BackColor = System.Drawing.SystemColors.Window
        Me._txttimeformat_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txttimeformat_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txttimeformat_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txttimeformat_1.Location = New System.Drawing.Point(56, 57)
        Me._txttimeformat_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._txttimeformat_1.MaxLength = 0
        Me._txttimeformat_1.Name = "_txttimeformat_1"
        Me._txttimeformat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txttimeformat_1.Size = New System.Drawing.Size(89, 23)
        Me._txttimeformat_1.TabIndex = 208
        '
        '_Label4_1
        '
        Me._Label4_1.AutoSize = True
        Me._Label4_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label4_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label4_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label4_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label4_1.Location = New System.Drawing.Point(16, 24)
        Me._Label4_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label4_1.Name = "_Label4_1"
        Me._Label4_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label4_1.Size = New System.Drawing.Size(31, 15)
        Me._Label4_1.TabIndex = 211
        Me._Label4_1.Text = "Date"
        '
        '_Label5_1
        '
        Me._Label5_1.AutoSize = True
        Me._Label5_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label5_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label5_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label5_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label5_1.Location = New System.Drawing.Point(16, 57)
        Me._Label5_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label5_1.Name = "_Label5_1"
        Me._Label5_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label5_1.Size = New System.Drawing.Size(33, 15)
        Me._Label5_1.TabIndex = 210
        Me._Label5_1.Text = "Time"
        '
        'FramePlus17
        '
        Me.FramePlus17.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus17.Controls.Add(Me._txttimeformat_0)
        Me.FramePlus17.Controls.Add(Me._txtdateformat_0)
        Me.FramePlus17.Controls.Add(Me._Label5_0)
        Me.FramePlus17.Controls.Add(Me._Label4_0)
        Me.FramePlus17.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus17.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus17.Location = New System.Drawing.Point(16, 104)
        Me.FramePlus17.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus17.Name = "FramePlus17"
        Me.FramePlus17.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus17.Size = New System.Drawing.Size(199, 89)
        Me.FramePlus17.TabIndex = 202
        Me.FramePlus17.TabStop = False
        Me.FramePlus17.Text = "Format of Date / Time Columns"
        '
        '_txttimeformat_0
        '
        Me._txttimeformat_0.AcceptsReturn = True
        Me._txttimeformat_0.BackColor = System.Drawing.SystemColors.Window
        Me._txttimeformat_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txttimeformat_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txttimeformat_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txttimeformat_0.Location = New System.Drawing.Point(56, 57)
        Me._txttimeformat_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._txttimeformat_0.MaxLength = 0
        Me._txttimeformat_0.Name = "_txttimeformat_0"
        Me._txttimeformat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txttimeformat_0.Size = New System.Drawing.Size(89, 23)
        Me._txttimeformat_0.TabIndex = 204
        '
        '_txtdateformat_0
        '
        Me._txtdateformat_0.AcceptsReturn = True
        Me._txtdateformat_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtdateformat_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtdateformat_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtdateformat_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtdateformat_0.Location = New System.Drawing.Point(56, 24)
        Me._txtdateformat_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._txtdateformat_0.MaxLength = 0
        Me._txtdateformat_0.Name = "_txtdateformat_0"
        Me._txtdateformat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtdateformat_0.Size = New System.Drawing.Size(89, 23)
        Me._txtdateformat_0.TabIndex = 203
        '
        '_Label5_0
        '
        Me._Label5_0.AutoSize = True
        Me._Label5_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label5_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label5_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label5_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label5_0.Location = New System.Drawing.Point(16, 57)
        Me._Label5_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label5_0.Name = "_Label5_0"
        Me._Label5_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label5_0.Size = New System.Drawing.Size(33, 15)
        Me._Label5_0.TabIndex = 206
        Me._Label5_0.Text = "Time"
        '
        '_Label4_0
        '
        Me._Label4_0.AutoSize = True
        Me._Label4_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label4_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label4_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label4_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label4_0.Location = New System.Drawing.Point(16, 24)
        Me._Label4_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label4_0.Name = "_Label4_0"
        Me._Label4_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label4_0.Size = New System.Drawing.Size(31, 15)
        Me._Label4_0.TabIndex = 205
        Me._Label4_0.Text = "Date"
        '
        'FramePlus16
        '
        Me.FramePlus16.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus16.Controls.Add(Me.lstnull)
        Me.FramePlus16.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus16.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus16.Location = New System.Drawing.Point(16, 7)
        Me.FramePlus16.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus16.Name = "FramePlus16"
        Me.FramePlus16.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus16.Size = New System.Drawing.Size(199, 81)
        Me.FramePlus16.TabIndex = 201
        Me.FramePlus16.TabStop = False
        Me.FramePlus16.Text = "Show Nulls as"
        '
        'lstnull
        '
        Me.lstnull.BackColor = System.Drawing.SystemColors.Window
        Me.lstnull.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstnull.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstnull.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lstnull.ItemHeight = 15
        Me.lstnull.Location = New System.Drawing.Point(16, 24)
        Me.lstnull.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lstnull.Name = "lstnull"
        Me.lstnull.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstnull.Size = New System.Drawing.Size(120, 49)
        Me.lstnull.TabIndex = 274
        '
        'chkhex0
        '
        Me.chkhex0.AutoSize = True
        Me.chkhex0.BackColor = System.Drawing.Color.White
        Me.chkhex0.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhex0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhex0.Location = New System.Drawing.Point(22, 359)
        Me.chkhex0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhex0.Name = "chkhex0"
        Me.chkhex0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhex0.Size = New System.Drawing.Size(234, 19)
        Me.chkhex0.TabIndex = 66
        Me.chkhex0.Text = "Display x'00' characters as spaces, or as "
        Me.chkhex0.UseVisualStyleBackColor = False
        '
        'pict46
        '
        Me.pict46.BackColor = System.Drawing.Color.White
        Me.pict46.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pict46.Controls.Add(Me.gbhexp)
        Me.pict46.Controls.Add(Me.FramePlus12)
        Me.pict46.Controls.Add(Me.FramePlus10)
        Me.pict46.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict46.Location = New System.Drawing.Point(5, 3)
        Me.pict46.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict46.Name = "pict46"
        Me.pict46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict46.Size = New System.Drawing.Size(507, 537)
        Me.pict46.TabIndex = 112
        Me.pict46.TabStop = True
        Me.pict46.Tag = "hist"
        '
        'gbhexp
        '
        Me.gbhexp.BackColor = System.Drawing.SystemColors.Control
        Me.gbhexp.Controls.Add(Me.pnlexphist)
        Me.gbhexp.Controls.Add(Me.chkexphist)
        Me.gbhexp.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbhexp.ForeColor = System.Drawing.Color.Blue
        Me.gbhexp.Location = New System.Drawing.Point(11, 415)
        Me.gbhexp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbhexp.Name = "gbhexp"
        Me.gbhexp.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbhexp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gbhexp.Size = New System.Drawing.Size(472, 106)
        Me.gbhexp.TabIndex = 172
        Me.gbhexp.TabStop = False
        Me.gbhexp.Text = "Export History"
        Me.gbhexp.Visible = False
        '
        'pnlexphist
        '
        Me.pnlexphist.Controls.Add(Me.chkhistexport)
        Me.pnlexphist.Controls.Add(Me.txthistexport)
        Me.pnlexphist.Controls.Add(Me.Label15)
        Me.pnlexphist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlexphist.Location = New System.Drawing.Point(4, 47)
        Me.pnlexphist.Name = "pnlexphist"
        Me.pnlexphist.Size = New System.Drawing.Size(461, 54)
        Me.pnlexphist.TabIndex = 176
        '
        'chkhistexport
        '
        Me.chkhistexport.AutoSize = True
        Me.chkhistexport.BackColor = System.Drawing.SystemColors.Control
        Me.chkhistexport.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhistexport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhistexport.Location = New System.Drawing.Point(4, 33)
        Me.chkhistexport.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhistexport.Name = "chkhistexport"
        Me.chkhistexport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhistexport.Size = New System.Drawing.Size(279, 19)
        Me.chkhistexport.TabIndex = 173
        Me.chkhistexport.Text = "Separate History Files each day, week or month?"
        Me.chkhistexport.UseVisualStyleBackColor = True
        '
        'txthistexport
        '
        Me.txthistexport.AcceptsReturn = True
        Me.txthistexport.BackColor = System.Drawing.SystemColors.Window
        Me.txthistexport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txthistexport.ForeColor = System.Drawing.SystemColors.WindowText
    End Sub

End Class
