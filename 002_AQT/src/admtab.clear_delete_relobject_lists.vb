Option Explicit On


Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Chart.Core
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Editors
Imports Xceed.Utils.Data
Imports Xceed.Utils.Data.Filter
Imports Xceed.Utils.Collections
Imports Xceed.Utils.Math
Imports Syncfusion.Windows.Forms.Diagram
Imports System.Management

Imports System.Net.Mail
Imports System.Web
Imports System.Drawing.Printing
Imports System.Drawing

Imports Xceed.Chart
Imports Xceed.Chart.GraphicsCore

Partial Friend Class admtab
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "	
	Private WithEvents xglist1 As Xceed.Grid.GridControl
	Private WithEvents DataRow1 As Xceed.Grid.DataRow
	Private WithEvents cmr14 As Xceed.Grid.ColumnManagerRow
	Private WithEvents xgdet1 As Xceed.Grid.GridControl
	Private WithEvents DataRow2 As Xceed.Grid.DataRow
	Private WithEvents cmr15 As Xceed.Grid.ColumnManagerRow
	Private WithEvents xglist6 As Xceed.Grid.GridControl
	Private WithEvents drt14 As Xceed.Grid.DataRow
	Private WithEvents cmr16 As Xceed.Grid.ColumnManagerRow
	Private WithEvents xgauth As Xceed.Grid.GridControl
	Private WithEvents drt15 As Xceed.Grid.DataRow
	Private WithEvents cmr17 As Xceed.Grid.ColumnManagerRow
	Private WithEvents InsertionRow1 As Xceed.Grid.InsertionRow
	Friend WithEvents frmedit As System.Windows.Forms.Panel
	
#End Region

	Public Sub initec(ByRef ec As Syncfusion.Windows.Forms.Edit.EditControl)

		Call init_ec(ec, True, Nothing, False)

		' The editor is display-only: it is read-only and skipped when tabbing.
		With ec
			.BorderStyle = BorderStyle.FixedSingle
			.ReadOnly = True
			.TabStop = False
		End With

	End Sub
	Private Sub load_partition_collist()

		Try

			' Both the column grid and the partition grid must have columns before the combo can
			' be bound and filled.
			If xgcol_0.Columns.Count = 0 Then Exit Sub
			If xgcol1.Columns.Count = 0 Then Exit Sub

			'check if the column list box has been initialized
			If PartitionList_ComboBox Is Nothing Then
				PartitionList_ComboBox = New Xceed.Editors.WinComboBox
				xgcol1.Columns(0).CellEditorManager = New ComboBoxEditor(PartitionList_ComboBox)
				PartitionList_ComboBox.AllowFreeText = True
				PartitionList_ComboBox.SearchMode = Xceed.Editors.SearchMode.MatchStartsWith
			End If
			PartitionList_ComboBox.Items.Clear()

			'add in the column names from the column grid
			Dim dr As Xceed.Grid.DataRow
			For Each dr In xgcol_0.DataRows
				' Each item is an object array holding the first cell (the column name) of one row
				' in the column grid.
				PartitionList_ComboBox.Items.Add(New Object() {dr.Cells(0).Value})
			Next

		Catch ex As Exception
			err_msg_simple("admtab > load_partition_collist: ", ex.Message, "")
		End Try

	End Sub
	Private Sub set_commandbutton_left(ByRef admp As admparm, ByRef tx As TextBox)

		On Error GoTo err1

		If admp Is Nothing = True Then Exit Sub
		' Places the button 5 pixels right of the text box. For example, Left 100 and Width 200
		' gives 305.
		If admp.combutton Is Nothing = False Then admp.combutton.Left = tx.Left + tx.Width + 5

		Exit Sub
