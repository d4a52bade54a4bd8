' Provides the helpers behind loading data into database tables: cleaning incoming values, testing
' row conditions, finding Excel sheet bounds, closing workbooks and expanding name placeholders.
' load_data_mult drives a load of many tables. It builds the object list when none is given, then
' for each object clones a template of load options and fills in its source and target through
' load_data_set_load_options, which uses load_replace_mask. It then makes those options the shared
' module-level load_options, runs the load and writes the resulting counts into the object's grid
' row. The caller's load_options is saved first and put back at the end.
Imports AQT.AQTUtil
Imports Microsoft.Office.Interop

Partial Module ModLoad

    ''' <summary>
    ''' Cleans one incoming value. When nullifblank is set and the source is "F" or "X", a blank
    ''' becomes Nothing. For numeric columns, commas become decimal points or are removed; the
    ''' decimal conversion runs first, so if both options are set the commas are already gone before
    ''' removal. Truncation follows lo.truncate_strings and applies only to "C" columns with a
    ''' positive length, for example "abcdef" with collen 4 gives "abcd" and sets
    ''' has_been_truncated. Any exception is swallowed, and the value as far as it got is returned.
    ''' </summary>
    Public Function load_setvalue2(ByVal instring As String, ByVal lo As AQTLoadOptions,
                          ByVal is_col_numeric As Boolean, ByVal truncate_strings As Boolean,
                          ByRef has_been_truncated As Boolean, ByVal coltype As String, ByVal collen As Integer) As Object
        Dim tempstring As String = instring
        Dim newlen As Integer
        has_been_truncated = False
        Try
            If lo.nullifblank And (lo.source_type = "F" Or lo.source_type = "X") Then
                If tempstring = "" Then tempstring = Nothing
            End If
            If is_col_numeric Then
                If lo.convert_comma_to_dec Then
                    ' For example "1,5" becomes "1.5".
                    tempstring = Replace(tempstring, ",", ".")
                End If
                If lo.remove_commas Then
                    ' Only has an effect when the decimal conversion is off, for example "1,234"
                    ' becomes "1234".
                    tempstring = Replace(tempstring, ",", "")
                End If
            End If

            If lo.truncate_strings Then
                If Not tempstring Is Nothing Then
                    If coltype = "C" Then
                        newlen = collen
                        If Len(tempstring) > newlen Then
                            ' A column length of 0 means no limit, so nothing is cut.
                            If newlen > 0 Then
                                has_been_truncated = True
                                tempstring = Left(tempstring, newlen)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        load_setvalue2 = tempstring
    End Function

    ''' <summary>
    ''' Evaluates one condition: s1 and s3 are resolved through load_setvalue against the row's
    ''' sqldata, then trimmed and lowercased, while s2 names the operator. Because of the
    ''' lowercasing, eq, ne and co compare text case-insensitively. The numeric operators (neq, lt,
    ''' le, ge, gt, nne) give True only when both sides are numeric, otherwise False. An unknown
    ''' operator also gives False.
    ''' </summary>
    Private Function load_test_condition(ByVal cond As ModString.threevals, _
                                         ByRef sqldata() As String, ByRef numquerycols As Short, _
                                         ByVal rows_read As Integer) As Object
        Dim s1 As String = cond.s1
        Dim s2 As String = cond.s2
        Dim s3 As String = cond.s3
        Dim res As Boolean = False
        Dim s1num, s2num As Boolean
        Dim v1, v2 As Double

        s1 = load_setvalue(s1, sqldata, numquerycols, rows_read).Trim.ToLower
        s3 = load_setvalue(s3, sqldata, numquerycols, rows_read).Trim.ToLower

        Select Case s2.ToLower
            Case "eq"
                ' This is a text comparison, so "1.0" eq "1" is False; neq compares the same pair
                ' as numbers and gives True.
                res = (s1 = s3)
            Case "neq"
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 = v2)
                End If
            Case "ne"
                res = (s1 <> s3)
            Case "co"
                res = s1.Contains(s3)
            Case "lt"
                ' Comparing as numbers matters here: "9" lt "10" is True numerically but would be
                ' False as text.
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 < v2)
                End If
            Case "le"
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 <= v2)
                End If
            Case "ge"
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 >= v2)
                End If
            Case "gt"
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 > v2)
                End If
            Case "nne"
                s1num = IsNumeric(s1)
                s2num = IsNumeric(s3)
                If s1num And s2num Then
                    v1 = Val(s1)
                    v2 = Val(s3)
                    res = (v1 <> v2)
                End If
        End Select
        Return res
    End Function

    'display load message depending on batch or interactive session
    Public Sub load_show_msg(ByRef res As String, ByRef load_rc As Integer)
        ' Shows nothing for an empty result or a cancelled load.
        If res <> "Load cancelled" And res <> "" Then
            ' load_rc doubles as the message box style. 16 and 48 are the Critical and Exclamation
            ' icons, and they are treated as error results. The report is offered only when the
            ' report file has content.
            If (load_rc = 48 Or load_rc = 16) And ModFile.FileSize(load_options.reportfile) > 0 Then
                If MsgBox(res & vbNewLine & "Do you want to view the error report (see the Error Handling tab for the error reports)?", _
                      load_rc + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    edit_file(load_options.reportfile)
                End If
            Else
                MsgBox(res, load_rc)
            End If
        End If
    End Sub


    'close a Excel workbook
    Public Sub CloseWB(ByRef xa As Excel.Application, ByVal wbFileName As String)
        ' Matches the workbook by full path, ignoring case, and closes only the first match.
        ' CultureReset sits after the Try, so it runs even when the close fails.
        Try
            If (Not xa Is Nothing) Then
                CultureSet()
                Dim Wb As Excel.Workbook
                For Each Wb In xa.Workbooks
                    If StrComp(Wb.FullName, wbFileName, CompareMethod.Text) = 0 Then
                        Wb.Close()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            err_msg_simple("ModLoad > CloseWB: ", ex.Message)
        End Try
        CultureReset()
    End Sub


    ''' <summary>
    ''' Returns True if any column from 1 to c has type "N" with length 0, since the arrays are read
    ''' 1-based. c is the smallest of numcols and both upper bounds, so indexing stays in range. For
    ''' example, with numcols 5 and a typelist upper bound of 3, only columns 1 to 3 are checked.
    ''' Any exception yields False.
    ''' </summary>
    Private Function check_oracle_numtype(ByVal numcols As Integer, ByVal lenlist() As Integer, ByVal typelist() As String) As Boolean
        Try
            Dim i As Integer
            Dim c As Integer = minI(numcols, typelist.GetUpperBound(0))
            c = minI(c, lenlist.GetUpperBound(0))
            For i = 1 To c
                If typelist(i) = "N" And lenlist(i) = 0 Then
                    Return True
                End If
            Next
        Catch ex As Exception
            err_msg_debug("check_oracle_numtype", ex.Message)
        End Try
        Return False
    End Function


    'Returns last row in Excel Worksheet
    Friend Function excel_get_lastrow(ByVal xsI As Syncfusion.XlsIO.IWorksheet) As Integer
        Try
            ' A missing sheet or a failure yields 1, so the caller always gets a usable row
            ' number.
            If xsI Is Nothing Then Return 1
            Return xsI.Range.LastRow
        Catch ex As Exception
            err_msg_debug("excel_get_lastrow1", ex.Message)
            Return 1
        End Try
    End Function

    'Returns last row in Excel Worksheet
    Private Function excel_get_lastrow(ByVal xs As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        Try
            If xs Is Nothing Then Return 1
            ' Uses Excel's last-cell position, the bottom-right of the area Excel tracks as used.
            Return xs.Cells().SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row
        Catch ex As Exception
            err_msg_debug("excel_get_lastrow2", ex.Message)
            Return 1
        End Try
    End Function

    'Returns last column in Excel Worksheet
    Friend Function excel_get_lastcol(ByVal xsI As Syncfusion.XlsIO.IWorksheet) As Integer
        Try
            If xsI Is Nothing Then Return 1
            Return xsI.Range.LastColumn
        Catch ex As Exception
            err_msg_debug("excel_get_lastcol1", ex.Message)
            Return 1
        End Try

    End Function

    'Returns last column in Excel Worksheet
    Private Function excel_get_lastcol(ByVal xs As Microsoft.Office.Interop.Excel.Worksheet) As Integer
        Try
            If xs Is Nothing Then Return 1
            Return xs.Cells().SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Column
        Catch ex As Exception
            err_msg_debug("excel_get_lastcol2", ex.Message)
            Return 1
        End Try
    End Function

    'ensure start and end rows/cols set
    Public Sub excel_check_startend_rowcol(ByVal load_options As AQTLoadOptions, ByVal xs As Microsoft.Office.Interop.Excel.Worksheet, ByVal xsi As Syncfusion.XlsIO.IWorksheet)
        ' A zero means not set. Start positions default to 1, and end positions come from the
        ' sheet through the Syncfusion overloads when xl_use_native is set, or the Interop
        ' overloads otherwise.
        If load_options.xl_start_row = 0 Then load_options.xl_start_row = 1
        If load_options.xl_start_col = 0 Then load_options.xl_start_col = 1
        If load_options.xl_end_row = 0 Then
            If load_options.xl_use_native Then
                load_options.xl_end_row = excel_get_lastrow(xsi)
            Else
                load_options.xl_end_row = excel_get_lastrow(xs)
            End If
            ' Keeps the end row at least 1 even if the sheet reports 0.
            If load_options.xl_end_row = 0 Then load_options.xl_end_row = 1
        End If
        If load_options.xl_end_col = 0 Then
            If load_options.xl_use_native Then
                load_options.xl_end_col = excel_get_lastcol(xsi)
            Else
                load_options.xl_end_col = excel_get_lastcol(xs)
            End If
            If load_options.xl_end_col = 0 Then load_options.xl_end_col = 1
        End If
    End Sub

    ''' <summary>
    ''' split_tabname fills tempname and tname from fullname. tempname is passed on as the creator,
    ''' together with the database's basename when db is present.
    ''' </summary>
    Public Function load_data_replace_tname(ByVal db As AQTDatabase, ByVal filename As String, ByVal fullname As String) As String
        Dim tempname As String = ""
        Dim tname As String = ""
        Dim dbname As String = ""
        Dim needdbname As Boolean = False
        Dim defcreator As String = ""
        Call split_tabname(db, fullname, tempname, tname, needdbname, defcreator, "")
        If Not db Is Nothing Then
            dbname = db.basename
        End If

        load_data_replace_tname = load_data_replace_tname(filename, tname, tempname, dbname)

    End Function

    ''' <summary>
    ''' Expands filename placeholders. &lt;tname&gt; and &lt;table&gt; both give the table, and
    ''' &lt;creator&gt; and &lt;schema&gt; both give the creator. For example
    ''' "c:\out\&lt;schema&gt;_&lt;table&gt;.csv" with creator HR and table EMP gives
    ''' "c:\out\HR_EMP.csv". Date and time tokens are expanded next. &lt;jobname&gt; is replaced
    ''' only during a batch run and otherwise stays as written.
    ''' </summary>
    Public Function load_data_replace_tname(ByVal filename As String, ByVal tname As String, ByVal creator As String, ByVal dbname As String) As String
        Dim tempname As String = filename
        tempname = Replace(tempname, "<tname>", tname)
        tempname = Replace(tempname, "<table>", tname)
        tempname = Replace(tempname, "<creator>", creator)
        tempname = Replace(tempname, "<schema>", creator)
        tempname = Replace(tempname, "<dbname>", dbname)
        tempname = ModString.ReplaceDateTime(tempname)
        If Not Modbatch.Batch_Run Is Nothing Then
            tempname = Replace(tempname, "<jobname>", Modbatch.Batch_Run.jobname)
        End If
        load_data_replace_tname = tempname
    End Function

    ''' <summary>
    ''' Rewrites "&lt;schema" and "&lt;name" into the positional tags "&lt;1" and "&lt;2" so that
    ''' load_setvalue can fill them from sqldata slots 1 and 2. Slot 0 is unused. An empty result,
    ''' such as from an empty mask, falls back to the table name.
    ''' </summary>
    Public Function load_replace_mask(ByVal mask As String, ByVal schema As String, ByVal tname As String) As String
        Dim sqldata(2) As String
        Dim a As String
        sqldata(1) = schema
        sqldata(2) = tname
        Dim n As Short = 2
        Dim t As String = Replace(mask, "<schema", "<1")
        t = Replace(t, "<name", "<2")
        a = load_setvalue(t, sqldata, n, 0)
        If a = "" Then a = tname
        Return a
    End Function

    Public Function load_data_mult(ByVal TableList As Collection, ByVal loadmult As AQTLoadOptionsMult, _
                         ByVal stat As System.Windows.Forms.ToolStripStatusLabel, _
                         ByVal target_coll As Collection,
                         ByVal loadstat As System.Windows.Forms.ToolStripStatusLabel, ByRef abortbutton As System.Windows.Forms.ToolStripButton) As String
        ' Saved so that the shared options can be restored after each table has replaced them.
        Dim savedlo As AQTLoadOptions = load_options
        Try
            Dim mem As String = ""
            Dim loadres, imres As String
            Dim table_number As Integer = 0
            Dim error_tables As Integer = 0
            Dim aborted_tables As Integer = 0
            Dim load_rc As Short
            ' Both flags are checked before each table. Abort records the abort in the report and
            ' stops, while pause just stops and also skips the report viewer at the end.
            abort = False
            pause = False
            Dim error_das As Boolean
            Dim aborted_das As Boolean
            load_rc = 0
            If Not abortbutton Is Nothing Then abortbutton.Enabled = True

            Create_Dir_If_Doesnt_Exist(file_dir(loadmult.report_filename), True)


            ' A non-empty string from either setup step is an error message, returned at once;
            ' Finally still restores state.
            imres = loadmult.InitializeReport
            If imres <> "" Then
                Return imres
            End If

            imres = loadmult.SetDatabases
            If imres <> "" Then
                Return imres
            End If

            ' The template is parsed once from loadmult.loadopts. Each table then gets its own
            ' clone, so changes made for one table do not carry into the next.
            Dim templo As New AQTLoadOptions(True)
            templo.FromString(loadmult.loadopts, False)

            If batchmode Then
                batch_message("Load report file is: " & loadmult.report_filename, "")
            End If

            'If in create mode, create target collection if not found
            If loadmult.create_table_mode And target_coll Is Nothing Then target_coll = loadmult.GetTargetColl(True)

            'if TableList not passed, get list of objects to load in the correct source coll
            If TableList Is Nothing Then
                Dim c As Collection = load_data_mult_get_table_list(loadmult, stat)
                TableList = New Collection
                Dim t As String
                Dim o As AQTMultObjects.objlist
                For Each t In c
                    o = New AQTMultObjects.objlist
                    o.objname = t
                    TableList.Add(o)
                Next
            End If

            For Each obj As AQTMultObjects.objlist In TableList
                If abort Then
                    loadmult.ReportAborted()
                    Exit For
                End If
                If pause Then
                    Exit For
                End If
                Dim lo_res As New AQTLoadOptions(False)
                lo_res = templo.Clone
                'set load options
                load_data_set_load_options(loadmult, lo_res, obj.objname, target_coll)
                If Not obj.dr Is Nothing Then
                    With obj.dr
                        .Tag = lo_res
                        .Cells(3).Value = "Running load....."
                        .Cells(3).BackColor = Color.LightGreen
                        .Cells(3).ResetForeColor()
                        .BringIntoView()
                    End With
                End If
                loadmult.ReportBeforeLoad(lo_res, stat)
                ' The row counts and statuses below are read back from the shared load_options
                ' after the load, so this assignment must come before interpret_aqtcomm_load.
                load_options = lo_res
                Dim s As String = ""
                loadres = interpret_aqtcomm_load(s, loadstat, Nothing, abortbutton, mem, load_rc)
                loadmult.ReportAfterLoad(lo_res, mem)
                table_number = table_number + 1
                ' Uses the same error codes as load_show_msg. An abort is detected only by the
                ' word "aborted" in the returned text.
                error_das = (load_rc = 48 Or load_rc = 16)
                aborted_das = mem.Contains("aborted")
                If error_das Then error_tables = error_tables + 1
                If aborted_das Then aborted_tables = aborted_tables + 1
                If Not obj.dr Is Nothing Then
                    With obj.dr
                        .Tag = lo_res
                        ' imres is reused here as scratch text; it is cleared before
                        ' ReportComplete fills it.
                        If aborted_das Then imres = "aborted" Else imres = "completed"
                        .Cells(3).Value = "Load " & imres & IIf(error_das, " with errors", "")
                        .Cells(8).Tag = mem
                        .Cells(0).Value = False
                        .Cells(4).Value = load_options.rows_read
                        .Cells(5).Value = load_options.rows_loaded
                        .Cells(6).Value = load_options.dup_rows_written
                        .Cells(7).Value = load_options.error_rows_written
                        ' The tag is "Y" only for a load that neither failed nor was aborted.
                        .Cells(4).Tag = IIf(error_das Or aborted_das, "N", "Y")
                        ' Any nonzero count of duplicate or error rows highlights its cell.
                        If load_options.dup_rows_written Then
                            .Cells(6).BackColor = Color.OrangeRed
                        Else
                            .Cells(6).ResetBackColor()
                        End If
                        If load_options.error_rows_written Then
                            .Cells(7).BackColor = Color.OrangeRed
                        Else
                            .Cells(7).ResetBackColor()
                        End If
                        If error_das Then
                            .Cells(3).BackColor = Color.OrangeRed
                        Else
                            If aborted_das Then
                                .Cells(3).BackColor = Color.Orange
                            Else
                                .Cells(3).ResetBackColor()
                            End If
                        End If
                    End With
                End If
                ' Lets the interface process pending events between tables, including clicks on
                ' the abort button.
                DoEvents()
            Next obj


            Dim xstat As Boolean
            imres = ""
            loadmult.ReportComplete(table_number, error_tables, aborted_tables, stat, imres)
            If Not batchmode And Not pause Then
                ' 0 never shows the report, 1 asks, and 2 always shows it. Any other value leaves
                ' xstat False.
                Select Case loadmult.show_report_file
                    Case 0 'do not show load results
                        xstat = False
                    Case 1 'ask user
                        xstat = (MsgBox("Load has completed. Do you wish to view the Report File?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                    Case 2 'always show load results (the default)
                        xstat = True
                End Select
                If xstat Then
                    Call show_file(loadmult.report_filename, Nothing, False)
                End If
            End If
            If Not loadstat Is Nothing Then loadstat.Text = ""
            load_options = savedlo
            Return imres
        Catch ex As Exception
            ' An exception becomes the returned message rather than propagating.
            Return "Processing error at load_data_mult " & ex.Message
        Finally
            ' Runs on every exit path, including early returns and errors, so the abort button is
            ' never left enabled and the saved load options are always put back.
            If Not abortbutton Is Nothing Then abortbutton.Enabled = False
            load_options = savedlo
        End Try

    End Function

    ''' <summary>
    ''' In create-table mode the listed object is the source and the mask gives the target name.
    ''' Otherwise the listed object is the target and the mask gives the source name. For example,
    ''' in create mode with object EMP and a mask resolving to HR_EMP, the load reads EMP and writes
    ''' HR_EMP.
    ''' </summary>
    Public Sub load_data_set_load_options(ByVal loadmult As AQTLoadOptionsMult, _
                                        ByVal lo As AQTLoadOptions, ByVal objname As String, ByVal target_coll As Collection)
        lo.dbname = loadmult.dbname
        lo.db = loadmult.db
        lo.source_type = loadmult.source_type
        Dim tablemask As String = load_replace_mask(loadmult.match_tables, loadmult.schema, objname)
        Dim target_tabname As String
        Dim source_tabname As String
        If loadmult.create_table_mode Then
            target_tabname = tablemask
            source_tabname = objname
        Else
            target_tabname = objname
            source_tabname = tablemask
        End If
        ' The target name is resolved against the target database and schema.
        lo.Tname = get_tabname(loadmult.db, loadmult.schema, target_tabname, True, "", False, True, "")
        Select Case loadmult.source_type
            Case "T"
                lo.source_dbname = loadmult.source_dbname
                lo.source_tname = get_tabname(loadmult.source_db, loadmult.source_schema, source_tabname, True, "", False, False, "")
            Case "F"
                ' Any trailing backslash is removed before one is added, so "C:\data\" and
                ' "C:\data" both give "C:\data\EMP.csv" for file type csv.
                lo.filename = remove_last_char(loadmult.directory, "\") & "\" & source_tabname & "." & loadmult.filetype
                lo.fileheader = loadmult.first_line_has_colnames
                lo.delim = loadmult.delim
            ' Any other source type reads a worksheet, named by the source name, from the one
            ' Excel file.
            Case Else
                lo.filename = loadmult.excel_filename
                lo.sheetname = source_tabname
                lo.fileheader = loadmult.first_line_has_colnames
        End Select
        lo.local_filename = lo.filename
        If loadmult.create_table_mode Then
            ' An existing target is recreated only when drop_table is set and is otherwise loaded
            ' as it stands. A new target is always created, and there is no existing data to
            ' delete.
            If collection_contains_value(target_coll, target_tabname, False) Then
                lo.create_table = lo.drop_table
            Else
                lo.create_table = True
                lo.delete_contents = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' In create-table mode the candidates come from the source: tables for "T", directory files
    ''' for "F", otherwise worksheets. Otherwise the target tables are the candidates. Each name
    ''' must pass both the filter and ShowTable. On error, the names collected so far are returned.
    ''' </summary>
    Public Function load_data_mult_get_table_list(ByVal loadmult As AQTLoadOptionsMult, ByVal statmsg As System.Windows.Forms.ToolStripStatusLabel) As Collection
        Dim thecoll As New Collection
        Dim srccoll As Collection
        Try
            If loadmult.create_table_mode Then
                Select Case loadmult.source_type
                    Case "T"
                        srccoll = loadmult.GetSourceColl(True)
                    Case "F"
                        srccoll = loadmult.GetFilesInDirectory()
                    Case Else
                        srccoll = loadmult.GetWorksheetsInExcelFile(statmsg)
                End Select
            Else
                srccoll = loadmult.GetTargetColl(True)
            End If

            For Each s As String In srccoll
                If matches_filter(loadmult.filter, s) Then
                    If loadmult.ShowTable(s) Then
                        thecoll.Add(s)
                    End If
                End If
            Next
        Catch ex As Exception
            err_msg_simple("ModLoad > load_data_mult_get_table_list: ", ex.Message)
        End Try
        Return thecoll
    End Function

    ''' <summary>
    ''' mapping is a comma-separated list of "from-&gt;to" pairs matched case-insensitively, and the
    ''' first match wins. For example "varchar-&gt;text,int-&gt;integer" with coltype "INT" gives
    ''' "integer". An empty string is returned for an empty mapping, no match or an error.
    ''' </summary>
    Public Function convert_coltype_from_mapping(ByVal coltype As String, ByVal mapping As String) As String
        Dim res As String = ""
        Try
            Dim mapcoll As Collection
            Dim fromtype As String = ""
            Dim totype As String = ""
            If mapping = "" Then Return res
            mapcoll = splitup_line_coll(mapping, ",", True, False, False, "", False, False, False, False, False, False, False, False)
            For Each s As String In mapcoll
                split_two(s, "->", fromtype, totype, True)
                If fromtype.ToLower = coltype.ToLower Then
                    Return totype
                End If
            Next
        Catch ex As Exception

        End Try
        Return res
    End Function


End Module
