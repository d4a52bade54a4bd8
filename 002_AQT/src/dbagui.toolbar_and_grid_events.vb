' Handles the query-builder form's toolbar commands and the events of its drawing surface and its
' table, join, column and where grids, and manages the tabs that show query results. Toolbar item
' names go through one dispatcher that calls menu handlers, runs or exports the query, adds tables
' and steps between union parts. Grid edits write values back into the QTab, QJoin, QCol and
' QWhere objects held in row and cell Tags, then usually call gensql to rebuild the SQL. The
' xgtabs_loading, xgjoins_loading, xgcols_loading and xgwhere_loading flags make the edit handlers
' return early while a grid is being filled. Result grids are created as new pages of tc, and
' clicks near the right end of a tab close it.
Imports AQTAdvReportDesigner

Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports ADODB
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.ComponentModel
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Grid.Editors
Imports System.Management
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.XlsIO
Imports Syncfusion.Tools.Windows
Imports System.Net.Configuration
Imports System.Web.Services.Description
Imports System.Data.Odbc

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the clicked item's Name from ts_ItemClicked and matches it against fixed command
    ''' strings. Unknown names, "place" and "mrowsl" do nothing. Any runtime error is reported
    ''' through err_msg_simple under the tag "dbagui_toolclick", and the rest of the command is
    ''' skipped.
    ''' </summary>
    Sub toolbar_item_clicked(ByVal itemtag As String)
        On Error GoTo errhandler


        Select Case itemtag
            Case "open"
                Call menopen_Click(menopen, New System.EventArgs())
            Case "save"
                Call mensave_Click(mensave, New System.EventArgs())
            Case "saveas"
                Call mensaveas_Click(Nothing, Nothing)
            Case "run"
                ' "run" and "export" both pass the editor text, rundb, queryname and querytime to
                ' RunQuery and differ only in the mode string ("S" versus "FP").
                Call RunQuery(ec.Text, rundb, "S", queryname, querytime, Nothing)
            Case "stop"
                ' AbortQuery is called only when an abort button exists and is given that button's
                ' Tag, but the abort flag is set to True either way.
                If Not abortbutton Is Nothing Then
                    AbortQuery(rundb, abortbutton.Tag)
                End If
                abort = True
            Case "sqla"
                ' When query_source is "P", the "sqla" command returns without opening the SQL
                ' window.
                Select Case query_source
                    Case "P"

                        Exit Sub
                End Select
                Call mensql_Click(mensql, New System.EventArgs())
            Case "cancel"
                Me.Close()
            Case "export"
                Call RunQuery(ec.Text, rundb, "FP", queryname, querytime, Nothing)
            Case "newtab"
                ' The current querytabnum is stored in newtab_querytabnum before add_table("I",
                ' False) runs.
                newtab_querytabnum = querytabnum
                Call add_table("I", False)
            Case "newtabs"
                add_related_tables()
            Case "key"
                ' Loads primary keys through sql_getpks, then reloads the text of every table box
                ' in QB.QTabs so the key information appears. The wait cursor and status message
                ' are reset only after all tables have reloaded.
                Cursor.Current = Cursors.WaitCursor
                statmsg.Text = "Getting primary keys for tables"

                sql_getpks(db)
                Dim guitab As dbaguitab
                Dim qtab As QTab
                For Each qtab In QB.QTabs
                    guitab = qtab.guitab
                    guitab.loadtxt(False)
                Next
                Cursor.Current = Cursors.Default
                statmsg.Text = ""
            Case "assistant"
                Call menassist_Click(menassist, New System.EventArgs())
            Case "help"
                Call menhelp_Click(menhelp, New System.EventArgs())
            Case "place"
            Case "refresh"
                Dim oldtitle As String
                Dim newtitle As String
                Dim oldqueryname As String
                Dim newqueryname As String

                Dim oldtabnum As Short
                ' The selected tab index is captured first so that setgui can rebuild the form
                ' from passed_sql and return to the same tab. If check_file_save returns True, the
                ' refresh is dropped.
                oldtabnum = sstab.SelectedIndex
                If check_file_save() Then
                    Exit Sub
                End If

                Call setgui(db, passed_sql, oldtabnum, Nothing, False)

            Case "viewg"

                ' Toggles DisplayQueryResultsOnThisWindow through set_viewgrid_checked;
                ' get_display_grid reads this flag to decide whether results get a tab here.
                Call set_viewgrid_checked(Not DisplayQueryResultsOnThisWindow)

            Case "left"
                ' QBAll_current is a 1-based index into the union parts of QBall, kept between 1
                ' and NumQBs. Table positions are saved before the index changes so that the part
                ' being left keeps its layout. For example, with NumQBs = 3 and current = 3,
                ' "right" does nothing and "left" moves to 2.
                If QBAll_current > 1 Then
                    Call SaveTablePositions()
                    QBAll_current -= 1

                    Call UnionMoveLeftRight(QBAll_current)

                End If


            Case "right"


                If QBAll_current < QBall.NumQBs Then
                    Call SaveTablePositions()

                    QBAll_current += 1

                    Call UnionMoveLeftRight(QBAll_current)
                End If


            Case "mrowsl" 'used to deal with problem with rightclick in rows sel column not showing menu. don't know why it doesn't work

            Case "union"
                ' Flips union_show_full_sql, mirrors it on the toolbar button's checked state and
                ' regenerates the SQL so the change shows at once.
                union_show_full_sql = Not union_show_full_sql
                ModMenuToolBar.butt_setchecked(ts, itemtag, union_show_full_sql)
                Call gensql(db)
            Case Else

        End Select

        Exit Sub