err1:
		err_msg_simple("set_comm", Err(), "")

	End Sub
	Private Function check_has_tabname() As Boolean

		' The result is False when adm is missing or an error occurs. A name is required only in
		' new mode.
		check_has_tabname = False

		Try
			If adm Is Nothing Then Exit Function

			'table must be named before columns can be added
			check_has_tabname = True
			If Mode = "new" Then
				If adm.fullname = "" Then
					MsgBox("Warning: you must specify a table name first")
					check_has_tabname = False
				End If
			End If

		Catch ex As Exception
			err_msg_simple("admtab > check_has_tabname: ", ex.Message, "")
		End Try

	End Function
	Private Sub clear_relobject_one(ByVal xglist As Xceed.Grid.GridControl, ByRef clear_relobj_list As Boolean, ByVal indexno As Integer)

		' clean the related objects for this tab item
		' and dont use xcoll as it wont pick up new ones
		' sometimes you will need to delete the related object to re-set stuff.

		Dim relobj As admobj
		Dim sql As String

		On Error GoTo err_clear

		' Grids without a related object in their Tag are skipped, because there is nothing to
		' clear.
		If xglist Is Nothing Then Exit Sub
		If xglist.Tag Is Nothing Then Exit Sub

		relobj = CType(xglist.Tag, admrelobj).relobj
		If relobj Is Nothing = True Then Exit Sub

		If clear_relobj_list = True Then xglist.DataRows.Clear()

		Call admin_get_object_defaults_obj(db, relobj, True, True)
		Call populate_data(relobj, "prop", 1, False)
		Call adm_clear_subobjects_obj(relobj)

		' The label is reset to "Delete" before the button is hidden, so it does not come back
		' showing "Undelete".
		If get_comdel(indexno).Visible = True Then
			get_comdel(indexno).Text = "Delete"
			get_comdel(indexno).Visible = False
		End If

		get_commod(indexno).Visible = False

		Exit Sub

err_clear:
		sql = ADM_TAB & "clr_relobj_one"
		With Err()
			err_msg_simple(sql, .Description, "")
		End With

	End Sub
	Private Sub clear_relobjects()

		' clean the related objects for this tab item
		' and dont use xcoll as it wont pick up new ones
		' sometimes you will need to delete the related object to re-set stuff.

		Try
			Dim i As Short
			For i = 0 To 5
				Call clear_relobject_one(get_xglist(i), True, i)
			Next

		Catch ex As Exception
			err_msg_simple("admtab > clear_relobjects: ", ex.Message, "")
		End Try

	End Sub
	Private Sub clear_window_data()

		Dim i, count As Short

		On Error GoTo err_clr

		' clear window and get defaults
		Call admin_get_object_defaults_obj(db, adm, True, True)
		Call populate_data(adm, Mode, modeindex, True)
		Call adm_clear_subobjects_obj(adm)
		Call clear_relobjects()

		'get rid of any changes that have been recorded for this object
		If Mode = "alt" Then
			count = adm.Parameters.Count
			For i = 1 To count
				CType(adm.Parameters.Item(i), admparm).changed = False
			Next
		End If

		Exit Sub

