' Searches and filters the rows of the form's main data grid, resets the form's per-window state,
' and turns edited, deleted or inserted grid rows into SQL text. findit steps cell by cell from a
' start position to highlight the next or previous match. findit2 makes one pass over all sorted
' rows, hiding non-matching rows and reporting counts. gen_changes_xg builds UPDATE, DELETE or
' INSERT statements, calling gen_upd for each changed column and using the condition stored in the
' row's Tag, while gen_where builds an AND-joined condition from the key columns. get_auto_cols_xg
' relies on get_col_number_in_table, which loads table column metadata into the slotno cache and
' reuses it until the table name changes.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports Xceed.Grid

Partial Friend Class dbadata
	Inherits System.Windows.Forms.Form
	
#Region "Data Definitions"

#End Region
''' <summary>
''' Finds datasearch_string starting at the given sorted row and displayable column. In normal mode
''' it stops at the first match in a visible row, makes that cell current and shades it. With
''' showonlymatches it scans to the end, showing matching rows, hiding the rest and counting them.
''' </summary>
Private Sub findit(ByVal startrow As Integer, ByVal startcol As Short, ByRef showonlymatches As Boolean, ByRef datasearch_highlight As Boolean, Optional ByVal FindNext As Boolean = True)

        On Error GoTo ErrHandler
        Dim colidx, col, totmatches, row, rowStart, rowEnd, colEnd, pos As Integer
        Dim rowdata As String
        Dim dr As Xceed.Grid.DataRow
        Dim matched As Boolean
        ' A negative start row means there is no position to search from, so nothing happens.
        If startrow < 0 Then Return

        xgData.SelectedRows.Clear()

        Dim numCol As Short = xgData.Columns.DisplayableColumnCount
        ' Row indices refer to the sorted order on screen, so the row number reported in the
        ' status bar is a position in that order, not in the data source.
        Dim rowColl As Xceed.Grid.Collections.ReadOnlyDataRowList = xgData.GetSortedDataRows(True)
        ' rowStart is the last row visited and rowEnd is really the loop step. Example with 10
        ' rows and 4 columns, starting at row 5, column 2: forward visits row 5 cols 2..3, then
        ' rows 6..9 cols 0..3; backward visits row 5 cols 2..0, then rows 4..0 cols 3..0.
        If FindNext Then
            rowStart = xgData.DataRows.Count - 1
            rowEnd = 1
            colEnd = xgData.Columns.DisplayableColumnCount - 1
        Else
            rowStart = 0
            rowEnd = -1
            colEnd = 0
        End If


        For row = startrow To rowStart Step rowEnd

            matched = False
            dr = rowColl(row)
            If TypeOf dr Is Xceed.Grid.DataRow Then

                Dim msgm As Boolean
                msgm = False

                ' The column loop uses the same step as the row loop; startcol only limits the
                ' first row, because it is reset after each row.
                For col = startcol To colEnd Step rowEnd

                    colidx = xgData.Columns.GetColumnAtDisplayableIndex(col).Index
                    ' Hidden columns are searched only when filtering, so a highlight never lands
                    ' on a column the user cannot see.
                    If xgData.Columns(colidx).Visible Or showonlymatches Then
                        rowdata = dr.Cells(colidx).Value
                        ' Case-insensitive substring test; pos is the 1-based character position
                        ' of the match, or 0 when there is none.
                        pos = InStr(1, rowdata, datasearch_string, CompareMethod.Text)

                        ' The progress text is written at most once per row, and only on every
                        ' 100th row.
                        If row Mod 100 = 0 And Not msgm Then
                            ToolStripStatusLabel1.Text = "Finding rows......"
                            msgm = True
                        End If

                        If pos > 0 Then
                            ' When filtering, one hit is enough to keep the row, so the remaining
                            ' columns are skipped.
                            If showonlymatches Then
                                dr.Visible = True
                                totmatches = totmatches + 1
                                matched = True
                                Exit For
                            Else
                                ' Matches in hidden rows are passed over and the search goes on,
                                ' so only a row on screen can become current.
                                If dr.Visible Then
                                    ' cell remembers the previous highlight so its shading can be
                                    ' cleared before a new cell is shaded.
                                    If Not cell Is Nothing Then cell.ResetBackColor()
                                    xgData.CurrentCell = dr.Cells(colidx)
                                    xgData.CurrentCell.BringIntoView()
                                    cell = xgData.CurrentCell
                                    xgData.CurrentRow = dr
                                    xgData.CurrentCell.BackColor = Color.LightGray
                                    ' Reports the 1-based row, the 1-based displayable column and
                                    ' the character position, e.g. "found at row 6 column 3 (byte
                                    ' 4)".
                                    ToolStripStatusLabel1.Text = "String '" & datasearch_string & "' found at row " & CStr(row + 1) & " column " & xgData.CurrentColumn.DisplayableIndex + 1 & " (byte " & CStr(pos) & ")"
                                    Return
                                End If
                            End If
                        End If
                    End If
                Next col
            End If
            ' Filtering hides every row with no hit in any searched column.
            If showonlymatches And Not matched Then
                dr.Visible = False
            End If
            ' Every row after the first is scanned across all columns, from the edge that matches
            ' the direction.
            If FindNext Then startcol = 0 Else startcol = xgData.Columns.DisplayableColumnCount - 1

        Next row
        If totmatches > 0 Then
            FindHighlight = True
        End If

        ' In normal mode, reaching this point means no visible match was found before the last
        ' row.
        If showonlymatches Then
            ToolStripStatusLabel1.Text = "String '" & datasearch_string & "' found in " & format_word("row", totmatches, True)
        Else
            ToolStripStatusLabel1.Text = "String '" & datasearch_string & "' not found"
        End If
        Exit Sub
ErrHandler:
        Call err_msg_simple("findit", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Runs do_row_search on every sorted row, counting matching rows and making the first match
    ''' current. For styles other than 2 it also sets each row's visibility to its match result. The
    ''' abort button can stop the pass early.
    ''' </summary>
    Private Sub findit2(ByVal startrow As Integer, ByVal startcol As Short, ByRef datasearch_style As Short)


        Dim totmatches, row As Integer
        Dim starttime As Single
        Dim msg As String
        Dim found As Boolean
        Dim str As Xceed.Grid.DataRow
        Dim displaySearchCondition As Boolean
        Dim matchkeepvisible As Collection

        ' Holds every 100th non-matching row, which stays visible during the main pass and is
        ' hidden in the second phase.
        matchkeepvisible = New Collection
        starttime = DateAndTime.Timer
        str = Nothing

        msg = "Finding rows..."
        Me.ToolStripStatusLabel1.Text = msg
        lblmsg.Text = msg

        totmatches = 0


        Dim tempTotMatches As Integer = 0
        ' abort is shared with the abort button handler; DoEvents lets a pending click set it
        ' before the loop starts.
        abort = False 'global
        ModMenuToolBar.butt_setenabled(ts, "abort", True)
        Application.DoEvents() 'to capture abort value

        displaySearchCondition = (datasearch2_string <> "")

        ' The grid is hidden and applyingLayout is set for the whole pass, and both are restored
        ' after the second phase.
        xgData.Visible = False
        applyingLayout = True
        row = 0

        Dim dr2 As Xceed.Grid.DataRow

        For Each dr2 In xgData.GetSortedDataRows(True)


            If abort Then Exit For

            ' tempTotMatches is handed to do_row_search each time, and its final value is reported
            ' as the cell count for styles other than 1.
            found = do_row_search(dr2, datasearch_style, datasearch_string, datasearch2_string, tempTotMatches)

            If found Then totmatches = totmatches + 1

            ' Only the first matching row in sorted order is kept, so it can become the current
            ' row afterwards.
            If str Is Nothing And found Then
                str = dr2
            End If

            row += 1


            'Make the window responsive to the user
            If row Mod 1000 = 0 Then
                ' Every 1000 rows the progress text is refreshed and messages are pumped, which is
                ' also when an abort click can take effect.
                Me.ToolStripStatusLabel1.Text = "Finding rows (" & row.ToString & " processed)..."
                Module1.DoEvents()
            End If

            ' Style 2 leaves row visibility unchanged here and shows all rows once the pass ends.
            If datasearch_style <> 2 Then
                ' Example: row 200 does not match, so it is queued and left visible for now, while
                ' row 201 is hidden straight away.
                If row Mod 100 = 0 Then
                    If Not (found) Then
                        matchkeepvisible.Add(dr2)
                        found = True
                    End If
                End If
                If dr2.Visible <> found Then
                    dr2.Visible = found
                End If
            End If
        Next

        ' The queued rows never matched, so hiding them here makes every row's visibility equal
        ' its match result.
        If matchkeepvisible.Count > 0 Then
            Me.ToolStripStatusLabel1.Text = "Finding rows (second phase)..."
            Module1.DoEvents()

            For Each dr2 In matchkeepvisible
                dr2.Visible = False
            Next
        End If

        applyingLayout = False

        xgData.Visible = True


        If datasearch_style = 2 Then
            Call showallrows()
        End If
        ' Both flags follow the match count; ShowAllRowsOpt is also cleared when nothing matched.
        If totmatches > 0 Then
            ShowAllRowsOpt = True
        Else
            ShowAllRowsOpt = False
        End If
        If totmatches > 0 Then
            FindHighlight = True
        End If


        If Not str Is Nothing Then xgData.CurrentRow = str

        Me.ToolStripStatusLabel1.Text = "Search condition: " & Chr(34) & datasearch_string & Chr(34)
        If datasearch2_string <> "" Then Me.ToolStripStatusLabel1.Text &= " and " & datasearch2_string

        ' Timer returns seconds since midnight, so the difference is the elapsed time; for example
        ' 3.456 is shown as "3.46".
        starttime = DateAndTime.Timer - starttime
        ' Style 1 reports shown rows out of processed rows; row counts only the rows reached, so
        ' after an abort it is less than the total.
        If datasearch_style = 1 Then
            Me.ToolStripStatusLabel1.Text &= ". " & totmatches.ToString & " of " & row.ToString & " rows shown. Note: hit Shift+F5 to unhide all rows. Elapsed=" & starttime.ToString("F2") & " secs"
        Else
            Me.ToolStripStatusLabel1.Text &= " found on " & format_word("cell", tempTotMatches, False) & ". Note: hit Shift+F5 to reset"
        End If


        Application.DoEvents()
        ModMenuToolBar.butt_setenabled(ts, "abort", False)

    End Sub
    Private Sub findit2_old(ByVal startrow As Integer, ByVal startcol As Short, ByRef datasearch_style As Short)

    End Sub


    ''' <summary>
    ''' Makes every data row visible, undoing any filtering done by a search.
    ''' </summary>
    Private Sub showallrows()
        Dim row As Integer
        For row = 0 To xgData.DataRows.Count - 1
            xgData.DataRows(row).Visible = True
        Next row
    End Sub

	''' <summary>
	''' Resets the form's query, layout, update and toolbar state to defaults, prepares both grids,
	''' then creates a selection helper for each grid.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		
		Dim i As Short

		pivot_display = False
		mult_result_sets = False
        dbadata_retrieved = False
		dbadata_button_caption = ""
		dbadata_elap = ""
		show_related = False
		lastrow_key = 0
		
		hidden_cols = New Collection
		is_retrieved_display = False
		layout_file = ""
		layout_fileV8 = ""
		have_applied_layout = False
		
		sql_done_split = False
		sql_changed_columns = False
		sql_newquery = False
		sql_part1 = ""
		sql_part2 = ""
		sql_part3 = ""
		sql_where = ""
		added_keycol = False
		allow_update = False
		sortcoltype = ""
		update_sql = ""
		srn = False
		ind_num = 0
		got_colinfo = False
		slotno = 0
		got_auto_cols = False
		auto_col_list = ""
		save_leftpos = 0
		has_pending_changes = False
		basemsg = ""
		key_is_unique = False
		
		toollist = ""
		default_toollist = ""

		toolbar_id = ""
		showcaption = 0

		sgRangeColPos = 0
		sgRangeRowPos = 0
		do_not_delete = False

		'Do the XG initialization - must be done before anything set
		grid_setup_xg(xgData, True, True, opt.stylesheet_name.value) 
		grid_setup_xg(xgRel, True, True, opt.stylesheet_name.value)

		With xgData
			.BorderStyle = BorderStyle.None
		End With


		With xgRel
			.BorderStyle = BorderStyle.None
		End With

		ColumnManagerRow1.AllowColumnReorder = True

		Call GridNumbers()

        gridsel = New GridSelection(True)  'for Insert
        gridsel.SetGrid(xgData)

        gridselRel = New GridSelection(True)  'for Insert
        gridselRel.SetGrid(xgRel)


		' loading_form is cleared only after the grids and selection helpers exist.
		loading_form = False


    End Sub
	
    Private Function gen_changes(ByRef rk As Integer, ByRef uptype As String, ByRef count_sql As String) As String
        Return ""
    End Function


    Private Function gen_changes_xg_unused(ByRef rk As Integer, ByRef uptype As String, ByRef count_sql As String) As String
        Return ""
    End Function
	
    ''' <summary>
    ''' Returns SQL for one grid row, chosen by the first letter of uptype: u = update, d = delete,
    ''' i = insert. For update and delete it also sets count_sql to a count over the same WHERE
    ''' clause. It returns an empty string when nothing applies or an error occurs.
    ''' </summary>
    Private Function gen_changes_xg(ByRef dr As Xceed.Grid.DataRow, ByRef uptype As String, ByRef count_sql As String) As String

        Dim ret As String
        ret = ""
        Try
            Dim s As String
            Dim val_Renamed As String
            Dim coltype As Short
            Dim colno As Integer
            Dim coldata As String
            Dim tempData As String
            Dim colname As String
            Dim lit As String
            Dim col As Short
            Dim keep_count As Boolean
            Dim coln As Short
            Dim insert_col As Boolean
            s = ""

            keep_count = False 'flag to display count rows
            ' An empty uptype makes Substring throw; the Catch shows the message and the function
            ' returns an empty string.
            val_Renamed = uptype.Substring(0, 1)

            Select Case val_Renamed
                Case "u" 'update

                    If Not dr Is Nothing Then

                        For col = 0 To xgData.Columns.Count - 1

                            If dr.Cells(col).ParentGrid Is Nothing Then
                                'when rows dragged for insert or paste, ignore this field
                            Else
                                ' The cell Tag holds the value as it was loaded, so only columns
                                ' whose string form differs from the current value go into the SET
                                ' list.
                                tempData = CellValueToString(dr.Cells(col).Tag)
                                coldata = CellValueToString(dr.Cells(col).Value)
                                If coldata <> tempData Then
                                    colname = xgData.Columns.Item(col).Title
                                    If Len(s) > 0 Then
                                        s += ", "
                                    End If
                                    s += gen_upd(colname, coldata)
                                End If
                            End If
                        Next col
                    Else
                        MsgBox("Cannot determine row")
                    End If


                    ' With no changed columns there is nothing to update, and count_sql is left
                    ' untouched.
                    If s = "" Then
                        ret = ""
                        Return ret
                    End If

                    ' The row's Tag supplies the whole WHERE condition, so a row without one
                    ' yields an incomplete statement.
                    ret = "UPDATE " & qinfo.tab1_quoted & " SET " & s & " WHERE " & dr.Tag
                    keep_count = True


                Case "d" 'delete
                    If Not dr Is Nothing Then 'if null, is duplicate operation
                        ret = "DELETE FROM " & qinfo.tab1_quoted & " WHERE " & dr.Tag
                        keep_count = True
                    End If

                Case "i" 'insert

                    Dim numdisp As Short
                    numdisp = 0
                    ' Columns and values are built in two passes that must apply the same
                    ' inclusion test, or the names and literals would not line up.
                    s = "INSERT INTO " & qinfo.tab1_quoted & "("


                    For col = 0 To xgData.Columns.Count - 1

                        ' Direct inserts read the insertion row and include only its non-empty
                        ' cells; pasted rows read dr and skip cells showing "(auto)" as value or
                        ' null text.
                        If Not InsertPasteRows Then 'ie doing  direct inserts
                            If Not InsertionRow1 Is Nothing Then
                                If Not InsertionRow1.Cells(col).Value Is Nothing Then
                                    s &= format_col_name(db, (xgData.Columns(col).Title), False, False) & ", "
                                    numdisp = numdisp + 1
                                End If
                            End If

                        Else 'ie doing pasted rows
                            If dr Is Nothing Then
                                Exit Select
                            End If

                            If dr.Cells(col).Value Is Nothing Then
                                If dr.Cells(col).NullText = "(auto)" Then
                                    'continue
                                Else
                                    s &= format_col_name(db, (xgData.Columns(col).Title), False, False) & ", "
                                    numdisp = numdisp + 1
                                End If
                            Else
                                If dr.Cells(col).Value.ToString = "(auto)" Then
                                    'continue
                                Else
                                    s &= format_col_name(db, (xgData.Columns(col).Title), False, False) & ", "
                                    numdisp = numdisp + 1
                                End If
                            End If
                        End If


                    Next col

                    ' Removes the trailing ", " left by the last column name.
                    If Len(s) > 5 Then
                        s = Mid(s, 1, Len(s) - 2)
                    End If

                    s = s & ") VALUES ("


                    For col = 0 To xgData.Columns.Count - 1
                        If Not InsertPasteRows Then
                            If Not InsertionRow1 Is Nothing Then

                                If Not InsertionRow1.Cells(col).Value Is Nothing Then

                                    ' Dates are formatted with the database's date format and
                                    ' quoted directly, without going through the type lookup.
                                    If TypeOf InsertionRow1.Cells(col).Value Is DateTime Then
                                        lit = CType(InsertionRow1.Cells(col).Value, DateTime).ToString(db.dformat)
                                        lit = "'" & lit & "'"
                                    Else
                                        coln = xgData.Columns(col).Index
                                        coltype = getcoltype_xg(coln)
                                        coln = xgData.Columns(col).Index
                                        colno = getcollen_xg(coln)

                                        If Not InsertionRow1.Cells(col).Value Is Nothing Then
                                            coldata = InsertionRow1.Cells(col).Value.ToString
                                        Else
                                            coldata = "NULL"
                                        End If
                                        lit = do_disp_nondisp(coldata, coltype, (colno), db)

                                        lit = format_literal(db, lit, coltype, 0, False, False, False, "", False)
                                    End If

                                    s &= lit & ", "
                                End If
                            End If
                        Else

                            ' Same test as the name pass: a cell is included unless its value, or
                            ' its null text when empty, is "(auto)".
                            If dr.Cells(col).Value Is Nothing Then
                                insert_col = dr.Cells(col).NullText <> "(auto)"
                            Else
                                insert_col = dr.Cells(col).Value.ToString <> "(auto)"
                            End If

                            If insert_col Then 'it's not auto generated
                                coln = xgData.Columns(col).Index
                                coltype = getcoltype_xg(coln)

                                coln = xgData.Columns(col).Index
                                colno = getcollen_xg(coln)

                                ' CStr(Nothing) gives an empty string, so a null pasted cell is
                                ' handed to the literal formatting as empty text.
                                coldata = CStr(dr.Cells(col).Value)

                                If TypeOf dr.Cells(col).Value Is DateTime Then
                                    coldata = CType(dr.Cells(col).Value, DateTime).ToString(db.dformat)
                                End If

                                ' For aqt_type "O" with column type 11, the text goes through
                                ' format_date_todate instead of the general literal path, as
                                ' gen_upd does.
                                If db.aqt_type = "O" And coltype = 11 Then
                                    lit = format_date_todate(db, coldata, True)
                                Else
                                    lit = do_disp_nondisp(coldata, coltype, (colno), db)
                                    lit = format_literal(db, lit, coltype, 0, False, False, False, "", False)
                                End If

                                s = s & lit & ", "
                            End If

                        End If
                    Next col

                    If Len(s) > 5 Then
                        s = Mid(s, 1, Len(s) - 2)
                    End If
                    s = s & ")"
                    ' An insert with no included columns returns an empty string rather than a
                    ' statement.
                    If numdisp > 0 Then
                        ret = s
                    Else
                        ret = ""
                    End If
            End Select

            ' The count query reuses the row's WHERE text so the caller can see how many rows the
            ' statement would affect.
            If keep_count Then
                count_sql = "select count(*) from " & Me.qinfo.tab1_quoted & " WHERE " & dr.Tag
            End If

        Catch ex As Exception
            ' On any failure the message is shown and whatever ret held at that point is returned.
            Call err_msg_simple("dbadata > gen_changes_xg: ", ex.Message, "")
        End Try
        gen_changes_xg = ret


    End Function

    ''' <summary>
    ''' Builds an AND-joined condition from key columns 1 to ind_num, e.g. "ID = &lt;literal&gt; AND
    ''' CODE is null". Key columns whose Tag is not column info are skipped, and an error returns an
    ''' empty string.
    ''' </summary>
    Private Function gen_where(ByRef dr As Xceed.Grid.DataRow) As String
        Dim w As String
        Dim ii As Short
        Dim col_key As Xceed.Grid.Column
        Dim coltype As Short
        Dim coldata, colname As String
        Dim col_data_display As String
        Dim lit As String
        Dim precbuff As Integer
        Dim qc As aqtdbinterface.aqtcolinfo

        Try
            w = ""

            For ii = 1 To Me.ind_num
                col_key = key_column(ii)
                If Not TypeOf col_key.Tag Is aqtdbinterface.aqtcolinfo Then
                    Continue For
                End If
                qc = CType(col_key.Tag, aqtdbinterface.aqtcolinfo)
                coltype = qc.coltype
                precbuff = qc.colprec

                col_data_display = ""
                ' Key dates are formatted with the database date format and quoted, without
                ' further literal formatting.
                If TypeOf dr.Cells(col_key.Index).Value Is DateTime Then
                    coldata = CType(dr.Cells(col_key.Index).Value, DateTime).ToString(db.dformat)
                    lit = "'" & coldata & "'"
                Else

                    ' A missing key value becomes the NULL literal, and col_data_display stays
                    ' empty for the null test below.
                    If dr.Cells(col_key.Index).Value Is Nothing Then
                        lit = "NULL"
                    Else
                        col_data_display = dr.Cells(col_key.Index).Value.ToString
                        lit = do_disp_nondisp(col_data_display, coltype, (precbuff), db)
                        lit = format_literal(db, lit, coltype, 0, False, False, False, "", False)
                    End If
                End If

                If Len(w) > 0 Then
                    w = w & " AND "
                End If

                colname = format_col_name(db, qc.colname, False, False)
                ' For db2type connections a key named RID is written as the RID function applied
                ' to the table.
                If Me.db.db2type Then
                    If colname.ToUpper = "RID" Then
                        colname = "RID(" & qinfo.tab1_quoted & ")"
                    End If
                End If

                If isnullstring(col_data_display) Then
                    w = w & colname & " is null "
                Else
                    w = w & colname & " = " & lit
                End If
            Next ii
            gen_where = w
            Exit Function

        Catch ex As Exception
            Call err_msg_simple("dbadata > gen_where: ", ex.Message, "")
        End Try
        gen_where = ""

    End Function

	''' <summary>
	''' Returns "column=literal" for one changed value. The column's type and length come from its
	''' grid position, and the text is passed through the database-specific literal formatting.
	''' </summary>
	Private Function gen_upd(ByRef colkey As String, ByRef val_Renamed As String) As String
		Dim pos As Integer
		Dim litval As String
		Dim coltype As Short
		Dim colno As Integer
		
		' Nothing or the "aqtnull" marker becomes the NULL keyword; because the argument is ByRef,
		' the caller's variable is changed too.
		If val_Renamed Is Nothing Or val_Renamed = "aqtnull" Then 
			val_Renamed = "NULL"
		End If
		
		'get column position in grid from key
		pos = xgData.Columns.Item(colkey).Index
		coltype = getcoltype_xg(pos)
		colno = getcollen_xg(pos)

		If db.aqt_type = "O" And coltype = 11 Then
			litval = format_date_todate(db, val_Renamed, True)
		Else
			litval = do_disp_nondisp(val_Renamed, coltype, (colno), db)

            litval = format_literal(db, litval, coltype, 0, False, False, False, "", False)
		End If
		gen_upd = format_col_name(db, xgData.Columns(colkey).Title, False, False) & "=" & litval
		
	End Function

	
	''' <summary>
	''' Builds auto_col_list as ";name;" entries for columns whose values the database supplies: the
	''' rowid column, columns already flagged autoval, and COUNTER, SERIAL or IDENTITY types.
	''' Example: with ID as an identity column and NAME as plain text, the list becomes ";ID;".
	''' </summary>
	Private Sub get_auto_cols_xg()

        Dim i As Short
        Dim colname As String
        Dim c As aqtdbinterface.aqtcolinfo

        ' got_auto_cols is set before the db check, so without a connection the list stays empty
        ' and is not rebuilt on later calls.
        got_auto_cols = True
        auto_col_list = ""
        If db Is Nothing Then Exit Sub

        For i = 0 To xgData.Columns.Count - 1
            If TypeOf xgData.Columns(i).Tag Is aqtdbinterface.aqtcolinfo Then
                c = xgData.Columns(i).Tag
                colname = CType(xgData.Columns(i).Tag, aqtdbinterface.aqtcolinfo).colname
            Else
                c = Nothing
                colname = ""
            End If

            ' The rowid column is matched by grid title, ignoring case, without looking at table
            ' metadata.
            If StrComp(db.rowid_name, xgData.Columns(i).Title, vbTextCompare) = 0 Then
                auto_col_list &= ";" & colname & ";"
            Else

                ' The grid index is passed as a hint; get_col_number_in_table tries that table
                ' position first before scanning by name.
                colno = get_col_number_in_table(Module1.get_actual_colname(db, xgData, c, ""), i)
                If colno > 0 Then
                    Dim c2 As column_type = tabinfo(slotno).cols.Item(colno)
                    If c2.autoval Then
                        auto_col_list &= ";" & colname & ";"
                    Else
                        Select Case UCase(c2.type)
                            ' Type names are compared in upper case; a match also sets autoval on
                            ' the column entry.
                            Case "COUNTER", "SERIAL"
                                c2.autoval = True
                                auto_col_list &= ";" & colname & ";"
                            Case Else
                                If InStr(1, c2.type, "IDENTITY", vbTextCompare) > 0 Then 'for Sybase 11
                                    c2.autoval = True
                                    auto_col_list &= ";" & colname & ";"
                                End If
                        End Select
                    End If

                End If
            End If
        Next i

    End Sub
	
	''' <summary>
	''' Returns the table column number whose name matches cname ignoring case, or 0 when the name,
	''' table metadata or connection is missing. Table metadata is cached in slotno and reloaded
	''' only when the requested table differs.
	''' </summary>
	Private Function get_col_number_in_table(ByRef cname As String, ByRef cno As Short, Optional ByRef Tname As String = "") As Short


        On Error GoTo ErrHandler
        Dim oldtname As String
        Dim msg As String
        Dim t As column_type

        oldtname = ""
        get_col_number_in_table = 0

        ' An omitted table name defaults to the query's main table, and because Tname is ByRef the
        ' default is written back.
        If Tname = "" Then Tname = qinfo.tab1_quoted 'set to default

        If db Is Nothing Then Exit Function
        If slotno > 0 Then
            oldtname = tabinfo(slotno).tname
        End If

        ' Metadata is fetched on the first call or when the cached slot belongs to another table,
        ' so repeated calls for one table reuse slot slotno.
        If Not got_colinfo Or oldtname <> Tname Then
            If Tname = "" Then
                Exit Function 'if tname not given, just don't do
            End If
            got_colinfo = True
            'Now this is VERY IMPT, otherwise subsequent calls will not be efficient
            slotno = get_colinfo(db, Tname, "", "", "", "", "", Me.ToolStripStatusLabel1, Nothing, False, False, False, "", abortbutton, False, "T", True, "", False)

            ' aqt_type "Y" connections get an extra column-info pass for the same slot.
            If slotno > 0 And db.aqt_type = "Y" Then
                get_colinfo_mysql(db, Tname, slotno, Me.ToolStripStatusLabel1, Nothing, abortbutton)
            End If

        End If

        If slotno = 0 Then Exit Function

        ' Fast path: if the cached column at position cno has the requested name, cno is returned
        ' without a scan, e.g. cno 3 whose entry is named "NAME" for cname "name".
        If cno > 0 And tabinfo(slotno).cols.Count >= cno Then 'check colmap buffer first
            t = New column_type(db)
            t = tabinfo(slotno).cols.Item(cno)
            If (StrComp(t.Name, cname, vbTextCompare) = 0) Then
                get_col_number_in_table = cno
                Exit Function
            End If


        End If


        ' Otherwise every cached column is compared and the first name match returns its own
        ' colno; if none matches, the result stays 0.
        For Each t In tabinfo(slotno).cols
            If StrComp(t.Name, cname, vbTextCompare) = 0 Then
                get_col_number_in_table = t.colno 'col id
                Exit Function
            End If
        Next t
        Exit Function
ErrHandler:
        msg = "get_col_number"
        Call err_msg_simple(msg, Err.Description, "")
    End Function
	
End Class
