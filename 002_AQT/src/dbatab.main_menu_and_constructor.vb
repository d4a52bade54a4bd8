' Builds the main-menu part of the dbatab window, an MDI child form with WithEvents fields for its
' timer, status strip and menu items. It also holds the form's state flags and a history
' collection. The constructor sets the loading flag, builds the controls, attaches the form to the
' dbamdi parent, shows that parent and then runs Form_Initialize_Renamed. Dispose releases the
' designer's component container before the base form.
Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public WithEvents timdbs As System.Windows.Forms.Timer
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents B As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menreconn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreconna As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents x2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menprintm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprintr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfilet As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menscol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menediot As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menquery As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menadmin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cs As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menreftv As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menrefm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menreft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents xt As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mentbcust As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mv As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfavadd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfavmult As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfavd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents fo As System.Windows.Forms.ToolStripSeparator
    Public WithEvents menfavp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menfavt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menh As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mendisp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentabfilt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mentable As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mensql As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menqueryb As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mendbshelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelpt As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip

    ''' <summary>
    ''' Starts as True so that code running while the form is built can tell that it is still
    ''' loading.
    ''' </summary>
    Dim loading_form As Boolean = True
    Dim already_doing_resize As Boolean = False
    Dim grid_sorting As Boolean = False
    ''' <summary>
    ''' This is a Microsoft.VisualBasic Collection, so its items are indexed from 1, not 0.
    ''' </summary>
    Dim ExplorerHistory As New Collection
    Dim oldpanelheight As Integer = 0
    Dim windowname As String = "DatabaseExplorer"
    Dim loadingtv As Boolean = False
    Dim tv_changed As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Set again before InitializeComponent so the flag is True while the designer code runs
        ' and raises any control events.
        loading_form = True
        InitializeComponent()
        ' My.Forms creates the default dbamdi instance on first access. The assignment throws
        ' ArgumentException unless that form is an MDI container.
        Me.MdiParent = My.Forms.dbamdi
        ' The parent window is shown so this child form has a visible MDI client area to appear
        ' in.
        My.Forms.dbamdi.Show()
        ' Runs last, once the controls exist and the MDI parent is set.
        Form_Initialize_Renamed()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The components container is disposed only on an explicit Dispose, not during
        ' finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub
End Class
