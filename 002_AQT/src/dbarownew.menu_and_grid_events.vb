' Handles the row editor form's menus, toolbar and grid events. The centre is menmode_Click, which
' sets the mode held in upmode ("*" display, "U" update, "D" delete, "I" and "N" insert) and
' upmoden, reconfigures grid columns 1, 2 and 4, and reloads rows when entering or leaving insert
' modes. GetVals, xg_CurrentCellChanged and xg_CurrentRowChanged read upmode to decide what to
' allow. ts_ItemClicked routes toolbar buttons by name to the same menu handlers, so both paths
' behave alike. Shared form state includes has_made_changes, PreviousRow, beforeval, Gridloading
' and the selection helper gridsel.
Imports System.Runtime.InteropServices
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Utils.Data
Imports Xceed.Utils.Wpf
Imports Xceed.Utils.Controls
Imports Xceed.Utils.Collections

Partial Friend Class dbarownew
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The mode index comes from the sender's Tag, so the five menu items and the toolbar, which
	''' passes the matching _menmode item, share this handler; a non-numeric Tag gives Val 0, which
	''' is display mode.
	''' </summary>
	Private Sub menmode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menmode_0.Click, _menmode_1.Click, _menmode_2.Click, _menmode_3.Click, _menmode_4.Click

		Dim Index As Short = Val(eventSender.tag)

		On Error GoTo menmode_Click_Error

		' Any pending cell edit is ended before the unsaved-changes check so the typed value is
		' part of the grid when check_changes runs.
		If gridsel IsNot Nothing Then gridsel.ResetSelection()

		If xg.CurrentCell IsNot Nothing Then
			If xg.CurrentCell.IsBeingEdited Then
				xg.CurrentCell.LeaveEdit(True)
			End If
		End If

		Dim oldupmode As String

		' Only a switch from an editing mode to display, delete or new mode with unsaved changes
		' prompts. If check_changes returns False the whole switch is abandoned, leaving menus and
		' mode unchanged. Display and delete reload the rows here to drop the edits; new mode is
		' reloaded further down.
		If (upmode = "U" Or upmode = "I" Or upmode = "N") And (Index = 0 Or Index = 2 Or Index = 4) And has_made_changes Then
			If Not check_changes() Then
				Exit Sub
			End If
			If has_made_changes And (Index = 0 Or Index = 2) Then
				has_made_changes = False
				get_row_new(False, False)
			End If
			has_made_changes = False
		End If

		set_caption()
		_menmode_0.Checked = (Index = 0)
		_menmode_1.Checked = (Index = 1)
		_menmode_2.Checked = (Index = 2)
		_menmode_3.Checked = (Index = 3)
		_menmode_4.Checked = (Index = 4)

		oldupmode = upmode

		' Column 1 is the Where or Include tick column, column 2 the new-value column and column 4
		' the value column, which is writable only in update and insert modes.
		Select Case Index
			Case 0
				upmode = "*"
				xg.Columns(1).Visible = False   'where
				xg.Columns(2).Visible = False   'new
				xg.Columns(4).ReadOnly = True
				pictbut.Visible = False
				PreviousRow = Nothing

				lblmsg.Visible = False

			Case 1
				upmode = "U"
				comupd.Text = "Update"
				xg.Columns(1).Visible = True
				xg.Columns(1).Title = "Where"
				xg.Columns(2).Visible = True   'new
				xg.Columns(4).ReadOnly = False
				pictbut.Visible = True

				lblmsg.Visible = True

			Case 2
				upmode = "D"
				comupd.Text = "Delete"

				xg.Columns(1).Visible = True 'where
				xg.Columns(1).Title = "Where"
				xg.Columns(2).Visible = False 'new
				xg.Columns(4).ReadOnly = True
				pictbut.Visible = True


				lblmsg.Visible = False

			Case 3, 4
				If Index = 3 Then
					upmode = "I"
				Else
					upmode = "N"
				End If
				comupd.Text = "Insert"
				xg.Columns(1).Visible = True  'include
				xg.Columns(1).Title = "Include"
				xg.Columns(2).Visible = False   'new
				xg.Columns(4).ReadOnly = False
				pictbut.Visible = True

				lblmsg.Visible = True

		End Select

		' A column is editable exactly when it is shown, so hidden columns cannot be changed from
		' the keyboard.
		xg.Columns(1).ReadOnly = Not xg.Columns(1).Visible
		xg.Columns(2).ReadOnly = Not xg.Columns(2).Visible

		upmoden = Index

		On Error Resume Next


		On Error GoTo menmode_Click_Error

		set_caption()

		If Index = 0 Then

			setup_display_mode()

			chktdate.Visible = False

		Else

			setup_update_mode()

			chktdate.Visible = (aqt_type = "O")

			setup_check_boxes(False)

		End If

		' Rows are reloaded whenever new mode is entered or left, e.g. "N" to "I" reloads here
		' even though the test below does not fire.
		If oldupmode = "N" Or upmode = "N" Then
			get_row_new(False, False)
		End If

		comcheck.Visible = (upmode = "U") Or (upmode = "D")

		If Not formload Then resize_cols_new()

		' True when exactly one of the old and new modes is an insert mode; e.g. "U" to "I"
		' reloads with True as the second argument, "I" to "N" does not pass here, and "U" to "N"
		' reloads both here and above.
		If Not ((oldupmode = "N" Or oldupmode = "I") = (upmode = "I" Or upmode = "N")) Then
			get_row_new(False, True)
		End If

		Me.ToolTip1.SetToolTip(comupd, "You can also run your " & comupd.Text & " with F5")

		set_mode_checked()

		' Called with Nothing arguments to refresh the status bar and side buttons for the current
		' row under the new mode.
		xg_CurrentRowChanged(Nothing, Nothing)

		gridsel.StartSel()

		resize_form()
		Exit Sub

menmode_Click_Error:
		err_msg_simple("menmode_Click", Err.Description, "")


	End Sub

	Private Sub menoptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menoptions.Click

		Try

			opt_flag = "N"
			dbaoptions.start_tab = "gen"
			dbaoptions.db = db
			dbaoptions.ShowDialog()
		Catch ex As Exception
			err_msg_simple("dbarow2 > menoptions_Click: ", ex.Message, "")
		End Try

	End Sub

	''' <summary>
	''' Replaces the editor's selected text with the clipboard text and puts the caret after it;
	''' e.g. "abcdef" with start 2, length 2 and clipboard "XY" gives "abXYef" with the caret at 4.
	''' With no current cell or an editor that is not a WinTextBox, the exception is reported
	''' through err_msg_simple.
	''' </summary>
	Private Sub menpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpaste.Click, cm_menpaste.Click

		Try
			Dim value As String = clipboard_get()

			Dim dx As WinTextBox = xg.CurrentCell.CellEditorControl
			If dx IsNot Nothing Then
				Dim pos As Integer = dx.TextBoxArea.SelectionStart
				Dim origtext As String = dx.TextBoxArea.Text.Remove(pos, dx.TextBoxArea.SelectionLength)
				dx.TextBoxArea.Text = origtext.Insert(pos, value)
				dx.TextBoxArea.SelectionStart = pos + value.Length
			End If

		Catch ex As Exception
			err_msg_simple("dbarow2 > menpaste_Click: ", ex.Message, "")
		End Try
	End Sub

	''' <summary>
	''' After get_pks a zero in indnum(3) is treated as no primary key found and the user is offered
	''' set_pk; set_pk_cols runs either way.
	''' </summary>
	Private Sub menpk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpk.Click, cm_menpk.Click

		On Error GoTo menpk_Click_Error

		get_pks()
		If indnum(3) = 0 Then
			If MsgBox("Could not find the Primary Key for " & dbarow_tabname_quoted & vbCrLf & "Do you want to define a Key for the table?", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes Then
				set_pk(dbarow_tabname_quoted)
			End If

		End If

		set_pk_cols()

		Exit Sub

menpk_Click_Error:
		err_msg_simple("menpk_Click", Err.Description, "")

	End Sub


	Private Sub menprintd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprintd.Click

		Grid_Print(xg)
	End Sub

	Private Sub menquotes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menquotes.Click, cm_menquotes.Click

		On Error GoTo menq_Click_Error

		' The flag is toggled first so set_checked and do_quote_strings both see the new value.
		quotestrings = Not quotestrings
		set_checked()

		do_quote_strings()

		Exit Sub

menq_Click_Error:
		err_msg_simple("menq", Err.Description, "")

	End Sub

	Private Sub menreload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreload.Click

		Try
			If xg.CurrentCell IsNot Nothing Then
				If xg.CurrentCell.IsBeingEdited Then
					xg.CurrentCell.LeaveEdit(True)
				End If
			End If

			' Reload is skipped when check_dbadata_active returns False; afterwards each value
			' cell's foreground colour is reset, clearing any per-cell colouring.
			If Not check_dbadata_active() Then Exit Sub

			get_row_new(False, False)
			resize_cols_new()

			For Each dr As DataRow In xg.DataRows
				dr.Cells(4).ResetForeColor()
			Next dr

		Catch ex As Exception
			err_msg_simple("dbarow2 > menreload_Click: ", ex.Message, "")
		End Try

	End Sub

	Private Sub menroll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menroll.Click

		Try
			' The returned string's length decides whether an error occurred, but the text shown
			' is errmsg. A rollback error is shown and processing continues; under autocommit a
			' db_trans error is shown and set_trans_mode is skipped.
			If Len(db_rollback(db, True, True)) > 0 Then MsgBox(errmsg)
			If opt.autocommit(db) Then
				If Len(db_trans(db, False, True)) > 0 Then MsgBox(errmsg) : Exit Sub
			End If

			set_trans_mode()

		Catch ex As Exception
			err_msg_simple("dbarow2 > menroll_Click: ", ex.Message, "")
		End Try
	End Sub

	''' <summary>
	''' Running from the menu behaves exactly as pressing the update button.
	''' </summary>
	Private Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click, cm_menrun.Click

		comupd_Click(comupd, New EventArgs())
	End Sub

	Private Sub menselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menselall.Click, cm_menselall.Click
		gridsel.SelectColumn(xg.Columns(4))
		' The count reported assumes one value cell per data row in the selected column 4.
		statupd.Text = format_word("cell", xg.DataRows.Count, False) & " selected"

	End Sub

	Private Sub mensetkey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensetkey.Click, cm_mensetkey.Click

		set_pk(dbarow_tabname_quoted)
		set_pk_cols()
	End Sub

	Private Sub menstype_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menstype.Click, cm_menstype.Click

		' Toggles column 3, then syncs the menu and toolbar check marks and resizes the form for
		' the changed width.
		xg.Columns(3).Visible = Not xg.Columns(3).Visible
		set_checked()
		resize_form()
	End Sub

	Private Sub set_checked()
		' Errors are ignored so the method still runs when the toolbar has no "Quote" or "Prop"
		' item; the Count test covers grids built with fewer than four columns.
		On Error Resume Next

		menquotes.Checked = quotestrings
		If xg.Columns.Count > 3 Then
			menstype.Checked = xg.Columns(3).Visible
		Else
			menstype.Checked = False
		End If
		CType(ts.Items("Quote"), ToolStripButton).Checked = quotestrings
		CType(ts.Items("Prop"), ToolStripButton).Checked = menstype.Checked

	End Sub

	Private Sub mentbcust_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentbcust.Click

		Try
			If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then show_toolbar()
		Catch ex As Exception
			err_msg_simple("dbarow2 > mentbcust_Click: ", ex.Message, "")
		End Try

	End Sub

	Private Sub menvals_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menvals_0.Click, _menvals_1.Click, _menvals_2.Click
		Dim Index As Short = Val(eventSender.tag)

		GetVals(Index)


	End Sub

	''' <summary>
	''' Does nothing in display mode. Index 0, 1 and 2 choose list type "V", "X" or "C" for
	''' show_listvals; any other index leaves lstvaltype as it was.
	''' </summary>
	Private Sub GetVals(ByVal index As Integer)
		Try

			If upmode = "*" Then Exit Sub

			Select Case index
				Case 0
					lstvaltype = "V"
				Case 1
					lstvaltype = "X"
				Case 2
					lstvaltype = "C"
			End Select

			show_listvals()

		Catch ex As Exception
			err_msg_simple("dbarow2 > GetVals: ", ex.Message, "")
		End Try
	End Sub

	Private Sub xg_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged

		Try

			If xg.CurrentCell Is Nothing Then Exit Sub

			' Moving with Shift held extends the selection from its anchor, otherwise a new
			' selection starts; both are skipped while Gridloading is set.
			If Not Gridloading Then
				If gridsel IsNot Nothing Then
					If My.Computer.Keyboard.ShiftKeyDown Then
						gridsel.EndSelection()
					Else
						gridsel.StartSel()
					End If
				End If
			End If

			' In update and insert modes arriving on the value column opens the editor at once.
			' Exceptions in this handler are ignored.
			If (upmode = "U" Or upmode = "I" Or upmode = "N") And xg.CurrentColumn.Index = 4 Then
				xg.CurrentCell.EnterEdit()

			End If

		Catch ex As Exception

		End Try

	End Sub

	Private Sub _statupd_Panel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Only texts longer than 30 characters are shown in a message box.
		If Len(statupd.Text) > 30 Then
			msg_box((statupd.Text), Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
		End If
	End Sub

	Private Sub xg_CurrentColumnChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xg.CurrentColumnChanged

	End Sub

	Private Sub xg_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged

		' Ignored while the grid is loading, with no current row or with no data rows; otherwise
		' side buttons 0 to 3 and 5 are enabled and button 4 depends on the column type below.
		If Gridloading Then Exit Sub

		On Error GoTo xg_CurrentRowChanged_Error

		Dim valstring As String
		Dim coltype, coltype_p As String
		Dim is_aqtfile As Boolean
		Dim isdate As Boolean
		Dim dr As DataRow
		Dim lstcoll As Collection

		If xg.CurrentRow Is Nothing Then
			Exit Sub
		End If

		valstring = ""

		On Error GoTo xg_CurrentRowChanged_Error

		If xg.DataRows.Count < 1 Then Exit Sub

		For i As Integer = 0 To 3
			comex(i).Enabled = True
		Next i

		comex(5).Enabled = True

		dr = xg.CurrentRow

		PreviousRow = dr

		' Without a connection only the name from cell 0 is shown and the type-dependent setup is
		' skipped.
		If db Is Nothing Then
			tssName.Text = dr.Cells(0).Value
			Exit Sub
		End If

		set_col_names(StatusStrip1, dr)

		coltype = tsslType.Text

		' In editing modes a value recognised by isaqtfile, or a column type islobtype accepts
		' with 1000 as its argument, shows button 3.
		If upmode = "I" Or upmode = "N" Or upmode = "U" Then
			If Not dr.Cells(4).Value Is Nothing Then
				valstring = dr.Cells(4).Value.ToString
			Else
				valstring = ""
			End If
			If isaqtfile(valstring) Then
				is_aqtfile = True
			End If

			If islobtype(db, coltype, 1000) Then
				is_aqtfile = True
			End If
		End If

		If dr.Cells(4).Value IsNot Nothing Then
			beforeval = dr.Cells(4).Value
		End If


		comex(3).Visible = is_aqtfile

		' The match is case-insensitive, so "DATETIME" and "TIMESTAMP" both count; the caption
		' becomes "Select " plus the cased type, except TIMESTAMP uses the shorter "Sel
		' Timestamp".
		isdate = (InStr(1, coltype, "date", CompareMethod.Text) > 0 Or InStr(1, coltype, "time", CompareMethod.Text) > 0)

		mendate.Enabled = isdate
		comex(4).Visible = isdate

		' Button 4 is placed at button 3's vertical position.
		comex(4).Top = comex(3).Top

		coltype_p = "Select " & docase(coltype, 3, False)
		If UCase(coltype) = "TIMESTAMP" Then
			coltype_p = "Sel Timestamp"
		End If
		comex(4).Text = coltype_p

		' Len of a null value is 0, so an empty cell reports zero characters.
		statupd.Text = "Text length: " & format_word("character", Len(dr.Cells("Value").Value), True)

		' For aqt_type "O" with a type containing "RAW" in an editing mode, the input hint
		' replaces the length text.
		If db.aqt_type = "O" And InStr(coltype, "RAW") > 0 And Not upmode = "*" Then
			statupd.Text = "Enter a string value or binary value in form 0x303132"
		End If

		' Cell 0's Tag holds the list of choices for this column, if any; while the cell is selected
		' it may hold its saved colours instead. The combo is loaded only in editable modes.
		lstcoll = TryCast(dr.Cells(0).Tag, Collection)

		If Not lstcoll Is Nothing And upmode <> "*" Then
			load_grid_combo(dr, lstcoll)
		End If


		Exit Sub

xg_CurrentRowChanged_Error:
		err_msg_simple("dbarow2 > CurrentRowChanged", Err.Description, "")
	End Sub

	Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ts.ItemClicked

		' Separators can be clicked but have no action. Each name maps to its menu handler, and
		' mode buttons pass the matching _menmode item so its Tag supplies the index; unmatched
		' names are reported only when philc is set.
		If TypeOf e.ClickedItem Is ToolStripSeparator Then Exit Sub

		Select Case e.ClickedItem.Name
			Case "cut" : mencut_Click(mencut, New System.EventArgs())
			Case "copy" : mencopy_Click(mencopy, New System.EventArgs())
			Case "print" : menprintd_Click(menprintd, New System.EventArgs())
			Case "paste" : menpaste_Click(menpaste, New System.EventArgs())
			Case "refresh" : menreload_Click(menreload, New System.EventArgs())
			Case "first" : menfirst_Click(menfirst, New System.EventArgs())
			Case "left" : comprev_Click(comprev, New System.EventArgs())
			Case "right" : comnext_Click(comnext, New System.EventArgs())
			Case "last" : menlast_Click(menlast, New System.EventArgs())
			Case "rowdisp" : menmode_Click(_menmode_0, New System.EventArgs())
			Case "rowdel" : menmode_Click(_menmode_2, New System.EventArgs())
			Case "rowdup" : menmode_Click(_menmode_3, New System.EventArgs())
			Case "rownew" : menmode_Click(_menmode_4, New System.EventArgs())
			Case "rowupd" : menmode_Click(_menmode_1, New System.EventArgs())
			Case "quote" : menquotes_Click(menquotes, New System.EventArgs())
			Case "text" : menextend_Click(menextend, New System.EventArgs())
			Case "getvals" : menvals_Click(_menvals_0, New System.EventArgs())
			Case "prop" : menstype_Click(menstype, New System.EventArgs())
			Case "key" : menpk_Click(menpk, New System.EventArgs())
			Case Else
				If philc Then
					MsgBox("Unknown action: " & e.ClickedItem.Name)
				End If
		End Select
	End Sub


	Private Sub statmsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.Click
		If Len(statupd.Text) > 30 Then
			msg_box(statupd.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
		End If

	End Sub

	Private Sub statupd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statupd.TextChanged
		Dim newheight As Integer
		' The form is resized only when the panel's height differs from the last recorded height,
		' which oldpanelheight then stores.
		set_toolstrip_color(statupd)
		newheight = statupd.Height
		If newheight <> oldpanelheight Then
			resize_form()
			oldpanelheight = newheight
		End If
	End Sub

	Private Sub menresize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menresize.Click, cm_menresize.Click
		' Each data row is returned to its default height.
		For Each dr As DataRow In xg.DataRows
			dr.ResetHeight()
		Next
	End Sub

	''' <summary>
	''' The context-menu items call GetVals and include with fixed indices instead of reading a Tag.
	''' </summary>
	Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cm__menvals_0.Click
		GetVals(0)
	End Sub

	Private Sub _menvals_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		GetVals(1)
	End Sub

	Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cm__menvals_2.Click
		GetVals(2)
	End Sub

	Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cm__meninc_0.Click
		include(0)
	End Sub

	Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cm__meninc_1.Click
		include(1)
	End Sub

	Private Sub cm__menvals_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cm__menvals_1.Click
		GetVals(1)
	End Sub
End Class
