' Declares the designer-managed half of a Windows Forms child window: the toolbar, split panes,
' editor, context menus, status labels and timer, wired for events, plus state fields shared with
' the rest of the partial class. The constructor builds the controls, attaches the form to the
' application's MDI parent and shows that parent, then runs further initialization. Dispose
' releases the component container before handing off to the base form.
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.Win32
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports gpcrutines
Imports System.Threading
Imports Syncfusion.Windows.Forms
Imports Xceed.Grid
Imports Xceed.Editors
Imports sdesktop
Imports System.Collections.Generic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class admmon
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls declared WithEvents let handlers elsewhere in the partial class bind with Handles
    ''' clauses; ToolTip1 lacks WithEvents, so its events cannot be handled that way.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtfilter As System.Windows.Forms.TextBox
    Public WithEvents _combutt_2 As System.Windows.Forms.Button
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ec As Syncfusion.Windows.Forms.Edit.EditControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlbutt As System.Windows.Forms.Panel
    Friend WithEvents conitems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cons1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents conc1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents conr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents conb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents concust As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mentbcust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menauto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menautos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents statauto As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statdb As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stattime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents congrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents conSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents conCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents coned As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menedselall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menedcopy As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Both references start as Nothing and must be assigned before any code that uses them runs.
    ''' </summary>
    Public db As AQTDatabase
    Public dbg As AQTDBGroup

    Public butt As System.Windows.Forms.ToolStripButton
    Private entryno As Short
    Public action_no As String
    Public sbutt As ToolStripButton
    Public admmon_dbs_changed As Boolean
    Dim xgmon_sorting As Boolean
    Dim setting_up_window As Boolean
    Public dbs_closed As Boolean
    Public button_id As String
    Dim toollist As String
    Dim default_toollist As String
    Dim toolbar_id As String
    Dim showcaption As Short
    Dim adm As admobj
    Dim admbot As admobj
    Dim admdet As admobj
    Dim gridwithfocus As Xceed.Grid.GridControl
    Dim ec_hasfocus As Boolean
    Dim previtem As Object
    Dim actno_being_displayed As Short
    Dim abortbutton As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' This is the only field with an explicit initializer; the other Boolean fields default to
    ''' False and the numeric fields to zero anyway.
    ''' </summary>
    Dim xgmon_loading As Boolean = False
    Dim refresh_interval As Long
    Dim refresh_interval2 As Long
    Dim refresh_count As Long
    Dim auto_secs As Long
    ''' <summary>
    ''' The four GridSelection references start as Nothing until assigned elsewhere in the class.
    ''' </summary>
    Dim xgmon_gridsel As GridSelection
    Dim xgdet_gridsel As GridSelection
    Dim xgbot_gridsel As GridSelection
    Dim gridsel_withfocus As GridSelection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base Form must be constructed before InitializeComponent creates the child controls
        ' and adds them to it.
        MyBase.New()
        InitializeComponent()
        ' My.Forms.dbamdi yields the default instance of that form, creating it on first access.
        ' Assigning it as MdiParent makes this window a child inside it, and Windows Forms throws
        ' if that form is not an MDI container.
        MdiParent = My.Forms.dbamdi
        My.Forms.dbamdi.Show()
        ' This runs last, so it can rely on the controls existing and the MDI parent already being
        ' set.
        Form_Initialize_Renamed()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False when the call comes from the finalizer, so the managed components are
        ' released only on an explicit dispose.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own handle and controls are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub

End Class
