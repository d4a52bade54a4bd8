' Handles the object filter box, the object tree, object list and detail menus, and the
' current-row events of the grids on the explorer form. Picking a tree entry in
' ObjectTreeItemClicked clears the selected object, sets up the middle grid for the entry's object
' type and then hands a detail entry to ObjectListItemClicked, which sets up the lower data grid
' and fills it only once an object name is held in Tname. Row changes in that data grid load
' detail1, detail2 and their ids plus ObjDetailR, which ObjectDetailItemClicked then uses to fill
' and show the detail dialog. The filter handler narrows the middle grid's rows and keeps the
' filter text on the selected tree node's tag.
#Region "Imports"

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Utils
Imports System.Math
Imports Xceed.Grid.Reporting
Imports Syncfusion
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms
#End Region

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

#Region "Private Events"

    Private Sub ResetSelection_xgdata(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The selection helper may not exist yet, so the call is skipped instead of failing.
        If xgdata_gridsel Is Nothing Then Exit Sub
        xgdata_gridsel.ResetSelection()
    End Sub

    Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
        Dim dataRow As Xceed.Grid.DataRow
        Dim s As String
        On Error Resume Next

        If selectednode Is Nothing Then Exit Sub

        ' The placeholder that FilterEnter and FilterReset put into the box counts as no filter,
        ' so restoring it never filters on the placeholder words.
        If txtfilter.Text = "Filter objects" Then
            s = ""
        Else
            s = txtfilter.Text
        End If
        SetFilterColour(txtfilter, "Filter")
        ' Unchanged text, for example the placeholder coming back while the filter is already
        ' empty, does not rebuild the grid.
        If search_string = s Then Exit Sub
        search_string = s
        ' The filter is kept on the node's aqt_objtree tag, so each tree node remembers its own
        ' filter.
        If Not selectednode.Tag Is Nothing Then
            Dim ot As aqt_objtree
            ot = selectednode.Tag
            ot.nodefilter = search_string
        End If

        ' With do_not_do_filter set, the text and the per-node filter are recorded but the grid is
        ' left as it is.
        If do_not_do_filter Then Exit Sub

        ' Because On Error Resume Next is in effect, execution still reaches the line that lowers
        ' changing_filter even after a failing step.
        changing_filter = True

        ' The data grid is emptied because its rows belong to the previous current row of the
        ' middle grid, which the new filter may hide.
        xgtab.CurrentRow = Nothing
        xgdata.DataRows.Clear()

        ' An empty filter makes every row visible again, and the status shows the total count, for
        ' example "12 objects displayed" if format_word pluralises.
        If search_string = "" Then
            For Each dataRow In xgtab.DataRows
                dataRow.Visible = True
            Next
            ToolStripStatusLabel1.Text = format_word("object", xgtab.DataRows.Count, False) & " displayed"
        Else
            ' The column argument is 1 when the middle grid carries a schema name column or object
            ' search results are shown, otherwise -1.
            Dim curccol_xgtab As Short = -1
            If middle_grid_has_schema_name Or objsearch_displayed Then
                curccol_xgtab = 1
            End If
            do_filter_xg(search_string, xgtab, ToolStripStatusLabel1, 0, 0, "object", curccol_xgtab, -1, "")
        End If
        ' The status text is copied to lbltabs so the label and the status bar agree.
        lbltabs.Text = ToolStripStatusLabel1.Text
        lbltabs.BackColor = SystemColors.Control

        changing_filter = False

    End Sub

    Private Sub txtfilter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.DoubleClick
        find_row()
    End Sub

    Private Sub txtfilter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.Enter
        ToolStripStatusLabel1.Text = "Double-click for a larger filter window"
        txtfilter_hasfocus = True
        ' Clears the placeholder on entry so the user types into an empty box; the hint above
        ' tells them double-clicking opens find_row.
        FilterEnter(txtfilter, "Filter objects")
    End Sub

    Private Sub txtfilter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.Leave
        txtfilter_hasfocus = False
        set_filter()
    End Sub

    ''' <summary>
    ''' Restores the placeholder for the object filter box; set_filterS does the same for the schema
    ''' filter box.
    ''' </summary>
    Private Sub set_filter()
        FilterReset(txtfilter, "Filter objects")
    End Sub

    Private Sub set_filterS()
        FilterReset(txtfilters, "Filter schemas")
    End Sub

    Private Sub tv_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' Acts on the tree's selected node rather than on e.Node.
        tvNodeClick(tv.SelectedNode, True)
    End Sub

    Private Sub cmbtab_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbtab.SelectedIndexChanged
        ' Forwards to the handler of the same name without the suffix.
        cmbtab_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub cmbdata_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)
        cmbdata_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub cmbdbs_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)
        cmbdbs_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub CustomizeMainToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomizeMainToolbar.Click
        ' The toolbar is rebuilt only when the customise dialog reports a change.
        If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
            show_toolbar()
        End If
    End Sub

    Private Sub mentoolcust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mentoolcust.Click
        mentbcust.PerformClick()
    End Sub

    Private Sub menObjTree_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menObjTree.ItemClicked
        ' Tags may hold an AQTCfgObjListEntry directly or wrapped in a ListItemObj; both lead to
        ' ObjectTreeItemClicked with data fetch, and any other tag is ignored.
        On Error GoTo Err_

        Dim o As Object
        Dim l As ListItemObj


        o = e.ClickedItem.Tag
        If Not o Is Nothing Then
            If TypeOf o Is ListItemObj Then
                l = CType(o, ListItemObj)
                If TypeOf l.Data Is AQTCfgObjListEntry Then
                    ObjectTreeItemClicked(CType(l.Data, AQTCfgObjListEntry), True)
                End If
            Else
                If TypeOf o Is AQTCfgObjListEntry Then
                    ObjectTreeItemClicked(CType(o, AQTCfgObjListEntry), True)
                End If
            End If
        End If
        Exit Sub

