Partial Class dbatab
    Inherits System.Windows.Forms.Form

    Friend WithEvents sc1 As System.Windows.Forms.SplitContainer
    Friend WithEvents sc2 As System.Windows.Forms.SplitContainer
    Public WithEvents cmbdbs As System.Windows.Forms.ComboBox
    Public WithEvents lbltabs As System.Windows.Forms.Label
    Public WithEvents txtfilter As System.Windows.Forms.TextBox
    Public WithEvents lbldata As System.Windows.Forms.Label
    Public WithEvents cmbdata As System.Windows.Forms.ComboBox
    Friend WithEvents cmsdbatnew As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CustomizeMainToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlAdmin As System.Windows.Forms.Panel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents img As System.Windows.Forms.ImageList
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents mentoolcustt As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mentoolcust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menObjTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menObjList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsadmin As System.Windows.Forms.ToolStrip
    Friend WithEvents cmbtab As System.Windows.Forms.ComboBox
    Public WithEvents tvfav As System.Windows.Forms.TreeView
    Public WithEvents tvquery As System.Windows.Forms.TreeView
    Public WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents pnltv2 As System.Windows.Forms.Panel
    Friend WithEvents tsexp As System.Windows.Forms.ToolStrip
    Friend WithEvents mentoolstrip As System.Windows.Forms.ContextMenuStrip
    Public WithEvents menopt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menobjdet As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnltv As System.Windows.Forms.Panel
    Friend WithEvents lbltv As System.Windows.Forms.Label
    Friend WithEvents pnlobjlist As System.Windows.Forms.Panel
    Friend WithEvents lblobj As System.Windows.Forms.Label
    Friend WithEvents pnlobjdet As System.Windows.Forms.Panel
    Friend WithEvents lbldet As System.Windows.Forms.Label
    Friend WithEvents pnldet As System.Windows.Forms.Panel
    Friend WithEvents mendetbelow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstv As System.Windows.Forms.ToolStrip
    Friend WithEvents tsobj As System.Windows.Forms.ToolStrip
    Friend WithEvents tsdet As System.Windows.Forms.ToolStrip
    Friend WithEvents mensimpmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menadmn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menadmntop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menadmT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menadmL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menadmR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menadmB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menconn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tss As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mensess As System.Windows.Forms.ToolStripMenuItem

End Class
