Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports VB = Microsoft.VisualBasic
Imports Syncfusion.Windows.Forms.Edit
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Xceed.Editors

Partial Friend Class dbatab
	Inherits System.Windows.Forms.Form

    Private Sub display_table(ByVal obtype As String, ByVal fn As String, ByVal c As String, ByVal t As String, ByVal cid As String, ByVal tid As String, ByVal tabtype As String)
        '9/26/07 replace colinfo_display with colinfo_display_xg
        '9/12/07 moved from colinfo_display
        'show column info for a table.  If obtype is a query then show the query from the file given by tid.
        Dim q As String
        Dim msg As String
        Dim tabinfo_sql As String
        Try
            tabinfo_sql = ""
            msg = ""
            ' The pause button is visible only while the table or query is loading, and only if
            ' allow_more_rows permits it. It is hidden again after a normal finish.
            If (pausebutton IsNot Nothing) Then
                pausebutton.Visible = opt.allow_more_rows(db)
            End If

            ' For a query, tid is the script file that gets read and split. For "grd", tid is a
            ' saved results file. Any other type is read as a table using c, t, cid and tid.
            If obtype = "query" Then
                '14/10/05 am not using any limit on # of characters being returned.
                tabinfo_sql = get_query_cont_xg(Nothing, db, "S", tid, t, msg, opt.maxrows(db), button_id, ToolStripStatusLabel1, Nothing, True, abortbutton, opt.semidelim(db))
            ElseIf obtype = "grd" Then
                show_saved_results(tid, ToolStripStatusLabel1, False, False)
            Else
                tabinfo_sql = get_tab_cont_xg(Nothing, db, "S", 1, fn, c, t, "", msg, opt.maxrows(db), button_id, ToolStripStatusLabel1, Nothing, cid, tid, abortbutton, pausebutton, tabtype)
            End If
            If (pausebutton IsNot Nothing) Then
                pausebutton.Visible = False
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > display_table: ", ex.Message, "")
        End Try
    End Sub
    Private Function get_query_cont_xg(ByRef xg As Xceed.Grid.GridControl, ByRef db As AQTDatabase, ByRef showmode As String, ByRef queryname As String, ByRef queryshortname As String, ByRef result As String, ByRef numrows As Integer, ByVal button_id As String, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As Button, ByRef showmsg As Boolean, ByVal abortbutton As System.Windows.Forms.ToolStripButton, ByVal delim As String, Optional ByRef sql As String = "", Optional ByVal runquery As Boolean = True, Optional ByRef export_options As export_options_type = Nothing) As String
        'displays or fills contents of the query in the given table or a string 
        'if both showmode and showstat are omitted
        'if xg is not nothing, show it in a table
        'else if showmode="S" or "A" then show it in a results window
        'else if showmode=null show it in a string. (This option is not ever used.)
        '3/16/12 add parameter export_options which if set gives options for exporting results. This is used to decide whether or not to show the results.
        'If export_options specifies no data or specifies writing to an existing table, then do not show the results.
        Const THIS_PROC = "tnew>get_query_cont_xg"
        On Error GoTo err_label
        Dim uf As Boolean
        Dim showing_columns As Boolean
        Dim qry As AQTQueryReq
        Dim threadctr As Integer
        Dim stmt_from_file As file_sql_line
        Dim sql_from_file As String
        Dim queries_to_run As Collection
        Dim sql_run As String
        Dim exec_stmts_qrs As Boolean
        Dim curr_stmt_is_qr As Boolean
        Dim lowersql As String

        get_query_cont_xg = "" 'if we return errmsg do not change the sql caption

        If dbug Then
            mod_trace("get_query_cont", queryname, numrows, "", "", "", "", "", "")
        End If

        ' abort is cleared so a stop request from an earlier run does not cancel this one.
        abort = False

        'threadcount is now used when displaying or filling a grid to see if a query has finished running.
        'If we use threadcount for this, then we need to initialize it here so we don't pick up
        'a query that has already finished, or if not, then ignore a query which has already started executing here.
        threadctr = 0


        ' A numrows of exactly 30 is treated as a sample request. It changes the caption and turns
        ' showing_columns off. Any other value, including opt.maxrows, shows the full contents.
        If numrows = 30 Then
            get_query_cont_xg = "Sample contents of " & queryshortname
            showing_columns = False
        Else
            get_query_cont_xg = "Contents of " & queryshortname
            showing_columns = True
        End If

        If Not xg Is Nothing Then
            set_font_xg(xg, opt.dbadata_fontsize.value, opt.dbadata_fontsize.value, False, True, 0)
        End If
        ' The script text is loaded into the editor before any statement runs, so it stays visible
        ' even when nothing is executed.
        ec.Text = read_file(queryname, 0, False, True, False, True, True, "")

        outseq = 0
        abort = False
        'create optional query request object
        qry = New AQTQueryReq
        qry.button_id = button_id
        'we can set show_parms_dialog here (rather than making it null)as if a sql statement has a paramater which is not found in parms.xml, it prompts anyway.
        'If it is found in parms.xml, then do not prompt.
        qry.show_parms_dialog = True


        'get queries from file
        queries_to_run = New Collection
        queries_to_run = splitup_sql_file(db, queryname, delim, 0, uf, errmsg, Nothing, 200, Nothing, Nothing, False, True)
        ' The count check happens before anything runs. Answering No exits with the caption
        ' already set as the return value, and the cursor is not reset.
        If queries_to_run.Count > 20 Then
            If Not MsgBox("Your script contains " & queries_to_run.Count & " statements. Do you want to run all of these?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Exit Function
            End If
        End If

        For Each stmt_from_file In queries_to_run
            'For each statement, run the query
            sql_from_file = stmt_from_file.sql
            exec_stmts_qrs = False
            curr_stmt_is_qr = False
            ' Statements recognised by isaqtcomm are passed on only when isaqtcomm_runable returns
            ' False, and they never count as a query, so they do not trigger the showmode switch
            ' below.
            If isaqtcomm(sql_from_file) Then
                If Not isaqtcomm_runable(sql_from_file) Then
                    exec_stmts_qrs = True
                End If
            Else
                ' The match is case-insensitive and only checks the start of the text, so anything
                ' else, including a statement that does not begin with select or with, stops the
                ' whole script.
                lowersql = LCase(sql_from_file)
                If lowersql.StartsWith("select") Or lowersql.StartsWith("with") Then
                    exec_stmts_qrs = True
                    curr_stmt_is_qr = True
                End If
            End If
            If exec_stmts_qrs Then
                ' The out parameter sql receives the first runnable statement before the runquery
                ' check, so a caller passing runquery False gets that statement back with an empty
                ' return value and nothing executed.
                sql = sql_from_file 'set reference parameter sql to this sql
                If Not runquery Then
                    Return ""
                End If
                ' One AQTQueryReq is shared by every statement in the file. Only its name and file
                ' time are refreshed for each statement.
                qry.queryname = queryname
                qry.querytime = FileTime(queryname)
                sql_run = sql_from_file
                do_sql_new(db, sql_run, THIS_PROC, numrows, opt.maxcol(db), xg, showmode, uf, result, threadctr, False, stat, ca, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, showing_columns, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, qry, "", export_options, True)

                ' A False uf from do_sql_new ends the loop, so no later statement in the script
                ' runs after a cancel or a failure.
                If Not uf Then
                    ' execution cancelled by the user or an error occurred
                    ' in do_sql_new so bug out here.
                    Exit For
                End If
                ' The first SELECT or WITH statement is shown in the caller's showmode. After
                ' that, "Y" always becomes "A", and "S" becomes "A" only when mult_same_window2 is
                ' on and grid_format is off. Once showmode is "A", neither test changes it again.
                If curr_stmt_is_qr Then
                    If showmode = "Y" Then
                        'after the first select stmt, any remaining select stmts...
                        'set everything that is about to be viewed (showmode=y) - except the first statement - in a new window
                        'so all but the first one display in different windows
                        showmode = "A"
                    End If
                    If showmode = "S" And opt.mult_same_window2.value = True And Not opt.grid_format(db) Then
                        'set everything viewed in a new window, except the first one to be shown
                        showmode = "A"
                    End If
                End If
            Else
                'sql is not runable
                result = "SQL not run as contains a non-Select statement"
                errmsg = result
                If showmsg Then
                    MsgBox(result, MsgBoxStyle.Exclamation)
                End If
                ' must set an error message in result create as other error message s
                Exit For
            End If
        Next
        ' A non-empty result replaces the caption as the return value and is also written to the
        ' status bar.
        If result <> "" Then
            'errors on create are shown on the status bar - ie here for a select
            'result is set in do_sql in this case but errmsg is not
            get_query_cont_xg = result
            stat.Text = result
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function
' An error here returns whatever caption had been set before it happened.
err_label:
        err_msg_simple(THIS_PROC, Err.Description, "")
    End Function
    Private Function get_query_cont_xg_old(ByRef xg As Xceed.Grid.GridControl, ByRef db As AQTDatabase, ByRef showmode As String, ByRef queryname As String, ByRef queryshortname As String, ByRef result As String, ByRef numrows As Integer, ByVal button_id As String, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As Button, ByRef showmsg As Boolean, ByVal abortbutton As System.Windows.Forms.ToolStripButton, ByVal delim As String, Optional ByRef sql As String = "", Optional ByVal runquery As Boolean = True, Optional ByRef export_options As export_options_type = Nothing) As String
        Return ""
    End Function
	Private Sub ec_copy()
		'copy highlighted text to the clipboard
        Try
            do_copy(ec.SelectedText, ToolStripStatusLabel1)
        Catch ex As Exception
            err_msg_simple("dbatnew > ec_copy: ", ex.Message, "")
        End Try
	End Sub
    Private Sub ec_copytofile()
        modUnicode.ec_copy_file(ec, AQT.dbamdi.dlgSave)
    End Sub
    Private Sub ec_print()
        ec.PrintPreview()
    End Sub
	Private Sub ec_selectall()
		'select all text in the edit control
        ec.SelectAll()
	End Sub
    ''' <summary>
    ''' The new setting is taken from the opposite of the menu item's current Checked state.
    ''' </summary>
    Private Sub ec_wordwrap()
        'toggle word wrap
        ec.WordWrap = Not mencmwrap.Checked
    End Sub
	Private Sub ec_numbers()
		'show/hide line numbers
        ec.ShowLineNumbers = Not mencmline.Checked
    End Sub
    Private Sub menepass_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menepass.Click
        AQT.dbap.ShowDialog()

    End Sub
    Private Sub menexpandr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub menfav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfav.Click

        'toggles whether favourites are displayed in the tvfav tree
        'If tvfav is currently visible, then hide it and show the explorer tree instead
        'If explorer is showing, hide it and show favourites
        'create favourites table if it does not already exist
        Try
            ' Turning favourites off leaves the other display flags unchanged. show_explorer_fav
            ' decides what is shown instead.
            fav_displayed = Not fav_displayed
            If fav_displayed Then
                explorer_displayed = False
                query_displayed = False
                objsearch_displayed = False
            End If
            show_explorer_fav(True)
            'set the menu caption here too using one proc
        Catch ex As Exception
            err_msg_simple("dbatnew > menfav_Click: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menexport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexport.Click
        Export()
    End Sub
    Private Sub Export()
        'export data to a file
        On Error GoTo err_label
        If opt.DisableExport(db) Then Exit Sub
        Dim fromquery As Boolean
        Dim rowcount As Integer = 0
        Dim y As String
        Dim err_msg As String = ""
        Dim ret As String
        Dim retcode As Short = 0
        Dim tabinfo_sql As String = ""
        Dim errmsg2 As String = ""

        fromquery = False
        ' An empty Tname means no object is selected, so nothing is exported.
        If Len(Tname) = 0 Then
            MsgBox("Select a table first")
            Exit Sub
        End If

        export_data(creator, Tname, creator_id, tname_id)

        Exit Sub
err_label:
        err_msg_simple("export", Err.Description, "")
	End Sub
    Private Sub export_data(ByVal c As String, ByVal t As String, ByVal cid As String, ByVal tid As String)

        'export data to a file
        '11/09/10- add c and t parameters
        Const THIS_PROC = "tnew>export_data"
        Dim err_msg As String
        Dim rowcount As Integer
        Dim y As String
        Dim retcode As Short
        Dim tabinfo_sql As String
        Dim errmsg2 As String
        Dim semidelim As String
        Dim qry As AQTQueryReq
        Dim export_options As export_options_type
        Dim fromquery As Boolean
        Dim uu As Boolean

        On Error GoTo err_label

        ' This check is repeated from Export because export_data can be reached without going
        ' through Export.
        If opt.DisableExport(db) Then Exit Sub

        fromquery = False
        rowcount = 0
        y = ""
        retcode = 0
        err_msg = ""
        tabinfo_sql = ""
        errmsg2 = ""
        semidelim = opt.semidelim(db)

        qry = New AQTQueryReq
        If dbug Then
            mod_trace("menexport", c, t, "", "", "", "", "", "")
        End If
        ' The saved export settings are loaded first, and then single-table scope, the database
        ' name and the schema are forced on top of them.
        export_options = New export_options_type(False)
        export_options.GetSavedOptions(False)
        export_options.export_all_tables_in_schema = False
        export_options.dbname = db.name
        export_options.schema = creator
        'need to run an export statement without a where clause
        'so the file is created even if there are no rows.
        If xgtab_objtype = "query" Then
            ' Queries are exported by running the script with showmode "FP". The returned caption,
            ' or the error result, ends up in y.
            y = get_query_cont_xg(Nothing, db, "FP", tid, t, tabinfo_sql, opt.maxrows(db), button_id, ToolStripStatusLabel1, Nothing, True, abortbutton, semidelim)
        Else
            ' A retcode of 0 means the column information could not be read. Any other value is
            ' used as the index into tabinfo for the generated SQL.
            retcode = get_colinfo(db, "", c, t, err_msg, cid, tid, ToolStripStatusLabel1, Nothing, False, False, False, "", abortbutton, False, "T", True, "", False)
            If retcode = 0 Then
                ' This gives a fallback text so the status bar is never left blank on failure.
                If colinfo_err = "" Then
                    colinfo_err = "Unable to get information on your table"
                End If
                ToolStripStatusLabel1.Text = colinfo_err
                Exit Sub
            End If
            tabinfo_sql = tabinfo(retcode).sql
            outseq = 0
            qry.has_export_stmt = False
            do_sql_new(db, tabinfo_sql, THIS_PROC, opt.maxrows(db), opt.maxcol(db), Nothing, "FP", uu, y, rowcount, False, ToolStripStatusLabel1, Nothing, Nothing, False, False, True, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, qry, "", export_options, True)

        End If
        ' The file message is shown for both query and table exports, and y then overrides the
        ' status text when it is set.
        get_data_file_msg(export_options)
        If y <> "" Then
            ToolStripStatusLabel1.Text = y
        End If

        Exit Sub
err_label:
        err_msg_simple(THIS_PROC, Err.Description, "")
    End Sub
    Private Sub menfavadd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfavadd.Click
        'launches the dbafavadd form and passses to it the current db and table
        Try
            dbafavadd.db = db
            dbafavadd.objname = fullname
            dbafavadd.creator_id = creator_id
            dbafavadd.tname_id = tname_id
            dbafavadd.tname_id2 = tname_id2
            dbafavadd.dbname = switchdb
            dbafavadd.objtype = xgtab_objtype
            dbafavadd.cannot_change_query = False
            dbafavadd.AddSchema = False

            ' When the middle grid is listing a favourites node, the object name comes from
            ' tname_id instead of fullname.
            If middle_grid_display_type = 2 Then
                dbafavadd.objname = tname_id
            End If
            dbafavadd.ShowDialog()
            ' The tree is reloaded only when favourites are on display, so the new entry appears
            ' at once.
            If fav_displayed Then
                'refresh favourites to show newly added favourite
                show_fav_tree()
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > menfavadd_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub menfavd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfavd.Click
        'delete an entry from favourites
        Dim keystr As String
        Try

            ' Both a selected tree node and a current object are required before anything is
            ' deleted.
            If tvfav.SelectedNode Is Nothing Or fullname = "" Then
                MsgBox("Select an item first")
            Else
                ' Deletion is keyed on the selected node's Name plus fullname and xgtab_objtype.
                favourites_delete_entry(db.fav_fname, "obj", tvfav.SelectedNode.Name, fullname, xgtab_objtype)
                'after deleting the node, if we are displaying objects in then
                'refresh the list in that node
                If middle_grid_display_type = 1 Then
                    favourites_show_objects_in_node_xg(db, tvfav.SelectedNode.Name, xgtab, "%", switchdb)
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > menfavd_Click: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menfavmult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfavmult.Click
        Try
            'launches the dbafavmult form and passses to it the current db
            dbafavmult.db = db
            dbafavmult.f = Me
            dbafavmult.creator = creator
            dbafavmult.creator_id = creator_id
            dbafavmult.dbname = switchdb
            ' This is True for an object search and also when the middle grid carries a schema
            ' column.
            dbafavmult.DisplayingObjSearch = (objsearch_displayed Or middle_grid_has_schema_name) 'this is really displaying all objects in a schema 
            dbafavmult.ShowDialog()
            'objsearch_displayed is also set to true in all_objects_in_schema, 
            'however we reset it when refreshing fav_tree in tnew(privs cannot only be retrieved from dba_tab_privs and user_tab_privs
            'so if we try searching for favourites for another schema, the creator filter field does not match anything and the favourites
            'tree is empty. We want to set this back to false here. 

        Catch ex As Exception
            err_msg_simple("dbatnew > menfavmult_Click: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menfavp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfavp.Click
        'launches the dbafavorg form and passses to it the current db
        Try
            dbafavorg.db = db
            dbafavorg.dbname = switchdb
            dbafavorg.ShowDialog()
        Catch ex As Exception
            err_msg_simple("dbatnew > menfavp_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub mengensource_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengensource.Click
        'Show the dbasource form which prompts the user whether to regenerate one source file only
        '(the one in the current tab), or if not, which source type to generate
        Try
            dbasource.f = Me
            dbasource.db = db
            dbasource.Show()
        Catch ex As Exception
            err_msg_simple("dbatnew > mengensource_Click: ", ex.Message, "")
        End Try


    End Sub
Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        show_help(5, Me)
    End Sub
	Private Sub menhome2_Click()
		go_home("B")
	End Sub
    Private Sub menload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menload.Click


        Try
            load_data(xgtab_objtype, creator, Tname)
        Catch ex As Exception
            err_msg_simple("dbatnew > menload_Click: ", ex.Message, "")
        End Try

        Exit Sub
    End Sub
    Private Sub load_data(ByVal obtype As String, ByVal c As String, ByVal t As String)
        Try
            ' The evaluation message only informs the user. The load window opens anyway.
            If Not IsLicensedExtended() And msgflag(4) Then
                ShowExtendedEvalMsg()
            End If
            ' For anything that is not a table type, the load window opens with no schema or table
            ' filled in.
            If is_tabletype(obtype) Then
                dbaload.setvars(db, c, t, False)
            Else
                dbaload.setvars(db, "", "", False)
            End If
            dbaload.Show()
            ActivateWindow(dbaload)
        Catch ex As Exception
            err_msg_simple("dbatnew > load_data: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menmon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menmon.Click
        Try
            ' The evaluation message does not block opening the monitor.
            If Not IsLicensedExtended() And msgflag(4) Then
                ShowExtendedEvalMsg()
            End If

            ' A new monitor form is created on every click, so several can be open at once. Each
            ' is parented to the main MDI window before it is shown.
            Dim dbamon As New admmon
            dbamon.db = db
            dbamon.dbg = db_group
            dbamon.setvars()
            dbamon.MdiParent = AQT.dbamdi
            dbamon.Show()
            dbamon.Activate()

        Catch ex As Exception
            err_msg_simple("dbatnew > menmon_Click: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menopenres_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopenres.Click
        'open a saved result file and show it
        'open saved result file

        On Error GoTo err_label
        Dim f As String
        Dim filter, title As String
        Dim initdir As String
        Dim result As String
        Dim flags As Short

        ' The initial path includes the file name aqt.grd, so the dialog opens in the export
        ' directory with that name filled in.
        initdir = opt.DefaultExportDirectory & "\" & "aqt.grd"
        filter = "All Files (*.*)|*.*|AQT Saved Results (*.grd)|*.grd"
        flags = 2
        title = "Open saved results"
        f = get_open_file_name(initdir, filter, flags, title, AQT.dbamdi.dlgOpen, "")
        ' An empty name means the dialog was cancelled.
        If f = "" Then Exit Sub

        show_saved_results(f, ToolStripStatusLabel1, False, False)
        Exit Sub
err_label:
        err_msg_simple("menopenres", Err.Description, "")
    End Sub
    Private Sub menopt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            opt_flag = "N"
            'keep a temporary set in case we cancel
            dbaoptions.start_tab = "gen"
            dbaoptions.db = db 'not needed?
            dbaoptions.ShowDialog()
            set_mon_visible()
            'If tab A sets the monitoring flag = "Y" then appears not to work for next tab. 
        Catch ex As Exception
            err_msg_simple("dbatnew > menopt_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        ' Any error raised while closing is ignored.
        On Error Resume Next
        Me.Close()
    End Sub
    Private Sub unused_menprint_Click(ByVal eventSender As System.Object)
        'Don't use this - let the current control have the print menu option
        'coded for that control only
        On Error Resume Next
        If gridclicked = "xgdata" Then
            menprintr_Click(eventSender, New System.EventArgs()) 'menprint button clicked for grid
        Else
            menprintm_Click(eventSender, New System.EventArgs())
        End If
    End Sub
	Private Sub menprintl_Click()
		'print the lbl goes with the current table
	End Sub

    Private Sub menpk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpk.Click
        dbapkuser.Tname = Tname
        dbapkuser.db = db
        dbapkuser.ShowDialog()
    End Sub

    Private Sub menprintm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprintm.Click
        ' The header row exists only for the printout and is removed afterwards, so the grid on
        ' screen is left as it was.
        grid_add_headerrow(xgtab, lblobj.Text)
        Grid_Print(xgtab)
        grid_remove_headerrow(xgtab)
    End Sub

    Private Sub menprintr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprintr.Click
        ' When the editor is showing a script, the script is printed instead of the data grid.
        If ec.Visible Then
            ec_print()
        Else
            grid_add_headerrow(xgdata, lbldet.Text)
            Grid_Print(xgdata)
            grid_remove_headerrow(xgdata)
        End If
    End Sub
End Class
