Partial Class dbadata
    Inherits System.Windows.Forms.Form

    Public WithEvents menquery As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpiv As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentot As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents aq As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencalc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menoptions As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents menfixedsplit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sepparms As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menexp2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menexp3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencolexp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencellhigh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menshowanother As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menopenxml As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menopenjson As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menfindcol As System.Windows.Forms.ToolStripMenuItem
    WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    WithEvents SummaryRow1 As Xceed.Grid.SummaryRow
    WithEvents dataRowTemplate2 As Xceed.Grid.DataRow
    WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Public WithEvents mencolrefind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Aqtserv1 As AQT.aqtservice.aqtserv
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menlinkg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menlinkcalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfontinc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfontdec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents panelparms As System.Windows.Forms.Panel
    Friend WithEvents btngo As System.Windows.Forms.Button
    Friend WithEvents menparms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mensepparms As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsparms As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
End Class
