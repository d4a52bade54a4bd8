' Works out the column names, nullability and database datatypes for a data load, and opens Excel
' workbooks for export. get_load_column_types reads the module-level load_options and branches on
' its source_type. Tables and queries are described by the source database. Delimited files,
' spreadsheets and pre-parsed JSON/XML elements go to get_file_datatypes, which reads rows up to a
' scan limit and applies the load spec to each column. It widens a per-column type letter, maximum
' length and maximum decimals, then turns each column's result into a type through get_datatype.
' load_open_excel attaches to a running Excel instance, then reuses or opens the export workbook
' and picks its sheet.
Imports Microsoft.Office.Interop
Imports System.IO
Imports Syncfusion.XlsIO

Partial Module ModLoad
    '======================================================
    '======================================================
    Public Function get_load_column_types(ByVal source_db As AQTDatabase, ByVal target_db As AQTDatabase, ByRef coltypes() As String, ByRef colnull() As Boolean, ByRef colnames() As String, ByRef xa As Excel.Application, ByRef xw As Excel.Workbook, ByRef xwI As IWorkbook, ByRef numcols_source As Short, ByVal stat As ToolStripStatusLabel, ByVal ca As Button, ByVal jsonelements As Collection, ByVal jsoncolinfo As Collection) As Boolean
        '======================================================
        Dim query As String
        ' The load spec is taken from the options and then replaced by the default-mapped version
        ' built with coltypes, so both branches below see the same per-column expressions.
        Dim load_spec As Collection = Nothing
        Try
            get_load_column_types = False
            load_spec = load_options.Get_load_spec
            load_spec = load_set_default_mappings_coll(load_options, load_spec, coltypes)
            ' Any source type not listed here leaves the arrays untouched and still returns True.
            Select Case load_options.source_type
                Case "T", "Q"
                    If load_options.source_type = "T" Then
                        query = load_options.source_tname
                    Else
                        ' Query text is wrapped in parentheses so it can be passed in the same
                        ' argument that otherwise carries a plain table name.
                        query = "(" & load_options.querytext & ")"
                    End If
                    Call Load_Colnames_FromSQL(source_db, target_db, query, colnames, coltypes, colnull, load_spec, stat, ca)
                    ' The upper bound of colnames is taken as the column count; below 1 means the
                    ' source yielded no columns and the load cannot proceed.
                    numcols_source = UBound(colnames)
                    If numcols_source < 1 Then
                        get_load_column_types = False
                        Exit Function
                    End If
                Case "F", "X", "J", "XML"
                    Dim xws As Excel.Worksheet = Nothing
                    Dim ignoreifs As Collection = Nothing
                    ' ignoreifs stays Nothing when no IgnoreIf text is set, and the scan then
                    ' skips the per-row ignore test entirely.
                    If load_options.IgnoreIf <> "" Then
                        ignoreifs = load_options.GetIgnoreIfs
                    End If
                    ' The worksheet xws is local and is not handed back to the caller; only xa, xw
                    ' and xwI carry the opened Excel objects out.
                    Call get_file_datatypes(load_options.filename, load_options.delim, load_options.sdelim, coltypes, colnull, colnames, numcols_source, load_spec, ignoreifs, xa, xw, xws, stat, ca, xwI, load_options.xl_use_native, jsonelements, jsoncolinfo)
                    If numcols_source < 1 Then
                        get_load_column_types = False
                        Exit Function
                    End If
            End Select
            get_load_column_types = True
        Catch ex As Exception
            Call err_msg_debug("get_load_column_types", ex.Message, "")
            get_load_column_types = False
        End Try
    End Function
    '==================================================================
    Private Function IsSimpleLoadSpec(ByVal inspec As String, ByRef colno As Integer, ByVal ignorefunction As Boolean) As Boolean
        '==================================================================
        ' Function to check if the load specification i.e. <n> where n is a column number
        IsSimpleLoadSpec = False
        ' colno is reset first, so every path that returns False also leaves colno at 0.
        colno = 0
        Try
            If inspec.StartsWith("<") And inspec.EndsWith(">") Then
                Dim instr1 As String
                ' The text between the angle brackets is taken, e.g. "<12>" gives "12"; with
                ' ignorefunction only the part before ":" is kept, so "<3:fn>" is tested as "3".
                instr1 = Mid(inspec, 2, Len(inspec) - 2)
                If ignorefunction Then instr1 = text_before(instr1, ":")
                If IsNumeric(instr1) Then
                    colno = Val(instr1)
                    IsSimpleLoadSpec = True
                    Exit Function
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    '===============================================================
    Friend Sub get_file_datatypes(ByRef fname As String, ByVal delim As String, ByRef sdelim As String, ByRef DataType() As String, ByRef DataNull() As Boolean, ByRef DataNames() As String, ByRef numcols As Short, ByRef load_spec As Collection, ByRef ignoreifs As Collection, ByRef xa As Excel.Application, ByRef xw As Excel.Workbook, ByRef xs As Excel.Worksheet, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, Optional ByRef xwI As IWorkbook = Nothing, Optional ByVal xlnative As Boolean = False, Optional ByVal jsonelements As Collection = Nothing, Optional ByVal jsoncolinfo As Collection = Nothing)
        '===============================================================
        ' scan file to determine datatypes automatically
        Const scanrows1 As Integer = 1000           ' just scan this number of rows for datatype, on analysis - usually consistent within the file
        ' Default scan limits are 1000 rows for delimited files and 100 for the other sources,
        ' used only when the options ask for the saved setting.
        Const scanrows2 As Integer = 100
        Dim scnt As Integer
        Dim isdate As Boolean
        Dim dateval As Date
        Dim inputline As String
        Dim lno As Integer
        Dim colno As Short
        Dim celltype As String
        Dim datalen As Integer
        Dim decilen As Short
        ' These arrays start with one slot and are resized once numcols is known on the first row;
        ' maxlen holds the widest type letter seen, colval the longest value length and maxdeci
        ' the most decimal places.
        Dim cellval(1) As String
        Dim maxlen(1) As String
        Dim colval(1) As Integer
        Dim maxdeci(1) As Short
        Dim xl_startrow As Integer
        Dim xl_endrow As Integer
        Dim xl_startcol As Short
        Dim xl_endcol As Short
        Dim old_culture_set As Boolean
        Dim fileval(1) As String
        Dim sheet1 As IWorksheet
        Dim fullscan As Boolean
        Dim lt As Integer
        Dim v As String = ""
        Dim isjson As Boolean
        Dim f1 As StreamReader = Nothing

        inputline = ""
        old_culture_set = False
        lno = 0
        colno = 0
        celltype = ""
        datalen = 0
        decilen = 0
        xl_startrow = 0
        xl_startcol = 0
        xl_endrow = 0
        xl_endcol = 0
        sheet1 = Nothing

        ReDim maxlen(1)
        On Error GoTo err_handler

        ' set up arrays for each column

        numcols = load_spec.Count
        ' An empty delimiter falls back to a comma before it is decoded.
        If delim = "" Then
            delim = ","
        End If
        delim = load_delim_decode(delim)

        ' With no file name the routine returns with numcols still equal to the load spec count
        ' and the output arrays not resized.
        If fname = "" Then Exit Sub
        isjson = load_options.source_type = "J" Or load_options.source_type = "XML"
        ' A create_scan_rows of -1 means use the saved setting; a limit of 0 means no limit, since
        ' every limit test below also requires lt <> 0.
        lt = load_options.create_scan_rows
        If lt = -1 Then
            If load_options.source_type = "F" Then
                lt = Get_Setting("Settings", "LoadFileScan", CStr(scanrows1), False, False)
            Else
                lt = Get_Setting("Settings", "LoadXLScan", CStr(scanrows2), False, False)
            End If
        End If
        ' A repository file is fetched to a local path first; a non-empty message in v means the
        ' fetch failed and numcols is set to 0 so the caller treats it as no columns.
        If IsDLFile(fname) Then
            fname = DLGetFileFromRepository(fname, v, False)
            If v <> "" Then
                numcols = 0
                Exit Sub
            End If
        End If
        If Not fileexists(fname, True) Then
            numcols = 0
            Exit Sub
        End If
        If load_options.source_type = "F" Then
            ' The second argument lets StreamReader pick the encoding from a byte order mark.
            f1 = New StreamReader(fname, True)
        Else
            ' JSON and XML open nothing here; their rows come from the jsonelements collection.
            If isjson Then
            Else
                CultureSet()
                ' The flag makes the exit path call CultureReset only when CultureSet was actually
                ' called.
                old_culture_set = True
                If xlnative Then
                    sheet1 = excel_open_sheet(xwI, load_options.sheetname, v)
                    If v <> "" Then
                        GoTo open_error
                    End If
                Else
                    xs = excel_open_file(load_options.local_filename, load_options.sheetname, xa, xw, v, False, False, load_options.xl_readonly)
                    If v <> "" Then
                        GoTo open_error
                    End If
                End If
                ' determine the rows and columns to use when importing this file
                xl_startrow = load_options.xl_start_row
                xl_startcol = load_options.xl_start_col
                xl_endrow = load_options.xl_end_row
                xl_endcol = load_options.xl_end_col
                ' If any of the four range bounds is unset, the whole used range from cell 1,1 to
                ' the last used cell is scanned instead.
                If xl_startrow = 0 Or xl_startcol = 0 Or xl_endrow = 0 Or xl_endcol = 0 Then
                    ' not defined in options - scan file to determine the ranges
                    xl_startrow = 1
                    xl_startcol = 1
                    If xlnative Then
                        xl_endrow = sheet1.Range.LastRow
                        xl_endcol = sheet1.Range.LastColumn
                    Else
                        Dim lastcell As Object
                        lastcell = xs.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
                        xl_endrow = lastcell.row
                        xl_endcol = lastcell.Column
                    End If
                    ' Bounds are kept at least 1 so the row and column arithmetic below never
                    ' works on an empty range.
                    If xl_endrow = 0 Then xl_endrow = 1
                    If xl_endcol = 0 Then xl_endcol = 1
                End If
                ' adjust number of columns in file from spreadsheet definition
                scnt = xl_endcol - xl_startcol + 1
                If scnt > numcols Then
                    numcols = scnt
                End If
            End If
        End If

        lno = 0
        abort = False
        If Not ca Is Nothing Then ca.Enabled = True
        Cursor.Current = Cursors.WaitCursor

        fullscan = True

        ' Each pass handles one row; lno counts rows read from 1, including any header row.
        Do While True
            If load_options.source_type = "F" Then
                If f1.EndOfStream Then
                    Exit Do
                Else
                    inputline = f1.ReadLine
                    ' The first line is split only to count its fields, so a file with more
                    ' headings than spec entries widens numcols before the arrays are sized.
                    If lno = 0 Then
                        Dim collheadings As Collection
                        collheadings = splitup_line_coll(inputline, delim, False, False, False, sdelim, False, False, False, False, False, False, False, False)
                        If collheadings.Count > numcols Then
                            numcols = collheadings.Count
                        End If
                    End If
                End If
            ElseIf isjson Then
            Else
                ' The test runs before lno is incremented, so rows xl_startrow through xl_endrow
                ' are read, e.g. start 1 and end 10 read ten rows and stop when lno reaches 10.
                If (lno + xl_startrow - 1) >= xl_endrow Then
                    Exit Do
                End If
            End If
            ' Arrays are sized once numcols is final and are used from index 1; colval starts at 1
            ' so every column has a length of at least 1, and columns are named "Column1",
            ' "Column2" until a header supplies names.
            If lno = 0 Then
                ReDim cellval(numcols)
                ReDim maxlen(numcols)
                ReDim colval(numcols)
                ReDim maxdeci(numcols)
                ReDim DataType(numcols)
                ReDim DataNull(numcols)
                ReDim DataNames(numcols)
                ReDim fileval(numcols)

                For colno = 1 To numcols
                    maxlen(colno) = ""
                    colval(colno) = 1
                    maxdeci(colno) = 0
                    DataNull(colno) = False
                    DataNames(colno) = "Column" & colno
                    fileval(colno) = ""
                Next colno
            End If
            lno = lno + 1
            ' Every 10 rows the status is updated and DoEvents lets the Abort button or Esc set
            ' the abort flag, which ends the scan here.
            If lno Mod 10 = 0 Then
                If Not stat Is Nothing Then
                    stat.Text = "Scanning file for information on data types. " & lno & " rows processed so far. Hit Abort/Esc to terminate"
                End If
                Application.DoEvents()
                If abort Then Exit Do
            End If
            If load_options.source_type = "F" Then
                colno = splitup_line_simple(inputline, delim, numcols, fileval, False, True, False, False, sdelim, False, False, False)
            ElseIf isjson Then
                ' JSON row lno maps to element lno; an ignored element skips to the next pass with
                ' lno already advanced, so it is left out of every tally.
                If lno > jsonelements.Count Then Exit Do
                Dim joe As Json_element = jsonelements.Item(lno)
                If XML_Ignore_element(joe) Then
                    Continue Do
                End If
                For colno = 1 To numcols
                    If colno <= jsoncolinfo.Count Then
                        DataNames(colno) = CType(jsoncolinfo.Item(colno), ModString.twovals).s1
                    End If
                    fileval(colno) = JSON_Get_Value(joe.elvalueC, colno, jsoncolinfo)
                Next colno
            Else
                For colno = 1 To numcols
                    If colno <= scnt Then
                        ' Sheet coordinates are offset by the range start, e.g. lno 1 with
                        ' xl_startrow 3 reads sheet row 3; columns beyond the sheet range width
                        ' read as blank.
                        fileval(colno) = Load_Get_Cell_Value(load_options.xl_use_native, load_options.xl_use_raw_value, xs, sheet1, lno + xl_startrow - 1, colno + xl_startcol - 1, isdate, dateval)
                    Else
                        fileval(colno) = ""
                        isdate = False
                    End If
                    If isdate Then
                        ' Date cells are rewritten as ISO text, date only at midnight and with the
                        ' time otherwise, so the type test sees one consistent date form.
                        If dateval.TimeOfDay.TotalSeconds = 0 Then
                            fileval(colno) = dateval.ToString("yyyy-MM-dd")
                        Else
                            fileval(colno) = dateval.ToString("yyyy-MM-dd HH:mm:ss")
                        End If
                    End If
                    ' Once the spreadsheet row count passes a non-zero limit, control jumps
                    ' straight to the type conversion, so only rows 1 to lt are tallied.
                    If lno > lt And lt <> 0 Then GoTo exit_handler
                Next colno
            End If
            For colno = 1 To numcols
                ' check which columns are to be used (if any)
                If colno <= load_spec.Count Then
                    ' value specified in load spec
                    ' the load spec would normally be just column numbers
                    ' however may include functions
                    Dim inspec As String
                    Dim b As String
                    ' The column's spec is evaluated against the whole row and then passed through
                    ' the second value step, so the type is judged on the transformed value rather
                    ' than the raw field.
                    inspec = load_spec.Item(colno)
                    b = load_setvalue(inspec, fileval, numcols, lno)
                    b = load_setvalue2(b, load_options, IsNumeric(b), False, False, "", 0)
                    cellval(colno) = b
                    ' check if load specification refers to a column number e.g. <2> and if we have a file header row then set column name to the value from the file
                    If load_options.fileheader And lno = 1 Then
                        Dim icolno As Integer
                        ' On a header row, a spec whose column position Load_Colno returns inside
                        ' fileval names the column from that header cell; e.g. a position of 2
                        ' with header "a,b,c" gives the name "b".
                        icolno = Load_Colno(inspec)
                        If icolno > 0 And icolno < fileval.Length Then
                            ' simple load spec referring to column position - set column name to value in the file
                            DataNames(colno) = fileval(icolno)
                        End If
                    End If
                Else
                    ' default - just read in the value from the file with no transformations
                    cellval(colno) = fileval(colno)
                    ' a file header row names the column
                    If load_options.fileheader And lno = 1 Then DataNames(colno) = fileval(colno)
                End If
            Next colno

            ' The row that passes the limit has been read but is not tallied, and fullscan False
            ' is later passed to get_datatype as a partial scan.
            If load_options.source_type = "F" And lno > lt And lt <> 0 Then
                fullscan = False
                Exit Do
            End If

            ' Ignore conditions are tested against the raw file values, and any single match skips
            ' the row's type tally.
            If Not ignoreifs Is Nothing Then
                ' ignore this record?
                For Each tv As ModString.threevals In ignoreifs
                    If load_test_condition(tv, fileval, numcols, lno) Then
                        GoTo next_line
                    End If
                Next
            End If
            If load_options.fileheader And lno = 1 Then
                GoTo next_line
            End If
            ' Rows before startrow are still read and counted in lno but add nothing to the types.
            If lno < load_options.startrow Then
                GoTo next_line
            End If
            If load_options.ignoreblank Then
                ' ignore record if all columns are blank
                Dim blank As Boolean
                blank = True
                Dim col As String
                For colno = 1 To numcols
                    ' For the blank test the string delimiter is removed, null-string markers
                    ' count as empty, and trailing spaces are dropped when right trimming is on.
                    col = ModString.removechar(cellval(colno), load_options.sdelim, False)
                    If col Is Nothing Or isnullstring(col) Then
                        col = ""
                    End If
                    If load_options.right_trim_strings Then
                        col = RTrim(col)
                    End If
                    If col <> "" Then
                        blank = False
                    End If
                Next colno
                If blank Then
                    GoTo next_line
                End If
            End If

            ' for each column, check the datatype of the value in this row
            For colno = 1 To numcols
                cellval(colno) = ModString.removechar(cellval(colno), load_options.sdelim, False)
                ' The type letters merge as follows: C always wins; N meeting D or S, or D or S
                ' meeting N, becomes C; S replaces D. E.g. "12" then "2020-01-01" gives C, while a
                ' date then S gives S; an empty celltype leaves the letter unchanged.
                get_val_datatype(cellval(colno), celltype, datalen, decilen)
                If celltype <> "" Then
                    If maxlen(colno) = "" Then
                        maxlen(colno) = celltype
                    Else
                        Select Case celltype
                            Case "N"
                                If maxlen(colno) = "D" Or maxlen(colno) = "S" Then
                                    maxlen(colno) = "C"
                                End If
                            Case "C"
                                maxlen(colno) = "C"
                            Case "D"
                                If maxlen(colno) = "N" Then
                                    maxlen(colno) = "C"
                                End If
                            Case "S"
                                If maxlen(colno) = "D" Then
                                    maxlen(colno) = celltype
                                ElseIf maxlen(colno) = "N" Then
                                    maxlen(colno) = "C"
                                End If
                        End Select
                    End If
                End If
                ' Length and decimal maxima are kept per column regardless of the type letter.
                If datalen > colval(colno) Then colval(colno) = datalen
                If decilen > maxdeci(colno) Then maxdeci(colno) = decilen
                If load_options.right_trim_strings Then
                    cellval(colno) = RTrim(cellval(colno))
                End If
                ' An empty value marks the column nullable only with nullifblank set, while a
                ' null-string marker always does.
                If cellval(colno) = "" Then
                    If load_options.nullifblank Then
                        DataNull(colno) = True
                    End If
                Else
                    If isnullstring(cellval(colno)) Then
                        DataNull(colno) = True
                    End If
                End If
            Next colno
