Partial Class dbadata
    Inherits System.Windows.Forms.Form

    Public WithEvents xs As ToolStripSeparator
    Public WithEvents menvaddat As ToolStripMenuItem
    Public WithEvents mensas As ToolStripMenuItem
    Public WithEvents menole As ToolStripMenuItem
    Public WithEvents xz As ToolStripSeparator
    Public WithEvents mencopyfile As ToolStripMenuItem
    Public WithEvents menselcol As ToolStripMenuItem
    Public WithEvents menselrow As ToolStripMenuItem
    Public WithEvents mencop2 As ToolStripMenuItem
    Public WithEvents mencellsum As ToolStripMenuItem
    Public WithEvents mendelm As ToolStripMenuItem
    Public WithEvents mencopy3 As ToolStripMenuItem
    Public WithEvents _mened_0 As ToolStripMenuItem
    Public WithEvents _mened_1 As ToolStripMenuItem
    Public WithEvents _mened_2 As ToolStripMenuItem
    Public WithEvents menecopy As ToolStripMenuItem
    Public WithEvents ii As ToolStripSeparator
    Public WithEvents menpaste2 As ToolStripMenuItem
    Public WithEvents menpastea2 As ToolStripMenuItem
    Public WithEvents menapply2 As ToolStripMenuItem
    Public WithEvents menrempend2 As ToolStripMenuItem
    Public WithEvents jj As ToolStripSeparator
    Public WithEvents menefr As ToolStripMenuItem
End Class
