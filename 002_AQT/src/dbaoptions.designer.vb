Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form

    Private LOCKWARNING As String = "WARNING: by clicking on this button, this option will be set permanently and you will never be able to change it. Do you wish to proceed with this?"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents fpcols As System.Windows.Forms.GroupBox
    Public WithEvents fprows As System.Windows.Forms.GroupBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblunreg As System.Windows.Forms.Label
    Public WithEvents pict36 As System.Windows.Forms.Panel
    Public WithEvents comhelp As System.Windows.Forms.Button
    Public WithEvents Comdef As System.Windows.Forms.Button
    Public WithEvents comcancel As System.Windows.Forms.Button
    Public WithEvents comsave As System.Windows.Forms.Button
    Public WithEvents tvopt As System.Windows.Forms.TreeView
    Public WithEvents comsynreset As System.Windows.Forms.Button
    Public WithEvents chksyntit As System.Windows.Forms.CheckBox
    Public WithEvents chksyntb As System.Windows.Forms.CheckBox
    Public WithEvents _comsyntc_1 As System.Windows.Forms.Button
    Public WithEvents _comsyntc_0 As System.Windows.Forms.Button
    Public WithEvents txtsyntfor As System.Windows.Forms.TextBox
    Public WithEvents lstsyntc As System.Windows.Forms.ListBox
    Public WithEvents FramePlus15 As System.Windows.Forms.GroupBox
    Public WithEvents chksynttab As System.Windows.Forms.CheckBox
    Public WithEvents txtsynts As System.Windows.Forms.TextBox
    Public WithEvents chksynti As System.Windows.Forms.CheckBox
    Public WithEvents txtsynfont As System.Windows.Forms.TextBox
    Public WithEvents txtsynfs As System.Windows.Forms.TextBox
    Public WithEvents comsyntf As System.Windows.Forms.Button
    Public WithEvents chksynmbold As System.Windows.Forms.CheckBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents pict42 As System.Windows.Forms.Panel
    Public WithEvents Label44 As System.Windows.Forms.Label
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents FramePlus8 As System.Windows.Forms.GroupBox
    Public WithEvents pict48 As System.Windows.Forms.Panel
    Public WithEvents _chklay_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chklay_0 As System.Windows.Forms.CheckBox
    Public WithEvents chkebcdic As System.Windows.Forms.CheckBox
    Public WithEvents _opt_bin_0 As System.Windows.Forms.RadioButton
    Public WithEvents _opt_bin_1 As System.Windows.Forms.RadioButton
    Public WithEvents _opt_bin_2 As System.Windows.Forms.RadioButton
    Public WithEvents FramePlus20 As System.Windows.Forms.GroupBox
    Public WithEvents _opt_num_1 As System.Windows.Forms.RadioButton
    Public WithEvents _opt_num_0 As System.Windows.Forms.RadioButton
    Public WithEvents FramePlus19 As System.Windows.Forms.GroupBox
    Public WithEvents _txtdateformat_1 As System.Windows.Forms.TextBox
    Public WithEvents _txttimeformat_1 As System.Windows.Forms.TextBox
    Public WithEvents _Label4_1 As System.Windows.Forms.Label
    Public WithEvents _Label5_1 As System.Windows.Forms.Label
    Public WithEvents FramePlus18 As System.Windows.Forms.GroupBox
    Public WithEvents _txttimeformat_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtdateformat_0 As System.Windows.Forms.TextBox
    Public WithEvents _Label5_0 As System.Windows.Forms.Label
    Public WithEvents _Label4_0 As System.Windows.Forms.Label
    Public WithEvents FramePlus17 As System.Windows.Forms.GroupBox
    Public WithEvents lstnull As System.Windows.Forms.ListBox
    Public WithEvents FramePlus16 As System.Windows.Forms.GroupBox
    Public WithEvents chkhex0 As System.Windows.Forms.CheckBox
    Public WithEvents pict39 As System.Windows.Forms.Panel
    Public WithEvents chkhistproc As System.Windows.Forms.CheckBox
    Public WithEvents txthistproc As System.Windows.Forms.TextBox
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents FramePlus12 As System.Windows.Forms.GroupBox
    Public WithEvents _chkhistsql_6 As System.Windows.Forms.CheckBox
End Class
