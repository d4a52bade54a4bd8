Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports System.Drawing

Partial Friend Class admsing
	Inherits System.Windows.Forms.Form
	
	'Current version is now for single object, but copied in some places from multiple (cosmetic differences) for ease
	'of comparison.
	
	'This class is for single objects - the alternative is admmulti which is for multiple objects.
	'This is also now used as a base class for the language module forms ie compiled language objects.
	
	'settingup is used to distinguish between populating via user click and via a recursive call as when colref refreshes the col grid when
	'you have selected to order by different cols - if set, inhibits various proc calls, mainly the refresh called by colref click
	Public Sub setvars(ByRef indb As AQTDatabase, ByRef action_number As Short, ByRef pass_parms() As String, ByRef passed_mode As String, ByRef otype As String, ByRef acttype As String, ByRef lmode As Boolean, ByVal right_grid As String)
		
		On Error GoTo ErrHand
		
		' While settingup is True, handlers called from here skip their refresh work.
		settingup = True
		hased = False
		db = indb
		dbg = db.db_group
		
		action_no = action_number
		objtype = otype
		
		adm = New admobj
		If adm.get_parms(db.db_group, db, action_number, True) = False Then
			MsgBox("AQT admin component cannot find the definition of object ")
			Exit Sub
		End If

		adm_get_passparms(adm, pass_parms, right_grid)
		Mode = passed_mode
		action_type = acttype
		link_mode = lmode
		If link_mode Then
			' A new linked object starts with an empty return, so Cancel gives back nothing.
			If Mode = "new" Then adm_link_return = ""
			comrun.Text = "OK"
			comexit.Text = "Cancel"
		End If
		
		comrun.Enabled = IsLicensedExtended Or link_mode
		menrun.Enabled = IsLicensedExtended Or link_mode
		
		inited = False
		
		tabind = -1
		Text = adm_set_caption_obj(db, adm, Mode)
		lbltitle.Text = adm_gen_sql_obj(db, adm.title, adm, False, False)
		lblselt.Text = "Select"
		modeindex = adm_get_modeindex(Mode)
		frame1_visible = True
		mode_readonly = False
		Select Case Mode
			Case "prop"
				mode_readonly = True
				frame1_visible = False
			Case "new"
				lblselt.Text = "Copy from"
			Case Else
		End Select
		frame1.Visible = frame1_visible
		mens.Visible = frame1_visible
		ment.Visible = frame1_visible
		
		' The drop option is offered only for new objects that have DelSQL, or when aqt_type is
		' "O" and objtype does not start with "J".
		chkdrop.Visible = (Mode = "new" And (Len(adm.DelSQL) > 0 Or (db.aqt_type = "O" And Strings.Left(objtype, 1) <> "J")))
		
		init_menu()
		init_ec(ec)
		inited = True
		
		init_context_menu(cmed)
		
		Dim b As Boolean
		
		AddHandler ec.ContextChoiceBeforeOpen, AddressOf ec_ContextChoiceBeforeOpen
		
		ec.SaveOnClose = False
		ec.ContextMenuEnabled = False
		set_undoredo()
		
		init_ts(tsed)
		
		default_toollist = "open,save,print,rownum,,cut,copy,paste,,find,findnext,replace,goto,,editfile,abort,,undo,redo,,cancel,,comment,uncomment,commb,uncommb,,format,unformat,,brak,braksel,,book,booknext,bookprev"
		toolbar_id = "adm"
		toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
		' Captions are always off on this form, whatever the stored setting says.
		showcaption = 0
		setup_toolbar_ts(tsed, toolbar_id, toollist, showcaption)
		
		setup_window()
		setup_grid_new()
		
		setup_subobjects()
		FillContextMenuFromMenu(cmed, menedit, False)
		
		setup_menu_items()
		
		resize_title()
		
		set_line_numbers()
		
		Dim s As String
		s = adm.Desc
		If Len(s) > 0 Then
			Me.txtdesc.Text = s
			txtdesc.Top = 30
		Else
			txtdesc.Text = ""
			txtdesc.Height = 0
			txtdesc.Visible = False
			' With no description, the first picture moves up into the space it left.
			pict(0).Top = txtdesc.Top
		End If
		
		' A CopyFrom starting with "*" hides the copy selector.
		b = Len(adm.CopyFrom) > 0 And Not link_mode And Strings.Left(adm.CopyFrom, 1) <> "*"
		com.Visible = b
		lblselt.Visible = b
		
		SetGridButtonsVisible(xg0_visible)
		
		populate_window_data(False, False) 'populate with the initial values depending on the mode
		Dim secobj As admsection
		If adm.sections.Count > 1 Then
			secobj = adm.sections(1)
			' For a new view whose editor already has text, the column refresh runs while
			' settingup is still True.
			If Mode = "new" And secobj.style = "view" Then
				If ec.Text <> "" Then
					Call comcolref_Click(comcolref, New System.EventArgs())
				End If
			End If
		End If
		If Mode = "new" Then
			comref.Enabled = False
		End If
		menalt.Visible = philc And Mode = "new" 'LC is not implemented for differencing
		
		settingup = False
		Exit Sub
