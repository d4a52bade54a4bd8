<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbasessions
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
        Me.sc = New System.Windows.Forms.SplitContainer()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblopensess = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnren = New System.Windows.Forms.Button()
        Me.lst = New System.Windows.Forms.ListBox()
        Me.btndel = New System.Windows.Forms.Button()
        Me.gbshow = New System.Windows.Forms.GroupBox()
        Me.rb3 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnvqb = New System.Windows.Forms.Button()
        Me.btnvsql = New System.Windows.Forms.Button()
        Me.btnvdata = New System.Windows.Forms.Button()
        Me.btnviewdbs = New System.Windows.Forms.Button()
        Me.txtsessid = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnupd = New System.Windows.Forms.Button()
        Me.txtdesc = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtqb = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtdisp = New System.Windows.Forms.TextBox()
        Me.txtsql = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtdb = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtstime = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnno = New System.Windows.Forms.Button()
        Me.btnhelp = New System.Windows.Forms.Button()
        Me.btnmore = New System.Windows.Forms.Button()
        Me.btncan = New System.Windows.Forms.Button()
        Me.btnok = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.sc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc.Panel1.SuspendLayout()
        Me.sc.Panel2.SuspendLayout()
        Me.sc.SuspendLayout()
        Me.gbshow.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'sc
        '
        Me.sc.BackColor = System.Drawing.SystemColors.Control
        Me.sc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc.Location = New System.Drawing.Point(8, 50)
        Me.sc.Name = "sc"
        Me.sc.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc.Panel1
        '
        Me.sc.Panel1.Controls.Add(Me.Label11)
        Me.sc.Panel1.Controls.Add(Me.lblopensess)
        Me.sc.Panel1.Controls.Add(Me.Label9)
        Me.sc.Panel1.Controls.Add(Me.Label2)
        Me.sc.Panel1.Controls.Add(Me.btnren)
        Me.sc.Panel1.Controls.Add(Me.lst)
        Me.sc.Panel1.Controls.Add(Me.btndel)
        Me.sc.Panel1.Controls.Add(Me.gbshow)
        '
        'sc.Panel2
        '
        Me.sc.Panel2.Controls.Add(Me.Panel2)
        Me.sc.Panel2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sc.Size = New System.Drawing.Size(548, 440)
        Me.sc.SplitterDistance = 215
        Me.sc.SplitterWidth = 5
        Me.sc.TabIndex = 0
        Me.sc.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.Location = New System.Drawing.Point(10, 169)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(385, 15)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "To save a session permanently, select it then rename it to another name."
        '
        'lblopensess
        '
        Me.lblopensess.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblopensess.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblopensess.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblopensess.ForeColor = System.Drawing.Color.Blue
        Me.lblopensess.Location = New System.Drawing.Point(0, 191)
        Me.lblopensess.Name = "lblopensess"
        Me.lblopensess.Size = New System.Drawing.Size(546, 22)
        Me.lblopensess.TabIndex = 5
        Me.lblopensess.Text = "(*) Session is either a currently active AQT session, or a session which has term" & _
    "inated unexpectedly."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(11, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 15)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Label9"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(10, 147)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(527, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Sessions starting with $ are auto-saved sessions. They will be deleted once they " & _
    "have been restored."
        '
        'btnren
        '
        Me.btnren.AutoSize = True
        Me.btnren.Location = New System.Drawing.Point(461, 115)
        Me.btnren.Name = "btnren"
        Me.btnren.Size = New System.Drawing.Size(73, 25)
        Me.btnren.TabIndex = 2
        Me.btnren.Text = "Rename"
        Me.btnren.UseVisualStyleBackColor = True
        '
        'lst
        '
        Me.lst.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst.FormattingEnabled = True
        Me.lst.ItemHeight = 14
        Me.lst.Location = New System.Drawing.Point(12, 35)
        Me.lst.Name = "lst"
        Me.lst.ScrollAlwaysVisible = True
        Me.lst.Size = New System.Drawing.Size(303, 102)
        Me.lst.TabIndex = 1
        '
        'btndel
        '
        Me.btndel.AutoSize = True
        Me.btndel.Location = New System.Drawing.Point(332, 115)
        Me.btndel.Name = "btndel"
        Me.btndel.Size = New System.Drawing.Size(73, 25)
        Me.btndel.TabIndex = 1
        Me.btndel.Text = "Delete"
        Me.btndel.UseVisualStyleBackColor = True
        '
        'gbshow
        '
        Me.gbshow.Controls.Add(Me.rb3)
        Me.gbshow.Controls.Add(Me.rb2)
        Me.gbshow.Controls.Add(Me.rb1)
        Me.gbshow.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbshow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.gbshow.Location = New System.Drawing.Point(332, 12)
        Me.gbshow.Name = "gbshow"
        Me.gbshow.Size = New System.Drawing.Size(202, 98)
        Me.gbshow.TabIndex = 0
        Me.gbshow.TabStop = False
        Me.gbshow.Text = "Show...."
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rb3.Location = New System.Drawing.Point(21, 47)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(173, 19)
        Me.rb3.TabIndex = 1
        Me.rb3.TabStop = True
        Me.rb3.Text = "Permanently Saved Sessions"
        Me.rb3.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rb2.Location = New System.Drawing.Point(21, 72)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(86, 19)
        Me.rb2.TabIndex = 2
        Me.rb2.TabStop = True
        Me.rb2.Text = "All Sessions"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rb1.Location = New System.Drawing.Point(21, 22)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(134, 19)
        Me.rb1.TabIndex = 0
        Me.rb1.TabStop = True
        Me.rb1.Text = "Auto-Saved Sessions"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnvqb)
        Me.Panel2.Controls.Add(Me.btnvsql)
        Me.Panel2.Controls.Add(Me.btnvdata)
        Me.Panel2.Controls.Add(Me.btnviewdbs)
        Me.Panel2.Controls.Add(Me.txtsessid)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.btnupd)
        Me.Panel2.Controls.Add(Me.txtdesc)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.txtqb)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.txtdisp)
        Me.Panel2.Controls.Add(Me.txtsql)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.txtdb)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.txtstime)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(546, 218)
        Me.Panel2.TabIndex = 10
        '
        'btnvqb
        '
        Me.btnvqb.Location = New System.Drawing.Point(477, 187)
        Me.btnvqb.Name = "btnvqb"
        Me.btnvqb.Size = New System.Drawing.Size(55, 24)
        Me.btnvqb.TabIndex = 18
        Me.btnvqb.Text = "..."
        Me.btnvqb.UseVisualStyleBackColor = True
        '
        'btnvsql
        '
        Me.btnvsql.Location = New System.Drawing.Point(478, 128)
        Me.btnvsql.Name = "btnvsql"
        Me.btnvsql.Size = New System.Drawing.Size(55, 24)
        Me.btnvsql.TabIndex = 17
        Me.btnvsql.Text = "..."
        Me.btnvsql.UseVisualStyleBackColor = True
        '
        'btnvdata
        '
        Me.btnvdata.Location = New System.Drawing.Point(477, 157)
        Me.btnvdata.Name = "btnvdata"
        Me.btnvdata.Size = New System.Drawing.Size(55, 24)
        Me.btnvdata.TabIndex = 16
        Me.btnvdata.Text = "..."
        Me.btnvdata.UseVisualStyleBackColor = True
        '
        'btnviewdbs
        '
        Me.btnviewdbs.Location = New System.Drawing.Point(478, 99)
        Me.btnviewdbs.Name = "btnviewdbs"
        Me.btnviewdbs.Size = New System.Drawing.Size(55, 24)
        Me.btnviewdbs.TabIndex = 15
        Me.btnviewdbs.Text = "..."
        Me.btnviewdbs.UseVisualStyleBackColor = True
        '
        'txtsessid
        '
        Me.txtsessid.Location = New System.Drawing.Point(148, 11)
        Me.txtsessid.Name = "txtsessid"
        Me.txtsessid.ReadOnly = True
        Me.txtsessid.Size = New System.Drawing.Size(223, 23)
        Me.txtsessid.TabIndex = 14
        Me.txtsessid.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 15)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Session Name"
        '
        'btnupd
        '
        Me.btnupd.Enabled = False
        Me.btnupd.Location = New System.Drawing.Point(478, 70)
        Me.btnupd.Name = "btnupd"
        Me.btnupd.Size = New System.Drawing.Size(55, 24)
        Me.btnupd.TabIndex = 12
        Me.btnupd.Text = "Upd"
        Me.btnupd.UseVisualStyleBackColor = True
        '
        'txtdesc
        '
        Me.txtdesc.Enabled = False
        Me.txtdesc.Location = New System.Drawing.Point(148, 70)
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.Size = New System.Drawing.Size(314, 23)
        Me.txtdesc.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(15, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 15)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Description"
        '
        'txtqb
        '
        Me.txtqb.Location = New System.Drawing.Point(148, 186)
        Me.txtqb.Name = "txtqb"
        Me.txtqb.ReadOnly = True
        Me.txtqb.Size = New System.Drawing.Size(314, 23)
        Me.txtqb.TabIndex = 9
        Me.txtqb.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 15)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Data windows"
        '
        'txtdisp
        '
        Me.txtdisp.Location = New System.Drawing.Point(148, 157)
        Me.txtdisp.Name = "txtdisp"
        Me.txtdisp.ReadOnly = True
        Me.txtdisp.Size = New System.Drawing.Size(314, 23)
        Me.txtdisp.TabIndex = 7
        Me.txtdisp.TabStop = False
        '
        'txtsql
        '
        Me.txtsql.Location = New System.Drawing.Point(148, 128)
        Me.txtsql.Name = "txtsql"
        Me.txtsql.ReadOnly = True
        Me.txtsql.Size = New System.Drawing.Size(314, 23)
        Me.txtsql.TabIndex = 6
        Me.txtsql.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 190)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 15)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Query Builder windows"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 131)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "SQL windows"
        '
        'txtdb
        '
        Me.txtdb.Location = New System.Drawing.Point(148, 99)
        Me.txtdb.Name = "txtdb"
        Me.txtdb.ReadOnly = True
        Me.txtdb.Size = New System.Drawing.Size(314, 23)
        Me.txtdb.TabIndex = 3
        Me.txtdb.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Databases"
        '
        'txtstime
        '
        Me.txtstime.Location = New System.Drawing.Point(148, 41)
        Me.txtstime.Name = "txtstime"
        Me.txtstime.ReadOnly = True
        Me.txtstime.Size = New System.Drawing.Size(223, 23)
        Me.txtstime.TabIndex = 1
        Me.txtstime.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(15, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Session Time"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel1.Controls.Add(Me.btnno)
        Me.Panel1.Controls.Add(Me.btnhelp)
        Me.Panel1.Controls.Add(Me.btnmore)
        Me.Panel1.Controls.Add(Me.btncan)
        Me.Panel1.Controls.Add(Me.btnok)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 495)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(564, 48)
        Me.Panel1.TabIndex = 1
        '
        'btnno
        '
        Me.btnno.AutoSize = True
        Me.btnno.Location = New System.Drawing.Point(429, 10)
        Me.btnno.Name = "btnno"
        Me.btnno.Size = New System.Drawing.Size(126, 29)
        Me.btnno.TabIndex = 5
        Me.btnno.Text = "&Start without session"
        Me.btnno.UseVisualStyleBackColor = True
        Me.btnno.Visible = False
        '
        'btnhelp
        '
        Me.btnhelp.AutoSize = True
        Me.btnhelp.Location = New System.Drawing.Point(17, 10)
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Size = New System.Drawing.Size(70, 29)
        Me.btnhelp.TabIndex = 4
        Me.btnhelp.Text = "&Help"
        Me.btnhelp.UseVisualStyleBackColor = True
        '
        'btnmore
        '
        Me.btnmore.AutoSize = True
        Me.btnmore.Location = New System.Drawing.Point(278, 10)
        Me.btnmore.Name = "btnmore"
        Me.btnmore.Size = New System.Drawing.Size(70, 29)
        Me.btnmore.TabIndex = 3
        Me.btnmore.Text = "&More..."
        Me.btnmore.UseVisualStyleBackColor = True
        '
        'btncan
        '
        Me.btncan.AutoSize = True
        Me.btncan.Location = New System.Drawing.Point(354, 10)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(70, 29)
        Me.btncan.TabIndex = 3
        Me.btncan.Text = "&Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        '
        'btnok
        '
        Me.btnok.AutoSize = True
        Me.btnok.Enabled = False
        Me.btnok.Location = New System.Drawing.Point(122, 10)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(70, 29)
        Me.btnok.TabIndex = 0
        Me.btnok.Text = "&OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(65, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(441, 46)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "You have a Saved Session. Click OK to restore this, or Cancel to open AQT normall" & _
    "y."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.excl
        Me.PictureBox1.Location = New System.Drawing.Point(14, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(47, 46)
        Me.PictureBox1.TabIndex = 18
        Me.PictureBox1.TabStop = False
        '
        'dbasessions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(564, 543)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.sc)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbasessions"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Restore AQT Session"
        Me.sc.Panel1.ResumeLayout(False)
        Me.sc.Panel1.PerformLayout()
        Me.sc.Panel2.ResumeLayout(False)
        CType(Me.sc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc.ResumeLayout(False)
        Me.gbshow.ResumeLayout(False)
        Me.gbshow.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sc As System.Windows.Forms.SplitContainer
    Friend WithEvents gbshow As System.Windows.Forms.GroupBox
    Friend WithEvents rb3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lst As System.Windows.Forms.ListBox
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents btnren As System.Windows.Forms.Button
    Friend WithEvents btndel As System.Windows.Forms.Button
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtdb As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtstime As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtqb As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtdisp As System.Windows.Forms.TextBox
    Friend WithEvents txtsql As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnupd As System.Windows.Forms.Button
    Friend WithEvents txtdesc As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnmore As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtsessid As System.Windows.Forms.TextBox
    Friend WithEvents btnhelp As System.Windows.Forms.Button
    Friend WithEvents btnviewdbs As System.Windows.Forms.Button
    Friend WithEvents btnvqb As System.Windows.Forms.Button
    Friend WithEvents btnvsql As System.Windows.Forms.Button
    Friend WithEvents btnvdata As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblopensess As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnno As System.Windows.Forms.Button
End Class
