Partial Class admsing
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        ReDim section_xref(4)
        ReDim save_entries(10)
		'This call is required by the Windows Form Designer.
		InitializeComponent()
        Form_Initialize_Renamed()
    End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents chkdrop As System.Windows.Forms.CheckBox
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comref As System.Windows.Forms.Button
    Public WithEvents comprev As System.Windows.Forms.Button
    Public WithEvents comexit As System.Windows.Forms.Button
    Public WithEvents comrun As System.Windows.Forms.Button
    Public WithEvents comdelcol As System.Windows.Forms.Button
    Public WithEvents frame1 As System.Windows.Forms.Panel
    Public WithEvents txtdesc As System.Windows.Forms.TextBox
    Public WithEvents com As System.Windows.Forms.Button
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents comindadd As System.Windows.Forms.Button
    Public WithEvents lblindfk As System.Windows.Forms.Label
    Public WithEvents lblindcol As System.Windows.Forms.Label
    Public WithEvents lblind As System.Windows.Forms.Label
    Public WithEvents pictind As System.Windows.Forms.Panel
    Public WithEvents compk As System.Windows.Forms.Button
    Public WithEvents _comsel_0 As System.Windows.Forms.Button
    Public WithEvents _pict_0 As System.Windows.Forms.Panel
    Public WithEvents _lblsg_0 As System.Windows.Forms.Label
    Public WithEvents _pictsg_0 As System.Windows.Forms.Panel
    Public WithEvents comcolref As System.Windows.Forms.Button
    Public WithEvents lblvcols As System.Windows.Forms.Label
    Public WithEvents lblvt As System.Windows.Forms.Label
    Public WithEvents picttext As System.Windows.Forms.Panel
    Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _pict_1 As System.Windows.Forms.Panel
    Public WithEvents _lblsg_1 As System.Windows.Forms.Label
    Public WithEvents _pictsg_1 As System.Windows.Forms.Panel
    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents _lblsg_2 As System.Windows.Forms.Label
    Public WithEvents _pictsg_2 As System.Windows.Forms.Panel
    Public WithEvents _pict_2 As System.Windows.Forms.Panel
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents lblselt As System.Windows.Forms.Label
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Public WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menalt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menundoE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menredoE As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprev As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrun As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mens As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menopen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menline As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menundo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menredo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpaste As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents hh As System.Windows.Forms.ToolStripSeparator
    Public WithEvents meneditor As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menclear As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents j As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _menedfind_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menedfind_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menedfind_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengoto As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _menbrak_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menbrak_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep2 As System.Windows.Forms.ToolStripSeparator

#End Region
End Class
