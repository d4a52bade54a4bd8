<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dbalicdel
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
        Me.lstusers = New System.Windows.Forms.ListBox()
        Me.btndel = New System.Windows.Forms.Button()
        Me.btnpurge = New System.Windows.Forms.Button()
        Me.btnclose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblmsg
        '
        Me.lblmsg.Location = New System.Drawing.Point(12, 9)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(460, 36)
        Me.lblmsg.TabIndex = 0
        Me.lblmsg.Text = "Select the user to delete from the License Server"
        '
        'lstusers
        '
        Me.lstusers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstusers.IntegralHeight = False
        Me.lstusers.Location = New System.Drawing.Point(12, 48)
        Me.lstusers.Name = "lstusers"
        Me.lstusers.Size = New System.Drawing.Size(460, 220)
        Me.lstusers.TabIndex = 1
        '
        'btndel
        '
        Me.btndel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btndel.Location = New System.Drawing.Point(12, 278)
        Me.btndel.Name = "btndel"
        Me.btndel.Size = New System.Drawing.Size(110, 30)
        Me.btndel.TabIndex = 2
        Me.btndel.Text = "Delete User"
        Me.btndel.UseVisualStyleBackColor = True
        '
        'btnpurge
        '
        Me.btnpurge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnpurge.Location = New System.Drawing.Point(132, 278)
        Me.btnpurge.Name = "btnpurge"
        Me.btnpurge.Size = New System.Drawing.Size(110, 30)
        Me.btnpurge.TabIndex = 3
        Me.btnpurge.Text = "Delete All Users"
        Me.btnpurge.UseVisualStyleBackColor = True
        '
        'btnclose
        '
        Me.btnclose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnclose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnclose.Location = New System.Drawing.Point(372, 278)
        Me.btnclose.Name = "btnclose"
        Me.btnclose.Size = New System.Drawing.Size(100, 30)
        Me.btnclose.TabIndex = 4
        Me.btnclose.Text = "Close"
        Me.btnclose.UseVisualStyleBackColor = True
        '
        'dbalicdel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnclose
        Me.ClientSize = New System.Drawing.Size(484, 320)
        Me.Controls.Add(Me.btnclose)
        Me.Controls.Add(Me.btnpurge)
        Me.Controls.Add(Me.btndel)
        Me.Controls.Add(Me.lstusers)
        Me.Controls.Add(Me.lblmsg)
        Me.MinimizeBox = False
        Me.Name = "dbalicdel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delete User from License Server"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents lstusers As System.Windows.Forms.ListBox
    Friend WithEvents btndel As System.Windows.Forms.Button
    Friend WithEvents btnpurge As System.Windows.Forms.Button
    Friend WithEvents btnclose As System.Windows.Forms.Button
End Class
