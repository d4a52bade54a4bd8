Partial Class admmon
    Inherits System.Windows.Forms.Form

    Public WithEvents _combutt_1 As System.Windows.Forms.Button
    Public WithEvents _combutt_0 As System.Windows.Forms.Button
    Public WithEvents lbldesc As System.Windows.Forms.Label
    Public WithEvents picdetx As System.Windows.Forms.PictureBox
    Public WithEvents lstdet As System.Windows.Forms.ComboBox
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents mennew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menprint_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menprint_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menprint_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensellall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mendet_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mendett As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menitems_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menitemst As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mened As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents monflags As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menref As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mentwo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menvarh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menright As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menbot As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencust_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencust_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencust_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencustt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menopt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