errhandler:

        err_msg_simple("dbagui_toolclick", Err.Description, "")
        Exit Sub
        Resume Next
    End Sub


    Private Sub pictgui_MouseDown_1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictgui.MouseDown
        On Error GoTo errhandler

        Dim qjoin As QJoin
        Dim joinline As aqtline
        Dim blue As System.Drawing.Color
        Dim yellow As System.Drawing.Color
        Dim i As Short

        ' Hit-tests the click against each join line. The first join whose line lies within 10
        ' pixels of the click becomes selectedjoin: it is highlighted in blue and yellow, and the
        ' join context menu and its items are shown. Joins with no JoinLine are skipped. If no
        ' line is close enough, any join selection is cleared.
        For Each qjoin In QB.QJoins
            joinline = qjoin.JoinLine
            If joinline Is Nothing Then Continue For

            If joinline.DistanceFromLine(e.Location) < 10 Then

                Call reset_selected_cols()

                blue = Color.Blue
                yellow = Color.Yellow
                hightlight_join(qjoin, blue, yellow)

                statmsg.Text = "Note: right-click to modify or delete the join"

                pictgui.ContextMenuStrip = menj

                selectedjoin = qjoin
                menremem.Visible = True
                menjdelim.Visible = True
                For i = 0 To 3
                    ' jtype_toint maps the join type to 0..3, so only the matching menu item is
                    ' checked; for example, a result of 2 checks menjt(2) and clears the other
                    ' three.
                    menjt(i).Checked = (jtype_toint(qjoin.jointype) = i)
                Next


                Exit Sub
            End If
        Next qjoin

        Call reset_selected_join()

        Exit Sub
