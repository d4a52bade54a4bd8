' Handles font-size changes for the grids and trees, schema filtering in the object tree, several
' menu actions, transaction-mode display, and saving and restoring the window's session state.
' Session state flows one way through SessSetSessionFromWindow into a DBsession, and
' SessSaveSession writes it out; Timer1 calls that regularly. Restoring is split between
' SessSetWindowFromSession1, which handles the database, trees and display type, and
' SessSetWindowFromSession2, which handles filters, combos, search and layout. The shared flags
' loadingtv and changing_filterS mark programmatic changes so that txtfilters_TextChanged does not
' rerun filtering. SavingSession keeps timer saves from overlapping a save already in progress.
Imports AQT.AQTDbInterface

Imports Xceed.Grid
Imports System.Management
Imports System.Data.SqlClient
Imports Syncfusion.Windows.Forms.Edit
Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    Private Sub statmsg_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles statmsg.ItemClicked

    End Sub

    ''' <summary>
    ''' Steps every font up by one point through IncreaseFontSize.
    ''' </summary>
    Private Sub menfontinc_Click(sender As Object, e As EventArgs) Handles menfontinc.Click
        IncreaseFontSize(1)
    End Sub

    ''' <summary>
    ''' Steps every font down by one point through IncreaseFontSize.
    ''' </summary>
    Private Sub menfontd_Click(sender As Object, e As EventArgs) Handles menfontd.Click
        IncreaseFontSize(-1)
    End Sub
    ''' <summary>
    ''' The first call builds displayfont from the configured font name and size, so an option size
    ''' of 10 and a step of 1 gives 11pt. Later calls step from the current displayfont. Any
    ''' exception ends the remaining steps silently, so the grids and trees may be left at different
    ''' sizes.
    ''' </summary>
    Private Sub IncreaseFontSize(amount_to_inc As Integer)
        'called by menfontinc and menfontd, which are attached
        Try
            If displayfont IsNot Nothing Then
                displayfont = New Font(displayfont.FontFamily, displayfont.Size + amount_to_inc)
            Else
                displayfont = New Font(opt.db_fontname.value, opt.db_fontsize.value + amount_to_inc)
            End If
            grid_increase_fontsize(xgtab, amount_to_inc, True, True)
            grid_increase_fontsize(xgdata, amount_to_inc, True, True)
            ' Captured after xgtab has been resized, so SetFontSize can later give other grids the
            ' same row height.
            displayrowheight = xgtab.DataRowTemplate.MinHeight
            ' This resolves to the TreeView overload below, not a recursive call to this method.
            IncreaseFontSize(tv, amount_to_inc)
            IncreaseFontSize(tvfav, amount_to_inc)
            IncreaseFontSize(tvquery, amount_to_inc)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Steps the tree's own current size, not displayfont's. A result of zero or less makes the
    ''' Font constructor throw, and the calling Try absorbs that.
    ''' </summary>
    Private Sub IncreaseFontSize(tv As TreeView, amount_to_inc As Integer)
        tv.Font = New Font(tv.Font.FontFamily, tv.Font.Size + amount_to_inc)
    End Sub
    ''' <summary>
    ''' Applies displayfont to another grid and adjusts its layout to match. diff is an Integer, so
    ''' a fractional difference is rounded. Only its sign is used: a grid at 9pt with displayfont at
    ''' 11pt gets one widening by 1.1, not one per point.
    ''' </summary>
    Private Sub SetFontSize(ByRef xg As GridControl)
        'get the font size from the current grid
        Dim diff As Integer
        If displayfont IsNot Nothing Then
            diff = displayfont.Size - xg.Font.Size
            set_font_xg(xg, displayfont)
            'increase column widths if necessary
            If diff > 0 Then
                grid_increase_colwidths(xg, 1.1)
            ElseIf diff < 0 Then
                ' 0.91 is close to 1/1.1, so one grow step followed by one shrink step roughly
                ' restores the original widths.
                grid_increase_colwidths(xg, 0.91)
            End If
            If xg.DataRowTemplate.MinHeight <> displayrowheight Then
                ' Row heights are only adjusted once displayrowheight has been set by
                ' IncreaseFontSize; while it is still zero, the grid keeps its own heights.
                If displayrowheight > 0 Then grid_increase_rowheights(xg, displayrowheight - xg.DataRowTemplate.MinHeight)
            End If
        End If
    End Sub

#Region "filters"
    ''' <summary>
    ''' changing_filterS is held True while FilterEnter runs, so any TextChanged it raises exits
    ''' before refiltering.
    ''' </summary>
    Private Sub txtfilters_Enter(sender As Object, e As EventArgs) Handles txtfilters.Enter
        ToolStripStatusLabel1.Text = "Double-click for a larger filter window"
        changing_filterS = True
        FilterEnter(txtfilters, "Filter schemas")
        changing_filterS = False
    End Sub
    ''' <summary>
    ''' Suppresses refiltering while set_filterS changes the text on leaving the box.
    ''' </summary>
    Private Sub txtfilters_Leave(sender As Object, e As EventArgs) Handles txtfilters.Leave
        changing_filterS = True
        set_filterS()
        changing_filterS = False
    End Sub
    ''' <summary>
    ''' The guards run in a fixed order. While the tree is loading, nothing happens at all.
    ''' Otherwise the colour is always updated, but filtering runs only if the tree has nodes and
    ''' the change was typed by the user.
    ''' </summary>
    Private Sub txtfilters_TextChanged(sender As Object, e As EventArgs) Handles txtfilters.TextChanged
        Try
            If loadingtv Then Exit Sub
            SetFilterColour(txtfilters, "Filter")
            If tv.Nodes.Count = 0 Then Exit Sub
            If changing_filterS Then Exit Sub
            ' With no object-type node selected, the second root node (index 1) is filtered.
            Dim tvnode As TreeNode = selectedobjtype_node 'use the selected node for the schema
            If tvnode Is Nothing Then
                tvnode = tv.Nodes.Item(1)
            End If
            ' The node's Tag must hold an aqt_objtree. The filter text is stored there, so each
            ' object-type node keeps its own filter.
            Dim nodetree As aqt_objtree = tvnode.Tag
            nodetree.nodefilter = txtfilters.Text
            do_filter_schema(txtfilters.Text, tvnode, creator)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds a node's schema children with the given filter. It clears the children, repopulates
    ''' them through get_system_info_xg, reselects the creator's schema, and then records the filter
    ''' on db under the node's text.
    ''' </summary>
    Private Sub do_filter_schema(filter As String, node As TreeNode, creator As String)
        Dim options As String = ""
        Dim schema_empty As Boolean
        Try
            node.Nodes.Clear()
            get_system_info_xg(xgtab, _
                                  1, _
                                 ObjTree.query, _
                                 db, _
                                 options, _
                                 "", _
                                 "", _
                                 "", _
                                 showpref, _
                                 ToolStripStatusLabel1, _
                                 Nothing, _
                                 Nothing, _
                                "", _
                                "", _
                                 ObjTree.type, _
                                 node, _
                                 filter, _
                                abortbutton, _
                                 Nothing, _
                                 False, _
                                 "T", _
                                 True, _
                                 True, _
                                 schema_empty, _
                                 "", _
                                 True, _
                                 0
                                 )
            ' options and schema_empty are read after the call. When schema_empty is set, the
            ' status text becomes a count of the schemas now under the node.
            ToolStripStatusLabel1.Text = options
            If schema_empty Then ToolStripStatusLabel1.Text = format_word("schema", node.Nodes.Count, False) & " displayed"
            For Each sch As Windows.Forms.TreeNode In node.Nodes
                If sch.Text = creator Then
                    ' donotgetdata is held True while the creator's schema is selected, so that
                    ' selection does not fetch data.
                    donotgetdata = True
                    tv.SelectedNode = sch
                    donotgetdata = False

                End If
            Next
            ' Only reached if the repopulation succeeded, because an exception skips straight to
            ' the Catch.
            db.SetSchemaFilter(node.Text, filter)
        Catch ex As Exception
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' Exposes the object-list grid to code outside this form.
    ''' </summary>
    Public Function getxgtab() As Xceed.Grid.GridControl
        getxgtab = xgtab
    End Function
    ''' <summary>
    ''' Exposes the detail grid to code outside this form.
    ''' </summary>
    Public Function getxgdata() As Xceed.Grid.GridControl
        getxgdata = xgdata
    End Function

