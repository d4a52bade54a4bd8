' Loads saved data-compare options into the form's controls, builds the column-selection and
' result grids, and handles the buttons that run a compare, view or run the generated
' synchronization script, pick a table and close the form. load_options copies datacomp_options
' into the controls for the two sides, index 0 and 1, and sets db(i) for each side. comcomp_Click
' checks the inputs, calls set_options, locks the buttons and runs compare_data into xg0 and xg1.
' Afterwards it records which lob file sequence numbers the run issued and re-enables the buttons.
' Several pieces of form state are shared across these handlers: setting_up is held during
' loading, running_compare blocks closing, abort is raised by the abort button, and gen_sql_flag
' (1 or 2) picks the side the script targets.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class dbadatacomp
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills the controls from datacomp_options, with setting_up held True until the end of the
	''' normal path.
	''' </summary>
	Private Sub load_options(ByRef fulloptions As Boolean)
		Dim i As Short
		Dim success As Boolean

		On Error GoTo err_

		setting_up = True

		' Index 0 of each option pair means the side compares a table; index 1 means it compares a
		' query.
		If datacomp_options.comp_table(0) Then
			optcompfrom(0).Checked = True
		Else
			optcompfrom(1).Checked = True
		End If

		If datacomp_options.comp_table(1) Then
			optcompto(0).Checked = True
		Else
			optcompto(1).Checked = True
		End If

		For i = 0 To 1

			compare_source_is_table(i) = datacomp_options.comp_table(i)

			' success is True only when the chosen source has text: the table name in table mode,
			' or the query in query mode. Otherwise the key box is cleared and db(i) keeps its
			' previous value.
			success = False
			If datacomp_options.comp_table(i) Then
				txttable(i).Text = datacomp_options.table(i)
				txtquery(i).Text = ""
				If txttable(i).Text <> "" Then
					success = True
				End If
				' The where clause is loaded only in table mode; in query mode txtfilter keeps
				' whatever it already held.
				txtfilter(i).Text = datacomp_options.whereclause(i)
			Else
				txttable(i).Text = ""
				txtquery(i).Text = datacomp_options.query(i)
				If txtquery(i).Text <> "" Then
					success = True
				End If
			End If

			If success Then
				txtpk(i).Text = datacomp_options.pklist(i)
				' When the lookup by name gives Nothing, the combo still shows the saved name, but
				' the column grid and key steps below are skipped.
				db(i) = Databases.GetDBWithName((datacomp_options.dbname(i)))
				cmbdbs(i).Text = datacomp_options.dbname(i)
				If Not db(i) Is Nothing Then
					db(i).name = datacomp_options.dbname(i)
					set_column_grid(i, datacomp_options.cols(i))
					set_pks_in_column_grid(i, datacomp_options.pklist(i))
					' An empty saved column list falls back to load_xgcols.
					If datacomp_options.cols(i) = "" Then
						load_xgcols(i)
					End If
					' A table with no saved key list asks get_pk_for_table for its key.
					If datacomp_options.comp_table(i) And datacomp_options.pklist(i) = "" Then
						get_pk_for_table(i, True)
					End If
				End If
			Else
				txtpk(i).Text = ""
			End If

		Next i

		' chksep is enabled only when gen_sql_flag is above 0, meaning a script is generated for
		' side 1 or side 2.
		chksep.Enabled = datacomp_options.gen_sql_flag > 0

		set_sep_enab()

		txtgenfile(0).Text = datacomp_options.gen_filename(0)
		txtgensep_0.Text = datacomp_options.gen_filename(1)
		txtgensep_1.Text = datacomp_options.gen_filename(2)
		txtgensep_2.Text = datacomp_options.gen_filename(3)
		chksep.Checked = datacomp_options.gen_sepfiles
		chkseponly.Checked = datacomp_options.gen_sepfiles_only
		' gen_sql_flag indexes optgen directly, so it must lie within that option array. The copy
		' kept in the form's own gen_sql_flag is what comview and comrunscript read.
		optgen(datacomp_options.gen_sql_flag).Checked = True
		gen_sql_flag = datacomp_options.gen_sql_flag

		chkshowdiff.CheckState = VB.IIf(datacomp_options.showdiff, 1, 0)
		chkblobs.CheckState = VB.IIf(datacomp_options.compare_blobs, 1, 0)

		chkrep.CheckState = VB.IIf(datacomp_options.do_report, 1, 0)
		txtgenfile(1).Text = datacomp_options.report_filename

		' This box is inverted: matchcase True leaves it unchecked, and False checks it.
		chkcase.CheckState = VB.IIf(datacomp_options.matchcase, 0, 1)
		txtdiff.Text = CStr(datacomp_options.maxdiffs)
		chknulls.CheckState = VB.IIf(datacomp_options.matchnulls, 1, 0)

		chkscriptappend.CheckState = set_check(datacomp_options.appendmode)

		chkrshow.CheckState = VB.IIf(datacomp_options.report_show, 1, 0)

		' Without the extended licence, maxrows is forced to 100 in the options themselves, not
		' only in the text box.
		If Not IsLicensedExtended() Then
			datacomp_options.maxrows = 100
		End If
		txtrows.Text = CStr(datacomp_options.maxrows)

		chktwopass.Checked = datacomp_options.twopass
		txttwopassd.Text = CStr(datacomp_options.twopass_delay)
		chk2parm.Checked = datacomp_options.twopass_use_parameterized_query

		chkgendiff.Checked = datacomp_options.gen_diff
		txtdifffile.Text = datacomp_options.diff_file
		chktstamp.Checked = datacomp_options.ignore_diff_in_tstamp_scale

		txtorder0.Text = datacomp_options.orderby_mask(0)
		txtorder1.Text = datacomp_options.orderby_mask(1)

		txtnc.Text = CStr(datacomp_options.numeric_compare)

		chkgenupd.Checked = datacomp_options.gen_updates
		chkgeninsert.Checked = datacomp_options.gen_inserts
		chkgendel.Checked = datacomp_options.gen_deletes
		chkgenupddelinsert.Checked = datacomp_options.gen_updates_as_delete_insert

		' The stored values are used as combo indexes, so they must be valid positions in those
		' lists.
		cmbshowscript.SelectedIndex = CInt(datacomp_options.show_script_file)
		cmbrunscript.SelectedIndex = CInt(datacomp_options.run_script_file)
		chkrunerr.Checked = datacomp_options.run_script_stoponerror
		txtresynclogfile.Text = datacomp_options.run_script_logfile
		chkrunonlylogerrs.Checked = datacomp_options.run_script_onlylogerrors

		chk72.Checked = datacomp_options.gen72

		' Runs after the loop so that both column grids are already filled, because it reads rows
		' from both.
		set_xgcols_style()

		chkxlwrite.Checked = datacomp_options.xl_rpt_write
		txtxlfile.Text = datacomp_options.xl_rpt_filename
		cmbxlformat.Text = datacomp_options.xl_rpt_file_format
		txtxlsheet.Text = datacomp_options.xl_rpt_sheetname
		chkxldiff.Checked = datacomp_options.xl_rpt_onlydiff

		setting_up = False

		Exit Sub
