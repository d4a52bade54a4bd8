' Reacts to the controls of an options form. Check-box handlers mostly raise change flags
' (lobopt_changed, optedit_changed, opthist_changed, ed_options_changed) or enable dependent
' controls, and several of them do nothing while formload is true, so filling controls during load
' is not taken as a user change. Buttons open directory, font, colour and file dialogs and write
' the chosen values back to text boxes or shared font variables, while comallowc_Click locks a
' setting permanently through SaveLockedValue. The change_* methods push current opt values onto
' the open child windows of dbamdi. Load builds the tree, menus, combo boxes and config grid
' before load_options fills the controls, and Save runs save_options and then opt.SaveOptions
' before closing.
Imports System.Windows.Forms
Imports Xceed.Grid
Imports System.Drawing
Imports Xceed.Editors

Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Clearing this box also clears chkaudq, so the dependent audit option cannot stay checked on
    ''' its own; set_audit_enabled runs after either change.
    ''' </summary>
    Private Sub chkauds_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkauds.CheckStateChanged
        If chkauds.CheckState = Windows.Forms.CheckState.Unchecked Then chkaudq.Checked = False
        set_audit_enabled()
    End Sub
    ''' <summary>
    ''' One handler for all three array members; it only records that a setting changed and reads no
    ''' value.
    ''' </summary>
    Private Sub chkblobs_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkblobs_2.CheckStateChanged, _chkblobs_1.CheckStateChanged, _chkblobs_0.CheckStateChanged
        lobopt_changed = True
    End Sub
    Private Sub chkdebug_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdebug.CheckedChanged
        ' Resume Next lets a failed Kill, for example when the debug file does not exist yet, fall
        ' through to init_dbug.
        On Error Resume Next
        ' Checking the box from saved settings during load must not raise the prompt.
        If formload Then Exit Sub
        If chkdebug.Checked Then
            ' Called before the prompt, which shows dbugfile and then deletes it.
            set_debug_file()
            If MsgBox("Setting this option on will write debugging information to a file (" _
                & dbugfile & ")" & vbNewLine & _
                "This is useful for the developers to diagnose a problem you may be experiencing. " & vbNewLine _
                & vbNewLine & _
                "Do you want to clear the contents of the debug file now?", MsgBoxStyle.YesNo) _
                = MsgBoxResult.Yes Then
                ' The file is deleted and init_dbug starts it again, so answering Yes gives an
                ' empty debug file.
                Kill(dbugfile)
                init_dbug()
            End If
        End If
    End Sub
    Private Sub chkdrivers_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdrivers.CheckStateChanged
        ' After comallowc_Click locks the driver setting it disables this box, and any later state
        ' change then leaves the panel and lock button as they are.
        If chkdrivers.Enabled = False Then Exit Sub
        ' The driver panel and its lock button (comallowc index 1) follow the check mark.
        fpdriver.Visible = chkdrivers.Checked
        comallowc(1).Enabled = chkdrivers.Checked
        Dim dls As String = get_driverlist()
        If chkdrivers.Checked = False Then
            If formload = False Then dls = ""
        Else
            ' When checked, the driver list is reloaded with the current selection from
            ' get_driverlist.
            load_drivers(True, dls)
        End If
    End Sub
    Private Sub chkedcheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkedcheck.CheckStateChanged
        ' The warning appears only when the user unchecks the box, not during load, but the edit
        ' flag is raised in both cases.
        If formload = False And chkedcheck.CheckState = Windows.Forms.CheckState.Unchecked Then MsgBox("This is an important safety mechanism. It is strongly recommended that you do not switch this off", MsgBoxStyle.Exclamation)
        optedit_changed = True
    End Sub
    Private Sub chkedel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkedel.CheckStateChanged
        optedit_changed = True
    End Sub
    Private Sub chkepupd_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkepupd_0.CheckStateChanged, _chkepupd_1.CheckStateChanged, _chkepupd_2.CheckStateChanged
        optedit_changed = True
    End Sub
    Private Sub chkhistdiff_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkhistdiff.CheckStateChanged
        opthist_changed = True
    End Sub
    Private Sub chkhistproc_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkhistproc.CheckStateChanged
        opthist_changed = True
    End Sub
    Private Sub chkhistsql_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkhistsql_0.CheckStateChanged, _chkhistsql_1.CheckStateChanged, _chkhistsql_2.CheckStateChanged, _chkhistsql_3.CheckStateChanged, _chkhistsql_4.CheckStateChanged, _chkhistsql_5.CheckStateChanged, _chkhistsql_6.CheckStateChanged
        opthist_changed = True
    End Sub
    Private Sub chklock_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chklock.CheckStateChanged
    End Sub
    Private Sub chkmon_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkmon.CheckStateChanged
        ' Lock button 5 is enabled only while the box is checked, so this setting can be locked
        ' only in its checked state.
        comallowc(5).Enabled = chkmon.CheckState = Windows.Forms.CheckState.Checked
    End Sub
    Private Sub chkmorerows_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkmorerows_0.CheckStateChanged
        ' Returns during load and on unchecking, so the notice is shown only when the user turns
        ' the option on.
        If formload = True Or _chkmorerows_0.CheckState = Windows.Forms.CheckState.Unchecked Then Exit Sub
        If _chkmorerows_0.CheckState = Windows.Forms.CheckState.Checked Then MsgBox("This option will leave your queries open if there are still rows to be fetched." & vbNewLine & "This can increase resource usage on your database. Use this option with caution and ensure you close your queries once you have finished viewing your data.", MsgBoxStyle.Information)
    End Sub
    Private Sub chkmult_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkmult_0.CheckStateChanged, _chkmult_1.CheckStateChanged
        ' chkmultb stays usable while either of the two boxes is checked.
        chkmultb.Enabled = _chkmult_0.Checked Or _chkmult_1.Checked
    End Sub
    Private Sub chkmultresult_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkmultresult.CheckedChanged
        ' Skipped during load so restoring a saved checked state gives no warning.
        If formload Then Exit Sub
        If chkmultresult.CheckState = Windows.Forms.CheckState.Checked Then MsgBox("Warning: this option can cause severe performance problems. See Help for more details", MsgBoxStyle.Exclamation)
    End Sub
    Private Sub chksavepw_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksavepw.CheckStateChanged
        ' As with chkmon, lock button 3 is enabled only while this box is checked.
        comallowc(3).Enabled = chksavepw.CheckState = Windows.Forms.CheckState.Checked
    End Sub
    Private Sub chksyntb_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksyntit.CheckStateChanged, chksyntb.CheckStateChanged
        ' While the colours of the selected syntax item are being loaded into the controls, these
        ' changes must not be written back.
        If loading_syntax_colors = True Then Exit Sub
        ' Saves the sample's settings under the item named by lstsyntc.Text.
        save_syntax_changes(lstsyntc.Text)
    End Sub
    Private Sub chksynti_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksynti.CheckStateChanged
        If formload = False Then ed_options_changed = True
    End Sub
    Private Sub chksynttab_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksynttab.CheckStateChanged
        If formload = False Then ed_options_changed = True
    End Sub
    Private Sub chkunicode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkunicode.CheckStateChanged
        chkunicols.Enabled = chkunicode.CheckState = Windows.Forms.CheckState.Checked
    End Sub
    Private Sub cmbdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdelim.TextChanged
        ' Typing a custom delimiter clears the explanation, which is only shown for the listed
        ' choices.
        lbldelim.Text = ""
    End Sub
    Private Sub cmbdelim_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdelim.SelectedIndexChanged
        ' Index 1 and 2 get an explanation; every other index leaves the label empty.
        Select Case cmbdelim.SelectedIndex
            Case 1
                lbldelim.Text = "/ at the start of a line is a delimiter commonly used in Oracle scripts"
            Case 2
                lbldelim.Text = "GO at the start of a line is a delimiter commonly used in Sybase and SQL Server scripts"
            Case Else
                lbldelim.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Locks one setting permanently; index 0 to 7 picks the check box, e.g. 1 is chkdrivers, 5 is
    ''' chkmon. The box's Tag holds its AQTOptionBoolean, whose current check state is saved with
    ''' SaveLockedValue; a result of 0 counts as success, and then the button and box are disabled.
    ''' For the driver setting the selected driver list is also saved and the list is frozen. If the
    ''' Tag holds no option, res stays 0 and the controls are still disabled.
    ''' </summary>
    Private Sub comallowc_Click(ByVal index As Short)
        Try
            If MsgBox("WARNING: by clicking on this button, this option will be set permanently and you will never be able to change it. Do you wish to proceed with this?", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim myopt As AQTOptionBoolean = Nothing
                Dim mychk As CheckBox = Nothing
                ' An index outside 0 to 7 leaves mychk as Nothing; the resulting exception on
                ' mychk.Tag is reported by the Catch.
                Select Case index
                    Case 0
                        mychk = chkallows
                    Case 1
                        mychk = chkdrivers
                    Case 2
                        mychk = chkadmin
                    Case 3
                        mychk = chksavepw
                    Case 4
                        mychk = chkodbc
                    Case 5
                        mychk = chkmon
                    Case 6
                        mychk = chkdisableexport
                    Case 7
                        mychk = chkdisablesched
                End Select
                ' The driver setting cannot be locked with an empty driver list, so the check
                ' comes before anything is saved.
                If index = 1 AndAlso get_driverlist() = "" Then
                    MsgBox("Select some Drivers from the list first")
                    Exit Sub
                End If
                Dim res As Short = 0
                myopt = CType(mychk.Tag, AQTOptionBoolean)
                If myopt IsNot Nothing Then
                    myopt.value = mychk.Checked
                    res = myopt.SaveLockedValue("Options")
                End If
                ' A non-zero result from SaveLockedValue shows the registry permission message,
                ' and the controls stay enabled.
                If res = 0 Then
                    If index = 1 Then
                        Dim drvlst As String = get_driverlist()
                        If drvlst = "" Then
                            MsgBox("Select some Drivers from the list first")
                            Exit Sub
                        End If
                        opt.driverlist.value = get_driverlist()
                        res = opt.driverlist.SaveLockedValue("Options")
                        ' After the list is saved it is disabled, and load_drivers(False, ...)
                        ' reloads it with the saved selection.
                        lstdriver.Enabled = False
                        load_drivers(False, drvlst)
                    End If
                    ' Both controls are disabled so the locked setting cannot be altered from this
                    ' form.
                    comallowc(index).Enabled = False
                    mychk.Enabled = False
                Else
                    MsgBox("You are unable to save this setting" & vbNewLine & "This setting is held in the LOCAL_MACHINE part of the Windows Registry. You may not have permission to update this")
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > comallowc: ", ex.Message, "")
        End Try
    End Sub
    Private Sub comaud_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comaud.Click
        Const title As String = "Select Audit directory"

        Dim newdir As String = get_directory(title, txtauddir.Text, True)

        ' An empty result means the dialog was cancelled, so the text box is left unchanged.
        If newdir = "" Then Exit Sub
        ' The audit directory is kept with a trailing backslash, e.g. C:\Audit becomes C:\Audit\.
        If Strings.Right(newdir, 1) <> "\" Then newdir = newdir & "\"

        txtauddir.Text = newdir
    End Sub
    Private Sub comaudview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comaudview.Click
        On Error GoTo L0
        ' audit.SetFileName gives the audit file name for db; if it exists it is opened with the
        ' editor command, and any error goes to L0.
        Dim fname As String = audit.SetFileName(db)
        If fileexists(fname, True) Then
            Shell(Get_EditFile_Command(fname), AppWinStyle.NormalFocus)
        Else
            MsgBox("Audit file " & fname & " does not exist. Either Auditing is not switched on, or you have not run any auditable statements.")
        End If
        Exit Sub
L0:
        err_msg_simple("audview", Err.Description, "")
    End Sub
    Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
        Me.Close()
    End Sub
    Private Sub comconfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comconfig.Click
        ' Re-reads the configuration options and then refreshes the config display from them.
        config_get_options(True)
        load_config()
    End Sub
    Private Sub comdbdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdbdef.Click
        ' Only the form's controls get the database explorer defaults; the header colour default
        ' is stored as an integer ARGB value and converted here.
        txtdbfont.Text = opt.db_fontname.defaultval
        txtdbfsize.Text = opt.db_fontsize.defaultval
        txtdbheight.Text = opt.db_rowheight.defaultval
        txtheader.BackColor = Color.FromArgb(CType(opt.dbexplorer_header_backcolor.defaultval, Integer))
        txtheader.ForeColor = Color.White
        flash_caption(comdbdef)
    End Sub
    Private Sub comdbugc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdbugc.Click
        ' Resume Next ignores a missing debug file, so init_dbug always runs.
        On Error Resume Next
        Kill(dbugfile)
        flash_caption(comdbugc)
        init_dbug()
    End Sub
    Private Sub comdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Comdef.Click
        ' Resets all options to their defaults, then load_options refills every control from the
        ' reset values.
        opt.ResetOptions()
        load_options()
    End Sub
    ''' <summary>
    ''' Index 0, 1, 2 and 8 get the default directory for the codes "d", "c", "q" and "j"; 3, 4 and
    ''' 5 are cleared, and SelectDirectory treats empty as using a fallback; other indexes change
    ''' nothing. appdir is created first.
    ''' </summary>
    Private Sub SetDefaultDirectory(ByVal Index As Short)
        Create_Dir_If_Doesnt_Exist(appdir, True)
        Select Case Index
            Case 0
                txtdefdir.Text = get_default_directory("d")
            Case 1
                txtcfgdir.Text = get_default_directory("c")
            Case 2
                txtquerydir.Text = get_default_directory("q")
            Case 3
                txthistdir.Text = ""
            Case 4
                txtlayoutdir.Text = ""
            Case 5
                txtstyledir.Text = ""
            Case 8
                txtjobdir.Text = get_default_directory("j")
        End Select
    End Sub

    ''' <summary>
    ''' Opens a directory dialog for the text box GetDirTextBox(Index) and writes the choice back.
    ''' An empty box starts the dialog at a fallback: index 3 uses defdir and then the "d" default,
    ''' 4 uses querydir, 5 the ReportStyles folder beside the executable. For 6 to 9, stddir is
    ''' filled but curdir is not replaced.
    ''' </summary>
    Private Sub SelectDirectory(ByVal Index As Integer, ByVal ShowDLDirectory As Boolean)
        On Error GoTo L0
        Dim title As String = ""
        Dim curdir As String
        Dim stddir As String = ""

        curdir = GetDirTextBox(Index).Text
        Select Case Index
            Case 0
                If curdir = "" Then curdir = get_default_directory("d")
                title = Label7.Text
            Case 1
                If curdir = "" Then curdir = get_default_directory("c")
                title = Label1.Text
            Case 2
                If curdir = "" Then curdir = get_default_directory("q")
                title = lblqdir.Text
            Case 3
                If curdir = "" Then curdir = opt.defdir.value
                If curdir = "" Then curdir = get_default_directory("d")
                title = lblhistdir.Text
            Case 4
                If curdir = "" Then curdir = opt.querydir.value
                title = Label85.Text
            Case 5
                ' file_dir's result is joined directly to ReportStyles with no separator added
                ' here.
                stddir = file_dir(Application.ExecutablePath) & "ReportStyles"
                If curdir = "" Then curdir = stddir
                title = Label88.Text
            Case 6
                stddir = opt.defdir.value & "\cache"
                ' The dialog title is the label text up to the first "(".
                title = text_before(lblcachedir.Text, "(")
            Case 7
                stddir = opt.SharedQueryDirectory.value
                title = Label101.Text
            Case 8
                stddir = opt.job_directory.value
                title = lbljob1.Text
            Case 9
                stddir = opt.job_directory.value
                title = lblexpdir.Text
        End Select

        Dim newdir As String = get_directory(title, curdir, ShowDLDirectory)

        ' Cancelling the dialog returns an empty string and leaves the box unchanged.
        If newdir = "" Then Exit Sub
        ' A chosen path that does not exist is replaced by appdir.
        If direxists(newdir) = False Then newdir = appdir
        ' For 3, 4 and 5, a choice equal to the fallback is stored as empty so the box keeps
        ' following it; e.g. with defdir C:\Data, picking C:\Data for history stores "".
        Select Case Index
            Case 3
                If newdir = opt.defdir.value Then newdir = ""
            Case 4
                If newdir = opt.querydir.value Then newdir = ""
            Case 5
                If newdir = stddir Then newdir = ""
        End Select

        GetDirTextBox(Index).Text = newdir
        Exit Sub
