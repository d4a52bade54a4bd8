Partial Class dbadata
    Inherits System.Windows.Forms.Form

    Public WithEvents menrh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfilterrow As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents mentotals As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents li As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mendataformat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menlaysave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menlayload As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menlaya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ag As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mentb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentbcust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menshortcut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xx As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menexp0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menexp1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents qq As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menvsql As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencols As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menref0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menref1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfilter As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menqdiv As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mengetmore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mengetmoreR As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menqclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsgrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhidec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menunhideL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menunhideall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menhidenull As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhidew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HideCurrentRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnHideAllRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HighlightCurrentRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnHighlightAllRowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menshowrow_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menshowrow_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menshowrow_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menshowrow_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menshowrow_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengrid As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencompare As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencompa As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentranst As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentrans As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents q As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mentransc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentransr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ment As System.Windows.Forms.ToolStripMenuItem
End Class
