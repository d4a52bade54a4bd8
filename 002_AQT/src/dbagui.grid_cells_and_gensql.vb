' Handles mouse clicks and hovers on the column grid and the where grid of a query-builder form.
' Each click keeps sort and group order numbers consistent between grid cells and the QCol or
' QWhere objects held in row Tags, then regenerates the SQL. gensql is the common end point: it
' builds text from the current QB or from all QBs in a union, writes it to the ec editor, flags a
' session change and passes it to a parent window if there is one. The column-selection routines
' change QB, then rebuild the column grid and call gensql in that order, and build_options copies
' Qopt into the option controls.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports System.Windows.Forms

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Column 6 holds a column's sort position, column 7 its Asc/Desc direction and column 8 its
    ''' group position. A left click assigns or raises a position and a right click clears or lowers
    ''' it. Any change regenerates the SQL, and errors are reported through err_msg_simple.
    ''' </summary>
    Public Sub xgcols_cell_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'handles xgcols event

        Dim newflag As Boolean
        On Error GoTo mousedown_err
        Dim cell As Cell
        cell = CType(sender, Cell)
        Dim newval As Short
        Dim acol As QCol
        Dim c_row As DataRow
        c_row = CType(cell.ParentRow, DataRow)
        Dim xrow As DataRow
        ' The row's Tag holds the QCol for that grid row, so each change is written to both the
        ' grid cell and the model.
        Dim map_cellcol As Short = CType(cell.ParentColumn.Index, Short)
        Dim tabcol As QCol = CType(c_row.Tag, QCol)
        Const sort As Short = 6
        Const group As Short = 8

        'select col for query or remove it
        Select Case map_cellcol
            Case sort
                'sort_col
                newval = CShort(Val(CType(cell, Cell).Value))
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    ' A blank sort cell reads as 0 through Val, so the column is unsorted. It gets
                    ' "Asc" and one more than the highest SortOrder across all QB.QCols. For
                    ' example, if other columns have orders 1 and 2, this one becomes 3.
                    If newval = 0 Then
                        CType(c_row, CellRow).Cells(7).Value = "Asc"
                        tabcol.SortAsc = True
                        'sort col - find max num, set to max+1
                        Dim colnum As QCol
                        For Each colnum In QB.QCols
                            If colnum.SortOrder > newval Then newval = colnum.SortOrder
                        Next colnum
                        newval = CType(newval + 1, Short)
                        cell.Value = CInt(newval)
                        tabcol.SortOrder = newval
                    Else
                        'find max num below
                        For Each xrow In xgcols.DataRows
                            ' For an already sorted column, this swaps with the row that holds the
                            ' next number. Clicking 2 when another row has 3 makes that row 2 and
                            ' this one 3. If no row has newval+1, this column is already last and
                            ' nothing moves.
                            If Val(CType(xrow, CellRow).Cells(sort).Value) = newval + 1 Then
                                CType(xrow, CellRow).Cells(sort).Value = CInt(newval)
                                acol = xrow.Tag
                                acol.SortOrder = newval
                                cell.Value = newval + 1
                                tabcol.SortOrder = CType(newval + 1, Short)
                                Exit For
                            End If
                        Next xrow
                    End If
                    newflag = True
                    set_xgcols_msg(cell)
                Else
                    'right click
                    If newval = 1 Then 'sort off
                        ' A right click on position 1 removes the sort and clears both the order
                        ' cell and the direction cell.
                        CType(c_row, CellRow).Cells(sort).Value = Nothing
                        CType(c_row, CellRow).Cells(sort + 1).Value = Nothing
                        tabcol.SortOrder = 0
                        'adjust all sort values > this one down
                        Dim xrown As Short
                        ' Every remaining positive order is shifted down by one, so orders 2 and 3
                        ' become 1 and 2. This row's own cell is now Nothing and reads as 0, so it
                        ' is skipped.
                        For Each xrow In xgcols.DataRows
                            xrown = CShort(Val(CType(xrow, CellRow).Cells(sort).Value))
                            If xrown > 0 Then
                                CType(xrow, CellRow).Cells(sort).Value = xrown - 1
                                acol = xrow.Tag
                                acol.SortOrder = CShort(xrown - 1)
                            End If
                        Next xrow

                    ElseIf newval > 1 Then 'reduce sort num
                        ' A right click on a position above 1 swaps with the row holding newval-1.
                        ' For example, clicking 3 makes this column 2 and the former 2 becomes 3.
                        For Each xrow In xgcols.DataRows
                            If Val(CType(xrow, CellRow).Cells(sort).Value) = newval - 1 Then
                                CType(xrow, CellRow).Cells(sort).Value = CInt(newval)
                                acol = xrow.Tag
                                acol.SortOrder = newval
                                cell.Value = newval - 1
                                tabcol.SortOrder = CType(newval - 1, Short)
                                Exit For
                            End If
                        Next xrow
                    End If
                    newflag = True
                    set_xgcols_msg(cell)
                End If
            ' Only "Asc" or "Desc" toggle. A blank direction cell on an unsorted column leaves
            ' newflag False, so no SQL is regenerated.
            Case sort + 1
                'asort
                If CType(cell, Cell).Value = "Asc" Then
                    CType(cell, Cell).Value = "Desc"
                    tabcol.SortAsc = False
                    newflag = True
                ElseIf CType(cell, Cell).Value = "Desc" Then
                    CType(cell, Cell).Value = "Asc"
                    tabcol.SortAsc = True
                    newflag = True
                End If
            ' Group positions follow the same left-click and right-click rules as sort positions,
            ' applied to GroupOrder. There is no direction cell.
            Case group
                'group_col
                newval = CType(CType(cell, Cell).Value, Short)
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If newval = 0 Then
                        'find most group nums
                        Dim colnum As QCol
                        For Each colnum In QB.QCols
                            If colnum.GroupOrder > newval Then newval = colnum.GroupOrder
                        Next colnum
                        newval = CType(newval + 1, Short)
                        cell.Value = CInt(newval)
                        tabcol.GroupOrder = newval
                    Else
                        'find max num below
                        For Each xrow In xgcols.DataRows
                            If Val(CType(xrow, CellRow).Cells(group).Value) = newval + 1 Then
                                CType(xrow, CellRow).Cells(group).Value = CInt(newval)
                                acol = xrow.Tag
                                acol.GroupOrder = newval
                                cell.Value = newval + 1
                                tabcol.GroupOrder = CType(newval + 1, Short)
                                Exit For
                            End If
                        Next xrow
                    End If
                    set_xgcols_msg(cell)
                    newflag = True
                Else 'right click
                    If newval = 1 Then 'group off
                        ' Turning grouping off clears only this row's group cell. The loop below
                        ' then renumbers the other grouped rows.
                        cell.Value = Nothing
                        tabcol.GroupOrder = 0
                        'adjust all group values > this one down
                        Dim xrown As Short
                        For Each xrow In xgcols.DataRows
                            xrown = CShort(Val(CType(xrow, CellRow).Cells(group).Value))
                            If xrown > 0 Then
                                CType(xrow, CellRow).Cells(group).Value = xrown - 1
                                acol = xrow.Tag
                                acol.GroupOrder = CShort(xrown - 1)
                            End If
                        Next xrow
                    ElseIf newval > 1 Then
                        For Each xrow In xgcols.DataRows
                            If Val(CType(xrow, CellRow).Cells(group).Value) = newval - 1 Then
                                CType(xrow, CellRow).Cells(group).Value = CInt(newval)
                                acol = xrow.Tag
                                acol.GroupOrder = newval
                                cell.Value = newval - 1
                                tabcol.GroupOrder = CType(newval - 1, Short)
                                GoTo tabcol_loopdone
                            End If
                        Next xrow
                        ' This runs only when no row holds newval-1, for example when the
                        ' positions have a gap. The column's own group position is still lowered
                        ' by one. The GoTo above skips this when a swap was made.
                        cell.Value = newval - 1
                        tabcol.GroupOrder = CType(newval - 1, Short)
tabcol_loopdone:
                    End If
                    newflag = True
                End If
        End Select
        ' The SQL is rebuilt only when a click actually changed an order or direction.
        If newflag Then gensql(db)
        Exit Sub
mousedown_err:
        err_msg_simple("xgcols_MouseDown", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Shows help for the hovered cell. Errors are ignored so that hovering never interrupts the
    ''' user.
    ''' </summary>
    Public Sub xgcols_cell_mouseenter(ByVal sender As Object, ByVal e As System.EventArgs)
        'display screen help
        On Error Resume Next
        Dim cell As Cell
        cell = CType(sender, Cell)
        set_xgcols_msg(cell)
    End Sub

    ''' <summary>
    ''' The help text comes from get_cols_msg for the cell's column and row. An empty message leaves
    ''' the footer unchanged. When showhelper is set, the same text is passed to do_screen_msg with
    ''' code 3 for grid column 2 and code 1 for all other columns.
    ''' </summary>
    Private Sub set_xgcols_msg(ByVal c As Cell)
        'display screen help

        On Error GoTo colmsg_err
        Dim msg As String
        Dim wincode2 As Short
        msg = get_cols_msg(c.ParentColumn.Index, c.ParentRow)
        If msg <> "" Then

            xgcols_footer.Text = msg
            If showhelper Then
                If c.ParentColumn.Index = 2 Then wincode2 = 3 Else wincode2 = 1
                do_screen_msg(msg, Me, CShort(Len(msg)), wincode2, "")

            End If
        End If
        Exit Sub
