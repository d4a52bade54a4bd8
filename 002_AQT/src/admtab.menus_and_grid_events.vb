' Handles the menus, tab changes, layout and grid events of a form that edits a table definition
' held in the adm object, with behaviour chosen by Mode ("new", "redef", "alt" or "prop"). Index
' accessors map 0 to 6 onto the related-object list grids, their buttons, panels and split
' containers, and a tab whose Tag is t uses list index t - 3. Column grids keep edit state in
' tags: a row's Tag holds "new", "existing", "alt" or "deleted", and each cell's Tag keeps the
' value it had when its row first became current. xgcol_rowchange takes that snapshot and
' xgcol_cell_changed compares against it to colour altered cells and flag the row. Flags such as
' settingup, loading_cols and loading_relobj_list make the handlers return early while grids are
' being filled.
Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Chart.Standard
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Reporting
Imports Xceed.Utils.Drawing
Imports Xceed.Utils.Text
Imports Xceed.Utils.Xml
Imports Syncfusion.Edit.Windows
Imports Xceed
Imports AQTDatabase
Imports Syncfusion.XlsIO
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms
Imports System.Threading.Thread
Imports System.ComponentModel
Partial Friend Class admtab
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Lays out the tab control between the title or description and the status message, then
	''' stretches the controls inside each tab. Example: with the description empty, lbltitle.Top +
	''' lbltitle.Height = 55 and statmsg.Top = 500, so h = 60 and ss.Height = 500 - 60 - 5 = 435.
	''' </summary>
	Public Sub do_resize()

		' Any failing step, such as a control that is not yet sized, is skipped and the rest of
		' the layout still runs.
		On Error Resume Next

		Dim h As Integer
		Dim ssh As Integer
		Dim x As Integer
		Dim frmht As Integer

		' Returns while the form is very narrow or before adm is set, so nothing is laid out
		' during setup.
		If Me.Width < 100 Then Exit Sub
		If adm Is Nothing Then Exit Sub

		ss.Width = Me.Width - 40
		If Len(txtdesc.Text) > 0 Then
			h = txtdesc.Top + txtdesc.Height + 5
		Else
			h = lbltitle.Top + lbltitle.Height + 5
		End If
		ss.Top = h

		ssh = statmsg.Top - h - 5

		' When frame1 is shown it sits 5 pixels above the status message, and the tab control then
		' stops 5 pixels above frame1 instead.
		If frame1_visible Then
			frame1.Top = statmsg.Top - frame1.Height - 5
			ssh = frame1.Top - h - 5
		End If
		ss.Height = ssh

		maxtxtwidth = 150
		If maxtxtwidth < 600 Then maxtxtwidth = 600

		' Each visible tab's main control fills its split container less a 10 pixel margin; tab 3
		' pairs with SplitContainer1, which is also what get_sc(0) returns.
		If tabvisible(3) Then xgdet0.Height = SplitContainer1.Height - xgdet0.Top - 10
		If tabvisible(4) Then xgdet1.Height = SplitContainer7.Height - xgdet1.Top - 10
		If tabvisible(5) Then xgdet2.Height = SplitContainer3.Height - xgdet2.Top - 10
		If tabvisible(6) Then ec0.Height = SplitContainer4.Height - ec0.Top - 10
		If tabvisible(7) Then SplitContainer8.Height = SplitContainer5.Height - SplitContainer8.Top - 10
		If tabvisible(9) Then ec2.Height = SplitContainer2.Height - ec2.Top - 10

		' In prop mode the list grids take the full height; in other modes frm0's height is
		' reserved below every list grid.
		If Mode = "prop" Then
			frmht = 0
		Else
			frmht = frm0.Height
		End If

		' Example: split container height 400, grid top 30 and frm0 height 60 give a grid height
		' of 400 - 30 - 10 - 60 = 300.
		For i As Int16 = 0 To 6
			x = get_xglist(i).Top
			get_xglist(i).Height = get_sc(i).Height - x - 10 - frmht
		Next

		pnl_alias.Height = xglist5.Height

	End Sub
	''' <summary>
	''' Builds statements into sysadmin.adm_sql_entries from the grid. In new mode a first pass with
	''' the next-to-last argument True returns the missing mandatory parameters; if any are returned
	''' the user is told and the entries are cleared. Otherwise new and redef build create DDL and
	''' other modes build alter DDL.
	''' </summary>
	Private Sub gen_sql(ByRef include_title As Boolean)

		On Error GoTo err_handler

		Dim realrun As Boolean

		Dim ddl As String

		If dbug Then mod_trace("adm_gen_sql", "---------->", "Gen SQL for " & Me.Text, "", "", "", "", "", "")

		If Mode = "new" Then
			ddl = sysadmin.adm_gen_ddl_fromgrid_obj(db, "", adm, include_title, realrun, True, Mode, tsstatmsg, comabort, "p", 0, 0, 0, True, False)
			If Len(ddl) > 0 Then
				MsgBox("The following mandatory parameters have not been given" & vbNewLine & ddl)
				sysadmin.adm_sql_entries.Clear()
				Exit Sub
			End If
		End If

		' Clearing first ensures only statements from this run remain in the shared collection.
		sysadmin.adm_sql_entries.Clear()

		realrun = (Mode = "redef")

		If Mode = "new" Or Mode = "redef" Then
			realrun = (Mode = "redef")
			Call sysadmin.adm_gen_ddl_fromgrid_obj(db, "", adm, include_title, realrun, True, Mode, tsstatmsg, comabort, "p", 0, 0, 0, False, False)
		Else
			Call sysadmin.adm_gen_ddl_fromgrid_alter_obj(db, db.db_group, "", adm, include_title, True, tsstatmsg, comabort)
		End If

		' An empty result is reported as no changes in alt mode and as no SQL in every other mode.
		If sysadmin.adm_sql_entries.Count = 0 Then
			If Mode = "alt" Then
				MsgBox("You haven't made any changes")
			Else
				MsgBox("There is no SQL to run")
			End If
			Exit Sub
		End If

		Exit Sub
err_handler:
		Call err_msg_simple(ADM_TAB & "gensql", Err.Description, "")

	End Sub
	''' <summary>
	''' Shows the parameter's description in the status strip, replacing it with schema instructions
	''' for a parameter whose special type is "s" and whose parameter type is "l".
	''' </summary>
	Private Sub set_description(ByVal admp As admparm)

		If admp Is Nothing Then Exit Sub

		tsstatmsg.Text = admp.Desc
		If admp.Special_Type = "s" And admp.ParmType = "l" Then tsstatmsg.Text = "Select a schema from the drop-down box, or enter a new one"
	End Sub
	''' <summary>
	''' Saves the window position, clears the rows of grids that are direct children of each tab
	''' page, releases adm and brings the main window forward. Grids held inside split containers or
	''' panels are not visited by this loop.
	''' </summary>
	Private Sub admtab_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		Try
			window_savepos_simple(Me, 3, 17, False, 0, 0)

			For Each c As TabPage In ss.TabPages
				For Each ctrl As Control In c.Controls
					If TypeOf ctrl Is Xceed.Grid.GridControl Then
						CType(ctrl, Xceed.Grid.GridControl).DataRows.Clear()
					End If
				Next
			Next

			adm = Nothing

			dbamdi.Activate()

		Catch ex As Exception
			Call err_msg_simple("admtab > admtab_FormClosed: ", ex.Message, "")
		End Try
	End Sub
	Private Sub menc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menc.Click
		Me.Close()
	End Sub
	''' <summary>
	''' The menu tag is zero-based while set_entry_case and docase take the case number one higher,
	''' so tag "2" applies case 3. The header entry is recased, the title resized, then column 0 of
	''' every column row.
	''' </summary>
	Private Sub mencase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mencase_5.Click, _mencase_4.Click, _mencase_2.Click, _mencase_1.Click, _mencase_0.Click

		'tag contains entry_case to be applied to the selected text in the current entry

		Dim i As Int16
		Dim t As String

		Try
			i = Val(eventSender.tag)

			set_entry_case(adm, i + 1)

			resize_title()

			'and now for the grid!
			For Each dr As Xceed.Grid.DataRow In xgcol_0.DataRows
				t = dr.Cells(0).Value
				dr.Cells(0).Value = docase(t, i + 1, False)
			Next

		Catch ex As Exception
			Call err_msg_simple("admtab > mencase_Click: ", ex.Message, "")
		End Try

	End Sub
	Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click

	End Sub
	Private Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
		Call show_help(510, Me)
	End Sub
	''' <summary>
	''' Routed through the button handler so the menu item and the button follow one path.
	''' </summary>
	Private Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
		Call comprev_Click(comprev, New System.EventArgs())
	End Sub
	Private Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
		Call comrun_Click(comrun, New System.EventArgs())
	End Sub
	Private Sub menselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menselall.Click

	End Sub

	''' <summary>
	''' The menu tag selects the transaction action passed to do_trans; setmode then refreshes the
	''' form's controls for the new state.
	''' </summary>
	Private Sub mentrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mentrans_2.Click, _mentrans_1.Click, _mentrans_0.Click

		Try
			Dim i As Short

			i = Val(eventSender.tag)
			Call do_trans(db, i)

			Call setmode()

		Catch ex As Exception
			Call err_msg_simple("admtab > mentrans_Click: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' Decides whether the delete-column button is shown for the current row and whether it reads
	''' Delete or Undelete. Example: Mode "alt", row tag "deleted" and a non-empty DelSQL show the
	''' button as Undelete; with DelSQL empty it stays hidden.
	''' </summary>
	Public Sub xgcol_rowchange(ByVal xgcol As Xceed.Grid.GridControl, ByVal index As Integer)

		On Error GoTo err_handler

		Dim r As Xceed.Grid.DataRow
		Dim type As String
		Dim show_onscreen As Boolean
		Dim inrow As InsertionRow
		Dim c As Cell
		Dim del_col As String

		If settingup Then Exit Sub
		If Mode = "prop" Then Exit Sub
		If xgcol Is Nothing Then Exit Sub
		If colobj(index) Is Nothing Then Exit Sub
		If xgcol.CurrentRow Is Nothing Then Exit Sub

		' The insertion row is the grid's blank entry row, not a DataRow; it is tagged "new" and r
		' is left Nothing so no snapshot is taken.
		If TypeOf xgcol.CurrentRow Is Xceed.Grid.InsertionRow Then
			inrow = CType(xgcol.CurrentRow, Xceed.Grid.InsertionRow)
			type = "new"
			inrow.Tag = type
			r = Nothing
		Else
			r = xgcol.CurrentRow
			type = r.Tag
		End If

		del_col = "D"

		If type = "new" Or Mode = "redef" Or Mode = "new" Then
			show_onscreen = True
		Else
			'this is getting complicated, because the row that we are talking about could well be an altered existing row.
			'or it could be a new row that has been done since aqt/dba was restarted, but its status on the grid will
			'still be new
			If Mode = "alt" Then
				If Len(colobj(index).DelSQL) > 0 Then
					Select Case type
						Case "existing"
							show_onscreen = True
						Case "deleted"
							show_onscreen = True
							del_col = "Und"
						Case "alt"
							show_onscreen = True
					End Select
				End If
			End If
		End If

		'we allow deletion EVEN IF THE TABLE WAS DROPPED OUTSIDE AQT - BY SOMEONE ELSE!

		If Not r Is Nothing Then
			' Records each cell's starting value once; later visits keep the first snapshot, and
			' xgcol_cell_changed compares Tag with Value to spot edits.
			For Each c In r.Cells
				If c.Tag Is Nothing Then c.Tag = c.Value
			Next
		End If

		' Although a "new" row normally shows the button, the insertion row always hides it.
		If TypeOf xgcol.CurrentRow Is Xceed.Grid.InsertionRow Then show_onscreen = False

		comdelcol.Visible = show_onscreen

		If show_onscreen Then
			If del_col = "D" Then
				comdelcol.Text = "Delete Column"
			Else
				comdelcol.Text = "Undelete"
			End If
		End If

		Exit Sub
err_handler:
		Call err_msg_simple("xgcol_rc", Err.Description, "")

	End Sub
	Private Sub sgcol_RowMove(ByVal eventSender As System.Object, ByVal eventArgs As String)

	End Sub
	''' <summary>
	''' Loads the data of the newly current related object and sets that list's buttons. When the
	''' list has no current row, only the modify button for that index is hidden.
	''' </summary>
	Public Sub xglist_CurrentRow(ByVal xglist As Xceed.Grid.GridControl, ByVal index As Int16)

		'this is used to set the buttons etc. when you move to another row in the chosen tab

		On Error GoTo err_handler

		If loading_relobj_list Then Exit Sub
		If AddingNewRow = True Then Exit Sub

		Dim old_row As Xceed.Grid.DataRow
		old_row = xglist.CurrentRow
		If old_row Is Nothing Then
			'if we get here, there is no current row, and we're moving on to create the first object in this list
			'so, we should do nothing
		Else
			Call get_relobject_data(xglist, old_row, False, Nothing)
			Call set_relobj_buttons(xglist, index)

			Exit Sub
		End If

		get_commod(index).Visible = False

		Exit Sub
err_handler:
		Call err_msg_simple("xglist_cl", Err.Description, "")

	End Sub
	''' <summary>
	''' Only rows tagged "new" open for modification on double-click; other tags are ignored. In
	''' this file only xglist0's double-click calls it.
	''' </summary>
	Public Sub xglist_dblclick(ByVal xglist As Xceed.Grid.GridControl)

		On Error GoTo err_handler

		Dim r As Xceed.Grid.DataRow
		Dim type As String

		r = xglist.CurrentRow
		If r Is Nothing Then Exit Sub

		type = r.Tag
		Select Case type
			Case "new"
				modify_related_object(xglist)
		End Select

		Exit Sub

err_handler:
		Call err_msg_simple("xglist_dc", Err.Description, "")
	End Sub
	''' <summary>
	''' The tab Tag decides the action: 2 loads the partition column list and shows both partition
	''' grids, and 3 to 9 map to list index 0 to 6 (tag 5 gives xglist2). Outside new mode that list
	''' is refilled using the tab caption and its buttons are reset. The edit frame shows only on
	''' the first tab, and the layout is redone.
	''' </summary>
	Private Sub ss_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ss.SelectedIndexChanged
		'this is definitely called whenever a tab is selected

		On Error GoTo err_handler

		Dim t As Int16
		Dim index As Int16

		t = Val(ss.SelectedTab.Tag)

		Select Case t
			Case 2 'this is partition stuff
				Call load_partition_collist()

				xgcol1.Visible = True
				xgcol2.Visible = True

		End Select

		frmedit.Visible = (ss.SelectedIndex = 0)

		If t > 2 And t < 10 And Mode <> "new" Then
			index = t - 3
			Dim tp As TabPage = ss.SelectedTab
			populate_relobject_list(get_xglist(index), tp.Text, False, Nothing)
			set_relobj_buttons(get_xglist(index), index)
		End If

		Call do_resize()

		Exit Sub

err_handler:
		Call err_msg_simple("ss_Click", Err.Description, "")
	End Sub
	''' <summary>
	''' Returns True at once outside new and redef. Otherwise it runs the mandatory check, then the
	''' numeric check, then requires at least one column row. On failure it focuses the control of
	''' parameter i when that index is valid and the control is enabled, shows the message and
	''' returns False.
	''' </summary>
	Private Function check_data() As Boolean
		'check that the user has entered all mandatory and numeric fields - returns TRUE if
		'EVERYTHING satisfactory

		On Error GoTo err_handler

		Dim i As Int16
		Dim j As Int16
		Dim s As String
		Dim ctrl As Control

		check_data = False

		i = 0
		j = 0
		s = ""

		'check mandatory here
		If Mode <> "new" And Mode <> "redef" Then
			check_data = True
			Exit Function
		End If
		s = sysadmin.check_mandatory_obj(adm, i)

		If Len(s) = 0 Then
			s = sysadmin.check_numeric_obj(adm, i)
		End If

		If Len(s) = 0 Then
			If xgcol_0.DataRows.Count = 0 Then
				s = "Warning: your table must have some columns"
			Else
				check_data = True
				Exit Function
			End If
		End If

		If adm.ParmOK(i) Then
			ctrl = CType(adm.Parameters(i), admparm).control
			If Not ctrl Is Nothing Then
				If ctrl.Enabled Then ctrl.Focus()
			End If
		End If

		MsgBox(s)

		Exit Function

err_handler:
		Call err_msg_simple(ADM_TAB & "check_data", Err.Description, "")

	End Function
	''' <summary>
	''' Status text over 40 characters is also shown in full in a message box; shorter text is left
	''' as is.
	''' </summary>
	Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsstatmsg.Click
		If Len(tsstatmsg.Text) > 40 Then msg_box(tsstatmsg.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
	End Sub
	''' <summary>
	''' Only the right button (value 2) records which editor index was chosen.
	''' </summary>
	Private Sub sv_MouseDown(ByRef index As Short, ByRef Buttons As Short, ByRef Shift As Short, ByRef x As Integer, ByRef y As Integer)
		If Buttons = 2 Then ed_selected = index
	End Sub
	''' <summary>
	''' Text boxes without an admparm in their Tag are ignored. Otherwise the box is resized to its
	''' text, the parameter gets the new value, and its command button is repositioned beside the
	''' resized box.
	''' </summary>
	Private Sub txt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		Dim txt As TextBox
		Dim ap As admparm

		Try
			txt = eventSender
			ap = txt.Tag
			If ap Is Nothing Then Exit Sub
			txt.Width = setwidth(txt.Text, maxtxtwidth, 120)
			Call change_value(ap, txt.Text)
			Call set_commandbutton_left(ap, txt)

		Catch ex As Exception
			err_msg_simple("admtab > txt_TextChanged: ", ex.Message, "")
		End Try

	End Sub
	''' <summary>
	''' Passes the text through the shared txtdetail to the modal detail dialog and writes the
	''' result back, which raises TextChanged and updates the parameter. Read-only boxes do not open
	''' the dialog.
	''' </summary>
	Private Sub txt_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		'this pops up an extra long window for viewing text that may well be too big for the screen

		Dim txt As TextBox

		Try
			txt = eventSender
			If txt.ReadOnly = False Then
				txtdetail = txt.Text
				dbatxtdetail.ShowDialog()
				txt.Text = txtdetail
			End If
		Catch ex As Exception
			err_msg_simple("admtab > txt_DoubleClick: ", ex.Message, "")
		End Try

	End Sub
	''' <summary>
	''' Maps a list index 0 to 6 to its grid; any other index returns Nothing, as do the matching
	''' accessors below.
	''' </summary>
	Private Function get_xglist(ByVal index As Int32) As Xceed.Grid.GridControl
		Dim xg As Xceed.Grid.GridControl = Nothing

		Select Case index
			Case 0
				xg = xglist0
			Case 1
				xg = xglist1
			Case 2
				xg = xglist2
			Case 3
				xg = xglist3
			Case 4
				xg = xglist4
			Case 5
				xg = xglist5
			Case 6
				xg = xglist6
		End Select

		get_xglist = xg

	End Function
	Private Function get_comnew(ByVal index As Int32) As System.Windows.Forms.Button
		Dim c As System.Windows.Forms.Button = Nothing

		Select Case index
			Case 0
				c = comnew0
			Case 1
				c = comnew1
			Case 2
				c = comnew2
			Case 3
				c = comnew3
			Case 4
				c = comnew4
			Case 5
				c = comnew5
			Case 6
				c = comnew6
		End Select

		get_comnew = c

	End Function
	Private Function get_comdel(ByVal index As Int32) As System.Windows.Forms.Button
		Dim c As System.Windows.Forms.Button = Nothing

		Select Case index
			Case 0
				c = comdel0
			Case 1
				c = comdel1
			Case 2
				c = comdel2
			Case 3
				c = comdel3
			Case 4
				c = comdel4
			Case 5
				c = comdel5
			Case 6
				c = comdel6
		End Select

		get_comdel = c

	End Function
	Private Function get_commod(ByVal index As Int32) As System.Windows.Forms.Button
		Dim c As System.Windows.Forms.Button = Nothing

		Select Case index
			Case 0
				c = commod0
			Case 1
				c = commod1
			Case 2
				c = commod2
			Case 3
				c = commod3
			Case 4
				c = commod4
			Case 5
				c = commod5
			Case 6
				c = commod6
		End Select

		get_commod = c

	End Function
	Private Function get_frm(ByVal index As Int32) As Panel
		Dim f As Panel = Nothing

		Select Case index
			Case 0
				f = frm0
			Case 1
				f = frm1
			Case 2
				f = frm2
			Case 3
				f = frm3
			Case 4
				f = frm4
			Case 5
				f = frm5
			Case 6
				f = frm6
		End Select

		get_frm = f

	End Function
	''' <summary>
	''' Only indexes 0 to 2 are mapped for the column grids.
	''' </summary>
	Private Function get_xgcol(ByVal index As Int32) As Xceed.Grid.GridControl
		Dim xg As Xceed.Grid.GridControl = Nothing

		Select Case index
			Case 0
				xg = xgcol_0
			Case 1
				xg = xgcol1
			Case 2
				xg = xgcol2
		End Select

		get_xgcol = xg

	End Function
	''' <summary>
	''' The order is not numeric: index 1 gives SplitContainer7 and index 6 gives SplitContainer2,
	''' and this must match the tab pairings in do_resize.
	''' </summary>
	Private Function get_sc(ByVal index As Int32) As SplitContainer
		Dim sc As SplitContainer = Nothing

		Select Case index
			Case 0
				sc = SplitContainer1
			Case 1
				sc = SplitContainer7
			Case 2
				sc = SplitContainer3
			Case 3
				sc = SplitContainer4
			Case 4
				sc = SplitContainer5
			Case 5
				sc = SplitContainer6
			Case 6
				sc = SplitContainer2
		End Select

		get_sc = sc

	End Function
	''' <summary>
	''' Each list grid forwards its row change with its own index so a single handler serves all
	''' seven.
	''' </summary>
	Private Sub xglist0_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist0.CurrentRowChanged
		Call xglist_CurrentRow(xglist0, 0)
	End Sub

	Private Sub xglist1_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist1.CurrentRowChanged
		Call xglist_CurrentRow(xglist1, 1)
	End Sub

	Private Sub xglist2_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist2.CurrentRowChanged
		Call xglist_CurrentRow(xglist2, 2)
	End Sub

	Private Sub xglist3_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist3.CurrentRowChanged
		Call xglist_CurrentRow(xglist3, 3)
	End Sub

	Private Sub xglist4_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist4.CurrentRowChanged
		Call xglist_CurrentRow(xglist4, 4)
	End Sub

	Private Sub xglist5_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist5.CurrentRowChanged
		Call xglist_CurrentRow(xglist5, 5)
	End Sub

	Private Sub xglist6_CurrentRowChanged(sender As Object, e As EventArgs) Handles xglist6.CurrentRowChanged
		Call xglist_CurrentRow(xglist6, 6)
	End Sub

	''' <summary>
	''' Changes made while columns are being loaded are ignored; otherwise the current cell of
	''' xgcol_0 is handled.
	''' </summary>
	Private Sub drt0_CellValueChanged(sender As Object, e As EventArgs) Handles drt0.CellValueChanged

		If loading_cols Then Exit Sub
		Call xgcol_cell_changed(xgcol_0.CurrentCell)

	End Sub

	''' <summary>
	''' Marks the form as changed and tracks edits. A change in xgcol_0's type column recomputes the
	''' row through set_type_na. In alt mode, a cell in an existing or altered row turns yellow and
	''' flags the row "alt" when its value differs from the snapshot, and loses its colour when it
	''' matches again. A parameter with special type "e" then refreshes the row's read-only cells.
	''' </summary>
	Private Sub xgcol_cell_changed(ByVal c As Xceed.Grid.Cell)

		On Error GoTo err_handler

		Dim this_xglist As Xceed.Grid.GridControl
		Dim i As Int16
		Dim t As String
		Dim ap As admobj

		Dim r As Xceed.Grid.Row

		If loading_cols Then Exit Sub
		If c Is Nothing Then Exit Sub
		If c.ParentColumn Is Nothing Then Exit Sub

		this_xglist = c.GridControl
		' A type column position of 0 stops all tracking for this call.
		If type_col = 0 Then Exit Sub

		r = c.ParentRow
		i = c.ParentColumn.Index
		t = r.Tag
		somethingchanged = True

		If Object.Equals(this_xglist, xgcol_0) Then
			If i = type_col Then
				If TypeOf r Is Xceed.Grid.DataRow Then
					set_type_na(CType(r, Xceed.Grid.DataRow), Mode)
				End If
				If TypeOf r Is Xceed.Grid.InsertionRow Then
					set_type_na(CType(r, Xceed.Grid.InsertionRow), Mode)
				End If
			End If
		End If

		If Mode = "alt" Then
			If t = "existing" Or t = "alt" Then
				If get_obj_value(c.Tag) <> get_obj_value(c.Value) Then
					c.BackColor = Color.Yellow
					r.Tag = "alt"
				Else
					c.ResetBackColor()
				End If
			Else
				If t Is Nothing Then
					r.BackColor = Color.Yellow
					r.Tag = "alt"
				End If
			End If
		End If

		' A row with no tag at the start of this call ends tagged "new".
		If t Is Nothing Then
			r.Tag = "new"
		End If

		' Grid column indexes start at 0 while the object's parameters sit one higher, so editing
		' column 2 checks parameter 3.
		i = i + 1
		ap = this_xglist.Tag
		If ap.ParmOK(i) Then
			If CType(ap.Parameters(i), admparm).Special_Type = "e" Then
				If TypeOf r Is Xceed.Grid.DataRow Then
					Call adm_set_readonly_onerow_xg(db, Mode, CType(r, Xceed.Grid.DataRow), ap)
				End If

				If TypeOf r Is Xceed.Grid.InsertionRow Then
					Call adm_set_readonly_onerow_xg(db, Mode, CType(r, Xceed.Grid.InsertionRow), ap)
				End If

			End If
		End If

		Exit Sub

err_handler:
		Call err_msg_simple("sgcol_ae", Err.Description, "")

		Exit Sub
		Resume Next

	End Sub
	Public Sub xgcol_EndingEdit(sender As Object, e As CancelEventArgs)

	End Sub
	Private Sub xglist0_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles xglist0.MouseDoubleClick
		Call xglist_dblclick(xglist0)
	End Sub

End Class
