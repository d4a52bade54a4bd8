' Menu and grid event handlers for the object-list form: they toggle the query panel, reconnect
' databases, refresh the middle grid or the explorer tree, and open SQL, query-builder,
' procedure-run and search-table windows for the object selected in xgtab. Most handlers read
' selection fields kept on the form (Tname, creator, creator_id, tname_id, fullname,
' xgtab_objtype). ObjectListItemChanged refreshes those fields through set_tname_xg whenever the
' current xgtab row changes. When the row's object type differs from the last one,
' ObjectTypeChanged first rebuilds the menus and toolbars. Flags such as loading_grid,
' grid_sorting, blnDbatab_load and changing_filter make row and cell events return early during
' bulk updates.
Imports System.Windows.Forms

Imports aqtdbinterface
Imports Xceed.Grid

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The query panel cannot be used when the query directory is the kind detected by
    ''' ModDocLoc.IsDLFile, so the handler returns before any panel flag is changed.
    ''' </summary>
    Private Sub menquery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menquery.Click
        Try
            If ModDocLoc.IsDLFile(Module1.opt.querydir.value) Then
                MsgBox("This display is not available when the Query directory is a Document Locator directory")
                Exit Sub
            End If

            ' Showing the query panel clears the explorer, favourites and object-search flags, so
            ' only one side panel is marked as displayed; show_explorer_fav then redraws from
            ' these flags.
            query_displayed = Not query_displayed
            If query_displayed Then
                explorer_displayed = False
                fav_displayed = False
                objsearch_displayed = False
            End If
            show_explorer_fav(True)

            tvquery.Visible = query_displayed

        Catch ex As Exception
            ' Only the message is reported, and the panel flags may already have been changed by
            ' the time an error lands here.
            err_msg_simple("menquery", ex.Message)
        End Try
    End Sub

    Private Sub menreconn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreconn.Click
        ' Only this form's database is reconnected; setmode then refreshes the mode-dependent
        ' parts of the form.
        do_reconnect(Me.db, ToolStripStatusLabel1)
        setmode()
        ' The database-switch combo is resynced to db.switchdbs after reconnecting, and it is
        ' assigned only when its text differs.
        If cmbdbs.Visible = True Then
            If cmbdbs.Text <> Me.db.switchdbs Then
                cmbdbs.Text = Me.db.switchdbs
            End If
        End If

    End Sub

    Private Sub menreconna_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreconna.Click
        Dim DB_a As AQTDatabase
        ' Every database in Databases.Databases is reconnected, not just this form's, and progress
        ' goes to the same status label; the combo resync afterwards still uses this form's db.
        For Each DB_a In Databases.Databases
            do_reconnect(DB_a, ToolStripStatusLabel1)
        Next
        setmode()
        If cmbdbs.Visible = True Then
            If cmbdbs.Text <> Me.db.switchdbs Then
                cmbdbs.Text = Me.db.switchdbs
            End If
        End If
    End Sub

    Private Sub menrefm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrefm.Click
        Dim Tname_a As String

        ' With an empty table name, xgtab_populate refreshes all entries for the selected explorer
        ' node instead of a single table.
        Tname_a = "" 'call bagui  with tname=allll
        ' middle_grid_display_type selects what is reloaded: 0 repopulates from the explorer tree
        ' tv, 1 re-clicks the selected favourites node, and 2 re-clicks the selected query node.
        ' Cases 1 and 2 do nothing when no node is selected, and any other value does nothing at
        ' all.
        Select Case middle_grid_display_type
            Case 0
                xgtab_populate(True, tv.SelectedNode, Tname_a, 0)
            Case 1
                If tvfav.SelectedNode Is Nothing = False Then
                    tvFavNodeClick(tvfav.SelectedNode, True)
                End If
            Case 2
                If tvquery.SelectedNode Is Nothing = False Then
                    tvQueryNodeClick(tvquery.SelectedNode)
                End If
        End Select
    End Sub

    Private Sub menreftv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreftv.Click
        Me.RefreshExplorer()
    End Sub

    ''' <summary>
    ''' The explorer is rebuilt in this order: reload database info if the combo is shown, clear and
    ''' reinitialise db_group.ObjTree, reload column types and system info, delete cached results
    ''' for each tree entry's query, then redraw the tree. In query mode only the query tree is
    ''' redrawn.
    ''' </summary>
    Public Sub RefreshExplorer()
        '--------------------------
        'purpose: refresh the treeview or query manager

        ObjTree = Nothing

        ' When the query panel is active, the explorer data is left untouched.
        If query_displayed Then
            Call query_show_tree(tvquery)
            Exit Sub
        End If

        If cmbdbs.Visible = True Then
            Dim gg As String
            gg = cmbdbs.Text
            ' While load_database_info runs, blnDbatab_load makes ObjectListItemChanged exit at
            ' once; both flags are cleared straight afterwards.
            blnDbatab_load = True
            tv_refreshing = True ' else show_explorer gets called when the combobox text is set
            load_database_info(Me.db, gg)
            tv_refreshing = False
            blnDbatab_load = False
        End If

        ' ObjTree is cleared and init is called before load_system_info reads the ini file, so the
        ' tree is rebuilt from that file rather than added to.
        Me.db_group.ObjTree.Clear()

        Me.db_group.init()

        getODBC_Coltypes(Me.db)
        load_system_info(Me.db_group, db.inifile)


        ' When a cache object exists, the cached file for each tree entry's query is deleted, so
        ' the tv_refresh that follows cannot find those files in the cache.
        If Not Me.db.CacheA Is Nothing Then
            Dim oj As AQTCfgObjTree
            For Each oj In Me.db_group.ObjTree
                Dim gg As String
                gg = Me.db.CacheA.GetFilename(Me.db, oj.query, "", "", "")
                Me.db.CacheA.DeleteFileFromCache(gg)
            Next
        End If

        tv_refresh(True)
        If philc Then
            'if does not get reloaded and put into the tree display, the "M" objects disappear when explorer is refreshed
            Call load_admin_info(Me.db.db_group, Me.db.adm_inifile, Me.db, False)
        End If
    End Sub 'RefreshExplorer

    Private Sub menrel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrel.Click
        ' dbaudr is opened modally in add mode for the current object's full name, with
        ' called_from_dbagui set to False.
        dbaudr.Tname = Me.fullname
        dbaudr.db = Me.db
        dbaudr.called_from_dbagui = False
        dbaudr.addmode = True
        dbaudr.ShowDialog()
    End Sub

    Private Sub menrunproc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrunproc.Click
        ' Without a selected name, the prompt names the object kind from proc_objname in lower
        ' case.
        If Me.Tname = "" Then
            MsgBox("Select a " & proc_objname(Me.db, Me.xgtab_objtype).ToLower)
            Exit Sub
        End If
        ' The last argument is True only when the object type is exactly "P"; run_procedure passes
        ' it on as IsOraclePackage.
        run_procedure(Me.creator, Me.Tname, Me.creator_id, Me.tname_id, Me.tname_id2, Me.xgtab_objtype = "P")
    End Sub

    ''' <summary>
    ''' Fills dbarunproc with the procedure identity and shows it as a non-modal window owned by
    ''' this form. Parameter slots 1 to 20 in Module1.parmval are blanked first, so no earlier
    ''' values carry over.
    ''' </summary>
    Private Sub run_procedure(ByVal c As String, ByVal t As String, ByVal cid As String, ByVal tid As String, ByVal tid2 As String, Optional ByVal IsOraclePackage As Boolean = False)
        ' handle error
        On Error GoTo err_runproc

        ' While doing_click is set, the call only posts a busy message to the status label.
        If doing_click Then
            ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
            Exit Sub
        End If

        Dim i As Short
        For i = 1 To 20
            Module1.parmval(i) = ""
        Next

        With dbarunproc
            .f = Me
            .db = Me.db
            .proc_creator = c
            .proc_creator_id = cid
            .proc_name = t
            .proc_id = tid
            .proc_id2 = tid2
            .IsOraclePackage = IsOraclePackage
            ' Function versus procedure is decided by the form's current xgtab_objtype rather than
            ' by a parameter; any type starting with "F" counts as a function.
            .IsFunction = xgtab_objtype.StartsWith("F")
            .set_proc()
            ' set_proc runs while the window is hidden; Show(Me) then makes this form its owner.
            .Visible = False
        End With
        dbarunproc.Show(Me)
        dbarunproc.Activate()
        Exit Sub
err_runproc:
        err_msg_simple("menrunproc", Err.Description)

        ' This line is reached only through the error label, because the success path exits
        ' earlier.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub menscol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menscol.Click
        ' gridclicked names the grid to act on, either "xgtab" or "xgdata". The selection is reset
        ' to just the current column, or left empty when there is no current column.
        Select Case Me.gridclicked
            Case "xgtab"
                Call Me.xgtab_gridsel.ResetSelection()
                If Me.xgtab.CurrentColumn Is Nothing = False Then
                    Call Me.xgtab_gridsel.SelectColumn(Me.xgtab.CurrentColumn)
                End If
            Case "xgdata"
                Call Me.xgdata_gridsel.ResetSelection()
                If Me.xgdata.CurrentColumn Is Nothing = False Then
                    Call Me.xgdata_gridsel.SelectColumn(Me.xgdata.CurrentColumn)
                End If
        End Select
    End Sub

    Private Sub mensql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensql.Click
        show_sql_window(xgtab_objtype, Me.creator, Me.Tname, Me.creator_id, Me.tname_id)
    End Sub

    ''' <summary>
    ''' Opens a SQL editor as a child of dbamdi, prefilled for the object. For table-like types,
    ''' get_colinfo runs first, and a non-zero index loads tabinfo(i).sql and moves the cursor to
    ''' the end. Otherwise a "query" loads its file text, a "grd" loads its saved-results SQL, and
    ''' any other type opens empty, with creator and table set only when menu2_tabtype is true.
    ''' </summary>
    Private Sub show_sql_window(ByVal obtype As String, ByVal c As String, ByVal t As String, ByVal cid As String, ByVal tid As String)
        Dim i As Short
        Dim dfdb_colinfo_error As Boolean

        i = 0

        window_savepos_simple(Me, 2, 5, False, 0, 0)

        Dim q_text As String
        q_text = ""

        dfdb_colinfo_error = True
        If is_tabletype(obtype) = False Then
            dfdb_colinfo_error = False
        End If
        If obtype = "query" Then dfdb_colinfo_error = False
        If dfdb_colinfo_error = True Then
            i = get_colinfo(Me.db, "", c, t, "", cid, tid, Me.ToolStripStatusLabel1, Nothing, False, False, False, "", Me.abortbutton, False, obtype, True, "", False)
        End If
        Dim sqlform As dbasql
        sqlform = dbamdi.getsqlform(False, True)
        ' A True result from check_file_save stops here, before any text is loaded into the
        ' editor.
        If sqlform.check_file_save() = True Then Exit Sub
        If i = 0 Then
            q_text = ""
            ' These branches test the form's xgtab_objtype, while the column lookup above used the
            ' obtype parameter; mensql_Click passes the same value for both.
            If Me.xgtab_objtype = "query" Then

                ' The query file path tid is also passed as the editor's file name, together with
                ' its FileTime.
                q_text = get_query_text(tid, errmsg, 0)
                Call sqlform.setvars(q_text, Me.db, "", "", "", tid, FileTime(tid), False, True, True, 0, False, True)

            ElseIf Me.xgtab_objtype = "grd" Then
                Dim tempf As Boolean
                Dim tempfd As String
                Dim tempd As String
                Dim tempi00 As Integer
                Dim tempi00a As Integer
                Dim tempft As String
                Dim tempv00 As String
                Dim tempv00a As String
                Dim tempv00b As String
                Dim tempv00c As String
                Dim tempv00d As String
                ' Only the SQL returned by saved_results_sql is used; the other arguments start at
                ' neutral values and are not read afterwards.
                tempf = True
                tempd = ""
                tempfd = ""
                tempi00 = 0
                tempi00a = 0
                tempft = ""
                tempv00 = ""
                tempv00a = ""
                tempv00b = ""
                tempv00c = ""
                tempv00d = ""
                q_text = saved_results_sql(tid, tempf, tempd, tempfd, tempi00, tempi00a, tempft, tempv00, tempv00a, tempv00b, tempv00c, tempv00d)

                'q_text has the sql from the original query.

                Call sqlform.setvars(q_text, Me.db, "", "", "", "", "", False, True, True, 0, False, True)

            ElseIf Me.menu2_tabtype Then
                Call sqlform.setvars("", Me.db, "", c, t, "", "", False, True, True, 0, False, True)
            Else

                Call sqlform.setvars("", Me.db, "", "", "", "", "", False, True, True, 0, False, True)
            End If
            ' In the last two branches q_text is still empty, so retrieved_text is empty there.
            sqlform.retrieved_text = q_text
        Else
            q_text = Module1.tabinfo(i).sql

            ' For aqt_type "3" with object type "SN", the creator is left out of setvars; every
            ' other case passes both creator and table.
            If Me.db.aqt_type = "3" And obtype = "SN" Then
                Call sqlform.setvars(q_text, Me.db, Module1.tabinfo(i).tname_quoted, "", t, "", "", False, True, True, 0, False, True)
            Else
                Call sqlform.setvars(q_text, Me.db, Module1.tabinfo(i).tname_quoted, c, t, "", "", False, True, True, 0, False, True)
            End If
            ' In this branch retrieved_text comes from ec.Text, not from the SQL just loaded.
            sqlform.retrieved_text = ec.Text
            sqlform.ed_goto_end()
        End If
        sqlform.MdiParent = dbamdi
        sqlform.Show()
        sqlform.Activate()
    End Sub

    '--------------------------------------

    Private Sub menqueryb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menqueryb.Click
        show_query_builder(xgtab_objtype, creator, Tname, creator_id, tname_id)
    End Sub
    ''' <summary>
    ''' Opens a dbagui query builder from dbamdi with query_source "S". Column info is fetched as
    ''' type "T" unless the current ObjTree node has type "X" or the object is a query. A "query"
    ''' reads its SQL from file tid and takes its read-only state from that file; a "grd" takes the
    ''' SQL from saved results.
    ''' </summary>
    Private Sub show_query_builder(ByVal obtype As String, ByVal c As String, ByVal t As String, ByVal cid As String, ByVal tid As String)
        'handle error
        On Error GoTo error_menqb

        Dim dfdb_colinfo_error As Boolean
        Dim i As Short

        window_savepos_simple(Me, 2, 5, False, 0, 0)

        dfdb_colinfo_error = True
        i = 0
        ' The flag starts True, so with no ObjTree node the column info is fetched for every type
        ' except "query".
        If ObjTree Is Nothing = False Then dfdb_colinfo_error = ObjTree.type <> "X"
        If obtype = "query" Then dfdb_colinfo_error = False
        If dfdb_colinfo_error = True Then
            i = get_colinfo(Me.db, "", c, t, "", cid, tid, Me.ToolStripStatusLabel1, Nothing, False, False, False, "", Me.abortbutton, False, "T", True, "", False)
        End If

        Dim gui As dbagui
        gui = dbamdi.getguiform(False, True)

        gui.db = Me.db
        gui.dbname = Me.db.name
        gui.queryname = ""
        gui.querytime = ""
        gui.query_read_only = False
        gui.query_source = "S"

        Dim q_text As String
        q_text = ""
        ' A non-zero index selects the SQL held in tabinfo; the "query" and "grd" branches below
        ' replace it.
        If i > 0 Then
            q_text = Module1.tabinfo(i).sql
        Else
            q_text = ""
        End If
        If obtype = "query" Then
            gui.queryname = tid
            gui.querytime = FileTime(tid)
            q_text = read_file(tid, 0, False, True, False, True, True, "")
            gui.query_read_only = FileReadOnly(tid)
        End If
        If obtype = "grd" Then
            Dim qtempf As Boolean
            Dim qtempfd As String
            Dim qtempd As String
            Dim qtempi00 As Integer
            Dim qtempi00a As Integer
            Dim qtempft As String
            Dim qtempv00 As String
            Dim qtempv00a As String
            Dim qtempv00b As String
            Dim qtempv00c As String
            Dim qtempv00d As String
            qtempf = False
            qtempd = ""
            qtempfd = ""
            qtempi00 = 0
            qtempi00a = 0
            qtempft = ""
            qtempv00 = ""
            qtempv00a = ""
            qtempv00b = ""
            qtempv00c = ""
            qtempv00d = ""
            q_text = saved_results_sql(tid, qtempf, qtempd, qtempfd, qtempi00, qtempi00a, qtempft, qtempv00, qtempv00a, qtempv00b, qtempv00c, qtempv00d)

        End If

        ' dbasql_form and viewowner are reset before setgui builds the builder from q_text.
        gui.dbasql_form = Nothing
        gui.viewowner = ""
        Call gui.setgui(Me.db, q_text, 0, Nothing, False)
        gui.Show()
        gui.Activate()

        Exit Sub
error_menqb:
        err_msg_simple("menqueryb", Err.Description)
    End Sub

    ''' <summary>
    ''' Runs the Search Table dialog modally for the selected table, then executes the table's SQL
    ''' with the returned filter. frmquery_query holds the result: empty stops, "*" adds no where
    ''' clause, and anything else is appended after " where ". For example, "select * from t" with
    ''' "a = 1" becomes "select * from t where a = 1".
    ''' </summary>
    Private Sub mentabfilt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentabfilt.Click
        Dim c As String
        Dim temperror As String
        Dim currowno As Integer

        Const routine As String = "tnew>mentabfilt"
        'handle error
        On Error GoTo err_data_filt

        temperror = ""
        currowno = 0

        If Len(Me.fullname) = 0 Then
            MsgBox("Select a table first")
            Exit Sub
        End If
        ' A search window that is already open is detached from its form and closed before being
        ' reused.
        If dbamdi.getform_with_name("frmquery") Is Nothing = False Then
            frmquery.f = Nothing
            frmquery.Close()
        End If

        Dim sav_text As String
        Dim dalot As String
        sav_text = ToolStripStatusLabel1.Text
        dalot = "Waiting for the Search Table dialog to close"
        ToolStripStatusLabel1.Text = dalot

        ' The close-window option is forced on and locked for this use of the dialog.
        frmquery.ckbCloseWindow.Checked = True
        frmquery.ckbCloseWindow.Enabled = False

        ' The result is cleared before the dialog opens, so a filter left from an earlier search
        ' is not applied.
        frmquery_query = ""
        frmquery.db = db
        frmquery.comefrom = "E"
        Call frmquery.detach_window()
        frmquery.Tname = Me.fullname
        frmquery.rowno = 0
        frmquery.f = Nothing

        Call frmquery.setvars()
        frmquery.ShowDialog()

        ' The saved status text is restored only if nothing else changed the label while the
        ' dialog was open.
        If ToolStripStatusLabel1.Text = dalot Then
            ToolStripStatusLabel1.Text = sav_text
        End If

        ' The base SQL is built before the result is checked, so this lookup also runs when the
        ' search ends with an empty result.
        c = get_tabsql(Me.db, Me.fullname, Me.creator, Me.Tname, "", Me.creator_id, Me.tname_id, Me.ToolStripStatusLabel1, Nothing, Me.abortbutton, Me.xgtab_objtype)

        If frmquery_query = "" Then
            Exit Sub
        End If
        If frmquery_query <> "*" Then
            c = c & " where " & frmquery_query
        End If
        ToolStripStatusLabel1.Text = "Fetching data"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        SQLHistory.runfrom = "Search Table"
        ' The query runs with this database's max-rows and max-columns options and its
        ' search-history setting; temperror receives the message shown on the status label next.
        Call do_sql_new(Me.db, c, routine, Module1.opt.maxrows.Item(Me.db), Module1.opt.maxcol.Item(Me.db), Nothing, "S", False, temperror, currowno, False, Me.ToolStripStatusLabel1, Nothing, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, Module1.opt.hist_inc_search.Item(Me.db), False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Me.abortbutton, Nothing, Nothing, "", Nothing, True)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ToolStripStatusLabel1.Text = temperror
        Exit Sub
err_data_filt:
        Dim errmess As String
        errmess = Err.Description
        ' Only error number 400 is reported as the search window being
        ' open elsewhere; anything else goes to the generic handler.
        If Err.Number = 400 Then
            Call MsgBox("Search table window Is open elsewhere. Please close this", MsgBoxStyle.Exclamation)
        Else
            Call err_msg_simple("data_filt", Err.Description)
        End If
    End Sub


    Private Sub mentbcust_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentbcust.Click
        ' The toolbar is rebuilt only when the customise dialog returns True.
        If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
            Call show_toolbar()
        End If
    End Sub

    Private Sub mentile_Click(ByVal index As Short)
    End Sub

    Private Sub unused_menu3_Click()
    End Sub

    Private Sub menunicode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menunicode.Click
        frmunicode.Show()
    End Sub

    Private Sub unused_menxsql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    ''' <summary>
    ''' When the current cell moves with Shift held, the existing selection is extended; otherwise a
    ''' new selection starts at the new cell. Both are skipped while the grid is loading or sorting.
    ''' </summary>
    Private Sub xgtab_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtab.CurrentCellChanged
        ' window resize etc
        If loading_grid = True Then Exit Sub

        If grid_sorting = True Then Exit Sub

        If My.Computer.Keyboard.ShiftKeyDown = True Then
            xgtab_gridsel.EndSelection()
        Else
            xgtab_gridsel.StartSel()
        End If
    End Sub

    Private Sub xgtab_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtab.CurrentRowChanged
        ' window resize etc
        If loading_grid = True Then Exit Sub
        If grid_sorting Then Exit Sub

        ObjectListItemChanged(True)

    End Sub

    ''' <summary>
    ''' Handles a new current row in the object list. The row's Tag holds the object type, and an
    ''' empty Tag falls back to the current tree node's type except in object-search mode. A changed
    ''' type runs ObjectTypeChanged, then set_tname_xg updates the selection fields, the detail
    ''' label is rebuilt, details load when GetObjData is True, and file-based types set the edit,
    ''' rename and drop controls.
    ''' </summary>
    Private Sub ObjectListItemChanged(ByVal GetObjData As Boolean)

        'handle error
        On Error GoTo err_rc_change

        ' Each guard returns without changes: the form is loading, the grid is filling, there is
        ' no current row, a filter is changing, or the list is empty.
        If blnDbatab_load = True Then Exit Sub
        If loading_grid = True Then Exit Sub
        If xgtab.CurrentRow Is Nothing Then Exit Sub
        If changing_filter Then Exit Sub

        If xgtab.DataRows.Count < 1 Then Exit Sub

        Dim t As String
        t = xgtab.CurrentRow.Tag

        If Not objsearch_displayed Then ' for obj search, the tag = "" and it always attaches to the current row
            If t = "" And ObjTree IsNot Nothing Then t = ObjTree.type
        End If

        If t = "" Then Exit Sub
        ' A missing ObjList also forces the type setup, even when the type is unchanged.
        If t <> xgtab_objtype Or ObjList Is Nothing Then ObjectTypeChanged(t)

        ' doing_rowcolchange marks a row change in progress until the end of the normal path
        ' below.
        doing_rowcolchange = True

        set_tname_xg()

        ' The label shows the object kind name, cased by docase, followed by the full object name.
        Me.lbldet.Text = docase(get_objname(db_group, t), 3, False) & " " & Me.fullname

        If GetObjData Then xgdata_populate()

        ' For "query", "grd" and "xcf" entries, CanChangeQuery on tname_id decides whether the
        ' edit, rename, drop buttons and the administer menu item are enabled. Other types leave
        ' these controls as they were.
        If t = "query" Or t = "grd" Or t = "xcf" Then
            Dim gg As Boolean
            gg = CanChangeQuery(tname_id)
            butt_setenabled(tsadmin, "editfile", gg)
            butt_setenabled(tsadmin, "rename", gg)
            butt_setenabled(tsadmin, "filedrop", gg)
            Dim x As ToolStripItem = Me.menObjList.Items("administer")
            If x IsNot Nothing Then x.Enabled = gg
        End If

        ' The chart is redrawn only when the lower data panel is visible and the default entry
        ' names a chart.
        If scdata.Panel2Collapsed = False And Me.ObjDetailEntry.chartname <> "" Then
            Call do_chart_local(Me.xgdata, xcdata, Me.lbldet.Text, Me.ObjDetailEntry.chartname, lbldata)
        End If

