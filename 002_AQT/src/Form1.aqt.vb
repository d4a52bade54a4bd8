' Handles the dbatab form's tree views (object types, favorites, saved query folders), their admin
' menus and the idle-disconnect timer. Each handler routes the click to grid population, DDL
' generation, file management or adm_do_action. A node click reads the aqt_objtree in the node's
' Tag to choose the object type and resets ObjTree, ObjList, filters and menu state before filling
' the middle grid xgtab. middle_grid_display_type records which view last filled that grid: 0 for
' objects, 1 for favorites, 2 for query files. The shared flags loading_grid and loadingtv make
' the click handlers return early while a grid or tree is still loading.
Imports System.Data.Odbc
Imports System.IO
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.XlsIO
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Layout
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Editors.TextEditor
Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Xceed.Grid

Partial Friend Class dbatab
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Dispatches an admin menu item by its key. Keys starting with "ddl" generate DDL for the
    ''' numeric object type in itemtag. That DDL goes to xgtab with the current filter, or to xgdata
    ''' with no filter and schemas shown when rightgrid is set. "filedrop" deletes the selected
    ''' saved query, result or chart file. Any other key either acts on the file in tname_id or
    ''' passes Val(itemtag) to adm_do_action.
    ''' </summary>
    Private Sub admin_item_clicked(itemkey As String, itemtag As String, obtype As String, selected_item As Collection, Optional rightgrid As Boolean = False)
        ' OBT-73
        Dim tag As Short
        Dim obname, filename As String
        Dim schema_displayed As Boolean
        Dim tag2 As Short
        ' A key and tag that are both empty mean no item was chosen.
        If itemkey = "" And itemtag = "" Then Exit Sub
        If ModString.strLeft(itemkey, 3) = "ddl" Then
            tag = Val(itemtag)
            ' Val returns 0 for a non-numeric tag, so a ddl key without a positive tag does
            ' nothing. For example, itemtag "12" gives type 12.
            If tag > 0 Then
                If rightgrid = False Then
                    ' Schema names count as displayed if either the object search view or the
                    ' middle grid shows them. The fifth argument is true only while the grid is in
                    ' favorites mode (type 1).
                    schema_displayed = objsearch_displayed Or middle_grid_has_schema_name
                    tag2 = Val(itemtag)
                    gen_ddl(tag2, xgtab, txtfilter.Text, selected_item, (middle_grid_display_type = 1), schema_displayed, xgtab_objtype)
                Else
                    tag2 = Val(itemtag)
                    gen_ddl(tag2, xgdata, "", selected_item, False, True, xgdata_objtype)
                End If
            End If
            Exit Sub
        End If
        If (obtype = "query" Or obtype = "grd" Or obtype = "xcf") And itemkey = "filedrop" Then
            ' The permission check comes before the confirmation prompt, so the user is never
            ' asked to confirm a delete that is not allowed.
            If Not CanChangeQuery(tname_id, "delete", True) Then
                Exit Sub
            End If
            If MsgBox("Do you want to delete file " & tname_id, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteFile(tname_id)
                statmsg.Text = "File " & tname_id & " deleted"
                ' A results grid file has a companion layout file, named from file_name of the
                ' path with "_layout.txt" appended. That layout file is deleted together with it.
                If obtype = "grd" Then
                    ' Jira 514
                    obname = file_name(tname_id) & "_layout.txt"
                    DeleteFile(obname)
                End If
                ' Favourites are updated only once the file is confirmed gone. If the file still
                ' exists, favourites stay as they are and an error is shown.
                If fileexists(tname_id, True) = False Then
                    favourites_rename_delete_file(db.fav_fname, tname_id, "", "")
                Else
                    MsgBox("Could not delete file")
                End If
                ' Runs the refresh menu handler so the list drops the deleted file.
                menrefm_Click(menrefm, New System.EventArgs())
            End If
            Exit Sub
        End If
		Select Case itemkey
            Case "editfile"
                If Not CanChangeQuery(tname_id, "edit", True) Then
                    Exit Sub
                End If
                edit_file(tname_id, Nothing)
            Case "rename" 'renaming files not done in form1 so OK to not raise form
                If obtype = "query" Or obtype = "grd" Or obtype = "xcf" Then
                    ' Only the three file-backed types are renamed here. Other object types are
                    ' passed to adm_do_action using the tag as the action number.
                    rename_file(tname_id)
                Else
                    adm_do_action(Val(itemtag), obtype, selected_item, True, rightgrid)
                End If
            Case "refresh"
                menrefm_Click(menrefm, New System.EventArgs())
            Case "print"
                menprintm_Click(menprintm, New System.EventArgs())
            Case "move"
                MoveCopyQuery(tname_id)
			Case Else
                adm_do_action(Val(itemtag), obtype, selected_item, True, rightgrid)
        End Select
    End Sub
    ''' <summary>
    ''' Renames a saved file through the dbarename dialog. The shared variable dbarename_file passes
    ''' the current base name into the dialog and carries the user's choice back out. The new path
    ''' keeps the original directory and extension. For example, renaming q1.sql in dir\ to "q2"
    ''' gives dir\q2.sql.
    ''' </summary>
    Private Sub rename_file(filename As String)
        Dim FileNewName, newcmdtexts, file_oname, file_nname As String
        If CanChangeQuery(filename, "rename") = False Then
            Exit Sub
        End If
        file_oname = file_name(file_fname(filename)) 'original filename
        dbarename_file = file_oname 'form dbarename text will be set to filename on load
        dbarename.ShowDialog()
        ' An unchanged or empty name leaves the file alone.
        If dbarename_file <> file_oname And dbarename_file <> "" Then
            newcmdtexts = file_dir(filename) & dbarename_file & "." & file_ext(filename)
            ' Error handling starts here, so only the rename and the steps after it jump to
            ' Err_rename.
            On Error GoTo Err_rename
            Rename(filename, newcmdtexts)
            statmsg.Text = "File " & filename & " renamed to " & newcmdtexts
            ' Favourites that point at the old path are switched to the new path and name.
            favourites_rename_delete_file(db.fav_fname, filename, newcmdtexts, dbarename_file)
            menrefm_Click(menrefm, New System.EventArgs())
            ' Exit Sub stops the success path from falling into the error label below.
            Exit Sub
Err_rename:     msg_box("Error renaming file " & filename & " to " & newcmdtexts & vbNewLine & Err.Description, Me)
        End If
    End Sub

	Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        ' Only status texts longer than 50 characters open in a message box. Clicking a shorter
        ' text does nothing.
        If Len(ToolStripStatusLabel1.Text) > 50 Then
            msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub
    Private Sub sv3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Marks the data grid as the last grid entered, for code that reads gridclicked.
        gridclicked = "xgdata"
    End Sub
    ''' <summary>
    ''' Disconnects an idle session. Every check must pass in this order: the interval is nonzero,
    ''' not already disconnected, no query running, idle time reached, and no open query objects.
    ''' For example, with timeout 30, last_active 10:00 and a tick at 10:31, DateDiff gives 31,
    ''' which is at least 30, so the disconnect goes ahead.
    ''' </summary>
    Private Sub timdbs_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timdbs.Tick
        Dim timeout As Integer
        Dim dboc As aqtdbinterface.aqtdb
        Dim Err_Renamed As String
        Dim rc As Short
        ' An interval of zero turns auto-disconnect off.
        timeout = opt.discint(db)
        If timeout = 0 Then Exit Sub
        dboc = db.dbobj
        If db.have_disconnected = True Then Exit Sub
        If db.doingquery = True Then Exit Sub 'do not disconnect if still running a query
        ' DateDiff in minutes counts minute boundaries crossed between last_active and the current
        ' time of day.
        If Not DateDiff(Microsoft.VisualBasic.DateInterval.Minute, db.last_active, TimeOfDay) >= timeout Then Exit Sub
        'disconnect
        If Not dboc Is Nothing Then
            ' Open query objects on the connection block the disconnect until they are gone.
            If dboc.Queries.Count > 0 Then
                Exit Sub
            End If
        End If
        If dboc Is Nothing Then Exit Sub
        ' An open transaction with no updated rows is committed and restarted so the disconnect
        ' can proceed. If any rows are pending, the user is warned and stays connected.
        If dboc.InTransaction() Then
            'if no rows have been updated, commit and start a new transaction
            If db.dbobj.NumRowsUpdated = 0 Then
                db_commit(db)
                db_trans(db, True) 'start new transaction
            Else
                ToolStripStatusLabel1.Text = "Warning: unable to disconnect from database as have uncommitted changes"
                Exit Sub
            End If
        End If
        If dbug Then
            mod_trace("Auto-disconnect as idle period exceeded", db.name, timeout.ToString)
        End If
        ' Return codes 0 and 1 both count as success. Any other code shows the driver error and
        ' leaves have_disconnected false, so a later tick tries again.
        rc = dboc.Disconnect()
            If rc <> 0 And rc <> 1 Then
            Err_Renamed = dboc.GetError()
            ToolStripStatusLabel1.Text = "Unable to disconnect from database. " & Err_Renamed
            Exit Sub
        Else
            Dim reconnectmsg As String
            ' The note tells the user whether the next query reconnects on its own or a manual
            ' reconnect is needed.
            If opt.AutoReconnect.value > 0 Then
                reconnectmsg = "Will automatically reconnect when you next run a query."
            Else
                reconnectmsg = "Use File > Reconnect to reconnect."
            End If
            ToolStripStatusLabel1.Text = "Note: disconnected from database (idle period exceeded). " & reconnectmsg
            ' Setting this flag makes later ticks stop at the have_disconnected check.
            db.have_disconnected = True
        End If
        ' DoEvents lets the new status text paint right away.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub tooltab_ButtonClick(ByVal Button As ToolStripButton)
    End Sub
    Private Sub tooltab_ButtonMenuClick(ByVal ButtonMenu As ToolStripMenuItem)
    End Sub
    ''' <summary>
    ''' Applies the current ObjTree's menu type and read-only mode. It then decides showpref: the
    ''' schema prefix is shown only when the type is schema-based ("Y") and the database has a
    ''' dbms_owner. ObjListEntry and ObjDetailEntry are cleared so the next list choice starts
    ''' fresh. Errors are reported under this routine's name rather than raised.
    ''' </summary>
    Private Sub setup_window()

        On Error GoTo ErrHandler
        menu2_otype = ObjTree.type
        set_menu_buttons(ObjTree.type)
        'set readonly mode (if any)
        set_readonlymode()
        showpref = False
        If ObjTree.Schema = "Y" Then showpref = True
        If db.dbms_owner = "" Then
            showpref = False
        End If
        ObjListEntry = Nothing
        ObjDetailEntry = Nothing
        Exit Sub
ErrHandler:     err_msg_simple("setup_window", Err.Description)
    End Sub

    Private Sub tooltv_ButtonClick(ByVal Button As ToolStripButton)
        Dim i As Short
        ' "refresh" clears ObjTree, so the next node click sees key 0 and reloads all type
        ' settings. "collap" collapses expanded root nodes from index 1 onward.
        Select Case Button.Tag
            Case "refresh"
                ObjTree = Nothing
                tv_refresh(True)
            Case "collap"
                For i = 1 To tv.Nodes.Count - 1
                    If tv.Nodes(i).IsExpanded Then
                        tv.Nodes(i).Collapse()
                    End If
                Next i
            Case Else
                ' Other button tags are action numbers, passed with no object type or selection.
                adm_do_action(Val(Button.Tag), "", Nothing, True, False)
        End Select
    End Sub
    Private Sub tooltv_ButtonMenuClick(ByVal ButtonMenu As ToolStripMenuItem)
    End Sub
    Private Sub tv_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
    End Sub

    Private Sub tv_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tv.AfterSelect
        Dim n As TreeNode = e.Node
        ' Node colours are updated against prevnode_tv before the click is handled, with the
        ' schema message enabled.
        Set_tv_node_colors(n, prevnode_tv)

        tvNodeClick(tv.SelectedNode, True)

    End Sub
    ''' <summary>
    ''' Handles a click on the object tree. Root nodes and clicks made while a grid or tree is
    ''' loading are ignored. If the node's object key differs from ObjTree.key, the type settings
    ''' are reloaded: ObjTree, ObjList, menus, tab combo, grid and schema filter box. The last-used
    ''' list entry, or else the first one, is then selected. Schema-based parent nodes with an owner
    ''' load schema child nodes into the tree. Every other node applies its filter and fills xgtab.
    ''' doing_click is set while this work runs and is cleared on the normal, schema and error
    ''' exits.
    ''' </summary>
    Private Sub tvNodeClick(ByVal node As TreeNode, ByVal show_schema_msg As Boolean)
        Dim is_parentitem As Boolean
        Dim this_objtype As Short
        Dim is_highestlist As Boolean
        Dim this_objkey As Short
        Dim this_show As Short
        Dim objectcount As Integer
        Dim this_name As String
        Dim this_showID As Short
        Dim objtype As String
        Dim obcount As Double
        Dim findall As Boolean
        Dim ownerfilter As String
        Dim from_cache, shown_from_cache As Boolean
        Dim OTree2 As aqt_objtree
        Dim this_key As Short
        Dim ListEntry As AQTCfgObjListEntry
        Dim xitem As ListItemObj
        Dim NodeFilter, catalog As String
        Dim msg, itemtype As String
        On Error GoTo ErrHandler
        ' A second click while the grid loads only shows a busy note.
        If loading_grid = True Then
            ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Exit Sub
        End If
        If loadingtv = True Then Exit Sub
        Dim Save_Prev_Key As Short
        Dim NodeDesc As String = ""
        ToolStripStatusLabel1.Text = ""
        ' Root nodes carry no object settings, so they are skipped.
        If node.Parent Is Nothing Then Exit Sub
        doing_click = True
        'set display mode of grid (do not show checkboxes)
        middle_grid_display_type = 0
        menfavd.Enabled = False
        butt_setenabled(ts, "favaddm", True)
        cmbtab.Visible = cmbtab.Items.Count > 1
        selectednode = node
        Dim ob As aqt_objtree
        ob = CType(node.Tag, aqt_objtree)
        If Not ob Is Nothing Then
            is_parentitem = ob.is_parentitem
            this_objkey = ob.objkey
            creator = ob.creator
            creator_id = ob.creatorid
            NodeFilter = ob.nodefilter
            ' A parent item is itself the type node, while a child item uses its parent as the
            ' type node.
            If is_parentitem Then
                selectedobjtype_node = node
            Else
                selectedobjtype_node = node.Parent
            End If
            ' A child with key 0 takes its parent's key. For example, key 0 under a parent with
            ' key 5 gives 5.
            If this_objkey = 0 Then
                this_objkey = CType(node.Parent.Tag, aqt_objtree).objkey
            End If
        End If
        If dbug Then
            mod_trace("tv_click", node.FullPath, creator, creator_id, CStr(this_objkey))
        End If
        creator = RTrim(creator)
        If ObjTree Is Nothing Then
            ' A missing ObjTree counts as key 0, so any real key forces the reload below.
            Save_Prev_Key = 0
        Else
            Save_Prev_Key = ObjTree.key
        End If
        If this_objkey <> Save_Prev_Key Then
            'not same type of object so reset settings (for back button)
            ObjTree = db_group.FindObjTree(this_objkey)
            If ObjTree Is Nothing Then
                ObjTree = db_group.FindObjTree(1) 'prevent error if installed new version and now OT=1 does not exist
            End If
            If ObjTree Is Nothing Then
                ObjList = db_group.ObjList.Item(1) 'prevent error if installed new version and now OT=1 does not exist
            Else
                ObjList = db_group.FindObjList(ObjTree.showmenu)
            End If
            setup_window()
            cmbtab_load()
            xgtab_reset(True)
            If Not ob Is Nothing Then
                ' The schema filter box is shown only for schema-based types on a database with an
                ' owner.
                txtfilters.Visible = (ObjTree.Schema = "Y") And (db.dbms_owner <> "")
            End If
            OTree2 = CType(selectedobjtype_node.Tag, aqt_objtree)
            If Not OTree2 Is Nothing Then 'seems that when clicked on directory in favourites it arrives here when OTree2 nVal  and selectedobjtype_node.tag = nothing
                ' changing_filterS stays raised while the schema filter text is set from code.
                changing_filterS = True
                txtfilters.Text = OTree2.nodefilter

                ' An empty node filter shows the placeholder text "Filter schemas".
                If txtfilters.Text = "" Then txtfilters.Text = "Filter schemas"
                changing_filterS = False
            End If
            ' The list entry is restored from the type's last use. Without one, the first cmbtab
            ' item is used, or Nothing if the combo is empty.
            ListEntry = ObjTree.LastObjListEntry
            If ListEntry Is Nothing Then
                If cmbtab.Items.Count > 0 Then
                    xitem = CType(cmbtab.Items.Item(0), ListItemObj)
                    ListEntry = CType(xitem.Data, AQTCfgObjListEntry)
                Else
                    ListEntry = Nothing
                End If
            End If
            ObjectTreeItemClicked(ListEntry)
            ' display object type as formname (jira 471)
            'Jira 517 Display object type and Object Type ID
            Me.Text = get_window_caption(db, ObjTree.query, "", "")
            ' Jira 499 making same as tab label
            lblobj.Text = Me.Text
        End If

        'not sure if the next code is redundant
        tname = "" 'reset object name (for menu items)
        tname_id = "" 'reset object name
        tname_id2 = "" 'reset key
        'greys out menu options
        'uncheck all menu items
        If tsadmin.Visible Then
            ' Index 0 is skipped, and only visible toolbar items are disabled until a row is
            ' selected.
            For this_show = 1 To tsadmin.Items.Count - 1
                If tsadmin.Items(this_show).Visible Then
                    tsadmin.Items(this_show).Enabled = False
                End If
            Next this_show
        End If
        fullname = ""
        If ob Is Nothing Then Exit Sub
        ' For schema-based types with an owner, clicking a parent lists its schemas as tree nodes
        ' instead of filling the grid.
        If is_parentitem = True And (ObjTree.Schema = "Y" And db.dbms_owner <> "") Then
            'get the schema and display all objects in that schema
            If node.Nodes.Count > 0 Then
                'schema objects have already been loaded (in a previous request) and are being redisplayed from cache 
                doing_click = False
                ToolStripStatusLabel1.Text = ""
                node.Expand()
                Exit Sub 'already displayed
            End If
            setting_up = "Y"
            findall = False
            ' Jira 438
            from_cache = opt.use_disk_cache_schemas(db)
            ' Jira 468 Change found_all to from_cache
            ownerfilter = txtfilters.Text
            Me.Text = get_system_info_xg(xgtab, 1, ObjTree.query, db, NodeDesc, "", "", "", showpref, ToolStripStatusLabel1, Nothing, Nothing, "", "", ObjTree.type, node, ownerfilter, abortbutton, Nothing, False, "T", from_cache, shown_from_cache, findall, "", True, obcount)
            ToolStripStatusLabel1.Text = NodeDesc
            If findall Then
                ' The status counts the schema nodes now under this node. A green background marks
                ' a cache load and hints at the refresh shortcut.
                ToolStripStatusLabel1.Text = format_word("schema", node.Nodes.Count, False) & " displayed"
                If shown_from_cache Then
                    ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & " from cache. Hit " & ShortCutName(menreftv) & " to refresh"
                    ToolStripStatusLabel1.BackColor = Color.LightGreen
                End If
            End If
            ' only if Oracle and SYSDATE (jira 117)
            If db.aqt_type = "O" Then
                ' The object count goes to Check_Oracle_Time only for aqt_type "O".
                Check_Oracle_Time(obcount)
            End If
            If node.Nodes.Count = 0 And (ObjTree.query = 1 And db.useodbc = True) Then
                ' showing top level tree (EG all schemas) and no schema names have been populated or no table names have been found with the tree filter so revert back to not showing schema names
                db.dbms_owner = ""
            Else
                node.ExpandAll()
                If node.GetNodeCount(False) = 1 Then
                    ' doing_click is cleared before the only child is selected. That selection
                    ' raises AfterSelect and runs this routine again for the child.
                    doing_click = False
                    tv.SelectedNode = node.FirstNode 'select the one and only node
                End If
                tv_changed = True
                ' Schema nodes are now in the tree, so filling the grid is skipped.
                GoTo Exit_Sub
            End If
        End If

        'set the filter for the type of item selected
        'get the items for the tree node
        do_not_do_filter = True
        txtfilter.Text = NodeFilter
        set_filter()
        do_not_do_filter = False
        If Not donotgetdata Then
            ' always called - this causes the required information to be displayed in the grid
            xgtab_populate(False, node, NodeDesc, 0)
        End If
        form_resize()
        If Len(NodeDesc) > 0 Then ToolStripStatusLabel1.Text = NodeDesc
