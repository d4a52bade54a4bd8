Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbagui
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public dlgOpen As System.Windows.Forms.OpenFileDialog
	Public dlgSave As System.Windows.Forms.SaveFileDialog
	Friend WithEvents mentotals As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menrename As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents chkQualCol As System.Windows.Forms.CheckBox
	Friend WithEvents menrownum As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents menunprev As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menunnext As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents menunadd As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menunrem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents chktypes As System.Windows.Forms.CheckBox
	Friend WithEvents chkdesc As System.Windows.Forms.CheckBox
	Friend WithEvents chksortcols As System.Windows.Forms.CheckBox
	Friend WithEvents mengby As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mencleargrids As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menunsql As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents scunion As System.Windows.Forms.SplitContainer
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents btnUnRBrakD As System.Windows.Forms.Button
	Friend WithEvents btnUnRBrak As System.Windows.Forms.Button
	Friend WithEvents btnUnLBrakD As System.Windows.Forms.Button
	Friend WithEvents btnUnLBrakI As System.Windows.Forms.Button
	Friend WithEvents btnUnDel As System.Windows.Forms.Button
	Friend WithEvents btnUnAddFile As System.Windows.Forms.Button
	Friend WithEvents btnUnAdd As System.Windows.Forms.Button
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents lblunioncols As System.Windows.Forms.Label
	Friend WithEvents statdb As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents statunion As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents btnundown As System.Windows.Forms.Button
	Friend WithEvents btnunup As System.Windows.Forms.Button
	Friend WithEvents btnungoto As System.Windows.Forms.Button
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents chk_type_other As System.Windows.Forms.CheckBox
	Friend WithEvents chk_type_view As System.Windows.Forms.CheckBox
	Friend WithEvents chk_type_sel As System.Windows.Forms.CheckBox
	Friend WithEvents chk_type_selinto As System.Windows.Forms.CheckBox
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents txttop As System.Windows.Forms.TextBox
	Friend WithEvents chktop As System.Windows.Forms.CheckBox
	Friend WithEvents chk_use_with As System.Windows.Forms.CheckBox
	Friend WithEvents chkwith_collist As System.Windows.Forms.CheckBox
	Friend WithEvents txtinitial As System.Windows.Forms.TextBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents txtfetch As System.Windows.Forms.TextBox
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkformcase As System.Windows.Forms.CheckBox
	Friend WithEvents chkshowcorrelfirst As System.Windows.Forms.CheckBox
	Friend WithEvents lblmsg As System.Windows.Forms.Label
	Friend WithEvents chkcommacols As System.Windows.Forms.CheckBox
	Friend WithEvents txtcolfilter As System.Windows.Forms.TextBox
	''' <summary>
	''' A Windows Forms timer raises Tick on the UI thread. Its handler may touch this form's
	''' controls directly, but the form does not respond while the handler runs.
	''' </summary>
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents gbparms As System.Windows.Forms.GroupBox
	Friend WithEvents gpcomm As System.Windows.Forms.GroupBox
	Friend WithEvents chkcomm As System.Windows.Forms.CheckBox
	Friend WithEvents lblcomm As System.Windows.Forms.Label
	Friend WithEvents txtcomm As System.Windows.Forms.TextBox
	Friend WithEvents btnaddparm As System.Windows.Forms.Button
	Friend WithEvents btndelparm As System.Windows.Forms.Button
	Friend WithEvents btnmodparm As System.Windows.Forms.Button
	Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
	Friend WithEvents conec As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menline As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents menwrap As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents tbvw As System.Windows.Forms.TabPage
	''' <summary>
	''' The diagram control and its model are both WithEvents, so Handles clauses can bind to either
	''' one. Assigning a new model object here moves the model's handlers to it.
	''' </summary>
	Friend WithEvents diag As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
	Friend WithEvents diagmodel As Syncfusion.Windows.Forms.Diagram.Model
	Friend WithEvents pnlvw As System.Windows.Forms.Panel
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents btnvwout As System.Windows.Forms.Button
	Friend WithEvents btnvwin As System.Windows.Forms.Button
#End Region

