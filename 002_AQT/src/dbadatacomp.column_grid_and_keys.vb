' Lets the user set up a comparison between two data sources: side 0 (compare) and side 1
' (compare-to), each a table or a parenthesized query on its own connection in db(). Unique keys
' are looked up by get_pk_for_table or changed_query and kept in the shared key slot 3, with
' query_pk_for_table opening the dbapk dialog when the user must choose them. The column grids
' xgcols are filled from metadata by load_xgcols or from a comma list by set_column_grid, where a
' leading * marks a column left out. check_ok validates the form and reports the first problem in
' the status bar. set_options copies the controls and grids into datacomp_options, writing the
' same * prefix back.
Imports Xceed.Grid

Partial Friend Class dbadatacomp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up a unique key for a query source from the connection's key file when there is one.
    ''' On success pk_splitcols loads the columns into key slot 3 and the method returns early, so
    ''' set_xgcols_style is skipped. Otherwise set_xgcols_style runs whether or not keys were
    ''' sought.
    ''' </summary>
    Private Sub changed_query(ByRef index As Short, Optional ByRef get_pks As Boolean = True)
        Try
            Dim collist As String = ""
            If get_pks And Not dontgetpk Then
                Dim q As String = ""
                If index = 0 Then q = _txtquery_0.Text Else q = _txtquery_1.Text
                ' The query is cleaned and wrapped in parentheses so it can be named like a
                ' derived table, the same form load_xgcols and query_pk_for_table build.
                q = "(" + clean_text3(q, 0, False) + ")"
                ' The key box is cleared before the lookup, so a failed pk_get leaves it empty.
                txtpk(index).Text = ""
                If db(index).has_pkfile Then
                    If pk_get(db(index), q, db(index).logon_database, collist) Then
                        pk_splitcols(collist, 3, db(index), q)
                        Module1.indunique(3) = False
                        Exit Sub
                    End If
                End If
            End If
            set_xgcols_style()

        Catch ex As Exception
            err_msg_simple("dbadatacomp > changed_table: ", ex.Message, "")
        End Try

    End Sub


    ''' <summary>
    ''' Validates both sides and then the output settings, stopping at the first problem. Its text
    ''' goes to the status bar, and to a message box only when domsg is set. On Error Resume Next
    ''' means a failing statement is skipped rather than aborting the check.
    ''' </summary>
    Private Function check_ok(Optional ByRef domsg As Boolean = False) As Boolean
        On Error Resume Next
        check_ok = False
        Dim s As String = ""
        Dim cmp As String
        Dim tname As String

        For i As Short = 0 To 1
            If db(i) Is Nothing Then
                s = "You are not signed onto database " + cmbdbs(i).Text
                GoTo msg
            End If

            ' cmp reads "Compare" for side 0 and "Compare-to" for side 1 and is used in each
            ' message below.
            cmp = "Compare" + CStr(IIf(i = 1, "-to", ""))
            'Specify table or query
            If compare_source_is_table(i) Then
                If txttable(i).Text = "" Then
                    s = "Specify a " + cmp + " table"
                    GoTo msg
                End If
            Else
                'first reference to txtquery(i) initializes the text box
                If txtquery(i).Text = "" Or Microsoft.VisualBasic.Left(txtquery(i).Text, 5) = "Enter" Then
                    s = "Specify a " + cmp + " query"
                    'the following line could error (when called by viewcol_sub); so just ignore
                    On Error Resume Next
                    txtquery(i).Focus()
                    GoTo msg
                End If
            End If
            If txtpk(i).Text = "" Then
                s = "Specify unique key for " + cmp + " table/query"
                GoTo msg
            End If
        Next

        If gen_sql_flag <> 0 Then
            If txtgenfile(0).Text = "" Then
                s = "Specify a file for Generate Script"
                GoTo msg
            End If
        End If
        If chkrep.CheckState = CheckState.Checked Then
            If txtgenfile(1).Text = "" Then
                s = "Specify a Report file name"
                GoTo msg
            End If

        End If
        ' s is preset here so that each GoTo msg from the updateable-query checks below reports
        ' this text.
        s = "Cannot specify Generate Script when using a non-updateable query"
        Dim s2 As String = "Your query must have an Order By clause to return columns in Unique Key order. Continue?"
        Dim batchable As Boolean
        Dim ret As Boolean


        'for source
        If Not compare_source_is_table(0) Then
            ret = IsUpdateableQuery(db(0), txtquery(0).Text, batchable, "")
            ' gen_sql_flag 1 is tested only with the source side and 2 only with the compare-to
            ' side, so a non-updateable query fails the check just on the side matching the flag.
            If gen_sql_flag = 1 And Not ret Then
                GoTo msg
            End If
            ' When the query is not batchable the user must confirm the Order By requirement.
            ' Answering No returns False without updating the status bar.
            If batchable = False Then
                If MsgBox(s2, MsgBoxStyle.Information + _
                             MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If

        End If
        'for compare to
        If Not compare_source_is_table(1) Then
            ret = IsUpdateableQuery(db(1), txtquery(1).Text, batchable, "")
            If gen_sql_flag = 2 And Not ret Then
                GoTo msg
            End If
            If batchable = False Then
                If MsgBox(s2, MsgBoxStyle.Information + _
                             MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If

        End If
        If chktwopass.Checked And Not chkgendiff.Checked Then
            s = "When using Two Pass Compare, must also generate a Difference File"
            GoTo msg
        End If
        ' On success s is cleared and the status bar shows the ready text.
        ToolStripStatusLabel1.Text = "Run Compare when ready"
        s = ""
        check_ok = True
        Exit Function

msg:
        ToolStripStatusLabel1.Text = s
        check_ok = False
        If domsg Then MsgBox(s)
    End Function
    ''' <summary>
    ''' Reads row rowno of both result grids from the column whose Tag equals coltag: xg0 into val1
    ''' and xg1 into val2, with a null cell shown as opt.null_display.value. The return value is
    ''' always empty text. A negative row exits with both outputs as passed in, and a tag missing
    ''' from a grid leaves that grid's output unchanged.
    ''' </summary>
    Private Function get_grid_vals(ByRef coltag As String, ByRef rowno As Integer, ByRef val1 As String, ByRef val2 As String)
        On Error GoTo L0
        get_grid_vals = ""
        If rowno < 0 Then Exit Function
        Dim col1 As Column
        For Each col1 In xg0.Columns
            If col1.Tag = coltag Then
                'val1 can be vbnullstring
                If xg0.DataRows(rowno).Cells(col1.Index).Value Is Nothing Then
                    val1 = opt.null_display.value
                Else
                    val1 = xg0.DataRows(rowno).Cells(col1.Index).Value.ToString
                End If
                Exit For
            End If
        Next
        Dim col2 As Column
        For Each col2 In xg1.Columns
            If col2.Tag = coltag Then
                'val2 can be vbnullstring
                If xg1.DataRows(rowno).Cells(col2.Index).Value Is Nothing Then
                    val2 = opt.null_display.value
                Else
                    val2 = xg1.DataRows(rowno).Cells(col2.Index).Value.ToString
                End If
                Exit For
            End If
        Next

        Exit Function
' Any error while reading the grids is reported here, and outputs already set keep their values.
L0:
        err_msg_simple("get_grid_vals", Err.Description, "")
    End Function

    ''' <summary>
    ''' Fills key slot 3 for the table on side index and then shows it through set_pk_list, which
    ''' runs whether or not a fetch happened.
    ''' </summary>
    Private Sub get_pk_for_table(ByRef index As Short, ByRef prompt_if_not_found As Boolean)
        Try
            Dim fulltname, uid, tname, dbname, database As String
            fulltname = ""
            dbname = ""
            database = ""
            uid = ""
            tname = ""
            If index = 0 Then fulltname = _txttable_0.Text
            If index = 1 Then fulltname = _txttable_1.Text
            If fulltname = "" Then Exit Sub
            ' StrComp with CompareMethod.Text compares case-insensitively. The fetch is skipped
            ' only when slot 3 already names this table, the database names match and its key
            ' count is nonzero.
            If StrComp(fulltname, index_tabname(3), CompareMethod.Text) <> 0 Or StrComp(dbname, index_dbname(3), CompareMethod.Text) <> 0 _
            Or indnum(3) = 0 Then
                split_tabname(db(index), fulltname, database, uid, False, tname, "")
                If dbug Then mod_trace("dbadcomp", fulltname, database, uid, tname, "", "", "", "")
                get_primary_key(db(index), 3, database, uid, tname, ToolStripStatusLabel1, comabort, False, "", Nothing)
                ' When no key was found and prompting is allowed, the form is shown and the user
                ' is asked for a key through query_pk_for_table.
                If indnum(3) = 0 And prompt_if_not_found Then
                    Me.Show()
                    query_pk_for_table(index)
                End If

            End If
            set_pk_list(index)

        Catch ex As Exception
            err_msg_simple("dbadatacomp > get_pk_for_table: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills one side's column grid from the column metadata of its table or parenthesized query.
    ''' get_colinfo returns an index into tabinfo, or 0 on failure. The grid is cleared only after a
    ''' successful lookup, so on failure it keeps its previous rows.
    ''' </summary>
    Private Sub load_xgcols(ByRef index As Short)
        On Error GoTo L0
        ' A grid with no columns defined has nowhere to put rows, so nothing is loaded.
        If xgcols(index).Columns.Count = 0 Then
            Exit Sub
        End If
        Dim ret As Short
        ' The local db shadows the form's db array, which is why the connection is referenced as
        ' Me.db below.
        Dim fulltname, db, tname, uid As String
        If compare_source_is_table(index) Then
            fulltname = txttable(index).Text
        Else
            fulltname = txtquery(index).Text
            If Microsoft.VisualBasic.Left(fulltname, 5) = "Enter" Or fulltname = "" Then Exit Sub
            fulltname = "(" + fulltname + ")"
        End If
        db = ""
        uid = ""
        tname = ""
        ret = get_colinfo(Me.db(index), fulltname, db, uid, tname, "", "", _
        ToolStripStatusLabel1, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
        ToolStripStatusLabel1.Text = ""
        If ret = 0 Then Exit Sub

        xgcols(index).DataRows.Clear()
        If fulltname = "" Then Exit Sub

        Dim col As column_type
        Dim row As Xceed.Grid.DataRow

        For Each col In tabinfo(ret).cols

            ' Each visible column becomes one row: cell 0 false, cell 1 true so the column is
            ' included by default, then its name and full type.
            If col.HiddenCol = False Then
                row = xgcols(index).DataRows.AddNew()
                row.Cells(0).Value = False
                row.Cells(1).Value = True
                row.Cells(2).Value = col.Name
                row.Cells(3).Value = col.typefull
                row.EndEdit()
                row = Nothing
            End If

        Next


        xgcols(index).CurrentRow = lastrow(xgcols(index))
        set_grid_caption(index)

        Exit Sub
L0:     err_msg_simple("load_sgcols", Err.Description, "")
    End Sub

    ''' <summary>
    ''' purgedir runs for each sequence value that converts to True, such as any nonzero number.
    ''' </summary>
    Private Sub purgelobs()
        Try
            If lobfileseq1 Then purgedir(lobfiledir, lobfileseq1)
            If lobfileseq2 Then purgedir(lobfiledir, lobfileseq2)
        Catch ex As Exception
            err_msg_simple("dbadatacomp > purgelobs: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Asks the user for a unique key. For a table it first tries get_primary_key into slot 3. For
    ''' either source kind it then opens the dbapk dialog modally when get_colinfo finds columns,
    ''' and otherwise reports that the table cannot be found.
    ''' </summary>
    Private Sub query_pk_for_table(ByRef index As Short)
        Try
            Dim fulltname As String
            Dim uid, tname, database As String
            Dim retval As Short
            tname = ""
            uid = ""
            database = ""
            If compare_source_is_table(index) Then
                fulltname = txttable(index).Text
                If fulltname = "" Then Exit Sub
                split_tabname(db(index), fulltname, uid, tname, False, database, "")
                If dbug Then mod_trace("dbadatacompPK", fulltname, uid, tname, database, "", "", "", "")
                get_primary_key(db(index), 3, uid, tname, database, ToolStripStatusLabel1, comabort, True, "", Nothing)

            Else
                fulltname = "(" + Trim(txtquery(index).Text) + ")"
                ' A blank query trims to nothing, so the wrapped text is just "()" of length 2 and
                ' there is nothing to ask about.
                If Len(fulltname) = 2 Then Exit Sub
            End If
            retval = get_colinfo(db(index), fulltname, "", "", "", "", "", _
                ToolStripStatusLabel1, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
            If retval <> 0 Then
                If tabinfo(retval).cols.Count <> 0 Then
                    ' dbapk is configured for this connection and source before ShowDialog, which
                    ' returns only after the user closes it.
                    dbapk.db = db(index)
                    dbapk.Tname = fulltname
                    dbapk.called_by_data = False
                    dbapk.ask_to_save_pk = True
                    dbapk.auto_save_pk = False
                    dbapk.ShowDialog()
                    Exit Sub
                End If
            End If
            MsgBox("Cannot find table " & fulltname & " in database " _
               & db(index).name, MsgBoxStyle.Information)

        Catch ex As Exception
            err_msg_simple("dbadatacomp > query_pk_for_table: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one side's column grid from a comma-separated list, the form set_options writes. A
    ''' name with a leading * is stored without it and its include box, cell 1, is cleared. For
    ''' example "id,*name" gives row id included and row name excluded. The type cell stays empty
    ''' because the list carries no types.
    ''' </summary>
    Private Sub set_column_grid(ByRef index As Short, ByRef collist As String)

        Try
            Dim col As Short
            Dim oneword As String

            ' The split results land in the shared words array, read from index 1 to words_count.
            words_count = splitup_line_simple(collist, ",", 1000, words, True, False, True, False, "", False, False, False)

            xgcols(index).DataRows.Clear()
            Dim row As Xceed.Grid.DataRow

            For col = 1 To words_count
                row = xgcols(index).DataRows.AddNew()

                If Microsoft.VisualBasic.Left(words(col), 1) = "*" Then
                    words(col) = Microsoft.VisualBasic.Mid(words(col), 2)
                    row.Cells(1).Value = False
                Else
                    row.Cells(1).Value = True
                End If
                row.Cells(0).Value = False
                row.Cells(2).Value = unformat_col_name(db(index), words(col))
                row.Cells(3).Value = ""
                row.EndEdit()
                row = Nothing
            Next

            xgcols(index).CurrentRow = lastrow(xgcols(index))
            set_grid_caption(index)

        Catch ex As Exception
            err_msg_simple("dbadatacomp > set_column_grid: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Sets the grid's first fixed header row. A table shows its name and database; a query shows
    ''' its text passed through clean_text, in quotes, followed by the database.
    ''' </summary>
    Private Sub set_grid_caption(ByRef index As Short)
        Try
            If compare_source_is_table(index) Then
                CType(xgcols(index).FixedHeaderRows(0), TextRow).Text = txttable(index).Text & " in database " & cmbdbs(index).Text
            Else
                CType(xgcols(index).FixedHeaderRows(0), TextRow).Text = """" & _
                       clean_text(txtquery(index).Text, 20) & """ against " & cmbdbs(index).Text
            End If

        Catch ex As Exception
            err_msg_simple("dbadatacomp > set_grid_caption: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form's settings into the shared datacomp_options, creating it if needed, then
    ''' calls check_databases. It does nothing when side 0 has no connection.
    ''' </summary>
    Private Sub set_options()

        Dim cols() As String = {"", ""}, s As String = ""
        Dim d As String = ""
        Dim index, col As Short

        On Error GoTo L0
        If db(0) Is Nothing Then GoTo L9
        If datacomp_options Is Nothing Then datacomp_options = New datacomp_options_type(False)
        datacomp_options.comp_table(0) = optcompfrom(0).Checked
        datacomp_options.comp_table(1) = optcompto(0).Checked

        For index = 0 To 1
            datacomp_options.table(index) = Me.txttable(index).Text
            datacomp_options.pklist(index) = Me.txtpk(index).Text
            datacomp_options.query(index) = Me.txtquery(index).Text
            datacomp_options.dbname(index) = cmbdbs(index).Text
            datacomp_options.whereclause(index) = txtfilter(index).Text
            'trim leading where if user is retarded
            If LCase(Microsoft.VisualBasic.Left(datacomp_options.whereclause(index), 6)) = "where " Then _
            datacomp_options.whereclause(index) = Microsoft.VisualBasic.Mid(datacomp_options.whereclause(index), 7)
        Next


        datacomp_options.gen_sql_flag = gen_sql_flag

        datacomp_options.gen_filename(0) = txtgenfile(0).Text
        datacomp_options.gen_filename(1) = txtgensep_0.Text
        datacomp_options.gen_filename(2) = txtgensep_1.Text
        datacomp_options.gen_filename(3) = txtgensep_2.Text
        datacomp_options.gen_sepfiles = chksep.Checked
        datacomp_options.gen_sepfiles_only = chkseponly.Checked


        datacomp_options.showdiff = chkshowdiff.CheckState = CheckState.Checked
        datacomp_options.compare_blobs = chkblobs.CheckState = CheckState.Checked
        datacomp_options.do_report = chkrep.CheckState = CheckState.Checked
        datacomp_options.report_filename = txtgenfile(1).Text
        datacomp_options.maxrows = Val(txtrows.Text)
        'DEMO
        If IsLicensedExtended() = False Then datacomp_options.maxrows = 100
        ' matchcase is true when the case box is unchecked, the reverse sense of the other check
        ' boxes.
        datacomp_options.matchcase = chkcase.CheckState = CheckState.Unchecked
        datacomp_options.maxdiffs = Val(txtdiff.Text)
        datacomp_options.matchnulls = chknulls.CheckState = CheckState.Checked
        datacomp_options.appendmode = chkscriptappend.CheckState = CheckState.Checked
        datacomp_options.report_show = chkrshow.CheckState = CheckState.Checked

        datacomp_options.twopass = chktwopass.Checked
        ' Val gives 0 for empty or non-numeric text, so the settings after this line are still stored.
        datacomp_options.twopass_delay = CInt(Val(txttwopassd.Text))
        datacomp_options.twopass_use_parameterized_query = chk2parm.Checked

        datacomp_options.gen_diff = chkgendiff.Checked
        datacomp_options.diff_file = txtdifffile.Text
        datacomp_options.diff_file_in = "" 'this options gets set in datacomp
        datacomp_options.ignore_diff_in_tstamp_scale = chktstamp.Checked

        datacomp_options.orderby_mask(0) = txtorder0.Text
        datacomp_options.orderby_mask(1) = txtorder1.Text


        ' The column lists are built by position over side 0's rows. Side 1 reuses side 0's
        ' include flag for the same row and gets no entry for rows beyond side 0's count. For
        ' example, side 0 rows a (included) and b (excluded) against side 1 rows x, y, z give a
        ' and *b for side 0 and x and *y for side 1, with z dropped.
        For col = 0 To xgcols(0).DataRows.Count - 1
            'cols is col prefixed with * if not marked unchecked
            If xgcols(0).DataRows(col).Cells(1).Value <> False Then
                s = ""
            Else
                s = "*"
            End If
            d = s + format_col_name(db(0), _
             xgcols(0).DataRows(col).Cells(2).Value, False, True)
            cols(0) = concat(cols(0), d, ",")
            'stop users from having more columns selected than the other query/table
            If col < xgcols(1).DataRows.Count Then
                d = s + format_col_name(db(1), _
                xgcols(1).DataRows(col).Cells(2).Value, False, True)
                cols(1) = concat(cols(1), d, ",")
            End If
        Next
        datacomp_options.cols(0) = cols(0)
        datacomp_options.cols(1) = cols(1)
        datacomp_options.numeric_compare = Val(txtnc.Text)
        ' numeric_compare must lie in 0 to 3, so a value such as 5 or -1 becomes 1, while empty
        ' text gives 0 and is kept.
        If datacomp_options.numeric_compare < 0 Or datacomp_options.numeric_compare > 3 _
        Then datacomp_options.numeric_compare = 1

        datacomp_options.gen_updates = chkgenupd.Checked
        datacomp_options.gen_inserts = chkgeninsert.Checked
        datacomp_options.gen_deletes = chkgendel.Checked
        datacomp_options.gen_updates_as_delete_insert = chkgenupddelinsert.Checked
        datacomp_options.gen72 = chk72.Checked

        datacomp_options.show_script_file = cmbshowscript.SelectedIndex
        datacomp_options.run_script_file = cmbrunscript.SelectedIndex
        datacomp_options.run_script_stoponerror = chkrunerr.Checked
        datacomp_options.run_script_logfile = txtresynclogfile.Text
        datacomp_options.run_script_onlylogerrors = chkrunonlylogerrs.Checked

        datacomp_options.xl_rpt_write = chkxlwrite.Checked
        datacomp_options.xl_rpt_filename = txtxlfile.Text
        datacomp_options.xl_rpt_file_format = cmbxlformat.Text
        datacomp_options.xl_rpt_sheetname = txtxlsheet.Text
        datacomp_options.xl_rpt_onlydiff = chkxldiff.Checked
        check_databases()

        Exit Sub
' L9 is the silent exit taken when side 0 has no connection.
L9:     Exit Sub


L0:     err_msg_simple("set_options", Err.Description, "")
    End Sub
End Class