Exit_Sub:
        doing_click = False
        Exit Sub
' The error path reports the failure and also clears doing_click.
ErrHandler:     msg = "tv_click"
        err_msg_simple(msg, Err.Description)
        doing_click = False
    End Sub

    Private Sub tvfav_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvfav.AfterSelect
        Dim n As TreeNode = e.Node
        Set_tv_node_colors(n, prevnode_tvfav)
        ' Favorites clicks always load without a forced refresh.
        tvFavNodeClick(tvfav.SelectedNode, False)
    End Sub
    ''' <summary>
    ''' Handles a click on the favorites tree, in one of two modes. A favourite marked IsSchemaEntry
    ''' restores its schema, object type and showpref. It finds the first ObjListEntry in any group
    ''' whose query matches, then fills the grid in object mode (0). Any other node lists every
    ''' favourite in its folder in favorites mode (1). Switching between the modes forces the menus
    ''' to be rebuilt.
    ''' </summary>
    Private Sub tvFavNodeClick(ByVal node As TreeNode, Optional ByVal do_refresh As Boolean = False)
        Dim gentext As String = ""
        Dim this_objectDesc As String = ""
        Dim is_parentitem As Boolean
        Dim this_queryno As Short
        Dim this_objkey As Short
        Dim this_show As Short
        Dim this_name As String
        Dim ob As aqt_objtree
        Dim Objgroup As AQTCfgObjList
        Dim FavName As String
        Dim FavObject As favobj
        If loadingtv = True Then Exit Sub
        selectednode = node
        xgtab_reset(False) 'no rse
        loading_grid = True
        FavName = "Favorites"
        ' The node named "db" is the top level. Other names lose their first three characters to
        ' form the folder label, so "abcSales" gives "Favorites in folder Sales".
        If node.Name <> "db" Then FavName = FavName & " in folder " & Mid(node.Name, 4)
        lblobj.Text = FavName
        ob = CType(node.Tag, aqt_objtree)

        If ob Is Nothing Then
            FavObject = Nothing
        Else
            FavObject = CType(ob.tag, favobj)
        End If

        If Not FavObject Is Nothing Then
            If FavObject.IsSchemaEntry Then
                'click on an item in a directory
                ' jira 454s
                do_not_do_filter = True
                txtfilter.Text = ""
                set_filter()
                do_not_do_filter = False
                If middle_grid_display_type <> 0 Then
                    force_menus_to_be_rebuilt()
                End If
                middle_grid_display_type = 0
                this_queryno = FavObject.queryno
                ' get the creator and objtype etc for all favourites under this node (eg all procedures in SQLServer
                ' because when the item is clicked on to display info the creator and obtype are used.
                creator = FavObject.schema
                creator_id = FavObject.schema_id
                menu2_otype = FavObject.objtype
                showpref = FavObject.showpref
                ' The search stops at the first match. If nothing matches, ObjListEntry keeps its
                ' previous value, because the label is reached after the loops anyway.
                For Each Objgroup In db_group.ObjList
                    For Each ListEntry As AQTCfgObjListEntry In Objgroup.ObjListEntry
                        If ListEntry.query = this_queryno Then
                            ObjListEntry = ListEntry
                            GoTo FoundListEntry
                        End If
                    Next ListEntry
                Next Objgroup
FoundListEntry: gentext = ""
                xgtab_populate(do_refresh, node, gentext, this_queryno)
                form_resize()
                If Len(gentext) > 0 Then
                    ToolStripStatusLabel1.Text = gentext
                End If
                Exit Sub
            End If
        End If
        'get all items (not just parent objects) under this directory
        If middle_grid_display_type <> 1 Then
            force_menus_to_be_rebuilt()
        End If
        middle_grid_display_type = 1
        'call a routine that gets all objects in the given node (if FavName is specifed as "" all objects in the tree are returned)
        favorites_setup_xg(xgtab, opt.stylesheet_name_dbexplorerM(db))
        favourites_show_objects_in_node_xg(db, node.Name, xgtab, "%", switchdb)
        'set colmgr
        grid_set_colmgr_mousedown_event(xgtab, AddressOf xgtab_colmgr_MouseDown)
        SetFontSize(xgtab)
        loading_grid = False
        lbltabs.Text = format_word("favorite", xgtab.DataRows.Count) & " displayed"
        lbltabs.BackColor = System.Drawing.SystemColors.Control
        middle_grid_display_type = 1
        menfavd.Enabled = True
        menfavmult.Enabled = False
        butt_setenabled(ts, "favaddm", False)
        ' In favorites mode, both the type combo and its visibility flag are turned off.
        cmbtab.Visible = False
        cmbtab_Visible = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Lists saved files in dirname into xg. ItemsToShow selects the file mask: 1 sql, 2 grd, 3
    ''' xcf, and any other value all files. Each sql, grd or xcf file gets a row with its name,
    ''' friendly type, last write time, size and full path. Row Tag holds the file type, with sql
    ''' stored as "query". The grid is hidden and the wait cursor shown while it fills, and both are
    ''' restored on error.
    ''' </summary>
    Private Sub queries_show_queries_in_dir(ByRef xg As Xceed.Grid.GridControl, ByRef dirname As String, ItemsToShow As Short)
        Dim info As DirectoryInfo
        Dim Files() As FileInfo
        Dim f As System.IO.FileInfo
        Dim newrow As Xceed.Grid.DataRow
        Dim TypeToShow As String
        Dim extension, filetype, filename, lastfile As String
        Dim idx As Short
        Dim picture_object As System.Drawing.Bitmap
        Dim lastitemtype, FriendlyName As String
        Dim include_file As Boolean
        Dim SortedByFilename As Boolean = False

        On Error GoTo ErrHandler
        lastitemtype = ""
        loading_grid = True
        xg.DataRows.Clear()
        xg.Visible = False
        picture_object = Nothing
        ToolStripStatusLabel1.Text = "Retrieving queries ... please wait"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        info = New System.IO.DirectoryInfo(dirname)
        Select Case ItemsToShow
            Case 1
                TypeToShow = "*.sql"
            Case 2
                TypeToShow = "*.grd"
            Case 3
                TypeToShow = "*.xcf"
            Case Else
                TypeToShow = "*.*"
        End Select
        For Each f In info.GetFiles(TypeToShow)
            ' populate the grid
            extension = f.Extension.ToLower
            'extension are uppercase and contain a dot. Need to be in lower case to mach
            'extension in grid_get_cell_icon_xg. Also start after dot. Jira 252
            If extension.StartsWith(".") Then extension = Mid(extension, 2)
            ' Other extensions matched by "*.*" are skipped.
            If extension = "sql" Or extension = "grd" Or extension = "xcf" Then
                filetype = extension
                If extension = "grd" Then
                    FriendlyName = "Results"
                    include_file = (ItemsToShow = 2)
                ElseIf extension = "xcf" Then
                    FriendlyName = "Chart"
                    include_file = (ItemsToShow = 3)
                Else
                    filetype = "query"
                    FriendlyName = "SQL"
                    include_file = (ItemsToShow = 1)
                End If
                include_file = True ' Jira 259 List all files
                If ItemsToShow = 0 Or include_file Then
                    newrow = xg.DataRows.AddNew()
                    newrow.Cells(0).Value = file_name(f.Name)
                    newrow.Cells(1).Value = FriendlyName
                    newrow.Cells(2).Value = f.LastWriteTime.ToString("yyyy-MM-dd HH:mm")
                    newrow.Cells(3).Value = CInt(f.Length)
                    newrow.Cells(4).Value = f.FullName
                    newrow.Tag = filetype
                    ' picture_object is cleared whenever the file type differs from the previous
                    ' row's. Otherwise it is passed on from row to row to grid_set_image.
                    If filetype <> lastitemtype Or lastitemtype = "" Then
                        lastitemtype = filetype
                        picture_object = Nothing
                    End If
                    grid_set_image(newrow.Cells(0), grid_get_cell_icon_xg(db.db_group, filetype), picture_object)
                    newrow.EndEdit()
                    newrow = Nothing
                End If
            End If
        Next f
        ' Option 4 sorts on the date column (index 2).
        If ItemsToShow = 4 Then
            'default sort by date (jira 279)
            xg.SortedColumns.Clear()
            xg.SortedColumns.Add(xg.Columns.Item(2), False)
        End If
        ' jira 394
        GridSetColWidth(xg, opt.maxwidthSys(db))
        loading_grid = False
        xg.CurrentRow = Nothing
        ' Jira 540 set the sort if not already
        SortedByFilename = False
        ' An existing sort on any column is kept. Only an unsorted grid gets an ascending sort on
        ' the name column.
        For Each c As Xceed.Grid.Column In xg.Columns
            If c.SortDirection <> Xceed.Grid.SortDirection.None Then
                SortedByFilename = True
            End If
        Next
        If Not SortedByFilename Then
            xg.Columns(0).SortDirection = Xceed.Grid.SortDirection.Ascending
        End If
        xg.Visible = True
        ToolStripStatusLabel1.Text = ""
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' On error, the grid is shown again, the cursor restored and loading_grid cleared before
' reporting.
ErrHandler:     loading_grid = False
        xg.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        err_msg_simple("queries_show_queries_in_dir", Err.Description)
    End Sub
    Private Sub tvquery_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvquery.AfterSelect
        Dim n As TreeNode = e.Node
        Set_tv_node_colors(n, prevnode_tvquery)
        tvQueryNodeClick(tvquery.SelectedNode)
    End Sub
    ''' <summary>
    ''' Lists the files in the clicked query folder. The heading takes the node name after the root
    ''' node's name and a separator. For example, with root "D:\q" (4 characters) and node
    ''' "D:\q\Monthly", Mid from position 6 gives "Monthly".
    ''' </summary>
    Private Sub tvQueryNodeClick(ByVal node As TreeNode)
        'views the files stored in the directory selected
        'for option selected in cmbtab string starts at 0. 1=sql,2=result,3=chart
        Dim this_query_no As Short
        Dim dirname As String
        Dim characters_in_root As Short
        Dim info As DirectoryInfo

        Try
            If node Is Nothing Then Exit Sub
            If loadingtv = True Then Exit Sub
            xgtab_reset(False)
            selectednode = node
            characters_in_root = CType(tvquery.Nodes(0), TreeNode).Name.Length
            dirname = "Queries"
            ' Jira 487 Include current folder in heading
            Dim current_sub_folder As String = Mid(node.Name, characters_in_root + 2)
            If current_sub_folder <> "" Then
                dirname = dirname & " in folder " & current_sub_folder
            End If
            lblobj.Text = dirname
            middle_grid_display_type = 2
            ' The cmbtab index is the file filter. With no selection, -1 falls to the all-files
            ' case.
            queries_show_queries_in_dir(xgtab, node.Name, CType(cmbtab.SelectedIndex, Short))
            xgtab.CurrentRow = Nothing
            lbltabs.Text = format_word("query", xgtab.DataRows.Count, False) & " in directory " & node.Name
            lbltabs.BackColor = System.Drawing.SystemColors.Control
            menfavd.Enabled = True
            menfavmult.Enabled = False
            butt_setenabled(ts, "favaddm", False)
            SetFontSize(xgtab)
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub
    Private Sub ResetSelection_xgtab(sender As Object, e As EventArgs)
        ' Clears the grid selection helper's selection, if one has been created.
        If Not xgtab_gridsel Is Nothing Then
            xgtab_gridsel.ResetSelection()
        End If
    End Sub

End Class