colmsg_err:
        err_msg_simple("colmsg", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Clears the footer and sends an empty screen message with code 0.
    ''' </summary>
    Public Sub xgcols_cell_mouseleave(ByVal sender As Object, ByVal e As System.EventArgs)
        'display screen help
        On Error Resume Next
        Dim msg As String
        msg = ""
        xgcols_footer.Text = msg
        If showhelper Then do_screen_msg(msg, Me, CShort(Len(msg)), 0, "")
    End Sub

    ''' <summary>
    ''' In the where grid, column 0 toggles the AND/OR connector to the previous condition. Columns
    ''' 1 and 3 add an opening or closing bracket on a left click and remove one on a right click.
    ''' Any change rebuilds the where text, redraws and regenerates the SQL.
    ''' </summary>
    Public Sub xgwhere_cell_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error GoTo xgw_md_err
        Dim where As QWhere
        Dim map_cellcol As Integer
        Dim cell As DataCell
        Dim rowid As Integer
        cell = CType(sender, DataCell)
        If cell Is Nothing Then Exit Sub
        Dim c_row As DataRow
        c_row = CType(cell.ParentRow, DataRow)
        'need to ensure this colrow
        If TypeOf c_row.Tag IsNot QWhere Then Exit Sub
        where = CType(c_row.Tag, QWhere)
        map_cellcol = cell.ParentColumn.Index
        ' rowid is the row's position in displayed (sorted) order. Position 0 is the first
        ' condition, which has no connector to toggle.
        rowid = xgwhere.GetSortedDataRows(False).IndexOf(c_row)
        Dim newflag As Boolean = False
        Dim brakflag As Boolean = False
        where = CType(c_row.Tag, QWhere)
        Select Case map_cellcol
            Case 0
                If rowid > 0 Then
                    ' A cell showing neither AND nor OR keeps the existing prevop, and that value
                    ' is written back to the cell.
                    If cell.Value = "AND" Then
                        where.prevop = "OR"
                    ElseIf cell.Value = "OR" Then
                        where.prevop = "AND"
                    End If
                    cell.Value = where.prevop
                    newflag = True
                End If
            Case 1
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    where.leftbrak = CType(where.leftbrak + 1, Short)
                    brakflag = True
                Else
                    ' Bracket counts never go below zero. Removing from zero exits before any SQL
                    ' is regenerated.
                    If where.leftbrak = 0 Then Exit Sub
                    where.leftbrak = CType(where.leftbrak - 1, Short)
                End If
                ' The cell shows one "(" per bracket, so a leftbrak of 2 shows "((".
                cell.Value = New String("("c, CInt(Val(CStr(CInt(where.leftbrak))))) 'displays blank if 0
                newflag = True
            Case 3
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    where.rightbrak = CType(where.rightbrak + 1, Short)
                    brakflag = True
                Else
                    If where.rightbrak = 0 Then Exit Sub
                    where.rightbrak = CType(where.rightbrak - 1, Short)
                End If
                cell.Value = New String(")"c, CInt(Val(CStr(CInt(where.rightbrak))))) 'displays blank if 0
                newflag = True
        End Select
        If newflag Then
            ' The where text is rebuilt from QB using the chkwnum checkbox state before the canvas
            ' is redrawn and the full SQL is regenerated.
            txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked, 0, "", False)
            vwDraw()
            gensql(db)
        End If
        Dim msg As String
        ' brakflag is set only on a left click in a bracket column. It shows the help text stored
        ' in the Tag of where-grid column 1.
        If brakflag Then
            'bracket flag change - display help text
            msg = CStr(xgwhere.Columns(1).Tag)
            do_screen_msg(msg, Me, 60, 1, "")
        End If
        Exit Sub
