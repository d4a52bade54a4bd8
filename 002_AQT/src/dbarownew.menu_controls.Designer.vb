Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    Public WithEvents _menmode_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menmode_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menmodet As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menbegin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencom As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menroll As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentran As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menoptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentbcust As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