ErrHand: 
		
		admsing_err_msg("setvars", Err.Description, "")
		
	End Sub
	
	Public Sub show_toolbar()
		'set up the toolbar with the assigned toolbar info
		toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 0)
		setup_toolbar_ts(tsed, toolbar_id, toollist, showcaption)
		
	End Sub
	
	Private Sub comindadd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comindadd.Click
		'add the selected col to the index or fk in the 2nd grid
		On Error GoTo ErrHand
		Dim rc, re As DataRow
		Dim row_ind As Integer
		Dim ri As DataRow
		rc = xgcols.CurrentRow
		If rc Is Nothing Then Exit Sub
		' A hidden row has already been added, so it can't be added twice.
		If Not rc.Visible Then Exit Sub
		row_ind = rc.Index
		re = xgindcol.DataRows.AddNew
		re.Cells.Item(0).Value = rc.Cells.Item(0).Value
		re.FitHeightToEditors = True
		' Tag keeps the source row index of the column.
		re.Tag = row_ind
		re.EndEdit()
		re = Nothing
		xg_set_last_row(xgindcol)
		ri = xgindcol.CurrentRow
		GridSetColWidth(xgindcol, opt.maxwidthSys.value, False, -1, True)
		rc.Visible = False
		Dim s As Short
		' With no Exit For, the last visible row below the added one becomes current.
		For s = row_ind + 1 To xgcols.DataRows.Count - 1
			If xgcols.DataRows(s).Visible Then
				xgcols.CurrentRow = xgcols.DataRows(s)
			End If
		Next s
		If ri IsNot Nothing And adm.sections.Count > 0 Then
			Dim secobj As admsection
			Dim sectype As String
			secobj = adm.sections.Item(1)
			sectype = secobj.style
			Select Case sectype
				Case "fk"
					row_ind = ri.Index
					' Foreign key columns pair up by position with the referenced key columns,
					' only as far as that list goes.
					If row_ind < xgindfk.DataRows.Count Then
						ri.Cells.Item(1).Value = xgindfk.DataRows(row_ind).Cells.Item(0).Value 'add same name to index
					End If
				Case "index"
				Case Else
			End Select
		End If
		Exit Sub
ErrHand: 
		err_msg_simple("cominadd", Err.Description, "")
	End Sub
	
	Private Sub comindrem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comindrem.Click
		'remove the col from the index or fk in the 2nd grid
		On Error GoTo ErrHand
		Dim rc As DataRow
		rc = xgindcol.CurrentRow
		If rc Is Nothing Then Exit Sub
		Dim colname As String
		Dim c As DataRow
		colname = rc.Cells.Item(0).Value
		'find the col name and make the row active again
		For Each c In xgcols.DataRows
			' The first row with the same name is shown again. The index row is removed even if no
			' match is found.
			If c.Cells.Item(0).Value = colname Then
				c.Visible = True
				xgcols.CurrentRow = c
				Exit For
			End If
		Next 
		rc.Remove()
		Exit Sub
