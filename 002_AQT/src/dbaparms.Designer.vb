<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dbaparms
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public dlgOpen As System.Windows.Forms.OpenFileDialog
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    Public dlgFont As System.Windows.Forms.FontDialog
    Public dlgColor As System.Windows.Forms.ColorDialog
    Public dlgPrint As System.Windows.Forms.PrintDialog
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents comcan As System.Windows.Forms.Button
    Public WithEvents comok As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.dlgFont = New System.Windows.Forms.FontDialog
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.dlgPrint = New System.Windows.Forms.PrintDialog
        Me.statmsg = New System.Windows.Forms.StatusStrip
        Me.tsl = New System.Windows.Forms.ToolStripStatusLabel
        Me.comcan = New System.Windows.Forms.Button
        Me.comok = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblparmdesc = New System.Windows.Forms.Label
        Me.lblparmvalue = New System.Windows.Forms.Label
        Me.lblparmtype = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.statmsg.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'statmsg
        '
        Me.statmsg.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsl})
        Me.statmsg.Location = New System.Drawing.Point(0, 370)
        Me.statmsg.Name = "statmsg"
        Me.statmsg.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.statmsg.Size = New System.Drawing.Size(595, 22)
        Me.statmsg.TabIndex = 4
        '
        'tsl
        '
        Me.tsl.Name = "tsl"
        Me.tsl.Size = New System.Drawing.Size(578, 17)
        Me.tsl.Spring = True
        Me.tsl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'comcan
        '
        Me.comcan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comcan.BackColor = System.Drawing.SystemColors.Control
        Me.comcan.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcan.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comcan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcan.Location = New System.Drawing.Point(470, 6)
        Me.comcan.Name = "comcan"
        Me.comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcan.Size = New System.Drawing.Size(113, 38)
        Me.comcan.TabIndex = 3
        Me.comcan.Text = "Cancel"
        Me.comcan.UseVisualStyleBackColor = True
        '
        'comok
        '
        Me.comok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comok.BackColor = System.Drawing.SystemColors.Control
        Me.comok.Cursor = System.Windows.Forms.Cursors.Default
        Me.comok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comok.Location = New System.Drawing.Point(12, 6)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(113, 38)
        Me.comok.TabIndex = 2
        Me.comok.Text = "Run"
        Me.comok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(0, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(595, 23)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Enter Parameter Values"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(12, 70)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(569, 235)
        Me.Panel1.TabIndex = 14
        '
        'lblparmdesc
        '
        Me.lblparmdesc.AutoSize = True
        Me.lblparmdesc.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblparmdesc.Location = New System.Drawing.Point(15, 52)
        Me.lblparmdesc.Name = "lblparmdesc"
        Me.lblparmdesc.Size = New System.Drawing.Size(99, 15)
        Me.lblparmdesc.TabIndex = 15
        Me.lblparmdesc.Text = "Parm Description"
        '
        'lblparmvalue
        '
        Me.lblparmvalue.AutoSize = True
        Me.lblparmvalue.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblparmvalue.Location = New System.Drawing.Point(212, 52)
        Me.lblparmvalue.Name = "lblparmvalue"
        Me.lblparmvalue.Size = New System.Drawing.Size(67, 15)
        Me.lblparmvalue.TabIndex = 16
        Me.lblparmvalue.Text = "Parm Value"
        '
        'lblparmtype
        '
        Me.lblparmtype.AutoSize = True
        Me.lblparmtype.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblparmtype.Location = New System.Drawing.Point(484, 52)
        Me.lblparmtype.Name = "lblparmtype"
        Me.lblparmtype.Size = New System.Drawing.Size(63, 15)
        Me.lblparmtype.TabIndex = 17
        Me.lblparmtype.Text = "Parm Type"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.comok)
        Me.Panel2.Controls.Add(Me.comcan)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 317)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(595, 53)
        Me.Panel2.TabIndex = 18
        '
        'dbaparms
        '
        Me.AcceptButton = Me.comok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.comcan
        Me.ClientSize = New System.Drawing.Size(595, 392)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblparmtype)
        Me.Controls.Add(Me.lblparmvalue)
        Me.Controls.Add(Me.lblparmdesc)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.statmsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dbaparms"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Enter Query Parameters"
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.statmsg.ResumeLayout(False)
        Me.statmsg.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblparmdesc As System.Windows.Forms.Label
    Friend WithEvents lblparmvalue As System.Windows.Forms.Label
    Friend WithEvents lblparmtype As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region
End Class
