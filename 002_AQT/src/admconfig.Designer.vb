Friend Partial Class admconfig
    Inherits System.Windows.Forms.Form

    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents txtsquery As System.Windows.Forms.TextBox
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents txtddl As System.Windows.Forms.TextBox
    Public WithEvents _ss_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensaveas As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreload As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
