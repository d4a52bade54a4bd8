' Menu, context-menu and tab handlers for the query form's result area, where each query result
' lives in its own tab holding an Xceed grid. get_display_grid creates the tab and grid, and
' setup_new_grid attaches a GridSelection and an aqtsqlgridinfo record as the grid's Tag.
' tcgrid_SelectedIndexChanged then publishes the selected tab's grid and selection into current_xg
' and current_grdSel. The copy, sum, chart and data-window commands all work on those two shared
' fields, so they depend on that handler having run for the visible tab.
Imports System.ComponentModel
Imports Xceed.Grid

Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    Private Sub SumCellsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ModGrid.ColSumCells(current_xg, current_grdSel)
    End Sub

    Private Sub CopyCellValueToSQLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyCellValueToSQLToolStripMenuItem.Click
        CopyCellValuesToSQL()
    End Sub
    ''' <summary>
    ''' Builds a comma-separated list of SQL literals from the selected cells, row by row and then
    ''' left to right, and pastes it into the editor. For example, rows 0 to 1 and columns 0 to 1
    ''' holding 5, 6, null and 8 give "5,6,NULL,8" once the trailing comma is removed.
    ''' </summary>
    Private Sub CopyCellValuesToSQL()
        Dim tl As String
        Dim ftype As Short
        Dim row As Integer
        Dim col As Long
        Dim newcol As Integer
        Dim cols As Xceed.Grid.Collections.ReadOnlyDataRowList
        Dim rw As Xceed.Grid.DataRow
        Dim endcellcol As Long
        Dim cell As Xceed.Grid.Cell
        Dim v As String
        Dim n As Short
        Dim isstart As Boolean
        Dim force_literal As Boolean

        Try
            If current_grdSel Is Nothing Then Exit Sub
            ' When export is disabled, SetSelectionCurrent is applied to the selection before any
            ' cells are read.
            If opt.DisableExport(db) Then current_grdSel.SetSelectionCurrent()

            If current_grdSel.GetStartRow < 0 Then
                MsgBox("Select some cells first", vbInformation)
                Return
            End If
            col = current_grdSel.GetStartCol
            endcellcol = current_grdSel.GetEndCol
            ' Rows are taken in their current sorted order, so selection row indexes match what
            ' the user sees.
            cols = current_xg.GetSortedDataRows(True)
            tl = ""
            For row = current_grdSel.GetStartRow To current_grdSel.GetEndRow
                For newcol = col To endcellcol
                    ' The column type comes from the aqtcolinfo stored in the column Tag. The
                    ' column is looked up by displayable index, so reordered columns still map to
                    ' the on-screen position.
                    ftype = CShort(Val(CType(current_xg.Columns.GetColumnAtDisplayableIndex(newcol).Tag, aqtdbinterface.aqtcolinfo).coltype))
                    rw = cols.Item(row)
                    cell = rw.Cells(current_xg.Columns.GetColumnAtDisplayableIndex(newcol).Index)
                    If cell.Value Is Nothing Then
                        v = "NULL"
                    Else
                        n = 0
                        isstart = False
                        force_literal = False
                        ' format_literal quotes or formats the display text according to the
                        ' column type. Its n, isstart and force_literal arguments are reset for
                        ' each cell.
                        v = format_literal(db, cell.GetDisplayText, ftype, n, isstart, force_literal, False, "", False)
                        If db.aqt_type = "O" And ftype = aqtdbinterface.aqtfieldtype.ORA_DATE Then
                            ' For Oracle date columns the formatted text is replaced by a date
                            ' expression built from the raw cell value.
                            v = ODBCCode.format_date_todate(db, cell.Value, True)
                        End If
                    End If
                    tl = tl & v & ","
                Next newcol
            Next row
            tl = remove_last_char(tl, ",")
            do_paste_Net(tl, True)
            ' Clearing lastinsert after the paste resets any recorded insert position.
            lastinsert = ""
        Catch ex As Exception
            err_msg_simple("dbasql_new > CopyCellValuesToSQL: ", ex.Message, "")
        End Try
    End Sub

    Private Sub CopyColumnNameToSQLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyColumnNameToSQLToolStripMenuItem.Click
        CopyColNamesToSQL()
    End Sub

    Private Sub CopyColNamesToSQL()
        Dim tl As String
        Dim col As Int16

        Try
            If current_grdSel.GetStartCol < 0 Then Return
            ' A single selected column takes the title of the grid's current column instead of
            ' reading the selection.
            If current_grdSel.GetStartCol = current_grdSel.GetEndCol Then
                tl = current_xg.CurrentColumn.Title
            Else
                tl = ""
                ' Several columns are joined as "A, B, C" in on-screen order, each mapped through
                ' its displayable index to its real index.
                For col = current_grdSel.GetStartCol To current_grdSel.GetEndCol
                    If tl <> "" Then tl &= ", "
                    tl &= current_xg.Columns(current_xg.Columns.GetColumnAtDisplayableIndex(col).Index).Title
                Next col
            End If
            addcolname_new(tl)
        Catch ex As Exception
            err_msg_simple("dbasql_new > CopyColNamesToSQL: ", ex.Message, "")
        End Try


    End Sub

    ''' <summary>
    ''' Copies the current result grid into a separate data display window, together with its query
    ''' info, SQL, timing and history key.
    ''' </summary>
    Private Sub CopyToDataDisplayWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mencopygrid.Click

        On Error GoTo Handler
        Dim dbag As dbadata = Nothing
        Dim qname As String = ""
        Dim newdb As AQTDatabase
        Dim sesstext As String
        Dim button_caption As String
        Dim grid_caption As String
        Dim aqtinfo As aqtsqlgridinfo
        Dim qinfo As query_info

        sesstext = ""
        newdb = Nothing
        If current_xg Is Nothing Then Exit Sub

        aqtinfo = current_xg.Tag
        qinfo = aqtinfo.grid_queryinfo
        qinfo.DoingRefresh = False

        ' The caption comes from the stored query name if there is one, otherwise from the query
        ' info. A caption set on the grid itself takes priority over both.
        If Len(aqtinfo.grid_queryname) > 0 Then
            'get query name - from grid
            qname = get_short_queryname(aqtinfo.grid_queryname)
        Else
            qname = get_query_caption(newdb, qinfo, 1, sesstext, "")
        End If
        button_caption = GetCurrentTabCaption()

        grid_caption = grid_get_caption(current_xg)
        If grid_caption <> "" Then qname = grid_caption

        ' A linked data window is reused only while it is unlocked. Otherwise getform supplies an
        ' existing or new window.
        If Not dbasql_dbadata Is Nothing Then
            If Not dbasql_dbadata.dbadata_locked Then dbag = dbasql_dbadata
        End If
        If dbag Is Nothing Then
            dbag = dbamdi.getform(False, qname, aqtinfo.grid_sql, button_caption, button_id)         'Get existing or new data window
        End If
        If dbag Is Nothing Then Exit Sub
        If Not qinfo Is Nothing Then qinfo.sql = aqtinfo.grid_sql
        dbag.grid_copy_xg(current_xg, aqtinfo.q)
        dbag.dbadata_locked = opt.newdatawindow.value       'lock the data window (so the next mencopygrid starts a new window)
        dbag.set_gridinfo(aqtinfo)
        dbag.num_parms = odbc_numparms
        dbag.dbadata_dbasql = Me
        dbag.dbadata_dbagui = Nothing
        ' When data windows are linked, this window becomes the target of the next copy.
        If opt.linkdatawindow(newdb) Then dbasql_dbadata = dbag
        dbag.more_rows = False
        dbag.set_qinfo()
        If Not aqtinfo.q Is Nothing Then dbag.setcols(aqtinfo.q.Columns)

        dbag.aqtq = Nothing
        dbag.startrow = 1
        dbag.sqlsave_entry = aqtinfo.grid_history_key

        newdb = Databases.GetDBWithName(aqtinfo.grid_dbname)
        dbag.setvars(aqtinfo.q, newdb, aqtinfo.grid_elap, qname, False, "", False, Nothing, False, grid_get_caption(current_xg), Nothing, False, "")

        dbag.GridSetOptionsD()
        ' Errors raised by showing or activating the window are ignored instead of going to
        ' Handler.
        On Error Resume Next
        dbag.Show()
        dbag.Activate()
        Exit Sub

Handler:
        err_msg_simple("mencopygrid", Err.Description, "")
    End Sub

    Private Sub menchart_Click(sender As Object, e As EventArgs) Handles menchart.Click
        chart_sql()

    End Sub

    ''' <summary>
    ''' Splits the editor text into statements and collects them until the first statement that
    ''' isaqtcomm rejects, including that statement. For example, a leading tool command followed by
    ''' a SELECT yields both, joined by a line break, and the loop stops after the SELECT.
    ''' </summary>
    Private Sub chart_sql()
        Dim sql As String = ""
        Dim dummy As String = ""
        Dim dummyflag As Boolean

        Dim strCol As Collection = splitup_sql_ec(db, ec, opt.semidelim(db), dummyflag, dummy, Nothing, 1, Nothing, Nothing, False, True, 0)
        Dim x As Integer
        For x = 1 To strCol.Count
            Dim atext As String = strCol(x).ToString()
            sql = concat(sql, atext, vbCrLf)
            If Not isaqtcomm(atext) Then Exit For
        Next x

        chart_sql(sql)
    End Sub

    ''' <summary>
    ''' The chart is built for the first table that splitsql_queryinfo finds in the SQL. Blank SQL
    ''' is rejected before any parsing.
    ''' </summary>
    Private Sub chart_sql(sql As String)
        Try
            If check_database() = False Then Exit Sub

            If sql = "" Then
                MsgBox("Query is blank", vbInformation)
                Exit Sub
            End If
            Dim tablename As String
            Dim qinfo As query_info = Nothing
            init_query_info_type(qinfo)
            splitsql_queryinfo(db, sql, qinfo, False, False)
            tablename = qinfo.tab1

            Dim d As New dbachart
            d.db = db
            d.xg = Nothing
            d.setvars(tablename, queryname, sql, True, db, "", button_id, "", "", False)
            d.Show()
        Catch ex As Exception
            err_msg_simple("chart_sql", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions from SummarizeData are discarded here; SummarizeData reports its own errors.
    ''' </summary>
    Private Sub mensumm_Click(sender As Object, e As EventArgs) Handles mensumm.Click
        Try
            SummarizeData()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SummarizeData()
        Dim comstr As String
        Try
            comstr = ""
            ' parse_sql fills comstr from the editor text, passing the editor's line count.
            parse_sql(ec.Lines.Length, comstr)
            dbasumm.button_id = button_id
            dbasumm.setvars(db, comstr, Me, Nothing, abortbutton)
            dbasumm.Show()
            dbasumm.Focus()
        Catch ex As Exception
            err_msg_simple("dbasql_new > SummarizeData: ", ex.Message, "")
        End Try
    End Sub
    Private Sub menrunall_Click(sender As Object, e As EventArgs) Handles menrunall.Click
        ' Ignored while a query is already running.
        If runningquery Then Exit Sub
        Dim comstr As String = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        do_sql(comstr, "S", queryname, querytime, True, True, "", Nothing, Nothing, False, Nothing)
    End Sub

    ''' <summary>
    ''' Positions 0 and 1 of the context menu are treated as undo and redo. The item tagged "lr"
    ''' mirrors the editor's right-to-left mode, and any error while updating the menu is ignored.
    ''' </summary>
    Private Sub cmsql_Opening(sender As Object, e As CancelEventArgs) Handles cmsql.Opening
        Try
            cmsql.Items(0).Enabled = ec.CanUndo
            cmsql.Items(1).Enabled = ec.CanRedo

            Dim item As ToolStripItem
            For Each item In cmsql.Items
                If item.Tag = "lr" Then
                    CType(item, ToolStripMenuItem).Checked = ec.RenderRightToLeft
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub menedit_DropDownOpening(sender As Object, e As EventArgs) Handles menedit.DropDownOpening
        menundo.Enabled = ec.CanUndo
        menredo.Enabled = ec.CanRedo
        menlr.Checked = ec.RenderRightToLeft
    End Sub

    ''' <summary>
    ''' The context flags are set only while the choice list is shown and are reset afterwards.
    ''' After a "." the "col2" list is requested, for example after an alias such as "t.".
    ''' </summary>
    Private Sub menintcol_Click(sender As Object, e As EventArgs) Handles menintcol.Click
        ContextUserList = "col"
        doing_manual_context_open = True
        ContextType = ShowContextType.Column
        If get_previous_char() = "." Then ContextUserList = "col2"
        Me.ec.ShowContextChoice()
        doing_manual_context_open = False
        ContextType = ShowContextType.None
        ContextUserList = ""
    End Sub

    ''' <summary>
    ''' Starts with the schema list, but switches to the table list when the caret follows a ".", as
    ''' after a schema name.
    ''' </summary>
    Private Sub meninttab_Click(sender As Object, e As EventArgs) Handles meninttab.Click
        ContextUserList = "schema"
        ContextType = ShowContextType.Schema
        doing_manual_context_open = True
        If get_previous_char() = "." Then ContextUserList = "tab"
        ec.ShowContextChoice()
        ContextUserList = ""
        doing_manual_context_open = False
        ContextType = ShowContextType.None
    End Sub

    Private Sub menintkey_Click(sender As Object, e As EventArgs) Handles menintkey.Click
        doing_manual_context_open = True
        ContextType = ShowContextType.Keyword
        ec.ShowContextChoice()
        doing_manual_context_open = False
        ContextType = ShowContextType.None
    End Sub

    ''' <summary>
    ''' Returns the grid that a query should fill. An existing DisplayGrid on the request is reused.
    ''' Otherwise a new grid is created on a new or reused tab, becomes the current grid, and is
    ''' returned. Nothing is returned when data display is off and the local grid isn't forced, or
    ''' on error.
    ''' </summary>
    Public Function get_display_grid(getnew As Boolean, query_caption As String, button_caption As String, ByRef fdata As dbadata, qr As AQTQueryReq,
                                     Optional alwaysuselocalgrid As Boolean = False) As Xceed.Grid.GridControl
        Try
            Dim tp As TabPage = Nothing
            If showdata Or alwaysuselocalgrid Then
                If Not qr Is Nothing Then
                    If Not qr.DisplayGrid Is Nothing Then
                        Return qr.DisplayGrid
                    End If
                End If
                fdata = Nothing
                ' After a pending clear, the tab page returned by Clear_TabControl_Except_First is
                ' reused with its controls emptied, and the flag is reset so only one clear
                ' happens.
                If cleargrids Then
                    tp = Clear_TabControl_Except_First(tcgrid)
                    cleargrids = False
                End If
                If tp Is Nothing Then
                    tp = New TabPage
                    tcgrid.TabPages.Add(tp)
                Else
                    tp.Controls.Clear()
                End If

                tp.Text = set_tabcontrol_button_name(button_caption)

                Dim xg As New Xceed.Grid.GridControl       'Create new grid

                tp.Controls.Add(xg)
                ' The tab's Tag holds the grid, and tcgrid_SelectedIndexChanged reads it back from
                ' there.
                tp.Tag = xg
                tp.ToolTipText = query_caption

                tp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

                ' Names follow the tab count, so the grid on the third tab is named "xg3".
                xg.Name = "xg" + tcgrid.TabPages.Count.ToString

                last_xg = xg
                If created_tabs Is Nothing Then created_tabs = New Collection
                created_tabs.Add(tp)

                setup_new_grid(xg)
                tcgrid.SelectedTab = tp
                get_display_grid = xg
                last_tab_created = tp

                Grid_Add_Numbers(xg)
                xg.RowSelectorPane.Visible = opt.showrownum(db)

                current_xg = xg
            Else
                Return Nothing
            End If
        Catch ex As Exception
            err_msg_debug("get_display_grid", ex.Message, "")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Configures a new grid: styling, context menu, fill docking, a hidden group-by row above the
    ''' column header row, a selection manager, and event handlers.
    ''' </summary>
    Public Sub setup_new_grid(xg As Xceed.Grid.GridControl)
        Try
            Dim g As New Xceed.Grid.ColumnManagerRow
            Dim gb As New Xceed.Grid.GroupByRow

            grid_setup_xg(xg, True, True, "simple")
            With xg
                .ContextMenuStrip = ConGrid
                .Dock = System.Windows.Forms.DockStyle.Fill
                .BorderStyle = System.Windows.Forms.BorderStyle.None
                .FixedHeaderRows.Add(gb)
                .FixedHeaderRows.Add(g)
            End With


            ' The group-by row is added to the header rows but starts hidden.
            gb.Visible = False

            Dim grdSel As New GridSelection(True)  'create selection manager
            Dim aqtinfo As New aqtsqlgridinfo

            grdSel.SetGrid(xg)                    'create a selection manager for this grid
            aqtinfo.grdsel = grdSel
            aqtinfo.stylesheet = opt.stylesheet_name(db)

            If Not sqlsess Is Nothing Then
                ' Within a session, each grid gets the next sequential number and starts as not
                ' yet exported.
                gridno += 1
                aqtinfo.session_gridno = gridno
                aqtinfo.session_have_exported_grid = False
            End If

            ' Other handlers cast the grid's Tag back to aqtsqlgridinfo, so this must be set
            ' before any of them can run.
            xg.Tag = aqtinfo                      'Save the aqtsqlgridinfo class instance as the tag

            AddHandler xg.SortedColumnsChanged, AddressOf xg_SortedColumnsChanged
            AddHandler xg.CurrentCellChanged, AddressOf xg_CurrentCellChanged
            AddHandler xg.MouseDoubleClick, AddressOf xg_MouseDoubleClick
            AddHandler xg.GotFocus, AddressOf xg_GotFocus
            AddHandler xg.MouseDown, AddressOf xg_mousedown

            SetCellEvents(xg)

            ' Adding the first tab does not raise SelectedIndexChanged, so it is called directly
            ' to set current_xg and current_grdSel.
            If tcgrid.TabCount = 1 Then
                tcgrid_SelectedIndexChanged(Nothing, Nothing)       'There was only 1 tab (so it wasn't changed).  We need it.
            End If

        Catch ex As Exception
            err_msg_simple("setup_grid_new", ex.Message, "")
        End Try
    End Sub
    Private Sub xg_mousedown(sender As Object, e As MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Right Then             'Context Grid Menu
            ConGrid.Show(sender, e.Location)
        End If
    End Sub
    ''' <summary>
    ''' Clears the selection after a sort, because stored row indexes would otherwise point at
    ''' different rows.
    ''' </summary>
    Private Sub xg_SortedColumnsChanged(sender As Object, e As System.EventArgs)
        'reset selection manager when user sorts grid
        Try
            If Not current_grdSel Is Nothing Then
                current_grdSel.ResetSelection()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tcgrid_MouseLeave(sender As Object, e As EventArgs) Handles tcgrid.MouseLeave
        TabControl_ResetImages(tcgrid, Nothing)
        ToolTip1.Hide(Me)
    End Sub

    Private Sub tcgrid_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcgrid.SelectedIndexChanged
        Try
            Dim tp As TabPage
            Dim guiaqtinfo As aqtsqlgridinfo

            ' Goes from the tab's Tag to the grid, then from the grid's Tag to its aqtsqlgridinfo.
            ' It shows the database and cleaned SQL in the status bar and ticks the totals menu
            ' when a total row exists.
            tp = tcgrid.SelectedTab
            If tp Is Nothing Then
                current_xg = Nothing
                current_grdSel = Nothing
            Else
                current_xg = tp.Tag
                guiaqtinfo = current_xg.Tag
                current_grdSel = guiaqtinfo.grdsel      'Set selection object that saves info on the current tab
                statsql.Text = "(" & guiaqtinfo.grid_dbname & ") " & clean_text(guiaqtinfo.grid_sql, 1000)
                mentotals.Checked = (Not (ModGrid.grid_get_total_row(current_xg) Is Nothing))
            End If
            object_with_focus = current_xg

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the tab text and a close image near the right edge of the tab rectangle.
    ''' </summary>
    Private Sub old_Tc_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Try
            Dim img As New Bitmap(dbamdi.imglAQT.Images.Item("close"))
            Dim tabBounds As Rectangle = e.Bounds
            Dim tabTextArea As New Point(13, 2)
            Dim tabCloseArea As New Point(20, 2)

            tabBounds = tcgrid.GetTabRect(e.Index)
            tabBounds.Offset(2, 2)

            Dim tcbrush As Brush = New SolidBrush(Color.Black)
            Dim tcfont As Font = Me.Font
            Dim tabtext = tcgrid.TabPages.Item(e.Index).Text
            e.Graphics.DrawString(tabtext, tcfont, tcbrush, New PointF(tabBounds.X, tabBounds.Y))

            e.Graphics.DrawImage(img, New Point(tabBounds.X + (tcgrid.GetTabRect(e.Index).Width - tabCloseArea.X), tabCloseArea.Y))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Interprets a click by its distance from the selected tab's right edge. For example, with
    ''' Left=100, Width=80 and X=170, xchar=10 and the tab closes. With X=150, xchar=30 and the grid
    ''' opens in a data window when the display button option is on. A middle click skips these
    ''' checks and always closes the selected tab.
    ''' </summary>
    Private Sub TabControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles tcgrid.MouseClick
        Dim tc As TabControl
        Dim p As Point
        Dim tabTextArea As New Point(13, 2)
        Dim tabCloseArea As New Point(15, 5)

        tc = sender
        p = e.Location
        Try
            Dim tabBounds As Rectangle
            Dim xchar As Short
            If e.Button = MouseButtons.Middle Then
            Else
                If e.Button = MouseButtons.Right Then
                    Exit Sub
                Else
                    'This code checks if the location of the click is within the 
                    'Close Button. If it is, the tab is removed from the collection.
                    tabBounds = tcgrid.GetTabRect(tc.SelectedIndex)
                    xchar = CShort(tabBounds.Left + tabBounds.Width - e.X)

                    If xchar < 20 Then GoTo close_tab
                    If xchar < 40 Then
                        If opt.SQLShowDisplayButton.value = True Then
                            current_xg = tc.TabPages(tc.SelectedIndex).Tag
                            CopyToDataDisplayWindowToolStripMenuItem_Click(Nothing, Nothing)
                        End If
                    End If
                    Exit Sub
                End If
            End If
close_tab:
            Dim pg As TabPage
            pg = tc.TabPages(tc.SelectedIndex)
            CloseTab(tc, pg)
        Catch ex As Exception
            err_msg_simple("tcmc", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the tab and keeps a neighbour selected. For example, with three tabs and index 2
    ''' selected, the count drops to 2, which equals the old index, so index 1 is selected. Any
    ''' other index stays the same.
    ''' </summary>
    Private Sub CloseTab(tc As TabControl, tp As TabPage)
        Try
            ClearOneTab(tp)
            Dim prevIndex As Short = CShort(tc.SelectedIndex)
            tc.TabPages.Remove(tp)
            ' The reference to the last created tab is dropped so it is not used once the tab is
            ' gone.
            If Object.Equals(tp, last_tab_created) Then
                last_tab_created = Nothing
            End If
            If tc.TabCount > 0 Then
                If prevIndex = tc.TabCount Then
                    tc.SelectedIndex = prevIndex - 1
                Else
                    tc.SelectedIndex = prevIndex
                End If
            End If
            System.GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current cell's full value in a message window. A null cell shows its NullText.
    ''' </summary>
    Private Sub xg_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        'display contents of clicked-on cell
        On Error GoTo Handler
        ' colClick is true between a mouse-down and mouse-up on a column header, so
        ' double-clicking a header does not open the viewer.
        If colClick Then Exit Sub

        If current_xg Is Nothing Then Exit Sub
        Dim c As Cell = current_xg.CurrentCell
        If (current_xg.DataRows.Count < 1) Then Exit Sub
        If c Is Nothing Then Exit Sub
        If Not TypeOf (current_xg.CurrentRow) Is Xceed.Grid.DataRow Then Exit Sub
        Dim cellvalue As String

        If IsNothing(c.Value) Then
            cellvalue = c.NullText
        Else
            cellvalue = c.Value.ToString
        End If
        msg_box(cellvalue, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Exit Sub

Handler:
        err_msg_simple("dbasql_new > xg_MouseDoubleClick: ", Err.Description, "")

    End Sub

    Private Sub xg_GotFocus(sender As Object, e As EventArgs)
        object_with_focus = sender
    End Sub

    Private Sub ColumnManagerRow1_MouseDown(sender As Object, e As EventArgs)
        Try
            ' Makes the clicked header's field the current column before colClick is set. Errors
            ' are ignored.
            current_xg.CurrentColumn = current_xg.Columns(CType(sender, ColumnManagerCell).FieldName)
            colClick = True
        Catch
        End Try
    End Sub

    Private Sub ColumnManagerRow1_MouseUp(sender As Object, e As EventArgs)
        colClick = False
    End Sub

    Private Sub menintopt_Click(sender As Object, e As EventArgs) Handles menintopt.Click
        opt_flag = "N"
        dbaoptions.start_tab = "int"
        dbaoptions.db = db
        dbaoptions.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes the editor's SQL to a temporary script and starts sqlplus on it without waiting for
    ''' it to finish.
    ''' </summary>
    Private Sub mensqlplus_Click(sender As Object, e As EventArgs) Handles mensqlplus.Click
        On Error GoTo Handler
        Dim sqltext As String
        Dim filename As String = wintempdir & "sqlplus.sql"
        Dim errtext As String
        Dim current_schema As String
        Dim cmd1 As String
        Dim dbq As String

        Call DeleteFile(filename)
        cmd1 = "select sys_context('userenv', 'current_schema' ) from dual"
        current_schema = db.dbobj.GetDataOneVal(cmd1, errmsg)
        sqltext = GetSQLText_Net(ec, ec.Lines.Length, get_sql_text_partial, 5, 0) & ";"
        sqltext = parms_replace(sqltext)
        ' When the session's current schema differs from the login user, compared
        ' case-insensitively, the script first switches to that schema so names resolve the same
        ' way.
        If current_schema <> "" And StrComp(current_schema, db.dbms_user, CompareMethod.Text) <> 0 Then
            sqltext = "Alter Session Set Current_Schema=" & current_schema & ";" & vbCrLf & sqltext
        End If
        ' Before saving, the text is passed through split_to_len with 2450 and then
        ' adm_unreplace_ctl_chars.
        sqltext = split_to_len(sqltext, 2450)
        sqltext = adm_unreplace_ctl_chars(sqltext)
        errtext = save_file(filename, sqltext, False, True, False, False, False, False)
        If errtext = "" Then
            ' The connect identifier is the text between "DBQ=" and the next ";" in the connection
            ' info. It is added to the command line after the user and password.
            dbq = text_between(db.dbinfo, "DBQ=", ";")
            sqltext = "sqlplus " & db.uid & "/" & db.pwd & "@" & dbq & " @" & filename
            Shell(sqltext, AppWinStyle.NormalFocus, False, -1)
        Else
            MsgBox("Unable to save text " & errtext, vbExclamation)
        End If
        Exit Sub
Handler:
        err_msg_simple("mensqlplus_Click", Err, "")
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' Extends the selection to every data row while keeping the selected column range.
        current_grdSel.SetSelection(0, current_xg.DataRows.Count - 1, CInt(current_grdSel.GetStartCol), CInt(current_grdSel.GetEndCol))
    End Sub


    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ' Extends the selection to every column while keeping the selected row range.
        current_grdSel.SetSelection(CInt(current_grdSel.GetStartRow), CInt(current_grdSel.GetEndRow), 0, current_xg.Columns.Count - 1)
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ' Applies the same export restriction as CopyCellValuesToSQL before copying the selection
        ' from the current grid.
        If opt.DisableExport(db) Then current_grdSel.SetSelectionCurrent()
        do_copy_new_xg(current_xg, statsql, dbamdi, False, current_grdSel, False, False, False, False, "", Nothing)
    End Sub
End Class
