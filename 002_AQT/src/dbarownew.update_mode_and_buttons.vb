' Drives a form for editing one row of a database table. It switches the form into update mode,
' offers candidate values for a column through a per-row combo box editor, moves between the
' grid's visible rows, and builds and runs INSERT, UPDATE or DELETE statements. The form-level
' upmode value ("I"/"N", "U", "D" or "*") decides which of do_insert, do_update or do_delete fills
' dosql and dosql_parms. Preview hands those strings to a dialog, while comupd_Click executes
' them. The navigation handlers share rowno, the Index of the loaded row; they pick a neighbour
' from xgdata's sorted rows and reload it through get_row_new.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Editors
Imports Xceed.Utils.Collections
Partial Friend Class dbarownew
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shows the transaction menu and update buttons and sets the hint text. For update or delete
	''' modes it then loads the primary keys and applies them to the key columns. If the form is in
	''' display mode, it switches back with change_disp_nondisp.
	''' </summary>
	Private Sub setup_update_mode()
		Try
			menTran.Visible = True
			
			setup_buttons(True)
			statupd.Text = "Click on HINT for pointers on how to use this window"
			
			' Only update ("U") and delete ("D") load primary keys; the insert modes skip this
			' step.
			If upmode = "U" Or upmode = "D" Then
				get_pks()
				set_pk_cols()
			End If
			
			If display_mode Then change_disp_nondisp()
			
		Catch ex As Exception
			err_msg_simple("dbarow2 > setup_update_mode: ", ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Builds a collection of candidate values for the column described by the current grid row,
	''' then installs it as a combo editor. lstvaltype picks the source: "V" gives the column's own
	''' values, or the referenced key column's values when foreign keys are enabled and one is
	''' found; "X" gives the extended value list; "C" gives constants for the column's type. Lists
	''' from the "V" source are capped at 500 entries.
	''' </summary>
	Private Sub show_listvals()
		
		
		
		
		' Any runtime error jumps to err_ and is reported under the "show_listvals" label.
		On Error GoTo err_
		
		Dim dr As DataRow
		Dim cinfo As aqtdbinterface.aqtcolinfo
		Dim coll As Collection = Nothing
		
		
		If xg.CurrentRow Is Nothing Then
			Exit Sub
		End If
		
		dr = xg.CurrentRow
		
		
		' Each grid row carries the description of one table column in its Tag. Rows without one,
		' such as any non-column row, are ignored.
		If Not TypeOf dr.Tag Is aqtdbinterface.aqtcolinfo Then
			
			Exit Sub
		End If
		
		
		
		
		cinfo = dr.Tag
		
		'this will strip off any table prefix name
		Dim colname As String
		colname = get_actual_colname(db, xgdata, cinfo)
		
		Dim stype As String
		stype = col_type(db.db_group, cinfo.coltype, False)
		
		If lstvaltype Is Nothing Then Exit Sub
		
		Select Case lstvaltype
			Case "V"
				
				' Uses the table object from the query-builder column when there is one. Otherwise
				' it builds it from the quoted table name through a new aqtQB. tab and qb are form
				' fields, so a table found on an earlier call is kept and not rebuilt.
				If opt.UseFKsInTableEdit(db) Then
					
					Dim Col As QCol
					If cinfo.QBCol IsNot Nothing Then
						Col = cinfo.QBCol
						If Col.TabCol IsNot Nothing Then
							tab = Col.TabCol.Tab
						End If
					End If
					
					Dim pk_col As String
					Dim pk_tab As String
					pk_col = ""
					pk_tab = ""
					If tab Is Nothing Then
						qb = New aqtQB
						tab = qb.AddTable(db, dbarow_tabname_quoted)
					End If
					GetFKForColumn(db, tab, colname, pk_tab, pk_col)
					' When GetFKForColumn fills pk_tab, values come from the parent table's key
					' column pk_col. Otherwise the code falls through and lists this column's own
					' values.
					If pk_tab <> "" Then
						coll = get_vals_coll(db, pk_col, statupd, comabort, pk_tab, , 500, stype, Nothing, False, Nothing, , True, colname)
						GoTo jump_to_next
					End If
				End If
				
				coll = get_vals_coll(db, colname, statupd, comabort, dbarow_tabname_quoted, , 500, stype)
				
				GoTo jump_to_next
				
			Case "X"
				
				coll = get_vals_extended_coll(db, colname, statupd, comabort, dbarow_tabname_quoted, Me, stype)
				GoTo jump_to_next
			' build_constants_coll is keyed by stype, the type name that col_type returned above.
			Case "C"
				'lookup the type of the column so we can get the constants
				
				coll = build_constants_coll(db, stype, False)
		End Select
