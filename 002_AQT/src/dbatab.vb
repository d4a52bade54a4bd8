Imports Syncfusion.Windows.Forms.Edit
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms
Imports System.Runtime.InteropServices
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Grid.Reporting
Imports Microsoft.VisualBasic.Devices
Imports Xceed.Grid.Editors
Imports System.Threading
Imports System.Drawing.Printing
Imports Xceed.Editors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because the class is Friend, these Public dialog and tooltip fields can only be reached from
    ''' code in the same assembly. Each one stays Nothing until an instance is assigned to it, so
    ''' any code that uses them must run after that assignment.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgOpen As System.Windows.Forms.OpenFileDialog
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    Public dlgFont As System.Windows.Forms.FontDialog
    Public dlgColor As System.Windows.Forms.ColorDialog
    Public dlgPrint As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' Under WithEvents, assigning a new object to one of these fields detaches the Handles-bound
    ''' handlers from the old object and attaches them to the new one. Setting a field to Nothing
    ''' leaves its handlers with no source.
    ''' </summary>
    Friend WithEvents menmansess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menacttest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlfilter As System.Windows.Forms.Panel
    Friend WithEvents pnlfilterS As System.Windows.Forms.Panel
    Friend WithEvents menmap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mendellicuser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menlicsep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menshowlicusers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menopencsv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menmerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stattran As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mentrans As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mencomm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menroll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mencmline As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Until they are assigned, String and object fields in this block are Nothing, Boolean fields
    ''' are False and Short fields are 0. Readers must allow for these defaults.
    ''' </summary>
    Private gridclicked As String
    Public db As AQTDatabase
    Public db_group As AQTDBGroup
    Private detail1_id As String
    Private detail2 As String
    Private detail3 As String
    Private detail2_id As String
    Public detail1 As String
    Private gotfocus_Renamed As Boolean        'Whether the form is in focus already
    Public switchdb As String            'Whether taking a switch database option
    Public selectednode As TreeNode
    Private selectedobjtype_node As TreeNode
    ''' <summary>
    ''' datamaxcol is a Short, so it holds -32768 to 32767. Under VB's default overflow checking,
    ''' assigning an Integer above 32767, such as 40000, throws OverflowException.
    ''' </summary>
    Public datamaxcol As Short
    Private current_objtype As String
    Private search_string As String
    Public sbutt As System.Windows.Forms.ToolStripButton
    Public button_id As String
    Private disp_tabcont As Boolean        'Whether to add tabs on data display
    Private menu2_tabtype As Boolean        'Tabcontents when dbs gets selected
    Private blnDbatab_load As Boolean
    Private do_not_do_filter As Boolean    'Whether to do filter (tabcont changed).
    Private has_tb2_items As Boolean
    Private show_adm As Boolean

    Private showpref As Boolean
    ''' <summary>
    ''' flexdata_queryno is a Short, so any Integer assigned to it must fit the range -32768 to
    ''' 32767.
    ''' </summary>
    Private flexdata_queryno As Short
    Private doing_rowcolchange As Boolean
    Private txtfilter_hasfocus As Boolean
    Private changing_filter As Boolean
    Private changing_filterS As Boolean
    Public fav_displayed As Boolean
    Private fav_rebuild As Boolean
    Private explorer_displayed As Boolean
    Private objsearch_displayed As Boolean
    Private middle_grid_has_schema_name As Boolean
    ''' <summary>
    ''' xgtab_display and old_xgtab_display share the Short type. A value can therefore be copied
    ''' from one to the other without conversion or overflow.
    ''' </summary>
    Private xgtab_display As Short
    Private old_xgtab_display As Short
    ''' <summary>
    ''' middle_grid_display_type is Public, so code elsewhere in the assembly can change it. This
    ''' form does not control every write to it.
    ''' </summary>
    Public middle_grid_display_type As Short
    Private query_displayed As Boolean

    Private loading_grid As Boolean

    ''' <summary>
    ''' These fields hold references to Xceed grid cell objects, not copies of their contents.
    ''' Changes made through the grid show up through these fields as well.
    ''' </summary>
    Private xgtab_cell As Xceed.Grid.Cell
    Private xgdata_cell As Xceed.Grid.Cell

    Private tv_objtype As String
    Private tv_refreshing As Boolean
    Private tv_reloading As Boolean


    ''' <summary>
    ''' ObjTree, ObjList and ObjListEntry are Public, so other code in the assembly can replace
    ''' them. All three are Nothing until assigned.
    ''' </summary>
    Public ObjTree As AQTCfgObjTree
    Public ObjList As AQTCfgObjList
    Public ObjListEntry As AQTCfgObjListEntry

    ''' <summary>
    ''' ObjDetail and ObjDetailR are declared with the same type. Either field can hold any object
    ''' the other can hold.
    ''' </summary>
    Private ObjDetail As AQTCfjObjDetail
    Private ObjDetailR As AQTCfjObjDetail
    Private ObjDetailEntry As AQTCfgObjDetailEntry

    Private xgtab_objtype As String
    Private xgdata_objtype As String
    Private menu2_otype As String
    Public Tname As String
    Public creator As String
    Public fullname As String
    Public tname_id As String
    Public creator_id As String
    Public tname_id2 As String

    Private cmbtab_Visible As Boolean       'Show cmbtab for RDBMS/MS-Access
    Private selected_node As TreeNode

    Private toollist As String
    Private default_toollist As String
    Private toolbar_id As String
    Private showcaption As Short

    'Admin toolbar storage
    Private toollist_admin As String        'Initially process only
    Private default_toollist_admin As String
    Private toolbar_id_admin As String

    Private showcaption_admin As Short
    Private dropdown_style_admin As Short

    'Explorer toolbar storage
    Private toollist_exp As String          'Initially processing exp only
    Private toolbar_id_exp As String

    Private donotgetdata As Boolean            'do not reselect, all in one action 

    Private xgtab_gridsel As GridSelection   'Stored grid selection
    Private xgdata_gridsel As GridSelection  'Stored grid selection

    Private tsexp_has_items As Boolean

    ''' <summary>
    ''' abortbutton and pausebutton are declared without WithEvents. Any click handling for them has
    ''' to be attached with AddHandler rather than a Handles clause.
    ''' </summary>
    Private abortbutton As System.Windows.Forms.ToolStripButton
    Private pausebutton As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' selected_chart refers to a ChartControl instance. Code that uses it must first check that it
    ''' has been assigned, since it starts as Nothing.
    ''' </summary>
    Private selected_chart As Xceed.Chart.ChartControl  'Which chart to handle
    Private xcchart_showing_system_chart As Boolean

    Private Chart_not_found As String

    Private prevnode_tv As TreeNode
    Private prevnode_tvfav As TreeNode
    Private prevnode_tvquery As TreeNode

    Private displayfont As System.Drawing.Font
    Private displayrowheight As Integer

    ''' <summary>
    ''' The class is Friend, so declaring dbsess as Friend gives it the same reach as the Public
    ''' fields: it is visible to code in the same assembly only.
    ''' </summary>
    Friend dbsess As DBsession

    Private cmbdbs_visible As Boolean
    ''' <summary>
    ''' dbsessnum is a Short, so its value must fit -32768 to 32767.
    ''' </summary>
    Friend dbsessnum As Short
    Private SavingSession As Boolean

End Class
