' Drives the explorer side of the dbatab form: the object tree, the favourites tree, the history
' dropdown, the explorer toolbars and the detail data grid. do_refresh clears both trees and
' rebuilds one of them through tv_refresh or show_explorer_fav, depending on explorer_displayed.
' The history dropdown is rebuilt from ExplorerHistory each time it opens, and a clicked entry is
' loaded and moved to the front of that collection. The form-level flags fav_displayed and
' query_displayed choose which toolbar lists are built. loading_grid and flexdata_queryno keep the
' data grid from being populated twice at once and from being set up again for the same query.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports Xceed.Grid
Imports System.Threading
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography


Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    Public Sub do_refresh()
        ' Both trees are emptied first, so whichever tree gets rebuilt starts with no stale nodes.
        Me.tvfav.Nodes.Clear()
        Me.tv.Nodes.Clear()
        If explorer_displayed Then
            tv_refresh(True)
        Else
            show_explorer_fav(True)
        End If
    End Sub

    Public Sub fav_folder_changed()
        Try
            ' A favourites tree with no nodes is left alone, and fav_rebuild is not set either.
            If Me.tvfav.Nodes.Count = 0 Then Return
            If fav_displayed Then
                show_fav_tree()
            Else
                ' A hidden favourites tree is not rebuilt here; only fav_rebuild is set.
                fav_rebuild = True
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > fav_folder_changed: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first history entry whose queryno, creator and creator_id all match, or Nothing
    ''' if none matches or an exception occurs. dbname is not part of the comparison.
    ''' </summary>
    Private Function hist_find_entry(ByRef queryno As Int16, ByRef creator As String, ByRef creator_id As String, ByRef dbname As String) As ExplorerHist
        Try
            hist_find_entry = Nothing
            ' creator_id is ByRef, so the caller's Nothing is also turned into "" before the
            ' comparison.
            If creator_id Is Nothing Then creator_id = ""
            For Each hentry As ExplorerHist In ExplorerHistory
                If hentry.queryno = queryno And hentry.creator = creator And hentry.creator_id = creator_id Then
                    hist_find_entry = hentry
                    Exit Function
                End If
            Next
        Catch ex As Exception
            err_msg_simple("dbatnew > hist_find_entry: ", ex.Message, "")
        End Try
    End Function

    ''' <summary>
    ''' Runs when the history button's dropdown opens and rebuilds every item, so the list always
    ''' follows the current order of ExplorerHistory.
    ''' </summary>
    Private Sub history_build(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim mm As ToolStripMenuItem
            Dim hentry As ExplorerHist
            Dim hcounter As Integer
            Dim ts As ToolStripDropDownButton = CType(sender, ToolStripDropDownButton)
            If ts Is Nothing Then Return
            ts.DropDownItems.Clear()
            hcounter = 0
            For Each hentry In ExplorerHistory
                ' The counter advances for skipped entries too, so item names follow collection
                ' position: if the second entry is skipped, the third entry is still named
                ' "Hist3".
                hcounter += 1
                ' Entries without a tree node or with an empty caption get no menu item.
                If hentry.nd IsNot Nothing And hentry.Caption <> "" Then
                    mm = add_toolbar_dropdownitem(ts, hentry.Caption, hentry.image, "Hist" & CStr(hcounter), False, "", True, "")
                    ' The entry is stored in Tag so history_show can get it back on click.
                    mm.Tag = hentry
                End If
            Next
            ' With no usable entries the button is disabled rather than showing an empty dropdown.
            If ts.DropDownItems.Count > 0 Then
                ts.Enabled = True
            Else
                ts.Enabled = False
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > history_build: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Click handler for the history dropdown; it loads the chosen entry into xgtab and then makes
    ''' it the first entry in ExplorerHistory.
    ''' </summary>
    Private Sub history_show(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        On Error GoTo errl
        Dim mm As ToolStripDropDownItem
        Dim hist As ExplorerHist
        mm = CType(e.ClickedItem, ToolStripDropDownItem)
        If mm Is Nothing Then Exit Sub
        If mm.Tag Is Nothing Then Exit Sub
        ' Only items whose Tag is an ExplorerHist are handled; any other item is ignored.
        If TypeOf mm.Tag Is ExplorerHist = False Then Exit Sub
        Dim ts As ToolStripDropDownButton = CType(tstv.Items("history"), ToolStripDropDownButton)
        ts.DropDown.Close()
        hist = CType(mm.Tag, ExplorerHist)
        history_load_xg(hist, xgtab, ToolStripStatusLabel1, tv, cmbtab, txtfilter.Text, True)
        ' The entry is removed by key and re-added. If the collection is now empty, Add is called
        ' without a Before position, because the Collection is 1-based and Before:=1 needs at
        ' least one existing item. For example, with one entry, removing it leaves 0, so the plain
        ' Add is used.
        ExplorerHistory.Remove(hist.itemkey)
        If ExplorerHistory.Count = 0 Then
            Call ExplorerHistory.Add(hist, hist.itemkey)
        Else
            Call ExplorerHistory.Add(hist, hist.itemkey, 1)
        End If
        Exit Sub
errl:
        err_msg_simple("histshow", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Looks up admin action action_number for the current group, fills pass_parms from either the
    ''' right-hand detail grid or the current table, and opens it through admin_show_object. An
    ''' action number of 0 or an unknown action does nothing.
    ''' </summary>
    Private Sub adm_do_action(ByRef action_number As Int16, ByVal obtype As String, ByVal selected_item As Collection, _
      Optional ByRef pass_fullname As Boolean = True, Optional ByVal rightgrid As Boolean = False)
        Dim mode As String
        Dim fullname_to_pass As String
        Dim sqlc As String
        Dim pass_parms(10) As String
        Dim action As ADMActionObj
        Try
            sqlc = ""
            If action_number = 0 Then Exit Sub
            ' msgflag(4) keeps the extended-edition notices to one showing; it is cleared once the
            ' remaining trial days have been shown.
            If Not IsLicensedExtended() And msgflag(4) Then ShowExtendedEvalMsg()
            If days_left_in_ee_trial >= 0 And msgflag(4) = True Then
                MsgBox("Note: you have " & format_word("day", days_left_in_ee_trial, True) & " left in your trial of the Extended Edition")
                msgflag(4) = False
            End If
            action = adm_get_action(db_group, action_number)
            If action Is Nothing Then Exit Sub
            mode = adm_get_one_parm_obj(action, "mode")
            ' Actions without a "mode" parameter default to "prop".
            If mode = "" Then mode = "prop"
            If rightgrid Then
                ' On the right-grid path the form-level fullname is overwritten with the name
                ' built from detail1 and detail2, and that value is also seen by later code.
                fullname = get_tabname(db, Me.detail1, Me.detail2, True, "", False, False, "")
                If fullname <> "" Then
                    sqlc = "Select * from " & fullname
                End If
                ' With pass_fullname False, both the name and the generated Select statement are
                ' passed as empty strings.
                If pass_fullname Then
                    fullname_to_pass = fullname
                Else
                    fullname_to_pass = ""
                    sqlc = ""
                End If

                adm_set_passparms(pass_parms, detail1, detail2, fullname_to_pass, detail1_id, detail2_id, sqlc, switchdb, "")
            Else
                If fullname <> "" Then
                    sqlc = "Select * from " & fullname
                End If
                If pass_fullname Then
                    fullname_to_pass = fullname
                Else
                    fullname_to_pass = ""
                    sqlc = ""
                End If
                adm_set_passparms(pass_parms, creator, Tname, fullname_to_pass, creator_id, tname_id, sqlc, switchdb, tname_id2)
            End If

            admin_show_object(db.db_group, db, pass_parms, action_number, mode, obtype, selected_item, False, Me, rightgrid)

        Catch ex As Exception
            err_msg_simple("dbatnew > adm_do_action: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the explorer toolbar from a list chosen by mode: favourites first, then query, then
    ''' the full object list. It also attaches the history handlers when a history button exists.
    ''' </summary>
    Private Sub build_tsexp_old()
        Try
            Me.tsexp.Items.Clear()
            init_ts(Me.tsexp)
            Dim startupid As Int16
            If fav_displayed Then
                toollist_exp = "favadd,favorg"
                startupid = 3
            ElseIf query_displayed Then
                toollist_exp = "refresh"
                startupid = 0
            Else
                toollist_exp = "refresh,collapse,history:a,sep:s:1:0,newtab:d:1:0,prop:d:1:0,alter:d:1:0,cancel:d:1:0,tools:a:1:0"
                startupid = 0
            End If
            toolbar_id_exp = "exp"
            setup_toolbar_ts(Me.tsexp, toolbar_id_exp, toollist_exp, startupid)
            If Me.tsexp.Items("history") IsNot Nothing Then
                ' The history button starts enabled only when history entries exist.
                Me.tsexp.Items("history").Enabled = ExplorerHistory.Count > 0
                Dim hist As ToolStripDropDownItem = CType(Me.tsexp.Items("history"), ToolStripDropDownItem)
                AddHandler CType(hist, ToolStripDropDownItem).DropDownOpening, AddressOf Me.history_build
                AddHandler hist.DropDownItemClicked, AddressOf Me.history_show
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > build_tsexp_old: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike build_tsexp_old, uses one fixed toolbar list whatever the current display mode.
    ''' </summary>
    Private Sub build_tsexp()
        Try
            Me.tsexp.Items.Clear()
            init_ts(Me.tsexp)
            Dim startupid As Int16
            toollist_exp = "newtab:d:1:0,prop:d:1:0,alter:d:1:0,tabdrop:d:1:0,tools:a:1:0"
            startupid = 0
            toolbar_id_exp = "exp"
            setup_toolbar_ts(Me.tsexp, toolbar_id_exp, toollist_exp, startupid)
        Catch ex As Exception
            err_msg_simple("dbatnew > build_tsexp: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tree toolbar with the same precedence as build_tsexp_old, with favourites ahead
    ''' of query mode, and then zeroes every item's margin so the buttons sit tight.
    ''' </summary>
    Private Sub build_tstv()
        Dim startupid As Int16
        Dim tlist As String
        Dim i As Int16
        Try
            Me.tstv.Items.Clear()
            If fav_displayed Then
                tlist = "favadd,favorg"
                startupid = 3
            ElseIf query_displayed Then
                tlist = "refresh"
                startupid = 0
            Else
                tlist = "collapse,refresh"
                startupid = 0
            End If
            setup_toolbar_ts(Me.tstv, "tsexp", tlist, startupid)
            For i = 0 To Me.tstv.Items.Count - 1
                Me.tstv.Items(i).Margin = New Padding(0, 0, 0, 0)
            Next
        Catch ex As Exception
            err_msg_simple("dbatnew > build_tstv: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the object tree as one "db" root node with a child for each ObjTree entry whose
    ''' system query exists, has columns and text, and passes its ShowIf condition.
    ''' </summary>
    Private Sub build_tv()
        On Error GoTo errl
        ' setting_up stays "Y" while nodes are added and is reset to "N" on both the normal and
        ' the error exit.
        setting_up = "Y"
        Me.tv.Nodes.Clear()
        prevnode_tv = Nothing
        tv.ImageList = dbamdi.imglAQT
        Dim nd As TreeNode = Me.tv.Nodes.Add("db", db.name, "database", "database")
        nd.EnsureVisible()
        Dim tabcount As Int16 = 0
        For Each system_node As AQTCfgObjTree In db_group.ObjTree
            Dim objquery As Int16 = system_node.query
            Dim system_query As ExSysQuery = Get_System_Query(db, objquery)
            ' tabcount is incremented before any filtering, so node names follow ObjTree position:
            ' the third entry is named "T3" even if the second was skipped.
            tabcount += 1
            If system_query IsNot Nothing Then
                If system_query.cols.Count > 0 And system_query.text <> "" Then
                    If system_node.ShowIf <> "" Then
                        If sysadmin.adm_showif(db, system_node.ShowIf, Nothing) = False Then Continue For
                    End If
                    Dim ndn As TreeNode = New TreeNode()
                    ndn.Name = "T" & CStr(tabcount)
                    Dim imgcode As String = AQTLcase(grid_get_cell_icon_xg(db_group, system_node.type), True)
                    ' A missing icon key falls back to "unknown". The message is shown only when
                    ' ralmevel is set and traced only when dbug is set.
                    If tv.ImageList.Images.Item(imgcode) Is Nothing Then
                        Dim mssg As String = "Build_TV: image key " & imgcode & " not found in dbamdi.imglAQT"
                        If ralmevel Then MsgBox(mssg)
                        If dbug Then mod_trace(mssg, "", "", "", "", "", "", "", "")
                        imgcode = "unknown"
                    End If
                    ndn.ImageKey = imgcode
                    ndn.SelectedImageKey = imgcode
                    ' Ampersands are stripped from the title, and the stripped text is also the
                    ' key used for the schema filter lookup below.
                    ndn.Text = Replace(system_node.title, "&", "")
                    nd.Nodes.Add(ndn)
                    ' Tag holds an aqt_objtree marked as a parent item, carrying the ObjTree key,
                    ' icon and schema filter for this object type.
                    Dim oitype As New aqt_objtree
                    oitype.creator = ""
                    oitype.creatorid = ""
                    oitype.is_parentitem = True
                    oitype.objkey = system_node.key
                    oitype.imagekey = imgcode
                    oitype.nodefilter = db.GetSchemaFilter(ndn.Text, opt.RememberSchemaFilters(db))
                    ndn.Tag = oitype
                End If
            End If
        Next
        setting_up = "N"
        Exit Sub
errl:
        setting_up = "N"
        err_msg_simple("build_tv", Err.Description, "")
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads the group's admin configuration only while actions.loaded_cfg is false. The main ini
    ''' file is loaded first and the user ini file second, with True passed only for the user file.
    ''' </summary>
    Private Sub load_admcfg_file()
        Try
            If Not db_group.actions.loaded_cfg Then
                sysadmin.load_admin_info(Me.db.db_group, db.adm_inifile, Me.db, False)
                If Module1.fileexists(Me.db.adm_inifile_usr, True) Then
                    sysadmin.load_admin_info(Me.db.db_group, db.adm_inifile_usr, Me.db, True)
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > load_admcfg_file: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child node per subdirectory of fdir, recursing depth-first. Each node's Name holds
    ''' the full path and its images switch between "closed" and "open".
    ''' </summary>
    Private Sub query_show_tree_one(ByVal fdir As String, ByVal nd As TreeNode)
        Dim dir As DirectoryInfo
        Dim sdir As DirectoryInfo
        Dim child As TreeNode
        On Error GoTo err01
        Dim t1 As Double = 0
        dir = New DirectoryInfo(fdir)
        For Each sdir In dir.GetDirectories
            child = New TreeNode
            child.Text = sdir.Name
            child.Name = sdir.FullName
            child.ImageKey = "closed"
            child.SelectedImageKey = "open"
            nd.Nodes.Add(child)
            query_show_tree_one(sdir.FullName, child)
        Next
        t1 = Microsoft.VisualBasic.DateAndTime.Timer - t1
        Exit Sub
err01:
        ' An error is reported and ends only this call; a parent call goes on with its remaining
        ' subdirectories.
        err_msg_simple("query_show_tree_one", Err.Description, fdir)
    End Sub

    ''' <summary>
    ''' The monitor button and menu are shown only when the action set has a monitor and the
    ''' disable_sysmon option is off.
    ''' </summary>
    Private Sub set_mon_visible()
        Try
            Dim visible As Boolean = db_group.actions.has_monitor And Not opt.disable_sysmon.value
            butt_setvis(Me.ts, "sysmon", visible)
            Me.menmon.Visible = visible
        Catch ex As Exception
            err_msg_simple("dbatnew > set_mon_visible: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same steps as xgdata_populate but without the busy check at the start.
    ''' </summary>
    Private Sub unused_flexdata_populate()
        On Error GoTo errl
        ToolStripStatusLabel1.Text = ""
        loaddatagrid = True
        xgdata_setup()
        loading_grid = True
        Me.grdtabclick()
        loading_grid = False
        loaddatagrid = False
        datamaxcol = CShort(xgdata.Columns.Count - 1)
        Exit Sub
errl:
        err_msg_simple("fd_pop", Err.Description, "")
        loading_grid = False
    End Sub

    ''' <summary>
    ''' Fills the data grid for the current detail entry. loaddatagrid is true during setup and the
    ''' grdtabclick call, and datamaxcol ends as the index of the last grid column.
    ''' </summary>
    Private Sub xgdata_populate()
        On Error GoTo errl
        ' loading_grid is true during the grdtabclick call, so a second populate request in that
        ' time only gets the busy message.
        If loading_grid Then
            ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = ""
        loaddatagrid = True
        xgdata_setup()
        loading_grid = True
        Me.grdtabclick()
        loading_grid = False
        loaddatagrid = False
        datamaxcol = CShort(xgdata.Columns.Count - 1)
        Exit Sub
errl:
        err_msg_simple("fd_pop", Err.Description, "")
        loading_grid = False
    End Sub

    ''' <summary>
    ''' Sets up the grid columns for ObjDetailEntry.query. A query number of 0 shows a message and
    ''' clears doing_click. If the query matches flexdata_queryno, the grid is kept as is, so
    ''' clicking two nodes that share query 12 builds the columns only once.
    ''' </summary>
    Private Sub xgdata_setup()
        On Error GoTo errl
        Dim queryno As Int16 = ObjDetailEntry.query
        If queryno = 0 Then
            MsgBox("No query defined for menu=" & ObjDetailEntry.title & ". Probable error in system setup.")
            doing_click = False
            Exit Sub
        End If
        If flexdata_queryno = queryno Then
            Exit Sub
        End If
        flexdata_queryno = queryno
        xgdata_gridsel.ResetSelection()
        grid_setup_xg(xgdata, True, True, opt.stylesheet_name_dbexplorerR(db))
        setup_system_grid_xg(xgdata, queryno, db, Nothing, False)
        Dim col As Xceed.Grid.Column
        For Each col In xgdata.Columns
            ' Any column's sort change resets the grid selection, so selection is not carried over
            ' when the row order changes.
            AddHandler col.SortDirectionChanged, AddressOf Me.ResetSelection_xgdata
        Next
        Me.ec.Visible = False
        resize_grid_xg(xgdata, 1.4)
        Exit Sub
errl:
        err_msg_simple("flexdata_setup", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Clears the database's doingquery flag.
    ''' </summary>
    Private Sub dbatab_init()
        db.doingquery = False
    End Sub
End Class