xgw_md_err:
        'got error
        err_msg_simple("xgw_md", Err.Description, "")
    End Sub
    ''' <summary>
    ''' The hover message depends on both the column index and the cell's current value.
    ''' </summary>
    Public Sub xgwhere_cell_mouseenter(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo wme_err
        Dim msg As String
        Dim cell As Cell
        cell = CType(sender, Cell)
        msg = get_where_msg(cell.ParentColumn.Index, cell.Value)
        xgwhere_footer.Text = msg
        If showhelper And msg <> "" Then
            do_screen_msg(msg, Me, CShort(Len(msg)), 1, "")
        End If
        Exit Sub
wme_err:
        err_msg_simple("wme", Err.Description, "")
    End Sub
    Public Sub xgwhere_cell_mouseleave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msg As String
        msg = ""
        On Error Resume Next
        ' On leave, the footer gets the message for index 5 instead of going blank, while the
        ' floating screen message is cleared with empty text.
        xgwhere_footer.Text = get_where_msg(5, "")
        If showhelper Then do_screen_msg(msg, Me, CShort(Len(msg)), 0, "")

    End Sub
    ''' <summary>
    ''' Enables the move-up and move-down buttons from the current row's position in displayed
    ''' order. With 3 rows and the current row at index 2, up is enabled and down is disabled. Both
    ''' are disabled when there are no rows or the current row is not a data row.
    ''' </summary>
    Public Sub xgwhere_set_updown()
        On Error Resume Next
        If xgwhere.DataRows.Count = 0 Or xgwhere.CurrentRow Is Nothing Or TypeOf xgwhere.CurrentRow IsNot DataRow Then
            comwup.Enabled = False
            comwdown.Enabled = False
        Else
            Dim rownum As Short = CType(xgwhere.GetSortedDataRows(False).IndexOf(CType(xgwhere.CurrentRow, DataRow)), Short)
            comwup.Enabled = rownum > 0
            comwdown.Enabled = rownum < xgwhere.DataRows.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Adds a table column to the query's select list and marks the column as in the SQL. colselall
    ''' relies on that insql flag to skip columns already added.
    ''' </summary>
    Private Sub addto_colexpressions(ByRef db As AQTDatabase, ByVal tabcol As QTabCol)
        'add tabcol to QB
        On Error GoTo addcolx_err
        'add to select "screen"
        Dim qcol1 As QCol
        Dim tab As QTab
        'now add col to screen
        qcol1 = QB.AddCol
        qcol1.TabCol = tabcol
        tab = tabcol.Tab
        ' The expression is the table's correlation name, a dot, and then the column name, each
        ' passed through format_col_name. Without a correlation name, only the column name is
        ' used.
        If Len(tab.Correl) > 0 Then qcol1.Expression = format_col_name(db, tab.Correl, True, False) & "."
        qcol1.Expression &= format_col_name(db, qcol1.colname, False, False)
        ' For db2type "4", when AS/400 headers are enabled for this database, the alias is the
        ' column's DisplayName. If DisplayName is empty, it falls back to coldesc, cleaned to 30
        ' characters.
        If db.db2type = "4" And opt.as400_show_headers(db) Then
            qcol1.asname = tabcol.DisplayName
            If qcol1.asname = "" Then qcol1.asname = clean_text3(tabcol.coldesc, 30, False)
        End If
        tabcol.insql = True
        Exit Sub

