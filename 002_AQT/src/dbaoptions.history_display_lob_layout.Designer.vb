Partial Class dbaoptions
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        '
        'txthistexport
        '
        Me.txthistexport.Location = New System.Drawing.Point(112, 0)
        Me.txthistexport.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txthistexport.MaxLength = 0
        Me.txthistexport.Name = "txthistexport"
        Me.txthistexport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txthistexport.Size = New System.Drawing.Size(340, 23)
        Me.txthistexport.TabIndex = 172
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(1, 3)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(97, 15)
        Me.Label15.TabIndex = 174
        Me.Label15.Text = "History file name"
        '
        'chkexphist
        '
        Me.chkexphist.AutoSize = True
        Me.chkexphist.BackColor = System.Drawing.SystemColors.Control
        Me.chkexphist.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkexphist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkexphist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkexphist.Location = New System.Drawing.Point(8, 24)
        Me.chkexphist.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkexphist.Name = "chkexphist"
        Me.chkexphist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkexphist.Size = New System.Drawing.Size(132, 19)
        Me.chkexphist.TabIndex = 175
        Me.chkexphist.Text = "Write Export History"
        Me.chkexphist.UseVisualStyleBackColor = True
        '
        'FramePlus12
        '
        Me.FramePlus12.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus12.Controls.Add(Me.chkhistproc)
        Me.FramePlus12.Controls.Add(Me.txthistproc)
        Me.FramePlus12.Controls.Add(Me.Label34)
        Me.FramePlus12.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus12.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus12.Location = New System.Drawing.Point(11, 318)
        Me.FramePlus12.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus12.Name = "FramePlus12"
        Me.FramePlus12.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus12.Size = New System.Drawing.Size(472, 81)
        Me.FramePlus12.TabIndex = 171
        Me.FramePlus12.TabStop = False
        Me.FramePlus12.Text = "Run Procedure History"
        '
        'chkhistproc
        '
        Me.chkhistproc.AutoSize = True
        Me.chkhistproc.BackColor = System.Drawing.SystemColors.Control
        Me.chkhistproc.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhistproc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkhistproc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhistproc.Location = New System.Drawing.Point(8, 57)
        Me.chkhistproc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhistproc.Name = "chkhistproc"
        Me.chkhistproc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhistproc.Size = New System.Drawing.Size(279, 19)
        Me.chkhistproc.TabIndex = 173
        Me.chkhistproc.Text = "Separate History Files each day, week or month?"
        Me.chkhistproc.UseVisualStyleBackColor = True
        '
        'txthistproc
        '
        Me.txthistproc.AcceptsReturn = True
        Me.txthistproc.BackColor = System.Drawing.SystemColors.Window
        Me.txthistproc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txthistproc.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthistproc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txthistproc.Location = New System.Drawing.Point(116, 24)
        Me.txthistproc.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txthistproc.MaxLength = 0
        Me.txthistproc.Name = "txthistproc"
        Me.txthistproc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txthistproc.Size = New System.Drawing.Size(340, 23)
        Me.txthistproc.TabIndex = 172
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(8, 24)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(97, 15)
        Me.Label34.TabIndex = 174
        Me.Label34.Text = "History file name"
        '
        'FramePlus10
        '
        Me.FramePlus10.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus10.Controls.Add(Me.txthistsql)
        Me.FramePlus10.Controls.Add(Me.Label87)
        Me.FramePlus10.Controls.Add(Me.FramePlus11)
        Me.FramePlus10.Controls.Add(Me.txthistname)
        Me.FramePlus10.Controls.Add(Me.chkhistdiff)
        Me.FramePlus10.Controls.Add(Me.lblhist)
        Me.FramePlus10.Controls.Add(Me.Label31)
        Me.FramePlus10.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus10.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus10.Location = New System.Drawing.Point(11, 11)
        Me.FramePlus10.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus10.Name = "FramePlus10"
        Me.FramePlus10.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus10.Size = New System.Drawing.Size(472, 301)
        Me.FramePlus10.TabIndex = 161
        Me.FramePlus10.TabStop = False
        Me.FramePlus10.Text = "SQL History"
        '
        'txthistsql
        '
        Me.txthistsql.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthistsql.Location = New System.Drawing.Point(171, 122)
        Me.txthistsql.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txthistsql.Name = "txthistsql"
        Me.txthistsql.Size = New System.Drawing.Size(130, 23)
        Me.txthistsql.TabIndex = 296
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label87.Location = New System.Drawing.Point(8, 125)
        Me.Label87.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(146, 15)
        Me.Label87.TabIndex = 295
        Me.Label87.Text = "Maximum SQL text length"
        '
        'FramePlus11
        '
        Me.FramePlus11.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus11.Controls.Add(Me.chkhistmerge)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_6)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_5)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_4)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_3)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_2)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_1)
        Me.FramePlus11.Controls.Add(Me._chkhistsql_0)
        Me.FramePlus11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus11.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus11.Location = New System.Drawing.Point(11, 168)
        Me.FramePlus11.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus11.Name = "FramePlus11"
        Me.FramePlus11.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus11.Size = New System.Drawing.Size(401, 117)
        Me.FramePlus11.TabIndex = 165
        Me.FramePlus11.TabStop = False
        Me.FramePlus11.Text = "Include SQL run from "
        '
        'chkhistmerge
        '
        Me.chkhistmerge.AutoSize = True
        Me.chkhistmerge.BackColor = System.Drawing.SystemColors.Control
        Me.chkhistmerge.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhistmerge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhistmerge.Location = New System.Drawing.Point(160, 97)
        Me.chkhistmerge.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhistmerge.Name = "chkhistmerge"
        Me.chkhistmerge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhistmerge.Size = New System.Drawing.Size(90, 19)
        Me.chkhistmerge.TabIndex = 313
        Me.chkhistmerge.Text = "Merge Table"
        Me.chkhistmerge.UseVisualStyleBackColor = True
        '
        '_chkhistsql_6
        '
        Me._chkhistsql_6.AutoSize = True
        Me._chkhistsql_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_6.Location = New System.Drawing.Point(8, 97)
        Me._chkhistsql_6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_6.Name = "_chkhistsql_6"
        Me._chkhistsql_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_6.Size = New System.Drawing.Size(78, 19)
        Me._chkhistsql_6.TabIndex = 312
        Me._chkhistsql_6.Text = "Link Table"
        Me._chkhistsql_6.UseVisualStyleBackColor = True
        '
        '_chkhistsql_5
        '
        Me._chkhistsql_5.AutoSize = True
        Me._chkhistsql_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_5.Location = New System.Drawing.Point(160, 71)
        Me._chkhistsql_5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_5.Name = "_chkhistsql_5"
        Me._chkhistsql_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_5.Size = New System.Drawing.Size(91, 19)
        Me._chkhistsql_5.TabIndex = 257
        Me._chkhistsql_5.Text = "Search Table"
        Me._chkhistsql_5.UseVisualStyleBackColor = True
        '
        '_chkhistsql_4
        '
        Me._chkhistsql_4.AutoSize = True
        Me._chkhistsql_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_4.Checked = True
        Me._chkhistsql_4.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkhistsql_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_4.Enabled = False
        Me._chkhistsql_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_4.Location = New System.Drawing.Point(8, 24)
        Me._chkhistsql_4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_4.Name = "_chkhistsql_4"
        Me._chkhistsql_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_4.Size = New System.Drawing.Size(116, 19)
        Me._chkhistsql_4.TabIndex = 170
        Me._chkhistsql_4.Text = "Run SQL window"
        Me._chkhistsql_4.UseVisualStyleBackColor = True
        '
        '_chkhistsql_3
        '
        Me._chkhistsql_3.AutoSize = True
        Me._chkhistsql_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_3.Location = New System.Drawing.Point(160, 24)
        Me._chkhistsql_3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_3.Name = "_chkhistsql_3"
        Me._chkhistsql_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_3.Size = New System.Drawing.Size(90, 19)
        Me._chkhistsql_3.TabIndex = 169
        Me._chkhistsql_3.Text = "Row Update"
        Me._chkhistsql_3.UseVisualStyleBackColor = True
        '
        '_chkhistsql_2
        '
        Me._chkhistsql_2.AutoSize = True
        Me._chkhistsql_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_2.Location = New System.Drawing.Point(8, 71)
        Me._chkhistsql_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_2.Name = "_chkhistsql_2"
        Me._chkhistsql_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_2.Size = New System.Drawing.Size(108, 19)
        Me._chkhistsql_2.TabIndex = 168
        Me._chkhistsql_2.Text = "Table Inline Edit"
        Me._chkhistsql_2.UseVisualStyleBackColor = True
        '
        '_chkhistsql_1
        '
        Me._chkhistsql_1.AutoSize = True
        Me._chkhistsql_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_1.Location = New System.Drawing.Point(8, 47)
        Me._chkhistsql_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_1.Name = "_chkhistsql_1"
        Me._chkhistsql_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_1.Size = New System.Drawing.Size(120, 19)
        Me._chkhistsql_1.TabIndex = 167
        Me._chkhistsql_1.Text = "GUI Query Builder"
        Me._chkhistsql_1.UseVisualStyleBackColor = True
        '
        '_chkhistsql_0
        '
        Me._chkhistsql_0.AutoSize = True
        Me._chkhistsql_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkhistsql_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkhistsql_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkhistsql_0.Location = New System.Drawing.Point(160, 47)
        Me._chkhistsql_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkhistsql_0.Name = "_chkhistsql_0"
        Me._chkhistsql_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkhistsql_0.Size = New System.Drawing.Size(85, 19)
        Me._chkhistsql_0.TabIndex = 166
        Me._chkhistsql_0.Text = "SQL Scripts"
        Me._chkhistsql_0.UseVisualStyleBackColor = True
        '
        'txthistname
        '
        Me.txthistname.AcceptsReturn = True
        Me.txthistname.BackColor = System.Drawing.SystemColors.Window
        Me.txthistname.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txthistname.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthistname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txthistname.Location = New System.Drawing.Point(113, 21)
        Me.txthistname.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txthistname.MaxLength = 0
        Me.txthistname.Name = "txthistname"
        Me.txthistname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txthistname.Size = New System.Drawing.Size(341, 23)
        Me.txthistname.TabIndex = 163
        '
        'chkhistdiff
        '
        Me.chkhistdiff.AutoSize = True
        Me.chkhistdiff.BackColor = System.Drawing.SystemColors.Control
        Me.chkhistdiff.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkhistdiff.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkhistdiff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkhistdiff.Location = New System.Drawing.Point(11, 50)
        Me.chkhistdiff.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkhistdiff.Name = "chkhistdiff"
        Me.chkhistdiff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkhistdiff.Size = New System.Drawing.Size(456, 19)
        Me.chkhistdiff.TabIndex = 162
        Me.chkhistdiff.Text = "Separate History Files each day, week or month? See Help for a description of thi" &
    "s."
        Me.chkhistdiff.UseVisualStyleBackColor = True
        '
        'lblhist
        '
        Me.lblhist.BackColor = System.Drawing.SystemColors.Control
        Me.lblhist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblhist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblhist.Location = New System.Drawing.Point(8, 72)
        Me.lblhist.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblhist.Name = "lblhist"
        Me.lblhist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblhist.Size = New System.Drawing.Size(429, 41)
        Me.lblhist.TabIndex = 294
        Me.lblhist.Text = "H"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(8, 27)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(97, 15)
        Me.Label31.TabIndex = 164
        Me.Label31.Text = "History file name"
        '
        'pict32
        '
        Me.pict32.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict32.Controls.Add(Me.chkdataparms)
        Me.pict32.Controls.Add(Me.cmbbitoption)
        Me.pict32.Controls.Add(Me.Label5)
        Me.pict32.Controls.Add(Me.chkdouble)
        Me.pict32.Controls.Add(Me.chkgridformatD)
        Me.pict32.Controls.Add(Me.chkzerotime)
        Me.pict32.Controls.Add(Me.chkoratstamp)
        Me.pict32.Controls.Add(Me.chknames4)
        Me.pict32.Controls.Add(Me.chkgridformat)
        Me.pict32.Controls.Add(Me.chklen)
        Me.pict32.Controls.Add(Me.chkshowrowid)
        Me.pict32.Controls.Add(Me.chkrtrim)
        Me.pict32.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict32.Location = New System.Drawing.Point(5, 3)
        Me.pict32.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict32.Name = "pict32"
        Me.pict32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict32.Size = New System.Drawing.Size(504, 423)
        Me.pict32.TabIndex = 30
        Me.pict32.TabStop = True
        Me.pict32.Tag = "disp"
        '
        'chkdataparms
        '
        Me.chkdataparms.AutoSize = True
        Me.chkdataparms.Location = New System.Drawing.Point(11, 243)
        Me.chkdataparms.Name = "chkdataparms"
        Me.chkdataparms.Size = New System.Drawing.Size(283, 19)
        Me.chkdataparms.TabIndex = 323
        Me.chkdataparms.Text = "Show Parameters Panel (if query has parameters)"
        Me.chkdataparms.UseVisualStyleBackColor = True
        '
        'cmbbitoption
        '
        Me.cmbbitoption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbbitoption.FormattingEnabled = True
        Me.cmbbitoption.Items.AddRange(New Object() {"Checkbox", "0 / 1", "True / False"})
        Me.cmbbitoption.Location = New System.Drawing.Point(207, 204)
        Me.cmbbitoption.Name = "cmbbitoption"
        Me.cmbbitoption.Size = New System.Drawing.Size(162, 23)
        Me.cmbbitoption.TabIndex = 322
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 209)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(193, 15)
        Me.Label5.TabIndex = 321
        Me.Label5.Text = "How to display Bit / Boolean values"
        '
        'chkdouble
        '
        Me.chkdouble.AutoSize = True
        Me.chkdouble.BackColor = System.Drawing.Color.White
        Me.chkdouble.Location = New System.Drawing.Point(11, 60)
        Me.chkdouble.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkdouble.Name = "chkdouble"
        Me.chkdouble.Size = New System.Drawing.Size(219, 19)
        Me.chkdouble.TabIndex = 320
        Me.chkdouble.Text = "Display Numeric Columns as Double"
        Me.chkdouble.UseVisualStyleBackColor = False
        '
        'chkgridformatD
        '
        Me.chkgridformatD.AutoSize = True
        Me.chkgridformatD.BackColor = System.Drawing.Color.White
        Me.chkgridformatD.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkgridformatD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkgridformatD.Location = New System.Drawing.Point(266, 37)
        Me.chkgridformatD.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkgridformatD.Name = "chkgridformatD"
        Me.chkgridformatD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkgridformatD.Size = New System.Drawing.Size(206, 19)
        Me.chkgridformatD.TabIndex = 319
        Me.chkgridformatD.Text = "Display Date columns as character"
        Me.chkgridformatD.UseVisualStyleBackColor = False
        '
        'chkzerotime
        '
        Me.chkzerotime.AutoSize = True
        Me.chkzerotime.BackColor = System.Drawing.Color.White
        Me.chkzerotime.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkzerotime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkzerotime.Location = New System.Drawing.Point(11, 11)
        Me.chkzerotime.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkzerotime.Name = "chkzerotime"
        Me.chkzerotime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkzerotime.Size = New System.Drawing.Size(239, 19)
        Me.chkzerotime.TabIndex = 318
        Me.chkzerotime.Text = "Show time part of Timestamp when zero"
        Me.chkzerotime.UseVisualStyleBackColor = False
        '
        'chkoratstamp
        '
        Me.chkoratstamp.AutoSize = True
        Me.chkoratstamp.BackColor = System.Drawing.Color.White
        Me.chkoratstamp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkoratstamp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkoratstamp.Location = New System.Drawing.Point(11, 179)
        Me.chkoratstamp.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkoratstamp.Name = "chkoratstamp"
        Me.chkoratstamp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkoratstamp.Size = New System.Drawing.Size(360, 19)
        Me.chkoratstamp.TabIndex = 273
        Me.chkoratstamp.Text = "For Oracle, use TO_CHAR with Timestamp and Interval columns"
        Me.chkoratstamp.UseVisualStyleBackColor = False
        '
        'chknames4
        '
        Me.chknames4.AutoSize = True
        Me.chknames4.BackColor = System.Drawing.Color.White
        Me.chknames4.Cursor = System.Windows.Forms.Cursors.Default
        Me.chknames4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chknames4.Location = New System.Drawing.Point(11, 156)
        Me.chknames4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chknames4.Name = "chknames4"
        Me.chknames4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chknames4.Size = New System.Drawing.Size(234, 19)
        Me.chknames4.TabIndex = 272
        Me.chknames4.Text = "For DB2 for iSeries use Column Headers"
        Me.chknames4.UseVisualStyleBackColor = False
        '
        'chkgridformat
        '
        Me.chkgridformat.AutoSize = True
        Me.chkgridformat.BackColor = System.Drawing.Color.White
        Me.chkgridformat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkgridformat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkgridformat.Location = New System.Drawing.Point(11, 37)
        Me.chkgridformat.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkgridformat.Name = "chkgridformat"
        Me.chkgridformat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkgridformat.Size = New System.Drawing.Size(240, 19)
        Me.chkgridformat.TabIndex = 44
        Me.chkgridformat.Text = "Use Correct Data Types for Grid Columns"
        Me.chkgridformat.UseVisualStyleBackColor = False
        '
        'chklen
        '
        Me.chklen.AutoSize = True
        Me.chklen.BackColor = System.Drawing.Color.White
        Me.chklen.Cursor = System.Windows.Forms.Cursors.Default
        Me.chklen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chklen.Location = New System.Drawing.Point(11, 107)
        Me.chklen.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chklen.Name = "chklen"
        Me.chklen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chklen.Size = New System.Drawing.Size(187, 19)
        Me.chklen.TabIndex = 43
        Me.chklen.Text = "Show Lengths of Varchar Cols?"
        Me.chklen.UseVisualStyleBackColor = False
        '
        'chkshowrowid
        '
        Me.chkshowrowid.AutoSize = True
        Me.chkshowrowid.BackColor = System.Drawing.Color.White
        Me.chkshowrowid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkshowrowid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkshowrowid.Location = New System.Drawing.Point(11, 84)
        Me.chkshowrowid.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkshowrowid.Name = "chkshowrowid"
        Me.chkshowrowid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkshowrowid.Size = New System.Drawing.Size(485, 19)
        Me.chkshowrowid.TabIndex = 42
        Me.chkshowrowid.Text = "Show ROWID (Oracle,Informix), RID (DB2), SYSKEY (SAP DB,MAX DB), OID (PostgreSQL)"
        Me.chkshowrowid.UseVisualStyleBackColor = False
        '
        'chkrtrim
        '
        Me.chkrtrim.AutoSize = True
        Me.chkrtrim.BackColor = System.Drawing.Color.White
        Me.chkrtrim.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkrtrim.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkrtrim.Location = New System.Drawing.Point(11, 132)
        Me.chkrtrim.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkrtrim.Name = "chkrtrim"
        Me.chkrtrim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkrtrim.Size = New System.Drawing.Size(245, 19)
        Me.chkrtrim.TabIndex = 41
        Me.chkrtrim.Text = "Remove trailing spaces from string values"
        Me.chkrtrim.UseVisualStyleBackColor = False
        '
        'lblcaption
        '
        Me.lblcaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblcaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcaption.Font = New System.Drawing.Font("Segoe UI Semibold", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcaption.ForeColor = System.Drawing.Color.White
        Me.lblcaption.Location = New System.Drawing.Point(222, 27)
        Me.lblcaption.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblcaption.Name = "lblcaption"
        Me.lblcaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcaption.Size = New System.Drawing.Size(510, 34)
        Me.lblcaption.TabIndex = 5
        Me.lblcaption.Text = "Label45"
        Me.lblcaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pict45
        '
        Me.pict45.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict45.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict45.Controls.Add(Me.FramePlus13)
        Me.pict45.Controls.Add(Me.chkunioracle)
        Me.pict45.Controls.Add(Me.chkunisql)
        Me.pict45.Controls.Add(Me.chkunisybase)
        Me.pict45.Controls.Add(Me.chksybaseASA)
        Me.pict45.Controls.Add(Me.chkunicode)
        Me.pict45.Controls.Add(Me.chkunicols)
        Me.pict45.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict45.Location = New System.Drawing.Point(5, 3)
        Me.pict45.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict45.Name = "pict45"
        Me.pict45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict45.Size = New System.Drawing.Size(545, 320)
        Me.pict45.TabIndex = 105
        Me.pict45.TabStop = True
        Me.pict45.Tag = "unicode"
        '
        'FramePlus13
        '
        Me.FramePlus13.BackColor = System.Drawing.SystemColors.Control
        Me.FramePlus13.Controls.Add(Me.comunitf)
        Me.FramePlus13.Controls.Add(Me.txtunifs)
        Me.FramePlus13.Controls.Add(Me.txtunifont)
        Me.FramePlus13.Controls.Add(Me.Label41)
        Me.FramePlus13.Controls.Add(Me.Label36)
        Me.FramePlus13.Controls.Add(Me.Label33)
        Me.FramePlus13.Controls.Add(Me.Label28)
        Me.FramePlus13.Controls.Add(Me.Label10)
        Me.FramePlus13.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FramePlus13.ForeColor = System.Drawing.Color.Blue
        Me.FramePlus13.Location = New System.Drawing.Point(14, 172)
        Me.FramePlus13.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus13.Name = "FramePlus13"
        Me.FramePlus13.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FramePlus13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FramePlus13.Size = New System.Drawing.Size(512, 123)
        Me.FramePlus13.TabIndex = 175
        Me.FramePlus13.TabStop = False
        Me.FramePlus13.Text = "Font used for textboxes, listboxes and other Unicode controls"
        Me.FramePlus13.Visible = False
        '
        'comunitf
        '
        Me.comunitf.BackColor = System.Drawing.SystemColors.Control
        Me.comunitf.Cursor = System.Windows.Forms.Cursors.Default
        Me.comunitf.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comunitf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comunitf.Location = New System.Drawing.Point(367, 21)
        Me.comunitf.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comunitf.Name = "comunitf"
        Me.comunitf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comunitf.Size = New System.Drawing.Size(35, 23)
        Me.comunitf.TabIndex = 178
        Me.comunitf.Text = "..."
        Me.comunitf.UseVisualStyleBackColor = True
        '
        'txtunifs
        '
        Me.txtunifs.AcceptsReturn = True
        Me.txtunifs.BackColor = System.Drawing.SystemColors.Window
        Me.txtunifs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtunifs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtunifs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtunifs.Location = New System.Drawing.Point(326, 22)
        Me.txtunifs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtunifs.MaxLength = 0
        Me.txtunifs.Name = "txtunifs"
        Me.txtunifs.ReadOnly = True
        Me.txtunifs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtunifs.Size = New System.Drawing.Size(33, 23)
        Me.txtunifs.TabIndex = 177
        '
        'txtunifont
        '
        Me.txtunifont.AcceptsReturn = True
        Me.txtunifont.BackColor = System.Drawing.SystemColors.Window
        Me.txtunifont.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtunifont.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtunifont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtunifont.Location = New System.Drawing.Point(89, 22)
        Me.txtunifont.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtunifont.MaxLength = 0
        Me.txtunifont.Name = "txtunifont"
        Me.txtunifont.ReadOnly = True
        Me.txtunifont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtunifont.Size = New System.Drawing.Size(188, 23)
        Me.txtunifont.TabIndex = 176
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Blue
        Me.Label41.Location = New System.Drawing.Point(15, 98)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(412, 15)
        Me.Label41.TabIndex = 183
        Me.Label41.Text = "To set the font used by the Database Explorer, see Options>Table Information"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Blue
        Me.Label36.Location = New System.Drawing.Point(16, 74)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(388, 15)
        Me.Label36.TabIndex = 182
        Me.Label36.Text = "To set the font used by the SQL Editor, see Options>Syntax Highlighting."
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Blue
        Me.Label33.Location = New System.Drawing.Point(15, 52)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(441, 15)
        Me.Label33.TabIndex = 181
        Me.Label33.Text = "To set the font used by grids, click on Edit>Set Font from the Data Display windo" &
    "w."
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(299, 25)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(27, 15)
        Me.Label28.TabIndex = 180
        Me.Label28.Text = "Size"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(15, 25)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(66, 15)
        Me.Label10.TabIndex = 179
        Me.Label10.Text = "Font Name"
        '
        'chkunioracle
        '
        Me.chkunioracle.AutoSize = True
        Me.chkunioracle.BackColor = System.Drawing.Color.White
        Me.chkunioracle.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkunioracle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkunioracle.Location = New System.Drawing.Point(8, 58)
        Me.chkunioracle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkunioracle.Name = "chkunioracle"
        Me.chkunioracle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkunioracle.Size = New System.Drawing.Size(249, 19)
        Me.chkunioracle.TabIndex = 111
        Me.chkunioracle.Text = "For Oracle, use UNISTR for Unicode strings"
        Me.chkunioracle.UseVisualStyleBackColor = False
        '
        'chkunisql
        '
        Me.chkunisql.AutoSize = True
        Me.chkunisql.BackColor = System.Drawing.Color.White
        Me.chkunisql.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkunisql.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkunisql.Location = New System.Drawing.Point(8, 83)
        Me.chkunisql.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkunisql.Name = "chkunisql"
        Me.chkunisql.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkunisql.Size = New System.Drawing.Size(332, 19)
        Me.chkunisql.TabIndex = 110
        Me.chkunisql.Text = "For SQLServer, ensure Unicode strings are in N'xxx' format"
        Me.chkunisql.UseVisualStyleBackColor = False
        '
        'chkunisybase
        '
        Me.chkunisybase.AutoSize = True
        Me.chkunisybase.BackColor = System.Drawing.Color.White
        Me.chkunisybase.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkunisybase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkunisybase.Location = New System.Drawing.Point(8, 106)
        Me.chkunisybase.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkunisybase.Name = "chkunisybase"
        Me.chkunisybase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkunisybase.Size = New System.Drawing.Size(283, 19)
        Me.chkunisybase.TabIndex = 109
        Me.chkunisybase.Text = "For Sybase, use TO_UNICHAR for Unicode strings"
        Me.chkunisybase.UseVisualStyleBackColor = False
        '
        'chksybaseASA
        '
        Me.chksybaseASA.AutoSize = True
        Me.chksybaseASA.BackColor = System.Drawing.Color.White
        Me.chksybaseASA.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksybaseASA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksybaseASA.Location = New System.Drawing.Point(8, 130)
        Me.chksybaseASA.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksybaseASA.Name = "chksybaseASA"
        Me.chksybaseASA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksybaseASA.Size = New System.Drawing.Size(355, 19)
        Me.chksybaseASA.TabIndex = 108
        Me.chksybaseASA.Text = "For Sybase Anywhere, replace Unicode strings with parameters"
        Me.chksybaseASA.UseVisualStyleBackColor = False
        '
        'chkunicode
        '
        Me.chkunicode.AutoSize = True
        Me.chkunicode.BackColor = System.Drawing.Color.White
        Me.chkunicode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkunicode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkunicode.Location = New System.Drawing.Point(8, 7)
        Me.chkunicode.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkunicode.Name = "chkunicode"
        Me.chkunicode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkunicode.Size = New System.Drawing.Size(153, 19)
        Me.chkunicode.TabIndex = 107
        Me.chkunicode.Text = "Enable Unicode features"
        Me.chkunicode.UseVisualStyleBackColor = False
        '
        'chkunicols
        '
        Me.chkunicols.AutoSize = True
        Me.chkunicols.BackColor = System.Drawing.Color.White
        Me.chkunicols.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkunicols.Enabled = False
        Me.chkunicols.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkunicols.Location = New System.Drawing.Point(8, 32)
        Me.chkunicols.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkunicols.Name = "chkunicols"
        Me.chkunicols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkunicols.Size = New System.Drawing.Size(208, 19)
        Me.chkunicols.TabIndex = 106
        Me.chkunicols.Text = "Use Unicode with ODBC Functions"
        Me.chkunicols.UseVisualStyleBackColor = False
        '
        'pict38
        '
        Me.pict38.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict38.Controls.Add(Me.txtloblength)
        Me.pict38.Controls.Add(Me.Label2)
        Me.pict38.Controls.Add(Me.chkxblobs)
        Me.pict38.Controls.Add(Me.chklobs)
        Me.pict38.Controls.Add(Me.fplobs)
        Me.pict38.Controls.Add(Me.lblunilob)
        Me.pict38.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict38.Location = New System.Drawing.Point(16, 11)
        Me.pict38.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict38.Name = "pict38"
        Me.pict38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict38.Size = New System.Drawing.Size(489, 306)
        Me.pict38.TabIndex = 17
        Me.pict38.TabStop = True
        Me.pict38.Tag = "lob"
        '
        'txtloblength
        '
        Me.txtloblength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtloblength.Location = New System.Drawing.Point(364, 178)
        Me.txtloblength.Name = "txtloblength"
        Me.txtloblength.Size = New System.Drawing.Size(88, 23)
        Me.txtloblength.TabIndex = 226
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(5, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 15)
        Me.Label2.TabIndex = 225
        Me.Label2.Text = "For Varchar / Varbinary, use Write to Files when column length >="
        '
        'chkxblobs
        '
        Me.chkxblobs.AutoSize = True
        Me.chkxblobs.BackColor = System.Drawing.Color.White
        Me.chkxblobs.Location = New System.Drawing.Point(8, 151)
        Me.chkxblobs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkxblobs.Name = "chkxblobs"
        Me.chkxblobs.Size = New System.Drawing.Size(220, 19)
        Me.chkxblobs.TabIndex = 224
        Me.chkxblobs.Text = "Exclude LOBs when displaying tables"
        Me.chkxblobs.UseVisualStyleBackColor = False
        '
        'chklobs
        '
        Me.chklobs.AutoSize = True
        Me.chklobs.BackColor = System.Drawing.Color.White
        Me.chklobs.Location = New System.Drawing.Point(8, 11)
        Me.chklobs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chklobs.Name = "chklobs"
        Me.chklobs.Size = New System.Drawing.Size(124, 19)
        Me.chklobs.TabIndex = 223
        Me.chklobs.Text = "Write LOBs to Files"
        Me.chklobs.UseVisualStyleBackColor = False
        '
        'fplobs
        '
        Me.fplobs.BackColor = System.Drawing.SystemColors.Control
        Me.fplobs.Controls.Add(Me._chkblobs_0)
        Me.fplobs.Controls.Add(Me._chkblobs_1)
        Me.fplobs.Controls.Add(Me._chkblobs_2)
        Me.fplobs.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fplobs.ForeColor = System.Drawing.Color.Blue
        Me.fplobs.Location = New System.Drawing.Point(8, 39)
        Me.fplobs.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.fplobs.Name = "fplobs"
        Me.fplobs.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.fplobs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fplobs.Size = New System.Drawing.Size(246, 96)
        Me.fplobs.TabIndex = 222
        Me.fplobs.TabStop = False
        Me.fplobs.Text = "Do this for the following column types"
        '
        '_chkblobs_0
        '
        Me._chkblobs_0.AutoSize = True
        Me._chkblobs_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkblobs_0.Checked = True
        Me._chkblobs_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkblobs_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkblobs_0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkblobs_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkblobs_0.Location = New System.Drawing.Point(12, 19)
        Me._chkblobs_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkblobs_0.Name = "_chkblobs_0"
        Me._chkblobs_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkblobs_0.Size = New System.Drawing.Size(55, 19)
        Me._chkblobs_0.TabIndex = 225
        Me._chkblobs_0.Text = "Blobs"
        Me._chkblobs_0.UseVisualStyleBackColor = True
        '
        '_chkblobs_1
        '
        Me._chkblobs_1.AutoSize = True
        Me._chkblobs_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkblobs_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkblobs_1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkblobs_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkblobs_1.Location = New System.Drawing.Point(12, 42)
        Me._chkblobs_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkblobs_1.Name = "_chkblobs_1"
        Me._chkblobs_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkblobs_1.Size = New System.Drawing.Size(56, 19)
        Me._chkblobs_1.TabIndex = 224
        Me._chkblobs_1.Text = "Clobs"
        Me._chkblobs_1.UseVisualStyleBackColor = True
        '
        '_chkblobs_2
        '
        Me._chkblobs_2.AutoSize = True
        Me._chkblobs_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkblobs_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkblobs_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkblobs_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkblobs_2.Location = New System.Drawing.Point(12, 66)
        Me._chkblobs_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkblobs_2.Name = "_chkblobs_2"
        Me._chkblobs_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkblobs_2.Size = New System.Drawing.Size(95, 19)
        Me._chkblobs_2.TabIndex = 223
        Me._chkblobs_2.Text = "Long Varchar"
        Me._chkblobs_2.UseVisualStyleBackColor = True
        '
        'lblunilob
        '
        Me.lblunilob.BackColor = System.Drawing.Color.White
        Me.lblunilob.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblunilob.ForeColor = System.Drawing.Color.Blue
        Me.lblunilob.Location = New System.Drawing.Point(5, 218)
        Me.lblunilob.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblunilob.Name = "lblunilob"
        Me.lblunilob.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblunilob.Size = New System.Drawing.Size(449, 53)
        Me.lblunilob.TabIndex = 18
        Me.lblunilob.Text = "Note: as Unicode is enabled, Clobs and Long Varchars will be written as unicode f" &
    "iles. To prevent this, switch off Unicode (see Unicode Options) "
        '
        'pict37
        '
        Me.pict37.AutoSize = True
        Me.pict37.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict37.Controls.Add(Me.chkcentredialog)
        Me.pict37.Controls.Add(Me._chkwin_0)
        Me.pict37.Controls.Add(Me._chkwin_1)
        Me.pict37.Controls.Add(Me._chkwin_2)
        Me.pict37.Controls.Add(Me.chksqlclear)
        Me.pict37.Controls.Add(Me.chklink)
        Me.pict37.Controls.Add(Me.lblunreg2)
        Me.pict37.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict37.ForeColor = System.Drawing.Color.Black
        Me.pict37.Location = New System.Drawing.Point(10, 10)
        Me.pict37.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict37.Name = "pict37"
        Me.pict37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict37.Size = New System.Drawing.Size(520, 249)
        Me.pict37.TabIndex = 58
        Me.pict37.TabStop = True
        Me.pict37.Tag = "win"
        '
        'chkcentredialog
        '
        Me.chkcentredialog.AutoSize = True
        Me.chkcentredialog.BackColor = System.Drawing.Color.White
        Me.chkcentredialog.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkcentredialog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkcentredialog.Location = New System.Drawing.Point(8, 169)
        Me.chkcentredialog.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chkcentredialog.Name = "chkcentredialog"
        Me.chkcentredialog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkcentredialog.Size = New System.Drawing.Size(147, 19)
        Me.chkcentredialog.TabIndex = 65
        Me.chkcentredialog.Text = "Center dialog windows"
        Me.chkcentredialog.UseVisualStyleBackColor = False
        '
        '_chkwin_0
        '
        Me._chkwin_0.AutoSize = True
        Me._chkwin_0.BackColor = System.Drawing.Color.White
        Me._chkwin_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkwin_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkwin_0.Location = New System.Drawing.Point(8, 7)
        Me._chkwin_0.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkwin_0.Name = "_chkwin_0"
        Me._chkwin_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkwin_0.Size = New System.Drawing.Size(199, 19)
        Me._chkwin_0.TabIndex = 63
        Me._chkwin_0.Text = "Always open a new Data window"
        Me._chkwin_0.UseVisualStyleBackColor = False
        '
        '_chkwin_1
        '
        Me._chkwin_1.AutoSize = True
        Me._chkwin_1.BackColor = System.Drawing.Color.White
        Me._chkwin_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkwin_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkwin_1.Location = New System.Drawing.Point(8, 32)
        Me._chkwin_1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkwin_1.Name = "_chkwin_1"
        Me._chkwin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkwin_1.Size = New System.Drawing.Size(196, 19)
        Me._chkwin_1.TabIndex = 62
        Me._chkwin_1.Text = "Always open a new SQL window"
        Me._chkwin_1.UseVisualStyleBackColor = False
        '
        '_chkwin_2
        '
        Me._chkwin_2.AutoSize = True
        Me._chkwin_2.BackColor = System.Drawing.Color.White
        Me._chkwin_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkwin_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkwin_2.Location = New System.Drawing.Point(8, 57)
        Me._chkwin_2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me._chkwin_2.Name = "_chkwin_2"
        Me._chkwin_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkwin_2.Size = New System.Drawing.Size(247, 19)
        Me._chkwin_2.TabIndex = 61
        Me._chkwin_2.Text = "Always open a new Query Builder window"
        Me._chkwin_2.UseVisualStyleBackColor = False
        '
        'chksqlclear
        '
        Me.chksqlclear.AutoSize = True
        Me.chksqlclear.BackColor = System.Drawing.Color.White
        Me.chksqlclear.Cursor = System.Windows.Forms.Cursors.Default
        Me.chksqlclear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksqlclear.Location = New System.Drawing.Point(8, 110)
        Me.chksqlclear.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chksqlclear.Name = "chksqlclear"
        Me.chksqlclear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chksqlclear.Size = New System.Drawing.Size(272, 19)
        Me.chksqlclear.TabIndex = 60
        Me.chksqlclear.Text = "When new SQL window is opened, set to blank"
        Me.chksqlclear.UseVisualStyleBackColor = False
        '
        'chklink
        '
        Me.chklink.AutoSize = True
        Me.chklink.BackColor = System.Drawing.Color.White
        Me.chklink.Cursor = System.Windows.Forms.Cursors.Default
        Me.chklink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chklink.Location = New System.Drawing.Point(8, 139)
        Me.chklink.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chklink.Name = "chklink"
        Me.chklink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chklink.Size = New System.Drawing.Size(203, 19)
        Me.chklink.TabIndex = 59
        Me.chklink.Text = "Link SQL window to Data window"
        Me.chklink.UseVisualStyleBackColor = False
        '
        'lblunreg2
        '
        Me.lblunreg2.AutoSize = True
        Me.lblunreg2.BackColor = System.Drawing.Color.White
        Me.lblunreg2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblunreg2.ForeColor = System.Drawing.Color.Blue
        Me.lblunreg2.Location = New System.Drawing.Point(8, 80)
        Me.lblunreg2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblunreg2.Name = "lblunreg2"
        Me.lblunreg2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblunreg2.Size = New System.Drawing.Size(480, 15)
        Me.lblunreg2.TabIndex = 64
        Me.lblunreg2.Text = "Only the first option can be changed when you are running the Evaluation version " &
    "of AQT."
        '
        'pict34
        '
        Me.pict34.BackColor = System.Drawing.Color.White
        Me.pict34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict34.Controls.Add(Me.btndeleteconfig)
        Me.pict34.Controls.Add(Me.xgconfig)
        Me.pict34.Controls.Add(Me.comdown)
        Me.pict34.Controls.Add(Me.comup)
        Me.pict34.Controls.Add(Me.comconfig)
        Me.pict34.Controls.Add(Me.txtdbscurr)
        Me.pict34.Controls.Add(Me.Label9)
        Me.pict34.Cursor = System.Windows.Forms.Cursors.Default
        Me.pict34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pict34.Location = New System.Drawing.Point(4, 3)
        Me.pict34.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pict34.Name = "pict34"
        Me.pict34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pict34.Size = New System.Drawing.Size(523, 525)
        Me.pict34.TabIndex = 52
        Me.pict34.TabStop = True
        Me.pict34.Tag = "config"
        '
        'btndeleteconfig
        '
        Me.btndeleteconfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btndeleteconfig.BackColor = System.Drawing.SystemColors.Control
        Me.btndeleteconfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.btndeleteconfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btndeleteconfig.Location = New System.Drawing.Point(448, 484)
        Me.btndeleteconfig.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.btndeleteconfig.Name = "btndeleteconfig"
        Me.btndeleteconfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btndeleteconfig.Size = New System.Drawing.Size(53, 25)
        Me.btndeleteconfig.TabIndex = 61
        Me.btndeleteconfig.Text = "Delete"
        Me.btndeleteconfig.UseVisualStyleBackColor = True
        '
        'xgconfig
        '
        Me.xgconfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.xgconfig.DataRowTemplate = Me.drt
        Me.xgconfig.FixedHeaderRows.Add(Me.cmr)
        Me.xgconfig.Location = New System.Drawing.Point(11, 32)
        Me.xgconfig.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.xgconfig.Name = "xgconfig"
        Me.xgconfig.Size = New System.Drawing.Size(490, 440)
        Me.xgconfig.TabIndex = 60
        '
        'comdown
        '
        Me.comdown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comdown.BackColor = System.Drawing.SystemColors.Control
        Me.comdown.Cursor = System.Windows.Forms.Cursors.Default
        Me.comdown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comdown.Location = New System.Drawing.Point(381, 484)
        Me.comdown.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comdown.Name = "comdown"
        Me.comdown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comdown.Size = New System.Drawing.Size(53, 25)
        Me.comdown.TabIndex = 59
        Me.comdown.Text = "Down"
        Me.comdown.UseVisualStyleBackColor = True
        '
        'comup
        '
        Me.comup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comup.BackColor = System.Drawing.SystemColors.Control
        Me.comup.Cursor = System.Windows.Forms.Cursors.Default
        Me.comup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comup.Location = New System.Drawing.Point(320, 484)
        Me.comup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comup.Name = "comup"
        Me.comup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comup.Size = New System.Drawing.Size(53, 25)
        Me.comup.TabIndex = 58
        Me.comup.Text = "Up"
        Me.comup.UseVisualStyleBackColor = True
        '
        'comconfig
        '
        Me.comconfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comconfig.BackColor = System.Drawing.SystemColors.Control
        Me.comconfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.comconfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comconfig.Location = New System.Drawing.Point(11, 484)
        Me.comconfig.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.comconfig.Name = "comconfig"
        Me.comconfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comconfig.Size = New System.Drawing.Size(97, 25)
        Me.comconfig.TabIndex = 56
        Me.comconfig.Text = "Load Defaults"
        Me.comconfig.UseVisualStyleBackColor = True
        '
        'txtdbscurr
        '
        Me.txtdbscurr.AcceptsReturn = True
        Me.txtdbscurr.BackColor = System.Drawing.SystemColors.Control
        Me.txtdbscurr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtdbscurr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtdbscurr.Location = New System.Drawing.Point(343, 3)
        Me.txtdbscurr.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdbscurr.MaxLength = 0
        Me.txtdbscurr.Name = "txtdbscurr"
        Me.txtdbscurr.ReadOnly = True
        Me.txtdbscurr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdbscurr.Size = New System.Drawing.Size(158, 23)
        Me.txtdbscurr.TabIndex = 53
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(8, 7)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(327, 15)
        Me.Label9.TabIndex = 55
        Me.Label9.Text = "The database you are currently signed onto identifies itself as"
        '
        'pict40
        '
        Me.pict40.AutoSize = True
        Me.pict40.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pict40.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pict40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pict40.Controls.Add(Me.cmboradba)
    End Sub
#End Region
End Class