err_: 
		err_msg_simple("load_options", Err.Description, "")
	End Sub

	''' <summary>
	''' Splits the comma list into words(1..words_count) and strips each name's formatting for
	''' db(index). It then sets the Key cell (column 0) True on rows whose Column cell (column 2)
	''' equals one of the names, and False on all other rows. For example, "ID,NAME" ticks those two
	''' rows and clears the rest.
	''' </summary>
	Private Sub set_pks_in_column_grid(ByRef index As Short, ByRef pklist As String)
		Dim ii As Short
		Dim j As Integer

		Try

			words_count = splitup_line_simple(pklist, ",", 50, words, True, False, True, False, "", False, False, False)

			For ii = 1 To words_count
				words(ii) = unformat_col_name(db(index), words(ii))
			Next ii

			For ii = 0 To xgcols(index).DataRows.Count - 1
				For j = 1 To words_count
					If xgcols(index).DataRows(ii).Cells(2).Value = words(j) Then
						xgcols(index).DataRows(ii).Cells(0).Value = True
						' Jumps past the False assignment once a row has matched.
						GoTo next_xgcols_ii
					End If
				Next j
				xgcols(index).DataRows(ii).Cells(0).Value = False
next_xgcols_ii: 
			Next ii

		Catch ex As Exception
			err_msg_simple("dbadatacomp > set_pks_in_column_grid: ", ex.Message, "")
		End Try

	End Sub

	''' <summary>
	''' Rows of the two column grids are paired by position. When xgcols(1) has a row at the same
	''' index with an empty Column cell, the Compare? cell of xgcols(0) is cleared. Rows past the
	''' end of xgcols(1) are left alone.
	''' </summary>
	Private Sub set_xgcols_style()
		Dim enab As Boolean
		Dim i As Short

		Try

			For i = 0 To xgcols(0).DataRows.Count - 1

				enab = True

				If i > xgcols(0).DataRows.Count - 1 Then
					enab = False
				End If

				If i <= xgcols(1).DataRows.Count - 1 Then
					If xgcols(1).DataRows(i).Cells(2).Value = "" Then
						xgcols(0).DataRows(i).Cells(1).Value = False
					End If
				End If

				If xgcols(0).DataRows(i).Cells(1).Value = False Then
					enab = False
				End If


			Next i

		Catch ex As Exception
			err_msg_simple("dbadatacomp > set_xgcols_style: ", ex.Message, "")
		End Try


	End Sub

	''' <summary>
	''' Sets up the grids in order: base setup first, then columns and rows cleared and rebuilt as
	''' Key, Compare?, Column and Type. Fonts are applied after the columns exist, and GridSelection
	''' is attached last.
	''' </summary>
	Private Sub setup_grids()
		Dim ii As Short
		Dim drt1, drt2, drt6, drt5 As Xceed.Grid.TextRow

		On Error GoTo err_

		grid_setup_xg(xgcols(0), True, True, "simple")
		grid_setup_xg(xgcols(1), True, True, "simple")
		For ii = 0 To 1
			With xgcols(ii)
				.SingleClickEdit = True
			End With
		Next ii

		grid_setup_xg(xg(0), True, True, "simple")
		grid_setup_xg(xg(1), True, True, "simple")

		drt3.MinHeight = 20
		drt4.MinHeight = 20

		set_font_xg(xg(0), opt.dbadata_fontname.value, opt.dbadata_fontsize.value, True, False, opt.dbadata_fontscript.value)
		set_font_xg(xg(1), opt.dbadata_fontname.value, opt.dbadata_fontsize.value, True, False, opt.dbadata_fontscript.value)

		With xgcols(0)
			.Columns.Clear()
		End With
		With xgcols(1)
			.Columns.Clear()
		End With

		With xgcols(0)
			.DataRows.Clear()
		End With
		With xgcols(1)
			.DataRows.Clear()
		End With
		grid_setcols_xg(xgcols(0), "Key,Compare?,Column,Type", "60,100,180,120", False, "b,b,s,s", "t,t,t,t", "f,f,t,t", True, "", False, "")
		' Differs from the first grid only in the sixth argument, where the second column's flag
		' is "f" instead of "t".
		grid_setcols_xg(xgcols(1), "Key,Compare?,Column,Type", "60,100,180,120", False, "b,b,s,s", "t,f,t,t", "f,f,t,t", True, "", False, "")

		set_font_xg(xgcols(0), opt.dbadata_fontname.value, opt.dbadata_fontsize.value, True, False, opt.dbadata_fontscript.value)
		set_font_xg(xgcols(1), opt.dbadata_fontname.value, opt.dbadata_fontsize.value, True, False, opt.dbadata_fontscript.value)

		gridsel_xgcols0 = New GridSelection(False)
		gridsel_xgcols0.SetGrid(xgcols(0))
		gridsel_xgcols0.StartSel()
		gridsel_xgcols1 = New GridSelection(False)
		gridsel_xgcols1.SetGrid(xgcols(1))
		gridsel_xgcols1.StartSel()


		gridsel_xg0 = New GridSelection(False)
		gridsel_xg0.SetGrid(xg0)
		gridsel_xg0.StartSel()
		gridsel_xg1 = New GridSelection(False)
		gridsel_xg1.SetGrid(xg1)
		gridsel_xg1.StartSel()

		With xgcols(0)
			.RowSelectorPane.Visible = True
		End With
		With xgcols(1)
			.RowSelectorPane.Visible = True
		End With

		drt1 = New Xceed.Grid.TextRow
		drt2 = New Xceed.Grid.TextRow
		drt6 = New Xceed.Grid.TextRow
		drt5 = New Xceed.Grid.TextRow


		grid_set_textrow_style(drt1, False)
		grid_set_textrow_style(drt2, False)
		drt1.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
		drt2.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
		drt6.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
		drt5.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
		' Inserting at index 0 puts each new TextRow above any header rows the grid already has.
		xgcols(0).FixedHeaderRows.Insert(0, drt1)
		xgcols(1).FixedHeaderRows.Insert(0, drt2)
		xg(0).FixedHeaderRows.Insert(0, drt6)
		xg(1).FixedHeaderRows.Insert(0, drt5)


		' The four bitmaps are shared and built only on the first call. Each Tag holds its label:
		' cancel is "Difference", Ok is "OK", tab1 is "Not in Tab2" and tab2 is "Not in Tab1".
		If bmcan Is Nothing Then
			bmcan = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("cancel"))
			bmcan.Tag = "Difference"
			bmok = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("Ok"))
			bmok.Tag = "OK"

			bmtab1 = New System.Drawing.Bitmap(dbamdi.imagetab.Images("tab1"))
			bmtab1.Tag = "Not in Tab2"
			bmtab2 = New System.Drawing.Bitmap(dbamdi.imagetab.Images("tab2"))
			bmtab2.Tag = "Not in Tab1"
		End If

		Exit Sub