148:    If Len(ToolStripStatusLabel1.Text) = 0 Then
150:
152:
154:        ToolStripStatusLabel1.Text = "Hint: use up and down keys to scroll through the entries"
        End If

        doing_rowcolchange = False

        Exit Sub
' An error while the explorer is shown with fewer than two tree nodes is treated as a failed
' explorer load, and the user may retry. The retry uses RefreshExplorer's rebuild sequence without
' the combo reload or cache purge; any other error is reported.
err_rc_change:
        ' find out why
164:    If tv.Nodes.Count < 2 And explorer_displayed = True Then
            ' no explorer items exist
166:        If MsgBox("The Database Explorer has failed to load correctly. Retry?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.db_group.ObjTree.Clear()
                Me.db_group.init()
                getODBC_Coltypes(Me.db)
168:            Call load_system_info(Me.db_group, Me.db.inifile)
170:            tv_refresh(True)
            End If
        Else
172:        Call err_msg_simple("sgtab_rc_change", Err.Description)
        End If
    End Sub


    ''' <summary>
    ''' Sets the form up for a new object type. It looks up the type's detail configuration and
    ''' default entry, rebuilds the context menu, admin toolstrip, menu buttons and toolbar buttons,
    ''' records the type, then updates menu check marks. When FindObjDetail returns Nothing,
    ''' ObjDetailEntry keeps its previous value.
    ''' </summary>
    Private Sub ObjectTypeChanged(ByVal objtype As String)

        ObjDetail = db_group.FindObjDetail(objtype)
        If ObjDetail IsNot Nothing Then
            ObjDetailEntry = ObjDetail.GetDefaultEntry(db)
        End If

        Call menu3_setup(objtype, False)
        Call build_tsadmin(objtype)
        Call set_menu_buttons(objtype, False)
        Call set_toolbar_buttons(objtype)

        ' xgtab_objtype is updated only after the menu and toolbar setup, so those calls still see
        ' the previous type in this field; menu3_set_checked runs afterwards and sees the new one.
        Me.xgtab_objtype = objtype

        Call menu3_set_checked()

    End Sub

End Class
