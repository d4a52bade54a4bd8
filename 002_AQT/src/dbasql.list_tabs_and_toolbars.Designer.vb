Partial Class dbasql
    Inherits System.Windows.Forms.Form

    Friend WithEvents sc1 As System.Windows.Forms.SplitContainer
    Friend WithEvents sc2 As System.Windows.Forms.SplitContainer
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lstsql As System.Windows.Forms.ListBox
    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents pictcols As System.Windows.Forms.Panel
    Public WithEvents txttabid As System.Windows.Forms.TextBox
    Public WithEvents chktabid As System.Windows.Forms.CheckBox
    Public WithEvents chkcomma As System.Windows.Forms.CheckBox
    Public WithEvents lstcol As System.Windows.Forms.ListBox
    Public WithEvents lsttab As System.Windows.Forms.ComboBox
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents lstop As System.Windows.Forms.ListBox
    Public WithEvents _ss_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents comvals As System.Windows.Forms.Button
    Public WithEvents comex As System.Windows.Forms.Button
    Public WithEvents comconsts As System.Windows.Forms.Button
    Public WithEvents chktdate As System.Windows.Forms.CheckBox
    Public WithEvents lstval As System.Windows.Forms.ListBox
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents Picture2 As System.Windows.Forms.Panel
    Public WithEvents comrunnew As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comret As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tsed As System.Windows.Forms.ToolStrip
    Friend WithEvents mentoolcustm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mentoolcuste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mentc As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menstart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mencol_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_4 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_5 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_8 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_9 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencol_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mencol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents menSplit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCol As System.Windows.Forms.ToolStrip
    Friend WithEvents pictvals As System.Windows.Forms.Panel
    Friend WithEvents mencust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsql As System.Windows.Forms.ContextMenuStrip

End Class
