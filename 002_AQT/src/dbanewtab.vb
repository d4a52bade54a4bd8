' Dialog for picking database objects, a schema, or known joins to add to a query. A category
' tree, or a favourites tree, decides which system query fills the object grid. A second tab lists
' relationships from a table already in the query. Load prepares the grids and combos and calls
' showdata, which goes through menview_Click to load_grid or load_grid_fav; node clicks then reach
' flextab_populate_xg, which fetches the rows. OK, copy and cancel return the outcome through
' shared values such as the dbanewtab_* fields, seltabs, seljoins and sql_newtab_return.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Friend Class dbanewtab
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The current category, its list of queries and the chosen query. tvNodeClick replaces them
	''' when the clicked node's category key differs from ObjTree.key. load_grid and
	''' flextab_populate_xg fall back to the first item of the dbg collections when any of them is
	''' Nothing.
	''' </summary>
	Private ObjTree As AQTCfgObjTree
	Private ObjList As AQTCfgObjList
	Private ObjListEntry As AQTCfgObjListEntry
	''' <summary>
	''' Schema of the clicked node, read from its aqt_objtree tag. The "(noschema)" value becomes
	''' empty. It is passed to get_tabname whenever a qualified name is built. In favourites mode,
	''' split_tabname overwrites it from the row text.
	''' </summary>
	Private newtab_creator As String ' Part of structure for when table is created
	''' <summary>
	''' May be empty. get_selection_one then fills it from newtab_creator, so a known schema always
	''' comes with a non-empty id.
	''' </summary>
	Private newtab_creator_id As String
	Private newtab As Short ' if =1 then already done a new table query, if newtab=2 then about to do a 2nd
	''' <summary>
	''' Qualified name of the grid's current row, rebuilt in xgNewTab_CurrentRowChanged and shown by
	''' selection_msg when exactly one row is selected.
	''' </summary>
	Private seltab As String
	Private seljointab As String
	Private rowno As Integer ' row no for results grids
	''' <summary>
	''' Last node handled by either tree. txtsearch_TextChanged writes the filter text into this
	''' node's tag, so tvNodeClick can restore the same filter when the node is visited again.
	''' </summary>
	Private selectednode As TreeNode
	''' <summary>
	''' Last filter text acted on. txtsearch_TextChanged returns early when the box still holds this
	''' value, so writing the same text twice filters only once.
	''' </summary>
	Private search_string As String
	''' <summary>
	''' Empty when the combo shows olddbs or a name starting "(def". For aqt_type "I" it always
	''' takes the combo text.
	''' </summary>
	Private newdbs As String ' the database selected in the TreeView (if there is one)
    Private olddbs As String ' the logon database (if there is one)
	''' <summary>
	''' True only when dbanewtab_type is "DB" and db.db2type is False. In that case a cmbdbs change
	''' records selected_dbs and reports it in the status bar.
	''' </summary>
	Private dbonly As Boolean
	Private selected_dbs As String ' set to the selected database (only if dbonly)
	''' <summary>
	''' Must be set before the form loads, because Load reads its colours, db2type and f.
	''' cmbdb_SelectedIndexChanged can swap it for another database at run time.
	''' </summary>
	Public db As AQTDatabase
	Public dbg As AQTDBGroup
	Public showcopy As Boolean
	Public title As String
	Public showdblist As Boolean
	Public changedb As Boolean ' set when a new database is selected from this form
	Public objname As String ' used in messages "selected <objname>" to describe what is selected
	Public allow_diffdb As Boolean ' set if can choose db in this form
	Public dbname As String
    ''' <summary>
    ''' Set for the length of tvNodeClick. tv_BeforeSelect cancels new selections while it is set,
    ''' and tvNodeClick refuses re-entry with a busy message. Every exit path, the error handler
    ''' included, clears it; otherwise the tree could not be clicked again.
    ''' </summary>
    Private doing_click As Boolean = False
    ''' <summary>
    ''' True while trees and combos are being rebuilt. cmbdbs_SelectedIndexChanged and
    ''' xgJoins_CurrentRowChanged ignore events fired by that work. Load, showdata, build_tv and
    ''' load_grid raise it; showdata and load_grid lower it.
    ''' </summary>
    Private setting_up As Boolean
    Private double_clicked As Boolean
    Public QB As aqtQB

	Public Qopt As QOptions
    ''' <summary>
    ''' QTab whose joins are listed on the join tab. comudr_Click reloads its joins after the UDR
    ''' dialog closes.
    ''' </summary>
    Private selected_tab As QTab
	Private loading_grid As Boolean
	Private f As dbatab
	Public fgui As dbagui
	''' <summary>
	''' True only when the current category has Schema "Y" and db.dbms_owner is not empty. A
	''' "(noschema)" node forces it False. A schema favourite supplies its own value.
	''' </summary>
	Private showpref As Boolean
    ''' <summary>
    ''' Passed to GridSetCurrentCellColor each time the grid's current cell moves.
    ''' </summary>
    Private currentcell As Xceed.Grid.Cell

    ''' <summary>
    ''' Raised while code itself writes txtsearch.Text. txtsearch_TextChanged still records the text
    ''' on the node, but it does not run the grid filter.
    ''' </summary>
    Private do_not_do_filter As Boolean
    ''' <summary>
    ''' The database the form was opened with. Once cmbdb switches to another database,
    ''' check_already_inquery_xg stops highlighting, because tables_already_in_query holds names
    ''' from this database.
    ''' </summary>
    Private init_db As AQTDatabase
    ''' <summary>
    ''' Names supplied by set_table_list. Each is compared case-insensitively against the qualified
    ''' name of every grid row.
    ''' </summary>
    Private tables_already_in_query As Collection

    ''' <summary>
    ''' Raised while show_dbs_list copies f's selected index into cmbtab, so that the copy does not
    ''' start a query through cmbtab_SelectedIndexChanged.
    ''' </summary>
    Private do_not_do_cmbtab_click As Boolean
    ''' <summary>
    ''' Which tree is shown. Load takes it from db.f.fav_displayed, except in schema-only mode or
    ''' when dbanewtab_show_objects is set. menview_Click then sets it from the chosen menu item.
    ''' </summary>
    Private show_favorites As Boolean

    ''' <summary>
    ''' get_selection_one and xgNewTab_CurrentRowChanged read the row cells differently when this is
    ''' 1.
    ''' </summary>
    Private middle_grid_display_type As Short ' 0 = object tree, 1 = favourites

    Sub menu2_setup()

        ' Sets up combo box with choice of queries for selected item in the Tree View

        On Error GoTo err_handler

        Dim menu2 As Short
        Dim title As String
        Dim save_do_not_do_cmbtab_click As Boolean
        Dim qo As ExSysQuery
        Dim ole As AQTCfgObjListEntry

        ' cmbtab is always emptied first, so an empty ObjList leaves an empty, unfilled combo.
        cmbtab.Items.Clear()
        If ObjList Is Nothing Then
            Exit Sub
        End If

        ' Each entry becomes a plain string item. cmbtab_SelectedIndexChanged matches the strings
        ' back to entries by title, with "&" removed the same way.
        For	Each ole In ObjList.ObjListEntry
            menu2 = ole.query

            ' Check if there is a ShowIf attribute for this query
            If ole.ShowIf <> "" Then
                ' An entry whose ShowIf test returns False is skipped by jumping to next_entry.
                If Not sysadmin.adm_showif(db, ole.ShowIf) Then
                    GoTo next_entry
                End If
            End If

            ' added below as the menu items start at 2, not 1
            qo = Get_System_Query(db, menu2)
            If qo IsNot Nothing Then
                ' Only queries that have at least one column and non-empty SQL text are offered.
                ' Entries whose query number Get_System_Query cannot resolve are dropped.
                If qo.cols.Count > 0 And qo.text <> "" Then
                    title = ole.title
                    title = Replace(title, "&", "")
                    cmbtab.Items.Add(title)
                End If
            End If
next_entry:
        Next ole

        ' search_string is cleared before the text box. txtsearch_TextChanged then sees no change
        ' and returns without filtering a grid that is about to be replaced.
        search_string = ""
        txtsearch.Text = ""

        ' only show cmbtab if has more than one entry

        If cmbtab.Items.Count > 1 Then
            cmbtab.Visible = True
        Else
            cmbtab.Visible = False
        End If

        panelResize()

        Exit Sub
err_handler:
        err_msg_simple("menu2_setup: ", Err.Description)
    End Sub

    Private Sub build_tv()
        On Error GoTo err_handler

        ' Loads up TreeView object list

        ' Sets up first object in Treeview (the Tables, Views etc in the database)

        Dim nodX As TreeNode
        Dim nod0 As TreeNode
        Dim nodekey As Short = 0
        Dim image_key As String
        Dim catno As Short
        Dim mtitle As String
        Dim node_object As aqt_objtree
        Dim qo As ExSysQuery
        Dim ot As AQTCfgObjTree


        ' Builds the tree from scratch: a root node keyed "db" and labelled with db.name, with one
        ' child per dbg.ObjTree entry that passes every check below.
        setting_up = True
        tv.Nodes.Clear()

        nodX = tv.Nodes.Add("db", db.name, "Database")
        nodX.EnsureVisible()

        For Each ot In dbg.ObjTree
            ' The counter advances for every entry, including skipped ones, so node names follow
            ' the entry's position. The third entry is always "T3", even when the second was left
            ' out.
            nodekey = nodekey + 1
            catno = ot.query
            qo = Get_System_Query(db, catno)
            If qo IsNot Nothing Then
                ' We check that this query exists  before adding it to the list of items in the database element
                If qo.cols.Count > 0 And qo.text <> "" Then
                    ' ShowIf is evaluated only after the entry's system query is confirmed to
                    ' exist and have columns and text.
                    If ot.ShowIf <> "" Then
                        ' only show this object if the show_if returns 'true' - if it returns false, don't show it
                        If Not Sysadmin.adm_showif(db, ot.ShowIf) Then
                            GoTo next_one
                        End If
                    End If
                    mtitle = ot.type

                    ' showthis applies the dialog's dbanewtab_type filter to the category type, so
                    ' a table-only dialog can hide unrelated categories.
                    If showthis(mtitle) Then
                        ' don't show objects if a different node is selected
                        nod0 = New TreeNode
                        nod0.Name = "T" & CStr(nodekey)

                        ' The icon key is lower-cased. If the image list lacks it, the node uses
                        ' "unknown"; the message appears as a box only under philc and as a trace
                        ' only under dbug.
                        image_key = AQTLcase(grid_get_cell_icon_xg(dbg, ot.type))
                        If tv.ImageList.Images(image_key) Is Nothing Then
                            mtitle = "Build_TV: image key " & image_key & " not found in dbamdi.imglAQT"
                            If philc Then
                                MsgBox(mtitle)
                            End If
                            If dbug Then
                                mod_trace(mtitle)
                            End If
                            image_key = "unknown"
                        End If
                        nod0.ImageKey = image_key
                        nod0.SelectedImageKey = image_key

                        nod0.Text = Replace(ot.title, "&", "")

                        nodX.Nodes.Add(nod0)
                        ' The tag marks the node as a category item with no schema. Its objkey is
                        ' what tvNodeClick compares against ObjTree.key.
                        node_object = New aqt_objtree
                        node_object.creator = ""
                        node_object.creatorid = ""
                        node_object.is_parentitem = True
                        node_object.objkey = ot.key
                        node_object.imagekey = image_key
                        nod0.Tag = node_object
                        nod0.EnsureVisible()

                    End If
                End If
            End If
next_one:
        Next ot
        setting_up = False
        Exit Sub
err_handler:
        err_msg_simple("build_tv", Err.Description)
    End Sub

    Private Sub panelResize()
    End Sub

    Private Sub check_object_types()

        ' check that in searching, we don't get any object types other than the type we have selected

        Dim count As Integer
        Dim this_type As String
        Dim allow_type As Boolean

        For count = 0 To xgNewTab.DataRows.Count - 1
            this_type = xgNewTab.DataRows(count).Tag
            If this_type <> "" Then
                If dbanewtab_type = "%" Then
                    allow_type = True
                ElseIf dbanewtab_type = "" Or dbanewtab_type = "Z" Then
                    allow_type = is_tabletype(this_type)
                ElseIf this_type = "Z" Then
                    allow_type = is_tabletype(dbanewtab_type)
                Else
                    allow_type = (StrComp(dbanewtab_type, this_type, CompareMethod.Text) = 0)
                End If
                If allow_type = False Then
                    xgNewTab.DataRows(count).Visible = False
                End If
            End If
        Next
    End Sub

    Private Sub get_known(ByVal tab As QTab)
        On Error GoTo err_handler

        'Show the known relationship between the new table and the existing tables in the query

        ' get all the known relationhips to the existing tables in the query
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ToolStripStatusLabel1.Text = "Getting information on tables related to " & tab.TabName
        tab.GetAllJoinsForTable()

        build_joinlist_xg(tab)
        ToolStripStatusLabel1.Text = format_word("relationship", xgJoins.DataRows.Count) & " found"
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub
err_handler:
        err_msg_simple("get_known", Err.Description)
    End Sub

    Private Sub get_selection_xg()
        On Error GoTo err_handler

        ' Set up a storage space for the selected tablenames and / or joins, depending on which tab is visible
        ' Called from comcancel_Click, comcopy_click, comok_click and xgNewTab_MouseDoubleClick

        ' Up to 20 tables may be put into the query at the one time

        Dim xgrow As Xceed.Grid.Row
        Dim xgrowdata As Xceed.Grid.DataRow
        Dim qj As QTabJoin

        ' seltabs is filled from index 1, and seltabsnum is its count. Entries beyond seltabsnum
        ' are not cleared, so callers must read only up to seltabsnum.
        seltabsnum = 0

        ' Tables are read only when the first tab is active. With no selected rows, the current
        ' row is used instead, which is how a table-only grid with SelectionMode None still yields
        ' one table.
        If sstable.SelectedIndex = 0 Then
            For Each xgrow In xgNewTab.SelectedRows
                xgrowdata = CType(xgrow, Xceed.Grid.DataRow)
                get_selection_one(xgrowdata)
            Next

            If seltabsnum = 0 Then
                xgrowdata = CType(xgNewTab.CurrentRow, Xceed.Grid.DataRow)
                If xgrowdata IsNot Nothing Then
                    get_selection_one(xgrowdata)
                End If
            End If
        End If

        ' seljoins is emptied on every call. It is refilled only when the join tab is active and
        ' the dialog is neither table-only nor schema-only.
        seljoins.Clear()

        If (dbanewtab_tabonly = False) And (dbanewtab_schemaonly = False) And (sstable.SelectedIndex = 1) Then
            For Each xgrow In xgJoins.SelectedRows
                xgrowdata = CType(xgrow, Xceed.Grid.DataRow)
                ' Only rows tagged by build_joinlist_xg with a QTabJoin are taken. Any other row
                ' is skipped and traced as "gsxg1" under dbug.
                If TypeOf xgrowdata.Tag Is QTabJoin Then
                    qj = CType(xgrowdata.Tag, QTabJoin)
                    seljoins.Add(qj)
                Else
                    If dbug Then
                        mod_trace("gsxg1")
                    End If
                End If
            Next
        End If

        Exit Sub
err_handler:
        err_msg_simple("get_selection", Err.Description)
    End Sub

    Private Sub get_selection_one(ByVal dr As Xceed.Grid.DataRow)
        Dim colno As Short
        Dim txt As String

        ' Appends one row at seltabs(seltabsnum + 1). Once 20 rows are held, further rows are
        ' ignored with a status message, so selecting 25 rows keeps the first 20 in selection
        ' order.
        colno = xgNewTab.Columns.Count()
        If seltabsnum < 20 Then
            seltabsnum = seltabsnum + 1
            txt = dr.Cells(0).Value.ToString.Trim

            ' In favourites mode, cell 0 is split by split_tabname into schema (stored into
            ' newtab_creator) and name, and cells 3 and 4 give the schema id and table id.
            ' Otherwise cell 0 is the name, the last column holds the id, and the schema comes
            ' from the clicked tree node.
            If middle_grid_display_type = 1 Then
                ' for the favourites, 0 is tabname, 3 is creator (schema name) and the last col is the tabname_id
                split_tabname(db, txt, newtab_creator, seltabs(seltabsnum).tabname, False)
                newtab_creator_id = dr.Cells(3).Value
                seltabs(seltabsnum).tabname_id = dr.Cells(4).Value
            Else
                seltabs(seltabsnum).tabname = txt
                If dr.Cells(colno - 1).Value IsNot Nothing Then
                    seltabs(seltabsnum).tabname_id = dr.Cells(colno - 1).Value.ToString.Trim
                End If
            End If

            seltabs(seltabsnum).objtype = dr.Tag
            'this should be the name of the person/role rather than 'user'
            seltabs(seltabsnum).Schema = newtab_creator
            If newtab_creator_id = "" Then
                newtab_creator_id = newtab_creator
            End If
            seltabs(seltabsnum).schema_id = newtab_creator_id
            ' Name is built unquoted and tabname_quoted quoted, both from the same schema, name
            ' and newdbs.
            seltabs(seltabsnum).Name = get_tabname(db, newtab_creator, seltabs(seltabsnum).tabname, False, newdbs)
            seltabs(seltabsnum).tabname_quoted = get_tabname(db, newtab_creator, seltabs(seltabsnum).tabname, True, newdbs)
            seltabs(seltabsnum).dbs = ""
            ' The database is recorded only when cmbdbs is shown and holds a database other than
            ' the one f had, as saved in olddbs.
            If cmbdbs.Visible Then
                If cmbdbs.Text <> olddbs Then
                    seltabs(seltabsnum).dbs = cmbdbs.Text
                End If
            End If
        Else
            ToolStripStatusLabel1.Text = "A maximum of 20 tables can be selected"
        End If

    End Sub

    Private Function get_tablelist() As Collection

        ' get a collection of all the visible rows in the grid

        Dim col As New Collection
        Dim row As Xceed.Grid.DataRow

        ' Only visible rows are collected, so rows hidden by the filter or by check_object_types
        ' are left out. comok_Click hands this collection back as dbanewtab_tablelist.
        For Each row In xgNewTab.DataRows
            If row.Visible Then
                col.Add(VB.Trim(row.Cells(0).Value))
            End If
        Next

        get_tablelist = col

    End Function

    Private Sub load_grid()
        On Error GoTo err_handler2

        ' Loads up TreeView object list

        Dim nodX As TreeNode
        Dim nod0 As TreeNode
        Dim nodekey As Short
        Dim vtype As String
        Dim dbtext As String = ""
        Dim nodSel As TreeNode = Nothing
        Dim sel As Boolean
        ' A missing or unnamed db skips everything and shows the closed-connection message through
        ' nod_err.
        If db Is Nothing Then
            GoTo nod_err
        End If
        If db.name = "" Then
            GoTo nod_err
        End If

        ' Sets up first object in Treeview (the Tables, Views etc in the database)
        ObjTree = f.ObjTree
        ObjList = f.ObjList
        ObjListEntry = f.ObjListEntry

        If ObjTree Is Nothing Then
            ObjTree = CType(dbg.ObjTree.Item(1), AQTCfgObjTree)
        End If
        If ObjList Is Nothing Then
            ObjList = CType(dbg.ObjList.Item(1), AQTCfgObjList)
        End If
        If ObjListEntry Is Nothing Then
            ObjListEntry = CType(ObjList.ObjListEntry.Item(1), AQTCfgObjListEntry)
        End If

        setting_up = True
        tv.Nodes.Clear()

        sel = False

        With f.tv
            If .Nodes.Count < 1 Then
                Call build_tv()
                Call setup_window()
                Exit Sub
            End If
            ' The tree is rebuilt from configuration when f.tv is empty, when its root has fewer
            ' than two categories, or when another database is chosen in newdbs. Otherwise f.tv is
            ' copied three levels deep.
            If .Nodes.Item(0).Nodes.Count < 2 Or newdbs <> "" Then
                Call build_tv()
                Call setup_window()
                Exit Sub
            End If

            ' Top-level nodes are copied as they are; second-level nodes are filtered. nodSel
            ' starts at the first root, so with no selected node in f.tv the root becomes the
            ' selection.
            For Each nod0 In .Nodes
                nodX = tv.Nodes.Add(nod0.Name, nod0.Text, nod0.ImageKey, nod0.SelectedImageKey)
                nodX.Tag = nod0.Tag
                If nodSel Is Nothing Then
                    nodSel = nodX
                End If
                For Each nod1 As TreeNode In nod0.Nodes
                    dbtext = ""
                    ' dbtext stays empty when the tag is not an aqt_objtree or the category key is
                    ' not found. Whether such a node is copied then depends on showthis("").
                    If TypeOf nod1.Tag Is aqt_objtree Then
                        If dbg IsNot Nothing Then
                            Dim ot As AQTCfgObjTree = dbg.FindObjTree(CType(nod1.Tag, aqt_objtree).objkey)
                            If ot IsNot Nothing Then
                                dbtext = ot.type
                            End If
                        End If
                    End If
                    If showthis(dbtext) Then
                        ' don't show objects if a different node is selected
                        nod0 = nodX.Nodes.Add(nod1.Name, nod1.Text, nod1.ImageKey, nod1.SelectedImageKey)
                        nod0.Tag = nod1.Tag
                        If nod1.IsSelected Then
                            nodSel = nod0
                        End If
                        For Each nod2 As TreeNode In nod1.Nodes
                            Dim nod3 As TreeNode = nod0.Nodes.Add(nod2.Name, nod2.Text, nod2.ImageKey, nod2.SelectedImageKey)
                            nod3.Tag = nod2.Tag
                            If nod2.IsSelected Then
                                nodSel = nod3
                            End If
                        Next
                    End If
                Next

            Next
        End With

        If nodX IsNot Nothing Then
            nodX.EnsureVisible()
        End If

        Call setup_window()
        ' Setting SelectedNode raises tv_AfterSelect, and through it tvNodeClick, which fills the
        ' grid for the node that was selected in f.tv.
        If nodSel IsNot Nothing Then
            tv.SelectedNode = nodSel
            nodSel.EnsureVisible()
            nodSel.ExpandAll()
        End If

        vtype = ObjTree.type

        If dbanewtab_schemaonly Then
            ToolStripStatusLabel1.Text = "Selected schema: " & newtab_creator
        End If
        seltabsnum = 0

        ' Tries to find if tables are already selected

        If dbanewtab_schemaonly = False Then
            ' Highlighting is skipped in schema-only mode, where the grid lists schemas, not
            ' tables.
            Call check_already_inquery_xg()
        End If
err_handler:
        ' The normal path and the nod_err path both pass through here, so setting_up is lowered
        ' after either one.
        setting_up = False

        Exit Sub
err_handler2:
        err_msg_simple("dbanewtab_lg", Err.Description)
        Resume Next
nod_err:
        MsgBox("Object Tree cannot be built as the database connection has been closed.")
        GoTo err_handler
    End Sub

    Private Sub load_grid_fav()

        ' ObjTree is cleared so that the next object-tree click sees a category change and reloads
        ' the query list.
        ObjTree = Nothing

        favorites_setup_xg(xgNewTab, opt.stylesheet_name_dbexplorerM(db))
        Dim switchdb As String = ""

        ' The favourites tree is built for newdbs when another database is chosen, otherwise for
        ' f.switchdb, filtered by dbanewtab_type.
        If newdbs = "" Then
            switchdb = f.switchdb
        Else
            switchdb = newdbs
        End If

        favourites_show_tree(db, tvfav, switchdb, True, dbanewtab_type)
        tvNodeClick(tvfav.Nodes(0))


    End Sub

    Private Sub menu2_Click(ByVal fetch_data As Boolean)
        On Error GoTo err_handler

        Dim update_refresh As Boolean

        ' Runs the GridFetch giving all the objects in the selected category for the selected database

        If fetch_data = True Then
            update_refresh = False
            flextab_populate_xg(update_refresh, tv.SelectedNode, 0)
        End If

        Exit Sub
err_handler:
        err_msg_simple("menu2_click", Err.Description)
    End Sub

    Private Sub build_joinlist_xg(ByVal tab As QTab)

        ' Populates the dataview with join information

        Dim text As String
        Dim text1 As String
        Dim rw As Xceed.Grid.DataRow
        Dim jc As QTabJoinCol
        Dim qtj As QTabJoin

        ' One row per join of the table that QB does not already hold. The Tag keeps the QTabJoin
        ' itself for get_selection_xg.
        xgJoins.DataRows.Clear()

        For Each qtj In tab.TabJoins
            If Not QB.JoinIsInQuery(qtj) Then
                rw = xgJoins.DataRows.AddNew
                rw.Cells(0).Value = tab.TabName & " " & tab.Correl
                rw.Cells(1).Value = qtj.rel_tabname
                text = ""
                text1 = ""
                ' Column names are joined with a trailing comma, which strLeft then drops. Join
                ' columns a and b give "a,b," and then "a,b".
                For Each jc In qtj.JoinCols
                    text = text & jc.colname & ","
                    text1 = text1 & jc.rel_colname & ","
                Next
                rw.Cells(2).Value = strLeft(text, Len(text) - 1)
                rw.Cells(3).Value = strLeft(text1, Len(text1) - 1)
                rw.Cells(4).Value = qtj.join_type
                rw.Cells(5).Value = qtj.join_source
                rw.Cells(6).Value = qtj.udralias
                rw.Cells(7).Value = qtj.Desc
                rw.Cells(8).Value = qtj.joinwhere
                rw.Tag = qtj
                rw.EndEdit()
                rw = Nothing
            End If
        Next qtj

        GridSetColWidth(xgJoins, opt.maxwidth(db), False)


    End Sub

    Private Sub setup_fav_objects()
        ' Exactly one of the two trees is visible, and the View menu ticks match it.
        tvfav.Visible = show_favorites
        tv.Visible = Not show_favorites
        _menview_0.Checked = Not show_favorites
        _menview_1.Checked = show_favorites
    End Sub

    Private Sub setup_joingrid_xg()
        On Error GoTo err_handler

        ' Set up the grid which lists the joins for a selected table

        grid_setcols_xg(xgJoins, "From Table,To Table,From Cols,To Cols,Type,Source,Alias,Desc,Where")
        With xgJoins
            .SelectionMode = SelectionMode.MultiExtended
            .ReadOnly = True
            .Columns(8).Visible = False
        End With
        cmr2.AllowSort = True

        Exit Sub
err_handler:
        err_msg_simple("setup_joingrid", Err.Description)
    End Sub

    Private Sub show_dbs_list()
        On Error GoTo err_handler

        ' set the cmbdbs combo from the selected object in the dbatab form (shows which database are selected)

        Dim i As Short
        Dim itm As Object
        ' Mirrors the database and query combos of f. Nothing happens when f is Nothing.
        If f Is Nothing Then Exit Sub

        ' cmbdbs is shown only when all four tests pass: showdblist is set, f's combo is visible,
        ' db is not aqt_type "Y" below version 5, and cross-database queries are allowed.
        If showdblist And f.cmbdbs.Visible And Not (db.aqt_type = "Y" And db.ver < 5) And db.AllowCrossDatabaseQueries Then
            ' olddbs holds f's current database, so picking that same entry later maps back to an
            ' empty newdbs.
            olddbs = f.cmbdbs.Text
            cmbdbs.Visible = True
            ' fill in the databases that can be cross database queried
            cmbdbs.Items.Clear()
            For i = 0 To f.cmbdbs.Items.Count - 1
                cmbdbs.Items.Add(VB6GetItemString(f.cmbdbs, i))
            Next
            cmbdbs.Text = f.cmbdbs.Text
            If db.aqt_type = "I" Then
                newdbs = cmbdbs.Text
            End If
            ' A name starting "(def" means no explicit database, so newdbs is cleared.
            If VB.Left(newdbs, 4) = "(def" Then
                newdbs = ""
            End If
        Else
            cmbdbs.Visible = False
            cmbdbs.Text = ""
        End If

        cmbtab.Visible = f.cmbtab.Visible
        cmbtab.Items.Clear()
        For Each itm In f.cmbtab.Items
            cmbtab.Items.Add(itm)
        Next

        ' The guard flag stops the index copy below from running a query through
        ' cmbtab_SelectedIndexChanged.
        do_not_do_cmbtab_click = True
        cmbtab.SelectedIndex = f.cmbtab.SelectedIndex
        do_not_do_cmbtab_click = False
        ' selected_dbs takes the text of cmbtab here.
        selected_dbs = cmbtab.Text
        Exit Sub
err_handler:
        err_msg_simple("show_dbs_list", Err.Description)
    End Sub

    Private Sub showdata()
        ' Both trees are emptied. menview_Click then runs as if the matching View item were
        ' clicked, so loading always goes through one path; it reads the index from the item's
        ' Tag.
        setting_up = True
        tvfav.Nodes.Clear()
        tv.Nodes.Clear()
        setup_fav_objects()

        If show_favorites Then
            menview_Click(_menview_1, New System.EventArgs)
        Else
            menview_Click(_menview_0, New System.EventArgs)
        End If
        setting_up = False
    End Sub

    Private Function showthis(ByRef t As String) As Boolean

        ' Should this object type be displayed
        If dbanewtab_type = "%" Then
            showthis = True
        ElseIf dbanewtab_type = "" Or dbanewtab_type = "Z" Then
            showthis = is_tabletype(t)
        ElseIf t = "Z" Then
            showthis = is_tabletype(dbanewtab_type)
        Else
            showthis = (dbanewtab_type = t)
        End If
    End Function

    Private Sub cmbdb_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdb.SelectedIndexChanged
        Dim cdb As AQTDatabase
        ' Choosing the database already in use, or a name get_db cannot resolve, does nothing.
        cdb = get_db(cmbdb.Text)
        If db Is cdb Or cdb Is Nothing Then
            Exit Sub
        End If
        ' Switching replaces db, dbg and f together and clears newdbs, then redoes the database
        ' list and reloads. Because init_db no longer matches, rows stop being highlighted.
        db = cdb
        dbg = db.db_group
        newdbs = ""
        f = db.f
        show_dbs_list()
        Call showdata()
    End Sub


    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.SelectedIndexChanged
        ' Changes made while the form is setting up are ignored.
        If setting_up Then Exit Sub
        ' Picking the database f already had gives an empty newdbs; any other entry becomes
        ' newdbs.
        If cmbdbs.Text = olddbs Then
            newdbs = ""
        Else
            newdbs = cmbdbs.Text
        End If

        ' for informix, always have to specify db
        If db.aqt_type = "I" Then
            newdbs = cmbdbs.Text
        End If
        If strLeft(newdbs, 4) = "(def" Then
            newdbs = ""
        End If

        ' Both trees reload for the new database. In database-only mode the chosen name is also
        ' recorded and shown.
        Call showdata()
        If dbonly Then
            selected_dbs = cmbdbs.Text
            ToolStripStatusLabel1.Text = "Selected database: " & selected_dbs
        End If
    End Sub


    Private Sub cmbtab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbtab.SelectedIndexChanged
        ' Set only while show_dbs_list copies the index.
        If do_not_do_cmbtab_click Then
            Exit Sub
        End If

        ' called when using the drop-down box to change the sql that is executed
        If cmbtab.Items.Count = 0 Then
            Exit Sub
        End If
        ' An item may be a ListItemObj carrying its entry, or a plain string of the kind
        ' menu2_setup adds. A string is matched to the first ObjList entry whose title, with "&"
        ' removed, equals it.
        If cmbtab.SelectedItem IsNot Nothing Then
            If TypeOf cmbtab.SelectedItem Is ListItemObj Then
                Dim cd As ListItemObj = CType(cmbtab.SelectedItem, ListItemObj)
                If TypeOf cd.Data Is AQTCfgObjListEntry Then
                    ObjListEntry = CType(cd.Data, AQTCfgObjListEntry)
                    menu2_Click(True)
                End If
            ElseIf TypeOf cmbtab.SelectedItem Is String AndAlso ObjList IsNot Nothing Then
                For Each ole As AQTCfgObjListEntry In ObjList.ObjListEntry
                    If Replace(ole.title, "&", "") = CStr(cmbtab.SelectedItem) Then
                        ObjListEntry = ole
                        menu2_Click(True)
                        Exit For
                    End If
                Next
            End If
        End If

        ' Any filter text in the box is applied again to the newly fetched rows.
        If Len(txtsearch.Text) > 0 Then
            Call do_filter_xg(txtsearch.Text, xgNewTab, ToolStripStatusLabel1, 0, 0, "object")
        End If

    End Sub
	
	Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
		' The Tag of comabort is handed to AbortQuery, and the shared abort flag is raised. The
		' button is enabled only while flextab_populate_xg runs.
		Call AbortQuery(db, comabort.Tag)
		abort = True
	End Sub
	
	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
		' Returns 0 to the caller. In table-only or schema-only mode the name is also cleared, so
		' no earlier value can be mistaken for a choice.
		sql_newtab_return = 0
        If dbanewtab_tabonly = True Or dbanewtab_schemaonly = True Then
            dbanewtab_tabname = ""
        End If
		Me.Close()
	End Sub

    ''' <summary>
    ''' OK (and a double-click in either grid): passes the choice back through the shared
    ''' dbanewtab_* values, seltabs/seltabsnum and seljoins, and closes. In schema-only mode the
    ''' chosen schema is the tree's current schema (or the selected row) and goes back in
    ''' dbanewtab_tabname. With nothing chosen the dialog stays open. Wired by AddHandler in the
    ''' designer piece.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo err_handler

        ' get_selection_xg must run first, because everything below reads the seltabs and seljoins
        ' it fills.
        Call get_selection_xg()

        ' The database, database name and visible table list are handed back before validation, so
        ' they are set even when the dialog stays open.
        dbanewtab_db = db
        dbanewtab_dbname = newdbs
        dbanewtab_tablelist = get_tablelist()

        If dbanewtab_schemaonly Then
            Dim sch As String = newtab_creator
            Dim sch_id As String = newtab_creator_id
            ' Example: with no schema from the tree and one selected row named "sales", both the
            ' schema and its id come from that row.
            If sch = "" And seltabsnum > 0 Then
                sch = seltabs(1).tabname
                sch_id = seltabs(1).tabname_id
            End If
            If sch = "" Then
                MsgBox("You have not selected a schema")
                Exit Sub
            End If
            dbanewtab_tabname = sch
            dbanewtab_schema = sch
            dbanewtab_schema_id = sch_id
            dbanewtab_tabname_id = sch_id
            ' The schema name as get_schemaname forms it for the chosen database goes back in
            ' dbanewtab_query.
            dbanewtab_query = get_schemaname(db, sch, newdbs)
        Else
            ' The dialog stays open only when neither a table nor a join is chosen. A joins-only
            ' choice leaves dbanewtab_tabname and the related fields as they were.
            If seltabsnum = 0 And seljoins.Count = 0 Then
                MsgBox("You have not selected a " & objname)
                Exit Sub
            End If
            ' Only the first selected table fills the single-value fields; all selected tables
            ' remain in seltabs(1 To seltabsnum).
            If seltabsnum > 0 Then
                dbanewtab_tabname = seltabs(1).Name
                dbanewtab_tabname_quoted = seltabs(1).tabname_quoted
                dbanewtab_schema = seltabs(1).Schema
                ' dbanewtab_tname is the quoted name without schema or database, unlike
                ' dbanewtab_tabname.
                dbanewtab_tname = get_tabname(db, "", seltabs(1).tabname, True, "")
                dbanewtab_schema_id = seltabs(1).schema_id
                dbanewtab_tabname_id = seltabs(1).tabname_id
                ' dbanewtab_type is overwritten with the row's object type, so the next opening of
                ' the dialog starts from that type.
                dbanewtab_type = seltabs(1).objtype
            End If
        End If

        ' Returns 1 to the caller only after a valid choice.
        sql_newtab_return = 1
        Me.Close()
        Exit Sub
err_handler:
        err_msg_simple("comok_click", Err.Description)
    End Sub
	
	Private Sub comcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcopy.Click
		
		' Works only in table-only mode: the first selected name, as built by get_tabname, goes to
		' the clipboard. dbanewtab_tabname is cleared, and sql_newtab_return is not set here.
		Call get_selection_xg()
		If dbanewtab_tabonly = True Then
			If seltabsnum = 0 Then
				MsgBox("You have not selected a table")
			Else
				My.Computer.Clipboard.Clear()
                My.Computer.Clipboard.SetText(seltabs(1).Name)
                dbanewtab_tabname = ""
                Me.Close()
			End If
		Else
			
		End If
		
	End Sub

    Public Sub set_table_list(ByVal tablename As String)

        ' this is used if an individual table is passed as parameter - mostly by aqtview so it won't let you join to
        ' the table itself

        tables_already_in_query = New Collection
        tables_already_in_query.Add(tablename)

    End Sub
    Public Sub set_table_list(ByVal QB As aqtQB)

        ' used to pass in the list of tables already in the query so we can
        ' highlight the ones already in the query

        Dim q As QTab

        ' Replaces any earlier list with the TabName of every table in QB.
        tables_already_in_query = New Collection

        For Each q In QB.QTabs
            tables_already_in_query.Add(q.TabName)
        Next
    End Sub

    Private Sub comudr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comudr.Click
        Dim q As QTab
        ' Opens dbaudr in add mode for db.
        dbaudr.db = db
        dbaudr.Tname = ""
        dbaudr.addmode = True
        dbaudr.called_from_dbagui = True
        dbaudr.ShowDialog()
        ' gotudrjoins is cleared on every table in the query, and the selected table's known joins
        ' are then listed again.
        For Each q In QB.QTabs
            q.gotudrjoins = False
        Next
        If selected_tab IsNot Nothing Then
            get_known(selected_tab)
        End If
    End Sub
    Private Sub dbanewtab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_handler

        ' Initialise all the grids
        Dim i As Short

        ' Load order matters: the title, colours, grids and combos are set up first, Me.Show is
        ' called, and showdata fills the trees last. setting_up stays raised throughout.
        Call initialise_form(Me)
        Call init_menubar(MainMenu1)
        window_setpos_simple(Me, 3, 32, "SelectTable")

        setting_up = True

        Me.Text = title
        Call set_backcolor(Me, db)
        ' newdbs is reset on every load, so a database chosen during an earlier use of the dialog
        ' is not carried over.
        newdbs = ""
        dbanewtab_db = db
        init_db = db

        If objname = "" Then
            objname = "table"
        End If
        ' A fresh seljoins collection is created on each load, so joins from an earlier use are
        ' not returned again.
        seljoins = New Collection

        sstable.SelectedIndex = 0 ' select the tables tag

        cmbseltab.Items.Clear()

        ' If type starts with an asterisk, remove it (it is just there to help parse out a new table from a multi-table selection
        If strLeft(dbanewtab_type, 1) = "*" Then
            dbanewtab_type = Mid(dbanewtab_type, 2)
        End If
        dbonly = dbanewtab_type = "DB" And db.db2type = False

        grid_setup_xg(xgNewTab, True, True, opt.stylesheet_name_dbexplorerM(db))

        With xgNewTab
            .BorderStyle = BorderStyle.None
        End With

        If dbanewtab_tabonly = False Then
            Label1.Visible = True
            ToolStripStatusLabel1.Text = Label1.Text
        Else
            Label1.Visible = False
            ToolStripStatusLabel1.Text = ""
        End If


        set_selection_mode()
        cmr1.AllowSort = True

        cmbdb.Enabled = allow_diffdb
        ' The join grid is set up only when joins can be chosen, meaning neither table-only nor
        ' schema-only mode.
        If dbanewtab_tabonly = False And dbanewtab_schemaonly = False Then
            grid_setup_xg(xgJoins, True, True, "simple")
            setup_joingrid_xg()
        End If

        If showcopy Then
            comcopy.Visible = True
        Else
            comcopy.Visible = False
        End If
        ' Set up the ImageList
        tv.ImageList = dbamdi.imglAQT
        tvfav.ImageList = dbamdi.imagetab

        If dbanewtab_tabonly = False And dbanewtab_schemaonly = False Then
            Label1.Visible = True
        End If

        If dbanewtab_schemaonly Then
            sstable.TabPages(0).Text = "Select Schema"
        End If


        ' show the select relationships tab if a new query or if it is showing a query

        Dim qtabcount As Short

        If QB Is Nothing Then
            qtabcount = 0
        Else
            qtabcount = QB.QTabs.Count
        End If

        ' With table-only or schema-only mode, or with no tables in the query, there is nothing to
        ' join from. The join page is then taken out of sstable and added to tc.
        If dbanewtab_tabonly = True Or dbanewtab_schemaonly = True Or qtabcount = 0 Then
            If sstable.TabPages.Count = 2 Then
                sstable.TabPages.Remove(_sstable_TabPage1)
            End If
            tc.TabPages.Add(_sstable_TabPage1)
        Else
            If sstable.TabPages.Count = 1 Then
                sstable.TabPages.Add(_sstable_TabPage1)
            End If
        End If

        ' add the databases to the cmbdb combo
        load_cmbdbs(cmbdb, db)

        If db IsNot Nothing Then
            f = db.f
        End If
        ' Favourites open first only if the database's f shows them and the dialog is not
        ' schema-only. dbanewtab_show_objects then forces the object tree.
        If f IsNot Nothing And db IsNot Nothing Then
            show_favorites = db.f.fav_displayed And Not dbanewtab_schemaonly
        End If
        ' just use objects if non-db user object
        If dbanewtab_show_objects Then
            show_favorites = False
        End If

        show_dbs_list()

        Me.Show()

        Call showdata()
        Exit Sub
err_handler:
        err_msg_simple("dbanewtab_load", Err.Description)
        ' On the error path setting_up is lowered here; on the normal path showdata lowers it.
        setting_up = False
    End Sub

    Public Sub check_already_inquery_xg()

        ' Nothing is highlighted before the grid has columns, or after the database has changed
        ' since Load.
        If xgNewTab.Columns.Count < 1 Then
            Exit Sub
        End If
        If init_db IsNot db Then
            Exit Sub ' the database has changed from when it was loaded
        End If

        'Tries to find if tables are already selected

        Dim tabname As String

        For Each row As Xceed.Grid.DataRow In xgNewTab.DataRows
            ' Cell 0 is qualified with the current schema and newdbs, then compared
            ' case-insensitively with each name from set_table_list. A match paints the row
            ' yellow; rows are never repainted back.
            tabname = get_tabname(db, newtab_creator, VB.Trim(row.Cells(0).Value), False, newdbs)

            If tables_already_in_query IsNot Nothing Then
                For Each col As String In tables_already_in_query
                    If StrComp(tabname, col, CompareMethod.Text) = 0 Then
                        row.BackColor = Color.Yellow
                        If dbanewtab_tabonly Then
                            ToolStripStatusLabel1.Text = "Note: highlighted table(s) already in query"
                        End If
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub dbanewtab_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Cleared so the next load defaults objname to "table". dbanewtab_show_objects is reset,
        ' trees and grids are emptied, and the position is saved under the same 3 and 32 values
        ' Load reads.
        objname = ""
        tv.Nodes.Clear()
        tvfav.Nodes.Clear()
        dbanewtab_show_objects = False
        xgJoins.DataRows.Clear()
        xgNewTab.DataRows.Clear()
        window_savepos_simple(Me, 3, 32)
    End Sub

    Private Sub menref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menref.Click
        ' Re-runs the current category's query with refresh requested, for the selected node.
        Dim update_refresh As Boolean = True
        flextab_populate_xg(update_refresh, tv.SelectedNode)
    End Sub
    Private Sub menview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menview_1.Click, _menview_0.Click
        Dim index As Short = CShort(Val(eventSender.tag))
        On Error GoTo err_handler

        ' index 0 is the Tree View of Objects
        show_favorites = (index = 1)

        setup_fav_objects()

        If show_favorites Then
            ' The favourites tree is built only once. The selected favourite node, or else the
            ' first one, is then clicked again to fill the grid.
            If tvfav.GetNodeCount(True) = 0 Then
                load_grid_fav()
            End If
            favorites_setup_xg(xgNewTab, opt.stylesheet_name_dbexplorerM(db))
            set_selection_mode()
            If tvfav.SelectedNode IsNot Nothing Then
                tvfavNodeClick(tvfav.SelectedNode)
            Else
                If tvfav.Nodes.Count > 0 Then
                    tvfavNodeClick(tvfav.Nodes(0))
                End If
            End If
            xgNewTab.SelectedRows.Clear()
            cmbtab.Visible = False

        Else
            ' A tree with fewer than two nodes has not been built yet, so load_grid fills it. The
            ' first category is then selected and expanded if there are at least two.
            If tv.GetNodeCount(True) < 2 Then
                xgNewTab.DataRows.Clear()
                load_grid()
                ' show the database if we have just selected it
                If tv.Nodes.Count > 0 Then
                    If tv.Nodes(0).Nodes.Count > 1 Then
                        If tv.SelectedNode Is Nothing Then
                            tv.SelectedNode = tv.Nodes(0).Nodes(0)
                        End If
                        tv.Nodes(0).Nodes(0).ExpandAll()
                    End If
                End If
            Else
                If tv.SelectedNode IsNot Nothing Then
                    If tv.SelectedNode.GetNodeCount(True) > 0 Then
                        tv.SelectedNode.EnsureVisible()
                    End If
                    ' ObjTree is cleared so that in tvNodeClick newch becomes 0, which differs
                    ' from any category key. That forces the query list and the combo to reload.
                    ObjTree = Nothing
                    tvNodeClick(tv.SelectedNode)
                Else
                    If tv.Nodes(0).Nodes.Count > 1 Then
                        tv.SelectedNode = tv.Nodes(0).Nodes(0)
                    End If
                End If
            End If
            ' only show the cmbtab if there is more than one entry
            cmbtab.Visible = (cmbtab.Items.Count > 1)
        End If

        check_already_inquery_xg()
        ' Refresh is offered only in the object view. Highlighting is redone for whichever grid
        ' content is now shown.
        menref.Enabled = (index = 0)
        panelResize()
        Exit Sub
err_handler:
        err_msg_simple("menview", Err.Description)
    End Sub

    Private Sub sstable_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sstable.SelectedIndexChanged


            Static at As Short = CShort(sstable.SelectedIndex)


        Dim txt As String

        txt = ""
        ' On the join tab, cmbseltab is filled the first time the tab is shown, and the UDR button
        ' is shown.
        If sstable.SelectedIndex = 1 Then
            If cmbseltab.Items.Count = 0 Then
                load_cmbseltabs()
            End If
            comudr.Visible = True
        Else
            comudr.Visible = False
        End If
        If sstable.SelectedIndex = 1 Then
            txt = "related "
        End If
        ToolStripStatusLabel1.Text = "Select the " & txt & "tables you wish to add to the query"
        at = CShort(sstable.SelectedIndex)
        Label1.Visible = (sstable.SelectedIndex = 0)
    End Sub

    Private Sub load_cmbseltabs()
        cmbseltab.Items.Clear()
        ' Items are the QTab objects themselves. Setting index 0 raises
        ' cmbseltab_SelectedIndexChanged, which lists the first table's known joins. QB must be
        ' set; Load adds the join page only when QB holds tables.
        For Each q As QTab In QB.QTabs
            cmbseltab.Items.Add(q)
        Next
        If cmbseltab.Items.Count > 0 Then
            cmbseltab.SelectedIndex = 0
        End If
    End Sub


    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        ' if long message, display a box saying what the message is
        If Len(ToolStripStatusLabel1.Text) > 30 Then
            msg_box(ToolStripStatusLabel1.Text, Me)
        End If
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        tvNodeClick(tv.SelectedNode)
    End Sub

    Private Sub tvNodeClick(ByVal node As TreeNode)
        ' Sets up a list of what queries are possible for the selected item when the Treeview is clicked on

        ' Called when clicking on a Tree View item
        Dim qindex As Short
        Dim title As String
        Dim dbtext As String = ""
        Dim newcatno As Short
        Dim filter_text As String
        Dim parent_item As Boolean
        Dim dbgerror As String = ""

        On Error GoTo err_handler

        ' to stop multiple Treeview Clicks
        If doing_click Then
            ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = ""
        ' The root "db" node has no parent and does nothing. doing_click is still clear at this
        ' point.
        If node.Parent Is Nothing Then
            Exit Sub
        End If

        doing_click = True

        middle_grid_display_type = 0

        selectednode = node


        ' The node's tag must be an aqt_objtree. It supplies the category key, the schema, its id,
        ' whether the node is a category, and the saved filter.
        Dim no As aqt_objtree = CType(node.Tag, aqt_objtree)
        parent_item = no.is_parentitem
        newcatno = no.objkey
        newtab_creator = no.creator
        newtab_creator_id = no.creatorid
        If newtab_creator = "(noschema)" Then
            newtab_creator = ""
            newtab_creator_id = ""
            showpref = False
        End If

        filter_text = no.nodefilter

        Dim newch As Short
        Dim ch As TreeNode
        ' A node with objkey 0, such as a schema under a category, uses its parent's category key.
        If newcatno = 0 Then
            ch = node.Parent
            newcatno = CType(ch.Tag, aqt_objtree).objkey
        End If

        If dbug Then
            mod_trace("new_tv_click", CStr(newcatno))
        End If
        newtab_creator = RTrim(newtab_creator)


        If ObjTree Is Nothing Then
            newch = 0
        Else
            newch = ObjTree.key
        End If
        ' When the category changes, its ObjList is found from showmenu and the combo is rebuilt.
        ' The query used last in that category is chosen, else the first entry, else Nothing.
        If newcatno <> newch Then
            ObjTree = dbg.FindObjTree(newcatno)
            ObjList = dbg.FindObjList(ObjTree.showmenu)
            setup_window()
            menu2_setup()
            ObjListEntry = ObjTree.LastObjListEntry
            If ObjListEntry Is Nothing Then
                If ObjList.ObjListEntry.Count > 0 Then
                    ObjListEntry = CType(ObjList.ObjListEntry.Item(1), AQTCfgObjListEntry)
                Else
                    ObjListEntry = Nothing
                End If
            End If
            menu2_Click(False)
        End If

        Dim qrystr As String
        Dim is_schema_item As Boolean

        ' A category node for a schema-owning category, on a database with dbms_owner set, is
        ' expanded into schema nodes by get_system_info_xg instead of listing objects.
        If parent_item And (ObjTree.Schema = "Y" And db.dbms_owner <> "") Then
            ' Creating a new schema object
            If node.Nodes.Count > 0 Then
                ' already done this (or maybe got an error)
                doing_click = False
                ToolStripStatusLabel1.Text = ""
                Exit Sub
            Else
                setting_up = False
                qrystr = get_system_info_xg(xgNewTab, 1, ObjTree.query, db, dbgerror, "", "", newdbs, showpref, ToolStripStatusLabel1, comabort, , , , ObjTree.type, node)
                ToolStripStatusLabel1.Text = dbgerror
                node.ExpandAll()
                ' With exactly one schema, it is selected automatically. doing_click is cleared
                ' first, so the nested tvNodeClick fired by the selection is not refused as busy.
                If node.GetNodeCount(False) = 1 Then
                    doing_click = False
                    tv.SelectedNode = node.FirstNode
                End If
            End If
        Else

            ' The node's saved filter is written without filtering; an empty filter shows the
            ' placeholder "Filter objects". The grid is then filled by flextab_populate_xg, which
            ' reads that text.
            do_not_do_filter = True
            txtsearch.Text = filter_text
            If txtsearch.Text = "" Then
                txtsearch.Text = "Filter objects"
            End If
            do_not_do_filter = False
            ' is_schema_item is still False, so the ByRef argument asks for no refresh.
            flextab_populate_xg(is_schema_item, node)
            check_already_inquery_xg()
            ' errmsg is a shared value. Any text left in it is shown in the status bar.
            If Len(errmsg) > 0 Then
                ToolStripStatusLabel1.Text = errmsg
            End If
        End If

        If dbanewtab_schemaonly = True And newtab_creator <> "" Then
            ToolStripStatusLabel1.Text = "Selected schema: " & newtab_creator
        End If


        doing_click = False
        Exit Sub
err_handler:
        doing_click = False
        err_msg_simple("new_tv_click", Err.Description)
        Exit Sub
        Resume Next
    End Sub

    Private Sub setup_window()

        ' Set up the new tab dialog window depending on current selected object
        On Error GoTo err_handler

        ' showpref is True only when the category has Schema "Y" and the database has a
        ' dbms_owner.
        showpref = (ObjTree.Schema = "Y")

        If db.dbms_owner = "" Then
            showpref = False
        End If

        Exit Sub
err_handler:
        err_msg_simple("setup_window", Err.Description)
    End Sub


    Private Sub flextab_populate_xg(ByRef do_refresh As Boolean, ByVal nd As TreeNode, Optional ByVal qno As Short = 0)
        ' Can be called 
        ' from clicking on cmbtab (+ changing cmbdb) - do_refresh = 0, nd = selected object in treeview
        ' from clicking on menref - do_refresh = 1, nd = selected object in treeview
        ' from new_tv_click and qno set if going through explorer - da_refresh = 0, nd = selected object in treeview, qno is the required query no
        Try
            ' Cancel is disabled and Abort enabled for the fetch. Both are restored after the Try
            ' block, so this also happens when an exception is caught.
            comcancel.Enabled = False
            comabort.Enabled = True
            If ObjList Is Nothing Then
                ObjList = CType(dbg.ObjList.Item(1), AQTCfgObjList)
            End If
            If ObjTree Is Nothing Then
                ObjTree = CType(dbg.ObjTree.Item(1), AQTCfgObjTree)
            End If
            If ObjListEntry Is Nothing Then
                ObjListEntry = CType(ObjList.ObjListEntry.Item(1), AQTCfgObjListEntry)
            End If

            Dim snum As Short
            ' A non-zero qno, as passed from a schema favourite, overrides the chosen entry's
            ' query number.
            If qno = 0 Then
                snum = ObjListEntry.query
            Else
                snum = qno
            End If
            setup_system_grid_xg(xgNewTab, snum, db)
            showpref = (ObjTree.Schema = "Y")
            If db.dbms_owner = "" Then
                showpref = False
            End If
            loading_grid = True
            set_selection_mode()
            Dim objtype As String = ""
            ' The object type filter is the entry's objtype, or the category type when that is
            ' empty.
            If ObjListEntry IsNot Nothing Then 'puts object filter in listentry
                objtype = ObjListEntry.objtype
                If objtype = "" Then
                    If ObjTree IsNot Nothing Then
                        objtype = ObjTree.type
                    End If
                End If
            End If
            Dim samedb As Boolean
            ' samedb is True whenever cmbdbs is hidden.
            If cmbdbs.Visible Then
                samedb = db.logon_database = cmbdbs.Text
            Else
                samedb = True
            End If
            ' The fetch is delegated to f.xgtab_populate_new, with the current filter text,
            ' schema, object type, showpref and database name. The selection is then cleared so no
            ' stale rows count as chosen.
            f.xgtab_populate_new(db, do_refresh, snum, xgNewTab, comabort, txtsearch.Text, newtab_creator, newtab_creator_id, objtype, showpref, ToolStripStatusLabel1, Nothing, cmbtab, Nothing, nd, newdbs, Nothing, False, samedb)

            xgNewTab.SelectedRows.Clear()
            loading_grid = False

        Catch ex As Exception
            err_msg_simple("flextab_populate_xg", ex)
        End Try
        comcancel.Enabled = True
        comabort.Enabled = False

    End Sub

    Private Sub tvfavNodeClick(ByVal node As TreeNode)
        selectednode = node
        Dim fav As Object
        ' A node with no tag yields Nothing, and is treated as a favourites folder.
        Dim no As aqt_objtree = CType(node.Tag, aqt_objtree)
        If no IsNot Nothing Then
            fav = no.tag
        Else
            fav = Nothing
        End If
        If fav IsNot Nothing Then
                Dim fno As favobj = CType(fav, favobj)
            ' A schema favourite acts like a schema node of the object tree: the filter is cleared
            ' and the schema comes from the favourite. The first entry in any ObjList with the
            ' same query number becomes ObjListEntry, and the grid is filled with that query
            ' number.
            If fno.IsSchemaEntry Then
                do_not_do_filter = True
                txtsearch.Text = ""
                do_not_do_filter = False
                middle_grid_display_type = 0

                Dim qno As Short = fno.queryno
                newtab_creator = fno.schema
                newtab_creator_id = fno.schema_id
                showpref = fno.showpref

                For Each ol As AQTCfgObjList In dbg.ObjList
                    For Each ole As AQTCfgObjListEntry In ol.ObjListEntry
                        If ole.query = qno Then
                            ObjListEntry = ole
                            GoTo breakout
                        End If
                    Next
                Next
breakout:
                Dim is_schema_item As Boolean = False
                flextab_populate_xg(is_schema_item, node, qno)

                If Len(errmsg) > 0 Then
                    ToolStripStatusLabel1.Text = errmsg
                End If

                Exit Sub
            End If
        End If

        ' 3. if less than 20 tables
        '    show the available favorites
        '    for mouse selections etc, end up with a seltab  array of tablename etc as for grid data (Call get_selection_xg)

        middle_grid_display_type = 1
        favorites_setup_xg(xgNewTab, opt.stylesheet_name_dbexplorerM(db))
        favourites_show_objects_in_node_xg(db, node.Name, xgNewTab, dbanewtab_type, cmbdbs.Text)
        ToolStripStatusLabel1.Text = format_word("favorite", xgNewTab.DataRows.Count) & " displayed"

    End Sub

    Private Sub txtsearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsearch.DoubleClick
        ' The filter dialog edits the shared dbatabfilt_value. Only a changed value is written
        ' back, which raises txtsearch_TextChanged.
        dbatabfilt_value = txtsearch.Text
        dbatabfilt.dbatabfilt_title = "objects"
        dbatabfilt.ShowDialog()
        If dbatabfilt_value <> txtsearch.Text Then
            txtsearch.Text = dbatabfilt_value
        End If
    End Sub

    Private Sub txtsearch_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsearch.TextChanged
        On Error Resume Next

        ' The text is stored on the selected node's tag so tvNodeClick can restore it. The grid is
        ' filtered on column 0, and check_object_types then hides rows of other types.
        Call SetFilterColour(txtsearch, "Filter")
        If search_string <> txtsearch.Text Then
            search_string = txtsearch.Text
            If selectednode.Tag IsNot Nothing Then
                Dim no As aqt_objtree = CType(selectednode.Tag, aqt_objtree)
                no.nodefilter = search_string
            End If
        Else
            Exit Sub
        End If
        If do_not_do_filter Then
            Exit Sub
        End If
        Call do_filter_xg(search_string, xgNewTab, ToolStripStatusLabel1, 0, 0, "object")
        check_object_types()
    End Sub
    Private Sub xgNewTab_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgNewTab.CurrentCellChanged
        ' currentcell is passed to GridSetCurrentCellColor with the grid.
        GridSetCurrentCellColor(xgNewTab, currentcell)
    End Sub
    Private Sub xgNewTab_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgNewTab.CurrentRowChanged
        On Error GoTo err_handler

        ' Called when moving from one grid row to another

        Dim rw As Xceed.Grid.DataRow
        Dim selt As String

        ' The row must be a DataRow with text in cell 0. A favourites row is first split, which
        ' also sets newtab_creator from it.
        If xgNewTab.DataRows.Count < 1 Then
            Exit Sub
        End If
        If xgNewTab.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If Not TypeOf xgNewTab.CurrentRow Is Xceed.Grid.DataRow Then
            Exit Sub
        End If

        rw = CType(xgNewTab.CurrentRow, Xceed.Grid.DataRow)
        selt = VB.Trim(rw.Cells(0).Value)
        If middle_grid_display_type = 1 Then
            split_tabname(db, selt, newtab_creator, selt, False)
        End If
        seltab = get_tabname(db, newtab_creator, selt, False, newdbs)

        ' In schema-only mode the status bar keeps showing the selected schema.
        If dbanewtab_schemaonly = False Then
            ToolStripStatusLabel1.Text = "Selected " & objname & ": " & seltab
        End If


        Exit Sub
err_handler:
        err_msg_simple("xgNewTab_CurrentRowChanged", Err.Description)
    End Sub
    Private Sub selection_msg()
        If sstable.SelectedIndex = 0 Then
            ' Example: with objname "table" and three rows selected, the status reads "3 tables
            ' selected".
            If xgNewTab.SelectedRows.Count = 1 Then
                ToolStripStatusLabel1.Text = "Selected " & objname & ": " & seltab
            Else
                If xgNewTab.SelectedRows.Count = 0 Then
                    ToolStripStatusLabel1.Text = ""
                Else
                    ToolStripStatusLabel1.Text = xgNewTab.SelectedRows.Count.ToString & " " & objname & "s selected"
                End If
            End If
        Else
            If xgJoins.SelectedRows.Count = 1 Then
                ' A single join shows as its From Table and To Table cells.
                Dim row As Xceed.Grid.DataRow = CType(xgJoins.SelectedRows(0), Xceed.Grid.DataRow)
                ToolStripStatusLabel1.Text = "Selected join: " & row.Cells(0).Value & " to " & row.Cells(1).Value
            Else
                ToolStripStatusLabel1.Text = CStr(xgJoins.SelectedRows.Count) & " joins selected"
            End If

        End If
    End Sub

    Private Sub cmbseltab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbseltab.SelectedIndexChanged

        ' if selected tab changes, show the knowns relationships for that tab
        If cmbseltab.SelectedIndex < 0 Then
            Exit Sub
        End If

        ' Items are QTab objects added by load_cmbseltabs, and the chosen one becomes
        ' selected_tab.
        If TypeOf cmbseltab.SelectedItem Is QTab Then
            Dim qt As QTab = CType(cmbseltab.SelectedItem, QTab)
            selected_tab = qt
            get_known(qt)
        End If

    End Sub

    Private Sub xgJoins_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgJoins.CurrentRowChanged
        ' only used if the pref tab is chosen for the join
        ' we store the join tabname from the join into seljointab to pass back to make sure it isn't used as a prefname
        ' (as it is getting the join)
        If setting_up Then Exit Sub
        seltab = ""
        If xgJoins.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If Not TypeOf xgJoins.CurrentRow Is Xceed.Grid.DataRow Then
            Exit Sub
        End If
        Dim row As Xceed.Grid.DataRow = CType(xgJoins.CurrentRow, Xceed.Grid.DataRow)
    End Sub

    Private Sub xgJoins_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgJoins.MouseDoubleClick
        ' A double click acts as OK. In table-only mode the grid has no row selection, so
        ' get_selection_xg uses the current row.
        comok_Click(sender, e)
    End Sub
    Private Sub xgNewTab_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgNewTab.MouseDoubleClick
        comok_Click(sender, e)
    End Sub
    Private Sub xgJoins_SelectedRowsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgJoins.SelectedRowsChanged
        selection_msg()
    End Sub
    Private Sub xgNewTab_SelectedRowsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgNewTab.SelectedRowsChanged
        selection_msg()
    End Sub
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        ' While tvNodeClick runs, other nodes cannot be selected.
        If doing_click Then
            e.Cancel = True
        End If

    End Sub


    Private Sub tvfav_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvfav.AfterSelect
        tvfavNodeClick(tvfav.SelectedNode)

    End Sub



    Private Sub sc_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles sc.Resize
        panelResize()
    End Sub

    Private Sub dbanewtab_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged

    End Sub
    Private Sub set_selection_mode()
        ' Table-only mode allows no row selection, so only the current row counts. Other modes
        ' allow extended multi-select with gray selection.
        If dbanewtab_tabonly = False Then
            xgNewTab.SelectionMode = SelectionMode.MultiExtended
            xgNewTab.SelectionForeColor = Color.Black
            xgNewTab.SelectionBackColor = Color.LightGray
        Else
            xgNewTab.SelectionMode = SelectionMode.None
        End If


    End Sub

    Private Sub txtsearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsearch.Leave
        ' The placeholder "Filter objects" is the same text tvNodeClick writes when a node has no
        ' filter.
        Call FilterReset(txtsearch, "Filter objects")
    End Sub

    Private Sub txtsearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsearch.Enter
        Call FilterEnter(txtsearch, "Filter objects")
    End Sub
End Class
