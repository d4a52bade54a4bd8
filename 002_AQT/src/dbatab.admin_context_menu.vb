' Builds the context menus of the dbatab form and handles its closing and resizing.
' build_context_menu_admin fills a given menu item with fixed admin entries, then shows or hides
' them and fills their dropdowns from the actions configured for an object type. menu4_setup
' rebuilds menobjdet from the object-detail configuration, and cmbtab_load fills cmbtab and
' menObjTree side by side from ObjList. The two menu builders skip their work when the object type
' hasn't changed, tracked through the menu item's Tag or through xgdata_objtype. On close, an open
' transaction is committed silently when there are no updates; otherwise the user chooses to
' commit, leave it, or cancel the close.
Option Strict Off
Option Explicit On
Imports Xceed.Grid.Data
Partial Friend Class dbatab
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Creates the fixed entries under tsi, then turns configured actions into dropdown entries or
	''' into tags on the fixed entries, and reports through showmenu whether any action entries
	''' exist.
	''' </summary>
	Private Sub build_context_menu_admin(ByVal tsi As System.Windows.Forms.ToolStripMenuItem, ByVal objtype As String, ByVal xgtabgrid As Boolean, ByRef showmenu As Short)
        ' set "showmenu" as follows:
        ' 0 = the menu is already set up
        ' 1 - there is a menu without tb2 items
        ' 2 - there is a menu with tb2 items
        On Error GoTo err_

        ' showmenu is variable used to indicate if a menu exists for the current object type
        showmenu = 1
        Dim ret As Integer = 1
        Dim no_share_items As Short
        Dim no_new_items As Short
        Dim no_action_items As Short
        Dim no_alter_items As Boolean
        Dim has_drop_item As Boolean
        Dim no_ddl_items As Short
        Dim has_ddl_item As Boolean
        Dim ref_comp_item As Boolean
        Dim _prop_alter_item As System.Windows.Forms.ToolStripMenuItem
        Dim _alter_item As System.Windows.Forms.ToolStripMenuItem
        Dim _edit_item As System.Windows.Forms.ToolStripMenuItem
        Dim _rename_item As System.Windows.Forms.ToolStripMenuItem
        Dim _drop_item As System.Windows.Forms.ToolStripMenuItem
        Dim _del_item As System.Windows.Forms.ToolStripMenuItem
        Dim _move_item As System.Windows.Forms.ToolStripMenuItem
        Dim _compare_item As System.Windows.Forms.ToolStripMenuItem
        Dim adot_new As System.Windows.Forms.ToolStripMenuItem
        Dim adot_tools As System.Windows.Forms.ToolStripMenuItem
        Dim adot_share As System.Windows.Forms.ToolStripMenuItem
        Dim adot_ddl As System.Windows.Forms.ToolStripMenuItem
        Dim actionlist As Collection
        Dim adot As admactionobj
        Dim image As String
        Dim title As String
        Dim item_tag As String
        Dim cba2 As Boolean
        Dim item_counts(50) As Short


        ''''''''''''''''''''''''''''''''''''''''
        ' If you change or add changes to this code,
        ' review menu1_setup_act and 
        ' utility1_setup_act in Module1 and block of code handling dropdown menu picks in menClick.
        '
        ''''''''''''''''''''''''''''''''''''''''
        If Not show_adm Then
            Exit Sub
        End If

        ' don't do setup again if the new menu item tag value is the same as the old one
        If tsi.Tag = objtype And tsi.DropDownItems.Count > 0 Then
            showmenu = 0 ' menu there, but don't have to do anything
            Exit Sub
        Else
            ' The type is stored before building, so a later call for the same type returns 0 once
            ' the dropdown holds items.
            tsi.Tag = objtype
        End If

        Call load_admcfg_file()

        no_new_items = 0
        no_action_items = 0
        cba2 = False
        ' has_tb2_items is not a local and outlives this call, so it is reset here to keep a
        ' previous object type's value from leaking into this build.
        has_tb2_items = False
        has_ddl_item = False

        ' When ts has no items the build stops with no entries added, leaving showmenu at 1 while
        ' tsi.Tag already holds the new type.
        If ts.Items.Count = 0 Then
            Exit Sub
        End If

        adot_new = add_menuitem_item(tsi, "Create", "newtab", "", "newtab", "", "")
        _prop_alter_item = add_menuitem_item(tsi, "Show Properties", "prop", "", "prop", "", "")
        _alter_item = add_menuitem_item(tsi, "Alter", "alter", "", "alter", "", "")
        _edit_item = add_menuitem_item(tsi, "Edit", "editfile", "", "editfile", "", "")
        _rename_item = add_menuitem_item(tsi, "Rename", "rename", "", "rename", "", "")
        _drop_item = add_menuitem_item(tsi, "Drop", "tabdrop", "", "cancel", "", "")
        _del_item = add_menuitem_item(tsi, "Delete", "filedrop", "", "filedrop", "", "")
        _move_item = add_menuitem_item(tsi, "Move/Copy", "move", "", "move", "", "")
        adot_tools = add_menuitem_item(tsi, "Tools", "tools", "", "tools", "", "")
        adot_share = add_menuitem_item(tsi, "Administer Authorities", "security", "", "security", "", "")
        adot_ddl = add_menuitem_item(tsi, "Generate DDL", "ddl", "", "ddl", "", "")
        _compare_item = add_menuitem_item(tsi, "Compare Objects", "compare", "", "compare", "", "")


        ' xgtabgrid decides whether clicks in these four dropdowns go to the list handler or the
        ' detail handler.
        If xgtabgrid Then
            AddHandler adot_new.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler adot_tools.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler adot_share.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler adot_ddl.DropDownItemClicked, AddressOf menObjList_ItemClicked
        Else
            AddHandler adot_new.DropDownItemClicked, AddressOf menObjDet_ItemClicked
            AddHandler adot_tools.DropDownItemClicked, AddressOf menObjDet_ItemClicked
            AddHandler adot_share.DropDownItemClicked, AddressOf menObjDet_ItemClicked
            AddHandler adot_ddl.DropDownItemClicked, AddressOf menObjDet_ItemClicked
        End If

        ' Each dropdown starts empty, so the single-entry checks further down can rely on Item(0)
        ' being the only action entry.
        adot_new.DropDownItems.Clear()
        adot_share.DropDownItems.Clear()
        adot_tools.DropDownItems.Clear()
        adot_ddl.DropDownItems.Clear()

        '''''''''''''''''''''''''''''''
        If (objtype = "query" Or objtype = "grd" Or objtype = "xcf") Then
            'this is for the reports tab
            _edit_item.Visible = (objtype = "query")
            ' Report object types get fixed file actions whose tags are "adm" plus a keyword, not
            ' an action number, and no configured actions are looked up, so the counters and flags
            ' used below stay zero or False.
            _edit_item.Tag = "admeditfile"
            _rename_item.Visible = True
            _rename_item.Tag = "admrename"
            _del_item.Visible = True
            If objtype = "xcf" Then
                _del_item.ToolTipText = "Delete chart"
            Else
                _del_item.ToolTipText = "Delete file"
            End If
            _del_item.Tag = "admcancel"
            _move_item.Visible = True
            _move_item.Tag = "admmove"
            ' Setting this makes showmenu end at 2 for every report type.
            has_tb2_items = True
            ' These handlers always go to the list handler, whatever xgtabgrid says.
            AddHandler _edit_item.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler _rename_item.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler _del_item.DropDownItemClicked, AddressOf menObjList_ItemClicked
            AddHandler _move_item.DropDownItemClicked, AddressOf menObjList_ItemClicked

        Else
            ' Database object types never show the file-only entries.
            _edit_item.Visible = False
            _rename_item.Visible = False
            _move_item.Visible = False
            _del_item.Visible = False

            actionlist = New Collection
            ' actionlist is filled with admactionobj entries for this object type; an empty list
            ' leaves every action-driven entry hidden.
            get_actions_for_obj(db, objtype, actionlist)

            For Each adot In actionlist

                title = adot.title
                image = admin_get_image(adot)
                ' The tag carries the action number, so action 17 gives "adm17".
                item_tag = "adm" & adot.actionno.ToString

                ' Groups new, action, auth and ddl each add a dropdown entry and bump a count;
                ' prop, alt, drop and comp store the action on a fixed entry's Tag, so a later
                ' action in the same group overwrites an earlier one. Other groups are ignored.
                Select Case adot.menu_group
                    Case "new"
                        no_new_items = no_new_items + 1
                        add_menuitem_item(adot_new, title, image, adot.title, "", item_tag, "")
                        has_tb2_items = True
                    Case "action"
                        no_action_items = no_action_items + 1
                        add_menuitem_item(adot_tools, title, image, adot.title, "", item_tag, "")
                        has_tb2_items = True
                    Case "prop"
                        _prop_alter_item.ToolTipText = title
                        _prop_alter_item.Tag = item_tag
                        cba2 = True
                        has_tb2_items = True
                    Case "ddl"
                        no_ddl_items = no_ddl_items + 1
                        add_menuitem_item(adot_ddl, title, image, adot.title, "ddl", item_tag, "")
                        has_ddl_item = True
                        has_tb2_items = True

                    Case "alt"
                        _alter_item.ToolTipText = title
                        _alter_item.Tag = item_tag
                        ' Despite the name, True here means the Alter entry is shown.
                        no_alter_items = True
                        has_tb2_items = True
                    Case "drop"
                        _drop_item.ToolTipText = title
                        _drop_item.Tag = item_tag
                        has_drop_item = True
                        has_tb2_items = True
                    Case "auth"
                        no_share_items = no_share_items + 1
                        add_menuitem_item(adot_share, title, image, adot.title, "", item_tag, "")
                        has_tb2_items = True
                    Case "comp"
                        ' Compare doesn't set has_tb2_items, so a type whose only action is a
                        ' comparison still yields showmenu 1.
                        _compare_item.Tag = item_tag
                        ref_comp_item = True

                End Select
            Next adot

        End If


        ' if only one item in dropdown menu, then set the tsmi to ddi.tag
        ' otherwise set the tsmi to "", which will cause the drop down menu to pop up

        If no_new_items = 1 Then
            ' With a single "new" action numbered 5, Create gets Tag "adm5" and loses its
            ' dropdown, so clicking it runs that action directly. With no actions the Tag stays as
            ' created, but the entry is hidden below.
            adot_new.Tag = adot_new.DropDownItems.Item(0).Tag
            adot_new.DropDownItems.Clear()
        ElseIf no_new_items > 1 Then
            adot_new.Tag = ""
        End If

        If no_share_items = 1 Then
            adot_share.Tag = adot_share.DropDownItems.Item(0).Tag
            adot_share.DropDownItems.Clear()
        ElseIf no_share_items > 1 Then
            adot_share.Tag = ""
        End If

        If no_ddl_items = 1 Then
            adot_ddl.Tag = adot_ddl.DropDownItems.Item(0).Tag
            adot_ddl.DropDownItems.Clear()
        ElseIf no_ddl_items > 1 Then
            adot_ddl.Tag = ""
        End If

        ' Visibility follows the counts and flags gathered above; in the report branch all of
        ' these end up hidden.
        adot_new.Visible = no_new_items > 0
        _prop_alter_item.Visible = cba2
        _alter_item.Visible = no_alter_items
        _drop_item.Visible = has_drop_item
        adot_tools.Visible = no_action_items > 0
        adot_share.Visible = no_share_items > 0
        adot_ddl.Visible = no_ddl_items > 0
        _compare_item.Visible = ref_comp_item

        If has_tb2_items Then
            showmenu = 2
        Else
            showmenu = 1
        End If


        Exit Sub

        ''''''''''''''''''''''''''''''
err_:
        ' The message names menu3_setup_act; showmenu keeps whatever value it had when the error
        ' happened.
        err_msg_simple("menu3_setup_act: ", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Rebuilds menobjdet with one entry or separator per object-detail entry configured for the
    ''' object type.
    ''' </summary>
    Private Sub menu4_setup(ByRef objtype As String)
        ' ADMIN MENU ITEMS
        Dim ret As Short = 1

        Dim exsq As ExSysQuery
        Dim tsi As System.Windows.Forms.ToolStripMenuItem
        Dim sep1 As System.Windows.Forms.ToolStripSeparator
        Dim view As String
        Dim ObjDetailEntry As AQTCfgObjDetailEntry
        On Error GoTo err_

        If objtype = "" Then
            ' An empty type clears ObjDetailR but leaves xgdata_objtype and the current menu items
            ' untouched.
            ObjDetailR = Nothing
            Exit Sub
        End If
        '  If there are no changes then return
        If xgdata_objtype = objtype Then
            Exit Sub
        End If
        ' The type is stored before the lookup, so a type with no detail configuration isn't
        ' looked up again until the type changes.
        xgdata_objtype = objtype

        '    there are changes, so rebuild menu list
        menobjdet.Items.Clear()
        'build the admin menu list
        ObjDetailR = db_group.FindObjDetail(xgdata_objtype)

        If ObjDetailR Is Nothing Then
            Exit Sub
        End If

        Dim param As Short

        For Each ObjDetailEntry In ObjDetailR.ObjDetailEntry
            If ObjDetailEntry.ShowIf <> "" Then
                ' An entry is dropped when its ShowIf condition, evaluated by adm_showif, fails;
                ' this check comes before the query check.
                If Not adm_showif(db, ObjDetailEntry.ShowIf, Nothing) Then Continue For
            End If
            param = ObjDetailEntry.query
            ' An entry only appears when its system query exists and has both columns and text;
            ' otherwise it is skipped, with a message only when ralmevel is set.
            exsq = Get_System_Query(db, param)
            If Not exsq Is Nothing Then
                If exsq.cols.Count > 0 And exsq.text <> "" Then

                    view = ObjDetailEntry.title
                    If view = "-" Then
                        'separator 
                        sep1 = New System.Windows.Forms.ToolStripSeparator
                        menobjdet.Items.Add(sep1)
                        ' A title of "-" becomes a separator tagged 99 in place of a menu item.
                        sep1.Tag = 99

                    Else
                        tsi = menobjdet.Items.Add(view)
                        ' The Tag holds the whole configuration entry, not just its title.
                        tsi.Tag = ObjDetailEntry
                        Dim image As String = ObjDetailEntry.entry_obj_type
                        ' An image is set only for a non-empty, non-numeric entry_obj_type, which
                        ' is mapped through get_objdesc_from_type first.
                        If (image <> "" And Not IsNumeric(image)) Then
                            image = get_objdesc_from_type(db_group, image)
                            menu_set_image(tsi, image, "", "")
                        End If
                    End If
                Else
                    If ralmevel Then MsgBox("Error in system setup: query " & param & " not defined or invalid.")
                End If
            Else
                If ret = 1 Then
                    If ralmevel Then MsgBox("No query defined for """ & ObjDetailR.header & """ menu. Probable error in system setup.")

                End If
            End If
        Next ObjDetailEntry


        Exit Sub

        ''''''''''''''''''''''''''''
