' Keeps the query-builder form's grids, SQL text and visual where-diagram in step with the query
' model, and supplies the hint, status and caption text the form shows. Edits and moves in the
' column or where grid follow the same order: rebuild or reorder the grid, copy the new order into
' the QCol or QWhere objects, regenerate the where text, call gensql(db), then redraw through
' vwDraw. check_file_save asks whether to save a modified named query, and it uses get_tabpos to
' put table positions in front of the SQL that is saved. The routines share the form's state,
' mainly db, queryname, sql_modified, selectedjoin and the QB builder, so the order of calls
' matters.
Imports Xceed.Grid
Imports System.ComponentModel
Imports Xceed.Editors
Imports Xceed.Chart
Imports System.Drawing.Printing

Imports AQTDB

Partial Friend Class dbagui
	Inherits Form

    ' diag variables

    ' visual where variables
    Public WithEvents chkvw As CheckBox

    ' set the join currently being selected

    ' the name of the query
    ' the time of the query

    'for responding to button select messages from
    'the extended edit class 

    ' is the sql statement (which might be edited if the mode is text)

    ' toolbar button

    ' Visual where variables

    '===============================================================
    '   Put here all sub routines for dbagui, but not for the grid
    '   Use grid.vb (part of dbagui.vb) for the grid code