errhandler:
        err_msg_simple("p_md", Err.Description, "")
    End Sub

    Private Sub ts_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        ' The item's Name, not its Tag, is what toolbar_item_clicked matches against.
        toolbar_item_clicked(e.ClickedItem.Name)
    End Sub

    Private Sub pictgui_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictgui.MouseUp
        ' A mouse-up ends a join drag only while sql_startjoin_form is set; otherwise releasing
        ' the button has no effect.
        If sql_startjoin_form Is Nothing Then Exit Sub

        Call reset_doing_join()

    End Sub

    Private Sub pictgui_Paint1(sender As Object, e As PaintEventArgs) Handles pictgui.Paint

        Call do_repaint()

    End Sub


    Private Sub xgtabs_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtabs.CurrentRowChanged
        On Error GoTo errhandler
        Dim qtab As QTab
        Dim drow As Xceed.Grid.DataRow
        ' comexpr is disabled before the early exits so that it stays off for an empty grid or a
        ' non-data row; comexpedqb is changed only when a data row is current.
        comexpr.Enabled = False
        If xgtabs.DataRows.Count = 0 Then
            Exit Sub
        End If
        If TypeOf xgtabs.CurrentRow Is Xceed.Grid.DataRow Then
            Dim isexpr As Boolean

            drow = CType(xgtabs.CurrentRow, Xceed.Grid.DataRow)
            If TypeOf drow.Tag Is QTab Then
                qtab = CType(drow.Tag, QTab)
                isexpr = qtab.IsExpression
            Else
                ' Rows not tagged with a QTab count as expressions when cell 0 starts with "(",
                ' e.g. "(select ...) x" gives True and "orders" gives False.
                isexpr = (strLeft(drow.Cells(0).Value, 1) = "(")
            End If
            comexpr.Enabled = isexpr
            comexpedqb.Enabled = isexpr
        End If

        Exit Sub

errhandler:
        err_msg_simple("xt_crc", Err.Description, "")
    End Sub

    Private Sub xgtabs_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtabs.DataRowsChanged
    End Sub

    Private Sub xgjoins_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgjoins.CurrentCellChanged


        On Error Resume Next
        Dim qjoin As QJoin


        ' Skipped while the join grid is being filled so that loading does not attach editors.
        If xgjoins_loading Then Exit Sub


        ' Column 4 holds the join type and gets a combo editor backed by comb2.
        If xgjoins.CurrentColumn.Index = 4 Then
            xgjoins.CurrentCell.CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(comb2)
        End If

    End Sub

    Private Sub xgjoins_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgjoins.CurrentRowChanged
        On Error Resume Next
        ' selectedjoin is cleared first, so a row without a QJoin tag leaves no join selected, and
        ' setjbut runs only for join rows.
        selectedjoin = Nothing

        If xgjoins.CurrentRow Is Nothing Then Exit Sub

        If TypeOf xgjoins.CurrentRow.Tag Is QJoin Then
            selectedjoin = CType(xgjoins.CurrentRow.Tag, QJoin)
        Else
            Exit Sub
        End If

        Call setjbut()

    End Sub

    Private Sub xgjoins_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgjoins.MouseDoubleClick
        On Error Resume Next
        Call commodjoin_Click(sender, e)

    End Sub

    Private Sub xgjoin_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgjoin_drt.CellValueChanged
        On Error GoTo errhandler

        Dim drow As Xceed.Grid.DataRow
        Dim qjoin As QJoin
        If QB Is Nothing Or xgjoins_loading Then Exit Sub

        ' The sender is the edited data row, whose Tag is the QJoin. Cell 4's value replaces the
        ' join type, and the SQL is regenerated.
        drow = CType(sender, Xceed.Grid.DataRow)
        qjoin = CType(drow.Tag, QJoin)
        qjoin.jointype = drow.Cells(4).Value
        Call gensql(db)

        Exit Sub

errhandler:
        err_msg_simple("xj_drt_cvc", Err.Description, "")
    End Sub

    Private Sub xgcols_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols.CurrentRowChanged
        On Error GoTo errhandler
        Dim qcol As QCol
        Dim tabcol As QTabCol
        Dim drow As Xceed.Grid.DataRow
        Dim col As Xceed.Grid.Column
        Dim idx As Short
        Dim isgroup As Boolean


        ' Runs only outside loading and only for rows tagged with a QCol. It shows the column
        ' message in the status bar, attaches a function combo to cell 4 and updates the up and
        ' down buttons.
        If xgcols_loading Then Exit Sub
        If xgcols.CurrentRow Is Nothing Then Exit Sub

        qcol = CType(xgcols.CurrentRow.Tag, QCol)
        If qcol Is Nothing Then Exit Sub

        statmsg.Text = set_col_msg(qcol.TabCol, " ")


        isgroup = False
        idx = xgcols.CurrentColumn.Index
        drow = CType(xgcols.CurrentRow, Xceed.Grid.DataRow)
        tabcol = qcol.TabCol

        'just want this one combo
        Dim cb As Xceed.Editors.WinComboBox = New Xceed.Editors.WinComboBox()
        ' A new combo is created on each row change so that its list matches this row's column
        ' type rather than the previous row's.
        drow.Cells(4).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cb)

        If Not tabcol Is Nothing Then

            ' isgroup is True only when group-by is on and this column has no group order. For
            ' example, GroupBy on with GroupOrder 0 gives True, GroupOrder 2 gives False, and
            ' GroupBy off always gives False. Rows with no table column get the constants list
            ' instead.
            If QB.GroupBy Then isgroup = (qcol.GroupOrder = 0)
            build_func_xg(db, cb, tabcol.coltype, isgroup, "", True)

        Else
            build_constants_xg(db, cb, "all", QB.GroupBy)
        End If

        col_set_updown()
        Exit Sub