err_: 
		err_msg_simple("setup_grids", Err.Description, "")
	End Sub

	''' <summary>
	''' Acts only on a data row with a current column whose Tag is set; the Tag holds the compared
	''' column name. The row's position among DataRows and that name go to get_grid_vals, and val1
	''' and val2 then go to the modal value dialog.
	''' </summary>
	Private Sub viewdata(ByVal xg As Xceed.Grid.GridControl)
		Dim val1, val2, col As String

		Dim xgcol As Xceed.Grid.Column

		Dim row As Integer
		Try

			If Not TypeOf xg.CurrentRow Is Xceed.Grid.DataRow Then
				'not datarow, do nothing
				Exit Sub
			End If

			val1 = ""
			val2 = ""

			If xg.CurrentColumn Is Nothing Then Exit Sub

			If xg.CurrentColumn.Tag Is Nothing Then
				MsgBox("Column was not compared")
				Exit Sub
			End If

			xgcol = xg.CurrentColumn
			col = CStr(xgcol.Tag)

			row = xg.DataRows.IndexOf(xg.CurrentRow)

			get_grid_vals(col, row, val1, val2)

			xgcol.Tag = col

			dbadatacompval.setvars(val1, val2)

			dbadatacompval.compare_case = datacomp_options.matchcase

			ToolStripStatusLabel1.Text = ""
			dbadatacompval.ShowDialog()


		Catch ex As Exception
			err_msg_simple("dabdatacomp > viewdata: ", ex.Message, "")
		End Try

	End Sub

	Private Sub chkrep_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkrep.CheckStateChanged
		Dim state As Boolean


		' An Indeterminate state counts as off, like Unchecked.
		state = (chkrep.CheckState = System.Windows.Forms.CheckState.Checked)

		txtgenfile(1).Enabled = state
		_comfsel_1.Enabled = state
		chkrshow.Enabled = state

	End Sub
	Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
		' Sets the form-level abort flag and nothing else.
		abort = True
	End Sub
	Private Sub combview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combview.Click
		edit_file(txtgenfile(1).Text, Nothing)
	End Sub
	''' <summary>
	''' Runs a full compare. If check_ok fails, nothing changes. Otherwise the options are saved,
	''' the buttons are locked, old lobs are purged and both result grids are cleared and hidden
	''' before compare_data is called.
	''' </summary>
	Private Sub comcomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcomp.Click
		Dim rval As String
		Dim errloc As Short
		Dim compare_result As Boolean
		Dim errflag As Boolean

		Dim okay As Boolean

		On Error GoTo err_

		okay = True
		If Not check_ok(okay) Then
			Exit Sub
		End If

		set_options()

		comview.Enabled = False
		comrunscript.Enabled = False
		comexit.Enabled = False

		purgelobs()

		' Remembers the lob sequence before the run so the numbers issued during it can be found
		' afterwards.
		old_lobfileseq = lobfileseq

		comcomp.Enabled = False
		running_compare = True
		lblmsg.Visible = True

		xg0.DataRows.Clear()
		xg1.DataRows.Clear()

		grid_visible(False)

		If ss.SelectedIndex = 4 Then
			show_vis_buttons(True) 'visible buttons for the scripts
		End If

		rval = compare_data(False, errloc, ToolStripStatusLabel1, comabort, xg0, xg1, Nothing)

		' lobfileseq1 and lobfileseq2 become the first and second sequence numbers issued by this
		' run, or 0 if fewer were issued. For example, old 10 and new 11 give 11 and 0.
		If old_lobfileseq + 1 <= lobfileseq Then
			lobfileseq1 = old_lobfileseq + 1
		Else
			lobfileseq1 = 0
		End If
		If old_lobfileseq + 2 <= lobfileseq Then
			lobfileseq2 = old_lobfileseq + 2
		Else
			lobfileseq2 = 0
		End If

		' errloc 12 leaves the current tab; any other value switches to tab 4.
		If errloc <> 12 Then
			ss.SelectedIndex = 4
		End If