#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Adds a root node with six child option pages, expands it, selects the Line Breaks node and
    ''' passes that node to tvopt_clicked so its page is shown first. Because of On Error Resume
    ''' Next, a failing Add is skipped and the remaining steps still run.
    ''' </summary>
    Public Sub build_options_tv()
        On Error Resume Next
        Dim root, node, firstnode As TreeNode
        root = tvopt.Nodes.Add("opt", "Options")
        node = root.Nodes.Add("brk", "Line Breaks")
        firstnode = node
        tvopt.SelectedNode = node
        node = root.Nodes.Add("case", "Case")
        node = root.Nodes.Add("join", "Join Syntax")
        node = root.Nodes.Add("tabid", "Table Id")
        node = root.Nodes.Add("group", "Column References")
        node = root.Nodes.Add("other", "Other")
        root.Expand()
        ' At this point node is the last child added ("Other"), so the expanded tree scrolls to
        ' show its bottom entry.
        node.EnsureVisible()
        tvopt_clicked(firstnode)
    End Sub
    ''' <summary>
    ''' The order matters: the column grid must be rebuilt before set_tabcols_sel writes the
    ''' existing expressions into its rows, and the SQL is generated last from the updated model.
    ''' </summary>
    Public Sub change_colexpression()
        build_colgrid()             'rebuilds the column grid
        set_tabcols_sel()           'sets existing column expressions
        gensql(db)
    End Sub

    ' ADD WHERE
    Public Sub add_where()
        'builds the where grid, sorts & selects new row
        build_wherelist()
        ' Takes the last data row as the newly added where clause, so the rebuilt grid must
        ' contain at least one row. With no rows the index is -1, and since this routine has no
        ' handler the error goes to the caller.
        xgwhere.CurrentRow = xgwhere.DataRows(xgwhere.DataRows.Count - 1)
        xgwhere.CurrentRow.BringIntoView()
        ' redraw text and gui where
        txtwhere.Text = QB.GenWhereText(db, (chkwnum.CheckState = CheckState.Checked), , , opthaving(1).Checked)
        gensql(db)
        vwDraw()
    End Sub
    ' CHANGE
    Public Sub change_where()
        'rebuilds the grid and modifies gui & text
        build_wherelist()
        ' Regenerates the where text with the same options as add_where but leaves the current row
        ' where it is. chkwnum switches on numbering and opthaving(1) selects the having
        ' conditions.
        txtwhere.Text = QB.GenWhereText(db, (chkwnum.CheckState = CheckState.Checked), , , opthaving(1).Checked)
        gensql(db)
        vwDraw()
    End Sub

    ''' <summary>
    ''' Fetches the where collection only when something will use it: tab page 1 is showing (the
    ''' diagram) or chkvw is checked (the separate view). Both targets get the same collection, and
    ''' when neither applies nothing is drawn.
    ''' </summary>
    Public Sub vwDraw()
        Dim coll As Collection = Nothing
        If tc.SelectedIndex = 1 Or chkvw.Checked Then coll = QB.GetWhereColl(opthaving(1).Checked)
        If tc.SelectedIndex = 1 Then ModVisWhere.DrawVisualWhere(diag, coll, vwopt, GetTabname())
        If chkvw.Checked Then vwOpen(coll)
    End Sub

    ''' <summary>
    ''' Returns True only when the user presses Cancel on the save prompt. It returns False when
    ''' nothing is modified, when the query may not be changed, after a save attempt, and after an
    ''' error.
    ''' </summary>
    Public Function check_file_save() As Boolean
        On Error GoTo L0
        check_file_save = False

        '21/05/2008
        ' Check whther it is ok to change the query
        If sql_modified And queryname <> "" Then
            ' A modified query that CanChangeQuery refuses can still be saved when the
            ' AllowChangeSharedQueries option equals 1. Otherwise the function returns False
            ' without showing the prompt.
            If Not (CanChangeQuery(queryname, "change") OrElse opt.AllowChangeSharedQueries.value = 1) Then
                Exit Function
            End If
        End If

        Dim yn As Short
        If sql_modified And queryname <> "" Then
            yn = MsgBox("Do you want to save your changes to query " & get_short_queryname(
                        queryname) & "?", _
                        MsgBoxStyle.Question _
                        Or MsgBoxStyle.AbortRetryIgnore _
                        Or MsgBoxStyle.OkCancel)
            ' cancel - forget this
            If yn = MsgBoxResult.Cancel Then
                check_file_save = True
                Exit Function
            End If
            If yn = MsgBoxResult.Yes Then
                Dim s As String
                ' The stored text is get_tabpos output followed by the editor text, and get_tabpos
                ' returns an empty string when position saving is off. query_sql keeps only the
                ' editor text, and sql_modified is cleared only when query_save reports success.
                s = get_tabpos() & ec.Text
                If query_save(queryname, _
                    querytime, _
                    s, _
                    True, False, True, False) Then
                    query_sql = ec.Text
                    sql_modified = False
                End If
            End If
        End If
        Exit Function
L0:
        err_msg_simple("check_file_save", Err.Description)
    End Function

    ' =======================================================
    ' COLS grid  -- use cols_grid.vb

    ' move the current column
    Private Sub col_move(ByVal moveup As Boolean)
        ' xg_MoveRow moves the current row by its Seq column and returns in mv the row it was
        ' exchanged with. If mv is Nothing, nothing was moved, so the model and SQL stay as they
        ' were.
        On Error GoTo L0
        Dim qk, qd As QCol
        Dim temp As Short
        If xgcols.CurrentRow Is Nothing Then Exit Sub
        Dim mv As Xceed.Grid.DataRow = Nothing
        xg_MoveRow(xgcols, moveup, "Seq", mv)
        If mv Is Nothing Then Exit Sub

        qk = xgcols.CurrentRow.Tag
        qd = mv.Tag
        'Swap sequence number in backend table
        temp = qk.ColOrder
        qk.ColOrder = qd.ColOrder
        qd.ColOrder = temp

        'go and re-set the up/down buttons
        col_set_updown()
        gensql(db)
        Exit Sub
L0:
        err_msg_simple("col_move", Err.Description)
    End Sub

    ''' <summary>
    ''' Enables the buttons from the row's position among the sorted data rows. With 4 rows and the
    ''' current row at index 3, Move Up is enabled and Move Down is disabled, and at index 0 the
    ''' reverse is true.
    ''' </summary>
    Public Sub col_set_updown()
        On Error Resume Next
        Dim seq As Short
        If xgcols.DataRows.Count = 0 Or _
            xgcols.CurrentRow Is Nothing Or _
            Not TypeOf xgcols.CurrentRow Is Xceed.Grid.DataRow Then
            comcolup.Enabled = False
            comcoldown.Enabled = False
        Else
            seq = xgcols.GetSortedDataRows(False).IndexOf(xgcols.CurrentRow)
            comcolup.Enabled = seq > 0
            comcoldown.Enabled = seq < (xgcols.DataRows.Count - 1)
        End If
    End Sub
    ' end SUB MOVE COLS -----------------------------------

    ' -----------------------------------------------------------------
    ' MOVE WHERE
    Private Sub where_move(ByVal moveup As Boolean)
        On Error GoTo L0
        where_move_old(moveup)
        Exit Sub
