<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbabatchadd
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
        Dim Config1 As Syncfusion.Windows.Forms.Edit.Implementation.Config.Config = New Syncfusion.Windows.Forms.Edit.Implementation.Config.Config()
        Me.ec = New Syncfusion.Windows.Forms.Edit.EditControl()
        Me.cmed = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PanelB = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnsaverun = New System.Windows.Forms.Button()
        Me.btnnext = New System.Windows.Forms.Button()
        Me.btnprev = New System.Windows.Forms.Button()
        Me.btncan = New System.Windows.Forms.Button()
        Me.btnsave = New System.Windows.Forms.Button()
        Me.chkshow = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.statmsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtdesc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.rbquery1 = New System.Windows.Forms.RadioButton()
        Me.rbquery0 = New System.Windows.Forms.RadioButton()
        Me.pnlsql = New System.Windows.Forms.Panel()
        Me.tsed = New System.Windows.Forms.ToolStrip()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblsched = New System.Windows.Forms.Label()
        Me.pnlday = New System.Windows.Forms.Panel()
        Me.cmbday = New System.Windows.Forms.ComboBox()
        Me.lblday = New System.Windows.Forms.Label()
        Me.pnlhour = New System.Windows.Forms.Panel()
        Me.lblhh = New System.Windows.Forms.Label()
        Me.txthour = New System.Windows.Forms.TextBox()
        Me.lblhour = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbfreq = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlline = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmbdir = New System.Windows.Forms.ListBox()
        Me.pnlcsv = New System.Windows.Forms.Panel()
        Me.txtsdelim = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmbdelim = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btndirs = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtmaxrows = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnexpadv = New System.Windows.Forms.Button()
        Me.cmbfilemode = New System.Windows.Forms.ComboBox()
        Me.cmbfile = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnselfile = New System.Windows.Forms.Button()
        Me.pnlxl = New System.Windows.Forms.Panel()
        Me.txtsheet = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblmode = New System.Windows.Forms.Label()
        Me.cmbftype = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tshelp = New System.Windows.Forms.ToolStripButton()
        CType(Me.ec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelB.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlsql.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlday.SuspendLayout()
        Me.pnlhour.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlcsv.SuspendLayout()
        Me.pnlxl.SuspendLayout()
        Me.pnltop.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.SuspendLayout()
        '
        'ec
        '
        Me.ec.AllowDrop = True
        Me.ec.AllowZoom = False
        Me.ec.BackColor = System.Drawing.Color.Transparent
        Me.ec.ChangedLinesMarkingLineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(98, Byte), Integer))
        Me.ec.CodeSnipptSize = New System.Drawing.Size(100, 100)
        Me.ec.Configurator = Config1
        Me.ec.ContextChoiceBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ec.ContextChoiceBorderColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(166, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ec.ContextChoiceForeColor = System.Drawing.SystemColors.InfoText
        Me.ec.ContextMenuStrip = Me.cmed
        Me.ec.ContextPromptBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.ec.ContextTooltipBackgroundBrush = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(236, Byte), Integer)))
        Me.ec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ec.IndicatorMarginBackColor = System.Drawing.Color.Empty
        Me.ec.LineNumbersColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ec.LineNumbersFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ec.Location = New System.Drawing.Point(0, 25)
        Me.ec.Name = "ec"
        Me.ec.RenderRightToLeft = False
        Me.ec.ScrollPosition = New System.Drawing.Point(0, 0)
        Me.ec.SelectionMarginForegroundColor = System.Drawing.Color.Empty
        Me.ec.SelectionTextColor = System.Drawing.Color.FromArgb(CType(CType(173, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ec.Size = New System.Drawing.Size(479, 291)
        Me.ec.StatusBarSettings.CoordsPanel.Width = 140
        Me.ec.StatusBarSettings.EncodingPanel.Width = 89
        Me.ec.StatusBarSettings.FileNamePanel.Width = 100
        Me.ec.StatusBarSettings.InsertPanel.Width = 33
        Me.ec.StatusBarSettings.Offcie2007ColorScheme = Syncfusion.Windows.Forms.Office2007Theme.Blue
        Me.ec.StatusBarSettings.Offcie2010ColorScheme = Syncfusion.Windows.Forms.Office2010Theme.Blue
        Me.ec.StatusBarSettings.StatusPanel.Width = 70
        Me.ec.StatusBarSettings.TextPanel.AutoSize = True
        Me.ec.StatusBarSettings.TextPanel.Width = 6
        Me.ec.StatusBarSettings.VisualStyle = Syncfusion.Windows.Forms.Tools.Controls.StatusBar.VisualStyle.Default
        Me.ec.TabIndex = 34
        Me.ec.Text = ""
        Me.ec.UseXPStyleBorder = True
        Me.ec.VisualColumn = 1
        Me.ec.VScrollMode = Syncfusion.Windows.Forms.Edit.ScrollMode.Immediate
        Me.ec.WordWrap = True
        Me.ec.ZoomFactor = 1.0!
        '
        'cmed
        '
        Me.cmed.Name = "cmed"
        Me.cmed.Size = New System.Drawing.Size(61, 4)
        '
        'PanelB
        '
        Me.PanelB.Controls.Add(Me.Button1)
        Me.PanelB.Controls.Add(Me.btnsaverun)
        Me.PanelB.Controls.Add(Me.btnnext)
        Me.PanelB.Controls.Add(Me.btnprev)
        Me.PanelB.Controls.Add(Me.btncan)
        Me.PanelB.Controls.Add(Me.btnsave)
        Me.PanelB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelB.Location = New System.Drawing.Point(0, 600)
        Me.PanelB.Name = "PanelB"
        Me.PanelB.Size = New System.Drawing.Size(763, 36)
        Me.PanelB.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(404, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 25)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Show Script"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnsaverun
        '
        Me.btnsaverun.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsaverun.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsaverun.Location = New System.Drawing.Point(574, 3)
        Me.btnsaverun.Name = "btnsaverun"
        Me.btnsaverun.Size = New System.Drawing.Size(109, 25)
        Me.btnsaverun.TabIndex = 4
        Me.btnsaverun.Text = "Save and Run"
        Me.btnsaverun.UseVisualStyleBackColor = True
        '
        'btnnext
        '
        Me.btnnext.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnnext.Location = New System.Drawing.Point(114, 3)
        Me.btnnext.Name = "btnnext"
        Me.btnnext.Size = New System.Drawing.Size(65, 25)
        Me.btnnext.TabIndex = 3
        Me.btnnext.Text = "Next"
        Me.btnnext.UseVisualStyleBackColor = True
        '
        'btnprev
        '
        Me.btnprev.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnprev.Location = New System.Drawing.Point(11, 3)
        Me.btnprev.Name = "btnprev"
        Me.btnprev.Size = New System.Drawing.Size(88, 25)
        Me.btnprev.TabIndex = 2
        Me.btnprev.Text = "Previous"
        Me.btnprev.UseVisualStyleBackColor = True
        '
        'btncan
        '
        Me.btncan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btncan.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btncan.Location = New System.Drawing.Point(689, 3)
        Me.btncan.Name = "btncan"
        Me.btncan.Size = New System.Drawing.Size(67, 25)
        Me.btncan.TabIndex = 1
        Me.btncan.Text = "Cancel"
        Me.btncan.UseVisualStyleBackColor = True
        '
        'btnsave
        '
        Me.btnsave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsave.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsave.Location = New System.Drawing.Point(501, 3)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(67, 25)
        Me.btnsave.TabIndex = 0
        Me.btnsave.Text = "Save"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'chkshow
        '
        Me.chkshow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkshow.AutoSize = True
        Me.chkshow.Checked = True
        Me.chkshow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkshow.Location = New System.Drawing.Point(8, 363)
        Me.chkshow.Name = "chkshow"
        Me.chkshow.Size = New System.Drawing.Size(166, 19)
        Me.chkshow.TabIndex = 5
        Me.chkshow.Text = "Show Manage Jobs on Exit"
        Me.chkshow.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statmsg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 636)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(763, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'statmsg
        '
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Size = New System.Drawing.Size(748, 17)
        Me.statmsg.Spring = True
        Me.statmsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(763, 40)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Create Batch Job"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtdesc)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtname)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(7, 198)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(518, 252)
        Me.Panel1.TabIndex = 8
        Me.Panel1.Tag = "1"
        '
        'txtdesc
        '
        Me.txtdesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtdesc.Location = New System.Drawing.Point(131, 103)
        Me.txtdesc.Multiline = True
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.Size = New System.Drawing.Size(345, 64)
        Me.txtdesc.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(29, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Description"
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(131, 60)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(345, 23)
        Me.txtname.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(30, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Job Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(25, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(158, 21)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Name your Batch Job"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.pnlsql)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(47, 60)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(556, 435)
        Me.Panel2.TabIndex = 9
        Me.Panel2.Tag = "2"
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.rbquery1)
        Me.Panel5.Controls.Add(Me.rbquery0)
        Me.Panel5.Location = New System.Drawing.Point(29, 378)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(483, 45)
        Me.Panel5.TabIndex = 37
        '
        'rbquery1
        '
        Me.rbquery1.AutoSize = True
        Me.rbquery1.Location = New System.Drawing.Point(0, 23)
        Me.rbquery1.Name = "rbquery1"
        Me.rbquery1.Size = New System.Drawing.Size(170, 19)
        Me.rbquery1.TabIndex = 1
        Me.rbquery1.TabStop = True
        Me.rbquery1.Text = "Link script to existing query"
        Me.rbquery1.UseVisualStyleBackColor = True
        '
        'rbquery0
        '
        Me.rbquery0.AutoSize = True
        Me.rbquery0.Location = New System.Drawing.Point(1, 0)
        Me.rbquery0.Name = "rbquery0"
        Me.rbquery0.Size = New System.Drawing.Size(97, 19)
        Me.rbquery0.TabIndex = 0
        Me.rbquery0.TabStop = True
        Me.rbquery0.Text = "RadioButton1"
        Me.rbquery0.UseVisualStyleBackColor = True
        '
        'pnlsql
        '
        Me.pnlsql.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlsql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlsql.Controls.Add(Me.ec)
        Me.pnlsql.Controls.Add(Me.tsed)
        Me.pnlsql.Location = New System.Drawing.Point(29, 51)
        Me.pnlsql.Name = "pnlsql"
        Me.pnlsql.Size = New System.Drawing.Size(481, 318)
        Me.pnlsql.TabIndex = 36
        '
        'tsed
        '
        Me.tsed.Location = New System.Drawing.Point(0, 0)
        Me.tsed.Name = "tsed"
        Me.tsed.Size = New System.Drawing.Size(479, 25)
        Me.tsed.TabIndex = 35
        Me.tsed.Text = "ToolStrip1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(25, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(134, 21)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Edit your SQL text"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblsched)
        Me.Panel4.Controls.Add(Me.chkshow)
        Me.Panel4.Controls.Add(Me.pnlday)
        Me.Panel4.Controls.Add(Me.pnlhour)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Controls.Add(Me.cmbfreq)
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Location = New System.Drawing.Point(75, 138)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(544, 394)
        Me.Panel4.TabIndex = 10
        Me.Panel4.Tag = "4"
        '
        'lblsched
        '
        Me.lblsched.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblsched.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblsched.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblsched.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsched.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblsched.Location = New System.Drawing.Point(44, 253)
        Me.lblsched.Name = "lblsched"
        Me.lblsched.Size = New System.Drawing.Size(440, 48)
        Me.lblsched.TabIndex = 16
        Me.lblsched.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblsched.Visible = False
        '
        'pnlday
        '
        Me.pnlday.Controls.Add(Me.cmbday)
        Me.pnlday.Controls.Add(Me.lblday)
        Me.pnlday.Location = New System.Drawing.Point(14, 87)
        Me.pnlday.Name = "pnlday"
        Me.pnlday.Size = New System.Drawing.Size(326, 40)
        Me.pnlday.TabIndex = 15
        '
        'cmbday
        '
        Me.cmbday.FormattingEnabled = True
        Me.cmbday.Location = New System.Drawing.Point(138, 11)
        Me.cmbday.Name = "cmbday"
        Me.cmbday.Size = New System.Drawing.Size(145, 23)
        Me.cmbday.TabIndex = 12
        '
        'lblday
        '
        Me.lblday.AutoSize = True
        Me.lblday.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblday.Location = New System.Drawing.Point(16, 15)
        Me.lblday.Name = "lblday"
        Me.lblday.Size = New System.Drawing.Size(62, 15)
        Me.lblday.TabIndex = 6
        Me.lblday.Text = "What day?"
        '
        'pnlhour
        '
        Me.pnlhour.Controls.Add(Me.lblhh)
        Me.pnlhour.Controls.Add(Me.txthour)
        Me.pnlhour.Controls.Add(Me.lblhour)
        Me.pnlhour.Location = New System.Drawing.Point(18, 127)
        Me.pnlhour.Name = "pnlhour"
        Me.pnlhour.Size = New System.Drawing.Size(508, 57)
        Me.pnlhour.TabIndex = 14
        '
        'lblhh
        '
        Me.lblhh.AutoSize = True
        Me.lblhh.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhh.Location = New System.Drawing.Point(290, 14)
        Me.lblhh.Name = "lblhh"
        Me.lblhh.Size = New System.Drawing.Size(59, 15)
        Me.lblhh.TabIndex = 13
        Me.lblhh.Text = "hh:mm:ss"
        '
        'txthour
        '
        Me.txthour.Location = New System.Drawing.Point(134, 12)
        Me.txthour.Name = "txthour"
        Me.txthour.Size = New System.Drawing.Size(145, 23)
        Me.txthour.TabIndex = 10
        '
        'lblhour
        '
        Me.lblhour.AutoSize = True
        Me.lblhour.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhour.Location = New System.Drawing.Point(12, 14)
        Me.lblhour.Name = "lblhour"
        Me.lblhour.Size = New System.Drawing.Size(67, 15)
        Me.lblhour.TabIndex = 7
        Me.lblhour.Text = "What time?"
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(5, 206)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(521, 45)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "More advanced options can be specified on the Schedule tab once you have created " & _
            "the job"
        '
        'cmbfreq
        '
        Me.cmbfreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbfreq.FormattingEnabled = True
        Me.cmbfreq.Items.AddRange(New Object() {"Manually", "Run Once", "Daily", "Weekly", "Monthly"})
        Me.cmbfreq.Location = New System.Drawing.Point(152, 60)
        Me.cmbfreq.Name = "cmbfreq"
        Me.cmbfreq.Size = New System.Drawing.Size(145, 23)
        Me.cmbfreq.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(30, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 15)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "How often?"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(25, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(300, 21)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "When do you want to run your Batch Job?"
        '
        'pnlline
        '
        Me.pnlline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlline.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlline.Location = New System.Drawing.Point(0, 595)
        Me.pnlline.Name = "pnlline"
        Me.pnlline.Size = New System.Drawing.Size(710, 1)
        Me.pnlline.TabIndex = 11
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmbdir)
        Me.Panel3.Controls.Add(Me.pnlcsv)
        Me.Panel3.Controls.Add(Me.btndirs)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.txtmaxrows)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.btnexpadv)
        Me.Panel3.Controls.Add(Me.cmbfilemode)
        Me.Panel3.Controls.Add(Me.cmbfile)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Controls.Add(Me.btnselfile)
        Me.Panel3.Controls.Add(Me.pnlxl)
        Me.Panel3.Controls.Add(Me.lblmode)
        Me.Panel3.Controls.Add(Me.cmbftype)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Location = New System.Drawing.Point(108, 92)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(495, 364)
        Me.Panel3.TabIndex = 12
        Me.Panel3.Tag = "3"
        '
        'cmbdir
        '
        Me.cmbdir.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbdir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbdir.FormattingEnabled = True
        Me.cmbdir.ItemHeight = 15
        Me.cmbdir.Location = New System.Drawing.Point(11, 235)
        Me.cmbdir.Name = "cmbdir"
        Me.cmbdir.Size = New System.Drawing.Size(224, 107)
        Me.cmbdir.TabIndex = 63
        Me.cmbdir.Visible = False
        '
        'pnlcsv
        '
        Me.pnlcsv.Controls.Add(Me.txtsdelim)
        Me.pnlcsv.Controls.Add(Me.Label14)
        Me.pnlcsv.Controls.Add(Me.cmbdelim)
        Me.pnlcsv.Controls.Add(Me.Label13)
        Me.pnlcsv.Location = New System.Drawing.Point(194, 220)
        Me.pnlcsv.Name = "pnlcsv"
        Me.pnlcsv.Size = New System.Drawing.Size(358, 68)
        Me.pnlcsv.TabIndex = 42
        Me.pnlcsv.Visible = False
        '
        'txtsdelim
        '
        Me.txtsdelim.Location = New System.Drawing.Point(136, 30)
        Me.txtsdelim.Name = "txtsdelim"
        Me.txtsdelim.Size = New System.Drawing.Size(116, 23)
        Me.txtsdelim.TabIndex = 44
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(14, 30)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(98, 17)
        Me.Label14.TabIndex = 43
        Me.Label14.Text = "String Delimiter"
        '
        'cmbdelim
        '
        Me.cmbdelim.FormattingEnabled = True
        Me.cmbdelim.Items.AddRange(New Object() {"Comma", "Tab", "Semicolon", "|"})
        Me.cmbdelim.Location = New System.Drawing.Point(136, 0)
        Me.cmbdelim.Name = "cmbdelim"
        Me.cmbdelim.Size = New System.Drawing.Size(115, 23)
        Me.cmbdelim.TabIndex = 42
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(14, 1)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 17)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "Delimiter"
        '
        'btndirs
        '
        Me.btndirs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btndirs.Location = New System.Drawing.Point(443, 89)
        Me.btndirs.Name = "btndirs"
        Me.btndirs.Size = New System.Drawing.Size(44, 23)
        Me.btndirs.TabIndex = 53
        Me.btndirs.Text = "Dirs"
        Me.btndirs.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btndirs.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(13, 247)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(319, 51)
        Me.Label17.TabIndex = 52
        Me.Label17.Text = "When the export is run:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<jobname> will be replaced with the name o" & _
            "f the job" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<datetime> will be replaced with the date / tim" & _
            "e"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(277, 152)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(85, 17)
        Me.Label16.TabIndex = 51
        Me.Label16.Text = "0 for all rows"
        '
        'txtmaxrows
        '
        Me.txtmaxrows.Location = New System.Drawing.Point(152, 149)
        Me.txtmaxrows.Name = "txtmaxrows"
        Me.txtmaxrows.Size = New System.Drawing.Size(115, 23)
        Me.txtmaxrows.TabIndex = 50
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(30, 150)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(68, 17)
        Me.Label11.TabIndex = 49
        Me.Label11.Text = "Max Rows"
        '
        'btnexpadv
        '
        Me.btnexpadv.Location = New System.Drawing.Point(16, 312)
        Me.btnexpadv.Name = "btnexpadv"
        Me.btnexpadv.Size = New System.Drawing.Size(89, 25)
        Me.btnexpadv.TabIndex = 48
        Me.btnexpadv.Text = "Advanced"
        Me.btnexpadv.UseVisualStyleBackColor = True
        '
        'cmbfilemode
        '
        Me.cmbfilemode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbfilemode.FormattingEnabled = True
        Me.cmbfilemode.Items.AddRange(New Object() {"Create New", "Replace", "Append"})
        Me.cmbfilemode.Location = New System.Drawing.Point(152, 119)
        Me.cmbfilemode.Name = "cmbfilemode"
        Me.cmbfilemode.Size = New System.Drawing.Size(117, 23)
        Me.cmbfilemode.TabIndex = 47
        '
        'cmbfile
        '
        Me.cmbfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbfile.FormattingEnabled = True
        Me.cmbfile.Location = New System.Drawing.Point(152, 89)
        Me.cmbfile.Name = "cmbfile"
        Me.cmbfile.Size = New System.Drawing.Size(246, 23)
        Me.cmbfile.TabIndex = 46
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(30, 91)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(66, 17)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "File Name"
        '
        'btnselfile
        '
        Me.btnselfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnselfile.Location = New System.Drawing.Point(405, 89)
        Me.btnselfile.Name = "btnselfile"
        Me.btnselfile.Size = New System.Drawing.Size(32, 23)
        Me.btnselfile.TabIndex = 43
        Me.btnselfile.Text = "..."
        Me.btnselfile.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnselfile.UseVisualStyleBackColor = True
        '
        'pnlxl
        '
        Me.pnlxl.Controls.Add(Me.txtsheet)
        Me.pnlxl.Controls.Add(Me.Label12)
        Me.pnlxl.Location = New System.Drawing.Point(16, 180)
        Me.pnlxl.Name = "pnlxl"
        Me.pnlxl.Size = New System.Drawing.Size(424, 34)
        Me.pnlxl.TabIndex = 41
        Me.pnlxl.Visible = False
        '
        'txtsheet
        '
        Me.txtsheet.Location = New System.Drawing.Point(136, 0)
        Me.txtsheet.Name = "txtsheet"
        Me.txtsheet.Size = New System.Drawing.Size(221, 23)
        Me.txtsheet.TabIndex = 41
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(14, 1)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 17)
        Me.Label12.TabIndex = 40
        Me.Label12.Text = "Worksheet"
        '
        'lblmode
        '
        Me.lblmode.AutoSize = True
        Me.lblmode.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmode.Location = New System.Drawing.Point(30, 120)
        Me.lblmode.Name = "lblmode"
        Me.lblmode.Size = New System.Drawing.Size(66, 17)
        Me.lblmode.TabIndex = 39
        Me.lblmode.Text = "File Mode"
        '
        'cmbftype
        '
        Me.cmbftype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbftype.FormattingEnabled = True
        Me.cmbftype.Items.AddRange(New Object() {"CSV File", "Excel File", "Saved Grid", "Insert Statements", "Fixed Format", "HTML", "XML", "JSON"})
        Me.cmbftype.Location = New System.Drawing.Point(152, 59)
        Me.cmbftype.Name = "cmbftype"
        Me.cmbftype.Size = New System.Drawing.Size(119, 23)
        Me.cmbftype.TabIndex = 38
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(30, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 17)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "File Type"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(25, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(230, 21)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Specify how to export your data"
        '
        'pnltop
        '
        Me.pnltop.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.pnltop.Controls.Add(Me.ts)
        Me.pnltop.Controls.Add(Me.Label3)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(0, 0)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(763, 40)
        Me.pnltop.TabIndex = 13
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
        Me.ts.Location = New System.Drawing.Point(696, 4)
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
        'dbabatchadd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(763, 658)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlline)
        Me.Controls.Add(Me.pnltop)
        Me.Controls.Add(Me.PanelB)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbabatchadd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Batch Job"
        CType(Me.ec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelB.ResumeLayout(False)
        Me.PanelB.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlsql.ResumeLayout(False)
        Me.pnlsql.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlday.ResumeLayout(False)
        Me.pnlday.PerformLayout()
        Me.pnlhour.ResumeLayout(False)
        Me.pnlhour.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlcsv.ResumeLayout(False)
        Me.pnlcsv.PerformLayout()
        Me.pnlxl.ResumeLayout(False)
        Me.pnlxl.PerformLayout()
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelB As System.Windows.Forms.Panel
    Friend WithEvents btncan As System.Windows.Forms.Button
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statmsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnprev As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtdesc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnnext As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txthour As System.Windows.Forms.TextBox
    Friend WithEvents lblhour As System.Windows.Forms.Label
    Friend WithEvents lblday As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbfreq As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbday As System.Windows.Forms.ComboBox
    Friend WithEvents lblhh As System.Windows.Forms.Label
    Friend WithEvents pnlline As System.Windows.Forms.Panel
    Friend WithEvents pnlday As System.Windows.Forms.Panel
    Friend WithEvents pnlhour As System.Windows.Forms.Panel
    Friend WithEvents btnsaverun As System.Windows.Forms.Button
    Friend WithEvents chkshow As System.Windows.Forms.CheckBox
    Friend WithEvents cmed As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnlsql As System.Windows.Forms.Panel
    Friend WithEvents tsed As System.Windows.Forms.ToolStrip
    Friend WithEvents lblsched As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents pnlxl As System.Windows.Forms.Panel
    Friend WithEvents txtsheet As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblmode As System.Windows.Forms.Label
    Friend WithEvents cmbftype As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlcsv As System.Windows.Forms.Panel
    Friend WithEvents txtsdelim As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbdelim As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnselfile As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbfile As System.Windows.Forms.ComboBox
    Friend WithEvents cmbfilemode As System.Windows.Forms.ComboBox
    Friend WithEvents btnexpadv As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtmaxrows As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btndirs As System.Windows.Forms.Button
    Friend WithEvents cmbdir As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tshelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rbquery1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbquery0 As System.Windows.Forms.RadioButton
End Class
