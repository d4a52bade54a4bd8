' Builds the form's admin toolbars and menus from the action lists that sysadmin returns, and
' reads the selected row of the middle grid into the current object's name fields. build_tsadmin
' and the setup_action_* routines call load_admcfg_file, clear their drop-downs, then walk an
' action collection. Each action's menu_group decides whether it becomes a drop-down item or sets
' the Tag of a fixed button, and that Tag holds the action number. set_menu_buttons and
' set_toolbar_buttons enable or show menu entries and buttons from the object type, oem_mode and
' the read-only option. Two flags link the routines: has_tb2_items is set by build_tsadmin and
' read by set_tname_xg, and tsexp_has_items is set by setup_action_databaseNet and read by
' show_admin.
Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds tsadmin for objtype. The file types query, grd and xcf get fixed file-maintenance
    ''' buttons. Every other type gets its buttons from sysadmin's actions, and per-group counters
    ''' record how many drop-down items were added so that a group with a single item can become a
    ''' plain button.
    ''' </summary>
    Private Sub build_tsadmin(ByRef objtype As String)
        Dim actiontitle As String
        Dim k As Short
        Dim xnewno, xactiono, xtoolsno, xddlno As Short
        Dim xalteronly, xprop, xalt, xdrop, xauth, xddl, xcompare As Boolean
        Dim button_image As String
        Dim accel_command() As Short
        Dim tbb As ToolStripDropDownButton
        Dim newtb As ToolStripMenuItem

        ReDim accel_command(50)

        ' From here any error jumps to mu3errproc, which reports it and returns, leaving tsadmin
        ' in whatever partly built state it had reached.
        On Error GoTo mu3errproc
        If Not show_adm Then Exit Sub
        Call load_admcfg_file()

        ' xactiono, xddlno, xalt, xdrop and xcompare are not reset here, but VB locals start at 0
        ' or False on every call, so all counters and flags begin clear.
        xnewno = 0
        xtoolsno = 0
        xprop = False
        has_tb2_items = False
        xddl = False

        ' This exit comes before the drop-downs are cleared, so when ts is empty tsadmin keeps the
        ' entries from the previous build while has_tb2_items is already False.
        If ts.Items.Count = 0 Then Exit Sub


        ' These lookups expect the named items to exist on tsadmin. A missing one yields Nothing,
        ' and the Clear calls below then raise an error that mu3errproc handles.
        Dim tbnew As ToolStripDropDownButton = tsadmin.Items.Item("newtab")
        Dim tbaction As ToolStripDropDownButton = tsadmin.Items.Item("security")
        Dim tbtools As ToolStripDropDownButton = tsadmin.Items.Item("tools")
        Dim tbddl As ToolStripDropDownButton = tsadmin.Items.Item("ddl")
        Dim tbdrop As ToolStripButton = tsadmin.Items.Item("tabdrop")

        ' The clear must come before the loop, because the single-item collapse below reads
        ' DropDownItems.Item(0) and assumes it is this pass's only item.
        tbnew.DropDownItems.Clear()
        tbaction.DropDownItems.Clear()
        tbtools.DropDownItems.Clear()
        tbddl.DropDownItems.Clear()

        Dim xtype As String
        ' xtype is used only in the "Create" tooltip when exactly one new action exists.
        xtype = grid_get_cell_icon_xg(db.db_group, objtype)

        'hide file maint items
        butt_setvis(tsadmin, "editfile", False)
        butt_setvis(tsadmin, "rename", False)
        butt_setvis(tsadmin, "move", False)
        butt_setvis(tsadmin, "filedrop", False)

        ' For file types no sysadmin actions are fetched, so all counters and flags stay zero or
        ' False and the new, tools, security, ddl, alter and tabdrop buttons are hidden further
        ' down.
        If objtype = "query" Then
            butt_setvis(tsadmin, "editfile", True)
            butt_setvis(tsadmin, "rename", True)
            butt_setvis(tsadmin, "move", True)
            butt_setvis(tsadmin, "filedrop", True)
            butt_settooltip(tsadmin, "filedrop", "Delete file")
            butt_setvis(tsadmin, "tabdrop", False)
            has_tb2_items = True
        ElseIf objtype = "grd" Then
            butt_setvis(tsadmin, "rename", False)
            butt_setvis(tsadmin, "filedrop", True)
            butt_settooltip(tsadmin, "filedrop", "Delete file")
            butt_setvis(tsadmin, "tabdrop", False)
            butt_setvis(tsadmin, "rename", True)
            butt_setvis(tsadmin, "move", True)
            has_tb2_items = True
        ElseIf objtype = "xcf" Then
            butt_setvis(tsadmin, "rename", False)
            butt_setvis(tsadmin, "filedrop", True)
            butt_settooltip(tsadmin, "filedrop", "Delete chart")
            butt_setvis(tsadmin, "tabdrop", False)
            butt_setvis(tsadmin, "rename", True)
            butt_setvis(tsadmin, "move", True)
            has_tb2_items = True
        Else
            ' new, action, auth and ddl actions each add a drop-down item tagged with actionno.
            ' prop, alt, drop and comp each write the Tag of a single fixed button, so if several
            ' actions share one of those groups the last one wins. Groups not listed are ignored.
            Dim actions As New Collection
            Call sysadmin.get_actions_for_obj(db, objtype, actions)
            For Each actionitem As admactionobj In actions
                actiontitle = actionitem.title
                button_image = sysadmin.admin_get_image(actionitem)
                Select Case actionitem.menu_group
                    Case "new"
                        xnewno = xnewno + 1
                        newtb = add_toolbar_dropdownitem(tbnew, actiontitle, button_image, button_image, False, "", True, "")
                        newtb.Tag = actionitem.actionno
                        has_tb2_items = True

                    Case "action"
                        xtoolsno = xtoolsno + 1
                        newtb = add_toolbar_dropdownitem(tbtools, actiontitle, button_image, button_image, False, "", True, "")
                        newtb.Tag = actionitem.actionno
                        has_tb2_items = True

                    Case "prop"
                        tsadmin.Items.Item("prop").ToolTipText = actionitem.title
                        tsadmin.Items.Item("prop").Tag = actionitem.actionno
                        xprop = True
                        has_tb2_items = True

                    Case "ddl"
                        xddlno = xddlno + 1
                        ' ddl items pass "ddl" as the second image argument, where the other
                        ' groups pass button_image again.
                        newtb = add_toolbar_dropdownitem(tbddl, actiontitle, button_image, "ddl", False, "", True, "")
                        newtb.Tag = actionitem.actionno
                        xddl = True
                        has_tb2_items = True

                    Case "alt"
                        tsadmin.Items.Item("alter").ToolTipText = actionitem.title
                        tsadmin.Items.Item("alter").Tag = actionitem.actionno
                        xalt = True
                        has_tb2_items = True

                    Case "drop"
                        ' The Nothing checks let the drop action label whichever of tabdrop and
                        ' filedrop exists. filedrop stays hidden for these types because it was
                        ' hidden above and only the file branches show it.
                        If tsadmin.Items.Item("tabdrop") IsNot Nothing Then
                            tsadmin.Items.Item("tabdrop").ToolTipText = actionitem.title
                            tsadmin.Items.Item("tabdrop").Tag = actionitem.actionno
                        End If
                        If tsadmin.Items.Item("filedrop") IsNot Nothing Then
                            tsadmin.Items.Item("filedrop").ToolTipText = actionitem.title
                            tsadmin.Items.Item("filedrop").Tag = actionitem.actionno
                        End If
                        xdrop = True
                        has_tb2_items = True

                    Case "auth"
                        xactiono = xactiono + 1
                        newtb = add_toolbar_dropdownitem(tbaction, actiontitle, button_image, button_image, False, "", True, "")
                        newtb.Tag = actionitem.actionno
                        has_tb2_items = True

                    ' comp does not set has_tb2_items and gives no tooltip, so an object whose
                    ' only action is compare still gets the placeholder prop button below.
                    Case "comp"
                        tsadmin.Items.Item("compare").Tag = actionitem.actionno
                        xcompare = True
                End Select
            Next
        End If

        If xnewno = 1 Then
            tbnew.Tag = tbnew.DropDownItems.Item(0).Tag
            tbnew.ShowDropDownArrow = False
            tbnew.DropDownItems.Clear()
            tbnew.ToolTipText = "Create " & xtype
        ElseIf xnewno > 1 Then
            tbnew.Tag = ""
            tbnew.ShowDropDownArrow = True
            tbnew.ToolTipText = "Create"
        End If
        ' Same collapse for the security drop-down that holds the auth actions, but its tooltip is
        ' left as it is.
        If xactiono = 1 Then
            tbaction.Tag = tbaction.DropDownItems.Item(0).Tag
            tbaction.ShowDropDownArrow = False
            tbaction.DropDownItems.Clear()
        ElseIf xactiono > 1 Then
            tbaction.Tag = ""
            tbaction.ShowDropDownArrow = True
        End If
        If xddlno = 1 Then
            tbddl.Tag = tbddl.DropDownItems.Item(0).Tag
            tbddl.ShowDropDownArrow = False
            tbddl.DropDownItems.Clear()
        ElseIf xddlno > 1 Then
            tbddl.Tag = ""
            tbddl.ShowDropDownArrow = True
        End If

        ' Each fixed button's visibility follows whether a matching action was seen in this pass.
        ' The enable call only ever turns prop on, never off.
        butt_setvis(tsadmin, "prop", xprop)
        If xprop Then
            butt_setenabled(tsadmin, "prop", True)
        End If
        butt_setvis(tsadmin, "alter", xalt)
        butt_setvis(tsadmin, "newtab", (xnewno > 0))
        butt_setvis(tsadmin, "tools", (xtoolsno > 0))
        butt_setvis(tsadmin, "security", (xactiono > 0))
        butt_setvis(tsadmin, "tabdrop", xdrop)
        butt_setvis(tsadmin, "ddl", xddl)
        butt_setvis(tsadmin, "compare", xcompare)

        ' xprop can be true while prop is not visible. 
        If Not has_tb2_items Then
            ' When nothing was added, tsadmin shows a disabled prop button with an empty tooltip.
            ' set_tname_xg keeps it disabled because it only enables buttons when has_tb2_items is
            ' True.
            tsadmin.Items.Item("prop").Visible = True
            tsadmin.Items.Item("prop").Enabled = False
            tsadmin.Items.Item("prop").ToolTipText = ""
        End If

        Exit Sub

