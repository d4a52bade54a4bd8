Partial Module ModLoad

    ''' <summary>
    ''' Runs the load that load_options describes: reads the rows of the source (a delimited file
    ''' "F", a worksheet "X", a table "T" or a query "Q" of source_dbname), maps them through
    ''' load_spec ("^"-separated, "&lt;n&gt;" is source field n) onto the target columns
    ''' (column_spec, else every column of the table) and inserts them into Tname, as parameters of
    ''' one prepared statement; with update_mode rows are first updated on update_pk and inserted
    ''' when not found only if insert_mode is on too. With gen_script the statements go to
    ''' scriptfile instead. In preview only the first rows are shown. worked is True when the load
    ''' ran; rc is the style of the message box that shows the result: 0 (all loaded), 48 (some
    ''' rows rejected), 16 (failed or stopped), Information in preview. Returns the summary
    ''' (load_msg) or the error.
    ''' </summary>
    Public Function load_data(ByVal stat As ToolStripStatusLabel, ByVal ca As Button, ByVal preview As Boolean,
                              ByRef full_typelist() As String, ByRef null_list() As String,
                              ByRef worked As Boolean, ByRef rc As Object,
                              ByVal xa As Microsoft.Office.Interop.Excel.Application, ByVal xw As Microsoft.Office.Interop.Excel.Workbook,
                              ByVal xs As Microsoft.Office.Interop.Excel.Worksheet, ByVal numcols_in As Short, ByVal scriptfile As String,
                              ByVal excelEngine As Syncfusion.XlsIO.ExcelEngine, ByVal excelFile As Syncfusion.XlsIO.IWorkbook,
                              ByVal abortbutton As ToolStripButton, ByVal elements As Collection, ByVal colinfo As Collection) As String
        ' Counters here feed load_msg at the end; numok counts inserted rows, or script statements
        ' written, and numupd counts updated rows. Only rows that went through without an error
        ' are counted in either.
        Const fm As String = "load_data"
        Dim lo As AQTLoadOptions = load_options
        Dim db As AQTDatabase
        Dim msg As String = ""
        Dim numok, numupd, numdup, numerr, numnotupd, blank_rows, cond_rows As Integer
        Dim lv As New load_runvars
        lv.insert_statement = New System.Text.StringBuilder
        Dim qins As aqtdbinterface.aqtquery = Nothing
        Dim qupd As aqtdbinterface.aqtquery = Nothing
        Dim fscript As System.IO.StreamWriter = Nothing
        Dim preview_text As New System.Text.StringBuilder
        Dim stopped As String = ""
        Dim dupx_written, errorx_written, in_trans As Boolean
        Dim errcommit As Boolean = True

        ' The results start as failed (rc 16, worked False), so every early return through
        ' load_end reports a failure. Only the normal end of the row loop sets them otherwise.
        worked = False
        rc = 16
        abort = False
        lo.rows_read = 0
        lo.rows_loaded = 0
        lo.report_rows_written = 0
        lo.error_rows_written = 0
        lo.dup_rows_written = 0
        ' The cancel and abort buttons are enabled for the length of the run; load_end disables
        ' them again on every way out.
        If ca IsNot Nothing Then ca.Enabled = True
        If abortbutton IsNot Nothing Then abortbutton.Enabled = True
        Try
            If dbug Then mod_trace(fm, lo.ToString)
            ' A non-empty message from check_load_options means the options are unusable, and
            ' nothing is opened or touched.
            msg = check_load_options()
            If msg <> "" Then Return load_end(msg, ca, abortbutton)

            '--- target database and table
            db = lo.db
            ' An explicit lo.db wins; the name in lo.dbname is looked up only when no database
            ' object was given.
            If db Is Nothing And lo.dbname <> "" Then db = get_db(lo.dbname)
            If db Is Nothing Then Return load_end("The target database " & lo.dbname & " is not connected", ca, abortbutton)
            Dim c As String = "", t As String = "", d As String = "", srv As String = ""
            split_tabname(db, lo.Tname, c, t, False, d, srv)
            Dim full_tabname As String = get_tabname(db, c, t, True, d, False, False, srv)
            ' Slot 0, or a slot with no columns, means the target table is not known. That is what
            ' triggers the table creation below.
            Dim slot As Short = get_colinfo(db, full_tabname, c, t, d, "", "", stat, ca, True, False, False, fm, abortbutton, True, "T", True, srv)
            ' The table is created only when it is missing, create_table is set and this is not a
            ' preview. The column info is then read again, so the new table's columns are used.
            If (slot = 0 OrElse tabinfo(slot).cols.Count = 0) And lo.create_table And Not preview Then
                Dim made As Boolean, res As String = "", nc As Integer = 0
                Dim ddl As String = load_gen_table_create(full_tabname, get_db(lo.source_dbname), db, stat, ca, excelFile, made, lo, xa, xw, xs, elements, colinfo)
                If made Then do_sql_new(db, ddl, fm, 0, 10000, Nothing, "N", made, res, nc, False, stat, ca)
                ' When the DDL could not be built, load_gen_table_create returns the reason in
                ' place of the DDL. That reason, or the database's error, becomes the message.
                If Not made Then Return load_end(IIf(res <> "", res, ddl), ca, abortbutton)
                slot = get_colinfo(db, full_tabname, c, t, d, "", "", stat, ca, True, False, False, fm, abortbutton, True, "T", True, srv)
            End If
            If slot = 0 OrElse tabinfo(slot).cols.Count = 0 Then
                Return load_end("Table " & lo.Tname & " not found" & IIf(colinfo_err <> "", ": " & colinfo_err, ""), ca, abortbutton)
            End If

            '--- target columns and their source specs
            Dim tcols As New List(Of String)
            ' column_spec is a comma list of column names, quotes removed. Without it, every
            ' visible column of the table is loaded, in the table's order.
            If lo.column_spec <> "" Then
                For Each s As String In splitup_line_coll(lo.column_spec, ",", True, True)
                    If s <> "" Then tcols.Add(dequote(s))
                Next
            Else
                For Each col As column_type In tabinfo(slot).cols
                    If Not col.HiddenCol Then tcols.Add(col.Name)
                Next
            End If
            Dim specs As New List(Of String)
            If lo.load_spec <> "" Then
                For Each s As String In lo.Get_load_spec()
                    specs.Add(s)
                Next
            End If
            ' Target columns without a spec take the source field at their own position. Example:
            ' 3 target columns and load_spec "<2>" give "<2>", "<2>", "<3>".
            Do While specs.Count < tcols.Count
                specs.Add("<" & (specs.Count + 1).ToString & ">")
            Loop
            Dim ncols As Short = CShort(tcols.Count)
            If ncols = 0 Then Return load_end("No columns to load", ca, abortbutton)
            ' The column arrays are sized ncols+1 and used from index 1, as are vals and the
            ' statement parameters. A column not found in the table keeps an empty type and length
            ' 0.
            Dim coltype(ncols) As String, collen(ncols) As Integer, colnum(ncols) As Boolean
            For i As Integer = 1 To ncols
                coltype(i) = "" : collen(i) = 0
                For Each col As column_type In tabinfo(slot).cols
                    If String.Compare(col.Name, tcols(i - 1), True) = 0 Then
                        coltype(i) = UCase(col.type & "")
                        collen(i) = col.len_Renamed
                        Exit For
                    End If
                Next
                ' Numeric columns are found by a pattern match on the type name: "BIGINT" and
                ' "DECIMAL" match, "VARCHAR" does not. Blank values for them become NULL further
                ' down.
                colnum(i) = System.Text.RegularExpressions.Regex.IsMatch(coltype(i), "INT|NUM|DEC|FLOAT|REAL|DOUBLE|MONEY|BIT|SERIAL")
            Next
            ' The column functions of the Options tab go onto each bare "<n>" spec, matched on the
            ' target column's type; both arrays are used from index 1.
            Dim spec1() As String = {""}.Concat(specs).ToArray
            load_set_default_mappings(db, lo, ncols, spec1, coltype)
            specs = spec1.Skip(1).ToList

            '--- key columns for update mode
            Dim pkcol As New List(Of Integer)
            If lo.update_mode Then
                If lo.update_pk = "" Then Return load_end("Update mode needs the key columns (pk=...)", ca, abortbutton)
                For Each s As String In splitup_line_coll(lo.update_pk, ",", True, True)
                    ' Key columns are matched case-insensitively against the loaded columns and
                    ' kept as 1-based positions in tcols.
                    Dim k As Integer = tcols.FindIndex(Function(x) String.Compare(x, dequote(s), True) = 0)
                    If k < 0 Then Return load_end("Key column " & s & " is not one of the loaded columns", ca, abortbutton)
                    pkcol.Add(k + 1)
                Next
            End If

            '--- statements
            Dim collist As String = ""
            Dim marks As String = ""
            ' Example with columns a, b, c: collist is "a, b, c" (names formatted for the target
            ' database) and marks is "?,?,?".
            For i As Integer = 1 To ncols
                collist = concat(collist, format_col_name(db, tcols(i - 1), False, False), ", ")
                marks = concat(marks, "?", ",")
            Next
            Dim insert_sql As String = "insert into " & full_tabname & " (" & collist & ") values (" & marks & ")"
            Dim update_sql As String = ""
            If lo.update_mode Then
                Dim sets As String = "", wh As String = ""
                ' The set list takes the non-key columns in load order and the where clause takes
                ' the key columns in pkcol order. Example: columns a, b, c with key b give "update
                ' T set a=?, c=? where b=?". The parameter array built per row follows the same
                ' order.
                For i As Integer = 1 To ncols
                    If pkcol.Contains(i) Then Continue For
                    sets = concat(sets, format_col_name(db, tcols(i - 1), False, False) & "=?", ", ")
                Next
                For Each k As Integer In pkcol
                    wh = concat(wh, format_col_name(db, tcols(k - 1), False, False) & "=?", " and ")
                Next
                ' When every loaded column is a key column, there is nothing to set.
                If sets = "" Then Return load_end("Update mode needs at least one column that is not a key column", ca, abortbutton)
                update_sql = "update " & full_tabname & " set " & sets & " where " & wh
            End If

            '--- files
            lo.actual_reportfile = load_data_replace_tname(db, lo.reportfile, full_tabname)
            lo.actual_errorfile = load_data_replace_tname(db, lo.errorfile, full_tabname)
            lo.actual_dupfile = load_data_replace_tname(db, lo.dupfile, full_tabname)
            ' reportx holds the file number of the report file. Resetting it means that the checks
            ' below and the close in Finally only act on a report file opened in this run.
            lo.reportx = 0
            If Not preview Then Create_Dir_If_Doesnt_Exist(file_dir(lo.actual_dupfile), False) : Create_Dir_If_Doesnt_Exist(file_dir(lo.actual_errorfile), False)
            If Not preview And lo.actual_reportfile <> "" Then
                Create_Dir_If_Doesnt_Exist(file_dir(lo.actual_reportfile), False)
                load_print_reportline(lo, "Load started " & Now.ToString)
                load_print_reportline(lo, "Table: " & full_tabname & " in " & db.name)
                load_print_reportline(lo, "Source: " & load_source_desc(lo))
            End If
            ' A script is written only when gen_script is on and a script file name was given;
            ' otherwise the rows go to the database.
            Dim do_script As Boolean = lo.gen_script And scriptfile <> ""
            If do_script And Not preview Then
                Dim r As String = file_open(fscript, scriptfile, False, opt.do_unicode.value)
                If r <> "" Then Return load_end(r, ca, abortbutton)
            End If

            '--- empty the table first
            If lo.delete_contents And Not preview And Not do_script Then
                Dim ok As Boolean, res As String = "", nc As Integer = 0
                do_sql_new(db, "delete from " & full_tabname, fm, 0, 10000, Nothing, "N", ok, res, nc, False, stat, ca)
                If Not ok Then Return load_end("Error deleting the rows of " & full_tabname & ": " & res, ca, abortbutton)
                If lo.reportx <> 0 Then load_print_reportline(lo, "Rows deleted from " & full_tabname)
            End If

            '--- the rows
            Dim reader As New load_source_reader(lo, stat, ca, abortbutton, xs, excelFile)
            msg = reader.open()
            If msg <> "" Then Return load_end(msg, ca, abortbutton)
            ' The shared ODBC parameter list must have room for ncols values from index 1, so it
            ' is grown to ncols+1.
            If ODBCCode.odbc_parms_count < ncols + 1 Then ODBCCode.resize_parms(CShort(ncols + 1))
            ' Commit Frequency: 1 commits each row as it goes; 0 (once finished) and N (every N rows
            ' loaded) run the rows in a transaction, ended at the finish by the Error Handling choice
            in_trans = lo.rows_before_commit <> 1 And Not preview And Not do_script And Not db.dbobj.InTransaction()
            If in_trans Then db_trans(db, True, False)
            Dim vals(ncols) As String
            Dim fields() As String = Nothing
            Dim line As String = ""
            ' A preview reads at most 10 rows. Otherwise numrows limits the load, and 0 means no
            ' limit, since the check at nextrow needs maxrows > 0.
            Dim maxrows As Integer = IIf(preview, 10, lo.numrows)
            Do While reader.read_row(fields, line)
                lo.rows_read += 1
                ' blank, in a file or worksheet: every field empty or a null marker (and, with right_trim_strings, only spaces)
                If lo.ignoreblank AndAlso (lo.source_type = "F" Or lo.source_type = "X") AndAlso fields.All(Function(f) isnullstring(f) OrElse IIf(lo.right_trim_strings, RTrim(f), f & "") = "") Then
                    blank_rows += 1
                    Continue Do
                End If
                ' values for the target columns
                Dim data(fields.Length) As String
                For i As Integer = 0 To fields.Length - 1
                    data(i + 1) = fields(i)
                Next
                Dim nfields As Short = CShort(fields.Length)
                For i As Integer = 1 To ncols
                    ' The spec is resolved against this row's fields; the row number is passed
                    ' along with it.
                    Dim v As String = load_setvalue(specs(i - 1), data, nfields, lo.rows_read)
                    Dim trunc As Boolean = False
                    ' ct is "C" for character, text and CLOB columns, the only ones load_setvalue2
                    ' is told are strings.
                    Dim ct As String = IIf(System.Text.RegularExpressions.Regex.IsMatch(coltype(i), "CHAR|TEXT|CLOB"), "C", "")
                    v = load_setvalue2(v, lo, colnum(i), lo.truncate_strings, trunc, ct, collen(i))
                    If v IsNot Nothing And Not lo.right_trim_strings = False Then v = RTrim(v)
                    ' A null marker, an empty value with nullifblank, and a blank value for a
                    ' numeric column all become Nothing, which is passed as NULL.
                    If isnullstring(v) Then v = Nothing
                    If lo.nullifblank And v = "" Then v = Nothing
                    If v IsNot Nothing And colnum(i) And Trim(v) = "" Then v = Nothing
                    vals(i) = v
                Next

                If preview Then
                    ' Preview shows each row's target values comma-joined, with NULL for missing
                    ' values. It stops once rows_read reaches 10, a count that includes skipped
                    ' blank rows.
                    preview_text.AppendLine(String.Join(", ", vals.Skip(1).Select(Function(x) IIf(x Is Nothing, "NULL", x)).ToArray))
                    If lo.rows_read >= maxrows Then Exit Do
                    Continue Do
                End If

                ' In script mode each row becomes one insert with literal values. numok counts the
                ' statements. The jump to nextrow skips execution but keeps the row limit and the
                ' abort check.
                If do_script Then
                    Dim lit As String = ""
                    For i As Integer = 1 To ncols
                        lit = concat(lit, IIf(vals(i) Is Nothing, "NULL", format_literal_string(db, vals(i), coltype(i), lo.todate, True, False)), ", ")
                    Next
                    file_write(fscript, "insert into " & full_tabname & " (" & collist & ") values (" & lit & ")" & opt.semidelim(db))
                    numok += 1
                    GoTo nextrow
                End If

                Dim result As String = "", sqlstate As String = "", sqltype As String = ""
                Dim done As Boolean = False
                ' done stays False when the update found no row and insert_mode is on, so the row
                ' falls through to the insert.
                If lo.update_mode Then
                    Dim pv(ncols) As String
                    Dim n As Integer = 0
                    For i As Integer = 1 To ncols
                        ' pv is filled in the statement's parameter order, non-key values first
                        ' and then the key values. Example: for a, b, c with key b, pv holds a, c,
                        ' b.
                        If Not pkcol.Contains(i) Then n += 1 : pv(n) = vals(i)
                    Next
                    For Each k As Integer In pkcol
                        n += 1 : pv(n) = vals(k)
                    Next
                    Dim nrows As Integer = 0
                    If load_exec_parms(db, qupd, update_sql, pv, n, stat, ca, result, sqlstate, nrows) Then
                        If nrows > 0 Then
                            numupd += 1
                            done = True
                        ElseIf Not lo.insert_mode Then
                            numnotupd += 1
                            done = True
                        End If
                    Else
                        ' A failed update ends the row as an error; it is not retried as an
                        ' insert.
                        sqltype = "Update " : done = True
                    End If
                End If
                If Not done Then
                    If load_exec_parms(db, qins, insert_sql, vals, ncols, stat, ca, result, sqlstate, 0) Then
                        numok += 1
                    Else
                        sqltype = "Insert "
                    End If
                End If
                If sqltype <> "" Then
                    ' the rejected row goes to the dup or error file; "l" is the Error Handling limit
                    Dim is_dup As Boolean = sqltype = "Insert " And (sqlstate = "23505" Or InStr(result, "uplicate") > 0)
                    ' load_data_error updates numdup, numerr, the written flags and errcommit
                    ' through its ByRef arguments. errcommit later decides between commit and
                    ' rollback.
                    Dim r As String = load_data_error(line, data, vals, lo.rows_read, is_dup, numdup, numerr, dupx_written, errorx_written, result, "", errcommit, sqltype, nfields, ncols, lv)
                    If r = "o" Then stopped = "Load stopped: the rejected row could not be written to " & IIf(is_dup, lo.actual_dupfile, lo.actual_errorfile) : Exit Do
                    lo.dup_rows_written = numdup : lo.error_rows_written = numerr
                    If r = "l" Then stopped = "Load stopped after " & IIf(is_dup, "a duplicate row: ", "an error: ") & result : Exit Do
                ElseIf in_trans And lo.rows_before_commit > 1 AndAlso (numok + numupd) Mod lo.rows_before_commit = 0 Then
                    db_commit(db, False, False)
                End If