err_clr:
		err_msg_simple(ADM_TAB & "clr_win_data", Err())

	End Sub
	Private Sub delete_col(ByRef xg As Xceed.Grid.GridControl, ByVal index As Short)

		'the current row of the grid is the one to be deleted

		' if the datarow tag is:
		'     new then just remove the row from the grid (its not in the database, yet)
		'     error then delete the row (wasnt added successfully - prob row existed already)
		'     deleted then just re-instate it (make it normal and show it)
		'     default it should already exist, so (if delsql is not null) just mark it deleted 
		'               (will be deleted when window is saved)

		Dim strt As String ' start of tag
		Dim st As String
		Dim font0, font1 As System.Drawing.Font

		On Error GoTo err_delcol

		Dim datarow1 As Xceed.Grid.DataRow = CType(xg.CurrentRow, Xceed.Grid.DataRow)
		Dim comlab As String
		comlab = ""

		If datarow1 Is Nothing Then Exit Sub

		strt = CStr(datarow1.Tag)

		Dim crow As Xceed.Grid.CellRow

		' In new mode no column exists in the database yet, so every row is removed outright.
		If strt = "new" Or strt = "error" Or Mode = "new" Then
			'just remove the datarow and its hidden cell
			datarow1.Remove()

		ElseIf strt = "deleted" Then
			'change to normal and show it again
			datarow1.Tag = "existing"
			comlab = "D"
			datarow1.BackColor = System.Drawing.Color.White
			font0 = New Font(datarow1.Font, FontStyle.Regular)
			datarow1.Font = font0
			'its existing, turn off the delete and change the command button to 'delete'
			crow = datarow1
			' This reapplies the read-only state for an existing row. crow is passed ByRef, so the
			' row is read back from it.
			Call adm_set_readonly_onerow_xg(db, Mode, crow, colobj(index))
			datarow1 = CType(crow, Xceed.Grid.DataRow)

		Else
			'check if it has delsql - if it has, then delete the datarow and show as such
			'if it is just an optional field then stop
			If Len(colobj(index).DelSQL) > 0 Then
				datarow1.Tag = "deleted"
				comlab = "Und"
				font1 = New Font(datarow1.Font, FontStyle.Strikeout)
				datarow1.BackColor = System.Drawing.Color.Yellow
				datarow1.Font = font1
			End If
		End If

		'change the command button label
		If comlab <> "" Then
			If comlab = "D" Then ' its the delete button
				comdelcol.Text = "Delete Column"
			Else
				comdelcol.Text = "Undelete"
			End If
		End If

		Exit Sub

err_delcol:
		st = ADM_TAB & "delcol"
		With Err()
			err_msg_simple(st, .Description, "")
		End With

	End Sub
	Private Sub delete_sub(ByRef xg As Xceed.Grid.GridControl, ByRef subobj As admobj)

		' if the datarow tag is:
		'     new then just remove the row from the grid (its not in the database, yet)
		'     error then delete the row (wasnt added successfully - prob row existed already)
		'     deleted then just re-instate it (make it normal and show it)
		'     default it should already exist, so (if delsql is not null) just mark it deleted 
		'               (will be deleted when window is saved)

		Dim strt As String ' start of tag
		Dim st As String
		Dim font0, font1 As System.Drawing.Font

		On Error GoTo err_delcol

		Dim datarow1 As Xceed.Grid.DataRow = CType(xg.CurrentRow, Xceed.Grid.DataRow)

		If datarow1 Is Nothing Then Exit Sub

		strt = CStr(datarow1.Tag)

		Dim crow As Xceed.Grid.CellRow
		Dim cell1 As Xceed.Grid.Cell

		If strt = "new" Or strt = "error" Then
			'just remove the datarow and its hidden cell
			datarow1.Remove()

		ElseIf strt = "deleted" Then
			'change to normal and show it again
			datarow1.Tag = "existing"
			datarow1.BackColor = System.Drawing.Color.White
			font0 = New Font(datarow1.Font, FontStyle.Regular)
			datarow1.Font = font0
			crow = datarow1
			Call adm_set_readonly_onerow_xg(db, Mode, crow, subobj)
			datarow1 = CType(crow, Xceed.Grid.DataRow)
			' On undelete, a row with any cell tagged "alt" is re-marked "alt" and its changed
			' cells are highlighted again. Pending edits stay visible this way.
			For Each cell1 In CType(datarow1, Xceed.Grid.CellRow).Cells
				If cell1.Tag = "alt" Then
					datarow1.Tag = "alt"
					cell1.BackColor = System.Drawing.Color.Yellow
				End If
			Next

		Else
			'if it is just an optional field then stop
			If Len(subobj.DelSQL) > 0 Then
				font1 = New Font(datarow1.Font, FontStyle.Strikeout)
				datarow1.BackColor = System.Drawing.Color.Yellow
				datarow1.Font = font1
				For Each cell1 In CType(datarow1, Xceed.Grid.CellRow).Cells
					datarow1.Tag = "alt"
					cell1.BackColor = System.Drawing.Color.Yellow
				Next
				datarow1.Tag = "deleted"
			End If
		End If

		Exit Sub