ErrHand: 
		err_msg_simple("cominrem", Err.Description, "")
	End Sub

	Private Sub compk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles compk.Click
		'designing fks and now selected foreign table to refer to
		Dim dbindex As Short
		
		dbapk.db = db
		dbapk.Tname = fkname
		dbapk.called_by_data = False
		dbapk.ask_to_save_pk = False
		dbapk.auto_save_pk = False
		dbapk.ShowDialog()
		' The referenced column list is rebuilt only when the dialog was confirmed. fk_redo_grid
		' runs either way.
		If dbapk_return Then
			xgindfk.DataRows.Clear()
			If indnum(3) > 0 Then
				Dim rindex As DataRow
				For dbindex = 1 To indnum(3)
					rindex = xgindfk.DataRows.AddNew
					rindex.Cells.Item(0).Value = indname(3, dbindex)
					rindex.EndEdit()
					rindex = Nothing
				Next dbindex
				GridSetColWidth(xgindfk, opt.maxwidthSys.value, False, -1, False)
			End If
		End If
		fk_redo_grid()
	End Sub
	
	Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click
		'preview the sql statement as a query

		Dim sqlstring As String
		' Pending grid and editor edits are committed before validation, or the last typed value
		' would be missed.
		end_editing()
		set_ed_value()
		If check_data() = False Then Exit Sub
		gen_sql(True)
		If adm_sql_entries.Count = 0 Then Exit Sub
		sqlstring = adm_sql_from_array(db, False)
		msg_box(sqlstring, Me, "Generated SQL", False, True, False, False, Nothing, True, db, True, 0, (regtype <> "X"))
	End Sub

	Function check_data() As Boolean
		'checks the data to see if the entries are valid, alerts user if invalid and directs them to invalid param
		'returns true if all ok, else false
		On Error GoTo ErrHand

		Dim row_ind As Short
		Dim p As admparm
		Dim retval As String
		check_data = False
		retval = ""
		' Mandatory, numeric and grid checks run in order, and the first failure wins. row_ind
		' names the parameter to focus.
		retval = check_mandatory_obj(adm, row_ind)
		If Len(retval) > 0 Then GoTo hndl_err
		retval = check_numeric_obj(adm, row_ind)
		If Len(retval) > 0 Then GoTo hndl_err
		retval = check_grid_ok
		If Len(retval) > 0 Then GoTo hndl_err
		Return True
hndl_err:
		' ParmOK guards the index, since a grid failure may not point at any parameter.
		If adm.ParmOK(row_ind) Then
			p = adm.Parameters(row_ind)
			If (p.control IsNot Nothing) AndAlso p.control.Enabled Then p.control.Focus()
		End If
		MsgBox(retval)
		Exit Function
		
ErrHand: 
		
		admsing_err_msg("check_data", Err.Description, "")
		
	End Function
	
	Sub gen_sql(ByRef include_title As Boolean)
		Dim drop_if_exists As Boolean
		Dim create_replace As Boolean
		On Error GoTo ErrHand
		If dbug Then mod_trace("adm_gen_sql", "---------->", "Gen SQL for " & Me.Text, "", "", "", "", "", "")
		
		' adm_sql_entries is shared, so it is cleared first to stop old statements from mixing in.
		adm_sql_entries.Clear()
		If Mode = "alt" Then
			adm_gen_ddl_fromgrid_alter_obj(db, db.db_group, "", adm, include_title, False, statm, comabort)
		Else
			' The title is kept only for new, redef or link mode.
			If Mode <> "new" And Mode <> "redef" And Not link_mode Then include_title = False
			
			' Dropping first happens for redef, or for new with "Replace if Exists" checked, and
			' never in link mode.
			drop_if_exists = (Mode = "redef" Or (Mode = "new" And chkdrop.CheckState = CheckState.Checked)) And Not link_mode
			' Create-or-replace is used only when a drop was requested and the object allows it.
			create_replace = drop_if_exists And adm.UseCreateReplace
			adm_gen_ddl_fromgrid_obj(db, "", adm, include_title, drop_if_exists, False, Mode, statm, comabort, "p", 0, 0, 0, False, create_replace)
		End If
		
		If adm_sql_entries.Count = 0 Then
			If Mode = "alt" Then
				MsgBox("You haven't made any changes")
			Else
				MsgBox("There is no SQL to run")
			End If
		End If
		
		Exit Sub