L0:
        err_msg_simple("where_move", Err.Description)
    End Sub
    ''' <summary>
    ''' Works like col_move, but afterwards it sorts the grid by Having and then by Seq, which keeps
    ''' where rows and having rows in separate groups. It then restores the moved row, dr, as the
    ''' current row because re-sorting can change which row is current.
    ''' </summary>
    Private Sub where_move_old(ByVal moveup As Boolean)
        ' move the current where
        On Error GoTo L0
        If xgwhere.CurrentRow Is Nothing Then Exit Sub
        If Not (TypeOf xgwhere.CurrentRow Is Xceed.Grid.DataRow) Then Exit Sub
        Dim qwk, qwd As QWhere
        Dim temp As Short
        Dim dk, dd, dr As Xceed.Grid.DataRow
        Dim mv As Xceed.Grid.DataRow = Nothing
        dr = xgwhere.CurrentRow
        xg_MoveRow(xgwhere, moveup, "Seq", mv)
        If mv Is Nothing Then Exit Sub

        'set order of carents as not sorted ... then orig sort (seq) 
        xgwhere.SortedColumns.Clear()
        xgwhere.SortedColumns.Add("Having")
        xgwhere.SortedColumns.Add("Seq")
        xgwhere.CurrentRow = dr
        xgwhere.CurrentRow.BringIntoView()

        ' Uses dr, saved before the move, rather than CurrentRow, which may have changed while
        ' sorting.
        qwk = dr.Tag
        qwd = mv.Tag
        'Swap sequence number in backend table

        temp = qwk.whereorder
        qwk.whereorder = qwd.whereorder
        qwd.whereorder = temp
        'Second, swap the columns (should reduce flickering)
        'we dont need to swap cells...they are databound
        'Third, set the whereand field (this seems to have been forgotten?!)
        'Set the whereand field from the previous line
        Dim i As Integer = 0
        ' Rewrites the operator cell in the new sorted order. The first row shows no operator, and
        ' each later row shows its own prevop; for rows A, B and C this gives "", B.prevop and
        ' C.prevop.
        For Each dk In xgwhere.GetSortedDataRows(False)
            i += 1
            If (i = 1) Then
                CType(dk, CellRow).Cells(0).Value = ""
            Else
                qwk = CType(dk.Tag, QWhere)
                CType(dk, CellRow).Cells(0).Value = qwk.prevop
            End If
        Next
        'redraw the visual where if necessary
        xgwhere_set_updown()
        ' redraw text and gui where
        txtwhere.Text = QB.GenWhereText(db, (chkwnum.CheckState = CheckState.Checked), , , opthaving(1).Checked)
        gensql(db)
        vwDraw()

        Exit Sub
L0:
        err_msg_simple("where_move", Err.Description)
    End Sub
    ' end SUB MOVE WHERE -------------------------------------------------------------

    Private Function get_cols_msg(ByRef colno As Integer, ByRef r As Xceed.Grid.Row) As String
        ' Builds the hint for a column-grid cell from the column index. Cell 6 holds the
        ' sort-order text and cell 8 the group-by value, and both decide which hint is shown.
        ' Indexes above 9 fall into Case Else, which gives one hint for an empty grid and another
        ' otherwise.
        On Error GoTo L0
        get_cols_msg = ""
        Dim desc As String
        Dim q As QCol
        Dim dr As Xceed.Grid.DataRow = r
        q = dr.Tag
        desc = dr.Cells(6).Value
        Select Case colno
            Case 0 'seq
                Return "You can change the column order by clicking on the Move Up and Move Down buttons"
            Case 1 'Column
                Return set_col_msg(q.TabCol)
            Case 2 'Column type
            ' Cases 2, 3, and 7 with no sort order return "" so no hint is shown.
            Case 3 'Datatype ....must not be empty...invisible!!!
            Case 4 'Expression/Function
                Return "Type a function, or select one from the drop-down list"
            Case 5 'Alias
                Return "This sets an alias-name for the column"
            Case 6 'Sort Order
                If desc = "" Then
                    Return "Click to sort by this column"
                Else
                    Return "Right-click to decrease sort-order, or Delete-key for no sort"
                End If
            Case 7 'Sort Type
                If desc <> "" Then Return "Click to change between Ascending and Descending orders"
            Case 8 'groupby
                If dr.Cells(8).Value Is Nothing Then
                    Return "Click to set this as a group-by column for your summary query"
                Else
                    Return "Right-click to decrease group-by position, or Delete-key for no group-by"
                End If
            Case 9 'displayed
                Return "Indicates whether the column is to displayed. Useful if you need to sort by a column, but not display it"
            Case Else
                If (xgcols.CurrentRow Is Nothing) Or (xgcols.DataRows.Count = 0) Then
                    Return "Click on New to add a column to your query"
                Else
                    Return "Double-click to edit the column definition"
                End If
        End Select
        Exit Function
L0:
        err_msg_simple("get_cols_msg", Err.Description)
    End Function

    Public Function get_tabpos(Optional ByVal always_save As Boolean = False) As String
        ' Returns an empty string unless qopt.savepos is set or always_save is True. Otherwise it
        ' returns "--aqt queryinfo" followed by one ",top:left:width:height" group per table in
        ' QB.QTabs order, with each value multiplied by 15, and ends with vbCrLf. A table at Top
        ' 10, Left 20, size 100x50 gives ",150:300:1500:750".
        On Error GoTo L0
        get_tabpos = ""
        If Not qopt.savepos And Not always_save Then Exit Function    'if option not set...exit
        Dim qt As QTab
        Dim left, top As Integer
        Dim dt As dbaguitab
        left = pictgui.PointToScreen(pictgui.Location).X
        top = pictgui.PointToScreen(pictgui.Location).Y

        get_tabpos = "--aqt queryinfo"

        For Each qt In QB.QTabs
            dt = qt.guitab
            get_tabpos = get_tabpos & _
                        "," & dt.Top * 15 & ":" & dt.Left * 15 & _
                        ":" & dt.Width * 15 & ":" & dt.Height * 15
        Next

        Return get_tabpos & vbCrLf
L0:
        err_msg_simple("get_tabpos", Err.Description)
    End Function

    Private Function get_where_msg(ByRef colno As Integer, ByVal cellval As String) As String
        ' Column 0 shows the AND/OR hint only when the cell has an operator. Columns 1 and 3 share
        ' the bracket hint, and the other columns depend on whether the grid has a current row.
        On Error GoTo L0
        get_where_msg = ""
        Select Case colno
            Case 0 'seq
                If cellval <> "" Then Return "Click to switch between AND and OR"
            Case 1, 3  'braces
                Return "Click to increase bracket-level, right-click to decrease"
            Case Else
                If (xgwhere.CurrentRow Is Nothing) Or (xgwhere.DataRows.Count = 0) Then
                    Return "Click on New to add a new Where clause"
                Else
                    Return "Click on Modify to alter the Where clause"
                End If
        End Select
        Exit Function
L0:
        err_msg_simple("get_wh_msg", Err.Description)
    End Function

    ''' <summary>
    ''' Sets up the menu bar and then gives each menu item an image by key. mentabadd and mennewtab
    ''' share the "newtab" image.
    ''' </summary>
    Private Sub init_menu()
        On Error GoTo L0

        init_menubar(Me.MainMenu1)
        set_menu_image(menconn, "conn")
        set_menu_image(menopen, "open")
        set_menu_image(mensave, "save")
        set_menu_image(mensql, "sql")
        set_menu_image(mencopyc, "copy")
        set_menu_image(mennew, "query")
        set_menu_image(menrun, "run")
        set_menu_image(menexport, "export")
        set_menu_image(mentabadd, "newtab")
        set_menu_image(mennewtab, "newtab")
        set_menu_image(mentabrel, "newtabs")
        set_menu_image(menresults, "display")
        set_menu_image(menassist, "assistant")

        Exit Sub
L0:
        err_msg_simple("init_menu", Err.Description)
    End Sub

    ''' <summary>
    ''' Reads the GuiHeight2 and GuiWidth2 settings, falling back to 200 and 150, which save_options
    ''' writes back under the same keys. A stored value that is not numeric makes CInt fail, and the
    ''' handler then reports it after LoadOptions has already run.
    ''' </summary>
    Private Sub load_options()
        On Error GoTo L0
        Qopt.LoadOptions(db)
        optsql_gui_height = CInt(Get_Setting("Options", "GuiHeight2", "200"))
        optsql_gui_width = CInt(Get_Setting("Options", "GuiWidth2", "150"))
        Exit Sub
