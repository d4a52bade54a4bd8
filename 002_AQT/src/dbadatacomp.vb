' Declares part of a Windows Forms form class: the designer's components container, a ToolTip, the
' WithEvents controls (a tab page, group boxes, check boxes, buttons, text boxes, combo boxes,
' panels and menu items), and public and private state fields. No methods appear here. Because the
' class is Partial, this part is merged with the other parts at compile time, so these fields are
' shared by every part. Option Strict Off applies to this file only and allows late binding and
' implicit narrowing conversions.
Option Strict Off
Option Explicit On
Imports Xceed.Grid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbadatacomp
	Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Public here still reaches no further than the assembly, because the class itself is declared
	''' Friend.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' WithEvents lets methods in any part of this class handle the control's events through
	''' Handles clauses; assigning a new object to the field moves those handlers to it.
	''' </summary>
	Friend WithEvents tpscript As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkgeninsert As System.Windows.Forms.CheckBox
	Friend WithEvents chkgenupddelinsert As System.Windows.Forms.CheckBox
	Friend WithEvents chkgenupd As System.Windows.Forms.CheckBox
	Friend WithEvents chkgendel As System.Windows.Forms.CheckBox
	Friend WithEvents fpsec As System.Windows.Forms.GroupBox
	Friend WithEvents comsepview_2 As System.Windows.Forms.Button
	Friend WithEvents comsepview_1 As System.Windows.Forms.Button
	Friend WithEvents comsepview_0 As System.Windows.Forms.Button
	Friend WithEvents txtgensep_2 As System.Windows.Forms.TextBox
	Friend WithEvents txtgensep_1 As System.Windows.Forms.TextBox
	Friend WithEvents txtgensep_0 As System.Windows.Forms.TextBox
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents chksep As System.Windows.Forms.CheckBox
	Friend WithEvents lblresync As System.Windows.Forms.Label
	Friend WithEvents cmbshowscript As System.Windows.Forms.ComboBox
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents menv As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menshowD As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menshowA As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mendet As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mendet2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents menexcel As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents gbexcel As System.Windows.Forms.GroupBox
	Friend WithEvents txtxlsheet As System.Windows.Forms.TextBox
	Friend WithEvents Label23 As System.Windows.Forms.Label
	Friend WithEvents btnxlselfile As System.Windows.Forms.Button
	Friend WithEvents txtxlfile As System.Windows.Forms.TextBox
	Friend WithEvents Label22 As System.Windows.Forms.Label
	Friend WithEvents chkxlwrite As System.Windows.Forms.CheckBox
	Friend WithEvents chkxldiff As System.Windows.Forms.CheckBox
	Friend WithEvents cmbxlformat As System.Windows.Forms.ComboBox
	Friend WithEvents Label24 As System.Windows.Forms.Label
	Friend WithEvents Label25 As System.Windows.Forms.Label
	Friend WithEvents comxlview As System.Windows.Forms.Button
	Friend WithEvents chkseponly As System.Windows.Forms.CheckBox
	Friend WithEvents chk72 As System.Windows.Forms.CheckBox
	Friend WithEvents pnlcomp As System.Windows.Forms.Panel
	Friend WithEvents pnlcompto As System.Windows.Forms.Panel
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cmbrunscript As System.Windows.Forms.ComboBox
	Friend WithEvents chkrunerr As System.Windows.Forms.CheckBox
	Friend WithEvents pnlresync As System.Windows.Forms.Panel
	Friend WithEvents txtresynclogfile As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents pnlerrfile As System.Windows.Forms.Panel
	Friend WithEvents chkrunonlylogerrs As System.Windows.Forms.CheckBox
	Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents menbatch As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents pnl2pass As System.Windows.Forms.Panel
	Friend WithEvents pnlxl As System.Windows.Forms.Panel

	Public db1 As AQTDatabase 'AQT_CODE_DELETE tname1
	Public tname1 As String 'needed in any visible module , AQT_CODE_DELETE Label20

#Region "Data Compare code"
	''' <summary>
	''' Both arrays are declared without bounds, so they are Nothing until a ReDim or an assignment
	''' gives them elements, and indexing either one before then throws a NullReferenceException.
	''' </summary>
	Dim db() As AQTDatabase
	Dim compare_source_is_table() As Boolean
	''' <summary>
	''' Short holds -32768 to 32767. With Option Strict Off, assigning a larger Integer to one of
	''' these fields compiles but overflows at run time.
	''' </summary>
	Dim gen_sql_flag As Short
	Dim xgtext As String
	Dim old_lobfileseq As Short
	Dim lobfileseq1 As Short
	Dim lobfileseq2 As Short
	''' <summary>
	''' Class-level Boolean fields start as False, so each of these flags is off until code sets it.
	''' </summary>
	Dim doingclick As Boolean
	Dim setting_up As Boolean
	Dim gridwithfocus As Integer
	Dim running_compare As Boolean
	Dim oldpanelheight As Integer
	Dim gridsel_xgcols0 As GridSelection
	Dim gridsel_xgcols1 As GridSelection
	Dim gridsel_xg0 As GridSelection
	Dim gridsel_xg1 As GridSelection
	Dim disable_scroll As Boolean
	''' <summary>
	''' Private has the same effect as the plain Dim used for the fields above, because Dim at class
	''' level also makes a field private.
	''' </summary>
	Private dontgetpk As Boolean
	Dim changing_row_visibility As Boolean
#End Region

End Class
