' Holds the shared compare settings and the routines that compare data between two tables, compare
' two table lists and their column definitions, write resync SQL, and export compare grids to
' Excel. Values are normalised by compare_val and checked column by column in compare_row, which
' returns a row status and which statement kind is needed. compare_data_two_pass re-reads each row
' listed in a differences file from both databases, runs compare_row on it, then updates the
' grids, the report, a new differences file and the script files through compare_gen_sql_changes.
' compare_data_mult runs one compare per table, swapping a per-table clone into the module-level
' datacomp_options and restoring the saved options at the end. do_tablist_compare merges two
' sorted table lists and can call do_tables_compare_Net for each table found on both sides. Most
' routines also share module-level state: abort, errmsg, tabinfo and sql_parms_value.
Imports System.IO
Imports Xceed.Grid
Module ModComp
    'VARIABLES FOR DATA COMPARE
    Public comp As AQTComp      'Data compare object, saves last compare options
    Public complist As AQTCompList      'List of all saved compare objects
    Public datacomp_filename As String      'current filename for compare objects
    Public objcomp_filename As String   'current filename for object compare objects

    ''' <summary>
    ''' Read by nearly every routine here (numeric_compare, matchnulls, gen_sql_flag, table names,
    ''' script counters and file names). compare_data_mult replaces it with a per-table clone for
    ''' each compare and puts the saved object back before returning.
    ''' </summary>
    Public datacomp_options As datacomp_options_type    'Structure holding datacompare options

    Public datacomp_options_mult As AQTCompOptionsM ' Options for compare multiple objects

    Public CompExportOptions As CompareExportOptions 'Settings for Compare-to-Excel export

    ''' <summary>
    ''' Settings passed to ExportDataCompareToExcel. ExportDataOpenFile passes fname and sheet
    ''' through load_data_replace_tname with db and tabname, and stores the results in
    ''' actual_filename and actual_sheetname. The caller's status message then reports those
    ''' resolved names.
    ''' </summary>
    Friend Class CompareExportOptions
        Public fname As String = ""     'Name of file we are writing to
        Public sheet As String = "" 'Name of sheet within excel file
        Public format As String = "" 'Name of format for excel file
        ''' <summary>
        ''' When True and the sheet already exists, ExportDataOpenFile looks for an unused numbered
        ''' sheet name instead of clearing the existing sheet, and it moves the output sheet to the
        ''' end of the workbook.
        ''' </summary>
        Public newfilemode As Boolean = False   'Is this a new file?
        Public dialogok As Boolean  'Is the user happy with the dialog?
        Public db As AQTDatabase = Nothing  'Database we are connected to
        Public tabname As String = "" 'Name of table 1
        Public actual_filename As String = ""   'Filename after substitution of tablename
        Public actual_sheetname As String = "" 'Name of sheet 1 after substitution of tname
    End Class

    'Summary: This function prepares a data item for data compare
    Friend Function compare_val(ByVal s As String, ByRef datatype As String, ByRef datatype2 As String, Optional ByRef tstamp_len As Integer = 0, _
        Optional ByVal ignore_diff_in_tstamp_scale As Boolean = False) As String
        ' legalnum says whether the column types allow a numeric comparison. legalnum2 says
        ' whether this value can be read as a number. A value is rewritten in numeric form only
        ' when both are True; otherwise the date, interval or null handling below applies.
        Dim legalnum, legalnum2 As Boolean
        ' A Nothing value is returned as it is and tstamp_len keeps whatever the caller passed in,
        ' because the reset on the next line is skipped.
        compare_val = s : If s Is Nothing Then Exit Function
        tstamp_len = 0
        'Set as to whether numeric compare
        Select Case datacomp_options.numeric_compare
            Case 0
                legalnum = False
            Case 1
                legalnum = datatype = "N" Or datatype2 = "N"
            Case 2
                legalnum = datatype = "N" And datatype2 = "N"
            Case 3
                If IsNumeric(s) Then legalnum = True
        End Select
        legalnum2 = IsNumeric(s)

        'Allow a value with a leading period to be treated as numeric
        If dec_delimiter_is_comma And legalnum2 = False Then
            If s.StartsWith(".") Then legalnum2 = IsNumeric("0" + s)
        End If
        ' The numeric form gets a leading zero and loses trailing fractional zeros, so values
        ' equal as numbers also match as text. For example ".500" becomes "0.500" and then "0.5",
        ' "-.25" becomes "-0.25", and "12.000" becomes "12." and then "12". "100" has no period
        ' and keeps its zeros.
        If legalnum And legalnum2 Then
            'Give the value a leading 0 and remove trailing zeros after the decimal point
            If Left(s, 1) = "." Then s = "0" + s
            If Left(s, 2) = "-." Then s = "-0" + Mid(s, 2)
            If InStr(s, ".") > 0 Then
                Do While True
                    If Right(s, 1) = "0" Then
                        s = Left(s, Len(s) - 1)
                    ElseIf Right(s, 1) = "." Then
                        s = Left(s, Len(s) - 1) : Exit Do
                    Else
                        Exit Do
                    End If
                Loop
            End If
            compare_val = s
        Else
            ' Date or timestamp values from either side are brought to one text form. Colons
            ' become periods, the fraction is trimmed, an all-zero time is dropped and the 11th
            ' character becomes a space. The final length goes back to the caller through
            ' tstamp_len.
            If datatype = "D" Or datatype2 = "D" Then
                s = Replace(s, ":", ".")
                ' Only a value longer than 19 characters whose 20th character is a period has a
                ' fraction here. If scale differences are ignored, the fraction is cut off
                ' entirely. Otherwise only its trailing zeros are removed, so a 26-character value
                ' ending ".120000" becomes 22 characters ending ".12".
                If Len(s) > 19 Then 'Strip trailing zeros after subsecond component
                    If Mid(s, 20, 1) = "." Then
                        'If we are to ignore the diff in timestamp scale
                        If ignore_diff_in_tstamp_scale Then
                            s = Left(s, 19)
                        Else
                            s = s.TrimEnd("0"c)
                        End If
                    End If
                End If
                ' Removes a period left behind when the whole fraction was zeros, for example
                ' ".000000" trimmed down to ".".
                If Right(s, 1) = "." Then s = Left(s, Len(s) - 1)
                'Remove a zero time component
                If Len(s) = 19 Then If Right(s, 8) = "00.00.00" Then s = Left(s, Len(s) - 9)
                'Use a space between the date and the time
                If Len(s) > 11 Then
                    ' Mid assignment replaces the single character at position 11 in place, so the
                    ' value keeps its length and only the separator between the date and the time
                    ' part changes.
                    Mid(s, 11, 1) = " "
                End If
                compare_val = s
                tstamp_len = Len(s)
            ElseIf datatype = "I" And datatype2 = "I" Then
                'Fix up timestamp values
                s = Trim(s)
                s = Replace(s, ":", ".")
                If Left(s, 1) = "+" Then s = Mid(s, 2)
                ' A leading zero is kept when a space follows it, so "0 12.30.00" is left as it is
                ' while "05 ..." becomes "5 ...".
                If Left(s, 1) = "0" And Mid(s, 2, 1) <> " " Then s = Mid(s, 2) 'Remove leading 0
                If Right(s, 7) = ".000000" Then s = Left(s, Len(s) - 7)
                'Remove a zero time component
                If Right(s, 8) = "00.00.00" Then s = Left(s, Len(s) - 9)
                compare_val = s
                tstamp_len = Len(s)
            Else
                ' With matchnulls set, any value that isnullstring accepts is reduced to an empty
                ' string, so the different ways the two sides show a null compare as equal.
                If datacomp_options.matchnulls Then
                    If isnullstring(s) Then compare_val = ""
                End If
            End If
        End If
    End Function

    'This function compares two values
    Friend Function compare_values(ByVal s1 As String, ByVal s2 As String, _
            ByRef datatype As String, ByRef datatype2 As String, ByRef compare_type As Short) As Short
        ' Returns -1, 0 or 1. Two Nothing values are equal. Numeric ordering through Val is used
        ' only when the numeric_compare mode allows it and both strings are numeric; otherwise
        ' StrComp with compare_type decides. Any exception is reported as a difference (1).
        Dim legalnum As Boolean

        Try
            If s1 Is Nothing And s2 Is Nothing Then Return 0

            'Set as to whether numeric compare
            Select Case datacomp_options.numeric_compare
                Case 0 : legalnum = False
                Case 1 : legalnum = datatype = "N" Or datatype2 = "N"
                Case 2 : legalnum = datatype = "N" And datatype2 = "N"
                ' Mode 3 differs from compare_val here: any pair of values is treated as numeric
                ' if both pass IsNumeric, whatever the column types.
                Case 3 : legalnum = True
            End Select

            ' Val compares the numbers, so "1.50" and "1.5" give 0 even though their text differs.
            If legalnum And IsNumeric(s1) And IsNumeric(s2) Then
                If Val(s1) < Val(s2) Then
                    compare_values = -1
                ElseIf Val(s1) > Val(s2) Then
                    compare_values = 1
                Else
                    compare_values = 0
                End If
            Else
                ' StrComp treats Nothing as an empty string, so a single Nothing value compares
                ' equal to "".
                compare_values = CShort(StrComp(s1, s2, compare_type))
            End If
        Catch ex As Exception
            Return 1
        End Try
    End Function

    'This function compares the values of a single column in a txt (delimited file)
    Function compare_one(ByVal val1 As String, ByRef type1 As String, ByVal val2 As String, ByRef type2 As String, ByRef compare_type As Short) As Short
        'Give the values a leading 0 when they begin with a period
        If Left(type1, 3) = "dec" Then 'Decimal loaded file
            ' Only types starting with "dec" get the leading zero, so ".5" and "0.5" compare equal
            ' for decimal-loaded files but not for other types.
            If Left(val1, 1) = "." Then val1 = "0" + val1
        End If
        If Left(type2, 3) = "dec" Then 'Decimal loaded file
            If Left(val2, 1) = "." Then val2 = "0" + val2
        End If
        ' After that adjustment the comparison is purely textual, using the CompareMethod value
        ' the caller passes.
        compare_one = CShort(StrComp(val1, val2, compare_type))
    End Function

    Function unused_compare_datavals(ByRef v1 As String, ByRef v2 As String, ByRef dtype As String, ByRef compare_type As Short) As Short
        ' Nothing sorts after any value: Nothing against a value returns 1, a value against
        ' Nothing returns -1, and two Nothings are equal.
        If v1 Is Nothing Then
            If v2 Is Nothing Then Return 0
            Return 1
        Else
            If v2 Is Nothing Then Return -1
        End If

        Select Case dtype
            ' Type "N" is compared numerically through Val; every other type uses StrComp with
            ' compare_type.
            Case "N"
                If Val(v1) < Val(v2) Then
                    Return -1
                ElseIf Val(v1) > Val(v2) Then
                    Return 1
                Else
                    Return 0
                End If
            Case Else
                Return CShort(StrComp(v1, v2, compare_type))
        End Select
    End Function

    Sub datacomp_set_defaults()
        ' Creates the options object only on first use. Initialize must run before SetDefaults so
        ' the defaults are applied to a freshly initialised object.
        If datacomp_options Is Nothing Then datacomp_options = New datacomp_options_type(False)
        datacomp_options.Initialize()
        datacomp_options.SetDefaults()
    End Sub

    Function datacomp_set_options(ByRef s As String) As String
        ' Loads the options from their saved string form; the result of FromString is returned
        ' unchanged. datacomp_save_settings writes the matching string.
        Return datacomp_options.FromString(s)
    End Function

    Friend Sub compare_run_resync_script(ByVal db As AQTDatabase, ByVal filename As String, ByVal f As Form)
        Try
            ' The statement delimiter for this database is read before the filename check. An
            ' empty filename then leaves without showing anything.
            Dim semidelim As String = opt.semidelim(db)
            If filename = "" Then Exit Sub
            Dim d As New dbalog
            ' The script file is loaded into a dbalog grid split on the database's statement
            ' delimiter and shown modally. It is owned by the form given, or by dbamdi when f is
            ' Nothing.
            d.setvars(db, "S")
            d.loadgrid_xg(semidelim, False, False, filename, 1)
            If f Is Nothing Then f = dbamdi
            d.ShowDialog(f)
        Catch ex As Exception
            err_msg_simple("compare_run_resync_script", ex.Message)
        End Try
    End Sub

    'This function does second pass of compare, reading rows from db to verify the differences
    Function compare_data_two_pass(ByVal diff_file_in As String, ByVal diff_file_out As String, ByVal do_report As Boolean, ByVal frpt As StreamWriter, _
        ByVal xg0 As GridControl, ByVal xg1 As GridControl, _
        ByVal db() As AQTDatabase, ByVal sql() As String, ByVal numcols As Short, ByVal num_pkcols As Short, ByVal pkcols(,) As Short, _
        ByVal num_results_cols1 As Short, ByVal num_results_cols2 As Short, ByVal compare_type As Short, _
        ByVal diffcol() As Boolean, ByVal delim() As String, ByVal compcols(,) As Short, ByVal slotno() As Short, _
        ByVal stat As ToolStripStatusLabel, ByVal ca As Button, ByRef numdiff As Integer, _
        Optional ByVal numrowsread As Integer = 0, Optional ByVal fetch1 As Integer = 0, Optional ByVal fetch2 As Integer = 0) As String
        ' Second pass of a data compare. Only the rows named in diff_file_in are read again, one
        ' key at a time, from both databases, and each pair is compared again. Rows that still
        ' differ are written to diff_file_out and to the report, and resync SQL is written for
        ' them. Returns "" on success or a message; numdiff becomes the number of rows that still
        ' differ, or keeps its value when the pass fails.
        Dim re, reexec_flag, gen_ok As Boolean
        On Error GoTo err2
        Dim outstatus As String
        Dim sameDBinstance As Boolean
        Dim sqloge, fn, outresult As String
        Dim out1_fetch, out2_fetch As Boolean
        Dim outdiff As String
        Dim outp(3) As String
        Dim sync_key1, sync_key2, numothers, numdiffrows As Long
        Dim diff_fetch1, diff_fetch2, rowstatus As String
        Dim gen_insert, gen_delete, gen_update As Boolean
        Dim starttime, tstamp_len As Single
        Dim outvalx As String
        Dim aborted As Boolean
        Dim numdiff2 As Long
        Dim fw(3) As StreamWriter
        Dim fr_diff As StreamWriter
        Dim dvo(1) As String
        Dim i As Integer
        Dim rc As Short

        diff_fetch1 = Nothing : diff_fetch2 = Nothing : rowstatus = Nothing
        ' numrowsread, fetch1 and fetch2 are ByVal parameters, so they work here only as local
        ' counters; the caller does not receive their final values.
        sqloge = "" : numrowsread = 0
        numothers = 0 : numdiffrows = 0
        fetch1 = 0 : fetch2 = 0
        gen_insert = False : gen_delete = False : gen_update = False
        ' Timer gives seconds since midnight as a Single. Elapsed time is measured from here for
        ' the progress line and for the summary.
        starttime = DateAndTime.Timer
        outstatus = ""
        aborted = False
        numdiff2 = 0
        Dim sqlog1 As aqtdbinterface.aqtquery = Nothing
        Dim sqlog2 As aqtdbinterface.aqtquery = Nothing

        Dim fm As String = "compare_data_two_pass"
        ' A line of 60 dashes placed before the summary block in the report.
        Dim sep As String = New String("-", 60)
        If dbug Then mod_trace(fm, diff_file_in)

        fr_diff = Nothing : dvo(0) = "" : dvo(1) = ""
        fn = ""
        ' Fetch buffers for one row from each table, used from index 1 up to numcols.
        Dim sqldata1(numcols) As String, sqldata2(numcols) As String

        ' The cancel button is enabled for the length of the pass and disabled again after the
        ' summary.
        If ca IsNot Nothing Then ca.Enabled = True

        ' Both result grids are hidden while their rows are rewritten and shown again at outx,
        ' whatever way the loop ends.
        If xg0 IsNot Nothing Then
            xg0.Visible = False
            xg1.Visible = False
        End If

        Dim v As Collection = read_file_lines(diff_file_in, "", 0)
        ' An empty differences file goes straight to the summary. outstatus is still "", so
        ' numdiff is later set to numdiff2, which is 0.
        If v.Count = 0 Then GoTo outx

        'Open write file, which is the differences file
        outresult = file_open(fr_diff, diff_file_out, False, opt.do_unicode.value)
        If outresult <> "" Then outstatus = outresult : GoTo outx

        ' Script files: fw(0) is the combined script, left out only when separate files are on and
        ' are the only output. fw(1) to fw(3) hold the separate update, insert and delete
        ' statements that compare_gen_sql_changes writes to those indexes.
        If datacomp_options.gen_sql_flag Then
            If Not (datacomp_options.gen_sepfiles And datacomp_options.gen_sepfiles_only) Then
                outresult = file_open(fw(0), datacomp_options.actual_gen_filename(0), datacomp_options.appendmode, opt.do_unicode.value)
                If outresult <> "" Then outstatus = outresult : GoTo outx
            End If
            If datacomp_options.gen_sepfiles Then
                For i = 1 To 3
                    outresult = file_open(fw(i), datacomp_options.actual_gen_filename(i), datacomp_options.appendmode, opt.do_unicode.value)
                    If outresult <> "" Then outstatus = outresult : GoTo outx
                Next
            End If
        End If

        ' A shared connection of type "M" (the same object for both sides) means each row's
        ' statements are run in full with do_sql_new rather than re-executed.
        sameDBinstance = db(0).aqt_type = "M" And Object.Equals(db(0), db(1))

        For Each fn In v
            numrowsread += 1
            'fn includes: ;key;left-row;right-row;difference
            splitup_line_simple(fn, ";", 3, outp, False, False, True, False, "", False, False, False)
            outdiff = removechar(outp(1), """") 'key value from diff file
            sync_key1 = Val(outp(2))    'Row number for dbs(0) data
            sync_key2 = Val(outp(3))    'Row number for dbs(1) data

            ' sql_parms_value must hold at least num_pkcols entries before the key values are
            ' split into it.
            If num_pkcols > ODBCCode.odbc_parms_count Then ODBCCode.resize_parms(num_pkcols)

            ' The key values fill sql_parms_value from index 1 up to num_pkcols. They are the
            ' parameters for re-execution and the values used in error messages.
            splitup_line_simple(outdiff, ",", num_pkcols, sql_parms_value, False, False, False, False, "", False, False, False)
            For i = 1 To num_pkcols
                sql_parms_value(i) = replace_adm_strings(sql_parms_value(i))
            Next

            DoEvents() : If abort Then GoTo abortjump

            'Read row from database 1
            If numrowsread = 1 Or sameDBinstance Or Not datacomp_options.twopass_use_parameterized_query Then
                Dim stmt As String
                If datacomp_options.twopass_use_parameterized_query Then
                    stmt = sql(0)
                Else
                    stmt = compare_replace_parms(db(0), sql(0), sql_parms_value, num_pkcols, pkcols, 0, slotno(0))
                End If
                do_sql_new(db(0), stmt, _
                        fm, datacomp_options.maxrows, 10000, Nothing, "P", re, sqloge, num_results_cols1, False, _
                        stat, ca, sqlog1, True, False, False, True, True, _
                        Nothing, Nothing, True, True, 1, sameDBinstance, 1, False, False, True, False, True, _
                        datacomp_options.compare_blobs, False, False, Nothing, False, False, Nothing, Nothing, _
                        Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
                If Not re Then
                    outstatus = "Error reading table1: " & sqloge & " pk=" & delimited_list(sql_parms_value, ",", num_pkcols, False)
                    GoTo outx
                End If
            Else
                'Reexecute this statement in the non-first passes so that the parameters get applied
                do_sql_reexecute(sqlog1, re, sqloge, reexec_flag, sql_parms_value, "")
                If Not re Then
                    ' A re-execute failure whose message contains "truncat" is treated as "row not
                    ' found" (rc = 100), so the row counts as missing from this table and the
                    ' compare goes on.
                    If InStr(sqloge, "truncat") > 0 Then rc = 100 : GoTo fetcheof1
                    outstatus = sqloge : GoTo outx
                End If
            End If

            ' FetchOne returns 0 when a row was read and 100 when there is none. Any other code
            ' stops the pass with the global errmsg as its status.
            rc = sqlog1.FetchOne(sqldata1, 10000, Nothing, True, False, datacomp_options.compare_blobs, False, False, opt.right_trim.value, "", "", "", False, False)
            If rc <> 0 And rc <> 100 Then outstatus = errmsg : GoTo outx
fetcheof1:
            ' The statement is closed after every fetch so that it can be re-executed with the
            ' next key.
            sqlog1.CloseStmt()
            out1_fetch = rc = 0
            If out1_fetch Then fetch1 += 1

            'Read row from database 2
            If numrowsread = 1 Or sameDBinstance Or Not datacomp_options.twopass_use_parameterized_query Then
                'Set the connection to the correct database in case both tables use the same connection
                If Object.Equals(db(0), db(1)) And db(0).aqt_type = "E" And db(0).logon_database <> "" Then
                    ' The shared connection is switched to the first database's logon database
                    ' before the second table is read.
                    Call set_sqlserver_database(db(0))
                End If

                Dim stmt2 As String
                If datacomp_options.twopass_use_parameterized_query Then
                    stmt2 = sql(1)
                Else
                    stmt2 = compare_replace_parms(db(1), sql(1), sql_parms_value, num_pkcols, pkcols, 1, slotno(1))
                End If
                do_sql_new(db(1), stmt2, _
                        fm, datacomp_options.maxrows, 10000, Nothing, "P", re, sqloge, num_results_cols2, False, _
                        stat, ca, sqlog2, True, False, False, True, True, _
                        Nothing, Nothing, True, True, 2, sameDBinstance, 1, False, False, True, False, True, _
                        datacomp_options.compare_blobs, False, False, Nothing, False, False, Nothing, Nothing, _
                        Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
                If Not re Then
                    outstatus = "Error reading table2: " & sqloge & " pk=" & delimited_list(sql_parms_value, ",", num_pkcols, False)
                    GoTo outx
                End If
            Else
                'Reexecute this statement in the non-first passes so that the parameters get applied
                do_sql_reexecute(sqlog2, re, sqloge, reexec_flag, sql_parms_value, "")
                If Not re Then
                    If InStr(sqloge, "truncat") > 0 Then rc = 100 : GoTo fetcheof2
                    outstatus = sqloge : GoTo outx
                End If
            End If

            rc = sqlog2.FetchOne(sqldata2, 10000, Nothing, True, False, datacomp_options.compare_blobs, False, False, opt.right_trim.value, "", "", "", False, False)
            If rc <> 0 And rc <> 100 Then outstatus = errmsg : GoTo outx
fetcheof2:
            sqlog2.CloseStmt()
            out2_fetch = rc = 0
            If out2_fetch Then fetch2 += 1

            'Compare the columns of the two rows
            compare_row(out1_fetch, out2_fetch, sqldata1, sqldata2, numcols, compcols, slotno, _
                compare_type, diffcol, diff_fetch1, diff_fetch2, rowstatus, gen_insert, gen_delete, gen_update, _
                datacomp_options.ignore_diff_in_tstamp_scale)

            'Count the results
            If rowstatus = "ok" Then
                numothers += 1      'Rows match exactly
            ElseIf rowstatus = "none" Then
                numdiffrows += 1    'Rows in neither table
            Else
                numdiff2 += 1       'Rows still differ
            End If

            If xg0 IsNot Nothing Then
                ' Rewrites the grid rows named by the row indexes from the differences file, so
                ' the grids show the data as it is now.
                compare_row_write_grid(xg0, xg1, out1_fetch, out2_fetch, sqldata1, sqldata2, _
                        tabinfo(slotno(0)).cols.Count, tabinfo(slotno(1)).cols.Count, compcols, diffcol, sync_key1, sync_key2, _
                        rowstatus, True)
            End If

            'Write report data to disk
            If do_report And rowstatus <> "ok" Then
                outresult = compare_row_report(frpt, diff_fetch1, outdiff, diff_fetch2)
                If outresult <> "" Then outstatus = outresult : GoTo outx
            End If

            'Write out the change statements
            If datacomp_options.gen_sql_flag Then
                ' Since compare_row sets at most one flag, gen_ok takes the option for that kind
                ' of statement (deletes, inserts or updates). The order of these lines does not
                ' matter.
                If gen_delete Then gen_ok = datacomp_options.gen_deletes
                If gen_insert Then gen_ok = datacomp_options.gen_inserts
                If gen_update Then gen_ok = datacomp_options.gen_updates
                If gen_ok Then
                    'If Updates as Delete/Insert, then generate a delete first and an insert afterwards
                    Dim done_update_as_delete_insert As Boolean = False
                    ' An update can be written as a delete followed by an insert. The first call
                    ' gets only the delete flag, and the second call below gets only the insert
                    ' flag. Both statements are built from the same row data.
                    If datacomp_options.gen_updates_as_delete_insert And gen_update Then
                        gen_update = False
                        gen_delete = True
                        done_update_as_delete_insert = True
                    End If
                    Dim thisrow As Xceed.Grid.DataRow
                    ' With a grid present, the generated statements are also stored in the Tag of
                    ' the first grid's row.
                    If xg0 IsNot Nothing Then thisrow = xg0.DataRows(sync_key1) Else thisrow = Nothing
                    outresult = compare_gen_sql_changes(fw, gen_delete, gen_update, gen_insert, dvo, sqldata1, sqldata2, num_pkcols, pkcols, db, slotno, numcols, _
                            compcols, num_results_cols1, num_results_cols2, diffcol, delim, thisrow)

                    'Generate again if need to do both delete and insert
                    If done_update_as_delete_insert And outresult = "" Then
                        outresult = compare_gen_sql_changes(fw, False, False, True, dvo, sqldata1, sqldata2, num_pkcols, pkcols, db, slotno, numcols, _
                                compcols, num_results_cols1, num_results_cols2, diffcol, delim, thisrow)
                    End If

                    If outresult <> "" Then outstatus = outresult : GoTo outx
                End If
            End If

            If rowstatus <> "ok" Then
                ' Writes the key, both row indexes and the difference text for each row that still
                ' differs, one line per row.
                outresult = compare_row_diff(fr_diff, sync_key1, sync_key2, outdiff, diff_fetch1)
                If outresult <> "" Then
                    outstatus = outresult : GoTo outx
                End If
            End If

            ' Progress is shown every 10 rows. tstamp_len is reused here as elapsed seconds, and
            ' it is set to at least 0.1 so the rate never divides by zero. For example, 50 rows
            ' after 2.5 seconds shows 20 rows/sec.
            If numrowsread Mod 10 = 0 And stat IsNot Nothing Then
                tstamp_len = DateAndTime.Timer - starttime
                If tstamp_len = 0 Then tstamp_len = 0.1
                stat.Text = "Compare 2nd pass processed " & numrowsread & " of " & numdiff & ". Rows now OK=" & numothers & ". Elapsed=" & _
                        format_elapsed(tstamp_len) & " secs (" & Int(numrowsread / tstamp_len) & " rows/sec). "
            End If

            DoEvents() : If abort Then GoTo abortjump
        Next

outx:
        'Print summary
        If aborted Then outstatus = "Compare 2nd pass aborted after " & numrowsread & " of " & numdiff & " rows."
        ' Any failure is written to the report as well. numdiff2 is reset to the caller's count,
        ' so a failed pass does not change numdiff.
        If outstatus <> "" Then
            outvalx = outstatus & ". Compare aborted"
            If do_report Then outresult = file_write(frpt, outvalx)
            'Keep the original number of differences
            numdiff2 = numdiff
            If dbug Then mod_trace(fm, outstatus, numrowsread, fn)
        End If

        If xg0 IsNot Nothing Then
            xg0.Visible = True
            xg1.Visible = True
        End If

        If do_report Then
            ' The summary shows rows read, elapsed time and rate, and adds a warning when rows
            ' were found in neither table.
            If aborted Then outvalx = "aborted" Else outvalx = "complete"
            tstamp_len = DateAndTime.Timer - starttime
            If tstamp_len = 0 Then tstamp_len = 0.1
            outvalx = "Compare 2nd pass " & outvalx & ". Rows Read=" & numrowsread & ". Elapsed=" & _
                    format_elapsed(tstamp_len) & " secs (" & Int(numrowsread / tstamp_len) & " rows/sec). "
            outvalx = outvalx & vbCrLf & "Number of rows which now compare OK: " & numothers
            If numdiffrows > 0 Then
                outvalx = outvalx & vbCrLf & "***Warning: " & numdiffrows & " rows were not present in either table. "
                outvalx = outvalx & "This is an unusual situation and could indicate that some data has been deleted between the two passes, or that there is " & _
                    "a technical problem within AQT"
            End If
            outvalx = sep & vbCrLf & outvalx
            outresult = file_write(frpt, outvalx)
            ' If the summary cannot be written, the normal cleanup is skipped and the jump goes
            ' straight to outclose, which also closes the queries and files.
            If outresult <> "" Then outstatus = outresult : GoTo outclose
        End If

        'Close the db queries
        If sqlog1 IsNot Nothing Then
            sqlog1.CloseQuery("CompData3", True)
            sqlog1 = Nothing
        End If
        If sqlog2 IsNot Nothing Then
            sqlog2.CloseQuery("CompData4", True)
            sqlog2 = Nothing
        End If

        If ca IsNot Nothing Then ca.Enabled = False
        ' numdiff is updated only on this path; the error paths that go directly to outclose leave
        ' it unchanged.
        numdiff = numdiff2

outclose:
        ' Shared cleanup for all exits. The queries are closed if still open, then the script
        ' files, the differences file and the line collection.
        If sqlog1 IsNot Nothing Then sqlog1.CloseQuery("CompData3", True) : sqlog1 = Nothing
        If sqlog2 IsNot Nothing Then sqlog2.CloseQuery("CompData4", True) : sqlog2 = Nothing
        If datacomp_options.gen_sql_flag Then
            For i = 0 To 3
                file_close(fw(i))
            Next
        End If
        file_close(fr_diff)
        v.Clear()
        Return outstatus

abortjump:
        ' A cancel sets aborted and then runs the normal summary path, where outstatus becomes the
        ' abort message with the count of rows done so far.
        aborted = True : GoTo outx

err2:
        ' Unhandled runtime errors land here. The error is reported and its description is
        ' returned; numdiff and the report summary are skipped.
        err_msg_simple(fm, Err())
        outstatus = Err.Description : GoTo outclose
    End Function

    Function compare_data_old(ByRef bat_mode As Boolean, ByRef compare_rc As Short, ByRef stat As ToolStripStatusLabel, _
            ByRef ca As Button, ByRef xg0 As GridControl, ByRef xg1 As GridControl) As String
        ' Always returns an empty string without using its parameters.
        Return ""
    End Function

    Function compare_files(ByRef f1 As String, ByRef f2 As String, ByRef fsize As Integer) As String
        ' Compares two files byte by byte. Returns "" when they are identical or both empty, a
        ' size message when the lengths differ, or the offset of the first differing byte. fsize
        ' gets the common size only after the sizes have matched.
        Dim fs0, fs1 As FileStream
        Dim databuf0() As Byte, databuf1() As Byte
        Dim numrows0 As Integer = 0
        Dim numrows1 As Integer = 0
        Dim abortcompare As Boolean = False
        Dim value0 As String = ""
        Dim value1 As String = ""
        Dim numread0 As Integer = 0
        Dim numread1 As Integer = 0
        Dim bytes_read As Integer = 0
        Dim j As Integer = 0
        fs0 = Nothing : fs1 = Nothing
        Try
            compare_files = ""
            numrows0 = FileSize(f1) : numrows1 = FileSize(f2)

            If numrows0 <> numrows1 Then
                Return "Files are different size (" & numrows0 & "," & numrows1 & ")"
            End If
            ' An empty file pair returns "" without opening either file. The jump out of the Try
            ' block still runs the Finally block.
            fsize = numrows0 : If numrows0 = 0 Then GoTo outx

            bytes_read = 0
            fs0 = New System.IO.FileStream(f1, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fs1 = New System.IO.FileStream(f2, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' The files are read in chunks of at most 100000 bytes. ReDim makes each buffer one
            ' byte longer than the chunk size, and Read asks for at most numrows0 bytes.
            If numrows0 > 100000 Then numrows0 = 100000
            ReDim databuf0(numrows0), databuf1(numrows0)
            init_array_byte(databuf0) : init_array_byte(databuf1)
            abortcompare = False : bytes_read = 0

            'Read in the files
            While Not abortcompare
                numread0 = fs0.Read(databuf0, 0, numrows0)
                numread1 = fs1.Read(databuf1, 0, numrows0)
                If numread0 > 0 Then
                    ' iso-8859-1 maps each byte to exactly one character, so Left with the byte
                    ' count keeps only this chunk's bytes and drops any left in the buffer from a
                    ' longer earlier read.
                    value0 = Left(System.Text.Encoding.GetEncoding("iso-8859-1").GetString(databuf0), numread0)
                Else
                    abortcompare = True : value0 = ""
                End If
                ' The loop ends when either stream returns no bytes or when a difference is found.
                If numread1 > 0 Then
                    value1 = Left(System.Text.Encoding.GetEncoding("iso-8859-1").GetString(databuf1), numread1)
                Else
                    abortcompare = True : value1 = ""
                End If
                'Compare files
                If StrComp(value0, value1, CompareMethod.Binary) <> 0 Then
                    'Find out the point at which the files are different
                    For j = 0 To numread0 - 1
                        If databuf0(j) <> databuf1(j) Then
                            Exit For
                        End If
                    Next
                    compare_files = "Files are different at byte " & (bytes_read + j)
                    abortcompare = True
                End If
                bytes_read += numread0
            End While

        Catch ex As Exception
            compare_files = "Error processing files " & Err.Description
        Finally
            If fs0 IsNot Nothing Then fs0.Close()
            If fs1 IsNot Nothing Then fs1.Close()
        End Try
outx:
    End Function

    Function compare_files_old(ByRef f1 As String, ByRef f2 As String, ByRef fsize As Integer) As String
        On Error GoTo err
        Dim handle0 As Integer = 0, handle1 As Integer = 0
        Dim databuf0() As Byte, databuf1() As Byte
        Dim value0 As String = ""
        Dim value1 As String = ""
        Dim bytes_read As Integer = 0
        Dim numread0 As Integer = 0
        Dim numread1 As Integer = 0
        Dim abortcompare As Boolean = False
        Dim numrows1 As Integer
        Dim numrows0 As Integer = 0
        numrows1 = 0
        Dim j As Integer = 0
        compare_files_old = ""
        numrows0 = FileSize(f1) : numrows1 = FileSize(f2)

        ' Files of different lengths are reported without reading any data, the same way as
        ' compare_files.
        If numrows0 <> numrows1 Then
            Return "Files are different size (" & numrows0 & "," & numrows1 & ")"
        End If
        fsize = numrows0 : If numrows0 = 0 Then GoTo outx

        If handle0 = -1 Then Return "Unable to open " & f1
        If handle1 = -1 Then Return "Unable to open " & f2

        bytes_read = 0
        If numrows0 > 100000 Then numrows0 = 100000
        ReDim databuf0(numrows0), databuf1(numrows0)
        init_array_byte(databuf0) : init_array_byte(databuf1)
        abortcompare = False : bytes_read = 0

        'Read in the files
        While Not abortcompare
            If numread0 > 0 Then value0 = Left(System.Text.Encoding.Unicode.GetString(databuf0), numread0) Else abortcompare = True : value0 = ""

            If numread1 > 0 Then value1 = Left(System.Text.Encoding.Unicode.GetString(databuf1), numread1) Else abortcompare = True : value1 = ""
            'Compare files
            If StrComp(value0, value1, CompareMethod.Binary) <> 0 Then
                'Find out the point at which the files are different
                For j = 1 To numread0
                    If databuf0(j) <> databuf1(j) Then
                        Exit For
                    End If
                Next
                compare_files_old = "Files are different at byte " & bytes_read & j
                abortcompare = True
            End If
            bytes_read += numread0
        End While

        Exit Function
err:
        Return "Error processing files " & Err.Description
outx:
    End Function

    'Returns the position of the first character that differs between two values, 0 if they are the same
    Function compare_vals(ByRef val1 As String, ByRef val2 As String, Optional ByRef match_case As Boolean = True) As Integer
        ' Returns the 1-based position of the first character that differs, or 0 for equal
        ' strings. If one string is a prefix of the other, the result is the shorter length plus
        ' one. For example "abc" and "abd" give 3, and "ab" and "abc" give 3.
        Dim chi, lenval1, lenval2 As Integer
        chi = 0 : lenval1 = Len(val1) : lenval2 = Len(val2)
        Dim mc As CompareMethod
        If match_case Then mc = CompareMethod.Binary Else mc = CompareMethod.Text

        For i = 1 To minL(lenval1, lenval2)
            ' StrComp returns a nonzero value for differing characters, and If treats that as
            ' True. match_case False uses text comparison, so "A" and "a" count as equal.
            If StrComp(Mid(val1, i, 1), Mid(val2, i, 1), mc) Then chi = i : GoTo outx
        Next
        If lenval1 > lenval2 Then chi = lenval2 + 1
        If lenval1 < lenval2 Then chi = lenval1 + 1

outx:
        Return chi
    End Function

    'Save settings
    Function datacomp_save_settings() As String
        ' Writes the current options as the string that datacomp_set_options can read back.
        Return datacomp_options.To_String(False)
    End Function

    'Summary: This function handles the table-list compare
    'Parms: aqtdbobj1, aqtdbobj2 - aqt database objects for the two table lists
    'fn - filename for writing schema compare report to (batch mode)
    'xg is grid control for tablist compare.
    Public Sub do_tablist_compare(ByRef aqtdbobj1 As AQTDatabase, ByRef query1 As String, ByRef schema1 As String, ByRef filt As String, _
            ByRef aqtdbobj2 As AQTDatabase, ByRef query2 As String, ByRef schema2 As String, ByRef dbname2 As String, _
            ByRef compcols As Boolean, ByRef compbycol As Boolean, _
            ByRef ca As Button, ByRef stat As ToolStripStatusLabel, _
            ByRef bat_mode As Boolean, ByRef fn As String, ByRef frepl As Boolean, ByRef reportall As Boolean, _
            ByRef xg As GridControl)
        ' Merges two table lists sorted by name. The SQL for each list is built, both lists are
        ' fetched (from the ODBC catalog or by query) and sorted. Names are then paired without
        ' regard to case, and for each pair a row goes to the grid or a line to the batch file,
        ' with optional column detail from do_tables_compare_Net.
        Dim matchrow As Integer         'Number of rows added to grid
        Dim l As Short
        Dim execute1read, execute2read, addrow1, addrow2 As Boolean
        Dim tablist1, tablist2, tab1, tab2, num_columns1, num_columns2 As String
        Dim end1, end2 As Boolean
        Dim statusline, outvaltemp2 As String
        Dim procok, chk_cols1, filter_needed, chk_cols2 As Boolean
        Dim schema_prefix2, schema_prefix1, tabname12 As String
        Dim fnum As Short       'Used for file i/o handle for compare filename
        Dim currrow, numdiff As Integer
        Dim sn, outvaltemp As String
        Dim listcols1, listcols2 As Short
        Dim is_ok, compare_material_view_as_normal_table As Boolean
        Dim querytype1, querytype2 As String
        Dim matchct As Short
        Dim is_diff As Boolean
        Dim args2(4) As Short       'Colours for the grid cells
        On Error GoTo err
        matchrow = 0 : l = 0
        addrow1 = False : addrow2 = False
        Dim tablist1_col, tablist2_col As Collection
        Dim tablist1_ct, tablist2_ct As Integer
        Dim compmatrow As Xceed.Grid.DataRow
        Dim outvalx As String = ""

        'Init
        tablist1 = "" : tablist2 = "" : outvaltemp = "" : tab1 = "" : tab2 = "" : num_columns1 = "" : num_columns2 = ""
        end1 = False : end2 = False : statusline = "" : outvaltemp2 = ""
        procok = False : chk_cols1 = False : chk_cols2 = False
        schema_prefix1 = "" : schema_prefix2 = "" : tabname12 = ""
        fnum = 0 : currrow = 0 : numdiff = 0 : sn = ""
        listcols1 = 0 : listcols2 = 0
        is_ok = False : compare_material_view_as_normal_table = False
        querytype1 = "" : querytype2 = "" : matchct = 0 : is_diff = False
        init_array_int(args2)
        tablist1_col = Nothing : tablist2_col = Nothing
        tablist1_ct = 0 : tablist2_ct = 0
        execute1read = True : execute2read = True

        errmsg = ""
        ' Any non-empty filter text turns filtering on; the special value "Filter objects" is
        ' excluded further down.
        filter_needed = Len(filt) > 0
        abort = False
        schema1 = Trim(schema1) : schema2 = Trim(schema2)

        If xg IsNot Nothing Then
            xg.DataRows.Clear()
            xg.Visible = False
        End If

        ' In batch mode a report file is required. It is opened through a FreeFile handle, either
        ' overwriting it (frepl) or appending to it.
        If bat_mode Then
            If Len(fn) = 0 Then
                errmsg = "Batch file not specified"
                procok = False
                GoTo outx
            End If
            fnum = FreeFile()
            If frepl Then
                FileOpen(fnum, fn, OpenMode.Output)
            Else
                FileOpen(fnum, fn, OpenMode.Append)
            End If
        End If

        'GET SQL FOR TABLE-LIST 1 AND 2
        tablist1 = get_tablist_sql(aqtdbobj1, query1, listcols1, querytype1)
        tablist2 = get_tablist_sql(aqtdbobj2, query2, listcols2, querytype2)

        'Use the second database name in the query
        If dbname2 <> "" Then tablist2 = change_sql_database(aqtdbobj2, tablist2, dbname2, "")

        'If using odbc or custom SQL then get the table list from ODBC
        If aqtdbobj1.useodbc Or querytype1 = "O" Or tablist1 = "" Then
            chk_cols1 = True
        End If
        If aqtdbobj2.useodbc Or querytype2 = "O" Or tablist2 = "" Then
            chk_cols2 = True
        End If

        If Len(aqtdbobj1.dbms_owner) > 0 Then schema_prefix1 = "Schema " & schema1 & " in "
        ' Only the second database is tested for Nothing here, but aqtdbobj2 is used without a
        ' test throughout the rest of the method.
        If aqtdbobj2 IsNot Nothing AndAlso Len(aqtdbobj2.dbms_owner) > 0 Then schema_prefix2 = "Schema " & schema2 & " in "

        If bat_mode Then
            statusline = New String("-", 60)
            PrintLine(fnum, statusline)
            statusline = "Comparing: " & query1 & " in " & schema_prefix1 & "database " & aqtdbobj1.name
            PrintLine(fnum, statusline)
            statusline = "To: " & query2 & " in " & schema_prefix2 & "database " & aqtdbobj2.name
            PrintLine(fnum, statusline)
            statusline = "Compare columns details: " & IIf(compcols, "Yes", "No")
            PrintLine(fnum, statusline)
            If compcols Then
                statusline = "Compare columns by: " & IIf(compbycol, "Column number", "Column name")
                PrintLine(fnum, statusline)
            End If
            statusline = "Run at " & Now()
            PrintLine(fnum, statusline)
            statusline = New String("-", 60)
            PrintLine(fnum, statusline)
            statusline = "Table" & vbTab & "Cols1" & vbTab & "Cols2" & vbTab & "Difference"
            PrintLine(fnum, statusline)
            statusline = New String("-", 60)
            PrintLine(fnum, statusline)
        End If

        ' Database types "H" and "4" need their system queries adjusted before they run; type "4"
        ' only when its system naming convention option is set.
        If aqtdbobj1.aqt_type = "H" Then tablist1 = amend_sqlmx_system_query(aqtdbobj1, tablist1)
        If aqtdbobj2.aqt_type = "H" Then tablist2 = amend_sqlmx_system_query(aqtdbobj2, tablist2)
        If aqtdbobj1.aqt_type = "4" Then
            If opt.as400_sys_naming_convention(aqtdbobj1) Then
                tablist1 = amend_db2400_system_query(tablist1)
            End If
        End If
        If aqtdbobj2.aqt_type = "4" Then
            If opt.as400_sys_naming_convention(aqtdbobj2) Then
                tablist2 = amend_db2400_system_query(tablist2)
            End If
        End If

        sn = "Fetching table-list...."
        If stat IsNot Nothing Then stat.Text = sn
        If dbug Then mod_trace("do_tablist_compare", sn)
        ' The module-level batchmode flag, not the bat_mode parameter, decides whether the wait
        ' cursor is shown and whether the cancel button is enabled.
        If Not batchmode Then
            Cursor.Current = Cursors.WaitCursor
            If ca IsNot Nothing Then ca.Enabled = True
        End If
        DoEvents()

        'GET DATA FOR TABLE-LIST 1 AND 2
        'FIRST TABLE-LIST 1
        If chk_cols1 Then   'Use Get_ODBC_Tables
            If Len(aqtdbobj1.dbms_owner) > 0 Then
                sn = schema1
            Else : sn = ""
            End If
            tablist1_col = GetODBCTables_coll(aqtdbobj1, "TABLE,VIEW,ALIAS,SYNONYM", sn, procok)
        Else   'Use regular SQL SELECT from ADM
            ' The schema becomes parameter 1. If the database or its group does not use
            ' parameters, replace_parms puts the value straight into the SQL text.
            sql_parms_value(1) = schema1
            compare_material_view_as_normal_table = aqtdbobj1.aqt_type = "M"
            If opt.useparms(aqtdbobj1) = False Or aqtdbobj1.db_group.useparms = False Then
                tablist1 = replace_parms(tablist1, sql_parms_value, 3, False)
            End If
            tablist1_col = get_data_into_collection(aqtdbobj1, tablist1, DLIM, stat, ca, procok, True)
            ' The error text from the fetch is kept so that it can appear in the failure message
            ' and be shown when the list runs out.
            outvalx = errmsg
        End If
        If Not procok Then
            errmsg = "Error getting table-list for schema " & schema1 & " for database " & aqtdbobj1.name & ": " & outvalx
            GoTo outx
        End If
        is_ok = True

        'NOW TABLE-LIST 2
        If chk_cols2 Then   'Use Get_ODBC_Tables
            If Len(aqtdbobj2.dbms_owner) > 0 Then
                sn = schema2
            Else : sn = ""
            End If
            tablist2_col = GetODBCTables_coll(aqtdbobj2, "TABLE,VIEW,ALIAS,SYNONYM", sn, procok)
            outvalx = errmsg
        Else   'Use regular SQL SELECT from ADM
            sql_parms_value(1) = schema2
            compare_material_view_as_normal_table = aqtdbobj2.aqt_type = "M"
            If opt.useparms(aqtdbobj2) = False Or aqtdbobj2.db_group.useparms = False Then
                tablist2 = replace_parms(tablist2, sql_parms_value, 3, False)
            End If
            tablist2_col = get_data_into_collection(aqtdbobj2, tablist2, DLIM, stat, ca, procok, True)
            outvalx = errmsg
        End If
        If Not procok Then
            errmsg = "Error getting table-list for schema " & schema2 & " for database " & aqtdbobj2.name & ": " & outvalx
            GoTo outx
        End If
        is_ok = True

        'Sort tables
        tablist1_col = collection_sort(tablist1_col, True)
        tablist2_col = collection_sort(tablist2_col, True)

        If Not bat_mode Then
            For l = 0 To 4
                setgridcolor_xg(xg, 1, l, 0)
                args2(l) = 0
            Next
        End If

        'LOOP THRU BOTH TABLE LISTS
        Do While True
            If abort Then GoTo outx
            If execute1read Then
                tablist1_ct += 1
                end1 = tablist1_ct > tablist1_col.Count
                If Not end1 Then
                    sn = tablist1_col(tablist1_ct)
                    ' Each entry is split at a tab into the table name and, for two-column lists,
                    ' a column count. With one-column lists num_columns stays "", so equal table
                    ' names give "OK (*)" when column detail is off.
                    split_two(sn, vbTab, tab1, outvaltemp, True)
                    tabname12 = tab1
                    If listcols1 = 2 Then num_columns1 = Val(outvaltemp)
                Else
                    ' When a list runs out, any error saved from fetching it is shown to the user.
                    If outvalx <> "" Then err_msg(outvalx)
                End If
            End If
            If execute2read Then
                tablist2_ct += 1
                end2 = tablist2_ct > tablist2_col.Count
                If Not end2 Then
                    sn = tablist2_col(tablist2_ct)
                    split_two(sn, vbTab, tab2, outvaltemp, True)
                    tabname12 = tab2
                    If listcols2 = 2 Then num_columns2 = Val(outvaltemp)
                Else
                    If outvalx <> "" Then err_msg(outvalx)
                End If
            End If

            If Not batchmode Then Cursor.Current = Cursors.WaitCursor

            'exit when done
            If end1 And end2 Then Exit Do

            execute1read = False : execute2read = False
            is_diff = False
            ' statusline is padded to 100 characters so that Mid can write the column counts at
            ' positions 50 and 58.
            statusline = tabname12 & Space(100)

            For l = 0 To 4
                args2(l) = 0
            Next
            ' Text comparison ignores case, so "ORDERS" and "Orders" pair up. With "A" against
            ' "B", only the list 1 entry "A" gets a row and list 2 keeps "B" for the next pass.
            matchct = StrComp(tab1, tab2, CompareMethod.Text)
            If end1 Then                    'no more tables in 1
                addrow2 = True
                addrow1 = False
            Else
                If end2 Then                    'no more tables in 2
                    addrow1 = True
                    addrow2 = False
                Else
                    If matchct < 0 Then                    'lower key is tablist1
                        addrow1 = True : addrow2 = False
                    Else
                        If matchct > 0 Then
                            addrow2 = True : addrow1 = False
                        Else
                            addrow1 = True : addrow2 = True
                        End If
                    End If
                End If
            End If

            If addrow1 Then
                execute1read = True
            End If
            If addrow2 Then
                execute2read = True
            End If

            'if filtering objects ensure only entries matching the filter are included from both sides
            If filter_needed And filt <> "Filter objects" Then
                If Not match_filter(tab1, filt) Then
                    addrow1 = False : execute1read = True
                End If
                If Not match_filter(tab2, filt) Then
                    addrow2 = False : execute2read = True
                End If
            End If

            If Not addrow1 And Not addrow2 Then
            Else
                currrow += 1
                tabname12 = tab1
                ' args2 holds one colour code per grid cell (0 to 4): 1 marks a cell red, 2 lime
                ' and 0 leaves it. They are applied after the row is added.
                If addrow1 And Not addrow2 Then
                    outvaltemp2 = "Table not in Schema2"
                    is_diff = True : args2(0) = 1
                    Mid(statusline, 50) = num_columns1
                End If
                If addrow2 And Not addrow1 Then
                    tabname12 = tab2
                    outvaltemp2 = "Table not in Schema1"
                    is_diff = True : args2(2) = 1
                    Mid(statusline, 58) = num_columns2
                End If

                If addrow1 And addrow2 Then
                    If compcols Then 'need to compare the columns of the two tables
                        ' The column detail compare is called with no grid, so it returns "OK" or
                        ' text listing the differences, which becomes the status cell.
                        outvaltemp2 = do_tables_compare_Net(aqtdbobj1, schema1, aqtdbobj2, schema2, tab1, tab2, dbname2, compbycol, Nothing, ca, stat, bat_mode, fn)
                        ' The column counts are compared as strings, so a difference in the counts
                        ' marks both count cells red even when the detail compare said "OK".
                        If outvaltemp2 <> "OK" Then args2(4) = 1 : is_diff = True Else args2(4) = 2
                        If num_columns1 <> num_columns2 Then
                            is_diff = True : args2(1) = 1 : args2(3) = 1
                        End If
                    Else            'Don't compare columns
                        If num_columns1 <> num_columns2 Then
                            outvaltemp2 = "Different number of columns"
                            is_diff = True : args2(1) = 1 : args2(3) = 1
                        Else
                            outvaltemp2 = "OK (*)"
                            args2(4) = 2
                        End If
                    End If
                End If

                'Write to grid or file
                If reportall Or is_diff Then
                    If bat_mode Then
                        statusline = tabname12 & vbTab & num_columns1 & vbTab & num_columns2 & vbTab & outvaltemp2
                        PrintLine(fnum, statusline)
                    Else
                        matchrow += 1

                        compmatrow = xg.DataRows.AddNew()
                        If addrow1 Then compmatrow.Cells(0).Value = tab1 : compmatrow.Cells(1).Value = num_columns1
                        If addrow2 Then compmatrow.Cells(2).Value = tab2 : compmatrow.Cells(3).Value = num_columns2
                        compmatrow.Cells(4).Value = outvaltemp2
                        For l = 0 To 4
                            If args2(l) > 0 Then
                                setgridcolor_xg(xg, matchrow - 1, l, args2(l))
                            End If
                        Next
                        If addrow1 And Not addrow2 Then
                            ca.Enabled = True
                        End If
                        compmatrow.EndEdit()
                        compmatrow = Nothing
                        Application.DoEvents()
                    End If
                    ' Rows whose status does not begin with "OK" are counted as differences; "OK
                    ' (*)" counts as a match.
                    If Left(outvaltemp2, 2) <> "OK" Then numdiff += 1
                End If
            End If
        Loop

outx:
        ' The summary gives the number of table rows written or skipped by the filter (currrow)
        ' and the number of differences.
        If Not batchmode Then Cursor.Current = Cursors.Default
        If xg IsNot Nothing Then xg.Visible = True
        outvaltemp2 = currrow & " tables compared. " & numdiff & " differences found."

        If bat_mode Then
            statusline = New String("-", 60)
            PrintLine(fnum, statusline)
            PrintLine(fnum, outvaltemp2)
            If compcols = False Then
                statusline = "(*) note: column detail has not been compared"
                PrintLine(fnum, statusline)
            End If
            statusline = New String("-", 60)
            PrintLine(fnum, statusline)
            FileClose(fnum)
        Else
            stat.Text = outvaltemp2
            ca.Enabled = False
        End If
        If ca IsNot Nothing Then ca.Enabled = False

        'If bat_mode, display file?
        If bat_mode And Not batchmode Then
            If outvalx = "" Then outvalx = "Schema Compare complete"
            If MsgBox(outvalx & "." & vbCrLf & "Do you wish to view a sample of the file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                show_file(fn, Nothing, False)
            End If
        End If

        Exit Sub
err:
        ' Runtime errors are reported and then go through the normal summary and cleanup at outx.
        err_msg_simple("do_tablist_comp", Err.Description)
        procok = False : GoTo outx
    End Sub

    'Sort the column order by column name
    Sub do_column_sort(ByRef slotno As Short, ByRef order() As Short)
        ' Sorts the index array order(1..n) so that it lists the table's columns in name order,
        ' ignoring case. The columns in tabinfo are not moved. Each pair i < j is swapped when
        ' name(order(i)) sorts after name(order(j)), giving n*(n-1)/2 comparisons; columns "C",
        ' "A", "B" give order 2, 3, 1.
        Dim numcols1 As Short = tabinfo(slotno).cols.Count
        Dim i, j, sav As Short
        Dim numcolsm1 As Short = numcols1 - 1

        For i = 1 To numcolsm1
            For j = i + 1 To numcols1
                With tabinfo(slotno)
                    If StrComp(CType(.cols(order(i)), column_type).Name, CType(.cols(order(j)), column_type).Name, CompareMethod.Text) > 0 Then
                        sav = order(i) : order(i) = order(j) : order(j) = sav
                    End If
                End With
            Next
        Next
    End Sub

    'Reset the column order to the column number order
    Sub do_column_sort_reset(ByRef slotno As Short, ByRef order() As Short, ByRef numrows As Short)
        ' Gives order the identity sequence 1..numrows, for example 1, 2, 3 for numrows 3. A count
        ' of zero leaves the array as it is.
        If numrows = 0 Then Exit Sub
        ReDim order(numrows)
        Dim j As Short
        For j = 1 To numrows
            order(j) = j
        Next
    End Sub

    Function unused_do_tables_compare(ByRef dbnum1 As Short, ByRef schema1 As String, ByRef dbnum2 As Short, ByRef schema2 As String, _
            ByRef tabname1 As String, ByRef tabname2 As String, ByRef dbname2 As String, ByRef compbycol As Boolean, ByRef sg As GridControl, _
            ByRef ca As Button, ByRef stat As ToolStripStatusLabel, ByRef bat_mode As Boolean, ByRef fn As String) As String
        ' Always returns an empty string without using its parameters.
        Return ""
    End Function

    Function do_tables_compare_Net(ByRef aqtdbobj1 As AQTDatabase, ByRef schema1 As String, ByRef aqtdbobj2 As AQTDatabase, ByRef schema2 As String, _
            ByRef tabname1 As String, ByRef tabname2 As String, ByRef dbname2 As String, ByRef compbycol As Boolean, ByRef xg As GridControl, _
            ByRef ca As Button, ByRef stat As ToolStripStatusLabel, ByRef bat_mode As Boolean, ByRef fn As String) As String
        Dim p, p2 As Short
        On Error GoTo err
        Dim cr1, cr2 As Short

        ' get_colinfo loads the column list into a tabinfo slot and returns its number. A result
        ' of 0 or less means no columns were found, and the method then returns a "does not exist"
        ' message.
        cr1 = get_colinfo(aqtdbobj1, "", schema1, tabname1, "", "", "", stat, ca)
        'Use the second database name for table 2
        cr2 = get_colinfo(aqtdbobj2, "", schema2, tabname2, dbname2, "", "", stat, ca)
        Dim nc1, nc2, numall As Short, usev1 As Boolean, sort_seq1(), sort_seq2() As Short

        If cr1 > 0 Then nc1 = tabinfo(cr1).cols.Count Else nc1 = 0
        If cr2 > 0 Then nc2 = tabinfo(cr2).cols.Count Else nc2 = 0
        numall = maxI(nc1, nc2)
        ' With a grid, the method fills one row per column pairing and returns "". Without one, it
        ' returns "OK" or lines naming missing and different columns.
        usev1 = xg IsNot Nothing
        Dim strdiff As String = ""
        If usev1 Then
            stat.Text = ""
        End If
        If nc1 = 0 Then
            Return "Table " & tabname1 & " does not exist in schema " & schema1
        End If
        If nc2 = 0 Then
            Return "Table " & tabname2 & " does not exist in schema " & schema2
        End If

        ' Both index arrays are sized and filled for the larger column count, but only the first
        ' nc1 or nc2 entries are ever used.
        ReDim sort_seq1(numall), sort_seq2(numall)
        do_column_sort_reset(cr1, sort_seq1, numall)
        do_column_sort_reset(cr2, sort_seq2, numall)
        ' When comparing by name, both sides are walked in name order so that matching names line
        ' up. When comparing by column number, the columns are paired by position.
        If Not compbycol Then
            If nc1 > 0 Then
                do_column_sort(cr1, sort_seq1)
            End If
            If nc2 > 0 Then
                do_column_sort(cr2, sort_seq2)
            End If
        End If

        Dim currcol1 As Short = 1, currcol2 As Short = 1
        Dim phdiff, cmn1, cmn2 As String
        strdiff = "" : cmn1 = "" : cmn2 = "" : phdiff = ""
        Dim notdiff As Boolean = True
        Dim obj1_out, obj2_out, is_ok As Boolean
        Dim abc As Short
        Dim t1, t2 As String
        Dim cf1, cf2 As column_type
        ' Each pass uses up at least one column from one side, so nc1 + nc2 passes (at most numall
        ' * 2) are enough.
        For i = 1 To numall * 2

            obj1_out = currcol1 <= nc1 : obj2_out = currcol2 <= nc2
            If Not obj1_out And Not obj2_out Then
                Exit For
            End If

            If obj1_out Then p = sort_seq1(currcol1)
            If obj2_out Then p2 = sort_seq2(currcol2)
            ' When one side is used up, its p or p2 keeps its last value. That side's cf is read
            ' but not used, because its obj flag is False.
            cf1 = tabinfo(cr1).cols(p) : cf2 = tabinfo(cr2).cols(p2)

            'When comparing by name, a lower name means the column is missing from the other table
            If obj1_out And obj2_out And compbycol = False Then
                abc = StrComp(cf1.Name, cf2.Name, CompareMethod.Text)
                If abc > 0 Then
                    obj1_out = False
                ElseIf abc < 0 Then
                    obj2_out = False
                End If
            End If

            If usev1 Then
                ' The grid gets one row per pass and row i-1 is filled, so the grid is expected to
                ' start empty.
                xg.DataRows.AddNew().EndEdit()
                If obj1_out Then
                    With xg.DataRows(i - 1)
                        .Cells(0).Value = cf1.Name.ToString
                        .Cells(1).Value = cf1.type.ToString
                        .Cells(2).Value = cf1.len_Renamed.ToString
                        ' A database null scale and a scale of "0" both display as blank.
                        .Cells(3).Value = IIf(IsDBNull(cf1.dscale), "", cf1.dscale).ToString
                        If .Cells(3).Value = "0" Then .Cells(3).Value = ""
                        .Cells(4).Value = cf1.nulls.ToString
                    End With
                Else
                    With xg.DataRows(i - 1)
                        .Cells(0).Value = "" : .Cells(1).Value = "" : .Cells(2).Value = ""
                        .Cells(3).Value = "" : .Cells(4).Value = ""
                    End With
                End If
                If obj2_out Then
                    With xg.DataRows(i - 1)
                        .Cells(5).Value = cf2.Name.ToString
                        .Cells(6).Value = cf2.type.ToString
                        .Cells(7).Value = cf2.len_Renamed.ToString
                        .Cells(8).Value = IIf(IsDBNull(cf2.dscale), "", cf2.dscale).ToString
                        If .Cells(8).Value = "0" Then .Cells(8).Value = ""
                        .Cells(9).Value = cf2.nulls.ToString
                    End With
                Else
                    With xg.DataRows(i - 1)
                        .Cells(5).Value = "" : .Cells(6).Value = "" : .Cells(7).Value = ""
                        .Cells(8).Value = "" : .Cells(9).Value = ""
                    End With
                End If
                xg.DataRows(i - 1).Cells(10).Value = ""   'Set blank for status column
            End If

            'COMPARE COLUMNS AND TYPES
            strdiff = ""
            If Not obj1_out Then    'Col not on tab 1
                strdiff = "Not in Tab1"
                cmn2 = cmn2 & cf2.Name & ", "
                If usev1 Then setgridcolor_xg(xg, i - 1, 5, 1)
                notdiff = False
            Else
                If Not obj2_out Then    'Col not on tab 2
                    cmn1 = cmn1 & cf1.Name & ", "
                    strdiff = "Not in Tab2"
                    If usev1 Then setgridcolor_xg(xg, i - 1, 0, 1)
                    notdiff = False
                Else  'Column on both tables
                    ' Types are trimmed and upper-cased so that compare_type and compare_len see
                    ' one form.
                    t1 = UCase(Trim(cf1.type)) : t2 = UCase(Trim(cf2.type))
                    is_ok = False
                    'Name
                    If StrComp(Trim(cf1.Name), Trim(cf2.Name), CompareMethod.Text) <> 0 Then
                        strdiff = "name,"
                        is_ok = True
                    End If
                    If usev1 And is_ok Then
                        setgridcolor_xg(xg, i - 1, 0, 1) : setgridcolor_xg(xg, i - 1, 5, 1) : is_ok = False
                    End If

                    ' compare_type treats any TIMES..., CHAR... or VARCH... type as its base name.
                    ' VARCHAR2 against VARCHAR, or CHARACTER against CHAR, is therefore not
                    ' reported as a type difference.
                    If compare_type(t1) <> compare_type(t2) Then strdiff = strdiff & "type," : is_ok = True
                    If usev1 And is_ok Then
                        setgridcolor_xg(xg, i - 1, 1, 1) : setgridcolor_xg(xg, i - 1, 6, 1) : is_ok = False
                    End If

                    ' compare_len returns 0 for DATE and TIME types, so their declared lengths are
                    ' never compared.
                    If compare_len(t1, cf1.len_Renamed) <> compare_len(t2, cf2.len_Renamed) Then
                        strdiff = strdiff & "len,"
                        is_ok = True
                    End If
                    If usev1 And is_ok Then
                        setgridcolor_xg(xg, i - 1, 2, 1) : setgridcolor_xg(xg, i - 1, 7, 1) : is_ok = False
                    End If

                    If cf1.dscale <> cf2.dscale Then
                        strdiff = strdiff & "scale, " : is_ok = True
                    End If
                    If usev1 And is_ok Then
                        setgridcolor_xg(xg, i - 1, 3, 1) : setgridcolor_xg(xg, i - 1, 8, 1) : is_ok = False
                    End If

                    If cf1.nulls <> cf2.nulls Then strdiff = strdiff & "nulls," : is_ok = True

                    If usev1 And is_ok Then
                        setgridcolor_xg(xg, i - 1, 4, 1) : setgridcolor_xg(xg, i - 1, 9, 1) : is_ok = False
                    End If

                    ' Removes the trailing comma, for example "type,len," becomes "type,len". The
                    ' scale entry ends in ", " and is cut down by Trim before this.
                    strdiff = remove_last_char(Trim(strdiff), ",")

                    If Not usev1 And Len(strdiff) > 0 Then
                        ' Without a grid, differing columns are named by their table 1 name in
                        ' by-name mode and by their position ("Column n") in by-number mode.
                        If Not compbycol Then
                            phdiff = phdiff & cf1.Name & ", "
                        Else
                            phdiff = phdiff & "Column " & p & ", "
                        End If
                    End If
                End If
            End If

            If usev1 Then
                ' Status cell: "OK" in lime. Otherwise the cell is left white with the list of
                ' differences, and the table is marked as different.
                If Len(strdiff) = 0 Then strdiff = "OK" : setgridcolor_xg(xg, i - 1, 10, 2) Else setgridcolor_xg(xg, i - 1, 10, 0) : notdiff = False
                xg.DataRows(i - 1).Cells(10).Value = strdiff   'Set status column entry
            End If

            If obj1_out Then currcol1 += 1
            If obj2_out Then currcol2 += 1
            ' Stops once neither side had a column this pass.
            If Not obj1_out And Not obj2_out Then Exit For 'if both fin then exit loop
        Next

ret:
        ' Grid mode reports to the status label and beeps on a difference. The error handler also
        ' comes back here.
        If usev1 Then
            If notdiff = False Then    'TABLES ARE DIFFERENT
                Beep() : stat.Text = "Tables are different"
            Else
                If tabname1 = tabname2 Then
                    stat.Text = "Table " & tabname1 & " compares OK"
                Else
                    stat.Text = "Table " & tabname1 & " compares OK to " & tabname2
                End If
            End If
            Cursor.Current = Cursors.Default
        Else
            strdiff = ""
            'Build the difference text for the status report
            If cmn1 <> "" Then strdiff = "Cols not in Table2: " & remove_last_char(Trim(cmn1), ",")
            If cmn2 <> "" Then strdiff = IIf(strdiff <> "", strdiff & vbCrLf, "") & "Cols not in Table1: " & remove_last_char(Trim(cmn2), ",")
            If phdiff <> "" Then strdiff = IIf(strdiff <> "", strdiff & vbCrLf, "") & "Cols different: " & remove_last_char(Trim(phdiff), ",")

            If Len(strdiff) > 0 Then
                Return strdiff
            Else
                Return "OK"
            End If
        End If
        Return ""
err:
        err_msg_simple("do_compare", Err.Description)
        GoTo ret
    End Function

    Private Function compare_type(ByRef t As String) As String
        ' Case-insensitive prefix matching turns any type beginning with TIMES, CHAR or VARCH into
        ' TIMESTAMP, CHAR or VARCHAR; other types come back unchanged.
        If StrComp(Left(t, 5), "TIMES", CompareMethod.Text) = 0 Then
            Return "TIMESTAMP"
        ElseIf StrComp(Left(t, 4), "CHAR", CompareMethod.Text) = 0 Then
            Return "CHAR"
        ElseIf StrComp(Left(t, 5), "VARCH", CompareMethod.Text) = 0 Then
            Return "VARCHAR"
        Else : Return t
        End If
    End Function


    Private Function compare_gen_sql_changes(ByVal fw() As StreamWriter, _
            ByVal gen_delete As Boolean, ByVal gen_update As Boolean, _
            ByVal gen_insert As Boolean, ByVal insert_col_list() As String, _
            ByVal sqldata1() As String, ByVal sqldata2() As String, _
            ByVal num_pkcols As Short, ByVal pkcols(,) As Short, ByVal db() As AQTDatabase, ByVal slotno() As Short, _
            ByVal numcols As Short, ByVal compcols(,) As Short, _
            ByVal num_results_cols1 As Short, ByVal num_results_cols2 As Short, _
            ByVal diffcol() As Boolean, ByVal delim() As String, ByVal dr As Xceed.Grid.DataRow) As String
        'Create the DELETE, UPDATE and INSERT statements for one row and write them to the script files
        Dim tab_ct As Integer
        ' Builds the DELETE, INSERT and UPDATE text for one row of the target table and writes
        ' each statement. tab_ct selects the target: gen_sql_flag 1 changes table 1 using values
        ' from table 2, and 2 does the reverse. Returns "" or an error message.
        Dim out_delstr, out_str, out_updvals As String
        Dim i2, i, currkey, key1, key2, colno As Integer
        Dim out_collist, out_value As String
        Dim bound_parm_no As Long
        Dim out_qualname, out_sql As String
        Dim out_bound_value(3) As String
        On Error GoTo err3
        compare_gen_sql_changes = ""
        out_updvals = ""
        i2 = 0
        out_delstr = ""
        out_sql = ""
        For i = 0 To 3
            out_bound_value(i) = ""
        Next
        out_collist = ""
        ' gen_sql_flag values other than 1 and 2 leave tab_ct at 0.
        Select Case datacomp_options.gen_sql_flag
            Case 1 : tab_ct = 0
            Case 2 : tab_ct = 1
        End Select

        Dim colattr As column_type
        'Build the where clause from the key columns
        If gen_delete Or gen_update Then
            For i = 1 To num_pkcols
                currkey = pkcols(tab_ct, i)
                If tab_ct = 0 Then
                    out_str = sqldata1(currkey)
                Else
                    out_str = sqldata2(currkey)
                End If
                colattr = CType(tabinfo(slotno(tab_ct)).cols(currkey), column_type)
                out_str = format_col_name(db(tab_ct), colattr.Name, False, False) & "=" & format_literal_string(db(tab_ct), out_str, colattr.type, True, True, False)
                out_delstr = concat(out_delstr, out_str, " and ")
            Next
        End If

        If gen_delete Then
            ' In separate-file mode the delete is also kept for file 3; each statement kind has
            ' its own counter.
            out_sql = "delete from " & datacomp_options.table(tab_ct) & " where " & out_delstr
            If datacomp_options.gen_sepfiles Then out_bound_value(3) = out_sql
            datacomp_options.num_script_statementsD += 1
        End If

        Dim cut_len As Integer
        If gen_insert Then
            ' The column list is built once for each target and cached in insert_col_list, which
            ' the caller keeps between rows. Only columns mapped on both sides are included.
            If insert_col_list(tab_ct) = "" Then
                'Construct insert column list
                For i = 1 To numcols
                    colno = compcols(tab_ct, i)
                    If colno > 0 And compcols(0, i) > 0 And compcols(1, i) > 0 Then
                        colattr = CType(tabinfo(slotno(tab_ct)).cols(colno), column_type)
                        out_qualname = format_col_name(db(tab_ct), colattr.Name, False, False)
                        out_collist = concat(out_collist, out_qualname, ", ")
                    End If
                Next
                insert_col_list(tab_ct) = out_collist
            End If

            out_str = "" : bound_parm_no = 1
            For i = 1 To numcols
                key1 = compcols(0, i) : key2 = compcols(1, i)
                out_value = "" : colno = 0
                ' Columns missing on either side are skipped, so the values match the cached
                ' column list.
                If key1 = 0 Or key2 = 0 Then Continue For
                If tab_ct = 0 Then
                    ' The values come from the source side (table 2 when changing table 1). A key
                    ' beyond the number of fetched result columns leaves the value empty.
                    If Not key2 > num_results_cols2 Then
                        out_value = sqldata2(key2)
                        colno = key1
                    End If
                Else
                    If Not key1 > num_results_cols1 Then
                        out_value = sqldata1(key1)
                        colno = key2
                    End If
                End If
                ' A value stored in a file goes in as a "?" parameter marker. Its parameter text
                ' comes from parm_text and is put before the statement. i2 numbers these
                ' parameters within this call.
                If isaqtfile(out_value) Then
                    i2 += 1
                    Dim tempnum As Short = CShort(i2)
                    Dim tempbyte As String = "", temptext As String = ""
                    Dim parmtxt As String = parm_text(tempnum, out_value, tempbyte, temptext)
                    i2 = tempnum
                    out_updvals = concat(out_updvals, parmtxt, vbCrLf)
                    out_value = "?"
                Else
                    colattr = CType(tabinfo(slotno(tab_ct)).cols(colno), column_type)
                    ' A missing value becomes the keyword NULL; any other value is formatted as a
                    ' literal of the target column's type.
                    If out_value Is Nothing Then
                        out_value = "NULL"
                    Else
                        out_value = format_literal_string(db(tab_ct), out_value, colattr.type, True, True, False)
                    End If
                End If
                If Len(out_str) > 0 Then out_value = ", " & out_value
                addstring(out_str, out_value, bound_parm_no)
            Next

            ' bound_parm_no starting at 1 means nothing was added, so the value list is empty.
            ' Otherwise the first bound_parm_no - 1 characters of out_str are kept.
            If bound_parm_no > 1 Then
                out_str = Left(out_str, bound_parm_no - 1)
            Else
                out_str = ""
            End If

            out_sql = "insert into " & datacomp_options.table(tab_ct) & _
                " (" & insert_col_list(tab_ct) & ") values(" & out_str & ")"
            If Len(out_updvals) > 0 Then
                out_sql = out_updvals & vbCrLf & out_sql
            End If

            If datacomp_options.gen_sepfiles Then out_bound_value(2) = out_sql

            datacomp_options.num_script_statementsI += 1
        End If

        'Create the update statement
        If gen_update Then
            out_str = "" : bound_parm_no = 1
            For i = 1 To numcols
                ' Only columns flagged by compare_row go into SET, each as column = source value,
                ' with the same file-parameter and NULL rules as the insert.
                If diffcol(i) Then
                    key1 = compcols(0, i) : key2 = compcols(1, i)
                    If tab_ct = 0 Then
                        out_value = sqldata2(key2) : colno = key1
                    Else
                        out_value = sqldata1(key1) : colno = key2
                    End If
                    colattr = CType(tabinfo(slotno(tab_ct)).cols(colno), column_type)
                    If isaqtfile(out_value) Then
                        i2 += 1
                        Dim tempnum As Short = CShort(i2)
                        Dim tempbyte As String = "", temptext As String = ""
                        Dim parmtxt As String = parm_text(tempnum, out_value, tempbyte, temptext)
                        i2 = tempnum
                        out_updvals = concat(out_updvals, parmtxt, vbCrLf)
                        out_value = "?"
                    Else
                        If out_value Is Nothing Then
                            out_value = "NULL"
                        Else
                            out_value = format_literal_string(db(tab_ct), out_value, colattr.type, True, True, False)
                        End If
                    End If
                    out_value = format_col_name(db(tab_ct), colattr.Name, False, False) & "=" & out_value
                    If Len(out_str) > 0 Then out_value = ", " & out_value
                    addstring(out_str, out_value, bound_parm_no)
                End If
            Next
            If bound_parm_no > 1 Then
                out_str = Left(out_str, bound_parm_no - 1)
            Else
                out_str = ""
            End If

            out_sql = "update " & datacomp_options.table(tab_ct) & " set " & out_str & " where " & out_delstr

            If Len(out_updvals) > 0 Then
                out_sql = out_updvals & vbCrLf & out_sql
            End If

            If datacomp_options.gen_sepfiles Then
                out_bound_value(1) = out_sql
            End If

            datacomp_options.num_script_statementsU += 1
        End If

        ' Only the last statement built is written (update, else insert, else delete). Since
        ' compare_row sets one flag per row, at most one statement is built here.
        If out_sql <> "" Then
            ' The line limit leaves room for the delimiter, for example 71 characters with ";".
            ' Long statements are split only when gen72 is set.
            cut_len = 72 - Len(delim(tab_ct))
            datacomp_options.num_script_statements += 1
            If datacomp_options.gen72 Then
                out_sql = split_to_len_simple(out_sql, cut_len)
            End If
            out_sql = out_sql & delim(tab_ct)
            out_str = ""

            'Write to the combined script file unless only separate files are wanted
            If Not (datacomp_options.gen_sepfiles And datacomp_options.gen_sepfiles_only) Then
                datacomp_options.num_script_statementsA += 1
                out_str = compare_write_to_scriptfile(fw, 0, out_sql)
            End If
            If out_str <> "" Then GoTo write_error
            If datacomp_options.gen_sepfiles Then
                For i = 1 To 3
                    If out_bound_value(i) <> "" Then
                        If datacomp_options.gen72 Then
                            out_bound_value(i) = split_to_len_simple(out_bound_value(i), cut_len)
                        End If
                        out_bound_value(i) = out_bound_value(i) & delim(tab_ct)
                        out_str = compare_write_to_scriptfile(fw, i, out_bound_value(i))
                        If out_str <> "" Then GoTo write_error
                    End If
                Next i
            End If
        End If

        'If we are running this in the grid, keep the statements with the row
        If dr IsNot Nothing Then
            ' Several statements for one grid row are kept in its Tag, separated by ChrW(1), for
            ' example the delete and then the insert of an update written as delete plus insert.
            If dr.Tag Is Nothing Then
                dr.Tag = out_sql
            Else : dr.Tag = dr.Tag & ChrW(1) & out_sql
            End If
        End If

        Exit Function
err3:
        ' Runtime errors while building statements return an "Error generating" message. Write
        ' failures go to write_error and return an "Error writing" message.
        compare_gen_sql_changes = "Error generating change data " & Err.Description
        err_msg_simple("compare_data_sql", Err())
        Exit Function
write_error:
        compare_gen_sql_changes = "Error writing change data " & out_str
        err_msg_simple("write_script", Err(), out_str)
    End Function

    Private Function compare_write_to_scriptfile(ByVal fw() As StreamWriter, ByVal index As Integer, ByVal outline As String) As String
        ' A script file is opened when it is first written to. In append mode, if the file already
        ' has content, a blank line is written before the first new statement.
        If fw(index) Is Nothing Then
            Dim outvalx As String
            Dim fn As String = datacomp_options.actual_gen_filename(index)
            outvalx = file_open(fw(index), fn, datacomp_options.appendmode, opt.do_unicode.value)
            If outvalx <> "" Then
                err_msg_simple("comp_write_script", Err, outvalx)
                Return outvalx
            End If
            If datacomp_options.appendmode And FileLen(fn) > 0 Then
                Dim outresult As String = file_write(fw(index), "")
                If outresult <> "" Then Return outresult
            End If
        End If
        ' file_write returns "" on success; its result is passed back so the caller can stop on an
        ' error.
        Return file_write(fw(index), outline)
    End Function

    'diffcol is a boolean array, dimensioned to number of columns in the selected comparison
    'that contains true/false.
    'ignore_diff_in_tstamp_scale: compare timestamps only up to the shorter of the two lengths
    Sub compare_row(ByVal out1 As Boolean, ByVal out2 As Boolean, _
            ByVal sqldata1() As String, ByVal sqldata2() As String, ByVal numcols As Short, _
            ByVal compcols(,) As Short, ByVal slotno() As Short, _
            ByVal compare_type As Short, ByRef diffcol() As Boolean, _
            ByRef diff As String, ByRef diff2 As String, ByRef rowstatus As String, _
            ByRef gen_insert As Boolean, ByRef gen_delete As Boolean, ByRef gen_update As Boolean, _
            ByVal ignore_diff_in_tstamp_scale As Boolean)
        ' rowstatus: "none" if the row is in neither table, "tab1" or "tab2" if it is only in that
        ' table, "notok" if any column differs, otherwise "ok". diff keeps its previous value for
        ' matching rows; compare_data_two_pass uses diff only when the status is not "ok".
        diff2 = ""
        rowstatus = "ok" : gen_insert = False : gen_delete = False : gen_update = False
        If out1 = False And out2 = False Then
            diff = "Row not in either table" : rowstatus = "none"
        End If
        'Present in table 1, but not in table 2
        If out1 = True And out2 = False Then
            diff = "Row not in table 2" : rowstatus = "tab1"
            ' With changes applied to table 1 (flag 1), a row only in table 1 needs a delete. With
            ' flag 2, the same row needs an insert into table 2.
            Select Case datacomp_options.gen_sql_flag
                Case 1 : gen_delete = True
                Case 2 : gen_insert = True
            End Select
        End If
        'Present in table 2, but not in table 1
        If out2 = True And out1 = False Then
            diff = "Row not in table 1" : rowstatus = "tab2"
            Select Case datacomp_options.gen_sql_flag
                Case 1 : gen_insert = True
                Case 2 : gen_delete = True
            End Select
        End If

        Dim out_outqualnameA, out_insvaly As String
        Dim result0, key1, key2, currcol2 As Integer
        Dim fsize As Long
        Dim fileresult As String
        Dim colA As column_type, colB As column_type
        Dim out1_type, out2_type As String
        Dim numdigit1, numdigit2 As Integer

        If out1 = True And out2 = True Then
            result0 = 0
            For currcol2 = 1 To numcols
                key1 = compcols(0, currcol2) : key2 = compcols(1, currcol2)
                ' compcols maps each compared column to its position on each side. A 0 on either
                ' side means the column is not compared.
                If key1 = 0 Or key2 = 0 Then Continue For

                out_outqualnameA = sqldata1(key1) : out_insvaly = sqldata2(key2)
                colA = CType(tabinfo(slotno(0)).cols(key1), column_type)
                colB = CType(tabinfo(slotno(1)).cols(key2), column_type)

                ' When both values are stored in files, the files are compared byte by byte; the
                ' path starts at character 10 of the stored value.
                If isaqtfile(out_outqualnameA) And isaqtfile(out_insvaly) Then
                    out1_type = Mid(out_outqualnameA, 10) : out2_type = Mid(out_insvaly, 10)
                    fileresult = compare_files(out1_type, out2_type, fsize)
                    If fileresult = "" Then result0 = 0 Else result0 = 1
                Else
                    ' Each value is normalised with its own type first and the other side's type
                    ' second, so the "either" and "both" numeric modes give the same answer on
                    ' both sides.
                    out_outqualnameA = compare_val(out_outqualnameA, colA.datatype, colB.datatype, numdigit1, ignore_diff_in_tstamp_scale)
                    out_insvaly = compare_val(out_insvaly, colB.datatype, colA.datatype, numdigit2, ignore_diff_in_tstamp_scale)
                    'If we are ignoring diff in tstamp scale then truncate both values to min length
                    If ignore_diff_in_tstamp_scale And numdigit1 > 18 And numdigit2 > 18 Then
                        Dim mindigit As Integer = minI(numdigit1, numdigit2)
                        out_outqualnameA = Left(out_outqualnameA, mindigit)
                        out_insvaly = Left(out_insvaly, mindigit)
                    End If
                    result0 = StrComp(out_outqualnameA, out_insvaly, compare_type)
                End If
                If result0 <> 0 Then
                    diff = "Rows are different"
                    ' Each differing column adds a line with its table 1 name and both normalised
                    ' values, each shortened by clean_text to 100 characters.
                    diff2 = diff2 & vbCrLf & "column=" & colA.Name & ",value1='" & clean_text(out_outqualnameA, 100) & "',value2='" & clean_text(out_insvaly, 100) & "'"
                    rowstatus = "notok" : diffcol(currcol2) = True
                    ' A row present on both sides needs an update as soon as any column differs
                    ' and statement generation is on.
                    If datacomp_options.gen_sql_flag <> 0 Then gen_update = True
                Else : diffcol(currcol2) = False
                End If
            Next
        Else
            ' When the row is missing from one side there is nothing to compare column by column,
            ' so all difference flags are cleared.
            For i = 1 To numcols : diffcol(i) = False : Next
        End If
    End Sub

    Function compare_row_diff(ByVal fw As StreamWriter, ByVal gridkey1 As Integer, ByVal gridkey2 As Integer, ByVal keyval As String, ByVal diff As String) As String
        compare_row_diff = ""
        ' Writes one line as key;row1;row2;difference;. Any ChrW(1) separators in the key become
        ' commas.
        Dim tkeyval As String = Replace(keyval, ChrW(1), ",")
        Dim outs As String = tkeyval & ";" & gridkey1.ToString & ";" & gridkey2.ToString & ";" & diff & ";"
        compare_row_diff = file_write(fw, outs)
    End Function

    Function compare_row_report(ByVal fw As StreamWriter, ByVal diff As String, ByVal key As String, ByVal diff2 As String) As String
        ' A report line: STATUS, then the key with ChrW(1) shown as "+", then the per-column
        ' lines, each of which already begins with a line break.
        Dim outs As String = "STATUS=" & diff & " KEY=" & Replace(key, ChrW(1), "+") & diff2
        Return file_write(fw, outs)
    End Function

    Sub compare_set_cell_status(ByVal c As Xceed.Grid.Cell, ByVal rowstatus As String)
        ' Sets the status icon and puts the status in the cell's Tag. ExportDataCompareToExcel
        ' reads that Tag to colour the first column. Status "none" leaves the cell as it is.
        Select Case rowstatus
            Case "notok" : c.Value = bmcan : c.Tag = "notok"
            Case "ok" : c.Value = bmok : c.Tag = "ok"
            Case "tab1" : c.Value = bmtab1 : c.Tag = "tab1"
            Case "tab2" : c.Value = bmtab2 : c.Tag = "tab2"
        End Select
    End Sub

    Function compare_row_write_grid(ByVal xg0 As GridControl, ByVal xg1 As GridControl, ByVal out1 As Boolean, ByVal out2 As Boolean, _
            ByVal sqldata1() As String, ByVal sqldata2() As String, ByVal numcols1 As Short, ByVal numcol2 As Short, _
            ByVal compcols(,) As Short, ByVal diffcol() As Boolean, ByVal RowKey1 As Integer, ByVal RowKey2 As Integer, _
            ByVal rowstatus As String, ByVal doing_two_pass As Boolean) As String
        Try
            Dim currcol1, temp As Integer
            Dim diffstring As String = "celldiff"
            Dim matchrow As Xceed.Grid.DataRow = xg0.DataRows(RowKey1)
            Dim matchrow2 As Xceed.Grid.DataRow = xg1.DataRows(RowKey2)
            compare_row_write_grid = ""

            ' In the second pass, rows that now match are hidden when showdiff is set, and rows
            ' found in neither table are always hidden.
            If doing_two_pass And ((rowstatus = "ok" And datacomp_options.showdiff) Or rowstatus = "none") Then
                matchrow.Visible = False : matchrow2.Visible = False : GoTo ret
            End If

            ' In the first grid, cell 0 holds the status, so data column n is cell n. In the
            ' second grid, data column n is cell n - 1.
            For currcol1 = 1 To numcols1
                If out1 Then
                    matchrow.Cells(currcol1).Value = sqldata1(currcol1)
                Else : matchrow.Cells(currcol1).Value = Nothing
                End If

                temp = compcols(0, currcol1)
                If temp > 0 Then
                    If diffcol(currcol1) Then
                        matchrow.Cells(temp).BackColor = System.Drawing.Color.Yellow
                    Else
                        ' A second pass can turn a differing cell back into a matching one, so a
                        ' yellow highlight left from the first pass is removed.
                        If doing_two_pass And matchrow.Cells(temp).BackColor = Color.Yellow Then
                            matchrow.Cells(temp).ResetBackColor()
                        End If
                    End If
                End If
            Next

            For currcol1 = 1 To numcol2
                If out2 Then
                    matchrow2.Cells(currcol1 - 1).Value = sqldata2(currcol1)
                Else : matchrow2.Cells(currcol1 - 1).Value = Nothing
                End If

                temp = compcols(1, currcol1)
                If temp > 0 Then
                    If diffcol(currcol1) Then
                        matchrow2.Cells(temp - 1).BackColor = System.Drawing.Color.Yellow
                    Else
                        If doing_two_pass And matchrow2.Cells(temp - 1).BackColor = Color.Yellow Then
                            matchrow2.Cells(temp - 1).ResetBackColor()
                        End If
                    End If
                End If
            Next

            compare_set_cell_status(matchrow.Cells(0), rowstatus)
        Catch ex As Exception
            emsg("compare_row_write_grid " & ex.Message)
            Return ""
        End Try
ret:
        Return ""
    End Function

    Function compare_len(ByRef t As String, ByRef l As Integer) As Integer
        ' Dates and times have fixed sizes, so their lengths are treated as 0. The test is
        ' case-sensitive, and the caller passes upper-case types.
        If Left(t, 4) = "DATE" Or Left(t, 4) = "TIME" Then
            Return 0
        Else : Return l
        End If
    End Function

    Function get_tablist_sql(ByRef db As AQTDatabase, ByRef title As String, ByRef numcols As Short, ByRef qtype As String) As String
        'Get the SQL for the list of tables from the database group
        Dim oi, oentry As Short
        Dim DBg As AQTDBGroup = db.db_group

        ' Defaults are an empty SQL string and query type "M". An empty result makes
        ' do_tablist_compare fall back to the ODBC catalog.
        get_tablist_sql = "" : qtype = "M"

        With db.db_group
            'MATCH ONTO LIST OPTIONS
            For i As Short = 1 To .tlist_count
                With .tlist(i)
                    ' The first list entry whose title matches, ignoring case, is used; an empty
                    ' title takes the first entry. The matched title is written back to the
                    ' caller, and numcols 2 means the query also returns a column count.
                    If StrComp(.title, title, CompareMethod.Text) = 0 Or title = "" Then
                        title = .title : get_tablist_sql = .sql : numcols = 2 : GoTo outx
                    End If
                End With
            Next

            'MATCH INTO THE OBJECT TREE
            For Each obj As AQTCfgObjTree In .ObjTree
                With obj
                    oi = .query
                    If oi > 0 Then
                        ' Object-tree titles are matched with "&" characters removed. The first
                        ' entry of the linked object list supplies the system query whose text and
                        ' type are returned, with numcols 1.
                        If StrComp(Replace(.title, "&", ""), title, CompareMethod.Text) = 0 Or title = "" Then
                            title = Replace(.title, "&", "")
                            oi = .showmenu
                            Dim obj1 As AQTCfgObjList = db.db_group.FindObjList(oi)
                            Dim obj2 As AQTCfgObjListEntry = obj1.ObjListEntry(1)
                            oentry = obj2.query
                            Dim q1 As ExSysQuery = Get_System_Query(db, oentry)
                            If q1 IsNot Nothing Then
                                get_tablist_sql = q1.text
                                qtype = q1.type
                            End If
                            numcols = 1 : GoTo outx
                        End If
                    End If
                End With
            Next
        End With
outx:
    End Function

    'This function compares the filter against the object name to see if we want to include it in the list
    'A leading "-" makes it a reverse filter, "." a contains filter, "*" a starts-with filter and "+" an ends-with filter
    Function match_filter(ByRef s As String, ByVal filt As String) As Boolean
        Dim reverse_filter, contains_filter, starts_with_filter, matched, ends_with_filter As Boolean
        Dim filtlen As Short = Len(filt)
        ' An empty filter matches everything. Prefixes are removed in a fixed order: "-" reverse,
        ' "." contains, "*" starts-with, "+" ends-with. For example "-*TMP" means names that do
        ' not start with "TMP", but "*-TMP" starts-with "-TMP".
        If filtlen = 0 Then Return True
        matched = True
        If filt.StartsWith("-") Then reverse_filter = True : filt = Mid(filt, 2)
        If filt.StartsWith(".") Then contains_filter = True : filt = Mid(filt, 2)
        If filt.StartsWith("*") Then starts_with_filter = True : filt = Mid(filt, 2)
        If filt.StartsWith("+") Then ends_with_filter = True : filt = Mid(filt, 2)
        Return do_filter_xg_one(s, filt, contains_filter, reverse_filter, ends_with_filter, starts_with_filter, matched)
    End Function

    'Returns true if s matches any of the filters in the array
    Function match_filter(ByVal s As String, ByRef filterarray() As String) As Boolean
        ' Blank entries are skipped and the first match ends the loop. An empty array, or one with
        ' only blank entries, matches nothing.
        Dim match_found As Boolean = False
        Dim filtlen As Short
        Dim filt As String
        For i As Short = 0 To filterarray.Length - 1
            filt = filterarray(i).Trim
            filtlen = Len(filt)
            If filtlen > 0 Then
                match_found = match_filter(s, filt)
                If match_found Then match_found = True : Exit For
            End If
        Next
        Return match_found
    End Function

    'colour: 0 = white, 1 = red, 2 = lime
    Sub setgridcolor_xg(ByRef xg As GridControl, ByRef r As Integer, ByRef c As Short, ByRef colour As Short)
        On Error Resume Next
        ' Rows that do not exist are ignored, and On Error Resume Next also hides any other
        ' failure while the colours are set.
        If xg.DataRows.Count < r + 1 Then Exit Sub
        With xg.DataRows(r).Cells(c)
            Select Case colour
                Case 0 : .BackColor = Color.White : .ForeColor = Color.Black
                Case 1 : .BackColor = Color.Red : .ForeColor = Color.Black
                Case 2 : .BackColor = Color.Lime : .ForeColor = Color.Black
            End Select
        End With

    End Sub

    'Call this function after setting the compare options in the "AQTCompOptionsM" class.
    'Copies the database and table settings for one object into the data compare options
    Public Sub compdata_set_comp_options(ByVal compoptM As AQTCompOptionsM, ByVal co As datacomp_options_type, ByVal objname As String)
        'Set Compare options to pass to data compare object
        co.dbname(0) = compoptM.dbname1 : co.dbname(1) = compoptM.dbname2
        'Map the table name for the second table using the replace mask
        Dim mapped_tabname As String = load_replace_mask(compoptM.match_tables, compoptM.schema1, objname)
        ' The first table keeps the object's name. The second name is produced from the same name
        ' by the match_tables replace mask, and both are qualified with their own database and
        ' schema.
        co.table(0) = get_tabname(compoptM.dbs1, compoptM.schema1, objname, True, "", False, True, "")
        co.table(1) = get_tabname(compoptM.dbs2, compoptM.schema2, mapped_tabname, True, "", False, True, "")
    End Sub

    'Compare the data of multiple tables. clearfiles deletes the script and report files first when writing a single script file.
    Public Function compare_data_mult(ByVal TableList As Collection, ByVal compmult As AQTCompOptionsM, ByVal ca As Button, ByVal stat As ToolStripStatusLabel, ByVal compstat As ToolStripStatusLabel, _
            ByVal clearfiles As Boolean, _
            ByVal deselect_rows As Boolean, ByRef compare_result As String, _
            ByRef procok As Boolean, ByVal abortbutton As ToolStripButton) As String
        Dim c2 As Color
        Dim script_ok As Boolean
        procok = True
        Dim outstr As String
        Dim outresult As String
        Dim outstr3, outstr2 As String
        Dim num_compares, num_tokeep, num_aborted, num_desinstance, num_compare_error, num_rows_differ, num_script_statements As Integer
        Dim num_statements_run As Short

        Dim fm As String = "compare_data_mult"
        ' The current global options are saved and restored in Finally on every exit, since each
        ' table's compare installs its own copy.
        Dim dcopsave As datacomp_options_type = datacomp_options
        Try
            If dbug Then mod_trace(fm, compmult.ToString())
            outstr2 = ""
            compare_result = ""
            num_compares = 0 : num_compare_error = 0 : num_aborted = 0 : num_desinstance = 0 : num_rows_differ = 0
            abort = False
            num_statements_run = 0
            num_script_statements = 0
            pause = False

            'Check if report path exists, and create it if not
            Create_Dir_If_Doesnt_Exist(file_dir(compmult.report_filename), True)

            'If the databases cannot be connected, report the error and stop
            outresult = compmult.SetDatabases()
            If outresult <> "" Then procok = False : outstr = outresult : GoTo outx

            'Initialize the report
            dcopsave = datacomp_options
            ' One options template is read from the stored compare options string; each table gets
            ' its own clone of it.
            Dim dcop2 As New datacomp_options_type(True)
            dcop2.FromString(compmult.compopts)
            outresult = compmult.InitializeReport(dcop2) : If outresult <> "" Then procok = False : outstr = outresult : GoTo outx

            'Clear sql files if specified, otherwise append
            If clearfiles And dcop2.IsSingleScriptFile Then
                DeleteFile(dcop2.gen_filename(0))
                If dcop2.gen_sepfiles Then
                    For i As Short = 1 To 3
                        DeleteFile(dcop2.actual_gen_filename(i))
                    Next
                End If
                DeleteFile(dcop2.report_filename)
            End If

            'If no table list provided, get the table list
            Dim tq As String : Dim objlist2 As AQTMultObjects.objlist
            ' With no list given, the tables come from schema 1 after the filter and the ShowTable
            ' check.
            If TableList Is Nothing Then
                Dim ColO As Collection = compare_data_mult_get_table_list(compmult)
                TableList = New Collection
                For Each tq In ColO
                    objlist2 = New AQTMultObjects.objlist : objlist2.objname = tq
                    TableList.Add(objlist2)
                Next
            End If
            If dbug Then mod_trace(fm, "Number of tables=" & TableList.Count)

            compmult.ReportWriteOne(format_word("Table", TableList.Count, False) & " selected for compare")
            compmult.ReportWriteOne("")
            compmult.ReportWriteSeparator() : compmult.ReportWriteOne("")
            compare_result = "Compare report will be written to " & compmult.report_filename

            'Now do the compare for each table in TableList
            Dim aqtcomp As datacomp_options_type
            Dim abortedbyerror, aborted, desynch_instance, data_compared_notequal, compare_okay As Boolean
            Dim outline As Xceed.Grid.DataRow
            For Each objlistitem As AQTMultObjects.objlist In TableList

                ' Cancel writes an aborted note to the report and stops. Pause stops quietly and,
                ' through the checks below, also skips the view and run prompts.
                If abort Then compmult.ReportAborted() : Exit For
                If pause Then Exit For

                ' Each table works on its own clone, so changes made during one compare cannot
                ' reach the next.
                aqtcomp = CType(dcop2.Clone(), datacomp_options_type)
                Call compdata_set_comp_options(compmult, aqtcomp, objlistitem.objname)

                'Store the options object in the row tag
                If objlistitem.dr IsNot Nothing Then
                    outline = objlistitem.dr
                    outline.Tag = aqtcomp
                    outline.Cells(3).Value = "Running compare....."
                    outline.Cells(3).BackColor = Color.LightGreen : outline.Cells(3).ResetForeColor()
                    outline.BringIntoView()
                    outline = Nothing
                End If

                'Write the report for one object
                compmult.ReportBeforeCompare(aqtcomp, stat)

                'Now do the data compare
                datacomp_options = aqtcomp
                datacomp_options.appendmode = aqtcomp.IsSingleScriptFile  'Scripts are appended when creating a single file

                datacomp_options.num_script_statements = 0

                datacomp_options.doing_mult_compare = True

                outstr3 = interpret_aqtcomm_datacomp("", compstat, ca, outstr2, procok, abortbutton)

                compmult.ReportAfterCompare(aqtcomp, outstr2)

                'Analyse result and apply to stats
                num_compares += 1

                ' comp_rc 1 means the compare was aborted. comp_rc 4 is counted as
                ' desynch_instance and shown as "not run: no PK". A failure that is neither counts
                ' as an error.
                aborted = aqtcomp.comp_rc = 1
                desynch_instance = aqtcomp.comp_rc = 4
                abortedbyerror = Not procok And Not aborted And Not desynch_instance
                data_compared_notequal = datacomp_options.rows_in_tab1_not_in_tab2 > 0 Or datacomp_options.rows_in_tab2_not_in_tab1 Or datacomp_options.rows_different > 0
                compare_okay = Not abortedbyerror And Not desynch_instance And Not aborted And Not data_compared_notequal

                If abortedbyerror Then num_compare_error += 1
                If aborted Then num_aborted += 1
                If desynch_instance Then num_desinstance += 1
                If data_compared_notequal Then num_rows_differ += 1
                If compare_okay Then num_tokeep += 1

                num_script_statements += datacomp_options.num_script_statements

                'Write stats to the row
                If objlistitem.dr IsNot Nothing Then
                    ' Cells 4 to 9 get the row counts. The tags keep whether the run finished
                    ' ("Y"/"N"), the report file, the script file, and the compare output in cell
                    ' 10.
                    outline = objlistitem.dr
                    outline.Tag = aqtcomp       'Store options in the tag
                    outresult = "Compare"
                    If desynch_instance Then
                        outresult = outresult & " not run: no PK" : c2 = Color.OrangeRed
                    ElseIf aborted Then
                        outresult = outresult & " aborted" : c2 = Color.OrangeRed
                    ElseIf abortedbyerror Then
                        outresult = outresult & "d with errors" : c2 = Color.OrangeRed
                    ElseIf data_compared_notequal Then
                        outresult = outresult & "d with differences" : c2 = Color.Yellow
                    Else
                        outresult = outresult & "d OK"
                    End If

                    outline.Cells(3).Value = outresult
                    outline.Cells(10).Tag = outstr2
                    If Not deselect_rows Then outline.Cells(0).Value = False
                    outline.Cells(4).Value = datacomp_options.rows_read1
                    outline.Cells(5).Value = datacomp_options.rows_read2
                    outline.Cells(6).Value = datacomp_options.rows_compared_ok
                    outline.Cells(7).Value = datacomp_options.rows_in_tab2_not_in_tab1
                    outline.Cells(8).Value = datacomp_options.rows_in_tab1_not_in_tab2
                    outline.Cells(9).Value = datacomp_options.rows_different

                    outline.Cells(4).Tag = IIf(abortedbyerror Or aborted, "N", "Y")
                    outline.Cells(5).Tag = datacomp_options.actual_reportfile
                    outline.Cells(6).Tag = datacomp_options.actual_gen_filename(0)

                    Call compare_set_cell_highlighted(outline.Cells(7), datacomp_options.rows_in_tab2_not_in_tab1 > 0, Color.OrangeRed)
                    Call compare_set_cell_highlighted(outline.Cells(8), datacomp_options.rows_in_tab1_not_in_tab2 > 0, Color.OrangeRed)
                    Call compare_set_cell_highlighted(outline.Cells(9), datacomp_options.rows_different > 0, Color.OrangeRed)
                    Call compare_set_cell_highlighted(outline.Cells(3), Not compare_okay, c2)
                    outline = Nothing
                End If

                DoEvents()
            Next
            compmult.ReportComplete(num_compares, num_tokeep, num_compare_error, num_aborted, num_desinstance, num_rows_differ, num_script_statements, compare_result, stat, datacomp_options.gen_filename(0))

            If Not batchmode And Not pause Then
                Dim res As MsgBoxResult
                ' show_rpt_file, show_script_file and run_script_file use one pattern: 0 never, 1
                ' ask, 2 always.
                Select Case compmult.show_rpt_file
                    Case 0
                        res = MsgBoxResult.No
                    Case 1
                        res = MsgBox("Compare has completed. Do you wish to view the Report File?", MsgBoxStyle.YesNo)
                    Case 2 : res = MsgBoxResult.Yes
                End Select

                If res = MsgBoxResult.Yes Then
                    show_file(compmult.report_filename, Nothing, False)
                End If
            End If

            'Also display gen file if exists
            If Not batchmode And Not pause Then
                If datacomp_options.gen_sql_flag <> 0 And datacomp_options.IsSingleScriptFile Then
                    If FileSize(datacomp_options.gen_filename(0)) > 0 Then
                        Dim res As MsgBoxResult
                        Select Case compmult.show_script_file
                            Case 0
                                res = MsgBoxResult.No
                            Case 1
                                res = MsgBox("Do you wish to view the Script File?", MsgBoxStyle.YesNo)
                            Case 2 : res = MsgBoxResult.Yes
                        End Select

                        If res = MsgBoxResult.Yes Then
                            show_file(datacomp_options.gen_filename(0), Nothing, False)
                        End If
                    End If
                End If
            End If

            'Run resync script if specified
            If datacomp_options.gen_sql_flag <> 0 And datacomp_options.IsSingleScriptFile And Not pause Then
                If FileSize(datacomp_options.gen_filename(0)) > 0 Then
                    Dim res As MsgBoxResult
                    Select Case compmult.run_script_file
                        Case 0
                            res = MsgBoxResult.No
                        Case 1 'Prompt then run
                            ' In batch mode, "ask" counts as "No", since no prompt can be shown.
                            If batchmode Then res = MsgBoxResult.No Else _
                                res = MsgBox("Do you wish to run the Script File?", MsgBoxStyle.YesNo, "Resync Script")
                        Case 2 : res = MsgBoxResult.Yes
                    End Select

                    'No script to run if we are creating separate files for each object
                    If Not datacomp_options.IsSingleScriptFile Then res = MsgBoxResult.No

                    If res = MsgBoxResult.Yes Then
                        Dim db As AQTDatabase
                        ' The script runs on the side being changed: database 1 for flag 1 and
                        ' database 2 for flag 2, the same rule compare_gen_sql_changes uses. Other
                        ' flags return at once, and Finally restores the options.
                        Select Case datacomp_options.gen_sql_flag
                            Case 1 : db = compmult.dbs1
                            Case 2 : db = compmult.dbs2
                            Case Else : Return Nothing
                        End Select
                        Dim dbmsg As String
                        If db Is Nothing Then dbmsg = "" Else dbmsg = " against database " & db.name
                        compmult.ReportWriteOne("")
                        compmult.ReportWriteSeparator()
                        compmult.ReportWriteOne("Running resync script (" & num_script_statements & " statments)" & dbmsg)

                        'If don't have a logfile name, use a default one
                        If datacomp_options.run_script_logfile = "" Then datacomp_options.run_script_logfile = opt.defdir.value & "\datacomp_resynclog.txt"

                        ' The script is split into statements with the database's delimiter. It
                        ' runs only if that worked, and the resulting message goes to the report,
                        ' the result text and the status bar.
                        Dim filen As Collection = splitup_sql_file(db, datacomp_options.gen_filename(0), opt.semidelim(db), 1, script_ok, errmsg, Nothing, 0, Nothing, Nothing, False, False)
                        If script_ok Then
                            do_sql_mult(db, filen, outstr2, script_ok, "", _
                                 compmult.run_script_stoponerror, False, False, _
                                 compmult.run_script_logfile, compmult.run_script_onlylogerrors, 1, True, "", Nothing, ca, stat, "S")
                            If script_ok Then compmult.have_run_script = True
                        End If
                        datacomp_options.script_run_result = outstr2
                        outstr2 = "Resync script was run against " & db.name & ". " & outstr2

                        compmult.ReportWriteOne(outstr2)
                        compare_result = compare_result & vbCrLf & outstr2
                        If stat IsNot Nothing Then stat.Text = compare_result
                        If Not script_ok Then procok = False
                        compmult.ReportWriteSeparator()
                    End If
                Else
                    ' An empty script is noted in the report only when running was set to always,
                    ' or to ask in an interactive run.
                    If compmult.run_script_file = 2 Or (compmult.run_script_file = 1 And Not batchmode) Then
                        compmult.ReportWriteOne("")
                        compmult.ReportWriteSeparator()
                        compmult.ReportWriteOne("Resync script not run - no resync statements to run")
                    End If
                End If
            End If

            If compstat IsNot Nothing Then compstat.Text = ""

            datacomp_options = dcopsave
            outstr = ""
        Catch ex As Exception
            ' Any exception becomes the returned message and marks the run as failed; Finally
            ' still restores the options and disables the buttons.
            outstr = "Processing error at compare_data_mult " & ex.Message
            procok = False
            GoTo outx
        Finally
            datacomp_options = dcopsave
            If ca IsNot Nothing Then ca.Enabled = False
            If abortbutton IsNot Nothing Then abortbutton.Enabled = False
        End Try
outx:
        Return outstr
    End Function

    Sub compare_set_cell_highlighted(ByVal c As Xceed.Grid.Cell, ByVal highlight As Boolean, ByVal highcolor As Color)
        If highlight Then
            c.BackColor = highcolor
        Else
            c.ResetBackColor()
        End If
    End Sub


    'Find a list of tables to compare based on the comparison options, filter and table list
    Public Function compare_data_mult_get_table_list(ByVal compmult As AQTCompOptionsM) As Collection
        Dim rtab As New Collection
        Try
            'Ensure have schema list set in order to pick up the table owners in the collection
            If compmult.dbs1.schemalist.Count = 0 Then Call get_schemalist(compmult.dbs1)
            Dim coltab As Collection = GetTableCollection2(compmult.dbs1, compmult.schema1, False, True)
            For Each t As String In coltab
                If matches_filter(compmult.filter, t) Then
                    If compmult.ShowTable(t) Then
                        rtab.Add(t)
                    End If
                End If
            Next
        Catch ex As Exception
            'Do nothing
        End Try
        ' Errors are ignored, so a failure returns an empty or partial list.
        Return rtab
    End Function

    'Replace the parameter markers in the sql with the values of the pk columns
    Function compare_replace_parms(ByVal db As AQTDatabase, ByVal sql As String, ByVal sqldata() As String, _
            ByVal num_pkcols As Short, ByVal pkcols(,) As Short, ByVal tabno As Short, ByVal slotno As Short) As String
        ' Each "?" marker in turn is replaced with the formatted literal of the next key column.
        ' The search resumes after the inserted text, so a "?" inside a value is not replaced. For
        ' example "A=? and B=?" with 5 and 'x?' gives "A=5 and B='x?'". Extra markers stay as they
        ' are, and extra keys are ignored.
        compare_replace_parms = sql : Dim colno As Short, tempvalue As String
        Dim startpos As Integer = 1, qpos As Integer
        For i As Short = 1 To num_pkcols
            colno = pkcols(tabno, i) : tempvalue = sqldata(colno)
            tempvalue = format_literal_string(db, tempvalue, CType(tabinfo(slotno).cols(colno), column_type).type, True, True, False)
            qpos = InStr(startpos, compare_replace_parms, "?")
            If qpos > 0 Then
                compare_replace_parms = Left(compare_replace_parms, qpos - 1) & tempvalue & Mid(compare_replace_parms, qpos + 1)
                startpos = qpos + Len(tempvalue)
            End If
        Next
    End Function

    'These two functions save and restore the original check state of a compare of multiple objects
    Friend Sub SaveCheckedItems(ByVal xg As GridControl)
        Try
            ' The check state in cell 0 is copied to cell 1's Tag as 1 or 0, so SetCheckedItems
            ' can restore it after the compare changes the checkboxes. Grids with fewer than two
            ' columns are left alone.
            If xg.Columns.Count < 2 Then Exit Sub
            Dim check As Boolean
            For Each node As Xceed.Grid.DataRow In xg.DataRows
                check = CType(node.Cells(0).Value, Boolean)
                node.Cells(1).Tag = IIf(check, 1, 0)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub SetCheckedItems(ByVal xg As GridControl)
        Try
            If xg.Columns.Count < 2 Then Exit Sub
            Dim check As Boolean
            For Each node As Xceed.Grid.DataRow In xg.DataRows
                ' Only rows with a saved Tag are restored; rows added after the save keep their
                ' current check state.
                If Not node.Cells(1).Tag Is Nothing Then
                    check = node.Cells(1).Tag = 1
                    node.Cells(0).Value = check
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Friend Function CompareResyncDesc(ByVal gen_sql_flag As Short, ByVal schema1 As String, ByVal schema2 As String, ByVal dbname1 As String, ByVal dbname2 As String) As String
        Dim cm As String = ""
        Dim cm2 As String = "Changes will be applied to "
        ' Describes which side the script changes. For example, flag 2 with schema "S2" and
        ' database "DB2" gives "Changes will be applied to S2 in DB2". Flag 0 and unknown flags
        ' give "".
        Select Case gen_sql_flag
            Case 0
                cm = ""
            Case 1
                cm = cm2 & IIf(schema1 <> "", schema1 & " in ", "") & dbname1
            Case 2
                cm = cm2 & IIf(schema2 <> "", schema2 & " in ", "") & dbname2
        End Select
        Return cm
    End Function

    'Exports grid to excel
    Friend Function ExportDataCompareToExcel(ByVal CompExportOptions As CompareExportOptions, ByVal xg0 As GridControl, ByVal xg1 As GridControl, _
            ByVal tit1 As String, ByVal tit2 As String) As String
        ' Writes both compare grids side by side on one worksheet: a title in row 1, headings in
        ' row 2, and data from row 3. The first grid fills columns 1 to p1 and the second grid the
        ' columns after them. Only visible rows are written; returns a status or error message.
        Dim processedrowcount2 As Integer
        Dim outstr As String
        Dim xai As Syncfusion.XlsIO.ExcelEngine = Nothing
        Dim xapp As Syncfusion.XlsIO.IApplication = Nothing
        Dim xwbi As Syncfusion.XlsIO.IWorkbook = Nothing
        Dim xsi As Syncfusion.XlsIO.IWorksheet = Nothing
        Dim xsiprev As Syncfusion.XlsIO.IWorksheet = Nothing
        Dim xrgi As Syncfusion.XlsIO.IRange = Nothing
        Dim rowcolor, celltext As String
        Dim outrow As Xceed.Grid.DataRow
        Dim fm As String = "ExportDataCompareToExcel"

        Try
            Dim errhand As Boolean = False
            Dim worksheet_found_already_exists As Boolean = True
            Dim outputrow As Integer = 1  ' Which row are we going to write to

            'Open the xl file/sheet
            Dim ta As New aqttimer(1) : ta.BeforeEvent(1)
            xai = New Syncfusion.XlsIO.ExcelEngine()
            xapp = xai.Excel

            outstr = ""
            ' The workbook and sheet are opened or created first; a non-empty message skips the
            ' export but still goes through the save and dispose steps at outx.
            ExportDataOpenFile(CompExportOptions, xapp, xwbi, xsi, outstr)
            If outstr <> "" Then GoTo outx

            'Write the header line
            ExportDataHeaderLine(xsi, 1, tit1, tit2)
            outputrow = 2

            'Set up the column headers
            Dim a12 As Short = CType(xg0.Columns.Count, Short)
            For ai = 1 To a12
                Dim objfield As Column = xg0.Columns(ai - 1)
                ExportDataSetupCol(xwbi, xsi, outputrow, ai, objfield.Title, objfield.Width)
            Next

            Dim p1 As Short = CType(xg0.Columns.Count, Short), p2 As Short = CType(xg1.Columns.Count, Short)
            For ai = 1 To p2
                Dim objfield As Column = xg1.Columns(ai - 1)
                ExportDataSetupCol(xwbi, xsi, outputrow, p1 + ai, objfield.Title, objfield.Width)
            Next

            'Enhance the heading
            Dim xrgi1 As Syncfusion.XlsIO.IRange = xsi.Range(outputrow, 1, outputrow, xg0.Columns.Count + xg1.Columns.Count)
            xrgi1.CellStyle.Interior.ColorIndex = 43
            xrgi1.Borders.LineStyle = (Syncfusion.XlsIO.ExcelLineStyle.Thin)
            xrgi1.CellStyle.Borders(Syncfusion.XlsIO.ExcelBordersIndex.DiagonalDown).ShowDiagonalLine = False
            xrgi1.CellStyle.Borders(Syncfusion.XlsIO.ExcelBordersIndex.DiagonalUp).ShowDiagonalLine = False
            xrgi1.CellStyle.Font.Bold = True

            'Write out the data rows for tab1
            Dim b1 As Integer = xg0.DataRows.Count
            ' Each grid's visible rows are numbered from 1 on their own, so hidden rows leave no
            ' gaps and the two sides line up by their visible order.
            For a1 = 1 To b1
                If abort Then Exit For

                outrow = xg0.DataRows(a1 - 1)
                If outrow.Visible Then
                    processedrowcount2 += 1
                    Dim qq As Short = CType(outrow.Cells.Count, Short)

                    For i As Short = 1 To qq
                        If i = 1 Then
                            'Color the first column only, based on status
                            rowcolor = outrow.Cells(i - 1).Tag
                            Dim cc As Color
                            Select Case rowcolor
                                Case "ok" : cc = Color.LightGreen
                                Case "notok" : cc = Color.Red
                                Case Else : cc = Color.Orange
                            End Select
                            xsi.Range(outputrow + processedrowcount2, i).CellStyle.Color = cc
                        Else
                            'Write detail values
                            celltext = outrow.Cells(i - 1).Value
                            ' Empty cells are written as "(null)", and cells highlighted yellow in
                            ' the grid are also yellow in the sheet.
                            If celltext Is Nothing Then celltext = "(null)"
                            xsi.Range(outputrow + processedrowcount2, i).Text = celltext

                            'Color the cells
                            If outrow.Cells(i - 1).BackColor = Color.Yellow Then xsi.Range(outputrow + processedrowcount2, i).CellStyle.Color = outrow.Cells(i - 1).BackColor
                        End If
                    Next
                End If
                If a1 Mod 100 = 0 Then DoEvents()
            Next

            'Reset processed row count for use in tab2 data
            processedrowcount2 = 0
            Dim b2 As Integer = xg1.DataRows.Count
            For a1 = 1 To b2
                If abort Then Exit For

                outrow = xg1.DataRows(a1 - 1)
                If outrow.Visible Then
                    processedrowcount2 += 1
                    Dim qq As Short = CType(outrow.Cells.Count, Short)
                    For i As Short = 1 To qq
                        'Write detail values
                        celltext = outrow.Cells(i - 1).Value
                        If celltext Is Nothing Then celltext = "(null)"
                        xsi.Range(outputrow + processedrowcount2, p1 + i).Text = celltext

                        'Color the cells
                        If outrow.Cells(i - 1).BackColor = Color.Yellow Then xsi.Range(outputrow + processedrowcount2, p1 + i).CellStyle.Color = outrow.Cells(i - 1).BackColor
                    Next
                End If
                If a1 Mod 100 = 0 Then DoEvents()
            Next

            'Set the border at the end of tab1 data
            xrgi1 = xsi.Range(outputrow, xg0.Columns.Count, outputrow + processedrowcount2, xg0.Columns.Count)
            xrgi1.CellStyle.Borders(Syncfusion.XlsIO.ExcelBordersIndex.EdgeRight).LineStyle = (Syncfusion.XlsIO.ExcelLineStyle.Double)

            ta.AfterEvent(1) : outstr = "Compare Results written to " & CompExportOptions.actual_filename & " (" & CompExportOptions.actual_sheetname & ")"
            If dbug Then mod_trace(fm, outstr, ta.GetElapsed())
        Catch ex As Exception
            'If an error set failure message here
            outstr = "Error: " & ex.Message
            err_msg_debug(fm, ex.Message)
        End Try

outx:
        Try
            If xwbi IsNot Nothing Then
                If dbug Then mod_trace(fm, "Saving native export file")
                ' The workbook is saved even after an error. ThrowNotSavedOnDestroy is cleared
                ' before Dispose so that releasing the engine does not raise an unsaved-workbook
                ' error.
                xwbi.Save()
            End If
            If xai IsNot Nothing Then
                xai.ThrowNotSavedOnDestroy = False : xai.Dispose()
            End If

            If xapp IsNot Nothing Then
                If xwbi IsNot Nothing Then xwbi.Close()
                xapp = Nothing
            End If
            If xwbi IsNot Nothing Then xwbi = Nothing
            If xrgi IsNot Nothing Then xrgi = Nothing
        Catch ex As Exception

        End Try
        Return outstr
    End Function

    'Write a column heading and set the column style and width
    Private Sub ExportDataSetupCol(ByVal xwi As Syncfusion.XlsIO.IWorkbook, ByVal xsi As Syncfusion.XlsIO.IWorksheet, ByVal rowno As Integer, _
            ByVal colno As Short, ByVal coltitle As String, ByVal colwidth As Integer)
        xsi.Range(rowno, colno).Value = coltitle
        Dim st As Syncfusion.XlsIO.IStyle
        ' Every column shares one workbook style named "aqt". It takes the grid's font and the
        ' text format "@", so values are kept as text rather than converted.
        Dim stn As String = "aqt"
        If xwi.Styles.Contains(stn) Then
            st = xwi.Styles(stn)
        Else : st = xwi.Styles.Add(stn)
        End If
        st.Font.FontName = opt.dbadata_fontname.value
        st.Font.Size = opt.dbadata_fontsize.value
        st.NumberFormat = "@"
        xsi.SetDefaultColumnStyle(CInt(colno), st)
        xsi.SetColumnWidthInPixels(colno, colwidth)
    End Sub

    'Open or create the workbook and the worksheet to write to
    Private Sub ExportDataOpenFile(ByRef CompExportOptions As CompareExportOptions, ByRef xai As Syncfusion.XlsIO.IApplication, _
            ByRef xwbi As Syncfusion.XlsIO.IWorkbook, ByRef xsi As Syncfusion.XlsIO.IWorksheet, ByRef result As String)
        Dim fm = "ExportDataOpenFile"
        Dim fn, sheet_name, basesheetn, lastsheetn As String
        Dim append_sheet As Boolean = False
        Dim replace_sheet As Boolean = True
        Dim fileopened As Boolean = False
        Dim outstr As String
        Try
            result = ""

            Call xl_set_application_type(xai, CompExportOptions.format)

            ' The file and sheet names go through the table-name replacement, and the resolved
            ' names are stored for the caller's message.
            fn = load_data_replace_tname(CompExportOptions.db, CompExportOptions.fname, CompExportOptions.tabname)
            sheet_name = load_data_replace_tname(CompExportOptions.db, CompExportOptions.sheet, CompExportOptions.tabname)

            CompExportOptions.actual_filename = fn
            CompExportOptions.actual_sheetname = sheet_name

            ' An existing file is opened. A new file gets a one-sheet workbook, named after the
            ' sheet when one is given, and is saved at once so that the later Save has a file to
            ' write to.
            If fileexists(fn, True) Then
                xwbi = xai.Workbooks.Open(fn)
            Else
                xwbi = xai.Workbooks.Create(1)
                If sheet_name <> "" Then
                    xwbi.TabSheets(0).Name = sheet_name
                    fileopened = True
                End If

                xwbi.SaveAs(fn)
            End If

            'Find if the sheet already exists in the workbook
            If xl_sheet_exists(xwbi, sheet_name) Then
                xsi = CType(xwbi.Worksheets(sheet_name), Syncfusion.XlsIO.IWorksheet)
                ' In newfilemode an existing sheet is kept, and the first unused name is found by
                ' adding "_0001", "_0002" and so on. This is skipped when the sheet was just
                ' created in a new file.
                If CompExportOptions.newfilemode Then
                    'Find a new sheet name
                    If Not fileopened Then
                        basesheetn = sheet_name : lastsheetn = sheet_name
                        For i = 1 To 10000
                            sheet_name = basesheetn & "_" & Format(i, "0000")
                            If xl_sheet_exists(xwbi, sheet_name) Then
                                lastsheetn = sheet_name
                            Else : Exit For
                            End If
                        Next
                        xsi = Nothing
                    End If
                Else
                    ' append_sheet and replace_sheet are fixed at False and True, so outside
                    ' newfilemode an existing sheet is always cleared.
                    If append_sheet = True Then
                        'Leave the existing sheet as it is
                    ElseIf replace_sheet = True Then
                        xsi.Clear()
                    Else : result = "Excel Worksheet " & sheet_name & " already exists. Specify APPEND or REPLACE"
                    End If
                End If
            End If

            'Create the output sheet if necessary
            If dbug Then mod_trace(fm, "Writing to Excel worksheet", sheet_name)
            ' A new sheet is created only when no sheet was selected, under the chosen name if
            ' there is one.
            If xsi Is Nothing Then
                If sheet_name = "" Then
                    xsi = xwbi.Worksheets.Create
                Else : xsi = xwbi.Worksheets.Create(sheet_name)
                End If
            End If

            'Complete renaming of the worksheet if it is of default name
            If sheet_name <> "" And sheet_name <> xsi.Name Then xsi.Name = sheet_name
            CompExportOptions.actual_sheetname = xsi.Name

            If CompExportOptions.newfilemode And xsi IsNot Nothing Then xsi.Move(xwbi.Worksheets.Count - 1)
        Catch ex As Exception
            outstr = ex.Message
            err_msg_debug(fm, outstr)
            result = ex.Message
        End Try
    End Sub

    'Write the title line at the top of the sheet
    Private Sub ExportDataHeaderLine(ByRef xsi As Syncfusion.XlsIO.IWorksheet, ByVal xlrowno As Integer, ByVal tit1 As String, ByVal tit2 As String)
        ' The title line names both sides and the current time, formatted with a four-digit year
        ' and a 24-hour clock.
        Dim val As String = "Comparing: " & tit1 & " to " & tit2 & ". Time: " & Now().ToString("yyyy-MM-dd HH:mm:ss")
        xsi.Range(xlrowno, 1).Value = val
        xsi.Range(xlrowno, 1).CellStyle.Font.Bold = True
        xsi.Range(xlrowno, 1).CellStyle.Color = Color.LightGray

        Dim xrgi1 As Syncfusion.XlsIO.IRange = xsi.Range(xlrowno, 1, xlrowno, 1)
        xrgi1.CellStyle.Interior.ColorIndex = 22
        xrgi1.CellStyle.Font.Bold = True
    End Sub
End Module
