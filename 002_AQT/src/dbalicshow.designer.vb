<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbalicshow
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblmsg = New System.Windows.Forms.Label()
        Me.txtusers = New System.Windows.Forms.TextBox()
        Me.btnrefresh = New System.Windows.Forms.Button()
        Me.btnok = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblmsg
        '
        Me.lblmsg.Location = New System.Drawing.Point(12, 9)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(560, 36)
        Me.lblmsg.TabIndex = 0
        '
        'txtusers
        '
        Me.txtusers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtusers.Location = New System.Drawing.Point(12, 48)
        Me.txtusers.Multiline = True
        Me.txtusers.Name = "txtusers"
        Me.txtusers.ReadOnly = True
        Me.txtusers.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtusers.Size = New System.Drawing.Size(560, 250)
        Me.txtusers.TabIndex = 1
        Me.txtusers.WordWrap = False
        '
        'btnrefresh
        '
        Me.btnrefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnrefresh.Location = New System.Drawing.Point(12, 308)
        Me.btnrefresh.Name = "btnrefresh"
        Me.btnrefresh.Size = New System.Drawing.Size(100, 30)
        Me.btnrefresh.TabIndex = 2
        Me.btnrefresh.Text = "Refresh"
        Me.btnrefresh.UseVisualStyleBackColor = True
        '
        'btnok
        '
        Me.btnok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnok.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnok.Location = New System.Drawing.Point(472, 308)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(100, 30)
        Me.btnok.TabIndex = 3
        Me.btnok.Text = "Close"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'dbalicshow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnok
        Me.ClientSize = New System.Drawing.Size(584, 350)
        Me.Controls.Add(Me.btnok)
        Me.Controls.Add(Me.btnrefresh)
        Me.Controls.Add(Me.txtusers)
        Me.Controls.Add(Me.lblmsg)
        Me.MinimizeBox = False
        Me.Name = "dbalicshow"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License Users"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents txtusers As System.Windows.Forms.TextBox
    Friend WithEvents btnrefresh As System.Windows.Forms.Button
    Friend WithEvents btnok As System.Windows.Forms.Button
End Class
