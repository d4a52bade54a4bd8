' Declares the fields of a Windows Forms form class that shows query results in an Xceed grid, and
' holds no methods. The fields cover dialogs and find-panel controls, references to database,
' query and helper objects, and SQL text pieces and strings. The rest are Boolean flags, counters
' and collections. Every field starts at its type's default value: Nothing, False or 0.
Imports Xceed.Grid
Imports Xceed.Grid.Columns
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These dialog fields are Public, so any code holding a reference to the form can read or
    ''' replace them, and each stays Nothing until something assigns it.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    Public dlgFont As System.Windows.Forms.FontDialog
    Public dlgColor As System.Windows.Forms.ColorDialog
    Public dlgPrint As System.Windows.Forms.PrintDialog
    Public dlgfontFont As System.Windows.Forms.FontDialog
    ''' <summary>
    ''' WithEvents lets methods handle these controls' events through Handles clauses, and assigning
    ''' a new object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents menopencsv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlfind As System.Windows.Forms.Panel
    Friend WithEvents txtfind As System.Windows.Forms.TextBox
    Friend WithEvents menfindp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsfind As System.Windows.Forms.ToolStrip
    Friend WithEvents tsfindc As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A Dim at class level declares a Private field, so every Dim field here is reachable only
    ''' from inside this class.
    ''' </summary>
    Dim group_header_text As String
    ''' <summary>
    ''' This is a Visual Basic Collection, whose items are indexed from 1, and it must be created
    ''' before items are added.
    ''' </summary>
    Public cellhighlights As Collection
    Public cellhighlight_onlyshow As Boolean
    Public rows_read As Integer
    Public db As AQTDatabase
    Public dbg As AQTDBGroup
    Public dbadata_dbname As String
    Dim AddedEditHandlers As Boolean
    Public dbadata_sql As String
    Public dbarow_window_open As Boolean
    Public dbarow_window As dbarownew
    Public showing_filter_window As Boolean
    Public aqtq As aqtdbinterface.aqtquery
    Public more_rows As Boolean
    Public startrow As Integer
    Public has_filter As Boolean
    Public fetching_data As Boolean
    Public dbadata_locked As Boolean
    Public dbadata_dbsactive As Boolean
    Public dbadata_dbasql As dbasql
    Public dbadata_dbagui As dbagui
    Public dbadata_rtime As String
    Public diagrec As String
    Public datacolno As Integer
    Dim queryname As String
    Dim querytime As String
    Public upd_mode As Boolean
    Public rowno As Integer
    Public sbutt As ToolStripButton
    Public sqlsave_entry As String
    Public prev_val As String
    Public wclause As String
    Public twoColourGrid As Boolean
    Dim queryparms_rel As Collection
    Public queryparms As Collection
    ''' <summary>
    ''' Short limits this counter to the range -32768 to 32767, so any value beyond that raises an
    ''' overflow.
    ''' </summary>
    Dim colno As Short
    Public hidden_cols As Collection
    Dim pivot_display As Boolean
    Dim mult_result_sets As Boolean
    Dim gridsel As GridSelection
    Dim gridselRel As GridSelection
    Dim QB As aqtQB
    Dim QOpt As QOptions
    Dim QBMainQuery As aqtQB
    Dim tab As QTab
    Public button_id As String
    Public aqtlic_coll As Collection
    Public groupcals As Collection
    Public groupcalsText As String
    Public groupcalsTxtRow As Boolean
    Public groupcalsShowWhenCollapsed As Boolean
    Dim applyingLayout As Boolean
    Dim sorting As Boolean
    Public stylesheet As String
    Public reapply_colwidths_on_refresh As Boolean
    Dim abortbutton As ToolStripButton
    Dim pausebutton As ToolStripButton
    Dim hasfilter As Boolean
    Dim oldpanelheight As Integer
    Dim xml_node_name As String
    Dim font_change_amount As Short
    Dim aqtp As AQTParms
    Dim dbadata_retrieved As Boolean
    Dim dbadata_button_caption As String
    Dim dbadata_elap As String
    ''' <summary>
    ''' Friend makes these fields visible to any code in the same assembly but not outside it.
    ''' </summary>
    Friend qinfo As query_info
    Private m_filterRow As FilterRow
    Private m_fillingGrid As Boolean
    Private m_showGridFilter As Boolean
    Dim show_related As Boolean
    ''' <summary>
    ''' This field holds a reference to another instance of this same form class, so two forms can
    ''' refer to each other through it.
    ''' </summary>
    Dim linked_form As dbadata
    Dim lastrow_key As Integer
    Dim is_retrieved_display As Boolean
    Dim layout_file As String
    Dim layout_fileV8 As String
    Dim default_layout As Boolean
    Dim show_layout As Boolean
    Dim have_applied_layout As Boolean
    Dim sql_done_split As Boolean
    Dim sql_changed_columns As Boolean
    Dim sql_newquery As Boolean
    Dim sql_part1 As String
    Dim sql_part2 As String
    Dim sql_part3 As String
    Dim sql_where As String
    Dim added_keycol As Boolean
    Dim allow_update As Boolean
    Dim sortcoltype As String
    Dim update_sql As String
    Dim srn As Boolean
    Dim ind_num As Short
    Dim got_colinfo As Boolean
    Dim slotno As Short
    Dim got_auto_cols As Boolean
    Dim auto_col_list As String
    Dim save_leftpos As Short
    Dim has_pending_changes As Boolean
    Dim basemsg As String
    Dim key_is_unique As Boolean
    Dim toollist As String
    Dim default_toollist As String
    Dim toolbar_id As String
    Dim showcaption As Short
    Dim sgRangeColPos As Integer
    Dim sgRangeRowPos As Integer
    Dim gridinfo As aqtsqlgridinfo
    Dim do_not_delete As Boolean
    Public grid_varh As Boolean
    Private cell As Xceed.Grid.Cell
    Private currCellIndex As Integer
    Private CancelEdit As Boolean
    Private PasteRows As Boolean
    Private ShowAllRowsOpt As Boolean
    Private colClick As Boolean
    Private FindHighlight As Boolean
    Public num_parms As Short
    Private RowAdded As Boolean
    ''' <summary>
    ''' With the default comparer, the keys of this Dictionary are case-sensitive, and Add throws if
    ''' the key is already present.
    ''' </summary>
    Private values As Dictionary(Of String, Object)
    Private rowinsert As Boolean
    Private m_textrow As TextRow
    Private DoingGetMoreRows As Boolean
    Dim HideAllColsWhere As String
    ''' <summary>
    ''' This session field is Friend and paired with a Short, which limits the session number to the
    ''' Int16 range.
    ''' </summary>
    Friend datasess As datasession
    Friend datasessnum As Short
    Dim HaveExporterdLinkedGrid As Boolean
    Dim AreExportingLinkedGRid As Boolean
    Private qinforel As query_info
    Private grid_style_changed As Boolean
End Class
