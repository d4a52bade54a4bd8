' Fills the form's source-column grid from a delimited text file, a collection of parsed JSON
' elements, or an Excel worksheet range, and tracks edits to the load options. Each loader writes
' the shared 1-based arrays source_headings, source_data, source_coltype and source_nulls, sized
' by num_source_cols and source_data_size, and then calls load_xgsource_headings. That routine
' copies names into grid rows by the source column number kept in each row's Tag, so the rows must
' first be built and tagged by load_xgsource_grid. Text box and checkbox handlers copy values into
' load_options and set something_changed or redo_source_data. Row insert and delete buttons keep
' xgSource and, when chkcreate is checked, the target grid xgTab in step.
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Imports System.IO
Imports ADODB
Imports Microsoft.Office.Interop

Imports System.Data.OleDb
Imports aqtdbinterface
Imports AQT.Module1
Imports aqtdbinterface.Module1
Imports AQT.ModGrid
Imports Syncfusion.XlsIO
Imports AQT.ModLoad

Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True when the start cell, string delimiter, start row or a row-flag checkbox changes;
    ''' nothing here sets it back to False.
    ''' </summary>
    Dim redo_source_data As Boolean

    ''' <summary>
    ''' Load_Colnames_Fromfile parses the file, starting at the row in txtsrow, and returns the
    ''' headings and the first data row as collections; the arrays are then sized to the heading
    ''' count.
    ''' </summary>
    Private Sub load_xgsource_fromfile(ByVal fname As String, ByRef delim As String, ByRef sdelim As String, ByRef colheadings As Boolean)
        Dim j As Integer
        Dim col_headings As Collection = Nothing
        Dim col_data As Collection = Nothing
        Try
            'get column names in col_headings based on first line of data
            Load_Colnames_Fromfile(fname, Val(txtsrow.Text), delim, sdelim, colheadings, col_headings, col_data)

            ' col_headings starts as Nothing, so if the parser leaves it unset, Count throws and
            ' the Catch reports the error.
            num_source_cols = col_headings.Count
            source_data_size = num_source_cols
            ' Index 0 of each array is unused. Preserve keeps earlier values up to the new size,
            ' but source_nulls is reallocated without Preserve and filled below.
            ReDim Preserve source_data(source_data_size)
            ReDim Preserve source_headings(source_data_size)
            ReDim Preserve source_coltype(source_data_size)
            ReDim source_nulls(source_data_size)


            For j = 1 To col_headings.Count
                source_headings(j) = CStr(col_headings.Item(j))
                ' A data row shorter than the heading row pads with empty strings; for example, 5
                ' headings and 3 values leave columns 4 and 5 as "".
                If j <= col_data.Count Then
                    source_data(j) = CStr(col_data.Item(j))
                Else
                    source_data(j) = ""
                End If
                ' File sources carry no type information, so every column gets an empty type and
                ' is marked nullable.
                source_coltype(j) = ""
                source_nulls(j) = True
            Next j

            ' Grid column 1 holds the type that load_xgsource_grid copies from source_coltype,
            ' which is empty for file sources.
            xgSource.Columns(1).Visible = False
            load_xgsource_headings()

        Catch ex As Exception
            err_msg_simple("load_fromfile", ex)
        End Try

    End Sub

    Private Sub load_xgsource_fromfile_old(ByVal fname As String, ByRef delim As String, ByRef sdelim As String, ByRef colheadings As Boolean)

        On Error GoTo L2
        Dim buffer As String = ""
        Dim j As Integer
        Dim k As Short
        Dim datarow As StreamReader = Nothing
        ' An empty delimiter falls back to a comma.
        If delim = "" Then delim = ","
        If fname <> "" Then
            num_source_cols = 0

            Dim start_row As Integer = Val(txtsrow.Text)
            If start_row < 1 Then start_row = 1
            If start_row = 1 And colheadings = True Then start_row = 2

            'use last filename if necessary
            fname = DLGetFile(fname, "")
            If fname = "" Then
                Exit Sub
            End If

            ' A missing file jumps through L1 to the common cleanup at L0.
            If fileexists(fname, True) = 0 Then GoTo L1
            datarow = New StreamReader(fname)

            j = 0 ' row of data

            ' EndOfStream is Boolean, and False converts to 0, so this loops until the last line
            ' has been read.
            Do While datarow.EndOfStream = 0
                buffer = datarow.ReadLine()
                ' The trim test uses load_options.delim, not the delim argument. With a space
                ' delimiter it stops leading or trailing blanks from producing empty fields.
                If load_delim_decode(load_options.delim) = " " Then buffer = Trim(buffer)
                words_count = splitup_line_simple(buffer, load_delim_decode(delim), 1000, words, False, False, False, False, sdelim, False, False, False)
                ' num_source_cols grows to the widest line seen so far, and the arrays are resized
                ' to match on every line.
                If words_count > num_source_cols Then
                    num_source_cols = words_count
                End If
                source_data_size = num_source_cols
                ReDim Preserve source_data(CInt(source_data_size))
                ReDim Preserve source_headings(CInt(source_data_size))
                ReDim Preserve source_coltype(CInt(source_data_size))
                ReDim source_nulls(CInt(source_data_size))

                j = j + 1 ' count rows of data
                ' A short line has its count raised to the full width when words is large enough,
                ' so each column's heading, type and null slot is still written below.
                If words_count < source_data_size Then
                    If source_data_size <= words.Length Then
                        words_count = source_data_size
                    End If

                End If
                For k = 1 To words_count
                    ' Strips the string delimiter from load_options.sdelim, not the sdelim
                    ' argument.
                    words(k) = removechar(words(k), load_options.sdelim, False)
                    ' Only the first line supplies names; without column headings the names become
                    ' Field1, Field2 and so on.
                    If j = 1 Then 'header row
                        If colheadings = True Then
                            source_headings(k) = words(k)
                        Else
                            source_headings(k) = "Field" & k
                        End If
                    End If
                    ' Lines before start_row are only used for headings or skipped; the line at
                    ' start_row is stored as the sample row, and the loop then exits.
                    If j >= start_row Then
                        source_data(k) = words(k)
                    End If
                    source_coltype(k) = ""
                    source_nulls(k) = True
                Next k

                If j >= start_row Then
                    Exit Do
                End If
            Loop

            xgSource.Columns(1).Visible = False
            load_xgsource_headings()

        End If

' Cleanup is reached on success, on a missing file and on any error. Errors are ignored while
' closing the reader.
L0:
        On Error Resume Next
        If datarow IsNot Nothing Then datarow.Close()
        Exit Sub
L1:
        GoTo L0
L2:
        Dim msgtitle As String = "load_fromfile"
        err_msg_simple(msgtitle, Err.Description)
        GoTo L0
    End Sub

    ''' <summary>
    ''' Headings come from the s1 value of each twovals item in jsoncolinfo. Sample values come only
    ''' from the first element, looked up by column index through JSON_Get_Value.
    ''' </summary>
    Private Sub load_xgsource_fromJSON(ByVal jsonelements As Microsoft.VisualBasic.Collection, ByVal jsoncolinfo As Microsoft.VisualBasic.Collection)
        'note that data is not part of cell; rather, it is loaded into source_data even if there are no rows 
        'so the mapping to target table ascociates the correct source data to the target column

        Dim j As Integer
        Dim col_headings As Collection = Nothing
        Dim col_data As Collection = Nothing
        Try

            ' If either collection is Nothing, the source arrays and grid are left as they were.
            If jsonelements Is Nothing Or jsoncolinfo Is Nothing Then Exit Sub

            num_source_cols = jsoncolinfo.Count
            source_data_size = num_source_cols
            ReDim Preserve source_data(source_data_size)
            ReDim Preserve source_headings(source_data_size)
            ReDim Preserve source_coltype(source_data_size)
            ReDim source_nulls(source_data_size)

            For j = 1 To num_source_cols
                source_headings(j) = CType(jsoncolinfo(j), twovals).s1
                source_coltype(j) = ""
                source_nulls(j) = True
            Next j

            Dim El As Json_element
            ' When there are no elements, every column still gets a heading and an empty sample
            ' value, so mapping can proceed.
            If jsonelements.Count > 0 Then
                El = jsonelements(1)
            Else
                El = Nothing
            End If

            For j = 1 To num_source_cols
                If El Is Nothing Then
                    source_data(j) = ""
                Else
                    source_data(j) = JSON_Get_Value(El.elvalueC, j, jsoncolinfo)
                End If
            Next j

            xgSource.Columns(1).Visible = False
            load_xgsource_headings()
        Catch ex As Exception
            err_msg_simple("load_fromJSON", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds one grid row per source column. The cells used are 0 for the name, 1 for the type,
    ''' 2 for the mapping name, 4 for the original order and 5 for the null flag, and the Tag holds
    ''' the source column number as text. When not creating a table, the row count is raised to
    ''' match xgTab so both grids line up.
    ''' </summary>
    Private Sub load_xgsource_grid(ByVal numrows As Short,
                                   Optional ByVal resetmapping As Boolean = False)
        'resetmapping not used but was set when loading a map on top of existing source data
        On Error GoTo L0
        Dim j As Integer
        Dim tabcolumn As Integer
        Dim colname As String

        xgSource.DataRows.Clear()
        Dim m As Integer = numrows
        If chkcreate.Checked = False Then
            If m < xgTab.DataRows.Count Then
                m = xgTab.DataRows.Count
            End If
        End If

        ' j is still 0 here, so the row selector template is created with 0.
        Dim drtemplate As New DataRow(New NumberedRowSelector(j))
        xgSource.DataRowTemplate = drtemplate
        loading_grid = True
        For j = 0 To m - 1
            Dim dattr As DataRow = xgSource.DataRows.AddNew
            ' The first mapping_items rows take their names from the 1-based mapping_info; the
            ' remaining rows get a placeholder such as "<4>".
            If j < mapping_items Then 'set name to the first target table field that uses this source col
                dattr.Cells(2).Value = mapping_info(j + 1)
            Else  'init name to <column number>; may change this later
                dattr.Cells(2).Value = "<" & j + 1 & ">"
            End If

            tabcolumn = 0
            colname = xgSource.DataRows.Item(j).Cells(2).Value
            ' A name such as "<3>" becomes "3", which gives tabcolumn 3. A real field name leaves
            ' tabcolumn at 0, and that row gets a blank name and type and an empty Tag.
            If Microsoft.VisualBasic.Left(colname, 1) = "<" And Microsoft.VisualBasic.Right(colname, 1) = ">" Then
                colname = Mid(colname, 2, Len(colname) - 2)
                If IsNumeric(colname) Then
                    tabcolumn = Val(colname)
                End If
            End If

            ' The upper bound is numrows, not source_data_size, so numrows must not exceed the
            ' size of the source arrays.
            If tabcolumn < 1 Or tabcolumn > numrows Then
                dattr.Cells(0).Value = "" 'name
                dattr.Cells(1).Value = "" 'type
                dattr.Tag = ""
            Else
                dattr.Cells(0).Value = source_headings(tabcolumn) 'name
                dattr.Cells(1).Value = source_coltype(tabcolumn) 'type
                dattr.Cells(5).Value = source_nulls(tabcolumn) 'null
                dattr.Tag = tabcolumn.ToString
            End If

            ' The original position is kept in cell 4, which the row-insert handler renumbers.
            dattr.Cells(4).Value = j 'original oder
            dattr.EndEdit()
            dattr = Nothing
        Next

        trSource.Text = "Columns in Source Table"
        ' The mapping is saved and the target grid reloaded after the rows exist. loading_grid is
        ' cleared on both the normal and the error exit.
        save_mapping_info()
        xg_set_rowselector_width(xgSource)
        resize_grid_xg(xgSource, 1.4)
        'make sure xgtarget has the right number of rows
        load_xgtarget_grid()
        loading_grid = False
        Exit Sub
L0:
        err_msg_simple("load_sgsource_grid", Err.Description)
        loading_grid = False
    End Sub

    ''' <summary>
    ''' Refreshes only the name column. A row with an empty Tag gives Val 0 and is skipped, as is
    ''' any tag above source_data_size.
    ''' </summary>
    Private Sub load_xgsource_headings()
        Try
            'load the heading names in source grid that are already loaded in source_data. Just reset names
            Dim j As Short
            Dim tabcolumn As Integer
            For j = 0 To xgSource.DataRows.Count - 1
                tabcolumn = Val(xgSource.DataRows.Item(j).Tag) 'original n in col n in tabcolumn
                If tabcolumn > 0 And tabcolumn <= source_data_size Then
                    xgSource.DataRows.Item(j).Cells(0).Value = source_headings(tabcolumn)
                End If
            Next
            resize_grid_xg(xgSource, 1.4)

        Catch ex As Exception
            err_msg_simple("dbaload > load_xgsource_headings: ", ex.Message)
        End Try
    End Sub
    Private Sub txtecellc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtecellc.TextChanged
        Try

            ' Val returns 0 for non-numeric text. Changing the end cell sets only
            ' something_changed, while changing a start cell sets redo_source_data.
            If load_options.xl_end_col <> Val(txtecellc.Text) Then
                load_options.xl_end_col = Val(txtecellc.Text)
                something_changed = True
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtecellc_TextChanged: ", ex.Message)
        End Try
    End Sub

    Private Sub txtecellr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtecellr.TextChanged
        Try
            If load_options.xl_end_row <> Val(txtecellr.Text) Then
                load_options.xl_end_row = Val(txtecellr.Text)
                something_changed = True
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtecellr_TextChanged: ", ex.Message)
        End Try
    End Sub

    Private Sub txtmaxrows_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmaxrows.TextChanged
        set_warning()
    End Sub
    ''' <summary>
    ''' TextChanged already copies each edit into load_options.querytext, so Leave normally finds no
    ''' difference and reset_source runs once per edit.
    ''' </summary>
    Private Sub txtquery_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtquery.Leave
        Try
            If load_options.querytext <> txtquery.Text Then
                load_options.querytext = txtquery.Text
                reset_source()
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtquery_Leave: ", ex.Message)
        End Try
    End Sub

    Private Sub txtscellc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtscellc.TextChanged
        Try
            If load_options.xl_start_col <> Val(txtscellc.Text) Then
                load_options.xl_start_col = Val(txtscellc.Text)
                redo_source_data = True
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtscellc_TextChanged: ", ex.Message)
        End Try
    End Sub

    Private Sub txtscellr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtscellr.TextChanged
        Try
            If load_options.xl_start_row <> Val(txtscellr.Text) Then
                load_options.xl_start_row = Val(txtscellr.Text)
                redo_source_data = True
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtscellr_TextChanged: ", ex.Message)
        End Try
    End Sub

    Private Sub txtsdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsdelim.TextChanged
        Try
            If load_options.sdelim <> txtsdelim.Text Then
                load_options.sdelim = txtsdelim.Text
                redo_source_data = True
                something_changed = True
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > txtsdelim_TextChanged: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current mapping and marks the load as changed. When a new table is being created,
    ''' it also clears the target rows so they can be rebuilt from the new source.
    ''' </summary>
    Private Sub reset_source()
        Try
            save_mapping_info()
            something_changed = True
            If chkcreate.Checked Then
                reset_target()
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > reset_source: ", ex.Message)
        End Try
    End Sub
    Private Sub reset_target()
        xgTab.DataRows.Clear()
    End Sub

    ''' <summary>
    ''' No comparison is made here, so any edit of the start row flags the source data for
    ''' reloading.
    ''' </summary>
    Private Sub txtsrow_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsrow.TextChanged
        redo_source_data = True
        set_warning()
    End Sub

    Private Sub txtquery_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtquery.TextChanged
        Try
            If load_options.querytext <> txtquery.Text Then
                load_options.querytext = txtquery.Text
                reset_source()
            End If

        Catch ex As Exception
            err_msg_simple("dbaload > txtquery_TextChanged: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Indexed button and combo handlers forward to shared routines with index 0 or 1; the index 1
    ''' file box is the workbook path that cmbsheet opens.
    ''' </summary>
    Private Sub _comsel_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comsel_1.Click
        comselClick(1)
    End Sub

    ''' <summary>
    ''' add a line in source grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub _comabove_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comabove_0.Click
        ' Inserts a blank row above the current one. Rows whose order is at or above the current
        ' row's order move up by one, and the new row takes the freed number. With an empty grid
        ' it just appends one row with order 0, and with a text row selected it does nothing.
        On Error GoTo L0
        mapping_changed = True

        Dim dr_current As DataRow
        Dim dr As DataRow
        If xgSource.DataRows.Count < 1 Then
            dr_current = xgSource.DataRows.AddNew()
            dr_current.EndEdit()
            dr_current.Cells(4).Value = 0
            Exit Sub
        ElseIf TypeOf xgSource.CurrentRow Is TextRow Then
            Exit Sub
        Else
            dr_current = xgSource.CurrentRow
        End If
        Dim dr_current_index As Integer = xgSource.DataRows.IndexOf(dr_current)
        Dim original_n As Integer = dr_current.Cells(4).Value
        Dim i, j As Short


        For i = 0 To xgSource.DataRows.Count - 1
            If xgSource.DataRows(i).Cells(4).Value >= original_n Then
                xgSource.DataRows(i).Cells(4).Value += 1
            End If
        Next
        dr = xgSource.DataRows.AddNew()
        dr.EndEdit()
        dr.Cells(4).Value = original_n
        xgSource.CurrentRow = dr

        ' AddNew appends at the end, so the row is moved up this many steps. For example, with 5
        ' rows and the current row at index 1, the count becomes 6 - 1 - 1 = 4 moves, which places
        ' it at index 1.
        j = xgSource.DataRows.Count - dr_current_index - 1
        For i = 1 To j
            xg_moveupdown(xgSource, True)
        Next

        set_source_msg()

        ' The target grid gets a matching row, checked in cell 0, moved the same number of steps.
        ' The rows stay aligned only while both grids hold the same number of rows.
        If chkcreate.Checked Then
            dr = xgTab.DataRows.AddNew
            dr.EndEdit()
            dr.Cells(0).Value = True
            xgTab.CurrentRow = dr
            For i = 1 To j
                Call xg_moveupdown(xgTab, True)
            Next
        End If
        SetScanNote()

        Exit Sub
L0:
        err_msg_simple("comabove", Err.Description)
    End Sub
    ''' <summary>
    ''' Deletes the current source row and, when creating a table, the target row at the same index
    ''' if it exists. The order numbers in cell 4 are not renumbered.
    ''' </summary>
    Private Sub _comabove_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comabove_2.Click
        Try
            If xgSource.DataRows.Count < 1 Then Exit Sub
            If xgSource.CurrentRow Is Nothing Then Exit Sub
            If Not TypeOf xgSource.CurrentRow Is DataRow Then Exit Sub

            Dim dr As DataRow = xgSource.CurrentRow
            Dim index As Integer = dr.Index
            xgSource.DataRows.RemoveAt(index)
            set_source_msg()

            If chkcreate.Checked Then
                If index < xgTab.DataRows.Count Then
                    xgTab.DataRows.RemoveAt(index)
                End If
            End If
            SetScanNote()
        Catch ex As Exception
            err_msg_simple("dbaload > _comabove_2_Click: ", ex.Message)
        End Try

    End Sub

    Private Sub _comsel_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comsel_0.Click
        comselClick(0)
    End Sub
    Private Sub _comselfile_0_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comselfile_0.Click
        comselfile_click(0)
    End Sub
    Private Sub _comselfile_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comselfile_1.Click
        comselfile_click(1)
    End Sub
    Private Sub _cmbfile_1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cmbfile_1.TextChanged
        cmbfile_TextChanged(1)
    End Sub
    Private Sub _cmbfile_0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cmbfile_0.TextChanged
        cmbfile_TextChanged(0)
    End Sub
    Private Sub _comview_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comview_1.Click
        comview_Click(1)
    End Sub
    Private Sub _comview_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comview_0.Click
        comview_Click(0)
    End Sub
    Private Sub _comload_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comload_1.Click
        comload_Click(True)
    End Sub
    Private Sub _comload_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _comload_0.Click
        comload_Click(False)
    End Sub
    ''' <summary>
    ''' Sets the load range to the used extent of the chosen sheet, through XlsIO when chkxlnative
    ''' is checked or through Excel interop otherwise. Both paths start at row 1, column 1 and then
    ''' copy the range into the four cell text boxes.
    ''' </summary>
    Private Sub cmbsheet_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbsheet.SelectedIndexChanged
        Dim x As Excel.Worksheet
        Dim excel_sheet As IWorksheet
        Dim msg As String
        Try
            msg = ""
            ToolStripStatusLabel1.Text = "Loading Worksheet"
            _comview_1.Enabled = True
            xgSource.Columns(1).Visible = False
            reset_source()
            Dim xl_file As String = _cmbfile_1.Text
            If chkxlnative.Checked = True Then
                OpenNativeExcel()

                excelFile = excel_open_workbook(xl_file, excelEngine.Excel, excelFile, msg, xa, ToolStripStatusLabel1, chkro.Checked)
                excel_sheet = excel_open_sheet(excelFile, cmbsheet.Text, msg)

                If excel_sheet Is Nothing Then
                    Exit Sub
                Else
                    Dim maxrows, maxcols As Integer
                    maxrows = excel_sheet.Range.LastRow
                    maxcols = excel_sheet.Range.LastColumn
                    ' An empty sheet reports 0, which is raised to 1 so the range is at least the
                    ' single cell A1.
                    If maxrows = 0 Then maxrows = 1
                    If maxcols = 0 Then maxcols = 1
                    load_options.xl_start_row = 1
                    load_options.xl_start_col = 1
                    load_options.xl_end_row = maxrows
                    load_options.xl_end_col = maxcols
                End If

            Else
                CultureSet()
                Dim sheetnameerr As String = ""
                x = excel_open_file(xl_file, sheetnameerr, xa, xw, msg, False, False, chkro.Checked)
                ' Exit Sub skips the CultureReset after the Try block, so each early return on the
                ' interop path resets the culture first.
                If msg <> "" Then
                    CultureReset()
                    If dbug Then
                        Call mod_trace("cmbsheet", msg, "", "", "", "", "", "", "")
                    End If
                    Exit Sub
                Else
                    If xw IsNot Nothing Then
                        ' If no sheet matches, For Each leaves x at the last sheet, so the name is
                        ' compared again before the range is used.
                        For Each x In xw.Sheets
                            If StrComp(x.Name, cmbsheet.Text, CompareMethod.Text) = 0 Then
                                Exit For
                            End If
                        Next x
                        If x Is Nothing OrElse StrComp(x.Name, cmbsheet.Text, CompareMethod.Text) <> 0 Then
                            CultureReset()
                            Exit Sub
                        End If
                        ' Set lastcell to the last used cell.
                        lastcell = x.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
                        ' Get the range from Cell A1 to the last cell used.
                        load_options.xl_start_row = 1
                        load_options.xl_start_col = 1
                        load_options.xl_end_row = lastcell.row
                        load_options.xl_end_col = lastcell.column
                    End If
                End If
            End If

            ' load_options already holds these values, so the TextChanged handlers that fire here
            ' find no difference and set no flags.
            txtscellr.Text = load_options.xl_start_row.ToString
            txtscellc.Text = load_options.xl_start_col.ToString
            txtecellr.Text = load_options.xl_end_row.ToString
            txtecellc.Text = load_options.xl_end_col.ToString
            ToolStripStatusLabel1.Text = "Worksheet Loaded"

        Catch ex As Exception
            err_msg_simple("dbaload > cmbsheet_SelectedIndexChanged_1: ", ex.Message)
        End Try
        ' This also runs after a caught exception, restoring the culture set for the interop path.
        If chkxlnative.Checked = False Then CultureReset()
    End Sub

    ''' <summary>
    ''' Both row-flag checkboxes only mark the source data for reloading.
    ''' </summary>
    Private Sub chkrowflag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkrowflag.CheckedChanged
        redo_source_data = True
    End Sub

    Private Sub chkrowflag_xl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkrowflag_xl.CheckedChanged
        redo_source_data = True
    End Sub

End Class
