' Runs the multi-table data compare form: loading and saving compare specs, previewing the
' per-table compare scripts, running the compare, and opening the report, diff and sync-script
' files it leaves behind. Checked, visible rows of grid xg name the tables. SaveOptionsFromGrid
' first copies the option grid xgopts, txtscript and cmbresync into base_compopt, and
' GenerateScript then clones base_compopt per row and keeps each clone in that row's Tag. The
' row-change handler, GetFile and the view menu read those Tags to find each table's output files.
' gen_sql_flag chooses the database that scripts run against through RunDB.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Partial Friend Class dbadatacompM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a saved compare spec. A non-empty string from get_file_text or FromString is treated
    ''' as the error text to show, and any runtime error falls through to the generic invalid-format
    ''' message.
    ''' </summary>
    Private Sub menopen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menopen.Click
On Error GoTo savekosmod_error
        Dim fname As String
        Dim leftstr As String

        Dim rt As String

        fname = get_open_file_name(datacomp_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv")
        If fname = "" Then Exit Sub

        ' The path is remembered before the read, so the next dialog starts here even when the
        ' load fails.
        datacomp_filename = fname
        rt = get_file_text(fname, leftstr)
        If leftstr <> "" Then
            MsgBox(leftstr)
            Exit Sub
        End If

        ' FromString returns an empty string on success; otherwise the returned text is shown and
        ' the screen is left unchanged.
        leftstr = datacomp_options_mult.FromString(rt)
        If leftstr <> "" Then
            MsgBox(leftstr)
            Exit Sub
        End If

        ' Screen controls are refreshed only after the spec has parsed.
        set_screen_variables_from_options()

        statmsg.Text = "Compare spec retrieved OK"

        Exit Sub
savekosmod_error:
        MsgBox("Note: file in invalid format. Will not be loaded.")
    End Sub

    ''' <summary>
    ''' Saves the current screen settings as a compare spec file through
    ''' datacomp_options_mult.ToString, the counterpart of the FromString call used when loading.
    ''' </summary>
    Private Sub mensave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensave.Click
On Error GoTo savekosmod_error
        Dim rt As String
        Dim fname As String
        ' Nothing is saved unless at least one table row passes GridCheckSelected.
        If Not GridCheckSelected(xg) Then Exit Sub

        ' set_options runs before the dialog so that datacomp_options_mult holds what the screen
        ' shows when it is serialized.
        set_options()

        fname = get_save_file_name(datacomp_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv")
        If fname = "" Then Exit Sub
        datacomp_filename = fname

        rt = datacomp_options_mult.ToString
        save_to_file(fname, rt)

        Exit Sub
' Errors while saving are reported.
savekosmod_error:
        MsgBox("Compare spec could not be saved: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Shows every generated per-table compare script in one message window, one script per line.
    ''' </summary>
    Private Sub menviewI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menviewI.Click
        Dim msg As String
        Dim sc As Collection
        Dim s As String
        Dim script As String
        Dim i As Short

        Try
            If Not GridCheckSelected(xg) Then Exit Sub

            ' Both compare databases must be set, because GenerateScript substitutes table names
            ' through dbs1.
            If datacomp_options_mult.dbs1 Is Nothing Or datacomp_options_mult.dbs2 Is Nothing Then
                MsgBox("You need to specify the Compare databases")
                Exit Sub
            End If

            msg = ""
            sc = GenerateScript()
            words_count = sc.Count
            ' Each script is followed by CRLF, so three selected tables produce three lines.
            For Each script In sc
                msg = msg & script & vbCrLf
            Next script

            ' GenerateScript returns an empty collection when no row is checked and visible, which
            ' leaves msg empty.
            If msg <> "" Then
                msg_box(msg, Me, "Compare Script", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            Else
                MsgBox("No tables selected")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one compare-spec string per checked, visible row of xg. Any exception ends the loop,
    ''' and only the scripts already built are returned.
    ''' </summary>
    Private Function GenerateScript() As Collection
        Dim sc As New Collection
        Dim opt_string As String
        Dim ds As String
        Dim dr As Xceed.Grid.DataRow
        Dim opt As datacomp_options_type
        ' Refreshes base_compopt from the option grid first, so every clone below reflects the
        ' current screen.
        SaveOptionsFromGrid()
        Try
            For Each dr In xg.DataRows
                If dr.IsBeingEdited Then dr.EndEdit()
                ' Option Strict Off lets the cell value be converted to Boolean late-bound; hidden
                ' rows are skipped even if they are checked.
                If dr.Cells(0).Value And dr.Visible Then
                    opt = New datacomp_options_type(False)
                    ' Each row gets its own clone, so per-table changes never touch base_compopt.
                    opt = CType(base_compopt.Clone, datacomp_options_type)
                    ' The row Tag is what xg_CurrentRowChanged, GetFile and the view menu later
                    ' read to locate this table's files.
                    dr.Tag = opt
                    ds = dr.Cells(1).Value

                    ' Applies the multi-table settings and the table name from cell 1 onto the
                    ' clone.
                    compdata_set_comp_options(datacomp_options_mult, opt, ds)
                    opt_string = opt.To_String(True)
                    ' Replaces the table-name token in the spec text with the first table of the
                    ' clone, resolved against the first database.
                    opt_string = load_data_replace_tname(datacomp_options_mult.dbs1, opt_string, opt.table(0))
                    sc.Add(opt_string)
                End If
            Next
        Catch ex As Exception

        End Try
        Return sc
    End Function

    ''' <summary>
    ''' Copies option-grid values into base_compopt and persists them under Settings/datacompoptM.
    ''' Each xgopts row's Tag is a numeric code that selects the field its cell 1 value fills.
    ''' </summary>
    Private Sub SaveOptionsFromGrid()
        Dim opstr As String
        Dim rowtype As Short
        Dim v As String
        Dim dr As Xceed.Grid.DataRow
        Try
            ' The script name and resync mode come from their own controls; gen_sql_flag is simply
            ' the combo index (0 none, 1 and 2 pick a database in RunDB).
            With base_compopt
                .gen_filename(0) = txtscript.Text
                .gen_sql_flag = CShort(cmbresync.SelectedIndex)
            End With
            For Each dr In xgopts.DataRows
                rowtype = dr.Tag
                v = dr.Cells(1).Value

                ' Codes without a Case are ignored. A CBool or CInt failure jumps to the Catch, so
                ' later rows are not applied and nothing is saved.
                Select Case rowtype
                    Case 4 : base_compopt.do_report = CBool(v)
                    Case 5 : base_compopt.report_filename = v
                    Case 6 : base_compopt.compare_blobs = CBool(v)
                    ' This row is shown inverted: a checked cell turns matchcase off.
                    Case 7 : base_compopt.matchcase = Not CBool(v)
                    Case 8 : base_compopt.matchnulls = CBool(v)
                    ' Val yields 0 for non-numeric text, while CInt here throws on it.
                    Case 9 : base_compopt.maxrows = CInt(v)
                    Case 10 : base_compopt.maxdiffs = Val(v)
                    Case 11 : base_compopt.ignore_diff_in_tstamp_scale = CBool(v)
                    Case 12 : base_compopt.numeric_compare = CShort(Val(v))
                    Case 13 : base_compopt.twopass = CBool(v)
                    Case 14 : base_compopt.twopass_delay = CInt(Val(v))

                    Case 15 : base_compopt.diff_file = v
                    Case 16 : base_compopt.gen_diff = CBool(v)
                    Case 17 : base_compopt.gen_sepfiles = CBool(v)
                    Case 18 : base_compopt.gen_filename(1) = v
                    Case 19 : base_compopt.gen_filename(2) = v
                    Case 20 : base_compopt.gen_filename(3) = v
                    Case 21 : base_compopt.twopass_use_parameterized_query = CBool(v)
                    Case 22 : base_compopt.gen_updates = CBool(v)
                    Case 23 : base_compopt.gen_inserts = CBool(v)
                    Case 24 : base_compopt.gen_deletes = CBool(v)
                    Case 25 : base_compopt.gen_updates_as_delete_insert = CBool(v)
                    Case 26 : base_compopt.xl_rpt_write = CBool(v)
                    Case 27 : base_compopt.xl_rpt_filename = v
                    Case 28 : base_compopt.xl_rpt_sheetname = v
                    Case 29 : base_compopt.xl_rpt_file_format = v
                    Case 30 : base_compopt.xl_rpt_onlydiff = CBool(v)
                    Case 31 : base_compopt.gen_sepfiles_only = CBool(v)
                End Select
            Next
            opstr = base_compopt.To_String(False)
            Save_Setting("Settings", "datacompoptM", opstr, False, False, False)
        Catch ex As Exception
            err_msg_simple("dbadatacompM > SaveOptionsFromGrid", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the compare for every checked, visible table in on-screen sort order, then updates the
    ''' script and report buttons. The early exits come before set_buttons(True), so no button state
    ''' needs restoring.
    ''' </summary>
    Private Sub btncomp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btncomp.Click
        Dim oldrow As Xceed.Grid.DataRow
        Dim msg, rc As String
        Dim ct As Integer
        Dim type As Short
        Try
            oldrow = Nothing
            msg = ""

            ct = 0
            type = 0
            rc = ""

            ' Clears the pause and abort flags that the compare polls during a run.
            pause = False
            abort = False

            If Not CheckDBSOK(msg, False) Then
                MsgBox(msg) : Exit Sub
            End If

            If Not GridCheckSelected(xg) Then Exit Sub
            set_options()

            set_buttons(True)
            set_cols_vis(True)
            btnvscript.Visible = False
            btnrscript.Visible = False

            ' Widens column 3 so the compare status text fits; for example, a width of 150 becomes
            ' 180.
            If xg.Columns(3).Width < 170 Then xg.Columns(3).Width = 180

            Dim c As New Collection
            ' GetSortedDataRows keeps the run in the order the user sees. Each objlist carries the
            ' row so the compare can write results back to it.
            For Each dr As Xceed.Grid.DataRow In xg.GetSortedDataRows(True)
                If dr.IsBeingEdited Then dr.EndEdit()
                If dr.Cells(0).Value And dr.Visible Then
                    If oldrow Is Nothing Then oldrow = dr
                    Dim obj As AQTMultObjects.objlist
                    obj = New AQTMultObjects.objlist
                    obj.objname = dr.Cells(1).Value
                    obj.dr = dr
                    c.Add(obj)
                End If
            Next


            ' The checked-item list is saved only on a fresh run, not when resuming after a pause.
            If Not has_been_paused Then SaveCheckedItems(xg)
            running_compare = True
            Dim pvt_temp As Boolean
            Dim reset_val As Boolean
            ' The reset checkbox is read before the call and rewritten afterwards from
            ' has_been_paused.
            reset_val = chkreset.Checked
            sc.Panel2Collapsed = True
            sc.Refresh()
            ' A non-empty return string is shown as the status text.
            rc = compare_data_mult(c, datacomp_options_mult, btnabort, statmsg, statcomp, reset_val, menretain.Checked, "", False, Nothing)
            If rc <> "" Then statmsg.Text = rc

            oldrow = CType(xg.CurrentRow, DataRow)
            ' Clearing the current row fires xg_CurrentRowChanged with no row, which collapses the
            ' result panel.
            xg.CurrentRow = Nothing
            chkreset.Checked = Not has_been_paused


            ' In single-file mode the one script path is kept in btnvscript.Tag, which both the
            ' view and run buttons read.
            If base_compopt.IsSingleScriptFile Then
                pvt_temp = fileok(base_compopt.gen_filename(0))
                'use our standard var since one of the options passed to the big compare function can change the setting
                btnvscript.Tag = base_compopt.gen_filename(0)
            Else
                pvt_temp = False
            End If
            btnvscript.Visible = pvt_temp
            ' The run button appears only while the generated script exists, is non-empty, and has
            ' not yet been run.
            btnrscript.Visible = pvt_temp And (Not datacomp_options_mult.have_run_script)
            btnreport.Tag = datacomp_options_mult.report_filename

            menlast.Enabled = True

            If Not pause Then has_been_paused = False

        Catch ex As Exception

        End Try
        ' These run after the Try, so even when the compare throws the flag is cleared and the
        ' buttons are restored.
        running_compare = False
        set_buttons(False)
    End Sub

    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
    End Sub

    ''' <summary>
    ''' Shows the result panel for the selected row when that row has stored options and a non-empty
    ''' status in cell 3. With no row the panel collapses and the buttons keep their last state.
    ''' </summary>
    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        Try

            Dim dr As DataRow
            Dim newrow, enableview As Boolean
            Dim opts As datacomp_options_type
            Dim fname, f As String
            dr = (CType(xg.CurrentRow, DataRow))
            enableview = False
            If Not dr Is Nothing Then
                If Not dr.Tag Is Nothing And dr.Cells(3).Value <> "" Then
                    enableview = True
                    ' The detail text for the result label is kept in the Tag of cell 10, not in
                    ' its value.
                    lblresult.Text = clean_text(dr.Cells(10).Tag, 0)
                    opts = CType(dr.Tag, datacomp_options_type)
                    fname = opts.actual_reportfile
                    f = opts.actual_gen_filename(0)
                    ' The report button needs reporting switched on and a report file that exists
                    ' and is non-empty.
                    btnreport.Enabled = opts.do_report And fileok(fname)
                    ' Per-table script buttons apply only when scripts are generated into separate
                    ' files per table.
                    If opts.gen_sql_flag <> 0 And Not base_compopt.IsSingleScriptFile Then
                        newrow = fileok(f)
                        If newrow Then
                            ' A script of 2 bytes or fewer is treated as empty, so the buttons
                            ' stay hidden.
                            newrow = FileLen(f) > 2
                        End If
                    Else
                        newrow = False
                    End If
                    btnscript.Visible = newrow
                    btnscriptR.Visible = newrow
                End If
            End If
            sc.Panel2Collapsed = Not enableview

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected row's report file in the plain viewer.
    ''' </summary>
    Private Sub btnreport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnreport.Click
        Dim rptfile As String
        rptfile = GetFile(CType(xg.CurrentRow, DataRow), 0)
        If rptfile <> "" Then showfile(rptfile)
    End Sub

    ''' <summary>
    ''' Returns one of the current row's output paths: index 0 gives the report, 1 the diff file, 2
    ''' the script. Any other index, a missing row or a missing Tag gives an empty string.
    ''' </summary>
    Public Function GetFile(ByVal dr As DataRow, ByVal index As Short) As String
        Dim opts As datacomp_options_type
        GetFile = ""
        Try
            ' The row is always taken from the grid's current row, whatever row was passed in.
            dr = CType(xg.CurrentRow, DataRow)
            If dr Is Nothing Then Exit Function
            If dr.Tag Is Nothing Then Exit Function

            opts = CType(dr.Tag, datacomp_options_type)
            Select Case index
                Case 0 : GetFile = opts.actual_reportfile
                Case 1 : GetFile = opts.actual_diff_file
                Case 2 : GetFile = opts.actual_gen_filename(0)
            End Select
        Catch Ex As Exception
            GetFile = ""
        End Try
    End Function

    ''' <summary>
    ''' Opens a file either as a runnable script or in the plain viewer. An empty name does nothing,
    ''' and a missing or zero-length file only shows filemsg.
    ''' </summary>
    Public Sub showfile(ByVal fname As String, Optional ByVal showasscript As Boolean = False)
        Try
            If fname <> "" Then
                If Not fileok(fname) Then
                    filemsg(fname)
                Else
                    ' Script display also needs a target database from RunDB; without one
                    ' ShowScript shows nothing.
                    If showasscript Then
                        ShowScript(fname)
                    Else
                        view_file(fname, Me)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnscript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnscript.Click
        Dim fname As String
        fname = GetFile(CType(xg.CurrentRow, DataRow), 2)
        ' Without showasscript the per-table script opens in the plain viewer, not the script
        ' window.
        If fname <> "" Then ShowFile(fname)
    End Sub

    ''' <summary>
    ''' Lets the user pick the script file name while keeping the &lt;tname&gt; placeholder.
    ''' </summary>
    Private Sub btnselscript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnselscript.Click
        Dim dir As String
        Dim f As String

        f = txtscript.Text
        ' Angle brackets are not allowed in Windows file names, so the placeholder is swapped to
        ' [tname] for the dialog and restored afterwards.
        f = Replace(f, "<tname>", "[tname]")
        dir = get_save_file_name(f, "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql", 2, "Select Script File", "", True)
        If dir = "" Then Exit Sub
        dir = Replace(dir, "[tname]", "<tname>")
        ' Grid edits are saved before Change_Scipt_FileName reloads the option grid from
        ' base_compopt.
        SaveOptionsFromGrid()
        txtscript.Text = dir
        Change_Scipt_FileName(dir)
    End Sub

    ''' <summary>
    ''' Applies a new script name to base_compopt and rebuilds the option grid.
    ''' </summary>
    Private Sub Change_Scipt_FileName(ByVal fname As String)
        ' A name with no "<" is single-file mode; changing Checked also fires
        ' chkusesinglefile_CheckedChanged unless the grid is loading.
        chkusesinglefile.Checked = (InStr(fname, "<") = 0)
        base_compopt.gen_filename(0) = fname
        ' Lets base_compopt derive its other script names from gen_filename(0).
        base_compopt.SetScriptFileNames()
        LoadOptionGrid()
    End Sub

    ''' <summary>
    ''' Switches between one script file and per-table files by editing txtscript, then rebuilds the
    ''' option grid.
    ''' </summary>
    Private Sub chkusesinglefile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkusesinglefile.CheckedChanged
        Dim single_file As Boolean
        Dim newfname As String
        Try
            ' Ignored while LoadOptionGrid is setting controls, so loading the grid does not
            ' rewrite the file name.
            If loading_option_grid Then Exit Sub
            set_single_file(txtscript, chkusesinglefile.Checked)
            newfname = txtscript.Text
            base_compopt.gen_filename(0) = newfname
            base_compopt.SetScriptFileNames()
            LoadOptionGrid()
            single_file = chkusesinglefile.Checked
            ' The run-script and show-report choices apply only to a single script file.
            cmbrunscript.Enabled = single_file
            cmbshowrpt.Enabled = single_file
            Label11.Enabled = single_file
            Label12.Enabled = single_file
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds or removes the &lt;tname&gt; placeholder in a file name. Removal also drops one "_"
    ''' directly before it and repeats for each occurrence.
    ''' </summary>
    Private Sub set_single_file(ByVal txt As TextBox, ByVal makesingle As Boolean)
        Dim f As String
        Dim s, e As Short
        Dim suffix As String
        Try
            f = txt.Text
            If Not makesingle Then
                ' This presence check ignores case, while the removal search below is
                ' case-sensitive.
                If InStr(f, "<tname>", CompareMethod.Text) = 0 Then
                    f = file_addtoname(f, "_<tname>")
                End If
            Else
                s = InStr(f, "<tname>")
                Do While s <> 0
                    ' e is the closing ">" of the placeholder; everything after it is kept as the
                    ' suffix.
                    e = InStr(s, f, ">")
                    If e > 0 Then
                        suffix = Mid(f, e + 1)
                        ' Example: "C:\out\sync_<tname>.sql" gives s = 13 and e = 19, with the "_"
                        ' at 12, so s becomes 12 and the result is "C:\out\sync" & ".sql".
                        If Mid(f, s - 1, 1) = "_" Then s = s - 1
                        f = Strings.Left(f, s - 1) & suffix
                        s = InStr(f, "<tname>")
                    Else
                        s = 0
                    End If
                Loop
            End If
            txt.Text = f
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 means no sync script, so the script-file controls are disabled.
    ''' </summary>
    Private Sub cmbresync_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbresync.SelectedIndexChanged
        Dim enable As Boolean
        enable = (cmbresync.SelectedIndex > 0)
        txtscript.Enabled = enable
        btnselscript.Enabled = enable
        chkusesinglefile.Enabled = enable
        SetResyncDesc()
    End Sub

    ''' <summary>
    ''' Rebuilds the resync description from the selected mode and the schema and database names on
    ''' screen.
    ''' </summary>
    Private Sub SetResyncDesc()
        Label10.Text = CompareResyncDesc(CShort(cmbresync.SelectedIndex), txtschema1.Text, txtschema2.Text, txtdbs1.Text, txtdbs2.Text)
    End Sub

    ''' <summary>
    ''' True only for an existing file longer than zero bytes; any exception gives False.
    ''' </summary>
    Function fileok(ByVal fname As String) As Boolean
        Try
            If Not fileexists(fname, True) Then fileok = False : Exit Function
            fileok = (FileLen(fname) > 0)
        Catch
            fileok = False
        End Try
    End Function

    Private Sub btnvscript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnvscript.Click
        Try
            Dim fname As String
            fname = CType(btnvscript.Tag, String)
            ShowScript(fname)
        Catch ex As Exception
        End Try
    End Sub

    Sub filemsg(ByVal fname As String)
        MsgBox("File " & fname & " does not exist or is empty")
    End Sub

    ''' <summary>
    ''' Runs the single script file recorded in btnvscript.Tag after the last compare.
    ''' </summary>
    Private Sub btnrscript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnrscript.Click
        Dim fname As String
        fname = CType(btnvscript.Tag, String)
        RunScript(fname)
    End Sub

    ''' <summary>
    ''' Opens the script in the dbalog window against the database chosen by gen_sql_flag. The form
    ''' is modal to dbamdi and is disposed by Using.
    ''' </summary>
    Sub RunScript(ByVal fname As String)
        Try
            Dim sd, s As String
            Dim db As AQTDatabase
            ' With gen_sql_flag 0 there is no target database, so nothing runs.
            db = RunDB()
            If db Is Nothing Then Exit Sub
            If fname = "" Then Exit Sub

            sd = opt.semidelim(db)
            Using frm As New dbalog
                With frm
                    .setvars(db, "S", Nothing, "", "", "")
                    .loadgrid_xg(sd, , , fname)
                    .ShowDialog(dbamdi)
                End With
            End Using
        Catch ex As Exception
            err_msg_simple("dbadatacompM > RunScript", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps gen_sql_flag to a target: 1 gives the first compare database, 2 the second, and any
    ''' other value gives Nothing.
    ''' </summary>
    Function RunDB() As AQTDatabase
        Select Case base_compopt.gen_sql_flag
            Case 1 : Return datacomp_options_mult.dbs1
            Case 2 : Return datacomp_options_mult.dbs2
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Shows a script's text in a message window that is tied to the target database, with that
    ''' database's name in the title.
    ''' </summary>
    Sub ShowScript(ByVal fname As String)
        Dim s As String
        Dim db As AQTDatabase
        Try
            ' The file check comes before the database check, so a missing file is reported even
            ' when no target is set.
            If Not fileok(fname) Then filemsg(fname) : Exit Sub
            db = RunDB()
            If db Is Nothing Then Exit Sub

            s = read_file(fname, 0, False, True, False, True, True, "")
            msg_box(s, Me, "Synchronization script (note: this will run against " & db.name & ")", False, True, False, False, Nothing, True, db, False, 0, False, False, "", False, False, Nothing)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the count of selected tables into the status label.
    ''' </summary>
    Public Sub GridSelectedMsg(ByVal statmsg As ToolStripStatusLabel, ByVal xg As Xceed.Grid.GridControl)
        statmsg.Text = format_word("table", GridNumSelected(xg), False) & " will be compared"
    End Sub

    ''' <summary>
    ''' Separate update, insert and delete scripts open in script mode, using paths set when the
    ''' view menu opened.
    ''' </summary>
    Private Sub menscriptU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menscriptU.Click
        showfile(CType(menscriptU.Tag, String), True)
    End Sub

    Private Sub menscriptI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menscriptI.Click
        showfile(CType(menscriptI.Tag, String), True)
    End Sub

    Private Sub menscriptD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menscriptD.Click
        showfile(CType(menscriptD.Tag, String), True)
    End Sub


    Private Sub mendiff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mendiff.Click
        showfile(CType(mendiff.Tag, String))
    End Sub



    ''' <summary>
    ''' Sets the script and diff menu items' paths and enables each one only when its file exists
    ''' and is non-empty.
    ''' </summary>
    Private Sub menviewT_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menviewT.DropDownOpening
        Dim opts As datacomp_options_type
        ' Slots 0 to 4 map to the single script, the update, insert and delete scripts, and the
        ' diff file, in that order.
        Dim choices(4) As Boolean
        Dim dr As DataRow
        Dim i As Short
        Try
            For i = 0 To 4
                choices(i) = False
            Next

            ' In single-file mode the shared options apply; otherwise the selected row's stored
            ' options are used.
            If base_compopt.IsSingleScriptFile Then
                opts = base_compopt
            Else
                dr = (CType(xg.CurrentRow, DataRow))
                ' With no current row, or a row with no stored options, every item stays disabled.
                If dr Is Nothing OrElse dr.Tag Is Nothing Then GoTo assign
                opts = CType(dr.Tag, datacomp_options_type)
            End If

            ' The Tags are set here so each menu item's click handler opens the path shown for the
            ' current selection.
            menscript.Tag = opts.actual_gen_filename(0)
            menscriptU.Tag = opts.actual_gen_filename(1)
            menscriptI.Tag = opts.actual_gen_filename(2)
            menscriptD.Tag = opts.actual_gen_filename(3)
            mendiff.Tag = opts.actual_diff_file

            If opts.gen_sql_flag <> 0 Then
                choices(0) = fileok(opts.actual_gen_filename(0))
                ' The separate update, insert and delete files are checked only when generating
                ' separate files.
                If opts.gen_sepfiles Then
                    For i = 1 To 3
                        choices(i) = fileok(opts.actual_gen_filename(i))
                    Next
                End If
            End If


            If opts.gen_diff Then choices(4) = fileok(opts.actual_diff_file)


' Reached directly when no options are available, which leaves the earlier Tags in place but all
' items disabled.
assign:
            menscript.Enabled = choices(0)
            menscriptU.Enabled = choices(1)
            menscriptI.Enabled = choices(2)
            menscriptD.Enabled = choices(3)
            mendiff.Enabled = choices(4)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the single script in script mode using the path stored when the menu opened.
    ''' </summary>
    Private Sub menscript_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menscript.Click
        showfile(CType(menscript.Tag, String), True)
    End Sub

    ''' <summary>
    ''' Runs the selected row's own script, unlike btnrscript, which runs the shared single file.
    ''' </summary>
    Private Sub btnscriptR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnscriptR.Click
        Dim fname As String
        fname = GetFile(CType(xg.CurrentRow, DataRow), 2)
        If fname <> "" Then RunScript(fname)
    End Sub

    Private Sub menhelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menhelp.Click
        show_help(1556, Me)
    End Sub
End Class
