' Reads the layout of a load's source and target so that both grids can be filled. The source can
' be a table, a query, a delimited file or an Excel sheet, and each gets its column names,
' first-row values, types and nullability into four parallel 1-based arrays. load_xgsource_data
' picks the loader from the source type and then hands the arrays to the source grid. load_xgtab
' fills the target grid from the target table's column info. When "create table" is checked,
' load_xgtarget_grid builds the target rows from the source grid instead. save_mapping_info copies
' the source grid's mapping column into mapping_info.
Imports System.IO
Imports System.Data.SqlClient

Imports Xceed.Grid
Imports Xceed.Editors
Imports AQTDBInterface
Imports Syncfusion.XlsIO

Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection for the target side, used for type mapping and table lookups; source_db below is
    ''' the source side.
    ''' </summary>
    Dim db As AQTDatabase
    Dim source_db As AQTDatabase
    ''' <summary>
    ''' When set, the SQL and target-table loaders return at once without touching the arrays or
    ''' grids.
    ''' </summary>
    Dim do_not_load_tab_cols As Boolean
    ''' <summary>
    ''' These four arrays run in parallel and use index 1 upward, leaving element 0 unused; each
    ''' loader resizes them to source_data_size.
    ''' </summary>
    Dim source_data() As String
    Dim source_headings() As String
    Dim source_coltype() As String
    Dim source_nulls() As Boolean
    Dim source_data_size As Short
    Dim setting_up As Boolean
    ''' <summary>
    ''' Guards load_xgsource_data: the source is only reloaded while this is True, and a finished
    ''' reload clears it.
    ''' </summary>
    Dim something_changed As Boolean
    Dim excel_load_failed As Boolean
    Dim xw As Microsoft.Office.Interop.Excel.Workbook
    Dim xa As Microsoft.Office.Interop.Excel.Application
    Dim xs As Microsoft.Office.Interop.Excel.Worksheet
    Dim lastcell As Object
    Dim num_source_cols As Short
    Dim mapping_items As Short
    Dim mapping_info() As String
    Dim mapping_changed As Boolean
    Dim doing_xgtab As Boolean
    Dim loading_grid As Boolean

    Dim excelEngine As ExcelEngine
    Dim excelFile As IWorkbook


    Private Sub load_xgsource_data(ByRef source_type As String, ByRef redo_source_grid As Boolean)

        Dim stype As String

        ' Doing nothing while the form is being set up or when nothing changed stops repeated
        ' events from re-reading the source.
        If Not something_changed Or setting_up Then
            Exit Sub
        End If

        ToolStripStatusLabel1.Text = "Getting info on source data"

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        Select Case source_type
            Case "T" '    table
                stype = "Table"
                ' Each branch jumps to done on blank input, which skips the grid refresh and
                ' leaves something_changed set, so a later call tries again.
                If _cmbtable_1.Text = "" Then GoTo done
                load_xgsource_from_sql(source_db, "select * from " & Me._cmbtable_1.Text, True)

            Case "F" '    file
                stype = "File"
                If Me._cmbfile_1.Text = "" Then GoTo done
                load_xgsource_fromfile(_cmbfile_1.Text, get_delim, (Me.txtsdelim.Text), _
                     CBool(Me.chkrowflag.CheckState = System.Windows.Forms.CheckState.Checked))

            Case "X" '    excel file

                stype = "Excel File"
                If _cmbfile_1.Text = "" Then GoTo done
                If cmbsheet.Text <> "" Then
                    load_xgsource_from_excel(_cmbfile_1.Text, (cmbsheet.Text), CBool(Me.chkrowflag_xl.CheckState = System.Windows.Forms.CheckState.Checked), _
                       redo_source_grid)
                    If excel_load_failed Then GoTo done
                End If

            Case "Q"       'query
                stype = "Query"
                If Me.txtquery.Text = "" Then GoTo done
                ' Query text is executed only when preview mode is on; otherwise the grid keeps
                ' its previous contents.
                If ModLoad.load_options.preview_mode = False Then GoTo done
                load_xgsource_from_sql(source_db, (txtquery.Text), False)

            Case Else
                stype = "" ' should never happen 
        End Select

        Me.trSource.Text = "Columns in Source " & stype
        ' UBound of source_headings equals source_data_size, because every loader resizes the
        ' arrays to that bound.
        If redo_source_grid = True Then load_xgsource_grid(UBound(source_headings), False)

        source_setvalue_all()

        ' Cleared only on the success path, so a failed or skipped load is retried the next time
        ' this runs.
        something_changed = False