' Both the normal path and the error handler reach L, so the buttons are unlocked, running_compare
' is cleared and the grids are shown again even after an error.
L: 
		ToolStripStatusLabel1.Text = rval

		compare_result = False
		' View and run are enabled only when a script was requested and its file is not empty. Run
		' also requires have_run_script to be False.
		If datacomp_options.gen_sql_flag <> 0 Then
			compare_result = (FileSize(datacomp_options.gen_filename(0)) > 0)
		End If

		comview.Enabled = compare_result
		comrunscript.Enabled = compare_result And Not datacomp_options.have_run_script
		comexit.Enabled = True
		comcomp.Enabled = True

		running_compare = False
		lblmsg.Visible = False

		grid_visible(True)

		xg0.Scroll(Xceed.Grid.ScrollDirection.Top)
		show_vis_buttons(False) 'visible buttons for the scripts

		' When script_run_db is set, the script file is split into statements using that
		' database's delimiter, run with do_sql_mult, and the local errmsg is shown in statmsg.
		' The split reports into Module1.errmsg, not into the local variable.
		If Not datacomp_options.script_run_db Is Nothing Then
			Dim errmsg As String
			Dim stmtcoll As Collection

			errmsg = ""

			stmtcoll = splitup_sql_file(datacomp_options.script_run_db, datacomp_options.script_run_filename, opt.semidelim(datacomp_options.script_run_db), 1, errflag, Module1.errmsg, Nothing, 0, Nothing, Nothing, False, False)


			do_sql_mult(datacomp_options.script_run_db, stmtcoll, errmsg, errflag, "", True, False, False, "", True, 1, True, "", Nothing, Nothing, Nothing, "S")


			statmsg.Text = errmsg

		End If

		Exit Sub
