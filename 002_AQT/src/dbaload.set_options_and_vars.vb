' Copies the load form's controls into load_options, builds the column mapping strings from the
' two grids, shows notes about options that change the load, and prepares the form for a target
' table. setvars runs first: it sets db, puts the target table in the combo, sets up the source
' grid, reads saved options and recent lists, and sets something_changed. set_options runs before
' a load: it refreshes the source grid if needed, checks the options with check_load_options,
' fetches repository files, then builds column_spec and load_spec by matching xgTab and xgSource
' rows by position. set_warning sums up non-default options in a label and the status bar.
Imports VB = Microsoft.VisualBasic
Imports System.Management
imports Microsoft.Win32.TaskScheduler
Imports System.Security.Permissions

Partial Friend Class dbaload
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False and stops when check_load_options reports a problem, a repository file can't
    ''' be fetched, no target column is selected, or (with check_loadspec) a selected target column
    ''' has no matching source row. Any runtime error goes to Err_handler, which reports it and also
    ''' returns False.
    ''' </summary>
    Private Function set_options(ByRef check_loadspec As Boolean) As Boolean
        On Error GoTo Err_handler
        ' The result starts as True, and each early exit sets it to False.
        set_options = True
        Dim column_spec, column_spec_types, column_null, parsed_line As String
        Dim tabtype, tname, sep, np, nn As String
        Dim isnull As Boolean
        Dim has_dt As Boolean = False
        Dim has_null As Boolean = False
        Dim has_colspectype As Boolean = False
        ' num_cols goes up once for every xgTab row, selected or not, so after the mapping loop it
        ' equals the grid's row count.
        Dim num_cols As Int16
        Dim i, j, ic As Short
        Dim load_spec, load_spec_names, load_spec_types As String

        column_spec = ""
        column_spec_types = ""
        column_null = ""


        'must first refresh source data in case a table/view was selected
        If something_changed Or xgSource.DataRows.Count = 0 Then load_xgsource(load_options.source_type, True, True) Else If redo_source_data Then load_xgsource(load_options.source_type, False, True)

        'general options
        load_options.dbname = cmbdbs(0).Text
        load_options.db = db
        load_options.Tname = _cmbtable_0.Text
        load_options.startrow = ModString.string_to_long(txtsrow.Text)
        load_options.numrows = ModString.string_to_long(txtmaxrows.Text)

        load_options.nullifblank = chknull.Checked
        load_options.todate = chktodate.Checked
        load_options.dupfile = txtoutfile(0).Text
        load_options.errorfile = txtoutfile(1).Text
        load_options.reportfile = txtoutfile(2).Text
        load_options.ignoreblank = chkfblank.Checked
        load_options.IgnoreIf = txtignore.Text
        load_options.create_table = chkcreate.Checked
        load_options.create_table_prompt = chkreview.Checked

        load_options.tablespace_name = txttspace.Text
        load_options.database_name = txtdbname.Text
        load_options.drop_table = chkdrop.Checked
        load_options.remove_commas = chkremcom.Checked
        load_options.drop_warning = chkdropwarn.Checked
        load_options.type_mapping = txtmapping.Text
        load_options.insert_mode = chkmode(0).Checked
        load_options.update_mode = chkmode(1).Checked
        load_options.gen_script = chkscript.Checked
        load_options.use_bulk_insert = chkbulk.Checked
        ' CInt raises an error on empty or non-numeric text, so a bad bulk limit sends control to
        ' Err_handler and set_options returns False.
        load_options.bulk_statement_limit = CInt(txtbulk.Text)
        load_options.right_trim_strings = chkrtrim.Checked
        load_options.truncate_strings = chktrunc.Checked
        load_options.truncate_string_report = chktruncR.Checked

        'column functions
        ' to retrieve values from the grid, we first need to save the values via the End Edit
        SaveColumnFunctions()

        'load source
        Select Case load_options.source_type
            Case "F"
                load_options.filename = _cmbfile_0.Text
                load_options.fileheader = chkrowflag.Checked
                load_options.delim = get_delim()
                load_options.sdelim = txtsdelim.Text
                ' Column positions are worked out only for fixed-width files; delimited files rely
                ' on the delimiter just read.
                If load_options.fixed_format Then load_options.Fixed_Get_Positions()

            Case "X"
                load_options.filename = _cmbfile_1.Text
                load_options.fileheader = chkrowflag_xl.Checked
                load_options.sheetname = cmbsheet.Text
                ' Val returns 0 for non-numeric text instead of raising an error, unlike the CInt
                ' calls for the bulk limit and scan rows.
                load_options.xl_start_row = Val(txtscellr.Text)
                load_options.xl_start_col = Val(txtscellc.Text)
                load_options.xl_end_row = Val(txtecellr.Text)
                load_options.xl_end_col = Val(txtecellc.Text)
                load_options.xl_use_native = chkxlnative.Checked
                load_options.xl_readonly = chkro.Checked
                load_options.format_dates = chkxldates.Checked
                load_options.xl_use_raw_value = chkxlraw.Checked

            Case "T"
                load_options.source_dbname = cmbdbs(1).Text
                load_options.source_tname = _cmbtable_1.Text

            Case "Q"
                load_options.querytext = txtquery.Text
                load_options.source_dbname = cmbdbs(2).Text

            Case "J"
                load_options.filename = cmbjson.Text
                load_options.JsonElement = cmbjsonE.Text

            Case "XML"
                load_options.filename = cmbxml.Text
                load_options.JsonElement = cmbxmlE.Text

        End Select

        ' check_load_options returns an empty string when the options are valid; any other text is
        ' shown in a message box and the status bar. It runs before the error, commit and mapping
        ' settings below are set.
        parsed_line = check_load_options()
        If Len(parsed_line) > 0 Then
            MsgBox(parsed_line)
            set_options = False
            ToolStripStatusLabel1.Text = parsed_line
            Exit Function
        End If

        'error/duplicate files
        load_options.dup_continue = _optdupstop_0.Checked
        load_options.dup_stopafter = Val(txtdup.Text)
        load_options.dup_commit = _optdup_0.Checked
        load_options.err_continue = _optotherstop_0.Checked
        load_options.err_stopafter = Val(txterr.Text)
        load_options.err_commit = optother(0).Checked

        ' The first commit option stores 1 (commit every row), the second stores 0, and otherwise
        ' the typed count is used; bad text there gives 0 through Val.
        If optcommit(0).Checked Then
            load_options.rows_before_commit = 1
        ElseIf optcommit(1).Checked Then
            load_options.rows_before_commit = 0
        Else
            load_options.rows_before_commit = Val(txtcomm.Text)
        End If

        ' local_filename defaults to the given name. Only file and Excel sources that IsDLFile
        ' accepts are fetched from the repository to a local path, and a non-empty errmsg aborts
        ' the load setup.
        load_options.local_filename = load_options.filename
        If load_options.source_type = "F" Or load_options.source_type = "X" Then
            If IsDLFile(load_options.filename) Then
                load_options.local_filename = DLGetFileFromRepository(load_options.filename, errmsg, False)
                If errmsg <> "" Then
                    If dbug Then mod_trace(errmsg, "", "", "", "", "", "", "", "")
                    set_options = False
                    ToolStripStatusLabel1.Text = errmsg
                    Exit Function
                End If
            End If
        End If

        'mapping: column spec
        If xgTab.DataRows.Count > 0 Then
            ' The arrays get one extra slot because j is raised before each write, so index 0
            ' stays empty; with three selected columns, entries 1 to 3 are filled.
            ReDim full_typelist(xgTab.DataRows.Count)
            ReDim null_list(xgTab.DataRows.Count)
            j = 0
            For ic = 0 To xgTab.DataRows.Count - 1
                Dim isnullable As Boolean = True
                num_cols += 1
                ' Unchecked rows are skipped entirely, so j and the three comma lists cover only
                ' the selected columns, in grid order.
                If xgTab.DataRows(ic).Cells(0).Value <> False Then 'note: MUST test for not equal false instead of just true due to nulls 
                    np = xgTab.DataRows(ic).Cells(1).Value
                    If np = vbNullString Then
                        np = "Col" & ic + 1 'this will never happen
                    End If
                    nn = format_col_name(db, np, False, True)
                    column_spec = column_spec & nn & ","
                    j = j + 1
                    full_typelist(j) = xgTab.DataRows(ic).Cells(2).Value
                    null_list(j) = xgTab.DataRows(ic).Cells(3).Value
                    ' A type and a null entry are added for every selected column, even when
                    ' empty, so their positions match column_spec; for example "int,,varchar,"
                    ' keeps the empty second type in place.
                    column_spec_types = column_spec_types & full_typelist(j) & ","
                    If full_typelist(j) <> "" Then has_colspectype = True
                    column_null = column_null & null_list(j) & ","
                    If null_list(j) <> "" Then has_null = True

                    If check_loadspec Then
                        ' Target and source rows are matched by index: with 5 target rows and 3
                        ' source rows, selecting target row index 3 fails here.
                        If ic >= xgSource.DataRows.Count Then
                            MsgBox("Column " & nn & " does not have a Load Spec (see the Mapping tab)")
                            Return False
                        End If
                    End If
                End If
            Next
            ' This is reached when every target row is unchecked, because nothing was added to
            ' column_spec.
            If Len(column_spec) = 0 Then
                MsgBox("There are no selected columns in your Target Table (see the Mapping tab)")
                Return False
            End If
            ' The trailing comma is stripped. An empty xgTab leaves column_spec as "".
            column_spec = remove_last_char(column_spec, ",")
        Else
            column_spec = ""
        End If
        load_options.column_spec = column_spec
        ' The type and null lists are kept only if at least one entry is non-empty; otherwise they
        ' are stored as "", even though column_spec is set.
        If has_colspectype Then
            load_options.column_spec_types = column_spec_types
        Else
            load_options.column_spec_types = ""
        End If
        If has_null Then
            load_options.column_null = column_null
        Else
            load_options.column_null = ""
        End If

        'mapping: load spec
        load_spec = ""
        load_spec_names = ""
        load_spec_types = ""
        Dim isType As Boolean = False

        ' Source row ic pairs with target row ic, up to the smaller grid. If either grid is empty,
        ' minL gives -1 and nothing is added. Only rows whose target checkbox is not False add to
        ' the lists.
        For ic = 0 To minL(xgSource.DataRows.Count - 1, xgTab.DataRows.Count - 1)
            If xgTab.DataRows(ic).Cells(0).Value <> False And ic <= num_cols Then
                ' Load spec entries are joined with "^", while names and types use commas.
                load_spec = load_spec & xgSource.DataRows(ic).Cells(2).Value & "^"
                load_spec_names = load_spec_names & xgSource.DataRows(ic).Cells(0).Value & ","
                load_spec_types = load_spec_types & xgSource.DataRows(ic).Cells(1).Value & ","
                If xgSource.DataRows(ic).Cells(1).Value <> "" Then isType = True
            End If
        Next
        load_spec = remove_last_char(load_spec, "^")


        load_spec_names = remove_last_char(load_spec_names, ",")
        load_spec_types = remove_last_char(load_spec_types, ",")

        load_options.load_spec = load_spec
        load_options.load_spec_names = load_spec_names
        ' Source types are stored only if at least one source row has a type; otherwise
        ' load_spec_types is "".
        If isType Then
            load_options.load_spec_types = load_spec_types
        Else
            load_options.load_spec_types = ""
        End If

        'delete options
        load_options.delete_contents = chkdel.Checked
        load_options.del_warning = chkdelwarn.Checked

        ' Mode is the index of the item whose text matches the combo text, and stays 0 when none
        ' matches.
        load_options.Mode = 0
        For ic = 0 To cmbmode.Items.Count - 1
            If cmbmode.Items.Item(ic) = cmbmode.Text Then
                load_options.Mode = ic
                Exit For
            End If
        Next
        load_options.update_pk = txtkey.Text
        ' This is True only for the fully Checked state, not for Indeterminate.
        load_options.identity_insert = chkidentity.CheckState = CheckState.Checked

        load_options.convert_comma_to_dec = chkcommadec.Checked

        load_options.file_encoding = cmbencoding.Text

        ' Like the bulk limit, CInt raises an error on non-numeric text, which is caught by
        ' Err_handler.
        load_options.create_scan_rows = CInt(txtnumrows.Text)

        Return set_options