errhandler:
        err_msg_simple("cols_crc", Err.Description, "")

    End Sub

    Private Sub xgcols_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgcols.MouseDoubleClick
        On Error Resume Next

        Call commodcol_Click(commodcol, New System.EventArgs())

    End Sub

    Private Sub xgcols_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols_drt.CellValueChanged
        On Error GoTo errhandler
        Dim idx As Short
        Dim upd As Boolean
        Dim drow As Xceed.Grid.DataRow
        Dim qcol As QCol
        Dim qwhere As QWhere
        Dim col As Xceed.Grid.Column
        Dim newval As String, Upper As String


        If xgcols_loading Then Exit Sub
        If xgcols.CurrentRow Is Nothing Then Exit Sub

        drow = CType(sender, Xceed.Grid.DataRow)
        idx = xgcols.CurrentColumn.Index

        ' Column indexes map to fields: 4 is the function, 5 the alias, 9 the show flag, and 11
        ' and 12 the where operator and value. Edits in other columns change nothing and do not
        ' regenerate the SQL.
        If TypeOf drow.Tag Is QCol Then
            qcol = CType(drow.Tag, QCol)
            Select Case idx
                Case 4

                    qcol.Func = drow.Cells(4).Value
                    upd = True

                Case 5

                    qcol.asname = drow.Cells(5).Value
                    upd = True

                Case 9
                    qcol.ShowCol = drow.Cells(9).Value
                    upd = True

                Case 11, 12
                    qwhere = Nothing
                    ' The where condition for a column row is kept in cell 11's Tag. If either the
                    ' operator or the value cell is empty, an existing condition is deleted.
                    ' Otherwise one is created on first use and tied to the row's TabCol.
                    If Not drow.Cells(11).Tag Is Nothing Then
                        If TypeOf drow.Cells(11).Tag Is QWhere Then
                            qwhere = CType(drow.Cells(11).Tag, QWhere)
                        End If
                    End If

                    If drow.Cells(11).Value Is Nothing Or drow.Cells(12).Value Is Nothing Then
                        If Not qwhere Is Nothing Then
                            QB.DeleteWhere(qwhere)
                            upd = True
                        End If
                    Else
                        If qwhere Is Nothing Then
                            qwhere = QB.AddWhere
                            drow.Cells(11).Tag = qwhere
                            qwhere.tabcol = qcol.TabCol
                        End If


                        qwhere.op = drow.Cells(11).Value

                        newval = drow.Cells(12).Value

                        Upper = qwhere.op.ToUpper

                        ' Per the inline note, CONTAINS, LIKE and STARTS WITH values are stored as
                        ' typed. For other operators, such as "=", the value goes through
                        ' format_literal_string with the column's coltype, but only when the row
                        ' has a TabCol.
                        If Upper <> "CONTAINS" And Upper <> "LIKE" And Upper <> "STARTS WITH" Then 'which get added by gensql
                            If Not qcol.TabCol Is Nothing Then newval = format_literal_string(db, newval, qcol.TabCol.coltype, False, False, True)
                        End If

                        qwhere.value1 = newval
                        upd = True

                    End If
            End Select

            ' gensql runs only when one of the handled columns actually changed a field.
            If upd Then
                Call gensql(db)
            End If


        End If

        Exit Sub

