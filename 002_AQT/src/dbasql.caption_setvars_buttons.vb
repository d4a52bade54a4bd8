' Keeps the Run SQL window's caption, taskbar button, status bar, menus and toolbar buttons in
' step with its database, table, query name and edit state, and handles several button, mouse and
' activation events. setvars binds a database, table and either plain text or a saved query to the
' window, then calls set_query, which calls set_caption(True), which ends in set_queryinfo.
' setmode reflects whether the connection is inside a transaction. sql_query_save writes the
' editor text to a query file and redraws the caption as saved. dbasql_Activated rereads the query
' once if query_check_changed reports that its file differs from querytime. Form fields such as
' db, dbasql_tab, queryname, querytime and is_modified carry this state between the methods.
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    Public Sub set_caption(Optional ByVal Saved As Boolean = False)
        ' Any error ends the method silently, so later steps such as menu visibility and
        ' set_queryinfo are skipped for that call.
        On Error GoTo err_set_caption
        ' This local shadows the form field and only decides whether an asterisk is added; the
        ' field itself is set from Saved further down.
        Dim is_modified As Boolean
        Dim new_caption As String
        new_caption = "Run SQL"
        If dbasql_num > 1 Then new_caption = new_caption & " (" & dbasql_num & ")"
        Dim sbuttcaption As String
        ' Drops the first four characters, so "Run SQL (2)" gives the button text "SQL (2)".
        sbuttcaption = Mid(new_caption, 5)

        Call dbamdi.set_caption(db)
        If dbasql_tab IsNot Nothing Then
            If dbasql_tab.IsExpression Then
                caption = "(expression)"
            Else
                caption = trunc(dbasql_tab.tabname_quoted, 30)
                If dbasql_tab.tabname_quoted <> "" Then
                    If opt.dbasql_use_queryname_in_toolbar.value Then sbuttcaption = dbasql_tab.tabname_quoted
                End If
            End If
            new_caption = new_caption & " - " & caption
        Else
            caption = ""
        End If
        Dim ln As Short
        If Len(queryname) > 0 Then
            ' Points one past the " - " about to be appended, i.e. at the first character of the
            ' short query name: "Run SQL" has length 7, so ln = 11 and Mid(new_caption, 11)
            ' returns just the name.
            ln = Len(new_caption) + 4
            caption = get_short_queryname(queryname)
            new_caption = new_caption & " - " & caption
            If opt.dbasql_use_queryname_in_toolbar.value Then sbuttcaption = Mid(new_caption, ln)
            ' The asterisk goes only on named queries that are edited and not being marked as
            ' saved; an unnamed window never shows one.
            If ec.IsModified And Not Saved Then
                new_caption = new_caption & "*"
                is_modified = True
                'reset status if not relevant ok Mar2008
                If statsql.Text.StartsWith("Note: query saved") Then
                    statsql.Text = ""
                End If
            End If
        End If
        Me.is_modified = Not Saved
        If db IsNot Nothing Then new_caption = new_caption & " - " & db.name
        If sbutt IsNot Nothing Then
            sbutt.ToolTipText = new_caption
            ' A name the user gave the window replaces the computed button text, but the modified
            ' asterisk is still appended after it.
            If window_renamed <> "" Then sbuttcaption = window_renamed
            If is_modified Then sbuttcaption = sbuttcaption & "*"
            Call dbamdi.set_button_caption(sbutt, sbuttcaption, False)
        End If
        Me.Text = new_caption
        Dim enable_save As Boolean
        ' An unnamed query can always be saved; a named one only while it has unsaved changes.
        If Len(queryname) = 0 Then
            enable_save = True
        Else
            enable_save = Not Saved
        End If
        mensave.Enabled = enable_save
        butt_setenabled(ts, "save", enable_save)
        Dim explain_vis As Boolean
        If db IsNot Nothing Then explain_vis = ShowExplain(db) Else explain_vis = False
        menexpl.Visible = explain_vis
        If db IsNot Nothing Then
            ' explain_cost > 0 controls the second explain item alone, while the third also needs
            ' ShowExplain to be true.
            menexplain2.Visible = db.db_group.explain_cost > 0
            menexpl3.Visible = explain_vis And db.db_group.explain_cost > 0
        End If
        If dbug And db IsNot Nothing Then Call mod_trace(new_caption, get_dbname(db), "", "", "", "", "", "", "")
        If db IsNot Nothing Then
            mensqlplus.Visible = db.aqt_type = "O"
        Else
            mensqlplus.Visible = False
        End If
        Dim split_visible As Boolean
        split_visible = db2_button_visible()
        mendb2.Visible = split_visible
        butt_setvis(ts, "db2", split_visible)
        If db IsNot Nothing Then mensqlmp.Visible = db.aqt_type = "MP"
        Call set_queryinfo()
        Exit Sub