err_delcol:
		st = ADM_TAB & "delcol"
		With Err()
			err_msg_simple(st, .Description, "")
		End With

	End Sub
	Private Sub delete_relobj(ByRef xg As Xceed.Grid.GridControl, ByRef dr As Xceed.Grid.DataRow, ByRef deleterow As Boolean, ByVal comdel As System.Windows.Forms.Button, ByVal index As Short)

		'the input is the datarow to be deleted

		' if the datarow tag is:
		'     new then just hide the row (its not in the database, yet)
		'     error then hide the row (wasnt added successfully - prob row existed already)
		'     deleted then just re-instate it (make it normal)
		'     default it should already exist, so just mark it deleted

		Dim strt As String ' start of tag
		Dim font0, font1 As System.Drawing.Font
		Dim st As String
		Dim admin As admobj = Nothing

		On Error GoTo err_delcol

		If dr Is Nothing Then Exit Sub

		strt = CStr(dr.Tag)

		If strt = "new" Or strt = "error" Then
			'just remove the datarow and related object, and choose another row
			dr.Visible = False
			' The hidden row was the source of this related object, so the object is reset to its
			' defaults and its sub-objects are cleared.
			admin = CType(xg.Tag, admrelobj).relobj
			If admin Is Nothing = False Then
				Call admin_get_object_defaults_obj(db, admin, True, True)
				Call populate_data(admin, "prop", 1, False)
				Call adm_clear_subobjects_obj(admin)
			End If
			With dr
				Dim i As Short
				' The row is hidden, not removed, so the indexes stay stable. Selection moves to
				' the next visible row below, then the nearest visible row above, and otherwise to
				' no row.
				For i = .Index + 1 To xg.DataRows.Count - 1
					If xg.DataRows.Item(i).Visible = True Then
						xg.CurrentRow = xg.DataRows.Item(i)
						GoTo ex
					End If
				Next
				For i = (.Index - 1) To 0 Step -1
					If xg.DataRows.Item(i).Visible = True Then
						xg.CurrentRow = xg.DataRows.Item(i)
						GoTo ex
					End If
				Next
				xg.CurrentRow = Nothing
ex:
			End With
			Call xglist_CurrentRow(xg, index)

		ElseIf strt = "deleted" Then
			'change to normal and show it again
			dr.Tag = "existing"
			comdel.Text = "Delete"
			font0 = New Font(dr.Font, FontStyle.Regular)
			dr.Font = font0
			dr.BackColor = System.Drawing.Color.White

		Else
			dr.Tag = "deleted"
			comdel.Text = "Undelete"
			font1 = New Font(dr.Font, FontStyle.Strikeout)
			dr.Font = font1
			dr.BackColor = System.Drawing.Color.Yellow
		End If

		Exit Sub