Err_:
        err_msg_simple("menObjTree_click", Err.Description, "")

    End Sub
    Private Sub ObjectListItemClicked(ByVal Selected_Item As AQTCfgObjDetailEntry, ByVal donotchangemenu3sel As Boolean)

        ' While doing_click is set, the click is refused with a status note rather than queued.
        If doing_click Then
            ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Exit Sub
        End If

        ' The comparison is by reference, so clicking the entry already shown skips the grid setup
        ' and only repopulates.
        If Not ObjDetailEntry Is Selected_Item Then
            ObjDetailEntry = Selected_Item
            xgdata_setup()
        End If

        ' ObjectTreeItemClicked passes True so restoring a stored entry does not overwrite
        ' LastObjectDetailEntry; menu clicks pass False and record the user's choice.
        If Not donotchangemenu3sel Then
            If Not ObjDetail Is Nothing And Not ObjDetailEntry Is Nothing Then
                ObjDetail.LastObjectDetailEntry = ObjDetailEntry
            End If
        End If

        menu3_set_checked()

        ' ObjectTreeItemClicked empties Tname first, so after a tree change the grid stays
        ' unpopulated until an object is selected.
        If Len(Tname) > 0 Then
            xgdata_populate()
        End If

    End Sub
    Private Sub ObjectDetailItemClicked(ByVal Selected_Item As AQTCfgObjDetailEntry)
        ' Press detail button 
        Dim tx As String = ""
        Dim tx2 As String
        Dim objtype As String
        Dim queryno As Short

        On Error GoTo Err_
        tx2 = ""
        ' ObjDetailR comes from xgdata_CurrentRowChanged; without it there is no detail context
        ' and nothing is shown.
        If ObjDetailR Is Nothing Then Exit Sub
        queryno = Selected_Item.query
        objtype = Selected_Item.entry_obj_type

        ' The dialog's grid is styled and set up for the query before any rows are fetched into
        ' it.
        dbadetail.f = Me

        grid_setup_xg(dbadetail.xgDetail, True, True, opt.stylesheet_name_dbexplorerR(db))
        setup_system_grid_xg(dbadetail.xgDetail, queryno, db, Nothing, False)


        dbadetail.ToolStripStatusLabel1.Text = ""
        If dbug Then Call mod_trace("DBMenu4", "---------->", "query=" & queryno, "", "", "", "", "", "")
        ' With no object selected, the dialog still opens, with a set-up but empty grid.
        If Len(Tname) > 0 Then
            Dim q As ExSysQuery = Get_System_Query(db, queryno)
            Dim qtype As String
            ' A missing query gives an empty type, which takes the get_system_info_xg branch.
            If q Is Nothing Then
                qtype = ""
            Else
                qtype = q.type
            End If
            If qtype = "D" Then
                dbadetail.Text = get_tab_cont_xg(dbadetail.xgDetail, db, "Y", 3, "", detail1, detail2, "", tx2, 30, button_id, dbadetail.ToolStripStatusLabel1, Nothing, detail1_id, detail2_id, abortbutton, Nothing, "")
                dbadetail.ToolStripStatusLabel1.Text = tx2
                ec.Visible = False
                dbadetail.ec.Visible = False

            Else
                dbadetail.objtype = objtype
                dbadetail.Text = get_system_info_xg(dbadetail.xgDetail, 4, queryno, db, tx, detail1, detail2, "", showpref, dbadetail.ToolStripStatusLabel1, dbadetail.comabort, dbadetail.ec, detail1_id, detail2_id, objtype, Nothing, "", abortbutton, Nothing, False, "T", False, False, False, "", False, 0)


                ' An empty tx means no message came back, so the status shows the row count
                ' instead.
                If Len(tx) = 0 Then
                    dbadetail.ToolStripStatusLabel1.Text = format_word("object", dbadetail.xgDetail.DataRows.Count.ToString, False) & " displayed"
                Else
                    dbadetail.ToolStripStatusLabel1.Text = tx
                End If
                ' The dialog's edit control is shown only for query types X, W and Q.
                If qtype = "X" Or qtype = "W" Or qtype = "Q" Then
                    dbadetail.ec.Visible = True
                Else
                    dbadetail.ec.Visible = False
                End If

            End If


        End If
        ' These values are set after population but before ShowDialog so the dialog can act on the
        ' same object and query.
        dbadetail.ObjDetailEntry = Selected_Item
        dbadetail.query_flag = ObjDetailR.flag
        dbadetail.db = db
        dbadetail.button_id = button_id
        dbadetail.dbg = db_group
        dbadetail.ShowDialog()

        Exit Sub

