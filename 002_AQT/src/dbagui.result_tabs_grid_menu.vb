' Drives the result tabs, the grid context menu and the union statements of the query window.
' Selecting a tab in tc sets current_xg and current_grdSel, and the copy, select, sum, print,
' totals and refresh handlers all act on that pair. Each result grid's Tag holds an aqtsqlgridinfo
' with its SQL, database name and query data, which refresh, revert and copy-to-data-window read
' back. Query-builder edits write into QB or Qopt and then call gensql to rebuild the SQL. For
' unions, QBall holds several aqtQB statements and QBAll_current is the 1-based index of the one
' shown; moving between them saves table positions, clears the tabs and calls setgui. The colClick
' flag, set while a column header is pressed, keeps cell-change and double-click handling from
' running.
Partial Class dbagui
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Keeps current_xg and current_grdSel in step with the selected tab, because every grid menu
    ''' handler here reads these two fields. Exceptions are swallowed, so if a step fails the fields
    ''' keep whatever was set before it.
    ''' </summary>
    Private Sub tc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.SelectedIndexChanged
        Try
            Dim tp As TabPage = tc.SelectedTab
            If tp Is Nothing Then
                current_xg = Nothing
                current_grdSel = Nothing
            Else
                ' The tab's Tag holds the grid control, and that grid's own Tag holds the
                ' aqtsqlgridinfo. A tab with no Tag gives Nothing here and clears the selection
                ' helper below.
                current_xg = DirectCast(tp.Tag, Xceed.Grid.GridControl)
                If tp.Tag Is Nothing Then
                    current_grdSel = Nothing
                Else
                    Dim gi As aqtsqlgridinfo = DirectCast(current_xg.Tag, aqtsqlgridinfo)
                    current_grdSel = gi.grdsel
                    ' The status text is the database name in parentheses followed by the SQL
                    ' passed through clean_text with a limit of 200, for example "(sales) select
                    ' ...".
                    statmsg.Text = "(" & gi.grid_dbname & ") " & clean_text(gi.grid_sql, 200)

                End If
                ' The totals check mark follows whether the grid has a total row right now, so
                ' mentotals_Click toggles from the grid's real state.
                mentotals.Checked = (grid_get_total_row(Me.current_xg) IsNot Nothing)

            End If

            ' Tab index 1 is rebuilt on every visit, by build_wherelist and then vwDraw, in that
            ' order.
            If tc.SelectedIndex = 1 Then
                build_wherelist()
                vwDraw()
            End If
            ' Tab 0 can host the SQL editor (see set_viewgrid_checked), so on tabs 0 and 1 the
            ' copy item copies SQL, and from index 2 onward it copies from the grid.
            If tc.SelectedIndex <= 1 Then
                mencopyc.Text = "Copy SQL to Windows clipboard"
            Else
                mencopyc.Text = "Copy grid cell/selection"
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The five ToolStripMenuItem3 to ToolStripMenuItem7 handlers pass modes 0 to 4 in that order
    ''' to open_dbarow.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        open_dbarow(0)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        open_dbarow(1)
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click

        open_dbarow(2)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click

        open_dbarow(3)

    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        open_dbarow(4)
    End Sub
    ''' <summary>
    ''' Passes the mode, this form's db and the current grid to OpenDbarowWindow. When no grid tab
    ''' is selected, current_xg is Nothing.
    ''' </summary>
    Private Sub open_dbarow(ByRef upmoden As Short)

        OpenDbarowWindow(upmoden, db, Me.current_xg, dbarow_Window_GUI, Me, "", False, False)

    End Sub

    Private Sub conXglAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXglAll.Click
        ' The guard is needed because tabs without a grid leave current_grdSel as Nothing.
        If Me.current_grdSel IsNot Nothing Then Me.current_grdSel.SelectAll()

    End Sub
    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        If Me.current_xg.CurrentCell IsNot Nothing Then msg_box(CStr(Me.current_xg.CurrentCell.Value), Me, "", True, True, False, True, Me.current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)

    End Sub
    Private Sub conXgCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgCol.Click
        ' The column is selected through the selection helper, the same object that do_copy_new_xg
        ' and ColSumCells receive, so later copy and sum actions use this selection.
        If Me.current_xg.CurrentColumn IsNot Nothing Then Me.current_grdSel.SelectColumn(Me.current_xg.CurrentColumn)

    End Sub
    Private Sub conXgRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgRow.Click
        If Me.current_xg.CurrentRow IsNot Nothing Then Me.current_grdSel.SelectRow(Me.current_xg.CurrentRow)

    End Sub

    Private Sub conXgCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgCell.Click
        CopyFromGrid()
    End Sub
    Private Sub CopyFromGrid()

        ' When export is disabled for this database, the selection helper is set to the current
        ' cell before do_copy_new_xg runs.
        If opt.DisableExport(db) Then Me.current_grdSel.SetSelectionCurrent()

        do_copy_new_xg(current_xg, statmsg, dbamdi, False, current_grdSel, False, False, False, False, "", Nothing)
    End Sub


    Private Sub SumCellsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SumCellsToolStripMenuItem.Click
        ColSumCells(Me.current_xg, Me.current_grdSel)
    End Sub
    ''' <summary>
    ''' Copies the current grid into a dbadata window. It reuses the linked window when that window
    ''' is not locked, and otherwise asks dbamdi.getform for one. Errors before the On Error Resume
    ''' Next go to errhand and are reported; after it they are ignored.
    ''' </summary>
    Private Sub CopyToDataDisplayWindow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToDataDisplayWindowToolStripMenuItem.Click
        On Error GoTo errhand
        Dim dd As dbadata = Nothing
        Dim caption As String = ""
        Dim sqltext As String
        Dim qdb As AQTDatabase = Nothing
        sqltext = ""
        If current_xg Is Nothing Then
            Return
        End If
        Dim qi As query_info
        Dim gi As aqtsqlgridinfo = DirectCast(current_xg.Tag, aqtsqlgridinfo)
        qi = gi.grid_queryinfo
        qdb = Databases.GetDBWithName(gi.grid_dbname)
        ' The caption is the shortened saved query name if there is one, or else a caption built
        ' from the query info. A non-null qi.qc then overrides both.
        If Len(gi.grid_queryname) > 0 Then
            caption = get_short_queryname(gi.grid_queryname)
        Else
            caption = get_query_caption(qdb, qi, 1, sqltext, "")
        End If
        If qi.qc IsNot Nothing Then
            caption = CStr(qi.qc.GetWindowCaption())
        End If
        If dbug Then
            mod_trace("CopyToDataDisplayWindow", caption, "", "", "", "", "", "", "")
        End If
        ' A locked linked window keeps its data, so in that case a new window is requested instead
        ' of reusing it.
        If dbagui_dbadata IsNot Nothing Then
            If Not dbagui_dbadata.dbadata_locked Then
                dd = dbagui_dbadata
            End If
        End If
        If dd Is Nothing Then
            dd = dbamdi.getform(False, caption, gi.grid_sql, caption, button_id)
        End If
        ' getform can return Nothing; the copy is then abandoned quietly.
        If dd Is Nothing Then
            Return
        End If
        dd.grid_copy_xg(current_xg, gi.q)
        dd.set_gridinfo(gi)
        ' When the new-data-window option is set, this window is marked locked, so the check above
        ' sends the next copy to a fresh window instead of overwriting this one.
        dd.dbadata_locked = opt.newdatawindow.value
        dd.num_parms = ODBCCode.odbc_numparms
        dd.dbadata_dbasql = Nothing
        dd.dbadata_dbagui = Me
        ' Only when linking is on for this database does the window become dbagui_dbadata, the
        ' target that later copies reuse.
        If opt.linkdatawindow(qdb) Then
            dbagui_dbadata = dd
        End If
        dd.more_rows = False
        dd.set_qinfo()
        dd.setcols(gi.q.Columns)
        dd.aqtq = Nothing
        dd.startrow = 1
        dd.sqlsave_entry = gi.grid_history_key
        qdb = Databases.GetDBWithName(gi.grid_dbname)
        dd.setvars(gi.q, qdb, gi.grid_elap, caption, False, "", False, Nothing, False, grid_get_caption(current_xg), Nothing, False, "")
        dd.GridSetOptionsD()
        ' From here on, failures in Show or Activate are ignored instead of reaching errhand.
        On Error Resume Next
        dd.Show()
        dd.Activate()
        Return
errhand:
        err_msg_simple("mencopygrid", Err.Description, "")
    End Sub
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Grid_Print(current_xg)

    End Sub
    ''' <summary>
    ''' Without Shift, a new selection starts at the newly current cell; with Shift held, the
    ''' selection ends there. This is skipped while a column header is pressed, while the grid
    ''' loads, or when there is no current cell.
    ''' </summary>
    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' colClick is set by ColumnManagerRow1_MouseDown and cleared by
            ' ColumnManagerRow1_MouseUp, so header clicks leave the selection alone.
            If colClick Then Return
            Dim xg As Xceed.Grid.GridControl = DirectCast(sender, Xceed.Grid.GridControl)
            If Me.GridLoading Then Return
            If xg.CurrentCell Is Nothing Then Return
            If Me.current_grdSel IsNot Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    current_grdSel.EndSelection()
                Else
                    Me.current_grdSel.StartSel()
                End If

            End If


        Catch ex As Exception
            err_msg_simple("dbasql_new > xg_CurrentCellChanged: ", ex.Message, "")
        End Try
    End Sub
    Private Sub xg_SortedColumnsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Sorting moves rows, so the stored selection is reset rather than left pointing at
            ' old positions.
            If Me.current_grdSel IsNot Nothing Then Me.current_grdSel.ResetSelection()
        Catch
        End Try

    End Sub

    Private Sub mendispres_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mendispres.Click
        set_viewgrid_checked(Not Me.DisplayQueryResultsOnThisWindow)

    End Sub
    ''' <summary>
    ''' changing_checkedstate is True while the menu, the toolbar button and the layout change, and
    ''' it is cleared after the Try block so it resets even if a step throws. When results are shown
    ''' here, the editor ec moves into tab 0; otherwise it moves to panel 2 of sc.
    ''' </summary>
    Private Sub set_viewgrid_checked(ByVal chked As Boolean)
        Try
            Me.changing_checkedstate = True

            Me.DisplayQueryResultsOnThisWindow = chked
            Me.mendispres.Checked = chked
            ModMenuToolBar.butt_setchecked(ts, "viewg", chked)
            If Me.DisplayQueryResultsOnThisWindow Then
                Me.tc.Visible = True
                Me.ec.Parent = tc.TabPages.Item(0)
            Else
                Me.ec.Parent = Me.sc.Panel2
            End If
            tc.Visible = Me.DisplayQueryResultsOnThisWindow
            Me.menrefG.Enabled = Me.DisplayQueryResultsOnThisWindow

            ' Nothing is saved during GUI setup. Showing the grid deletes the stored QBShowGrid
            ' value and hiding it stores "n", so the absence of the value means the grid is shown.
            If Not gui_setting_up Then
                If chked Then
                    Delete_Setting("Zalvitra", "Settings", "QBShowGrid", False)
                Else
                    Save_Setting("Settings", "QBShowGrid", "n", False, False, False)
                End If
            End If
        Catch
        End Try

        Me.changing_checkedstate = False
    End Sub
    ''' <summary>
    ''' Skipped during header clicks, on a grid with no data rows, with no current cell, and when
    ''' the current row is not an Xceed DataRow. A null value shows the cell's NullText.
    ''' </summary>
    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'msgbox current value

        On Error GoTo errhand
        If colClick Then Return
        Dim cecurr As Xceed.Grid.Cell = current_xg.CurrentCell
        If Me.current_xg.DataRows.Count < 1 Then Return
        If cecurr Is Nothing Then Return
        If TypeOf Me.current_xg.CurrentRow IsNot Xceed.Grid.DataRow Then Return
        Dim s As String
        If IsNothing(cecurr.Value) Then
            s = cecurr.NullText
        Else
            s = cecurr.Value.ToString
        End If
        msg_box(s, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Return
errhand:
        err_msg_simple("dbasql_new > xg_MouseDoubleClick: ", Err.Description, "")
    End Sub
    Private Sub ColumnManagerRow1_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
        colClick = True
    End Sub

    Private Sub ColumnManagerRow1_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        colClick = False
    End Sub
    Private Sub menrevert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrevert.Click
        'revert sql to grid
        Dim gi As aqtsqlgridinfo = DirectCast(Me.current_xg.Tag, aqtsqlgridinfo)
        ' Reloads this builder from the FullSQL stored with the current grid, that is, the SQL
        ' that produced the results on screen.
        Me.setgui(db, gi.FullSQL, 0, Nothing, False)
    End Sub

    Private Sub chkAS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAS.CheckedChanged
        On Error GoTo errhand
        ' The option is written into Qopt and the SQL is rebuilt with gensql. Nothing happens
        ' while Qopt is Nothing.
        If Qopt Is Nothing Then Return

        Qopt.useAS = chkAS.Checked
        gensql(db)
        Return
errhand:
        err_msg_simple("chkAS", Err.Description, "")

    End Sub
    ''' <summary>
    ''' Re-runs the current grid's stored SQL with mode "S" into that same grid, which is the last
    ''' argument. The connection is found by the grid's saved database name, and totals are
    ''' re-applied if the totals menu is checked.
    ''' </summary>
    Private Sub RefreshGrid()
        Try
            If Me.current_xg Is Nothing Or Not DisplayQueryResultsOnThisWindow Then Return

            Dim gi As aqtsqlgridinfo = DirectCast(current_xg.Tag, aqtsqlgridinfo)

            Dim db1 As AQTDatabase = get_db(gi.grid_dbname)
            ' get_db gives Nothing when that database is no longer connected; the user is told and
            ' nothing runs.
            If db1 Is Nothing Then
                MsgBox("You are no longer connected to " & gi.grid_dbname)
                Return

            End If

            RunQuery(gi.FullSQL, db1, "S", gi.grid_queryname, gi.grid_querytime, current_xg)
            If Me.mentotals.Checked Then
                grid_show_totals(Me.current_xg, True, True)
            End If

        Catch ex As Exception
            err_msg_simple("dbasql.menref", ex.Message, "")
        End Try
    End Sub
    Private Sub menexport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexport.Click
        ' RunQuery's mode string picks the action: "FP" here for export, "X" in mensynt_Click, and
        ' "S" for runs into a grid. Export stops at once when it is disabled for db.
        If Module1.opt.DisableExport(db) Then Return
        RunQuery(ec.Text, Me.rundb, "FP", queryname, querytime, Nothing)
    End Sub

    Private Sub mensynt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensynt.Click

        RunQuery(ec.Text, Me.rundb, "X", queryname, querytime, Nothing)
    End Sub

    Private Sub menref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menref.Click, menrefG.Click
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Makes the chosen database the run target, updates the toolbar and status labels, and runs
    ''' the editor's SQL against it. The status label turns light green whenever the target differs
    ''' from the form's own db.
    ''' </summary>
    Private Sub menruna_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menruna.DropDownItemClicked
        Dim tsmi As ToolStripMenuItem = DirectCast(e.ClickedItem, ToolStripMenuItem)

        If TypeOf tsmi.Tag Is AQTDatabase Then
            Me.rundb = DirectCast(tsmi.Tag, AQTDatabase)
            rundb_dbname = Me.rundb.name
            If butt_isvis(ts, "runag") Then
                ts.Items("runag").Text = tsmi.Text
            End If
            Me.statdb.Text = tsmi.Text
            If Object.Equals(Me.rundb, db) Then
                Me.statdb.BackColor = Color.Transparent
            Else
                Me.statdb.BackColor = Color.LightGreen
            End If
            RunQuery(Me.ec.Text, Me.rundb, "S", queryname, querytime, Nothing)
        End If

    End Sub
    Private Sub menruna_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menruna.DropDownOpening
        ' The list is rebuilt on every opening, so it matches Databases.Databases at that moment.
        load_databases()
    End Sub
    Public Sub load_databases()
        Try
            Me.menruna.DropDownItems.Clear()
            For Each udb As AQTDatabase In Databases.Databases
                Dim newitem As New ToolStripMenuItem(udb.name)
                ' Each item carries its AQTDatabase in Tag, which menruna_DropDownItemClicked
                ' reads back; the item for the current rundb is checked.
                newitem.Tag = udb
                Me.menruna.DropDownItems.Add(newitem)
                If Object.Equals(udb, Me.rundb) Then
                    newitem.Checked = True
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub num_tables_message()
        ' For 3 tables the text is "There are " followed by format_word("table", 3, False) in
        ' lower case. Exactly one table uses the fixed singular sentence.
        If QB.QTabs.Count <> 1 Then
            statmsg.Text = "There are " & format_word("table", QB.QTabs.Count, False).ToLower & " in the query"
        Else
            statmsg.Text = "There is 1 table in the query"

        End If
    End Sub
    Public Function set_table_name_for_expressions(ByVal sql As String) As String
        ' The length test uses the raw sql, but the cut uses the cleaned text. A 45-character sql
        ' gives "(" plus the first 30 cleaned characters plus "...)"; 30 characters or fewer are
        ' wrapped unchanged.
        If Len(sql) > 30 Then
            Return "(" & Strings.Left(clean_text(sql, 200), 30) & "...)"
        Else
            Return "(" & sql & ")"
        End If

    End Function
    Private Sub menshortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menshortcut.Click
        Try

            Dim k As New dbaShortcutKeys
            k.menuname = windowname
            ' Assumes MdiParent is a dbamdi; otherwise the cast throws and the error is reported
            ' below.
            k.tsCol = DirectCast(MdiParent, dbamdi).MainMenu1.Items
            k.ShowDialog(MdiParent)

        Catch ex As Exception
            err_msg_simple("dbasql > menshortcut_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub txtcomm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcomm.Leave

        ' Leaving the comment box stores its text as QB's leading comments and rebuilds the SQL.
        QB.Comments = get_start_comments(db, txtcomm.Text)
        gensql(db)
    End Sub
    Private Sub btngo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub comexpqb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comexpqb.Click
        EditSQLInQueryBuilder(Nothing)
    End Sub
    ''' <summary>
    ''' Syncs an expression table with SQL from a child builder window; an empty sql is ignored. On
    ''' the first call expression_newtab is Nothing, so a table "(sql)" is added with its tab. Being
    ''' ByRef, the caller gets that QTab back and later calls update it in place.
    ''' </summary>
    Public Sub child_sql_changed(ByVal sql As String, ByRef expression_newtab As QTab, ByVal QBWindow As dbagui)

        Try
            If sql = "" Then Return

            Dim tp As dbaguitab
            If expression_newtab Is Nothing Then
                expression_newtab = QB.AddTable(db, "(" & sql & ")", True)
                newtab(expression_newtab, db, 0, False)
                opt_chgtabs = True
                build_tablist()
            Else
                expression_newtab.Expression = remove_comments_from_start_of_sql(sql)
                expression_newtab.RedoCols()

                ' Updates the name cell of the first xgtabs row whose Tag is this table.
                For Each r As Xceed.Grid.DataRow In xgtabs.DataRows
                    If Object.Equals(r.Tag, expression_newtab) Then
                        r.Cells(0).Value = expression_newtab.TabName
                        Exit For
                    End If
                Next

                tp = expression_newtab.guitab
                If tp IsNot Nothing Then
                    tp.set_info(Me, expression_newtab)
                    tp.set_tabname(expression_newtab.formatted_name, expression_newtab.tabname_quoted, expression_newtab.Correl, Qopt.show_correl_first)
                    tp.loadform()

                End If
            End If

            ' Linking the table to the child window lets comexpedqb_Click focus that window
            ' instead of opening a second one.
            expression_newtab.QBWindow = QBWindow
            gensql(db)
        Catch ex As Exception
            err_msg_simple("child_sql_changed", ex, "")
        End Try

    End Sub
    Public Sub init()
        ' EditSQLInQueryBuilder calls this first, before it sets up the new window.
        parent_window = Nothing
    End Sub

    ''' <summary>
    ''' Works only for an expression table selected in xgtabs. It focuses that table's child window
    ''' while it is still open; otherwise it opens a new builder on the table's SQL.
    ''' </summary>
    Private Sub comexpedqb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comexpedqb.Click
        Try

            If Me.xgtabs.CurrentRow Is Nothing Then Return
            Dim newtab As QTab = DirectCast(Me.xgtabs.CurrentRow.Tag, QTab)
            If newtab Is Nothing Then Return

            If Not newtab.IsExpression Then Return

            If newtab.QBWindow IsNot Nothing Then
                If Not newtab.QBWindow.IsDisposed Then
                    newtab.QBWindow.Focus()
                    Return
                End If
            End If

            EditSQLInQueryBuilder(newtab)
        Catch ex As Exception
            err_msg_simple("comexpedqb_Click", ex, "")
        End Try


    End Sub
    ''' <summary>
    ''' Opens another dbagui whose parent_window is this form and whose parent_QTab is the table
    ''' being edited. With Nothing, the new window starts with empty SQL, which is the case for
    ''' comexpqb_Click.
    ''' </summary>
    Private Sub EditSQLInQueryBuilder(ByVal Expression_QTab As QTab)
        'assume that 'Me' is result window

        Try
            Dim d As dbagui = dbamdi.getguiform(True, True)
            d.init()
            d.db = db
            d.queryname = ""
            d.querytime = ""
            d.query_read_only = False
            d.dbname = Me.db.name
            d.dbasql_form = Nothing
            d.parent_window = Me
            d.parent_QTab = Expression_QTab
            Dim sql As String
            If Expression_QTab Is Nothing Then
                sql = ""
            Else
                sql = Expression_QTab.Expression
            End If
            d.query_source = "QB"
            d.viewowner = ""
            d.setgui(db, sql, 0, Nothing, False)
            d.Show()
            d.Activate()
        Catch ex As Exception
            err_msg_simple("EdSQLinQB", ex.Message, "")
        End Try
    End Sub


    Private Sub mentotals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mentotals.Click
        'show totals
        Try
            ' The check is flipped before grid_show_totals, so the grid follows the new state.
            Me.mentotals.Checked = Not Me.mentotals.Checked
            grid_show_totals(Me.current_xg, Me.mentotals.Checked, True)
        Catch
        End Try

    End Sub
    Private Sub menrename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrename.Click

        'rename tab

        Try
            Dim tp As TabPage
            If tc.SelectedTab Is Nothing Then Return
            tp = tc.SelectedTab
            ' The cleaned tab text goes to the dialog through dbarename_file, and the result is
            ' read back from the same field into the tab text via set_tabcontrol_button_name.
            Dim n As String = remove_last_char(tp.Text, "x")
            dbarename_file = n.Trim
            dbarename.Text = "Rename Tab"
            dbarename.ShowDialog()
            tc.SelectedTab.Text = set_tabcontrol_button_name(dbarename_file)
        Catch ex As Exception
            err_msg_simple("dbagui > RenameTab: ", ex.Message, "")
        End Try
    End Sub
    Private Sub chkQualCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkQualCol.CheckedChanged
        On Error GoTo errhand
        If Qopt Is Nothing Then Return

        Qopt.QualCol = chkQualCol.Checked
        gensql(db)
        Return
errhand:
        err_msg_simple("chkQualCol", Err.Description, "")

    End Sub

    Private Sub txtfetch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfetch.TextChanged
        ' Every keystroke rebuilds the SQL: txtfetch sets QB.EndBit and txtinitial sets QB.SelBit.
        QB.EndBit = txtfetch.Text
        gensql(db)
    End Sub

    Private Sub txtinitial_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtinitial.TextChanged
        QB.SelBit = txtinitial.Text
        gensql(db)
    End Sub
    Private Sub menrownum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrownum.Click
        'toggle row headers
        Try
            If current_xg IsNot Nothing Then
                current_xg.RowSelectorPane.Visible = Not current_xg.RowSelectorPane.Visible
            End If
        Catch
        End Try

    End Sub

    Private Sub ConGrid_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConGrid.Opening
        Try
            If Me.current_xg IsNot Nothing Then
                ' The check marks are synced with the current grid just before the context menu
                ' shows.
                menrownum.Checked = Me.current_xg.RowSelectorPane.Visible
                mengby.Checked = grid_get_groupby_box(current_xg).Visible
            End If
        Catch
        End Try
    End Sub
    Private Sub tc_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tc.DrawItem
        ' Tab headers are owner-drawn with tcfont; mouse move refreshes the tooltip, and mouse
        ' leave resets the images and hides it.
        TabControl_DrawButton(tc, e, tcfont)

    End Sub

    Private Sub tp_MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tc.MouseMove
        TabControl_MouseMove(tc, ToolTip1)

    End Sub

    Private Sub tc_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.MouseLeave
        TabControl_ResetImages(tc, Nothing)
        ToolTip1.Hide(Me)
    End Sub
    Public Sub save_msg(ByVal fname As String, ByVal HasBeenUpLoadedToRepository As Boolean)
        statmsg.Text = "Note: query saved to " & fname

        ' The repository flag picks the wording, adding "DL file" when the query has been
        ' uploaded.
        If HasBeenUpLoadedToRepository Then
            statmsg.Text = "Note: query saved to DL file " & fname
        Else
            statmsg.Text = "Note: query saved to " & fname
        End If
    End Sub

    Public Sub SetSQL_unused(ByVal insql As String, ByVal db As AQTDatabase)

        QBall = New aqtQBall

        ' Splits insql at its unions into a new QBall and then shows statement 1; menunion's
        ' visibility follows ralmevel.
        splitsql_union(insql, db, QBall, Qopt, "", False, 0, 0)


        QBAll_current = 1
        Dim curr_qb As aqtQB = GetQB(QBAll_current)
        setgui(curr_qb)

        menunion.Visible = ralmevel
    End Sub
    Public Function GetQB(ByVal queryno As Short) As aqtQB
        ' queryno is 1-based, matching QBAll_current.
        Return QBall.GetQB(queryno)

    End Function

    Private Sub menunnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunnext.Click
        'next union
        If QBAll_current >= QBall.NumQBs() Then Return
        ' Positions are saved before the index changes, so they are stored against the statement
        ' being left.
        SaveTablePositions()
        QBAll_current += 1
        UnionMoveLeftRight(QBAll_current)

    End Sub

    Private Sub menunprev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunprev.Click
        'previous statement
        If QBAll_current <= 1 Then Return
        SaveTablePositions()
        QBAll_current -= 1
        UnionMoveLeftRight(QBAll_current)

    End Sub
    ''' <summary>
    ''' The order is: clear the tabs, load the statement with setgui, then call the tab-change
    ''' handler directly with Nothing arguments.
    ''' </summary>
    Private Sub UnionMoveLeftRight(ByVal Select_number As Short)
        QBAll_current = Select_number
        ClearTabsFromDisplay()
        Dim curr_qb As aqtQB = GetQB(QBAll_current)
        setgui(curr_qb)
        SSTab_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub menunrem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunrem.Click
        Try
            ' The last remaining statement cannot be removed. After a removal the index steps back
            ' if it now points past the end: removing 3 of 3 leaves statement 2 of 2 shown.
            If QBall.NumQBs = 1 Then
                MsgBox("Cannot remove last statement")
                Return
            End If
            ClearTabsFromDisplay()
            QBall.RemoveQB(QBAll_current)
            If QBAll_current > QBall.NumQBs Then QBAll_current -= 1
            Dim curr_qb As aqtQB = GetQB(QBAll_current)
            setgui(curr_qb)
        Catch
        End Try


    End Sub

    Private Sub menunadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunadd.Click
        'add statement.

        Try
            ' Adds an empty statement at the end and shows it. If setgui leaves it with no tables
            ' while other statements exist, it is removed and the earlier index is restored; for
            ' example, with 2 statements and 1 current, statement 3 is added, removed, and 1 is
            ' shown again.
            Dim tempcurr As Integer = QBAll_current
            ClearTabsFromDisplay()
            Dim newQB As New aqtQB
            newQB.InterpretSQL(db, "", False)
            QBall.AddQB(newQB, 0, 0)
            QBAll_current = QBall.NumQBs
            newQB = GetQB(QBAll_current)

            setgui(newQB)
            If newQB.QTabs.Count = 0 And QBall.NumQBs > 1 Then
                QBall.RemoveQB(QBAll_current)
                QBAll_current = tempcurr
                newQB = GetQB(QBAll_current)

                setgui(newQB)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' The union controls appear only when there is more than one statement. For statement 2 of 3,
    ''' both arrows are enabled and the label reads "Statement 2 of 3"; for statement 1 of 2, only
    ''' the right arrow is enabled.
    ''' </summary>
    Private Sub SetUnionButts(ByVal queryno As Short)
        Try
            If QBall Is Nothing Then Return
            Dim bUnion As Boolean = (QBall.NumQBs() > 1)

            ModMenuToolBar.butt_setvis(ts, "right", bUnion)
            ModMenuToolBar.butt_setvis(ts, "left", bUnion)
            ModMenuToolBar.butt_setvis(ts, "union", bUnion)
            Me.btnUnDel.Enabled = bUnion
            scunion.Panel2Collapsed = Not bUnion
            If bUnion Then
                ModMenuToolBar.butt_setenabled(ts, "right", queryno < QBall.NumQBs())
                ModMenuToolBar.butt_setenabled(ts, "left", queryno > 1)

                menunprev.Enabled = (queryno > 1)
                menunnext.Enabled = (queryno < QBall.NumQBs())
                statunion.Visible = True
                statunion.Text = "Statement " & CStr(queryno) & " of " & CStr(QBall.NumQBs())
            Else
                statunion.Visible = False
            End If

        Catch

        End Try

    End Sub

End Class
