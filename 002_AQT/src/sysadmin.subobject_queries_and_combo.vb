' Runs an admin object's linked queries and turns their rows into delimited text, and fills
' drop-down combos from a query or from a parameter's fixed value list.
' adm_get_subobject_from_dbs_obj runs each query in order and hands SQL beginning with "O" to
' adm_get_subobject_from_dbs_odbc_obj. Each output row is a Chr(3)-separated list of parameter
' values, closed by Chr(4). Output from several queries is merged by adm_combine_subobject_parts.
' All three routines fill the shared sql_parms_value slots before running SQL and use the
' module-level query_colnames, query_results_rows and query_results_cols.
Imports aqtdbinterface

Partial Module sysadmin

    '------------------------------------------------------------------------------------------------------------------
    ' Process subobject (linked) query data - DBS Object Version
    '   db (i)    - Temp DB
    '   adm (I)   - adm object
    '   Stat (I)  - Status text object
    '   Ca (I)    - Cancel button object

    Function adm_get_subobject_from_dbs_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef Stat As ToolStripStatusLabel, ByRef Ca As Button) As String
        Dim sql, sql1 As String
        Dim numqueries, qno, t1 As Short
        Dim stats, Qfault, showif As Boolean
        Dim editmode, fromparms As Boolean
        Dim rowno As Integer
        Dim fmttime, fetchtime, jtimer As Single
        Dim lastcol As Short
        Dim Qcomplete As String
        Dim Qs, sf As String
        Dim querylist(5) As String
        Dim col, i As Short
        Dim predata(10) As String
        Dim t, qp As Short
        Dim queryerr As String = ""

        Dim rows As Integer
        Dim cols As Short

        Dim newresults() As String
        Dim q As aqtquery
        Dim DBG As AQTDBGroup = db.db_group
        Dim normal_log As Boolean = False
        Dim dbgname As String = "adm_get_subobj_from_dbs"

        ' Every exit passes through a label: Bad reports the error, Finished closes an open query,
        ' and Done restores the cursor; paths that jump straight to Done return Nothing.
        On Error GoTo Bad
        q = Nothing
        ReDim newresults(1)
        If adm Is Nothing Then
            err_msg_debug(dbgname, "adm Nothing", "")
            GoTo Done
        End If
        If adm.queries Is Nothing Then
            err_msg_debug(dbgname, "adm.queries Nothing", "")
            GoTo Done
        End If
        If adm.queries.Count = 0 Then
            ' An object with no queries returns the nodata value without running anything.
            adm_get_subobject_from_dbs_obj = nodata
            GoTo Finished
        End If

        ' Initialise parameter sources query numbers, (set queries will set these
        ' later if they depend on other queries)
        For Each admp As admparm In adm.Parameters
            ' Resetting source_qno to 0 marks each parameter as unresolved; the row loop below
            ' caches a column mapping, or sets -1, only while it is still 0.
            admp.source_qno = 0
        Next

        numqueries = 0
        rowno = 0
        For Each admq As admquery In adm.queries ' Do all the queries in numeric order
            ' querylist has slots 1 to 5, one per query in the order adm.queries enumerates them;
            ' rows counts fetched rows for the current query only.
            numqueries = numqueries + 1
            querylist(numqueries) = ""
            rows = 0   ' Row counter
            ' Once any query is flagged "ascii", normal_log stays on for every later FetchOne in
            ' this run, since it is never reset.
            If admq.query_flag = "ascii" Then normal_log = True
            sql = admq.get_sql(db, DBG, False)
            If sql Is Nothing Then
                err_msg_debug(dbgname, "sql is Nothing", "")
                GoTo Done
            End If
            If (Len(sql) <> 0) Then
                For qp = 1 To 4  ' Generate the "where" parameters
                    If admq(qp) Is Nothing Then
                        err_msg_debug(dbgname, "admq parms is Nothing", qp.ToString())
                        GoTo Done
                    End If
                    ' The four where-parameters are expanded against this object into the shared
                    ' sql_parms_value slots; the ODBC path receives the same array as Parms.
                    sql_parms_value(qp) = adm_gen_sql_obj(db, admq(qp), adm, editmode, fromparms, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                Next
                If dbug Then
                    mod_trace(dbgname, "---------->", "SubObj=" & adm.title, " Queryno=" & numqueries & " Runif=" & admq.runif & " InParms=" & adm(1) & " " & adm(2) & " " & adm(3), " SQLParms=" & sql_parms_value(1) & " " & sql_parms_value(2) & " " & sql_parms_value(3) & " " & sql_parms_value(4), " Sql=" & clean_text(sql, 100), "", "", "")
                End If
                showif = True
                If admq.runif <> "" Then
                    ' The runif condition is expanded against the parent object, not this one;
                    ' when adm_check_condition is false the query is skipped and its querylist
                    ' entry stays empty.
                    sql1 = adm_gen_sql_obj(db, admq.runif, adm.ParentObj, editmode, fromparms, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    showif = adm_check_condition(sql1, True)
                    If Not showif Then GoTo skipradq   ' Skip if condition fails (only applies to sub-obj)
                End If

                If Left(sql, 1) = "O" Then ' Execute ODBC compatible query
                    ' The ODBC routine returns the finished row text itself and leaves its row
                    ' count in query_results_rows.
                    querylist(numqueries) = adm_get_subobject_from_dbs_odbc_obj(db, sql, adm, sql_parms_value, Stat, Ca)
                    rows = query_results_rows
                Else
                    If db.is_oracle Then sql = amend_oracle_system_query(db, sql)
                    ' Execute data query here
                    If dbug Then jtimer = DateAndTime.Timer
                    Cursor.Current = Cursors.WaitCursor

                    do_sql_new(db, sql, dbgname, 1000, 10000, Nothing, "P", stats, queryerr, cols, False, Stat, Ca, q, True, False, False, True, False, Nothing, Nothing, True, False, 1, False, 1, False, False, True, True, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)

                    If dbug Then fetchtime = fetchtime + (DateAndTime.Timer - jtimer)
                    ' A failed query, or one with no columns, ends the whole function, returning
                    ' the message followed by Chr(4); results of earlier queries are dropped.
                    If Not stats Or cols = 0 Then
                        errmsg = "Query failed with: " & queryerr
                        adm_get_subobject_from_dbs_obj = errmsg & Chr(4)
                        GoTo Finished
                    End If
                    ' newresults is sized to the column count for FetchOne, and the column names
                    ' go into query_colnames, which adm_gen_sql_obj receives with each row.
                    ReDim newresults(cols)  ' Column Names
                    For col = 1 To cols
                        query_colnames(col) = q.Columns(col).colname
                    Next
                    query_results_cols = cols

                    If dbug Then jtimer = DateAndTime.Timer

                    Cursor.Current = Cursors.WaitCursor
                    ' Control jumps to the fetch at skipq first; nextq is the per-row body, so the
                    ' loop repeats fetch-then-body until FetchOne returns non-zero.
                    GoTo skipq
nextq:
                    If dbug Then fetchtime = fetchtime + (DateAndTime.Timer - jtimer)
                    rows = rows + 1  ' Increment row number
                    lastcol = 1     ' Reset max column
                    ' "postindex" uses only the first row: the text between the first "(" and the
                    ' next ")" in column 1 becomes a list, so "IDX (A, B)" gives A Chr(4) B
                    ' Chr(4); without both brackets the entry stays empty.
                    If admq.query_flag = "postindex" Then
                        t1 = InStr(newresults(1), "(")
                        querylist(numqueries) = ""
                        If t1 > 0 Then
                            t = InStr(t1, newresults(1), ")")
                            If t > 0 Then
                                Qs = Mid(newresults(1), t1 + 1, t - t1 - 1)
                                querylist(numqueries) = Replace(Replace(Qs, " ", ""), ",", Chr(4)) & Chr(4)
                            End If
                        End If
                        GoTo endq
                    ElseIf Left(admq.query_flag, 5) = "split" Then
                        querylist(numqueries) = ""
                        ' "splitN" also uses only the first row, taking columns N at a time:
                        ' values in a group are joined by Chr(3) and the group closed by Chr(4),
                        ' so "split2" over a, b, c, d gives a Chr(3) b Chr(4) c Chr(3) d Chr(4). A
                        ' group whose first value is empty or null is left out, and an N of 0 or a
                        ' non-number counts as 1.
                        t = Val(Mid(admq.query_flag, 6))
                        If t = 0 Then t = 1
                        For col = 1 To cols Step t
                            For i = 0 To t - 1
                                If col + i <= cols Then Qs = newresults(col + i) Else Qs = ""
                                If isnullstring(Qs) Then Qs = ""
                                If Qs <> "" Then
                                    querylist(numqueries) = querylist(numqueries) & Qs
                                ElseIf i = 0 Then
                                    GoTo splitloop
                                End If
                                If i < t - 1 Then querylist(numqueries) = querylist(numqueries) & Chr(3)
                            Next
                            querylist(numqueries) = querylist(numqueries) & Chr(4)
splitloop:
                        Next
                        GoTo endq
                    Else

                        ' "invert" turns one row into up to 10 output rows: each non-Nothing
                        ' column value is saved in predata and cleared, then placed in column 1
                        ' with column 2 blank for its own pass. Without this flag lastcol stays 1,
                        ' giving one output row.
                        If admq.query_flag = "invert" Then
                            lastcol = 0
                            For i = 1 To cols
                                If newresults(i) IsNot Nothing And lastcol < 10 Then
                                    lastcol = lastcol + 1
                                    predata(lastcol) = newresults(i)
                                    newresults(i) = ""
                                End If
                            Next
                        End If


                        For col = 1 To lastcol
                            If admq.query_flag = "invert" Then
                                newresults(1) = predata(col)
                                newresults(2) = ""
                            End If

                            Qcomplete = ""

                            If dbug Then jtimer = DateAndTime.Timer

                            i = 0
                            ' Do all the parameters for the user prompt

                            For Each admp As admparm In adm.Parameters
                                i = i + 1
                                qno = admp.source_colno
                                sf = ""

                                ' Once a parameter is mapped to a column of this query, its value
                                ' is read straight from the row and formatted with source_func,
                                ' without calling adm_gen_sql_obj.
                                If admp.source_qno = numqueries And qno > 0 Then  ' get result of previous query
                                    Qs = admp.source_func
                                    sf = newresults(qno)
                                    If Len(Qs) > 0 Then
                                        sf = adm_format_value_obj(db, sf, Qs, admp)
                                    End If
                                Else
                                    ' adm_qno, adm_colno and adm_func are read after the call;
                                    ' clearing adm_qno first means any positive value there comes
                                    ' from this call.
                                    adm_qno = 0 ' Defaults
                                    sf = adm_gen_sql_obj(db, admp.source, adm, editmode, fromparms, numqueries, admp, Nothing, False, False, 1, newresults, query_colnames, cols, False)
                                    ' The mapping is decided on a parameter's first evaluation. A
                                    ' source that is exactly one "<...>" reference, tied by
                                    ' adm_gen_sql_obj to a query column, is cached in source_qno,
                                    ' source_colno and source_func. Anything else gets -1, so it
                                    ' is always evaluated in full.
                                    If admp.source_qno = 0 Then
                                        Qs = admp.source
                                        If Left(Qs, 1) = "<" And Right(Qs, 1) = ">" Then
                                            If count_char(Qs, "<") = 1 And adm_qno > 0 Then
                                                admp.source_qno = adm_qno
                                                admp.source_colno = adm_colno
                                                admp.source_func = adm_func
                                            Else
                                                admp.source_qno = -1
                                            End If
                                        Else
                                            admp.source_qno = -1
                                        End If
                                    End If
                                End If
                                ' Values are joined by Chr(3) with no separator after the last,
                                ' and the row is closed by Chr(4) when appended to querylist.
                                Qcomplete = Qcomplete & sf & IIf(i < adm.Parameters.Count, Chr(3), "")
                                If numqueries > 1 Then
                                    ' Qfault is set once any query after the first yields a
                                    ' non-empty value; only then are the per-query lists merged,
                                    ' otherwise the first query's list is returned alone.
                                    If sf <> "" Then Qfault = True
                                End If

                            Next admp

                            If dbug Then
                                fmttime = fmttime + (DateAndTime.Timer - jtimer)
                            End If
                            querylist(numqueries) = querylist(numqueries) & Qcomplete & Chr(4)
                        Next
                    End If
                    If dbug Then jtimer = DateAndTime.Timer
skipq:
                    ' A FetchOne result of 0 means a row was read into newresults; any other value
                    ' ends the loop. The 200 limit is checked against the query count, not the row
                    ' count.
                    If q.FetchOne(newresults, 10000, Nothing, False, False, True, False, normal_log, True, "", "", "", False, False) = 0 And numqueries < 200 Then GoTo nextq

endq:
                    ' Fetch errors only set errmsg; later queries still run and the return value
                    ' is unchanged.
                    If Len(queryerr) > 0 Then errmsg = "Query failed with: " & queryerr
                    If Not q Is Nothing Then
                        q.CloseQuery(dbgname, True)
                        q = Nothing
                        If dbug Then mod_trace_spacer()
                    End If
                End If
            End If
skipradq:
            If dbug Then mod_trace(dbgname & "(end)", " Rows=" & rows, " Fetch-time=" & fetchtime & " Format time=" & fmttime & " showif=" & showif, "", "", "", "", "", "")
            ' rowno keeps the first query's row count, or that of the first later query with rows
            ' if earlier ones had none, and is what the combine step receives.
            If numqueries = 1 Or rowno = 0 Then rowno = rows
        Next admq


        ' Combine the results
        If Qfault Then
            sql = adm_combine_subobject_parts(adm.queries.Count, querylist, adm.Parameters.Count, rowno)
        Else
            sql = querylist(1)
        End If
        ' query_results_rows is set from the last query in the loop, which is 0 if that query was
        ' skipped.
        query_results_rows = rows ' Count of data rows
        adm_get_subobject_from_dbs_obj = sql

        GoTo Finished
Bad:
        err_msg_simple(dbgname, Err.Description, "")
Finished:
        ' The query is closed here only when the last execution reported success; Done then
        ' restores the default cursor.
        If stats Then
            If Not q Is Nothing Then
                q.CloseQuery(dbgname, True)
                q = Nothing
            End If
        End If
Done:
        Cursor.Current = Cursors.Default
    End Function


    ' Process subobject ODBC queries 
    Function adm_get_subobject_from_dbs_odbc_obj(ByRef db As AQTDatabase, ByRef sql As String, ByRef adm As admobj, ByRef Parms() As String, ByRef Stat As ToolStripStatusLabel, ByRef Ca As Button) As String
        Dim locres As String
        Dim lastcol As Short
        Dim Cresults As Short
        Dim sqlp, Qs As String
        Dim editmode, showif As Boolean
        Dim parmcount As Integer
        Dim admp As admparm   ' Parms
        Dim newresults() As String
        Dim dbgname As String = "adm_get_subobj_from_dbs_odbc"

        On Error GoTo Bad
        locres = ""
        ' The four parameter slots go to adm_get_object_values_odbc, and the loop reads the rows
        ' and columns it leaves in query_results, query_results_rows and query_results_cols.
        adm_get_object_values_odbc(db, sql, Parms(1), Parms(2), Parms(3), Parms(4), Stat, Ca)
        '  Do ODBC queries first
        For Cresults = 1 To query_results_rows
            parmcount = parmcount + 1
            sqlp = ""

            ReDim newresults(query_results_cols)
            ' Combine the results
            For lastcol = 1 To query_results_cols
                ' Each stored row is copied into a 1-based array, the same shape as a fetched row,
                ' before the parameters are expanded against it.
                newresults(lastcol) = query_results(Cresults, lastcol)
            Next
            lastcol = 0
            For Each admp In adm.Parameters
                lastcol = lastcol + 1   ' Column position

                ' Every parameter source is expanded against the row as query 1 and joined with
                ' Chr(3), and the row is closed by Chr(4), matching the layout of the database
                ' path.
                Qs = adm_gen_sql_obj(db, admp.source, adm, editmode, showif, 1, admp, Nothing, False, False, 1, newresults, query_colnames, query_results_cols, False)
                sqlp = sqlp & Qs & IIf(lastcol < adm.Parameters.Count, Chr(3), "")

            Next admp
            locres = locres & sqlp & Chr(4)
        Next
        Return locres
Bad:
        ' On error the message is reported and the function returns Nothing.
        err_msg_simple(dbgname, Err.Description, "")
    End Function


    Public Sub admin_load_combo_obj(ByRef db As AQTDatabase, ByRef cmb As ComboBox, ByRef loadspec As String, ByRef comabort As Button, ByRef statmsg As ToolStripStatusLabel, ByRef adm As admobj, ByRef admp As admparm, ByRef title As String)
        Dim datatype As Short
        Dim editmode, showif, subobject As Boolean
        Dim sql, val, key, disp, p1, p2, p3 As String
        Dim rows As Short
        Dim cols As Short
        Dim t1 As Short
        Dim queryerr As String = ""
        Dim listitem As ListItemObj
        Dim savecursor As Cursor
        Dim statmsg1 As String
        Dim results, ResultsA As String()
        Dim Q As aqtquery
        Dim Ci As aqtcolinfo

        Dim dbgname As String = "sysadmin>admin_load_combo"

        On Error GoTo Bad
        Q = Nothing
        sql = ""
        val = ""
        p3 = ""
        p2 = ""
        p1 = ""
        ' The combo is cleared first, so an empty loadspec leaves it empty and the cursor
        ' unchanged.
        cmb.Items.Clear()

        If loadspec = "" Then Exit Sub  ' No load spec - Get out
        savecursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        statmsg1 = "Getting drop-down data for " & title
        statmsg.Text = statmsg1

        ' A loadspec starting "<" is a query reference, and one starting "(" uses the parameter's
        ' fixed values; any other start leaves the combo empty.
        If Left(loadspec, 1) <> "<" Then GoTo cont

        ' Load query spec from admobj
        admin_split_queryno(db, loadspec, sql, datatype, val, p3, p2, p1)
        ' admin_split_queryno supplies the SQL, the key column number in datatype and up to three
        ' parameter expressions; an empty SQL ends the load.
        If Len(sql) = 0 Then GoTo out
        ' The parameters fill the shared slots in reverse order: p3 goes to slot 1, p2 to slot 2
        ' and p1 to slot 3. A blank one leaves its slot holding the value set by the previous
        ' query.
        If p3 <> "" Then
            sql_parms_value(1) = adm_gen_sql_obj(db, p3, adm, editmode, showif, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        End If
        If p2 <> "" Then
            sql_parms_value(2) = adm_gen_sql_obj(db, p2, adm, editmode, showif, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        End If
        If p1 <> "" Then
            sql_parms_value(3) = adm_gen_sql_obj(db, p1, adm, editmode, showif, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        End If
        rows = 0
        If dbug Then mod_trace(dbgname, "---------->", loadspec, sql, "", "", "", "", "")
        If db.is_oracle Then sql = amend_oracle_system_query(db, sql)

        do_sql_new(db, sql, dbgname, opt.maxrows(db), opt.maxcol(db), Nothing, "P", subobject, queryerr, cols, False, statmsg, comabort, Q, True, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)

        ' subobject holds the success flag from do_sql_new; on failure a message box is shown and
        ' the error path then closes any query and restores the cursor.
        If Not subobject Or cols = 0 Then
            MsgBox("Error loading drop-down list " & vbCrLf & errmsg)
            GoTo Bad
        End If
        ReDim results(cols)
        ReDim ResultsA(cols)
        For t1 = 1 To cols
            Ci = Q.Columns(t1)
            ResultsA(t1) = Ci.colname
        Next

        statmsg.Text = statmsg1
        GoTo nextq
nextqA:
        ' The key is the key column's value expanded by adm_gen_sql_obj with the row and column
        ' names; with more than one column, column 2 is the display text, otherwise the key is
        ' shown.
        key = adm_gen_sql_obj(db, results(datatype), adm, editmode, showif, 0, Nothing, Nothing, False, False, 1, results, ResultsA, cols, False)
        If cols > 1 Then
            disp = results(2)
        Else
            disp = key
        End If
        listitem = New ListItemObj(key, disp)
        cmb.Items.Add(listitem)
' Each FetchOne returning 0 adds one item through nextqA; the first non-zero return falls through
' to close the query.
nextq:
        ' Load combo from the (<desc,abb...)
        If Q.FetchOne(results, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False) = 0 Then GoTo nextqA

closeq:
        If subobject Then
            If Not Q Is Nothing Then
                Q.CloseQuery(dbgname, True)
                Q = Nothing
            End If
        End If
        GoTo out
cont:
        ' Add items from command line parameter list
        If Left(loadspec, 1) = "(" Then
            ' Without an admparm the "(" form adds nothing; otherwise num_datavals display values
            ' are added as plain strings rather than ListItemObj entries.
            If Not admp Is Nothing Then
                datatype = admp.num_datavals
                For t1 = 1 To datatype
                    cmb.Items.Add(admp.dataval_array_dispval(t1))
                Next
            End If
        End If
out:
        Cursor.Current = savecursor
        Exit Sub
Bad:
        ' After reporting, control goes back to closeq, which then reaches out so the saved cursor
        ' is restored.
        err_msg_simple(dbgname, Err.Description, "")
        GoTo closeq
    End Sub

End Module
