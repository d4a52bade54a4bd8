' Defines a Windows Forms dialog, split across partial class files, that holds its buttons, combo
' boxes, check boxes, text boxes, group boxes, tab pages and a tree view as fields. The
' constructor builds the designer layout first and then loads ten text boxes into two ordered
' collections, five for column types and five for column functions. Code can then reach each text
' box by position instead of by field name. Dispose releases the designer component container
' before handing off to the base form.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Grid
Imports System.Management

Partial Friend Class dbaload
        Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created once per form instance as a standalone Xceed grid text row; it is not attached to
    ''' any grid here.
    ''' </summary>
    Dim trSource As New Xceed.Grid.TextRow
    ''' <summary>
    ''' Holds txtcoltype1 to txtcoltype5 in that order; a VB Collection indexes from 1, so item 3 is
    ''' txtcoltype3.
    ''' </summary>
    Dim coltypes As New Collection
    ''' <summary>
    ''' Parallel to coltypes: the same index in both collections refers to the same slot, so
    ''' colfuncs(2) pairs with coltypes(2).
    ''' </summary>
    Dim colfuncs As New Collection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.  Add relavent items to arrays
        coltypes.Clear()
        coltypes.Add(txtcoltype1)
        coltypes.Add(txtcoltype2)
        coltypes.Add(txtcoltype3)
        coltypes.Add(txtcoltype4)
        coltypes.Add(txtcoltype5)
        ' Filled in the same order as coltypes to keep the two collections aligned by position.
        colfuncs.Clear()
        colfuncs.Add(txtcolfunc1)
        colfuncs.Add(txtcolfunc2)
        colfuncs.Add(txtcolfunc3)
        colfuncs.Add(txtcolfunc4)
        colfuncs.Add(txtcolfunc5)

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The component container is released only on an explicit Dispose call, not during
        ' finalization, while the base form is disposed in both cases.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses; names with
    ''' a numeric suffix, such as _comload_0 and _comload_1, are separate independent fields.
    ''' </summary>
    Public WithEvents _comload_0 As System.Windows.Forms.Button
    Public WithEvents _comload_1 As System.Windows.Forms.Button
    Public WithEvents comexit As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comscript As System.Windows.Forms.Button
    Public WithEvents framebut As System.Windows.Forms.Panel
    Public WithEvents chkcreate As System.Windows.Forms.CheckBox
    Public WithEvents comrefresh As System.Windows.Forms.Button
    Public WithEvents _cmbtable_0 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbdbs_0 As System.Windows.Forms.ComboBox
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents tvsource As System.Windows.Forms.TreeView
    Public WithEvents _comsel_1 As System.Windows.Forms.Button
    Public WithEvents _cmbdbs_1 As System.Windows.Forms.ComboBox
    Public WithEvents _cmbtable_1 As System.Windows.Forms.ComboBox
    Public WithEvents chksametab1 As System.Windows.Forms.CheckBox
    Public WithEvents chksametab2 As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents _frm_2 As System.Windows.Forms.GroupBox
    Public WithEvents txtquery As System.Windows.Forms.TextBox
    Public WithEvents _cmbdbs_2 As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents _frm_3 As System.Windows.Forms.GroupBox
    Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents comreset As System.Windows.Forms.Button
    Public WithEvents _comabove_0 As System.Windows.Forms.Button
    Public WithEvents _comabove_2 As System.Windows.Forms.Button
    Public WithEvents Comdef As System.Windows.Forms.Button
    Public WithEvents _comssel_0 As System.Windows.Forms.Button
    Public WithEvents _comssel_1 As System.Windows.Forms.Button
    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents _chkmode_1 As System.Windows.Forms.CheckBox
    Public WithEvents chkscript As System.Windows.Forms.CheckBox
    Public WithEvents _chkmode_0 As System.Windows.Forms.CheckBox
    Public WithEvents txtkey As System.Windows.Forms.TextBox
    Public WithEvents comkey As System.Windows.Forms.Button
    Public WithEvents cmbmode As System.Windows.Forms.ComboBox
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents FramePlus1 As System.Windows.Forms.GroupBox
    Public WithEvents chkreview As System.Windows.Forms.CheckBox
    Public WithEvents txttspace As System.Windows.Forms.TextBox
    Public WithEvents chkdrop As System.Windows.Forms.CheckBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents frmtab As System.Windows.Forms.GroupBox
    Public WithEvents _optcommit_0 As System.Windows.Forms.RadioButton
    Public WithEvents txtcomm As System.Windows.Forms.TextBox
    Public WithEvents _optcommit_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optcommit_2 As System.Windows.Forms.RadioButton
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents FramePlus3 As System.Windows.Forms.GroupBox

End Class
