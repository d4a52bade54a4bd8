Partial Class dbasql
    Inherits System.Windows.Forms.Form

    Public WithEvents menparmr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x2 As ToolStripSeparator
    Public WithEvents mendbs As ToolStripMenuItem
    Public WithEvents menhelpt As ToolStripMenuItem
    Public WithEvents MainMenu1 As MenuStrip
End Class