addcolx_err:
        err_msg_simple("addcolx", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Rebuilds the SQL after any change. In full-SQL mode it generates the whole union from QBall.
    ''' Otherwise it generates only the current QB using the form's Qopt.
    ''' </summary>
    Public Sub gensql(ByRef db As AQTDatabase)
        'Generate SQL
        'this is also the final gensql routine called after any change for the
        'current table
        Dim sqltext As String
        Dim newsql As String
        Dim startln As Integer = -1
        Dim endln As Integer = -1
        On Error GoTo gensql_err
        xdb_join.xdb_join = False
        sqltext = ""
        'for union display errors about invalid using multiple QB's
        If QBall.NumQBs > 1 Then
            'test for invalid union select statement
            Select Case QBall.Check_ColNums()
                ' Check_ColNums returns 1 when the union's statements differ in column count and 2
                ' when their column types differ. These warnings survive only in full-SQL mode,
                ' because the single-statement branch assigns sqltext rather than appending to it.
                Case 1
                    sqltext = "--Your Union query is invalid as your statements have different number of columns" & vbCrLf
                Case 2
                    sqltext = "--Your Union query is invalid as your statements have different column types" & vbCrLf
            End Select
        End If
        If union_show_full_sql = True Then
            sqltext &= QBall.GenSQL(db, Qopt, QBAll_current, startln, endln)
        Else
            QB.Qopt = Qopt
            sqltext = QB.GenSQL(db, "")
            If QBall.NumQBs > 1 Then
                sqltext = "--Click on 'Full SQL' in the toolbar to see/run the SQL for the complete query" & vbCrLf & sqltext
            End If
        End If

        'reset parent if it was closed
        If parent_window IsNot Nothing Then
            ' A disposed parent is reported once and the reference is dropped, so later calls
            ' neither warn again nor try to notify it.
            If parent_window.IsDisposed Then
                MsgBox("Note: parent Query Builder window has been closed")
                parent_window = Nothing
            End If
        End If

        newsql = If(parent_window IsNot Nothing, "--Note: this is a Table Expression for another Query Builder window" & vbCrLf, "")
        ' The editor shows the table-expression note and parms_sql() ahead of the SQL. Only
        ' sqltext is compared and stored in sql_newsql, so that prefix text never sets
        ' sess_sql_changed.
        ec.Text = newsql & parms_sql() & sqltext
        If sqltext <> sql_newsql Then  'sql changed
            sess_sql_changed = True
        End If
        sql_newsql = sqltext
        If parent_window IsNot Nothing Then
            ' A child window pushes its SQL to the parent along with parent_QTab and itself, so
            ' the parent knows which table expression changed.
            parent_window.child_sql_changed(sqltext, parent_QTab, Me)
        End If
        Exit Sub

gensql_err:
        err_msg_simple("gensql", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Copies a stored table join into QB as a QJoin between tab1 and tab2. Each join-column pair
    ''' is matched by name in each table. If either table is Nothing, only emsg is called and no
    ''' join is added.
    ''' </summary>
    Public Sub sql_addjoin(ByRef TabJoin As QTabJoin, ByRef tab1 As QTab, ByVal tab2 As QTab)
        'add join conditions to qb
        On Error GoTo sql_addjoin_err
        Dim join As QJoin
        Dim qjcol As QJoinCol
        Dim q_tabjcol As QTabJoinCol
        If tab1 Is Nothing Or tab2 Is Nothing Then
            emsg("sqladdjoin1")

        Else
            join = QB.AddJoin(tab1, tab2, TabJoin.join_type, TabJoin.join_source)
            join.JoinWhere = Nothing
            For Each q_tabjcol In TabJoin.JoinCols
                qjcol = join.AddJoinCol()
                qjcol.TabCol1 = tab1.FindCol(q_tabjcol.colname)
                qjcol.TabCol2 = tab2.FindCol(q_tabjcol.rel_colname)
                qjcol.Func1 = q_tabjcol.func
                qjcol.Func2 = q_tabjcol.relfunc
                ' When a column name is not found in the table and no function is given, the name
                ' itself is stored as the function. This way the join condition still carries that
                ' text.
                If qjcol.TabCol1 Is Nothing And qjcol.Func1 = "" Then qjcol.Func1 = q_tabjcol.colname
                If qjcol.TabCol2 Is Nothing And qjcol.Func2 = "" Then qjcol.Func2 = q_tabjcol.rel_colname
                qjcol.JoinOp = q_tabjcol.joinop
            Next
        End If
        Exit Sub

sql_addjoin_err:
        err_msg_simple("sql_addjoin", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Resizes the canvas, removes the table from QB, marks the tables as changed and clears the
    ''' last screen message id. Unlike the column routines, it does not call gensql.
    ''' </summary>
    Public Sub sql_delete_table(ByRef tab As QTab)
        On Error GoTo sql_delete_table_err
        SetCanvasSize()
        QB.DeleteTab(tab)
        opt_chgtabs = True
        old_screen_msgid = ""
        Exit Sub

sql_delete_table_err:
        err_msg_simple("sql_delete_table", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Removes every selected column of the table, then rebuilds the column grid, refreshes the
    ''' selection marks and regenerates the SQL, in that order.
    ''' </summary>
    Public Sub sql_colselnone(ByRef tab As QTab)
        QB.DeleteAllColsForTable(tab)
        build_colgrid()
        set_tabcols_sel()
        gensql(db)
    End Sub

    ''' <summary>
    ''' Adds each table column not already in the SQL, so repeated calls do not create duplicates. A
    ''' Nothing table exits before anything is rebuilt.
    ''' </summary>
    Public Sub colselall(ByRef db As AQTDatabase, ByRef tab As QTab)

        On Error GoTo colselall_err
        Dim q_tabcol As QTabCol
        If tab Is Nothing Then Exit Sub
        For Each q_tabcol In tab.Cols
            If q_tabcol.insql = False Then
                addto_colexpressions(db, q_tabcol)
            End If
        Next q_tabcol
        build_colgrid()
        set_tabcols_sel()
        gensql(db)
        Exit Sub

colselall_err:
        err_msg_simple("colselall", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Copies the query options into the option page. The option-button arrays are indexed directly
    ''' by Qopt values, so those values must be valid array indexes. Boolean options become Checked
    ''' or Unchecked through IIf(…, 1, 0). The formload flag is held True while the controls are set
    ''' and then restored to its earlier value.
    ''' </summary>
    Public Sub build_options()
        On Error GoTo build_options_err
        Dim ff As Boolean
        ff = formload
        formload = True
        optcolcase(Qopt.colnames_case).Checked = True
        opttabcase(Qopt.tabnames).Checked = True
        optkeycase(Qopt.keywords_case).Checked = True
        optinnerjoin(Qopt.inner_jtype).Checked = True
        optouterjoin(Qopt.outer_jtype).Checked = True
        chkbtab.CheckState = CType(Qopt.tabb, CheckState)
        chkbon.CheckState = CType(Qopt.onb, CheckState)
        chkbkey.CheckState = CType(Qopt.keyb, CheckState)
        chkbwhere.CheckState = CType(Qopt.whereb, CheckState)
        chkqual.CheckState = CType(IIf(Qopt.qual, 1, 0), CheckState)
        chkqualcase.CheckState = CType(IIf(Qopt.qualcase, 1, 0), CheckState)
        optbcol(Qopt.colb).Checked = True
        optordname(Qopt.ordnames).Checked = True
        optgroupname(Qopt.groupnames).Checked = True
        chkselast.CheckState = CType(IIf(Qopt.selast, 1, 0), CheckState)
        ' The wording of outer-join option 1 depends on db.aqt_type. Because this runs after the
        ' Qopt-based settings above, Informix ("I") forces outer option 1 and inner option 0, and
        ' hides inner option 1. Any type not listed hides outer option 1 and checks option 0.
        Select Case db.aqt_type
            Case "O", "B"
                optouterjoin(1).Text = "Tab1 = Tab2(+)"
                optouterjoin(1).Visible = True
            Case "E", "M"
                'sql92
                optouterjoin(1).Text = "Tab1 *= Tab2"
                optouterjoin(1).Visible = True
            Case "I"
                'informix treatment
                optouterjoin(1).Text = "Tab1, OUTER Tab2"
                optouterjoin(1).Visible = True
                optouterjoin(1).Checked = True
                optinnerjoin(1).Visible = False
                optinnerjoin(0).Checked = True
            Case Else
                'does not show
                optouterjoin(1).Visible = False
                optouterjoin(0).Checked = True
        End Select
        opttabid(Qopt.tabid_opt).Checked = True
        ' Each of the four table-id counts is loaded into both its scroll control and its text
        ' box, so the two stay in step.
        vstabid0.Value = Qopt.tabid_numchars
        vstabid1.Value = Qopt.tabid_numchars_end
        vsoff0.Value = Qopt.tabid_numchars_off
        vsoff1.Value = Qopt.tabid_numchars_end_off
        txttabid0.Text = Qopt.tabid_numchars.ToString()
        txttabid1.Text = Qopt.tabid_numchars_end.ToString()
        txtoff0.Text = Qopt.tabid_numchars_off.ToString()
        txtoff1.Text = Qopt.tabid_numchars_end_off.ToString()

        chksavepos.CheckState = CType(IIf(Qopt.savepos, 1, 0), CheckState)
        chknewcols.CheckState = CType(IIf(Qopt.newcols, 1, 0), CheckState)
        chksortcol.CheckState = CType(IIf(Qopt.sortcols, 1, 0), CheckState)
        chkAS.Checked = Qopt.useAS
        chkQualCol.Checked = Qopt.QualCol
        chkformcase.Checked = Qopt.format_case
        chkshowcorrelfirst.Checked = Qopt.show_correl_first
        chkcommacols.Checked = Qopt.comma_before_colname
        txtsqlheight.Text = CStr(optsql_gui_height)
        txtsqlwidth.Text = CStr(optsql_gui_width)
        ' The query's comments, trailing text and select prefix are loaded from QB, not from Qopt.
        txtcomm.Text = QB.Comments
        txtfetch.Text = QB.EndBit
        txtinitial.Text = QB.SelBit
        chkwith_collist.Checked = Qopt.WithGenCols
        formload = ff
        Exit Sub

build_options_err:
        err_msg_simple("build_options", Err.Description, "")
    End Sub

End Class