done:
        ToolStripStatusLabel1.Text = ""
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Gets the sheet's column names and first values through ModLoad.Load_Colnames_FromExcel,
    ''' which returns them as two Collections. Both are 1-based, and the values collection may be
    ''' shorter than the names collection.
    ''' </summary>
    Private Sub load_xgsource_from_excel(ByVal fname As String, ByRef sheetname As String, ByRef colheadings As Boolean, ByRef redo_source_grid As Boolean)
        Dim i As Integer

        Dim clipbd_rows As Collection = Nothing
        Dim clipbd_vals As Collection = Nothing

        excel_load_failed = False
        Try

            Call ModLoad.Load_Colnames_FromExcel(fname, sheetname, colheadings, False, chkxlnative.Checked, chkxlraw.Checked, chkro.Checked, CInt(Val(txtsrow.Text)), _
               clipbd_rows, clipbd_vals, xa, xw, xs, ToolStripStatusLabel1, comabort, excelFile)


            ' A missing or empty names collection counts as a failure, and the caller then skips
            ' the grid refresh.
            If clipbd_rows Is Nothing OrElse clipbd_rows.Count = 0 Then
                excel_load_failed = True
                Exit Sub
            End If

            num_source_cols = clipbd_rows.Count
            source_data_size = num_source_cols
            ' Sizing to the column count gives indices 0..n, so 3 columns give arrays of 4
            ' elements with index 0 unused. source_nulls is resized without Preserve, so its old
            ' values are cleared.
            ReDim Preserve source_data(source_data_size)
            ReDim Preserve source_headings(source_data_size)
            ReDim Preserve source_coltype(source_data_size)


            ReDim source_nulls(source_data_size)


            For i = 1 To clipbd_rows.Count
                source_headings(i) = clipbd_rows.Item(i)
                ' Columns with no matching value, for example when the values collection is
                ' shorter than the names, get an empty string.
                If i <= clipbd_vals.Count Then
                    source_data(i) = clipbd_vals.Item(i)
                Else
                    source_data(i) = ""
                End If
                source_coltype(i) = ""
                source_nulls(i) = True
            Next


            ' Excel sources carry no column types (source_coltype is blank), so the second
            ' source-grid column is hidden; the SQL loader shows it again.
            Me.xgSource.Columns.Item(1).Visible = False

            load_xgsource_headings()

        Catch ex As Exception
            excel_load_failed = True
            err_msg_simple("load_xgsource_from_excel", ex.Message, "")
        End Try

    End Sub

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Reads headings and the first data row straight from the workbook. It uses either Excel
    ''' interop or the native workbook engine, chosen by chkxlnative. The culture is switched only
    ''' for the interop path and restored on every exit from it.
    ''' </summary>
    Private Sub load_xgsource_from_excel_old(ByVal fname As String, ByRef sheetname As String, ByRef colheadings As Boolean, ByRef redo_source_grid As Boolean)