err_delcol:
		st = ADM_TAB & "del_relobj"
		With Err()
			err_msg_simple(st, .Description, "")
		End With

	End Sub
	Private Sub populate_relobject_list(ByRef xg As Xceed.Grid.GridControl, ByRef objtitle As String, ByRef get_all_data As Boolean, ByRef relobj_from As admrelobj)

		Dim r, i, NCOL As Short
		Dim dr As Xceed.Grid.DataRow
		Dim rel As admrelobj
		Dim j As Integer
		Dim st As String


		On Error GoTo err_pgrid

		If adm Is Nothing = True Then Exit Sub
		If xg Is Nothing Then Exit Sub

		rel = CType(xg.Tag, admrelobj)
		If rel Is Nothing = True Then Exit Sub

		' Columns(0).Tag acts as a "list already loaded" flag. It is set before the fetch, so a
		' nested call from the related-object or list code returns at this check instead of
		' looping.
		If xg.Columns(0).Tag = True Then Exit Sub 'already done

		xg.Columns(0).Tag = True 'prevents a loop with relobject and getlist
		loading_relobj_list = True

		' A title ending in "s" is treated as a list of objects, and any other title as the
		' details of a single object.
		If strRight(objtitle, 1) <> "s" Then
			tsstatmsg.Text = "Getting details of " & LCase(objtitle)
		Else
			tsstatmsg.Text = "Getting list of " & adm_get_object_title_plural(objtitle)
		End If
		If dbug Then
			mod_trace("adm_get_relobj", "---------->", "Get list of " & objtitle, "", "", "", "", "", "")
		End If

		If copy_from_diff_entry And relobj_from Is Nothing = False Then
			'list needs to be found from indicated entry (for datasource lists)
			Call adm_get_relobject_list_obj(copy_from_db, copy_adm, relobj_from, tsstatmsg, comabort)
		Else
			'need to work out if any copies are going on and set accordingly.
			Call adm_get_relobject_list_obj(copy_from_db, adm, rel, tsstatmsg, comabort)
		End If

		With xg
			.DataRows.Clear()
			NCOL = .Columns.Count

			For r = 1 To query_results_rows  'go through query_results to fill the grid
				dr = xg.DataRows.AddNew

				' In new or redef mode nothing is in the database yet, so rows are tagged "new".
				' delete_relobj then hides them instead of marking them deleted.
				If Mode = "new" Or Mode = "redef" Then
					dr.Tag = "new"
				Else
					dr.Tag = "existing"
				End If

				For i = 1 To query_results_cols
					' query_results is 1-based and the grid cells are 0-based. Only the first
					' NCOL-1 result columns are copied, so the last grid column is never filled
					' here. For example, with NCOL = 4 and 6 result columns, values 1..3 go to
					' cells 0..2.
					If i < NCOL Then
						CType(dr, Xceed.Grid.CellRow).Cells(i - 1).Value = query_results(r, i)
					End If
				Next

				CType(dr, Xceed.Grid.CellRow).Cells(0).Tag = ""
				CType(dr, Xceed.Grid.CellRow).EndEdit()
				dr = Nothing
			Next

		End With

		'will the details need to be populated straight away? passed as a parameter (for users)
		If get_all_data = True Then
			For Each dr In xg.DataRows
				If copy_from_diff_entry = True Then
					Call get_relobject_data(xg, dr, True, relobj_from)
				Else
					Call get_relobject_data(xg, dr, True, Nothing)
				End If
			Next
		End If

		'expand grid
		Call GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)

		tsstatmsg.Text = format_word("object", xg.DataRows.Count, False) & " found"
		loading_relobj_list = False

		With xg
			.CurrentRow = Nothing
			If xg.DataRows.Count > 0 Then
				' The first row is selected and its details are loaded explicitly.
				xg.CurrentRow = xg.DataRows.Item(0)
				'call get the first related object
				Call get_relobject_data(xg, CType(xg.DataRows.Item(0), Xceed.Grid.DataRow), False, Nothing)
			End If
		End With
		' Finds which tab slot (0 to 6) holds xg so the matching buttons are set.
		For j = 0 To 6
			If xg Is get_xglist(j) Then
				r = j
				Exit For
			End If
		Next

		Call set_relobj_buttons(xg, r)

		Exit Sub

err_pgrid:
		st = ADM_TAB & "pop_relobj_list"
		With Err()
			err_msg_simple(st, .Description, "")
		End With

		' The loading flag is cleared on the error path too, so later current-row handling is not
		' left thinking a load is still running.
		loading_relobj_list = False
		Exit Sub
		Resume Next

	End Sub
	Private Sub populate_auth_data()

	End Sub
End Class
