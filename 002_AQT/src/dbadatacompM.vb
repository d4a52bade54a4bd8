' Declares the controls and private state of a Windows Forms dialog: script, diff, batch and
' selection menu items, a context menu, report and script combo boxes, a log-file panel with its
' text box and buttons, and several check boxes. It also holds two Collection fields, an options
' value, a set of Boolean flags, an Xceed GridSelection and an integer height. Because every
' control field is declared WithEvents, methods of the class can attach to its events with Handles
' clauses instead of AddHandler calls.
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports Xceed.Grid.Export
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Editors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class dbadatacompM
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields can be assigned a new control at run time, and any Handles clauses then
    ''' follow the new instance automatically.
    ''' </summary>
    Friend WithEvents menscriptU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menscriptI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menscriptD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mendiff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkreset As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menretain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chktabs As System.Windows.Forms.CheckBox
    Friend WithEvents menlast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbshowrpt As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbrunscript As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbshowscript As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mengselall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkscriptstop As System.Windows.Forms.CheckBox
    Friend WithEvents pnlresync As System.Windows.Forms.Panel
    Friend WithEvents btnsellog As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtlog As System.Windows.Forms.TextBox
    Friend WithEvents chklogerrs As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnlogview As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menbatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menmarksel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menselsep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menmarkunsel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menselmarked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menunsel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mengselnone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlbot As System.Windows.Forms.Panel

    ''' <summary>
    ''' The two schema collections are separate fields of the same type, and each holds Nothing
    ''' until it is assigned.
    ''' </summary>
    Private schema1_coll As Collection
    Private schema2_coll As Collection
    ''' <summary>
    ''' The compare options are held in a field of type datacomp_options_type.
    ''' </summary>
    Private base_compopt As datacomp_options_type
    ''' <summary>
    ''' These Boolean fields start as False until code sets them.
    ''' </summary>
    Private loading_grid As Boolean
    Private loading_option_grid As Boolean
    Private running_compare As Boolean
    Private target_coll_needs_refreshing As Boolean
    Private form_loaded As Boolean
    Private has_been_paused As Boolean

    ''' <summary>
    ''' The GridSelection field is Nothing until it is assigned.
    ''' </summary>
    Private xgsel As GridSelection
    ''' <summary>
    ''' This height field starts at zero until it is set.
    ''' </summary>
    Private statmsgheight As Integer
End Class