L0:
        err_msg_simple("lo", Err.Description)
    End Sub

    '----------------------------------------------------------------------------
    ' RESET SELCTED JOIN
    Public Sub reset_selected_join()
        ' Returns the selected join's highlight to black on white, forgets the selection, and
        ' always gives pictgui the table context menu back, even when no join was selected.
        On Error GoTo L0
        If Not selectedjoin Is Nothing Then
            hightlight_join(selectedjoin, Color.Black, Color.White)
            selectedjoin = Nothing
        End If
        pictgui.ContextMenuStrip = mentab
        Exit Sub
L0:
        err_msg_simple("rsj", Err.Description) ' 16/04/08 
    End Sub
    ' --------------------------------------------------------------------------
    Public Sub reset_doing_join()
        ' Clears an unfinished join: the starting text box loses its highlight, the start box and
        ' start form are forgotten, and the status text is emptied.
        On Error GoTo L0
        If Not (sql_startjoin_txtbox Is Nothing) Then
            sql_startjoin_txtbox.BackColor = Color.White
            sql_startjoin_txtbox = Nothing
        End If
        sql_startjoin_form = Nothing
        statmsg.Text = ""
        Exit Sub
L0:
        err_msg_simple("rdj", Err.Description)
    End Sub
    '----------------------------------------------------------------------
    Private Sub resize_tablist()
        'adjust dimensions to fit in window
        On Error Resume Next
        ' Shares the height left after Panel1, frmjoin and a 50-unit margin equally between the
        ' table grid and the join grid. For example, 600 - (40 + 100) - 50 = 410 gives 205 each.
        ' If the share would be under 20, the layout is left as it is.
        Dim n As Integer
        n = (sstab.Height - (Panel1.Height + frmjoin.Height) - 50) / 2
        If n < 20 Then Exit Sub
        xgtabs.Height = n
        ' Stacks the controls from top to bottom with gaps of 5, 5 and 2 so that they do not
        ' overlap.
        Panel1.Top = xgtabs.Top + xgtabs.Height + 5
        xgjoins.Height = n
        Label2.Top = Panel1.Top + Panel1.Height + 5
        xgjoins.Top = Label2.Top + Label2.Height
        frmjoin.Top = xgjoins.Top + xgjoins.Height + 2

    End Sub
    ' save the options
    Private Sub save_options()
        ' Saves the builder options and the GUI size settings that load_options reads.
        On Error GoTo L0
        qopt.SaveOptions()
        Save_Setting("Options", "GuiWidth2", optsql_gui_width)
        Save_Setting("Options", "GuiHeight2", optsql_gui_height)
        Exit Sub
