' Shows a view's definition in a grid, and fills list and combo controls with a column's values.
' get_viewdef_xg joins the view text from the shared query_results array, reformats it and parses
' it with splitsql_queryinfo. In "Q" mode it shows the whole text in one row and opens a query
' window. Otherwise it calls sql_splitup_into_parts for the FROM text, the trailing
' GROUP/HAVING/ORDER text and one expression per select column in sql_cols. It then pairs those
' expressions by position with the view's column names from the tabinfo entry that get_colinfo
' returns. The get_vals overloads wrap get_vals_coll and show blank values as "(blank)".
Partial Module Module1
    Public Sub get_viewdef_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef gridno As Short, ByRef stype As String, ByRef creator As String, ByRef Tname As String, ByRef creator_id As String, ByRef tname_id As String, ByRef sgrid As Boolean, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef ec As Syncfusion.Windows.Forms.Edit.EditControl, Optional ByVal abortbutton As ToolStripButton = Nothing)
        On Error GoTo L3
        Dim k As Short
        Dim j As Boolean
        Dim qtext As String = ""
        Dim viewname_pos As Integer
        Dim fname As String = ""
        Dim qinf As query_info = Nothing
        Call init_query_info_type(qinf)
        Dim qpart1 As String = ""
        Dim qpart2 As String = ""
        Dim sql_part1 As String = ""
        Dim sql_part2 As String = ""
        Dim sql_part3 As String = ""
        Dim ncols1 As Short
        Dim sql_cols As Collection = New Collection
        Dim txt As String = ""
        Dim i, N As Short
        Dim mb_with As String
        Dim guiform As dbagui
        Dim withpos, selpos, fIt As Integer
        Dim defn_text As String
        Cursor.Current = Cursors.WaitCursor
        ' From here on, errors jump to L2, which sets j and runs the shared exit at 2000, so the
        ' cursor is reset and the error is reported once.
        On Error GoTo L2
        If dbug Then Call mod_trace("get_viewdef", creator, Tname, stype, CStr(query_results_rows), "", "", "", "")
        j = False
        xg.Columns.Clear()
        xg.DataRows.Clear()
        Call grid_setcols_xg(xg, "View Columns,Column Definition", "", False, "", "", "", True, "", False, "")
        fname = get_tabname(db, creator, Tname, False, "", False, False, "")
        qtext = ""
        ' Precondition: an earlier query must have left the view text in query_results, one
        ' fragment per row in column 1; an empty result stops with a message.
        If query_results_rows = 0 Or query_results_cols = 0 Then
            MsgBox("View definition could not be found")
            Exit Sub
        End If
        ' Each fragment is right-trimmed before joining, so padding at the end of a stored chunk
        ' does not add spaces at the joins.
        For k = 1 To query_results_rows
            qtext = qtext & RTrim(query_results(k, 1))
        Next k
        ' A trailing semicolon is dropped so it does not reach the parser or the query window.
        If Right(qtext, 1) = ";" Then
            qtext = Left(qtext, Len(qtext) - 1)
        End If
        qtext = get_viewtext_format(db, qtext, fname, True, True, True)
        ' A " with " found by a case-insensitive search from the end, within the last
        ' SQL_DATA_SOURCE_READ_ONLY characters, is cut off into txt and shown later as its own
        ' row, so the parser sees only the query.
        viewname_pos = InStrRev(qtext, " with ", -1, vbTextCompare)
        If viewname_pos > 0 And viewname_pos >= Len(qtext) - SQL_DATA_SOURCE_READ_ONLY Then
            txt = Trim(Mid(qtext, viewname_pos + 1))
            qtext = Trim(Left(qtext, viewname_pos))
        End If
        Call splitsql_queryinfo(db, qtext, qinf, False, False)
        ' A text with no SELECT position is not treated as a query: a single "(not a view)" row is
        ' shown and the grid and editor steps at 2100 still run.
        If Len(Trim(qtext)) = 0 Or query_results_rows = 0 Or qinf.pos_sel = 0 Then
            xg.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
            Call grid_add_row(xg, "(not a view)")
            GoTo 2100
        End If
        'get any WITH lines
        If qinf.is_with Then
            Dim w_str As String
            w_str = Mid(qtext, qinf.pos_with)
            mb_with = Interpret_WITH_statement(w_str, qinf.tabexpressions)
            mb_with = Replace(mb_with, vbTab, " ")
            mb_with = Trim(Replace(mb_with, vbLf, " "))
            qinf.stmt_type = "W"
        End If
        Dim prt_tmp As String
        ' selpos becomes the start of the query body, at WITH if that comes before SELECT; only
        ' the header before it is searched for an opening parenthesis and for " AS ".
        withpos = qinf.pos_with
        selpos = qinf.pos_sel
        If withpos > 0 And withpos < selpos Then selpos = withpos
        prt_tmp = Left(qtext, selpos)
        withpos = findstring(prt_tmp, 1, outlen, "(", False, "", False, "", False, False, False, False, True)
        fIt = findstring(UCase(Left(qtext, selpos)), 1, outlen, " AS ", True, "", False, "", False, False, False, False, True)
        ' With no "(" in the header, or one after " AS ", the view has no declared column list, so
        ' the names come from the catalog via get_colinfo. In "Q" mode they are inserted at the "
        ' AS " position as a list such as "(A, B) " for two columns; otherwise each name becomes a
        ' grid row.
        If withpos = 0 Or withpos > fIt Then
            withpos = fIt
            viewname_pos = get_colinfo(db, "", creator, Tname, "", creator_id, tname_id, stat, ca, False, False, False, "", Nothing, False, "T", True, "", False)
            If stype = "Q" Then
                Dim collist As String
                Dim col As column_type
                collist = "("
                i = 0
                For Each col In tabinfo(viewname_pos).cols
                    i = i + 1
                    collist = collist & col.Name & IIf(i = tabinfo(viewname_pos).cols.Count, ") ", ", ")
                Next col
                If withpos > 0 Then qtext = Left(qtext, withpos) & collist & Mid(qtext, withpos + 1)
            Else
                Dim col As column_type
                For Each col In tabinfo(viewname_pos).cols
                    grid_add_row(xg, col.Name)
                Next col
            End If
        End If
        ' "Q" mode shows the whole definition in one wrapped row with the second column hidden,
        ' then opens a query window loaded with the same text for this database and owner.
        If stype = "Q" Then
            xg.WordWrap = True
            xg.DataRowTemplate.MinHeight = (opt.db_rowheight(db) / 10)
            xg.DataRowTemplate.MaxHeight = 10000
            xg.Columns.Item(0).Title = "View Definition (click to see in full or to copy)"
            xg.Columns.Item(1).Visible = False
            xg.DataRows.Clear()
            Call grid_add_row(xg, Trim(qtext))
            xg.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
            guiform = dbamdi.getguiform(False, True)
            guiform.queryname = ""
            guiform.querytime = ""
            guiform.query_read_only = False
            guiform.db = db
            guiform.dbname = db.name
            guiform.dbasql_form = Nothing
            guiform.viewowner = creator
            guiform.setgui(db, qtext, 0, Nothing, False)
            guiform.Show()
            guiform.Activate()
            GoTo 2100
        End If
        ' The returned index selects the tabinfo entry whose cols give the view column names for
        ' the left column.
        viewname_pos = get_colinfo(db, "", creator, Tname, "", creator_id, tname_id, stat, ca, False, False, False, "", Nothing, False, "T", True, "", False)
        Call sql_splitup_into_parts(db, qinf, stat, ca, sql_part1, sql_part2, sql_part3, sql_cols, abortbutton)
        xg.WordWrap = True
        ' qpart1 is the header before the column list, or the text up to just past SELECT when
        ' there is no list.
        If qinf.pos_collist > 1 Then
            qpart1 = Left(qtext, qinf.pos_collist - 1)
        Else
            qpart1 = Left(qtext, qinf.pos_sel + 7)
        End If
        'remove correlation name
        withpos = InStrRev(qpart1, " AS ", -1, vbTextCompare)
        If withpos > 0 Then
            qpart2 = Mid(qpart1, withpos + 1)
            qpart1 = Left(qpart1, withpos)
        End If
        withpos = InStr(qpart1, "(")
        If withpos > 0 Then
            qpart1 = Left(qpart1, withpos)
        End If
        ' Row 0 holds the header and rows 1 to n hold the columns, so rows are added until the
        ' grid has n+1. Example: 3 columns and an empty grid add 4 rows; if the 3 names were
        ' already added as rows, one more is added.
        ncols1 = xg.DataRows.Count
        For N = ncols1 To tabinfo(viewname_pos).cols.Count
            xg.DataRows.AddNew.EndEdit()
        Next N
        'first column is view columns, second is definition
        xg.DataRows.Item(0).Cells(0).Value = qpart1
        xg.DataRows.Item(0).Cells(1).Value = qpart2
        i = 0
        ' Column i is paired with the i-th expression in sql_cols. With 3 view columns and 2
        ' expressions, row 3 gets an empty definition.
        For Each col As column_type In tabinfo(viewname_pos).cols
            i = i + 1
            xg.DataRows(i).Cells(0).Value = col.Name
            If i <= sql_cols.Count Then
                xg.DataRows(i).Cells(1).Value = sql_cols(i)
            Else
                xg.DataRows(i).Cells(1).Value = ""
            End If
        Next col
        i = tabinfo(viewname_pos).cols.Count
        ' After the column rows come, in order: the FROM text, each WHERE condition, the trailing
        ' with-clause and the GROUP/HAVING/ORDER text.
        If Len(sql_part2) > 0 Then
            Call grid_add_row(xg, "", sql_part2)
        End If
        If Len(qinf.Where) > 0 Then
            Dim bwhere As Integer
            Dim bAND As Integer
            Dim bOR As Integer
            Dim bwith As Integer
            Dim bnext As Integer
            Dim where_text As String
            where_text = qinf.Where
            bwhere = 0
            ' Each pass finds the earliest AND, OR or WITH from bwhere and emits the text before
            ' it as a row. The rest is kept starting at that keyword, and bwhere moves to its
            ' first space so the next search skips the keyword. Example: "A=1 AND B=2" finds AND
            ' at 5, emits "A=1", then finds nothing after "AND" and exits, leaving "AND B=2" for
            ' the final row.
            Do Until bwhere < 0
                bwhere = bwhere + 1
                bAND = findstring(UCase(where_text), bwhere, outlen, "AND ", True, "", False, "", False, False, False, False, True)
                bOR = findstring(UCase(where_text), bwhere, outlen, "OR ", True, "", False, "", False, False, False, False, True)
                bwith = findstring(UCase(where_text), bwhere, outlen, "WITH ", True, "", False, "", False, False, False, False, True)
                bnext = Len(where_text)
                If bAND > 0 And bAND < bnext Then bnext = bAND
                If bOR > 0 And bOR < bnext Then bnext = bOR
                If bwith > 0 And bwith < bnext Then bnext = bwith
                If (bnext = Len(where_text)) Then Exit Do
                bwhere = bnext
                Call grid_add_row(xg, "", Trim(Mid(where_text, 1, bwhere - 1)))
                where_text = Mid(where_text, bwhere)
                bwhere = InStr(where_text, " ")
            Loop
            If Len(Trim(where_text)) > 0 Then
                Call grid_add_row(xg, "", Trim(where_text))
            End If
        End If
        If Len(txt) > 0 Then
            Call grid_add_row(xg, "", txt)
        End If
        If Len(sql_part3) > 0 Then
            Call grid_add_row(xg, "", sql_part3)
        End If
