' Declares a form that becomes an MDI child of dbamdi and holds the designer-declared controls
' (buttons, combo box, check box, two status strips with seven status labels, and numbered
' context-menu items with separators) along with state for an Xceed grid view. The constructor
' builds the controls, attaches the form to its parent, shows the parent and then runs
' Form_Initialize_Renamed, in that order. Several public flags and arrays here are left open for
' other code to read and set, while the Dim fields are private to the class.
Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' dbamdi comes from My.Forms, the default instance, so every dbadata created this way
		' shares the same parent window.
		Me.MdiParent = My.Forms.dbamdi
		My.Forms.dbamdi.Show()
		' Runs only after InitializeComponent and the MdiParent link, so the initialization code
		' can already use the controls and the parent window.
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Designer components are released only on an explicit Dispose; when Disposing is False,
		' managed objects are left untouched.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form's cleanup runs in both cases, so its own resources are freed whichever way
		' disposal was reached.
		MyBase.Dispose(Disposing)
	End Sub
	Public WithEvents comsel As System.Windows.Forms.Button
	Public WithEvents chknew As System.Windows.Forms.CheckBox
	Public WithEvents comrel As System.Windows.Forms.Button
	Public WithEvents cmbrel As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents statinfo1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo3 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo4 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo5 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo6 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo7 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statinfo As System.Windows.Forms.StatusStrip
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents lblmsg As System.Windows.Forms.Label
    Public WithEvents _menrowu_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menrowu_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menrowu_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menrowu_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menrowu_4 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents o As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _menfr_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menufc As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menufr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents qv As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menhidecol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menundoh2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menundoha2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents c As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mensel_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mensel_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _mensel_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents q1 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents menc3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents D As System.Windows.Forms.ToolStripSeparator
	Public WithEvents menfilt As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents xd As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _menshowval_0 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menshowval_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _menshowval_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents menx As System.Windows.Forms.ToolStripSeparator
	Public WithEvents menval As System.Windows.Forms.ToolStripMenuItem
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
#End Region

#Region "item_objects"
    'This code contains variable declarations for extend aqt dataview object

	Public dbadata_refresh As Boolean = False 'vy7 has script been run on data table
	''' <summary>
	''' Starts True while the form is being constructed, so handlers that fire during setup can tell
	''' setup apart from user actions.
	''' </summary>
	Public loading_form As Boolean = True 'vy7
	Public is_external_file As Boolean = False 'vy7 v723

	Dim FINDMSG As String = "Find in grid"

	''' <summary>
	''' VB array bounds are inclusive, so this holds 41 columns, indices 0 to 40, each Nothing until
	''' assigned.
	''' </summary>
	Public key_column(40) As Xceed.Grid.Column

	''' <summary>
	''' Also sized to 41 entries, 0 to 40, each Nothing until assigned, so callers must test before
	''' using a string.
	''' </summary>
	Public ind_name(40) As String

	''' <summary>
	''' Starts empty, meaning no search column has been chosen yet.
	''' </summary>
	Dim searchcol As String = ""

    ''' <summary>
    ''' Created once with the form, so the same spacer row instance is reused for the form's
    ''' lifetime.
    ''' </summary>
    Private m_spacerRow As New Xceed.Grid.SpacerRow 'vy7

    ''' <summary>
    ''' Default False, so fast scrolling is off until some code sets it.
    ''' </summary>
    Public scrolling As Boolean = False 'fast scroll variable

    ''' <summary>
    ''' Default False, so the form is not marked to close when it is created.
    ''' </summary>
    Public CloseForm As Boolean = False    'V735
    Dim windowname As String = "DataDisplay" ' V735
    Public InsertPasteRows As Boolean = False    ' V735.2.31

#End Region
End Class
