' Switches the left-hand panel of the database tab among the database explorer, favorites, saved
' queries and object search views, and handles switching the connected database. show_explorer_fav
' is the hub. It reads the explorer_displayed, fav_displayed, query_displayed and
' objsearch_displayed flags and keeps toolbar buttons and menu checks in step with them. It then
' resets the shared grid xgtab and records which view set it up in xgtab_display, before
' rebuilding or re-clicking that view's tree. load_database_info fills cmbdbs. Choosing an entry
' there runs cmbdbs_SelectedIndexChanged, which calls change_database to send a product-specific
' statement and clear cached schema lists, then refreshes the trees.
#Region "Imports actions"
Imports Microsoft.Win32

Imports Xceed.Grid
Imports Xceed.Grid.Viewers
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports System.Drawing.Printing
Imports Syncfusion.Edit.Windows.Forms
#End Region
Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form
#Region "Global variables"
    'objectscope var  gridclicked holds name of what was clicked. This is used for row/col size changed event
    'objectscope var db holds the database structure for query
    'objectscope var db holds the databases group structure for query
    'detail2_id is the name of the highest level clicked

    'name of the database being switched to

    'add favs feature

    'dbExplorer feature

#End Region
#Region "Mainline variables"

#End Region

#Region "Form level objects"
    ''' <summary>
    ''' show_explorer_fav sets the Checked state of these two menu items from explorer_displayed and
    ''' fav_displayed on every call.
    ''' </summary>
    Public WithEvents mendbex As ToolStripMenuItem
    Public WithEvents menfav As ToolStripMenuItem