Err_:
        err_msg_simple("ObjectDetailItemClicked", Err.Description, "")

    End Sub
    Private Sub ObjectTreeItemClicked(ByVal Selected_Item As AQTCfgObjListEntry,
                                      Optional ByVal fetch_data As Boolean = True)
        ' Selected Collections in MDI's Select DataItem Menu 
        Dim s As String
        Dim q As Short
        Dim mn As ToolStripMenuItem
        Dim tabdetail As AQTCfgObjDetailEntry
        Dim x As AQTCfgObjectXref

        On Error GoTo Err_
        If cmbtab.Items.Count = 0 Then Exit Sub
        ' The selected object and its ids are cleared, so nothing from the previous object type is
        ' reused.
        Tname = ""
        tname_id = ""
        tname_id2 = ""
        ' loaddatagrid is raised only around the combo index change and the menu check updates.
        loaddatagrid = True
        cmbtab.SelectedIndex = Selected_Item.cmbtab_index

        ' Update menus
        For Each mn In menObjTree.Items
            ' Exactly the menu item whose Tag is this entry, compared by reference, is checked.
            mn.Checked = mn.Tag Is Selected_Item
        Next
        loaddatagrid = False

        ObjTree.LastObjListEntry = Selected_Item

        ' The type, grid and detail setup run only when the entry actually changes; a repeat click
        ' only refetches.
        If Not ObjListEntry Is Selected_Item Then
            ObjListEntry = Selected_Item
            If Not ObjListEntry Is Nothing Then
                menu2_otype = ObjListEntry.objtype
                ' An entry without its own object type falls back to the tree's type.
                If menu2_otype = "" Then
                    menu2_otype = ObjTree.type
                End If
            End If
            ' A queryflag of "s" marks a schema column in the middle grid, which the filter
            ' handler uses to choose column 1.
            middle_grid_has_schema_name = ObjListEntry.queryflag = "s"

            s = menu2_otype
            ' Type "Z" is handled as "T". A numeric type such as "12" is looked up as xref 12 and
            ' replaced by that entry's first object type; if no entry is found the number is kept.
            If s = "Z" Then
                s = "T"
            End If
            If IsNumeric(s) Then
                q = Val(s)

                x = db_group.FindXrefEntry(q)
                If Not x Is Nothing Then
                    s = x.objtype(1)
                End If
            End If

            ObjectTypeChanged(s)
            xgtab_setup()


            ' The entry's last detail view is reused, else the first detail entry of ObjDetail.
            tabdetail = Selected_Item.LastObjDetailEntry
            If tabdetail Is Nothing Then
                ' May have just selected optab
                If ObjDetail.ObjDetailEntry.Count > 0 Then
                    tabdetail = CType(ObjDetail.ObjDetailEntry.Item(1), AQTCfgObjDetailEntry)
                End If
            End If
            ' A detail entry with query 0 is replaced by the first entry; the message box appears
            ' only when philc is set.
            If tabdetail.query = 0 Then
                tabdetail = CType(ObjDetail.ObjDetailEntry.Item(1), AQTCfgObjDetailEntry)
                If philc Then
                    MsgBox("Bad value for ObjDetail.queryno. ObjTree=" & ObjTree.title)

                End If
            End If
            ' True keeps this automatic choice from being stored as the user's last detail view.
            ObjectListItemClicked(tabdetail, True)

            ' Need to show/hide toolstripitems
            tsobj.Items("chart").Visible = ObjListEntry.chartname <> ""
            If ObjListEntry.chartname = "" Then
                sctab.Panel2Collapsed = True
            Else
                butt_setchecked(tsobj, "chart", Not sctab.Panel2Collapsed)
            End If
        End If


        ' Callers pass False to switch views without querying the database.
        If fetch_data Then
            xgtab_populate(False, tv.SelectedNode, "", 0)
        End If

        Exit Sub

