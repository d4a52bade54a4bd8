Imports Xceed.Chart.Core
Imports System.Math
Imports aqtdbinterface
Imports Xceed.Grid
Imports Xceed.Chart
Imports System.ComponentModel
Imports Syncfusion.Diagram

Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    'Apply changes - delete, insert, update.
    'Prompt is passed by ref, appended by count_sql usually. it is put back to the ref variable
    'before exit so that if ok clicked on the mesg box, the apply_cahgnes isnt called again
    'Note tha in text encode, opt.edit_check_number will always be true for the data validate
    Private Function apply_changes(ByRef sql As String, ByRef updtype As String, ByRef prompt As Boolean, _
                                   ByRef doing_delete As Boolean, ByRef count_sql As String, _
                                   Optional ByVal doing_paste As Boolean = False, Optional ByVal do_msg As Boolean = True) As Short
        On Error GoTo err_handler
        Dim value As Boolean
        Dim err_msg, updtyp, ss As String
        Const PROCNAME As String = "Data>apply_changes"
        Dim numrows As Integer

        ' Linked external file data is never written back, and 0 is returned as if the change
        ' succeeded, so callers carry on normally.
        If is_external_file Then Return 0                   'linked table data arent worthy of this

        value = False
        updtyp = ""
        ' The default result is 1 (not applied), so every early Exit Function below reports
        ' failure. Only a run that succeeds sets 0, and 2 is returned only for update errors that
        ' stop a paste or that the user chooses to correct.
        apply_changes = 1
        updtyp = updtype                                 'As String.
        ' Drops a trailing "e" so the verb can take suffixes, e.g. "update" becomes "updat",
        ' giving "updating row" and "updated OK". A value with no final "e" is left as it is.
        If Strings.Right(updtyp, 1) = "e" Then
            updtyp = Strings.Left(updtyp, Len(updtyp) - 1)
        End If
        ' An empty statement is not run and returns 1.
        If Len(sql) = 0 Then Exit Function
        If prompt Then
            If MsgBox("Do you want to run the following " & updtype & "?" & vbCrLf & sql, _
                    vbQuestion + vbYesNo) = vbNo Then
                ' Only the first letter of the type ("u", "d" or "i") selects the branch, so any
                ' word starting with those letters behaves the same.
                Select Case Strings.Left(updtyp, 1)
                    Case "u"
                        'refresh data as the one field you have just updated is now null.eg. numeric field cleared
                        If meneby.ShortcutKeys = Keys.None Then
                            ss = ""
                        Else
                            ss = " (" & meneby.ShortcutKeys.ToString & ")"
                        End If
                        MsgBox("Note: you can cancel the Update by hitting Edit Data > Cancel row update" & ss)
                End Select
                Exit Function
            End If
        End If
        'give the user an opportunity to change the key in the record so it doesnt update every row as before!
        'if key must be unique, then it is handeled below. This is for Query with Intersection results or
        '  in case the option to check if the key is unique was not selected
        'of course the user can still change the key if use is doing a manual update
        '       and then they get the normal update to n rows message
        If count_sql <> "" And Not key_is_unique And opt.edit_check_number.value Then
            ToolStripStatusLabel1.Text = "Checking that row is unique"
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If dbug Then mod_trace("dbadata", "---------->", "check_unique", "", "", "", "", "", "")
            disp_colinfo_array_new(db, count_sql, ToolStripStatusLabel1, Nothing, True, "", "", "", Nothing, _
                    abortbutton, -1, "", False, False, Nothing, False)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ToolStripStatusLabel1.Text = ""
            ' The count is read from the first result cell. A count of 0 or 1 lets the change go
            ' ahead. No result at all is treated as a failure, and the change is not run.
            If query_results_rows > 0 And query_results_cols > 0 Then
                If Val(query_results(1, 1)) > 1 Then
                    MsgBox("Error: this will change " & query_results(1, 1) & " rows. Your key is not unique. Change aborted.", vbExclamation)
                    Exit Function
                End If
            Else
                MsgBox("Processing error while checking row uniqueness" & vbCrLf & errmsg, vbExclamation)
                Exit Function
            End If
        End If

        '4.31 do_sql no longer has option to print error? for insert and update, was print error is false
        'MsgBox msg is not shown - error is shown in gridcell for update and insert
        If do_msg Then ToolStripStatusLabel1.Text = updtyp & "ing row"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If dbug Then mod_trace("dbadata", "---------->", updtyp & "ing row", "", "", "", "", "", "")
        SQLHistory.runfrom = "Inline Edit"
        err_msg = ""
        ' value and err_msg are output parameters. The code treats value = True as a completed
        ' statement and reads the affected row count from sqlexec_numrows.
        do_sql_new(db, sql, PROCNAME, CInt(opt.maxrows(db)), CInt(opt.maxcol(db)), Nothing, "N", value, err_msg, numrows, _
                False, Nothing, Nothing, Nothing, False, False, True, False, True, Nothing, Nothing, _
                False, False, 1, False, 1, opt.hist_inc_edit(db), False, False, False, True, False, False, False, _
                Nothing, False, False, Nothing, Nothing, Nothing, Nothing, abortbutton, Nothing, "", Nothing, True)

        System.Windows.Forms.Cursor.Current = Cursors.Default

        '218 delete and insert can affect multiple rows (duplicate primary key)
        '408 update also can affect multiple rows
        If value Then
            'sqlexec_numrows can be > 1 if delete or insert done, 0 if row undefined for update or delete
            Select Case sqlexec_numrows
                ' Both warnings still fall through to return 0, because the statement itself ran.
                ' Only the user is told that no rows or several rows changed.
                Case 0
                    MsgBox("Warning - row could not be " & updtype & "d as row could not be found - check you are still connected to DB")
                Case 1
                Case Else
                    MsgBox("Error. " & sqlexec_numrows & " rows were " & updtype & "d. Your key is not unique.", vbExclamation)
            End Select
            apply_changes = 0
            If do_msg Then
                ToolStripStatusLabel1.Text = "Row " & updtyp & "ed OK"
                If Strings.Left(updtyp, 1) = "u" Then
                    ToolStripStatusLabel1.Text = "Row " & updtyp & "ed OK"
                End If
            End If
        Else   'is an error
            ' On failure the error text stays in the status bar. For updates, returning 2 tells
            ' the caller the row stays in edit, whether because the user hit OK or because a paste
            ' stops. Returning 1 cancels.
            ToolStripStatusLabel1.Text = err_msg
            apply_changes = 1
            Select Case Strings.Left(updtyp, 1)
                Case "d"
                    MsgBox("Error deleting row" & vbCrLf & err_msg)
                Case "u"
                    If doing_paste Then
                        MsgBox("Error updating row" & vbCrLf & err_msg & vbCrLf & "No further rows will be updated", vbExclamation)
                        Return 2
                    End If
                    If MsgBox("Error updating row" & vbCrLf & err_msg & vbCrLf & "Hit OK to correct the data, or Cancel to cancel the update", _
                            vbOKCancel + vbCritical) = vbCancel Then
                        Return 1
                    End If
                    Return 2
                Case "i"
                    MsgBox("Error inserting row" & vbCrLf & err_msg & vbCrLf & "Note: you can cancel the Insert by hitting F12", vbExclamation)
                    Return 1
            End Select
            Exit Function
        End If

        ' The transaction message and mode are refreshed only after a successful run.
        dbamdi.SetTransactionMessage(db)
        setmode()
        Exit Function