''' <summary>
''' Private, so code outside this class reaches the query tabs only through this class's own
''' members.
''' </summary>
Private QBall As aqtQBall 'the object that holds all query tabs (aqtQB objects)
''' <summary>
''' Class-level Dim is Private. As a Short this holds -32768 to 32767, and assigning a tab number
''' past 32767 raises an overflow error instead of wrapping.
''' </summary>
Dim QBAll_current As Short 'the current query tab being displayed
Dim sql_newsql As String 'the new sql returned after an add, mod, del join
Dim sql_newtab As QTab 'the new QTab returned after a new tab is created
Dim opt_chgtabs As Boolean 'boolean used to not trap changes to cmbtabs when loading or refreshing forms
Dim querytabnum As Short 'current tab that options are being viewed or defined
Dim selectedjoin As QJoin 'the join being modified
''' <summary>
''' Also a Short, so values above 32767 overflow.
''' </summary>
Public dbagui_num As Short 'assigned number of the class instance
Dim mousedown_Renamed As Boolean 'used for determining if and object has been moved
''' <summary>
''' Int32 matches the X and Y of MouseEventArgs, so the coordinates are stored without conversion.
''' </summary>
Dim mousex As Int32 'x,y coordinates
Dim mousey As Int32
Dim newtab_querytabnum As Short 'the querytabnum of a new table being created
''' <summary>
''' String fields start as Nothing, not as an empty string. The VB = "" test and Len treat Nothing
''' as empty, but calling a String method on it throws NullReferenceException.
''' </summary>
Public queryname As String 'name of the current query
Public querytime As String 'modtime of the currently opened query (formatted date/time variants)
''' <summary>
''' Boolean fields start False without any initializer, so the default stated here comes from the
''' language alone.
''' </summary>
Public query_read_only As Boolean 'set to FALSE (default) but set to TRUE if the query file is read-only
Dim sql_syntax As Boolean 'returns TRUE if the SQL is syntatically correct in the dbam; boolean
Public dbasql_form As dbasql 'The current active dbasql form
Public dbadata_form As dbadata 'The current active dbadata form
Public query_source As String 'Whether the data source is the database or external table
Public dbagui_seltab As QTab 'picks the currently selected tab   Recently moved from Form_load
Public sql_startjoin As QTabCol
Public sql_startjoin_txtbox As System.Windows.Forms.Label
Public sql_startjoin_form As dbaguitab
''' <summary>
''' A Microsoft.VisualBasic Collection is 1-based, so the first item is at index 1 and index 0
''' raises an error. This field is Nothing until a New Collection is assigned.
''' </summary>
Private queryinfo_line_coll As Collection
Public db As AQTDatabase

' New Design
Public dbsactive As Boolean
Public dbname As String
Public query_sql As String
Public sql_modified As Boolean
Public viewowner As String
'Update Database versus export design
Public sbutt As ToolStripButton

Public coledit As Boolean
Dim QB As aqtQB 'needed to load the form in Form_load

Dim Qopt As QOptions

'unions - unions have their own drives - think this is better than making necessary changes to xgcols etc.
'should add an extra column to unions - QTab
Dim xgtabs_loading As Boolean 'replacement for lstunion and lstunioncols. Also used for linkages.
''' <summary>
''' There is one flag per grid, so setting one leaves the others unchanged. All of them start False.
''' </summary>
Dim xgjoins_loading As Boolean
Dim xgunion_loading As Boolean
Dim lstcols_loading As Boolean
Dim xgcols_loading As Boolean
Dim xgwhere_loading As Boolean
''' <summary>
''' These Xceed TextRow references are Nothing until a row is created and assigned.
''' </summary>
Dim xgcols_footer As Xceed.Grid.TextRow
Dim xgwhere_footer As Xceed.Grid.TextRow
Public button_id As String 'id of button that was clicked
''' <summary>
''' Not WithEvents, so keeping a grid here binds none of its events; it is only a reference.
''' </summary>
Dim current_xg As GridControl 'this tells which is the last active gridcontrol
Dim current_grdSel As GridSelection  'needed to support cut-n-paste
Public dbarow_Window_GUI As dbarownew
Public dbagui_dbadata As dbadata
''' <summary>
''' Starts False by the language default for Boolean, not by any assignment in these declarations.
''' </summary>
Private GridLoading As Boolean 'User defined that is sets to false when the form first opens - used for disabling
Private DisplayQueryResultsOnThisWindow As Boolean
Dim changing_checkedstate As Boolean
''' <summary>
''' Also a 1-based Collection, and also Nothing until assigned.
''' </summary>
Dim stmt_type_chkboxes As Collection
Dim setting_options As Boolean
''' <summary>
''' Nothing until assigned, like the other String fields.
''' </summary>
Dim passed_sql As String
Dim toollist As String
Dim default_toollist As String
Dim toolbar_id As String
Dim showcaption As Short
Dim optsql_gui_width As Integer
Dim optsql_gui_height As Integer

''' <summary>
''' Holds another instance of this same form type. It is Nothing unless set, so code that follows it
''' has to test for Nothing first.
''' </summary>
Public parent_window As dbagui
Public parent_QTab As QTab
Public init_window As Boolean
Public union_show_full_sql As Boolean
''' <summary>
''' This is a separate field from db, so the two can refer to different AQTDatabase objects. No
''' declaration here ties them together.
''' </summary>
Public rundb As AQTDatabase
Public rundb_dbname As String

''ADDED for icon bar
Private ToolTipForm As dbaguitab
''' <summary>
''' Not WithEvents, so a click on this button reaches code only through AddHandler.
''' </summary>
Private abortbutton As ToolStripButton
Friend qbsess As qbsession 'pointer to internal session control variables
Friend sess_sql_changed As Boolean 'session variables
''' <summary>
''' Also a Short, limited to 32767.
''' </summary>
Friend gridno As Short
Friend caption As String
Friend qbsessnum As Short 'session number
''' <summary>
''' A plain reference as well, with no event binding.
''' </summary>
Private last_xg As Xceed.Grid.GridControl
Private last_tab_created As System.Windows.Forms.TabPage 'last tab created
Private opened_sessnum As Integer
''' <summary>
''' System.Drawing.Font holds a GDI handle and is IDisposable, so replacing this reference does not
''' by itself release the old font.
''' </summary>
Dim tcfont As System.Drawing.Font
Private SavingSession As Boolean
Dim vwopt As ModVisWhere.vwOptions
''' <summary>
''' Friend access lets any type in this assembly read or replace this form reference.
''' </summary>
Friend fvw As dbaviswhere 'There is no other vw form so it is not an array
Private has_checkBox_activating_event As Boolean
' End of New Design
End Class
