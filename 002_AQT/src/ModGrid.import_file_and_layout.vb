' Loads a tab-separated Saved Results file into an Xceed grid, and saves, applies and adjusts grid
' layouts, captions, column formats and query-driven grid options. grid_import_from_file reads the
' file line by line: the first line carries header metadata and the column count, the second the
' column widths, the third the column titles with optional type letters and column info, and each
' later non-empty line one data row. The header metadata goes into an aqtsqlgridinfo stored in the
' grid's Tag, with the query_info attached to it, so later code can reach it from the grid. After
' the rows load it sizes the columns and applies the AQT1 style. It adds the caption through
' GridSetCaption, which widens columns via Grid_SetWidth_forHeader so the caption fits.
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Utils.Collections
Imports Xceed.Editors


Partial Friend Module ModGrid

    ''' <summary>
    ''' Returns an empty string on success, or when the grid is Nothing and nothing is loaded.
    ''' Otherwise it returns a message for a missing file, a header without columns, or a read
    ''' error. gridinfo is created when passed as Nothing and is filled from the header. A maxrows
    ''' of zero means no row limit, and butt, when given, receives the button caption from the
    ''' header.
    ''' </summary>
    Friend Function grid_import_from_file(ByRef xg As GridControl, ByRef fname As String, ByVal db As AQTDatabase, ByRef gridinfo As aqtsqlgridinfo, ByVal querycols As Collection, Optional ByVal maxrows As Integer = 0, Optional ByVal butt As ToolStripItem = Nothing, Optional ByVal SetOriginalSQL As Boolean = False) As String
        Dim rowcount As Integer
        Dim sw As IO.StreamReader = Nothing
        Dim ue_limit As Boolean
        Dim fromcoll As Collection
        Dim fromline As String
        Dim row As Xceed.Grid.DataRow
        Dim xcell As Xceed.Grid.Cell
        Dim ucnt As Short
        Const mymod As String = "grid_read_from_file"
        Dim msg As String = ""
        Dim colcnt As Integer
        Dim cellvalue As String
        Dim rptline As Integer
        Dim err_msg As String = ""
        Dim sl As String
        Dim sl2 As String
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim maxcol As Integer
        Dim colwidths() As Short
        Dim coltypelist As String
        Dim coltypecoll() As String
        Dim xdb As AQTDatabase
        Dim grid_options As String
        Dim qinfo As query_info

        grid_import_from_file = ""
        Try
            If xg Is Nothing Then Exit Try
            maxcol = -1
            ReDim coltypecoll(1)
            ReDim colwidths(1)
            sl2 = ""
            sl = ""
            ' Clearing groups, rows and columns first means the columns added later start at index
            ' 0, which the colcnt - 1 indexing below depends on.
            xg.GroupTemplates.Clear()
            xg.DataRows.Clear()
            xg.Columns.Clear()
            If dbug Then
                mod_trace(mymod, fname, "", "", "", "", "", "", "")
            End If
            ' A missing file returns its message before the grid is hidden or its Tag is replaced.
            If Not fileexists(fname, True) Then
                grid_import_from_file = "File " & fname & " does not exist"
                Exit Try
            End If
            ' Before loading with any data save some key values in the grid tag
            If gridinfo Is Nothing Then gridinfo = New aqtsqlgridinfo
            qinfo = New query_info
            gridinfo.grid_queryinfo = qinfo
            xg.Tag = gridinfo
            ' The grid stays hidden while it fills and is made visible again at the end, on the
            ' no-columns exit and on the error path.
            xg.Visible = False

            file_open(sw, fname)
            ' rptline counts file lines from 1 and decides how each line is read; the loop ends
            ' once ReadLine returns Nothing at end of file.
            rptline = 1
            Do
                fromline = sw.ReadLine
                If rptline = 1 Then
                    ' Header line, is like a Saved Results Header line, e.g.:
                    'dbasql10  03/23/2001 14:20:08      100
                    fromcoll = splitup_line_coll(fromline, vbTab, False, False, False, "", False, False, False, False, False, False, False, False)
                    ' The header is padded to 20 entries so the fixed-position reads below, up to
                    ' field 19, can be made even from a shorter header line.
                    collection_pad_to_size(fromcoll, 20)
                    rowcount = Val(fromcoll(1))
                    ' Field 2 gives the column count; Val returns 0 for an empty or non-numeric
                    ' field, so a header lacking it rejects the file.
                    ucnt = Val(fromcoll(2))
                    If ucnt = 0 Then
                        xg.Visible = True
                        file_close(sw)
                        grid_import_from_file = "Your file is not a valid Saved Results file or has no rows"
                        Exit Try
                    End If
                    sl2 = fromcoll(3) 'dbname
                    gridinfo.grid_dbname = fromcoll(4)
                    gridinfo.grid_runtime = fromcoll(5)
                    gridinfo.button_caption = fromcoll(6)
                    If Not butt Is Nothing Then
                        dbamdi.set_button_caption(butt, gridinfo.button_caption, False)
                        DoEvents()
                    End If
                    ' Field 11 holds the SQL for the grid, and SetOriginalSQL switches to field
                    ' 15. Whichever text is chosen is what splitsql_queryinfo parses into qinfo,
                    ' while sql_original is always set from field 15 afterwards.
                    gridinfo.grid_sql = fromcoll(11)
                    If SetOriginalSQL Then
                        gridinfo.grid_sql = fromcoll(15)
                    End If
                    sl = fromcoll(9)  'querytime
                    gridinfo.grid_elap = fromcoll(10)
                    msg = Trim(fromcoll(12))
                    gridinfo.search1 = fromcoll(13)
                    gridinfo.search2 = fromcoll(14)
                    ReDim coltypecoll(ucnt)
                    xdb = get_db(gridinfo.grid_dbname)
                    splitsql_queryinfo(xdb, gridinfo.grid_sql, qinfo, False, False)
                    qinfo.sql_original = fromcoll(15)
                    qinfo.qc.GridCaption = fromcoll(17)
                    qinfo.qc.WindowCaption = fromcoll(18)
                    gridinfo.grid_caption = fromcoll(19)
                    grid_options = fromcoll(16)
                    ' Field 16 is a comma-separated list of query parameters; each passes through
                    ' removebrak and dequote before interpret_aqtcomm_queryparm records it in
                    ' qinfo.qc.queryparms.
                    If grid_options <> "" Then
                        For Each parm As String In splitup_line_coll(grid_options, ",", True, True, True, "", False, False, False, False, False, False, False, False)
                            parm = removebrak(parm)
                            parm = dequote(parm)
                            interpret_aqtcomm_queryparm(parm, qinfo.qc.queryparms)
                        Next
                    End If
                End If

                If rptline = 2 Then
                    ReDim colwidths(ucnt)
                    fromcoll = splitup_line_coll(fromline, vbTab, False, False, False, "", False, False, False, False, False, False, False, False)
                    querycols = New Collection
                    For colcnt = 1 To ucnt
                        colinfo = New aqtdbinterface.aqtcolinfo
                        colinfo.coltype = 0
                        colinfo.collen = 0
                        colinfo.colprec = 0
                        colinfo.colptype = 0
                        colinfo.colscale = 0
                        colinfo.colname = ""
                        colinfo.colnulls = -1
                        querycols.Add(colinfo, CStr(querycols.Count + 1), , )
                        If colcnt <= fromcoll.Count Then colwidths(colcnt) = Val(fromcoll(colcnt))
                    Next
                    ' With rowcount at -1, the next non-empty line counts as 0, which is the title
                    ' line, and the lines after it count from 1 as data rows.
                    rowcount = -1 ' count the data rows
                End If

                If rptline >= 3 Then
                    ' Blank lines are skipped without being counted; at end of file fromline is
                    ' Nothing, which VB compares as equal to an empty string, so that pass adds
                    ' nothing.
                    If fromline <> "" Then
                        fromcoll = splitup_line_coll(fromline, vbTab, False, False, False, "", False, False, False, False, False, False, False, False)
                        rowcount = rowcount + 1
                        ' Without a licence, reading stops when rowcount reaches 51, before a row
                        ' is added, so at most 50 data rows load.
                        If Not IsLicensed() And rowcount > 50 Then
                            err_msg_debug(mymod, "For the Evaluation version, only the first 50 rows are retrieved", "")
                            Exit Do
                        End If
                        ' Only data lines get a grid row; the cell loop below fills it by column
                        ' position.
                        If rowcount > 0 Then
                            row = xg.DataRows.AddNew()
                            row.EndEdit()
                        End If
                        If rowcount = 0 Then
                            ' First data line, read the column info if available
                            If ucnt + 3 <= fromcoll.Count Then
                                sl = fromcoll(ucnt + 3)
                            Else
                                sl = ""
                            End If
                            If sl.StartsWith("<colinfo>") Then
                                ' Mid is 1-based, so starting at 10 drops the 9-character tag.
                                sl = Mid(sl, 10) 'colinfo
                                Dim ci_coll As Collection = splitup_line_coll(sl, ",", True, False, False, "", False, False, False, False, False, False, False, False)
                                Dim np As Integer
                                Dim this_colinfo As aqtdbinterface.aqtcolinfo
                                Dim item_coll As Collection
                                Dim item As String
                                For np = 1 To ci_coll.Count
                                    If np <= querycols.Count Then
                                        this_colinfo = querycols(np)
                                        item = ci_coll(np)
                                        item_coll = splitup_line_coll(item, ".", True, False, False, "", False, False, False, False, False, False, False, False)
                                        If item_coll.Count > 0 Then
                                            If IsNumeric(item_coll(1)) Then
                                                this_colinfo.coltype = Val(item_coll(1))
                                            End If
                                        End If
                                        If item_coll.Count > 1 Then
                                            If IsNumeric(item_coll(2)) Then
                                                this_colinfo.colprec = Val(item_coll(2))
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' Process the data values
                        For colcnt = 1 To ucnt
                            ' A line with fewer fields than columns leaves the remaining cells
                            ' empty.
                            If colcnt <= fromcoll.Count Then
                                cellvalue = fromcoll(colcnt)
                            Else
                                cellvalue = ""
                            End If
                            If cellvalue <> "" Then
                                ' The markers <aqttab>, <aqtcr> and <aqtlf> are turned back into
                                ' tab, carriage return and line feed, which a tab-delimited,
                                ' line-based file cannot hold directly.
                                cellvalue = Replace(cellvalue, "<aqttab>", vbTab)
                                cellvalue = Replace(cellvalue, "<aqtcr>", vbCr)
                                cellvalue = Replace(cellvalue, "<aqtlf>", vbLf)
                            End If
                            If rowcount = 0 Then
                                ' Process the column type info if available
                                If ucnt + 2 <= fromcoll.Count Then
                                    sl = fromcoll(ucnt + 2)
                                Else
                                    sl = ""
                                End If
                                If sl.StartsWith("<coltypes>") Then
                                    coltypelist = Mid(sl, 11) 'coltypes
                                Else
                                    coltypelist = ""
                                End If
                                sl = Mid(coltypelist, colcnt, 1)
                                coltypecoll(colcnt) = sl
                                If cellvalue Is Nothing Then cellvalue = ""
                                ' Ensure the column name is not a duplicate.
                                Dim newcolname As String = cellvalue
                                If newcolname = "" Then newcolname = "Column" & colcnt.ToString
                                Dim dup As Column
                                dup = xg.Columns(newcolname)
                                If Not dup Is Nothing Then
                                    For addnum As Short = 1 To 100
                                        newcolname = newcolname & addnum.ToString
                                        dup = xg.Columns(newcolname)
                                        If dup Is Nothing Then Exit For
                                    Next
                                End If
                                xg.Columns.Add(New Column(newcolname, grid_set_coltype(sl)))
                                ' Type letters n, e, i and l mark the column info as integer, and
                                ' d as date; other letters keep any type read from <colinfo>.
                                If colcnt <= querycols.Count Then
                                    colinfo = querycols(colcnt)
                                    Select Case sl
                                        Case "n", "e", "i", "l"
                                            colinfo.coltype = aqtdbinterface.aqtwintypes.aqtinteger
                                        Case "d"
                                            colinfo.coltype = aqtdbinterface.aqtwintypes.aqtdate
                                    End Select
                                End If
                                xg.Columns(colcnt - 1).Title = cellvalue
                                xg.Columns(colcnt - 1).Width = colwidths(colcnt)
                                xg.Columns(colcnt - 1).NullText = opt.null_display.value
                                colinfo = querycols(colcnt)
                                colinfo.colname = cellvalue
                                xg.Columns(colcnt - 1).Tag = colinfo
                            Else
                                ' Values recognised by isnullstring are passed as Nothing, and the
                                ' column's type letter from the title line decides how
                                ' grid_set_cell_value stores the text.
                                If isnullstring(cellvalue) Then cellvalue = Nothing
                                If Not row Is Nothing Then
                                    xcell = row.Cells(colcnt - 1)
                                    grid_set_cell_value(xcell, cellvalue, coltypecoll(colcnt))
                                End If
                            End If
                        Next
                        If rowcount > 0 Then
                            ' When the header carried search terms, rows that do_row_search does
                            ' not match are hidden, not removed, so they still count toward
                            ' maxrows.
                            If gridinfo.search1 <> "" Then
                                If Not do_row_search(row, 0, gridinfo.search1, gridinfo.search2, 0) Then
                                    row.Visible = False
                                End If
                            End If
                        End If
                    End If
                End If
                rptline = rptline + 1
next_line:
                If rptline = 100 Then
                    ue_limit = True
                    GridSetColWidth(xg, opt.maxwidth(db), True, -1, False, Nothing)
                End If
                ' maxrows counts grid rows, hidden ones included, and is checked after every line.
                If maxrows > 0 And xg.DataRows.Count >= maxrows Then Exit Do
            Loop Until fromline Is Nothing

            file_close(sw)
            If Not ue_limit Then
                GridSetColWidth(xg, opt.maxwidth(db), True, -1, False, Nothing)
            Else
                GridSetColWidthH(xg, opt.maxwidth(db))
            End If
            ' Apply the AQT standard style sheet
            GridApplyStyle(xg, "", "AQT1")
            xg.Visible = True
            ' The caption from header field 19 is added after the grid is shown, widening columns
            ' so it fits.
            If gridinfo.grid_caption <> "" Then
                GridSetCaption(xg, db, gridinfo.grid_caption, True)
            End If
            xg_set_rowselector_width(xg)
            grid_set_options_xg(Nothing, xg, True)
            SetRowSelectorWidth(xg)
            Dim xint As Integer = opt.minheight(db)
            ' An equal minimum and maximum fixes the height of every data row; grid_save_layout
            ' reads this as no row-height matching.
            xg.DataRowTemplate.MinHeight = xint
            xg.DataRowTemplate.MaxHeight = xint

        Catch ex As Exception
            ' An exception jumps to close_file2, which shows the grid again and closes the reader
            ' before returning the message; the normal path leaves through Exit Function with its
            ' result already set.
            err_msg = "Error while reading file " & fname & vbCrLf & Err.Description
            GoTo close_file2
        End Try
        Exit Function
close_file2:
        Try
            xg.Visible = True
            ' Errors during cleanup are ignored so that the read error message is still returned.
            If Not sw Is Nothing Then file_close(sw)
        Catch ex As Exception
        End Try
        grid_import_from_file = err_msg
    End Function

    ' Routine to apply a text file layout to a grid, in basic terms.
    Friend Sub grid_apply_layout_simple(ByVal xg As GridControl, ByRef fname As String)
        Dim layout As String
        Dim totals As Boolean
        Dim matchrowheight As Boolean
        Dim groupby_row As GroupByRow
        Dim layoutrows As Collection
        Dim errmsg As String
        Const mymod As String = "grid_apply_layout_simple"

        Try
            ' An empty result from read_file leaves the grid unchanged.
            layout = read_file(fname, 0, False, True, False, True, True, "")
            If layout = "" Then Exit Sub

            layoutrows = New Collection
            totals = False
            matchrowheight = False
            groupby_row = grid_get_groupby_box(xg)
            errmsg = ""
            ' totals is checked only after grid_set_state_net has applied the layout, and when it
            ' comes back True the totals row is shown here.
            grid_set_state_net(xg, layout, groupby_row, layoutrows, "", False, totals, matchrowheight, errmsg, False, False, Nothing, False, True, False, Nothing, False)
            If totals Then
                grid_show_totals(xg, True, False)
            End If
            DoEvents()
        Catch ex As Exception
            ' Failures are reported through err_msg_simple, since the routine returns nothing to
            ' its caller.
            err_msg_simple(mymod, Err.Description, "")
        End Try
    End Sub

    ' Routine to save a text file layout for a grid, in basic terms.
    Friend Function grid_save_layout(ByVal xg As GridControl, ByRef fname As String, ByVal StyleSheet As String) As String
        Dim layout As String
        Dim errmsg As String
        Dim selector_pane_visible As Boolean
        Dim matchrowheight As Boolean

        Try
            ' The group-by box may not exist, in which case its visibility is saved as False.
            Dim g As GroupByRow = grid_get_groupby_box(xg)
            If Not g Is Nothing Then
                selector_pane_visible = g.Visible
            Else
                selector_pane_visible = False
            End If
            ' Row heights count as matched to content only when the template minimum and maximum
            ' differ and neither is -1; equal values, as set after a file import, mean a fixed
            ' height.
            matchrowheight = (xg.DataRowTemplate.MinHeight <> xg.DataRowTemplate.MaxHeight) And (xg.DataRowTemplate.MinHeight <> -1) And (xg.DataRowTemplate.MaxHeight <> -1)
            layout = grid_save_state_net(xg, Nothing, False, "", StyleSheet, selector_pane_visible, xg.RowSelectorPane.Visible, matchrowheight, False, Nothing, False)
            ' Returns an empty string on success, otherwise a message naming the file; exceptions
            ' become a message instead of propagating.
            errmsg = save_file(fname, layout, False, True, False, False, False, False)
            If errmsg <> "" Then
                grid_save_layout = "Error while writing to file " & fname & " " & errmsg
            Else
                grid_save_layout = ""
            End If
        Catch ex As Exception
            grid_save_layout = "Save Layout failed with " & ex.Message
        End Try
    End Function

    ' Show a caption above the grid.
    Friend Sub GridSetCaption(ByVal xg As Xceed.Grid.GridControl, ByVal db As AQTDatabase, _
    ByVal GridCaption As String, ByVal adjust_colwidths As Boolean)
        Dim xr As Xceed.Grid.TextRow
        Dim capstring As String
        Dim textwidth As Integer

        Try
            textwidth = 0
            If GridCaption = "" Then
                capstring = ""
            Else
                ' The caption passes through parms_replace, and if the result is empty no header
                ' row is added.
                capstring = parms_replace(GridCaption)
            End If
            If capstring = "" Then
                Exit Sub
            End If
            ' Create a header row over the full width of the grid
            xr = grid_add_headerrow(xg, capstring)
            ' Initialize the accessible name -- this is used to identify rows on grid events
            xr.AccessibleName = GridHeaderFooterRows.GridHeading.ToString
            With xr
                .Font = GetFont(opt.caption_fontname(db), opt.caption_fontsize(db), "", opt.caption_fontbold(db), opt.caption_fontitalic(db))
                .ForeColor = opt.caption_forecolor(db)
                .BackColor = opt.caption_backcolor(db)
                .CanBeCurrent = False
                .HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
            End With
            ' The caption's rendered width in the row's font is measured so columns can be widened
            ' to fit it when adjust_colwidths is set.
            textwidth = System.Windows.Forms.TextRenderer.MeasureText(capstring, xr.Font).Width
            If adjust_colwidths And textwidth > 0 Then
                Grid_SetWidth_forHeader(xg, textwidth)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Applies each ColumnFormatting of the query's options to a grid column. A colno from 1 to the
    ''' column count selects by position, so colno 3 means index 2. Otherwise, colno 0 included, the
    ''' column is found by name, and a negative result skips the entry. A missing grid, query or
    ''' list does nothing, and errors are swallowed.
    ''' </summary>
    Public Sub Grid_Set_column_formatting(ByVal xg As GridControl, ByVal qr As AQTQueryReq)
        Dim colix As Integer
        Dim col As Column
        Dim coltype As String
        Try
            If xg Is Nothing Or qr Is Nothing Then Exit Sub
            If qr.qc Is Nothing Then Exit Sub
            If qr.qc.ColumnFormattings Is Nothing Then Exit Sub
            For Each colformatting As ColumnFormatting In qr.qc.ColumnFormattings
                colix = -1
                If colformatting.colno > 0 And colformatting.colno <= xg.Columns.Count Then
                    colix = colformatting.colno - 1
                End If
                If colix = -1 Then
                    colix = grid_get_colno_from_name_xg(xg, colformatting.colname, False, True)
                End If
                If colix >= 0 Then
                    col = xg.Columns(colix)
                    coltype = grid_get_coltype(col)
                    Grid_set_column_format(col, coltype, colformatting.colformat)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps format names to .NET format strings for numeric letters n, e, i, l and date letter d,
    ''' matching names without regard to case. "general" resets to the grid default, and any other
    ''' text is used as a custom format string. For example, Currency on a numeric column gives "c".
    ''' Other type letters are left untouched.
    ''' </summary>
    Public Sub Grid_set_column_format(ByVal col As Column, ByVal coltype As String, ByVal colformat As String)
        Try
            Select Case coltype
                Case "n", "e", "i", "l"
                    Select Case colformat.ToLower
                        Case "currency"
                            col.FormatSpecifier = "c"
                        Case "percent"
                            col.FormatSpecifier = "p"
                        Case "general"
                            col.ResetFormatSpecifier()
                        Case Else
                            col.FormatSpecifier = colformat
                    End Select
                Case "d"
                    Select Case colformat.ToLower
                        Case "short date"
                            col.FormatSpecifier = "d"
                        Case "long date"
                            col.FormatSpecifier = "D"
                        Case "full date"
                            col.FormatSpecifier = "f"
                        Case "general"
                            col.ResetFormatSpecifier()
                        Case Else
                            col.FormatSpecifier = colformat
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each option is applied only when its text is non-empty, so an empty option keeps the grid's
    ''' current setting, and is_yes decides on or off. ShowGroupBy adds the group-by row before
    ''' setting its visibility, and ShowTotals can only turn totals on, never off.
    ''' </summary>
    Friend Sub Grid_Apply_Grid_Options(ByVal xg As GridControl, ByVal qr As AQTQueryReq)
        Try
            If xg Is Nothing Or qr Is Nothing Then Exit Sub
            If qr.qc Is Nothing Then Exit Sub
            If qr.qc.GridOptions Is Nothing Then Exit Sub
            If qr.qc.GridOptions.ShowGroupBy <> "" Then
                grid_add_groupby_row(xg)
                grid_set_groupby_Visible(xg, is_yes(qr.qc.GridOptions.ShowGroupBy), False)
            End If
            If qr.qc.GridOptions.ShowRowNumbers <> "" Then
                xg.RowSelectorPane.Visible = is_yes(qr.qc.GridOptions.ShowRowNumbers)
            End If
            If qr.qc.GridOptions.VarHeight <> "" Then
                Dim is_vheight As Boolean = is_yes(qr.qc.GridOptions.VarHeight)
                grid_set_rowheights_xg(xg, is_vheight, opt.minheight.value, opt.maxheight.value)
            End If
            If qr.qc.GridOptions.ShowTotals <> "" Then
                If is_yes(qr.qc.GridOptions.ShowTotals) Then
                    grid_show_totals(xg, True, False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' WIDTH
    ' Widen the table box to take-up the space; to do this add a factor to each column's width.
    Private Sub Grid_SetWidth_forHeader(ByVal xg As GridControl, ByVal headerwidth As Integer)
        Dim cumcolwidth As Integer
        Dim coledcount As Integer
        Dim xc As Xceed.Grid.Column
        Dim widthgap As Integer
        Try
            ' Only visible columns are summed and counted, and only they are widened.
            cumcolwidth = 0
            coledcount = 0
            For Each xc In xg.Columns
                If xc.Visible Then
                    cumcolwidth = cumcolwidth + xc.Width
                    coledcount = coledcount + 1
                End If
            Next
            ' If the header is no wider than the visible columns, nothing changes. Otherwise the
            ' gap is shared equally, plus 10 per column. A 500-wide caption over visible columns
            ' of 100 and 150 leaves a gap of 250, so each column grows by 125 + 10 = 135, for 520
            ' in total. The quotient is rounded when stored in the Integer.
            widthgap = headerwidth - cumcolwidth
            If widthgap > 0 And coledcount > 0 Then
                widthgap = widthgap / coledcount + 10
                For Each xc In xg.Columns
                    If xc.Visible Then
                        xc.Width = xc.Width + widthgap
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
