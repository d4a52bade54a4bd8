' Fills an Xceed grid from an already executed query by fetching one row at a time into a 1-based
' string buffer and writing each value into a new grid row, converted by column type. Along the
' way it can hide rows that fail a search filter, write audit lines, show progress and honour an
' abort flag. When the loop ends it builds a status message and resets the buttons and form flags.
' It then sizes columns and rows, styles the grid, makes it visible and stores a query summary in
' the grid's Tag through save_grid_info.
Imports aqtdbinterface
Imports Xceed.Grid

Partial Module Module1

    ''' <summary>
    ''' Returns a status text: a row count, "Query aborted…", a fetch error or "Error displaying
    ''' data…". numcols, procok, more_rows and startrow are outputs, and numrows caps the rows
    ''' fetched in this call, with 0 meaning no cap.
    ''' </summary>
    Function get_data_xg(ByRef db As AQTDatabase, q As aqtquery, ByRef xg As Xceed.Grid.GridControl, ByRef numrows As Integer, ByRef numcols As Short, ByRef sb As ToolStripStatusLabel, ByRef ca As Button, ByRef storedproc As Boolean, ByRef procok As Boolean, ByRef more_rows As Boolean, ByRef startrow As Integer, ByRef append_mode As Boolean, ByRef f As dbadata, ByRef abort_button As ToolStripButton, ByRef pause_button As ToolStripButton, qr As AQTQueryReq,
        queryinfo As query_info
    ) As String
        ' Any runtime error goes to ErrorHandler, which sets the error text and then runs the same
        ' cleanup block that the normal path uses.
        On Error GoTo ErrorHandler
        Dim startcol As Integer
        Dim endcol As Integer
        Dim rowcounter_starting As Integer
        Dim ret As Short
        Dim qok As Boolean
        Dim message As String
        Dim startrows As Integer
        Dim elap As Single
        Dim row_time, col_time As TimeSpan
        Dim ft As Single
        Dim ot As Single
        Dim elap9 As Single, cfmt As Single
        Dim ges, gsd, bt As Single
        Dim asr As String
        Dim elap0 As Single
        Dim lblQuery As Label
        Dim sbLabel As ToolStripStatusLabel
        Dim audit_rows As Boolean
        Dim audit_data As String
        Dim retvar() As String = New String(1) {}
        Dim row As Integer
        Dim colnum As Short
        Dim colinfo As aqtcolinfo
        Dim rowcounter As Integer
        Dim sbUser As ToolStripStatusLabel
        Dim update_grid_col_width As Boolean
        Dim col_widths_done As Boolean
        Dim hidden_rows As Integer
        Dim show_len As Boolean
        Dim new_row As Xceed.Grid.DataRow
        Dim maxwidth() As Integer = New Integer(1) {}
        Dim nullvariable As String = opt.null_display(db)
        Dim tgetdata As TimeSpan

        lblQuery = New Label

        message = ""
        sbUser = Nothing
        Dim FuncName As String = "get_data_xg"

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        get_data_xg = ""
        ' A missing grid returns an empty string before any grid or form state is touched.
        If xg Is Nothing Then Exit Function
        tgetdata = Now.TimeOfDay()
        ' A dbadata form is present only when f is set, and that also turns on label mirroring,
        ' the fetching_data flag and per-user progress text.
        update_grid_col_width = Not f Is Nothing
        ' *** first fetch the column names
        If dbug Then mod_trace(FuncName & "Start", "", "", "", "", "", "", "", "")
        ' Outputs are reset first so that early exits report failure and no further rows.
        procok = False
        more_rows = False
        Dim do_rtrim As Boolean
        do_rtrim = opt.right_trim(db)
        ' The fetch count before this call decides, at the end, between a "rows displayed" message
        ' and a "Rows x to y retrieved" message.
        startrows = q.GetNumFetches()
        audit_data = ""

        ft = 0.0
        ot = 0.0
        elap0 = 0.0
        elap9 = 0.0
        cfmt = 0.0

        ges = 0.0
        gsd = 0.0
        bt = 0.0
        hidden_rows = 0
        col_widths_done = False

        xg.Visible = False
        Dim minheight As Integer = opt.minheight(db)
        ' Setting MinHeight and MaxHeight to the same value gives fixed-height rows, which
        ' grid_set_rowheights_xg may change later when showrowvar is on.
        xg.DataRowTemplate.MinHeight = minheight
        xg.DataRowTemplate.MaxHeight = minheight

        Dim replace_hex = opt.replace_hex00(db) Or opt.replace_nonprintable.value
        ' xgRelLoading marks that the XgRel grid is loading, and it is cleared once the grid is
        ' shown again.
        If xg.Name = "XgRel" Then
            xgRelLoading = True
        End If
        If update_grid_col_width Then
            On Error GoTo ErrorHandler
            lblQuery = f.lblmsg
            lblQuery.Text = sb.Text
            sbLabel = f.ToolStripStatusLabel1
            sbLabel.Text = lblQuery.Text
            f.fetching_data = True
            ' Without append mode the grid is cleared, and f.rows_read is kept as the baseline
            ' that this call's row count is added to at the end.
            If append_mode Then
                ' add rows at the end
                rowcounter_starting = 0
            Else
                rowcounter_starting = f.rows_read
                xg.DataRows.Clear()
            End If
            sbUser = f.ToolStripStatusLabel1
            Application.DoEvents()
        Else
            sbLabel = sb
        End If

        abort = False

        Dim prevpaging As Boolean
        Dim local_prevpaging As Boolean

        prevpaging = opt.allow_more_rows(db)
        ' Paging is offered only when the option allows it and a pause button exists, and the
        ' button carries the query key in its Tag.
        If prevpaging And (pause_button IsNot Nothing) Then
            pause_button.Enabled = True
            local_prevpaging = True
            pause_button.Tag = q.GetKey()
        Else
            local_prevpaging = False
        End If
        If Not ca Is Nothing Then
            ca.Enabled = True
        End If
        If Not abort_button Is Nothing Then
            abort_button.Enabled = True
        End If

        numcols = q.Columns.Count
        endcol = numcols

        ' With -1 or 0 columns there is nothing to fetch, so the function jumps straight to
        ' finalization and returns an empty status.
        If endcol = -1 Then
            GoTo get_data_end2
        End If
        rowcounter = 0

        If numcols = 0 Then
            GoTo get_data_end2
        End If

        ' Both arrays are 1-based like the query columns, so index 0 is not used.
        ReDim retvar(numcols)
        ReDim maxwidth(numcols)
        startrow = q.GetNumFetches
        ' When earlier fetches exist, the query time so far is saved so that the reported seconds
        ' cover only this call.
        If startrow > 0 Then elap = q.GetQueryTime()

        ' Each row of colary holds the column name, the type code as text and an empty third slot,
        ' and grid_set_coltype_all_xg reads it.
        Dim colary(numcols, 3) As String
        For colnum = 1 To numcols
            colinfo = q.Columns(colnum)
            colary(colnum, 1) = colinfo.colname
            colary(colnum, 2) = CStr(colinfo.coltype)
            colary(colnum, 3) = ""
        Next
        ' Appending keeps the existing rows and counts on from them, and it adds column
        ' definitions only when the query now has more columns than the grid.
        If append_mode Then
            rowcounter = xg.DataRows.Count
            ' dont set col names again
            If (numcols > xg.Columns.Count) Then
                ' fields were added
                grid_set_coltype_all_xg(db, xg, q.Columns, True, numcols, colary, True)
            End If
            ' With mult_blank, a blank separator row is put between result sets and counted in
            ' rowcounter, so it also moves startcol.
            If opt.mult_blank(db) Then
                ' put in a blank row if xg is non-empty
                If xg.DataRows.Count > 0 Then
                    ' add a blank row
                    Dim blank_row As Xceed.Grid.DataRow
                    blank_row = xg.DataRows.AddNew
                    blank_row.EndEdit()
                    Dim cell As Xceed.Grid.Cell

                    For Each cell In blank_row.Cells
                        cell.NullText = ""
                    Next
                End If
                rowcounter = rowcounter + 1
            End If

        Else
            If startrow > 1 And append_mode Then
                numcols = xg.Columns.Count
            Else
                grid_set_options_xg(db, xg, update_grid_col_width)
                grid_set_coltype_all_xg(db, xg, q.Columns, True, numcols, colary, False)
            End If
        End If

        Dim coltypes() As String
        ReDim coltypes(numcols)
        ' Type codes come back from the grid columns: "s" values are assigned directly and all
        ' other codes go through grid_set_cell_value.
        grid_coltype_info(xg, coltypes)

        ' When auditing is on, the first audit record is the comma-joined list of column names.
        If opt.audit_results(db) Then
            For colnum = 1 To numcols
                colinfo = q.Columns(colnum)
                If colnum = 1 Then
                    audit_data = colinfo.colname
                Else
                    audit_data = audit_data & "," & colinfo.colname
                End If
            Next
            do_audit_results(db, audit_data)
        End If
        ' fetch rows
        startcol = rowcounter
        row = 0

        If dbug Then
            row_time = Now.TimeOfDay()
        End If
        show_len = opt.showlen(db)
        ' FetchOne fills retvar and returns 0 for each row, and any other return code ends the
        ' loop at get_data_end.
        ret = q.FetchOne(retvar, opt.maxcol(db), Nothing, False, show_len, True, False, False, do_rtrim, "", "", "", opt.ebcdic.value, False)
        audit_rows = opt.audit_results(db)
gd_fetch_row:
        If Not ret = 0 Then GoTo get_data_end
        If dbug Then
            ft = ft + Now.TimeOfDay.Subtract(row_time).TotalSeconds
            Dim tnow As TimeSpan = Now.TimeOfDay()
            row_time = tnow
            col_time = tnow
        End If

        ' rowcounter counts every grid row, earlier ones included, while row counts only the rows
        ' fetched in this call.
        rowcounter = rowcounter + 1
        row = row + 1
        If audit_rows Then
            audit_data = ""
        End If
        new_row = xg.DataRows.AddNew
        With new_row
            For colnum = 1 To numcols
                Dim strval As String
                strval = retvar(colnum)
                ' A Nothing value leaves the cell at its grid default and skips width tracking,
                ' but the audit line still receives an empty field.
                If strval Is Nothing Then
                    GoTo get_data_next_col
                End If
                If replace_hex Then strval = replace_hex00(strval)
                If do_rtrim Then strval = RTrim(strval)
                If coltypes(colnum) = "s" Then
                    ' Grid cells are 0-based while the buffer is 1-based, which is why colnum - 1
                    ' is used.
                    .Cells(colnum - 1).Value = strval
                Else
                    Dim cell As Xceed.Grid.Cell = .Cells(colnum - 1)
                    grid_set_cell_value(cell, strval, coltypes(colnum))
                End If
                ' maxwidth keeps the longest text per column and feeds GridSetColWidth.
                If Len(strval) > maxwidth(colnum) Then
                    maxwidth(colnum) = Len(strval)
                End If
get_data_next_col:
                ' Only rows numbered below opt.audit_rows are audited.
                If audit_rows AndAlso rowcounter < opt.audit_rows(db) Then
                    audit_data = audit_data & strval & IIf(colnum < numcols, ",", "")
                End If
            Next
            .EndEdit()
        End With
        If dbug Then
            gsd = gsd + Now.TimeOfDay.Subtract(row_time).TotalSeconds
        End If
        If Not qr Is Nothing Then
            If dbug Then
                row_time = Now.TimeOfDay()
            End If
            If qr.DoRowFilter Then
                ' Rows that fail the search are added but hidden, and hidden_rows counts them for
                ' the final "x of y" message.
                If do_row_search(new_row, qr.datasearch_style, qr.datasearch_string, qr.datasearch2_string, 0) = False Then
                    new_row.Visible = False
                    hidden_rows = hidden_rows + 1
                End If
            End If
            If dbug Then
                bt = bt + Now.TimeOfDay.Subtract(row_time).TotalSeconds
            End If
        End If
        ' Progress updates on every 100th row below 1000 and on every 1000th row after that: 300
        ' updates, 1500 does not, 2000 does. DoEvents lets the abort or pause buttons run.
        If (rowcounter < 1000 And rowcounter Mod 100 = 0) Or (rowcounter Mod 1000 = 0) Then
            ' update the display every 100 or 1000 rows
            If dbug Then
                row_time = Now.TimeOfDay()
            End If
            fetch_message(sb, q.GetNumFetches(), False)
            If Not sbUser Is Nothing Then
                fetch_message(sbUser, rowcounter, local_prevpaging)
            End If
            Application.DoEvents()
            If dbug Then
                ot = ot + Now.TimeOfDay.Subtract(row_time).TotalSeconds
            End If
        End If
        If abort Then
            GoTo g_abort
        End If
        ' Columns are sized once after the 100th row of this call if the grid holds fewer than 200
        ' rows, and col_widths_done then stops the final pass from doing that full sizing again.
        If row = 100 Then
            col_widths_done = True
            If Not xg.DataRows.Count >= 200 Then
                ' resize columns if table has less than 200 rows
                GridSetColWidth(xg, opt.maxwidth(db), True, -1, False, maxwidth)
            End If
        End If
        If update_grid_col_width Then
            ' Once more than a second has passed since the start, the form label mirrors the
            ' status label on each row.
            If Now.TimeOfDay().Subtract(tgetdata).TotalSeconds > 1 Then
                lblQuery.Text = sbLabel.Text
            End If
            If Not qok Then
                If Now.TimeOfDay().Subtract(tgetdata).TotalSeconds > 5 Then
                    qok = True
                End If
            End If
        End If
        If audit_rows AndAlso rowcounter < opt.audit_rows(db) Then
            do_audit_results(db, audit_data)
        End If
        ' The row cap stops fetching with rows left: numrows 500 stops after the 500th row and
        ' sets more_rows.
        If row >= numrows And numrows <> 0 Then
            more_rows = True
            GoTo get_data_end
        End If
        If abort Then
            GoTo g_abort
        End If
        If dbug Then
            elap9 = elap9 + Now.TimeOfDay.Subtract(col_time).TotalSeconds
            row_time = Now.TimeOfDay()
        End If
        ret = q.FetchOne(retvar, opt.maxcol(db), Nothing, False, show_len, True, False, False, do_rtrim, "", "", "", opt.ebcdic.value, False)
        GoTo gd_fetch_row
' abort is cleared so the next query is not cancelled, and the message count includes earlier grid
' rows.
g_abort:
        abort = False
        get_data_xg = "Query aborted after " & rowcounter & " rows"
        GoTo get_data_end2
get_data_end:
        If dbug Then
            mod_trace(FuncName & " end fetch ret=" & ret.ToString & " " & message, "", "", "", "", "", "", "", "")
        End If

        ' Return codes 1, 100 and 123 count as a normal end of data, and any other nonzero code
        ' takes the error text from q.GetError, or from Err.Description if that is empty.
        If ret <> 0 And Not ret = 1 And Not ret = 100 And Not ret = 123 Then
            message = q.GetError()
            GoTo get_data_end2_1
        End If
        procok = True
        ' On a first fetch or a stored procedure the count covers this call, for example "First
        ' 500 rows displayed" when the cap was hit. Paging reports positions instead: startrows
        ' 500 with 1000 total fetches gives "Rows 501 to 1000 retrieved".
        If startrows = 0 Or storedproc Then
            get_data_xg = format_word("row", rowcounter - startcol, False) & " displayed"
            If more_rows And rowcounter <> startcol Then
                ' if first time through and more rows, add a 'First'
                get_data_xg = "First " & get_data_xg
            End If
            If hidden_rows > 0 Then
                ' Filtering overrides the count text: 50 rows with 5 hidden gives "45 of 50 rows
                ' displayed".
                get_data_xg = (row - hidden_rows) & " of " & row & " rows displayed"
            End If
        Else
            If row = 0 Then
                get_data_xg = "No more rows retrieved"
            Else
                get_data_xg = "Rows " & startrows + 1 & " to " & q.GetNumFetches() & " retrieved"
            End If
        End If
        ' Code 123 means that more rows are still available.
        If ret = 123 Then
            more_rows = True
        End If
' Every path reaches this point, including abort, empty columns, fetch errors and runtime errors,
' so buttons are disabled and the grid is finalized in each case.
get_data_end2:
        If Not sbUser Is Nothing Then
            sbUser.Text = get_data_xg
        End If
        If dbug Then
            row_time = Now.TimeOfDay()
        End If
        If Not f Is Nothing Then
            f.fetching_data = False
            ' rows_read becomes the baseline worked out earlier plus the rows fetched now.
            f.rows_read = rowcounter_starting + row
        End If
        If Not ca Is Nothing Then
            ca.Enabled = False
        End If
        If Not pause_button Is Nothing Then
            pause_button.Enabled = False
        End If
        If Not abort_button Is Nothing Then
            abort_button.Enabled = False
        End If
        Grid_Set_column_formatting(xg, qr)

        ' The full width pass runs only if it did not run at row 100 and the grid has fewer than
        ' 200 rows, and otherwise GridSetColWidthH is used.
        If (col_widths_done = False) And xg.DataRows.Count < 200 Then
            ' resize columns if table has less than 200 rows
            GridSetColWidth(xg, opt.maxwidth(db), True, -1, False, maxwidth)
        Else
            GridSetColWidthH(xg, opt.maxwidth(db))
        End If
        Dim tlast As TimeSpan

        If opt.showrowvar(db) Then
            tlast = Now.TimeOfDay()
            grid_set_rowheights_xg(xg, opt.showrowvar(db), opt.minheight(db), opt.maxheight(db))
            If dbug Then
                mod_trace("RowHeight elapsed=" & Now.TimeOfDay().Subtract(tlast).TotalSeconds.ToString("F2"), "", "", "", "", "", "", "", "")
            End If
        End If
        SetRowSelectorWidth(xg)
        GridApplyStyle(xg, "", "AQT1")

        If f Is Nothing Then
            grid_set_groupby_Visible(xg, False, False)
        Else
            grid_set_groupby_Visible(xg, opt.showgby(db), False)
        End If
        xg.RowSelectorPane.Visible = opt.showrownum(db)

        Grid_Apply_Grid_Options(xg, qr)
        Dim tovis As Boolean
        tovis = True
        If Not qr Is Nothing Then
            tovis = Not qr.KeepInvisible
        End If
        ' The grid stays hidden when the request asks for it through KeepInvisible.
        xg.Visible = tovis
        xgRelLoading = False

        ' The fetch buffer is copied as it stands after the last FetchOne call.
        If retvar.Length > 0 Then
            ReDim last_query_results(retvar.Length - 1)
            Array.Copy(retvar, last_query_results, retvar.Length)
        End If

        If dbug Then
            cfmt = Now.TimeOfDay().Subtract(row_time).TotalSeconds()
            elap0 = Now.TimeOfDay().Subtract(tgetdata).TotalSeconds()
            mod_trace(FuncName,
                  "Rows=" & row.ToString & " Hidden=" & hidden_rows.ToString & " Elapsed=" & elap0.ToString("F2") & " Fetch=" & ft.ToString("F2") &
                  " Total Display=" & elap9.ToString("F2") & " Grid Add Rows=" & ges.ToString("F2") & " Grid Set Data=" & gsd.ToString("F2") & " DoEvents=" & ot.ToString("F2") &
                  " Filter Rows=" & bt.ToString("F2") &
                  " Grid Resize=" & cfmt,
                  "", "", "", "", "", "", ""
                 )
        End If
        If Not f Is Nothing Then
            f.AfterLoad()
        End If

        ' The elapsed seconds are formatted to two decimals and then stored in qr.elap and in the
        ' grid info.
        If startrow > 0 Then
            asr = (q.GetQueryTime() - elap).ToString("F2")
        Else
            asr = (q.GetQueryTime()).ToString("F2")
        End If
        If (qr IsNot Nothing) And (q IsNot Nothing) Then
            qr.elap = Val(asr)
            save_grid_info(xg, queryinfo, db, q, qr, asr)

        End If
        If Not sbUser Is Nothing Then
            sbUser.Text = get_data_xg & " (" & asr & " secs)"
        End If

        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function
' This path takes the fetch error text, or falls back to the runtime error text, and then goes
' through the shared cleanup.
get_data_end2_1:
        If Len(message) = 0 Then
            message = Err.Description
        End If
        get_data_xg = message

        GoTo get_data_end2

' The error is shown through err_msg_simple, and the cleanup still runs so the buttons and the
' cursor are reset.
ErrorHandler:
        message = Err.Description
        err_msg_simple(FuncName, Err.Description, "")

        get_data_xg = "Error displaying data: " & message
        GoTo get_data_end2
    End Function


    ''' <summary>
    ''' Builds an aqtsqlgridinfo holding the query object, SQL, parameters, request details, timing,
    ''' database name and a GridSelection bound to this grid, and stores it in the grid's Tag.
    ''' </summary>
    Private Sub save_grid_info(xg As Xceed.Grid.GridControl, queryinfo As query_info, db As AQTDatabase, q As aqtquery, qr As AQTQueryReq, elap As String)
        Dim sqlinfo As aqtsqlgridinfo
        sqlinfo = New aqtsqlgridinfo

        Dim grdsel As GridSelection
        grdsel = New GridSelection(False)

        ' The Tag is set before the fields are filled in, so later readers see the same object
        ' with all of its fields.
        xg.Tag = sqlinfo
        sqlinfo.q = q
        sqlinfo.grid_sql = q.sql
        sqlinfo.grid_numparms = q.Parms.Count
        sqlinfo.grid_procparms = q.Parms

        sqlinfo.grid_queryinfo = queryinfo
        sqlinfo.grid_diagrec = diagrec
        sqlinfo.grid_queryname = qr.queryname
        sqlinfo.grid_querytime = qr.querytime
        sqlinfo.grid_lobfileseq = qr.lobfileseq
        sqlinfo.grid_haslobfiles = qr.haslobfiles
        sqlinfo.grid_history_key = SQLHistory.key

        sqlinfo.grid_elap = elap

        sqlinfo.grdsel = grdsel
        grdsel.SetGrid(xg)
        sqlinfo.grid_dbname = db.name

        sqlinfo.FullSQL = qr.FullSQL
        sqlinfo.info = qr.info

    End Sub
End Module