#Enable Warning IDE1006 ' Naming Styles

        Dim i As Integer
        Dim errmsg As String = ""

        Dim isactive As Boolean

        Dim trange As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim xlrange As IRange = Nothing

        Dim startrow As Integer
        Dim rng As IWorksheet = Nothing


        On Error GoTo df



        ' DLGetFile resolves the name, and a non-empty errmsg from it ends the load before Excel
        ' is touched.
        If fname = "" Then Exit Sub

        'open the file with the excel and file open modules and then 
        'query the columns with the excel module
        fname = DLGetFile(fname, errmsg)
        If errmsg <> "" Then
            MsgBox(errmsg)
            Exit Sub
        End If


        If Not chkxlnative.Checked Then
            Call Module1.CultureSet()

            xa = get_excel_application(errmsg, False)
            If errmsg <> "" Then
                MsgBox(errmsg)
                Call Module1.CultureReset()
                Exit Sub
            End If


            'Open the file (workbook) and make sure its good 
            errmsg = excel_open_workbook(fname, xa, xw, isactive, chkro.Checked)
            If errmsg <> "" Then
                MsgBox(errmsg)
                Call Module1.CultureReset()
                Exit Sub
            End If
        Else
            OpenNativeExcel()
            ' The native path reports failures through Module1.errmsg rather than the local
            ' errmsg.
            excelFile = excel_open_workbook(fname, excelEngine.Excel, excelFile, Module1.errmsg, xa, ToolStripStatusLabel1, chkro.Checked)

            If Module1.errmsg <> "" Then
                MsgBox(Module1.errmsg)
                Exit Sub
            End If

            rng = excel_open_sheet(excelFile, sheetname, Module1.errmsg)

        End If
        ' Both paths end with either a worksheet (xs) or a range source (rng); if the sheet was
        ' not found, control goes to nofind.
        If chkxlnative.Checked Then
            If rng Is Nothing Then
                GoTo nofind

            End If
        Else
            'get the worksheet    
            xs = Nothing
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In xw.Sheets
                ' The sheet name is matched case-insensitively, and the first match wins.
                If StrComp(ws.Name, sheetname, CompareMethod.Text) = 0 Then
                    xs = ws
                    Exit For
                End If
            Next
            If xs Is Nothing Then
                GoTo nofind

            End If


            'find out what the last cell used is 
            lastcell = xs.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell, System.Reflection.Missing.Value)
        End If
        'define start and end cols and rows. Check the current data also 
        excel_check_startend_rowcol(load_options, xs, rng)

        'redim the data array 
        source_data_size = load_options.xl_end_col
        ' The arrays are indexed by sheet column number, so they are sized to the last used column
        ' even when the range starts further right.
        num_source_cols = source_data_size
        ReDim source_data(source_data_size)
        ReDim source_headings(source_data_size)
        ReDim source_coltype(source_data_size)
        ReDim source_nulls(source_data_size)

        startrow = Val(txtsrow.Text)
        If startrow < 1 Then startrow = 1
        ' Worked example: txtsrow "1" with headings gives startrow 2. It is then offset by
        ' xl_start_row, so with xl_start_row 3 the data row becomes 2 + 3 - 1 = 4.
        If colheadings And startrow = 1 Then
            startrow = 2
        End If
        startrow = startrow + load_options.xl_start_row - 1


        ' Clamping to the last used row means a too-large start row reads the final row instead of
        ' an empty one.
        If startrow > load_options.xl_end_row Then
            startrow = load_options.xl_end_row
        End If

        'loop through the range of columns and load up first row under the heading 
        For i = load_options.xl_start_col To load_options.xl_end_col

            'default name in case 
            source_headings(i) = "Field" & CStr(i)
            'if have column headings 
            If colheadings Then
                If chkxlnative.Checked Then
                    xlrange = rng.Range(load_options.xl_start_row, i)
                    ' Empty or DBNull heading cells keep the "Field" + column number default;
                    ' other cells use their displayed text, not the raw value.
                    If Not IsDBNull(xlrange.Value) And Not xlrange.Value Is Nothing Then
                        source_headings(i) = xlrange.DisplayText
                    End If
                Else
                    trange = CType(xs.Cells(load_options.xl_start_row, i), Microsoft.Office.Interop.Excel.Range)
                    If Not IsDBNull(trange.Value(Type.Missing)) And Not trange.Value(Type.Missing) Is Nothing Then
                        source_headings(i) = CStr(trange.Text)
                    End If
                End If


                ' The heading is cleaned only when it came from the sheet or its default; data
                ' values are used as displayed.
                source_headings(i) = ModString.clean_text4(source_headings(i))

            End If

            If chkxlnative.Checked Then
                xlrange = rng.Range(startrow, i)
                If Not IsDBNull(xlrange.Value) And Not xlrange.Value Is Nothing Then
                    source_data(i) = xlrange.DisplayText
                End If

            Else
                trange = CType(xs.Cells(startrow, i), Microsoft.Office.Interop.Excel.Range)
                If Not IsDBNull(trange.Value(Type.Missing)) And Not trange.Value(Type.Missing) Is Nothing Then
                    source_data(i) = CStr(trange.Text)
                End If

            End If

            source_coltype(i) = ""
            source_nulls(i) = True

        Next

        Me.xgSource.Columns.Item(1).Visible = False

        load_xgsource_headings()