L0:
        err_msg_simple("SelectDirectory", Err.Description, "")
    End Sub
    Private Sub comfav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub comfav1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        cmbstyle.Text = "AQT1"
    End Sub
    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        ' The help button reuses the Help menu handler, passing menhelp as the sender.
        menhelp_Click(menhelp, New System.EventArgs)
    End Sub
    Private Sub comotrcf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comotrcf.Click
        ' Errors jump to L0, which ends the method with no message.
        On Error GoTo L0
        dlgSave.Filter = "Log Files (*.log)|*.log"
        ' The dialog starts at the current trace file name; on Cancel, FileName keeps that value,
        ' so the same file is set again.
        dlgSave.FileName = txtotrc.Text
        dlgSave.FilterIndex = 2
        dlgSave.ShowDialog()
        txtotrc.Text = dlgSave.FileName
        ' The name goes to SetODBCTraceFile with a trailing null character, and get_odbc_tracing
        ' then re-reads the tracing state.
        dbenv.SetODBCTraceFile(txtotrc.Text & vbNullChar)
        get_odbc_tracing()
        Exit Sub
L0:
    End Sub
    Private Sub comov_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comov.Click
        On Error Resume Next
        Dim tracefile As String = txtotrc.Text
        ' Opens the trace file in the editor only when it exists; Resume Next hides any failure to
        ' start the editor.
        If fileexists(tracefile, True) = False Then
            MsgBox("Trace file does not exist")
        Else
            Shell(Get_EditFile_Command(txtotrc.Text), AppWinStyle.NormalFocus)
        End If
    End Sub
    Private Sub comreg_Click()
    End Sub
    Private Sub comsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsave.Click
        ' A True result from save_options keeps the form open and saves nothing; otherwise
        ' opt.SaveOptions stores the options and the form closes.
        If save_options() = True Then Exit Sub
        opt.SaveOptions()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Re-applies each open data form's grid style, using the stylesheet opt gives for that form's
    ''' db, with "AQT1" as the third argument. An exception is reported once and ends the loop for
    ''' the remaining forms.
    ''' </summary>
    Public Sub change_dbadata_style(ByVal stylesheetname As String)
        Try
            For Each myform As dbadata In dbamdi.GetDataForms()
                GridApplyStyle(myform.GetXG(), opt.stylesheet_name(myform.db), "AQT1")
            Next
        Catch ex As Exception
            err_msg_simple("change_dbadata_style", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Calls set_style(middlegrid) on every dbatab among the MDI children; other child types are
    ''' skipped.
    ''' </summary>
    Public Sub change_dbatab_style(ByVal stylesheetname As String, ByVal middlegrid As Boolean)
        Try
            For Each frm As Form In dbamdi.MdiChildren
                If TypeOf (frm) Is dbatab Then
                    Dim dbtb As dbatab = CType(frm, dbatab)
                    dbtb.set_style(middlegrid)
                End If
            Next
        Catch ex As Exception
            err_msg_simple("change_dbatab_style", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Header panels and the object label take the back colour, and the three caption labels take
    ''' the fore colour.
    ''' </summary>
    Public Sub change_dbatab_headercolor(ByVal headercolor As Color, ByVal forecolor As Color)
        For Each frm As Form In dbamdi.MdiChildren
            If TypeOf (frm) Is dbatab Then
                Dim dbtb As dbatab = CType(frm, dbatab)
                dbtb.pnltv.BackColor = headercolor
                dbtb.pnlobjlist.BackColor = headercolor
                dbtb.lblobj.BackColor = headercolor
                dbtb.pnlobjdet.BackColor = headercolor

                dbtb.lbltv.ForeColor = forecolor
                dbtb.lblobj.ForeColor = forecolor
                dbtb.lbldet.ForeColor = forecolor
            End If
        Next
    End Sub
    Public Sub change_readonly()
        ' Each explorer form applies its own read-only mode through set_readonlymode.
        For Each myform As dbatab In dbamdi.GetDBExplorerForms()
            myform.set_readonlymode()
        Next
    End Sub
    Public Sub change_sql_backcolor()
        ' Each SQL form's editor takes its back colour from ec_set_backcolor, called with Nothing
        ' as the second argument; the two methods below do the same for line colours.
        For Each myform As dbasql In dbamdi.GetSQLForms()
            ec_set_backcolor(myform.ec, Nothing)
        Next
    End Sub
    Private Sub change_sql_currentlinecolor()
        For Each myform As dbasql In dbamdi.GetSQLForms()
            ec_set_currentlinecolor(myform.ec, Nothing)
        Next
    End Sub
    Private Sub change_sql_changedlinecolor()
        For Each myform As dbasql In dbamdi.GetSQLForms()
            ec_set_changedlinescolor(myform.ec, Nothing)
        Next
    End Sub
    Private Sub change_sql_selectionmode()
    End Sub
    ''' <summary>
    ''' Applies opt.SQL_LineSpacing to every SQL editor; the empty Catch means a failure on one form
    ''' silently skips the rest.
    ''' </summary>
    Private Sub change_sql_linespacing()
        Try
            For Each myform As dbasql In dbamdi.GetSQLForms()
                myform.ec.SpaceBetweenLines = opt.SQL_LineSpacing.value
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub change_showadm()
        ' Every open dbatab gets set_showadm(False); other MDI children are skipped.
        For Each frm As System.Windows.Forms.Form In dbamdi.MdiChildren
            If TypeOf (frm) Is dbatab Then
                Dim dbtb As dbatab = CType(frm, dbatab)
                dbtb.set_showadm(False)
            End If
        Next


    End Sub

    Private Sub comsynreset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsynreset.Click
        ' Restores the default syntax colours through set_default_colors(False).
        set_default_colors(False)
    End Sub
    ''' <summary>
    ''' Index 0 edits the sample's fore colour and any other index its back colour; the dialog
    ''' starts at the current colour. Cancel or an unchanged colour returns without saving,
    ''' otherwise the change is saved for the item in lstsyntc. Errors go to L0 with no message.
    ''' </summary>
    Private Sub comsyntc_Click(ByVal index As Integer)
        On Error GoTo L0
        If index = 0 Then
            dlgColor.Color = txtsyntfor.ForeColor
            If dlgColor.ShowDialog() = DialogResult.Cancel Then Exit Sub
            If txtsyntfor.ForeColor.Equals(dlgColor.Color) Then Exit Sub
            txtsyntfor.ForeColor = dlgColor.Color
            save_syntax_changes(lstsyntc.Text)
        Else
            dlgColor.Color = txtsyntfor.BackColor
            If dlgColor.ShowDialog() = DialogResult.Cancel Then Exit Sub
            If txtsyntfor.BackColor.Equals(dlgColor.Color) Then Exit Sub
            txtsyntfor.BackColor = dlgColor.Color
            save_syntax_changes(lstsyntc.Text)
        End If
        Exit Sub
