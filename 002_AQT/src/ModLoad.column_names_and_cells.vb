' Reads column names plus one sample row from a delimited text file or an Excel worksheet, and
' reads column names, types and nullability from a database query, so that a load can be set up.
' The text and Excel readers both replace colnames and coldata with new collections and then add
' one name and one value per column. Excel values pass through Load_Get_Cell_Value and then
' load_format_cells_initial, which can rewrite dates as yyyy-MM-dd text and can turn blanks into
' Nothing. SQL column types are mapped to the target database by Load_Set_Coltype. The shared
' load_options supplies the quote character, the Excel row and column bounds, the type mapping and
' the formatting flags.
Imports System.Text
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Syncfusion.XlsIO
Imports aqtlib11

Partial Module ModLoad

    Friend Sub Load_Colnames_Fromfile(ByVal fname As String, ByVal startrow As Integer, ByRef delim As String, ByRef sdelim As String, ByRef colheadings As Boolean, _
            ByRef colnames As Collection, ByRef coldata As Collection)

        Dim instream As StreamReader = Nothing
        Dim x As String
        Dim colvals As Collection
        Dim i As Integer
        Dim colnum As Short
        Dim s As String
        Dim errtext As String
        Try
            colnames = New Collection
            coldata = New Collection
            x = ""
            ' delim is ByRef, so the caller also sees the comma default.
            If delim = "" Then delim = ","
            If fname = "" Then Exit Sub
            If startrow < 1 Then startrow = 1
            ' With headings, row 1 cannot also be the data row, so the data sample moves to the
            ' line after the headings.
            If startrow = 1 And colheadings Then startrow = 2
            errtext = ""
            ' DLGetFile can return a different path. An empty result ends the sub, leaving both
            ' collections empty.
            fname = DLGetFile(fname, errtext)
            If fname = "" Then Exit Sub
            If fileexists(fname, True) = False Then Exit Sub
            instream = New StreamReader(fname)
            i = 0
            Do Until instream.EndOfStream
                x = instream.ReadLine
                If load_delim_decode(delim) = " " Then
                    'Space delimiter: remove leading and trailing spaces before splitting into columns
                    x = Trim(x)
                End If
                colvals = splitup_line_coll(x, load_delim_decode(delim), False, False, False, sdelim, False, False, False, False, False, False, False, False)
                i += 1
                s = ""
                If i = 1 Then
                    'Column names
                    For colnum = 1 To colvals.Count
                        If colheadings Then
                            s = removechar(CStr(colvals(colnum)), load_options.sdelim, False)
                        Else : s = "Field" & colnum
                        End If
                        colnames.Add(s)
                    Next
                End If
                If i = startrow Then
                    'Column data
                    For colnum = 1 To colvals.Count
                        coldata.Add(removechar(CStr(colvals(colnum)), load_options.sdelim, False))
                    Next
                    ' Reading stops at the data row. If the file has fewer lines than startrow,
                    ' coldata stays empty.
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            err_msg_simple("ModLoad>Load_Colnames_Fromfile", Err.Description, "")
        End Try
        ' The stream is closed outside the first Try, so it is also closed when reading fails.
        Try
            If instream IsNot Nothing Then instream.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Two paths exist. With xlnative, the Syncfusion workbook xwI must already be open. Otherwise,
    ''' Interop opens the file when xw is Nothing, or else just selects the sheet. Headers always
    ''' come from load_options.xl_start_row, and the data sample comes from a row counted relative
    ''' to it.
    ''' </summary>
    Friend Sub Load_Colnames_FromExcel(ByVal fname As String, ByRef sheetname As String, ByRef colheadings As Boolean, ByRef redo_source_grid As Boolean, ByVal xlnative As Boolean, _
        ByVal xlraw As Boolean, ByVal xlro As Boolean, ByRef startrow As Integer, ByRef colnames As Collection, ByRef coldata As Collection, ByRef xa As Excel.Application, _
        ByRef xw As Excel.Workbook, ByRef xs As Excel.Worksheet, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef xwI As Syncfusion.XlsIO.IWorkbook)

        Dim cc As Integer
        Dim err As String = ""
        Dim cm As Excel.Range
        Dim c As String = ""
        Dim xwsm As Syncfusion.XlsIO.IWorksheet = Nothing
        Dim celcell As Syncfusion.XlsIO.IRange
        Dim r As Integer
        Dim isdate, changedculture As Boolean
        Dim d As Date

        Try
            colnames = New Collection
            coldata = New Collection
            If fname = "" Then Exit Sub
            fname = DLGetFile(fname, err)
            If err <> "" Then err_msg(err) : Exit Sub
            ' changedculture makes sure CultureReset at endit runs only after CultureSet,
            ' including when the code jumps to endit after an error.
            CultureSet()
            changedculture = True

            If xlnative Then
                If xwI Is Nothing Then err = "Excel file not open" : GoTo endit
                xwsm = excel_open_sheet(xwI, sheetname, err)
            Else
                If xw Is Nothing Then
                    xs = excel_open_file(fname, sheetname, xa, xw, err, False, False, xlro)
                Else
                    xs = excel_open_sheet(sheetname, xa, xw)
                    If xs Is Nothing Then err = errmsg
                End If
            End If
            If err <> "" Then err_msg(err) : GoTo endit

            'Get min and max rows and columns
            excel_check_startend_rowcol(load_options, xs, xwsm)

            'Column names
            r = startrow
            If r < 1 Then r = 1
            If colheadings And r = 1 Then r = 2
            ' startrow counts from the first used row. For example, with startrow 1, headings on
            ' and xl_start_row 5, r becomes 2 and then 2+5-1 = 6, the row under the header.
            r = r + load_options.xl_start_row - 1
            ' If the sheet has only a header row, the clamp makes the header row also serve as the
            ' data sample.
            If r > load_options.xl_end_row Then r = load_options.xl_end_row
            For cc = load_options.xl_start_col To load_options.xl_end_col
                ' The default name uses the sheet column number, so data starting in column C
                ' gives Field3. The default stays in place when the header cell is empty.
                c = "Field" & cc
                If colheadings Then
                    If xlnative Then
                        celcell = xwsm.Range(load_options.xl_start_row, cc)
                        If (Not (IsDBNull(celcell.Value))) And (celcell.Value IsNot Nothing) Then c = celcell.DisplayText
                    Else
                        cm = CType(xs.Cells(load_options.xl_start_row, cc), Global.Microsoft.Office.Interop.Excel.Range)
                        If (Not (IsDBNull(cm.Value))) And (cm.Value IsNot Nothing) Then c = cm.Text
                    End If
                    c = clean_text4(c)
                End If
                colnames.Add(c)
                ' c is cleared so that a failed cell read cannot reuse the header text.
                c = ""
                c = Load_Get_Cell_Value(xlnative, xlraw, xs, xwsm, r, cc, isdate, d)
                c = load_format_cells_initial(load_options, c, isdate, d)
                coldata.Add(c)
            Next
        Catch ex As Exception
            err_msg_simple("load_excel", ex, "")
        End Try