2000:
        ' Shared exit: resizes columns and rows, restores the cursor and reports any error trapped
        ' at L2.
        Call resize_grid_xg(xg, 1.4)
        Call grid_resize_rows_xg(xg, db)
        Cursor.Current = Cursors.Default
        If j Then
            Call err_msg_simple("get_viewdef", Err.Description, "")
            errmsg = "Error at get_viewdef " & Err.Description
        End If
        Exit Sub
2100:
        ' For grids 3 and 4 the first cell's text is copied into the editor with LF turned into
        ' CRLF and doubled CRs collapsed.
        If gridno = 3 Or gridno = 4 And xg.DataRows.Count > 0 Then
            defn_text = CStr(xg.DataRows(0).Cells(0).Value)
            defn_text = Replace(defn_text, vbLf, vbCrLf)
            defn_text = Replace(defn_text, vbCr & vbCr, vbCr)
            If ec IsNot Nothing Then
                ec.Text = defn_text
                ec.MoveToBeginning()
            End If
        End If
        GoTo 2000
L2:
        j = True
        GoTo 2000
L3:
        ' Reached only by errors raised before the handler is switched to L2.
        Call err_msg_simple("get_viewdef_xg", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Splits qinfo.sql into the text before the first select item, the FROM text up to WHERE or
    ''' the trailing clauses, and the GROUP/HAVING/ORDER tail. It fills sql_cols with one expression
    ''' per selected column; an empty SQL leaves all three parts empty.
    ''' </summary>
    Public Sub sql_splitup_into_parts(ByRef db As AQTDatabase, ByRef qinfo As query_info, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sql_part1 As String, ByRef sql_part2 As String, ByRef sql_part3 As String, ByRef sql_cols As Collection, Optional ByVal abortbutton As ToolStripButton = Nothing)
        On Error GoTo 3000
        Dim seltext As String = ""
        Dim groupend As Integer
        Dim selend As Integer = 0
        Dim fromend As Integer = 0
        groupend = 0
        Dim havingend As Integer = 0
        Dim tabs_list As Collection = New Collection
        sql_part1 = ""
        sql_part2 = ""
        sql_part3 = ""
        If qinfo.sql = "" Then Exit Sub
        ' Positions are found in an upper-cased copy, but slices are taken from qinfo.sql so the
        ' original case is kept.
        seltext = UCase(qinfo.sql)
        Dim ncols As Short
        'find the starting point of the next section
        If qinfo.is_with Then
            selend = findnb(seltext, qinfo.pos_with + 5, 1, False) - 1
        Else
            selend = findnb(seltext, qinfo.pos_sel + 7, 1, False) - 1
        End If
        If selend > 0 Then
            sql_part1 = Left(qinfo.sql, selend)
        End If
        If qinfo.is_with Then
            fromend = findnb(seltext, qinfo.pos_from, -1, False) + 1
        Else
            fromend = findnb(seltext, qinfo.pos_from, -1, False) + 1
        End If
        ' The first present of GROUP, HAVING or ORDER marks where the trailing part begins.
        groupend = qinfo.pos_group
        If groupend = 0 Then groupend = qinfo.pos_having
        If groupend = 0 Then groupend = qinfo.pos_order
        If groupend > 0 Then
            havingend = findnb(seltext, groupend - 1, -1, False) + 1
        End If
        ' The FROM part ends before WHERE if there is one, otherwise before the trailing part,
        ' otherwise at the end of the text.
        If qinfo.pos_where > 0 Then
            sql_part2 = Trim(Mid(qinfo.sql, fromend, qinfo.pos_where - fromend))
        Else
            If groupend > 0 Then
                sql_part2 = Trim(Mid(qinfo.sql, fromend, havingend - fromend + 1))
            Else
                sql_part2 = Trim(Mid(qinfo.sql, fromend))
            End If
        End If
        If groupend > 0 Then
            sql_part3 = Trim(Mid(qinfo.sql, havingend))
        End If
        tabs_list.Clear()
        Dim tmp As tablist_type
        ' Each parsed table is copied into a tablist_type with the same text in both name fields,
        ' for the column lookups below.
        For Each tmp1 As query_info.table_list_type In qinfo.table_list
            tmp = New tablist_type
            tmp.tabname = tmp1.table
            tmp.tabname_quoted = tmp1.table
            tmp.correl = tmp1.correl
            tabs_list.Add(tmp)
        Next tmp1
        ' A "*" select list is expanded into every column of each named table; any other list is
        ' parsed item by item by splitsql_collist.
        If qinfo.collist = "*" Then
            Call splitsql_getallcols(db, stat, ca, tabs_list, "")
            ncols = 1
            For Each tmp_tab As tablist_type In tabs_list
                If Len(tmp_tab.tabname) > 0 Then ncols = ncols + tmp_tab.cols.Count
            Next tmp_tab
            For Each tmp_tab As tablist_type In tabs_list
                If Len(tmp_tab.tabname) > 0 Then Call sql_addalltablecols(db, tmp_tab, sql_cols)
            Next tmp_tab
        Else
            Call splitsql_collist(db, stat, ca, qinfo.collist, tabs_list, sql_cols, abortbutton)
        End If
        Exit Sub
3000:
        Call err_msg_simple("sql_splitup_into_parts", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Clears the list box, then adds each value from get_vals_coll, with empty or all-space values
    ''' shown as "(blank)". On failure the status text shows errmsg.
    ''' </summary>
    Public Sub get_vals(ByRef db As AQTDatabase, ByRef cname As String, ByRef lstval As ListBox, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef valtname As String, Optional ByRef wclause As String = "", Optional ByRef numrows As Integer = 500, Optional ByVal coltype As String = "", Optional ByVal abortbutton As ToolStripButton = Nothing, Optional ByVal alt_msg As Boolean = False, Optional ByVal actual_colname As String = "")
        Dim val_list As Collection
        Dim st As String
        On Error GoTo L0
        lstval.Items.Clear()
        val_list = get_vals_coll(db, cname, stat, comabort, valtname, wclause, numrows, coltype, 0, False, abortbutton, 0, alt_msg, actual_colname)
        For Each st In val_list
            If Len(Trim(st)) = 0 Then st = "(blank)"
            lstval.Items.Add(st)
        Next st
        Exit Sub
L0:
        Call err_msg_simple("get_vals", Err.Description, "")
        stat.Text = "Get Values failed with: " & errmsg
        Exit Sub
    End Sub
    ''' <summary>
    ''' Unlike the list box version, the combo box is not cleared, so values are appended to its
    ''' items; coltype_short is passed through and alt_msg is always False.
    ''' </summary>
    Public Sub get_vals(ByRef db As AQTDatabase, ByRef cname As String, ByRef lstval As ComboBox, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef valtname As String, Optional ByRef wclause As String = "", Optional ByRef numrows As Integer = 500, Optional ByVal coltype As String = "", Optional ByVal abortbutton As ToolStripButton = Nothing, Optional ByRef coltype_short As Short = 0)
        Dim val_list As Collection
        Dim st As String
        On Error GoTo L0
        val_list = get_vals_coll(db, cname, stat, comabort, valtname, wclause, numrows, coltype, coltype_short, False, abortbutton, 0, False, "")
        For Each st In val_list
            If Len(Trim(st)) = 0 Then st = "(blank)"
            lstval.Items.Add(st)
        Next st
        Exit Sub
L0:
        Call err_msg_simple("get_vals", Err.Description, "")
        stat.Text = "Get Values failed with: " & errmsg
        Exit Sub
    End Sub
End Module