Err_handler:
        err_msg_simple("set_options", Err.Description, "")
        set_options = False
    End Function

    ''' <summary>
    ''' Writes each source row's zero-based position into cell 4; for example, the third row gets 2.
    ''' </summary>
    Private Sub set_row_number()
        Try
            For j As Int32 = 0 To xgSource.DataRows.Count - 1
                xgSource.DataRows(j).Cells(4).Value = j
            Next
        Catch ex As Exception
            err_msg_simple("dbaload > set_row_number: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' If the name in _cmbtable_1 has no schema, the whole _cmbtable_0 name is copied. Otherwise
    ''' the schema from _cmbtable_1 is joined with the table part of _cmbtable_0 through
    ''' get_tabname, and change_table_name(1) is then applied.
    ''' </summary>
    Private Sub set_source_same_name()
        'ensure the target schema is the same as the source schema
        Try
            Dim target_sch, target_tn, target_tabname, source_tabname As String
            target_sch = ""
            target_tn = ""
            target_tabname = ""
            source_tabname = ""

            split_tabname(db, _cmbtable_1.Text, target_sch, target_tn, False, "", "")
            If target_sch = "" Then
                _cmbtable_1.Text = _cmbtable_0.Text
            Else
                ' From this second split, only the table-name part (source_tabname) is used,
                ' together with target_sch from the first split.
                split_tabname(db, _cmbtable_0.Text, target_tabname, source_tabname, False, "", "")
                _cmbtable_1.Text = get_tabname(db, target_sch, source_tabname, True, "", False, False, "")
            End If

            change_table_name(1)
            table_name_changed = False '1/26/16
        Catch ex As Exception
            err_msg_simple("dbaload > set_source_same_name: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the full _cmbtable_0 name, schema included, into _cmbtable_1, then applies it through
    ''' change_table_name(1).
    ''' </summary>
    Private Sub set_source_same_schema_name()
        'ensure the target schema is the same as the source schema
        Try
            _cmbtable_1.Text = _cmbtable_0.Text
            change_table_name(1)
            table_name_changed = False '1/26/16
        Catch ex As Exception
            err_msg_simple("dbaload > set_source_same_schema_name: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one note from several checks, each appended through concat with ", ". The note is
    ''' prefixed with "Note:" and shown only when at least one check matched.
    ''' </summary>
    Private Sub set_warning()
        On Error GoTo Err_handler
        Dim mr, sr As Integer
        Dim warning As Boolean

        lblwarning.Text = ""

        mr = Val(txtmaxrows.Text)
        sr = Val(txtsrow.Text)

        If sr > 1 Then
            lblwarning.Text = "load will start from row " & sr
            warning = True
        End If

        If mr <> 0 Then
            lblwarning.Text = concat(lblwarning.Text, "load will stop after " & mr & " rows", ", ")
            warning = True
        End If

        ' Mode index 2 skips the drop and delete notes, and only that index shows lblmode.
        ' chkmode(0) is enabled for indexes 0 and 1, chkmode(1) for 1 and 2, so index 1 enables
        ' both.
        If cmbmode.SelectedIndex <> 2 Then
            If chkcreate.CheckState = CheckState.Checked And chkdrop.CheckState = CheckState.Checked Then
                lblwarning.Text = concat(lblwarning.Text, "table will be dropped/recreated prior to load", ", ")
                warning = True
            End If

            If chkdel.CheckState = CheckState.Checked And chkcreate.CheckState = CheckState.Unchecked Then
                lblwarning.Text = concat(lblwarning.Text, "table contents will be deleted prior to load", ", ")
                warning = True
            End If
        End If

        If txtcoltype1.Text <> "" Or txtcoltype2.Text <> "" Or txtcoltype3.Text <> "" Or txtcoltype4.Text <> "" Then
            lblwarning.Text = concat(lblwarning.Text, "you have Column Functions defined", ", ")
            warning = True
        End If

        If txtignore.Text <> "" Then
            lblwarning.Text = concat(lblwarning.Text, "you have an Ignore condition defined", ", ")
            warning = True
        End If

        If warning Then lblwarning.Text = "Note: " & lblwarning.Text & " (see Options tab)"
        lblwarning.Visible = warning

        lblmode.Visible = cmbmode.SelectedIndex = 2

        chkmode(0).Enabled = cmbmode.SelectedIndex < 2
        chkmode(1).Enabled = cmbmode.SelectedIndex > 0

        ' For example, start row 5 and max rows 100 give "Note: load will start from row 5 and
        ' will processes 100 rows".
        If sr > 1 Or mr <> 0 Then
            Dim srm As String = If(mr > 0, " and will processes " & mr & " rows", "")
            ToolStripStatusLabel1.Text = "Note: load will start from row " & sr & srm
        Else
            ' The status bar is cleared only when it holds an earlier note, so other messages stay
            ' visible.
            If ToolStripStatusLabel1.Text.StartsWith("Note:") Then ToolStripStatusLabel1.Text = ""
        End If
        Exit Sub
Err_handler:
        err_msg_simple("set_warning", Err.Description, "")
    End Sub

    ''' <summary>
    ''' setting_up is True while the form is filled and is set back to False only on the normal exit
    ''' path.
    ''' </summary>
    Public Sub setvars(ByRef D As AQTDatabase, ByRef c As String, ByRef t As String, Optional ByRef loadall As Boolean = False)
        Dim i As Integer
        On Error GoTo Err_handler

        db = D
        setting_up = True
        ' Items.Add returns the index of the new entry, which is then selected so
        ' change_table_name(0) works on this table.
        i = _cmbtable_0.Items.Add(get_tabname(D, c, t, True, "", False, False, ""))
        _cmbtable_0.SelectedIndex = i
        change_table_name(0) 'sets load_options
        setup_xgsource()
        Set_Delim(",")

        set_dbs_color(db)
        build_tv()

        ' The three database combos are used later as follows: index 0 for the target, 1 for a
        ' table source, and 2 for a query source.
        For i = 0 To 2
            load_cmbdbs(cmbdbs(i), db)
        Next

        ' Both warnings are set before get_options(loadall). column_spec and load_spec are cleared
        ' afterwards, so the mapping is rebuilt from the grids by set_options.
        load_options.drop_warning = True
        load_options.del_warning = True
        get_options(loadall)
        load_options.column_spec = ""
        load_options.load_spec = ""

        ' The primary key is fetched only when a mode other than the first item is selected.
        If cmbmode.SelectedIndex > 0 Then get_pk_for_table()
        reloading_combo = True '5/11/16 to stop load_file_list from subsequent combo-index-change invocations of table_onChanged events from wiping out fields such as txtcomm !

        ' IIf gives 1 or 0, which map to CheckState.Checked and CheckState.Unchecked.
        chksametab1.CheckState = IIf(load_options.same_schema_name, 1, 0)
        chksametab2.CheckState = IIf(load_options.same_name, 1, 0)
        chknull.CheckState = IIf(load_options.nullifblank, 1, 0)
        chktodate.CheckState = IIf(load_options.todate, 1, 0)

        ' Each recent list is saved as one "+"-separated setting. It is split into a collection
        ' here and loaded into its combo while reloading_combo is True.
        load_tables = splitup_line_coll(Get_Setting("Settings", "LoadTables", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_files = splitup_line_coll(Get_Setting("Settings", "LoadFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_files_excel = splitup_line_coll(Get_Setting("Settings", "LoadExcelFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_files_json = splitup_line_coll(Get_Setting("Settings", "LoadJsonFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_files_xml = splitup_line_coll(Get_Setting("Settings", "LoadXMLFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_tables_source = splitup_line_coll(Get_Setting("Settings", "LoadSourceTables", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
        load_file_list(_cmbtable_0, load_tables, _cmbtable_0.Text)
        load_file_list(_cmbfile_0, load_files, _cmbfile_0.Text)
        load_file_list(_cmbfile_1, load_files_excel, _cmbfile_1.Text)
        load_file_list(_cmbtable_1, load_tables_source, _cmbtable_1.Text)
        load_file_list(cmbjson, load_files_json, cmbjson.Text)
        load_file_list(cmbxml, load_files_xml, cmbxml.Text)
        reloading_combo = False

        filetype = 1
        chkxlnative.Checked = load_options.xl_use_native
        chkxldates.Checked = load_options.format_dates

        set_tv_selected(load_options.source_type)


        'allow unlimited rowcounts for authorized users
        If Not (IsLicensedExtended()) Then
            txtmaxrows.Text = 100
            txtmaxrows.Enabled = False
        End If

        ' Setting something_changed makes the next set_options call fully reload the source grid
        ' before it reads it.
        something_changed = True
        nodeclick(load_options.source_type)

        load_encoding()

        setting_up = False
        Exit Sub
Err_handler:
        err_msg_simple("setvars", Err.Description, "")
    End Sub

End Class
