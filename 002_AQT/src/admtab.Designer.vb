Partial Class admtab
    Inherits System.Windows.Forms.Form
    Public WithEvents _mencase_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencase_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencase_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencase_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencase_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencasec As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mene As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menedit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprev As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrun As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mens As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mentrans_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mentrans_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mentrans_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ment As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