err_set_caption:
        Exit Sub
    End Sub

    ''' <summary>
    ''' True when the database group has explain queries defined or the database is of one of the
    ''' listed kinds; Nothing gives False.
    ''' </summary>
    Private Function ShowExplain(ByVal db As AQTDatabase) As Boolean
        If db Is Nothing Then Return False
        Return db.db_group.expl_queries.Count > 0 _
            Or db.MySQLType _
            Or db.sqltype _
            Or db.aqt_type = "R" _
            Or db.PostgreSQLType
    End Function

    ''' <summary>
    ''' Column-dependent commands are enabled only while a column is selected, across the buttons,
    ''' menus, the split button on ts and the tsCol toolbar; errors are swallowed so a missing item
    ''' cannot stop the form.
    ''' </summary>
    Private Sub set_col_buttons()
        Try
            Dim col_sel As Boolean
            col_sel = selected_col IsNot Nothing
            comvals.Enabled = col_sel
            comconsts.Enabled = col_sel
            comex.Enabled = col_sel
            If db IsNot Nothing Then
                ' For aqt_type "A" the distinct menu is left in whatever state it already has.
                If db.aqt_type <> "A" Then mendistinct.Enabled = col_sel
            End If
            menanal.Enabled = col_sel
            mendup.Enabled = col_sel
            pictvals.Enabled = col_sel

            If ts.Items.Item("anal") IsNot Nothing Then
                ' Each drop-down item of the "anal" split button is matched by name, so only the
                ' three column items change.
                For Each tsi As ToolStripMenuItem In DirectCast(ts.Items.Item("anal"), ToolStripSplitButton).DropDown.Items
                    If tsi.Name = "distinct" Then tsi.Enabled = col_sel
                    If tsi.Name = "analcol" Then tsi.Enabled = col_sel
                    If tsi.Name = "dupcol" Then tsi.Enabled = col_sel
                Next
            End If

            butt_setenabled(tsCol, "distinct", col_sel)
            butt_setenabled(tsCol, "analcol", col_sel)
            butt_setenabled(tsCol, "dupcol", col_sel)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called after a query is opened or text is set: it records the name and file time, reports
    ''' whether the query changed or was reopened, and marks the editor unmodified.
    ''' </summary>
    Private Sub set_query(ByRef q As String, ByRef qt As String)
        If queryname <> q Then
            queryname = q
            If Len(queryname) > 0 Then statsql.Text = "Query changed to " & queryname
        Else
            If Len(queryname) > 0 Then statsql.Text = "Query " & queryname & " reopened"
        End If
        is_modified = False
        ' Passing True draws the caption without an asterisk and disables Save for a named query.
        Call set_caption(True)
        menreopen.Enabled = Len(queryname) > 0
        querytime = qt
        ' Clearing querytimemsg lets the next dbasql_Activated check the query file against
        ' querytime once more.
        querytimemsg = False
        query_read_only = False
        ec.ShowLineNumbers = linenumbers
    End Sub

    Private Sub set_queryinfo()
        On Error GoTo err_set_queryinfo
        If db IsNot Nothing Then
            statcol1.Text = db.name
        Else
            statcol1.Text = "No database"
        End If
        If dbasql_tab IsNot Nothing Then
            If dbasql_tab.IsExpression Then
                statcol2.Text = "(expression)"
            Else
                statcol2.Text = dbasql_tab.tabname_quoted
            End If
        Else
            statcol2.Text = ""
        End If
        ' A query name takes precedence over the table name in the second status column.
        If Len(queryname) > 0 Then
            statcol2.Text = get_short_queryname(queryname)
        End If
        Exit Sub
err_set_queryinfo:
        Call err_msg_simple("set_queryinfo", Err.Description, "")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Only a table with a non-empty tname replaces the list; otherwise the existing items stay.
    ''' </summary>
    Private Sub set_table_list_one(ByRef Tab As QTab)
        If Tab IsNot Nothing Then
            If Tab.tname <> "" Then
                lsttab.Items.Clear()
                lsttab.Items.Add(Tab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads text without counting it as an edit: caret to the start, focus to the editor,
    ''' is_modified cleared.
    ''' </summary>
    Private Sub set_edit_control_text(ByRef t As String)
        Try
            If ec Is Nothing Then
                Exit Sub
            End If
            ec.Text = t
            ec.MoveToBeginning()
            ec.Focus()
            is_modified = False
        Catch ex As Exception
            Call err_msg_simple("dbasql > set_text: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_undoredo()
        ' Errors are ignored here, so a missing toolbar item leaves the buttons as they were.
        On Error Resume Next
        If ec Is Nothing Then
            Exit Sub
        End If

        butt_setenabled(tsed, "undo", ec.CanUndo)
        butt_setenabled(tsed, "redo", ec.CanRedo)
    End Sub

    ''' <summary>
    ''' Resets to the no-transaction state first, then enables commit and rollback and disables
    ''' begin only when the connection reports an open transaction.
    ''' </summary>
    Public Sub setmode()
        dbtrans = False
        Dim t_vis As Boolean
        t_vis = False
        mencom.Enabled = False
        menroll.Enabled = False
        menbegin.Enabled = True
        If db IsNot Nothing Then
            If db.dbobj IsNot Nothing Then
                If db.dbobj.InTransaction() Then
                    t_vis = True
                    mencom.Enabled = True
                    menroll.Enabled = True
                    menbegin.Enabled = False
                End If
                dbtrans = db.dbobj.InTransaction()
            End If
        End If
        stattran.Visible = False
        stattran2.Visible = t_vis
        ' Both status labels get the same message, but only stattran2 is made visible.
        If t_vis Then stattran.Text = TransactionModeMessage(db) : stattran2.Text = TransactionModeMessage(db)
        statcol.Refresh()
        ' Without a database the syntax-check menu stays available; with one it follows the
        ' database's syntaxchk setting.
        If db Is Nothing Then
            mensynt.Enabled = True
        Else
            mensynt.Enabled = db.syntaxchk
        End If
    End Sub

    ''' <summary>
    ''' Main entry for filling the window: s is the SQL text, tnq a quoted table name, or cr and
    ''' Tname its parts, and qname and qtime a saved query and its file time. The ByRef cr and Tname
    ''' can be filled in by split_tabname.
    ''' </summary>
    Public Sub setvars(ByRef s As String, ByRef indb As AQTDatabase, ByRef tnq As String, ByRef cr As String, ByRef Tname As String, ByRef qname As String, ByRef qtime As String, Optional ByRef paste_selected As Boolean = False, Optional ByRef clear_undo_buffer As Boolean = True, Optional ByVal use_window_defaults As Boolean = True, Optional in_listboxpos As Integer = 0, Optional in_showdata As Boolean = False, Optional ByVal parse_sql As Boolean = True)
        On Error GoTo err_setvars
        ' l is raised after each stage and reported by the error handler, so an error message
        ' shows how far setup got.
        Dim l As Int16
        l = 0
        Dim winname As String

        Dim selected_db As AQTDatabase
        Dim each_db As AQTDatabase
        selected_db = Nothing
        If indb IsNot Nothing Then
            selected_db = indb
        Else
            ' With no database passed, the first entry of Databases.Databases is taken; an empty
            ' collection leaves selected_db as Nothing.
            For Each each_db In Databases.Databases
                selected_db = each_db
                Exit For
            Next
        End If
        l += 1
        set_backcolor(Me, selected_db)

        dbasql_dbadata = Nothing
        ' Editor setup, keyword loading and the background collection load run only on the first
        ' call for this form.
        If IsInitialised = False Then
            IsInitialised = True
            Call init_ec(ec, False, db, False)
            menchglines.Checked = opt.SQL_ShowChangedLineIndicator.value
            ec_set_changedlinescolor(ec, Nothing)

            load_intellKeywords()
            LoadIntellCollectionsRunThread()
            ec.ContextChoiceSize = New Size(200, 200)
            AddContextImage("blank")
        End If

        menrewrite.Visible = True
        ec.Focus()
        Me.Show()

        l += 1

        db = selected_db
        QB = New aqtQB
        ' With only the quoted name known it is split into cr and Tname, and the table is added by
        ' that name; otherwise it is built from the given parts.
        If cr = "" And Tname = "" Then
            If db IsNot Nothing Then split_tabname(db, tnq, cr, Tname, True, "", "")
            If tnq <> "" Then
                dbasql_tab = QB.AddTable(db, tnq, True)
            Else
                dbasql_tab = Nothing
            End If
        Else
            dbasql_tab = QB.AddTable(db, "", "", cr, Tname, "", False, True)
        End If

        l += 1
        ' Plain text is loaded directly only when neither a new nor a current query name exists;
        ' otherwise the query path also reads the stored text and compares the file time to decide
        ' is_modified.
        If qname = "" And queryname = "" Then
            Call set_edit_control_text(s)
        Else
            Call open_query("", s, True)
            retrieved_text = get_query_text(qname, errmsg, 0)
            is_modified = query_changed(qname, qtime)
        End If

        l += 1
        query_read_only = False
        listboxesatbot = False
        ' use_window_defaults takes layout from the SQL options; False uses the list box position
        ' and show-data flag passed by the caller.
        If use_window_defaults Then
            listboxpos = optsql_listboxpos
            showdata = optsql_showdata
        Else
            listboxpos = in_listboxpos
            showdata = in_showdata
        End If
        linenumbers = optsql_linenumbers
        menline.Checked = linenumbers
        ec.ShowLineNumbers = linenumbers

        l += 1
        wrapmode = optsql_wrapmode
        menwrap.Checked = wrapmode
        ec.WordWrap = wrapmode

        If db IsNot Nothing Then
            menoraout.Visible = db.aqt_type = "O" Or (adm_showif(db, db.db_group.oradbms, Nothing))
        End If

        l += 1
        Call setup_window()

        ss.SelectedIndex = optsql_tab

        ' Runs after setup_window, so the caption, Save state and status bar reflect the final
        ' layout and query.
        Call set_query(qname, qtime)

        l += 1
        statsql.Text = ""
        ' Without a database, setvars stops here, skipping the table list, undo reset, shortcut
        ' keys, actions, mode and session registration.
        If db Is Nothing Then
            Exit Sub
        End If

        l += 1
        If ts.Items.Item("dbslist") IsNot Nothing And db IsNot Nothing Then ts.Items.Item("dbslist").Text = db.name
        l += 1
        If parse_sql Then build_table_list(True, False, False, False, False)

        l += 1
        ' Keeping the undo buffer lets the user undo back past the newly loaded text.
        If clear_undo_buffer Then
            ec.ResetUndoInfo()
        End If

        winname = Get_Setting("Menu", windowname, "", False, False)
        If winname <> "" Then ApplyMenuShortCutKeys(DirectCast(MdiParent, dbamdi).MainMenu1.Items, winname, True)

        l += 1
        Call load_actions()

        l += 1
        Call setmode()
        ' With autosave on, the window is registered in the session and saved right away.
        If AQTSession IsNot Nothing And session_autosave Then
            sqlsess = AQTSession.AddSQLSession(Me)
            sqlsess.CreateSessionDir()
            SessSaveSession(sqlsess, False, True)
        End If
        gridno = 0
        Exit Sub
err_setvars:
        Call err_msg_simple("sql_setvars", Err.Description, l.ToString)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True on a successful save. The license check and the *.qry check leave through Exit
    ''' Function and so return False, as does the error handler; when CanChangeQuery refuses, the
    ''' caller's ReturnValueIfUserChoosesNotToSaveSharedQuery is returned.
    ''' </summary>
    Private Function sql_query_save(ByRef dbasave_fname As String, ByRef savesql As String, Optional ByRef showmsg As Boolean = True, Optional ByVal showmsg_in_taskbar As Boolean = True, Optional ByVal ReturnValueIfUserChoosesNotToSaveSharedQuery As Boolean = False) As Boolean
        On Error GoTo err_sql_query_save
        Dim sq_save_ok As Boolean
        sq_save_ok = False

        Dim changemode As String
        Dim impfile As Boolean

        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Function
        End If
        If IsQryFile(dbasave_fname) Then
            MsgBox("Cannot save a *.qry file")
            Exit Function
        End If
        ' Whether the file already exists decides if the permission check asks about changing or
        ' creating a query.
        If fileexists(dbasave_fname, True) Then
            changemode = "change"
        Else
            changemode = "create"
        End If
        If Not CanChangeQuery(dbasave_fname, changemode, showmsg) Then
            Return ReturnValueIfUserChoosesNotToSaveSharedQuery
        End If

        ' Line ends are converted only when no CRLF is present: "a" & vbLf & "b" becomes "a" &
        ' vbCrLf & "b", while text already holding a CRLF is left as it is.
        If InStr(savesql, vbCrLf) = 0 Then
            savesql = Replace(savesql, vbLf, vbCrLf)
        End If
        ' sq_save_ok is still False at this point, so the condition holds and query_save runs
        ' whatever numparms is.
        If numparms > 0 Or Not sq_save_ok Then
            sq_save_ok = query_save(dbasave_fname, querytime, savesql, True, False, False, impfile)
        Else
            sq_save_ok = True
        End If
        If sq_save_ok Then
            ' The new file time becomes the baseline that later change checks in dbasql_Activated
            ' compare against.
            querytime = FileDateTimeS(dbasave_fname)
            query_read_only = False
            ' retrieved_text now matches the saved text, so the stored copy reflects what is on
            ' disk.
            retrieved_text = savesql
            If opt.showsaved.value And showmsg Then
                If impfile Then
                    MsgBox("Query saved and imported to " & dbasave_fname)
                Else
                    MsgBox("Query saved to " & dbasave_fname)
                End If
            End If
            If showmsg_in_taskbar Then Call save_msg(dbasave_fname)
            Call set_caption(True)
            ResetChangedLineIndicators()
        End If
        Return sq_save_ok
err_sql_query_save:
        Call err_msg_simple("sql_query_save", Err.Description, "")
        Exit Function
    End Function

    ''' <summary>
    ''' Lays out the four panels of ss only when listboxpos is 1: with ss.Height = 300 the panels
    ''' get 280, the inner lists work from 265, and widths follow ss.Width minus 10 and then minus
    ''' 20.
    ''' </summary>
    Private Sub resize_ss()

        Dim ss_h As Integer
        Dim vl_h As Integer
        Dim lsplit As Integer
        On Error GoTo err_resize_ss
        If loading_form Then Exit Sub
        If listboxpos <> 1 Then Exit Sub

        pansql.Left = 0
        pancol.Left = 0
        panops.Left = 0
        panvals.Left = 0
        ss_h = ss.Height - 20
        If ss_h <= 5 Then Exit Sub
        ' Equal heights mean the layout is already current, so nothing is resized.
        If lstsql.Height = ss_h Then Exit Sub
        pansql.Height = ss_h
        pancol.Height = ss_h - tsCol.Height
        panops.Height = ss_h
        panvals.Height = ss_h
        ss_h = ss_h - 15
        ' vl_h and lsplit are computed but no later line reads them.
        vl_h = ss_h - pictvals.Height - lsttab.Height - 10

        lsplit = lsttab.Top + lsttab.Height + 10

        lstsql.Top = 5
        lstsql.Height = ss_h
        pancol.Top = tsCol.Height
        lsttab.Top = 1
        lstcol.Top = lsttab.Top + lsttab.Height + 2
        lstcol.Height = ss_h - lstcol.Top - pictcols.Height - 15
        pictcols.Top = lstcol.Top + lstcol.Height + 5
        lstop.Top = 5
        lstop.Height = ss_h
        lstval.Top = 5
        lstval.Height = ss_h - pictvals.Height - 5
        pictvals.Top = lstval.Top + lstval.Height + 3
        ss_h = ss.Width - 10
        If ss_h <= 0 Then Exit Sub
        If ss_h = lstsql.Width Then Exit Sub
        pansql.Width = ss_h
        pancol.Width = ss_h
        panops.Width = ss_h
        panvals.Width = ss_h
        ss_h = ss_h - 10
        lstsql.Width = ss_h
        lstcol.Width = ss_h
        lsttab.Width = ss_h
        lstop.Width = ss_h
        lstval.Width = ss_h
        Exit Sub
err_resize_ss:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Keeps a ring of editor snapshots in slots 1 to 9 of undo_hist; bypass_hist suspends
    ''' recording.
    ''' </summary>
    Private Sub undo_history()
        If bypass_hist Then Exit Sub
        If histno > 0 Then
            ' Trailing-space differences alone do not create a new snapshot.
            If RTrim(ec.Text) = RTrim(undo_hist(histno).txt) Then Exit Sub
        End If
        histno += 1
        ' After slot 9 the counter reaches 10 and wraps to 1, overwriting the oldest snapshot, so
        ' slot 0 is never written.
        If histno >= 10 Then histno = 1

        curr_change_no += 1
        ' A new snapshot discards any redo range by setting max_change_no to the current change.
        max_change_no = curr_change_no

        undo_hist(histno).txt = ec.Text
        undo_hist(histno).qname = queryname
        undo_hist(histno).change_no = curr_change_no

        On Error Resume Next
        butt_setenabled(ts, "undo", histno > 1)
    End Sub

    Private Sub chkcomma_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Label2.Text = "Add a comma after every column"
    End Sub

    Private Sub chktabid_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Label2.Text = "Add table-id with column name"
    End Sub

    Private Sub comabort_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comabort.Click
        ' Both flags are set around the AbortQuery call; the button's Tag is passed so AbortQuery
        ' receives whatever the running query stored there.
        abort = True
        AbortQuery(db, comabort.Tag)
        abortddl = True
    End Sub

    Private Sub comconsts_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comconsts.Click
        lstvaltype = "C"
        build_constants_listbox(db, lstval, ctype_Renamed, False)
    End Sub

    Private Sub comconsts_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If Not dbtrans Then Label2.Text = "Get constants of type " & ctype_Renamed
    End Sub

    Private Sub comex_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comex.Click
        Try
            ' Needs a current table; the chosen column comes from lstcol's text.
            If Not check_dbasql_tab() Then Exit Sub
            lstvaltype = "V"
            comvalsclicked = True

            Dim cname As String
            cname = lstcol.Text
            Call get_vals_extended(db, cname, lstval, statsql, comabort, dbasql_tab.tabname_quoted, dbamdi, Nothing, ctype_Renamed, abortbutton)
            getvals_column_type = ctype_Renamed
            chktdate.Visible = set_chktdate_visible(ctype_Renamed)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the editor text to the file named by batchfileout, then disables the button and
    ''' starts timlink.
    ''' </summary>
    Private Sub comret_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comret.Click
        Dim fname As String
        Dim f As Short
        On Error GoTo err_comret_click
        f = FreeFile()
        fname = batchfileout
        FileOpen(f, fname, OpenMode.Output)
        PrintLine(f, ec.Text)
        FileClose(f)
        flash_caption(comret)
        timlink.Enabled = True
        comret.Enabled = False
        Exit Sub
err_comret_click:
        Call err_msg_simple("Error writing to file", Err.Description, "")
        ' Errors are ignored while closing, so a file that never opened does not raise a second
        ' error.
        On Error Resume Next
        FileClose(f)
        Exit Sub
    End Sub

    Private Sub comrunnew_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comrunnew.Click
        Call RunSQL()
    End Sub

    Private Sub RunSQL()
        Try
            ' A second run request while one is running is ignored.
            If runningquery Then Exit Sub
            Dim sql As String
            Dim nln As Integer
            nln = ec.Lines.Length
            sql = GetSQLText_Net(ec, nln, get_sql_text_partial, 5, 0)
            do_sql(sql, "S", queryname, querytime, False, True, "", Nothing, Nothing, False, Nothing)
            ' After a run that returns rows, the cell-change handler is called so views tied to
            ' the current cell follow the new data.
            If current_xg IsNot Nothing Then
                If current_xg.DataRows.Count > 0 Then
                    Call xg_CurrentCellChanged(current_xg, Nothing)
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("dbasql>RunSQL", ex, "")
        End Try
    End Sub

    Private Sub comrunnew_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If Not dbtrans Then Label2.Text = "You can also run your SQL by hitting F5"
    End Sub

    Private Sub comvals_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comvals.Click
        Try
            If Not check_database() Then Exit Sub
            If Not check_dbasql_tab() Then Exit Sub
            Dim cname As String
            cname = lstcol.Text
            lstvaltype = "V"
            comvalsclicked = True

            ' Fills lstval with existing values of the column and returns its type in
            ' ctype_Renamed, which decides whether the date checkbox shows.
            get_vals(db, cname, lstval, statsql, comabort, dbasql_tab.tabname_quoted, "", 500, ctype_Renamed, abortbutton, False, "")
            getvals_column_type = ctype_Renamed
            chktdate.Visible = set_chktdate_visible(ctype_Renamed)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only for aqt_type "O": a type starting with "DATE" labels the box "Add TO_DATE", one
    ''' starting with "TIME" (such as "TIMESTAMP") labels it "Add TO_TIMESTAMP"; every other case
    ''' hides it.
    ''' </summary>
    Public Function set_chktdate_visible(ByVal getvals_coltype As String) As Boolean
        If db Is Nothing Then Return False
        If db.aqt_type <> "O" Then Return False
        If strLeft(getvals_coltype, 4) = "DATE" Then
            chktdate.Text = "Add TO_DATE"
            Return True
        Else
            If strLeft(getvals_coltype, 4) = "TIME" Then
                chktdate.Text = "Add TO_TIMESTAMP"
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Sub comvals_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles comvals.MouseMove
        Dim cname As String
        cname = lstcol.Text
        Try
            If dbasql_tab Is Nothing Then Exit Sub
            ' The hint appears only before the values button has been clicked and while no
            ' transaction is open.
            If Not comvalsclicked And Not dbtrans Then
                If dbasql_tab.IsExpression Then
                    Label2.Text = "Get existing values of " & cname & " (in (expression))"
                Else
                    Label2.Text = "Get existing values of " & cname & " (in " & dbasql_tab.tabname_quoted & ")"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes actions, transaction state, caption, layout and history lists each time the window
    ''' gets focus; debug_pos is shown in the error message to tell which stage failed.
    ''' </summary>
    Private Sub dbasql_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated
        On Error GoTo err_dbasql_activated
        debug_pos = 0
        Call load_actions()
        debug_pos = 1
        Call setmode()
        menresult.Visible = opt.linkdatawindow(db)
        If sbutt IsNot Nothing Then
            Call dbamdi.setactive(Me)
        End If
        debug_pos = 2
        Call dbamdi.set_caption(db)
        debug_pos = 3
        dbasql_Resize(Me, New System.EventArgs())
        Call build_query_hist()
        Call build_table_hist()

        debug_pos = 4
        If dbasql_cmbdbs_changed Then load_dbs_list()


        debug_pos = 5
        ' The file check runs once per loaded query, since querytimemsg stays True until set_query
        ' clears it.
        If Not querytimemsg Then
            If query_check_changed(queryname, querytime) Then
                Call query_read(queryname, False, retrieved_text, retrieve_status, True, Nothing)
                If retrieve_status Then
                    ' Text marked as run-from-file is opened without a query name.
                    If IsRunFromFile(retrieved_text) Then queryname = ""
                    Call open_query(queryname, retrieved_text, False)
                End If
            End If
            querytimemsg = True
        End If

        On Error Resume Next
        ' DateAndTime.Timer counts seconds since midnight, so the editor is refocused only if more
        ' than one second passed since the last activation.
        If DateAndTime.Timer - lastactivate > 1 Then
            ec.Focus()
        End If
        lastactivate = DateAndTime.Timer
        CheckRedoParms()
        Exit Sub
err_dbasql_activated:
        Call err_msg_simple("sql_act " & debug_pos, Err.Description, "")
        Exit Sub
    End Sub

End Class