err_handler:
        ' The description is put back into Err so the caller can still read it. The result is
        ' whatever was set before the error: 1 up to the run, 0 after success.
        err_msg = Err.Description
        err_msg_simple(PROCNAME, err_msg, "")
        Err.Description = err_msg
    End Function

    'Changes font.
    Public Sub change_font(ByVal fontname As String, ByVal fontsize As Integer, ByVal fontstyle As Integer)
        ' Both the data grid and the related-table grid always get the same font.
        set_font_xg(xgData, fontname, fontsize, fontstyle, True, 0)
        set_font_xg(xgRel, fontname, fontsize, fontstyle, True, 0)
    End Sub

    Public Sub set_caption_font()
        set_caption_font(grid_get_textrow(xgData))

    End Sub

    Private Sub set_caption_font(ByVal hr As Xceed.Grid.TextRow)
        Try
            If hr Is Nothing Then Exit Sub
            With hr
                .Font = GetFont(CStr(opt.caption_fontname(db)), CStr(opt.caption_fontsize(db)), "", opt.caption_fontbold(db), opt.caption_fontitalic(db))
                .ForeColor = opt.caption_forecolor(db)
                .BackColor = opt.caption_backcolor(db)
                ' The caption row cannot become current, so keyboard and mouse navigation skip it.
                ' Any failure while styling is ignored and leaves the row as it was.
                .CanBeCurrent = False
                .HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
            End With
        Catch e As Exception
        End Try
    End Sub

    'Checks that dbs are enabled.
    Private Function check_dbs_active() As Boolean
        ' Callers must stop when this returns False. The message has already been shown.
        check_dbs_active = dbadata_dbsactive
        If Not dbadata_dbsactive Then
            MsgBox("Function not available as you are not connected to database " & dbadata_dbname)
        End If
    End Function

    'not being used
    Private Sub unused_check_font()

    End Sub


    'changes to use dir deletion subroutine
    Public Sub cleanup_lobfiles()
        Try
            If gridinfo Is Nothing Then Exit Sub
            ' Nothing is purged unless the grid has LOB files and a nonzero sequence, which
            ' identifies which files purgedir removes. Errors are swallowed, so the status text
            ' may be left showing.
            If Not gridinfo.grid_haslobfiles Or gridinfo.grid_lobfileseq = 0 Then
                Exit Sub
            End If
            ToolStripStatusLabel1.Text = "Removing LOB files - please wait"
            purgedir(lobfiledir, gridinfo.grid_lobfileseq)
            ToolStripStatusLabel1.Text = ""
        Catch e As Exception
        End Try
    End Sub


    Private Sub close_query()
        If Not aqtq Is Nothing Then
            ' The reference is cleared after closing, so calling this twice does not close the
            ' same query again. more_rows is reset so no further fetch is attempted.
            aqtq.CloseQuery("dbadata", True)
            aqtq = Nothing
        End If
        ToolStripStatusLabel1.Text = "Query has been closed"
        more_rows = False
    End Sub

    'Load data onto the test grid.
    Private Sub dbacols_load_xg(ByRef xg As Xceed.Grid.GridControl)      '3.70
        On Error GoTo err_handler

        ' Lists only the visible columns of xgData, in display order, one row per column. All four
        ' cells are strings.
        grid_setup_xg(xg, True, True, "simple")

        xg.Columns.Clear()
        xg.Columns.Add(New Xceed.Grid.Column("Column", GetType(System.String)))
        xg.Columns.Add(New Xceed.Grid.Column("Type", GetType(System.String)))
        xg.Columns.Add(New Xceed.Grid.Column("Len", GetType(System.String)))
        xg.Columns.Add(New Xceed.Grid.Column("Source", GetType(System.String)))
        Dim xcol As Xceed.Grid.Column
        Dim xdr As Xceed.Grid.DataRow


        'copy from background grid to this fo find columns and check datatype in bg
        xg.DataRows.Clear()
        Dim ci As Short
        Dim colinfo As aqtcolinfo
        For ci = 0 To xgData.Columns.Count - 1
            xcol = xgData.Columns.GetColumnAtDisplayableIndex(ci)
            'include fixed or scrollable columns here
            If xcol.Visible Then
                xdr = xg.DataRows.AddNew
                xdr.Cells(0).Value = xcol.Title.ToString()
                ' Columns without an aqtcolinfo tag get blank type, length and source.
                If TypeOf (xcol.Tag) Is aqtcolinfo Then
                    colinfo = xcol.Tag
                    xdr.Cells(1).Value = col_type(dbg, colinfo.coltype, False)
                    xdr.Cells(2).Value = colinfo.colprec.ToString
                    xdr.Cells(3).Value = colinfo.Tag
                Else
                    xdr.Cells(1).Value = ""
                    xdr.Cells(2).Value = ""
                    xdr.Cells(3).Value = ""
                End If
                ' EndEdit commits each new row before the next AddNew.
                xdr.EndEdit()
                xdr = Nothing
            End If

        Next

        GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)

        Exit Sub

