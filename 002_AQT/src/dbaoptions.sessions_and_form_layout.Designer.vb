Partial Class dbaoptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart9()
        '
        'cmbstartsess64
        '
        Me.cmbstartsess64.TabIndex = 10
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.BackColor = System.Drawing.Color.Transparent
        Me.Label111.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label111.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label111.Location = New System.Drawing.Point(8, 55)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(129, 15)
        Me.Label111.TabIndex = 9
        Me.Label111.Text = "Startup Session (64-bit)"
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label110.ForeColor = System.Drawing.Color.Blue
        Me.Label110.Location = New System.Drawing.Point(8, 82)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(385, 15)
        Me.Label110.TabIndex = 8
        Me.Label110.Text = "When this option is selected, the other session options will not be active"
        '
        'cmbstartsess32
        '
        Me.cmbstartsess32.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbstartsess32.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbstartsess32.FormattingEnabled = True
        Me.cmbstartsess32.Location = New System.Drawing.Point(143, 21)
        Me.cmbstartsess32.Name = "cmbstartsess32"
        Me.cmbstartsess32.Size = New System.Drawing.Size(192, 23)
        Me.cmbstartsess32.TabIndex = 7
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        Me.Label107.BackColor = System.Drawing.Color.Transparent
        Me.Label107.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label107.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label107.Location = New System.Drawing.Point(8, 24)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(129, 15)
        Me.Label107.TabIndex = 6
        Me.Label107.Text = "Startup Session (32-bit)"
        '
        'gbysessA
        '
        Me.gbysessA.BackColor = System.Drawing.SystemColors.Control
        Me.gbysessA.Controls.Add(Me.Label42)
        Me.gbysessA.Controls.Add(Me.Label103)
        Me.gbysessA.Controls.Add(Me.Label24)
        Me.gbysessA.Controls.Add(Me.txtautosess)
        Me.gbysessA.Controls.Add(Me.Label23)
        Me.gbysessA.Controls.Add(Me.chkautosess)
        Me.gbysessA.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbysessA.ForeColor = System.Drawing.Color.Blue
        Me.gbysessA.Location = New System.Drawing.Point(19, 381)
        Me.gbysessA.Name = "gbysessA"
        Me.gbysessA.Size = New System.Drawing.Size(412, 149)
        Me.gbysessA.TabIndex = 10
        Me.gbysessA.TabStop = False
        Me.gbysessA.Text = "Automatically Save Session"
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Blue
        Me.Label42.Location = New System.Drawing.Point(14, 79)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(386, 31)
        Me.Label42.TabIndex = 8
        Me.Label42.Text = "This feature can be resource intensive as AQT will save the state of your session" &
    " continuously while you are running AQT"
        '
        'Label103
        '
        Me.Label103.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label103.ForeColor = System.Drawing.Color.Blue
        Me.Label103.Location = New System.Drawing.Point(14, 122)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(386, 22)
        Me.Label103.TabIndex = 6
        Me.Label103.Text = "This option will only come into effect when AQT next starts"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(180, 48)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(50, 15)
        Me.Label24.TabIndex = 7
        Me.Label24.Text = "seconds"
        '
        'txtautosess
        '
        Me.txtautosess.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtautosess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtautosess.Location = New System.Drawing.Point(118, 45)
        Me.txtautosess.Name = "txtautosess"
        Me.txtautosess.Size = New System.Drawing.Size(58, 23)
        Me.txtautosess.TabIndex = 6
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(12, 48)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(106, 15)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "Save session every "
        '
        'chkautosess
        '
        Me.chkautosess.AutoSize = True
        Me.chkautosess.BackColor = System.Drawing.Color.Transparent
        Me.chkautosess.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkautosess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkautosess.Location = New System.Drawing.Point(15, 23)
        Me.chkautosess.Name = "chkautosess"
        Me.chkautosess.Size = New System.Drawing.Size(159, 19)
        Me.chkautosess.TabIndex = 0
        Me.chkautosess.Text = "Enable Auto Session Save"
        Me.chkautosess.UseVisualStyleBackColor = False
        '
        'gbysessO
        '
        Me.gbysessO.BackColor = System.Drawing.SystemColors.Control
        Me.gbysessO.Controls.Add(Me.rbsessO2)
        Me.gbysessO.Controls.Add(Me.rbsessO1)
        Me.gbysessO.Controls.Add(Me.rbsessO0)
        Me.gbysessO.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbysessO.ForeColor = System.Drawing.Color.Blue
        Me.gbysessO.Location = New System.Drawing.Point(19, 168)
        Me.gbysessO.Name = "gbysessO"
        Me.gbysessO.Size = New System.Drawing.Size(413, 96)
        Me.gbysessO.TabIndex = 9
        Me.gbysessO.TabStop = False
        Me.gbysessO.Text = "Open last Session when AQT starts?"
        '
        'rbsessO2
        '
        Me.rbsessO2.AutoSize = True
        Me.rbsessO2.BackColor = System.Drawing.Color.Transparent
        Me.rbsessO2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsessO2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsessO2.Location = New System.Drawing.Point(11, 67)
        Me.rbsessO2.Name = "rbsessO2"
        Me.rbsessO2.Size = New System.Drawing.Size(223, 19)
        Me.rbsessO2.TabIndex = 2
        Me.rbsessO2.TabStop = True
        Me.rbsessO2.Text = "Always show the Open Session dialog"
        Me.rbsessO2.UseVisualStyleBackColor = False
        '
        'rbsessO1
        '
        Me.rbsessO1.AutoSize = True
        Me.rbsessO1.BackColor = System.Drawing.Color.Transparent
        Me.rbsessO1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsessO1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsessO1.Location = New System.Drawing.Point(11, 43)
        Me.rbsessO1.Name = "rbsessO1"
        Me.rbsessO1.Size = New System.Drawing.Size(172, 19)
        Me.rbsessO1.TabIndex = 1
        Me.rbsessO1.TabStop = True
        Me.rbsessO1.Text = "Prompt to open last Session"
        Me.rbsessO1.UseVisualStyleBackColor = False
        '
        'rbsessO0
        '
        Me.rbsessO0.AutoSize = True
        Me.rbsessO0.BackColor = System.Drawing.Color.Transparent
        Me.rbsessO0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsessO0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsessO0.Location = New System.Drawing.Point(11, 18)
        Me.rbsessO0.Name = "rbsessO0"
        Me.rbsessO0.Size = New System.Drawing.Size(192, 19)
        Me.rbsessO0.TabIndex = 0
        Me.rbsessO0.Text = "Automatically open last Session"
        Me.rbsessO0.UseVisualStyleBackColor = False
        '
        'gbysess
        '
        Me.gbysess.BackColor = System.Drawing.SystemColors.Control
        Me.gbysess.Controls.Add(Me.chksavesess)
        Me.gbysess.Controls.Add(Me.rbsess3)
        Me.gbysess.Controls.Add(Me.rbsess2)
        Me.gbysess.Controls.Add(Me.rbsess1)
        Me.gbysess.Controls.Add(Me.rbsess0)
        Me.gbysess.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbysess.ForeColor = System.Drawing.Color.Blue
        Me.gbysess.Location = New System.Drawing.Point(20, 16)
        Me.gbysess.Name = "gbysess"
        Me.gbysess.Size = New System.Drawing.Size(413, 147)
        Me.gbysess.TabIndex = 8
        Me.gbysess.TabStop = False
        Me.gbysess.Text = "Save Session on Close?"
        '
        'chksavesess
        '
        Me.chksavesess.AutoSize = True
        Me.chksavesess.BackColor = System.Drawing.Color.Transparent
        Me.chksavesess.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chksavesess.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chksavesess.Location = New System.Drawing.Point(11, 118)
        Me.chksavesess.Name = "chksavesess"
        Me.chksavesess.Size = New System.Drawing.Size(240, 19)
        Me.chksavesess.TabIndex = 4
        Me.chksavesess.Text = "Save Session when Windows shuts down"
        Me.chksavesess.UseVisualStyleBackColor = False
        '
        'rbsess3
        '
        Me.rbsess3.AutoSize = True
        Me.rbsess3.BackColor = System.Drawing.Color.Transparent
        Me.rbsess3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsess3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsess3.Location = New System.Drawing.Point(11, 67)
        Me.rbsess3.Name = "rbsess3"
        Me.rbsess3.Size = New System.Drawing.Size(199, 19)
        Me.rbsess3.TabIndex = 3
        Me.rbsess3.TabStop = True
        Me.rbsess3.Text = "Show the full Save Session dialog"
        Me.rbsess3.UseVisualStyleBackColor = False
        '
        'rbsess2
        '
        Me.rbsess2.AutoSize = True
        Me.rbsess2.BackColor = System.Drawing.Color.Transparent
        Me.rbsess2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsess2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsess2.Location = New System.Drawing.Point(11, 91)
        Me.rbsess2.Name = "rbsess2"
        Me.rbsess2.Size = New System.Drawing.Size(153, 19)
        Me.rbsess2.TabIndex = 2
        Me.rbsess2.TabStop = True
        Me.rbsess2.Text = "Save without prompting"
        Me.rbsess2.UseVisualStyleBackColor = False
        '
        'rbsess1
        '
        Me.rbsess1.AutoSize = True
        Me.rbsess1.BackColor = System.Drawing.Color.Transparent
        Me.rbsess1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsess1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsess1.Location = New System.Drawing.Point(11, 44)
        Me.rbsess1.Name = "rbsess1"
        Me.rbsess1.Size = New System.Drawing.Size(106, 19)
        Me.rbsess1.TabIndex = 1
        Me.rbsess1.TabStop = True
        Me.rbsess1.Text = "Prompt to Save"
        Me.rbsess1.UseVisualStyleBackColor = False
        '
        'rbsess0
        '
        Me.rbsess0.AutoSize = True
        Me.rbsess0.BackColor = System.Drawing.Color.Transparent
        Me.rbsess0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbsess0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbsess0.Location = New System.Drawing.Point(11, 21)
        Me.rbsess0.Name = "rbsess0"
        Me.rbsess0.Size = New System.Drawing.Size(41, 19)
        Me.rbsess0.TabIndex = 0
        Me.rbsess0.TabStop = True
        Me.rbsess0.Text = "No"
        Me.rbsess0.UseVisualStyleBackColor = False
        '
        'pnlbot
        '
        Me.pnlbot.BackColor = System.Drawing.SystemColors.Control
        Me.pnlbot.Controls.Add(Me.comsave)
        Me.pnlbot.Controls.Add(Me.comcancel)
        Me.pnlbot.Controls.Add(Me.Comdef)
        Me.pnlbot.Controls.Add(Me.comhelp)
        Me.pnlbot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbot.Location = New System.Drawing.Point(0, 715)
        Me.pnlbot.Name = "pnlbot"
        Me.pnlbot.Size = New System.Drawing.Size(754, 33)
        Me.pnlbot.TabIndex = 117
        Me.pnlbot.Tag = "bot"
        '
        'dbaoptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(754, 748)
        Me.Controls.Add(Me.pnlbot)
        Me.Controls.Add(Me.tvopt)
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.lblcaption)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(10, 45)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaoptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.pict36.ResumeLayout(False)
        Me.pict36.PerformLayout()
        Me.fpcols.ResumeLayout(False)
        Me.fprows.ResumeLayout(False)
        Me.pict42.ResumeLayout(False)
        Me.pict42.PerformLayout()
        Me.FramePlus15.ResumeLayout(False)
        Me.FramePlus15.PerformLayout()
        Me.pict48.ResumeLayout(False)
        Me.pict48.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.FramePlus8.ResumeLayout(False)
        Me.FramePlus8.PerformLayout()
        Me.pict39.ResumeLayout(False)
        Me.pict39.PerformLayout()
        Me.FramePlus20.ResumeLayout(False)
        Me.FramePlus20.PerformLayout()
        Me.FramePlus19.ResumeLayout(False)
        Me.FramePlus19.PerformLayout()
        Me.FramePlus18.ResumeLayout(False)
        Me.FramePlus18.PerformLayout()
        Me.FramePlus17.ResumeLayout(False)
        Me.FramePlus17.PerformLayout()
        Me.FramePlus16.ResumeLayout(False)
        Me.pict46.ResumeLayout(False)
        Me.gbhexp.ResumeLayout(False)
        Me.gbhexp.PerformLayout()
        Me.pnlexphist.ResumeLayout(False)
        Me.pnlexphist.PerformLayout()
        Me.FramePlus12.ResumeLayout(False)
        Me.FramePlus12.PerformLayout()
        Me.FramePlus10.ResumeLayout(False)
        Me.FramePlus10.PerformLayout()
        Me.FramePlus11.ResumeLayout(False)
        Me.FramePlus11.PerformLayout()
        Me.pict32.ResumeLayout(False)
        Me.pict32.PerformLayout()
        Me.pict45.ResumeLayout(False)
        Me.pict45.PerformLayout()
        Me.FramePlus13.ResumeLayout(False)
        Me.FramePlus13.PerformLayout()
        Me.pict38.ResumeLayout(False)
        Me.pict38.PerformLayout()
        Me.fplobs.ResumeLayout(False)
        Me.fplobs.PerformLayout()
        Me.pict37.ResumeLayout(False)
        Me.pict37.PerformLayout()
        Me.pict34.ResumeLayout(False)
        Me.pict34.PerformLayout()
        CType(Me.xgconfig, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pict40.ResumeLayout(False)
        Me.pict40.PerformLayout()
        Me.gbcache.ResumeLayout(False)
        Me.gbcache.PerformLayout()
        Me.FramePlus4.ResumeLayout(False)
        Me.FramePlus4.PerformLayout()
        Me.gbstyle.ResumeLayout(False)
        Me.gbstyle.PerformLayout()
        Me.FramePlus7.ResumeLayout(False)
        Me.FramePlus7.PerformLayout()
        Me.pict30.ResumeLayout(False)
        Me.pict30.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.FramePlus14.ResumeLayout(False)
        Me.FramePlus14.PerformLayout()
        Me.FramePlus27.ResumeLayout(False)
        Me.FramePlus27.PerformLayout()
        Me.pict44.ResumeLayout(False)
        Me.pict44.PerformLayout()
        Me.FramePlus24.ResumeLayout(False)
        Me.FramePlus24.PerformLayout()
        Me.FramePlus23.ResumeLayout(False)
        Me.FramePlus23.PerformLayout()
        Me.pict43.ResumeLayout(False)
        Me.pict43.PerformLayout()
        Me.fpdriver.ResumeLayout(False)
        Me.fpfixed.ResumeLayout(False)
        Me.fpfixed.PerformLayout()
        Me.pict31.ResumeLayout(False)
        Me.pict31.PerformLayout()
        Me.pict35.ResumeLayout(False)
        Me.FramePlus26.ResumeLayout(False)
        Me.FramePlus26.PerformLayout()
        Me.fpsafe.ResumeLayout(False)
        Me.fpsafe.PerformLayout()
        Me.FramePlus3.ResumeLayout(False)
        Me.FramePlus3.PerformLayout()
        Me.FramePlus2.ResumeLayout(False)
        Me.FramePlus2.PerformLayout()
        Me.FramePlus1.ResumeLayout(False)
        Me.pict33.ResumeLayout(False)
        Me.pict33.PerformLayout()
        Me.pict41.ResumeLayout(False)
        Me.pict41.PerformLayout()
        Me.pict47.ResumeLayout(False)
        Me.FramePlus9.ResumeLayout(False)
        Me.FramePlus9.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.tc.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage12.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.TabPage14.ResumeLayout(False)
        Me.TabPage15.ResumeLayout(False)
        Me.TabPage16.ResumeLayout(False)
        Me.TabPage16.PerformLayout()
        Me.TabPage17.ResumeLayout(False)
        Me.TabPage17.PerformLayout()
        Me.TabPage18.ResumeLayout(False)
        Me.TabPage19.ResumeLayout(False)
        Me.TabPage20.ResumeLayout(False)
        Me.TabPage21.ResumeLayout(False)
        Me.pict1393.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.gp3.ResumeLayout(False)
        Me.gp3.PerformLayout()
        Me.gpdbug.ResumeLayout(False)
        Me.gpdbug.PerformLayout()
        Me.fptrace.ResumeLayout(False)
        Me.fptrace.PerformLayout()
        Me.TabPage22.ResumeLayout(False)
        Me.pict1429.ResumeLayout(False)
        Me.pict1429.PerformLayout()
        Me.pnlprofb.ResumeLayout(False)
        CType(Me.xgprof, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drtp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmrP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage23.ResumeLayout(False)
        Me.picc1429.ResumeLayout(False)
        Me.picc1429.PerformLayout()
        Me.pnlprofoptb.ResumeLayout(False)
        CType(Me.xgprofopt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drtO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmrO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage24.ResumeLayout(False)
        Me.pict1426.ResumeLayout(False)
        Me.pict1426.PerformLayout()
        Me.TabPage25.ResumeLayout(False)
        Me.pict1394.ResumeLayout(False)
        Me.pict1394.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage26.ResumeLayout(False)
        Me.pict1392.ResumeLayout(False)
        Me.TabPage27.ResumeLayout(False)
        Me.pict1427.ResumeLayout(False)
        Me.pict1427.PerformLayout()
        Me.TabPage28.ResumeLayout(False)
        Me.pict1428.ResumeLayout(False)
        Me.pict1428.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage29.ResumeLayout(False)
        Me.pict1517.ResumeLayout(False)
        Me.pict1517.PerformLayout()
        Me.TabPage30.ResumeLayout(False)
        Me.pict1611.ResumeLayout(False)
        Me.pict1611.PerformLayout()
        Me.TabPage31.ResumeLayout(False)
        Me.pict1807.ResumeLayout(False)
        Me.pict1807.PerformLayout()
        Me.TabPage32.ResumeLayout(False)
        Me.pict2398.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.gbysessA.ResumeLayout(False)
        Me.gbysessA.PerformLayout()
        Me.gbysessO.ResumeLayout(False)
        Me.gbysessO.PerformLayout()
        Me.gbysess.ResumeLayout(False)
        Me.gbysess.PerformLayout()
        Me.pnlbot.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
