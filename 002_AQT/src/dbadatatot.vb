' A dialog lets the user choose Sum, Average, Max, Min and Count group statistics for the columns
' of the grid owned by the dbadata form in f. On load it saves f's current group calculations and
' footer text, builds a checkbox grid with one row per column of f's grid, and ticks boxes from
' the saved GroupCalc entries. Each checkbox change calls sample_text, which rebuilds the
' GroupCalc collection and footer text and writes both straight back to f. Cancel restores the
' saved values. OK copies the options to f and calls ApplyGroupCalc. f must be assigned before the
' form loads.
Option Strict Off
Option Explicit On

Imports Xceed.Utils
Imports Xceed.Utils.Collections
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports Xceed.Grid

Friend Class dbadatatot
	Inherits System.Windows.Forms.Form
	Public f As dbadata
	''' <summary>
	''' Indexed from 1 by the running calculation number; sample_text grows it with ReDim Preserve
	''' once more than 20 calculations are ticked.
	''' </summary>
	Dim calc_cols_text(20) As String
	Dim numcalcs As Short
	Dim gridLoading As Boolean
	Friend group_xg As Xceed.Grid.GridControl
	''' <summary>
	''' Rebuilt by sample_text on every checkbox change and set from f.groupcals on load;
	''' comok_Click refuses to continue while it is Nothing.
	''' </summary>
	Dim groupCalsCol As Collection
	''' <summary>
	''' Snapshot of f's state taken on load, needed because sample_text overwrites f.groupcals and
	''' f.groupcalsText as soon as a box is ticked.
	''' </summary>
	Dim origGroupcals As Collection
	Dim origGroupcalsText As String
	
	''' <summary>
	''' Finds each case-insensitive "groupcalc", then reads the text between the next "(" and ")"
	''' and requires a number from 1 to numgroups; for example "groupcalc(3)" with numgroups 2 shows
	''' the error and returns False.
	''' </summary>
	Private Function check_formula(ByRef formula As String, ByRef numgroups As Short) As Boolean
		
		Dim o, c As Integer
		Dim s As String
		
		Dim i As Short
		Dim v As Object
		
		check_formula = False
		o = 1
		
		While o
			o = InStr(o, formula, "groupcalc", CompareMethod.Text)
			If o > 0 Then o = InStr(o, formula, "(")
			If o > 0 Then
				c = InStr(o, formula, ")")
				s = Mid(formula, o + 1, c - o - 1)
				If IsNumeric(s) Then
					Val(s)
					If CDbl(s) < 1 Or CDbl(s) > numgroups Then
						GoTo check_error
					End If
				Else
					GoTo check_error
				End If
			End If
		End While
		
		check_formula = True
		Exit Function
		
check_error: 
		MsgBox("Formula contains an invalid GroupCalc")
	End Function
	
	''' <summary>
	''' Adds one row per column of f's grid, clears every checkbox to False, then ticks the boxes
	''' named by f.groupcals and restores the footer and option checkboxes from f.
	''' </summary>
	Private Sub load_grid()
		On Error GoTo err_load_grid
		Dim col As Short
		Dim DataRow1 As Xceed.Grid.DataRow
		Dim [cbool] As Boolean
		Dim i As Integer
		
		'load column names, used and statistic
		For col = 0 To f.GetXG.Columns.Count - 1
			DataRow1 = xg.DataRows.AddNew
			DataRow1.Cells(0).Value = f.GetXG.Columns(col).Title
			' The source column index is kept in Tag so sample_text can look the column title up
			' again with Integer.Parse.
			DataRow1.Tag = f.GetXG.Columns(col).Index
			
			'set column read only
			[cbool] = Not (GridColIsNumeric(f.GetXG.Columns(col)))
			' Only the Sum and Avg cells (1 and 2) are locked for non-numeric columns; Max, Min
			' and Count stay editable.
			DataRow1.Cells(1).ReadOnly = [cbool]
			DataRow1.Cells(2).ReadOnly = [cbool]
			
			If [cbool] Then
				DataRow1.Cells(1).BackColor = Me.BackColor
				DataRow1.Cells(2).BackColor = Me.BackColor
			End If
			
			DataRow1.EndEdit()
			DataRow1 = Nothing
		Next 
		
		'set data row values to false
		For col = 0 To xg.DataRows.Count - 1
			For i = 1 To xg.Columns.Count - 1
				xg.DataRows(col).Cells(i).Value = False
			Next 
		Next 
		
		'assign events to each column checkbox so current cell is updated
		For col = 1 To 5
			' While a checkbox editor is active, its CheckedChanged event is routed to
			' checkBox_CheckedChanged, so each click updates the cell at once.
			AddHandler xg.Columns(col).CellEditorManager.ActivatingControl, AddressOf CheckBoxEditor_ActivatingControl
			AddHandler xg.Columns(col).CellEditorManager.DeactivatingControl, AddressOf CheckBoxEditor_DeactivatingControl
		Next
		
		'if no groupcals then don't continue
		If Not f.groupcals Is Nothing Then
			If f.groupcals.Count >= 1 Then
			Else : Exit Sub
			End If
		Else
			Exit Sub
		End If
		
		'load footer text
		txtfooter.Text = f.groupcalsText
		
		'load data row values based on groupcalcs collection
		Dim numcalcs As Short
		numcalcs = f.groupcals.Count
		
		For col = 1 To numcalcs
			' Rows are matched by column title, not by the index stored in Tag.
			setGridValues(CType(f.groupcals.Item(col), GroupCalc).colname, CType(f.groupcals.Item(col), GroupCalc).statistic)
		Next 
		
		'set group cals textrow checkbox
		ckbTextRow.Checked = f.groupcalsTxtRow
		
		'show when collapsed
		chkscoll.Checked = f.groupcalsShowWhenCollapsed
		
		xg.SingleClickEdit = True
		Exit Sub
		
err_load_grid: 
		err_msg_simple("load_grid", Err.Description, "")
	End Sub
	
	Private Sub CheckBoxEditor_ActivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
		
		Dim cb As WinCheckBox = DirectCast(e.Control, WinCheckBox)
		
		' Attach the event handler.
		AddHandler cb.CheckedChanged, AddressOf checkBox_CheckedChanged
	End Sub
	
	Private Sub CheckBoxEditor_DeactivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
		
		Dim cb As WinCheckBox = DirectCast(e.Control, WinCheckBox)
		
		' Detach the event handler.
		RemoveHandler cb.CheckedChanged, AddressOf checkBox_CheckedChanged
	End Sub
	
	''' <summary>
	''' Copies the clicked state into the template control and the current cell, so the new value is
	''' already in the grid when sample_text reads every cell.
	''' </summary>
	Private Sub checkBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
		
		' Get the control instance from the editor.
		Dim cb As WinCheckBox = CType(xg.CurrentCell.CellEditorManager.TemplateControl, WinCheckBox)
		cb.Checked = CType(sender, WinCheckBox).Checked
		
		xg.CurrentCell.Value = CType(sender, WinCheckBox).Checked
		
		sample_text()
	End Sub
	
	Private Sub setGridValues(ByVal col As String, ByVal stat As Xceed.Grid.StatFunction)
		Dim r As Integer
		
		If xg.Columns.Count < 1 Then
			Exit Sub
		End If
		
		If xg.DataRows.Count < 1 Then
			Exit Sub
		End If
		
		'look for column name
		For r = 0 To xg.DataRows.Count - 1
			
			' Titles are compared after trimming, so every row with a matching title is ticked.
			If xg.DataRows(r).Cells(0).Value.ToString.Trim = col.Trim Then
				'set stat
				Select Case stat
					Case Xceed.Grid.StatFunction.Sum
						xg.DataRows(r).Cells(1).Value = True
					Case Xceed.Grid.StatFunction.Avg
						xg.DataRows(r).Cells(2).Value = True
					Case Xceed.Grid.StatFunction.Max
						xg.DataRows(r).Cells(3).Value = True
					Case Xceed.Grid.StatFunction.Min
						xg.DataRows(r).Cells(4).Value = True
					Case Xceed.Grid.StatFunction.Count
						xg.DataRows(r).Cells(5).Value = True
				End Select
				
			End If
			
		Next 
	End Sub
	
	''' <summary>
	''' Walks rows top to bottom and, within each row, cells 1 to 5, numbering each ticked box in
	''' that order; Sum and Max ticked on column A plus Count on column B give "Sum of A is
	''' GroupCalc(1) ... Max of A is GroupCalc(2) ... Count of B is GroupCalc(3)".
	''' </summary>
	Private Sub sample_text()
		Dim i As Short
		Dim r As Integer
		Dim pos As Integer
		Dim s, s2, copy_text, sub_text, s3 As String
		Dim stat, j As Short
		Dim col_num As String
		
		Try
			groupCalsCol = New Collection
			
			s2 = ""
			sub_text = ""
			numcalcs = 0
			
			txtfooter.Text = ""
			
			For r = 0 To xg.DataRows.Count - 1
				For i = 1 To 5
					' Option Strict Off lets the cell's Object value be compared with False
					' directly.
					If xg.DataRows(r).Cells(i).Value <> False Then
						
						Select Case i
							Case 1
								copy_text = "Sum"
								stat = Xceed.Grid.StatFunction.Sum
							Case 2
								copy_text = "Average"
								stat = Xceed.Grid.StatFunction.Avg
							Case 3
								copy_text = "Max"
								stat = Xceed.Grid.StatFunction.Max
							Case 4
								copy_text = "Min"
								stat = Xceed.Grid.StatFunction.Min
							Case 5
								copy_text = "Count"
								stat = Xceed.Grid.StatFunction.Count
							Case Else
								copy_text = ""
						End Select
						
						
						Dim gc As New GroupCalc
						
						'get column name
						col_num = xg.DataRows(r).Tag
						
						'increment groupcals counter
						numcalcs += 1
						
						'assign to collection and object
						gc.colname = xg.DataRows(r).Cells(0).Value
						gc.statistic = stat
						
						groupCalsCol.Add(gc)
						
						s = copy_text & " of " & f.GetXG.Columns(Integer.Parse(col_num)).Title & " is GroupCalc(" & numcalcs & ") "
						
						If numcalcs > UBound(calc_cols_text) Then ReDim Preserve calc_cols_text(numcalcs)
						calc_cols_text(numcalcs) = copy_text & " of " & f.GetXG.Columns(Integer.Parse(col_num)).Title & ":"
						
						If s2 = "" Then
							s2 = s
						Else
							s2 = s2 & " " & s
						End If
						
					End If 'value for calution requested
				Next 'i
			Next 'r
			
			'set text in footer textbox
			txtfooter.Text = s2
			' The new collection and text replace f's values immediately, before OK or Cancel is
			' chosen.
			f.groupcals = groupCalsCol
			f.groupcalsText = txtfooter.Text
			
		Catch ex As Exception
			MsgBox("dbadatatot > sample_text: " & ex.Message)
		End Try
		
	End Sub

	Private Sub setup_grid()
		xg.DataRows.Clear()
		xg.Columns.Clear()

		' Cell indices 0 to 5 of these six columns are the ones setGridValues, load_grid and
		' sample_text address directly.
		grid_setcols_xg(xg, "Column,Sum,Avg,Max,Min,Count", "200,60,60,60,60,60", False, "s,b,b,b,b,b", "", "t,f,f,f,f,f", True, "", False, "")

		xg.Title = "Calculations"
		ColumnManagerRow1.Visible = True
		GroupByRow1.Visible = False
		ColumnManagerRow1.AllowColumnReorder = False

		set_font_xg(xg, opt.db_fontname.value, opt.db_fontsize.value, True, True, opt.db_fontscript.value)

		xg.SingleClickEdit = True
	End Sub
	
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		' Only the collection and footer text are restored; the text-row and show-when-collapsed
		' options are written to f only by OK.
		f.groupcals = origGroupcals
		f.groupcalsText = origGroupcalsText
		Me.Close()
	End Sub
	
	Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
		show_help(44, Me)
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		
		' This is Nothing only when f.groupcals was Nothing on load and no checkbox has changed
		' since.
		If groupCalsCol Is Nothing Then
			MsgBox("Could not find any groupings")
			Exit Sub
		End If
		
		'set options
		f.groupcalsTxtRow = ckbTextRow.Checked
		f.groupcalsText = txtfooter.Text
		f.groupcalsShowWhenCollapsed = chkscoll.Checked
		
		' The options must be copied to f first, because ApplyGroupCalc runs against f's current
		' settings.
		f.ApplyGroupCalc()
		
		'check same number of groupcalcs on same column - ONLY ONE GROUPCAL WILL BE USED!
		If Not ckbTextRow.Checked Then
			If CheckNumCalsOnColumn(groupCalsCol) Then MsgBox("Only one calculation will be made for each column. To calculate more, select: Show as text row")
		End If
		
		Me.Close()
	End Sub
	
	''' <summary>
	''' For each entry, counts all entries with the same column name and returns True at the first
	''' count above one; for example, Sum and Max both on column A return True.
	''' </summary>
	Private Function CheckNumCalsOnColumn(ByVal c As Collection) As Boolean
		Dim found As Boolean
		
		Try
			
			found = False
			Dim col As String
			col = ""
			
			Dim i As Integer
			Dim oldcol, count As Integer
			
			oldcol = 0
			count = 0
			
			For i = 1 To c.Count
				count = 0
				col = CType(c.Item(i), GroupCalc).colname
				
				For Each obj As GroupCalc In c
					If obj.colname = col Then count += 1
				Next
				
				If count > 1 Then Return True
				
			Next
			
			Return False
			
		Catch ex As Exception
			Return False
		End Try
	End Function
	
	''' <summary>
	''' Turns "$n" placeholders into a quoted concatenation expression; "Total $1" becomes "'Total '
	''' &amp; GroupCalc(1) " once the trailing "&amp; ''" is cut. Counting down from 10 replaces
	''' "$10" before "$1" can consume its prefix.
	''' </summary>
	Private Function change_text(ByRef s As String) As String
		
		If InStr(s, "$") = 0 Then
			change_text = s
		Else
			change_text = "'" & s & "'"
			For cnt As Short = 10 To 1 Step -1
				change_text = Replace(change_text, "$" & cnt, "' & GroupCalc(" & cnt & ") & '")
			Next 
			
			'remove last ' & '
			If Strings.Right(change_text, 4) = "& ''" Then
				change_text = Strings.Left(change_text, Len(change_text) - 4)
			End If
		End If
	End Function
	
	''' <summary>
	''' Reverses change_text: the quoted form is replaced first, then any bare GroupCalc(n) left
	''' over. A leading quote is dropped, and the result is passed to ModString.remove_last_char
	''' with a quote.
	''' </summary>
	Private Function unchange_text(ByRef s As String) As String
		Dim i As Short
		Dim vin As String
		
		vin = s
		
		For i = 1 To 10
			vin = Replace(vin, "' & GroupCalc(" & i & ") & '", "$" & CStr(i))
			vin = Replace(vin, "GroupCalc(" & i & ")", "$" & CStr(i))
		Next 
		
		If Strings.Left(vin, 1) = "'" Then vin = Mid(vin, 2)
		
		unchange_text = ModString.remove_last_char(vin, "'")
	End Function
	
	Private Sub dbadatatot_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Module1.initialise_form(Me, False)
		' Taken before load_grid runs, so Cancel returns f to its state when the dialog opened.
		origGroupcals = f.groupcals
		origGroupcalsText = f.groupcalsText
		txtfooter.Text = ""
		
		gridLoading = True 'bugfix
		
		'setup grid to receive options
		grid_setup_xg(xg, True, True, "simple")
		
		'setup grid and populate with variables
		setup_grid()
		load_grid()
		
		gridLoading = False 'bugfix
		
		'set collection from f
		groupCalsCol = f.groupcals
		' The footer is editable only while the text-row option is on; ckbTextRow was set by
		' load_grid just above.
		If ckbTextRow.Checked = False Then
			txtfooter.Enabled = False
		End If
		
		If opt.grid_format.value = False Then MsgBox("Note: to use Group Calculations you should set Options > Display Options > ""Use Correct Data Types for Grid Columns"" (then refresh the grid)", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp)
	End Sub
	
	Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
		If xg.CurrentRow Is Nothing Then
			Exit Sub
		End If
		
		' A read-only Sum cell marks a non-numeric column, as set in load_grid.
		If xg.DataRows(xg.DataRows.IndexOf(xg.CurrentRow)).Cells(1).ReadOnly = True Then
			ToolStripStatusLabel1.Text = "Note: column is not numeric. Sum and Avg are disabled"
		Else
			ToolStripStatusLabel1.Text = ""
		End If
		
	End Sub
	
	Private Sub dataRowTemplate1_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.CellValueChanged

	End Sub

	''' <summary>
	''' Keeps the footer's enabled state matched to the text-row checkbox after load.
	''' </summary>
	Private Sub ckbTextRow_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbTextRow.CheckStateChanged
		If ckbTextRow.Checked = False Then
			txtfooter.Enabled = False
		Else
			txtfooter.Enabled = True
		End If
	End Sub
End Class
