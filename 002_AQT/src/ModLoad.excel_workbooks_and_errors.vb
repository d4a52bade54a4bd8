' Checks that the current load options are complete and manages Excel files for the load. It uses
' two Excel libraries: Office Interop, which drives a running Excel application, and Syncfusion
' XlsIO, which opens files natively. For each library a workbook is opened (reused when already
' open, otherwise the previous one is closed first) and then a worksheet is found by name. Interop
' messages come back as return strings, ByRef parameters or the shared errmsg. The rest of the
' module records rows that failed during a load, uploads the report, duplicate and error files to
' DL, and adds default column functions to numbered source columns.
Partial Module ModLoad

    'Kludge so that load options are accessable to the import / export functions

    Public Function check_load_options() As String
        ' Returns the first problem found as text, so an empty string means the options passed
        ' every check that applies to their source type.
        Dim msg As String = ""
        If load_options.Tname = "" Then msg = "No table specified" : Return msg

        Select Case load_options.source_type
            Case "F", "X"
                If load_options.filename = "" Then msg = "No filename was specified" : Return msg
                ' A DL file skips the existence, delimiter and worksheet checks and is accepted at
                ' once.
                If IsDLFile(load_options.filename) Then msg = "" : Return msg
                If fileexists(load_options.filename, True) = False Then msg = "File " & load_options.filename & " does not exist" : Return msg
                ' Delimited files ("F") need a delimiter; Excel sources ("X") need a worksheet
                ' name instead.
                If load_options.source_type = "F" Then
                    If load_options.delim = "" Then msg = "No delimiter specified" : Return msg
                Else
                    If load_options.sheetname = "" Then msg = "No Worksheet specified" : Return msg
                End If
            Case "T"
                If load_options.source_tname = "" Then msg = "No source table name was specified" : Return msg
                ' Rejected only when both the database name and the table name match the source.
                If (load_options.dbname = load_options.source_dbname And load_options.Tname = load_options.source_tname) Then msg = "Source and target tables are the same" : Return msg
            Case "Q"
                If load_options.querytext = "" Then msg = "No query text was specified" : Return msg
        End Select
        ' Source types other than F, X, T and Q are only checked for a target table name.
        Return msg
    End Function

    ''' <summary>
    ''' Gets the Excel application, then the workbook, then the sheet if one is named. With a blank
    ''' s the result is Nothing even on success, so callers must test errmsg rather than the return
    ''' value. The two already_open flags tell the caller what excel_close_file should leave open.
    ''' </summary>
    Public Function excel_open_file(ByRef f As String, ByRef s As String, ByRef xa As Microsoft.Office.Interop.Excel.Application, ByRef xw As Microsoft.Office.Interop.Excel.Workbook, ByRef errmsg As String, Optional ByRef xl_already_open As Boolean = False, Optional ByRef wb_already_open As Boolean = False, Optional ByVal read_only As Boolean = False) As Microsoft.Office.Interop.Excel.Worksheet
        Dim ret As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim msg As String = ""
        errmsg = ""

        If f = "" Then errmsg = "Filename is blank" : Return Nothing

        xa = get_excel_application(msg, xl_already_open)
        If msg <> "" Then errmsg = msg : Return Nothing

        msg = excel_open_workbook(f, xa, xw, wb_already_open, read_only)
        If msg <> "" Then errmsg = msg : Return Nothing

        If s <> "" Then

            ret = excel_open_sheet(s, xa, xw)
            ' The sheet lookup reports its failure through Module1.errmsg rather than a parameter,
            ' so the message is copied from there.
            If ret Is Nothing Then errmsg = Module1.errmsg : Return Nothing
        End If

        Return ret
    End Function

    Public Function unused_excel_open_file(ByRef f As String, ByRef s As String, ByRef xa As Syncfusion.XlsIO.IApplication) As Syncfusion.XlsIO.IWorkbook
        Return Nothing

    End Function

    ''' <summary>
    ''' close_xl closes the workbook and quits Excel. Otherwise the workbook is either closed or
    ''' brought to the front, and Excel stays running and visible. Errors are logged and not raised.
    ''' </summary>
    Public Sub excel_close_file(ByRef xa As Microsoft.Office.Interop.Excel.Application, ByRef xw As Microsoft.Office.Interop.Excel.Workbook, ByVal close_xl As Boolean, ByVal close_wb As Boolean) 'xw: Excel workbook
        Try
            If xa Is Nothing Then Exit Sub
            If close_xl Then
                If Not xw Is Nothing Then xw.Close()
                xa.Quit()
            Else
                If Not xw Is Nothing Then
                    If close_wb Then xw.Close() Else xw.Activate()
                End If
                xa.Visible = True
            End If

            ' Both references are ByRef, so the caller's variables are cleared too.
            xa = Nothing
            xw = Nothing

        Catch ex As Exception
            err_msg_debug("excel_close_file", ex.Message, "")
        End Try

    End Sub

    Public Function excel_open_sheet(ByRef sheetname As String, ByRef xa As Microsoft.Office.Interop.Excel.Application, ByRef xw As Microsoft.Office.Interop.Excel.Workbook) As Microsoft.Office.Interop.Excel.Worksheet 'errmsg is global variable 'xw: Excel workbook

        Dim found_xs As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim xs As Microsoft.Office.Interop.Excel.Worksheet


        Dim ret As Microsoft.Office.Interop.Excel.Worksheet = Nothing

        If dbug Then mod_trace("Opening Excel worksheet", sheetname)
        errmsg = ""
        ' Names are compared without regard to case, and the first sheet that matches is used.
        For Each xs In xw.Sheets
            If StrComp(xs.Name, sheetname, CompareMethod.Text) = 0 Then
                found_xs = xs
                Exit For
            End If
        Next
        If found_xs Is Nothing Then errmsg = "Unable to find Excel Worksheet " & sheetname : Return Nothing
        ret = found_xs
        Return ret

    End Function

    ''' <summary>
    ''' Native overload: the workbook comes first and the message goes to errormsg. A Nothing
    ''' workbook returns Nothing with errormsg left empty.
    ''' </summary>
    Public Function excel_open_sheet(ByRef xw As Syncfusion.XlsIO.IWorkbook, ByRef sheetname As String, ByRef errormsg As String) As Syncfusion.XlsIO.IWorksheet 'xw: Excel workbook

        Dim xs As Syncfusion.XlsIO.IWorksheet

        If dbug Then mod_trace("Opening Excel worksheet", sheetname)
        errormsg = ""
        If xw Is Nothing Then Return Nothing

        For Each xs In xw.Worksheets
            If StrComp(xs.Name, sheetname, CompareMethod.Text) = 0 Then
                Return xs
            End If
        Next

        errormsg = "Unable to find Excel Worksheet " & sheetname
        Return Nothing

    End Function


    ''' <summary>
    ''' Returns an empty string on success, otherwise error text. A workbook is taken from xw if it
    ''' has the same path, then from any workbook already open in xa, and only then opened from
    ''' disk. read_only applies only to a workbook opened here.
    ''' </summary>
    Public Function excel_open_workbook(ByRef fname As String, ByRef xa As Microsoft.Office.Interop.Excel.Application, ByRef xw As Microsoft.Office.Interop.Excel.Workbook, ByRef wb_already_open As Boolean, ByVal read_only As Boolean) As String
        'errmsg is global variable
        'xw is Excel workbook: if already open will return open file, unless read-only specified
        'xa is Excel application

        On Error GoTo err_trap
        Dim ret As String = ""

        ' Reset so the caller sees True only when an existing workbook was reused.
        wb_already_open = False

        If dbug Then mod_trace("Opening Excel workbook", fname, "Read-only=" & read_only)

        If Not xw Is Nothing Then
            ' FullName is the full path, so fname has to be written the same way (apart from case)
            ' to count as a match.
            If StrComp(xw.FullName, fname, CompareMethod.Text) = 0 Then
                If dbug Then mod_trace("Excel file is already open")
                wb_already_open = True
                Return ret
            Else
                If dbug Then mod_trace("Closing Excel file", xw.FullName)
                ' A different workbook held in xw is closed before another is looked up or opened.
                xw.Close()
                xw = Nothing
            End If
        End If

        If Not xa Is Nothing Then
            Dim i As Int16
            ' Interop workbook collections are 1-based.
            For i = 1 To xa.Workbooks.Count
                If StrComp(xa.Workbooks.Item(i).FullName, fname, CompareMethod.Text) = 0 Then
                    If dbug Then mod_trace("Linking to open excel file")
                    xw = xa.Workbooks.Item(i)
                    wb_already_open = True
                    Exit For
                End If
            Next
        End If


        ' If xa is Nothing, the Open call raises an error, which err_trap turns into a message.
        If xw Is Nothing Then
            If dbug Then mod_trace("Opening Excel file")

            If read_only Then
                ' The third positional argument of Workbooks.Open is ReadOnly.
                xw = xa.Workbooks.Open(fname, , True)
            Else
                xw = xa.Workbooks.Open(fname)
            End If
        End If


        If xw Is Nothing Then ret = "Unable to find Excel Workbook " & fname : If dbug Then mod_trace(ret)
        Return ret