endit:
        Try
            If changedculture Then CultureReset()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' get_colinfo returns an index into tabinfo, where 0 means no information. The arrays are
    ''' indexed from 1, and slot 0 is unused. Each output slot i normally describes source column i,
    ''' but a simple load spec can point it at another source column. A load spec that is not simple
    ''' gives an empty name, an empty type and nullable True.
    ''' </summary>
    Private Sub Load_Colnames_FromSQL(ByVal db As AQTDatabase, ByVal target_db As AQTDatabase, ByVal sql As String, ByRef colnames() As String, ByRef coltypes() As String, _
        ByRef colnull() As Boolean, ByVal loadspecs As Collection, ByRef stat As ToolStripStatusLabel, ByRef ca As Button)
        Dim i As Integer
        Dim ti As Integer
        Dim num_source_cols As Integer = 0
        Dim c As String
        Dim coli As column_type
        Dim colno As Integer
        Dim st As Integer
        Try
            'Read columns info from database
            ti = get_colinfo(db, sql, "", "", "", "", "", stat, ca, False, False, False, "", Nothing, False, "T", True, "", False)
            If stat IsNot Nothing Then stat.Text = ""
            If ti = 0 Then Exit Sub
            num_source_cols = tabinfo(ti).cols.Count
            If num_source_cols = 0 Then Exit Sub
            ' Extra load specs enlarge the arrays. A slot whose column number exceeds the real
            ' source columns gets blank values.
            If loadspecs.Count > num_source_cols Then num_source_cols = loadspecs.Count
            ReDim colnames(num_source_cols)
            ReDim coltypes(num_source_cols)
            ReDim colnull(num_source_cols)
            For i = 1 To num_source_cols
                'Column data
                colno = i
                If i <= loadspecs.Count Then
                    'Get column number from loadspec
                    If IsSimpleLoadSpec(CStr(loadspecs.Item(i)), st, True) Then
                        ' When st falls outside 1..num_source_cols, the slot keeps the positional
                        ' column i.
                        If st > 0 And st <= num_source_cols Then
                            colno = st
                        End If
                    Else : colno = 0
                    End If
                End If
                If colno > (tabinfo(ti).cols.Count) Or colno <= 0 Then
                    colnames(i) = ""
                    coltypes(i) = ""
                    colnull(i) = True
                Else
                    coli = tabinfo(ti).cols.Item(colno)
                    coltypes(i) = Load_Set_Coltype(target_db, db, load_options.type_mapping, coli.type, coli.len_Renamed, coli.dscale)
                    colnames(i) = coli.Name
                    colnull(i) = (coli.nulls = "Y")
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty load_options.type_mapping is tried first, and the mapping by source and target
    ''' database groups is the fallback. The result is returned as-is when it already contains a
    ''' parenthesis. Otherwise format_col_type_new adds the length and scale. On an exception the
    ''' function returns Nothing.
    ''' </summary>
    Public Function Load_Set_Coltype(ByVal db As AQTDatabase, ByVal source_db As AQTDatabase, ByVal type_mapping As String, ByVal coltype As String, ByVal collen As Integer, ByVal coldec As Integer) As String
        Dim colmap As String
        Try
            colmap = ""
            If load_options.type_mapping <> "" Then colmap = convert_coltype_from_mapping(coltype, load_options.type_mapping)
            If colmap = "" Then
                'Get target column type based on source system column type
                colmap = convert_coltype(source_db.db_group, db.db_group, coltype)
            End If
            ' SMALLINT always gets length 3 here, whatever collen was passed, before formatting.
            If coltype = "SMALLINT" Then
                collen = 3
            End If
            If colmap.Contains("(") Then Return colmap 'Column type already formatted, no need to add len and decimal
            Return format_col_type_new(db, colmap, collen, coldec)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns cell text and sets isdate and d only for a non-formula date cell, which lets the
    ''' caller format the real date. For formula cells, Syncfusion returns the cached result by its
    ''' type, while Interop returns the displayed text. xlraw chooses the underlying value over the
    ''' display text. Errors are logged, and whatever s held so far is returned.
    ''' </summary>
    Private Function Load_Get_Cell_Value(ByVal xlnative As Boolean, ByVal xlraw As Boolean, ByRef xs As Excel.Worksheet, ByRef xsI As Syncfusion.XlsIO.IWorksheet, _
           ByVal rowno As Integer, ByVal colno As Integer, ByRef isdate As Boolean, ByRef d As Date) As String

        Dim s As String = ""
        Dim cm As Excel.Range
        Dim celcell As Syncfusion.XlsIO.IRange
        Dim xl_formula_value As String = "Unrecognized formula"
        Try
            isdate = False
            'Get cell content from Excel worksheet
            If xlnative Then
                celcell = xsI.Range(rowno, colno)
                If celcell Is Nothing Then Return ""
                If celcell.HasFormula Then
                    'Cell is Formula
                    If celcell.HasFormulaNumberValue Then
                        s = celcell.FormulaNumberValue.ToString
                    ElseIf celcell.HasFormulaStringValue Then
                        s = celcell.FormulaStringValue
                    ElseIf celcell.HasFormulaDateTime Then
                        s = load_format_datetime_cell(celcell.FormulaDateTime, celcell.DisplayText)
                    ElseIf celcell.HasFormulaBoolValue Then
                        s = celcell.FormulaBoolValue.ToString
                    Else
                        ' A formula with no cached number, string, date or boolean result yields
                        ' this fixed text instead of a value.
                        s = xl_formula_value
                    End If
                Else
                    If celcell.HasDateTime Then
                        isdate = True
                        d = celcell.DateTime
                        s = celcell.DisplayText
                    Else
                        If xlraw Then
                            s = celcell.Value.ToString
                        Else
                            s = celcell.DisplayText
                        End If
                    End If
                End If
            Else
                cm = CType(xs.Cells(rowno, colno), Excel.Range)
                If cm Is Nothing Then Return ""
                If cm.HasFormula Then
                    'Cell is formula
                    s = cm.Text
                Else
                    Dim value As Object = cm.Value
                    If value Is Nothing Then
                        s = ""
                    Else
                        If TypeOf (value) Is Date Then
                            isdate = True
                            d = CDate(value)
                            s = value.ToString
                        Else
                            If xlraw Then
                                s = cm.Value.ToString
                            Else
                                s = cm.Text
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            err_msg_debug("Load_Get_Cell_Value row=" & rowno & " cell=" & colno, ex.Message, "")
        End Try
        Return s
    End Function

    ''' <summary>
    ''' With format_dates, Excel dates use the real Date value, and text that is_date accepts is
    ''' parsed with CDate first. For example, a date cell with a midnight time becomes yyyy-MM-dd.
    ''' With nullifblank, an empty string becomes Nothing, so the caller stores Nothing rather than
    ''' "".
    ''' </summary>
    Private Function load_format_cells_initial(ByVal lo As AQTLoadOptions, ByVal s As String, ByVal isdate As Boolean, ByVal dd As Date) As String
        If lo.format_dates Then
            If isdate Then
                'Format datetime object from Excel
                s = load_format_datetime_cell(dd, s)
            Else
                'Check if it's a date - if so, format it
                If is_date(s) Then s = load_format_datetime_cell(CDate(s), s)
            End If
        End If
        If lo.nullifblank Then
            'Null if blank
            If s = "" Then s = Nothing
        End If
        Return s
    End Function

    ''' <summary>
    ''' Returns yyyy-MM-dd when the time of day is exactly zero, and yyyy-MM-dd HH:mm:ss when there
    ''' is a time. A value with a time whose date part is 1899-12-31 or 0001-01-01 keeps
    ''' displayvalue unchanged, as does any failure.
    ''' </summary>
    Private Function load_format_datetime_cell(ByVal d As Date, ByVal displayvalue As String) As String
        Dim dt2899 As Date
        Dim dt0001 As Date

        load_format_datetime_cell = displayvalue
        ' String literals are converted to Date here by VB's implicit conversion.
        dt2899 = "1899-12-31"
        dt0001 = "0001-01-01"

        Try
            If d.TimeOfDay.TotalSeconds = 0 Then
                'Date only needed
                Return d.ToString("yyyy-MM-dd")
            Else
                'Date with time
                If d.Date <> dt2899 And d.Date <> dt0001 Then
                    Return d.ToString("yyyy-MM-dd HH:mm:ss")
                End If
            End If
        Catch ex As Exception
        End Try
        Return load_format_datetime_cell

    End Function

    ''' <summary>
    ''' Takes a spec in angle brackets and returns the number before any colon. For example,
    ''' "&lt;12:abc&gt;" becomes "12:abc", then "12", and returns 12. spec is ByRef, so the caller's
    ''' string is shortened as well. A spec without brackets, or with non-numeric text, returns the
    ''' Short default of 0.
    ''' </summary>
    Friend Function Load_Colno(ByRef spec As String) As Short
        Try
            If spec.StartsWith("<") And spec.EndsWith(">") Then
                spec = Mid(spec, 2, Len(spec) - 2)
                spec = text_before(spec, ":")
                If Not IsNumeric(spec) Then Exit Try
                Load_Colno = CShort(Val(spec))
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Holds counters, row bounds, a statement buffer and bulk-insert flags for the insert
    ''' statements of one load run. Only the run and success counts have explicit zero initialisers.
    ''' </summary>
    Friend Class load_runvars
        Public insert_statement_count As Integer
        Public insert_statement_limit As Integer
        Public insert_statement As Text.StringBuilder
        Public num_insert_stmts_run As Integer = 0
        Public num_insert_stmts_success As Integer = 0
        Public insert_first_row As Integer
        Public insert_last_row As Integer
        Public bulk_insert As Boolean
        Public oracle_bulk_insert As Boolean
    End Class

End Module
