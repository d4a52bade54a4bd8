' A Windows Form that declares its tab pages, Xceed grids with their row templates, buttons,
' status strip and save dialog, along with the state the form keeps: a database reference, change
' flags, counters, the current grid and four aqtxref lookups. The constructor builds every control
' through InitializeComponent, and Dispose releases the designer's component container before
' handing off to the base form. Option Strict Off allows late-bound calls and implicit narrowing
' conversions throughout the class.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports Xceed.Grid.Designer
Imports Xceed.Editors.EditorDesigner
Imports Xceed.Editors

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class admconfig
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' Fields declared WithEvents can have their events bound by methods that use Handles clauses;
	''' ToolTip1 and dlgSave are declared without it, so their events can only be attached with
	''' AddHandler.
	''' </summary>
	Public WithEvents statmsg As System.Windows.Forms.StatusStrip
	Public WithEvents cmbotype As System.Windows.Forms.ComboBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage5 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage6 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage7 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_TabPage8 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents txtquery As System.Windows.Forms.TextBox
	Public dlgSave As System.Windows.Forms.SaveFileDialog
	Public WithEvents tsl As System.Windows.Forms.ToolStripStatusLabel
	Public WithEvents Panel1 As System.Windows.Forms.Panel
	Public WithEvents comdel As System.Windows.Forms.Button
	Public WithEvents comadd As System.Windows.Forms.Button
	Public WithEvents comdown As System.Windows.Forms.Button
	Public WithEvents comup As System.Windows.Forms.Button
	''' <summary>
	''' Each Xceed GridControl is declared next to a DataRow and a ColumnManagerRow, though the grid
	''' does not always come first: xgact appears after xginfo's pair, and xgparm's DataRow is named
	''' dataRowTemplate1 rather than following the _drt pattern.
	''' </summary>
	Public WithEvents xgact_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xginfo As Xceed.Grid.GridControl
	Public WithEvents xginfo_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgact As Xceed.Grid.GridControl
	Public WithEvents xgquery As Xceed.Grid.GridControl
	Public WithEvents xgquery_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow3 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgsquery As Xceed.Grid.GridControl
	Public WithEvents xgsquery_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow4 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgddl As Xceed.Grid.GridControl
	Public WithEvents xgddl_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow5 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgparm As Xceed.Grid.GridControl
	Public WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow6 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgmon As Xceed.Grid.GridControl
	Public WithEvents xgmon_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow7 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgcols As Xceed.Grid.GridControl
	Public WithEvents xgcols_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow8 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgqueries As Xceed.Grid.GridControl
	Public WithEvents xgqueries_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow9 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgsql As Xceed.Grid.GridControl
	Public WithEvents xgsql_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow10 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgsect As Xceed.Grid.GridControl
	Public WithEvents xgsect_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow11 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgsub As Xceed.Grid.GridControl
	Public WithEvents xgsub_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow12 As Xceed.Grid.ColumnManagerRow
	Public WithEvents xgrel As Xceed.Grid.GridControl
	Public WithEvents xgrel_drt As Xceed.Grid.DataRow
	Public WithEvents ColumnManagerRow13 As Xceed.Grid.ColumnManagerRow
#End Region

	''' <summary>
	''' db is Public, unlike the other state fields, so code outside the form can read or assign it.
	''' </summary>
	Public db As AQTDatabase
	Private dbg As AQTDBGroup
	''' <summary>
	''' Both change flags start as False by Boolean default, so a newly constructed form reports no
	''' changes until code sets them.
	''' </summary>
	Public somethingchanged As Boolean
	Private filechanged As Boolean
	Private actionid As Short
	Private objtype As String
	Private numparms As Short
	
	Private currentgrid As Xceed.Grid.GridControl
	
	
	''' <summary>
	''' VB runs these New initializers after MyBase.New and before InitializeComponent, so all four
	''' aqtxref objects already exist by the time any designer-created control is set up.
	''' </summary>
	Private xref_type As New aqtxref
	Private xref_datatype As New aqtxref
	Private xref_special As New aqtxref
	Private xref_comp As New aqtxref
	
	''' <summary>
	''' The explicit False matches the Boolean default, so this initializer adds no behaviour of its
	''' own.
	''' </summary>
	Private loading_act As Boolean = False

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call; on the finalizer path other managed
		' objects may already be finalized, so components is left untouched.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs on both paths so the Form can release its window handle and child
		' controls.
		MyBase.Dispose(Disposing)
	End Sub
	
End Class
