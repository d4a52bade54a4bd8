' Menu, toolbar and mouse handlers for the dbatab form, covering the object-list grid (xgtab), the
' detail grid (xgdata) and their chart controls, plus session, layout and admin-toolbar commands.
' Detail-menu clicks are dispatched either to an AQTCfgObjDetailEntry handler or, by tag string,
' to display, query, SQL, export, load, compare, run or copy routines. Chart commands act on
' selected_chart, which the MouseDown handlers of xctab and xcdata set. Each chart control keeps
' its AQTChart in Tag: do_chart_local stores it there, and the save, refresh and count routines
' read it back. Get_Object_SQL supplies the SQL for both ChartTable and SummarizeTable, and
' persisted choices go through Save_Setting under "Options".
Option Strict Off
Option Explicit On

Imports Xceed.Chart.Standard
Imports Xceed.Chart.Export
Imports AQTChartPkg
Imports System.String
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Xceed.Grid
Imports Xceed.Chart.Utilities

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the load command only when the current database is not in read-only mode and objtype
    ''' is a table type. The same flag is applied to the load menu item and to the "load" buttons on
    ''' the toolbar, the object-list menu and the detail menu, so all four stay in step.
    ''' </summary>
    Private Sub set_loadbutton_visible(ByVal objtype As String)
        Dim vis As Boolean

        vis = (Module1.opt.readonlymode(db) = False) And Module2.is_tabletype(objtype)
        Me.menload.Visible = vis
        Dim opt_multload As Boolean = Module2.Get_Setting("Options", "LoadMult", "n") = "y"
        Dim ret As Boolean
        ModMenuToolBar.butt_setvis(Me.ts, "load", vis)
        ModMenuToolBar.butt_setvis(Me.menObjList, "load", vis)
        ModMenuToolBar.butt_setvis(Me.menobjdet, "load", vis)
    End Sub

    ''' <summary>
    ''' Dispatches a click on the detail context menu. Items whose Tag is an AQTCfgObjDetailEntry go
    ''' to ObjectDetailItemClicked. Otherwise the Tag is a string: an "adm" prefix routes to
    ''' admin_item_clicked, and any other tag picks a data action on the current detail1/detail2
    ''' object. Any error jumps to err_hand and is shown in a message.
    ''' </summary>
    Private Sub menObjDet_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menobjdet.ItemClicked
        On Error GoTo err_hand
        Dim item As ToolStripMenuItem

        'Find which menu item was clicked and do the appropriate action.
        If TypeOf e.ClickedItem Is ToolStripMenuItem = False Then Exit Sub
        item = e.ClickedItem
        ' Separators and other non-menu items, as well as items without a Tag, do nothing.
        If item.Tag Is Nothing Then Exit Sub

        If TypeOf item.Tag Is AQTCfgObjDetailEntry Then
            ObjectDetailItemClicked(item.Tag)
        Else
            Dim strTag As String = item.Tag

            'Handle admin items here
            If strLeft(strTag, 3) = "adm" Then
                Dim sel_items As Collection = xgdata_gridsel.GetSelectedItems(0)
                ' True is passed here, while menadmn_DropDownItemClicked passes False together
                ' with the object-list grid selection.
                admin_item_clicked(e.ClickedItem.Name, Mid(strTag, 4), xgdata_objtype, sel_items, True)
                Exit Sub
            End If

            ' Tags not listed below fall through without any action.
            Select Case strTag
                Case "table"
                    display_table(xgdata_objtype, "", detail1, detail2, detail1_id, detail2_id, xgdata_objtype)
                Case "query"
                    show_query_builder(xgdata_objtype, detail1, detail2, detail1_id, detail2_id)
                Case "sql"
                    show_sql_window(xgdata_objtype, detail1, detail2, detail1_id, detail2_id)
                Case "export"
                    export_data(detail1, detail2, detail1_id, detail2_id)
                Case "load"
                    load_data(xgdata_objtype, detail1, detail2)
                Case "datacomp"
                    compare_data(detail1, detail2)
                Case "run"
                    ' The last argument is True only when the detail object type is exactly "PS".
                    run_procedure(detail1, detail2, detail1_id, detail2_id, "", xgdata_objtype = "PS")
                Case "copy"
                    CopyCell(False)
            End Select
        End If

        Exit Sub
err_hand:
        err_msg_simple("menObjList_ItemClicked", Err.Description)
    End Sub

    ''' <summary>
    ''' While doing_click is set, every attempt to change the tree selection is cancelled, so a new
    ''' node cannot be selected until the click handling finishes.
    ''' </summary>
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        If doing_click Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles where the detail pane sits: sc2 flips between horizontal and vertical, and the inner
    ''' scdata and sctab splitters are always set to the opposite orientation of sc2.
    ''' </summary>
    Private Sub mendetbelow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mendetbelow.Click
        If sc2.Orientation = System.Windows.Forms.Orientation.Horizontal Then
            sc2.Orientation = System.Windows.Forms.Orientation.Vertical
            scdata.Orientation = Orientation.Horizontal
            sctab.Orientation = Orientation.Horizontal
        Else
            sc2.Orientation = System.Windows.Forms.Orientation.Horizontal
            scdata.Orientation = Orientation.Vertical
            sctab.Orientation = Orientation.Vertical
        End If

        ' The check mark is derived from the resulting orientation, so it reflects the actual
        ' layout rather than counting clicks.
        mendetbelow.Checked = sc2.Orientation = Orientation.Horizontal

    End Sub

    ''' <summary>
    ''' Flips the simple-menus option and saves it as y/n under DBExSimpleMenus. It then rebuilds
    ''' the menus through menu3_setup for the current object-list type, so the change shows without
    ''' reopening the form.
    ''' </summary>
    Private Sub mensimpmen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensimpmen.Click
        optexp_simple_menus = Not (optexp_simple_menus)
        Save_Setting("Options", "DBExSimpleMenus", set_yn(optexp_simple_menus, False), False, False, False)
        mensimpmen.Checked = optexp_simple_menus

        menu3_setup(xgtab_objtype, True)
    End Sub

    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        'If statubar text changed with nl's in it, size the status bar proportional to the nl's
        Dim cur_panel_height As Integer = ToolStripStatusLabel1.Height
        set_toolstrip_color(ToolStripStatusLabel1)
        ' The form layout is recomputed only when the label height really changes. oldpanelheight
        ' remembers the last height handled, so repeated text changes that keep the same height
        ' skip form_resize.
        If cur_panel_height <> oldpanelheight Then
            form_resize()
            oldpanelheight = cur_panel_height
        End If
    End Sub

    ''' <summary>
    ''' Runs an admin action from the admin menu on the rows selected in the object-list grid. The
    ''' first three characters of the tag are dropped, matching the "adm" prefix handled in
    ''' menObjDet_ItemClicked.
    ''' </summary>
    Private Sub menadmn_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menadmn.DropDownItemClicked
        Dim sel_items As Collection = xgtab_gridsel.GetSelectedItems(0)
        Dim i As Windows.Forms.ToolStripMenuItem = sender
        Dim strTag As String = e.ClickedItem.Tag
        admin_item_clicked(e.ClickedItem.Name, Mid(strTag, 4), xgtab_objtype, sel_items, False)

    End Sub

    ''' <summary>
    ''' Docks the admin toolbar at the chosen edge and persists that choice under
    ''' DBExAdminToolBarLocation; conAdmin_ItemClicked does the same from the context menu.
    ''' </summary>
    Private Sub menadmntop_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menadmntop.DropDownItemClicked
        Dim B As ToolStripMenuItem = e.ClickedItem
        set_admintoolbar_position(B.Tag)
        Save_Setting("Options", "DBExAdminToolBarLocation", B.Tag, False, False, False)
    End Sub
    ''' <summary>
    ''' pos is "t", "l", "b" or "r". Any other value leaves the dock unchanged, but the check marks
    ''' are still recomputed. In both the menu and the context menu, only an item whose Tag equals
    ''' pos stays checked.
    ''' </summary>
    Public Sub set_admintoolbar_position(ByVal pos As String)
        Select Case pos
            Case "t" : tsadmin.Dock = DockStyle.Top
            Case "l" : tsadmin.Dock = DockStyle.Left
            Case "b" : tsadmin.Dock = DockStyle.Bottom
            Case "r" : tsadmin.Dock = DockStyle.Right
        End Select

        For Each mnu As ToolStripMenuItem In menadmntop.DropDownItems
            mnu.Checked = (mnu.Tag = pos)
        Next
        For Each mnu As ToolStripMenuItem In conAdmin.Items
            mnu.Checked = (mnu.Tag = pos)
        Next
    End Sub

    Private Sub mensessO_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensessO.Click
        dbamdi.OpenSession(Nothing, ToolStripStatusLabel1, False)
    End Sub

    ''' <summary>
    ''' Shows the session-save dialog without its exit option. The session is written under the
    ''' entered name and description only when the dialog reports SaveSession, and SavingSession is
    ''' set to True for the duration of the write.
    ''' </summary>
    Private Sub mensessS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensessS.Click
        Try
            dbasessionsave.ShowExitOption = False
            dbasessionsave.ShowDialog()
            If dbasessionsave.SaveSession Then
                SavingSession = True
                sess.SaveSession(dbasessionsave.SessionName, dbasessionsave.SessionDesc, False, ToolStripStatusLabel1)
                SavingSession = False
            End If
        Catch ex As Exception
            err_msg_simple("dbatab > SaveSession: ", ex.Message)
        Finally
            ' This resets the flag even when SaveSession throws. The exception itself is
            ' reported.
            SavingSession = False
        End Try

    End Sub

    Private Sub menchart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchart.Click
        ChartTable()
    End Sub

    ''' <summary>
    ''' Opens a separate chart window over the selected object's SQL, with no grid attached. For a
    ''' query, queryname comes back as its id and is passed as the caption; for a table it stays
    ''' empty. When Get_Object_SQL returns Nothing because no object is selected, no window is
    ''' opened.
    ''' </summary>
    Private Sub ChartTable()

        Dim S As String
        Dim queryname As String = ""
        S = Get_Object_SQL(queryname)
        If S Is Nothing Then Return

        Dim A As New dbachart
        A.db = db
        A.xg = Nothing
        A.setvars(fullname, queryname, S, True, db, "", button_id, "", "", False)
        A.Show()
    End Sub

    Private Sub menchartm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartm.Click
        do_chart(xgtab, lblobj.Text, "")
    End Sub

    Private Sub menchartR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartR.Click
        do_chart(xgdata, lbldet.Text, "")
    End Sub

    ''' <summary>
    ''' Opens a chart window that takes its rows from the given grid instead of running SQL. The
    ''' layout path is the ini directory plus chartname plus ".xcf", so the default empty chartname
    ''' gives a path ending in "\.xcf".
    ''' </summary>
    Private Sub do_chart(ByVal xg As GridControl, ByVal caption As String, Optional ByVal chartname As String = "")
        Try
            Dim A As New dbachart
            A.db = db
            A.xg = xg
            Dim cname As String = opt.inidir.value + "\" + chartname + ".xcf"

            A.setvars(fullname, caption, "", False, db, "", button_id, caption, cname, False)

            A.SetHeader(caption)
            A.Show()
        Catch ex As Exception
            err_msg_simple("do_chart", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Draws a chart inside xc from grid xg, using the saved layout chartname.xcf in the ini
    ''' directory; an empty chartname does nothing. The chart is hidden and lbl shows progress while
    ''' data loads, and DoEvents lets that text repaint. On success the AQTChart is stored in xc.Tag
    ''' for the save, refresh and count routines, and the chart is made visible.
    ''' </summary>
    Private Sub do_chart_local(ByVal xg As GridControl, ByVal xc As Xceed.Chart.ChartControl, ByVal caption As String, ByVal chartname As String, ByVal lbl As Label)

        Try
            If chartname = "" Then Exit Sub
            Dim cname As String

            '' Clear the current chart
            Dim chart As New AQTChart(xc)

            xc.Charts(0).Visible = False
            lbl.Text = "Charting data..."
            DoEvents()

            cname = opt.inidir.value + "\" + chartname + ".xcf"
            chart.LoadLayoutFile(xc, cname, True, False, False)
            chart.get_data_from_sql = False
            chart.db = db
            chart.ChartAll = False
            chart.ChartHighest = True
            ' Caps the chart at the highest 100 values; for example, a layout asking for 250 is
            ' cut to 100, while one asking for 40 keeps 40.
            If chart.ChartNumVals > 100 Then chart.ChartNumVals = 100

            Dim errstr As String
            errstr = chart.get_data(xc, xg, Nothing, Nothing, Nothing, False, Nothing)
            ' On a data error the control stays visible with its chart hidden, and the prefixed
            ' message goes to both lbl and the status bar. xc.Tag is not updated in this case.
            If errstr <> "" Then
                errstr = "Error drawing chart. " & errstr
                lbl.Text = errstr
                ToolStripStatusLabel1.Text = errstr
                xc.Visible = True
                xc.Charts(0).Visible = False
                Exit Sub
            End If
            chart.DrawChart(xc)

            ' Later saves go to the query directory under the layout's file name, not back to the
            ' ini directory the layout was read from.
            chart.saveFileName = opt.querydir.value & "\" & file_fname(cname)
            xc.Tag = chart
            chart.SetHeaderFooterText(xc, True, caption, 0)
            ' A refresh failure is swallowed so the chart is still shown and its value count
            ' reported.
            Try
                xc.Refresh()
            Catch ex As Exception

            End Try

            xc.Charts(0).Visible = True
            xc.Visible = True

            do_chart_msg(xc, lbl)

        Catch ex As Exception
            err_msg_simple("do_chart", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the print dialog for whichever chart control was last clicked. With none selected, the
    ''' user sees Chart_not_found instead.
    ''' </summary>
    Private Sub menchartprint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartprint.Click
        '' Select the chart to print
        Try
            If selected_chart Is Nothing Then
                MsgBox(Chart_not_found)
                Exit Sub
            End If

            selected_chart.PrintManager.ShowDialog()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saves the chart through the AQTChart held in its Tag, to that object's current saveFileName.
    ''' With no selection nothing happens, and a chart without an AQTChart gets the not-found
    ''' message.
    ''' </summary>
    Private Sub menchartsave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartsave.Click
        Try
            If selected_chart Is Nothing Then Exit Sub
            Dim LAY As AQTChart = selected_chart.Tag

            If Not LAY Is Nothing Then
                LAY.SaveChart(selected_chart)
            Else
                MsgBox(Chart_not_found)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menchartex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartex.Click

        Try
            If selected_chart Is Nothing Then
                MsgBox(Chart_not_found)
                Exit Sub
            End If

            selected_chart.ImageExport.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menchartref_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartref.Click
        RefreshChart(Nothing)
    End Sub

    ''' <summary>
    ''' Re-reads the selected chart's data with get_data_from_sql set, optionally against another
    ''' database, then redraws it with ReloadData and reports the point count. For example, 12
    ''' points give format_word's text followed by " charted". A non-empty error from get_data stops
    ''' before the reload and leaves the message in the status bar. Any replacement database stays
    ''' set on the AQTChart kept in Tag.
    ''' </summary>
    Private Sub RefreshChart(Optional ByVal RunAgainstDb As AQTDatabase = Nothing)
        Dim errstr As String, ncnt As Integer
        Dim chart As AQTChart

        Try
            ncnt = 0
            '' if it's the same chart, then point to the right database
            If selected_chart Is Nothing Then Exit Sub

            chart = selected_chart.Tag
            If Not chart Is Nothing Then
                Windows.Forms.Cursor.Current = Cursors.WaitCursor

                '' set this to true to get the labels (or for historical data, get_data_from_sql)
                ToolStripStatusLabel1.Text = "Fetching data, please wait....."
                chart.get_data_from_sql = True
                If RunAgainstDb IsNot Nothing Then chart.db = RunAgainstDb

                errstr = chart.get_data(selected_chart, Nothing, ToolStripStatusLabel1, Nothing, abortbutton, False, Nothing)
                Windows.Forms.Cursor.Current = Cursors.Default

                If errstr <> "" Then
                    ToolStripStatusLabel1.Text = errstr
                    Exit Sub
                End If

                '' redraw the data - get it from the stored table object
                ncnt = chart.ReloadData(selected_chart)
                If (ncnt = 0) Then
                    ToolStripStatusLabel1.Text = "Note: no data points charted"
                Else
                    ToolStripStatusLabel1.Text = format_word("value", ncnt, False) & " charted"
                End If
                selected_chart.Refresh()
                selected_chart.Tag = chart
            Else
                MsgBox(Chart_not_found)
            End If

        Catch ex As Exception
            err_msg_simple("chartref", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected chart in its own window. For the object-list chart the layout is the
    ''' object list's chartname.xcf. For the detail chart it is the detail entry's chartname.xcf
    ''' when a system chart is showing; otherwise tname_id is passed as the name and
    ''' systemDefaultChart is set to True.
    ''' </summary>
    Private Sub menchartopen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartopen.Click
        Dim A As New dbachart
        Try
            Dim systemDefaultChart As Boolean = False
            Dim cname As String
            If Object.Equals(selected_chart, xctab) Then
                cname = opt.inidir.value & "\" & ObjListEntry.chartname & ".xcf"
            Else
                If xcchart_showing_system_chart Then
                    cname = opt.inidir.value & "\" & ObjDetailEntry.chartname & ".xcf"
                Else
                    cname = tname_id
                    systemDefaultChart = True
                End If
            End If

            A.db = db
            A.setvars(fullname, Tname, "", systemDefaultChart, db, "", button_id, Tname, cname, True)
            A.Show()
        Catch ex As Exception
            err_msg_simple("dbatab > OpenChart: ", ex.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Prompts for a new .xcf path, starting from the chart's current saveFileName. Cancelling
    ''' changes nothing. Otherwise the new path is kept on the AQTChart, so later plain saves write
    ''' to it too.
    ''' </summary>
    Private Sub menchartsaveas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menchartsaveas.Click
        Try
            If selected_chart Is Nothing Then Exit Sub
            Dim LAY As AQTChart = selected_chart.Tag

            If LAY Is Nothing Then
                MsgBox(Chart_not_found)
                Exit Sub
            End If
            dbamdi.dlgSave.Filter = "Chart Files (*.xcf)|*.xcf"
            dbamdi.dlgSave.FileName = LAY.saveFileName
            dbamdi.dlgSave.FilterIndex = 1
            dbamdi.dlgSave.Title = "Save Chart"
            If dbamdi.dlgSave.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            LAY.saveFileName = dbamdi.dlgSave.FileName
            LAY.SaveChart(selected_chart)

        Catch ex As Exception
            err_msg_simple("dbatnew > SaveChart: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reports how many values xc shows, using the AQTChart in its Tag, in both lbl and the status
    ''' bar; zero gives a warning instead of a count. If Tag holds no AQTChart, the error is
    ''' swallowed and both labels keep their previous text.
    ''' </summary>
    Private Sub do_chart_msg(ByVal xc As Xceed.Chart.ChartControl, ByVal lbl As Label)
        '' Count how many data points are plotted
        Try
            Dim LAY As AQTChart = xc.Tag
            Dim num_vals As Integer = LAY.GetNumValues(xc)

            If num_vals = 0 Then
                lbl.Text = "Warning: no data points charted"
            Else
                lbl.Text = format_word("value", num_vals, False) & " charted"
            End If
            ToolStripStatusLabel1.Text = lbl.Text
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Clicking the detail chart makes it the target of the chart commands. Save, refresh, open and
    ''' refresh-against-database are disabled while it shows a system chart and enabled otherwise.
    ''' </summary>
    Private Sub xcdata_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xcdata.MouseDown
        '' Enable/disable the chart based refresh and saving idividual chart properites if it's a system object
        Try
            Dim mod_chart As Boolean = xcchart_showing_system_chart
            menchartsave.Enabled = Not mod_chart
            menchartref.Enabled = Not mod_chart
            menchartopen.Enabled = Not mod_chart
            menchartrefdb.Enabled = Not mod_chart

            selected_chart = xcdata
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Closes the MDI parent form, which in Windows Forms also closes this child form.
    ''' </summary>
    Private Sub menexitaqt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menexitaqt.Click
        dbamdi.Close()
    End Sub

    ''' <summary>
    ''' Opens the summary form over the selected object's SQL, passing this form and the abort
    ''' button. It stops without a message of its own when Get_Object_SQL returns Nothing, because
    ''' that function has already prompted the user.
    ''' </summary>
    Private Sub SummarizeTable()
        Dim S As String, queryname As String

        Try

            queryname = ""
            S = Get_Object_SQL(queryname)
            If S Is Nothing Then Exit Sub

            dbasumm.button_id = button_id
            dbasumm.setvars(db, S, Nothing, Me, abortbutton)
            dbasumm.Show()
            dbasumm.Focus()
        Catch ex As Exception
            err_msg_simple("dbatab > SummarizeData: ", ex.Message)
        End Try

    End Sub

    Private Sub mensumm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensumm.Click
        SummarizeTable()
    End Sub

    ''' <summary>
    ''' Returns the SQL behind the selected object, or Nothing after a prompt when no table name is
    ''' set. For a query, the text is read from the file named by tname_id and queryname is set to
    ''' that id. For other types, get_colinfo loads the column info and the SQL is taken from the
    ''' tabinfo entry at the returned index. queryname is reset to "" first, so callers see a name
    ''' only for queries.
    ''' </summary>
    Private Function Get_Object_SQL(ByRef queryname As String) As String
        Dim S As String = "", TI As Short, tab_name As String = ""

        ' Find the sql for the table. If it's a query load the text from the query
        queryname = ""
        Dim owner As String = ""
        If Len(Tname) = 0 Then
            MsgBox("Select a table first")
            Return Nothing
        End If
        If xgtab_objtype = "query" Then
            queryname = tname_id

            Dim semi As String
            semi = opt.semidelim(db)
            S = read_file(queryname, 0, False, True, False, True, True, "")
        Else
            TI = get_colinfo(db, "", creator, Tname, "", creator_id, tname_id, ToolStripStatusLabel1, Nothing, False, False, False, "", abortbutton, False, "T", True, "", False)
            S = Module1.tabinfo(TI).sql
            tab_name = Module1.tabinfo(TI).tname
        End If

        Return S
    End Function

    ''' <summary>
    ''' A plain click on the grid ends any pending sort state recorded by the column-manager press.
    ''' </summary>
    Private Sub xgtab_MouseClick(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs) Handles xgtab.MouseClick
        grid_sorting = False
    End Sub

    ''' <summary>
    ''' Marks that a sort may be starting and drops the current selection, because the selected rows
    ''' will no longer be where they were after the sort.
    ''' </summary>
    Private Sub xgtab_colmgr_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        grid_sorting = True
        If Not xgtab_gridsel Is Nothing Then xgtab_gridsel.ResetSelection()
    End Sub

    Private Sub xgtab_SortedColumnsChanged_unused(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' After the object list is re-sorted, the old current row and the detail grid contents no
    ''' longer correspond. The current row is cleared, the detail rows and ec text emptied, and the
    ''' lower data panel collapsed; selection tracking then restarts with StartSel.
    ''' </summary>
    Private Sub xgtab_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtab.Sorted

        '' Clear the current item from the right and lose the current row (so it doesn't come back)
        xgtab.CurrentRow = Nothing
        xgdata.DataRows.Clear()
        ec.Text = ""
        scdata.Panel2Collapsed = True

        grid_sorting = False

        '' reinitialize the selection
        xgtab_gridsel.StartSel()

    End Sub

    ''' <summary>
    ''' Clicking the object-list chart makes it the target of the chart commands and disables the
    ''' same four commands. They are re-enabled only when the detail chart is clicked and is not
    ''' showing a system chart.
    ''' </summary>
    Private Sub xctab_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xctab.MouseDown
        Try
            ' disable all chart buttons for now
            menchartsave.Enabled = False
            menchartref.Enabled = False
            menchartopen.Enabled = False
            menchartrefdb.Enabled = False

            selected_chart = xctab
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Starts the row search in the grid through find_row.
    ''' </summary>
    Private Sub menfilt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menfilt.Click
        find_row()

    End Sub

    ''' <summary>
    ''' Reloads the right-hand detail grid for the current object-list row; any error is reported
    ''' instead of propagating.
    ''' </summary>
    Private Sub RefreshRightGridToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshRightGridToolStripMenuItem.Click
        Try
            ObjectListItemChanged(True)
        Catch ex As Exception
            err_msg_simple("dbatnew > RefreshRightGrid: ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same as menadmntop_DropDownItemClicked: docks the admin toolbar at the clicked item's tag
    ''' position and saves it.
    ''' </summary>
    Private Sub conAdmin_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles conAdmin.ItemClicked
        Dim B As ToolStripMenuItem = e.ClickedItem
        set_admintoolbar_position(B.Tag)
        Save_Setting("Options", "DBExAdminToolBarLocation", B.Tag, False, False, False)
    End Sub
    Private Sub xgtab_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles xgtab.KeyDown

        do_keycode_press(Me.xgtab, e.KeyCode)
    End Sub
    ''' <summary>
    ''' Jumps to the first visible row whose first-column text starts with a character at or after
    ''' the pressed key. Only key codes 48 to 90 ('0' to '9' and 'A' to 'Z') count, and shifted
    ''' presses are skipped. Example: pressing C on rows "Alpha", "beta", "Delta" lands on "Delta",
    ''' since the uppercase comparison finds "D" &gt;= "C" there first. An empty first cell makes
    ''' Substring fail, and the error is reported through err_msg_simple.
    ''' </summary>
    Private Sub do_keycode_press(ByVal xg As GridControl, ByVal KeyCode As Keys)
        Dim istr As String, words() As String, i As Integer

        Try
            If KeyCode < 48 Or KeyCode > 90 Then Exit Sub

            '' Now find the data row based on what's pressed
            If My.Computer.Keyboard.ShiftKeyDown Then Exit Sub
            If KeyCode = 191 Then Exit Sub
            ' In this key range the key code equals the character's code, so ChrW yields the digit
            ' or capital letter directly; for example, Keys.C (67) gives "C".
            istr = ChrW(CInt(KeyCode)).ToString.ToUpper
            '' Go through the data rows
            For i = 0 To xg.DataRows.Count - 1
                If xg.DataRows(i).Cells(0).Value.ToString.Trim.ToUpper.Substring(0, 1) >= istr Then
                    If xg.DataRows(i).Visible Then
                        xg.CurrentRow = xg.DataRows(i)
                        xg.CurrentRow.BringIntoView()
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            err_msg_simple("dbatnew > do_keycode_press: ", ex.Message)
        End Try

    End Sub


End Class
