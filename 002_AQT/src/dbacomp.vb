' Compares the columns of two database tables side by side in one grid. On load it builds the
' grid, may first ask for the second table, fills the database combo, then runs get_cols followed
' by Do_Compare. Every later change (database, table, sort option, previous or next pair) repeats
' that same pair of calls. get_cols loads column info into slots of the shared tabinfo array and
' builds per-table order arrays, sorted by name when compareby is 1. Do_Compare clears the grid
' and hands the comparison to do_tables_compare_Net. Settings are shared through comp, and
' previous/next walk the rows of comp.xg.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dbacomp
	Inherits System.Windows.Forms.Form
	'Compare 2 database tables
	Dim slotno1 As Short
	Dim slotno2 As Short
	Dim numcols1 As Short
	Dim numcols2 As Short
	''' <summary>
	''' 1-based arrays of column positions, filled by reset_sort and reordered by do_sort; index 0
	''' is unused.
	''' </summary>
	Dim order1() As Short
	Dim order2() As Short
	''' <summary>
	''' Larger of the two column counts, so both order arrays are sized for the longer table.
	''' </summary>
	Dim numrows As Short
	''' <summary>
	''' True while get_cols is running; previous/next ignore clicks during that time.
	''' </summary>
	Dim getting_cols As Boolean
	''' <summary>
	''' Zero-based index of the current row in comp.xg, used by the previous/next navigation.
	''' </summary>
	Dim rowno As Integer
    Dim gridsel As GridSelection
    ''' <summary>
    ''' Set while the grid is being filled so that xgcomp_CurrentCellChanged does not drive the
    ''' selection.
    ''' </summary>
    Dim loading_grid As Boolean
	Private Sub Do_Compare()
        'Compare the columns
        Try
            ' The grid columns are created in dbacomp_Load; until then there is nothing to fill.
            If xgcomp.Columns.Count = 0 Then _
                Exit Sub
            loading_grid = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            xgcomp.DataRows.Clear()

            ' The expression comp.compareby = 0 is passed as a Boolean: True when option 0
            ' (column-number order) is selected, False for option 1.
            do_tables_compare_Net(comp.db1, comp.schema1, comp.db2, comp.schema2, _
            comp.tabname1, comp.tabname2, comp.dbname2, comp.compareby = 0, xgcomp, _
            comabort, ToolStripStatusLabel1, False, "")

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            loading_grid = False
        Catch ex As Exception
            ' The cursor and flag are also reset on failure, so an error does not leave the wait
            ' cursor showing or selection handling switched off.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            loading_grid = False
            Call err_msg_simple("dbacomp > Do_Compare: ", ex.Message, "")
        End Try
	End Sub
	Private Sub do_sort(ByRef slotno As Short, ByRef order() As Short)
		'sort column names in number order
        Try
            Dim c2 As column_type
            Dim c1 As column_type
            Dim ii, i1, i2, itemp As Short
            ' Exchange sort over positions 1..count: each pair with ii < i2 is swapped in order
            ' when its names are out of order. Text comparison (mode 1) ignores case, so for names
            ' "b","A" order (1,2) becomes (2,1). The cols collection itself is never reordered.
            i1 = tabinfo(slotno).cols.Count
            For ii = 1 To i1 - 1 Step 1
                For i2 = ii + 1 To i1 Step 1
                    c1 = tabinfo(slotno).cols.Item(order(ii))
                    c2 = tabinfo(slotno).cols.Item(order(i2))
                    If StrComp(c1.Name, c2.Name, 1) > 0 Then
                        itemp = order(ii)
                        order(ii) = order(i2)
                        order(i2) = itemp
                    End If
                Next
            Next
        Catch ex As Exception
            Call err_msg_simple("dbacomp > do_sort: ", ex.Message, "")
        End Try
	End Sub
	Private Sub get_cols()
        'Get list of columns

		On Error GoTo err_renamed
        getting_cols = True
        ' The second table is looked up with comp.dbname2 as well; the first table passes an empty
        ' value there.
        slotno1 = get_colinfo(comp.db1, "", comp.schema1, comp.tabname1, "", "", "", ToolStripStatusLabel1, comabort, True, False, False, "", Nothing, False, "T", True, "", False)
        slotno2 = get_colinfo(comp.db2, "", comp.schema2, comp.tabname2, comp.dbname2, "", "", ToolStripStatusLabel1, comabort, True, False, False, "", Nothing, False, "T", True, "", False)

		If slotno1 > 0 Then
			numcols1 = tabinfo(slotno1).cols.Count
		Else
			numcols1 = 0
		End If
		If slotno2 > 0 Then
			numcols2 = tabinfo(slotno2).cols.Count
		Else
			numcols2 = 0
		End If
		' numrows must be set before reset_sort, which sizes both arrays from it.
		numrows = maxI(numcols1, numcols2)
		If numcols1 = 0 Then
			lblinfo1.Text = "Not found"
		Else
			lblinfo1.Text = format_word("col", numcols1, False)
		End If
		If numcols2 = 0 Then
			lblinfo2.Text = "Not found"
		Else
			lblinfo2.Text = format_word("col", numcols2, False)
		End If
		' Both arrays are reset even when a table was not found, because reset_sort depends only
		' on numrows and not on the slot.
		Call reset_sort(slotno1, order1)
		Call reset_sort(slotno2, order2)
		' Only the name option sorts; an empty table is skipped because do_sort would read a slot
		' that does not exist.
		If comp.compareby = 1 Then
			If numcols1 > 0 Then
				Call do_sort(slotno1, order1)
			End If
			If numcols2 > 0 Then
				Call do_sort(slotno2, order2)
			End If
		End If
		getting_cols = False
		Exit Sub
err_renamed: 
        ' Clearing the flag here keeps previous/next usable after a failed fetch.
        getting_cols = False
        Call err_msg_simple("get_cols", Err.Description, "")
	End Sub
	Private Sub reset_sort(ByRef slotno As Short, ByRef order() As Short)
		'reset order of columns to column order
		Try
			Dim ii As Short
			' With no columns in either table, the existing array is left untouched.
			If numrows = 0 Then Exit Sub
			' ReDim gives indices 0..numrows, so with numrows 3 the result is (0,1,2,3) and
			' position 0 is ignored.
			ReDim order(numrows)
			For ii = 1 To numrows
				order(ii) = ii
			Next
		Catch ex As Exception
			Call err_msg_simple("dbacomp > reset_sort: ", ex.Message, "")
		End Try
	End Sub
	Private Sub set_caption()
		'Show the file in the caption
		Try
			_txtfile_0.Text = get_tabname(comp.db1, comp.schema1, comp.tabname1, True, "", False, False, "")
			_txtfile_1.Text = get_tabname(comp.db2, comp.schema2, comp.tabname2, True, comp.dbname2, False, False, "")

			Me.Text = "Compare Columns"
		Catch ex As Exception
			Call err_msg_simple("dbacomp > set_caption: ", ex.Message, "")
		End Try
	End Sub
	Private Sub set_prev_next()
        Try
            If comp.xg Is Nothing Then
                menprev.Enabled = False
                mennext.Enabled = False
            Else
                ' Previous needs a row before the current one, next a row after it. With 5 rows
                ' and rowno 4, next is disabled.
                menprev.Enabled = rowno >= 1
                mennext.Enabled = rowno < comp.xg.DataRows.Count() - 1
            End If
        Catch ex As Exception
            Call err_msg_simple("dbacomp > set_prev_next: ", ex.Message, "")
        End Try
    End Sub
	Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmbdbs_1.SelectedIndexChanged
		'New database selected - get tables for new db
		Try
			Dim newdb As AQTDatabase
			newdb = Databases.GetComboItem(_cmbdbs_1)
			' Returns when the selection is unchanged, for example when comsel_Click sets the
			' combo itself after already updating comp.db2.
			If Object.Equals(newdb, comp.db2) Then Exit Sub

			comp.db2 = newdb
			' The old dbname2 belonged to the previous database, so it is cleared before
			' refetching.
			comp.dbname2 = ""
			Call get_cols()
			Call Do_Compare()
		Catch ex As Exception
			Call err_msg_simple("dbacomp > cmbdbs_SelectedIndexChanged: ", ex.Message, "")
		End Try
	End Sub
	Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comsel_1.Click
		'Select tabname for database 2
		Try
			Dim s As String
			' The shared dbanewtab dialog is configured through globals and properties before it
			' is shown, limited to picking a table from any database.
			dbanewtab_tabonly = True
			dbanewtab_schemaonly = False
			dbanewtab_comfrom = "C"
			dbanewtab.allow_diffdb = True
			dbanewtab.showdblist = True
			dbanewtab.showcopy = False
			dbanewtab.db = comp.db2
			dbanewtab.dbg = comp.db2.db_group
			' The default offered is the first table's schema and name, qualified for the second
			' database.
			s = get_tabname(comp.db2, comp.schema1, comp.tabname1, False, "", False, False, "")
			dbanewtab.set_table_list(s & Chr(1))
			dbanewtab.title = "Select table to compare to " & s
			dbanewtab_type = ""
			dbanewtab.ShowDialog()
			' An empty table name means the dialog was cancelled; comp is then left unchanged.
			If Len(dbanewtab_tabname) > 0 Then
				If Not Object.Equals(comp.db2, dbanewtab_db) Then
					comp.db2 = dbanewtab_db
					db_comp = comp.db2
					' Syncing the combo raises cmbdbs_SelectedIndexChanged, which exits because
					' comp.db2 already matches.
					_cmbdbs_1.SelectedItem = Databases.GetComboItemForDB(_cmbdbs_1, comp.db2)
				End If
				split_tabname(comp.db2, dbanewtab_tabname, comp.schema2, comp.tabname2, False, "", "")
				comp.dbname2 = dbanewtab_dbname
				Call set_caption()
				Call get_cols()
				Call Do_Compare()
			End If
		Catch ex As Exception
			Call err_msg_simple("dbacomp - comsel_click - ", ex.Message, "")
		End Try
	End Sub
	Private Sub Form_Initialize_Renamed()
		slotno1 = 0
		slotno2 = 0
		numcols1 = 0
		numcols2 = 0
		numrows = 0
		getting_cols = False
		rowno = 0
	End Sub
	Private Sub dbacomp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			initialise_form(Me, False)
			grid_setup_xg(xgcomp, True, True, "simple")
			xgcomp.Columns.Clear()
			xgcomp.DataRows.Clear()


			' Eleven columns: five per table (starred headers for the second table) plus a Compare
			' column.
			grid_setcols_xg(xgcomp, "Column,Type,Len,Scale,Nulls,Column*,Type*,Len*,Scale*,Nulls*,Compare", "150,80,40,40,40,150,80,40,40,40,80", False, "", "", "", True, "Column,Type,Len,Scale,Nulls,Column,Type,Len,Scale,Nulls,Compare", False, "")


			formload = False

			Call set_backcolor(Me, Nothing)
			_frmcomp_0.BackColor = BackColor
			window_setpos_simple(Me, 3, 9, "CompareTable", False, False, 0, 0, 0, 0, False, False)
			' With no second table chosen yet, the table picker opens before anything is loaded.
			If comp.tabname2 = "" Then
				Call comsel_Click(Nothing, Nothing)
			End If
			txtdbs.Text = comp.db1.name
			Call load_cmbdbs(_cmbdbs_1, comp.db2)
			Call set_caption()
			If Not comp.xg Is Nothing Then
				' Starts navigation from the row currently selected in comp.xg.
				rowno = comp.xg.DataRows(comp.xg.DataRows.IndexOf(comp.xg.CurrentRow)).Index
			End If
			' Checking the button can raise optby_CheckedChanged, which runs get_cols and
			' Do_Compare itself, so the comparison may be built twice on load.
			optby(comp.compareby).Checked = True
			Call set_prev_next()
			Call get_cols()
			Call Do_Compare()
			' Selection is cleared after the fill, and gridsel is created last so cell changes
			' during loading are ignored.
			xgcomp.SelectedRows.Clear()
			xgcomp.CurrentRow = Nothing
			gridsel = New GridSelection(False)
			gridsel.SetGrid(xgcomp)
		Catch ex As Exception
			Call err_msg_simple("dbacomp > dbacomp_Load: ", ex.Message, "")
		End Try
	End Sub
	Private Sub dbacomp_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Try
			' Uses the same position keys (3, 9) that dbacomp_Load reads; errors on close are
			' swallowed.
			window_savepos_simple(Me, 3, 9, False, 0, 0)
			If Not xgcomp Is Nothing Then
				xgcomp.DataRows.Clear()
			End If
			If Not xgPG Is Nothing Then
				xgPG.DataRows.Clear()
			End If
		Catch ex As Exception
		End Try
	End Sub
    Private Sub menc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menc.Click
        do_copy_new_xg(xgcomp, ToolStripStatusLabel1, Me, False, gridsel, False, False, False, False, "", Nothing)
	End Sub
    Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub

    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        show_help(10, Me)
    End Sub

    Private Sub mennext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennext.Click
        'go to next compare
        Try
            ' Clicks during a column fetch are ignored so comp is not changed mid-load.
            If getting_cols Then Exit Sub
            Dim compare_row As Xceed.Grid.DataRow
            Dim start_row As Integer = rowno
            ' Skips rows whose cell 0 or cell 2 is empty. From rowno 2 with row 3 empty and row 4
            ' filled, it stops at 4; if no filled row follows, rowno is restored and nothing
            ' changes.
            Do
                If rowno < comp.xg.DataRows.Count() - 1 Then
                    rowno = rowno + 1
                    compare_row = comp.xg.DataRows(rowno)
                Else
                    rowno = start_row
                    Exit Sub
                End If
            Loop While compare_row.Cells(0).Value = "" Or compare_row.Cells(2).Value = ""

            Call set_prev_next()
            dbacomplist.set_compare(compare_row)
            ' The current radio choice is written back into comp before the columns are refetched.
            comp.compareby = IIf(optby(0).Checked, 0, 1)
            Call set_caption()
            Call get_cols()
            Call Do_Compare()
        Catch ex As Exception
            Call err_msg_simple("dbacomp > mennext_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub menpd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpd.Click
        On Error Resume Next
        Grid_Print(xgcomp)
    End Sub

    Private Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
        'go to previous compare
        Try
            If getting_cols Then Exit Sub
            Dim compare_row As Xceed.Grid.DataRow
            Dim start_row As Integer = rowno
            ' Mirror of mennext_Click, walking toward row 0 and restoring rowno if no usable row
            ' exists.
            Do
                If rowno > 0 Then
                    rowno = rowno - 1
                    compare_row = comp.xg.DataRows(rowno)
                Else
                    rowno = start_row
                    Exit Sub
                End If
            Loop While compare_row.Cells(0).Value = "" Or compare_row.Cells(2).Value = ""
            Call set_prev_next()
            dbacomplist.set_compare(compare_row)
            comp.compareby = IIf(optby(0).Checked, 0, 1)
            Call set_caption()
            Call get_cols()
            Call Do_Compare()
        Catch ex As Exception
            Call err_msg_simple("dbacomp > menprev_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub mens_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mens.Click
        'select all
        Try
            gridsel.SelectAll()
        Catch ex As Exception
            Call err_msg_simple("dbacomp > mens_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub optby_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optby_0.CheckedChanged, _optby_1.CheckedChanged
        'radio - sort by column name or number
        Try
            ' Both buttons raise this event when either changes; only the newly checked one acts,
            ' so the refetch runs once.
            If eventSender.Checked Then
                ' Each button's Tag holds its option index, 0 or 1.
                Dim Index As Short = CShort(Val(eventSender.tag))
                xgcomp.DataRows.Clear()
                comp.compareby = Index
                ' Also stored in optcomp_compareby, outside this form.
                optcomp_compareby = Index
                Call get_cols()
                Call Do_Compare()
            End If
        Catch ex As Exception
            Call err_msg_simple("dbacomp > optby_CheckedChanged: ", ex.Message, "")
        End Try
    End Sub
    Private Sub xgcomp_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcomp.CurrentCellChanged
        Try
            If loading_grid Or gridsel Is Nothing Then Return

            ' Shift extends the selection from its start; any other cell change begins a new
            ' selection.
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel.EndSelection()
            Else
                gridsel.StartSel()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps an option index to its radio button; any index other than 0 returns _optby_1.
    ''' </summary>
    Private Function optby(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                optby = _optby_0
            Case Else
                optby = _optby_1
        End Select
    End Function
End Class
