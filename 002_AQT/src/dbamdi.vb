' Declares the designer-managed half of the application's main MDI window: menu items, a toolbar,
' status strips, common dialogs, image lists and a help provider, plus private fields for the
' active child form, the pressed toolbar button, toolbar style and child display mode. Controls
' that raise events are held in WithEvents fields, so Handles clauses in the class can bind to
' them. Construction sets the grid and chart license keys, builds the controls, then runs
' MDIForm_Initialize_Renamed, in that order. Dispose releases the designer's component container
' before the base form.
Imports Xceed.Grid
Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Editors
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Tools.Windows
Imports Xceed.Chart.Utilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    Public dlgOpen As OpenFileDialog
    Public dlgSave As SaveFileDialog
    Public dlgFont As FontDialog
    Public dlgColor As ColorDialog
    Public dlgPrint As PrintDialog
    ''' <summary>
    ''' WithEvents lets methods declared with Handles on this field attach automatically, and
    ''' re-attach if the field is reassigned.
    ''' </summary>
    Public WithEvents menconnect As ToolStripMenuItem
    Public WithEvents menexitaqt As ToolStripMenuItem
    Public WithEvents menfilet As ToolStripMenuItem
    Public WithEvents menopt As ToolStripMenuItem
    Public WithEvents menhelp As ToolStripMenuItem
    Public WithEvents x1 As ToolStripSeparator
    Public WithEvents mnereg As ToolStripMenuItem
    Public WithEvents x3 As ToolStripSeparator
    Public WithEvents menab As ToolStripMenuItem
    Public WithEvents OpenFileDialog1 As OpenFileDialog
    Public WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Public WithEvents hlp As HelpProvider
    Public WithEvents menwint As ToolStripMenuItem
    Public WithEvents imagetab As ImageList
    Public WithEvents ts As ToolStrip
    Public WithEvents menopt1 As ContextMenuStrip
    Public WithEvents mencas As ToolStripMenuItem
    Public WithEvents menth As ToolStripMenuItem
    Public WithEvents mentv As ToolStripMenuItem
    Public WithEvents menst As ToolStripMenuItem
    Public WithEvents menwn As ToolStripMenuItem
    Public WithEvents menqs As ToolStripMenuItem
    Public WithEvents ToolStripSeparator1 As ToolStripSeparator
    Public WithEvents mengotow As ToolStripMenuItem
    Public WithEvents menforum As ToolStripMenuItem
    Public WithEvents menemail As ToolStripMenuItem
    Public WithEvents ToolStripSeparator2 As ToolStripSeparator
    Public WithEvents menup As ToolStripMenuItem
    Public WithEvents imglAQT As ImageList
    Public WithEvents menalign2 As ToolStripMenuItem
    Public WithEvents menalign3 As ToolStripMenuItem
    Public WithEvents ts3 As ToolStripSeparator
    Public WithEvents mensess As ToolStripMenuItem
    Public WithEvents menrepos As ToolStripMenuItem
    Public WithEvents mengoto As ToolStripMenuItem
    Public WithEvents tss3 As ToolStripSeparator
    Public WithEvents psd As PageSetupDialog
    Public WithEvents menselclose As ToolStripMenuItem
    Public WithEvents menbutD As ToolStripSeparator
    Public WithEvents menbut As ToolStripMenuItem
    Public WithEvents imagedbs As ImageList
    Public WithEvents stat As StatusStrip
    Public WithEvents statmsg As ToolStripStatusLabel
    Public WithEvents mensessM As ToolStripMenuItem
    Public WithEvents lblsessmsg As Label
    Public WithEvents sssess As StatusStrip
    Public WithEvents statsess2 As ToolStripStatusLabel
    Public WithEvents image24 As ImageList
    Public WithEvents Panel1 As Panel

    Public newtab As dbatab
    Public logoncount As Short

    Private selected_form As Form 'Keeps track of what MDI child form is currently active

    Private button_selected As ToolStripButton         'BB3 keep track of button depressed
    Private keypress_Renamed As Boolean
    Private tbstyle As Short    'toolbar style
    Private displaymode As Short ' MDI chld window display-full size or normal=-6252
    Private childwindowsmaximized As Boolean 'are my child windows maximized yes or no
    Private OpeningSession As Boolean 'O2A1-are we in the process of opening session O2? prevents a repeat from occuring. Used to handle initial startup problems

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' One Try covers all four steps, so a failure in any of them skips every step after it.
        Try
            ' The keys are assigned before InitializeComponent, which creates the form's controls,
            ' including any grid or chart controls.
            Xceed.Grid.Licenser.LicenseKey = "YOUR-XCEED-GRID-LICENSE-KEY"
            Xceed.Chart.Licenser.LicenseKey = "YOUR-XCEED-CHART-LICENSE-KEY"
            InitializeComponent()
            ' Runs only after InitializeComponent, so the controls it may reach are already
            ' created.
            MDIForm_Initialize_Renamed()
        Catch ex As Exception
            ' The exception is shown and swallowed, so the constructor still returns and the form
            ' can exist only partly initialized; the prefix names the class and method for
            ' tracing.
            MsgBox("dbamdi > New: " & ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose; on the finalizer path
        ' (Disposing False) only the base form is cleaned up.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Called on both paths so the base Form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
