' Declares the fields of a Windows Forms form: references to its dialogs, menu items, tab page,
' panel, grids and toolbar buttons, plus state kept between its event handlers. Option Strict Off
' allows late binding and implicit narrowing conversions anywhere in this class, while Option
' Explicit On still requires every variable to be declared. The class is Partial, so these fields
' join the members of the other declarations of dbasql into one type.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Grid.Printing
Imports System.Threading
Imports Syncfusion.Shared
Imports Syncfusion.XlsIO
Imports Syncfusion.XlsIO.Implementation
Imports Syncfusion.XlsIO.Implementation.XmlSerialization
Imports Syncfusion.XlsIO.Implementation.CellStyles
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to these, and any event wiring
    ''' for them must use AddHandler.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgOpen As System.Windows.Forms.OpenFileDialog
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' WithEvents lets methods bind with Handles clauses, and assigning a new instance to the field
    ''' moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents menzin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menzout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents meneditopt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menindent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menblocksel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnmult As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menlog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menchglines As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menaddparm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menparmsT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents pnlparms As System.Windows.Forms.Panel
    Friend WithEvents btnpnlmore As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menrowsi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menrowsd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stattran2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents menruncurr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menvw As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Class-level fields start at the type's default until assigned: strings and object references
    ''' are Nothing, Booleans are False, and numeric fields are zero.
    ''' </summary>
    Private lastinsert As String
    Private curr_change_no As Integer
    Private max_change_no As Integer
    Private bypass_hist As Boolean
    Private changed_tablist As Boolean
    ''' <summary>
    ''' Short is 16-bit, so counters and positions typed this way cannot go beyond 32767, and going
    ''' past that raises an overflow exception.
    ''' </summary>
    Private histno As Short
    Private ctype_Renamed As String
    Private lstvaltype As String
    Private comvalsclicked As Boolean
    Private tlist As String
    Private slotno As Short
    Private sql_syntax As Boolean
    Private cols_sorted As Short
    ''' <summary>
    ''' Public fields can be read and replaced from outside the form, so their values can change
    ''' between this form's own calls.
    ''' </summary>
    Public dbasql_tab As QTab
    Public selected_col As QTabCol
    Private rownum As Short
    Private colno As Short
    Private debug_pos As Short
    Private wrapmode As Boolean
    Private linenumbers As Boolean
    Private Splitter As Boolean
    Private listboxesatbot As Boolean
    Public listboxpos As Short
    Public showdata As Boolean
    Private is_modified As Boolean
    Private get_sql_text_partial As Boolean
    Private dbtrans As Boolean
    Private actions_dbg As AQTDBGroup
    Private display_table_mode As Boolean
    Private runningquery As Boolean
    Private dbasql_return_parms As String
    ''' <summary>
    ''' Single holds about seven significant digits.
    ''' </summary>
    Private lastactivate As Single
    ''' <summary>
    ''' Unqualified Collection resolves to the Visual Basic Collection here, which indexes items
    ''' from 1 and can store them under string keys.
    ''' </summary>
    Private addedkeywords As Collection
    Private keywords_to_add As Collection
    Private getvals_column_type As String
    Public window_renamed As String
    Private text_prior_to_drop As String
    Friend sqlsess As sqlsession
    Friend sess_sql_changed As Boolean
    Friend gridno As Short
    Friend caption As String
    Friend sqlsessnum As Short
    ''' <summary>
    ''' Dim at class level declares Private fields, the same as the Private keyword.
    ''' </summary>
    Dim last_tab_created As System.Windows.Forms.TabPage
    Dim mult_logfile As String
    Dim tcfont As System.Drawing.Font
    Private SavingSession As Boolean
    Dim doing_line_move As Boolean
    Dim ContextPrevWord As String
    Dim UseIntellisense As Boolean
    Dim UseBlocksel As Boolean
    Dim cleargrids As Boolean
    Dim OpeningSession As Boolean
    Public db As AQTDatabase
    Public dbasql_num As Short
    Public dbasql_cmbdbs_changed As Boolean
    Public dbasql_dbadata As dbadata
    Public sbutt As ToolStripButton
    Public queryname_short As String
    Public queryname As String
    Public querytime As String
    Public querytimemsg As Boolean
    Public query_read_only As Boolean
    ''' <summary>
    ''' Because the editor position fields are Integer, they do not share the 16-bit limit of the
    ''' Short fields.
    ''' </summary>
    Public ed_sline As Integer
    Public edpos As Integer
    Public ed_eline As Integer
    Public ed_lchar As Integer
    Public ed_schar As Integer
    Public ed_lines As Integer
    Public ed_currline As Integer
    Public ed_currchar As Integer
    Public pass_where_sql As String
    Public button_id As String
    Public dbarow_Window_SQL As dbarownew
    Private GridLoading As Boolean
    Private elap As String


    ''' <summary>
    ''' Both current and last references to an Xceed grid are kept, so code can reach the previously
    ''' used grid after the current one changes.
    ''' </summary>
    Private current_xg As Xceed.Grid.GridControl
    Private current_grdSel As GridSelection
    Private last_xg As Xceed.Grid.GridControl
    Private created_tabs As Collection
    Private statsqlheight As Integer
    Private show_hex_value As Boolean
    Private IsInitialised As Boolean

    Private toollist As String
    Private default_toollist As String
    Private toolbar_id As String
    Private showcaption As Short

    Private toollist_edit As String
    Private default_toollist_edit As String
    Private toolbar_id_edit As String
    Private showcaption_edit As Short

    ''' <summary>
    ''' These toolbar buttons lack WithEvents, so their Click events can be handled only through
    ''' AddHandler.
    ''' </summary>
    Dim abortbutton As ToolStripButton
    Dim pausebutton As ToolStripButton

    Private QB As aqtQB

    ''' <summary>
    ''' This names the Visual Basic Collection explicitly, so no imported namespace can change which
    ''' Collection type it means.
    ''' </summary>
    Dim keywordlist As Microsoft.VisualBasic.Collection

    Dim contextvals_coltype As Short
    Dim contextvals_collen As Integer
    Dim doing_manual_context_open As Boolean
    Dim opt_enable_rlmode_on_Ctrl_Shift As Boolean
    Dim keywordlistIntell As Microsoft.VisualBasic.Collection

    Public retrieved_text As String

    Public retrieve_status As Boolean

    ''' <summary>
    ''' Typed as Object, so under Option Strict Off any member call on it is resolved at run time,
    ''' and a missing member fails only when that call runs.
    ''' </summary>
    Dim object_with_focus As Object

    ''' <summary>
    ''' These two Syncfusion coordinate points are declared as a pair of start and end points.
    ''' </summary>
    Dim old_ecselS As Syncfusion.Windows.Forms.Edit.Utils.CoordinatePoint
    Dim old_ecselE As Syncfusion.Windows.Forms.Edit.Utils.CoordinatePoint

    ''' <summary>
    ''' Both the current value and the previous value of ShowContextType are kept, so each can be
    ''' compared with the other.
    ''' </summary>
    Dim ContextType As ShowContextType
    Dim prevContextType As ShowContextType
    Private ShowSchemaDialog As Boolean
    Private DisplayFunction As Boolean
    Private EnquoteName As Boolean
    Private ColumnName As String
    ''' <summary>
    ''' A Const is fixed when the class is built, so every use of LSTMENU shares this exact text.
    ''' </summary>
    Private Const LSTMENU As String = "Add columns to SQL"
    Private collist_tab As QTab
End Class