#Region "menus"
    Private Sub menenv_Click(sender As Object, e As EventArgs) Handles menenv.Click
        dbaenv.ShowDialog()
    End Sub

    Private Sub menmansess_Click(sender As Object, e As EventArgs) Handles menmansess.Click
        sess.ManageSessions()
    End Sub
    ''' <summary>
    ''' Splits the path into folder and file name and checks CanChangeQuery before showing the
    ''' dialog. Cancelling, an empty folder or an unchanged folder all jump to getout, so no status
    ''' message is written.
    ''' </summary>
    Private Sub MoveCopyQuery(ByVal fullname As String)
        Try
            Dim fname As String
            Dim fdir As String

            fdir = file_dir(fullname)
            fname = file_fname(fullname)


            Dim res As String

            Dim newf As New dbamovecopy
            If Not CanChangeQuery(fullname, IIf(newf.ismove, "move", "copy"), True) Then Exit Sub
            newf.filename = fullname
            newf.ShowDialog()
            If newf.DialogResult <> Windows.Forms.DialogResult.OK Then GoTo getout
            res = newf.newfolder
            If res = "" Then GoTo getout

            If res = fdir Then
                MsgBox("File location has not changed")
                GoTo getout
            End If
            Dim movcopy As String
            If newf.ismove Then
                movefile(fname, fdir, res, True)
                movcopy = "moved"
                ' After a move the query list is refreshed so the file's old entry disappears. A
                ' copy leaves the source in place and skips the refresh.
                menrefm_Click(menrefm, New System.EventArgs)
            Else ' copy
                ' The destination is the chosen folder plus the original name, so folder "D" and
                ' name "a.sql" give "D\a.sql".
                CopyFile(fullname, res & "\" & fname, True)
                movcopy = "copied"
            End If

            statmsg.Text = "File " & fname & " " & movcopy & " from " & fdir & " to " & res
getout:

        Catch ex As Exception
        End Try
    End Sub


    Private Sub menacttest_Click(sender As Object, e As EventArgs) Handles menacttest.Click
        dbaacttest.ShowDialog()
    End Sub

    Private Sub menmap_Click(sender As Object, e As EventArgs) Handles menmap.Click
    End Sub
    ''' <summary>
    ''' Walks the menu depth-first and adds only leaf items to the collection; submenu headers
    ''' themselves are not added. A drop-down entry that is not a ToolStripMenuItem throws on the
    ''' typed loop variable, and the Catch ends the walk at that level.
    ''' </summary>
    Private Sub AddMenmapItems(ByVal items As Collection, ByVal dd As ToolStripMenuItem)
        Try
            For Each t As ToolStripMenuItem In dd.DropDownItems
                If t.HasDropDownItems Then
                    AddMenmapItems(items, t)
                Else
                    items.Add(t)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mendellicuser_Click(sender As Object, e As EventArgs) Handles mendellicuser.Click
        Try
            dbalicdel.Show(Me)
        Catch ex As Exception
        End Try
    End Sub

