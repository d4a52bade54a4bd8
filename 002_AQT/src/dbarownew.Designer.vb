Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        acceptsReturn = False
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents _comex_0 As System.Windows.Forms.Button
    Public WithEvents _comex_1 As System.Windows.Forms.Button
    Public WithEvents _comex_2 As System.Windows.Forms.Button
    Public WithEvents _comex_3 As System.Windows.Forms.Button
    Public WithEvents _comex_5 As System.Windows.Forms.Button
    Public WithEvents chktdate As System.Windows.Forms.CheckBox
    Public WithEvents _comex_4 As System.Windows.Forms.Button
    Public WithEvents picted As System.Windows.Forms.Panel
    Public WithEvents comclose As System.Windows.Forms.Button
    Public WithEvents comcheck As System.Windows.Forms.Button
    Public WithEvents comhow As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comupd As System.Windows.Forms.Button
    Public WithEvents compreview As System.Windows.Forms.Button
    Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xx As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menextend As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menent As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menresize As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _menvals_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menvals_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menvals_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mendate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x9 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menquotes As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menstype As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpk As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensetkey As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents p As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _meninc_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _meninc_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrunx As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menrun As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents meneditm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprintd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprintt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfirst As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents comprev As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents comnext As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menlast As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengoto As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menreload As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrowt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menmode_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menmode_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menmode_2 As System.Windows.Forms.ToolStripMenuItem
End Class
