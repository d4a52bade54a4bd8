' Menu handlers for the query builder window, and the routine that runs its SQL. Opening,
' reopening and saving a query file all update the same shared state: queryname, querytime,
' query_read_only, sql_modified and query_sql. The timestamp saved in querytime is later compared
' against the file by mensave_Click before it overwrites anything. Every run path goes through
' RunQuery, which picks a live connection, runs leading tool comment lines, then passes the
' comment-free SQL and an AQTQueryReq to do_sql_new. Join menu items act on selectedjoin and then
' regenerate the SQL with gensql.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Reporting
Imports AQTQueryReq = aqtdbinterface.aqtQueryReq
Imports AQTDatabase = aqtdbinterface.aqtDatabase

Partial Friend Class dbagui
	Inherits System.Windows.Forms.Form

#Region " SQL Symbol Popup List Stuff "

#End Region
#Region " Calling Stored Procedure Stuff "

#End Region


#Region " QView Button Events "

	Public Sub mencache_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencache.Click
		Dim t As dbaguitab
		Dim table As QTab
		Dim cgui As dbagui
		On Error GoTo err_renum
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		' Walks every table in the builder: columns are rebuilt and the foreign key, primary key
		' and user join flags are cleared. Tables that have a window on the diagram are then
		' reloaded into it.
		For Each table In QB.QTabs
			table.RedoCols()
			table.gotfks = False
			table.gotpks = False
			table.gotudrjoins = False
			t = table.guitab
			' A table with no guitab has no window to reload, so only its cached flags are reset.
			If Not t Is Nothing Then
				cgui = Me
				t.set_info(cgui, table)
				t.loadform()
			End If
		Next 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		statmsg.Text = "Table info has been refreshed"
		Exit Sub
err_renum: 
		err_msg_simple("cache", Err.Description, "")
	End Sub

	Public Sub mencopyc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopyc.Click
		Dim mode As String
		On Error GoTo err_copyc
		My.Computer.Clipboard.Clear()
		' A tab index above 1 copies from the current result grid; indexes 0 and 1 copy from the
		' SQL editor.
		If tc.SelectedIndex > 1 Then
			If Not current_xg Is Nothing Then
				CopyFromGrid()
			End If
		Else
			' With no selection the whole editor text is copied ("copyall"); otherwise only the
			' selected text is copied.
			If ec.SelectedText = "" Then
				mode = "copyall"
			Else
				mode = "copy"
			End If
			edit_item_clicked(Me.db, ec, mode, statmsg, comabort, Nothing, Nothing)
		End If
		Exit Sub
err_copyc: 
		MsgBox("Error copying text" & vbCrLf & Err.Description)
		Exit Sub
	End Sub

	Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
		' The help topic is 201 plus the selected tab index, so tab 2 opens topic 203.
		show_help(201 + Me.sstab.SelectedIndex, Me)
	End Sub

	Public Sub menjt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menjt_0.Click, _menjt_1.Click, _menjt_2.Click, _menjt_3.Click
		' The join type index comes from the menu item's Tag; Val returns 0 for a tag that is not
		' numeric.
		Dim index As Short = Val(eventSender.tag)
		Dim t As Short
		On Error GoTo err_menjt
		' The four items act like radio buttons. If the clicked item becomes checked, the other
		' three are cleared. If the click unchecks the current item, item 0 is checked and used
		' instead. For example, clicking an already checked item 2 leaves item 0 checked and sends
		' index 0 to jtype_tochar.
		menjt(index).Checked = Not (menjt(index).Checked)
		If menjt(index).Checked Then
			For t = 0 To 3
				If t <> index Then menjt(t).Checked = False
			Next  ' v10.2.8
		Else
			menjt(0).Checked = True
			index = 0
		End If
		If Not selectedjoin Is Nothing Then
			selectedjoin.jointype = jtype_tochar(index)
			gensql(db)
		End If
		Exit Sub
