' Handles mouse and context-menu events for the form's data grid (xgData) and its related-rows
' grid (xgRel), passing each request to shared helpers such as open_dbarow, CopyXG, ColSumCells
' and frmquery_showdata. The colClick flag is state shared between handlers. It is set while the
' pointer is on or pressing the column header row, which makes the data grid's click and
' double-click handlers return at once. Leaving the header clears it and restores the normal menu
' through SetContextMenu. A right-click on a header makes that column current and swaps in
' ConColOpt, whose items select that column in gridsel before acting on it. ShowHideRows turns the
' current cell into a column condition for a filtered re-query.
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Exporting
Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On the group-by row, a double-click toggles the group whose title is under the pointer. On a
    ''' data cell, it runs the first default send-to entry when get_aqtfile finds a name in the
    ''' text, and otherwise shows the value in a detail box.
    ''' </summary>
    Private Sub xgData_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgData.MouseDoubleClick
        Dim i As Short, cell As Cell, collapsed As Boolean, gb As Group
        Dim cellsel As GroupByRow.GroupByCell, gbcell() As GroupByRow.GroupByCell, title As String, txt As String
        ' colClick is true while the pointer is over the header row, so header double-clicks never
        ' open a detail box.
        If colClick Then Exit Sub
        On Error GoTo err_handler
        cell = Me.xgData.CurrentCell
        If upd_mode Then Exit Sub
        If xgData.DataRows.Count < 1 Then Exit Sub
        If TypeOf Me.xgData.GetVisualGridElementAtPoint(e.Location) Is GroupByRow Then 'change any group by state on double click
            title = ""
            ' The loop keeps the title of the group-by cell containing the point; a click on empty
            ' space leaves title "" and nothing changes.
            gbcell = GroupByRow1.GetCells()
            For Each cellsel In gbcell
                If cellsel.DisplayRectangle.Contains(e.Location) Then
                    title = cellsel.Title
                End If
            Next
            If title <> "" Then 'Double clicked on one of the group titles
                If xgData.Groups.Count > 0 Then
                    ' The collapsed state is read from the first top-level group only, and all
                    ' matching groups are then flipped together to the opposite state.
                    collapsed = is_group_collapsed(xgData.Groups(0), title)
                End If
                For Each gb In xgData.Groups
                    If gb.GroupByRowTitle = title Then
                        If collapsed Then
                            gb.Expand()
                        Else
                            gb.Collapse()
                        End If
                    End If
                    ' Called for every top-level group, not only the matching one, with the title
                    ' and the new expanded state.
                    GroupExpandCollapseAll(gb, Not collapsed, title)
                Next
            End If
            ' Returning here means a group-by row double-click never falls through to the value
            ' detail.
            Exit Sub
        End If
        If cell Is Nothing Then Exit Sub
        ' Header, insertion and group rows have no data value to show, so only DataRow is
        ' accepted.
        If Not TypeOf xgData.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub
        txt = cell.GetDisplayText
        If get_aqtfile(txt) <> "" Then
            ' Send-to slots 1 to 10 are scanned and only the first one marked default runs; with
            ' none marked, the detail box is shown instead.
            For i = 1 To 10
                If sendto(i).default_Renamed Then
                    sclick(i)
                    Exit Sub
                End If
            Next
        End If
        msg_box(txt, Me, "Detail of Data Value", True, True, False, True, xgData, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Exit Sub
err_handler:
        err_msg_simple("grid_dclick", Err.Description, "")
    End Sub
    Private Sub xgData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgData.MouseClick
        Dim ctxmenu As String, hittest As Xceed.Grid.GridHitTestInfo
        If colClick Then Exit Sub
        If xgData.ContextMenuStrip Is Nothing Then
            ctxmenu = "Nothing"
        Else
            ctxmenu = xgData.ContextMenuStrip.Name
        End If
    End Sub
    ''' <summary>
    ''' Right button: makes the header's column current, shows the Sum item only for column types
    ''' "n" and "i", syncs the Fixed check, and attaches ConColOpt. Any other button clears the cell
    ''' selection and sets sorting.
    ''' </summary>
    Private Sub ColumnManagerRow1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ColumnManagerRow1.MouseDown
        Dim coltype As String
        Try
            If e.Button = MouseButtons.Right Then
                colClick = True
                ' The header cell's FieldName is used as the key into the grid's Columns
                ' collection.
                xgData.CurrentColumn = xgData.Columns(CType(sender, Xceed.Grid.ColumnManagerCell).FieldName)
                coltype = grid_get_coltype(xgData.CurrentColumn)
                If coltype = "n" Or coltype = "i" Then
                    ConColsum.Visible = True
                Else
                    ConColsum.Visible = False
                End If
                If xgData.CurrentColumn.Fixed Then
                    ConColf.Checked = True
                Else
                    ConColf.Checked = False
                End If
                ' ConColOpt stays attached until MouseLeave on the header row calls
                ' SetContextMenu.
                xgData.ContextMenuStrip = ConColOpt
            Else
                If Not (gridsel Is Nothing) Then
                    gridsel.ResetSelection()
                End If
                colClick = True
                sorting = True
            End If
        Catch ex As Exception
            err_msg_simple("Dbadata > ColumnManagerRow1_MouseDown: ", ex.Message, "")
        End Try

    End Sub

    Private Sub ColumnManagerRow1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnManagerRow1.MouseEnter
        colClick = True
    End Sub

    Private Sub ColumnManagerRow1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnManagerRow1.MouseLeave
        colClick = False
        SetContextMenu(xgData, gridsel)
    End Sub
    Private Sub _menshowval_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowval_0.Click
        ShowHideRows(0)
    End Sub
    Private Sub _menshowval_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowval_1.Click
        ShowHideRows(1)
    End Sub
    Private Sub _menshowval_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowval_2.Click
        ShowHideRows(2)
    End Sub
    ''' <summary>
    ''' index 0 shows rows equal to the current value, 1 rows not equal, 2 runs the query with no
    ''' added condition, and 3 uses "=" but sets the negative flag. For a NULL cell, index 0 gives
    ''' "col is NULL", 1 gives "col is NOT NULL", and 3 also gives "is NULL".
    ''' </summary>
    Private Sub ShowHideRows(ByVal index As Integer)
        Dim retval As String, whereclause As String, negative As Boolean, valstr As String, coltype As Int16, colprec As Integer
        Dim colinfo As AQTDBInterface.aqtcolinfo, column As Xceed.Grid.Column, colspec As String, colname As String

        On Error GoTo err_handler
        If Not check_dbs_active() Then Exit Sub
        If index = 2 Then
            frmquery_showdata("", True, False)
            Exit Sub
        End If
        ' Index 0, 1 and 3 need a current data cell; with none, nothing happens.
        If Me.xgData.CurrentCell Is Nothing Then Exit Sub
        If Not TypeOf Me.xgData.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub
        valstr = xgData.CurrentCell.Value
        column = xgData.CurrentColumn
        ' Only columns whose Tag holds an aqtcolinfo carry the type and precision needed to build
        ' the literal.
        If Not TypeOf column.Tag Is AQTDBInterface.aqtcolinfo Then Exit Sub
        colinfo = column.Tag
        coltype = colinfo.coltype
        colprec = colinfo.colprec
        ' Nothing stands for a database NULL, which must be compared with IS rather than "=" or
        ' "<>".
        If valstr Is Nothing Then
            whereclause = " is " & IIf(index = 1, "NOT ", "") & "NULL"
        Else
            ' Trailing blanks are trimmed first. The value is then passed through do_disp_nondisp
            ' with the column's type and precision and formatted as a literal for this db. With
            ' index 0 the result is, for example, colname & "=" & literal.
            valstr = RTrim(valstr)
            valstr = do_disp_nondisp(valstr, coltype, colprec, db)
            valstr = format_literal(db, valstr, coltype, 0, False, False, False, "", False)
            whereclause = IIf(index = 0 Or index = 3, "=", "<>") & valstr
        End If
        ' The grid column is resolved to its real column name, which is then formatted for this
        ' database before the condition is joined.
        colspec = get_actual_colname(db, xgData, colinfo, "")
        colname = format_col_name(db, colspec, False, False)
        retval = colname & whereclause
        negative = (index = 3)
        frmquery_showdata(retval, True, negative)
        Exit Sub
err_handler:
        err_msg_simple("menshowval", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Each column menu item first selects only the current column in gridsel, so the helper acts
    ''' on that column alone.
    ''' </summary>
    Private Sub Concolsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Concolsel.Click
        If xgData.CurrentColumn Is Nothing Then Exit Sub
        gridsel.SelectColumn(xgData.CurrentColumn)
        SelectCol(xgData, gridsel)
    End Sub
    Private Sub ConColcopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColcopy.Click
        If xgData.CurrentColumn Is Nothing Then Exit Sub
        gridsel.SelectColumn(xgData.CurrentColumn)
        CopyXG(xgData, gridsel)
    End Sub
    Private Sub ConColsum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColsum.Click
        If xgData.CurrentColumn Is Nothing Then Exit Sub
        gridsel.SelectColumn(xgData.CurrentColumn)
        ColSumCells(xgData, gridsel)
    End Sub
    ''' <summary>
    ''' colClick is raised during the toggle so header-gated handlers ignore events caused by
    ''' changing Fixed. It always ends False, whatever its value was before.
    ''' </summary>
    Private Sub ConColf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColf.Click
        If xgData.CurrentColumn Is Nothing Then Exit Sub
        colClick = True
        If xgData.CurrentColumn.Fixed Then
            xgData.CurrentColumn.Fixed = False
            ConColf.Checked = False
        Else
            xgData.CurrentColumn.Fixed = True
            ConColf.Checked = True
        End If
        colClick = False
    End Sub
    Private Sub Customize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customize.Click
        mentbcust.PerformClick()
    End Sub
    ''' <summary>
    ''' Status label height changes when its text needs more room; doresize runs only on a real
    ''' change, and oldpanelheight records the last height seen.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        Dim pnlheight As Integer
        pnlheight = ToolStripStatusLabel1.Height
        set_toolstrip_color(ToolStripStatusLabel1)
        If pnlheight <> oldpanelheight Then
            doresize()
            oldpanelheight = pnlheight
        End If
    End Sub

    Private Sub mengetmoreR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mengetmoreR.Click
        GetMoreRows(False)
    End Sub
    ''' <summary>
    ''' Skipped while xgRel is being loaded. With Shift held the selection is extended to the new
    ''' cell; otherwise a new selection starts there.
    ''' </summary>
    Private Sub xgRel_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgRel.CurrentCellChanged
        If xgRelLoading Then Exit Sub
        If xgRel.CurrentCell Is Nothing Then Exit Sub
        If Not gridselRel Is Nothing Then
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridselRel.EndSelection()
            Else
                gridselRel.StartSel()
            End If
        End If
        ' The status area is made visible so the selection summary from ShowSelectionInfo can be
        ' seen.
        statmsg.Visible = True
        ShowSelectionInfo(xgRel, gridselRel)
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        If xgRel.CurrentCell Is Nothing Then Exit Sub
        msg_box(CType(Me.xgRel.CurrentCell.Value, String), Me, "View Detail", True, True, False, True, xgRel, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub
    ''' <summary>
    ''' The _menrowu items always act on the data grid, passing their menu index as the open_dbarow
    ''' mode.
    ''' </summary>
    Private Sub _menrowu_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menrowu_0.Click
        open_dbarow(0, xgData)
    End Sub
    Private Sub _menrowu_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menrowu_1.Click
        open_dbarow(1, xgData)
    End Sub
    Private Sub _menrowu_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menrowu_2.Click
        open_dbarow(2, xgData)
    End Sub
    Private Sub _menrowu_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menrowu_3.Click
        open_dbarow(3, xgData)
    End Sub
    Private Sub _menrowu_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menrowu_4.Click
        open_dbarow(4, xgData)
    End Sub
    ''' <summary>
    ''' The _menshowrow items act on xgRel when it has focus and on xgData otherwise.
    ''' </summary>
    Private Sub _menshowrow_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowrow_0.Click
        If Me.xgRel.Focused Then
            open_dbarow(0, Me.xgRel)
        Else
            open_dbarow(0, xgData)
        End If
    End Sub
    Private Sub _menshowrow_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowrow_1.Click
        If Me.xgRel.Focused Then
            open_dbarow(1, Me.xgRel)
        Else
            open_dbarow(1, xgData)
        End If
    End Sub
    Private Sub _menshowrow_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowrow_2.Click
        If Me.xgRel.Focused Then
            open_dbarow(2, Me.xgRel)
        Else
            open_dbarow(2, xgData)
        End If
    End Sub
    Private Sub _menshowrow_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowrow_3.Click
        If Me.xgRel.Focused Then
            open_dbarow(3, Me.xgRel)
        Else
            open_dbarow(3, xgData)
        End If
    End Sub
    Private Sub _menshowrow_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menshowrow_4.Click
        If Me.xgRel.Focused Then
            open_dbarow(4, Me.xgRel)
        Else
            open_dbarow(4, xgData)
        End If
    End Sub
    ''' <summary>
    ''' These items always act on the related-rows grid.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrelshow.Click
        open_dbarow(0, xgRel)
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        open_dbarow(1, xgRel)
    End Sub
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        open_dbarow(2, xgRel)
    End Sub
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        open_dbarow(3, xgRel)
    End Sub
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrelnew.Click
        open_dbarow(4, xgRel)
    End Sub
    ''' <summary>
    ''' Selects every related row while keeping the current column range.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        gridselRel.SetSelection(0, xgRel.DataRows.Count - 1, gridselRel.GetStartCol(), gridselRel.GetEndCol())
    End Sub
    ''' <summary>
    ''' Selects every column while keeping the current row range.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        gridselRel.SetSelection(gridselRel.GetStartRow(), gridselRel.GetEndRow(), 0, xgRel.Columns.Count - 1)
    End Sub
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        CopyXG(xgRel, gridselRel)
    End Sub
    ''' <summary>
    ''' Reloads the related rows by calling the data grid's row-change handler directly with no
    ''' sender or arguments.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrelref.Click
        xgData_CurrentRowChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' While doing_click is set, only a busy message is shown instead of opening a new connection.
    ''' </summary>
    Private Sub menconn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menconn.Click
        Try
            If doing_click Then
                ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Else
                dbamdi.database_connect(Nothing, False, False)
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > menconn_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The spacer row, when it exists, is kept visible exactly when the insertion row is.
    ''' </summary>
    Private Sub InsertionRow1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertionRow1.VisibleChanged
        If m_spacerRow Is Nothing Then Exit Sub
        m_spacerRow.Visible = InsertionRow1.Visible
    End Sub

    Private Sub ConRel_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConRel.Opening

    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrelprint.Click

    End Sub

    ''' <summary>
    ''' Each call opens a new chart window bound to this grid and database, using the current
    ''' query's table, name and SQL.
    ''' </summary>
    Private Sub do_chart()
        Dim chart As New dbachart
        chart.db = db
        chart.xg = xgData
        chart.setvars(qinfo.tab1, queryname, qinfo.sql, False, db, "", button_id, "", "", False)
        chart.Show()
    End Sub

    ''' <summary>
    ''' The grid info is stored both in the field and in xgData.Tag. Query name, time and diagrec
    ''' are copied only when it is not Nothing, so a Nothing argument keeps their previous values.
    ''' </summary>
    Public Sub set_gridinfo(ByVal grid_info As aqtsqlgridinfo)
        gridinfo = grid_info
        xgData.Tag = grid_info
        If Not gridinfo Is Nothing Then
            queryname = gridinfo.grid_queryname
            querytime = gridinfo.grid_querytime
            diagrec = gridinfo.grid_diagrec
        End If
    End Sub
    ''' <summary>
    ''' On first use, parses the query SQL into QBMainQuery and keeps it for later calls. Returns
    ''' the table column name when the query column has one, otherwise its expression, and "" when
    ''' colinfo.Tag holds no QCol.
    ''' </summary>
    Public Function get_actual_colname_unused(ByVal colinfo As AQTDBInterface.aqtcolinfo) As String
        Dim qcol As QCol, retval As String
        If QBMainQuery Is Nothing Then
            QBMainQuery = New aqtQB
            QBMainQuery.InterpretSQL(db, qinfo.sql, False)
        End If
        qcol = colinfo.Tag
        retval = ""
        If Not qcol Is Nothing Then
            retval = qcol.Expression
            If Not qcol.TabCol Is Nothing Then
                retval = qcol.TabCol.Colname
            End If
        End If
        Return retval
    End Function
    ''' <summary>
    ''' The SQL window takes priority over the query-builder window. If the stored form is disposed,
    ''' the user is told instead of activating it.
    ''' </summary>
    Public Sub mengotosql_click()
        Dim frm As Form = Nothing
        If Not dbadata_dbasql Is Nothing Then
            frm = dbadata_dbasql
        ElseIf Not dbadata_dbagui Is Nothing Then
            frm = dbadata_dbagui
        End If
        If frm Is Nothing Then Exit Sub
        If frm.IsDisposed Then
            MsgBox("Window cannot be found - may have been closed")
        Else
            frm.Activate()
        End If
    End Sub

    Private Sub menvsql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menvsql.Click
        msg_box(qinfo.sql, My.Forms.dbamdi, "SQL Text", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Uses the same priority as mengotosql_click and returns the menu caption through the ByRef
    ''' argument; "" and False when neither window is set.
    ''' </summary>
    Public Function mengoto_visible(ByRef caption As String) As Boolean
        If Not dbadata_dbasql Is Nothing Then
            caption = "Go to SQL window"
            Return True
        ElseIf Not dbadata_dbagui Is Nothing Then
            caption = "Go to Query-Builder window"
            Return True
        Else
            caption = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any key release ends the scrolling state.
    ''' </summary>
    Private Sub xgData_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xgData.KeyUp
        scrolling = False
    End Sub

    ''' <summary>
    ''' Selects the whole grid before summing, so the sum covers every cell.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        gridsel.SelectAll()
        ColSumCells(xgData, gridsel)
    End Sub

    ''' <summary>
    ''' A mouse press on the group-by row drops the current cell selection.
    ''' </summary>
    Private Sub GroupByRow1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupByRow1.MouseDown
        If Not gridsel Is Nothing Then
            gridsel.ResetSelection()
        End If
    End Sub

    ''' <summary>
    ''' Offers querydir\output.xls as the default name; an empty result means the dialog was
    ''' cancelled. The export includes column headers but not grid styles.
    ''' </summary>
    Private Sub menexgrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexgrid.Click
        Dim exporter As Xceed.Grid.Exporting.ExcelExporter
        Dim fname As String
        Try
            fname = opt.querydir(db) & "\output.xls"
            fname = get_save_file_name(fname, "*.xls|XLS Files", 1, "Export to Excel", opt.querydir(db), True)
            If fname = "" Then Exit Sub
            exporter = New Xceed.Grid.Exporting.ExcelExporter
            exporter.IncludeGridStyles = False
            exporter.IncludeColumnHeaders = True
            exporter.Export(xgData, fname)
        Catch ex As Exception
            err_msg_simple("dbadata > menexgrid_Click: ", ex.Message, "")
        End Try
    End Sub
End Class