err_handler:
        err_msg_simple("dbacols_load", Err.Description, "")
    End Sub

    'The sub to lock/unlock the form - it only changes the variable and sets the checkbox
    Private Sub dolock()
        ' A toggle, so two calls restore the original state.
        dbadata_locked = Not dbadata_locked
        If dbadata_locked Then
            ToolStripStatusLabel1.Text = "Window is locked"
        Else
            ToolStripStatusLabel1.Text = "Form is no longer locked"
        End If
        set_checked()      'sets it on the toolstrip and also sets the view menu.
    End Sub

    Private Sub doresize()
        ' Layout is skipped while the form loads, because the panels may not be sized yet.
        If loading_form Then Exit Sub

        Dim top_secondary As Integer
        Dim top_primary As Integer
        Dim paramx As Integer
        If showcaption = 1 Then
            top_primary = 45
        Else
            top_primary = 25
        End If
        If panelparms.Visible And panelparms.Dock <> DockStyle.Bottom Then
            paramx = panelparms.Height
        Else
            paramx = 0
        End If
        'add the heights of the parameter panel docked at the bottom and of the find panel
        top_secondary = 0
        If panelparms.Visible Then
            If panelparms.Dock = DockStyle.Bottom Then
                top_secondary = panelparms.Height
            End If
        End If
        If pnlfind.Visible Then
            top_secondary = top_secondary + pnlfind.Height
        End If

        ' Example: caption shown (45), parameter panel visible with height 60 but not docked at
        ' the bottom, find panel height 30 gives ts.Top + 45 + 5 + 60 + 0 + 30 = ts.Top + 140. A
        ' bottom-docked panel adds its height only through top_secondary.
        sc.Top = ts.Top + top_primary + 5 + paramx + top_secondary
        sc.Height = Me.Height - sc.Top - statmsg.Height - statinfo.Height - 45
        sc.Left = 8
        sc.Width = Me.Width - 30

    End Sub

    Private Sub show_related_table(ByVal tj As QTabJoin)
        '16.12
        Dim numrows As Integer
        Const PROCNAME As String = "dbadata>show_related_table"
        Dim sq, orig_sql, cs, lit, err_msg As String
        Dim ti As Short
        Dim ci, rel_colno As Short
        Dim rel_tabname As String
        Dim no_matching_values As Boolean
        Dim no_lit As String
        Dim joinop As String
        Dim xdr As Xceed.Grid.DataRow
        Dim first_col As Short
        Dim orig_col_num As Short
        Dim rel_coltype As Short
        Dim rel_collen As Integer

        On Error GoTo err_handler

        orig_sql = ""
        sq = ""
        cs = ""
        lit = ""
        ci = 0
        rel_tabname = ""
        ti = 0
        no_lit = ""
        rel_colno = 0
        no_matching_values = False
        err_msg = ""
        joinop = ""
        first_col = 0
        orig_col_num = 0

        ' Works only from a current data row, not a group or caption row. Otherwise nothing
        ' happens.
        If xgData.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf (xgData.CurrentRow) Is Xceed.Grid.DataRow Then Exit Sub

        xdr = xgData.CurrentRow

        rel_tabname = tj.rel_tabname

        If Not IsDBOpen(db, ToolStripStatusLabel1) Then
            MsgBox("Database has been closed")
            Exit Sub
        End If
        ti = get_colinfo(db, rel_tabname, "", "", "", "", "", ToolStripStatusLabel1, Nothing, False, False, False, "", _
                abortbutton, False, "T", True, "", False)
        ' A zero index means the related table's columns could not be read, so no query is built.
        If ti = 0 Then Exit Sub
        sq = get_tabsql(db, tabinfo(ti).tname_quoted, "", "", "", "", "", ToolStripStatusLabel1, Nothing, abortbutton, "") & " where "

        'first make up the where clause
        Dim qjc As QTabJoinCol
        ' Each join column adds "relcol op literal". The terms are joined with " and " into the
        ' where clause after the related table's select.
        For Each qjc In tj.JoinCols
            With qjc
                cs = format_col_name(db, .rel_colname, False, False)
                'get number of root column (lower sort order, if 2 cols match)
                ci = get_col_number_in_query(.colname, orig_col_num)
                rel_colno = get_col_number_in_table(.rel_colname, 0, rel_tabname)
                'if a col is not in the display data and it is not aggregated then you cannot show
                ' related table. simple but logical.
                no_lit = "Unable to link to table " & rel_tabname & " as cannot find column "

                ' ci of -1 means the column is not in the results. rel_colno of 0 means it is not
                ' in the related table. Both abort before any SQL runs.
                If ci = -1 Then
                    MsgBox(no_lit & .colname & " in your results")
                    Exit Sub
                End If
                If rel_colno = 0 Then
                    MsgBox(no_lit & .rel_colname & " in table " & tabinfo(ti).tname_quoted)
                    Exit Sub
                End If
                'defaults to = (old default)
                If .joinop = "" Then .joinop = "="
                joinop = .joinop
                If ci < xgData.Columns.Count Then
                    lit = xdr.Cells(ci).Value
                    ' A null cell always gives "is null", whatever join operator was chosen.
                    If lit Is Nothing Then
                        joinop = "is"
                        lit = "null"  ' is missing then treat as empty string
                    Else
                        ' rel_colno is treated as a 1-based index into the table's columns. Beyond
                        ' the count, the literal is left empty.
                        If rel_colno <= tabinfo(ti).cols.Count Then
                            'get data type and precision of related column
                            With CType(tabinfo(ti).cols(rel_colno), column_type)
                                rel_coltype = col_type_rev(db.db_group, .type, False)
                                rel_collen = .len_Renamed
                            End With
                            If orig_col_num <= -2 And orig_col_num >= -4 Then
                                lit = format_literal(db, lit, orig_col_num, 0, False, False, False, "", False)
                            Else
                                ' For these two codes, a value that parses as a date is first
                                ' rewritten in the database's date format, and then formatted as a
                                ' literal.
                                If orig_col_num = 9 Or orig_col_num = 11 Then
                                    If IsDate(lit) Then
                                        lit = CDate(lit).ToString(db.dformat)
                                    End If
                                End If
                                'now need to format date/datetime orig_col_num is -4 (-2 original datatyppe)
                                lit = get_colval(lit, rel_colno, rel_coltype, rel_collen)
                            End If

                        Else
                            lit = ""
                        End If
                    End If
                Else
                    lit = ""
                End If
                cs = cs & " " & joinop & " " & lit
                orig_sql = ModString.concat(orig_sql, cs, " and ")
            End With
        Next
        sq = sq & orig_sql

        If tj.joinwhere <> "" Then sq = sq & " and " & tj.joinwhere
        ' The lock is not released here, so the window stays locked after showing related rows.
        dbadata_locked = True   'so that 2 dbadata forms dont get linked togther

        '378
        'Save the first visible column and restore it after the update 
        If xgRel.Columns.Count > 0 Then
            If xgRel.FirstVisibleColumn Is Nothing Then
                first_col = 0
            Else
                first_col = xgRel.FirstVisibleColumn.Index
            End If
        End If

        grid_setup_xg(xgRel, True, True, "simple")
        xgRel.BorderStyle = System.Windows.Forms.BorderStyle.None
        '3.90 flag as coming from SearchData - can be used in the open of the linked table if 
        ' user has selected that flag
        SQLHistory.runfrom = "Find Data"
        ' The flag is set only for the duration of the run and is also cleared in the error
        ' handler.
        AreExportingLinkedGRid = True   '3.71
        do_sql_new(db, sq, PROCNAME, CInt(opt.maxrows(db)), CInt(opt.maxcol(db)), xgRel, "Y", no_matching_values, err_msg, numrows, _
                False, ToolStripStatusLabel1, Nothing, Nothing, False, False, True, False, True, Nothing, Nothing, _
                False, False, 1, False, 1, opt.hist_inc_linked(db), False, False, False, True, False, False, False, _
                Nothing, False, False, Nothing, Nothing, queryparms_rel, abortbutton, Nothing, Nothing, "", Nothing, True)
        AreExportingLinkedGRid = False
        '378
        If first_col > 0 And first_col < xgRel.Columns.Count() Then
            xgRel.FirstVisibleColumn = xgRel.Columns(first_col)
        End If

        If TypeOf (xgRel.Tag) Is aqtsqlgridinfo Then
            qinforel = CType(xgRel.Tag, aqtsqlgridinfo).grid_queryinfo
        End If
        comrel.Enabled = True

        ' The status bar shows the result message followed by the generated SQL.
        err_msg = err_msg & ". " & sq
        ToolStripStatusLabel1.Text = err_msg
        '3.02 there didnt seem to be another way to get hidden columns to appear from the most recent query
        If mencontot.Checked Then grid_show_totals(xgRel, True, True)
        setup_conrel_menu()
        ' New linked results have not been exported yet.
        HaveExporterdLinkedGrid = False '3.71
        Exit Sub