err_:
        err_msg_simple("menu4_setup: ", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Fills cmbtab and menObjTree in parallel from ObjList, adding one item to each for every
    ''' entry that passes its checks.
    ''' </summary>
    Private Sub cmbtab_load()
        Dim x As Short
        Dim exsq As ExSysQuery
        Dim tsi As System.Windows.Forms.ToolStripMenuItem
        Dim AQTCfgObjListEntry As AQTCfgObjListEntry
        Dim lio As ListItemObj
        Dim view As String
        Dim maxq As Short

        'To prevent recursive call between cmbtab_SelectedIndexChanged, don't manually set combobox index
        On Error GoTo err_

        ' Both lists are cleared first, so a Nothing ObjList leaves them empty.
        cmbtab.Items.Clear()
        menObjTree.Items.Clear()
        If ObjList Is Nothing Then
            Exit Sub
        End If


        For Each AQTCfgObjListEntry In ObjList.ObjListEntry

            maxq = AQTCfgObjListEntry.query

            exsq = Get_System_Query(db, maxq)

            If Not exsq Is Nothing Then
                If exsq.cols.Count > 0 And exsq.text <> "" Then
                    ' Here ShowIf is checked only after the query has passed, the reverse of the
                    ' order in menu4_setup.
                    If (AQTCfgObjListEntry.ShowIf <> "" AndAlso adm_showif(db, AQTCfgObjListEntry.ShowIf, Nothing) = False) Then
                        Continue For
                    End If
                    'strip out the ampersands to make the text pretty
                    view = AQTCfgObjListEntry.title
                    ' Ampersands are removed, so "&Tables" shows as "Tables" in both lists.
                    view = Replace(view, "&", "")
                    lio = New ListItemObj(view, AQTCfgObjListEntry)
                    cmbtab.Items.Add(lio)
                    ' The combo position is recorded on the entry; skipped entries get no index
                    ' assigned here.
                    AQTCfgObjListEntry.cmbtab_index = cmbtab.Items.Count - 1
                    tsi = menObjTree.Items.Add(view)
                    tsi.Tag = AQTCfgObjListEntry


                Else
                    If ralmevel Then MsgBox("Error in system setup: query " & maxq & " not defined or invalid.")
                End If
            Else
                If ralmevel Then MsgBox("No query defined for """ & AQTCfgObjListEntry.title & """ menu. Probable error in system setup.")

            End If
        Next AQTCfgObjListEntry

        x = cmbtab.Items.Count
        If x = 0 Then If ralmevel Then MsgBox("Error: no menu2 entries defined")
        search_string = ""
        ' The combo is wanted only with two or more entries; with one entry it stays hidden.
        cmbtab_Visible = (x > 1)
        txtfilter.Text = ""
        ' The search string and filter text are reset and the filter reapplied for the new list.
        set_filter()

        ' this is to ensure that we have picked up any changes - so pause for processing
        If cmbtab.Visible <> (x > 1) Then
            ' Layout is redone and pending messages processed only when the control's visibility
            ' actually changes.
            cmbtab.Visible = (x > 1)
            form_resize()
            Application.DoEvents()
        End If

        Exit Sub

        ''''''''''''''''''''''''''''
err_:
        ' Errors here are reported under the name menu2_setup.
        err_msg_simple("menu2_setup: ", Err.Description, "")
    End Sub

    Private Sub dbatab_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Cancel is copied out, set by the prompt logic, and written back to eventArgs at the
            ' end.
            Dim Cancel As Boolean = eventArgs.Cancel
            Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

            Dim cdb As aqtdbinterface.aqtdb
            cdb = db.dbobj
            ' Positions are saved before the transaction prompt, even when the close is later
            ' cancelled.
            save_positions()
            If cdb.InTransaction Then
                Dim msgtype As Short
                Dim retval As Short
                Dim msg As String
                ' With no updates the open read transaction is committed and db_trans called
                ' without asking the user.
                If db.dbobj.NumUpdates = 0 Then
                    'commit silently
                    db_commit(db, True, False) 'commit the read trans
                    db_trans(db, False, True)
                Else
                    msgtype = 6
                    msg = do_msg(msgtype, db)
                    ' Yes commits, No closes without committing, and Cancel keeps the form open.
                    retval = MsgBox(msg, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)

                    Select Case retval
                        Case MsgBoxResult.Cancel
                            Cancel = True
                        Case MsgBoxResult.Yes
                            ' db_commit returns a non-empty string on failure, which cancels the
                            ' close; db_trans is still called afterwards.
                            If db_commit(db, True, False) <> "" Then
                                MsgBox("Unable to Commit" & vbNewLine & errmsg)
                                Cancel = True
                            End If
                            db_trans(db, False, True)
                        Case MsgBoxResult.No
                            'do nothing
                    End Select
                End If
            End If

            eventArgs.Cancel = Cancel

        Catch ex As Exception
            ' An exception before the write-back leaves eventArgs.Cancel at its incoming value, so
            ' the close goes ahead unless it was already cancelled.
            err_msg_debug("dbatnew > dbatab_FormClosing: ", ex.Message, "")
        End Try
    End Sub


    Private Sub dbatab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Try

            ' Layout is recalculated only when this form is the active MDI child of dbamdi.
            If Not Object.Equals(dbamdi.ActiveMdiChild, Me) Then
                Exit Sub
            End If
            form_resize()

        Catch ex As Exception
            err_msg_simple("dbatnew > dbatab_Resize: ", ex.Message, "")
        End Try
    End Sub
End Class
