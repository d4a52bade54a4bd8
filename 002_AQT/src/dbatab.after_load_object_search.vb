' Finishes setting up the database form after it loads, runs an object search into the middle
' grid, and handles a set of menu and button commands that mostly configure and open other
' dialogs. After_Load restores a tree selection while the previous session object is still set,
' and only then replaces that object and starts the autosave timer. Search works in three steps:
' setup_objsearch fills chkobjs from the group's search definitions, btnsearch_Click checks the
' input, and SearchObjects runs each checked definition's query into xgtab. The view flags
' explorer_displayed, fav_displayed, objsearch_displayed and query_displayed are shared with the
' rest of the form, and middle_grid_display_type records what the middle grid currently holds so
' menu enabling can follow it.
Imports Xceed.Grid
Imports Xceed.Grid.Reporting

Imports System
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Edit

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in a fixed order: the database list, then the explorer and favorites tree selections,
    ''' then the session. The tree steps read dbsess before it is cleared, so a form that already
    ''' had a session keeps the node the user had selected.
    ''' </summary>
    Public Sub After_Load()
        Try
            Dim tn As TreeNode

            ' The database list is reloaded only when its combo is shown; the status text is
            ' restored and tv_refreshing is reset afterwards.
            If cmbdbs.Visible Then
                ToolStripStatusLabel1.Text = "Loading Database list - please wait"
                load_database_info(db, "")
                ToolStripStatusLabel1.Text = ""
                tv_refreshing = False
            End If

            If explorer_displayed Then
                ' The default node is the root's first child, or that child's first child if it
                ' has one. For example, if the root's first child A has children B and C, B is
                ' selected and expanded.
                If tv.Nodes(0).Nodes.Count > 0 Then
                    tn = tv.Nodes(0).Nodes(0)
                    If tn.Nodes.Count > 0 Then tn = tn.Nodes(0)
                    If Not dbsess Is Nothing Then
                        If Not tv.SelectedNode Is Nothing Then tn = tv.SelectedNode
                    End If

                    tv.SelectedNode = tn
                    tn.ExpandAll()
                End If
            End If

            If fav_displayed Then
                ' The favorites default is the root node itself; an existing session's current
                ' selection takes precedence over it.
                tn = tvfav.Nodes(0)
                If Not dbsess Is Nothing Then
                    If Not tvfav.SelectedNode Is Nothing Then tn = tvfav.SelectedNode
                End If
                If Not tn Is Nothing Then
                    tvfav.SelectedNode = tn
                    tn.ExpandAll()
                End If
            End If

            ' The old session reference is dropped here. A new one is registered, given a
            ' directory and saved only when a global session exists and autosave is on.
            dbsess = Nothing
            If Not AQTSession Is Nothing And session_autosave Then
                dbsess = AQTSession.AddDBSession(Me)
                dbsess.CreateSessionDir()
                SessSaveSession(dbsess, False, True)
                ' The autosave period is stored in seconds and the timer interval is in
                ' milliseconds, so a value of 60 gives 60000.
                Timer1.Interval = opt.AutoSaveSessionPeriod.value * 1000
                Timer1.Enabled = True
            End If

        Catch ex As Exception
            err_msg_simple("after_load", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Blanks the table name in tabinfo entries 1 to 4, along with fk_tabname and ix_tabname. Any
    ''' error is ignored.
    ''' </summary>
    Private Sub mencache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mencache.Click
        Dim i As Short

        Try
            For i = 1 To 4
                tabinfo(i).tname = ""
            Next i

            fk_tabname = ""
            ix_tabname = ""

        Catch ex As Exception

        End Try
    End Sub


    Private Sub pnlobjlist_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlobjlist.Resize
        Dim txtwidth As Integer

        Try
            ' The filter box is a quarter of the panel width, clamped to 60..200. A 1000 px panel
            ' gives 250, capped to 200; a 180 px panel gives 45, raised to 60. The filter panel is
            ' 2 px wider than the box, and the label ends 5 px left of it.
            txtwidth = Me.pnlobjlist.Width / 4
            If txtwidth < 60 Then txtwidth = 60
            If txtwidth > 200 Then txtwidth = 200
            txtfilter.Width = txtwidth
            pnlfilter.Width = txtwidth + 2
            lblobj.Width = txtfilter.Left - 5

        Catch ex As Exception

        End Try
    End Sub
    Private Sub menobjsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menobjsearch.Click
        ObjSearch()
    End Sub
    ''' <summary>
    ''' Toggles the search panel. Turning it on hides the explorer, favorites and query views;
    ''' turning it off does not bring them back. The toolbar button's checked state, the layout and
    ''' the panel visibility are then synced to the flag.
    ''' </summary>
    Private Sub ObjSearch()
        Try
            objsearch_displayed = Not objsearch_displayed
            If objsearch_displayed Then
                explorer_displayed = False
                fav_displayed = False
                query_displayed = False
            End If
            butt_setchecked(ts, "objsearch", objsearch_displayed)
            show_explorer_fav(True)
            pnlsearch.Visible = objsearch_displayed

        Catch ex As Exception
            err_msg_simple("menobjs", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the checklist with one entry per search definition, each keeping its definition as
    ''' data so SearchObjects can read the query back. The first entry is checked by default, and
    ''' btnsearch becomes the form's AcceptButton, so Enter runs a search.
    ''' </summary>
    Public Sub setup_objsearch()

        Try
            Dim objinfo As AQTCfgObjectSearch
            Dim obj As ListItemObj

            chkobjs.Items.Clear()


            For Each objinfo In db.db_group.ObjSearches
                obj = New ListItemObj(objinfo.Title, objinfo)
                chkobjs.Items.Add(obj)
            Next

            If chkobjs.Items.Count > 0 Then chkobjs.SetItemChecked(0, True)
            ' If the match-type combo has no items, this throws and the catch reports it.
            cmbsearch.SelectedIndex = 0
            Me.AcceptButton = btnsearch

        Catch ex As Exception
            err_msg_simple("setup_objsearch", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Both checks return focus to the control that needs input before leaving, so no search runs
    ''' without text and at least one checked definition.
    ''' </summary>
    Private Sub btnsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        Try
            If txtsearch.Text = "" Then
                MsgBox("Enter some search text")
                txtsearch.Focus()
                Exit Sub
            End If

            If chkobjs.CheckedItems.Count = 0 Then
                MsgBox("Select at least one object to search")
                chkobjs.Focus()
                Exit Sub
            End If

            SearchObjects()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Results from every checked definition are appended into one grid, which is cleared once at
    ''' the start.
    ''' </summary>
    Private Sub SearchObjects()
        Dim objinfo As AQTCfgObjectSearch
        Dim obj As ListItemObj
        Dim schemaCol As String = ""
        Dim srch_text As String
        Dim srch_type As String

        Try
            ' The grid's columns must be rebuilt before rows are added, because the grid may still
            ' hold another view's layout.
            Call setup_xgtab_objsearch()
            ' Value 3 is what menfavt_DropDownOpening checks to enable adding multiple favorites
            ' from these results.
            middle_grid_display_type = 3 'Object search
            xgtab.DataRows.Clear()
            schemaCol = ""
            srch_text = txtsearch.Text
            If chkfindcase.Checked Then srch_text = srch_text.ToUpper
            ' The combo text is uppercased, so the Case labels match regardless of how the items
            ' are capitalised.
            srch_type = cmbsearch.Text.ToUpper

            ' Builds a LIKE-style pattern with %. For "emp": STARTS WITH gives "emp%", CONTAINS
            ' gives "%emp%", ENDS WITH gives "%emp". Any other choice passes the text unchanged.
            Select Case srch_type
                Case "STARTS WITH"
                    srch_text = srch_text & "%"
                Case "CONTAINS"
                    srch_text = "%" & srch_text & "%"
                Case "ENDS WITH"
                    srch_text = "%" & srch_text
                Case Else
            End Select

            ' Raised while rows are loading and lowered after the Try block, so it is cleared even
            ' when a query fails.
            loading_grid = True

            For Each obj In chkobjs.CheckedItems
                objinfo = CType(obj.Data, AQTCfgObjectSearch)
                ' Each call appends to xgtab and receives the definition's own query, its object
                ' type, the pattern and the abort button.
                get_system_info_xg(xgtab, 2, objinfo.Query, db, schemaCol, srch_text, "", "", True, ToolStripStatusLabel1, Nothing, Nothing, "", "", objinfo.ObjType, Nothing, "", abortbutton, Nothing, True, "T", False, False, False, "", False, 0)
            Next

            ' The count covers rows from all checked definitions together.
            ToolStripStatusLabel1.Text = format_word("object", xgtab.DataRows.Count, False) & " found"
            menfavmult.Enabled = True

        Catch ex As Exception
            err_msg_simple("SearchObjects", ex.Message, "")
        End Try
        loading_grid = False
    End Sub

    ''' <summary>
    ''' Besides resetting xgtab's tag, columns and wrapping, this empties the detail grid and the
    ''' editor so nothing from a previous selection stays visible. It then sets the database font
    ''' and the four columns Schema, Name, Type and Info.
    ''' </summary>
    Public Sub setup_xgtab_objsearch()
        Try
            With xgtab
                .Tag = Nothing
                .Columns.Clear()
                .WordWrap = False
                .Trimming = StringTrimming.Character
            End With

            xgdata.DataRows.Clear()
            ec.Text = ""
            set_font_xg(xgtab, opt.db_fontname(db), CShort(opt.db_fontsize(db)), False, True, opt.db_fontscript(db))
            grid_setcols_xg(xgtab, "Schema,Name,Type,Info", "", False, "", "", "", True, "", False, "")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only values longer than 30 characters open in a message box; shorter values do nothing here.
    ''' A missing row, cell or value ends the handler early.
    ''' </summary>
    Private Sub xgdata_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgdata.MouseDoubleClick

        Dim cell_value As String

        Try
            If xgdata.CurrentRow Is Nothing Then Exit Sub
            If xgdata.CurrentCell Is Nothing Then Exit Sub
            If xgdata.CurrentCell.Value Is Nothing Then Exit Sub

            cell_value = xgdata.CurrentCell.Value.ToString
            If Len(cell_value) > 30 Then
                msg_box(cell_value, Me, "", True, False, False, False, xgdata, False, Nothing, False, 0, False, False, "", False, False, Nothing)
                Exit Sub
            End If

        Catch ex As Exception
            err_msg_simple("xgdata_dblclick", ex.Message, "")
        End Try
    End Sub
    Private Sub menNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menNewRow.Click
        AddNewRow()
    End Sub
    ''' <summary>
    ''' Opens a new-row form for the current table. It builds the quoted table name, fetches the
    ''' table's SQL and runs it through do_sql_new to fill qcols with column information. The entry
    ''' form is built only if that succeeds.
    ''' </summary>
    Public Sub AddNewRow()
        Dim sqltn As String
        Dim sql As String
        Dim err_msg As String
        Dim ok As Boolean
        Dim lastrowread As Short
        Dim qcols As Collection
        Dim rowNew As dbarownew
        Dim query As aqtdbinterface.aqtquery
        Dim qcode As String
        Dim qinfo As query_info
        Dim sqlinfo As aqtsqlgridinfo

        Try

            sqltn = ""
            err_msg = ""
            qcols = Nothing
            query = Nothing
            qcode = "tnew>AddNewRow"

            If Len(Tname) = 0 Then
                MsgBox("Select a table first")
                Exit Sub
            End If
            sqltn = get_tabname(db, creator, Tname, True, "", False, False, "")
            sql = get_tabsql(db, sqltn, creator, Tname, "", creator_id, tname_id, ToolStripStatusLabel1, Nothing, abortbutton, "")
            Call do_sql_new(db, sql, qcode, opt.maxrows(db), opt.maxcol(db), Nothing, "C", ok, err_msg, lastrowread, False, ToolStripStatusLabel1, Nothing, query, False, False, True, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, qcols, Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
            ' The status label shows err_msg even on success, when it may be empty.
            ToolStripStatusLabel1.Text = err_msg


            If Not ok Then
                MsgBox("Cannot get information on table for reason: " & err_msg)
                Exit Sub
            End If

            ' The quoted table name travels inside a query_info wrapped in an aqtsqlgridinfo,
            ' which SetUpdbaLoad receives together with the column collection.
            qinfo = New query_info
            qinfo.tab1_quoted = sqltn

            sqlinfo = New aqtsqlgridinfo
            With sqlinfo
                .grid_queryinfo = qinfo
            End With

            qinfo = sqlinfo.grid_queryinfo

            rowNew = New dbarownew
            rowNew.SetUpdbaLoad(Nothing, db, sqlinfo, qcols, False)

            With rowNew
                ' setvars receives this form as owner, the quoted name in two positions and the
                ' same qcols used above.
                .setvars(Me, Nothing, db, sqltn, "N", 4, True, db.name, False, sqltn, True, False, qcols)
            End With

            rowNew.Show()

        Catch ex As Exception
            err_msg_simple("dbatnew > menNewRow", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' The shortcut dialog is given the MDI parent's main menu items. It is shown modally over that
    ''' parent, so the cast requires the parent to be a dbamdi.
    ''' </summary>
    Private Sub menshortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menshortcut.Click
        Try
            Dim frm As dbaShortcutKeys

            frm = New dbaShortcutKeys
            frm.menuname = windowname
            frm.tsCol = CType(MdiParent, dbamdi).MainMenu1.Items

            frm.ShowDialog(MdiParent)

        Catch ex As Exception
            err_msg_simple("dbasql > Shortcut: ", ex.Message, "")

        End Try
    End Sub

    Private Sub btnall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnall.Click
        chksel(True)
    End Sub
    ''' <summary>
    ''' Shared by the All and None buttons to set every checklist entry to the same state.
    ''' </summary>
    Private Sub chksel(ByVal setchecked As Boolean)
        Dim i As Short

        Try
            For i = 0 To chkobjs.Items.Count - 1
                chkobjs.SetItemChecked(i, setchecked)
            Next i
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnone.Click
        chksel(False)
    End Sub

    ''' <summary>
    ''' The chart object is read from the selected chart's Tag; nothing opens when there is no
    ''' selection or the Tag is empty. The shared dbadetail form is switched to grid mode, with the
    ''' editor hidden, before it is shown modally.
    ''' </summary>
    Private Sub menchdata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menchdata.Click

        Try
            Dim chart As AQTChart

            If Not selected_chart Is Nothing Then
                chart = CType(selected_chart.Tag, AQTChart)
                If Not chart Is Nothing Then
                    dbadetail.f = Nothing
                    chart.DisplayValues(selected_chart, dbadetail.xgDetail)
                    dbadetail.ToolStripStatusLabel1.Text = ""
                    dbadetail.Text = "Data Values"
                    dbadetail.xgDetail.Visible = True
                    dbadetail.ec.Visible = False
                    dbadetail.db = db
                    dbadetail.button_id = button_id
                    dbadetail.dbg = db_group
                    dbadetail.ShowDialog()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reformats the editor's SQL in place and moves the caret back to the start.
    ''' </summary>
    Private Sub ec_format()
        Dim tab As String

        tab = ""
        ec.Text = format_sql(db, ec.Text, tab, False, False)
        ec.MoveToBeginning()

    End Sub

    Private Sub cm_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cm.Opening
        ' The format item appears only when xgtab_objtype is "V".
        mencmformat.Visible = xgtab_objtype = "V"

    End Sub
    Private Sub menxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menxml.Click
        Try
            msg_box(ec.Text, Me, "XML Value", True, True, False, True, Nothing, False, Nothing, False, 0, False, True, "", False, False, Nothing)

        Catch ex As Exception
            err_msg_simple("menxml", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' For a schema-level tree node on a DBMS with an owner, the favorite is named after the schema
    ''' and keeps its creator_id. Otherwise it takes the node title with "&amp;" menu markers
    ''' stripped. The favorites tree is redrawn after the modal dialog closes, if it is shown.
    ''' </summary>
    Private Sub menfavaddschema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menfavaddschema.Click
        Try
            dbafavadd.db = db
            If ObjTree.Schema = "Y" And db.dbms_owner <> "" Then
                dbafavadd.objname = creator
                dbafavadd.creator_id = creator_id
            Else
                dbafavadd.objname = Replace(ObjTree.title, "&", "")
                dbafavadd.creator_id = ""
            End If
            dbafavadd.schema = creator
            dbafavadd.tname_id = ""
            dbafavadd.tname_id2 = ""
            dbafavadd.dbname = switchdb
            dbafavadd.objtype = ObjTree.type
            dbafavadd.cannot_change_query = True
            dbafavadd.queryno = ObjListEntry.query
            dbafavadd.AddSchema = True
            dbafavadd.showpref = showpref
            dbafavadd.ShowDialog()

            If fav_displayed Then
                show_fav_tree()
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > menfavadd_Click: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' The add item works only in explorer view. It is disabled when there is no tree object, or
    ''' when a schema-level node has no current schema, and its caption names the schema or the node
    ''' title.
    ''' </summary>
    Private Sub menfavt_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menfavt.DropDownOpening
        Try
            Dim f As Boolean

            If explorer_displayed Then
                f = True
                If ObjTree Is Nothing Then
                    f = False
                Else
                    If ObjTree.Schema = "Y" And db.dbms_owner <> "" Then
                        menfavaddschema.Text = "Add Schema to Favorites"
                        If creator = "" Then f = False
                    Else
                        menfavaddschema.Text = "Add " & ObjTree.title & " to Favorites"
                    End If
                End If
                menfavaddschema.Enabled = f
            Else
                menfavaddschema.Enabled = False
            End If
            ' The add-favourite item is enabled only for display type 1, and the multi-add item
            ' only for display types 0 and 3.
            menfavd.Enabled = middle_grid_display_type = 1
            menfavmult.Enabled = middle_grid_display_type = 0 Or middle_grid_display_type = 3

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Blanking xgtab_objtype also hides the format item the next time the context menu opens.
    ''' </summary>
    Public Sub force_menus_to_be_rebuilt()
        xgtab_objtype = ""
        menObjList.Tag = ""
    End Sub

    Private Sub menchartrefdb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menchartrefdb.Click
        RefreshChart(db)
    End Sub

    ''' <summary>
    ''' NUL characters in the file text are replaced with spaces before the text is shown.
    ''' </summary>
    Private Sub menviewxml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menviewxml.Click
        Dim sql As String

        Try
            dlgOpen.Title = "Select XML file"
            dlgOpen.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
            dlgOpen.FilterIndex = 1
            If dlgOpen.ShowDialog() = DialogResult.OK Then
                sql = read_file(dlgOpen.FileName, 0, False, True, False, True, True, "")
                sql = Replace(sql, vbNullChar, " ")
                msg_box(sql, Me, "XML Value", True, True, False, True, Nothing, False, Nothing, False, 0, False, True, "", False, False, Nothing)
            End If

        Catch ex As Exception
            err_msg_simple("menviewxml", ex.Message, "")

        End Try


    End Sub

    ''' <summary>
    ''' Cancelling the dialog keeps the current favorites file, but a shown favorites tree is still
    ''' redrawn.
    ''' </summary>
    Private Sub menopenfav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menopenfav.Click
        Dim dlgname As String

        Try
            dlgname = get_open_file_name(db.fav_fname, "Favorites Files (fav*.txt)|fav*.txt|All Files (*.*)|*.*", 1, "Select Favorites File", Nothing, "")
            If dlgname <> "" Then
                db.fav_fname = dlgname
            End If
            If fav_displayed Then
                show_fav_tree()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies both splitter distances into dbatab_dividorpos1 and dbatab_dividorpos2; errors are
    ''' ignored.
    ''' </summary>
    Public Sub save_splitter_positions()
        Try
            dbatab_dividorpos1 = sc1.SplitterDistance
            dbatab_dividorpos2 = sc2.SplitterDistance

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ec_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.Enter
        ' Records the editor as the last area the user entered.
        gridclicked = "ec"
    End Sub

    Private Sub menfindtext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menfindtext.Click
        FindTextInTable()
    End Sub
    ''' <summary>
    ''' The find dialog starts from the current schema and the table filter text.
    ''' </summary>
    Private Sub FindTextInTable()
        dbafind.setvars(Me, db, fav_displayed, creator, txtfilter.Text)
        dbafind.Show()
    End Sub


    ''' <summary>
    ''' Passes the items selected in grid column 0, together with the clicked item's Tag and Name,
    ''' to the admin handler under "ddl".
    ''' </summary>
    Private Sub mendd_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mend.DropDownItemClicked
        Dim qcols_sel As Collection

        qcols_sel = xgtab_gridsel.GetSelectedItems(0)
        admin_item_clicked("ddl", CStr(e.ClickedItem.Tag), e.ClickedItem.Name, qcols_sel, False)
    End Sub

    Private Sub menloadM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menloadM.Click
        dbaloadM.Show()
        dbaloadM.setvars(db, creator, Tname, xgtab, txtfilter.Text)
    End Sub

    Private Sub mencompM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mencompM.Click
        dbadatacompM.Show()
        dbadatacompM.setvars(db, creator, Tname, xgtab, txtfilter.Text)
    End Sub

    ''' <summary>
    ''' Stores the splitters twice: in the form fields through save_splitter_positions, and with the
    ''' window position through window_savepos_simple.
    ''' </summary>
    Private Sub save_positions()

        save_splitter_positions()

        If philc Then

        End If

        window_savepos_simple(Me, 2, 5, False, sc1.SplitterDistance, sc2.SplitterDistance)


    End Sub


    ''' <summary>
    ''' Severity 0 restores the default control color and 1 turns the label green; any other value
    ''' leaves the color as it is.
    ''' </summary>
    Private Sub set_lbl_color(ByVal lbl As Label, ByVal severity As Short)

        Select Case severity
            Case 0
                lbl.BackColor = SystemColors.Control
            Case 1
                lbl.BackColor = Color.LightGreen
        End Select
    End Sub

    Private Sub menexportall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexportall.Click
        ExportAll()
    End Sub
    ''' <summary>
    ''' Saved export options are loaded first, then forced to export all tables in the current
    ''' schema. The values are set on the default dbaoutput form instance, which is then shown.
    ''' </summary>
    Private Sub ExportAll()
        Try
            Dim export_options As export_options_type

            export_options = New export_options_type(True)
            export_options.GetSavedOptions(True)
            export_options.export_all_tables_in_schema = True
            export_options.dbname = db.name
            export_options.schema = creator
            Dim x As New dbaoutput

            With dbaoutput
                .export_options = export_options
                .db = db
                .sql = ""
                .Tname = ""
                .queryname = ""
                .numcols = 0
                .querycols = Nothing
                .schema = creator
                .table = Tname
                .export_all_tables_in_schema = True
                .filt = txtfilter.Text
                .CalledFromAddJob = False
                .Show()
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True when the middle grid's rows carry a schema: favorites view, search view (whose grid has
    ''' a Schema column), or when middle_grid_has_schema_name is set.
    ''' </summary>
    Friend Function MiddleGridHasSchemas() As Boolean
        Return fav_displayed Or objsearch_displayed Or middle_grid_has_schema_name
    End Function

    ''' <summary>
    ''' The default schema filter is the parent text of the selected tree node, or "Schemas" when
    ''' there is no selection or the node is a root.
    ''' </summary>
    Private Sub txtfilters_DoubleClick(sender As Object, e As EventArgs) Handles txtfilters.DoubleClick
        Try
            Dim dfault As String

            If Not tv.SelectedNode Is Nothing AndAlso Not tv.SelectedNode.Parent Is Nothing Then
                dfault = tv.SelectedNode.Parent.Text
            Else
                dfault = "Schemas"
            End If

            FilterDoubleClick(txtfilters, dfault, "Filter schemas")

        Catch ex As Exception

        End Try
    End Sub
End Class
