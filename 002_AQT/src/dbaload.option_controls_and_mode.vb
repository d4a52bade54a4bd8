' Holds the option controls of the load form and two handlers that keep them consistent with the
' chosen load mode and the chosen tables. change_load_mode reads the mode combo's index to switch
' which controls are usable and to relabel the first load button. change_table_name reacts to a
' table choice: for the target it refreshes colours, column details, source naming and key
' columns, and for the source it can reset the source. Both report any exception through
' err_msg_simple with a prefix naming the form and method.
Imports AQTAdm
Partial Class dbaload
    Inherits System.Windows.Forms.Form

    Public WithEvents txtcoltype2 As System.Windows.Forms.TextBox
    Public WithEvents txtcoltype1 As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents txtcolfunc5 As System.Windows.Forms.TextBox
    Public WithEvents txtcoltype5 As System.Windows.Forms.TextBox
    Public WithEvents txtnumrows As System.Windows.Forms.TextBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents btnscan As System.Windows.Forms.Button
    Public WithEvents txtdbname As System.Windows.Forms.TextBox
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents txtbulk As System.Windows.Forms.TextBox
    Public WithEvents chkbulk As System.Windows.Forms.CheckBox
    Friend WithEvents chktruncR As System.Windows.Forms.CheckBox
    Friend WithEvents chktrunc As System.Windows.Forms.CheckBox
    Public WithEvents chkdropwarn As System.Windows.Forms.CheckBox
    Public WithEvents chkdelwarn As System.Windows.Forms.CheckBox
    Friend WithEvents chkrtrim As System.Windows.Forms.CheckBox
    Friend WithEvents gpdelim As System.Windows.Forms.GroupBox
    Public WithEvents txtdelim As System.Windows.Forms.TextBox
    Friend WithEvents rbdelim3 As System.Windows.Forms.RadioButton
    Public WithEvents txthex As System.Windows.Forms.TextBox
    Friend WithEvents rbdelim2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbdelim1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbdelim0 As System.Windows.Forms.RadioButton
    Friend WithEvents chkremcom As System.Windows.Forms.CheckBox
    Friend WithEvents menbatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tpx As System.Windows.Forms.TabPage
    Friend WithEvents chkxlraw As System.Windows.Forms.CheckBox
    Public WithEvents txtignore As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btndef As System.Windows.Forms.Button
    Public WithEvents gbjson As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents cmbjson As System.Windows.Forms.ComboBox
    Public WithEvents btneditjson As System.Windows.Forms.Button
    Public WithEvents btnviewjson As System.Windows.Forms.Button
    Public WithEvents btnseljson As System.Windows.Forms.Button
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents cmbjsonE As System.Windows.Forms.ComboBox
    Friend WithEvents lbljson As System.Windows.Forms.Label
    Public WithEvents gbxml As System.Windows.Forms.GroupBox
    Friend WithEvents lblxml As System.Windows.Forms.Label
    Public WithEvents cmbxmlE As System.Windows.Forms.ComboBox
    Public WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Public WithEvents cmbxml As System.Windows.Forms.ComboBox
    Public WithEvents btneditxml As System.Windows.Forms.Button
    Public WithEvents btnviewxml As System.Windows.Forms.Button
    Public WithEvents btnselxml As System.Windows.Forms.Button
    Public WithEvents Label43 As System.Windows.Forms.Label

    ''' <summary>
    ''' Derives two flags from the mode index. Deletion and table creation stay available only below
    ''' index 2, and key entry is available only above index 0.
    ''' </summary>
    Private Sub change_load_mode()
        Try
            Dim enabled, del_update_key As Boolean
            ' Worked cases: index 0 gives enabled True and key False; index 1 gives both True;
            ' index 2 gives enabled False and key True. With no selection (-1), the result matches
            ' index 0.
            enabled = cmbmode.SelectedIndex < 2
            del_update_key = cmbmode.SelectedIndex > 0
            chkdel.Enabled = enabled
            chkcreate.Enabled = enabled
            txtkey.Enabled = del_update_key
            comkey.Enabled = del_update_key
            ' The first load button reads "Load Data" unless the mode is index 2, where it reads
            ' "Update Data".
            Dim s As String = If(enabled, "Load", "Update")
            comload(0).Text = s & " Data"

            'In case chkcreate was checked and mode change to update.
            If cmbmode.SelectedIndex = 2 And chkcreate.Checked Then
                chkcreate.Checked = False
                MsgBox("Note: Create New Table cannot be used in Update mode. This option has been de-selected", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Dim s As String = "dbaload > change_load_mode(): "
            err_msg_simple(s, ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 handles a change of the target table and index 1 a change of the source; any other
    ''' index does nothing.
    ''' </summary>
    Private Sub change_table_name(ByRef index As Short)
        Dim s As String
        Try
            ' Skips all work while loading_table_list is set, so the table combos can be filled
            ' without firing this logic for each item.
            If loading_table_list Then Exit Sub
            Select Case index
                Case 0
                    set_dbs_color(db)
                    ' Column details for the target are loaded only when not creating a new table.
                    If Not chkcreate.Checked Then
                        load_xgtab(db, _cmbtable_0.Text)
                    End If
                    ' same_schema_name is checked first and wins over same_name when both are set.
                    If load_options.same_schema_name Then
                        set_source_same_schema_name()
                    ElseIf load_options.same_name Then
                        set_source_same_name()
                    End If
                    ' Any mode above index 0 uses key fields, so the table's primary key is
                    ' fetched to fill them.
                    If cmbmode.SelectedIndex > 0 Then get_pk_for_table()
                Case 1
                    ' The source is reset only for source type "T" and not while setting_up is
                    ' true.
                    If load_options.source_type = "T" And Not setting_up Then reset_source()
            End Select
        Catch ex As Exception
            s = "dbaload > change_table_name: "
            err_msg_simple(s, ex.Message, "")
        End Try
    End Sub
End Class
