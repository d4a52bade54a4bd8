<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbaqueries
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
        Me.comclose = New System.Windows.Forms.Button()
        Me.comref = New System.Windows.Forms.Button()
        Me.comcan = New System.Windows.Forms.Button()
        Me.xg = New Xceed.Grid.GridControl()
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow()
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.comkt = New System.Windows.Forms.Button()
        CType(Me.xg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'comclose
        '
        Me.comclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comclose.Location = New System.Drawing.Point(525, 432)
        Me.comclose.Name = "comclose"
        Me.comclose.Size = New System.Drawing.Size(75, 31)
        Me.comclose.TabIndex = 0
        Me.comclose.Text = "Close"
        Me.comclose.UseVisualStyleBackColor = True
        '
        'comref
        '
        Me.comref.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comref.Location = New System.Drawing.Point(13, 429)
        Me.comref.Name = "comref"
        Me.comref.Size = New System.Drawing.Size(75, 31)
        Me.comref.TabIndex = 1
        Me.comref.Text = "Refresh"
        Me.comref.UseVisualStyleBackColor = True
        '
        'comcan
        '
        Me.comcan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comcan.Location = New System.Drawing.Point(258, 429)
        Me.comcan.Name = "comcan"
        Me.comcan.Size = New System.Drawing.Size(75, 31)
        Me.comcan.TabIndex = 2
        Me.comcan.Text = "Cancel SQL"
        Me.comcan.UseVisualStyleBackColor = True
        '
        'xg
        '
        Me.xg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.xg.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.xg.DataRowTemplate = Me.dataRowTemplate1
        Me.xg.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xg.Location = New System.Drawing.Point(13, 28)
        Me.xg.Name = "xg"
        Me.xg.Size = New System.Drawing.Size(587, 390)
        Me.xg.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(398, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "This window shows the SQL statements that AQT is currently running"
        '
        'comkt
        '
        Me.comkt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.comkt.Location = New System.Drawing.Point(419, 429)
        Me.comkt.Name = "comkt"
        Me.comkt.Size = New System.Drawing.Size(66, 31)
        Me.comkt.TabIndex = 24
        Me.comkt.Text = "Kill Thread"
        Me.comkt.UseVisualStyleBackColor = True
        Me.comkt.Visible = False
        '
        'dbaqueries
        '
        Me.AcceptButton = Me.comclose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 475)
        Me.Controls.Add(Me.comkt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.xg)
        Me.Controls.Add(Me.comcan)
        Me.Controls.Add(Me.comref)
        Me.Controls.Add(Me.comclose)
        Me.Name = "dbaqueries"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Display AQT Active Queries"
        CType(Me.xg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents comclose As System.Windows.Forms.Button
    Friend WithEvents comref As System.Windows.Forms.Button
    Friend WithEvents comcan As System.Windows.Forms.Button
    Friend WithEvents xg As Xceed.Grid.GridControl
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents comkt As System.Windows.Forms.Button
End Class
