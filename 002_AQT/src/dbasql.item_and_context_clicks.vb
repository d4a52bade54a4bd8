' Routes toolbar, menu and context-menu clicks of the SQL editor form to their handlers, and
' prepares the result-grid context menu. Toolbar and edit-menu items carry a string key in their
' Tag, and the ItemClicked handlers pass that key to item_clicked. item_clicked first deals with a
' grid copy and with unsaved changes, then offers the key to edit_item_clicked, and otherwise
' dispatches it through a Select Case. The grid context-menu handlers share current_xg and
' current_grdSel, so these must point at the active grid before they run. Every row-editing item
' goes through open_dbarow, each with a different DBAROW.UPDATE_MODE.
Partial Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a key string into an action. itemtag is read only by the "pause" case and by keys that
    ''' start with "table". A runtime error anywhere jumps to oops, which reports the key instead of
    ''' raising the error.
    ''' </summary>
    Private Sub item_clicked(ByVal itemkey As String, Optional ByVal itemtag As String = "")

        On Error GoTo oops
        ' A Nothing key ends the click with no action. An empty key falls through to Case Else,
        ' which shows no message for it.
        If itemkey Is Nothing Then Exit Sub
        Dim indx As Short
        Dim menuitem2 As ToolStripSplitButton
        ' When the data view is hidden, focus is treated as the editor. The grid branch is then
        ' skipped and the copy key goes on to edit_item_clicked.
        If itemkey.toLower = "copy" Then
            If Not showdata Then
                object_with_focus = ec
            End If
            If TypeOf object_with_focus Is Xceed.Grid.GridControl Then
                Dim ucrx As Boolean = False
                If opt.DisableExport(db) Then current_grdSel.SetSelectionCurrent()
                ' Returning here stops a grid copy from also reaching the edit plugin and the
                ' Select below.
                do_copy_new_xg(current_xg, statsql, dbamdi, ucrx, current_grdSel, False, False, False, False, "", Nothing)
                Return
            End If
        End If

        ' This match is case-sensitive, unlike the Select below. If check_file_save returns True,
        ' menclear is never reached.
        If itemkey = "cancel" Then
            If check_file_save() Then Exit Sub
        End If

        'ignore if edit plugin applies
        If edit_item_clicked(db, ec, itemkey, statsql, comabort, abortbutton, Me) Then Exit Sub

        ' The keys are lower-cased for matching, but the prefix tests in Case Else use the
        ' original itemkey.
        Select Case itemkey.ToLower()
            Case "viewg"
                mendata_Click(mendata, New EventArgs)
            Case "viewl"
                ' Cycles listboxpos through 0, 1, 2. For example, 2 becomes 3, which wraps to 0.
                ' While data is shown, 0 is replaced by 1, so the cycle becomes 1, 2, 1.
                indx = listboxpos + 1
                If indx >= 3 Then indx = 0
                If showdata And indx = 0 Then indx = 1
                menlistbox_Click(indx)
            Case "help"
                menhelp_Click(menhelp, New EventArgs)
            Case "conn"
                menconn_Click(menconn, New EventArgs)
            Case "reconn"
                menreconnect_Click(menreconnect, New EventArgs)
            Case "cancel"
                menclear_Click(menclear, New EventArgs)
            Case "table"
                'this is a dropdown button
                menuitem2 = CType(ts.Items(itemkey), ToolStripSplitButton)
                ' On a split button, only the main part runs the action. A click on the arrow does
                ' nothing here.
                If menuitem2.ButtonPressed Then
                    mennewtab_Click(mennewtab, New EventArgs)
                End If
            Case "cut"
                mencut_Click(mencut, New EventArgs)
            Case "paste"
                menpastepos_Click(menpastepos, New EventArgs)
            Case "save"
                mensave_Click(mensave, New EventArgs)
            Case "saveas"
                mensaveas_Click(mensaveas, New EventArgs)
            Case "open"
                'this is a dropdown button
                menuitem2 = CType(ts.Items(itemkey), ToolStripSplitButton)
                If menuitem2.ButtonPressed Then
                    menget_Click(menget, New EventArgs)
                End If
            Case "history"
                menhist_Click(menhist, New EventArgs)
            Case "run"
                RunSQL()
            Case "explain"
                menexpl_Click(Nothing, Nothing)
            Case "reset"
                reset_sql()
            Case "sql"
                menanother_Click(menanother, New EventArgs)
            Case "sum"
                menrows_Click(menrows, New EventArgs)
            Case "distinct"
                mendistinct_Click(mendistinct, New EventArgs)
            Case "analcol"
                menanal_Click(menanal, New EventArgs)
            Case "dupcol"
                mendup_Click(mendup, New EventArgs)
            Case "export"

                menfile_Click(menfile, New EventArgs)
            Case "query"
                mengui_Click(mengui, New EventArgs)
            Case "search"
                filter_table()
            Case "rownum"
                menline_Click(menline, New EventArgs)
            Case "anal"
                menuitem2 = CType(ts.Items(itemkey), ToolStripSplitButton)
                ' The main part of this split button only opens its own dropdown list.
                If menuitem2.ButtonPressed Then
                    menuitem2.ShowDropDown()
                End If
            Case "book"
                menbook_Click(menbook, New EventArgs)
            Case "db2"
                mendb2_Click(mendb2, New EventArgs)
            Case "selcurrent"
                menrunc_Click(menrunc, New EventArgs)
            Case "abort"
                ' The message comes from abortbutton.Tag and falls back to comabort.Tag when that
                ' is empty. abortddl and pause are set only after AbortQuery returns.
                Dim abort_message As String = ""
                If abortbutton.Tag IsNot Nothing Then abort_message = CStr(abortbutton.Tag)
                If abort_message = "" Then abort_message = CStr(comabort.Tag)
                AbortQuery(db, abort_message)
                abortddl = True
                pause = True
            Case "pasteall"
                menpasteall_Click(menpasteall, New EventArgs)
            Case "changefont"
                ' Opens the options dialog modally on its syntax tab for the current database.
                opt_flag = "N"
                dbaoptions.start_tab = "synt"
                dbaoptions.db = db
                dbaoptions.ShowDialog()
            Case "convertlf"
                mencr_Click(mencr, New EventArgs)
            Case "dbslist"
                'menubutton sql dd
                Dim newdb As AQTDatabase = Databases.GetDBWithName(ts.Items("dbslist").Text)
                ' The target database is looked up by the text currently shown on the dbslist
                ' item.
                set_database(newdb)
            Case "chart"
                chart_sql()
            Case "summary"
                SummarizeData()
            Case "pause"
                PauseQuery(itemtag)
            Case "rewrite"
                edit_format(db, ec, True, False)
                If opt.SQL_HighlightTableCols(db) Then HighlightTableCols(True)
            Case "allcols"
                edit_format(db, ec, True, True)
            ' Accepted but does nothing, which keeps this key out of the unknown-item message.
            Case "mrowsl"
            Case "up"
                Dim li As Integer, tx As String, newtx As String
                li = ec.CurrentLine
                If li > 1 Then
                    ' doing_line_move stays True across both replacements, so other code can tell
                    ' these edits apart from typing.
                    doing_line_move = True
                    tx = ec.GetLineText(ec.CurrentLine)
                    newtx = ec.GetLineText(ec.CurrentLine - 1)
                    ec.SelectLine(ec.CurrentLine)
                    ec.SelectedText = newtx
                    ec.SelectLine(ec.CurrentLine - 1)
                    ec.SelectedText = tx
                    doing_line_move = False
                End If
            Case "down"
                Dim li As Integer, tx As String, newtx As String
                li = ec.CurrentLine
                ' The last line has nothing below it, so the swap runs only while CurrentLine is
                ' below ec.Lines.Length.
                If li < ec.Lines.Length Then
                    doing_line_move = True
                    tx = ec.GetLineText(ec.CurrentLine)
                    newtx = ec.GetLineText(ec.CurrentLine + 1)
                    ec.SelectLine(ec.CurrentLine)
                    ec.SelectedText = newtx
                    ec.SelectLine(ec.CurrentLine + 1)
                    ec.SelectedText = tx
                    doing_line_move = False
                End If

            Case "intelli"
                UseIntellisense = Not UseIntellisense
                butt_setchecked(tsed, "intelli", UseIntellisense)
            Case "blocksel"
                blocksel()
            Case Else
                ' Keys such as "open3" open recent query 3. Val returns 0 when no number follows
                ' the prefix. Keys starting with "table" pass itemtag to change_table. Any other
                ' non-empty key produces a message only when ralmevel is True.
                If Mid(itemkey, 1, 4) = "open" Then
                    ShowRecentQuery(CInt(Val(Mid(itemkey, 5))))
                ElseIf Mid(itemkey, 1, 5) = "table" Then
                    change_table(itemtag)
                ElseIf itemkey <> "" And ralmevel Then
                    MsgBox("Unknown item: " + itemkey)
                End If
        End Select

        Exit Sub
oops:
        ' The error report includes the key that was being handled.
        err_msg_simple("dbasql_new item_clicked", Err.Description, itemkey)

    End Sub

    Private Sub CustomizeColorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mencust.Click
        Try
            ' Any failure to open the editor's formats dialog is reported in a message box instead
            ' of being raised.
            ec.ShowFormatsCustomizationDialog()
        Catch ex As Exception
            MsgBox("Unable to start the configurator. " + ex.Message)
        End Try
    End Sub

    Private Sub cmsql_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsql.ItemClicked
        ' The item's Tag holds the key that item_clicked dispatches on.
        item_clicked(CStr(e.ClickedItem.Tag))
    End Sub

    Private Sub menw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menw.Click
        On Error GoTo oops
        ' Does nothing unless check_database succeeds. The error report includes the number of
        ' tabs in QB.
        If Not check_database() Then Exit Sub
        show_where_dialog()
        Exit Sub
oops:
        err_msg_simple("menw_click", Err.Description, QB.QTabs.Count.ToString)
    End Sub

    ''' <summary>
    ''' Parses the whole editor text into QB, then passes QB and its options to the where-clause
    ''' dialog through that form's fields. After the modal dialog closes, the result comes back
    ''' through pass_where_return and pass_where_sql.
    ''' </summary>
    Private Sub show_where_dialog()
        Dim lc_line_count As Integer

        Try

            lc_line_count = ec.Lines.Length
            ' The line count covers every editor line, so the whole text is parsed.
            parse_sql(lc_line_count, "")
            If QB Is Nothing Then
                MsgBox("Cannot find a query in your SQL", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Reset before the dialog is shown.
            pass_where_action = "n"
            dbawhere.db = db
            dbawhere.optsql_sortcols = cols_sorted > 0
            dbawhere.fgui = Nothing
            dbawhere.fsql = Me
            dbawhere.groupquery = QB.GroupBy
            dbawhere.QB = QB
            dbawhere.QOpt = QB.Qopt

            dbawhere.ShowDialog()
            If pass_where_return Then
                ' The returned SQL is inserted at the caret rather than replacing any text.
                ec.InsertText(ec.CurrentLine, ec.CurrentColumn, pass_where_sql)
            End If
        Catch ex As Exception
            err_msg_simple("show_where", ex.Message, "")

        End Try
    End Sub

    ''' <summary>
    ''' An item with the text LSTMENU inserts the table list. Any other item's text is a template in
    ''' which replace_colon inserts the formatted column name.
    ''' </summary>
    Private Sub cmlstcol_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmlstcol.ItemClicked
        If e.ClickedItem.Text = LSTMENU Then
            get_tlist(chktabid.Checked)
            addcolname_new(tlist)
            Exit Sub
        End If

        Dim d As String
        Dim d2 As String
        d = format_col_name(db, lstcol.Text, False, False)
        ' Adds the table id only when the box is checked and the id is not empty. For example, id
        ' "t" and formatted column d give "t." + d.
        If txttabid.Text <> "" And chktabid.CheckState = CheckState.Checked Then
            d = txttabid.Text + "." + d
        End If
        d2 = replace_colon(e.ClickedItem.Text, d)
        addcolname_new(d2)
    End Sub

    Private Sub cmtabs_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmtabs.ItemClicked
        ' Items whose Tag is not a QTab are ignored.
        If Not TypeOf e.ClickedItem.Tag Is QTab Then Exit Sub
        Dim tb As QTab

        'called with -pick button
        tb = CType(e.ClickedItem.Tag, QTab)

        If display_table_mode Then
            display_tab(tb.TabName)
        Else
            ' In column mode, the table switches only if its columns were loaded successfully.
            If get_cols_for_table(tb, False) Then
                lsttab.Text = tb.TabName
                change_table(tb, tb.Correl)
            End If
        End If
    End Sub

    Private Sub menedkeywords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menedkeywords.Click
        edit_file(sql_keywords_file, Nothing)
    End Sub

    Private Sub menreloadkey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menreloadkey.Click
        load_keywords()
    End Sub

    Private Sub menedit_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menedit.DropDownItemClicked
        item_clicked(CStr(e.ClickedItem.Tag))
    End Sub

    Private Sub statsql_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statsql.TextChanged
        set_toolstrip_color(statsql)
        ' statsqlheight caches the last height, so the form is re-laid out only when the status
        ' text changes the control's height.
        If statsqlheight <> statsql.Height Then
            statsqlheight = statsql.Height
            form_resize()
        End If
    End Sub

    Private Sub menconn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menconn.Click
        dbamdi.database_connect(Nothing, False, False)
    End Sub

    Private Sub menprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menprint.Click
        ec.PrintPreview()
    End Sub

    ''' <summary>
    ''' Public, so it can reapply the stored font and colour settings to the editor from outside
    ''' this form.
    ''' </summary>
    Public Sub apply_syntax_colors()
        init_ec_FontColours(ec, sql_fontname, sql_fontsize, sql_fontbold, db)
    End Sub

    ''' <summary>
    ''' Cancels the menu when no grid is active. Otherwise every item follows whether the grid has
    ''' rows, except five items that stay enabled even on an empty grid. The update items are hidden
    ''' when the grid's database has allow_update = 2 or is in read-only mode. They stay visible
    ''' when that database is not found. Exceptions are swallowed so the menu can still open.
    ''' </summary>
    Private Sub ConGrid_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConGrid.Opening
        Try
            If current_xg Is Nothing Then
                e.Cancel = True
            End If
            If Not current_xg Is Nothing Then
                Dim has_rows As Boolean
                has_rows = current_xg.DataRows.Count > 0

                For Each item As ToolStripItem In ConGrid.Items
                    item.Enabled = has_rows
                Next
                mennewrow.Enabled = True
                mencopygrid.Enabled = True
                menrevert.Enabled = True
                menrename.Enabled = True
                menref.Enabled = True
            End If

            Dim has_hidden_col As Boolean = False
            Dim z As aqtsqlgridinfo = Nothing
            If Not current_xg Is Nothing Then
                menrownum.Checked = current_xg.RowSelectorPane.Visible
                mengby.Checked = grid_get_groupby_box(current_xg).Visible
                ' Assumes the grid's Tag holds an aqtsqlgridinfo.
                z = CType(current_xg.Tag, aqtsqlgridinfo)
                If Not z.hidden_cols Is Nothing Then ' show unhide col if there are any hidden
                    has_hidden_col = z.hidden_cols.Count > 0
                End If
            End If
            menunhidecol.Enabled = has_hidden_col

            Dim upd_allowed As Boolean = True
            If z IsNot Nothing Then
                Dim grid_db As AQTDatabase = Databases.GetDBWithName(z.grid_dbname)
                If grid_db IsNot Nothing Then
                    If grid_db.allow_update = 2 Or opt.readonlymode(grid_db) Then
                        upd_allowed = False
                    End If
                End If
            End If
            ToolStripMenuItem4.Visible = upd_allowed
            ToolStripMenuItem5.Visible = upd_allowed
            ToolStripMenuItem6.Visible = upd_allowed
            mennewrow.Visible = upd_allowed
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the row window against the database that produced the grid, named in its Tag. The
    ''' local db hides the form's db field inside this method.
    ''' </summary>
    Private Sub open_dbarow(ByRef upmoden As Short)

        Dim zunht As aqtsqlgridinfo
        Dim db As AQTDatabase

        zunht = CType(current_xg.Tag, aqtsqlgridinfo)
        db = Databases.GetDBWithName(zunht.grid_dbname)
        OpenDbarowWindow(upmoden, db, current_xg, dbarow_Window_SQL, Me, "", False, False)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menshowrow.Click
        ' Each of these handlers differs only in the update mode passed to open_dbarow.
        Dim lc_upmode As Short = DBAROW.UPDATE_MODE.OPEN
        open_dbarow(lc_upmode)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim j As Short = DBAROW.UPDATE_MODE.UPDATE
        open_dbarow(j)
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Dim j As Short = DBAROW.UPDATE_MODE.DELETE
        open_dbarow(j)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Dim j As Short = DBAROW.UPDATE_MODE.ADD
        open_dbarow(j)
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mennewrow.Click
        Dim j As Short = DBAROW.UPDATE_MODE.NEW_BLANK
        open_dbarow(j)
    End Sub
    Private Sub conXgAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXglAll.Click
        If Not current_grdSel Is Nothing Then current_grdSel.SelectAll()
    End Sub

    Private Sub conXgCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgCol.Click
        If Not current_xg.CurrentColumn Is Nothing Then current_grdSel.SelectColumn(current_xg.CurrentColumn)
    End Sub

    Private Sub conXgRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgRow.Click
        If Not current_xg.CurrentRow Is Nothing Then
            current_grdSel.SelectRow(CType(current_xg.CurrentRow, Xceed.Grid.DataRow))
        End If
    End Sub

    Private Sub conXgCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conXgCell.Click
        If opt.DisableExport(db) Then current_grdSel.SetSelectionCurrent()
        ' Same copy path as the "copy" key. The only difference is that ucrx is always False here.
        do_copy_new_xg(current_xg, statsql, dbamdi, False, current_grdSel, False, False, False, False, "", Nothing)
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Dim tx As String
        ' Shows the current cell's value in the shared message box, linked to the grid.
        If Not current_xg.CurrentCell Is Nothing Then
            tx = CStr(current_xg.CurrentCell.Value)
            msg_box(tx, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Grid_Print(current_xg)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for grids it has been attached to. It is skipped
    ''' during column clicks and while a grid loads. With Shift held, the selection ends at the new
    ''' cell; otherwise a new selection starts there. Selection info is refreshed in both cases.
    ''' </summary>
    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If colClick Then Exit Sub
            Dim xg As Xceed.Grid.GridControl
            xg = CType(sender, Xceed.Grid.GridControl)
            If GridLoading Then Exit Sub
            If xg.CurrentCell Is Nothing Then Exit Sub
            If Not current_grdSel Is Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    current_grdSel.EndSelection()
                Else
                    current_grdSel.StartSel()
                End If
            End If
            ShowSelectionInfo(xg, current_grdSel)
        Catch ex As Exception
            err_msg_simple("dbasql_new > xg_CurrentCellChanged: ", ex.Message, "")
        End Try
    End Sub
End Class