Err_:
        err_msg_simple("ObjectTreeItemClicked", Err.Description, "")
        Exit Sub
        Resume Next
    End Sub

    Private Sub menObjList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menObjList.ItemClicked

        Dim s As String
        Dim x As ToolStripMenuItem

        On Error GoTo Err_

        ' Separators, other item kinds and submenu parents are ignored; only leaf menu items act.
        If Not TypeOf (e.ClickedItem) Is ToolStripMenuItem Then Exit Sub
        x = e.ClickedItem
        If x.DropDownItems.Count > 0 Then
            Exit Sub
        End If

        ' Detail entry tags switch the data grid view, and the choice is recorded as the last one.
        If TypeOf x.Tag Is AQTCfgObjDetailEntry Then
            ObjectListItemClicked(CType(x.Tag, AQTCfgObjDetailEntry), False)
        ElseIf TypeOf x.Tag Is String Then
            s = CType(x.Tag, String)
            If s = "" Then
                Exit Sub
            End If

            ' Tags starting with "adm" go to admin_item_clicked with the rest of the tag, for
            ' example "admX" passes "X", and the first selected middle-grid row.
            If ModString.strLeft(s, 3) = "adm" Then
                admin_item_clicked(e.ClickedItem.Name, Mid(s, 4), xgtab_objtype, xgtab_gridsel.GetSelectedItems(0), False)

                Exit Sub
            End If
            ' All other tags act on the currently selected object held in creator, Tname and their
            ' ids.
            Select Case s
                Case "table"
                    display_table(xgtab_objtype, fullname, creator, Tname, creator_id, tname_id, xgtab_objtype)
                Case "query"
                    show_query_builder(xgtab_objtype, creator, Tname, creator_id, tname_id)
                Case "sql"
                    show_sql_window(xgtab_objtype, creator, Tname, creator_id, tname_id)
                Case "export"
                    export_data(creator, Tname, creator_id, tname_id)
                Case "load"
                    load_data(xgtab_objtype, creator, Tname)
                Case "datacomp"
                    compare_data(creator, Tname)
                Case "run"
                    ' The last argument is True when the object type is "P".
                    run_procedure(creator, Tname, creator_id, tname_id, tname_id2, xgtab_objtype = "P")
                Case "editfile"
                    edit_file(tname_id, Nothing)
                Case "rename"
                    rename_file(tname_id)
                Case "summary"
                    SummarizeTable()
                Case "chart"
                    ChartTable()
                Case "merge"
                    MergeTable()
                Case "find"
                    FindTextInTable()
                Case "favadd"
                    menfavadd_Click(Nothing, Nothing)
                Case "favdel"
                    menfavd_Click(Nothing, Nothing)
                Case "rownew"
                    AddNewRow()
                Case "move"
                    MoveCopyQuery(tname_id)
                Case "copy"
                    CopyCell(True)
                Case "copy2"
                    CopyCellWithSchema()
            End Select
        End If
        Exit Sub
