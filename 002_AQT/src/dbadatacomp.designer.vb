Partial Class dbadatacomp
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        db = New AQTDatabase(1) {}
        compare_source_is_table = New Boolean(1) {}
        oldpanelheight = 0
        dontgetpk = False

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents _txtfilter_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtpk_0 As System.Windows.Forms.TextBox
    Public WithEvents _compksel_0 As System.Windows.Forms.Button
    Public WithEvents _comsel_0 As System.Windows.Forms.Button
    Public WithEvents _cmbdbs_0 As System.Windows.Forms.ComboBox
    Public WithEvents _optcompfrom_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optcompfrom_1 As System.Windows.Forms.RadioButton
    Public WithEvents _lblfilter_0 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents gbcomp As System.Windows.Forms.GroupBox
    Public WithEvents _txtfilter_1 As System.Windows.Forms.TextBox
    Public WithEvents _cmbdbs_1 As System.Windows.Forms.ComboBox
    Public WithEvents _comsel_1 As System.Windows.Forms.Button
    Public WithEvents _txtpk_1 As System.Windows.Forms.TextBox
    Public WithEvents _compksel_1 As System.Windows.Forms.Button
    Public WithEvents _optcompto_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optcompto_0 As System.Windows.Forms.RadioButton
    Public WithEvents _lblfilter_1 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label2_1 As System.Windows.Forms.Label
    Public WithEvents gbcompto As System.Windows.Forms.GroupBox
    Public WithEvents _txtgenfile_0 As System.Windows.Forms.TextBox
    Public WithEvents _comfsel_0 As System.Windows.Forms.Button
    Public WithEvents _optgen_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optgen_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optgen_2 As System.Windows.Forms.RadioButton
    Public WithEvents _Label3_0 As System.Windows.Forms.Label
    Public WithEvents FramePlus1 As System.Windows.Forms.GroupBox
    Public WithEvents chkrshow As System.Windows.Forms.CheckBox
    Public WithEvents chkrep As System.Windows.Forms.CheckBox
    Public WithEvents _txtgenfile_1 As System.Windows.Forms.TextBox
    Public WithEvents _comfsel_1 As System.Windows.Forms.Button
    Public WithEvents combview As System.Windows.Forms.Button
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents FramePlus2 As System.Windows.Forms.GroupBox
    Public WithEvents chkshowdiff As System.Windows.Forms.CheckBox
    Public WithEvents chkblobs As System.Windows.Forms.CheckBox
    Public WithEvents txtrows As System.Windows.Forms.TextBox
    Public WithEvents txtdiff As System.Windows.Forms.TextBox
    Public WithEvents chkcase As System.Windows.Forms.CheckBox
    Public WithEvents chknulls As System.Windows.Forms.CheckBox
    Public WithEvents chkscriptappend As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents FramePlus3 As System.Windows.Forms.GroupBox
    Public WithEvents _ss_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _ss_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents _ss_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents ss As System.Windows.Forms.TabControl
    Public WithEvents comcomp As System.Windows.Forms.Button
    Public WithEvents comexit As System.Windows.Forms.Button
    Public WithEvents comabort As System.Windows.Forms.Button
    Public WithEvents comview As System.Windows.Forms.Button
    Public WithEvents comrunscript As System.Windows.Forms.Button
    Public WithEvents frame1 As System.Windows.Forms.Panel
    Public WithEvents menopen As System.Windows.Forms.ToolStripMenuItem
End Class