errhandler:
        err_msg_simple("cols_cvc", Err.Description, "")
    End Sub

    Private Sub xgcols_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols_drt.EditEnded
        Exit Sub
    End Sub

    Private Sub xgcols_drt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xgcols_drt.KeyDown

        On Error GoTo errhandler

        Dim c As QCol

        Dim idx As Short
        Dim qcol As QCol
        Dim changed As Boolean

        If xgcols.CurrentRow Is Nothing Then Exit Sub

        qcol = CType(xgcols.CurrentRow.Tag, QCol)
        idx = xgcols.CurrentColumn.Index
        changed = False

        ' Delete in column 6 clears the sort order, and Delete in column 8 clears the group order.
        ' QB.DecreaseSortorder and QB.DecreaseGrouporder receive the old position before this
        ' column's value is set to 0. A column with no order set changes nothing.
        If e.KeyCode = Keys.Delete And idx = 6 Then
            If qcol.SortOrder > 0 Then
                QB.DecreaseSortorder(qcol.SortOrder)
                qcol.SortOrder = 0
                changed = True
            End If
        End If

        If e.KeyCode = Keys.Delete And idx = 8 Then
            If qcol.GroupOrder > 0 Then
                QB.DecreaseGrouporder(qcol.GroupOrder)
                qcol.GroupOrder = 0
                changed = True
            End If
        End If


        If changed Then
            Dim idx2 As Integer

            ' build_colgrid recreates the rows, so the current row is found again by its position
            ' in the sorted row list rather than by the old row object.
            idx2 = xgcols.GetSortedDataRows(False).IndexOf(xgcols.CurrentRow)
            build_colgrid()
            xgcols.CurrentRow = xgcols.GetSortedDataRows(False).Item(idx2)

            Call gensql(db)
        End If


        Exit Sub

errhandler:
        err_msg_simple("cols_kd", Err.Description, "")
    End Sub

    Private Sub xgcols_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgcols.MouseDown

    End Sub

    Private Sub xgcols_drt_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgcols_drt.MouseDown

    End Sub


    Private Sub xgcols_drt_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols_drt.MouseEnter


    End Sub

    Private Sub comcolup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comcolup.Click
        Call col_move(True)
    End Sub

    Private Sub comcoldown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comcoldown.Click
        Call col_move(False)
    End Sub

    Private Sub xgtabs_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtabs_drt.CellValueChanged
        On Error GoTo errhandler
        Dim drow As Xceed.Grid.DataRow
        Dim cell As Xceed.Grid.Cell
        Dim qtab As QTab

        ' Only edits to column 1 of a QTab row are handled; they set the table's Correl value. The
        ' columns grid and join list are then rebuilt, the SQL is regenerated, and the editor text
        ' is replaced with sql_newsql.
        If QB Is Nothing Or xgtabs_loading Then Exit Sub

        drow = CType(sender, Xceed.Grid.DataRow)
        cell = xgtabs.CurrentCell
        If TypeOf drow.Tag Is QTab And cell.ParentColumn.Index = 1 Then
            qtab = CType(drow.Tag, QTab)
            qtab.Correl = cell.Value

            build_colgrid()

            build_joinlist()

            Call gensql(db)
            ec.Text = sql_newsql
        End If

        Exit Sub