' If lstvaltype matches no case, coll stays Nothing and load_grid_combo installs no editor. The
' edit-mode step below still runs.
jump_to_next: 
		load_grid_combo(dr, coll)
		
		' No edit mode is entered while the grid is loading. For a cell that is already being
		' edited, it leaves edit mode (committing the value) and re-enters so the newly installed
		' editor is the one activated.
		If Gridloading = False Then
			If Not xg.CurrentCell.IsBeingEdited Then
				' Put the cell in Edit mode only if it is not already
				xg.CurrentCell.EnterEdit()
			Else
				xg.CurrentCell.LeaveEdit(True)
				xg.CurrentCell.EnterEdit()
			End If
		End If
		
		' Stores the collection in cell 0's Tag and replaces any earlier value there, even when
		' coll is Nothing.
		dr.Cells(0).Tag = coll
		
		Exit Sub
err_: 
		err_msg_simple("show_listvals", Err.Description)
	End Sub
	''' <summary>
	''' Returns at once when coll is Nothing and leaves the existing editor in place. Otherwise it
	''' builds a fresh WinComboBox holding every string in coll and wraps it in a ComboBoxEditor on
	''' the fifth cell. It then hooks the activate and deactivate handlers and makes that cell
	''' current. An item that is not a String throws, and err_msg_debug reports it.
	''' </summary>
	Private Sub load_grid_combo(ByVal dr As DataRow, ByVal coll As Collection)
		Try
			If coll Is Nothing Then Exit Sub
			ComboBox = New Xceed.Editors.WinComboBox()
			'build the combobox
			ComboBox.Items.Clear()
			dr.FitHeightToEditors = True
			
			For Each s As String In coll
				
				ComboBox.Items.Add(s)
			Next
			
			dr.Cells(4).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(ComboBox)
			' The deactivating handler resets the cell's editor manager, so this combo editor
			' lasts for one edit session only.
			AddHandler dr.Cells(4).CellEditorManager.ActivatingControl, New CellEditorEventHandler(AddressOf CellEditorManager_ActivatingControl)
			AddHandler dr.Cells(4).CellEditorManager.DeactivatingControl, New CellEditorEventHandler(AddressOf CellEditorManager_DeactivatingControl)
			
			ComboBox.Width = xg.Columns(4).Width
			xg.CurrentCell = dr.Cells(4)
		Catch ex As Exception
			err_msg_debug("load_grid_combo", ex.Message)
		End Try
		
	End Sub
	
	''' <summary>
	''' Follows the same steps as show_listvals, except that it fills ComboBox directly with the
	''' *_xg and get_vals_extended helpers and caps value lists at 200. It installs the editor even
	''' when lstvaltype matches no case, and it never writes cell 0's Tag.
	''' </summary>
	Private Sub show_listvals_old()
		
		
		
		
		On Error GoTo err_
		
		Dim dr As DataRow
		Dim cinfo As aqtdbinterface.aqtcolinfo
		
		
		If xg.CurrentRow Is Nothing Then
			Exit Sub
		End If
		
		dr = xg.CurrentRow
		
		
		If Not TypeOf dr.Tag Is aqtdbinterface.aqtcolinfo Then
			
			Exit Sub
		End If
		
		
		
		
		cinfo = dr.Tag
		dr.FitHeightToEditors = True
		
		ComboBox = New Xceed.Editors.WinComboBox()
		'build the combobox
		ComboBox.Items.Clear()
		
		'this will strip off any table prefix name
		Dim colname As String
		colname = get_actual_colname(db, xgdata, cinfo)
		
		Dim stype As String
		stype = col_type(db.db_group, cinfo.coltype, False)
		
		If lstvaltype Is Nothing Then Exit Sub
		Select Case lstvaltype
			Case "V"
				
				If opt.UseFKsInTableEdit(db) Then
					
					Dim Col As QCol
					If cinfo.QBCol IsNot Nothing Then
						Col = cinfo.QBCol
						If Col.TabCol IsNot Nothing Then
							tab = Col.TabCol.Tab
						End If
					End If
					
					Dim pk_col As String
					Dim pk_tab As String
					pk_col = ""
					pk_tab = ""
					If tab Is Nothing Then
						qb = New aqtQB
						tab = qb.AddTable(db, dbarow_tabname_quoted)
					End If
					GetFKForColumn(db, tab, colname, pk_tab, pk_col)
					If pk_tab <> "" Then
						get_vals_xg(db, pk_col, ComboBox, statupd, comabort, pk_tab, , 200, stype, Nothing, True, colname)
						GoTo jump_to_next
					End If
				End If
				
				get_vals_xg(db, colname, ComboBox, statupd, comabort, dbarow_tabname_quoted, , 200, stype)
				
				GoTo jump_to_next
				
			Case "X"
				
				get_vals_extended(db, colname, CType(Nothing, ListBox), statupd, comabort, dbarow_tabname_quoted, Me, ComboBox, stype)
				GoTo jump_to_next
			Case "C"
				'lookup the type of the column so we can get the constants
				
				build_constants_xg(db, ComboBox, colname, False)
		End Select
jump_to_next: 
		
		
		
		
		dr.Cells(4).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(ComboBox)
		AddHandler dr.Cells(4).CellEditorManager.ActivatingControl, New CellEditorEventHandler(AddressOf CellEditorManager_ActivatingControl)
		AddHandler dr.Cells(4).CellEditorManager.DeactivatingControl, New CellEditorEventHandler(AddressOf CellEditorManager_DeactivatingControl)
		
		ComboBox.Width = xg.Columns(4).Width
		xg.CurrentCell = dr.Cells(4)
		
		If Gridloading = False Then
			If Not xg.CurrentCell.IsBeingEdited Then
				' Put the cell in Edit mode only if it is not already
				xg.CurrentCell.EnterEdit()
			Else
				xg.CurrentCell.LeaveEdit(True)
				xg.CurrentCell.EnterEdit()
			End If
		End If
		
		
		Exit Sub
err_: 
		err_msg_simple("show_listvals", Err.Description)
	End Sub

	''' <summary>
	''' Detaches editor_TextChanged from a combo editor's SelectedValueChanged event. It then resets
	''' the cell's editor manager, which removes the per-row combo editor that load_grid_combo
	''' installed.
	''' </summary>
	Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
		If TypeOf e.Control Is Xceed.Editors.WinComboBox Then
			Dim editor As Xceed.Editors.WinComboBox = CType(e.Control, Xceed.Editors.WinComboBox)
			RemoveHandler editor.SelectedValueChanged, AddressOf editor_TextChanged
		End If
		e.Cell.ResetCellEditorManager()
	End Sub
	''' <summary>
	''' The cast throws when the control is not a WinTextBox; that error is caught and reported
	''' instead of unhooking anything.
	''' </summary>
	Private Sub CellEditorManager_DeactivatingTextControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
		Try
			Dim editor As Xceed.Editors.WinTextBox = CType(e.Control, Xceed.Editors.WinTextBox)
			RemoveHandler editor.TextBoxArea.TextChanged, AddressOf editor_TextChanged
		Catch ex As Exception
			err_msg_simple("dbarow2 > " & "CellEditorManager_DeactivatingTextControl: ", ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Applies quoting only when it is already on. Turning it off and back on with do_quote_strings
	''' re-quotes values under the date checkbox's new state.
	''' </summary>
	Private Sub chktdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktdate.CheckStateChanged
		If quotestrings Then
			quotestrings = False
			do_quote_strings()
			quotestrings = True
			do_quote_strings()
		End If
	End Sub
	Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
		' Raises the form's abort flag. comabort is also passed to the value-list and SQL
		' routines.
		abort = True
	End Sub
	Private Sub comcheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcheck.Click
		' Without a resolved table name there is nothing to check against.
		If dbarow_tabname_quoted = "" Then
			MsgBox("Sorry, unable to determine the name of the table you are changing.")
			Exit Sub
		End If
		do_update_check()
	End Sub
	Private Sub comclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclose.Click
		Me.Close()
	End Sub
	Private Sub comex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comex_5.Click, _comex_4.Click, _comex_3.Click, _comex_2.Click, _comex_1.Click, _comex_0.Click
		
		' Each of the six shortcut buttons holds a number in its Tag that picks the menu handler
		' to reuse. For example, tag "2" runs menvals_Click as if _menvals_2 had been chosen. Val
		' turns a blank or non-numeric tag into 0, which runs the extended-edit menu.
		Select Case CShort(Val(eventSender.tag))
			Case 0
				menextend_Click(menextend, New System.EventArgs())
			Case 1
				menvals_Click(_menvals_0, New System.EventArgs())
			Case 2
				menvals_Click(_menvals_2, New System.EventArgs())
			Case 3
				menfile_Click(menfile, New System.EventArgs())
			Case 4
				mendate_Click(mendate, New System.EventArgs())
			Case 5
				menvals_Click(_menvals_1, New System.EventArgs())
		End Select
	End Sub
	Private Sub comhow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhow.Click
		
		Try
			
			Dim dummy As String
			' The insert help is the default text. "U" and "D" replace it entirely, and every mode
			' except "D" gets the F2 and F3 key hints appended.
			dummy = "By default, your INSERT statement will include all columns in the table." & vbNewLine
			dummy = dummy & "If you want to exclude a column from the INSERT (so it picks up the default) un-select the INCLUDE check box."
			
			Select Case upmode
				Case "U"
					dummy = "To update some rows you must: " & vbNewLine
					dummy = dummy & "a) indicate what ROWS you want updated by clicking the WHERE check box" & vbNewLine
					dummy = dummy & "b) indicate what COLUMNS you want updated by clicking the UPD check box"
				Case "D"
					dummy = "You must indicate which rows you want deleted by clicking the WHERE check box."
			End Select
			
			If upmode <> "D" Then
				dummy = dummy & vbNewLine & vbNewLine & "Hitting F2 will take you into Extended Edit for the column." & vbNewLine
				dummy = dummy & "Hitting F3 will show you the values for the column."
			End If
			
			MsgBox(dummy)
			
			
			Exit Sub
		Catch ex As Exception
			err_msg_simple("dbarow2 > " & "comhow_Click: ", ex.Message)
		End Try
	End Sub
	
	''' <summary>
	''' Walks the sorted rows until it passes the visible DataRow whose Index equals rowno, then
	''' loads the next visible DataRow. For example, with sorted indexes 5, 2, 9 and rowno 2, rowno
	''' becomes 9. If rowno is the last row or is not found, goto_lastrow loads the last visible
	''' row. Errors end the handler without a message.
	''' </summary>
	Private Sub comnext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnext.Click
		
		
		
		
		On Error GoTo err_
		If check_dbadata_active = False Then Exit Sub
		
		If xgdata Is Nothing Then
			Exit Sub
		End If
		
		Dim found_id As Boolean
		Dim sort_coll As ReadOnlyDataRowList
		sort_coll = xgdata.GetSortedDataRows(True)
		
		found_id = False
		For Each dr As DataRow In sort_coll
			
			' This test runs before the match test, so the matched row itself is never the one
			' chosen.
			If found_id Then
				If dr.Visible And TypeOf dr Is Xceed.Grid.DataRow Then
					'OK, lets do a requery
					rowno = dr.Index
					get_row_new(False)
					sort_coll = Nothing
					Exit Sub
				End If
			End If
			
			
			If dr.Visible And TypeOf dr Is Xceed.Grid.DataRow Then
				If dr.Index = rowno Then
					found_id = True
					
				End If
			End If
		Next 
		goto_lastrow()
		Exit Sub
err_: 
	End Sub
	''' <summary>
	''' Scans backwards for the last visible DataRow and loads it. If there is none, nothing
	''' changes.
	''' </summary>
	Private Sub goto_lastrow()
		
		On Error GoTo err_
		If check_dbadata_active = False Then Exit Sub
		
		If xgdata Is Nothing Then
			Exit Sub
		End If
		Dim i As Integer
		Dim sort_coll As ReadOnlyDataRowList
		sort_coll = xgdata.GetSortedDataRows(True)
		For i = sort_coll.Count - 1 To 0 Step -1
			If sort_coll(i).Visible And TypeOf sort_coll(i) Is Xceed.Grid.DataRow Then
				rowno = sort_coll(i).Index
				get_row_new(False)
				Exit Sub
			End If
		Next 
		
		Exit Sub
err_: 
	End Sub
	''' <summary>
	''' Loads the first visible DataRow in sorted order. If there is none, rowno is left unchanged.
	''' </summary>
	Private Sub goto_firstrow()
		
		On Error GoTo err_
		If check_dbadata_active = False Then Exit Sub
		
		If xgdata Is Nothing Then
			Exit Sub
		End If
		Dim sort_coll As ReadOnlyDataRowList
		sort_coll = xgdata.GetSortedDataRows(True)
		
		For Each dr As DataRow In sort_coll
			If dr.Visible And TypeOf dr Is Xceed.Grid.DataRow Then
				rowno = dr.Index
				get_row_new(False)
				Exit Sub
			End If
		Next 
		Exit Sub
err_: 
	End Sub
	''' <summary>
	''' Mirrors comnext_Click by scanning from the end. With sorted indexes 5, 2, 9 and rowno 2,
	''' rowno becomes 5. If rowno is the first row or is not found, goto_firstrow is used instead.
	''' </summary>
	Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click
		
		
		On Error GoTo err_
		If check_dbadata_active = False Then Exit Sub
		
		If xgdata Is Nothing Then
			Exit Sub
		End If
		
		Dim i As Integer
		Dim found_id As Boolean
		Dim sort_coll As ReadOnlyDataRowList
		sort_coll = xgdata.GetSortedDataRows(True)
		
		found_id = False
		For i = sort_coll.Count - 1 To 0 Step -1
			
			If found_id Then
				If sort_coll(i).Visible And TypeOf sort_coll(i) Is Xceed.Grid.DataRow Then
					'OK, lets do a requery
					rowno = sort_coll(i).Index
					
					get_row_new(False)
					
					sort_coll = Nothing
					Exit Sub
				End If
			End If
			
			
			If sort_coll(i).Visible And TypeOf sort_coll(i) Is Xceed.Grid.DataRow Then
				If sort_coll(i).Index = rowno Then
					found_id = True
					
				End If
			End If
		Next 
		goto_firstrow()
		Exit Sub
err_: 
	End Sub
	''' <summary>
	''' Clears dosql and dosql_parms and lets the mode's builder fill them. Only when the builder
	''' returns True does it open the preview dialog, with the parameter lines placed before the
	''' statement. Modes "*" and unknown modes do nothing. After the dialog closes, the transaction
	''' state and the main window's transaction message are refreshed.
	''' </summary>
	Private Sub compreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles compreview.Click
		Try
			dosql_parms = ""
			dosql = ""
			
			Select Case upmode
				Case "*"
					'not allowed
					Exit Sub
				Case "I", "N"
					If do_insert() Then GoTo after_sql_string
				Case "D"
					If do_delete() Then GoTo after_sql_string
				Case "U"
					If do_update() Then GoTo after_sql_string
				Case Else
					Exit Sub
			End Select
			Exit Sub
after_sql_string: 
			
			
			dbaprev.sql_text = dosql_parms & dosql
			dbaprev.f = Me
			dbaprev.db = db
			dbaprev.dbaprev_tabname = dbarow_tabname_quoted
			dbaprev.statmsg.Text = ""
			dbaprev.ShowDialog()
			set_trans_mode()
			dbamdi.SetTransactionMessage(db)
			
		Catch ex As Exception
			err_msg_simple("dbarow2 > " & "compreview_Click: ", ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Runs the statement for the current mode against the database. The parameter lines run one by
	''' one first, then dosql, and each is logged to history as "Row Update".
	''' </summary>
	Private Sub comupd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comupd.Click
		
		On Error GoTo err_
		
		Dim dummy As String
		dummy = "row>comupd"
		Dim cerror As String
		Dim rerror As Boolean
		Dim rvalue As Integer
		Dim i As Short
		
		rerror = False
		
		cerror = ""
		If dbarow_tabname_quoted = "" Then
			MsgBox("Sorry, unable to determine the name of the table you are changing. Use Preview SQL.")
			Exit Sub
		End If
		
		If IsDBOpen(db, statupd) = False Then Exit Sub
		
		' Saves the value that is in the DataRow's cell to the DB
		If Not xg.CurrentCell Is Nothing Then
			' Committing the pending cell edit first means the SQL builders read the value just
			' typed.
			If xg.CurrentCell.IsBeingEdited Then
				xg.CurrentCell.LeaveEdit(True)
			End If
		End If
		
		Select Case upmode
			Case "*"
				'not allowed
				Exit Sub
			Case "I", "N"
				If do_insert() Then GoTo after_sql_string
			Case "D"
				If do_delete() Then GoTo after_sql_string
			Case "U"
				If do_update() Then GoTo after_sql_string
			Case Else
				Exit Sub
		End Select
		Exit Sub
after_sql_string: 
		If dbug Then mod_trace("row_update",
			"---------->")
		'dosql = {'ABC' '1   '}{'ABC',1,NULL}
		statupd.Text = "Running SQL..."
		' splitup_line fills Words and words_count with the CRLF-separated lines of dosql_parms.
		' Each line runs as its own statement before dosql. For example, two parameter lines give
		' two calls here and then the final call with dosql.
		splitup_line(dosql_parms, Chr(13) & Chr(10), True, False)
		
		For i = 1 To words_count
			
			SQLHistory.runfrom = "Row Update"
			do_sql_new(db,
				Words(i),
				dummy,
				opt.maxrows(db),
				opt.maxcol(db),
				Nothing,
				"N",
				rerror,
				cerror,
				rvalue,
				False,
				statupd,
				comabort,
				Nothing,
				False, False, False, False, True,
				Nothing, Nothing,
				False, False, 1, False, 1,
				opt.hist_inc_upd(db),
				False, False, False, True, False, False, False,
				Nothing, False, False,
				Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
				"", Nothing, True)
			
		Next 
		
		SQLHistory.runfrom = "Row Update"
		do_sql_new(db, _
				dosql, dummy, opt.maxrows(db), opt.maxcol(db), Nothing, "N", rerror, cerror, rvalue, False _
				, statupd, comabort, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, opt.hist_inc_upd(db) _
				, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
		
		' The status bar shows cerror from the last do_sql_new call, whether it succeeded or not.
		statupd.Text = cerror
		If rerror = True Then
			Me.has_made_changes = False
			set_caption()
		End If
		Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		set_trans_mode()
		dbamdi.SetTransactionMessage(db)
		
		' With transaction prompting on and an open transaction that has updated rows, the user
		' sees message 4 from do_msg.
		If Not db Is Nothing And opt.prompt_tran(db) Then
			If db.dbobj.InTransaction And db.dbobj.NumRowsUpdated > 0 Then
				i = CShort(4)
				Dim msg As String
				msg = do_msg(i, db)
				MsgBox(msg)
				
			End If
		End If
		
		
		
		
		
		Exit Sub
err_: 
		
		err_msg_simple(dummy, Err.Description)
	End Sub
	
	#Region "Initialize custom controls"
#End Region
End Class