Err_:
        err_msg_simple("menObjList_ItemClicked", Err.Description, "")
        ' The cursor is reset so an action stopped by the error does not leave a busy cursor.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub tsadmin_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsadmin.ItemClicked
        ' Uses the toolbar item's Tag as the action and the first selected row of the middle grid
        ' as the target.
        admin_item_clicked(e.ClickedItem.Name, e.ClickedItem.Tag, xgtab_objtype, xgtab_gridsel.GetSelectedItems(0), False)
    End Sub

    Private Sub sc2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sc2.SplitterMoved
        form_resize()
    End Sub

    Private Sub menc_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles menh.DropDownItemClicked
        Dim i As Short
        ' The Tag string is converted to a Short action number for adm_do_action.
        i = CType(e.ClickedItem.Tag, String)
        adm_do_action(i, CType(False, String), Nothing, True, False)
    End Sub
    Private Sub menqueries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menqueries.Click
        dbaqueries.Show()
    End Sub
    Private Sub xgdata_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgdata.CurrentCellChanged
        ' With Shift held the selection extends to the new cell; otherwise a new selection starts
        ' there.
        If My.Computer.Keyboard.ShiftKeyDown Then
            xgdata_gridsel.EndSelection()
        Else
            xgdata_gridsel.StartSel()
        End If
    End Sub
    Private Sub xgdata_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgdata.CurrentRowChanged
        Dim row As Xceed.Grid.DataRow
        Dim objtype As String
        Dim highest_col_index As Short
        ' Group header rows carry no object data and are ignored.
        If TypeOf xgdata.CurrentRow Is GroupManagerRow Then Exit Sub
        row = CType(xgdata.CurrentRow, Xceed.Grid.DataRow)

        ' With no row, the menu and type are cleared so the next row rebuilds the menu.
        If row Is Nothing Then
            menobjdet.Items.Clear()
            xgdata_objtype = ""
            Exit Sub
        End If


        If row.Tag Is Nothing Then
            ' Possible runondetailmenu, tagged with the correct objtype
            build_context_menu(menobjdet, Nothing, Nothing, False, ObjDetailR, False)

        Else
            ' The row's Tag holds its object type; the context menu and ObjDetailR are rebuilt
            ' only when that type changes, and an empty type clears ObjDetailR.
            objtype = CType(row.Tag, String)
            If objtype = "" Then
                ObjDetailR = Nothing
                build_context_menu(menobjdet, objtype, Nothing, False, ObjDetailR, False)
                Exit Sub
            End If
            If xgdata_objtype <> objtype Then
                xgdata_objtype = objtype
                ObjDetailR = db_group.FindObjDetail(xgdata_objtype)
                build_context_menu(menobjdet, objtype, Nothing, False, ObjDetailR, False)
            End If

            ' Column 0 is the first name and column 1 the second; the last two columns hold the
            ' ids. With 5 columns, detail1_id comes from column 3 and detail2_id from column 4,
            ' while a single-column grid takes its one value as detail1_id.
            detail1 = LTrim(CType(row.Cells(0).Value, String))
            highest_col_index = xgdata.Columns.Count - 1

            If highest_col_index > 0 Then
                detail2 = CType(row.Cells(1).Value, String)
                detail1_id = CType(row.Cells(highest_col_index - 1).Value, String)
                detail2_id = CType(row.Cells(highest_col_index).Value, String)
            Else
                detail1_id = CType(row.Cells(highest_col_index).Value, String)
                detail2_id = ""
                detail2 = ""
            End If
            If Not ObjDetailR Is Nothing Then
                ' Flag "*" moves the last column's id into detail1_id and drops the second name
                ' and id.
                If ObjDetailR.flag = "*" Then
                    detail2 = ""
                    detail1_id = detail2_id
                    detail2_id = ""
                End If
                If ObjDetailR.flag = "@" Then
                    detail2 = ""
                End If
                ' Flag "$" uses the selected object's names and the first two cells as ids, with
                ' an empty second id turned into "0".
                If ObjDetailR.flag = "$" Then
                    detail1 = creator
                    detail2 = Tname
                    detail1_id = row.Cells(0).Value.trim
                    detail2_id = CType(row.Cells(1).Value, String)
                    If detail2_id = "" Or detail2_id Is Nothing Then detail2_id = "0"
                End If
            End If

        End If

    End Sub
    Private Sub xgdata_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgdata.Enter
        ' gridclicked records which grid last had focus.
        gridclicked = "xgdata"
    End Sub

    Private Sub xgtab_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgtab.Enter
        gridclicked = "xgtab"
    End Sub

#End Region

    Private Sub menopt_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles menopt.Click
        ' The options dialog opens modally on its info tab; afterwards monitor visibility and
        ' database options are reapplied and mencache_Click runs.
        opt_flag = "N"
        dbaoptions.start_tab = "tabinfo"
        dbaoptions.db = db
        dbaoptions.ShowDialog()
        set_mon_visible()
        set_database_options()
        mencache_Click(Nothing, Nothing)

    End Sub
End Class