errhandler:
        err_msg_simple("xt_cvc", Err.Description, "")

    End Sub

    Private Sub chksumm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksumm.CheckedChanged
        On Error Resume Next
        Dim isgroupby As Boolean

        ' Column 8 (group order) is visible only while group-by is on, and the SQL is regenerated
        ' with the new setting.
        QB.GroupBy = chksumm.Checked
        xgcols.Columns(8).Visible = QB.GroupBy

        Call gensql(db)

    End Sub

    Private Sub xgwhere_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgwhere.CurrentRowChanged
        On Error Resume Next
        Dim qwhere As QWhere

        ' The where buttons and the up and down buttons are updated only when the current row is
        ' tagged with a QWhere.
        If xgwhere.CurrentRow Is Nothing Then Exit Sub

        If TypeOf xgwhere.CurrentRow.Tag Is QWhere Then
            qwhere = CType(xgwhere.CurrentRow.Tag, QWhere)
        Else
            Exit Sub
        End If

        Call set_where_buttons()
        Call xgwhere_set_updown()

    End Sub

    Private Sub xgwhere_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgwhere.MouseDoubleClick
        On Error Resume Next
        ' A double-click opens the modify dialog only in column 2.
        If xgwhere.CurrentColumn.Index <> 2 Then Exit Sub

        Call comwmod_Click(comwmod, New System.EventArgs())
    End Sub

    Private Sub comwup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comwup.Click
        Call where_move(True)
    End Sub

    Private Sub comwdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comwdown.Click
        Call where_move(False)
    End Sub

    Private Sub xgwhere_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgwhere_drt.CellValueChanged
        On Error GoTo errhandler
        Dim qwhere As QWhere
        Dim drow As Xceed.Grid.DataRow


        If xgwhere_loading Then Exit Sub
        If xgwhere.CurrentRow Is Nothing Then Exit Sub

        drow = CType(sender, Xceed.Grid.DataRow)

        If TypeOf drow.Tag Is QWhere Then
            qwhere = CType(drow.Tag, QWhere)

            ' Column 4 is the having flag: the where text box is rebuilt with GenWhereText, the
            ' SQL is regenerated and vwDraw redraws. Column 6 is the commented-out flag and only
            ' regenerates the SQL.
            If xgwhere.CurrentColumn.Index = 4 Then
                qwhere.having = CType(drow.Cells(4).Value, Boolean)

                txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked, 0, "", False)
                Call gensql(db)
                vwDraw()
            End If

            If xgwhere.CurrentColumn.Index = 6 Then


                qwhere.CommentedOut = CType(drow.Cells(6).Value, Boolean)

                Call gensql(db)

            End If

        End If

        Exit Sub