xl_done:
        If Not chkxlnative.Checked Then
            Call Module1.CultureReset()
        End If
        Exit Sub
' Any runtime error is reported and then joins the normal exit, so the interop culture is still
' reset.
df:
        Call err_msg_simple("load_excel", Err.Description, "")

        GoTo xl_done
        Resume Next
nofind:
        MsgBox("Unable to find Excel Worksheet " & sheetname)
        GoTo xl_done
    End Sub
    ''' <summary>
    ''' Runs the SQL through Module1.disp_colinfo_array_new and reads its results from the shared
    ''' query_results_cols, query_results_rows and query_results values. Only the first result row
    ''' is used as sample data.
    ''' </summary>
    Private Sub load_xgsource_from_sql(ByRef db As AQTDatabase, ByRef sql As String, ByRef is_table As Boolean)

        Dim i As Integer


        On Error GoTo df

        If do_not_load_tab_cols Then Exit Sub

        If db Is Nothing Then Exit Sub
        If sql = "" Then Exit Sub

        ToolStripStatusLabel1.Text = "Getting information for " & IIf(is_table, "table", "query")
        Me.trSource.Text = "Columns in Source " & IIf(is_table, "table", "query")

        Dim cinfo As aqtcolinfo
        Dim colinfo As Collection = Nothing

        Call Module1.disp_colinfo_array_new(db, sql, _
            ToolStripStatusLabel1, comabort, _
             True, "", "", "", colinfo, Nothing, 1, "", False, False, Nothing, False)
        ' A non-empty errmsg after the call goes to q1, which words the message differently for
        ' tables and queries.
        If errmsg <> "" Then GoTo q1

        source_data_size = query_results_cols
        num_source_cols = query_results_cols
        ' A zero-column result leaves the arrays at their previous size and contents.
        If source_data_size = 0 Then
            Exit Sub
        End If
        ReDim source_data(source_data_size)
        ReDim source_headings(source_data_size)
        ReDim source_coltype(source_data_size)
        ReDim source_nulls(source_data_size)

        For i = 1 To query_results_cols
            cinfo = CType(colinfo.Item(i), aqtcolinfo)
            source_headings(i) = cinfo.colname
            If query_results_rows > 0 Then
                ' Only the first row is sampled; query_results is addressed as (row, column), both
                ' starting at 1.
                source_data(i) = query_results(1, i)
            Else
                source_data(i) = ""
            End If

            ' The type is first mapped to a generic type for the database group, then formatted
            ' with precision and scale.
            source_coltype(i) = Module1.format_col_type(Module1.col_type(db.db_group, cinfo.coltype, False), _
                                                          cinfo.colprec, cinfo.colscale)
            ' A column counts as nullable only when colnulls is exactly 1.
            source_nulls(i) = (cinfo.colnulls = 1)

        Next

        ' An empty result still fills names and types, so the warning is informational and the
        ' grid is still loaded.
        If query_results_rows = 0 Then
            If is_table Then
                MsgBox("Warning: source table is empty")
            Else
                MsgBox("Warning: query produces no rows")
            End If
        End If

        Me.xgSource.Columns.Item(1).Visible = True

        ToolStripStatusLabel1.Text = ""

        Exit Sub


df:

        err_msg_simple("load_xgsource", Err.Description, "")
        Exit Sub

q1:
        If is_table Then
            MsgBox("Unable to get check source data" & vbCrLf & errmsg)
        Else
            MsgBox("Note: query text is not valid" & vbCrLf & errmsg)

        End If

    End Sub

    ''' <summary>
    ''' Fills the target grid from the column info that get_colinfo stores in tabinfo, one row per
    ''' column. A zero table index means the lookup failed, and then nothing is loaded.
    ''' </summary>
    Private Sub load_xgtab(ByRef db As AQTDatabase, ByRef Tname As String)

        Dim owner As String = "", tab As String = "", db_name As String = ""

        Dim tnum As Short

        On Error GoTo df

        If do_not_load_tab_cols Then Exit Sub

        'If the user checks the 'create table' checkbox, clear any data in the target table grid and do not bring any 
        'info back 

        If chkcreate.Checked Then
            ' With create table checked, the target grid mirrors the source grid rather than an
            ' existing table.
            reset_target()
            load_xgtarget_grid()
            Exit Sub
        End If


        tnum = 0


        'split the table name
        If Tname = "" Then Exit Sub
        ' The name is split into table, owner and database parts before the column lookup.
        split_tabname(db, Tname, tab, owner, True, db_name, "")

        'get the table info 

        doing_xgtab = True
        ' doing_xgtab is True only during this lookup, so code elsewhere can tell that the call is
        ' in progress.
        tnum = get_colinfo(db, Tname, tab, owner, db_name, "", "", ToolStripStatusLabel1, comabort, True, False, False, "load_sgtab", Nothing, False, "T", True, "", False)
        doing_xgtab = False

        If tnum = 0 Then Exit Sub


        'redim the target cols array and set the properties
        If tabinfo(tnum).cols.Count = 0 Then Exit Sub

        setup_xgtab()

        Dim row As DataRow


        ' loading_grid stays True while rows are added, and the error handler also clears it so it
        ' is never left set.
        loading_grid = True
        For Each col As column_type In tabinfo(tnum).cols
            row = xgTab.DataRows.AddNew
            ' Auto-value columns start unchecked in Include, because the database generates their
            ' values; every other column starts checked.
            If col.autoval Then
                row.Cells(0).Value = False
            Else
                row.Cells(0).Value = True
            End If

            row.Cells(1).Value = col.Name
            row.Cells(2).Value = col.typefull
            row.Cells(3).Value = col.nulls
            row.EndEdit()
            row = Nothing

        Next

        Call ModGrid.xg_set_rowselector_width(Me.xgTab)

        Call Module1.resize_grid_xg(Me.xgTab, 1.4)

        loading_grid = False

        Exit Sub

df:

        err_msg_simple("load_xgtab", Err.Description, "")
        loading_grid = False
        Exit Sub


    End Sub
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Builds the four target columns Include, Name, Type and Nulls, reusing an existing text
    ''' header row or adding one. It then installs a numbered row selector template for new rows.
    ''' </summary>
    Public Sub setup_xgtab()
#Enable Warning IDE1006 ' Naming Styles
        Dim th As TextRow


        Call grid_setup_xg(xgTab, True, True, "simple")


        Call grid_setcols_xg(xgTab, "Include, Name, Type, Nulls", _
          "20,100,200", False, "b,s,s,s", "t,t,t,f", "f,t,t,f", True, "", False, "")

        'reset the selection and such 
        With xgTab
            .RowSelectorPane.Visible = True
            .SingleClickEdit = True
        End With

        ' Column visibility depends on whether a new table is being created.
        xgtab_set_cols_visible(chkcreate.Checked)

        ColumnManagerRow1.Font = New Font(ColumnManagerRow1.Font, FontStyle.Regular)

        'create an headers and templates 
        th = Nothing
        th = grid_get_textrow(xgTab)


        If th Is Nothing Then
            th = add_header_row(xgTab, "Columns in Table being loaded")
        Else
            grid_set_textrow_style(th, True)
            th.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
        End If


        'reset default template 
        Dim rs As RowSelector = New NumberedRowSelector()
        Dim template As DataRow = New DataRow(rs)
        xgTab.DataRowTemplate = template

    End Sub
    Private Sub load_xgtarget_grid()
        '******************************************************************************
        '* PROCEDURE: load_xgtarget_grid
        '*
        '* PURPOSE: Resets the table to reflect the new names and types of the
        '*          source table. Make sure extra rows are inserted for extra
        '*          rows read in
        '******************************************************************************
        Dim r As Short
        Dim num_t_rows_orig As Short
        Dim i As Short
        Dim row As DataRow
        Dim colinfo As Integer
        Dim colscale As Integer
        Dim altype As String = ""
        Dim astype As String = ""
        Dim cprec As String = ""
        Dim cscale As String = ""

        Try

            'If the user checked the 'Create table'
            'Checkbox load up the target grid with the columns in the source table 
            'only.
            If chkcreate.Checked Then

                'just set up the grid if this is the first time access it 
                If xgTab.Columns.Count = 0 Or xgTab.DataRows.Count > xgSource.DataRows.Count Then
                    setup_xgtab()
                End If

                'also need to create rows if the source table has more than the target 

                num_t_rows_orig = xgTab.DataRows.Count - 1
                ' Adds checked rows until the target has at least as many rows as the source.
                ' Example: 2 target rows and 5 source rows give num_t_rows_orig 1, so r runs 2..4
                ' and adds 3 rows.
                For r = num_t_rows_orig + 1 To xgSource.DataRows.Count - 1
                    row = xgTab.DataRows.AddNew
                    row.Cells(0).Value = True
                    row.EndEdit()
                    row = Nothing
                Next

                'set the min of the two so we can loop over it safely 
                i = minL(xgTab.DataRows.Count - 1, xgSource.DataRows.Count - 1)

                ' Looping to the smaller last index keeps both DataRows indexers in range.
                For r = 0 To i

                    xgTab.DataRows(r).Cells(0).Value = True
                    xgTab.DataRows(r).Cells(1).Value = xgSource.DataRows(r).Cells(0).Value

                    xgTab.DataRows(r).Cells(2).Value = xgSource.DataRows(r).Cells(1).Value


                    If load_options.source_isfile Then
                        xgTab.DataRows(r).Cells(3).Value = ""
                    Else
                        ' File sources have no nullability, so the Nulls cell is blank; otherwise
                        ' source cell 5 becomes "Y" or "N".
                        xgTab.DataRows(r).Cells(3).Value = IIf(CBool(xgSource.DataRows(r).Cells(5).Value), "Y", "N")
                    End If

                    ' unformat the source type, format th etarget type, use same type mapping 
                    altype = ""
                    astype = ""
                    cprec = ""
                    cscale = ""
                    altype = CStr(xgSource.DataRows(r).Cells(1).Value)
                    ' The formatted source type is split into base type, precision and scale.
                    ' Load_Set_Coltype then maps it through load_options.type_mapping, overwriting
                    ' the raw type copied into cell 2 above.
                    unformat_column_type(source_db, altype, astype, cprec, colinfo, colscale)
                    xgTab.DataRows(r).Cells(2).Value = ModLoad.Load_Set_Coltype(db, source_db, load_options.type_mapping, astype, colinfo, colscale)

                Next r
                Call resize_grid_xg(xgTab, 1.4)

                Call xg_set_rowselector_width(Me.xgTab)

            End If
        Catch ex As Exception
            err_msg_simple("dabload > load_xgtarget_grid(): ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps mapping_info in step with the source grid's third column. mapping_info is 1-based, and
    ''' entry i comes from grid row i - 1.
    ''' </summary>
    Private Sub save_mapping_info()
        Dim i As Short
        Dim nr As Integer
        Dim not_empty As Boolean

        Try

            If xgSource.DataRows.Count = 0 Then Exit Sub


            nr = xgSource.DataRows.Count


            'reload console array if necessary 
            'if we have added more columns 
            If nr > mapping_items Then
                mapping_items = CType(nr, Short)
                ReDim mapping_info(mapping_items)
            End If


            For i = 1 To mapping_items
                If i <= xgSource.DataRows.Count Then
                    mapping_info(i) = CStr(xgSource.DataRows(i - 1).Cells(2).Value)

                    ' A mapping of "<" + its own position + ">" is the default, so any other text
                    ' marks the mapping as not empty.
                    If mapping_info(i) <> "<" & i & ">" Then
                        not_empty = True
                    End If
                Else
                    ' Example: a 3-row grid with mapping_items 5 sets entries 4 and 5 to "<4>" and
                    ' "<5>".
                    mapping_info(i) = "<" & CStr(i) & ">"
                End If

            Next i

            mapping_changed = False
        Catch ex As Exception
            err_msg_simple("dbaload > save_mapping_info: ", ex.Message, "")
        End Try
    End Sub

End Class
