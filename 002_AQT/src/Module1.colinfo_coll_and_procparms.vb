' Loads catalog and parameter information into Xceed grids, or into an editor control, from three
' sources: a collection of row collections, the shared query_results array, or a live SQL query.
' disp_colinfo_split_procparms parses a parameter list into six-column rows of query_results, and
' disp_colinfo_procparms then copies those rows into a grid, so the parse must run first.
' disp_colinfo_detail_xg also reads query_results, pairing each column name in querycols with that
' column's value from the first result row. disp_colinfo_oneval_xg runs a query and joins the
' fetched values into one text. That text goes to an editor, to the grid's first cell, or into
' query_results(1,1).
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports aqtdbinterface
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Text
Imports System.Web.Services

Imports Xceed
Imports Xceed.Chart
Imports Xceed.Chart.Core

Imports System.Drawing
Imports System.Drawing.Printing


Imports Syncfusion


Partial Module Module1

#Region " Globals "

#End Region

    ''' <summary>
    ''' Fills the grid from incoll, where each item is one row's values. Values first pass through
    ''' the matching system query column's function, and each row gets an object type tag and an
    ''' icon. The return value is set to 1 at the start and never changed, so errors are reported
    ''' only through result, which receives the error description.
    ''' </summary>
    Public Function disp_colinfo_coll(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByVal incoll As Collection, ByRef queryno As Short, ByRef querycols As Collection, ByRef gridno As Short, ByRef objtype As String, ByRef result As String, ByVal stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByVal filter_Renamed As String, Optional ByVal tabcoll As Collection = Nothing, Optional ByVal appendmode As Boolean = False) As Short
        Dim filtered As Integer
        Dim nrows As Integer
        Dim i As Integer
        Dim ncols As Short
        Dim rowtype As String
        Dim grp As AQTDBGroup
        Dim rowcols As Short
        Dim imagename As String
        Dim coltypes() As String
        Dim subname As String
        ' Timer event 1 measures adding rows and event 2 measures the final filter and width pass.
        ' Both times appear in the trace line at the end.
        Dim tmr As New aqttimer(2)
        On Error GoTo coll_error
        filtered = 0
        subname = "disp_colinfo_coll"
        Dim sysquery As ExSysQuery
        Dim qcol As ExSysQueryCol
        Dim icon As System.Drawing.Bitmap
        Dim last_type As String = ""
        imagename = ""
        icon = Nothing
        Dim widths_set As Boolean = False
        nrows = 0
        i = 0
        ncols = 0
        rowtype = ""
        disp_colinfo_coll = 1
        ReDim coltypes(1)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        grp = db.db_group
        If Not tabcoll Is Nothing And Not appendmode Then
            tabcoll.Clear()
        End If
        Dim vals() As String
        Dim has_ascii As Boolean
        If dbug Then
            mod_trace(subname, CStr(gridno), "", "", "", "", "", "", "")
        End If
        ReDim vals(1)
        result = ""
        ' The grid stays hidden while rows are added. The error path falls through to coll_done,
        ' so the grid is made visible again even after a failure.
        xg.Visible = False
        If Not appendmode Then
            xg.DataRows.Clear()
        End If
        stat.Text = "Loading data into grid..."
        DoEvents()
        If Not ca Is Nothing Then
            ca.Enabled = True
        End If
        ' An append into an empty grid still needs its columns built, which is why an empty grid
        ' is also set up here.
        If Not appendmode Or xg.DataRows.Count = 0 Then
            setup_system_grid_xg(xg, queryno, db, querycols, appendmode)
        End If
        ModGrid.grid_coltype_info(xg, coltypes)
        ModGrid.grid_resize_rows_xg(xg, db)
        nrows = 0
        ncols = CShort(querycols.Count)
        has_ascii = False
        sysquery = Get_System_Query(db, queryno)
        For Each qcol In sysquery.cols
            If qcol.func = "ascii" Then
                has_ascii = True
            End If
        Next
        Dim startcol As Short
        Dim titlecol As ExSysQueryCol
        Dim title As String
        Dim viscol As ExSysQueryCol
        If appendmode Then
            ' When appended data is wider than the grid, extra string columns are added. Each
            ' takes its title from the system query definition, or "ColN" past its end. Example: 5
            ' grid columns, 7 querycols and 6 definitions add column 6 with its defined title and
            ' column 7 as "Col7".
            If ncols > xg.Columns.Count Then
                startcol = CShort(xg.Columns.Count)
                For i = startcol + 1 To ncols
                    If Not i > sysquery.cols.Count Then
                        titlecol = CType(sysquery.cols(i), ExSysQueryCol)
                        title = titlecol.title
                    Else
                        title = "Col" & CStr(i)
                    End If
                    ModGrid.grid_setcols_xg(xg, title, "", False, "s", "", "", True, "", True, "")
                Next
                ModGrid.grid_coltype_info(xg, coltypes)
            End If
            For i = 1 To ncols
                If i > sysquery.cols.Count Then Exit For
                viscol = CType(sysquery.cols(i), ExSysQueryCol)
                If viscol.visible And i <= xg.Columns.Count Then
                    xg.Columns(i - 1).Visible = True
                End If
            Next
        End If
        ' ncols is capped at the grid's column count so that cell indexes i-1 stay in range.
        If ncols > xg.Columns.Count Then
            ncols = CShort(xg.Columns.Count)
        End If
        Dim rowcoll As Collection
        Dim newrow As Xceed.Grid.DataRow
        Dim stab As schematab
        For Each rowcoll In incoll
            If nrows = 0 Then
                ' vals is sized once, from the first row's item count, and reused for every later
                ' row.
                ReDim vals(rowcoll.Count)
            End If
            ' The check runs before a row is added and counts rows already added, so loading stops
            ' after DLIM+1 rows.
            If nrows > DLIM Then
                Exit For
            End If
            rowtype = ""
            rowcols = ncols
            ' A row with fewer items than the grid has columns fills only its leading cells.
            If rowcols > rowcoll.Count Then
                rowcols = CShort(rowcoll.Count)
            End If
            tmr.BeforeEvent(1)
            newrow = xg.DataRows.AddNew()
            For i = 1 To rowcols
                ' Double quotes are stripped from every value. Only columns covered by the system
                ' query definition can have a function applied through do_func.
                vals(i) = ModString.removechar(CStr(rowcoll(i)), """", False)
                If i > sysquery.cols.Count Then Continue For
                qcol = CType(sysquery.cols(i), ExSysQueryCol)
                If qcol.func <> "" And Not vals(i) Is Nothing Then
                    vals(i) = Module2.do_func(db, vals(i), qcol.func)
                End If
            Next
            ' Cells are written in a second pass because get_objtype_fromgrid, called at the first
            ' cell, reads the whole vals array. All values must already be transformed by then.
            For i = 1 To rowcols
                ModGrid.grid_set_cell_value(newrow.Cells(i - 1), vals(i), coltypes(i))
                If i = 1 Then
                    rowtype = get_objtype_fromgrid(grp, objtype, gridno, vals)
                    newrow.Tag = rowtype
                    If rowtype <> "" Then
                        ' The icon name is looked up only when the row type differs from the
                        ' previous row's type. Consecutive rows of the same type reuse imagename
                        ' and icon.
                        If rowtype <> last_type Or last_type = "" Then
                            imagename = ModGrid.grid_get_cell_icon_xg(grp, rowtype).ToLower()
                            last_type = rowtype
                            icon = Nothing
                        End If
                        ModGrid.grid_set_image(newrow.Cells(0), imagename, icon)
                    End If
                    ' Each loaded row adds a schematab to tabcoll, holding the first value as the
                    ' table name and the row's icon name.
                    If Not tabcoll Is Nothing And Not appendmode Then
                        stab = New schematab
                        stab.tabname = vals(1)
                        stab.imagename = imagename
                        tabcoll.Add(stab)
                    End If
                End If
            Next
            newrow.EndEdit()
            newrow = Nothing
            nrows = nrows + 1
            tmr.AfterEvent(1)
            If nrows Mod 100 = 0 Then
                System.Windows.Forms.Application.DoEvents()
            End If
            ' Column widths are computed once from the first 100 rows. widths_set then makes the
            ' final step call GridSetColWidthH instead of doing a full GridSetColWidth pass again.
            ' Lists shorter than 100 rows get the full pass at the end.
            If nrows = 100 Then
                widths_set = True
                ModGrid.GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
            End If
        Next
        GoTo coll_done
coll_error:
        err_msg_simple(subname, Err.Description, "")
        result = Err.Description
coll_done:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If Not ca Is Nothing Then
            ca.Enabled = False
        End If
        System.Windows.Forms.Application.DoEvents()
        ' The filter is applied after all rows are loaded. Its filtered count is stored in xg.Tag.
        If Len(filter_Renamed) > 0 Then
            Module2.do_filter_xg(filter_Renamed, xg, stat, 0, filtered, "object", -1, -1, "")
        End If
        xg.Tag = filtered
        tmr.BeforeEvent(2)
        If Not widths_set Then
            ModGrid.GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
        Else
            ModGrid.GridSetColWidthH(xg, opt.maxwidthSys(db))
        End If
        xg.CurrentRow = Nothing
        xg.Visible = True
        tmr.AfterEvent(2)
        If dbug Then
            mod_trace(subname & " " & tmr.GetElapsed() & " addrows=" & CStr(tmr.EventTime(1)) & " resize=" & CStr(tmr.EventTime(2)), "", "", "", "", "", "", "", "")
        End If
    End Function

    ''' <summary>
    ''' Builds one grid row per result column: the column name goes in the first cell and the first
    ''' result row's value goes in the last cell. Example: with query_results_cols 3, grid row 0
    ''' gets querycols(1).colname and query_results(1,1). On a one-column grid the value overwrites
    ''' the name, since both use cell 0.
    ''' </summary>
    Public Sub disp_colinfo_detail_xg(ByRef xg As Xceed.Grid.GridControl, ByRef sgrid As Boolean, ByRef stype As String, ByRef querycols As Collection)
        ' On any error the remaining rows are skipped, but resizing and the cursor reset still
        ' run. The error is then shown from Err.Description.
        On Error GoTo detail_error
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim failed As Boolean
        Dim colinfo As aqtdbinterface.aqtcolinfo
        If dbug Then
            mod_trace("disp_colinfo_detail", CStr(sgrid), stype, "", "", "", "", "", "")
        End If
        failed = False
        ' With no result rows, the column count is zeroed so the loop adds nothing and the grid is
        ' left empty.
        If query_results_rows = 0 Then
            query_results_cols = 0
        End If
        ModGrid.grid_resize_rows_xg(xg, Nothing)
        xg.DataRows.Clear()
        Dim row As Short
        Dim newrow As Xceed.Grid.DataRow
        For row = 0 To query_results_cols - 1
            newrow = xg.DataRows.AddNew()
            If xg.Columns.Count > 0 Then
                colinfo = CType(querycols(row + 1), aqtdbinterface.aqtcolinfo)
                xg.DataRows(row).Cells(0).Value = colinfo.colname
            End If
            xg.DataRows(row).Cells(xg.Columns.Count - 1).Value = query_results(1, row + 1).ToString()
            newrow.EndEdit()
            newrow = Nothing
        Next
detail_resume:
        resize_grid_xg(xg, 1.4)
        ' For stype "T", rows wrap text and may grow up to 1000 pixels high to show long values.
        If stype = "T" Then
            xg.WordWrap = True
            xg.DataRowTemplate.MaxHeight = 1000
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If failed Then
            err_msg_simple("disp_colinfo_detail", Err.Description, "")
        End If
        Exit Sub
detail_error:
        failed = True
        GoTo detail_resume
    End Sub

    ''' <summary>
    ''' Parses a parameter list such as "p(IN a INTEGER, b CHARACTER VARYING default 'x')" into
    ''' query_results. Each row holds name, direction, type, two "0" fields and the default value.
    ''' Any exception is swallowed, and the rows stored before it remain.
    ''' </summary>
    Public Sub disp_colinfo_split_procparms(ByVal inparms As String)
        Dim parmlist As String
        Dim parms As Collection
        Try
            query_results_rows = 0
            query_results_cols = 6
            ' When the array has fewer than 10 columns it is reallocated to 500 by 10. ReDim
            ' without Preserve discards the previous contents.
            If query_results_col_limit < 10 Or query_results_col_limit = 0 Then
                query_results_col_limit = 10
                query_results_row_limit = 500
                ReDim query_results(query_results_row_limit, query_results_col_limit)
            End If
            parmlist = inparms
            ' If the text contains a bracket, only the text inside the first brackets is split.
            ' Otherwise the whole string is treated as the list.
            If InStr(inparms, "(") > 0 Then
                parmlist = ModString.text_between_brak(inparms, 1)
            End If
            parms = splitup_line_coll(parmlist, ",", True, True, False, "", False, False, False, False, False, False, False, False)
            For Each parm As String In parms
                Dim direction As String = AQT_IN
                Dim parmname As String = ""
                Dim datatype As String = ""
                Dim defval As String = ""
                ' "default" is matched without regard to case. dpos+8 skips the word plus one
                ' following character, the default keeps only the text before any ":", and the
                ' parameter text is cut before the word.
                Dim dpos As Integer = InStr(parm, "default", CompareMethod.Text)
                If dpos > 0 Then
                    defval = Mid(parm, dpos + 8).Trim()
                    defval = ModString.text_before(defval, ":")
                    parm = Left(parm, dpos - 1)
                End If
                Dim words As Collection = splitup_line_coll(parm, " ", True, True, False, "", False, False, False, False, False, False, False, False)
                ' Padding to 7 words guarantees that words(namepos+2) exists even for one-word
                ' parameters.
                ModString.collection_pad_to_size(words, 7)
                Dim namepos As Integer = 1
                ' A leading word recognized by unformat_parm_type is taken as the direction in
                ' upper case, which shifts the name to the second word. Otherwise the direction
                ' stays AQT_IN.
                If unformat_parm_type(CStr(words(1))) > 0 Then
                    direction = words(1).ToString().ToUpper()
                    namepos = 2
                End If
                parmname = CStr(words(namepos))
                datatype = CStr(words(namepos + 1))
                If words(namepos + 2) <> "" Then datatype &= " " & words(namepos + 2)
                ' A list without names shows up as a missing or split type. Example: "CHARACTER
                ' VARYING" first gives name "CHARACTER" and type "VARYING". This is rejoined to
                ' the type "CHARACTER VARYING" with an empty name. "DOUBLE PRECISION" is handled
                ' the same way.
                If datatype = "" Or datatype.ToLower() = "varying" Or datatype.ToLower() = "precision" Then
                    datatype = parmname & " " & datatype
                    parmname = ""
                End If
                datatype = ModString.text_before(datatype, ":")
                query_results_rows = query_results_rows + 1
                query_results(query_results_rows, 1) = parmname
                query_results(query_results_rows, 2) = direction
                query_results(query_results_rows, 3) = datatype
                query_results(query_results_rows, 4) = "0"
                query_results(query_results_rows, 5) = "0"
                query_results(query_results_rows, 6) = defval
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies query_results rows 1 to query_results_rows into the grid, one cell per result column.
    ''' Result columns beyond the grid's column count are skipped. The grid is set up from the
    ''' system query only when it has no rows yet.
    ''' </summary>
    Public Sub disp_colinfo_procparms(ByVal db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByVal queryno As Integer, ByVal querycols As Collection)
        On Error GoTo procparms_error
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim failed As Boolean = False
        Dim newrow As Xceed.Grid.DataRow
        If xg.DataRows.Count = 0 Then
            setup_system_grid_xg(xg, queryno, db, querycols, False)
        End If
        If query_results_rows = 0 Then
            query_results_cols = 0
        End If
        ModGrid.grid_resize_rows_xg(xg, Nothing)
        xg.DataRows.Clear()
        Dim row As Short
        Dim col As Short
        ' Row and column loops start at 1 because query_results is used from index 1, while grid
        ' cells start at 0.
        For row = 1 To query_results_rows
            newrow = xg.DataRows.AddNew()
            With newrow
                For col = 1 To query_results_cols
                    If Not xg.Columns.Count < col Then
                        newrow.Cells(col - 1).Value = query_results(row, col)
                    End If
                Next
                .EndEdit()
            End With
        Next
procparms_resume:
        resize_grid_xg(xg, 1.4)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If failed Then
            err_msg_simple("disp_colinfo_detail", Err.Description, "")
        End If
        Exit Sub
procparms_error:
        failed = True
        GoTo procparms_resume
    End Sub

    ''' <summary>
    ''' Runs sql and joins the fetched values into a single text. The result goes to ec when an
    ''' editor is given, to the first grid cell otherwise, or to query_results(1,1) when gridno is
    ''' 9. The return value is always 1. Failures set errmsg and result.
    ''' </summary>
    Public Function disp_colinfo_oneval_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef sql As String, ByRef gridno As Short, ByRef sgrid As Boolean, ByRef result As String, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByRef ec As Syncfusion.Windows.Forms.Edit.EditControl) As Short
        Dim ncols As Short
        Dim success As Boolean
        Dim second_col_only As Boolean
        Dim nlines As Integer
        Dim col As Short
        Dim lastcol As Short
        Dim text As String
        Dim use_editor As Boolean
        Dim vals() As String
        Dim qry As aqtdbinterface.aqtquery
        Dim subname As String = "disp_colinfo_oneval"
        On Error GoTo oneval_error
        success = False
        qry = Nothing
        nlines = 0
        col = 0
        second_col_only = False
        text = ""
        Dim maxlines As Long = 100000
        Dim is_ytype As Boolean
        If dbug Then
            mod_trace("disp_colinfo_oneval", "", "", "", "", "", "", "", "")
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        use_editor = Not ec Is Nothing
        disp_colinfo_oneval_xg = 1
        lastcol = 0
        ' do_sql_new executes the statement and returns success, result, ncols and the open query
        ' object qry. That query is fetched below and closed at oneval_done.
        do_sql_new(db, sql, subname, maxlines, MAXCOLSLIMIT, Nothing, "P", success, result, ncols, False, stat, ca, qry, True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
        If Not success Or ncols = 0 Then
            errmsg = "Query failed with: " & result
            GoTo oneval_done
        End If
        ReDim vals(ncols)
        ' The array is created here when missing, because the gridno 9 path writes to
        ' query_results(1,1).
        If query_results_col_limit = 0 Then
            query_results_col_limit = 1
            query_results_row_limit = 500
            ReDim query_results(query_results_row_limit, 1)
        End If
        ' For database types "Y" and "YY" with two columns, only the second column's value is
        ' collected. In every other case lastcol is 0, so only the first column is used.
        If (db.aqt_type = "Y" Or db.aqt_type = "YY") And ncols = 2 Then
            second_col_only = True
        Else
            query_results_cols = 1
        End If
        is_ytype = False
        If db.aqt_type = "Y" Then
            is_ytype = True
        End If
        ' Fetching stops when FetchOne returns nonzero or DLIM lines are read. Values are appended
        ' without any separator.
        Do While qry.FetchOne(vals, 10000, "", False, False, False, use_editor, is_ytype, False, "", "", "", opt.ebcdic.value, False) = 0 And nlines < DLIM
            nlines = nlines + 1
            If second_col_only Then
                text &= vals(2)
            Else
                For col = 0 To lastcol
                    text &= vals(col + 1)
                Next
            End If
            If Not use_editor Then
                If Len(text) > 30000 Then
                    errmsg = "Display truncated at 30000 bytes"
                    GoTo oneval_show
                End If
                If Not nlines < maxlines Then
                    errmsg = "Display truncated at " & CStr(maxlines) & " lines"
                    GoTo oneval_show
                End If
            End If
            If nlines Mod 10 = 0 Then
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop
        If Len(result) > 0 Then
            errmsg = "Query failed with: " & result
        End If
oneval_show:
        ' For gridno 9 the text is only stored, not shown, and the grid is not resized.
        If gridno = 9 Then
            query_results(1, 1) = text
            GoTo oneval_done
        End If
        ' Line ends are normalized: LF becomes CRLF, then doubled CR is collapsed. Example: "a" CR
        ' LF "b" becomes "a" CR CR LF "b", then returns to "a" CR LF "b", while a bare LF becomes
        ' CR LF.
        If gridno = 3 Or gridno = 4 Then
            text = Replace(text, vbLf, vbCrLf)
            text = Replace(text, vbCr & vbCr, vbCr)
        End If
oneval_display:
        If use_editor Then
            ec.Text = text
            ec.MoveToBeginning()
        Else
            xg.WordWrap = True
            xg.TabStop = True
            ' The grid must already hold at least one data row, since the text is written into row
            ' 0, cell 0, and that column is made editable.
            xg.DataRows(0).Cells(0).Value = Trim(text)
            xg.Columns(0).ReadOnly = False
        End If
oneval_done:
        If Not gridno = 9 And Not use_editor Then
            resize_grid_xg(xg, 1.4)
            ModGrid.grid_resize_rows_xg(xg, db)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The open query is closed whenever one was created, including after errors.
        If Not qry Is Nothing Then
            qry.CloseQuery("disp_colinfo_oneval", True)
            qry = Nothing
            If dbug Then
                mod_trace_spacer()
            End If
        End If
        ' "Text displayed" is set only when no truncation or failure message was recorded.
        If errmsg = "" Then
            errmsg = "Text displayed"
        End If
        Exit Function
' After reporting the error, the text is cleared and control goes to display, so the editor or
' grid cell is emptied before the normal cleanup runs.
oneval_error:
        err_msg_simple(subname, Err.Description, "")
        text = ""
        GoTo oneval_display
    End Function

End Module
