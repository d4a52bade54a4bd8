' Menu handlers for a data-grid window. Each works on the form's shared state: the result grid
' xgData, the related grid xgRel, the connection db, the query info qinfo and the search and
' filter fields. The pivot handler reads its choices back from the pivot dialog through
' pivot_options. It then fills a new results window, which must be shown before its columns, info
' and totals are set up. Other handlers cover the filter dialog, find next or previous, removing
' pending rows, saving and reopening .grd results with a layout file, and selection on either
' grid. The rest cover transactions and sending the current cell value to an external viewer.
Imports Xceed.Grid

Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The pivot dialog dbapiv records the user's choices in pivot_options. A new "Pivot Results"
    ''' window is created only when a pivot was requested, a pivot column was chosen and at least
    ''' one grouping column exists. Errors in any step are reported under the name "Pivot" rather
    ''' than raised.
    ''' </summary>
    Private Sub menpiv_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menpiv.Click
        Dim dbapivzero As dbadata
        Dim col As Integer
        Dim s As String
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim gridinfo As aqtsqlgridinfo
        ' Starting at Nothing lets the clean-up block after the main Try tell whether a result
        ' window was ever created.
        dbapivzero = Nothing
        Try
            ' A grouped grid is refused before the dialog opens, so no pivot options are collected
            ' for it.
            If xgData.Groups.Count > 0 Then
                MsgBox("Cannot run the Pivot Private Function  when the grouping is used")
                Exit Sub
            End If

            ' The dialog receives the quoted table name, this form and the connection before
            ' ShowDialog; its result is read only through pivot_options afterwards.
            dbapiv.Tname = qinfo.tab1_quoted

            dbapiv.f = Me
            dbapiv.db = db
            dbapiv.ShowDialog()
            If Not pivot_options.do_pivot Then Exit Sub 'nothing selected

            If pivot_options.pivot_col = "" Then
                Exit Sub 'cancel
            End If
            If pivot_options.group_cols_num = 0 Then
                Exit Sub 'no grouping column
            End If
            ' The target window must exist before do_pivot_xg runs, because the pivot writes
            ' straight into its grid. Its locked state follows the newdatawindow option for this
            ' connection.
            dbapivzero = dbamdi.getform(True, "Pivot Results", savesql, "Pivot", button_id)
            dbapivzero.cleanup_lobfiles()
            dbapivzero.dbadata_locked = opt.newdatawindow.Item(db)

            ' Clearing the query name and the linked SQL form means the pivot window carries
            ' neither from this window.
            dbapivzero.queryname = ""
            dbapivzero.dbadata_dbasql = Nothing
            dbapivzero.set_qinfo()

            gridinfo = New aqtsqlgridinfo
            gridinfo.grid_haslobfiles = False
            ' For example, pivot column Region with analysis column Sales gives the caption "Pivot
            ' of Region. Analysis of Sales"; without an analysis column it stays "Pivot of
            ' Region".
            s = "Pivot of " & pivot_options.pivot_col
            If pivot_options.analysis_col <> "" Then
                s = s & ". Analysis of " & pivot_options.analysis_col
            End If

            ' The grid info object is attached before the pivot fills the grid; grid_haslobfiles
            ' is set False for it.
            dbapivzero.xgData.Tag = gridinfo

            ' The target window's abort button is enabled and the shared abort flag cleared before
            ' the pivot starts.
            If dbapivzero.abortbutton IsNot Nothing Then
                dbapivzero.abortbutton.Enabled = True
            End If
            abort = False

            ' Reads this window's grid and writes the pivoted rows and columns into the new
            ' window's grid, with progress text going to that window's status label.
            do_pivot_xg(db, Me.xgData, dbapivzero.xgData, dbapivzero.ToolStripStatusLabel1, False)

            ' The caption built above is passed to setvars.
            dbapivzero.setvars(Nothing, db, 0, s, False, "", True, Nothing, False, "", Nothing, False, "")

            ' set_pivot runs before the window is shown. setcols, set_info and AfterLoad follow
            ' Show, in that order, once the grid is already populated.
            dbapivzero.set_pivot()
            dbapivzero.Show()
            dbapivzero.Activate()
            For col = 0 To dbapivzero.xgData.Columns.Count - 1
                If TypeOf dbapivzero.xgData.Columns.Item(col).Tag Is Column Then
                    colinfo = CType(dbapivzero.xgData.Columns.Item(col).Tag, aqtdbinterface.aqtcolinfo)
                End If
            Next col

            dbapivzero.setcols(Nothing)
            dbapivzero.set_info()
            dbapivzero.AfterLoad()

            ' Totals are switched on in both the toolbar button and the menu item so the two stay
            ' in step.
            butt_setchecked(dbapivzero.ts, "totals", True)
            dbapivzero.mentotals.Checked = True
            dbapivzero.abortbutton.Enabled = False
        Catch ex As Exception
            err_msg_simple("Pivot", ex.Message, "")
        End Try

        ' Runs whether or not the pivot succeeded, so a half-built result window does not keep an
        ' enabled abort button. Any exception here, such as a missing button, is ignored.
        Try
            If dbapivzero IsNot Nothing Then
                dbapivzero.abortbutton.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menpk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menpk.Click
        ' The primary-key dialog needs a live connection, so the handler stops with a message when
        ' db is Nothing.
        If db Is Nothing Then
            MsgBox("Function not available.There is no connection to the database")
            Exit Sub
        End If

        dbapkuser.db = db
        dbapkuser.ShowDialog()
    End Sub

    Private Sub menprint_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menprint.Click
        Grid_Print(Me.xgData)
    End Sub

    Private Sub menqclose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menqclose.Click
        ' set_buttons runs after close_query so the toolbar reflects the closed state.
        close_query()
        set_buttons()

    End Sub

    ''' <summary>
    ''' Opens the filter window for this table. The existing WHERE text is split out into
    ''' osqlfilter, and the current row and column are recorded. When a data cell is current, the
    ''' filter starts with a condition on that column, set to the cell's value formatted as a
    ''' literal for the column's type.
    ''' </summary>
    Private Sub menquery_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menquery.Click
        Dim dclick As String
        Dim type As Short
        Dim glen As Integer
        Dim i As Short
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim r As DataRow
        Dim curCol As Column = Nothing
        Try
            If Not check_dbs_active() Then Return


            ' The SQL is split into its clauses once; sql_done_split skips repeating the work.
            If Not sql_done_split Then splitup_sql()

            If Len(sql_where) > 0 Then
                ' osqlfilter keeps the part of sql_where from the position findnb reports; an
                ' empty WHERE clause leaves it empty.
                i = findnb(sql_where, 6, 1, False)
                osqlfilter = Mid(sql_where, i)
            Else
                osqlfilter = ""
            End If
            ' Only a DataRow counts as a current row. A group or other row, or no current row,
            ' falls back to row 0 with no seeded condition.
            If xgData.CurrentRow IsNot Nothing And TypeOf xgData.CurrentRow Is DataRow Then
                rowno = xgData.DataRows.IndexOf(xgData.CurrentRow)
                curCol = xgData.CurrentColumn
                r = CType(xgData.CurrentRow, DataRow)
            Else
                rowno = 0
                r = Nothing
            End If
            If xgData.CurrentColumn IsNot Nothing Then
                ' datacolno is the displayable position, which can differ from the column's index
                ' in the Columns collection.
                datacolno = xgData.CurrentColumn.DisplayableIndex
            Else
                datacolno = 0
            End If
            frmquery.ckbCloseWindow.Enabled = True
            showing_filter_window = True

            frmquery.db = db
            frmquery.detach_window()
            frmquery.Tname = qinfo.tab1_quoted
            frmquery.rowno = datacolno
            frmquery.comefrom = ""
            frmquery.f = Me
            frmquery.setvars()

            dclick = ""
            If r IsNot Nothing Then
                ' curCol is set only in the same branch that sets r, so this check on curCol is
                ' reached only when a data row was current.
                If TypeOf curCol.Tag Is aqtdbinterface.aqtcolinfo Then
                    colinfo = CType(curCol.Tag, aqtdbinterface.aqtcolinfo)
                    type = colinfo.coltype
                    glen = colinfo.colprec
                    If TypeOf xgData.CurrentRow Is DataRow Then
                        ' The cell text is right-trimmed, converted by do_disp_nondisp, then
                        ' wrapped by format_literal using the column's type and precision before
                        ' it becomes the condition value.
                        dclick = RTrim(CType(xgData.CurrentCell.Value, String))
                        dclick = do_disp_nondisp(dclick, type, glen, db)
                        dclick = format_literal(db, dclick, type, 0, False, False, False, "", False)

                        frmquery.set_condition(colinfo.colname, dclick)
                    End If
                End If
            End If

            frmquery.Show()
            Try
                ' Puts the cursor on the cell at index 3 of the filter grid's first row; failure
                ' here is ignored so the window still opens.
                If frmquery.xg.DataRows.Count > 0 Then
                    frmquery.xg.CurrentCell = CType(frmquery.xg.DataRows(0), CellRow).Cells(3)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            err_msg_simple("data_filt", ex.Message, "")
        End Try
    End Sub

    Private Sub menref0_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menref0.Click
        ' menref0 and menref1 differ only in the first argument passed to refresh_data.
        refresh_data(0, False, True, False, False)

    End Sub

    Private Sub menref1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menref1.Click
        refresh_data(1, False, True, False, False)

    End Sub

    ''' <summary>
    ''' Repeats the last search going forward, starting one column to the right of the current cell
    ''' and using the sorted row order. For example, if the current row is not in the sorted list
    ''' (index -1), the start resets to row 0, column 0, and the search begins at column 1.
    ''' </summary>
    Private Sub menrefindtext_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menrefindtext.Click
        Dim row As Integer
        Dim col As Short
        If xgData.Columns.Count = 0 Or xgData.DataRows.Count = 0 Or TypeOf xgData.CurrentRow IsNot DataRow Then
            Exit Sub
        End If

        ' With no stored search text there is nothing to repeat.
        If Len(datasearch_string) = 0 Then
            Exit Sub
        End If
        row = xgData.GetSortedDataRows(True).IndexOf(xgData.CurrentRow)
        col = xgData.CurrentColumn.DisplayableIndex
        If row < 0 Or col < 0 Then
            row = 0
            col = 0
        End If

        ' The current cell's highlight is cleared before findit moves to the next match.
        xgData.CurrentCell.ResetBackColor()
        findit(row, col + 1, False, False, True)
        xgData.CurrentRow.BringIntoView()

    End Sub

    ''' <summary>
    ''' Shares the start-point logic of menrefindtext, but can also step backwards. Forward adds one
    ''' column. Backward subtracts one and, on going past column 0, moves to the last displayable
    ''' column of the previous row. Any exception is swallowed, so a failed search leaves the grid
    ''' as it was.
    ''' </summary>
    Private Sub FindNextPrev(ByVal FindNext As Boolean)
        Dim row As Integer
        Dim col As Short

        Try

            If xgData.Columns.Count = 0 Or xgData.DataRows.Count = 0 Or TypeOf xgData.CurrentRow IsNot DataRow Then
                Exit Sub
            End If

            If Len(datasearch_string) = 0 Then
                Exit Sub
            End If

            row = xgData.GetSortedDataRows(True).IndexOf(xgData.CurrentRow)
            col = xgData.CurrentColumn.DisplayableIndex
            If row < 0 Or col < 0 Then
                row = 0
                col = 0
            End If
            If FindNext Then
                col = col + 1
            Else
                col = col - 1
                ' For example, from row 5, column 0 in a grid with 8 displayable columns, a
                ' backward step starts at row 4, column 7.
                If col < 0 Then
                    row = row - 1
                    col = xgData.Columns.DisplayableColumnCount - 1
                End If
            End If

            xgData.CurrentCell.ResetBackColor()

            'now find the next occurence of the search string
            findit(row, col, False, False, FindNext)
            xgData.CurrentRow.BringIntoView()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pending rows are those whose Tag reads "*". The loop runs from the last index down so that
    ''' removing a row does not shift the rows still to be checked. The pending-changes flag is
    ''' cleared afterwards even if none were found.
    ''' </summary>
    Private Sub menrempend_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menrempend.Click

        Dim ii As Integer

        For ii = xgData.DataRows.Count - 1 To 0 Step -1
            If get_obj_value(xgData.DataRows(ii).Tag) = "*" Then
                xgData.DataRows.Remove(xgData.DataRows(ii))
            End If
        Next
        has_pending_changes = False
        set_buttons()

    End Sub

    Private Sub menrempend2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menrempend2.Click
        ' The second menu entry reuses the same removal logic.
        Me.menrempend_Click(menrempend, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Opens a saved .grd result into this window. The layout file is found by adding "_layout.txt"
    ''' to the value file_name returns for the chosen path. The caption comes from the
    ''' aqtsqlgridinfo that grid_read leaves in the grid's Tag. Any error jumps to cerror and is
    ''' reported under "menretrieve".
    ''' </summary>
    Private Sub menretrieve_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menretrieve.Click
        Dim prompt As String
        Dim filter As String
        Dim tempfont As Font
        Dim layoutfile As String
        Dim gridinfo As aqtsqlgridinfo

        ' Any error while opening a saved result ends the handler with a message.
        On Error GoTo cerror

        ' The dialog starts at aqt.grd in the query directory; an empty return means the user
        ' cancelled.
        prompt = opt.querydir.value & "\aqt.grd"
        filter = "AQT Results (*.grd)|*.grd|All Files (*.*)|*.*"


        prompt = get_open_file_name(prompt, filter, 1, "Open Saved Result", Nothing, "")

        If prompt = "" Then Exit Sub

        ' The grid's font is captured before grid_read so it can be put back afterwards, keeping
        ' the window's current font.
        tempfont = xgData.Font
        layoutfile = file_name(prompt) & "_layout.txt"
        grid_read(prompt, layoutfile, qinfo, statinfo1, False, True, False)

        gridinfo = CType(xgData.Tag, aqtsqlgridinfo)
        setvars(Nothing, db, 0, "", False, "", True, Nothing, False, gridinfo.grid_caption, Nothing, False, "")

        set_font_xg(xgData, tempfont)
        Exit Sub
cerror:
        err_msg_simple("menretrieve", Err.Description, "")
    End Sub

    Private Sub menrh_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menrh.Click
        ' Toggles variable row heights; the minimum and maximum heights come from the options for
        ' this connection.
        grid_varh = Not grid_varh
        Cursor.Current = Cursors.WaitCursor
        grid_set_rowheights_xg(xgData, grid_varh, opt.minheight.Item(db), opt.maxheight.Item(db))

        Cursor.Current = Cursors.Default
        set_checked()
    End Sub

    Private Sub menrownumbers_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menrownumbers.Click
        ' set_checked is called after each toggle so the menu check marks match the grid.
        xgData.RowSelectorPane.Visible = Not (xgData.RowSelectorPane.Visible)
        set_checked()
    End Sub

    ''' <summary>
    ''' Saves the grid as a result file: the layout is written first, then the data together with
    ''' query info, timing and, when a filter search is active, the search strings. Errors are
    ''' reported under "mensave".
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mensave.Click
        Dim layoutfile As String
        Dim savefile As String
        Dim filter As String
        Dim flockedtype As Integer
        Dim flocked As Boolean

        Dim filename As String

        On Error GoTo cerror


        ' The default name carries the day and the time. For example, a save at 14:05:09 gives a
        ' name ending "-140509.grd".
        savefile = opt.querydir.value & "\aqt" & VB6Format(Today, "-yymmdd") &
        VB6Format(TimeOfDay, "-hhnnss") & ".grd"


        filter = "All Files (*.*)|*.*|AQT Results (*.grd)|*.grd"
        savefile = get_save_file_name(savefile, filter, 2, "", opt.querydir.value, True)
        If savefile <> "" Then

            ' The layout is saved before the export because grid_export_to_file is given the
            ' layout file name.
            layoutfile = GetExportLayoutName(savefile)
            save_layout(layoutfile, True)
            If sqlsave_entry <> "" Then history_write_savedas(sqlsave_entry, savefile)
            Dim search1 As String = ""
            Dim search2 As String = ""
            ' Search strings go to the export only for search style 1 with a filter in force;
            ' otherwise empty strings are passed.
            If datasearch_style = 1 And hasfilter = True Then
                search1 = datasearch_string
                search2 = datasearch2_string
            End If
            filename = grid_export_to_file(dbadata_dbname, xgData, 0, savefile, layoutfile, stylesheet, ToolStripStatusLabel1, Nothing, True, qinfo, dbadata_rtime, flockedtype, flocked, sbutt.Text, search1, search2, False, dbadata_elap, False, abortbutton)

        End If
        Exit Sub
cerror:
        err_msg_simple("mensave", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Selection commands act on the related grid when it has focus, with its own selection state
    ''' gridselRel. Otherwise they act on the main grid with gridsel.
    ''' </summary>
    Private Sub menselall_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menselall.Click
        If xgRel.Focused Then
            SelectAll(xgRel, gridselRel)
        Else
            SelectAll(xgData, gridsel)
        End If
    End Sub

    Private Sub menselc_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menselc.Click
        If xgRel.Focused Then
            SelectCol(xgRel, gridselRel)
        Else
            SelectCol(xgData, gridsel)
        End If
    End Sub

    Private Sub menselcol_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menselcol.Click
        SelectCol(xgData, gridsel)
    End Sub

    Private Sub menselr_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menselr.Click
        If xgRel.Focused Then
            SelectRow(xgRel, gridselRel)
        Else
            SelectRow(xgData, gridsel)
        End If
    End Sub

    Private Sub _mensel_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mensel_0.Click
        SelectAll(xgData, gridsel)
    End Sub

    Private Sub _mensel_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mensel_1.Click
        SelectCol(xgData, gridsel)
    End Sub

    Private Sub _mensel_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mensel_2.Click
        SelectRow(xgData, gridsel)
    End Sub

    Private Sub conXgRelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles conXgRelAll.Click
        SelectAll(xgRel, gridselRel)
    End Sub

    Private Sub conXgRelCol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles conXgRelCol.Click
        SelectCol(xgRel, gridselRel)
    End Sub

    Private Sub conXgRelRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles conXgRelRow.Click
        SelectRow(xgRel, gridselRel)
    End Sub

    Private Sub conXgRelCell_Click(ByVal sender As Object, ByVal e As EventArgs) Handles conXgRelCell.Click
        ' Copies from the related grid using its selection state, with its output going to this
        ' window's status label.
        do_copy_new_xg(xgRel, ToolStripStatusLabel1, dbamdi, False, gridselRel, False, False, False, False, "", Nothing)

    End Sub

    Private Sub menselrow_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menselrow.Click
        SelectRow(xgData, gridsel)
    End Sub

    ''' <summary>
    ''' Makes every data row visible again and clears cell highlights left by a search. It then
    ''' clears the filter flag and the status text. Errors from set_find_buttons are ignored because
    ''' of the On Error Resume Next just before it.
    ''' </summary>
    Private Sub menshowall_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim obj_cell As Cell
        Dim dr As DataRow

        For Each dr In xgData.DataRows
            For Each obj_cell In dr.Cells
                obj_cell.ResetBackColor()
            Next obj_cell
            dr.Visible = True
        Next dr

        hasfilter = False
        ToolStripStatusLabel1.Text = ""


        On Error Resume Next
        Call set_find_buttons()
    End Sub

    Private Sub mensql_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mensql.Click
        Dim f As dbasql
        Dim ename As String
        On Error GoTo cerror

        ' One SQL window stays linked to this data window. A new one is requested only when none
        ' is linked or the linked one has been disposed.
        If dbadata_dbasql Is Nothing Then
            f = dbamdi.getsqlform(False, True)
            dbadata_dbasql = f
        Else
            If dbadata_dbasql.IsDisposed Then
                dbadata_dbasql = dbamdi.getsqlform(False, True)
            End If
            f = dbadata_dbasql
        End If

        f.dbasql_dbadata = Me

        ' If check_file_save returns True, the handler stops before the editor text is replaced.
        If f.check_file_save Then
            Exit Sub
        End If

        ' The SQL window receives this window's SQL, connection, table, query name and query time,
        ' and its cursor is then moved to the end of the text.
        f.setvars(qinfo.sql, db, qinfo.tab1_quoted, "", "", queryname, querytime, False, True, True, 0, False, True)


        f.ed_goto_end()

        f.Show()
        f.Activate()

        Exit Sub
cerror:
        ename = "mensql"
        err_msg_simple(ename, Err.Description, "")

    End Sub

    Private Sub mentbcust_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentb.Click, mentbcust.Click
        ' The toolbar is rebuilt only when the customise dialog returns True.
        If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
            show_toolbar()
        End If
    End Sub

    'dbawin is setup for tile windows
    Private Sub mentiles_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' The tile dialog is given this window before it opens in "tile" mode.
        dbawin.f = Me ' pass current window
        dbawin.Mode = "tile"
        dbawin.ShowDialog()
    End Sub

    Private Sub mentot_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentot.Click
    End Sub

    Private Sub mentotals_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentotals.Click
        ' Passes the opposite of the current check state, so each click flips totals on or off.
        show_totals(Not (mentotals.Checked), True)
    End Sub

    Private Sub mentrans_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentrans.Click
        On Error GoTo cerror

        ' db_trans returns a non-empty string on failure, in which case the message in errmsg is
        ' shown and the mode is left unchanged.
        If Len(db_trans(db, True, True)) > 0 Then
            MsgBox(errmsg)
            Exit Sub
        End If
        setmode()
        MsgBox("System put into Transaction mode." & vbCr & "Changes will not be committed until Commit or Rollback is selected.")
        Exit Sub
cerror:
        err_msg_simple("BeginTran", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Commits the transaction. When autocommit is set for this connection, db_trans is called with
    ''' False afterwards. setmode runs only if both calls return empty strings.
    ''' </summary>
    Private Sub mentransc_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentransc.Click
        If Not check_dbs_active() Then Exit Sub
        If Len(db_commit(db, True, True)) > 0 Then
            MsgBox(errmsg)
            Exit Sub
        End If
        If opt.autocommit.Item(db) Then
            If Len(db_trans(db, False, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
        End If
        setmode()
    End Sub

    ''' <summary>
    ''' Rolls back with the same autocommit follow-up as commit. In update mode with rows already
    ''' updated, the user is told to refresh, because the message says the grid needs a refresh to
    ''' restore its data.
    ''' </summary>
    Private Sub mentransr_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mentransr.Click
        If Not check_dbs_active() Then Exit Sub
        If Len(db_rollback(db, True, True)) > 0 Then
            MsgBox(errmsg)
            Exit Sub
        End If
        If opt.autocommit.Item(db) Then
            If Len(db_trans(db, False, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
        End If
        If upd_mode And db.dbobj.NumRowsUpdated > 0 Then
            MsgBox("Note: you will need to Refresh the data (F5) to restore the data in the grid")
        End If
        setmode()
    End Sub

    Private Sub menudr_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menudr.Click
        show_udr(qinfo.tab1_quoted)
    End Sub

    Private Sub menufc_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menufc.Click
        ' Unfreezes every column of the main grid.
        Dim col As Column
        For Each col In xgData.Columns
            col.Fixed = False
        Next col
    End Sub


    Private Sub menvaddat_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menvaddat.Click
        dbasendto.ShowDialog()
        ' The send-to menu is rebuilt after the dialog closes so that entries changed there take
        ' effect.
        build_sendto()


    End Sub

    'detailed info for data value on line
    Private Sub menval_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menval.Click
        Dim copycell As String
        ' The current cell value is converted to a string and shown in the detail box.
        copycell = CType(xgData.CurrentCell.Value, String)
        msg_box(copycell, Me, "Detail of Data Value", True, True, False, True, xgData, False, Nothing, False, 0, False, False, "", False, False, Nothing)

    End Sub

    Private Sub menwin_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
    End Sub

    Private Sub picdiv_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Every send-to menu item stores its index into sendto in its Tag. A failure to read or
    ''' convert the Tag is thrown away, so such a click does nothing.
    ''' </summary>
    Private Sub s_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _s_1.Click, _s_2.Click, _s_3.Click, _s_4.Click, _s_5.Click, _s_6.Click, _s_7.Click, _s_8.Click, _s_9.Click, _s_10.Click
        Dim ind As Short
        Dim item As System.Windows.Forms.ToolStripMenuItem
        'We only need this try because the menu item comes from several menus.
        Try
            item = eventSender
            ind = item.Tag
            sclick(ind)
        Catch ex As Exception
            'throw away
        End Try

    End Sub
    ''' <summary>
    ''' Index 0 is ignored, as is a click with no current cell. A missing file type defaults to
    ''' "txt". If get_aqtfile returns a name for the cell value, that file is copied to a sibling
    ''' name with the send-to type. Otherwise the cell text is written to aqt.&lt;type&gt; in the
    ''' temp directory. The file is then opened with the registered application or the configured
    ''' viewer.
    ''' </summary>
    Private Sub sclick(ByVal ind As Integer)
        Dim prog As String
        Dim tmpfile As String

        Dim aqtfile As String

        Dim pos As Short
        Dim dval As String
        Dim cell As Cell
        Dim bte As Short
        Try
            If ind = 0 Then Exit Sub

            cell = xgData.CurrentCell
            If cell Is Nothing Then Exit Sub

            If sendto(ind).fType = "" Then sendto(ind).fType = "txt"

            ' A null cell sends its NullText rather than an empty value.
            If IsNothing(cell.Value) Then
                dval = cell.NullText
            Else
                dval = cell.Value.ToString()
            End If

            aqtfile = get_aqtfile(dval)

            If aqtfile <> "" Then
                ' pos is the last dot in the file name.
                pos = InStrRev(aqtfile, ".")

                ' A dot counts as an extension only if it lies after the last backslash. In
                ' C:\a.b\data the only dot is in a folder name, so the type is appended to give
                ' C:\a.b\data.txt.
                If pos > InStrRev(aqtfile, "\") Then
                    tmpfile = strLeft(aqtfile, pos) & sendto(ind).fType
                Else
                    tmpfile = aqtfile & "." & sendto(ind).fType
                End If

                ' Any old copy is deleted before CopyFile writes the new one.
                DeleteFile(tmpfile)

                CopyFile(aqtfile, tmpfile, False)
            Else
                tmpfile = wintempdir & "aqt." & sendto(ind).fType

                bte = save_to_file(tmpfile, dval, False, False, False)

                ' A save_to_file result of 2 is treated as failure, and nothing is opened.
                If bte = 2 Then
                    MsgBox("Saved failed")
                    Exit Sub
                End If
            End If

            prog = sendto(ind).prog
            If prog = "" Then
                ' With no program configured, the file is opened through the shell's "open" verb
                ' for its extension.
                ShellExecute(Me.Handle.ToInt32, "open", tmpfile, 1, vbNullString, SW_SHOWNORMAL)
            Else
                If fileexists(prog, True) Then
                    ' The file path is quoted so a temp path containing spaces reaches the viewer
                    ' as one argument.
                    Shell(prog & " """ & tmpfile & """", vbNormalFocus)  'sends viewr full path
                Else
                    MsgBox("File viewer program """ & prog & """ does not exist")
                End If

            End If

        Catch ex As Exception
            err_msg_simple("dbadata.s_click", ex.Message, "")

        End Try
    End Sub

End Class