#End Region 'menus

    ''' <summary>
    ''' Panel visibility depends on the splitter distance, so it is re-evaluated whenever the
    ''' splitter moves.
    ''' </summary>
    Private Sub sc1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles sc1.SplitterMoved
        Try
            Set_txtfilterS_visible() 'm 16.6.18
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menxl_Click(sender As Object, e As EventArgs) Handles menxl.Click
    End Sub

    ''' <summary>
    ''' Normalises the editor text with clean_text, rewraps it to lines of at most 72 characters,
    ''' and returns the caret to the start.
    ''' </summary>
    Private Sub men72_Click(sender As Object, e As EventArgs) Handles men72.Click
        Try
            Dim t As String = ec.Text
            If t Is Nothing Then Exit Sub
            t = clean_text(t, 0)
            ec.Text = split_to_len_simpler(t, 72)
            ec.MoveToBeginning()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub menexphist_Click(sender As Object, e As EventArgs) Handles menexphist.Click
        ShowExportHistory()
    End Sub
    Private Sub menopencsv_Click(sender As Object, e As EventArgs) Handles menopencsv.Click
        Open_CSV_File(Nothing)
    End Sub

    Private Sub menmerge_Click(sender As Object, e As EventArgs) Handles menmerge.Click
        MergeTable()
    End Sub

    ''' <summary>
    ''' db and the resolved table name are set before Show, so the merge form opens on the current
    ''' table. Activate brings forward a form that was already open.
    ''' </summary>
    Private Sub MergeTable()
        Try
            dbamerge.db = db
            dbamerge.tabname = get_tabname(db, creator, Tname, True, "", False, False, "")
            dbamerge.Show()
            dbamerge.Activate()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ShowExportHistory()
        Try
            dbaexporthist.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Activate brings the jobs form to the front if it was already open behind this window.
    ''' </summary>
    Private Sub menbatch_Click(sender As Object, e As EventArgs) Handles menbatch.Click
        Try
            dbajobs.Show()
            dbajobs.Activate()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the window state into the session's parameters. Nothing is written without a live db
    ''' and dbobj. Tree positions are stored as FullPath strings, and SessSetWindowFromSession1 uses
    ''' them to find the nodes again.
    ''' </summary>
    Friend Sub SessSetSessionFromWindow(ByVal dbsession As DBsession)
        'save the current parameters to the DBsession which saves it's own parameters
        Dim val As String
        Try
            If db Is Nothing Then Exit Sub
            If db.dbobj Is Nothing Then Exit Sub
            With dbsession
                .dbname.parmvalue = db.dsn_name
                .dbname2.parmvalue = db.name
                ' The connection string is stored in encoded form through EncConnectionString, not
                ' as plain text.
                .connstring.parmvalue = EncConnectionString(db.dbobj.ConnectString, True, "", "") 'for saving sessions
                If tv.SelectedNode IsNot Nothing Then
                    .tv_item.parmvalue = tv.SelectedNode.FullPath
                Else
                    .tv_item.parmvalue = ""
                End If
                If tvfav.SelectedNode IsNot Nothing Then
                    .tvfav_item.parmvalue = tvfav.SelectedNode.FullPath
                Else
                    .tvfav_item.parmvalue = ""
                End If
                If tvquery.SelectedNode IsNot Nothing Then
                    .tvquery_item.parmvalue = tvquery.SelectedNode.FullPath
                Else
                    .tvquery_item.parmvalue = ""
                End If
                If tv.TopNode IsNot Nothing Then
                    .tv_top.parmvalue = tv.TopNode.FullPath
                Else
                    .tv_top.parmvalue = ""
                End If
                If tvfav.TopNode IsNot Nothing Then
                    .tvfav_top.parmvalue = tvfav.TopNode.FullPath
                Else
                    .tvfav_top.parmvalue = ""
                End If
                If tvquery.TopNode IsNot Nothing Then
                    .tvquery_top.parmvalue = tvquery.TopNode.FullPath
                Else
                    .tvquery_top.parmvalue = ""
                End If
                Dim disp As String
                ' The flags are checked in a fixed order, so if several are set, "o" wins over
                ' "f", "q" and "s". With none set, "?" is stored, and on restore that clears all
                ' four flags.
                If explorer_displayed Then
                    disp = "o"
                ElseIf fav_displayed Then
                    disp = "f"
                ElseIf query_displayed Then
                    disp = "q"
                ElseIf objsearch_displayed Then
                    disp = "s"
                Else
                    disp = "?"
                End If
                .displaytype.parmvalue = disp
                ' A placeholder or empty filter leaves the parameter unchanged, so a previously
                ' saved filter is kept instead of being cleared.
                If txtfilter.Text <> "Filter objects" And txtfilter.Text <> "" Then
                    .filterobj.parmvalue = txtfilter.Text
                End If
                If txtfilters.Text <> "Filter schemas" And txtfilters.Text <> "" Then
                    .filterschema.parmvalue = txtfilters.Text
                End If
                .objlistitem.parmvalue = cmbtab.Text
                .objdetailitem.parmvalue = cmbdata.Text
                .searchtext.parmvalue = txtsearch.Text
                .searchopt.parmvalue = cmbsearch.Text
                .searchuc.parmvalue = set_yn(chkfindcase.Checked, False)
                val = ""
                ' Each checked item adds "value,data+", so two items give "1,a+2,b+".
                For Each it As ListItemObj In chkobjs.CheckedItems
                    val = val & it.Value.ToString & "," & it.Data.ToString & "+"
                Next
                .searchobjs.parmvalue = val
                .panelvert.parmvalue = set_yn(scdata.Orientation = Orientation.Vertical, False)
                ' usedb is only overwritten when a logon database is set.
                If db.logon_database <> "" Then
                    .usedb.parmvalue = db.logon_database
                End If
                .buttoncaption.parmvalue = sbutt.Text
                .buttonid.parmvalue = sbutt.Name
            End With
        Catch ex As Exception
            err_msg_debug("SetDBSession", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Restores the database, tree contents and positions, and the active display. The top node is
    ''' set before the saved item is selected. loadingtv stays True through the selections and
    ''' ObjectTypeChanged, so filter handlers ignore the changes.
    ''' </summary>
    Friend Sub SessSetWindowFromSession1(ByVal dbsess As DBsession)
        Try
            ' The database is switched only when the database combo is shown and a usedb value was
            ' saved.
            If Me.cmbdbs_visible And dbsess IsNot Nothing Then
                If dbsess.usedb.parmvalue <> "" Then
                    change_database(dbsess.usedb.parmvalue)
                End If
            End If
            tv_import(tv, dbsess.GetDBTvFileName)

            Dim tnf As TreeNode = Get_Node_From_Path(tv, dbsess.tv_top.parmvalue, False, True)
            If tnf IsNot Nothing Then tv.TopNode = tnf

            loadingtv = True
            Get_Node_From_Path(tv, dbsess.tv_item.parmvalue, True, True)
            loadingtv = False

            loadingtv = True
            Dim type As String = "T"
            ' The favourites tree is only shown and positioned when a favourites item was saved. A
            ' saved query item switches the object type to "query"; otherwise it stays "T".
            If dbsess.tvfav_item.parmvalue <> "" Then
                show_fav_tree()
                Get_Node_From_Path(tvfav, dbsess.tvfav_item.parmvalue, True, True)
                tnf = Get_Node_From_Path(tvfav, dbsess.tvfav_top.parmvalue, False, True)
                If tnf IsNot Nothing Then tvfav.TopNode = tnf
            End If
            If dbsess.tvquery_item.parmvalue <> "" Then
                show_query_tree()
                Get_Node_From_Path(tvquery, dbsess.tvquery_item.parmvalue, True, False)
                tnf = Get_Node_From_Path(tvquery, dbsess.tvquery_top.parmvalue, False, False)
                If tnf IsNot Nothing Then tvquery.TopNode = tnf
                type = "query"
            End If
            ObjectTypeChanged(type)
            loadingtv = False
            explorer_displayed = dbsess.displaytype.parmvalue = "o"
            fav_displayed = dbsess.displaytype.parmvalue = "f"
            query_displayed = dbsess.displaytype.parmvalue = "q"
            objsearch_displayed = dbsess.displaytype.parmvalue = "s"
        Catch ex As Exception
        End Try
        ' Reset outside the Try as well, so an exception cannot leave the tree marked as loading.
        loadingtv = False
    End Sub
    ''' <summary>
    ''' Restores filter texts, combo selections, search options, panel orientation and the session
    ''' button. loadingtv is True while the text boxes are filled, so txtfilters_TextChanged exits
    ''' early; set_filter and set_filterS then apply both filters once.
    ''' </summary>
    Friend Sub SessSetWindowFromSession2(ByVal dbsess As DBsession)
        Try
            loadingtv = True
            'was set_windows_from_session
            Dim val As String
            With dbsess
                val = .filterschema.parmvalue

                txtfilters.Text = val
                val = .filterobj.parmvalue

                txtfilter.Text = val
                cmbtab.Text = .objlistitem.parmvalue
                cmbdata.Text = .objdetailitem.parmvalue
                txtsearch.Text = .searchtext.parmvalue
                cmbsearch.Text = .searchopt.parmvalue
                chkfindcase.Checked = CBool(.searchuc.parmvalueB)
                ' A saved panelvert of yes gives the vertical layout; anything else gives
                ' horizontal.
                scdata.Orientation = IIf(CBool(.panelvert.parmvalueB), Windows.Forms.Orientation.Vertical, Windows.Forms.Orientation.Horizontal)

                If .buttoncaption.parmvalue <> "" Then sbutt.Text = .buttoncaption.parmvalue
                ' The restored id goes into both button_id and the button's Name, and
                ' SessSetSessionFromWindow reads it back from Name on the next save.
                If .buttonid.parmvalue <> "" Then
                    button_id = .buttonid.parmvalue
                    sbutt.Name = button_id 'save it
                End If

            End With
            set_filter()
            set_filterS()
        Catch ex As Exception
        End Try
        loadingtv = False

    End Sub

    ''' <summary>
    ''' Saves the session to disk
    ''' </summary>
    ''' <param name="dbsession">Which session to save</param>
    ''' <param name="OnlySaveChanges">If true, will not save if nothing has changed since the last save. 
    ''' If false, will save regardless of changes</param>
    ''' <param name="check_session_exists">If true, checks that the session still exists before saving</param>
    Friend Sub SessSaveSession(ByVal dbsession As DBsession, ByVal OnlySaveChanges As Boolean, ByVal check_session_exists As Boolean)
        ' Parameters and the tree are saved independently. With OnlySaveChanges, each is written
        ' only if it has changed (ParmsChanged and tv_changed respectively), and its change marker
        ' is reset after writing. The existence check runs only when parameters are about to be
        ' saved. SavingSession is cleared in Finally, so a failed save does not stop later timer
        ' saves.
        Dim save As Boolean
        Try
            SavingSession = True
            SessSetSessionFromWindow(dbsession)
            If OnlySaveChanges Then
                save = ParmsChanged(dbsession.sessionparms)
            Else
                save = True
            End If
            If check_session_exists And save Then AQTSession.CheckSessionExists(ToolStripStatusLabel1)
            If save Then
                sess.SaveSessionParms(dbsession.GetDBSessionFileName, dbsession.sessionparms)
                ResetParmsChanged(dbsession.sessionparms)
            End If
            If OnlySaveChanges Then
                save = tv_changed
            Else
                save = True
            End If
            If save Then
                tv_export(tv, dbsession.GetDBTvFileName)
                tv_changed = False
            End If
        Catch ex As Exception
            err_msg_simple("Unable to save DB session", ex.Message, "")
        Finally
            SavingSession = False
        End Try
    End Sub
    Private Function find_cmbdbs_item_unused(ByVal cmb As ComboBox, ByVal dbname As String) As Integer
        'm 25.8.18 redundant access
        find_cmbdbs_item_unused = -1
        ' Returns the index of the first item whose text equals dbname, or -1 for an empty name or
        ' no match.
        If dbname = "" Then Exit Function
        Try
            For n = 0 To cmb.Items.Count - 1
                If cmb.Items(n).ToString = dbname Then
                    Return n
                End If
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' A periodic save writes only what has changed. It is skipped while any save, including
        ' the one on exit, is in progress.
        If dbsess IsNot Nothing And Not SavingSession And Not SavingSessionOnExit Then SessSaveSession(dbsess, True, True)
    End Sub
    Private Sub Set_txtfilterS_visible()
        Try
            ' The schema filter panel is shown only when the object tree uses schemas ("Y"), the
            ' database has an owner, and the left pane is wider than 200 pixels.
            If ObjTree IsNot Nothing And db IsNot Nothing Then
                pnlfilterS.Visible = ObjTree.Schema = "Y" And db.dbms_owner <> "" And sc1.SplitterDistance > 200
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the Oracle advice dialog at most once per form instance, tracked by
    ''' Have_Given_Oracle_Message. It requires an Oracle connection that is not using DBA tables, a
    ''' run longer than the configured threshold, and the HideOracleMsg setting not being yes.
    ''' </summary>
    Private Sub Check_Oracle_Time(ByVal elapsed_time As Double)
        Try
            Dim hide As Boolean

            hide = is_yes(Get_Setting("Settings", "HideOracleMsg", "n", False, False))
            If db.aqt_type = "O" And Not Have_Given_Oracle_Message And Not db.OracleUseDBATables And elapsed_time > opt.OracleMsgTime(db) And Not hide Then
                Have_Given_Oracle_Message = True

                dbaoramsg.db = db
                dbaoramsg.ShowDialog()

            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' With a license server address configured, activation data is hidden and the registration key
    ''' cleared before the form is shown; otherwise activation data is shown.
    ''' </summary>
    Private Sub menshowlicusers_Click(sender As Object, e As EventArgs) Handles menshowlicusers.Click
        Try
            If opt.LicenseServerAddress.value <> "" Then
                dbalicshow.ShowActivationData = False
                dbalicshow.show_regkey = ""
            Else
                dbalicshow.ShowActivationData = True
            End If
            dbalicshow.Show(Me)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub menObjList_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles menObjList.Opening
    End Sub
    Private Sub ec_KeyDown(sender As Object, e As KeyEventArgs) Handles ec.KeyDown
        'Supress pasted sql ending with a carriage return that runs it
        If e.Control And e.KeyCode = Keys.V Then e.SuppressKeyPress = True
    End Sub
    ''' <summary>
    ''' Transaction mode means an open transaction with at least one update, so an open transaction
    ''' with no updates keeps the menu and status label hidden. The label text is only refreshed
    ''' when it is shown.
    ''' </summary>
    Friend Sub setmode()
        'setmenus for if we are in transaction mode
        Dim transmode As Boolean

        transmode = False
        If db IsNot Nothing Then
            If db.dbobj IsNot Nothing Then
                If db.dbobj.InTransaction Then
                    transmode = (db.dbobj.NumUpdates > 0)
                End If
            End If
        End If
        mentrans.Visible = transmode
        stattran.Visible = transmode
        If transmode Then
            stattran.Text = TransactionModeMessage(db) 'we are in transacion mode
        End If
    End Sub

    ''' <summary>
    ''' setmode runs before the result is checked, so the menus reflect the new transaction state
    ''' even when the commit or rollback reports an error. A non-empty result from db_commit,
    ''' db_rollback or, under autocommit, db_trans is treated as failure, and errmsg is shown.
    ''' </summary>
    Private Sub CommRoll(ByVal do_commit As Boolean)
        'm 29.1.20 calls from the menus on each db window
        Try
            Dim res As String = ""
            If do_commit Then
                res = db_commit(db, True, True) 'commit
            Else
                res = db_rollback(db, True, True)
            End If
            setmode()
            If res <> "" Then
                MsgBox(errmsg)
                Exit Sub
            End If
            If opt.autocommit(db) Then
                If Len(db_trans(db, False, True)) > 0 Then
                    MsgBox(errmsg)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            err_msg_simple("Commit/Rollback", ex.Message, "")
        End Try
    End Sub
    Private Sub mencomm_Click(sender As Object, e As EventArgs) Handles mencomm.Click
        CommRoll(True)
    End Sub
    Private Sub menroll_Click(sender As Object, e As EventArgs) Handles menroll.Click
        CommRoll(False)
    End Sub
    ''' <summary>
    ''' Matches on the first letter, ignoring case: "F..." gives Function, "P..." on aqt_type "O"
    ''' gives Package, and everything else, including "P..." on other database types, gives
    ''' Procedure.
    ''' </summary>
    Private Function proc_objname(ByVal db As AQTDatabase, ByVal objtype As String) As String
        'Jira Ticket 845
        If objtype.StartsWith("F", StringComparison.CurrentCultureIgnoreCase) Then
            Return "Function"
        ElseIf objtype.StartsWith("P", StringComparison.CurrentCultureIgnoreCase) And db.aqt_type = "O" Then
            Return "Package"
        Else
            Return "Procedure"
        End If
    End Function

End Class
