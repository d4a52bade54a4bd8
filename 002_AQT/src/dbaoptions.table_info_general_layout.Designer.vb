Partial Class dbaoptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dbaoptions))
        Me.pict40.Controls.Add(Me.Label112)
        Me.pict40.Controls.Add(Me.chkaltcfg)
        Me.pict40.Controls.Add(Me.chksavefilters)
        Me.pict40.Controls.Add(Me.gbcache)
        Me.pict40.Controls.Add(Me.Label84)
        Me.pict40.Controls.Add(Me.chkfilter)
        Me.pict40.Controls.Add(Me.chksysnaming)
        Me.pict40.Controls.Add(Me.txtcache)
        Me.pict40.Controls.Add(Me.chkfav)
        Me.pict40.Controls.Add(Me.FramePlus4)
        Me.pict40.Controls.Add(Me.Label35)
        Me.pict40.Controls.Add(Me.Label16)
        Me.pict40.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict40.ForeColor = System.Drawing.Color.Black
        Me.pict40.Location = New System.Drawing.Point(5, 3)
        Me.pict40.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict40.Name = "pict40"
        Me.pict40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict40.Size = New System.Drawing.Size(529, 473)
        Me.pict40.TabIndex = 67
        Me.pict40.TabStop = True
        Me.pict40.Tag = "tabinfo"
        '
        'cmboradba
        '
        Me.cmboradba.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmboradba.FormattingEnabled = True
        Me.cmboradba.Items.AddRange(New Object() {"No", "Yes", "Auto"})
        Me.cmboradba.Location = New System.Drawing.Point(224, 231)
        Me.cmboradba.Name = "cmboradba"
        Me.cmboradba.Size = New System.Drawing.Size(95, 23)
        Me.cmboradba.TabIndex = 291
        '
        'Label112
        '
        Me.Label112.AutoSize = True
        Me.Label112.Location = New System.Drawing.Point(8, 235)
        Me.Label112.Name = "Label112"
        Me.Label112.Size = New System.Drawing.Size(204, 15)
        Me.Label112.TabIndex = 290
        Me.Label112.Text = "For Oracle, use DBA dictionary views?"
        '
        'chkaltcfg
        '
        Me.chkaltcfg.AutoSize = True
        Me.chkaltcfg.BackColor = System.Drawing.Color.White
        Me.chkaltcfg.Location = New System.Drawing.Point(8, 103)
        Me.chkaltcfg.Name = "chkaltcfg"
        Me.chkaltcfg.Size = New System.Drawing.Size(163, 19)
        Me.chkaltcfg.TabIndex = 289
        Me.chkaltcfg.Text = "Look for alternate cfg files"
        Me.chkaltcfg.UseVisualStyleBackColor = False
        '
        'chksavefilters
        '
        Me.chksavefilters.AutoSize = True
        Me.chksavefilters.BackColor = System.Drawing.Color.White
        Me.chksavefilters.Location = New System.Drawing.Point(4, 286)
        Me.chksavefilters.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksavefilters.Name = "chksavefilters"
        Me.chksavefilters.Size = New System.Drawing.Size(254, 19)
        Me.chksavefilters.TabIndex = 288
        Me.chksavefilters.Text = "Remember schema filters between sessions"
        Me.chksavefilters.UseVisualStyleBackColor = False
        '
        'gbcache
        '
        Me.gbcache.BackColor = System.Drawing.SystemColors.Control
        Me.gbcache.Controls.Add(Me.btncachepurge)
        Me.gbcache.Controls.Add(Me.btncachegoto)
        Me.gbcache.Controls.Add(Me.chkcacheO)
        Me.gbcache.Controls.Add(Me.Label91)
        Me.gbcache.Controls.Add(Me.txtcachenum)
        Me.gbcache.Controls.Add(Me.Label90)
        Me.gbcache.Controls.Add(Me.chkcache)
        Me.gbcache.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbcache.ForeColor = System.Drawing.Color.Blue
        Me.gbcache.Location = New System.Drawing.Point(4, 311)
        Me.gbcache.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbcache.Name = "gbcache"
        Me.gbcache.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbcache.Size = New System.Drawing.Size(353, 144)
        Me.gbcache.TabIndex = 287
        Me.gbcache.TabStop = False
        Me.gbcache.Text = "Disk Cache"
        '
        'btncachepurge
        '
        Me.btncachepurge.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncachepurge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncachepurge.Location = New System.Drawing.Point(182, 94)
        Me.btncachepurge.Name = "btncachepurge"
        Me.btncachepurge.Size = New System.Drawing.Size(92, 30)
        Me.btncachepurge.TabIndex = 290
        Me.btncachepurge.Text = "Purge Cache"
        Me.btncachepurge.UseVisualStyleBackColor = True
        '
        'btncachegoto
        '
        Me.btncachegoto.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncachegoto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btncachegoto.Location = New System.Drawing.Point(17, 94)
        Me.btncachegoto.Name = "btncachegoto"
        Me.btncachegoto.Size = New System.Drawing.Size(132, 30)
        Me.btncachegoto.TabIndex = 289
        Me.btncachegoto.Text = "Go to Cache directory"
        Me.btncachegoto.UseVisualStyleBackColor = True
        '
        'chkcacheO
        '
        Me.chkcacheO.AutoSize = True
        Me.chkcacheO.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkcacheO.ForeColor = System.Drawing.Color.Black
        Me.chkcacheO.Location = New System.Drawing.Point(19, 42)
        Me.chkcacheO.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkcacheO.Name = "chkcacheO"
        Me.chkcacheO.Size = New System.Drawing.Size(167, 19)
        Me.chkcacheO.TabIndex = 288
        Me.chkcacheO.Text = "Use Disk Cache for Objects"
        Me.chkcacheO.UseVisualStyleBackColor = True
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        Me.Label91.BackColor = System.Drawing.Color.Transparent
        Me.Label91.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label91.ForeColor = System.Drawing.Color.Blue
        Me.Label91.Location = New System.Drawing.Point(14, 127)
        Me.Label91.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(266, 15)
        Me.Label91.TabIndex = 287
        Me.Label91.Text = "See ""File Locations"" for location of the cache files"
        Me.Label91.Visible = False
        '
        'txtcachenum
        '
        Me.txtcachenum.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcachenum.Location = New System.Drawing.Point(182, 62)
        Me.txtcachenum.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcachenum.Name = "txtcachenum"
        Me.txtcachenum.Size = New System.Drawing.Size(35, 23)
        Me.txtcachenum.TabIndex = 5
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label90.ForeColor = System.Drawing.Color.Black
        Me.Label90.Location = New System.Drawing.Point(16, 65)
        Me.Label90.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(158, 15)
        Me.Label90.TabIndex = 4
        Me.Label90.Text = "Max cache files per database"
        '
        'chkcache
        '
        Me.chkcache.AutoSize = True
        Me.chkcache.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkcache.ForeColor = System.Drawing.Color.Black
        Me.chkcache.Location = New System.Drawing.Point(19, 19)
        Me.chkcache.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkcache.Name = "chkcache"
        Me.chkcache.Size = New System.Drawing.Size(174, 19)
        Me.chkcache.TabIndex = 0
        Me.chkcache.Text = "Use Disk Cache for Schemas"
        Me.chkcache.UseVisualStyleBackColor = True
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.BackColor = System.Drawing.Color.Transparent
        Me.Label84.ForeColor = System.Drawing.Color.Blue
        Me.Label84.Location = New System.Drawing.Point(5, 257)
        Me.Label84.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(342, 15)
        Me.Label84.TabIndex = 286
        Me.Label84.Text = "(you MUST have select authority on the DBA views to use them)"
        '
        'chkfilter
        '
        Me.chkfilter.AutoSize = True
        Me.chkfilter.BackColor = System.Drawing.Color.White
        Me.chkfilter.Location = New System.Drawing.Point(8, 206)
        Me.chkfilter.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkfilter.Name = "chkfilter"
        Me.chkfilter.Size = New System.Drawing.Size(311, 19)
        Me.chkfilter.TabIndex = 284
        Me.chkfilter.Text = "Only show filtered objects when invoke a sub-window"
        Me.chkfilter.UseVisualStyleBackColor = False
        '
        'chksysnaming
        '
        Me.chksysnaming.AutoSize = True
        Me.chksysnaming.BackColor = System.Drawing.Color.White
        Me.chksysnaming.Location = New System.Drawing.Point(8, 183)
        Me.chksysnaming.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksysnaming.Name = "chksysnaming"
        Me.chksysnaming.Size = New System.Drawing.Size(302, 19)
        Me.chksysnaming.TabIndex = 283
        Me.chksysnaming.Text = "For DB2 for iSeries, support *SYS naming convention"
        Me.chksysnaming.UseVisualStyleBackColor = False
        '
        'txtcache
        '
        Me.txtcache.AcceptsReturn = True
        Me.txtcache.BackColor = System.Drawing.SystemColors.Window
        Me.txtcache.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcache.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcache.Location = New System.Drawing.Point(287, 156)
        Me.txtcache.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcache.MaxLength = 0
        Me.txtcache.Name = "txtcache"
        Me.txtcache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcache.Size = New System.Drawing.Size(35, 23)
        Me.txtcache.TabIndex = 268
        '
        'chkfav
        '
        Me.chkfav.AutoSize = True
        Me.chkfav.BackColor = System.Drawing.Color.White
        Me.chkfav.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkfav.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkfav.Location = New System.Drawing.Point(8, 134)
        Me.chkfav.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkfav.Name = "chkfav"
        Me.chkfav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkfav.Size = New System.Drawing.Size(162, 19)
        Me.chkfav.TabIndex = 261
        Me.chkfav.Text = "Show Favorites on startup"
        Me.chkfav.UseVisualStyleBackColor = False
        '
        'FramePlus4
        '
        Me.FramePlus4.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus4.Controls.Add(Me._optcat_1)
        Me.FramePlus4.Controls.Add(Me._optcat_0)
        Me.FramePlus4.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus4.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus4.Location = New System.Drawing.Point(8, 16)
        Me.FramePlus4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus4.Name = "FramePlus4"
        Me.FramePlus4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus4.Size = New System.Drawing.Size(186, 72)
        Me.FramePlus4.TabIndex = 131
        Me.FramePlus4.TabStop = False
        Me.FramePlus4.Text = "Get Table Information from"
        '
        '_optcat_1
        '
        Me._optcat_1.AutoSize = True
        Me._optcat_1.BackColor = System.Drawing.SystemColors.Control
        Me._optcat_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optcat_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optcat_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optcat_1.Location = New System.Drawing.Point(16, 43)
        Me._optcat_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._optcat_1.Name = "_optcat_1"
        Me._optcat_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optcat_1.Size = New System.Drawing.Size(110, 19)
        Me._optcat_1.TabIndex = 133
        Me._optcat_1.TabStop = True
        Me._optcat_1.Text = "ODBC functions"
        Me._optcat_1.UseVisualStyleBackColor = True
        '
        '_optcat_0
        '
        Me._optcat_0.AutoSize = True
        Me._optcat_0.BackColor = System.Drawing.SystemColors.Control
        Me._optcat_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optcat_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optcat_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optcat_0.Location = New System.Drawing.Point(16, 18)
        Me._optcat_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._optcat_0.Name = "_optcat_0"
        Me._optcat_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optcat_0.Size = New System.Drawing.Size(98, 19)
        Me._optcat_0.TabIndex = 132
        Me._optcat_0.TabStop = True
        Me._optcat_0.Text = "System Tables"
        Me._optcat_0.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.White
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(8, 160)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(271, 15)
        Me.Label35.TabIndex = 267
        Me.Label35.Text = "Number of items in History cache (0 for no cache)"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(202, 16)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(284, 95)
        Me.Label16.TabIndex = 68
        Me.Label16.Text = resources.GetString("Label16.Text")
        '
        'gbstyle
        '
        Me.gbstyle.BackColor = System.Drawing.SystemColors.Control
        Me.gbstyle.Controls.Add(Me.comstyle2)
        Me.gbstyle.Controls.Add(Me.Label32)
        Me.gbstyle.Controls.Add(Me.comstylel3)
        Me.gbstyle.Controls.Add(Me.cmbstyleXR)
        Me.gbstyle.Controls.Add(Me.Label18)
        Me.gbstyle.Controls.Add(Me.comstylel2)
        Me.gbstyle.Controls.Add(Me.cmbstyleX)
        Me.gbstyle.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbstyle.ForeColor = System.Drawing.Color.Blue
        Me.gbstyle.Location = New System.Drawing.Point(7, 10)
        Me.gbstyle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbstyle.Name = "gbstyle"
        Me.gbstyle.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.gbstyle.Size = New System.Drawing.Size(413, 105)
        Me.gbstyle.TabIndex = 282
        Me.gbstyle.TabStop = False
        Me.gbstyle.Text = "Grid Styles"
        '
        'comstyle2
        '
        Me.comstyle2.BackColor = System.Drawing.SystemColors.Control
        Me.comstyle2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comstyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comstyle2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comstyle2.Location = New System.Drawing.Point(8, 76)
        Me.comstyle2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comstyle2.Name = "comstyle2"
        Me.comstyle2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comstyle2.Size = New System.Drawing.Size(100, 23)
        Me.comstyle2.TabIndex = 273
        Me.comstyle2.Text = "Edit Grid Styles"
        Me.comstyle2.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label32.Location = New System.Drawing.Point(6, 47)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(60, 15)
        Me.Label32.TabIndex = 274
        Me.Label32.Text = "Right Grid"
        '
        'comstylel3
        '
        Me.comstylel3.BackColor = System.Drawing.SystemColors.Control
        Me.comstylel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.comstylel3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comstylel3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comstylel3.Location = New System.Drawing.Point(272, 45)
        Me.comstylel3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comstylel3.Name = "comstylel3"
        Me.comstylel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comstylel3.Size = New System.Drawing.Size(114, 23)
        Me.comstylel3.TabIndex = 276
        Me.comstylel3.Text = "Load from File"
        Me.comstylel3.UseVisualStyleBackColor = True
        '
        'cmbstyleXR
        '
        Me.cmbstyleXR.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmbstyleXR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbstyleXR.FormattingEnabled = True
        Me.cmbstyleXR.Location = New System.Drawing.Point(83, 45)
        Me.cmbstyleXR.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmbstyleXR.Name = "cmbstyleXR"
        Me.cmbstyleXR.Size = New System.Drawing.Size(168, 23)
        Me.cmbstyleXR.TabIndex = 275
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(6, 20)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(69, 15)
        Me.Label18.TabIndex = 270
        Me.Label18.Text = "Middle Grid"
        '
        'comstylel2
        '
        Me.comstylel2.BackColor = System.Drawing.SystemColors.Control
        Me.comstylel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.comstylel2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comstylel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comstylel2.Location = New System.Drawing.Point(272, 13)
        Me.comstylel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comstylel2.Name = "comstylel2"
        Me.comstylel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comstylel2.Size = New System.Drawing.Size(114, 23)
        Me.comstylel2.TabIndex = 272
        Me.comstylel2.Text = "Load from File"
        Me.comstylel2.UseVisualStyleBackColor = True
        '
        'cmbstyleX
        '
        Me.cmbstyleX.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmbstyleX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmbstyleX.FormattingEnabled = True
        Me.cmbstyleX.Location = New System.Drawing.Point(83, 13)
        Me.cmbstyleX.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmbstyleX.Name = "cmbstyleX"
        Me.cmbstyleX.Size = New System.Drawing.Size(168, 23)
        Me.cmbstyleX.TabIndex = 271
        '
        'FramePlus7
        '
        Me.FramePlus7.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus7.Controls.Add(Me.txtdbscript)
        Me.FramePlus7.Controls.Add(Me.comheaderF)
        Me.FramePlus7.Controls.Add(Me.Label49)
        Me.FramePlus7.Controls.Add(Me.comdbdef)
        Me.FramePlus7.Controls.Add(Me.comheader)
        Me.FramePlus7.Controls.Add(Me.txtdbheight)
        Me.FramePlus7.Controls.Add(Me._comdbfont_2)
        Me.FramePlus7.Controls.Add(Me.txtheader)
        Me.FramePlus7.Controls.Add(Me.Label30)
        Me.FramePlus7.Controls.Add(Me.txtdbfsize)
        Me.FramePlus7.Controls.Add(Me.txtdbfont)
        Me.FramePlus7.Controls.Add(Me.Label40)
        Me.FramePlus7.Controls.Add(Me.Label39)
        Me.FramePlus7.Controls.Add(Me.Label38)
        Me.FramePlus7.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus7.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus7.Location = New System.Drawing.Point(7, 132)
        Me.FramePlus7.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus7.Name = "FramePlus7"
        Me.FramePlus7.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus7.Size = New System.Drawing.Size(415, 206)
        Me.FramePlus7.TabIndex = 140
        Me.FramePlus7.TabStop = False
        Me.FramePlus7.Text = "Grid Options"
        '
        'txtdbscript
        '
        Me.txtdbscript.AcceptsReturn = True
        Me.txtdbscript.BackColor = System.Drawing.SystemColors.Window
        Me.txtdbscript.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbscript.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtdbscript.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbscript.Location = New System.Drawing.Point(307, 85)
        Me.txtdbscript.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbscript.MaxLength = 0
        Me.txtdbscript.Name = "txtdbscript"
        Me.txtdbscript.ReadOnly = True
        Me.txtdbscript.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbscript.Size = New System.Drawing.Size(33, 23)
        Me.txtdbscript.TabIndex = 282
        Me.txtdbscript.Visible = False
        '
        'comheaderF
        '
        Me.comheaderF.BackColor = System.Drawing.SystemColors.Control
        Me.comheaderF.Cursor = System.Windows.Forms.Cursors.Default
        Me.comheaderF.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comheaderF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comheaderF.Location = New System.Drawing.Point(337, 18)
        Me.comheaderF.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comheaderF.Name = "comheaderF"
        Me.comheaderF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comheaderF.Size = New System.Drawing.Size(49, 23)
        Me.comheaderF.TabIndex = 281
        Me.comheaderF.Text = "Fore"
        Me.comheaderF.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label49.ForeColor = System.Drawing.Color.Blue
        Me.Label49.Location = New System.Drawing.Point(5, 165)
        Me.Label49.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(402, 41)
        Me.Label49.TabIndex = 149
        Me.Label49.Text = "* The Font specified here will override the font in the Style. This Font will als" &
    "o be used for the Object Tree."
        '
        'comdbdef
        '
        Me.comdbdef.BackColor = System.Drawing.SystemColors.Control
        Me.comdbdef.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdbdef.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comdbdef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdbdef.Location = New System.Drawing.Point(9, 125)
        Me.comdbdef.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comdbdef.Name = "comdbdef"
        Me.comdbdef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comdbdef.Size = New System.Drawing.Size(122, 23)
        Me.comdbdef.TabIndex = 148
        Me.comdbdef.Text = "Revert to defaults"
        Me.comdbdef.UseVisualStyleBackColor = True
        '
        'comheader
        '
        Me.comheader.BackColor = System.Drawing.SystemColors.Control
        Me.comheader.Cursor = System.Windows.Forms.Cursors.Default
        Me.comheader.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.comheader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comheader.Location = New System.Drawing.Point(275, 19)
        Me.comheader.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comheader.Name = "comheader"
        Me.comheader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comheader.Size = New System.Drawing.Size(49, 23)
        Me.comheader.TabIndex = 279
        Me.comheader.Text = "Back"
        Me.comheader.UseVisualStyleBackColor = True
        '
        'txtdbheight
        '
        Me.txtdbheight.AcceptsReturn = True
        Me.txtdbheight.BackColor = System.Drawing.SystemColors.Window
        Me.txtdbheight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbheight.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtdbheight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbheight.Location = New System.Drawing.Point(87, 85)
        Me.txtdbheight.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbheight.MaxLength = 0
        Me.txtdbheight.Name = "txtdbheight"
        Me.txtdbheight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbheight.Size = New System.Drawing.Size(48, 23)
        Me.txtdbheight.TabIndex = 147
        '
        '_comdbfont_2
        '
        Me._comdbfont_2.BackColor = System.Drawing.SystemColors.Control
        Me._comdbfont_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._comdbfont_2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me._comdbfont_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comdbfont_2.Location = New System.Drawing.Point(358, 52)
        Me._comdbfont_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._comdbfont_2.Name = "_comdbfont_2"
        Me._comdbfont_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comdbfont_2.Size = New System.Drawing.Size(28, 23)
        Me._comdbfont_2.TabIndex = 145
        Me._comdbfont_2.Text = "..."
        Me._comdbfont_2.UseVisualStyleBackColor = True
        '
        'txtheader
        '
        Me.txtheader.AcceptsReturn = True
        Me.txtheader.BackColor = System.Drawing.SystemColors.Window
        Me.txtheader.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtheader.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtheader.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtheader.Location = New System.Drawing.Point(86, 19)
        Me.txtheader.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtheader.MaxLength = 0
        Me.txtheader.Name = "txtheader"
        Me.txtheader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtheader.Size = New System.Drawing.Size(172, 23)
        Me.txtheader.TabIndex = 278
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(7, 22)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(77, 15)
        Me.Label30.TabIndex = 277
        Me.Label30.Text = "Header Color"
        '
        'txtdbfsize
        '
        Me.txtdbfsize.AcceptsReturn = True
        Me.txtdbfsize.BackColor = System.Drawing.SystemColors.Window
        Me.txtdbfsize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbfsize.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtdbfsize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbfsize.Location = New System.Drawing.Point(307, 52)
        Me.txtdbfsize.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbfsize.MaxLength = 0
        Me.txtdbfsize.Name = "txtdbfsize"
        Me.txtdbfsize.ReadOnly = True
        Me.txtdbfsize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbfsize.Size = New System.Drawing.Size(33, 23)
        Me.txtdbfsize.TabIndex = 144
        '
        'txtdbfont
        '
        Me.txtdbfont.AcceptsReturn = True
        Me.txtdbfont.BackColor = System.Drawing.SystemColors.Window
        Me.txtdbfont.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbfont.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtdbfont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbfont.Location = New System.Drawing.Point(87, 52)
        Me.txtdbfont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbfont.MaxLength = 0
        Me.txtdbfont.Name = "txtdbfont"
        Me.txtdbfont.ReadOnly = True
        Me.txtdbfont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbfont.Size = New System.Drawing.Size(172, 23)
        Me.txtdbfont.TabIndex = 142
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(6, 88)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(69, 15)
        Me.Label40.TabIndex = 146
        Me.Label40.Text = "Row Height"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(272, 56)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(27, 15)
        Me.Label39.TabIndex = 143
        Me.Label39.Text = "Size"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(7, 55)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(68, 16)
        Me.Label38.TabIndex = 141
        Me.Label38.Text = "Font Name*"
        '
        'pict30
        '
        Me.pict30.AutoSize = True
        Me.pict30.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict30.Controls.Add(Me.chkmysqlqual)
        Me.pict30.Controls.Add(Me.txtsched)
        Me.pict30.Controls.Add(Me.Label104)
        Me.pict30.Controls.Add(Me.Label20)
        Me.pict30.Controls.Add(Me.chksyscolors)
        Me.pict30.Controls.Add(Me.chkrememberparms)
        Me.pict30.Controls.Add(Me.chkenabledl)
        Me.pict30.Controls.Add(Me.txtnumtabsearches)
        Me.pict30.Controls.Add(Me.Label94)
        Me.pict30.Controls.Add(Me.txteditorargs)
        Me.pict30.Controls.Add(Me.Label93)
        Me.pict30.Controls.Add(Me.chkencrypt)
        Me.pict30.Controls.Add(Me.GroupBox3)
        Me.pict30.Controls.Add(Me.chkrel)
        Me.pict30.Controls.Add(Me.chkqual)
        Me.pict30.Controls.Add(Me.ComEditor2)
        Me.pict30.Controls.Add(Me.comeditor)
        Me.pict30.Controls.Add(Me.txteditor)
        Me.pict30.Controls.Add(Me.Label48)
        Me.pict30.Controls.Add(Me.chkgridsel)
        Me.pict30.Controls.Add(Me.FramePlus14)
        Me.pict30.Controls.Add(Me.chkprompt)
        Me.pict30.Controls.Add(Me.chkclose)
        Me.pict30.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict30.ForeColor = System.Drawing.Color.Black
        Me.pict30.Location = New System.Drawing.Point(6, 5)
        Me.pict30.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict30.Name = "pict30"
        Me.pict30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict30.Size = New System.Drawing.Size(501, 560)
        Me.pict30.TabIndex = 9
        Me.pict30.TabStop = True
        Me.pict30.Tag = "gen"
        '
        'chkmysqlqual
        '
        Me.chkmysqlqual.AutoSize = True
        Me.chkmysqlqual.BackColor = System.Drawing.Color.White
        Me.chkmysqlqual.Location = New System.Drawing.Point(8, 244)
        Me.chkmysqlqual.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkmysqlqual.Name = "chkmysqlqual"
        Me.chkmysqlqual.Size = New System.Drawing.Size(336, 19)
        Me.chkmysqlqual.TabIndex = 332
        Me.chkmysqlqual.Text = "Qualify MySQL/MariaDB tables names with database name"
        Me.chkmysqlqual.UseVisualStyleBackColor = False
        '
        'txtsched
        '
        Me.txtsched.Location = New System.Drawing.Point(207, 488)
        Me.txtsched.Name = "txtsched"
        Me.txtsched.Size = New System.Drawing.Size(143, 23)
        Me.txtsched.TabIndex = 331
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.Location = New System.Drawing.Point(5, 492)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(198, 15)
        Me.Label104.TabIndex = 330
        Me.Label104.Text = "Folder for Windows Scheduled Tasks"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label20.Location = New System.Drawing.Point(222, 19)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(215, 44)
        Me.Label20.TabIndex = 329
        Me.Label20.Text = "P2709 Do not change design-time form size away from 770 / 700"
        Me.Label20.Visible = False
        '
        'chksyscolors
        '
        Me.chksyscolors.AutoSize = True
        Me.chksyscolors.BackColor = System.Drawing.SystemColors.Window
        Me.chksyscolors.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksyscolors.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chksyscolors.Location = New System.Drawing.Point(8, 90)
        Me.chksyscolors.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksyscolors.Name = "chksyscolors"
        Me.chksyscolors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksyscolors.Size = New System.Drawing.Size(123, 19)
        Me.chksyscolors.TabIndex = 328
        Me.chksyscolors.Text = "Use System Colors"
        Me.chksyscolors.UseVisualStyleBackColor = False
        '
        'chkrememberparms
        '
        Me.chkrememberparms.AutoSize = True
        Me.chkrememberparms.BackColor = System.Drawing.SystemColors.Window
        Me.chkrememberparms.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkrememberparms.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkrememberparms.Location = New System.Drawing.Point(8, 139)
        Me.chkrememberparms.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkrememberparms.Name = "chkrememberparms"
        Me.chkrememberparms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkrememberparms.Size = New System.Drawing.Size(241, 19)
        Me.chkrememberparms.TabIndex = 327
        Me.chkrememberparms.Text = "Remember user-parms between sessions"
        Me.chkrememberparms.UseVisualStyleBackColor = False
        '
        'chkenabledl
        '
        Me.chkenabledl.AutoSize = True
        Me.chkenabledl.BackColor = System.Drawing.Color.White
        Me.chkenabledl.Location = New System.Drawing.Point(8, 462)
        Me.chkenabledl.Name = "chkenabledl"
        Me.chkenabledl.Size = New System.Drawing.Size(318, 19)
        Me.chkenabledl.TabIndex = 326
        Me.chkenabledl.Text = "Enable interface to Document Locator by ColumbiaSoft"
        Me.chkenabledl.UseVisualStyleBackColor = False
        '
        'txtnumtabsearches
        '
        Me.txtnumtabsearches.BackColor = System.Drawing.SystemColors.Window
        Me.txtnumtabsearches.Location = New System.Drawing.Point(258, 320)
        Me.txtnumtabsearches.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtnumtabsearches.Name = "txtnumtabsearches"
        Me.txtnumtabsearches.Size = New System.Drawing.Size(35, 23)
        Me.txtnumtabsearches.TabIndex = 325
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.BackColor = System.Drawing.Color.White
        Me.Label94.Location = New System.Drawing.Point(8, 323)
        Me.Label94.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(243, 15)
        Me.Label94.TabIndex = 324
        Me.Label94.Text = "Number of searches on Search Table window"
        '
        'txteditorargs
        '
        Me.txteditorargs.BackColor = System.Drawing.SystemColors.Window
        Me.txteditorargs.Location = New System.Drawing.Point(113, 188)
        Me.txteditorargs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txteditorargs.Name = "txteditorargs"
        Me.txteditorargs.Size = New System.Drawing.Size(145, 23)
        Me.txteditorargs.TabIndex = 323
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.BackColor = System.Drawing.Color.White
        Me.Label93.Location = New System.Drawing.Point(4, 189)
        Me.Label93.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(65, 15)
        Me.Label93.TabIndex = 322
        Me.Label93.Text = "Editor Args"
        '
        'chkencrypt
        '
        Me.chkencrypt.AutoSize = True
        Me.chkencrypt.BackColor = System.Drawing.Color.White
        Me.chkencrypt.Location = New System.Drawing.Point(8, 295)
        Me.chkencrypt.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkencrypt.Name = "chkencrypt"
        Me.chkencrypt.Size = New System.Drawing.Size(209, 19)
        Me.chkencrypt.TabIndex = 321
        Me.chkencrypt.Text = "Use Alternate Password Encryption"
        Me.chkencrypt.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.chkservername)
        Me.GroupBox3.Controls.Add(Me.chkdbname)
        Me.GroupBox3.Controls.Add(Me.Label72)
        Me.GroupBox3.Controls.Add(Me.txtdbtitle)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox3.Location = New System.Drawing.Point(8, 352)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(442, 104)
        Me.GroupBox3.TabIndex = 320
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Database Identifier"
        '
        'chkservername
        '
        Me.chkservername.AutoSize = True
        Me.chkservername.BackColor = System.Drawing.Color.Transparent
        Me.chkservername.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkservername.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkservername.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkservername.Location = New System.Drawing.Point(16, 21)
        Me.chkservername.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkservername.Name = "chkservername"
        Me.chkservername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkservername.Size = New System.Drawing.Size(260, 19)
        Me.chkservername.TabIndex = 309
        Me.chkservername.Text = "For Oracle, identify database by Server name"
        Me.chkservername.UseVisualStyleBackColor = False
        '
        'chkdbname
        '
        Me.chkdbname.AutoSize = True
        Me.chkdbname.BackColor = System.Drawing.Color.Transparent
        Me.chkdbname.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkdbname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdbname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkdbname.Location = New System.Drawing.Point(16, 45)
        Me.chkdbname.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdbname.Name = "chkdbname"
        Me.chkdbname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkdbname.Size = New System.Drawing.Size(248, 19)
        Me.chkdbname.TabIndex = 271
        Me.chkdbname.Text = "Show user name as part of database name"
        Me.chkdbname.UseVisualStyleBackColor = False
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label72.Location = New System.Drawing.Point(13, 71)
        Me.Label72.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(37, 15)
        Me.Label72.TabIndex = 317
        Me.Label72.Text = "Other"
        '
        'txtdbtitle
        '
        Me.txtdbtitle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdbtitle.Location = New System.Drawing.Point(55, 68)
        Me.txtdbtitle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbtitle.Name = "txtdbtitle"
        Me.txtdbtitle.Size = New System.Drawing.Size(364, 23)
        Me.txtdbtitle.TabIndex = 318
        Me.txtdbtitle.WordWrap = False
        '
        'chkrel
        '
        Me.chkrel.AutoSize = True
        Me.chkrel.BackColor = System.Drawing.Color.White
        Me.chkrel.Location = New System.Drawing.Point(8, 271)
        Me.chkrel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkrel.Name = "chkrel"
        Me.chkrel.Size = New System.Drawing.Size(380, 19)
        Me.chkrel.TabIndex = 316
        Me.chkrel.Text = "Get Related Table information from User Defined Relationships only"
        Me.chkrel.UseVisualStyleBackColor = False
        '
        'chkqual
        '
        Me.chkqual.AutoSize = True
        Me.chkqual.BackColor = System.Drawing.Color.White
        Me.chkqual.Location = New System.Drawing.Point(8, 217)
        Me.chkqual.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkqual.Name = "chkqual"
        Me.chkqual.Size = New System.Drawing.Size(253, 19)
        Me.chkqual.TabIndex = 315
        Me.chkqual.Text = "Attempt to qualify unqualified table names"
        Me.chkqual.UseVisualStyleBackColor = False
        '
        'ComEditor2
        '
        Me.ComEditor2.Location = New System.Drawing.Point(396, 163)
        Me.ComEditor2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComEditor2.Name = "ComEditor2"
        Me.ComEditor2.Size = New System.Drawing.Size(61, 21)
        Me.ComEditor2.TabIndex = 314
        Me.ComEditor2.Text = "Default"
        Me.ComEditor2.UseVisualStyleBackColor = True
        '
        'comeditor
        '
        Me.comeditor.Location = New System.Drawing.Point(358, 164)
        Me.comeditor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comeditor.Name = "comeditor"
        Me.comeditor.Size = New System.Drawing.Size(30, 19)
        Me.comeditor.TabIndex = 313
        Me.comeditor.Text = "..."
        Me.comeditor.UseVisualStyleBackColor = True
        '
        'txteditor
        '
        Me.txteditor.BackColor = System.Drawing.SystemColors.Window
        Me.txteditor.Location = New System.Drawing.Point(113, 162)
        Me.txteditor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txteditor.Name = "txteditor"
        Me.txteditor.ReadOnly = True
        Me.txteditor.Size = New System.Drawing.Size(238, 23)
        Me.txteditor.TabIndex = 312
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.BackColor = System.Drawing.Color.White
        Me.Label48.Location = New System.Drawing.Point(5, 166)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(83, 15)
        Me.Label48.TabIndex = 311
        Me.Label48.Text = "External Editor"
        '
        'chkgridsel
        '
        Me.chkgridsel.AutoSize = True
        Me.chkgridsel.BackColor = System.Drawing.SystemColors.Window
        Me.chkgridsel.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkgridsel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkgridsel.Location = New System.Drawing.Point(207, 90)
        Me.chkgridsel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkgridsel.Name = "chkgridsel"
        Me.chkgridsel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkgridsel.Size = New System.Drawing.Size(157, 19)
        Me.chkgridsel.TabIndex = 234
        Me.chkgridsel.Text = "Alternate Selection Color"
        Me.chkgridsel.UseVisualStyleBackColor = False
        '
        'FramePlus14
        '
        Me.FramePlus14.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus14.Controls.Add(Me._opt_back_2)
        Me.FramePlus14.Controls.Add(Me._opt_back_1)
        Me.FramePlus14.Controls.Add(Me._opt_back_0)
        Me.FramePlus14.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus14.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus14.Location = New System.Drawing.Point(8, 8)
        Me.FramePlus14.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus14.Name = "FramePlus14"
        Me.FramePlus14.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus14.Size = New System.Drawing.Size(193, 79)
        Me.FramePlus14.TabIndex = 227
        Me.FramePlus14.TabStop = False
        Me.FramePlus14.Text = "Background Color"
        '
        '_opt_back_2
        '
        Me._opt_back_2.AutoSize = True
        Me._opt_back_2.BackColor = System.Drawing.SystemColors.Control
        Me._opt_back_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_back_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_back_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_back_2.Location = New System.Drawing.Point(16, 57)
        Me._opt_back_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_back_2.Name = "_opt_back_2"
        Me._opt_back_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_back_2.Size = New System.Drawing.Size(55, 19)
        Me._opt_back_2.TabIndex = 230
        Me._opt_back_2.TabStop = True
        Me._opt_back_2.Text = "Other"
        Me._opt_back_2.UseVisualStyleBackColor = True
        '
        '_opt_back_1
        '
        Me._opt_back_1.AutoSize = True
        Me._opt_back_1.BackColor = System.Drawing.SystemColors.Control
        Me._opt_back_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_back_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_back_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_back_1.Location = New System.Drawing.Point(16, 36)
        Me._opt_back_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_back_1.Name = "_opt_back_1"
        Me._opt_back_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_back_1.Size = New System.Drawing.Size(86, 19)
        Me._opt_back_1.TabIndex = 229
        Me._opt_back_1.TabStop = True
        Me._opt_back_1.Text = "Boring grey"
        Me._opt_back_1.UseVisualStyleBackColor = True
        '
        '_opt_back_0
        '
        Me._opt_back_0.AutoSize = True
        Me._opt_back_0.BackColor = System.Drawing.SystemColors.Control
        Me._opt_back_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._opt_back_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._opt_back_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._opt_back_0.Location = New System.Drawing.Point(16, 16)
        Me._opt_back_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._opt_back_0.Name = "_opt_back_0"
        Me._opt_back_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._opt_back_0.Size = New System.Drawing.Size(120, 19)
        Me._opt_back_0.TabIndex = 228
        Me._opt_back_0.TabStop = True
        Me._opt_back_0.Text = "AQT pleasant blue"
        Me._opt_back_0.UseVisualStyleBackColor = True
        '
        'chkprompt
        '
        Me.chkprompt.AutoSize = True
        Me.chkprompt.BackColor = System.Drawing.SystemColors.Window
        Me.chkprompt.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkprompt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkprompt.Location = New System.Drawing.Point(8, 113)
        Me.chkprompt.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkprompt.Name = "chkprompt"
        Me.chkprompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkprompt.Size = New System.Drawing.Size(169, 19)
        Me.chkprompt.TabIndex = 14
        Me.chkprompt.Text = "Prompt before closing AQT"
        Me.chkprompt.UseVisualStyleBackColor = False
        '
        'chkclose
        '
        Me.chkclose.AutoSize = True
        Me.chkclose.BackColor = System.Drawing.SystemColors.Window
        Me.chkclose.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkclose.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkclose.Location = New System.Drawing.Point(207, 115)
        Me.chkclose.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkclose.Name = "chkclose"
        Me.chkclose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkclose.Size = New System.Drawing.Size(233, 19)
        Me.chkclose.TabIndex = 13
        Me.chkclose.Text = "Close AQT when all windows are closed"
        Me.chkclose.UseVisualStyleBackColor = False
        '
        'FramePlus27
        '
        Me.FramePlus27.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus27.Controls.Add(Me._optbuttcap_1)
        Me.FramePlus27.Controls.Add(Me._optbuttcap_0)
        Me.FramePlus27.Controls.Add(Me._Label42_2)
        Me.FramePlus27.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus27.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus27.Location = New System.Drawing.Point(13, 97)
        Me.FramePlus27.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus27.Name = "FramePlus27"
        Me.FramePlus27.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus27.Size = New System.Drawing.Size(457, 84)
        Me.FramePlus27.TabIndex = 295
        Me.FramePlus27.TabStop = False
        Me.FramePlus27.Text = "Captions for Data Display buttons"
        '
        '_optbuttcap_1
        '
        Me._optbuttcap_1.AutoSize = True
        Me._optbuttcap_1.BackColor = System.Drawing.SystemColors.Control
        Me._optbuttcap_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optbuttcap_1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me._optbuttcap_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optbuttcap_1.Location = New System.Drawing.Point(136, 52)
        Me._optbuttcap_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._optbuttcap_1.Name = "_optbuttcap_1"
        Me._optbuttcap_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optbuttcap_1.Size = New System.Drawing.Size(111, 19)
        Me._optbuttcap_1.TabIndex = 299
        Me._optbuttcap_1.TabStop = True
        Me._optbuttcap_1.Text = "Table name only"
        Me._optbuttcap_1.UseVisualStyleBackColor = True
        '
        '_optbuttcap_0
        '
        Me._optbuttcap_0.AutoSize = True
        Me._optbuttcap_0.BackColor = System.Drawing.SystemColors.Control
        Me._optbuttcap_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optbuttcap_0.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me._optbuttcap_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optbuttcap_0.Location = New System.Drawing.Point(136, 29)
        Me._optbuttcap_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._optbuttcap_0.Name = "_optbuttcap_0"
        Me._optbuttcap_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optbuttcap_0.Size = New System.Drawing.Size(187, 19)
        Me._optbuttcap_0.TabIndex = 297
        Me._optbuttcap_0.TabStop = True
        Me._optbuttcap_0.Text = "Schema name plus table name"
        Me._optbuttcap_0.UseVisualStyleBackColor = True
        '
        '_Label42_2
        '
        Me._Label42_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label42_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label42_2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me._Label42_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label42_2.Location = New System.Drawing.Point(8, 32)
        Me._Label42_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label42_2.Name = "_Label42_2"
        Me._Label42_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label42_2.Size = New System.Drawing.Size(121, 19)
        Me._Label42_2.TabIndex = 298
        Me._Label42_2.Text = "Caption is formed from"
        '
        'txtcaplen
        '
        Me.txtcaplen.AcceptsReturn = True
        Me.txtcaplen.BackColor = System.Drawing.SystemColors.Window
        Me.txtcaplen.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtcaplen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtcaplen.Location = New System.Drawing.Point(211, 63)
        Me.txtcaplen.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtcaplen.MaxLength = 0
        Me.txtcaplen.Name = "txtcaplen"
        Me.txtcaplen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtcaplen.Size = New System.Drawing.Size(41, 23)
        Me.txtcaplen.TabIndex = 300
        '
        '_Label42_1
        '
        Me._Label42_1.BackColor = System.Drawing.Color.White
        Me._Label42_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label42_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label42_1.Location = New System.Drawing.Point(10, 66)
        Me._Label42_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label42_1.Name = "_Label42_1"
        Me._Label42_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label42_1.Size = New System.Drawing.Size(190, 18)
        Me._Label42_1.TabIndex = 296
        Me._Label42_1.Text = "Maximum characters in button caption"
        '
        'chkwingroup
        '
        Me.chkwingroup.AutoSize = True
        Me.chkwingroup.BackColor = System.Drawing.Color.Transparent
        Me.chkwingroup.Location = New System.Drawing.Point(13, 19)
        Me.chkwingroup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkwingroup.Name = "chkwingroup"
        Me.chkwingroup.Size = New System.Drawing.Size(367, 19)
        Me.chkwingroup.TabIndex = 311
        Me.chkwingroup.Text = "Group Data Display and Chart windows with their parent window"
        Me.chkwingroup.UseVisualStyleBackColor = False
        '
        '_Label42_3
        '
        Me._Label42_3.AutoSize = True
        Me._Label42_3.BackColor = System.Drawing.Color.White
        Me._Label42_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label42_3.ForeColor = System.Drawing.Color.Blue
        Me._Label42_3.Location = New System.Drawing.Point(10, 276)
        Me._Label42_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label42_3.Name = "_Label42_3"
        Me._Label42_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label42_3.Size = New System.Drawing.Size(268, 15)
        Me._Label42_3.TabIndex = 301
        Me._Label42_3.Text = "For more options, right-click the Window-List bar"
        '
        'pict44
        '
        Me.pict44.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict44.Controls.Add(Me.chkedcheck)
        Me.pict44.Controls.Add(Me.FramePlus24)
        Me.pict44.Controls.Add(Me.FramePlus23)
        Me.pict44.Controls.Add(Me.chkedel)
        Me.pict44.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict44.Location = New System.Drawing.Point(5, 3)
        Me.pict44.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict44.Name = "pict44"
        Me.pict44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict44.Size = New System.Drawing.Size(402, 313)
        Me.pict44.TabIndex = 7
        Me.pict44.TabStop = True
        Me.pict44.Tag = "edit"
        '
        'chkedcheck
        '
        Me.chkedcheck.AutoSize = True
        Me.chkedcheck.BackColor = System.Drawing.Color.White
        Me.chkedcheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkedcheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkedcheck.Location = New System.Drawing.Point(8, 224)
        Me.chkedcheck.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkedcheck.Name = "chkedcheck"
        Me.chkedcheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkedcheck.Size = New System.Drawing.Size(275, 19)
        Me.chkedcheck.TabIndex = 306
        Me.chkedcheck.Text = "Check row is unique before updating / deleting"
        Me.chkedcheck.UseVisualStyleBackColor = False
        '
        'FramePlus24
        '
        Me.FramePlus24.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus24.Controls.Add(Me._optenline_1)
        Me.FramePlus24.Controls.Add(Me._optenline_0)
        Me.FramePlus24.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus24.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus24.Location = New System.Drawing.Point(8, 111)
        Me.FramePlus24.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus24.Name = "FramePlus24"
        Me.FramePlus24.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus24.Size = New System.Drawing.Size(161, 72)
        Me.FramePlus24.TabIndex = 237
        Me.FramePlus24.TabStop = False
        Me.FramePlus24.Text = "New Row Position"
        '
        '_optenline_1
        '
        Me._optenline_1.AutoSize = True
        Me._optenline_1.BackColor = System.Drawing.SystemColors.Control
        Me._optenline_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optenline_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optenline_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optenline_1.Location = New System.Drawing.Point(16, 43)
        Me._optenline_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._optenline_1.Name = "_optenline_1"
        Me._optenline_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optenline_1.Size = New System.Drawing.Size(65, 19)
        Me._optenline_1.TabIndex = 239
        Me._optenline_1.TabStop = True
        Me._optenline_1.Text = "Bottom"
        Me._optenline_1.UseVisualStyleBackColor = True
        '
        '_optenline_0
        '
        Me._optenline_0.AutoSize = True
        Me._optenline_0.BackColor = System.Drawing.SystemColors.Control
        Me._optenline_0.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
