' Declares the fields of a Windows Forms window, along with the constructor and disposal logic
' that bracket its lifetime. Construction runs InitializeComponent and then
' Form_Initialize_Renamed, in that order. Dispose releases the components container before handing
' off to the base Form. The control fields are public and WithEvents, so other code can reach them
' and handlers can bind to them through Handles clauses. Option Strict Off permits late binding
' and implicit narrowing conversions in this file, while Option Explicit On still requires every
' variable to be declared.
Option Strict Off
Option Explicit On

Partial Friend Class admtab
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds three slots, indices 0 through 2, because a VB array bound gives the upper index
    ''' rather than a length.
    ''' </summary>
    Dim colobj(2) As admobj

    Public WithEvents comrun As System.Windows.Forms.Button
    Public WithEvents comexit As System.Windows.Forms.Button
    Public WithEvents comprev As System.Windows.Forms.Button
    Public WithEvents comref As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comdelcol As System.Windows.Forms.Button
    Public WithEvents frame1 As System.Windows.Forms.Panel
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip

    Public WithEvents com As System.Windows.Forms.Button

    Public WithEvents txtdesc As System.Windows.Forms.TextBox
    Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Each group below pairs a panel named frm plus a digit with three buttons ending in the same
    ''' digit; the digits used are 0 and 2 through 6.
    ''' </summary>
    Public WithEvents commod0 As System.Windows.Forms.Button
    Public WithEvents comdel0 As System.Windows.Forms.Button
    Public WithEvents comnew0 As System.Windows.Forms.Button
    Public WithEvents frm0 As System.Windows.Forms.Panel
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents _Label2_0 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents commod2 As System.Windows.Forms.Button
    Public WithEvents comdel2 As System.Windows.Forms.Button
    Public WithEvents comnew2 As System.Windows.Forms.Button
    Public WithEvents frm2 As System.Windows.Forms.Panel
    Public WithEvents _Label3_0 As System.Windows.Forms.Label
    Public WithEvents _Label4_0 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage5 As System.Windows.Forms.TabPage
    Public WithEvents comnew3 As System.Windows.Forms.Button
    Public WithEvents comdel3 As System.Windows.Forms.Button
    Public WithEvents commod3 As System.Windows.Forms.Button
    Public WithEvents frm3 As System.Windows.Forms.Panel
    Public WithEvents _Label4_1 As System.Windows.Forms.Label
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage6 As System.Windows.Forms.TabPage
    Public WithEvents comnew4 As System.Windows.Forms.Button
    Public WithEvents comdel4 As System.Windows.Forms.Button
    Public WithEvents commod4 As System.Windows.Forms.Button
    Public WithEvents frm4 As System.Windows.Forms.Panel
    Public WithEvents _Label4_2 As System.Windows.Forms.Label
    Public WithEvents _Label3_2 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage7 As System.Windows.Forms.TabPage
    Public WithEvents comnew5 As System.Windows.Forms.Button
    Public WithEvents comdel5 As System.Windows.Forms.Button
    Public WithEvents commod5 As System.Windows.Forms.Button
    Public WithEvents frm5 As System.Windows.Forms.Panel
    Public WithEvents _Label4_3 As System.Windows.Forms.Label
    Public WithEvents _Label3_3 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage8 As System.Windows.Forms.TabPage
    Public WithEvents comnew6 As System.Windows.Forms.Button
    Public WithEvents comdel6 As System.Windows.Forms.Button
    Public WithEvents commod6 As System.Windows.Forms.Button
    Public WithEvents frm6 As System.Windows.Forms.Panel
    Public WithEvents _Label4_4 As System.Windows.Forms.Label
    Public WithEvents _Label3_4 As System.Windows.Forms.Label
    Public WithEvents _ss_TabPage9 As System.Windows.Forms.TabPage
    Public WithEvents _ss_TabPage10 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' This tab control's name matches the prefix of the _ss_TabPage0 to _ss_TabPage10 fields,
    ''' eleven pages in all.
    ''' </summary>
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents lblselt As System.Windows.Forms.Label
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Public WithEvents menc As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mencase_0 As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Called after InitializeComponent, so any control field it reads has already been
        ' assigned by then.
        Form_Initialize_Renamed()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit dispose; when Disposing is False the
        ' call comes from finalization, and other managed objects may already be gone.
        If Disposing Then
            ' The components field can be Nothing, for instance when no component needed a
            ' container, so it is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Form dispose runs whether or not Disposing is True, so the form's own handle
        ' and child controls are still released.
        MyBase.Dispose(Disposing)
    End Sub

End Class
