Partial Class admcompare
    Inherits System.Windows.Forms.Form

    Dim adm(1) As admobj
    Dim db(1) As AQTDatabase
    Dim dbg(1) As AQTDBGroup
    Dim action_number(1) As Short
    Dim creator(1) As String
    Dim Tname(1) As String
    Dim creator_id(1) As String
    Dim tname_id(1) As String
    Dim compare_obj(20) As admobj

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents _comsel_1 As System.Windows.Forms.Button
    Public WithEvents _comsel_0 As System.Windows.Forms.Button
    Public WithEvents txtfilter As System.Windows.Forms.TextBox
    Public WithEvents _txtschema_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtschema_0 As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents frmschema As System.Windows.Forms.Panel
    Public WithEvents txtdbs0 As System.Windows.Forms.TextBox
    Public WithEvents cmbdbs As System.Windows.Forms.ComboBox
    Public WithEvents _optcomp_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optcomp_1 As System.Windows.Forms.RadioButton
    Public WithEvents _txtobj_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtobj_1 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents frmtab As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents FramePlus1 As System.Windows.Forms.GroupBox
    Public WithEvents comcomp As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comclose As System.Windows.Forms.Button
    Public WithEvents frame1 As System.Windows.Forms.Panel
    Public WithEvents lstobjparm As System.Windows.Forms.CheckedListBox
    Public WithEvents lstcomp As System.Windows.Forms.CheckedListBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblparm As System.Windows.Forms.Label
    Public WithEvents FramePlus2 As System.Windows.Forms.GroupBox
    Public WithEvents txtfname As System.Windows.Forms.TextBox
    Public WithEvents comfsel As System.Windows.Forms.Button
    Public WithEvents comview As System.Windows.Forms.Button
    Public WithEvents chkrptdiffs As System.Windows.Forms.CheckBox
    Public WithEvents chkrptd As System.Windows.Forms.CheckBox
    Public WithEvents chkrpts As System.Windows.Forms.CheckBox
    Public WithEvents fprptGB As System.Windows.Forms.GroupBox
    Public WithEvents chkcols As System.Windows.Forms.CheckBox
    Public WithEvents chkcase As System.Windows.Forms.CheckBox
    Public WithEvents FramePlus3 As System.Windows.Forms.GroupBox
    Public WithEvents tbopts As System.Windows.Forms.TabPage
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lbltit As System.Windows.Forms.Label
    Public WithEvents tbresults As System.Windows.Forms.TabPage
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents statmsg As System.Windows.Forms.StatusStrip
    Public WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menprint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menselall As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mencopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mened As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents menht As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