next_line:
        Loop
exit_handler:
        ' The loop reuses lno as the column index; a column that never saw a typed value defaults
        ' to C with length 8.
        ReDim DataType(numcols)
        For lno = 1 To numcols
            If maxlen(lno) = "" Then
                maxlen(lno) = "C"
                colval(lno) = 8
            End If
            DataType(lno) = get_datatype(load_options.db, maxlen(lno), colval(lno), maxdeci(lno), Not fullscan)
        Next lno
exit_point:
        ' Cleanup runs with errors ignored so each step is attempted: the stream is closed, the
        ' status text cleared, the abort button disabled, the cursor restored and the culture
        ' reset if it was changed.
        On Error Resume Next
        If Not f1 Is Nothing Then f1.Close()
        If Not stat Is Nothing Then stat.Text = ""
        If Not ca Is Nothing Then ca.Enabled = False
        Cursor.Current = Cursors.Default
        If old_culture_set Then CultureReset()
        Exit Sub
err_handler:
        ' A runtime error reports the message and goes to cleanup without resetting numcols or
        ' building DataType.
        Call err_msg_simple("get_file_datatypes", Err.Description, "")
        GoTo exit_point
open_error:
        ' numcols 0 makes get_load_column_types return False after the open error is shown.
        numcols = 0
        Call err_msg(v)
        GoTo exit_point
    End Sub
    '======================================================
    Public Sub load_open_excel(ByRef export_options As export_options_type, ByRef xa As Excel.Application, ByRef xw As Excel.Workbook, ByRef xs As Excel.Worksheet)
        '======================================================
        ' open excel file, either extacting a new application or
        ' linking to an open instances
        Dim i As Short
        Dim em As String = ""

        ' From here every failing step is skipped and execution continues with the next line.
        On Error Resume Next
        xa = Nothing
        xa = get_excel_application(em, False)
        If em <> "" Then
            Call err_msg(em)
            Exit Sub
        End If

        If xlfirsttime Then xlalreadyopen = True
        If dbug Then Call mod_trace("Excel already active", "", "", "", "", "", "", "", "")
        xlfirsttime = False
        If Not xw Is Nothing Then
            ' A workbook already held under a different full path, compared ignoring case, is
            ' closed so the export file is the one used.
            If StrComp(xw.FullName, export_options.filename, CompareMethod.Text) <> 0 Then
                ' File is currently open but is not named correctly
                If dbug Then Call mod_trace("Closing Excel file", xw.FullName, "", "", "", "", "", "", "")
                xw.Close()
                xw = Nothing
            End If
        End If

        ' Check to see if the file is open
        For i = 1 To xa.Workbooks.Count
            ' An open workbook with the matching path is reused instead of being opened a second
            ' time.
            If StrComp(xa.Workbooks(i).FullName, export_options.filename, CompareMethod.Text) = 0 Then
                If dbug Then Call mod_trace("Linking to open excel file", export_options.filename, "", "", "", "", "", "", "")
                xw = xa.Workbooks(i)
                Exit For
            End If
        Next i

        If xw Is Nothing Then
            If dbug Then Call mod_trace("Opening excel file", export_options.filename, "", "", "", "", "", "", "")
            xw = xa.Workbooks.Open(export_options.filename)
        End If
        If export_options.sheetname <> "" Then
            ' If no sheet matches, For Each leaves xs on the last sheet, so the check below clears
            ' it unless its name really matches.
            For Each xs In xw.Sheets
                If StrComp(xs.Name, export_options.sheetname, CompareMethod.Text) = 0 Then
                    Exit For
                End If
            Next xs
            If Not xs Is Nothing AndAlso StrComp(xs.Name, export_options.sheetname, CompareMethod.Text) <> 0 Then
                xs = Nothing
            End If
        Else
            xs = xw.ActiveSheet
        End If
        If xs Is Nothing Then errmsg = "Unable to find sheet"
        ' The chosen sheet is renamed to the requested name when the two differ under the <>
        ' comparison.
        If export_options.sheetname <> "" And export_options.sheetname <> xs.Name Then
            xs.Name = export_options.sheetname
        End If
        ' OK it's open
    End Sub
End Module