L0:
        err_msg_simple("so", Err.Description)
    End Sub

    ' set the form caption
    Private Sub set_caption()
        ' The caption field gets "Build Query", plus " (n+1)" when dbagui_num is above 0, and is
        ' replaced by the short query name when a query is open. The window title adds the
        ' database name, the query name and "*" when modified, e.g. "Build Query (2) - sales -
        ' q1*".
        On Error GoTo L0
        Dim s As String
        s = "Build Query"
        If dbagui_num > 0 Then s = s & " (" & dbagui_num + 1 & ")"
        caption = s

        dbamdi.set_caption(db)
        'add DB name
        If Not db Is Nothing Then s = s & " - " & db.name

        'add query name
        If Len(queryname) > 0 Then
            caption = get_short_queryname(queryname)
            s = s & " - " & caption
            If sql_modified Then s = s & "*"
        End If
        Me.Text = s
        sbutt.ToolTipText = Me.Text
        'set menu & toolbar status for toolbar
        Dim enable As Boolean = (Len(queryname) = 0) OrElse sql_modified
        ' toolbar save button
        If Not ts.Items("save") Is Nothing Then ts.Items("save").Enabled = enable
        Exit Sub
L0:
        err_msg_simple("set_caption", Err.Description)
    End Sub
    ' get the column text
    Public Function set_col_msg(ByRef tabcol As QTabCol, Optional ByRef delim As String = " ") As String
        ' Joins the table, column and type with delim, which is a space by default, and adds the
        ' description only when it is not empty, passed through clean_text with 200. For a tabcol
        ' of Nothing it returns an empty string.
        On Error GoTo L0
        set_col_msg = ""
        If tabcol Is Nothing Then Exit Function
        set_col_msg = "tab=" & tabcol.tab.tabname_quoted & delim & "col=" & tabcol.colname & _
                                                    delim & "type=" & tabcol.coltype
        If tabcol.coldesc <> "" Then set_col_msg = set_col_msg & delim & "desc=" & clean_text(tabcol.coldesc, 200)
        Exit Function
