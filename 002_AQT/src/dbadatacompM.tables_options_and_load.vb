' A form for comparing data across many table pairs. Grid xg lists each pair: column 0 is the
' select check box, column 1 is the Compare table, column 2 is the Compare-to name built from a
' mask, column 3 holds comments and columns 4–9 hold results. Grid xgopts lists the compare
' settings. set_screen_variables_from_options copies datacomp_options_mult into the controls, and
' set_options copies them back, turning the checked rows into an include or exclude list. The
' loading_grid flag silences the text-change and edit-end handlers while controls are filled.
' CheckSourceTablesExist reads schema2_coll, which get_schema2_coll must fill first.
Imports Xceed.Grid

Partial Class dbadatacompM
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------------
    Private Sub CheckSourceTablesExist(Optional ByVal DoNotChangeSelection As Boolean = False)
        ' Checks each row's column 2 name against schema2_coll and writes a comment in column 3. A
        ' row is marked yellow when its table is missing, or when both sides use the same database
        ' object and schema text, since it would be compared with itself. Unless
        ' DoNotChangeSelection is set, marked rows are unchecked and the others checked.
        Dim msg As String
        Dim row As DataRow
        Dim same_db_schema As Boolean
        Dim tabexists As Boolean, some_not_exist As Boolean

        Try
            ' Object.Equals counts two Nothing databases as equal. The schemas are compared as
            ' textbox text, case-sensitively, not taken from the option fields.
            same_db_schema = Object.Equals(datacomp_options_mult.dbs1, datacomp_options_mult.dbs2) And (txtschema1.Text = txtschema2.Text)
            For Each row In xg.DataRows
                msg = ""
                ' If schema2_coll is Nothing, SourceTableExists returns False, so every row would
                ' be marked "Table does not exist".
                tabexists = SourceTableExists(schema2_coll, CStr(row.Cells(2).Value))
                ' The Tag keeps the existence result apart from the check value, so it survives
                ' later changes to the check box.
                row.Cells(0).Tag = tabexists
                If tabexists Then
                    If same_db_schema Then
                        msg = "Tables are the same"
                    End If
                Else
                    msg = "Table does not exist"
                    some_not_exist = True

                End If
                If msg = "" Then
                    row.Cells(2).ResetBackColor()
                    row.Cells(3).Value = ""
                    If Not DoNotChangeSelection Then
                        row.Cells(0).Value = True
                    End If
                Else
                    row.Cells(2).BackColor = Color.Yellow
                    row.Cells(3).Value = msg
                    If Not DoNotChangeSelection Then
                        row.Cells(0).Value = False
                    End If
                End If
                row.Cells(3).ResetBackColor()
            Next
            ' msg is reused. CheckDBSOK resets it, and when setup is incomplete the status bar
            ' shows that hint instead of the selection count.
            msg = ""
            If Not CheckDBSOK(msg) Then
                statmsg.Text = msg
            Else
                GridSelectedMsg(statmsg, xg)
            End If
            ' The show-selected view is refreshed only when this call may have changed the checks.
            If chkshowsel.Checked And Not DoNotChangeSelection Then ShowSelected(True)
            GridSetColWidth(xg, 1000)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A row stays visible when its column 1 name matches the stored filter. With showsel it must
    ''' also be checked. Example: a matching but unchecked row is hidden for True and shown for
    ''' False.
    ''' </summary>
    Private Sub ShowSelected(ByVal showsel As Boolean)
        Dim match As Boolean
        Dim row As DataRow
        Try
            For Each row In xg.DataRows
                match = matches_filter(datacomp_options_mult.filter, row.Cells(1).Value)
                If showsel Then
                    row.Visible = CBool(row.Cells(0).Value And match)
                Else
                    row.Visible = match
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the grid-wide check or uncheck, then updates the count in the status bar.
    ''' </summary>
    Private Sub SelectItems(ByVal sel As Boolean, ByVal CheckTabExists As Boolean)
        Try
            GridSelectItems(xg, sel, CheckTabExists)
            GridSelectedMsg(statmsg, xg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tests in a fixed order and stops at the first failure, returning False with a hint in msg:
    ''' Compare database, Compare schema, Compare-to database, Compare-to schema, then CheckOptions
    ''' when check_options is True.
    ''' </summary>
    Public Function CheckDBSOK(ByRef msg As String, Optional ByVal check_options As Boolean = True) As Boolean
        msg = ""
        If datacomp_options_mult.dbname1 = "" Or datacomp_options_mult.dbs1 Is Nothing Then
            msg = "Note: you need to specify the Compare database"
            Return False
        End If
        ' dbs1 cannot be Nothing here because the test above already returned in that case. This
        ' matters since And evaluates both sides. The schema is required only when dbms_owner is
        ' non-empty.
        If datacomp_options_mult.schema1 = "" And datacomp_options_mult.dbs1.dbms_owner <> "" Then
            msg = "Note: you need to specify the Compare Schema"
            Return False
        End If
        If datacomp_options_mult.dbname2 = "" Or datacomp_options_mult.dbs2 Is Nothing Then
            msg = "Note: you need to specify the Compare-to database"
            Return False
        End If
        ' As above, dbs2 is known to be set. Without that early return, reading dbs2.dbms_owner
        ' would throw.
        If datacomp_options_mult.schema2 = "" And datacomp_options_mult.dbs2.dbms_owner <> "" Then
            msg = "Note: you need to specify the Compare-to Schema"
            Return False
        End If
        If check_options Then
            msg = CheckOptions()
            If msg <> "" Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Clears schema1_coll first so an old list never outlives a database change. With no Compare
    ''' database, it may prompt for one. If one is still missing, it fills column 2 from the mask
    ''' and rechecks existence. Otherwise it loads the table list, passing chktabs.Checked as the
    ''' last argument.
    ''' </summary>
    Public Sub get_schema1_coll(ByVal PromptIfMissing As Boolean)
        schema1_coll = Nothing
        statmsg.Text = ""
        If datacomp_options_mult.dbs1 Is Nothing Then
            If PromptIfMissing Then prompt_for_database1()
            If datacomp_options_mult.dbs1 Is Nothing Then
                SetSourceTableNamesFromMask()
                CheckSourceTablesExist()
            End If
        Else
            schema1_coll = GetTableCollection2(datacomp_options_mult.dbs1, datacomp_options_mult.schema1, False, chktabs.Checked)
        End If
        Dim msg As String = ""
        If Not CheckDBSOK(msg) Then
            statmsg.Text = msg
        End If
    End Sub


    ''' <summary>
    ''' Loads the Compare-to table list. target_coll_needs_refreshing is cleared only after a forced
    ''' refresh, so a cached load leaves it as it was.
    ''' </summary>
    Public Sub get_schema2_coll(ByVal refresh As Boolean)
        schema2_coll = GetTableCollection2(datacomp_options_mult.dbs2, datacomp_options_mult.schema2, refresh)
        If refresh Then target_coll_needs_refreshing = False
    End Sub

    ''' <summary>
    ''' Rebuilds every column 2 name from the mask, the Compare-to schema and the column 1 name.
    ''' Existence is not checked here, so callers follow with CheckSourceTablesExist.
    ''' </summary>
    Private Sub SetSourceTableNamesFromMask()
        Dim tabname As String
        Dim row As DataRow
        Dim mask As String
        mask = txtmask.Text
        For Each row In xg.DataRows
            tabname = row.Cells(1).Value
            row.Cells(2).Value = load_replace_mask(mask, datacomp_options_mult.schema2, tabname)
        Next
    End Sub


    ''' <summary>
    ''' Linear, case-insensitive match through ToLower, so "Orders" matches "ORDERS". A Nothing list
    ''' gives False. Every item is read as a String.
    ''' </summary>
    Public Function SourceTableExists(ByVal tablistcoll As Collection, ByVal tabname As String) As Boolean
        If tablistcoll Is Nothing Then Return False
        For Each str As String In tablistcoll
            If str.ToLower = tabname.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function CheckOptions() As String
        Dim msg As String = ""

        Return msg
    End Function

    Private Sub set_screen_variables_from_options()
        Dim opts As AQTCompOptionsM
        Dim msg As String
        Dim row As DataRow
        Try
            ' Set first so that filling txtfilter and txtmask below does not fire their
            ' TextChanged handlers, which would overwrite the options and rebuild the grid midway.
            loading_grid = True

            opts = datacomp_options_mult
            txtdbs1.Text = opts.dbname1
            txtschema1.Text = opts.schema1
            txtdbs2.Text = opts.dbname2
            txtschema2.Text = opts.schema2
            txtfilter.Text = opts.filter
            txtmask.Text = opts.match_tables
            txtreportfile.Text = opts.report_filename

            ' Stored integers become combo indexes directly. A value outside the list throws,
            ' skipping to the Catch below.
            cmbshowrpt.SelectedIndex = opts.show_rpt_file
            cmbshowscript.SelectedIndex = opts.show_script_file
            cmbrunscript.SelectedIndex = opts.run_script_file
            txtlog.Text = opts.run_script_logfile
            chkscriptstop.Checked = opts.run_script_stoponerror
            chklogerrs.Checked = opts.run_script_onlylogerrors
            LoadOptions(opts.compopts)
            ' Only the local reference is dropped; datacomp_options_mult itself is untouched.
            opts = Nothing
            ' SetDatabases resolves the stored database names. Any message is shown, and a name
            ' that did not resolve is blanked so the textbox never names a database that is not
            ' connected.
            msg = datacomp_options_mult.SetDatabases()
            If msg <> "" Then MsgBox(msg)
            If datacomp_options_mult.dbs1 Is Nothing Then txtdbs1.Text = ""
            If datacomp_options_mult.dbs2 Is Nothing Then txtdbs2.Text = ""
            loading_grid = False
            ' Checks are restored only when a saved include or exclude list exists. Otherwise they
            ' stay as the existence check or the user left them.
            If datacomp_options_mult.include_tables IsNot Nothing Or datacomp_options_mult.exclude_tables IsNot Nothing Then
                For Each row In xg.DataRows
                    row.Cells(0).Value = CBool(datacomp_options_mult.ShowTable(row.Cells(1).Value))
                Next
            End If
        Catch ex As Exception
        End Try
        ' Repeated outside the Try so the flag is cleared even when an exception jumps to the
        ' Catch.
        loading_grid = False
    End Sub

    ''' <summary>
    ''' Refuses to close during a compare. Otherwise it saves the window position with the same 3,
    ''' 36 arguments that the Load handler uses to restore it.
    ''' </summary>
    Private Sub dbadatacompM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If running_compare Then
            MsgBox("Cannot close the window while the compare is running")
            e.Cancel = True
        Else
            window_savepos_simple(Me, 3, 36)
        End If
    End Sub

    ''' <summary>
    ''' Restores the window position, builds xg's eleven columns with an editable select column, and
    ''' shows the row selector with single-click edit.
    ''' </summary>
    Private Sub dbadatacompM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        window_setpos_simple(Me, 3, 36, "CompMult")
        initialise_form(Me)
        Label16.Text = Label15.Text
        If Not IsLicensedExtended() And msgflag(4) Then ShowExtendedEvalMsg()
        grid_setup_xg(xg)
        grid_setcols_xg(xg, "Select,Table1,Table2,Comments,Read1,Read2,OK,Not in Tab1,Not in Tab2,Diff,err", "50,150,200,250,50,50,50,50,50,50", , "b,s,s,s,i,i,i,i,i,i", "t,t,t,t,f,f,f,f,f,f,f", "f,t,t,t,t,t,t,t,t,t", True)
        xg.RowSelectorPane.Visible = True
        xg.ReadOnly = False
        xg.SingleClickEdit = True
        ' Attached to the row template so rows built from it report edit ends to xg_endedit.
        AddHandler xg.DataRowTemplate.EditEnded, AddressOf xg_endedit
        xgsel = New GridSelection(False)
        xgsel.SetGrid(xg)
        GridEnableMouseOverSelect(xg, xgsel)
    End Sub

    ''' <summary>
    ''' Keeps the selected count in the status bar current after each cell edit, except during
    ''' loading.
    ''' </summary>
    Private Sub xg_endedit(ByVal sender As Object, ByVal e As System.EventArgs)
        If loading_grid Then Exit Sub
        GridSelectedMsg(statmsg, xg)
    End Sub

    ''' <summary>
    ''' The report path comes from btnreport.Tag, not from txtreportfile. When the file is missing,
    ''' filemsg reports it and nothing opens.
    ''' </summary>
    Private Sub btnrpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrpt.Click

        Try
            Dim fname As String
            fname = btnreport.Tag
            If Not fileexists(fname) Then
                filemsg(fname)
                Exit Sub
            End If
            show_file(fname, Me)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rechecks every row, clears the result columns 3–9 and their colours, drops the stored result
    ''' tags, hides the result columns and collapses the lower panel. It then reruns the existence
    ''' check, which may uncheck missing or self-compared tables again.
    ''' </summary>
    Private Sub btnreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreset.Click
        Dim row As DataRow
        Dim colnum As Short

        Try
            For Each row In xg.DataRows
                row.Cells(0).Value = True
                row.Cells(3).Value = ""
                For colnum = 3 To 9
                    row.Cells(colnum).Value = Nothing
                    row.Cells(colnum).ResetBackColor()
                Next
                row.Cells(4).Tag = Nothing
                row.Tag = Nothing
            Next
            set_cols_vis(False)
            sc.Panel2Collapsed = True
            CheckSourceTablesExist()

            SetCheckedItems(xg)


            chkreset.Checked = True
            GridSelectedMsg(statmsg, xg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the shared abort flag; the compare itself reads it.
    ''' </summary>
    Private Sub btnabort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnabort.Click
        abort = True
    End Sub

    ''' <summary>
    ''' Besides pausing, it records that a pause happened and unticks chkreset, which btnreset sets
    ''' again.
    ''' </summary>
    Private Sub btnpause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpause.Click
        pause = True
        has_been_paused = True
        chkreset.Checked = False
    End Sub

    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Compare, report and close are disabled while running; abort and pause are visible only then.
    ''' </summary>
    Public Sub set_buttons(ByVal running As Boolean)
        Try
            btncomp.Enabled = Not running
            btnrpt.Enabled = Not running
            btnclose.Enabled = Not running
            btnabort.Visible = running
            btnpause.Visible = running
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Covers columns 4–9 (Read1 through Diff). The last column, err, is left as it is.
    ''' </summary>
    Public Sub set_cols_vis(ByVal vis As Boolean)
        Dim index As Short
        For index = 4 To 9
            xg.Columns(index).Visible = vis
        Next
    End Sub

    Private Sub txtfilter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Enter
        Try
            ' Placeholder text: cleared on entry, and restored by the Leave handler when the box
            ' is left empty.
            If txtfilter.Text = "Filter objects" Then txtfilter.Text = ""
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        If txtfilter.Text = "" Then txtfilter.Text = "Filter objects"
    End Sub

    ''' <summary>
    ''' Stores the filter and clears the mouse selection before filtering. Show-selected is applied
    ''' again afterwards, because filtering alone would reveal unchecked rows.
    ''' </summary>
    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        If loading_grid Then Exit Sub
        datacomp_options_mult.filter = txtfilter.Text
        xgsel.ResetSelection()
        do_filter_xg(txtfilter.Text, xg, statmsg)
        If chkshowsel.Checked Then ShowSelected(True)
        GridSelectedMsg(statmsg, xg)
    End Sub

    Private Sub chkshowsel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkshowsel.CheckedChanged
        ShowSelected(chkshowsel.Checked)
    End Sub

    ''' <summary>
    ''' A new mask renames every Compare-to table and reruns the existence check, which also resets
    ''' the checks.
    ''' </summary>
    Private Sub txtmask_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtmask.TextChanged
        If loading_grid Then Exit Sub
        SetSourceTableNamesFromMask()
        CheckSourceTablesExist()
    End Sub

    '----------------------------------------------------------------------------------
    Public Sub set_options()
        ' Copies the controls into datacomp_options_mult, then stores the shorter table list. With
        ' every visible row checked, both lists stay Nothing. If at most half are checked, the
        ' checked rows become include_tables; otherwise the unchecked rows become exclude_tables.
        ' Example: of 10 visible rows, 3 checked gives an include list of 3, 7 checked gives an
        ' exclude list of 3, and 5 checked includes 5 because 5 <= 5.0.
        Dim totrows, include_rows As Integer
        Dim include_tables As Boolean, tabs As Collection
        Dim row As DataRow, tabname As String

        'Update the compare options
        SaveOptionsFromGrid()
        With datacomp_options_mult
            .dbname1 = txtdbs1.Text
            .dbname2 = txtdbs2.Text

            .schema1 = txtschema1.Text
            .schema2 = txtschema2.Text
            .filter = txtfilter.Text
            .match_tables = txtmask.Text
            ' The first 15 characters of the serialized options are dropped before storing.
            .compopts = Mid(base_compopt.To_String(), 16)
            .report_filename = txtreportfile.Text
            'Drop-down items
            .show_rpt_file = cmbshowrpt.SelectedIndex
            .show_script_file = cmbshowscript.SelectedIndex
            .run_script_file = cmbrunscript.SelectedIndex
            .run_script_logfile = txtlog.Text
            .run_script_stoponerror = chkscriptstop.Checked
            .run_script_onlylogerrors = chklogerrs.Checked
        End With

        'now set the list of tables to compare

        'work out if both check and uncheck boxes are selected, chose the less of the two
        totrows = 0
        include_rows = 0
        For Each row In xg.DataRows
            ' Commits a check box still being edited so that its new value is counted.
            If row.IsBeingEdited Then row.EndEdit()

            ' Hidden rows, such as those removed by the filter, appear in neither list.
            If CBool(row.Visible) Then
                totrows = totrows + 1
                If CBool(row.Cells(0).Value) Then
                    include_rows = include_rows + 1
                End If
            End If
        Next
        datacomp_options_mult.include_tables = Nothing
        datacomp_options_mult.exclude_tables = Nothing
        If include_rows <> totrows Then
            'if include_rows=totrows then all tabs are selected and both lists are blank
            include_tables = (include_rows <= totrows / 2)
            tabs = New Collection
            For Each row In xg.DataRows
                If CBool(row.Visible) Then
                    If (row.Cells(0).Value And include_tables) Or (Not row.Cells(0).Value And Not include_tables) Then
                        ' Names go through format_col_name with the Compare database so they match
                        ' how that database formats identifiers.
                        tabname = format_col_name(datacomp_options_mult.dbs1, row.Cells(1).Value)
                        tabs.Add(tabname)
                    End If
                End If
            Next
            If include_tables Then
                datacomp_options_mult.include_tables = tabs
            Else
                datacomp_options_mult.exclude_tables = tabs
            End If
        End If

    End Sub


    Private Sub btnselfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselfile.Click
        Dim fname As String
        ' A cancelled dialog returns an empty name, which leaves the textbox unchanged.
        fname = get_save_file_name(txtreportfile.Text, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Select Report File")
        If fname <> "" Then
            txtreportfile.Text = fname
        End If
    End Sub

    Private Sub btngoto2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngoto2.Click
        Dim dir As String
        ' Opens the folder part of the report path, not the file itself.
        dir = file_dir(txtreportfile.Text)
        OpenDirectoryInExplorer(dir)
    End Sub


    '------------------------------------------------------------------------------------------------------------------------
    ' xg OPTION GRID
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub LoadOptions(ByVal compoptionstring As String)
        ' Rebuilds xgopts with a fixed label column. It starts from a new default
        ' datacomp_options_type and applies the saved string only when that string is non-empty,
        ' so an empty string leaves the defaults.
        Try
            grid_setup_xg(xgopts)
            grid_setcols_xg(xgopts, "Option,Value", "300,400", False, "s,s", "", "t,f")
            Dim dr As DataRow
            dr = xgopts.DataRowTemplate
            dr.FitHeightToEditors = True
            dr = Nothing
            xgopts.Columns(0).Fixed = True

            base_compopt = New datacomp_options_type(True)
            With base_compopt
            End With
            If compoptionstring <> "" Then
                base_compopt.FromString(compoptionstring)
            End If
            LoadOptionGrid()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Refills xgopts from base_compopt while loading_option_grid is set. The resync combo is
    ''' filled only once, so repeated loads do not add duplicate entries.
    ''' </summary>
    Private Sub LoadOptionGrid()
        Dim tc As String = "c"
        Try
            loading_option_grid = True
            xgopts.DataRows.Clear()
            If cmbresync.Items.Count = 0 Then
                cmbresync.Items.Add("None")
                cmbresync.Items.Add("Make 'Compare' tables the same as 'Compare-To' tables")
                cmbresync.Items.Add("Make 'Compare-to' tables the same as 'Compare' tables")
            End If
            ' A gen_sql_flag outside 0–2 leaves the current combo choice unchanged.
            If base_compopt.gen_sql_flag >= 0 And base_compopt.gen_sql_flag <= 2 Then cmbresync.SelectedIndex = base_compopt.gen_sql_flag
            txtscript.Text = base_compopt.gen_filename(0)
            ' Single-file mode is checked when the script name lacks the <tname> placeholder. The
            ' search is case-sensitive.
            chkusesinglefile.Checked = (InStr(txtscript.Text, "<tname>", CompareMethod.Binary) = 0)

            ' Each row gets a label, the current value and a numeric id; tc is passed for most
            ' yes/no rows.
            LoadOptionGridOne(xgopts, "Generate Compare Report?", base_compopt.do_report, 4, tc)

            LoadOptionGridOne(xgopts, "Compare Report file name", base_compopt.report_filename, 5)
            LoadOptionGridOne(xgopts, "Maximum rows to compare (0=all)", base_compopt.maxrows, 9)
            LoadOptionGridOne(xgopts, "Stop after number of differences (0=no limit)", base_compopt.maxdiffs, 10)
            LoadOptionGridOne(xgopts, "Compare full LOB value?", base_compopt.compare_blobs, 6, tc)
            ' Shown inverted: the grid asks about ignoring case, while matchcase stores the
            ' opposite.
            LoadOptionGridOne(xgopts, "Ignore case?", Not base_compopt.matchcase, 7, tc)
            LoadOptionGridOne(xgopts, "Treat zero-length strings as nulls?", base_compopt.matchnulls, 8, tc)
            LoadOptionGridOne(xgopts, "Ignore difference in timestamp scale?", base_compopt.ignore_diff_in_tstamp_scale, 11, tc)
            LoadOptionGridOne(xgopts, "Numeric compare option", base_compopt.numeric_compare, 12)

            LoadOptionGridOne(xgopts, "Two-pass mode?", base_compopt.twopass, 13, tc)
            LoadOptionGridOne(xgopts, "Two-pass delay (secs)?", base_compopt.twopass_delay, 14)
            LoadOptionGridOne(xgopts, "Two-pass use parameterized query?", base_compopt.twopass_use_parameterized_query, 21)

            LoadOptionGridOne(xgopts, "Generate updates?", base_compopt.gen_updates, 22, tc)
            LoadOptionGridOne(xgopts, "Generate inserts?", base_compopt.gen_inserts, 23, tc)
            LoadOptionGridOne(xgopts, "Generate deletes?", base_compopt.gen_deletes, 24, tc)
            LoadOptionGridOne(xgopts, "Generate updates as delete/inserts?", base_compopt.gen_updates_as_delete_insert, 25, tc)

            LoadOptionGridOne(xgopts, "Generate upd/insert/del as separate files?", base_compopt.gen_sepfiles, 17, tc)
            LoadOptionGridOne(xgopts, "Generate separate files only?", base_compopt.gen_sepfiles_only, 31, tc)
            LoadOptionGridOne(xgopts, "File for updates", base_compopt.gen_filename(1), 18)
            LoadOptionGridOne(xgopts, "File for inserts", base_compopt.gen_filename(2), 19)
            LoadOptionGridOne(xgopts, "File for deletes", base_compopt.gen_filename(3), 20)

            LoadOptionGridOne(xgopts, "Create a Difference File?", base_compopt.gen_diff, 16, tc)
            LoadOptionGridOne(xgopts, "Difference File name", base_compopt.diff_file, 15)
            LoadOptionGridOne(xgopts, "Write results to Excel file?", base_compopt.xl_rpt_write, 26, tc)
            LoadOptionGridOne(xgopts, "Excel file name", base_compopt.xl_rpt_filename, 27)
            LoadOptionGridOne(xgopts, "Excel sheet name", base_compopt.xl_rpt_sheetname, 28)
            LoadOptionGridOne(xgopts, "Excel file format", base_compopt.xl_rpt_file_format, 29)
            LoadOptionGridOne(xgopts, "Only write diffences?", base_compopt.xl_rpt_onlydiff, 30, tc)

        Catch ex As Exception
        End Try
        loading_option_grid = False
    End Sub

    ''' <summary>
    ''' Needs at least one selected row. set_options runs first so the text shown matches the
    ''' current screen.
    ''' </summary>
    Private Sub menview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menview.Click
        If Not GridCheckSelected(xg) Then Exit Sub
        set_options()
        msg_box(datacomp_options_mult.ToString, Me, "Compare Options", True)
    End Sub

    ''' <summary>
    ''' Selecting all passes True for the existence check; selecting none passes False.
    ''' </summary>
    Private Sub menselall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselall.Click, mengselall.Click
        SelectItems(True, True)
    End Sub

    Private Sub menselnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselnone.Click, mengselnone.Click
        SelectItems(False, False)
    End Sub

    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Close()
    End Sub


End Class
