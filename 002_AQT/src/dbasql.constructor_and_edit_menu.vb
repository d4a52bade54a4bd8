Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Threading
Imports Xceed.Editors
Imports Xceed.Chart.Core
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.GraphicsCore.Utils
Imports Xceed.Chart.Standard
Imports Xceed.Chart
Imports Xceed.Grid
Imports Xceed.Grid.Viewers


Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The attribute marks the constructor as non-user code, so a debugger running with Just My
    ''' Code steps over it instead of into it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The Form base constructor runs first, before InitializeComponent creates the controls
        ' and places them on this window.
        MyBase.New()
        InitializeComponent()
        ' Reading My.Forms.dbamdi creates the default instance if none exists yet. Assigning it as
        ' MdiParent throws ArgumentException unless that form is an MDI container.
        MdiParent = My.Forms.dbamdi
        ' A child shows only inside a visible parent, so the MDI form is shown right after this
        ' window is attached to it.
        My.Forms.dbamdi.Show()
        ' Runs after the controls exist and after the MDI parent is set, so it can rely on both.
        Form_Initialize_Renamed()
        ' The handler is attached only after Form_Initialize_Renamed has returned, so a MenuFill
        ' event raised during that initialization does not reach cm_FillMenu.
        AddHandler ec.MenuFill, AddressOf cm_FillMenu
    End Sub

    ''' <summary>
    ''' Like the constructor, this override is marked as non-user code, so the debugger steps over
    ''' it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where other managed objects must not be
        ' touched. Only an explicit Dispose releases the designer components.
        If Disposing Then
            ' components may be Nothing, so it is tested first to keep Dispose from throwing a
            ' NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class must always get its own cleanup, whichever path led here.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets methods bind to these objects through Handles clauses. Assigning a new
    ''' object to one of these fields moves those handlers from the old object to the new one. The
    ''' fields are Public, so other forms can reach each menu item and status control directly.
    ''' </summary>
    Public WithEvents timlink As System.Windows.Forms.Timer
    Public WithEvents imagesql As System.Windows.Forms.ImageList
    Public WithEvents statsql As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents statsql_s As System.Windows.Forms.StatusStrip
    Public WithEvents menreconnect As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menget As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreopen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensaveas As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menanother As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xd As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menhist As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents g5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menedkey As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menloadkey As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xc As System.Windows.Forms.ToolStripSeparator
    Public WithEvents x4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfilt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menundo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menredo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents b As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencut As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopysel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpastepos As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents men1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents meneditor As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menclear As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopyall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menpasteall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dd As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Each numbered item is a field of its own with its own events, so a handler meant to serve
    ''' several of them has to name every one in its Handles clause.
    ''' </summary>
    Public WithEvents _menfind_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menfind_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menfind_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mengoto As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menbrak_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menbrak_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents c As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menformat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menunformat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents s1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents _mencomm_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencomm_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents a As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencommb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menuncommb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents s8 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mencf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencase0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencase1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencase2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencaset As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menedit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mendata As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menlistbox_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menlistbox_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _menlistbox_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menlistbn As System.Windows.Forms.ToolStripMenuItem


#Region "Private declarations"
    ''' <summary>
    ''' VB takes 20 as the upper bound, so this array holds 21 entries, indices 0 through 20.
    ''' </summary>
    Private undo_hist(20) As Hist

    ''' <summary>
    ''' At class level, Dim declares a Private field, the same as the Private keyword on the
    ''' neighbouring fields. The flag starts False.
    ''' </summary>
    Dim specialCharacter As Boolean = False

    ''' <summary>
    ''' Starts True, so it reads as set until something assigns False.
    ''' </summary>
    Dim showMultipleGrids As Boolean = True
    ''' <summary>
    ''' Holds "SQL" from construction onward.
    ''' </summary>
    Private windowname As String = "SQL"
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so instance members such as Length can be
    ''' used on it before any other assignment without throwing.
    ''' </summary>
    Dim ContextUserList As String = ""

    ''' <summary>
    ''' Starts True, so the form counts as still loading until this flag is cleared.
    ''' </summary>
    Private loading_form As Boolean = True
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Private colClick As Boolean = False

#End Region


End Class