mu3errproc:
        ' The label in the message is not the method's name.
        err_msg_simple("menu3_setup_act: ", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Opens the object through mendisp when it is enabled, which set_menu_buttons does for table
    ''' types, query and grd. Otherwise it runs the procedure when the run button is visible, and
    ''' otherwise does nothing. This relies on set_menu_buttons having been called for the current
    ''' object.
    ''' </summary>
    Private Sub do_double_click()
        Try
            If mendisp.Enabled Then
                mendisp_Click(mendisp, New System.EventArgs())
            ElseIf butt_isvis(ts, "run") Then
                menrunproc_Click(menrunproc, New System.EventArgs())
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > do_double_click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_ed_text_unused(ByRef t As String)
        'This routine is not used, just text_update is.

        ec.Visible = True
        ec.Text = t
        ec.MoveToBeginning()
    End Sub

    ''' <summary>
    ''' Exits early when objtype matches the cached current_objtype, unless always_build is set. On
    ''' Error Resume Next skips any failing line, so a missing item simply leaves that menu's state
    ''' unchanged.
    ''' </summary>
    Private Sub set_menu_buttons(ByRef objtype As String, Optional ByVal always_build As Boolean = False)
        Dim is_table, is_proc, caniupdate, isreadonly As Boolean

        On Error Resume Next
        If current_objtype = objtype And Not always_build Then
            Exit Sub
        End If
        current_objtype = objtype

        is_table = is_tabletype(objtype)
        ' caniupdate is True only when allow_update equals 2.
        caniupdate = db.allow_update = 2
        isreadonly = opt.readonlymode(db)

        menu2_tabtype = is_table

        ' Display is offered for table types plus query and grd. grd is then kept out of export,
        ' export-all and the query builder.
        mendisp.Enabled = is_table Or objtype = "query" Or objtype = "grd"
        mencomp.Enabled = is_table And Not oem_mode
        menrel.Enabled = is_table
        menddl.Enabled = is_table And Not oem_mode
        mendatacomp.Enabled = is_table And Not oem_mode
        menexport.Enabled = is_table And Not oem_mode And objtype <> "grd"
        menexportall.Enabled = is_table And Not oem_mode And objtype <> "grd"
        menqueryb.Enabled = is_table And objtype <> "grd"

        ' Run is offered only for procedure types while caniupdate and read-only mode are both
        ' False. For example, allow_update = 2 makes caniupdate True, so is_proc is False and both
        ' menrunproc and the run button are hidden.
        is_proc = is_proctype(db, objtype) And Not caniupdate And Not isreadonly
        Dim runprocitem As ToolStripItem
        runprocitem = ts.Items.Item("run")
        If (is_proc And runprocitem IsNot Nothing) Then
            runprocitem.ToolTipText = "Run " & proc_objname(db, objtype)
        End If
        menrunproc.Visible = is_proc
        butt_setvis(ts, "run", is_proc)

        mentable.Enabled = is_table

        ' mengensource is only ever disabled here, never re-enabled. set_toolbar_buttons copies
        ' its Enabled state to the text button, so this method should run before that one.
        If oem_mode Then
            mengensource.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the current xgtab row into Tname, creator, creator_id, tname_id, tname_id2, showpref
    ''' and fullname. Which cells hold which value depends on middle_grid_display_type, and the
    ''' final fullname comes from get_tabname unless a branch has already set it.
    ''' </summary>
    Private Sub set_tname_xg()

        Dim t, owner_id_cell As String
        Dim i, i2, l As Short
        Dim is2000 As Boolean
        Dim tdb, tempval As String
        Dim table_name As String

        On Error GoTo tnames_error
        ' i2 is the index of the last column. The default layout takes tname_id from it and
        ' tname_id2 from the column before it.
        i2 = xgtab.Columns.Count - 1
        fullname = ""

        If xgtab.DataRows.Count > 0 Then
            Dim row As Xceed.Grid.DataRow
            row = xgtab.DataRows(xgtab.DataRows.IndexOf(xgtab.CurrentRow))

            ' Mid(..., 5) drops the first four characters of cell 0; for example "abcdTAB1" gives
            ' "TAB1".
            Tname = Mid(CType(row.Cells(0).Value, String), 5)
            ' creator here still holds its value from before this call; the "(noschema)" marker
            ' becomes an empty schema with no prefix shown.
            If creator = "(noschema)" Then
                creator = ""
                showpref = False
            End If


            'tname, name_id, name_id2 
            '1,2,xxx
            '0,0,2
            '0,1,3
            'else 1,0,1
            If Me.middle_grid_display_type = 1 Then
                ' Layout 1: for database objects split_tabname separates the schema from the name,
                ' while query and grd have no schema. The ids come from cells 3 and 4.
                If xgtab_objtype <> "query" And xgtab_objtype <> "grd" Then
                    Call split_tabname(db, Tname, creator, Tname, False, "", "")
                Else
                    creator = ""
                End If
                showpref = (creator <> "")

                creator_id = CType(row.Cells(3).Value, String)
                tname_id = CType(row.Cells(4).Value, String)
                tname_id2 = ""


            ElseIf Me.middle_grid_display_type = 2 Then
                ' Layout 2 keeps creator unchanged and sets fullname straight to Tname, so the
                ' get_tabname call at the end is skipped.
                showpref = (creator <> "")

                creator_id = ""
                tname_id = CType(row.Cells(4).Value, String)
                tname_id2 = ""
                fullname = Tname

            ElseIf Me.middle_grid_display_type = 3 Then
                ' Layout 3 holds the schema and name in cells 0 and 1 and the two ids in the last
                ' two cells, whatever the column count.
                showpref = True
                creator = Trim(CType(row.Cells(0).Value, String))
                Tname = CType(row.Cells(1).Value, String)
                creator_id = CType(row.Cells(row.Cells.Count - 2).Value, String)
                tname_id = CType(row.Cells(row.Cells.Count - 1).Value, String)
                tname_id2 = ""
                fullname = get_tabname(db, creator, Tname, True, "", False, False, "")
            Else

                ' For "#" names in tempdb when aqt_type is E, the text from the last underscore is
                ' cut off, along with any trailing underscores. For example, "#tmp__0001" has its
                ' last "_" at position 6, Left gives "#tmp_", and the loop leaves "#tmp". A name
                ' with no underscore is left unchanged.
                If switchdb = "tempdb" And Strings.Left(Tname, 1) = "#" And db.aqt_type = "E" Then
                    l = InStrRev(Tname, "_")
                    If l > 1 Then
                        Tname = Strings.Left(Tname, l - 1)
                        While True
                            If Strings.Right(Tname, 1) = "_" Then
                                Tname = Strings.Left(Tname, Len(Tname) - 1)
                            Else
                                Exit While
                            End If
                        End While
                    End If

                End If

                ' tname_id2 is read only when there is more than one column; otherwise it keeps
                ' its earlier value.
                tname_id = Trim(CType(row.Cells(CInt(i2)).Value, String))
                If i2 > 0 Then
                    tname_id2 = Trim(CType(row.Cells(CInt(i2) - 1).Value, String))
                End If


                'Support Oracle schema in middle grid.
                If db.aqt_type = "Y" Then
                    If ObjTree.type = "U" Then
                        creator = Trim(CType(row.Cells(0).Value, String))
                        Tname = Trim(CType(row.Cells(1).Value, String))
                    End If
                End If

                ' A queryflag of "s" takes the schema and name from the first two cells,
                ' overriding the values set above.
                Select Case ObjListEntry.queryflag
                    Case "s"
                        creator = Trim(CType(row.Cells(0).Value, String))
                        Tname = Trim(CType(row.Cells(1).Value, String))
                End Select
            End If

            ' Visible tsadmin buttons are re-enabled only when build_tsadmin added real items, so
            ' the disabled placeholder prop stays disabled.
            If tsadmin.Visible Then
                For Each but As ToolStripItem In tsadmin.Items
                    If but.Visible And has_tb2_items Then
                        but.Enabled = True
                    End If
                Next

            End If


        Else
            ' With no rows the name and ids are cleared, but creator keeps its previous value and
            ' is still passed to get_tabname below.
            Tname = ""
            tname_id = ""
            tname_id2 = ""
        End If

        ' Only layout 2, whose fullname comes straight from Tname, and layout 3 set fullname
        ' themselves; all other cases, including the empty grid, build it here.
        If fullname = "" Then
            fullname = get_tabname(db, creator, Tname, True, "", False, False, "")
        End If
        Exit Sub

tnames_error:

        err_msg_simple("set_tname_sg", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Unlike set_menu_buttons this has no cache and runs in full on every call. On Error Resume
    ''' Next skips any button that fails to update.
    ''' </summary>
    Private Sub set_toolbar_buttons(ByRef objtype As String)
        Dim is_table As Boolean
        Dim want_empty As Boolean
        On Error Resume Next

        is_table = is_tabletype(objtype)
        want_empty = is_table And Not oem_mode

        butt_setenabled(ts, "table", is_table Or objtype = "query" Or objtype = "grd")
        ' Export is hidden for grd, in oem_mode, and when opt.DisableExport is set for this
        ' database.
        butt_setvis(ts, "export", (is_table And Not oem_mode And objtype <> "grd" And Not opt.DisableExport(db)))
        butt_setvis(ts, "datacomp", want_empty)
        Call set_loadbutton_visible(objtype)
        butt_setvis(ts, "merge", want_empty And Not opt.readonlymode(db))
        butt_setvis(ts, "search", want_empty)
        butt_setenabled(ts, "query", (is_table Or objtype = "query") And objtype <> "grd")
        ' The text button copies mengensource.Enabled as it stands at the time of the call.
        butt_setenabled(ts, "text", mengensource.Enabled)
        butt_setvis(ts, "alter", show_adm)
        Call set_mon_visible()
    End Sub
    ''' <summary>
    ''' One Font built from the database's font options is shared by the three tree views.
    ''' </summary>
    Public Sub setfont()
        Dim nfont As Font
        nfont = New Font(opt.db_fontname(db), opt.db_fontsize(db))
        tv.Font = nfont
        tvfav.Font = nfont
        tvquery.Font = nfont
    End Sub

    ''' <summary>
    ''' Fills menh with the "new" actions whose ShowIf condition passes, or that have none. A
    ''' leading "New " is stripped from each title, and titles already present are skipped
    ''' case-insensitively: "New Table" and "New table" both become "Table", so only the first is
    ''' added.
    ''' </summary>
    Private Sub setup_action_create()
        Dim item_text As String
        Dim item As ToolStripItem
        Dim xnew As Collection
        Dim xaction As admactionobj
        Dim new_item As ToolStripItem
        Dim toolimage As String
        Dim accel_command(50) As Short

        On Error GoTo MsgErrorHandler
        Call load_admcfg_file()

        'new
        xnew = New Collection
        Call sysadmin.get_actions_new(db, xnew)
        menh.DropDownItems.Clear()

        For Each xaction In xnew
            If xaction.ShowIf <> "" Then
                ' GoTo continue_new jumps to the label just before Next, moving on to the next
                ' action.
                If Not sysadmin.adm_showif(db, xaction.ShowIf, Nothing) Then GoTo continue_new
            End If
            item_text = xaction.title
            If Mid(item_text, 1, 4) = "New " Then item_text = Mid(item_text, 5)
            For Each item In menh.DropDownItems
                If StrComp(item.Text, item_text, CompareMethod.Text) = 0 Then GoTo continue_new
            Next

            toolimage = sysadmin.admin_get_image(xaction)
            new_item = menh.DropDownItems.Add(item_text)
            Call set_menu_image(new_item, toolimage)
            ' Here Tag holds actionno as a string, whereas build_tsadmin stores actionno itself.
            new_item.Tag = xaction.actionno.ToString

continue_new:
        Next


        ' show_admin later sets menh.Visible directly, whatever the item count.
        menh.Visible = menh.DropDownItems.Count > 0

        Exit Sub
MsgErrorHandler:
        err_msg_simple("setup_create", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Lists every ddl action in mend, with no ShowIf check or duplicate filtering.
    ''' </summary>
    Private Sub setup_action_ddl()
        Dim item_text As String
        Dim item As ToolStripItem
        Dim xddl As Collection
        Dim xactiondb As admactionobj
        Dim new_item As ToolStripItem
        Dim toolimage As String
        Dim accel_command(50) As Short

        On Error GoTo MsgErrorHandler
        Call load_admcfg_file()

        xddl = sysadmin.get_actions_ddl_all(db)
        mend.DropDownItems.Clear()

        For Each xactiondb In xddl
            item_text = xactiondb.title

            toolimage = sysadmin.admin_get_image(xactiondb)
            new_item = mend.DropDownItems.Add(item_text)
            Call set_menu_image(new_item, toolimage)
            new_item.Tag = xactiondb.actionno.ToString

        Next

        mend.Visible = mend.DropDownItems.Count > 0

        Exit Sub
MsgErrorHandler:
        err_msg_simple("setup_action_ddl", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Sets up tsexp from the actions for the "DB" object. When aqt_type is "3" or show_adm is off
    ''' it exits before changing anything, so tsexp_has_items keeps its previous value.
    ''' </summary>
    Private Sub setup_action_databaseNet()
        Dim new_item As String
        Dim item_text As String
        Dim xdbactions As Collection
        Dim xactiondb As admactionobj
        Dim xnewdb, xactiondb_found, xpropbd, xaddtool As Boolean
        Dim xden, xdta, xdal As Boolean
        Dim menuitem As ToolStripMenuItem
        Dim tools_button As ToolStripDropDownButton

        On Error GoTo dberror


        If db.aqt_type = "3" Then
            Exit Sub
        End If
        If Not show_adm Then Exit Sub

        Call load_admcfg_file()

        xnewdb = False
        xactiondb_found = False
        xaddtool = False
        xdta = False
        xden = False
        xpropbd = False
        xdal = False

        tools_button = tsexp.Items.Item("tools")
        tools_button.DropDownItems.Clear()


        'object drop-down
        xdbactions = New Collection
        Call sysadmin.get_actions_for_obj(db, "DB", xdbactions)
        For Each xactiondb In xdbactions
            item_text = xactiondb.title

            Select Case xactiondb.menu_group

                'New DB
                Case "new"
                    tsexp.Items.Item("newtab").Visible = True
                    tsexp.Items.Item("newtab").Tag = xactiondb.actionno
                    xnewdb = True

                'tools
                Case "action"
                    menuitem = New ToolStripMenuItem
                    ' Each tool item gets a unique name made from "tools" and its action number.
                    menuitem.Name = "tools" + CStr(xactiondb.actionno)
                    menuitem.Text = item_text
                    menuitem.Visible = True
                    menuitem.Tag = xactiondb.actionno
                    xaddtool = True
                    tools_button.DropDownItems.Add(menuitem)

                Case "prop"
                    tsexp.Items.Item("prop").Tag = xactiondb.actionno
                    xpropbd = True

                Case "drop"
                    tsexp.Items.Item("tabdrop").Tag = xactiondb.actionno
                    xdta = True

                Case "alt"
                    tsexp.Items.Item("alter").Tag = xactiondb.actionno
                    xdal = True

            End Select
        Next

        tsexp.Items.Item("prop").Visible = xpropbd
        tsexp.Items.Item("newtab").Visible = xnewdb
        tsexp.Items.Item("tools").Visible = xaddtool
        tsexp.Items.Item("alter").Visible = xdal
        tsexp.Items.Item("tabdrop").Visible = xdta

        ' Stored so that show_admin shows tsexp only when at least one button applies.
        tsexp_has_items = xpropbd Or xnewdb Or xaddtool Or xdal Or xdta
        tsexp.Visible = tsexp_has_items

        Exit Sub

dberror:

        err_msg_simple("setup_action_dbs: ", Err.Description, "")
    End Sub

    Private Sub show_checkboxes()

    End Sub
    Private Sub show_explorer()

    End Sub


    Private Sub show_admin(showit As Boolean)
        If showit And Not show_adm Then showit = False
        tsadmin.Visible = showit
        menadmin.Checked = showit
        menh.Visible = showit
        mend.Visible = showit

        tsexp.Visible = showit And tsexp_has_items

        If showit Then
            xgtab.Top = tsadmin.Height
        Else
            xgtab.Top = 0
        End If

        On Error Resume Next
        Call form_resize()
    End Sub


End Class
