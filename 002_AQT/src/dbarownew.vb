' Holds the state of a designer-generated Windows form: a tool strip, status labels, a context
' menu with sort, view and font items, a database object, an Xceed grid with its combo-box and
' check-box editors, and flags and counters. Other parts of the class read and set these fields.
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports Xceed.Grid.Reporting  '-- printer methods
Imports System.Data.OleDb
Imports AQTADOX
Imports System.Drawing.Printing
Imports AqtInterface
Imports DiagramControl
Imports Microsoft.VisualBasic.FileIO
Imports Syncfusion.XlsIO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These two are declared without WithEvents, so no method can bind to their events through a
    ''' Handles clause; handlers would need AddHandler instead.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgOpen As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' WithEvents lets methods in any part of this partial class handle these controls' events
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents pictbut As System.Windows.Forms.Panel
    Friend WithEvents statupd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslType As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssl3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents cmsEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents stattran As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mensort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfonti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menfond As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Int16 holds at most 32767; assigning a larger Integer, such as a value of maxrow, raises an
    ''' OverflowException under Visual Basic's default checked conversions.
    ''' </summary>
    Private maxdatarow As Int16
    Private haverowid As Int16
    Private display_mode As Boolean
    Private display_mode_only As Boolean
    Private lstvaltype As String
    Private dbarow_f As System.Windows.Forms.Form 'the actual form to save
    Public db As AQTDatabase      'the db object
    Private dbarow_tabname_quoted As String       'name of the table or view
    Private dbarow_dbsactive As Boolean
    Private dbarow_dbname As String
    Private dbarow_caption As String
    Private dbarow_readonly As Boolean
    Public upmode As String
    Public upmoden As Short

    Private aqt_type As String
    Private rowno As Integer
    ''' <summary>
    ''' These are Integer, so they can hold row counts beyond the Int16 range of maxdatarow.
    ''' </summary>
    Private maxrow As Integer
    Private allow_update As Boolean
    Private has_auto_fields As Boolean
    Private got_pks As Boolean
    Private slotno As Int16
    Private oldpanelheight As Integer
    Private toollist As String
    Private default_toollist As String
    Private toolbar_id As String
    Private showcaption As Int16
    Private buttons_enabled As Boolean
    Public has_made_changes As Boolean

    Private qb As aqtQB
    Private tab As QTab

    Private beforeval As String
    ''' <summary>
    ''' A class-level Dim is Private in Visual Basic, so these fields are as hidden as the Private
    ''' ones above.
    ''' </summary>
    Dim ComboBox As Xceed.Editors.WinComboBox
    Dim chkBox As Xceed.Editors.WinCheckBox
    Dim Gridloading As Boolean
    Dim acceptsReturn As Boolean
    ''' <summary>
    ''' This stays Nothing until assigned, so code that reads it must allow for no row.
    ''' </summary>
    Private PreviousRow As Xceed.Grid.DataRow
    Private xgdata As Xceed.Grid.GridControl ' grid used to manipulate the data
    Private gridsel As GridSelection

    Private cellEdited As Boolean
    Public dosql As String
    Public dosql_parms As String

End Class
