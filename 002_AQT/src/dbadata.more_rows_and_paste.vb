' Handles part of a form that shows query results in the Xceed grid xgData: fetching further rows,
' opening related windows, loading and applying grid layouts, showing related data, and pasting
' clipboard text. GetMoreRows runs do_sql_new from the next unfetched row, then puts back the grid
' and edit-mode state that it saved beforehand. Clipboard text is split into lines on CR/LF and
' into fields on tabs. menpaste writes the fields into existing rows and turns each row into an
' UPDATE. menpastea adds each line as a new grid row whose Tag is "*", and menpaste skips rows
' with that marker.
Imports Microsoft.Win32
Imports System.IO
Imports Syncfusion.XlsIO
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Printing
Imports Xceed.Utils
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Friend Class dbadata
	Inherits System.Windows.Forms.Form
	
	'Set this to 1 to start fetching from the 2nd grid row
	'An offset into the recordset - 0 based
	
	'Are we showing all data records linked to the currently starred ones?
	'Incdicates which column contains the incremental numbers

    Public Sub GetMoreRows(ByVal appendrows As Boolean)
        ' Fetches the next batch through do_sql_new, starting at startrow plus the rows already in
        ' the grid. With appendrows True the grid is passed with mode "A"; otherwise Nothing is
        ' passed with mode "S". Afterwards it scrolls to the first new row and restores the first
        ' column's visibility, upd_mode and ind_num from copies saved before the fetch.
        Const PROC_NAME As String = "dbadata>GetMoreRows"
        Dim response, err_msg As String
        Dim done_msg As Boolean
        Dim colcnt, ind_num_old As Short
        Dim update_mode, save_mblank, doscroll As Boolean
        Dim mblank_off As Boolean = False
        Dim row_cnt, quick_count As Integer
        On Error GoTo err_handler
        response = ""
        done_msg = False
        err_msg = ""
        colcnt = 0
        update_mode = False
        ind_num_old = 0
        save_mblank = False
        doscroll = False
        row_cnt = 0

        ' Raised before the early-exit checks; the early exit and the done label both clear it
        ' again.
        DoingGetMoreRows = True

        ' The grid font is captured here and reapplied with set_font_xg once the rows are loaded.
        Dim cfont As System.Drawing.Font = xgData.Font
        If Not check_dbs_active() OrElse aqtq Is Nothing Then
            DoingGetMoreRows = False
            Exit Sub
        End If
        update_mode = Me.upd_mode
        ind_num_old = ind_num
        ' doscroll is True when column 0, the row-number column, is hidden, and the column's
        ' visibility is put back from it after the fetch.
        doscroll = Not xgData.Columns(0).Visible
        butt_setenabled(ts, "closequery", False)

        If dbug Then mod_trace("getmore", "---------->", "", "", "", "", "", "", "")

        ' A paused query is resumed before do_sql_new asks it for more rows.
        aqtq.UnPauseQuery()
        Dim q As New AQTQueryReq
        q.queryname = queryname
        q.querytime = querytime

        If appendrows Then
            ' mult_blank is forced off only for the append and restored straight after. mblank_off
            ' tells the error handler that it must restore the option too.
            save_mblank = opt.mult_blank.value
            opt.mult_blank.value = False
            mblank_off = True
            ' row_cnt is the count before appending, so DataRows(row_cnt) is the first added row:
            ' with 50 rows and 25 appended, DataRows(50) is the 51st row. In the replace branch
            ' row_cnt stays 0.
            row_cnt = xgData.DataRows.Count
            do_sql_new(db, qinfo.sql, PROC_NAME, opt.maxrows(db), opt.maxcol(db), xgData, "A", done_msg, response, quick_count, False, ToolStripStatusLabel1, Nothing, aqtq, True, False, False, False, True, Nothing, Me, False, False, 1, False, startrow + xgData.DataRows.Count, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, pausebutton, q, "", Nothing, True)
            opt.mult_blank.value = save_mblank
            mblank_off = False
        Else
            do_sql_new(db, qinfo.sql, PROC_NAME, opt.maxrows(db), opt.maxcol(db), Nothing, "S", done_msg, response, quick_count, False, ToolStripStatusLabel1, Nothing, aqtq, True, False, False, False, True, Nothing, Me, False, False, 1, False, startrow + xgData.DataRows.Count, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, pausebutton, q, "", Nothing, True)
        End If

        set_buttons()
        If xgData.DataRows.Count > 0 Then
            'Ensure we scroll further down the grid, to the first added row
            If opt.more_rows_append(db) Then
                ' With more_rows_append set, the target moves one row further when rows were
                ' added: 50 rows growing to 75 makes the current row DataRows(51).
                If xgData.DataRows.Count > row_cnt Then row_cnt += 1
            End If
            If row_cnt < xgData.DataRows.Count Then
                ' scrolling is True only while CurrentRow is moved.
                scrolling = True
                xgData.CurrentRow = xgData.DataRows(row_cnt)
                scrolling = False
                If xgData.CurrentRow IsNot Nothing Then
                    xgData.FirstVisibleRow = xgData.CurrentRow
                End If
            End If
        End If
        modGrid.set_font_xg(xgData, cfont)

        ' When elap is 0, err_msg is empty and the status reads the response followed by " (
        ' secs)".
        If q.elap <> 0 Then
            err_msg = format_elapsed(q.elap)
        Else
            err_msg = ""
        End If
        ToolStripStatusLabel1.Text = response & " (" & err_msg & " secs)" & open_cursor_msg()
        If colcnt < xgData.Columns.Count Then
        End If

        xgData.Columns(0).Visible = Not doscroll
        Me.upd_mode = update_mode
        Me.ind_num = ind_num_old
        ' When edit mode was on, it stays on only if check_pk_cols passes. If row numbers are
        ' still hidden, the row-numbers menu handler is called before set_pk_cols.
        If Me.upd_mode Then
            If Not check_pk_cols() Then
                Me.upd_mode = False
            End If
            set_edit_mode_xg()
            set_buttons()
            If Not xgData.Columns(0).Visible Then 'Row numbers are not shown
                menrownumbers_Click(menrownumbers, New System.EventArgs())
            End If

            set_pk_cols()
        End If