err_: 
		err_msg_simple("comcomp_Click" & CStr(Erl()), Err.Description, "")
		GoTo L
	End Sub
	Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
		Me.Close()
	End Sub
	Private Sub comrunscript_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrunscript.Click
		' gen_sql_flag 1 targets db(0) and 2 targets db(1).
		compare_run_resync_script(db(gen_sql_flag - 1), datacomp_options.gen_filename(0), Me)
	End Sub

	''' <summary>
	''' Opens the table picker for one side, titled and listed with the other side's table. An empty
	''' chosen name leaves everything unchanged. dontgetpk stays True while the database and table
	''' text are replaced, and is reset both before changed_table and in the Catch.
	''' </summary>
	Private Sub comsel_Click(ByVal index As Short)

		Try
			check_databases()
			dbanewtab_tabonly = True
			dbanewtab_schemaonly = False
			dbanewtab_comfrom = "C"
			dbanewtab.db = db(index)
			If Not db(index) Is Nothing Then
				dbanewtab.dbg = db(index).db_group
			End If
			dbanewtab.title = "Select table"
			If txttable(1 - index).Text <> "" Then
				dbanewtab.title = dbanewtab.title & " to compare to " & txttable(1 - index).Text & " in " & cmbdbs(1 - index).Text
			End If
			Dim tabtmp As String
			If index = 0 Then
				tabtmp = txttable(1).Text
			Else
				tabtmp = txttable(0).Text
			End If

			dbanewtab.set_table_list(tabtmp)


			dbanewtab.showdblist = True 'do this so we can select another database
			dbanewtab.allow_diffdb = True
			dbanewtab.showcopy = False 'do not show copy
			dbanewtab_type = ""
			dbanewtab.ShowDialog()

			If Len(dbanewtab_tabname) = 0 Then
				Exit Sub
			End If

			dontgetpk = True

			db(index) = dbanewtab_db

			cmbdbs(index).Text = db(index).name
			txttable(index).Text = dbanewtab_tabname_quoted

			dontgetpk = False

			changed_table(index, True)


			' Re-runs the input check to refresh the form; the result is not used.
			check_ok(False)

		Catch ex As Exception
			err_msg_simple("dbadatacomp > comsel_Click: ", ex.Message, "")
			dontgetpk = False
		End Try

	End Sub
	Private Sub comview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comview.Click
		Dim s As String
		Dim mydb As AQTDatabase

		Try
			' Only flags 1 and 2 show the script, along with the database it would run against;
			' any other value returns at once.
			Select Case gen_sql_flag
				Case 1 : mydb = db(0)
				Case 2 : mydb = db(1)
				Case Else
					Exit Sub
			End Select

			If datacomp_options.gen_filename(0) = "" Then Exit Sub

			s = read_file(datacomp_options.gen_filename(0), 0, False, True, False, True, True, "")

			msg_box(s, Me, "Synchronization script (note: this will run against " & db(gen_sql_flag - 1).name & ")", False, True, False, False, Nothing, True, mydb, False, 0, False, False, "", False, False, Nothing)

		Catch ex As Exception
			err_msg_simple("dbadatacomp > comview_Click: ", ex.Message, "")
		End Try

	End Sub
	Private Sub dbadatacomp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' running_compare is set by comcomp_Click before compare_data runs and cleared at L, so
		' closing is refused only during a compare.
		If running_compare Then
			MsgBox("Cannot exit while a compare is running", MsgBoxStyle.Information)
			e.Cancel = True
		End If
	End Sub

End Class
