' Handles toolbar, context-menu and grid double-click events on the dbatab form by routing each
' clicked item to an existing menu handler or helper. The main toolbar and the editor context menu
' both funnel into item_clicked, which maps a lowercased key to an action. The explorer, tree,
' object and detail toolbars each have their own Select Case blocks for refresh, collapse,
' favourites, history and chart toggling. Chart buttons expand or collapse a split-container panel
' and set the button's checked state to match. The last two methods apply per-connection options
' that hide write and admin controls.
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports Xceed.Grid
Imports Xceed.Chart.Core
Imports Xceed.Chart.Server
Imports Syncfusion.Edit.Windows

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    Private Sub xgtab_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles xgtab.MouseDoubleClick


        Try
            If Me.xgtab.CurrentCell Is Nothing Then Exit Sub
            ' Only a double-click in the first column runs the object action. In any other column
            ' the cell text is shown in a message box when it is longer than 10 characters, so
            ' "ABCDEFGHIJK" (11) pops up and "short" does nothing.
            If Me.xgtab.CurrentColumn.Index > 0 Then
                Dim val As String = Me.xgtab.CurrentCell.Value.ToString
                If Len(val) > 10 Then
                    msg_box(val, Me)
                End If
                Exit Sub
            End If
            do_double_click()

            ' The grid_sorting flag is cleared only on the first-column path, after
            ' do_double_click has run.
            grid_sorting = False

            Exit Sub
        Catch ex As Exception
            err_msg_simple("xgtab_dbclick", ex.Message)
        End Try

    End Sub

    Private Sub menselall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menselall.Click
        If gridclicked = "xgdata" And ec.Visible Then
        End If
        If gridclicked = "xgtab" Then
            xgtab_gridsel.SelectAll()
        Else
            xgdata_gridsel.SelectAll()
        End If
    End Sub
    Private Sub tsexp_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsexp.ItemClicked

        Select Case e.ClickedItem.Name

            Case "refresh"
                ' ObjTree is dropped before either refresh path. When a query is displayed, only
                ' the query tree is rebuilt; otherwise the database info is reloaded first if the
                ' database combo is visible.
                ObjTree = Nothing
                If query_displayed Then
                    query_show_tree(tvquery)
                Else
                    If cmbdbs.Visible Then
                        Dim dbstring As String = cmbdbs.Text
                        ' blnDbatab_load stays True only for the duration of load_database_info,
                        ' so the load runs with that flag raised.
                        blnDbatab_load = True
                        load_database_info(db, dbstring)
                        blnDbatab_load = False

                    End If
                    tv_refresh(True)
                End If

            Case "collapse"  ' just go down one level
                Dim a As Int16
                ' The loop starts at index 1 and only walks top-level nodes, so node 0 keeps its
                ' state and deeper levels are not touched.
                For a = 1 To tv.Nodes.Count - 1
                    If tv.Nodes(a).IsExpanded Then
                        tv.Nodes(a).Collapse()
                    End If
                Next

            Case "favadd"
                ' Every favourite field is blanked so the modal dialog opens without a preset
                ' object, using switchdb as the database. The favourites tree is redrawn after the
                ' dialog closes.
                dbafavadd.db = db
                dbafavadd.objname = ""
                dbafavadd.objtype = ""
                dbafavadd.creator_id = ""
                dbafavadd.tname_id = ""
                dbafavadd.tname_id2 = ""
                dbafavadd.dbname = switchdb
                dbafavadd.cannot_change_query = False
                dbafavadd.AddSchema = False
                dbafavadd.ShowDialog()
                show_fav_tree()

            Case "favorg"
                menfavp_Click(menfavp, New System.EventArgs)

            Case "favdel"
                menfavd_Click(menfavd, New System.EventArgs)

            Case "history"


            Case Else
                ' Items whose names start with "Hist" are history entries whose Tag carries an
                ' ExplorerHist. After one is loaded, the "history" dropdown is emptied so its
                ' entries are rebuilt the next time it is used.
                If strLeft(e.ClickedItem.Name, 4) = "Hist" Then
                    If TypeOf e.ClickedItem.Tag Is ExplorerHist Then
                        history_load_xg(CType(e.ClickedItem.Tag, ExplorerHist), xgtab, ToolStripStatusLabel1, tv, cmbtab, txtfilter.Text, True)
                    End If
                    If tsexp.Items.Item("history") IsNot Nothing Then
                        Dim b As ToolStripDropDownButton
                        b = CType(tsexp.Items.Item("history"), ToolStripDropDownButton)
                        b.DropDownItems.Clear()
                    End If
                Else
                    ' Any other item is treated as an admin action. Its Tag is read with Val as a
                    ' numeric action code, so Tag "3" gives 3 and a non-numeric Tag gives 0. The
                    ' code runs against the items currently selected in the object grid.
                    Dim selitems As Collection
                    Dim a As Short
                    selitems = xgtab_gridsel.GetSelectedItems(0)
                    a = Val(e.ClickedItem.Tag)
                    adm_do_action(a, xgtab_objtype, selitems, True, False)
                End If
                Exit Sub
        End Select

    End Sub
    Private Sub tstv_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tstv.ItemClicked

        Try
            Select Case e.ClickedItem.Name

                Case "refresh"
                    RefreshExplorer()

                Case "collapse"  ' just go down one level
                    ' get_all_nodes covers every depth. Skipping nodes that have no parent leaves
                    ' the root nodes open while all nodes beneath them collapse.
                    For Each n As TreeNode In get_all_nodes(tv)
                        If Not n.Parent Is Nothing Then
                            If n.IsExpanded Then n.Collapse()
                        End If
                    Next

                Case "favadd"
                    dbafavadd.db = db
                    dbafavadd.objname = ""
                    dbafavadd.objtype = ""
                    dbafavadd.creator_id = ""
                    dbafavadd.tname_id = ""
                    dbafavadd.tname_id2 = ""
                    dbafavadd.dbname = switchdb
                    dbafavadd.cannot_change_query = False
                    dbafavadd.AddSchema = False
                    dbafavadd.ShowDialog()
                    show_fav_tree()

                Case "favorg"
                    menfavp_Click(menfavp, New System.EventArgs)

                Case "favdel"
                    menfavd_Click(menfavd, New System.EventArgs)

                Case "history"
                    ' The history dropdown is filled here from the clicked item, and picking one
                    ' of its "Hist" entries lands in Case Else below.
                    history_build(e.ClickedItem, Nothing)

                Case Else
                    If strLeft(e.ClickedItem.Name, 4) = "Hist" Then
                        If TypeOf e.ClickedItem.Tag Is ExplorerHist Then
                            history_load_xg(CType(e.ClickedItem.Tag, ExplorerHist), xgtab, ToolStripStatusLabel1, tv, cmbtab, txtfilter.Text, True)
                        End If
                        If tsexp.Items.Item("history") IsNot Nothing Then
                            Dim b As ToolStripDropDownButton
                            b = CType(tsexp.Items.Item("history"), ToolStripDropDownButton)
                            b.DropDownItems.Clear()
                        End If

                    End If
            End Select

        Catch EX As Exception
            ' tv_refreshing is cleared on failure so a refresh that throws does not leave the tree
            ' marked as still refreshing.
            tv_refreshing = False
            err_msg_simple("dbatab>tstv_ItemClicked", EX.Message)
        End Try

    End Sub
    Private Sub tsobj_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsobj.ItemClicked
        Select Case e.ClickedItem.Name
            Case "refresh"
                menrefm_Click(sender, New System.EventArgs)
            Case "chart"
                ' The chart is only drawn when the panel is being opened; closing just collapses
                ' the panel. The button's checked state then mirrors whether the panel is showing.
                If Me.sctab.Panel2Collapsed Then
                    Me.sctab.Panel2Collapsed = False
                    do_chart_local(xgtab, xctab, Me.lblobj.Text, ObjListEntry.chartname, Me.lbltabs)
                Else
                    Me.sctab.Panel2Collapsed = True
                End If
                butt_setchecked(Me.tsobj, "chart", Not Me.sctab.Panel2Collapsed)
        End Select
    End Sub
    Private Sub tsdet_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsdet.ItemClicked
        Select Case e.ClickedItem.Name
            Case "refresh"
                ObjectListItemChanged(True)
            Case "updown"
                mendetbelow_Click(sender, New System.EventArgs)
            Case "chart"
                If Me.scdata.Panel2Collapsed Then
                    Me.scdata.Panel2Collapsed = False
                    ' xcchart_showing_system_chart is raised before drawing the detail chart; the
                    ' object-grid chart path above does not set it.
                    xcchart_showing_system_chart = True
                    do_chart_local(xgdata, xcdata, Me.lbldet.Text, ObjDetailEntry.chartname, Me.lbldata)
                Else
                    Me.scdata.Panel2Collapsed = True
                End If
                butt_setchecked(Me.tsdet, "chart", Not Me.scdata.Panel2Collapsed)
        End Select
    End Sub
    Private Sub ts_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked

        ' Separators are skipped because they carry no action name.
        If TypeOf e.ClickedItem Is ToolStripSeparator Then Exit Sub
        item_clicked(e.ClickedItem.Name, e.ClickedItem.Tag, False)

    End Sub
    ''' <summary>
    ''' Central dispatcher shared by the main toolbar (keyed by item Name) and the editor context
    ''' menu (keyed by Tag). A Nothing key is ignored, and keys are lowercased so "SQL" and "sql"
    ''' pick the same case. EditControlItemClicked decides whether copy goes to the edit control or
    ''' to the grid copy handler.
    ''' </summary>
    Private Sub item_clicked(ByVal itemkey As String, ByVal itemtag As String, Optional ByVal EditControlItemClicked As Boolean = False)

        Try
            If itemkey Is Nothing Then Exit Sub

            Dim action As String = itemkey.ToLower
            Select Case action

                Case "conn"
                    menconn_Click(Nothing, New System.EventArgs)

                Case "reconn"
                    menreconn_Click(menreconn, New System.EventArgs)

                Case "help"
                    show_help(5, Me)

                Case "table"
                    mendisp_Click(mendisp, New System.EventArgs)

                Case "sql"
                    mensql_Click(mensql, New System.EventArgs)

                Case "find"
                    find_row()

                Case "copy"
                    If EditControlItemClicked Then
                        ec_copy()
                    Else
                        mencopy_Click(mencopy, New System.EventArgs)
                    End If

                ' Group entries such as "load", "export", "datacomp" and "place" do nothing here;
                ' their single (s) and multiple (m) variants carry the work.
                Case "load"

                Case "loads" 'load single
                    menload_Click(menload, New System.EventArgs)

                Case "loadm" 'load Multiple
                    menloadM_Click(menload, New System.EventArgs)

                Case "export"

                Case "exports"
                    Export()

                Case "exportm"
                    ExportAll()

                Case "exporth"
                    ShowExportHistory()

                Case "datacomp"

                Case "datacomps"
                    mendatacomp_Click(mendatacomp, New System.EventArgs)

                Case "datacompm" 'Datacompare multiple
                    mencompM_Click(mendatacomp, New System.EventArgs)

                Case "text"
                    mengensource_Click(mengensource, New System.EventArgs)

                Case "run"
                    menrunproc_Click(menrunproc, New System.EventArgs)

                Case "prop"
                    mendbshelp_Click(mendbshelp, New System.EventArgs)

                Case "explorer" 'database savedobjects
                    mendbex_Click(mendbex, New System.EventArgs)

                Case "alter"
                    show_admin(Not tsadmin.Visible)

                Case "query"
                    menqueryb_Click(menqueryb, New System.EventArgs)

                Case "search"
                    mentabfilt_Click(mentabfilt, New System.EventArgs)

                Case "fav"
                    menfav_Click(menfav, New System.EventArgs)

                Case "favadd"
                    menfavadd_Click(menfavadd, New System.EventArgs)

                Case "favaddm"
                    menfavmult_Click(menfavmult, New System.EventArgs)

                Case "sysmon"
                    menmon_Click(menmon, New System.EventArgs)

                Case "squery"
                    menquery_Click(menquery, New System.EventArgs)

                Case "place"

                Case "selall"
                    ec_selectall()

                Case "wrap"
                    ec_wordwrap()

                Case "rownum"
                    ec_numbers()

                Case "save"
                    ec_copytofile()

                Case "findtxt"
                    ec_find()

                Case "findnext"
                    ec_findnext()

                Case "abort"
                    ' Abort passes the item tag to AbortQuery and also raises the form-level abort
                    ' flag.
                    AbortQuery(db, itemtag)
                    abort = True

                Case "pause"
                    PauseQuery(itemtag)

                Case "summary"
                    SummarizeTable()

                Case "chart"
                    ChartTable()

                Case "merge"
                    MergeTable()

                Case "print"
                    ec_print()

                Case "objsearch"
                    ObjSearch()

                Case "format"
                    ec_format()

                Case "job"
                    menbatch_Click(Nothing, Nothing)

                Case "history"
                    ShowExportHistory()

                Case ""


                Case Else
                    ' The unknown-action message appears only when ralmevel is set; otherwise the
                    ' click is ignored.
                    If ralmevel Then MsgBox("Unknown action: " + itemkey)
            End Select

        Catch ex As Exception
            ' The failing action key is passed along with the exception so the error report shows
            ' which item was clicked.
            err_msg_simple("dbatab>item_clicked", ex, itemkey)
        End Try

    End Sub
    Private Sub cm_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        ' Context menu items are dispatched by their Tag, which serves as both key and tag.
        ' Passing True routes "copy" to the edit control instead of the grid.
        item_clicked(e.ClickedItem.Tag, e.ClickedItem.Tag, True)
    End Sub
    Private Sub ec_findnext()

        Try
            ' Editor commands are ignored while the edit control is hidden.
            If Not ec.Visible Then Exit Sub
            ec.FindNext()
        Catch ex As Exception
            err_msg_simple("dbatnew > ec_findnext: ", ex.Message)
        End Try

    End Sub
    Private Sub ec_find()

        Try
            If Not ec.Visible Then Exit Sub
            ec.ShowFindDialog()
        Catch ex As Exception
            err_msg_simple("dbatnew > ec_find: ", ex.Message)
        End Try

    End Sub

    Private Sub mendbex_DisplayStyleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mendbex.DisplayStyleChanged

    End Sub
    ''' <summary>
    ''' rok is True when the connection is not in read-only mode. It shows or hides the new-row menu
    ''' and the merge button, then re-evaluates the load button for the current object type.
    ''' </summary>
    Public Sub set_readonlymode()    ' dbatab
        Dim rok As Boolean = Not opt.readonlymode(db)
        menNewRow.Visible = rok
        butt_setvis(ts, "merge", rok)
        set_loadbutton_visible(xgtab_objtype)
    End Sub
    ''' <summary>
    ''' The admin system is shown only when the options do not hide it and the connection's admin
    ''' ini file exists. For example, a missing file sets show_adm to False and, with dbug and
    ''' dbugmsg both set, writes a trace line.
    ''' </summary>
    Public Sub set_showadm(ByVal dbugmsg As Boolean)
        show_adm = Not opt.adm_hide_adm(db)
        If show_adm Then
            If Not fileexists(db.adm_inifile, True) Then
                If dbug And dbugmsg Then
                    mod_trace("Admin system not shown " + " as cannot find admin file " + db.adm_inifile)
                End If
                show_adm = False
            End If
        Else
            If dbug And dbugmsg Then
                mod_trace("Admin system not shown " + " on user request")
            End If
        End If
        show_admin(show_adm)
        ' When admin is hidden, the alter and sysmon buttons and the admin and monitor menus are
        ' hidden too. They are not re-shown here when show_adm is True.
        If Not show_adm Then
            butt_setvis(ts, "alter", False)
            butt_setvis(ts, "sysmon", False)
            menadmin.Visible = False
            menmon.Visible = False
        End If
    End Sub
End Class
