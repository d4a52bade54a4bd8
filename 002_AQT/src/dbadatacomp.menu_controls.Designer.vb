Partial Class dbadatacomp
    Inherits System.Windows.Forms.Form

    Public WithEvents mensave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mengprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensellall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mennonmatch As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mened As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menoptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menviewdata As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xx As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _s_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _s_10 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents vd As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencust As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menvas As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengrid As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