ErrHand: 
		
		admsing_err_msg("gensql", Err.Description, "")
		
	End Sub
	
	Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
		settingup = True
		populate_window_data(False, False)
		settingup = False
	End Sub
	
	Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
		'run

		Dim new_col_vals_counter As Short
		Dim ok As Boolean
		Dim rowi As Integer
		Dim coli As Short
		Dim errstring As String
		Dim compile_errors As Boolean
		Dim nrows As Integer

		Dim sqlstring As String

		sqlstring = ""

		rowi = 0
		coli = 0

		errstring = ""
		ok = False

		' Properties mode is read-only, so Run only closes the window.
		If Mode = "prop" Then
			'this just exits the window
			Me.Close()
			Exit Sub
		End If

		end_editing()
		set_ed_value()
		If check_data() = False Then Exit Sub

		' Parameters are saved before the link-mode return, so they are kept in both paths.
		If adm.SaveParms <> "" Then SaveParms()

		' Link mode hands back the flattened definition and runs no SQL. check_data has still been
		' applied.
		If link_mode Then 'link: return the definition
			adm_link_return = flatten_entry_obj(adm, db, Mode)
			Me.Close()
			Exit Sub
		End If

		gen_sql(False)
		If adm_sql_entries.Count = 0 Then Exit Sub

		' Statements that start with "db2 " go through run_db2_command, not do_sql_new.
		If strLeft(adm_sql_entries(1).sql, 4) = "db2 " Then
			'adminstration sql, constructed natively but excuted as text
			'try to run this sql with the specialized db2 command
			sqlstring = adm_sql_from_array(db, True)
			run_db2_command(db, sqlstring, statm, True, "", False) 'for now
		Else
			'ok, edited gridm now to run the query
			If adm_sql_entries.Count = 1 Then
				do_sql_new(db, adm_sql_entries(1).sql, "admsing>comrun", opt.maxrows(db), opt.maxcol(db), Nothing, "N", ok, errstring, nrows, False, statm, comabort)
				compile_errors = False
				' A statement that runs but reports "compilation error" counts as a failure, so
				' the error rows can be fetched through Msg_Query.
				If ok And InStr(errstring, "compilation error") <> 0 Then
					ok = False
					compile_errors = True
				End If
				If ok Then 
					statm.Text = errstring
					adm_sql_entries(1).result = "OK"
				Else
					If adm.Msg_Query <> "" And compile_errors Then
						'lets try to get the errors from db2! I hope adding these after does not add noise
						sqlstring = adm_get_sql2(db, adm.Msg_Query)
						' The message query's parameters are the uppercased schema and object
						' name. They must be set before the query runs.
						sql_parms_value(1) = UCase(adm.Schema) : sql_parms_value(2) = UCase(adm.Tname)
						disp_colinfo_array_new(db, sqlstring, statm, comabort, False)
						If query_results_rows > 0 Then
							errmsg = errstring
							For new_col_vals_counter = 1 To query_results_rows
								rowi = Val(query_results(new_col_vals_counter, 1))
								If rowi > 0 Then
									' Reported line numbers are 1-based, and the editor and grid
									' rows are 0-based.
									rowi = rowi - 1
								End If
								coli = Val(query_results(new_col_vals_counter, 2))
								Dim came_from_grid As Boolean = False
								If new_col_vals_counter = 1 Then
									If Mode = "new" Then
										If rowi > xg1.DataRows.Count Then
											rowi = rowi - xg1.DataRows.Count - 1
										Else
											came_from_grid = True
										End If
									End If
									' A row of 0 leaves the editor cursor where it is. Only a
									' positive row selects the word at that line and column.
									If rowi > 0 Then 'not sure why this can be 0, dunno what makes cursor go to col 1 of blank row
										ec.CurrentPosition = New System.Drawing.Point(coli, rowi)
										ec.MoveRightWord()
										ec.SetSelection(coli, rowi, ec.CurrentPosition.X, rowi)
									End If
								End If
								Dim error_msg As String
								If came_from_grid Then
									' should be an xg1 error
									error_msg = "Error with parameter " & rowi & ": " & query_results(new_col_vals_counter, 3)
									ss.SelectedIndex = 1
									' Guards the grid row, because the line number comes from the
									' database and not from xg0.
									If rowi >= 0 And rowi < xg0.DataRows.Count Then xg0.CurrentRow = xg0.DataRows(rowi)
								Else
									error_msg = "Line " & rowi & " position " & coli & ": " & query_results(new_col_vals_counter, 3)
								End If
								errmsg = errmsg & vbCrLf & error_msg
							Next new_col_vals_counter
						Else
							errmsg = errstring
						End If
					Else
						errmsg = errstring
					End If
					
					'may not be enough, may have rolled - on a create
					If check_object_exists(db, errstring) Then errmsg = errstring & vbCrLf & "This indicates that your object already exists. Select ""Replace if Exists"" to replace the existing object, or exit then use the Alter button"
					
					If Len(errmsg) > 0 Then
						statm.Text = errmsg
						adm_sql_entries(1).result = errmsg
						MsgBox(errmsg)
					End If
				End If
				process_results()
			Else
				'for now, just copy/paste the approach from admmulti
				Dim db2view As New dbalog
				db2view.setvars(db, "S", Nothing, "", "", "", False, Nothing, Nothing, Me)
				db2view.loadgrid_xg(";", False, False, "", 1, adm_sql_entries, True)
				db2view.Show()
			End If
		End If
	End Sub

	Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comsel_0.Click
		'select a table
		On Error GoTo ErrHand
		Dim p As admparm
		Dim obj As System.Windows.Forms.Button
		Dim id As Short
		Dim sid As String
		Dim ptype As String
		obj = eventSender
		id = 0
		sid = ""
		ptype = ""
		' The button Tag is "id:type", and the type part overwrites the form's objtype.
		split_two(obj.Tag, ":", sid, objtype, True)
		id = Val(sid)
		If Not adm.ParmOK(id) Then Exit Sub
		p = adm.Parameters(id)
		'now based on the type open different types!
		If strLeft(p.ParmType, 3) = "obj" Then
			ptype = Mid(p.ParmType, 4)
		Else
			ptype = objtype
		End If
		If (trigger_display Or indexdisplay Or constraint_display) And objtype = "" Then ptype = "T"
		dbanewtab_tabonly = True
		dbanewtab_schemaonly = False
		dbanewtab_comfrom = "S"
		dbanewtab.db = db
		dbanewtab.dbg = dbg
		dbanewtab.title = "Select object"
		dbanewtab.set_table_list("") 'all tables in one
		dbanewtab.showdblist = False 'hide db selector - maybe this must be a third option to show on gens
		dbanewtab.allow_diffdb = False
		dbanewtab.showcopy = False
		dbanewtab_type = ptype
		dbanewtab.ShowDialog()
		' An empty name means the dialog was cancelled.
		If Len(dbanewtab_tabname) = 0 Then Exit Sub
		If Not p.control Is Nothing Then p.control.Text = dbanewtab_tabname_quoted
		If p.Special_Type = "f" Then 'foreign key
			compk.Visible = True
			compk.Left = obj.Left + obj.Width + 5
			compk.Top = obj.Top
			load_fk_collist(dbanewtab_tabname)
		End If
		' Choosing a new table invalidates the chosen columns, so the index column grid is
		' cleared.
		If p.Special_Type = "p" Or p.Special_Type = "index" Then 'populate col list and clear indcol
			load_column_list(dbanewtab_tabname, "", "")
			xgindcol.DataRows.Clear()
		End If
		Exit Sub
ErrHand: 
		err_msg_simple("comsel", Err.Description, "")
	End Sub

End Class