' The normal path and the error path both come here, so closequery is always re-enabled and
' DoingGetMoreRows is always cleared.
done:
        butt_setenabled(ts, "closequery", True)
        DoingGetMoreRows = False
        Exit Sub
' mult_blank is restored here only if the error came during the append, while the option was
' switched off.
err_handler:
        err_msg_simple("getmore", Err.Description, "")
        If mblank_off Then opt.mult_blank.value = save_mblank
        GoTo done
    End Sub

    Private Sub mengui_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengui.Click
		' Opens the form returned by dbamdi.getguiform on the current connection and SQL, linking
		' it to this form and to its dbasql parent. The call stops with a message when there is no
		' connection.
		Const PROC_NAME As String = "mengui"
		Dim f As AQT.dbagui
        On Error GoTo err_handler

        If db Is Nothing Then
            MsgBox("Function not available.There is no connection to the database")
            Exit Sub
        End If

        f = dbamdi.getguiform(False, True)
		f.db = db
        f.queryname = queryname
		f.querytime = querytime
		f.query_read_only = False
		If db IsNot Nothing Then
			f.dbname = db.name
		End If
		f.dbasql_form = dbadata_dbasql 'parent
		f.dbadata_form = Me
		f.query_source = "S"
		f.viewowner = ""
		f.setgui(db, qinfo.sql, 0, Nothing, False)

		f.Show()
		
		f.Activate()
		Exit Sub