err_menjt: 
		err_msg_simple("menjt", Err.Description, "")
	End Sub

	Public Sub menopt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopt.Click
		On Error Resume Next
		' With On Error Resume Next, any failure while setting up or showing the options dialog is
		' ignored silently.
		opt_flag = "N"
		dbaoptions.start_tab = "gen"
		dbaoptions.db = db
		dbaoptions.ShowDialog()
	End Sub

	Public Sub menreopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreopen.Click
		Dim msg As String
		Dim readsql_ok As Boolean
		On Error GoTo err_reopen
		msg = ""
		' Reopen needs a file name. It reads the file from disk again, so unsaved edits in the
		' builder are replaced.
		If queryname = "" Then Exit Sub
		query_read(queryname, False, msg, readsql_ok, False, Nothing)
		If readsql_ok Then
			setgui(db, msg, 0, Nothing, False)
			' After a good read, the editor text becomes the unmodified baseline. The file's
			' timestamp is stored so mensave_Click can tell if the file changed on disk since
			' then.
			sql_modified = False
			query_sql = ec.Text
			querytime = FileDateTimeS(queryname)
			set_caption()
		End If
		Exit Sub
err_reopen: 
		err_msg_simple("gui_reopen", Err.Description, "")
	End Sub

	Public Sub menresults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menresults.Click
		On Error Resume Next
		If Not dbadata_form Is Nothing Then dbadata_form.Activate()
	End Sub

	Public Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
		' Runs the editor text, in select mode "S", against the window's run database with the
		' current query name and time.
		RunQuery(ec.Text, rundb, "S", queryname, querytime, Nothing)
	End Sub

	Private Sub RunQuery(ByVal sqlline As String, ByVal rundb As AQTDatabase, ByVal runmode As String, ByVal pass_queryname As String, ByVal pass_querytime As String, Optional ByVal DisplayGrid As GridControl = Nothing)
		Dim rowcount As Integer
		Dim db_closed As Boolean
		Dim commit As Boolean
		Dim elap As String
		Dim errmsg As String
		Dim export_options As export_options_type = Nothing
		Dim ThisProc As String = "qb>RunQuery"
		Dim maxrows As Integer
		Dim req As AQTQueryReq
		Dim dboob As AQTDatabase
		Dim commline As String
		Dim commlines As Collection
		Dim t As String
		On Error GoTo err_renum
		commit = False
		elap = "" : errmsg = ""
		' last_xg is cleared first, so a value found after do_sql_new returns shows that this run
		' created a grid.
		last_xg = Nothing
		' make sure we have a database
		If rundb Is Nothing Then rundb = db
		' When the chosen connection has been closed, it is looked up again by rundb_dbname.
		' GetDBWithName is called once per open database with the same name, so the last call
		' decides the result. If no databases are open, rundb keeps the closed connection, and the
		' check below still catches it.
		If rundb.dbobj Is Nothing Then
			For Each dboob In Databases.Databases
				rundb = Databases.GetDBWithName(rundb_dbname)
			Next  ' v10.2.5
			If rundb Is Nothing Then
				db_closed = True
			ElseIf rundb.dbobj Is Nothing Then 
				db_closed = True
			End If
			If db_closed Then
				MsgBox("Cannot run the query as the database connection has been closed")
				Exit Sub
			End If
		End If
		' Statement types other than "S" and "W" need confirmation, and answering No cancels the
		' run.
		If QB.StmtType <> "S" And QB.StmtType <> "W" Then
			If MsgBox("You are about to run a non-Select statement. Do you want this to go ahead?" & vbCrLf & "Note: you can change your statement type in Options->Statement Type.", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		End If
		' Ends any edit still open in the column grid before the run reads the query.
		grid_end_edit(xgcols)
		maxrows = GetMaxRows(rundb)
		req = New AQTQueryReq
		req.qb_window = Me
		req.show_parms_dialog = True
		' Leading comment lines that isaqtcomm recognises are run first, one by one, through the
		' same do_sql_new call. This happens before the request is given the query name, grid and
		' full SQL.
		If Not sql_syntax Then
			commline = get_start_comments(db, sqlline)
			commlines = splitup_line_coll(commline, vbCrLf, True, False, False, "", False, False, False, False, False, False, False, False)
			For Each commline In commlines
				If isaqtcomm(commline) Then
					do_sql_new(rundb, commline, ThisProc, maxrows, opt.maxcol(rundb), Nothing, runmode, commit, errmsg, rowcount, False, statmsg, comabort, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, req, "", Nothing, True)
				End If
			Next 
		End If
		outseq = 0
		' Run mode "X" makes this a syntax check. The flag is passed to the main do_sql_new call
		' and reset to False after it.
		sql_syntax = runmode = "X"
		SQLHistory.runfrom = "Query Builder"
		req.queryname = pass_queryname
		req.querytime = pass_querytime
		req.DisplayGrid = DisplayGrid
		' FullSQL keeps the original text with its comments, while the SQL actually sent is the
		' text after remove_comments.
		req.FullSQL = sqlline
		' The parameters dialog is shown unless chkcomm is checked; the earlier comment-line runs
		' always had it enabled.
		req.show_parms_dialog = Not chkcomm.Checked
		sqlline = remove_comments(sqlline, False)
		do_sql_new(rundb, sqlline, ThisProc, maxrows, opt.maxcol(rundb), Nothing, runmode, commit, errmsg, rowcount, False, statmsg, comabort, Nothing, False, sql_syntax, True, False, True, Nothing, Nothing, False, False, 1, False, 1, opt.hist_inc_gui(rundb), False, False, False, True, False, False, False, Me, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, req, "", export_options, True)

		If Not current_xg Is Nothing Then
			' Attaches the column header mouse handlers to each cell of the current grid's column
			' manager row, so the new grid gets them.
			For Each gridCell As Cell In grid_get_column_manager_row(current_xg).Cells
				AddHandler gridCell.MouseDown, AddressOf ColumnManagerRow1_MouseDown
				AddHandler gridCell.MouseUp, AddressOf ColumnManagerRow1_MouseUp
			Next gridCell
		End If

		If Not last_xg Is Nothing Then
			If Not qbsess Is Nothing Then
				' The new grid is saved to the session only when this window has a session open.
				Call SessionSaveGrid(last_tab_created, qbsess, True)
			End If
		End If
		' The elapsed time is formatted with two decimals, so 1.234 seconds is shown as "1.23"
		' after the error or status text.
		elap = req.elap.ToString("F2")
		' Run mode "FP" reports the data file written, using the export options filled in by
		' do_sql_new.
		If runmode = "FP" Then get_data_file_msg(export_options)
		If elap = "" Then
			statmsg.Text = errmsg
		Else
			statmsg.Text = errmsg & " (" & elap & " secs)"
		End If
		sql_syntax = False

		' save the sql file if need to
		If opt.autosave(rundb) And commit And pass_queryname <> "" Then
			t = ec.Text
			sql_query_save(pass_queryname, t, False)
		End If
		Exit Sub
err_renum: 
		err_msg_simple(ThisProc, Err.Description, "")
	End Sub

	Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
		Dim savesql As String
		On Error GoTo err_save
		' A query with no name, or one that is read-only, skips to Save As.
		If Len(queryname) = 0 Or query_read_only Then
			' file is read only
		Else
			' has the file been saved?
			If Not SameTime(queryname, querytime) Then
				' Save warning
				query_save_warning()
			Else
				' Save writes SQL regenerated from the builder model, whereas Save As writes the
				' tab positions followed by the editor text.
				savesql = QBall.GenSQL(db, Qopt, 0, 0, 0)
				sql_query_save(queryname, savesql, True) ' keep status quiet
				Exit Sub
			End If
		End If
		' new file
		mensaveas_Click(mensaveas, New System.EventArgs())
		Exit Sub
err_save: 
		err_msg_simple("gui_save", Err.Description, "")
	End Sub

	Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
		On Error Resume Next
		Me.Close()
	End Sub

	Public Sub menconn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menconn.Click
		dbamdi.database_connect(Nothing, False, False)
	End Sub

	Public Sub menjoindel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menjoindel.Click
		Dim join As QJoin
		On Error GoTo err_joindel

		If selectedjoin Is Nothing Then Exit Sub

		' The join is kept in a local variable so it can still be deleted after
		' reset_selected_join has run.
		join = selectedjoin
		Call reset_selected_join()

		' After deleting, the join list, the generated SQL and the diagram are rebuilt in that
		' order.
		QB.DeleteJoin(join)
		Call build_joinlist()
		gensql(db)
		do_repaint()
		Exit Sub
err_joindel: 
		err_msg_simple("joindel", Err.Description, "")
	End Sub

	Public Sub menjoindet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menjoindet.Click
		On Error GoTo err_joindet
		If selectedjoin Is Nothing Then
			emsg("menjoindet")
			Exit Sub
		End If
		' Opens the join dialog in mode "m" for the selected join. The list and SQL are rebuilt
		' only if the dialog sets dbajoin_return.
		dbajoin.joinmode = "m"
		dbajoin.QB = QB
		dbajoin.passjoin = selectedjoin
		dbajoin.fgui = Me
		dbajoin.db = db

		dbajoin.ShowDialog()
		If Not dbajoin_return Then Exit Sub

		build_joinlist()
		reset_selected_join()
		gensql(db)
		Exit Sub
err_joindet: 
		err_msg_simple("joindet", Err.Description, "")
	End Sub

	Public Sub mennew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennew.Click
		Dim n As Short,
			newgui As dbagui,
			nexgui As dbagui,
			lastdbagui As Short,
			t As Short
		On Error GoTo err_new
		' New windows need a licence; otherwise the unreg message is shown and nothing opens.
		If Not IsLicensed() Then
			MsgBox(unreg)
			Exit Sub
		End If
		window_savepos_simple(Me, 2, 7, False, 0, 0)
		newgui = New dbagui
		newgui.db = db
		newgui.dbname = dbname
		' Finds the highest dbagui_num among open builder windows, and the new window gets one
		' more. With windows 1 and 3 open, the new one is 4, so gaps are not reused.
		For n = 0 To My.Application.OpenForms.Count - 1
			If My.Application.OpenForms(n).Name = "dbagui" Then
				nexgui = CType(My.Application.OpenForms(n), dbagui)
				t = nexgui.dbagui_num
				If t > lastdbagui Then lastdbagui = t
			End If
		Next
		newgui.dbagui_num = lastdbagui + 1
		newgui.viewowner = ""
		' The new window starts with this window's tab positions followed by its editor text.
		newgui.setgui(db, get_tabpos(False) & ec.Text, 0, Nothing, False)
		newgui.Show()
		newgui.Activate()
		Exit Sub
err_new: 
		err_msg_simple("mennew", Err.Description, "")
	End Sub

	Public Sub mennewtab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennewtab.Click
		' Records the current query tab number before add_table uses it.
		newtab_querytabnum = querytabnum
		add_table("I", True)
	End Sub

	Public Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click
		Dim sr As Boolean
		Dim msg As String,
			filter As String
		On Error GoTo err_open
		msg = ""
		' If check_file_save returns True, the open is cancelled.
		If check_file_save() Then Exit Sub
		dbasave_fname = queryname
		filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
		' The file is chosen in one of three ways: the Document Locator interface, the standard
		' open dialog, or the program's own dbasave form in read mode "R".
		If opt.DLEnableInterface.value Then
			' Document Locator interface
			dbasave_fname = DLShowOpenDialog(filter, 1, False, errmsg)
			If errmsg <> "" Then MsgBox(errmsg)
			If dbasave_fname = "" Then Exit Sub
		ElseIf opt.dialog(db) Then 
			dlgOpen.Filter = filter
			dlgOpen.FileName = dbasave_fname
			dlgOpen.FilterIndex = 1
			If dlgOpen.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
			dlgSave.FileName = dlgOpen.FileName
			dbasave_fname = dlgOpen.FileName
		Else
			dbasave.smode = "R"
			dbasave.db = db
			dbasave.ShowDialog()
			If Not dbasave_ok Then Exit Sub
			' reset readonly flag
			query_read_only = False
		End If
		' Only a good read changes the window. It sets the name, enables Reopen, loads the text,
		' and stores the timestamp and read-only attribute that later saves check.
		query_read(dbasave_fname, True, msg, sr, False, Nothing)
		If sr Then
			queryname = dbasave_fname
			menreopen.Enabled = True
			ec.Text = msg
			setgui(db, msg, 0, Nothing, False)
			sql_modified = False
			query_sql = ec.Text
			querytime = FileDateTimeS(queryname)
			query_read_only = FileReadOnly(queryname)
			set_caption()
		End If
		Exit Sub
err_open: 
		err_msg_simple("gui_open", Err.Description, "")
	End Sub

	Public Sub menremem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menremem.Click
		sql_save_join(db, selectedjoin)
		reset_selected_join()
	End Sub

	Public Sub mensaveas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensaveas.Click
		Dim filter As String
		Dim sr As Boolean
		On Error GoTo err_saveas
		dbasave_fname = queryname
		' When the text contains no CRLF at all, each bare LF is replaced by CRLF, so "a" LF "b"
		' becomes "a" CRLF "b". Text that already has a CRLF is left as it is.
		savesql = get_tabpos(False) & ec.Text  ' v8.0.3c
		If InStr(savesql, vbCrLf) = 0 Then savesql = Replace(savesql, Chr(10), vbCrLf)
		filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
		If opt.DLEnableInterface.value Then
			' Document Locator interface
			dbasave_fname = DLShowOpenDialog(filter, 1, False, errmsg)
			If errmsg <> "" Then MsgBox(errmsg)
			If dbasave_fname = "" Then Exit Sub
		ElseIf opt.dialog(db) Then 
			dlgSave.Filter = filter
			dlgSave.FileName = dbasave_fname
			dlgSave.FilterIndex = 1
			If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				dlgOpen.FileName = dlgSave.FileName
				dbasave_fname = dlgOpen.FileName
			Else
				Exit Sub
			End If
		Else
			' The dbasave form is used in mode "S" here, not the read mode "R" used by Open.
			dbasave.smode = "S"
			dbasave.db = db
			dbasave.ShowDialog()
			If Not dbasave_ok Then Exit Sub
		End If
		' CanSaveQuery can stop the save before anything is written.
		If Not CanSaveQuery(dbasave_fname, True) Then Exit Sub
		If query_save(dbasave_fname, querytime, savesql, False, True, False, sr) Then
			' The name, caption and save message change only when the file name differs from the
			' current one.
			If queryname <> dbasave_fname Then
				queryname = dbasave_fname
				menreopen.Enabled = True
				set_caption()
				save_msg(dbasave_fname, sr)
			End If
		End If
		' querytime is refreshed from the target file even when query_save returned False.
		querytime = FileDateTimeS(dbasave_fname)
		query_read_only = False
		Exit Sub
err_saveas: 
		err_msg_simple("gui_saveas", Err.Description, "")
	End Sub

	Public Sub mensql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensql.Click
		Dim newsql, passsql, tablist As String
		Dim t As QTab
		On Error GoTo err_sql
		newsql = QBall.GenSQL(db, Qopt, 0, 0, 0)
		passsql = get_tabpos(False) & parms_sql() & newsql
		tablist = ""
		' Only the first table's quoted name is passed, because the loop exits after one pass.
		For Each t In QB.QTabs
			tablist = t.tabname_quoted
			Exit For
		Next
		' The SQL editor form is created again if it was never made or has been disposed.
		If dbasql_form Is Nothing Then
			dbasql_form = dbamdi.getsqlform(False, True)
		Else
			If dbasql_form.IsDisposed Then dbasql_form = dbamdi.getsqlform(False, True)
		End If
		If dbasql_form.check_file_save() Then Exit Sub
		' When this window's database is no longer active, the SQL is still handed over but with
		' no database, and the user is told.
		If Not dbsactive Then
			Call dbasql_form.setvars(passsql, Nothing, tablist, "", "", queryname, querytime, False, True, True, 0, False, True)
			MsgBox("Note: cannot switch to database " & dbname & " as this is no longer active")
		Else
			Call dbasql_form.setvars(passsql, db, tablist, "", "", queryname, querytime, False, True, True, 0, False, True)
		End If
		dbasql_form.query_read_only = query_read_only  ' v11.0.2
		dbasql_form.ed_goto_endline()
		dbasql_form.Show()
		dbasql_form.Activate()
		Exit Sub
err_sql: 
		err_msg_simple("mensql", Err.Description, "")
	End Sub

	Public Sub mensqlp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensqlp.Click
		Dim clipcont As String
		On Error GoTo err_replace
		If dbasql_form Is Nothing OrElse dbasql_form.IsDisposed Then dbasql_form = dbamdi.getsqlform(False, True)
		' Pasting goes through the clipboard. The current clipboard text is kept, replaced with
		' the editor text, pasted at the SQL editor's caret, and then restored.
		clipcont = My.Computer.Clipboard.GetText()
		My.Computer.Clipboard.Clear()
		My.Computer.Clipboard.SetText(ec.Text)
		dbasql_form.ec.Paste()
		My.Computer.Clipboard.Clear()
		My.Computer.Clipboard.SetText(clipcont)
		dbasql_form.Show()
		dbasql_form.Activate()

		Exit Sub
err_replace: 
		err_msg_simple("gui_replace", Err.Description, "")
	End Sub

	Public Sub mentabadd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentabadd.Click
		On Error Resume Next
		add_table("I", False)
	End Sub

	Public Sub mentabrel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentabrel.Click, menaddr.Click
		add_related_tables()
	End Sub

	Public Sub mentabtype_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentabtype.Click, mentabe.Click
		Dim newtname As String,
			sr As Short,
			fulltname, schemaname, tabnm, dbname_pre, dbname As String
		On Error GoTo err_ent
		newtname = "" : sr = 0
		fulltname = ""
		schemaname = "" : tabnm = ""
		dbname_pre = "" : dbname = ""
		' A blank entry or a cancelled input box gives an empty name after Trim and ends the
		' command.
		newtname = InputBox("Name of the table to be added to the query")
		newtname = Trim(newtname)
		If newtname = "" Then Exit Sub
		' The typed name is split into database prefix, schema and table, then rebuilt as a full
		' name for the column lookup.
		split_tabname(db, newtname, dbname_pre, schemaname, False, tabnm, dbname)
		fulltname = get_tabname(db, dbname_pre, schemaname, True, tabnm, False, False, dbname)
		' check table name is OK
		sr = get_colinfo(db, fulltname, dbname_pre, schemaname, tabnm, "", "", statmsg, comabort, False, False, False, "", Nothing, False, "T", True, dbname, False)
		' get_colinfo returns an index into tabinfo. Either 0 or a table with no columns means the
		' table was not found, and colinfo_err gives the reason.
		If sr = 0 Or tabinfo(sr).cols.Count = 0 Then
			MsgBox("Cannot find table " & newtname & vbCrLf & colinfo_err)
			Exit Sub
		End If
		sql_newtab = QB.AddTable(db, dbname, tabnm, dbname_pre, schemaname, "", False, True)  ' v8.0.5d passed dbname_pre,schemaname
		newtab(sql_newtab, db, 0, False)
		Exit Sub
err_ent: 
		err_msg_simple("entertab", Err.Description, "")
	End Sub

	Private Sub mentbcap_Click()
		' Toggles the toolbar captions and redraws the toolbar straight away.
		showcaption = Not showcaption
		show_toolbar()
	End Sub

	Public Sub mentbcust_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentbcust.Click
		' The toolbar is redrawn only when the customise dialog returns True.
		If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
			show_toolbar()
		End If
	End Sub

	Public Sub mentiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Opens the window arrangement dialog in "tile" mode with this form as its target.
		dbawin.f = Me
		dbawin.Mode = "tile"
		dbawin.ShowDialog()
	End Sub

#End Region


End Class