err_trap:
        ' Any runtime error in the function ends here, with the error description appended.
        Return "Error opening Excel Workbook " & fname & " " & Err.Description

    End Function


    ''' <summary>
    ''' Returns the open workbook, or Nothing with errormsg set. A blank name returns Nothing with
    ''' no message. When an Interop application is passed, CloseWB is called with the file name
    ''' before the native open.
    ''' </summary>
    Public Function excel_open_workbook(ByVal fname As String, ByRef xa As Syncfusion.XlsIO.IApplication, ByRef xw As Syncfusion.XlsIO.IWorkbook, ByRef errormsg As String, xlappl As Microsoft.Office.Interop.Excel.Application, ToolStripStatusLabel1 As ToolStripStatusLabel, ByVal read_only As Boolean) As Syncfusion.XlsIO.IWorkbook
        'xw is Excel workbook: if already open will return open file, unless read-only specified 'xa is Excel application
        On Error GoTo err_trap

        errormsg = ""
        If fname = "" Then Return Nothing
        fname = format_filename(fname)
        If dbug Then mod_trace("Opening Excel workbook (native)", fname, "Read-only=" & read_only)

        If Not xlappl Is Nothing Then
            CloseWB(xlappl, fname)
        End If

        Dim f As String

        If Not xw Is Nothing Then
            ' The path is read from the implementation object behind the workbook. If the parent
            ' is not a WorkbookImpl, the cast raises an error and err_trap handles it.
            f = CType(xw.Names.Parent, Syncfusion.XlsIO.Implementation.WorkbookImpl).FullFileName
            If StrComp(f, fname, CompareMethod.Text) = 0 Then
                If dbug Then mod_trace("File is already open")
                Return xw
            Else
                If dbug Then mod_trace("Closing Excel workbook (native)" & f)
                xw.Close()
                xw = Nothing
            End If
        End If

        If xw Is Nothing Then
            If ToolStripStatusLabel1 IsNot Nothing Then
                ToolStripStatusLabel1.Text = "Note: opening Excel file... "
                ' DoEvents lets the status text repaint before the open, which can be slow.
                DoEvents()
            End If
            If dbug Then mod_trace("File not open: opening it")

            Dim ext As String = file_ext(fname)
            ' Only .xlsx files set DefaultVersion. Since xa persists between calls, other
            ' extensions open with whatever version was last set.
            If ext.ToLower.Trim = "xlsx" Then xa.DefaultVersion = Syncfusion.XlsIO.ExcelVersion.Excel2010
            If read_only Then
                xw = xa.Workbooks.OpenReadOnly(fname)
            Else
                xw = xa.Workbooks.Open(fname)
            End If

            If ToolStripStatusLabel1 IsNot Nothing Then
                ToolStripStatusLabel1.Text = ""
                DoEvents()

            End If
        End If

        ' Everything after Then on this line runs only when xw is Nothing, including the Return.
        If xw Is Nothing Then errormsg = "Unable to open Excel Workbook " & fname : If dbug Then mod_trace(errormsg, "") : Return Nothing
        Return xw

err_trap:
        errormsg = "Error opening Excel Workbook " & fname & " " & Err.Description
        ' Adds a hint when the error text points to an xlsx file saved under an xls name.
        If Err.Description.Contains("Value cannot be null") Then errormsg &= vbCrLf & "This error can happen if an xlsx file has been saved as an xls file"
        If dbug Then mod_trace(errormsg)
        Return Nothing

    End Function

    ''' <summary>
    ''' Sheet names are added in workbook order to a 1-based Collection.
    ''' </summary>
    Public Function excel_get_sheets_in_workbook(ByVal excelFile As Syncfusion.XlsIO.IWorkbook) As Collection
        Dim xsheets As New Collection
        For Each ws As Syncfusion.XlsIO.IWorksheet In excelFile.Worksheets
            xsheets.Add(ws.Name)
        Next
        Return xsheets
    End Function

    ''' <summary>
    ''' Records one failed insert (or one failed bulk statement) in the duplicate or error file,
    ''' writes a report line, and says whether loading goes on. It returns "" to continue, "o" for a
    ''' file write failure and "l" to leave the loop. Exceptions are swallowed and also give "".
    ''' </summary>
    Private Function load_data_error(ByVal inline As String, ByVal sqldata() As String, ByVal insert_vals() As String, ByVal rows_read As Int32, ByVal is_dup As Boolean, ByRef numdup As Integer, ByRef numerr As Integer, ByRef dupx_written As Boolean, ByRef errorx_written As Boolean, ByVal result As String, ByRef errtype As String, ByRef errcommit As Boolean, ByVal sqltype As String, ByVal numquerycols As Integer, ByVal numcols As Integer, ByVal lv As load_runvars) As String
        ' errtype is the type of error for the emailed report
        Dim ret As String = ""
        Try
            ' For table, Excel and query sources there is no raw text line, so the first
            ' numquerycols values are joined with commas instead.
            If load_options.source_type = "T" Or load_options.source_type = "X" Or load_options.source_type = "Q" Then
                inline = array_tostring(sqldata, numquerycols, ",")
            End If

            ' In bulk mode the whole pending insert statement is logged instead of a single row.
            If lv.bulk_insert Then
                inline = lv.insert_statement.ToString
            End If

            Dim msg1 As String
            Dim msg2 As String
            Dim i As Integer
            Dim cnter As String
            Dim num_errs As Integer
            ' A bulk failure counts every row in the statement and labels the report with the row
            ' range.
            If lv.bulk_insert Then
                cnter = sqltype & "error. Rows=" & lv.insert_first_row & "-" & lv.insert_last_row
                num_errs = lv.insert_statement_count
            Else
                cnter = sqltype & "error. Row=" & rows_read
                num_errs = 1
            End If
            If is_dup Then
                numdup = numdup + num_errs
                msg1 = save_file(load_options.actual_dupfile, inline, dupx_written, False, False, opt.do_unicode.value, dupx_written, False)
                If msg1 <> "" Then msg2 = msg1 : ret = "o" : Return ret 'Serious file error
                ' Set to True after the first write, so later calls know the file has already been
                ' started.
                dupx_written = True

                msg2 = cnter & " duplicate row " & clean_text(clean_errmsg(result), 500)
                load_print_reportline(load_options, msg2)

                Dim nbulk As Int32
                If lv.bulk_insert And lv.insert_statement_limit > 1 Then
                    ' The / result is rounded into an Int32, so with a limit of 100, 250
                    ' duplicates give 2 (2.5 rounds to even), and 150 give 2. The stop threshold
                    ' is therefore compared with statements, not rows.
                    nbulk = numdup / lv.insert_statement_limit
                Else
                    nbulk = numdup
                End If

                ' For example, with dup_continue False and dup_stopafter 3, the loop is left once
                ' nbulk reaches 3.
                If load_options.dup_continue = False And load_options.dup_stopafter <= nbulk Then
                    errtype = "duplicate-row "
                    ' errtype and errcommit tell the caller how to label the report and whether to
                    ' commit what loaded before stopping.
                    errcommit = load_options.dup_commit
                    ret = "l" : Return ret 'Loop is left
                End If
            Else
                numerr = numerr + num_errs
                msg1 = save_file(load_options.actual_errorfile, inline, errorx_written, False, False, opt.do_unicode.value, errorx_written, False)
                errorx_written = True
                If msg1 <> "" Then msg2 = msg1 : ret = "o" : Return ret 'Serious file error

                msg2 = cnter & " error. " & clean_text(result, 500)
                load_print_reportline(load_options, msg2)

                Dim nbulk As Int32
                If lv.bulk_insert And lv.insert_statement_limit > 1 Then
                    nbulk = numerr / lv.insert_statement_limit
                Else
                    nbulk = numerr
                End If

                If load_options.err_continue = False And load_options.err_stopafter <= nbulk Then
                    errtype = ""
                    errcommit = load_options.err_commit
                    ret = "l" : Return ret 'Loop is left
                End If
                ' In debug mode, and only for the first nine errors of a non-insert-mode load, it
                ' traces each value in insert_vals(1..numcols), cut to 50 characters, together
                ' with its length.
                If dbug And numerr < 10 And load_options.insert_mode = False Then
                    Dim vals As String = "Error inserting data. Data is: "
                    For i = 1 To numcols
                        Dim L As Integer
                        If insert_vals(i) Is Nothing Then L = 0 Else L = Len(insert_vals(i))
                        vals &= i & ",val=" & clean_text(insert_vals(i), 50) & " len=" & L & ";"
                    Next
                    mod_trace("load_data", vals)
                End If
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Pairs each configured DL destination with the local file that was written, and sends all of
    ''' them in one repository call. DLtype ends up as the last non-blank of the report, duplicate
    ''' and error settings. Failures come back through the shared errmsg or an exception message.
    ''' </summary>
    Public Function load_data_upload_files_to_DL() As String

        Dim ret As String = ""

        Try
            Dim files As New Collection
            Dim DLtype As String = ""

            If load_options.DL_reportfile <> "" Then
                DLtype = load_options.DL_reportfile
                files.Add(New twovals(load_options.actual_reportfile, load_options.DL_reportfile))
            End If

            If load_options.DL_dupfile <> "" Then
                DLtype = load_options.DL_dupfile
                files.Add(New twovals(load_options.actual_dupfile, load_options.DL_dupfile))
            End If

            If load_options.DL_errorfile <> "" Then
                DLtype = load_options.DL_errorfile
                files.Add(New twovals(load_options.actual_errorfile, load_options.DL_errorfile))
            End If

            ' If none of the three DL settings is set, nothing is uploaded and an empty string is
            ' returned.
            If DLtype <> "" Then
                DLSaveFileToRepository("", "default", opt.DLProfileName.value, DLtype, "", "", "", errmsg, files, Nothing)
                If errmsg <> "" Then ret = errmsg : Return ret
            End If


        Catch ex As Exception
            ret = ex.Message
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' For source specs of the form &lt;n&gt;, it appends every column function whose coltype
    ''' matches that column's data type. For example, &lt;3&gt; with type "varchar(20)", a "char"
    ''' function and an "all" function becomes &lt;3:f1:f2&gt;, joined by concat with ":".
    ''' </summary>
    Public Sub load_set_default_mappings(ByVal db As AQTDatabase, ByVal loadopt As AQTLoadOptions, ByVal numcols As Integer, ByVal source_spec() As String, typelist() As String)
        'Add the default to the source coulmn specification
        '   If there are default column functions and the source is a numbered column


        Dim col As String
        Dim i As Integer
        Dim type As String
        Dim functions As String

        Try
            If load_options.colfunctions.Count = 0 Then Exit Sub
            Dim maxcol As Integer = numcols
            ' Capped at the upper bound of typelist so that typelist(j) stays in range.
            If maxcol > UBound(typelist) Then maxcol = UBound(typelist)
            For j As Int16 = 1 To maxcol
                col = source_spec(j)
                If col.StartsWith("<") And col.EndsWith(">") Then

                    col = Mid(col, 2, Len(col) - 2)
                    If IsNumeric(col) Then
                        ' The type is looked up by the position j, not by the number inside the
                        ' brackets.
                        i = j
                        type = typelist(i)
                        ' Text from "(" on is removed and the rest lowercased, so "VARCHAR(20)"
                        ' becomes "varchar". A Nothing type stays Nothing, and the Contains test
                        ' below then raises an error. The empty Catch absorbs it and the remaining
                        ' columns are left as they are.
                        If Not type Is Nothing Then type = text_before(type, "(").ToLower

                        functions = ""

                        For Each cf As AQTLoadOptions.colfunction_type In load_options.colfunctions
                            Dim match As Boolean
                            ' A coltype starting with "*" must equal the type exactly; without it,
                            ' a substring is enough, so "char" matches both "char" and "varchar".
                            If cf.coltype.StartsWith("*") Then
                                match = (cf.coltype.Substring(1).ToLower = type)
                            Else
                                match = type.Contains(cf.coltype.ToLower)
                            End If
                            ' "all" matches every column type, whatever the tests above gave.
                            If cf.coltype.ToLower.Trim = "all" Then match = True
                            If match Then
                                functions = concat(functions, cf.colfunction, ":")
                            End If
                        Next

                        If functions <> "" Then
                            source_spec(j) = "<" & col & ":" & functions & ">"
                        End If

                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

End Module