err_handler: 
		err_msg_simple(PROC_NAME, Err.Description, "")
	End Sub
	
    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
		' Opens help topic 15 with this form as its owner.
		show_help(15, Me)
	End Sub
	
	Private Sub unused_menlay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
	End Sub
	
	Public Sub Layout_Load_Save(ByVal savemode As Boolean)
		' Asks for a layout file name, starting from layout_file. Load mode passes the file to
		' apply_layout and save mode passes it to save_layout.
		Dim filternew As String = ""
		Dim filter As String = ""
		Dim file_name As String = ""
		On Error GoTo err_handler
		
		' Pending window messages are handled before the file dialog opens.
		System.Windows.Forms.Application.DoEvents()
		
		' The dialog filter has two entries: all files and lay*.txt.
		filternew = "All Files (*.*)|*.*|Layout Files (" & filter & "*.txt)|lay*.txt"
		If savemode Then
			file_name = get_save_file_name(layout_file, filternew, 2, "Save Grid Layout", "", True)
		Else
            file_name = get_open_file_name(layout_file, filternew, 2, "Load Grid Layout", dbamdi.dlgOpen, "")
        End If
		' An empty name ends the call without loading or saving.
		If file_name = "" Then
			Exit Sub
		End If
		
		If (savemode = False) Then
            apply_layout(file_name, True, False, True, False) 'AQT 1045
        Else
			'save layout
			save_layout(file_name, True)
		End If

        Exit Sub