L0:
    End Sub
    Private Sub comsyntc0_Click(sender As Object, e As EventArgs) Handles _comsyntc_0.Click
        comsyntc_Click(0)
    End Sub
    Private Sub comsyntc1_Click(sender As Object, e As EventArgs) Handles _comsyntc_1.Click
        comsyntc_Click(1)
    End Sub
    Private Sub comsyntf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsyntf.Click
        On Error GoTo L0

        Dim fontsize As Single
        ' Val reads the leading number, so "10.5" gives 10.5 and empty text gives 0; a size of 0
        ' makes the Font constructor throw and ends the method at L0.
        fontsize = Val(txtsynfs.Text)
        dlgFont.Font = New Font(txtsynfont.Text, fontsize, font_bold(sql_fontbold))
        If dlgFont.ShowDialog() = DialogResult.Cancel Then Exit Sub

        txtsynfont.Text = dlgFont.Font.Name
        txtsynfs.Text = dlgFont.Font.Size
        ' The bold check box follows the chosen font, and sql_fontbold is then read back from it.
        chksynmbold.CheckState = IIf(dlgFont.Font.Bold, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        ' The shared SQL font variables are set from the controls before ed_save_font, which
        ' stores them.
        sql_fontname = txtsynfont.Text
        sql_fontsize = txtsynfs.Text
        sql_fontbold = chksynmbold.CheckState = System.Windows.Forms.CheckState.Checked
        ed_save_font()

        Exit Sub
L0:
    End Sub
    Private Sub comtrace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comtrace.Click
        show_debug_file()
    End Sub
    Private Sub comunitf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comunitf.Click
        On Error GoTo L0
        ' CDec throws on a non-numeric size, which jumps to L0 and leaves the font unchanged with
        ' no message.
        dlgFont.Font = New Font(txtunifont.Text, Convert.ToSingle(CDec(txtunifs.Text)))
        If dlgFont.ShowDialog() = DialogResult.Cancel Then Exit Sub

        txtunifont.Text = dlgFont.Font.Name
        txtunifs.Text = dlgFont.Font.Size
        ' Only flags the change; the new Unicode font is not applied here.
        unicode_font_changed = True
        Exit Sub
L0:
    End Sub
    ''' <summary>
    ''' Builds the form in order: general setup, tree, fixed 770x700 size, menus, control tags,
    ''' combo boxes, start page, licence-dependent controls, config grid, then load_options last,
    ''' once every control it fills exists. Any error is reported under the name load_options.
    ''' </summary>
    Private Sub dbaoptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        initialise_form(Me, False)

        initialise_tooltip(ToolTip1)
        build_tv(opt.DLEnableInterface.value)
        Me.Width = 770
        Me.Height = 700
        HaveSetHeight = True
        set_backcolor(Me, Nothing)
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            If TypeOf (ctrl) Is ToolStrip Then init_menubar(CType(ctrl, ToolStrip))
            If TypeOf (ctrl) Is MenuStrip Then init_menubar(CType(ctrl, MenuStrip))
        Next
        set_menu_image(menhelp, "help")


        ' comallowc_Click later reads check-box Tag values as AQTOptionBoolean objects.
        set_tags()


        load_combo_boxes()
        ' Nodes(1) is the default start page; the top-level nodes and their direct children are
        ' searched for the name in start_tab, and the last match wins.
        Dim reslttc As TreeNode = tvopt.Nodes(1)
        For Each node As TreeNode In tvopt.Nodes
            If node.Name = start_tab Then reslttc = node
            For Each node2 As TreeNode In node.Nodes
                If node2.Name = start_tab Then reslttc = node2
            Next
        Next
        tvopt.SelectedNode = reslttc
        ' nodeclick shows the page for the chosen node, and the first node is then scrolled into
        ' view.
        nodeclick(reslttc)
        tvopt.Nodes(0).EnsureVisible()


        Dim myIsLicensed As Boolean = IsLicensed()
        ' Row and column limits can be edited only when licensed and when that option is not
        ' locked.
        cmbrows.Enabled = myIsLicensed And Not opt.maxrows.locked
        cmbcols.Enabled = myIsLicensed And Not opt.maxcol.locked

        lblunreg.Visible = Not myIsLicensed
        _chkmorerows_0.Enabled = myIsLicensed

        Dim wincb As New WinComboBox
        grid_setup_xg(xgconfig, True, True, "simple")
        ' The config grid has four text columns; Columns(1) gets a combo editor whose list
        ' load_dbtypes fills.
        grid_setcols_xg(xgconfig, "Dbs Identifier,Dbs Type,Cfg File Name,Adm File Name", "", False, "", "", "f,f,f,f", True, "", False, "")
        With xgconfig
            .ReadOnly = False
            .Columns(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(wincb)
        End With
        cmr.AllowSort = False
        drt.FitHeightToEditors = True
        load_dbtypes(wincb)

        ' The job-related controls are shown only when aqtv11user is set.
        gbhexp.Visible = aqtv11user
        txtjobdir.Visible = aqtv11user
        comdirc8.Visible = aqtv11user
        comdefdir8.Visible = aqtv11user
        btngotojob.Visible = aqtv11user
        lbljob1.Visible = aqtv11user

        ' Profile changes start cleared; the hint text is shown only when profiles are not locked,
        ' and both labels show the same text.
        profiles_changed = False
        If Not OptionProfiles_Locked Then lblprof.Text = "Click on Save to save your changes"
        lblprofopt.Text = lblprof.Text

        load_options()
        Exit Sub
L0:
        err_msg_simple("load_options", Err.Description, "")
    End Sub

End Class