#End Region
#Region "New Explorer view Code"

    ''' <summary>
    ''' fetch_data is passed on to tv_refresh; False rebuilds the explorer tree without selecting a
    ''' child node. Any error jumps to err_handler, so the steps after the failing line, including
    ''' form_resize, are skipped.
    ''' </summary>
    Private Sub show_explorer_fav(Optional ByVal fetch_data As Boolean = True)
        On Error GoTo err_handler
        'if you re-show the tree from the menus eg change database then you don't want to get/show data

        build_tsexp() 'before was build from setup_xgtab - doesn't need to be rebuilt-just need for the tstv
        build_tstv()
        force_menus_to_be_rebuilt()
        tv.Visible = explorer_displayed
        tvfav.Visible = fav_displayed

        ' The left pane of sc1 opens if any one of the four views is on. The database drop-down
        ' shows only when db.dbsysowner is non-empty, and is always hidden when every view is off.
        If explorer_displayed Or fav_displayed Or query_displayed Or objsearch_displayed Then
            cmbdbs_visible = (Len(db.dbsysowner) > 0)
            sc1.Panel1Collapsed = False
            pnltv2.Visible = True
        Else
            cmbdbs_visible = False
            sc1.Panel1Collapsed = True
            pnltv2.Visible = False
        End If
        cmbdbs.Visible = cmbdbs_visible

        If explorer_displayed Then
        End If

        butt_setchecked(ts, "explorer", explorer_displayed)
        butt_setchecked(ts, "fav", fav_displayed)
        butt_setchecked(ts, "squery", query_displayed)
        butt_setchecked(ts, "objsearch", objsearch_displayed)
        mendbex.Checked = explorer_displayed
        menfav.Checked = fav_displayed
        menobjsearch.Checked = objsearch_displayed

        If explorer_displayed Then

            lbltv.Text = "Database"
            ' xgtab_display records which view last set up xgtab: 0 explorer, 1 favorites, 2
            ' queries, 3 object search. When the explorer already owns the grid, nothing here is
            ' reset or reloaded.
            If xgtab_display <> 0 Then
                xgtab_reset(True)
                If tv.Nodes.Count = 0 Then
                    tv_refresh(True)
                Else
                    'for some reason you have to click two levels to get the data to display.
                    'That suggests you have to load twice when you switch from one dbs to another!!! D'Oh!!
                    If tv.Nodes(0).Nodes.Count < 2 Then
                        ' A root with fewer than two children counts as not yet loaded, so the
                        ' tree is refreshed again, passing fetch_data through.
                        tv_refresh(fetch_data)
                    Else
                        ' With a loaded tree, the current selection is replayed through
                        ' tvNodeClick to refill the freshly reset grid. With no selection, the
                        ' root's first child is selected instead.
                        If tv.SelectedNode IsNot Nothing Then
                            ObjTree = Nothing
                            tvNodeClick(tv.SelectedNode, False)
                        Else
                            If tv.Nodes(0).Nodes.Count > 1 Then
                                tv.SelectedNode = tv.Nodes(0).Nodes(0)
                            End If
                        End If
                    End If
                End If
            End If

            xgtab_display = 0
            pnltv2.Visible = True
            set_txtfilterS_visible()
            ' GoTo L1 only skips the Else line below it. The favorites, queries and object-search
            ' blocks still run, so if several flags are true, the last matching block decides
            ' lbltv.Text and xgtab_display.
            GoTo L1
        Else
            tvfav.Visible = False
        End If

L1:
        If fav_displayed Then

            lbltv.Text = "Favorites"
            ' Favorites already owning the grid (1) means nothing is rebuilt. Otherwise the grid
            ' is reset and styled with the explorer stylesheet chosen for db.
            If xgtab_display = 1 Then
            Else
                xgtab_reset(True)

                ModFav.favorites_setup_xg(xgtab, opt.stylesheet_name_dbexplorerM(db))
                xgtab.BorderStyle = BorderStyle.None
                ' The tree is rebuilt when it is empty or when fav_rebuild was set. fav_rebuild is
                ' cleared further down once the block completes.
                If tvfav.Nodes.Count = 0 Or fav_rebuild Then
                    show_fav_tree()
                Else
                    ObjTree = Nothing
                    If tvfav.SelectedNode IsNot Nothing Then
                        tvFavNodeClick(tvfav.SelectedNode, False)
                    Else
                        If tvfav.Nodes.Count > 0 Then
                            tvfav.SelectedNode = tvfav.Nodes(0)
                        End If
                    End If
                End If
            End If

            xgtab_display = 1
            ' The filter text is cleared each time favorites are shown, even when the grid was not
            ' reset.
            search_string = ""
            txtfilter.Text = ""
            set_filter()
            fav_rebuild = False

            tvfav.Visible = True
            txtfilters.Visible = False
            GoTo L2
        Else
            tvfav.Visible = False
        End If

L2:
        If query_displayed Then
            lbltv.Text = "Queries"
            ' The five cmbtab choices are plain strings, not ListItemObj. That sends
            ' cmbtab_SelectedIndexChanged down its String branch, which re-clicks the selected
            ' query node.
            If xgtab_display = 2 Then
            Else
                xgtab_reset(True)
                queries_setup_xg(xgtab)

                cmbtab.Items.Clear()
                cmbtab.Items.Add("Queries,Results,Charts")
                cmbtab.Items.Add("Queries only")
                cmbtab.Items.Add("Results only")
                cmbtab.Items.Add("Charts only")
                cmbtab.Items.Add("Newest first")
                cmbtab.SelectedIndex = 0
                cmbtab.Visible = True

                ' Fewer than two query nodes counts as not loaded. Otherwise the selected node, or
                ' the first root node if none is selected, is clicked again to refill the grid.
                If tvquery.Nodes.Count < 2 Then
                    show_query_tree()
                Else
                    ObjTree = Nothing
                    If tvquery.SelectedNode IsNot Nothing Then
                        tvQueryNodeClick(tvquery.SelectedNode)
                    Else
                        'in case a node was deleted, choose a different one
                        tvQueryNodeClick(tvquery.Nodes(0))
                    End If
                End If
            End If

            xgtab_display = 2
            search_string = ""
            txtfilter.Text = ""
            set_filter()
            tvquery.Visible = True
            txtfilters.Visible = False
        Else
            tvquery.Visible = False
        End If

        If explorer_displayed Then
        Else
            ' The tsobj chart button is hidden whenever the explorer view is off.
            tsobj.Items("chart").Visible = False
        End If

        ' Unlike the other views, object search resets the grid on every call. chkobjs is filled
        ' by setup_objsearch only while it has no items.
        pnlsearch.Visible = objsearch_displayed
        If objsearch_displayed Then
            lbltv.Text = "Find Objects"
            xgtab_reset(True)
            If chkobjs.Items.Count = 0 Then
                setup_objsearch()
            End If
            xgtab_display = 3
            txtfilters.Visible = False

        End If

        ' cmbtab is disabled only while object search is shown.
        cmbtab.Enabled = Not objsearch_displayed

        ModGrid.grid_set_colmgr_mousedown_event(xgtab, AddressOf xgtab_colmgr_MouseDown)

        ' When the view owning the grid changes, the second panels of sctab and scdata collapse.
        ' Form_Initialize_Renamed sets old_xgtab_display to -1, so the first call always collapses
        ' them.
        If xgtab_display = old_xgtab_display Then
        Else
            old_xgtab_display = xgtab_display
            sctab.Panel2Collapsed = True
            scdata.Panel2Collapsed = True
        End If
        ' Layout is recalculated last, after every visibility change above has been applied.
        Call form_resize()


        Exit Sub
' Errors are reported under the name "show_exp".
err_handler:
        err_msg_simple("show_exp", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Clears rows and columns, then builds the five-column query listing. In the grid_setcols_xg
    ''' call, the type list "s,s,s,i,s" and the flag list "t,t,t,t,f" each have five entries,
    ''' matching the column names in order. Size is the only column typed "i", so all three lists
    ''' must change together.
    ''' </summary>
    Private Sub queries_setup_xg(ByRef xg As GridControl)
        Try
            xg.DataRows.Clear()
            xg.Columns.Clear()
            Call grid_setup_xg(xg, True, True, opt.stylesheet_name_dbexplorerM(db))
            Call grid_lines_xg(xg, False)
            Call grid_setcols_xg(xg, "Name,Type,Changed,Size,Fullname", "", False, "s,s,s,i,s", "t,t,t,t,f", "", True, "", False, "")
            With xg
                .Trimming = StringTrimming.Character
                .BorderStyle = BorderStyle.None
            End With
        Catch e As Exception
            err_msg_simple("dbatnew > queries_setup_xg: ", e.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the explorer tree and resets history. It selects the root's first child only when
    ''' fetch_data is True, but expands that child either way. An empty tree makes tv.Nodes(0)
    ''' throw, which the Catch reports.
    ''' </summary>
    Private Sub tv_refresh(Optional ByVal fetch_data As Boolean = True)
        Dim child_node As TreeNode

        Try
            ToolStripStatusLabel1.Text = "Loading Schema information - please wait"
            xgtab_objtype = ""

            build_tv()
            history_init()
            tv.SelectedNode = Nothing
            If tv.Nodes(0).Nodes.Count > 0 Then
                child_node = tv.Nodes(0).Nodes(0)
                If fetch_data Then
                    tv.SelectedNode = child_node
                End If
                child_node.ExpandAll()
            End If
            tv_changed = True
        Catch e As Exception
            err_msg_simple("dbatnew > tv_refresh: ", e.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' loaddatagrid True suppresses ObjectListItemClicked while the grid is loading, but the chart
    ''' button is still updated for the new entry.
    ''' </summary>
    Private Sub cmbdata_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdata.SelectedIndexChanged
        On Error GoTo err_handler
        If cmbdata.Items.Count = 0 Then Exit Sub
        Dim item As ListItemObj
        If cmbdata.SelectedItem IsNot Nothing Then
            If TypeOf cmbdata.SelectedItem Is ListItemObj Then
                item = cmbdata.SelectedItem
                Dim objentry As AQTCfgObjDetailEntry
                objentry = item.Data
                If loaddatagrid = False Then
                    ObjectListItemClicked(objentry, False)
                End If

                Dim chart_object_exists As Boolean
                ' The chart button shows only when the entry has a chartname. If a system chart is
                ' on screen and the new entry has no chart, the chart panel collapses and the
                ' button is unchecked.
                chart_object_exists = (objentry.chartname <> "")
                tsdet.Items("chart").Visible = chart_object_exists

                If xcchart_showing_system_chart Then
                    If chart_object_exists Then
                    Else
                        scdata.Panel2Collapsed = True
                        butt_setchecked(tsdet, "chart", False)
                    End If
                End If

            End If
        End If
        Exit Sub
err_handler:
        err_msg_simple("cmbdata_SelectedIndexChanged", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Entries starting with "(" are placeholders added by load_database_info, and blnDbatab_load
    ''' suppresses handling while the form loads. Either case leaves the current database untouched.
    ''' </summary>
    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.SelectedIndexChanged
        Dim dbname As Short
        On Error GoTo err_handler
        If cmbdbs.Text.StartsWith("(") Or blnDbatab_load Then
            Exit Sub
        End If
        Dim msg As String
        switchdb = cmbdbs.Text

        ' Picking the database already in use only refreshes the name.
        If switchdb = db.logon_database Then
            set_dbname(db)
        Else
            ' logon_database is set before change_database runs and is restored to prevdb if a
            ' message comes back, so a failed switch leaves db pointing at the old database.
            Dim prevdb As String = db.logon_database
            db.logon_database = switchdb
            If dbug Then Call mod_trace("Switching to a new dbs", switchdb, "", "", "", "", "", "", "")

            msg = change_database(switchdb)
            If Len(msg) > 0 Then
                db.logon_database = prevdb
                ToolStripStatusLabel1.Text = msg
            Else
                ObjTree = Nothing


                If tv_refreshing Then
                Else
                    ' The refresh is skipped while tv_refreshing is set.
                    do_refresh()
                End If


                dbname = cmbdbs.SelectedIndex
                setting_up = "Y"
                ' Once a real database has been switched to, the "(default ...)" placeholder at
                ' index 0 is removed from the list.
                If Microsoft.VisualBasic.Left(VB6GetItemString(cmbdbs, 0), 1) = "(" Then
                    cmbdbs.Items.RemoveAt(0)
                End If

                reset_dbslist()
                history_init()

                Call getODBC_Coltypes(db)

                ' The profile name is read before db.OptProfile is reassigned.
                ' set_database_options runs only when the name differs afterwards.
                Dim prof As String = GetProfileName(db)
                db.OptProfile = GetProfileForDbs(db)
                If prof <> GetProfileName(db) Then
                    Call set_database_options()
                End If

                If fav_displayed Then
                    show_fav_tree()
                End If
                setting_up = "N"
            End If
        End If
        Exit Sub

' msg is empty unless change_database had already returned a message before the error.
err_handler:
        err_msg_simple("dbs_change", Err.Description, "")
        ToolStripStatusLabel1.Text = msg
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, otherwise an error message. The statement depends on
    ''' aqt_type: "I" sends "database", "H" and "N" send "set catalog", PostgreSQL goes through
    ''' PostgresSQLSwitchDB, "DB" sends "use catalog" with a quoted literal, and all others send
    ''' "use". Every branch except the last records db.switchdbs.
    ''' </summary>
    Private Function change_database(ByVal switchdb As String) As String
        Dim ret_rows As Integer
        Dim sqlc As String
        Dim errmsgx As String = ""
        change_database = ""
        Try
            If db.aqt_type = "I" Then
                sqlc = "database " & format_col_name(db, switchdb, False, False)
                errmsgx = SQLExecD(db, sqlc, False, "", True, True, Nothing, 0, Nothing)
                If Len(errmsgx) > 0 Then
                    change_database = errmsgx
                    Exit Function
                End If
                db.switchdbs = switchdb
            ElseIf db.aqt_type = "H" Then
                sqlc = "set catalog " & format_col_name(db, switchdb, False, False)
                errmsgx = SQLExecD(db, sqlc, False, "", True, True, Nothing, 0, Nothing)
                If Len(errmsgx) > 0 Then
                    change_database = errmsgx
                    Exit Function
                End If
                db.switchdbs = switchdb
            ElseIf db.aqt_type = "N" Then
                sqlc = "set catalog " & format_col_name(db, switchdb, False, False)
                errmsgx = SQLExecD(db, sqlc, False, "", True, True, Nothing, 0, Nothing)
                If Len(errmsgx) > 0 Then
                    change_database = errmsgx
                    Exit Function
                End If
                db.switchdbs = switchdb
            ElseIf db.PostgreSQLType Then
                PostgresSQLSwitchDB(db, switchdb, errmsgx)
                If Len(errmsgx) > 0 Then
                    change_database = errmsgx
                    Exit Function
                End If
                db.switchdbs = switchdb
            ElseIf (db.aqt_type = "DB") Then
                ' Single quotes are doubled inside the literal, so a name a'b becomes use catalog
                ' 'a''b'.
                sqlc = "use catalog '" & Replace(switchdb, "'", "''") & "'"
                errmsgx = SQLExecD(db, sqlc, False, "", True, True, Nothing, 0, Nothing)
                If Len(errmsgx) > 0 Then
                    change_database = errmsgx
                    Exit Function
                End If
                db.switchdbs = switchdb
            Else
                sqlc = "use " & format_col_name(db, switchdb, False, False)
                errmsgx = SQLExecD(db, sqlc, False, "", True, True, Nothing, ret_rows, Nothing)
                ' Here an error text counts as failure only when ret_rows is neither 0 nor 1. A
                ' message with ret_rows = 0 still goes on to switch the database below.
                If Len(errmsgx) > 0 And ret_rows <> 0 And ret_rows <> 1 Then
                    change_database = errmsgx
                    Exit Function
                End If
            End If
            db.logon_database = switchdb
            set_dbname(db)
            sbutt.Text = db.name


            'Tables usually located in tablist and schemalist
            db.schemalist.Clear()
            db.tablist.Clear()
            ' tablist and schemalist are emptied so lists from the previous database are not
            ' reused. A new cache is created when either disk-cache option is on for db.
            If opt.use_disk_cache_schemas(db) Or opt.use_disk_cache_objects(db) Then
                db.NewCache()
            End If


        Catch e As Exception
            change_database = e.Message
        End Try
    End Function

    ''' <summary>
    ''' Two kinds of items reach this handler. A ListItemObj holding an AQTCfgObjListEntry opens
    ''' that object. A plain string is one of the query-view choices, which clears ObjListEntry and
    ''' re-clicks the selected query node. Changes made while loaddatagrid is set are ignored.
    ''' </summary>
    Private Sub cmbtab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo err_handler
        If cmbtab.Items.Count = 0 Then Exit Sub
        If loaddatagrid Then Exit Sub

        'gets called when you change the combo drop down in query view or the data view
        Dim item As ListItemObj
        If cmbtab.SelectedItem Is Nothing Then Exit Sub
        If TypeOf cmbtab.SelectedItem Is ListItemObj Then
            item = cmbtab.SelectedItem
            If TypeOf item.Data Is AQTCfgObjListEntry Then
                ObjectTreeItemClicked(item.Data, True)
            End If
        ElseIf TypeOf cmbtab.SelectedItem Is String Then
            ObjListEntry = Nothing
            Dim query_tv As TreeNode = tvquery.SelectedNode
            tvQueryNodeClick(query_tv)
        End If
        Exit Sub

err_handler:
        err_msg_simple("cmbtab_SelectedIndexChanged", Err.Description, "")

    End Sub
#End Region
#Region "Form Events"

    ''' <summary>
    ''' The form registers as active with dbamdi only once sbutt exists. The caption and mode are
    ''' refreshed on every activation.
    ''' </summary>
    Private Sub dbatab_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Try
            If sbutt IsNot Nothing Then
                dbamdi.setactive(Me)
            End If
            dbamdi.set_caption(db)
            setmode()
            gotfocus_Renamed = True
        Catch e As Exception
            err_msg_simple("dbatnew > dbatab_Activated: ", e.Message, "")
        End Try
    End Sub


#End Region
#Region "Standard subs"

    ''' <summary>
    ''' Saves the selected node's Name, rebuilds the tree through favourites_show_tree for switchdb
    ''' with "%", then restores the selection by name. Only root-level nodes are searched. With no
    ''' saved name, the first root node is selected and the whole tree expanded.
    ''' </summary>
    Private Sub show_fav_tree()
        'Work out what fav tree view will look like and rebuild
        On Error GoTo err_handler
        Dim nodename As String
        Dim node_selected_node As TreeNode
        nodename = ""
        prevnode_tvfav = Nothing
        If tvfav.SelectedNode IsNot Nothing Then
            nodename = tvfav.SelectedNode.Name
        End If
        favourites_show_tree(db, tvfav, switchdb, True, "%")
        node_selected_node = Nothing

        If nodename <> "" Then
            For Each node_selected_node In tvfav.Nodes
                If node_selected_node.Name = nodename Then
                    tvfav.SelectedNode = node_selected_node
                    Exit For
                End If
            Next
        End If

        If node_selected_node Is Nothing Then
            node_selected_node = tvfav.Nodes(0)
        End If
        tvfav.SelectedNode = node_selected_node
        tvfav.ExpandAll()
        Exit Sub
err_handler:
        err_msg_simple("show_fav_tree", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Shows a wait cursor and status text while ShowQueryTree fills the given tree, then clears
    ''' both.
    ''' </summary>
    Private Sub query_show_tree(ByRef tv As TreeView)
        On Error GoTo err_handler
        ToolStripStatusLabel1.Text = "Retrieving directories ... please wait"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ShowQueryTree(tv, True)
        ToolStripStatusLabel1.Text = ""
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
err_handler:
        err_msg_simple("show_tree", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Rebuilds the query tree and clicks its first node. It then restores the previous selection
    ''' by Name, searching every level through get_all_nodes, and clicks the result again. Resume
    ''' Next lets these later steps carry on when the tree is empty.
    ''' </summary>
    Private Sub show_query_tree()
        On Error GoTo err_handler
        Dim nodename As String
        Dim node_selected_node As TreeNode
        nodename = ""
        prevnode_tvquery = Nothing
        If tvquery.SelectedNode IsNot Nothing Then
            nodename = tvquery.SelectedNode.Name
        End If

        query_show_tree(tvquery)
        tvQueryNodeClick(tvquery.Nodes(0))

        On Error Resume Next
        'If there are no nodes, point to the top level node
        tvquery.SelectedNode = tvquery.Nodes(0)

        If nodename <> "" Then
            For Each node_selected_node In get_all_nodes(tvquery)
                If node_selected_node.Name = nodename Then
                    tvquery.SelectedNode = node_selected_node
                    Exit For
                End If
            Next
        End If

        tvQueryNodeClick(tvquery.SelectedNode)
        Exit Sub
err_handler:
        err_msg_simple("show_query_tree", Err.Description, "")
    End Sub

    ''' <summary>
    ''' An empty dbname takes db.logon_database. The list query comes from aqt_type ("E"/"M", "I",
    ''' "Y"), and db_group.dblist_query overrides it when set. Any product with a query except "P"
    ''' and "YB" is marked as allowing cross-database queries.
    ''' </summary>
    Private Sub load_database_info(ByRef db As AQTDatabase, ByRef dbname As String)
        On Error GoTo err_handler
        Dim sql As String
        Dim tbuff As Integer
        Dim b_D_specified As Boolean
        Dim catlist As Collection
        Dim cat As String

        If dbug Then Call mod_trace("load_database_info", "", "", "", "", "", "", "", "")
        sql = ""
        b_D_specified = Len(dbname) > 0
        If Not b_D_specified Then
            dbname = db.logon_database
        End If

        Select Case db.aqt_type
            Case "E", "M"
                sql = "SELECT distinct name from master.dbo.sysdatabases order by 1"
            Case "I"
                sql = "Select name from sysmaster:informix.sysdatabases order by 1"
            Case "Y"
                sql = "show databases"
        End Select

        If db_group.dblist_query.Length > 0 Then
            'for dblist defined at server/instance level
            sql = db_group.dblist_query

            'for sqlmx, you have to change the sql to reflectonyour sql system version.
            If db.aqt_type = "H" Then
                sql = amend_sqlmx_system_query(db, sql)
            End If
        End If

        cmbdbs.Items.Clear()

        If sql <> "" Then
            'single dbproduct
            If db.aqt_type <> "P" And db.aqt_type <> "YB" Then
                'all products with different databases can do cross db queries
                db.AllowCrossDatabaseQueries = True
            End If
        End If

        ' The placeholder is added only when both dbname and logon_database are empty. It starts
        ' with "(", so cmbdbs_SelectedIndexChanged ignores it.
        If dbname = "" Then
            'no dab specified
            If db.aqt_type = "H" Then
                cmbdbs.Items.Add("(default catalog)")
            Else
                cmbdbs.Items.Add("(default database)")
            End If
        End If
        tbuff = 1
        ' A leading digit is taken as the tbuff argument for get_data_cmb and stripped. For
        ' example, "2select ..." gives tbuff 2 and sql "select ...".
        Dim dnum As String = Microsoft.VisualBasic.Left(sql, 1)
        If IsNumeric(dnum) Then
            tbuff = Val(dnum)
            sql = Microsoft.VisualBasic.Mid(sql, 2)
        End If

        'here a little routine to read in items if a collection is returned
        If sql = "O" Then
            catlist = db.dbobj.GetCatalogs(errmsg)
            cmbdbs.Items.Clear()
            For Each cat In catlist
                cmbdbs.Items.Add(cat)
            Next
            If cmbdbs.Items.Count = 0 Then
                cmbdbs.Items.Add("(default)")
            End If
        Else
            Call get_data_cmb(db, DLIM, Nothing, sql, Nothing, Nothing, False, cmbdbs, False, tbuff)
        End If

        Dim currbuff As Short
        Dim databasepos As Short
        'if a database is specified make sure it has been selected otherwise just
        'get the first one.
        databasepos = 0
        ' databasepos ends as the last index whose text equals dbname. With items master and
        ' sales, dbname "sales" gives 1.
        If dbname <> "" Then
            For currbuff = 0 To cmbdbs.Items.Count - 1
                If dbname = VB6GetItemString(cmbdbs, currbuff) Then
                    databasepos = currbuff
                End If
            Next
        End If
        'use first

        If dbname = "" Then
            cmbdbs.SelectedIndex = 0
        Else
            If cmbdbs.Items.Count > 0 Then
                'use first
                If databasepos = 0 Then
                    dbname = VB6GetItemString(cmbdbs, 0)
                    If b_D_specified Then
                        'not sure why I wrote this but think it was for /D on the command line
                        blnDbatab_load = False
                    End If
                End If

                cmbdbs.SelectedIndex = databasepos
            End If
            switchdb = dbname
        End If
        Exit Sub
err_handler:
        err_msg_simple("load_database_info", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Resets the form's state fields before use. old_xgtab_display = -1 matches no view number, so
    ''' the first show_explorer_fav call always collapses the detail panels.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        Try
            gridclicked = ""
            detail1 = ""
            detail2 = ""
            detail3 = ""
            detail1_id = ""
            detail2_id = ""
            gotfocus_Renamed = False
            current_objtype = ""
            search_string = ""
            disp_tabcont = False
            menu2_tabtype = False
            blnDbatab_load = False
            do_not_do_filter = False
            has_tb2_items = False
            show_adm = False
            showpref = False
            flexdata_queryno = 0
            doing_rowcolchange = False
            txtfilter_hasfocus = False
            fav_rebuild = False
            explorer_displayed = False
            query_displayed = False
            xgtab_objtype = ""
            xgdata_objtype = ""
            cmbtab_Visible = False
            selected_node = Nothing

            toollist = ""
            default_toollist = ""
            toolbar_id = ""
            showcaption = 0
            toollist_admin = ""
            default_toollist_admin = ""
            toolbar_id_admin = ""
            showcaption_admin = 0
            dropdown_style_admin = 0
            toollist_exp = ""
            toolbar_id_exp = ""
            donotgetdata = False
            changing_filter = False
            loading_grid = False

            old_xgtab_display = -1
            Chart_not_found = "Cannot find information on your chart"
        Catch e As Exception
            err_msg_simple("dbatnew > Form_Initialize_Renamed: ", e.Message, "")
        End Try
    End Sub
#End Region
End Class