err_handler: 
		err_msg_simple("Unable to save/load the layout", Err.Description, "")
    End Sub

    Private Sub menlaya_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menlaya.Click
        Dim fname As String
        ' applyingLayout is True only while apply_layout runs. layout_file is used when it exists;
        ' otherwise layout_fileV8 is used.
        applyingLayout = True
        'Ensure that the correct file gets applied
        If fileexists(layout_file, True) Then
            fname = layout_file
        Else
            fname = layout_fileV8
        End If

        'Use [layout_file] in preference to determine which grid layout file to use
        apply_layout(fname, False, False, True, True) 'Fix of reported bug AQT-807 When the new grid layout file is applied, it will retain the column widths of the old layout file
        applyingLayout = False
    End Sub

    Private Sub menlinkb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menlinkb.Click

        ' Switches show_related on and off, but is refused while data is being fetched.
        ' Relationships are set up only when switching on, while StartSel and set_rel_buttons run
        ' in both directions.
        If Me.fetching_data Then
            MsgBox("Function not available while data is being fetched")
            Exit Sub
        End If

        show_related = Not show_related
        If show_related Then
            'The first time the user shows related data, look in the data dictionary for the relationships
            'otherwise the user will need to create them
            Setup_Related_Items(True)
        End If
        gridselRel.StartSel()

        set_rel_buttons()
    End Sub

    Private Sub Setup_Related_Items(ByVal showmsg As Boolean)
        ' Needs a table name from qinfo.tab1_quoted and an open connection; without either,
        ' show_related is set back to False. The aqtQB and its table are built only on the first
        ' call and are kept in QB and tab after that.
        Dim fName As String
        Dim forced As Boolean
        Try
            fName = qinfo.tab1_quoted
            If fName = "" Then
                If showmsg Then
                    MsgBox("Function not available, as AQT is unable to determine the name of your table")
                End If
                show_related = False
                Exit Sub
            End If

            If Not IsDBOpen(db, ToolStripStatusLabel1) Then
                If showmsg Then
                    MsgBox("No database connection")
                End If
                show_related = False
                Exit Sub
            End If

            If QB Is Nothing Then
                QB = New aqtQB()
                tab = QB.AddTable(db, fName, True)
                If tab Is Nothing Then
                    emsg("menlinkb table " & fName & " not found")
                    show_related = False
                    Exit Sub
                End If
            End If

            While True
                ' With no tables in QB, the call returns without loading cmbrel and without
                ' changing show_related.
                If QB.QTabs.Count = 0 Then Exit Sub
                If tab Is Nothing Then
                    tab = QB.QTabs(1)
                End If
                ' forced is True only on the pass after show_udr, so gotfks is cleared before the
                ' joins are read again.
                If forced Then
                    tab.gotfks = False
                End If
                tab.GetAllJoinsForTable()
                ' Any nonzero join count counts as True and goes on to loading the combo.
                If tab.TabJoins.Count Then Exit While
                ' When the retry after show_udr still finds no joins, the call returns without
                ' loading cmbrel.
                If forced Then Exit Sub
                Dim msg As String
                cmbrel.Items.Clear()
                If showmsg Then
                    msg = "There are no relationships for this table. Do you wish to add one?"
                Else
                    ' Without showmsg, the loop ends silently and cmbrel is loaded for the table
                    ' after being cleared.
                    Exit While
                End If

                If MsgBox(msg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    show_udr(fName)
                Else
                    Exit While
                End If
                forced = True
            End While
            ' Reached when joins exist, when showmsg is False, or when the user declines to add a
            ' relationship.
            load_cmbrel(fName)
            gridselRel.StartSel()
            set_rel_buttons()
        Catch ex As Exception
            show_related = False
            err_msg_simple("Setup_Related_Items", ex, "")
        End Try
    End Sub

    Private Sub menlock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menlock.Click
        dolock()
    End Sub

    Private Sub menole_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        On Error GoTo err_handler
        Exit Sub
err_handler:
        MsgBox(Err.Description)
    End Sub

    Private Sub menoptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menoptions.Click
        ' opt_flag is set to "N" and the display tab is chosen before the options dialog opens
        ' modally.
        opt_flag = "N"
        dbaoptions.start_tab = "disp"
        dbaoptions.db = db
        dbaoptions.ShowDialog()

    End Sub

    ' AQT-1310 Grid behavior to delete rows is not proper via Edit-data
    Private Sub menpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpaste.Click
        ' Pastes clipboard text over existing rows, starting at the current cell. Clipboard lines
        ' go to the rows that follow in sorted display order, and each tab field goes to the next
        ' column. With more than one row, each row is sent to the database at once as an UPDATE.
        ' With one row, the cells change and the row stays in edit mode, its Tag holding the WHERE
        ' text.
        Dim row_num, col_num As Integer
        Dim val As String
        Dim rowcount As Integer
        Dim upd_num As Integer
        Dim sql, newvals, sql1 As String
        Dim colname As String
        Dim chgmsg As String
        Dim wherecl As String
        Dim rownum As Integer
        Dim colnum As Integer
        Dim colidx As Integer
        Dim neednullT As Boolean
        Dim idx As Integer
        Dim cell As Xceed.Grid.Cell

        Try
            'When you paste r rows starting from the selected row and the selected row is within say s rows of the last row in the recordset, then you should paste at most minI(s,r) rows

            If TypeOf xgData.CurrentRow Is InsertionRow Then Exit Sub

            row_num = 0
            col_num = 0
            val = ""
            upd_num = 0
            sql = ""
            colnum = 0
            rownum = 0
            colname = ""
            newvals = ""
            sql1 = ""
            wherecl = ""
            rowcount = 0
            Dim coltotal As Short = 0
            ' grid_coltype_info fills this array by column with a 1-based index, which is why each
            ' use reads colidx + 1.
            Dim mycoltypes(1) As String

            val = modunicode.clipboard_get()
            ' colnum is the 0-based current column, and pasted fields fill columns from there to
            ' the right.
            colnum = xgData.Columns.IndexOf(xgData.CurrentColumn)

            If xgData.CurrentRow Is Nothing Then
                MsgBox("Select a cell first")
                Exit Sub
            End If

            modGrid.grid_coltype_info(xgData, mycoltypes)

            ' While a cell is being edited, the whole clipboard text goes into that one cell and
            ' no rows are touched.
            If xgData.CurrentCell.IsBeingEdited Then
                With xgData
                    cell = .CurrentCell
                    modGrid.Grid_Cell_Paste(cell, val)
                    .CurrentCell = cell
                End With
                Exit Sub
            End If

            'Breaking datarows of clipboard content into rows
            Dim objcollDataRows As Collection
            objcollDataRows = splitup_line_coll(val, vbCrLf, False, False, False, "", False, False, False, False, False, False, False, False)

            ' The sorted list makes the paste follow the order on screen, and rownum is the
            ' current row's position in that list.
            Dim ReadOnlyrows As Xceed.Grid.Collections.ReadOnlyDataRowList = xgData.GetSortedDataRows(True)
            rownum = ReadOnlyrows.IndexOf(CType(xgData.CurrentRow, Xceed.Grid.DataRow))

            'Only paste the rows that can fit from the start row till the last row
            ' AQT-1310 Grid behavior to delete rows is not proper via Edit-data
            rowcount = minL(objcollDataRows.Count, xgData.DataRows.Count - rownum)

            Dim drow As Xceed.Grid.DataRow
            Dim value_t As Collection

            For row_num = 1 To rowcount
                drow = ReadOnlyrows.Item(rownum + row_num - 1)
                value_t = splitup_line_coll(CStr(objcollDataRows(row_num)), vbTab, False, False, False, "", False, False, False, False, False, False, False, False)
                ' Extra fields are dropped. With 4 fields, 10 columns and the current column at 8,
                ' only columns 8 and 9 are filled.
                coltotal = minI(value_t.Count, xgData.Columns.Count - colnum)

                ' The confirmation appears once, before the first row, and only when more than one
                ' row is pasted. Its column count comes from the first line.
                If row_num = 1 Then
                    If rowcount > 1 Then
                        chgmsg = "You are about to update " & format_word("row", rowcount, False) & " (" & format_word("column", coltotal, False) & ").  Do you want this to proceed?"
                        If MsgBox(chgmsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                End If
                sql = ""
                newvals = ""

                ' Disabling Edits for auto sequence - 1155
                If get_obj_value(drow.Tag) = "*" Then
                    ' Rows marked "*" are skipped but still count toward rowcount, so they take up
                    ' one clipboard line each.
                    Continue For
                End If

                xgData.CurrentRow = drow ' getting the current row object

                drow.BeginEdit()

                ' The WHERE text is built before any cell of the row changes, and the UPDATE below
                ' uses it.
                drow.Tag = gen_where(drow)

                For col_num = 1 To coltotal

                    colidx = colnum + col_num - 1
                    val = CStr(value_t.Item(col_num))
                    neednullT = False
                    ' A value becomes Nothing when isnullstring accepts it, or when it is empty
                    ' and the column type is not "s"; an empty value in an "s" column stays empty.
                    If isnullstring(val) Then
                        neednullT = True
                    Else
                        If val = "" Then
                            If mycoltypes(colidx + 1) <> "s" Then
                                neednullT = True
                            End If
                        End If
                    End If
                    If neednullT Then
                        val = Nothing
                    End If

                    drow.Cells(colidx).ErrorDescription = ""

                    Dim datacell_value As Object 'Object to store cell value to previous value in case of error
                    ' The old value is kept both in the cell's Tag and in a local variable, so it
                    ' can be restored if the user stops after an error.
                    datacell_value = drow.Cells(colidx).Value
                    drow.Cells(colidx).Tag = datacell_value

                    cell = drow.Cells(colidx)
                    modGrid.grid_set_cell_value(cell, val, mycoltypes(colidx + 1))

                    'the new value for the row has been updated to the particular cell here
                    If drow.Cells(colidx).ErrorDescription <> "" Then
                        If MsgBox("Error pasting """ & val & """ into column " & xgData.Columns(colidx).Title & ". Do you wish to continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            drow.Cells(colidx).ResetErrorDescription()
                            drow.Cells(colidx).Value = datacell_value
                            Exit Sub
                        End If
                    End If

                    colname = getcolname_xg(colidx)
                    ' Each column adds a fragment from gen_upd, and the fragments are joined with
                    ' ", " into the SET list.
                    sql = gen_upd(colname, val)
                    chgmsg = ", "
                    newvals = concat(newvals, sql, chgmsg)
                Next
                ' The count query sql1 is passed to apply_changes along with the UPDATE. A return
                ' of 0 counts the row and clears its Tag; anything else cancels the row's edit and
                ' stops, showing how many rows were done so far.
                If rowcount > 1 Then
                    wherecl = " WHERE " & drow.Tag
                    sql = "UPDATE " & qinfo.tab1_quoted & " SET " & newvals & wherecl
                    sql1 = "select count(*) from " & qinfo.tab1_quoted & wherecl
                    idx = apply_changes(sql, "update", opt.edit_prompt_update.value, False, sql1, True, True)
                    'applied the changes with SQL object in database
                    If idx = 0 Then
                        upd_num = upd_num + 1

                        drow.Tag = Nothing
                        drow.EndEdit()
                    Else
                        CancelEdit = True
                        drow.CancelEdit()
                        ToolStripStatusLabel1.Text = "Update terminated after updating " & format_word("row", upd_num, True)
                        Exit Sub
                    End If

                    meneby.Enabled = False

                End If
            Next
            ToolStripStatusLabel1.Text = format_word("row", upd_num, False) & " updated"

        Catch ex As Exception
            ' Grid errors starting with "The value of the cell" get a data-type message, and any
            ' other error gets the general one.
            If ex.Message.StartsWith("The value of the cell") Then
                MsgBox("Cannot paste value as not compatible with the Data Type of the column", MsgBoxStyle.Exclamation)
            Else
                err_msg_simple("menpaste", ex, "")
            End If
        End Try
    End Sub

    Private Sub menpaste2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpaste2.Click
        ' Runs the same paste as menpaste.
        menpaste_Click(menpaste, New System.EventArgs())
    End Sub

    Private Sub menpastea_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpastea2.Click, menpastea.Click
        ' Appends every clipboard line as a new, light-green grid row, filling fields from column
        ' 0. The rows are not written to the database here: has_pending_changes is set and each
        ' row's Tag is "*", for the apply and remove menu items named in the closing message.
        Dim col_num, val_col As Short
        Dim newval As String
        Dim rowcount As Integer
        Dim temp As Integer
        Dim col_types() As String
        Dim objcollDataRows As Collection
        Dim isnull As Boolean
        Dim line As String

        Try

            col_num = 0
            val_col = 0
            temp = 0

            ReDim col_types(1)

            newval = modunicode.clipboard_get()

            rowcount = xgData.DataRows.Count - 1

            objcollDataRows = splitup_line_coll(newval, vbCrLf, False, False, False, "", False, False, False, False, False, False, False, False)

            modGrid.grid_coltype_info(xgData, col_types)

            For Each line In objcollDataRows

                ' - 1041
                has_pending_changes = True
                ' PasteRows is True only while the row is added and its edit ended.
                PasteRows = True
                Dim newrow As Xceed.Grid.DataRow = xgData.DataRows.AddNew
                With newrow
                    .BackColor = Color.LightGreen ' Hightlight incoming rows in a different color ' 1041
                    .EndEdit() ' Modifying a cell values causes the row to be in "Edit" mode, thus need to End editing not to stay in "Edit" mode
                End With
                PasteRows = False
                Dim newrowCollection As Collection = splitup_line_coll(line, vbTab, False, False, False, "", False, False, False, False, False, False, False, False)

                For val_col = 0 To xgData.Columns.Count - 1

                    'to filter out the error when the copy items has less columns when compared to the xgData.columns.count

                    If val_col < newrowCollection.Count Then
                        ' The field Collection is 1-based, hence val_col + 1. With 3 fields and 5
                        ' columns, columns 3 and 4 get the literal "NULL", which then goes through
                        ' the same null test as the other fields.
                        newval = CStr(newrowCollection(val_col + 1))
                    Else
                        newval = "NULL"
                    End If

                    isnull = False
                    If isnullstring(newval) Then
                        isnull = True
                    Else
                        If newval = "" Then
                            If col_types(val_col + 1) <> "s" Then
                                isnull = True
                            End If
                        End If
                    End If
                    If isnull Then
                        newval = Nothing
                    End If

                    'Paste data from clipboars into grid cell. (code is common to cell paste from menu)
                    modGrid.grid_set_cell_value(newrow.Cells(val_col), newval, col_types(val_col + 1))

                Next

                For col_num = 0 To xgData.Columns.Count - 1
                    ' Auto-value columns are cleared after the paste, whatever the clipboard held
                    ' for them, and show "(auto)".
                    If getautoval_xg(col_num) Then

                        newrow.Cells(col_num).Value = Nothing
                        newrow.Cells(col_num).NullText = "(auto)"

                    End If

                Next

                'AQT-871 When paste rows is used, asterisk appears on rows instantaneously
                newrow.Tag = "*"

                ' temp counts the pasted lines, and that count is shown in the closing message.
                temp = temp + 1
            Next
            set_buttons()
            MsgBox(format_word("new row", temp, False) & " have been added to the grid. You can edit these values, then you must apply them to the database with Edit Data > Apply new rows, or remove them from the grid with Edit Data > Remove new rows", MsgBoxStyle.Information)

        Catch ex As Exception
            err_msg_simple("Dbadata > menpastea: ", ex.Message, "")
        End Try
    End Sub

    Private Sub menpastea2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpastea.Click
    End Sub

End Class