errhandler:
        err_msg_simple("where_cvc", Err.Description, "")
    End Sub

    Private Sub txtsqlheight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsqlheight.TextChanged

        ' Val reads leading digits and returns 0 for non-numeric text, so "300px" gives 300 and
        ' "abc" gives 0.
        optsql_gui_height = Val(txtsqlheight.Text)
    End Sub

    Private Sub txtsqlwidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsqlwidth.TextChanged

        optsql_gui_width = Val(txtsqlwidth.Text)
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove


    End Sub

    Private Sub statmsg_TextChanged(sender As System.Object, e As System.EventArgs) Handles statmsg.TextChanged
        ' Each status text change recolours the tool strip and re-runs the form layout.
        Call ModMenuToolBar.set_toolstrip_color(statmsg)
        Call resize_gui()
    End Sub

    Public Function get_display_grid(ByVal getnew As Boolean, ByVal query_caption As String, ByVal button_caption As String, ByRef fdata As dbadata, ByVal qr As AQTQueryReq) As Xceed.Grid.GridControl

        ' Returns Nothing when results are not shown on this form. It reuses the request's
        ' DisplayGrid when one exists. Otherwise it builds a new tab holding a new grid; only in
        ' that case is the ByRef fdata set to Nothing.
        If DisplayQueryResultsOnThisWindow Then
            If Not qr Is Nothing AndAlso Not qr.DisplayGrid Is Nothing Then
                Return qr.DisplayGrid
            End If
            fdata = Nothing

            Dim tp As TabPage
            Dim xg As GridControl

            tp = New TabPage()


            ' The tab shows the text from set_tabcontrol_button_name, while the full query caption
            ' goes into the tooltip.
            tp.Text = set_tabcontrol_button_name(button_caption)
            tc.TabPages.Add(tp)

            xg = New Xceed.Grid.GridControl()
            tp.Controls.Add(xg)
            ' The page's Tag holds its grid; tc_MouseClick reads it back into current_xg before
            ' copying to the data display window.
            tp.Tag = xg
            tp.ToolTipText = query_caption


            tp.BorderStyle = BorderStyle.FixedSingle

            setup_new_grid(xg)
            tc.SelectedTab = tp
            get_display_grid = xg

            Grid_Add_Numbers(xg)
            xg.RowSelectorPane.Visible = False

            ' The newest page and grid are also stored in last_tab_created and last_xg.
            last_tab_created = tp
            last_xg = xg

        Else
            Return Nothing
        End If
    End Function

    Private Sub setup_new_grid(ByVal xg As Xceed.Grid.GridControl)

        Dim headerRow As ColumnManagerRow
        Dim groupByRow As GroupByRow
        Dim gsel As GridSelection

        ' The group-by row is added before the header row so that it sits above it, and it is then
        ' hidden. The grid's Tag gets an aqtsqlgridinfo whose GridSelection is bound to this grid.
        grid_setup_xg(xg, True, True, "simple")

        With xg
            .ContextMenuStrip = ConGrid
            .Dock = DockStyle.Fill

            .BorderStyle = BorderStyle.None
            headerRow = New ColumnManagerRow()
            groupByRow = New GroupByRow()
            .FixedHeaderRows.Add(groupByRow)
            .FixedHeaderRows.Add(headerRow)
        End With
        groupByRow.Visible = False
        gsel = New GridSelection(False)
        Dim g As New aqtsqlgridinfo()
        gsel.SetGrid(xg)
        g.grdsel = gsel
        xg.Tag = g

        ' Sort, current-cell and double-click handlers are attached to each new grid as it is
        ' created.
        AddHandler xg.SortedColumnsChanged, AddressOf xg_SortedColumnsChanged
        AddHandler xg.CurrentCellChanged, AddressOf xg_CurrentCellChanged
        AddHandler xg.MouseDoubleClick, AddressOf xg_MouseDoubleClick

        ' The tab is already added when this runs, so TabCount = 1 means this grid is the only
        ' tab, and the selection handler is then called directly.
        If tc.TabCount = 1 Then
            tc_SelectedIndexChanged(Nothing, Nothing)
        End If

    End Sub

    Private Sub tc_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tc.MouseClick
        'have to Implement own "X" here


        Dim XRIGNTOLEFT As New Point(13, 2)
        Dim XLEFTTORIGHT As New Point(15, 5)
        Dim inotherpart As Boolean

        Dim pt As System.Drawing.Point
        Dim origin As System.Drawing.Point
        Dim rect As System.Drawing.Rectangle
        Dim mxa As Short
        Dim normal_text As TabPage

        pt = e.Location
        ' Tabs 0 and 1 are never closed by clicks. A middle click removes the selected tab without
        ' calling ClearOneTab, and a right click does nothing.
        If tc.SelectedIndex < 2 Then Exit Sub


        If e.Button = Windows.Forms.MouseButtons.Middle Then
            normal_text = tc.TabPages(tc.SelectedIndex)
            tc.TabPages.Remove(normal_text)
        Else
            If e.Button = Windows.Forms.MouseButtons.Right Then

            Else

                rect = tc.GetTabRect(tc.SelectedIndex)

                ' mxa is the distance from the selected tab's right edge to the click. For
                ' example, a tab with Left 100 and Width 120 clicked at X 210 gives mxa 10, which
                ' closes it; a click at X 190 gives 30, which copies to the data display window
                ' when SQLShowDisplayButton is on.
                mxa = rect.Left + rect.Width - e.X

                If mxa < 20 Then
                    normal_text = tc.TabPages(tc.SelectedIndex)

                    ' A tab closed this way is cleared with ClearOneTab, then removed, and a
                    ' garbage collection is forced.
                    Call ClearOneTab(normal_text)

                    tc.TabPages.Remove(normal_text)

                    System.GC.Collect()
                Else
                    If mxa < 40 Then
                        If opt.SQLShowDisplayButton.value Then
                            current_xg = tc.TabPages(tc.SelectedIndex).Tag
                            Call CopyToDataDisplayWindow(Nothing, Nothing)
                        End If
                    End If
                End If

            End If
        End If


    End Sub

End Class
