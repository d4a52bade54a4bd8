' Declares the fields of one part of a partial, designer-marked Windows Forms class: its controls
' and its private state, with no executable code. Option Strict Off here allows late binding and
' implicit narrowing conversions in this file, while Option Explicit On still requires every
' variable to be declared. Controls declared WithEvents can have their events bound through
' Handles clauses, and the private fields hold grid selections, names, modes and Boolean flags
' that the class's methods share as state.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Edit.Implementation
Imports System.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class admcompare
    Inherits System.Windows.Forms.Form
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 and dlgSave are Public and lack WithEvents, so other types can reach them directly,
    ''' but their events cannot be bound with Handles clauses and would need AddHandler instead.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public dlgSave As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Friend limits these controls to the declaring assembly, and WithEvents means that assigning
    ''' a new control to a field detaches the Handles-bound handlers from the old one and attaches
    ''' them to the new one.
    ''' </summary>
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mendiff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents fprpt As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mensave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menopen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menbatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbresync As System.Windows.Forms.TabPage
    Friend WithEvents gb As System.Windows.Forms.GroupBox
    Friend WithEvents btnviewresync As System.Windows.Forms.Button
    Friend WithEvents btnselresync As System.Windows.Forms.Button
    Friend WithEvents txtresync As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents optresync3 As System.Windows.Forms.RadioButton
    Friend WithEvents optresync2 As System.Windows.Forms.RadioButton
    Friend WithEvents optresync1 As System.Windows.Forms.RadioButton
    Friend WithEvents gp2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkresyncD As System.Windows.Forms.CheckBox
    Friend WithEvents chkresyncC As System.Windows.Forms.CheckBox
    Friend WithEvents btnnone As System.Windows.Forms.Button
    Friend WithEvents btnall As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbresync As System.Windows.Forms.ComboBox
    Friend WithEvents lblchg As System.Windows.Forms.Label
    Friend WithEvents btngoto As System.Windows.Forms.Button
    Friend WithEvents btngotoR As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    Private gridselResults As GridSelection
    Private gridselDetail As GridSelection
    Private gridselSub As GridSelection
    Private objname As String
    Private disp_objname As String
    Private objname_plural As String
    Private schemamode As Boolean
    Private dbname As String
    Private has_schema As Boolean
    Private old_dbg As AQTDBGroup
    Private setting_up As Boolean
    Private doing_compare As Boolean

    Private objcomp As aqtobjcomp
    Private compare_objects_list As Collection

    Private gridLoading As Boolean 'special flag while grid is being inserted
    Private xgresultsLoading As Boolean

    ''' <summary>
    ''' selected_grid and selected_gridsel are separate fields, so nothing in the type keeps a grid
    ''' paired with its selection, and code that sets one has to set the other to match.
    ''' </summary>
    Private selected_grid As Xceed.Grid.GridControl
    Private selected_gridsel As GridSelection

    Private DefaultFilename As String
    ''' <summary>
    ''' As a Const, COMPAUTOSAVE is fixed at compile time and inlined where it is used, so it cannot
    ''' differ between instances or change at run time.
    ''' </summary>
    Private Const COMPAUTOSAVE As String = "ObjCompAutoSaveOpen"

End Class