err_handler:
        err_msg_simple(PROCNAME, Err.Description, "")
        AreExportingLinkedGRid = False
    End Sub

    'NOW RETURNS CONSTANT AS STRING
    Private Function get_colval(ByRef colval As String, ByRef colno As Short, _
                                ByRef dt As Short, ByRef dl As Integer) As String

        get_colval = ""  'MSACCESS
        ' Only for database type "O" with type 11 is the date converted. Everything else goes
        ' through format_literal on the original value.
        If db.aqt_type = "O" And dt = 11 Then
            get_colval = format_date_todate(db, colval, True)
        Else
            get_colval = do_disp_nondisp(get_colval, dt, CInt(dl), db)
            get_colval = format_literal(db, colval, dt, 0, False, False, False, "", False)
        End If
    End Function

    'unused edit by pass
    Private Sub unused_edit_bypass(ByVal r As Xceed.Grid.Row)

    End Sub

    Public Sub frmquery_showdata(ByRef sqlfilter As String, Optional ByRef activate_frmquery As Boolean = True, _
                              Optional ByVal appendwhereclause As Boolean = False)             'doing sql filter (from view or SQL)
        'if where clause already exists then append to the where clause
        Dim where_filter As String
        Dim i As Short
        Dim wstart As Short

        If Not check_dbs_active() Then Exit Sub
        ' The SQL is split only once per query, and sql_where is reused afterwards.
        If Not sql_done_split Then splitup_sql()  'does checking for one set of clauses per tab

        If Len(sql_where) > 0 Then
            'make up where filter
            If appendwhereclause Then
                osqlfilter = ""  'so that apply filter can be selected from the menu
                where_filter = sql_where & " and "
            Else
                'remove end brackets from where clause part (already added to end of sqlfilter)
                'Wont change filter selected in the View menu, but change self.sql_filter.
                wstart = findnb(sql_where, 6, 1, False)
                ' Splits at wstart: the text before it stays as the prefix and the rest is the
                ' current filter. For example, "where a = 1" with wstart 7 gives "where " and "a =
                ' 1".
                osqlfilter = Mid(sql_where, wstart)
                where_filter = Mid(sql_where, 1, wstart - 1)      '3.02 remove first bracket, was end+1
            End If
        Else
            osqlfilter = ""
            where_filter = "where "
        End If

        ' The same filter, ignoring surrounding blanks, does not re-run the query.
        If Trim(osqlfilter) = Trim(sqlfilter) Then Exit Sub
        ' An empty filter removes the whole where clause, not just the filter part.
        If Len(sqlfilter) > 0 Then
            sql_where = where_filter & sqlfilter
        Else
            sql_where = ""
        End If

        'mark that the sql is a filtered sql
        qinfo.sql = sql_gen_simple()
        ' A partly fetched query is closed first, so the refresh starts a new result set.
        If more_rows Then
            close_query()
            set_buttons()
        End If
        i = 0
        refresh_data(i, CBool(opt.hist_inc_search(db)), False, False, False)
        If pnlfind.Visible Then txtfind.Text = ""

        ' Failure to activate the query window is ignored. The data has already been refreshed.
        On Error Resume Next
        If activate_frmquery Then
            frmquery.Activate()
        End If
    End Sub

    Private Sub set_find_buttons()
        'if there are any hidden from find rows, enable unfind button
        Dim hidden As Boolean
        Dim row As Xceed.Grid.DataRow

        On Error Resume Next
        hidden = False
        For Each row In xgData.DataRows
            If Not row.Visible Then
                hidden = True
                Exit For
            End If
        Next row
        ' Buttons change only when rows are hidden or a one-off request is pending. ShowAllRowsOpt
        ' is cleared after one use, so otherwise the previous state stays.
        If hidden Or ShowAllRowsOpt Then
            menunhiderows.Enabled = hidden
            butt_setenabled(ts, "unfind", hidden)
            ShowAllRowsOpt = False
        End If

    End Sub

    Private Sub show_expand_buttons()
        On Error GoTo err_handler
        Dim has_groups As Boolean

        ' All expand, collapse and subtotal controls follow whether the grid has any groups.
        has_groups = xgData.Groups.Count > 0

        menexp0.Enabled = has_groups
        menexp1.Enabled = has_groups
        butt_setvis(ts, "collapse", has_groups)
        butt_setvis(ts, "expand", has_groups)
        butt_setvis(ts, "subtotals", has_groups)

        menexp2.Enabled = has_groups
        menexp3.Enabled = has_groups
        butt_setvis(ts, "collapseA", has_groups)
        butt_setvis(ts, "expandA", has_groups)

        Exit Sub
err_handler:
        err_msg_simple("show_expand", Err, "")
    End Sub

End Class