L0:
        err_msg_simple("scm", Err.Description)
    End Function

    'get the tab text
    Public Function set_tab_msg(ByRef tab As QTab) As String
        ' Returns "tab=" plus the quoted table name, or an empty string when tab is Nothing.
        On Error GoTo L0
        set_tab_msg = ""

        If Not (tab Is Nothing) Then set_tab_msg = "tab=" & tab.tabname_quoted

        Exit Function
L0:
        err_msg_simple("tcm", Err.Description)
    End Function

    ' set the selected tab - and change the form caption
    Public Function set_seltab(ByRef tab As QTab, ByRef db As AQTDatabase) As String
        ' When tab is Nothing, it falls back to item 1 of QB.QTabs and focuses that table's
        ' window. Because tab is ByRef, the caller's variable then holds that table. With no
        ' tables it returns an empty string and dbagui_seltab is unchanged.
        On Error Resume Next
        Dim s As String
        set_seltab = ""
        If tab Is Nothing Then
            If QB.QTabs.Count = 0 Then Exit Function
            tab = QB.QTabs(1)
            If Not tab.guitab Is Nothing Then tab.guitab.Focus()
        End If

        dbagui_seltab = tab

        ' Shows an expression-based table by its expression, and other tables by quoted name and
        ' correlation name. The database name is added in brackets when db is set.
        If tab.Expression <> "" Then s = "Expression: " & tab.Expression Else s = "Table: " & tab.tabname_quoted & " " & tab.Correl


        If db IsNot Nothing Then s &= " (" & db.name & ")"

        SetMesssage(s)
        set_seltab = s

    End Function
    Private Sub unused_set_tabpos(ByRef s As String, ByVal size_of_array As Short)

    End Sub
End Class