nextrow:
                If maxrows > 0 And lo.rows_read >= maxrows Then Exit Do
                ' Every 100 rows read, the status text is refreshed and DoEvents lets a click on
                ' the abort button set abort, which ends the loop here.
                If lo.rows_read Mod 100 = 0 Then
                    If stat IsNot Nothing Then stat.Text = "Rows read=" & lo.rows_read & ". Loaded=" & (numok + numupd)
                    DoEvents()
                    If abort Then stopped = "Load aborted by the user" : Exit Do
                End If
            Loop
            ' The reader is closed on the normal path only. An exception skips it, since Finally
            ' does not close the reader.
            reader.close()

            ' In a preview worked stays False, and the message holds the preview lines rather than
            ' a load summary.
            If preview Then
                worked = False
                rc = MsgBoxStyle.Information
                Return load_end("Preview of the first " & format_word("row", lo.rows_read) & " (no rows loaded):" & vbCrLf & preview_text.ToString, ca, abortbutton)
            End If

            lo.rows_loaded = numok + numupd
            ' Inserted rows are reported when insert_mode is on or when this is not an update
            ' load.
            msg = load_msg(lo.insert_mode Or Not lo.update_mode, lo.update_mode, numok, numupd, numdup, numerr, numnotupd, blank_rows, cond_rows, lv)
            If stopped <> "" Then msg = stopped & ". " & msg
            If do_script Then msg = format_word("statement", numok) & " written to " & scriptfile
            worked = True
            ' A stopped load is shown as failed (16), even though its rows so far count as loaded.
            ' Rejected rows give 48, and otherwise 0.
            rc = IIf(stopped <> "", 16, IIf(numdup + numerr > 0, 48, 0))
            If lo.reportx <> 0 Then
                load_print_reportline(lo, "Rows read=" & lo.rows_read)
                load_print_reportline(lo, msg)
            End If
        Catch ex As Exception
            ' After an exception, msg is the error and rc is 16; worked stays as it was.
            msg = "Processing error at load_data: " & ex.Message
            err_msg_simple(fm, ex.Message, "")
            rc = 16
        Finally
            ' The prepared statements are kept open across all rows and closed only here, whether
            ' the load ended normally, early or with an exception.
            If qins IsNot Nothing Then qins.CloseQuery("load_data", True)
            If qupd IsNot Nothing Then qupd.CloseQuery("load_data2", True)
            If in_trans Then
                ' errcommit is True unless load_data_error cleared it, so the rows loaded in the
                ' transaction are committed unless the Error Handling choice asked for a rollback.
                If errcommit Then db_commit(db, False, False) Else db_rollback(db, False, False)
                db_trans(db, False, False)
            End If
            file_close(fscript)
            If lo.reportx <> 0 Then
                ' Errors closing the report file are ignored so that Finally always completes.
                Try
                    FileClose(lo.reportx)
                Catch
                End Try
                lo.reportx = 0
            End If
        End Try
        ' Returns from inside Try have already passed through load_end. This is the path for a
        ' load that ran to its end or failed with an exception.
        Return load_end(msg, ca, abortbutton)
    End Function

    ''' <summary>
    ''' Disables the buttons that load_data enabled, traces the message when debugging, and hands
    ''' the message back unchanged. Every return of load_data goes through it.
    ''' </summary>
    Private Function load_end(ByVal msg As String, ByVal ca As Button, ByVal abortbutton As ToolStripButton) As String
        If ca IsNot Nothing Then ca.Enabled = False
        If abortbutton IsNot Nothing Then abortbutton.Enabled = False
        If dbug Then mod_trace("load_data", msg)
        Return msg
    End Function

    ''' <summary>
    ''' Describes the source for the report file's header line; an unknown source type is returned
    ''' as is.
    ''' </summary>
    Private Function load_source_desc(ByVal lo As AQTLoadOptions) As String
        Select Case lo.source_type
            Case "F" : Return "file " & lo.filename
            Case "X" : Return "worksheet " & lo.sheetname & " of " & lo.filename
            Case "T" : Return "table " & lo.source_tname & " in " & lo.source_dbname
            Case "Q" : Return "query in " & lo.source_dbname
        End Select
        Return lo.source_type
    End Function

    ''' <summary>
    ''' Runs the statement sql with the values 1..n as its parameters: the first call prepares it
    ''' (with n text parameters), later calls execute it again with new values. Returns False with
    ''' the error and SQLSTATE when it fails; nrows is the number of rows the statement changed.
    ''' </summary>
    Private Function load_exec_parms(ByVal db As AQTDatabase, ByRef q As aqtdbinterface.aqtquery, ByVal sql As String, ByVal vals() As String,
                                     ByVal n As Integer, ByVal stat As ToolStripStatusLabel, ByVal ca As Button,
                                     ByRef result As String, ByRef sqlstate As String, ByRef nrows As Integer) As Boolean
        result = "" : sqlstate = "" : nrows = 0
        ' The statement is prepared once, on the first call, and the query is kept in q by
        ' reference. Later calls only execute it again, and the caller closes q.
        If q Is Nothing Then
            If db Is Nothing OrElse db.dbobj Is Nothing Then
                result = "Not connected"
                Return False
            End If
            q = db.dbobj.CreateQuery(-1)
            If q Is Nothing Then
                result = db.dbobj.GetError
                Return False
            End If
            Dim rc As Integer = q.Prepare(sql)
            ' A failed prepare closes the query and resets q to Nothing, so the next call tries to
            ' prepare again.
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                result = q.GetError
                sqlstate = q.GetSQLState & ""
                q.CloseQuery("load_data", True)
                q = Nothing
                Return False
            End If
            q.ClearParms()
            For i As Integer = 1 To n
                ' Every parameter is bound as VARCHAR of up to 4000 characters, so values reach
                ' the database as text.
                q.AddParm("p" & i, SQL_VARCHAR, 4000, 0, True, SQL_PARAM_INPUT)
            Next
            ' The query's key is kept in the cancel button's Tag.
            If ca IsNot Nothing Then ca.Tag = q.GetKey
        End If
        ' Only values 1..n are passed. This lets a caller use an array larger than the statement
        ' needs, as the update does with pv.
        Dim pv(n) As String
        For i As Integer = 1 To n
            pv(i) = vals(i)
        Next
        Dim ok As Boolean = False
        Dim severe As Boolean = False
        do_sql_reexecute(q, ok, result, severe, pv, sqlstate)
        ' sqlexec_numrows is read right after the execute, since it holds the row count of the
        ' last statement run.
        nrows = sqlexec_numrows
        ' SQL_NO_DATA (an update or delete that found no row) is not an error
        If Not ok And Not severe Then
            ok = True
            result = ""
            nrows = 0
        End If
        If sqlstate Is Nothing Then sqlstate = ""
        Return ok
    End Function

    ''' <summary>
    ''' Gives the rows of a load source one at a time as arrays of field values.
    ''' </summary>
    Friend Class load_source_reader
        ''' <summary>
        ''' lo is read for the source settings and also changed: xl_use_native and the Excel start
        ''' and end rows and columns.
        ''' </summary>
        Private lo As AQTLoadOptions
        Private stat As ToolStripStatusLabel
        Private ca As Button
        Private abortbutton As ToolStripButton
        Private xs As Microsoft.Office.Interop.Excel.Worksheet
        Private xsi As Syncfusion.XlsIO.IWorksheet
        Private wb As Syncfusion.XlsIO.IWorkbook
        Private sr As System.IO.StreamReader
        Private q As aqtdbinterface.aqtquery
        ''' <summary>
        ''' ncols is the number of result columns of a table or query source, and fixes the width of
        ''' every fetched row.
        ''' </summary>
        Private ncols As Integer
        Private delim As String
        Private sdelim As String
        ''' <summary>
        ''' xlrow is the worksheet row read last; read_row adds one before reading.
        ''' </summary>
        Private xlrow As Integer

        Public Sub New(ByVal lo As AQTLoadOptions, ByVal stat As ToolStripStatusLabel, ByVal ca As Button, ByVal abortbutton As ToolStripButton,
                       ByVal xs As Microsoft.Office.Interop.Excel.Worksheet, ByVal wb As Syncfusion.XlsIO.IWorkbook)
            Me.lo = lo : Me.stat = stat : Me.ca = ca : Me.abortbutton = abortbutton : Me.xs = xs : Me.wb = wb
        End Sub

        Public Function open() As String
            Select Case lo.source_type
                Case "F"
                    ' The delimiter is decoded from the options and defaults to a comma. An empty
                    ' string delimiter turns off quote handling.
                    delim = load_delim_decode(lo.delim)
                    If delim = "" Then delim = ","
                    sdelim = lo.sdelim & ""
                    Dim enc = Get_Encoding(lo.file_encoding)
                    If enc IsNot Nothing Then
                        sr = New System.IO.StreamReader(lo.filename, enc)
                    Else
                        sr = New System.IO.StreamReader(lo.filename)
                    End If
                    ' the heading line, then the lines before startrow
                    If lo.fileheader Then sr.ReadLine()
                    For i As Integer = 2 To lo.startrow
                        If sr.EndOfStream Then Exit For
                        sr.ReadLine()
                    Next
                Case "X"
                    ' A workbook opened through Syncfusion is preferred over the interop worksheet
                    ' and switches cell reads to the native path.
                    If wb Is Nothing And xs Is Nothing Then Return "The worksheet " & lo.sheetname & " is not open"
                    If wb IsNot Nothing Then
                        Dim errmsg As String = ""
                        xsi = excel_open_sheet(wb, lo.sheetname, errmsg)
                        If xsi Is Nothing Then Return IIf(errmsg <> "", errmsg, "Worksheet " & lo.sheetname & " not found")
                        lo.xl_use_native = True
                    End If
                    excel_check_startend_rowcol(lo, xs, xsi)
                    ' xlrow starts one row before the first data row, and one row later when the
                    ' first row is a heading.
                    xlrow = lo.xl_start_row - 1
                    If lo.fileheader Then xlrow += 1
                Case "T", "Q"
                    Dim sdb As AQTDatabase = get_db(lo.source_dbname)
                    If sdb Is Nothing Then Return "The source database " & lo.source_dbname & " is not connected"
                    ' A table source reads every column of the table; a query source runs the
                    ' query text as given.
                    Dim sql As String = IIf(lo.source_type = "Q", lo.querytext, "select * from " & lo.source_tname)
                    Dim ok As Boolean, res As String = "", nc As Integer = 0
                    do_sql_new(sdb, sql, "load_data", 0, 10000, Nothing, "P", ok, res, nc, False, stat, ca, q, False, False, False, True, True,
                               Nothing, Nothing, True, True, 1, False, 1, False, False, True, False, True, False, False, False, Nothing, False, False,
                               Nothing, Nothing, Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
                    ' nc returns the number of result columns, which sizes the rows read by
                    ' read_row.
                    If Not ok Or q Is Nothing Then Return "Error reading the source: " & res
                    ncols = nc
                Case Else
                    Return "Loading from source type " & lo.source_type & " is not available here"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' The next row's fields (0-based) and its text; False at the end.
        ''' </summary>
        Public Function read_row(ByRef fields() As String, ByRef line As String) As Boolean
            Select Case lo.source_type
                Case "F"
                    If sr Is Nothing OrElse sr.EndOfStream Then Return False
                    line = sr.ReadLine()
                    ' a quoted field may hold line breaks
                    Do While sdelim <> "" AndAlso (line.Length - line.Replace(sdelim, "").Length) / sdelim.Length Mod 2 = 1 AndAlso Not sr.EndOfStream
                        line = line & vbCrLf & sr.ReadLine()
                    Loop
                    ' line keeps the full text, so a rejected row can be written to the dup or
                    ' error file as read.
                    fields = split_fields(line, delim, sdelim)
                    Return True
                Case "X"
                    xlrow += 1
                    ' Rows past xl_end_row end the source; the columns read run from xl_start_col
                    ' to xl_end_col.
                    If xlrow > lo.xl_end_row Then Return False
                    Dim l As New List(Of String)
                    For c As Integer = lo.xl_start_col To lo.xl_end_col
                        Dim isdate As Boolean = False, dd As Date
                        l.Add(Load_Get_Cell_Value(lo.xl_use_native, lo.xl_use_raw_value, xs, xsi, xlrow, c, isdate, dd))
                    Next
                    fields = l.ToArray
                    ' For worksheet rows the row text is the cell values joined with commas.
                    line = String.Join(",", fields)
                    Return True
                Case "T", "Q"
                    Dim data(ncols + 1) As String
                    ' FetchOne fills data from index 1, and a non-zero return code means there are
                    ' no more rows.
                    Dim rc As Integer = q.FetchOne(data, 10000, Nothing, True, False, False, False, False, opt.right_trim.value, "", "", "", False, False)
                    If rc <> 0 Then Return False
                    Dim f(ncols - 1) As String
                    For i As Integer = 1 To ncols
                        f(i - 1) = data(i)
                    Next
                    fields = f
                    ' Null values are written as empty strings in the row text.
                    line = String.Join(",", f.Select(Function(x) IIf(x Is Nothing, "", x)).ToArray)
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Safe to call more than once, since each resource is reset to Nothing once it is closed.
        ''' </summary>
        Public Sub close()
            If sr IsNot Nothing Then sr.Close() : sr = Nothing
            If q IsNot Nothing Then q.CloseQuery("load_data_src", True) : q = Nothing
        End Sub

        ''' <summary>
        ''' Splits a delimited line; values between string delimiters may hold the delimiter, and a
        ''' doubled string delimiter stands for one.
        ''' </summary>
        Friend Shared Function split_fields(ByVal line As String, ByVal delim As String, ByVal sdelim As String) As String()
            Dim r As New List(Of String)
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            Dim inq As Boolean = False
            Dim wasquoted As Boolean = False
            Do While i < line.Length
                ' Inside quotes, a doubled string delimiter adds one delimiter to the value.
                ' Outside quotes, the pair opens and closes an empty quoted value.
                If sdelim <> "" AndAlso String.CompareOrdinal(line, i, sdelim, 0, sdelim.Length) = 0 Then
                    If inq AndAlso String.CompareOrdinal(line, i + sdelim.Length, sdelim, 0, sdelim.Length) = 0 Then
                        sb.Append(sdelim)
                        i += 2 * sdelim.Length
                        Continue Do
                    End If
                    inq = Not inq
                    wasquoted = True
                    i += sdelim.Length
                    Continue Do
                End If
                ' A delimiter between quotes is kept as part of the value.
                If Not inq AndAlso String.CompareOrdinal(line, i, delim, 0, delim.Length) = 0 Then
                    ' Unquoted values are trimmed, but a quoted value keeps its spaces. Example:
                    ' 1, "a,b" , c gives "1", " a,b " and "c", since the spaces next to the quotes
                    ' are kept.
                    r.Add(IIf(wasquoted, sb.ToString, sb.ToString.Trim))
                    sb.Clear()
                    wasquoted = False
                    i += delim.Length
                    Continue Do
                End If
                sb.Append(line(i))
                i += 1
            Loop
            ' The last field is always added, so an empty line gives one empty field and a line
            ' ending in the delimiter gives an empty last field.
            r.Add(IIf(wasquoted, sb.ToString, sb.ToString.Trim))
            Return r.ToArray
        End Function
    End Class

End Module
