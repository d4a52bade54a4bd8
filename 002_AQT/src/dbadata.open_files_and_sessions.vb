' Lets the user explore and edit the data grid, open XML or JSON files into it, and save the
' window's state into a session. The grouping helpers walk the Xceed group tree recursively to
' expand, collapse or read groups. Edits are written back to the database when a row edit ends.
' They are skipped once OpenFileSetWindowVars sets is_external_file after a file load. The shared
' CancelEdit field carries the outcome of a failed update from the EndingEdit handler to the
' ValidationError handler. Autosave runs from the timer through SessSaveSession, which first
' copies window state into the session with SessSetSessionFromWindow.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Collections.ObjectModel
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Scrollers
Imports Xceed.Grid.Display
Imports Syncfusion
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.XlsIO
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Logging
Imports aqtdbinterface
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary


Partial Friend Class dbadata
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Walks every descendant of g depth-first and collapses or expands each one, but leaves g
	''' itself unchanged. Any exception silently abandons the rest of the walk.
	''' </summary>
	Public Sub GroupExpandCollapseAll(ByVal g As Group, ByVal collapse As Boolean)
		Try
			For Each gsub As Group In g.Groups
				If collapse Then
					gsub.Collapse()
				Else
					gsub.Expand()
				End If
				GroupExpandCollapseAll(gsub, collapse)
			Next
		Catch ex As Exception

		End Try
	End Sub

	Private Sub menexp3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menexp3.Click
		GroupExpandCollapse(False, True)
	End Sub

	''' <summary>
	''' Changes only the subgroups whose GroupByRowTitle equals colname. It still recurses into
	''' every subgroup, so matching groups at any depth are reached even below groups that don't
	''' match.
	''' </summary>
	Public Sub GroupExpandCollapseAll(ByVal g As Group, ByVal collapse As Boolean, colname As String)
		Try
			For Each gsub As Group In g.Groups
				If gsub.GroupByRowTitle = colname Then
					If collapse Then
						gsub.Collapse()
					Else
						gsub.Expand()
					End If
				End If
				GroupExpandCollapseAll(gsub, collapse, colname)
			Next
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Tests g itself first, then follows only the first subgroup at each level. With grouping by A
	''' then B, asking for B reports the state of the first B group under the first A group. Returns
	''' False when no group matches or on an exception.
	''' </summary>
	Public Function is_group_collapsed(ByVal g As Group, ByVal colname As String) As Boolean
		is_group_collapsed = False
		Try
			If g.GroupByRowTitle = colname Then
				is_group_collapsed = g.Collapsed
				Exit Function
			Else
				If g.Groups.Count > 0 Then
					is_group_collapsed = is_group_collapsed(g.Groups.Item(0), colname)
					Exit Function
				End If
			End If
		Catch ex As Exception

		End Try

	End Function

	''' <summary>
	''' Every context-menu item is enabled only when the linked grid has rows. The new and refresh
	''' items are then forced back on so they stay usable on an empty grid.
	''' </summary>
	Public Sub setup_conrel_menu()
		Dim have_rel As Boolean = xgRel.DataRows.Count > 0

		For Each item As ToolStripItem In ConRel.Items
			item.Enabled = have_rel
		Next

		menrelnew.Enabled = True
		menrelref.Enabled = True
	End Sub


	''' <summary>
	''' Writes an edited row to the database through xgdata_UpdateRow. Nothing is written while data
	''' is being fetched, outside update mode, during a paste, for a loaded file, for rows whose Tag
	''' is missing or "*", or while the form is closing.
	''' </summary>
	Private Sub dataRowTemplate1_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dataRowTemplate1.EndingEdit
		Try
			If fetching_data Then Exit Sub
			If Not upd_mode Or PasteRows Then Exit Sub
			If Not (TypeOf sender Is Xceed.Grid.DataRow) Then Exit Sub
			If is_external_file Then Exit Sub
			'update values in database from the grid
			Dim dr As Xceed.Grid.DataRow = sender
			If dr Is Nothing Then Exit Sub
			If dr.Tag Is Nothing Then Exit Sub
			If get_obj_value(dr.Tag) = "*" Then Exit Sub
			If CloseForm Then Exit Sub
			Dim row_cancel_edit As Boolean
			' On failure the row stays in edit mode through e.Cancel. The flag from
			' xgdata_UpdateRow is kept in CancelEdit for the ValidationError handler to pass on.
			If Not xgdata_UpdateRow(dr, row_cancel_edit) Then
				CancelEdit = row_cancel_edit
				e.Cancel = True
			End If
		Catch ex As Exception

		End Try
	End Sub

	Private Sub dataRowTemplate1_ValidationError(ByVal sender As Object, ByVal e As RowValidationErrorEventArgs) Handles dataRowTemplate1.ValidationError
		' Reuses the flag set by the last failed EndingEdit to decide whether the grid discards
		' the edit.
		e.CancelEdit = CancelEdit
	End Sub

	''' <summary>
	''' Produces a comparable string for a cell value. Nothing becomes the marker "aqtnull", so a
	''' null cell never equals an empty string. Dates are formatted with db.dformat.
	''' </summary>
	Public Function CellValueToString(ByVal o As Object) As String
		If o Is Nothing Then Return "aqtnull"
		If TypeOf (o) Is DateTime Then
			Return CType(o, DateTime).ToString(db.dformat)
		Else
			Return o.ToString
		End If
	End Function
	Public Sub edit_set_cell_colours(ByVal dr As Xceed.Grid.DataRow)
		Try
			If Not dr Is Nothing Then
				For Each c As Xceed.Grid.Cell In dr.Cells
					edit_set_cell_colour(c)
				Next
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Removes highlighting from every cell of the row, whatever its value.
	''' </summary>
	Public Sub edit_reset_cell_colors(ByVal dr As Xceed.Grid.DataRow)
		Try
			If Not dr Is Nothing Then
				For Each c As Xceed.Grid.Cell In dr.Cells
					c.ResetBackColor()
				Next
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' The cell's Tag holds the value to compare against, and a cell counts as changed only if the
	''' string forms differ. A Tag of 5 and a Value of "5" both give "5", so the colour is reset
	''' rather than set to light green.
	''' </summary>
	Public Sub edit_set_cell_colour(ByVal c As Xceed.Grid.Cell)
		If CellValueToString(c.Tag) <> CellValueToString(c.Value) Then
			c.BackColor = Color.LightGreen
		Else
			c.ResetBackColor()
		End If
	End Sub

	''' <summary>
	''' Switches every column that has colinfo between the title in colinfo.Tag (when the menu is
	''' checked) and colinfo.colname. This is refused for retrieved queries and when there is no
	''' database connection. The SQL is split first if that hasn't been done.
	''' </summary>
	Private Sub mencolexp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mencolexp.Click
		Try
			If dbadata_retrieved Then
				MsgBox("This cannot be done for a Retrieved Query")
				Exit Sub
			End If
			If db Is Nothing Then
				MsgBox("Function not available.There is no connection to the database")
				Exit Sub
			End If
			If Not sql_done_split Then splitup_sql()
			Dim c As Xceed.Grid.Column
			Dim colinfo As aqtcolinfo
			'reset combined heading to individual

			For Each c In xgData.Columns
				colinfo = c.Tag
				If Not colinfo Is Nothing Then
					If mencolexp.Checked Then
						c.Title = colinfo.Tag
					Else
						c.Title = colinfo.colname
					End If
				End If
			Next
			' Column widths are recalculated after the titles change, using the maximum width from
			' the options for this database.
			GridSetColWidthH(xgData, opt.maxwidth(db))
		Catch ex As Exception

		End Try
	End Sub
	Private Sub mencellhigh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mencellhigh.Click
		Try
			dbacellhigh.f = Me
			dbacellhigh.ShowDialog()
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Only stores the rules and the show-only flag; ApplyCellHigh applies them later.
	''' </summary>
	Public Sub SetCellHigh(ByVal cellhigh As Collection, ByVal cellhigh_onlyshow As Boolean)
		cellhighlights = cellhigh
		cellhighlight_onlyshow = cellhigh_onlyshow
	End Sub
	''' <summary>
	''' Returns whatever GridHighlightCells reports, with a wait cursor shown while it runs.
	''' </summary>
	Public Function ApplyCellHigh() As Long
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		ApplyCellHigh = GridHighlightCells(xgData, cellhighlights, cellhighlight_onlyshow)
		System.Windows.Forms.Cursor.Current = Cursors.Default
	End Function

	Private Sub menshowanother_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menshowanother.Click
		ShowHideRows(3)
	End Sub

	Private Sub menopencsv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menopencsv.Click
		' The file chosen in dbaopencsv replaces this window's grid.
		Open_CSV_File(Me)
	End Sub

	Private Sub menopenxml_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menopenxml.Click
		Dim xmlfilename As String
		Try
			Dim elap As String = ""
			' Suggests table.xml in the query directory, with the XML filter selected; an empty
			' result means the user cancelled.
			xmlfilename = get_open_file_name(opt.querydir.value + "\table.xml", "XML Files (*.xml)|*.xml|All Files (*.*)|*.*", 1, "Open XML File", Nothing, "")
			If xmlfilename = "" Then Exit Sub
			OpenXMLFile(xmlfilename, elap)
			setvars(Nothing, Nothing, elap, file_fname(xmlfilename), False, "", False, Nothing, False, "", Nothing, True, "")
		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' An empty read shows a message and leaves the grid as it was. Otherwise db is cleared before
	''' loading, so the window no longer refers to a database connection. The elapsed time returns
	''' through elap for the caller's setvars call. OpenFileSetWindowVars gets an empty time, so the
	''' status line set there carries no timing.
	''' </summary>
	Public Sub OpenXMLFile(ByVal xmlfilename As String, ByRef elap As String)
		Dim filedata As String
		Dim node_name As String = ""
		Try
			Dim t As New aqttimer(1)
			filedata = read_file(xmlfilename, 0, False, True, False, True, True, "")

			If filedata = "" Then
				MsgBox("XML file is not found or empty")
				Exit Sub
			End If

			'over ride grid name etc
			db = Nothing
			XML_ShowInGrid(filedata, xgData, node_name, elap, ToolStripStatusLabel1)
			elap = t.GetElapsedSecsF
			OpenFileSetWindowVars(xmlfilename, 0, "")
			' Keeps the node name after passing it through XML_ShowInGrid.
			xml_node_name = node_name
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Clears any earlier abort and enables the abort button while the file is read and shown. The
	''' Finally block disables the button again on every exit, including the early exit for an empty
	''' file.
	''' </summary>
	Public Sub OpenJSONFile(ByVal jsonfilename As String, ByRef elap As String)
		Dim filedata As String

		Try
			Dim t As New aqttimer(1)
			abort = False
			If Me.abortbutton IsNot Nothing Then Me.abortbutton.Enabled = True
			ToolStripStatusLabel1.Text = "Reading file...."
			filedata = read_file(jsonfilename, 0, False, True, False, True, True, "")

			If filedata = "" Then
				MsgBox("JSON file is not found or empty")
				Exit Sub
			End If

			'over ride grid name etc
			db = Nothing
			JSON_ShowInGrid(filedata, xgData, ToolStripStatusLabel1)
			elap = t.GetElapsedSecsF
			OpenFileSetWindowVars(jsonfilename, 0, "")
		Catch ex As Exception
		Finally
			If Me.abortbutton IsNot Nothing Then Me.abortbutton.Enabled = False
		End Try
	End Sub
	''' <summary>
	''' Builds grid and query info whose SQL, query name and table fields are all the file path,
	''' with the short name as the quoted table. The rest of the window can then treat the file like
	''' a query result. It also sets the window's button caption, the status text and the caption.
	''' </summary>
	Private Sub OpenFileSetWindowVars(ByVal fname As String, ByVal numerrors As Integer, ByVal elap As String)
		Dim shortname As String
		Dim g As aqtsqlgridinfo
		Dim qinfo As query_info
		Try
			shortname = file_fname(fname)
			g = New aqtsqlgridinfo
			qinfo = New query_info
			qinfo.sql = fname
			qinfo.sql_original = fname
			g.grid_dbname = ""
			g.grid_queryinfo = qinfo
			g.grid_queryname = fname
			g.grid_elap = elap

			qinfo.tab1_quoted = shortname
			qinfo.tab1 = fname


			xgData.Tag = g

			dbadata_button_caption = shortname
			dbadata_sql = fname
			dbamdi.set_button_caption(sbutt, shortname, False)

			' The elapsed time and the error count are appended only when elap is non-empty or
			' numerrors is above zero.
			ToolStripStatusLabel1.Text = format_word("line", xgData.DataRows.Count, False) & " displayed"
			If elap <> "" Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & " (" & elap & " secs)"
			If numerrors > 0 Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & " Note: " & format_word("value", numerrors, False) & " could not be loaded due to errors"
			set_caption()
			' Once set, the EndingEdit handler stops writing grid edits to the database.
			is_external_file = True
		Catch ex As Exception

		End Try
	End Sub
	Private Sub _mened_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mened_0.Click
		mened_Click((0))
	End Sub
	Private Sub _mened_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mened_1.Click
		mened_Click((1))
	End Sub
	Private Sub _mened_2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _mened_2.Click
		mened_Click((2))
	End Sub
	''' <summary>
	''' Indexes 1 to 9 map to _s_1 to _s_9; any other value, including 0 or a negative number,
	''' returns _s_10.
	''' </summary>
	Private Function s(ByVal index As Short) As ToolStripMenuItem
		Select Case index
			Case 1
				Return Me._s_1
			Case 2
				Return Me._s_2
			Case 3
				Return Me._s_3
			Case 4
				Return Me._s_4
			Case 5
				Return Me._s_5
			Case 6
				Return Me._s_6
			Case 7
				Return Me._s_7
			Case 8
				Return Me._s_8
			Case 9
				Return Me._s_9
			Case Else
				Return Me._s_10
		End Select
	End Function

	Private Sub menopenjson_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menopenjson.Click
		Dim filename As String
		Dim elap As String
		Dim shortname As String
		Try
			Dim common_dialog_fileopen_Renamed As System.Windows.Forms.OpenFileDialog = Nothing
			filename = get_open_file_name(opt.querydir.value + "\table.json", "JSON Files (*.json)|*.json|All Files (*.*)|*.*", 1,
				"Open JSON File", common_dialog_fileopen_Renamed, "")
			If filename = "" Then Exit Sub
			OpenJSONFile(filename, elap)
			shortname = file_fname(filename)
			setvars(Nothing, Nothing, elap, shortname, False, "", False, Nothing, False, "", Nothing, True, "")
		Catch ex As Exception

		End Try

	End Sub
	Private Sub menfindcol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menfindcol.Click
		Try
			' The last search text is offered as the default so the user can repeat or adjust it.
			searchcol = InputBox("Enter a partial column name. AQT will find the first column containing this name",
						"Find Column", searchcol)
			searchcol = searchcol.Trim
			If searchcol = "" Then Exit Sub

			' FindCol starts at column 0, moves to the first match and shows its own message when
			' nothing matches.
			If Not FindCol(searchcol, 0) Then Exit Sub
			If searchcol = "" Then Exit Sub
			For Each c As Xceed.Grid.Column In grid_get_sorted_column_list(xgData)
				If InStr(c.FieldName, searchcol, CompareMethod.Text) > 0 Then
					xgData.CurrentColumn = c
					xgData.FirstVisibleColumn = c
					Exit Sub
				End If
			Next
			MsgBox("No column found containin """ & searchcol & """")
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Scans columns in the order grid_get_sorted_column_list returns them. It takes the first one
	''' whose DisplayableIndex is at least startcol and whose FieldName contains s, ignoring case,
	''' then makes it current and scrolls it into view. The "not found" message appears only when
	''' startcol is 0.
	''' </summary>
	Private Function FindCol(ByVal s As String, ByVal startcol As Short) As Boolean
		FindCol = False
		Try
			For Each c As Xceed.Grid.Column In grid_get_sorted_column_list(xgData)
				If c.DisplayableIndex >= startcol Then
					If InStr(c.FieldName, s, CompareMethod.Text) > 0 Then
						xgData.CurrentColumn = c
						xgData.FirstVisibleColumn = c
						FindCol = True
						Exit Function
					End If
				End If
			Next
			If startcol = 0 Then MsgBox("No column found containing """ & s & """")
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try

	End Function

	Private Sub mencolrefind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mencolrefind.Click
		Dim startcol As Short
		Try
			If xgData.CurrentColumn Is Nothing Then
				startcol = 0
			Else
				startcol = xgData.CurrentColumn.DisplayableIndex + 1
			End If
			' Searches from the column after the current one and wraps round to column 0 when
			' nothing follows. With the current column at index 4, columns from 5 are tried first,
			' then the whole list again. Only the wrapped search can show the "not found" message.
			If Not FindCol(searchcol, startcol) Then FindCol(searchcol, 0)
		Catch ex As Exception

		End Try
	End Sub
	Friend Function GetXG() As Xceed.Grid.GridControl
		GetXG = xgData
	End Function

	Private Sub menfontinc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menfontinc.Click
		ChangeFontSize((1))
	End Sub
	Private Sub menfontdec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menfontdec.Click
		ChangeFontSize((-1))
	End Sub
	''' <summary>
	''' font_change_amount keeps the net change, so +1, +1, -1 leaves 1. The same step is applied to
	''' both the data grid and the linked grid.
	''' </summary>
	Private Sub ChangeFontSize(ByVal amount_to_inc As Integer)
		Try
			font_change_amount = font_change_amount + amount_to_inc
			grid_increase_fontsize(xgData, amount_to_inc, True, True)
			grid_increase_fontsize(xgRel, amount_to_inc, True, True)
		Catch ex As Exception

		End Try
	End Sub

	Friend Function GetGroupByRowVisible() As Boolean
		GetGroupByRowVisible = GroupByRow1.Visible
	End Function

	Private Sub menlinkg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menlinkg.Click
		Try
			' The group-by row is added to the linked grid, and its visibility then follows the
			' menlinkb check state.
			grid_add_groupby_row((xgRel))
			grid_set_groupby_Visible((xgRel), menlinkb.Checked, False)

		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' The totals dialog needs grouped data, so it is refused when the linked grid has no groups.
	''' </summary>
	Private Sub menlinkcalc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menlinkcalc.Click
		If xgRel.Groups.Count = 0 Then
			MsgBox("This function can only be used when the data has been grouped", MsgBoxStyle.Information)
			Exit Sub
		End If
		dbadatatot.f = Me
		dbadatatot.ShowDialog()
	End Sub

	Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
		' Autosave writes only what changed, and not while the session is being saved on exit.
		If Not datasess Is Nothing And Not SavingSessionOnExit Then SessSaveSession(datasess, True, True)
	End Sub

	''' <summary>
	''' Copies window state into the session, then decides what to write. A full save always writes
	''' the parameters and the main grid. A change-only save writes the parameters only when
	''' ParmsChanged reports a change, and then resets the change flags. The linked grid is written
	''' when related data is shown; in change-only mode that happens only until
	''' HaveExporterdLinkedGrid is set. Errors are reported through err_msg_debug rather than
	''' raised.
	''' </summary>
	Public Sub SessSaveSession(data_session As datasession, ByVal OnlySaveChanges As Boolean, ByVal check_session_exists As Boolean)
		Try
			Dim resave_session As Boolean
			Dim save_related As Boolean
			Dim errs As String

			Try
				SessSetSessionFromWindow(data_session)
				If OnlySaveChanges Then
					resave_session = ParmsChanged(data_session.sessionparms)
				Else
					resave_session = True
				End If
				' Checks that the session exists only when the parameters are actually going to be
				' written.
				If check_session_exists And resave_session Then AQTSession.CheckSessionExists(ToolStripStatusLabel1)
				If resave_session Then
					data_session.SaveSessionParms()
					ResetParmsChanged(data_session.sessionparms)
				End If

				save_related = False
				If OnlySaveChanges Then
					If show_related And Not HaveExporterdLinkedGrid Then save_related = True
				Else
					SessionSaveGrid(True, data_session, False)
					If show_related Then save_related = True
				End If
				If save_related And Not AreExportingLinkedGRid Then
					SessionSaveGrid(False, data_session, True)
					HaveExporterdLinkedGrid = True
				End If
				' If the linked grid was written earlier but related data is now hidden, it is
				' removed from the session.
				If HaveExporterdLinkedGrid And Not show_related And Not AreExportingLinkedGRid Then data_session.RemoveLinkedGrid()
				' The layout file is rewritten only by change-only saves, and only after the grid
				' style has changed; the flag is then cleared.
				If OnlySaveChanges And grid_style_changed Then
					errs = data_session.GetDataGridLayoutFileName(0)
					save_layout(errs, False)
					grid_style_changed = False
				End If
			Catch ex As Exception
				err_msg_debug("Unable to save Data session ", ex.Message, "")
			End Try
		Finally

		End Try
	End Sub
	''' <summary>
	''' The database name falls back to dbadata_dbname when there is no connection or the connection
	''' has an empty basename.
	''' </summary>
	Friend Sub SessSetSessionFromWindow(ByVal data_session As datasession)
		Try
			Try
				If db Is Nothing Then
					data_session.dbname.parmvalue = dbadata_dbname
				Else
					data_session.dbname.parmvalue = db.basename
					If db.basename = "" Then data_session.dbname.parmvalue = dbadata_dbname
				End If
				With data_session
					.queryname.parmvalue = queryname
					.querytime.parmvalue = querytime
					.show_related.parmvalue = set_yn(show_related, False)
					If show_related Then .related_query.parmvalue = cmbrel.Text
					.caption.parmvalue = dbadata_button_caption
					.buttoncaption.parmvalue = sbutt.Text
					.buttonid.parmvalue = sbutt.Name
					.pivotdisplay.parmvalue = pivot_display
					.multresultsets.parmvalue = mult_result_sets
					' The current row is saved as its index among the data rows. It stays blank
					' when no row is current or the current row is not a data row, such as a group
					' header.
					.Currentrow.parmvalue = ""
					If Not xgData.CurrentRow Is Nothing Then
						If TypeOf (xgData.CurrentRow) Is Xceed.Grid.DataRow Then
							.Currentrow.parmvalue = xgData.DataRows.IndexOf(xgData.CurrentRow)
						End If
					End If
					.showparmspanel.parmvalue = set_yn(panelparms.Visible And menparms.Checked, False)
					.displayingfile.parmvalue = set_yn(is_external_file, False)
					If layout_file <> "" Then .layoutfile.parmvalue = layout_file
				End With
			Catch ex As Exception
				err_msg_debug("SetDataSession", ex.Message, "")
			End Try
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Loads the saved grid data with its layout file only if the data file exists; otherwise the
	''' grid is left untouched.
	''' </summary>
	Public Sub SessLoadGrid(ByVal open_datasess As datasession)
		Dim err As String = open_datasess.GetDataGridFileName(0)
		If (fileexists((err), False)) Then
			grid_read((err), open_datasess.GetDataGridLayoutFileName(0), qinfo, statinfo1, False, False, True)
		End If
	End Sub
End Class
