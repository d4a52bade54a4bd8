<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dbaselrel
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents comcan As System.Windows.Forms.Button
    Public WithEvents comok As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.comcan = New System.Windows.Forms.Button()
        Me.comok = New System.Windows.Forms.Button()
        Me.xgrel = New Xceed.Grid.GridControl()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        CType(Me.xgrel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'comcan
        '
        Me.comcan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comcan.BackColor = System.Drawing.SystemColors.Control
        Me.comcan.Cursor = System.Windows.Forms.Cursors.Default
        Me.comcan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comcan.Location = New System.Drawing.Point(417, 289)
        Me.comcan.Name = "comcan"
        Me.comcan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comcan.Size = New System.Drawing.Size(57, 24)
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
        Me.comok.Location = New System.Drawing.Point(9, 287)
        Me.comok.Name = "comok"
        Me.comok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comok.Size = New System.Drawing.Size(57, 24)
        Me.comok.TabIndex = 2
        Me.comok.Text = "OK"
        Me.comok.UseVisualStyleBackColor = True
        '
        'xgrel
        '
        Me.xgrel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xgrel.DataRowTemplate = Me.dataRowTemplate1
        Me.xgrel.FixedColumnSplitter.Visible = False
        Me.xgrel.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgrel.Location = New System.Drawing.Point(9, 14)
        Me.xgrel.Name = "xgrel"
        Me.xgrel.Size = New System.Drawing.Size(470, 266)
        Me.xgrel.TabIndex = 2
        '
        'dbaselrel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(486, 325)
        Me.Controls.Add(Me.comok)
        Me.Controls.Add(Me.comcan)
        Me.Controls.Add(Me.xgrel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 30)
        Me.Name = "dbaselrel"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Relationship"
        CType(Me.xgrel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents xgrel As Xceed.Grid.GridControl
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
#End Region
End Class
