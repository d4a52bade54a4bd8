Imports aqtdbinterface.aqtdatabase
Imports Xceed.Grid


Partial Module ModLoad
    ''' <summary>
    ''' These collections are module-wide and shared by every load run in the process.
    ''' </summary>
    Public load_files As Collection
    Public load_tables As Collection
    Public load_tables_source As Collection
    Public load_files_excel As Collection

    Public load_files_json As Collection
    Public load_files_xml As Collection

    Public load_filename As String

    ''' <summary>
    ''' load_unformat_mode compares lowercased input against these values, so they must stay
    ''' lowercase.
    ''' </summary>
    Public Const LOAD_LOAD As String = "load"
    Public Const LOAD_UPDATE As String = "load-update"
    Public Const UPDATE_ As String = "update"

    Public load_options As AQTLoadOptions
    Public load_options_mult As AQTLoadOptionsMult


    ' <summary>
    ' Builds full datatype name, substituting our simplified internal coltype and coldec values into something like dbms type "DECIMAL(9,2)" etc.
    ' </summary>
    Public Function get_datatype(ByRef db As AQTDatabase, ByRef dt As String, ByRef dl As Integer, ByRef ds As Short, increase_varchar As Boolean) As String
        Dim vardatatype = ""
        Dim fullcoltype As String
        Select Case dt

            Case "N"
                ' Whole numbers of more than 4 digits get a wide type so a 5+ digit value cannot
                ' overflow INTEGER. For example, dl=4 gives INTEGER and dl=5 gives DECIMAL or
                ' DOUBLE by database type.
                If ds = 0 Then   ' fractional piece is zero...
                    If dl > 4 Then 'greater than 5 characters, so could be overflow if load converts it to numeric - so use larger field
                        Select Case db.aqt_type
                            Case "M", "P"
                                vardatatype = "DECIMAL"
                            Case "O"
                                vardatatype = "DOUBLE PRECISION"
                            Case Else
                                vardatatype = "DOUBLE"
                        End Select
                    Else
                        vardatatype = "INTEGER"
                    End If
                Else
                    Select Case db.aqt_type
                        Case "A"
                            vardatatype = "NUMBER"
                        Case "M"
                            vardatatype = "DECIMAL"
                        Case Else
                            ' Precision is integer digits plus fraction digits, so dl=3, ds=2
                            ' gives DECIMAL(5,2).
                            vardatatype = "DECIMAL(" & dl + ds & "," & ds & ")"
                    End Select
                End If
            Case "C"
                Select Case db.aqt_type
                    Case "O"
                        fullcoltype = "VARCHAR2"
                    Case Else
                        fullcoltype = "VARCHAR"
                End Select
                Dim test_dl = dl
                If increase_varchar Then
                    'temporary to fix old AQT problem of squeezing too tight... bumping by 50% always now to avoid conversion errors during loading
                    dl = test_dl * 1.5
                End If
                vardatatype = fullcoltype & "(" & dl & ")"
            Case "D"
                Select Case db.aqt_type
                    Case "D", "3", "4", "P"
                        vardatatype = "DATE"
                    Case "O"
                        vardatatype = "DATE"
                    Case Else
                        vardatatype = "DATETIME"
                End Select
            Case "S"
                Select Case db.aqt_type
                    Case "D", "3", "4"
                        vardatatype = "TIMESTAMP"
                    Case "O", "P"
                        vardatatype = "TIMESTAMP"
                    Case Else
                        vardatatype = "DATETIME"
                End Select
            Case "T"
                Select Case db.aqt_type
                    Case "D", "3", "4", "P"
                        vardatatype = "TIME"
                    Case "O"
                        vardatatype = "VARCHAR2(" & dl & ")"
                    Case Else
                        vardatatype = "DATETIME"
                End Select
        End Select

        ' An unrecognised dt falls through every case and returns an empty string.
        Return vardatatype

    End Function

    Public Sub get_val_datatype(ByRef s As String, ByRef dtype As String, ByRef dlen As Integer, ByRef dec As Short)
        'figures out data type and length of passed string, from simple scan of contents

        dtype = ""
        dlen = 0
        dec = 0
        ' Blank or null-marker values leave dtype empty with length and decimals at zero, so they
        ' add no type evidence.
        If Trim(s) = "" Then Exit Sub
        If isnullstring(s) Then Exit Sub
        If IsNumeric(s) Then
            dtype = "N"
            ' Length counts characters before the dot, including any sign, and dec counts
            ' characters after it. For example, "123.45" gives dlen=3, dec=2, which get_datatype
            ' turns into DECIMAL(5,2) on the default branch; "-12.5" gives dlen=3, dec=1.
            Dim dot As Short = InStr(s, ".")
            If dot = 0 Then
                dlen = Len(s)
                dec = 0
            Else
                dlen = Len(Left(s, dot - 1))
                dec = Len(Mid(s, dot + 1)) 'length of fraction
            End If
        Else
            dtype = "C"
            dlen = Len(s)

            ' Only the first 10 characters are tested for a date when the value is longer, so
            ' "2001-01-01 10:00" is classed as S. dlen still holds the full string length from
            ' above.
            If Len(s) > 10 Then
                If IsDate(Left(s, 10)) Then
                    dtype = "S" 'in case first 10 chars are dates... split into date and time
                End If
            Else
                ' A short value that parses as a date becomes D, or T when it contains a colon.
                ' Values that are not dates stay C.
                If IsDate(s) Then
                    dtype = "D"
                    If InStr(s, ":") > 0 Then dtype = "T"
                End If
            End If

        End If

    End Sub

#Region "Running load"


    Public Function load_data_gen_insert_values(ByRef db As AQTDatabase, ByRef numcols As Short, ByRef loadsql As String, ByRef parm_part As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef do_todate As Boolean, ByRef vals() As String, ByRef parminfo As Collection, ByRef sqlstate As String) As String
        'generates both the actual fixed sql including all the literals, and also the parameterized part if it exists. Generates both so we can test with exec-immediate if useful as we develop now.
        '2. ask if odbc driver wants sql presented as parameterized or literal. if latter we have to use immediate exec always on any odbc driver (if issues, then could test for non-standard datetime coming into a driver, or datatype mismatch - hard to find meaningful issue where parameterized works and literal doesn't other than bad cast of string to integer which seems unimportant if we don't have explicit add option. always exec-immediate seems fine to me.))
        '3. parameterized sql execs as per above, literal is immed exec
        'don't want to mess with login and create parm though so only include stuff if a parallel processing thread of some kind maybe limit to keep too many from running at once maybe good

        On Error GoTo err_handler
        load_data_gen_insert_values = ""

        Dim sql As String = ""
        Dim one_sql As String
        Dim fval, sval As String
        Dim parmnum As Short = 0
        parm_part = ""
        Dim parm_specific_part As String = ""
        Dim concat_it As Boolean = False

        sqlstate = ""

        sql = "("
        parmnum = 0
        Dim col As Short
        ' parmnum counts only file-bound values, so sql_parms_* are indexed by marker order, not
        ' column number. For example, if only columns 2 and 5 are bound, they fill slots 1 and 2.
        For col = 1 To numcols
            sval = vals(col)
            If isaqtfile(sval) Then
                parmnum = parmnum + 1
                sval = vals(col) ' parmvals will over-ride 'real' data value... this is essentially literal in the parameter file
                one_sql = ""
                fval = ""
                parm_specific_part = parm_text(parmnum, sval, one_sql, fval)

                concat_it = True
                parm_part = concat(parm_part, parm_specific_part, vbCrLf)

                'note here, if it is an AQT file, we haven't obtained any dtype info since we haven't tried executing anything yet to sniff the answer out - or have we? to come... so turn on all parmbound fields that correspond to aqtfile parms
                sql = sql & "?" & IIf(col < numcols, ",", "")
                sql_parms_value(parmnum) = vals(col)
                sql_parms_ptype(parmnum) = SQL_PARAM_INPUT
                sql_parms_dtype(parmnum) = ""
                sql_gotsomeparms = True ' sets this to indicate we have parameterized sql we're running

            Else
                'get parm type from parminfo collection built at initial creation of insert sql
                'might need another parm list for date (current date or minute or seconds or whatever) and maybe fractional seconds beyond normal datetime?
                '(have all cases covered?)
                'do date conversions in the format literals, which must be used due to need for do_todate conversions if applicable...
                'use input_todate flag in format_literal to drive do_todate correctly for all literals...
                '  "now" what parm type do we need to recognize?
                'maybe parm_offset so each file uses parms from the file or parmfile, sequentially assigned, if variability is required to be handled...

                Dim parmtype As Short
                Dim parmdtype As String
                Dim open_paren As String
                Dim base_dtype As String

                ' Columns beyond parminfo are formatted as char literals with parmtype 1. Columns
                ' within it use the base type before any "(".
                If col <= parminfo.Count Then
                    parmtype = CType(parminfo(col), aqtdbinterface.aqtparminfo).parmtype
                    parmdtype = CType(parminfo(col), aqtdbinterface.aqtparminfo).parmdtype
                    open_paren = "("
                    base_dtype = text_before(parmdtype, open_paren)
                Else
                    parmtype = 1 'this col is not a parameter and should be bound as literals.
                    base_dtype = "char"
                End If

                ' The separator here is ", " while bound markers use "," alone. Both produce a
                ' valid value list.
                sql = sql & format_literal(db, vals(col), parmtype, 0, do_todate, False, False, base_dtype, True) & IIf(col < numcols, ", ", "") 'create value list

            End If
        Next col
        ' loadsql receives the row's value list in parentheses. The function's own return value
        ' stays empty.
        loadsql = sql & ")"

        Exit Function
err_handler:
        Dim proc_name As String = "load_data_gen_insert"
        Dim edescr = Err.Description
        Dim msuffix As String = ""
        err_msg_simple(proc_name, edescr, msuffix)
        Err.Description = edescr

    End Function

    Public Function load_data_run_insert(ByRef db As AQTDatabase, ByRef numcols As Short, ByRef rows_read As Integer, ByRef lv As load_runvars, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sqlstate As String) As String

        'runs the insert against the database. we only run this once we have built as many rows as we can fit in an insert based on parameter rows. it may end up being only 1 insert if parmsql is not in operation.
        ' in batch mode we may have numcols=0 so don't loop.
        'that should be it... just have to decide if we want to see error messages of various kinds for inserts, and configure
        Const mname = "load_data_run_insert"
        Dim q As aqtdbinterface.aqtquery = Nothing
        load_data_run_insert = ""
        Try
            Dim state As Short
            Dim sql As String = lv.insert_statement.ToString
            Dim iscomplete As Boolean = False
            Dim errmsg As String = ""

            If db Is Nothing Then GoTo no_query
            If db.dbobj Is Nothing Then GoTo no_query


            q = db.dbobj.CreateQuery(-1)
            If q Is Nothing Then
                iscomplete = False
                load_data_run_insert = db.dbobj.GetError
                GoTo no_query
            End If

            ' Async mode is switched off only when more than 10 rows have been read.
            If rows_read > 10 Then
                q.SetAsyncMode(aqtdbinterface.aqtquery.SQLSetStmtAttrConstants.SQL_ASYNC_ENABLE_OFF)
            End If

            ' The cancel button carries the query key in its Tag, so a cancel can target this
            ' statement while it runs.
            If Not ca Is Nothing Then
                ca.Enabled = True
                ca.Tag = q.GetKey
            End If

            state = q.ExecDirect(sql)  'so data goes in.
            ' SQL_SUCCESS_WITH_INFO is also treated as not complete, so its message is returned.
            ' With dodiag set, the diagnostic text replaces the plain error.
            If state <> SQL_SUCCESS Then
                iscomplete = False
                errmsg = q.GetError
                If state = SQL_SUCCESS_WITH_INFO And dodiag Then errmsg = q.GetDiagInfo
                sqlstate = q.GetSQLState
            End If

            If Not iscomplete Then load_data_run_insert = errmsg

            If load_data_run_insert <> "" And dbug Then
                Dim t As String = rows_read
                ' When one statement carries several rows, the trace reports the row range rather
                ' than the single row count.
                If lv.insert_statement_count > 1 Then
                    t = lv.insert_first_row & " to " & lv.insert_last_row
                End If
                mod_trace(mname, "Error procesing row=" & t & "." & errmsg, "", "", "", "", "", "", "")
                mod_trace(mname, "sql=", clean_text(sql, 200), "", "", "", "", "", "")
            End If

no_query:

        Catch ex As Exception
            err_msg_simple(mname, ex.Message, "")
            load_data_run_insert = ex.Message
        Finally
            ' The query is closed on every path, including the jumps to no_query and exceptions.
            If Not q Is Nothing Then q.CloseQuery(mname, True)
        End Try

    End Function

    Public Function load_data_do_update(ByRef db As AQTDatabase, ByRef numcols As Short, ByRef colnames() As String, ByRef pkcolnum() As Short, ByRef rows_read As Integer, ByRef updatesql As String, ByRef runit As Boolean, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef do_todate As Boolean, ByRef full_tabname As String, ByRef vals() As String, ByRef parminfo As Collection, ByRef sqlstate As String) As String
        'builds the update statement for this row and runs it...
        'also uses the same parameter set rules that are used in insert, to allow update to also use a constant set of values in a parameter file if useful

        Dim rows_affected As Integer
        On Error GoTo err_handler
        Const mname = "ModLoad>Load_data_do_update"

        Dim col_val_pairs As String = ""
        Dim parmbound_col_val_pairs As String = ""
        Dim parmlist As String = ""
        Dim where_list As String = ""
        Dim col_val_pair As String = ""
        Dim sql_success As Boolean = False
        Dim bound_in_where_part As Boolean = False
        Dim parm_stmt As String = ""

        Dim errmsg = ""
        sqlstate = ""

        Dim parmnum As Short = 0
        Dim col As Short
        For col = 1 To numcols
            Dim sval As String = vals(col)
            If isaqtfile(sval) Then
                'we're bound, so parm_text is the ?. All other values are literal
                'if not bound but aqtfile(), then derived from one of the files we're loading data from, so it IS bound. True except for in-line literals which are here not parameter files.
                parmnum = parmnum + 1
                sval = vals(col) ' parmvals will over-ride 'real' data value... this is essentially literal in the parameter file
                Dim s1, s2 As String
                s1 = ""
                s2 = ""
                parm_stmt = parm_text(parmnum, sval, s1, s2)
                parmlist = concat(parmlist, parm_stmt, vbCrLf)

                sql_parms_value(parmnum) = vals(col)
                sql_parms_ptype(parmnum) = SQL_PARAM_INPUT
                sql_parms_dtype(parmnum) = ""

                sql_gotsomeparms = True ' sets this to indicate we have parameterized sql we're running
                parmbound_col_val_pairs = "?"
            Else


                Dim parmtype As Short
                If col <= parminfo.Count Then
                    parmtype = CType(parminfo(col), aqtdbinterface.aqtparminfo).parmtype
                Else
                    parmtype = 1 'this col is not a parameter and should be bound as literals.
                End If

                parmbound_col_val_pairs = format_literal(db, vals(col), parmtype, 0, do_todate, False, False, "", False)
            End If

            col_val_pair = colnames(col) & "=" & parmbound_col_val_pairs

            bound_in_where_part = False
            Dim x As Short
            ' A column goes into the WHERE clause when its number appears among the first
            ' indnum(3) entries of pkcolnum. Every other column goes into SET.
            For x = 1 To indnum(3)
                If pkcolnum(x) = col Then
                    bound_in_where_part = True
                End If
            Next x

            If bound_in_where_part Then
                'concat it on using the and symbol
                where_list = concat(where_list, col_val_pair, " And ")
            Else
                col_val_pairs = concat(col_val_pairs, col_val_pair, ", ")
            End If
        Next col

        'build full update command from all the parts. should be exactly same as passed in update statement
        'if not true, then test and trap here for debugging.
        Dim update_stmt As String = "update " & full_tabname & " Set " & col_val_pairs & " where " & where_list
        ' updatesql returns the statement with any parameter statements placed ahead of it, but
        ' only update_stmt itself is executed below.
        updatesql = update_stmt

        If parmlist <> "" Then
            updatesql = parmlist & vbCrLf & updatesql 'put parm statements prior to actual run
        End If

        If runit Then
            'run the update statement. If success, set numupd+=1, if fails set numerr+=1.
            'set num updated = 0 at start, and also numdup for dups and num notupd - num set to update where not found, then overall success will reflect that and we can display in result area for user.
            'result area is a later step though
            do_sql_new(db, update_stmt, mname, opt.maxrows(db), opt.maxcol(db), Nothing, "N", sql_success, errmsg, rows_affected,
                       False, stat, ca, Nothing, True, False, False, False, False, Nothing,
                       Nothing, False, False, 1, False, 1, False, False, True, False,
                       True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing,
                       Nothing, Nothing, Nothing, sqlstate, Nothing, True)

            ' An empty return means success. A failure returns the database error text, and a
            ' runtime error returns "Processing error".
            If Not sql_success Then
                load_data_do_update = errmsg
            End If


            If load_data_do_update <> "" And Module1.dbug Then
                mod_trace(mname, "Error procesing row=" & rows_read & ". SQL Is: ", update_stmt, "", "", "", "", "", "")
            End If
        End If


        Exit Function
err_handler:
        Dim descr = Err.Description
        Dim msuffix As String = ""
        err_msg_simple(mname, descr, msuffix)
        Err.Description = descr
        Return "Processing error"

    End Function

    Function load_msg(ByRef do_insert As Boolean, ByRef do_update As Boolean, ByRef numok As Integer, ByRef numupd As Integer, ByRef numdup As Integer, ByRef numerr As Integer, ByRef numnotupd As Integer, ByRef blank_rows_bypassed As Integer, ByRef condition_rows_bypassed As Integer, ByVal lv As load_runvars) As String

        Dim m As String

        m = ""
        If do_insert Then
            ' Message parts are joined with ". ". The duplicate count appears only for insert-only
            ' runs and the not-found count only for update-only runs.
            m = "Loaded OK=" & numok
        End If
        If do_update Then
            If m <> "" Then m = m & ". "
            m = m & "Updated OK=" & numupd
        End If

        If lv.bulk_insert Then
            If m <> "" Then m = m & ". "
            m = m & "Inserts run=" & lv.num_insert_stmts_run & ". Inserts successful=" & lv.num_insert_stmts_success
        End If
        If do_insert And Not do_update Then
            m = m & ". Dups rejected=" & numdup
        End If

        If do_update And Not do_insert Then
            m = m & ". Rows not found=" & numnotupd
        End If

        m = m & ". Other error=" & numerr

        ' Bypass counts are shown only when non-zero.
        If blank_rows_bypassed > 0 Then
            m = m & ". Blank lines ignored=" & blank_rows_bypassed
        End If
        If condition_rows_bypassed > 0 Then
            m = m & ". Lines ignored due to Ignore condition=" & condition_rows_bypassed
        End If

        Return m

    End Function
#End Region

#Region "Utility for load"
    Public Function load_format_mode(ByRef s As Short) As String
        'when passed a numeric value representing a mode, maps it to the appropriate string
        'with more modes, need this for saving options also, while the numbers are runtime-ish values
        Select Case s
            ' Codes 0, 1 and 2 map to the mode strings, and any other code gives an empty string.
            ' load_unformat_mode is the inverse.
            Case 0
                Return LOAD_LOAD
            Case 1
                Return LOAD_UPDATE

            Case 2
                Return UPDATE_

            Case Else
                Return ""
        End Select
    End Function


    Public Function load_gen_parm(ByRef db As AQTDatabase, ByRef DataType As String) As String
        Dim parm = "?"

        ' Date conversion wrapping applies only when todate is on and the database type is O. DATE
        ' uses the date form and any TIMESTAMP variant uses the timestamp form.
        If load_options.todate AndAlso db.aqt_type = "O" AndAlso
            StrComp(DataType, "DATE", CompareMethod.Text) = 0 Then
            parm = ODBCCode.format_date_todate(db, "?", False)
        ElseIf load_options.todate AndAlso db.aqt_type = "O" AndAlso
            DataType.StartsWith("TIMESTAMP", StringComparison.CurrentCultureIgnoreCase) Then
            parm = ODBCCode.format_date_totimestamp(db, "?", False, True)
        End If

        ' This check runs after the date checks and overrides them for type E. Numeric types are
        ' tested on the name before "(", but convert uses the full type. For example,
        ' "DECIMAL(9,2)" gives "convert(DECIMAL(9,2),?)".
        If db.aqt_type = "E" Then
            Dim t = DataType
            Dim point = InStr(t, "(")
            If point > 0 Then t = Left(t, point - 1)
            If is_coltype_numeric(db, t) Then
                parm = "convert(" & DataType & ",?)"
            Else 'just ? since sql server assumes correctly as current server laxity I guess
                parm = "?"
            End If
        End If


        Return parm

    End Function


    Public Function load_unformat_mode(ByRef s As String) As Short
        ' Unknown or empty mode text maps to 0, the plain load mode.
        Load_unformat_mode = 0
        Select Case LCase(s)
            Case LOAD_LOAD
                Load_unformat_mode = 0
            Case LOAD_UPDATE
                Load_unformat_mode = 1
            Case UPDATE_
                Load_unformat_mode = 2
        End Select
    End Function

    Public Function load_gen_insert_sql(ByRef db As AQTDatabase,
                                        ByRef source_db As AQTDatabase,
                                        ByRef numcols As Short,
                                        ByRef full_table_name As String,
                                        ByRef full_typelist() As String,
                                        ByRef numtypes As Short,
                                        colnames() As String, oracle_bulk_insert As Boolean) As String

        On Error GoTo err_handler
        Dim ins As String = ""

        Dim one_sql As String
        Dim col As Short
        Dim dbowner As String

        ' numtypes is overwritten here. Columns past the upper bound of full_typelist get a plain
        ' "?" with no type-specific wrapping.
        numtypes = UBound(full_typelist)

        For col = 1 To numcols
            one_sql = "?"
            If col <= numtypes Then
                one_sql = load_gen_parm(db, full_typelist(col))
            End If
            ins = ins & one_sql & IIf(col < numcols, ",", "")
        Next col

        ' The logon database prefix is only added when the target is the same object as the
        ' source, the type is E and the logon database is non-blank.
        If Equals(db, source_db) And db.aqt_type = "E" And db.logon_database <> "" Then
            dbowner = db.logon_database & "."
        Else
            dbowner = ""
        End If


        Dim catpart As String = ""
        Dim optcatpart As String = ""

        ' When the database quotes names with double quotes, the column list is taken verbatim
        ' from load_options.column_spec. Otherwise each name is dequoted and reformatted for the
        ' database.
        If db.dbms_char_left = """" Then
            optcatpart = load_options.column_spec
        Else
            optcatpart = ""
            For col = 1 To numcols
                optcatpart = optcatpart & format_col_name(db, dequote(colnames(col)), False, False)
                If col < numcols Then optcatpart = optcatpart & ", "
            Next col
        End If

        load_gen_insert_sql = "insert " & catpart & "into " & dbowner & full_table_name & " (" & optcatpart & ") values"

        ' In insert_mode the statement ends at "values" so callers can append one or more row
        ' value lists. Otherwise it carries a single parameter list.
        If Not load_options.insert_mode Then
            load_gen_insert_sql = load_gen_insert_sql & "(" & ins & ")"
        End If

        ' Bulk mode replaces the whole statement with the "into ... values" clause. Row value
        ' lists are appended later, and load_data_gen_sql_oracle wraps the result in "insert all"
        ' ... "select 1 from dual".
        If oracle_bulk_insert Then  'we'll assume this flag is only on for oracle if bulk insert is supported...
            load_gen_insert_sql = "into " & dbowner & full_table_name & " (" & optcatpart & ") values"
        End If


        Exit Function
err_handler:
        catpart = "load_gen_insert_sql"
        Dim edescr = Err.Description
        Dim msuffix As String = ""
        err_msg_simple(catpart, edescr, msuffix)
        Err.Description = edescr

    End Function

    Private Sub load_data_gen_sql_oracle(ByVal lv As load_runvars)
        'in progress, bulk insert for oracle only
        If lv.oracle_bulk_insert Then
            ' INSERT ALL needs a trailing subquery. Selecting one row from dual makes each INTO
            ' clause run exactly once.
            lv.insert_statement.Insert(0, "insert all")
            lv.insert_statement.Append(vbCrLf & "select 1 from dual")
        End If
    End Sub

    Public Function load_gen_upd_sql(ByRef db As AQTDatabase, ByRef numcols As Short, ByRef colnames() As String, ByRef pkcolnum() As Short, ByRef do_todate As Boolean, ByRef full_tabname As String, ByRef parm_xref() As Short, ByRef full_typelist() As String, ByRef numtypes As Short) As String

        On Error GoTo err_handler
        Dim cols_part As String = ""
        Dim setcols As String = ""
        Dim wherecols As String = ""
        Dim col As Short
        Dim anind As Short
        Dim iswherecol As Boolean
        Dim setval As String

        Dim grand_parmnum As Short = 0
        Dim parmnum As Short = 0
        load_gen_upd_sql = ""

        ' Without key columns no WHERE clause can be formed, so an empty statement is returned.
        If indnum(3) = 0 Then Exit Function

        ' Key-column parameters are placed after all SET parameters in parm_xref. For example,
        ' with 5 columns of which 2 are key columns, SET columns fill parm_xref(1) to parm_xref(3)
        ' and key columns fill parm_xref(4) and parm_xref(5), matching the order of ? markers in
        ' "set ... where ...".
        Dim firstwheredimension As Short = numcols - indnum(3) 'if there are c columns, one of which is 3 columns of pk, then wheres start after the col 'c-2' - ie the third-to-last column, because we construct x=?, and x is the col name.

        For col = 1 To numcols
            iswherecol = False
            For anind = 1 To indnum(3)
                If pkcolnum(anind) = col Then
                    'given col is the col name in index, so now lets add...
                    'attach x=? when x is the col name...
                    iswherecol = True
                End If
            Next anind

            setval = "?"
            If col <= numtypes Then
                setval = load_gen_parm(db, full_typelist(col))
            End If
            setval = colnames(col) & "=" & setval


            If iswherecol Then
                parmnum = parmnum + 1
                parm_xref(firstwheredimension + parmnum) = col
                wherecols = concat(wherecols, setval, " and ")

            Else
                setcols = concat(setcols, setval, ", ")
                grand_parmnum = grand_parmnum + 1
                parm_xref(grand_parmnum) = col
            End If

        Next col
        load_gen_upd_sql = "update " & full_tabname & " set " & setcols & " where " & wherecols

        Exit Function
err_handler:
        cols_part = "load_gen_upd_sql"
        Dim edescr = Err.Description
        Dim msuffix As String = ""
        err_msg_simple(cols_part, edescr, msuffix)
        Err.Description = edescr
    End Function


    Public Function load_delim_decode(ByRef v As String) As String
        'choices for the load SEPARATED BY option. Not sure if the string values are handled by the parser, but esp. for all-special cases this will give us a good way to escape them.
        Dim t As String = LCase(v)
        ' Named delimiters are matched case-insensitively.
        Select Case t
            Case "tab"
                Return Chr(9)
            Case "space"
                Return Chr(32)
            Case "semi", "semicolon"
                Return Chr(59)
            Case "comma"
                Return Chr(44)
        End Select

        Dim disp As String = v
        ' A "0x" prefix means the rest is hex. If decoding fails, the error is logged and the
        ' input text is returned unchanged, as it is for any other value.
        If v.ToLower.StartsWith("0x") Then
            Try
                Dim t2 = Mid(v, 3)
                disp = HexToStr(t2)
            Catch ex As Exception
                Dim prefix As String = "Delimiter not a valid hex value"
                err_msg_debug(prefix, v, ex.Message)
            End Try
        End If
        Return disp

    End Function

#End Region

End Module
