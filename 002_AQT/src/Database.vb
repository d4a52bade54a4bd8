' Wraps the connection and query objects from aqtdbinterface so the rest of the program can
' commit, roll back, set transaction mode, prepare or run SQL, and read catalog metadata (tables,
' columns, schemas, procedure parameters, drivers) into grids, tree nodes, collections and the
' shared query_results array. Most entry points first check that the AQTDatabase and its dbobj
' exist. They then call one driver method and treat any return other than SQL_SUCCESS or
' SQL_SUCCESS_WITH_INFO as failure, turning it into a message string from GetError. Transaction
' helpers write audit records through do_audit_end when auditing is on for that database.
' do_prepare and SQLExecD start and finish queries, and getODBCColumns can retry a lookup after
' check_autoconnect reconnects. Several routines share module-level state such as query_results,
' errmsg, abort and odbc_numparms, so a caller should read those only after the routine that fills
' them has returned.
Imports System.Collections.Generic
Imports System.Linq
Imports Xceed.Grid
Imports System.Windows.Forms

Module Database
    ''' <summary>
    ''' Return codes compared against driver results throughout; 0 and 1 both count as success, and
    ''' anything else leads to a GetError message.
    ''' </summary>
    Public Const SQL_ERROR As Integer = -1  'General Error
    Public Const SQL_INVALID_HANDLE As Integer = -2   'Invalid handle
    Public Const SQL_NO_DATA_FOUND As Integer = 100      'No data found
    Public Const SQL_SUCCESS As Integer = 0
    Public Const SQL_SUCCESS_WITH_INFO As Integer = 1
    Public Const SQL_CHAR As Integer = 1
    Public Const SQL_INTEGER As Integer = 4
    Public Const SQL_SMALLINT As Integer = 5
    ''' <summary>
    ''' Looks up the running query by the tag that SQLExecD stores on its abort buttons and asks it
    ''' to stop. The shared abort flag is set even when no query matches the tag, so code polling
    ''' abort also ends.
    ''' </summary>
    Public Sub AbortQuery(ByVal db As AQTDatabase, ByVal querytag As String)
        Dim qu As aqtdbinterface.aqtquery
        qu = dbenv.GetQuery(querytag)
        If Not IsNothing(qu) Then qu.AbortQuery()
        abort = True
    End Sub
    ''' <summary>
    ''' Same lookup and stop as the two-argument form, keyed only by the tag, and it also always
    ''' raises the abort flag.
    ''' </summary>
    Public Sub AbortQuery(ByVal querytag As String)
        Dim qu As aqtdbinterface.aqtquery
        qu = dbenv.GetQuery(querytag)
        If Not IsNothing(qu) Then qu.AbortQuery()
        abort = True
    End Sub
    ''' <summary>
    ''' Unlike AbortQuery, leaves the abort flag alone, so code watching abort carries on. An
    ''' unknown tag does nothing.
    ''' </summary>
    Public Sub PauseQuery(ByVal querytag As String)
        Dim qu As aqtdbinterface.aqtquery
        qu = dbenv.GetQuery(querytag)
        If Not IsNothing(qu) Then
            qu.PauseQuery()
        End If
    End Sub
    ''' <summary>
    ''' Commits the open transaction on db and returns an empty string on success or the driver
    ''' error text on failure; a missing dbobj also returns empty. Failures are audited whenever
    ''' auditing is on for db, whatever doaudit says, while successes are audited only when doaudit
    ''' is also True. The text from do_msg(2, db) is shown only on success and only with do_mess.
    ''' </summary>
    Public Function db_commit(ByRef db As AQTDatabase, Optional ByRef doaudit As Boolean = True, Optional ByRef do_mess As Boolean = False) As String
        Dim iRet, StepName As String
        Dim result As Short
        Dim message As String
        Dim dbobj As aqtdbinterface.aqtdb
        dbobj = db.dbobj
        StepName = "Commit"
        iRet = ""
        If IsNothing(dbobj) Then Return iRet
        message = do_msg(2, db)
        result = dbobj.Commit
        ' Both SQL_SUCCESS and SQL_SUCCESS_WITH_INFO count as success; for example a result of -1
        ' (SQL_ERROR) takes the failure branch and is audited as 'Failed ' plus the error text.
        If result <> SQL_SUCCESS And result <> SQL_SUCCESS_WITH_INFO Then
            iRet = dbobj.GetError
            If opt.audit_on.Item(db) Then
                do_audit_end(db, StepName, "Failed " & iRet, "", -1, True)
            End If
        Else
            If doaudit = True And opt.audit_on.Item(db) Then
                do_audit_end(db, StepName, "Successful", "", -1, True)
            End If
            If do_mess Then
                MsgBox(message)
            End If
        End If
        Return iRet
    End Function
    ''' <summary>
    ''' Sets the isolation of db's connection: True gives ReadUncommitted and False gives
    ''' ReadCommitted. Returns empty on success, otherwise the driver error or the exception
    ''' message.
    ''' </summary>
    Public Function db_isolation(ByRef db As AQTDatabase, ByRef uncommitted_read As Boolean) As String
        Dim dbobj As aqtdbinterface.aqtdb
        Dim result As Short
        Dim iRet As String = ""
        Try
            ' Exit Try jumps past the Catch straight to the Return, so a missing db or dbobj
            ' returns an empty string, the same as success.
            If db Is Nothing Then Exit Try
            dbobj = db.dbobj
            If dbobj Is Nothing Then Exit Try
            Dim isolation As aqtdbinterface.aqtdb.TransactionIsolation
            If uncommitted_read Then
                isolation = aqtdbinterface.aqtdb.TransactionIsolation.ReadUncommitted
            Else
                isolation = aqtdbinterface.aqtdb.TransactionIsolation.ReadCommitted
            End If
            result = dbobj.SetIsolationMode(isolation)
            If result <> SQL_SUCCESS And result <> SQL_SUCCESS_WITH_INFO Then
                iRet = dbobj.GetError
            End If
        Catch ex As Exception
            iRet = ex.Message
        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' Mirror of db_commit for rollback, with a trace line when dbug is on. do_prepare calls it
    ''' with doaudit and do_mess False to undo a transaction it opened itself.
    ''' </summary>
    Public Function db_rollback(ByRef db As AQTDatabase, Optional ByRef doaudit As Boolean = True, Optional ByRef do_mess As Boolean = False) As String
        Dim iRet, StepName As String
        Dim result As Short
        Dim message As String
        Dim dbobj As aqtdbinterface.aqtdb
        dbobj = db.dbobj
        StepName = "Rollback"
        iRet = ""
        If IsNothing(dbobj) Then Return iRet
        If dbug Then mod_trace(StepName, dbobj.Properties.name)
        message = do_msg(3, db)
        result = dbobj.Rollback
        If result <> SQL_SUCCESS And result <> SQL_SUCCESS_WITH_INFO Then
            iRet = dbobj.GetError
            If opt.audit_on.Item(db) Then
                do_audit_end(db, StepName, "Failed " & iRet, "", -1, True)
            End If
        Else
            If doaudit = True And opt.audit_on.Item(db) Then
                do_audit_end(db, StepName, "Successful", "", -1, True)
            End If
            If do_mess Then
                MsgBox(message)
            End If
        End If
        Return iRet
    End Function

    ''' <summary>
    ''' Switches transaction mode on (seton True) or off through SetTransMode, returning empty on
    ''' success or the driver error. The audit step name embeds the Boolean, e.g. 'Transaction mode
    ''' set True'. do_prepare turns it on before a safe-mode execution and off again at its end, and
    ''' SetConnectionOptions turns it on when autocommit is off.
    ''' </summary>
    Public Function db_trans(ByRef db As AQTDatabase, ByRef seton As Boolean, Optional ByRef doaudit As Boolean = True) As String
        Dim result As Short
        Dim iRet As String
        Dim dbobj As aqtdbinterface.aqtdb
        dbobj = db.dbobj
        iRet = ""
        If IsNothing(dbobj) Then Return iRet
        result = dbobj.SetTransMode(seton)
        If result <> SQL_SUCCESS_WITH_INFO And result <> SQL_SUCCESS Then
            iRet = dbobj.GetError
            If opt.audit_on.Item(db) Then
                do_audit_end(db, "Transaction mode set " & seton, "Failed " & iRet, "", -1, True)
            End If
        Else
            If doaudit = True And opt.audit_on.Item(db) Then
                do_audit_end(db, "Transaction mode set " & seton, "Successful", "", -1, True)
            End If
        End If
        Return iRet
    End Function
    ''' <summary>
    ''' Prepares (doexec False) or directly executes (doexec True) sql on query q, after setting q's
    ''' row limit, sync mode, cursor type, read-only concurrency, deferred prepare and timeout.
    ''' Returns empty on success or an error text, and fills sqlstate, diaginfo and numrows through
    ''' ByRef. When doexec and smode are both set and no transaction is open, it opens one so
    ''' do_safe_mode can act on the affected row count inside it. Every exit path runs the finished
    ''' label, which turns transaction mode off again if this call turned it on.
    ''' </summary>
    Public Function do_prepare(ByVal db As AQTDatabase, ByVal q As aqtdbinterface.aqtquery, ByVal sql As String, ByVal maxrows As Long, ByVal storedproc As Boolean, ByVal syntaxcheck As Boolean, _
                               ByVal always_sync As Boolean, ByVal doexec As Boolean, ByVal do_sqlserver_explain As Boolean, ByRef diaginfo As String, ByRef sqlstate As String, _
                               ByVal smode As Boolean, ByRef numrows As Integer, ByVal qi As query_info) As String
        Dim retcode, StepName, result As String
        Dim querytimeout, i, previous_numrows As Integer
        Dim in_already_trans, add_maxrows_clause, started_trans As Boolean
        ' Any runtime error jumps to err, which sets 'SQLPrepare: ' plus the description and still
        ' passes through finished.
        On Error GoTo err
        result = ""
        sqlstate = ""
        numrows = 0
        StepName = "prepare"
        Dim func As String
        started_trans = False
        If doexec = True Then
            func = "SQLExecDirect"
        Else
            func = "SQLPrepare"
        End If

        ' Reset so that a failed or executed statement leaves no parameter count behind from an
        ' earlier prepare; only a successful prepare sets it again.
        odbc_numparms = 0

        diaginfo = ""
        add_maxrows_clause = True
        ' For aqt_type Y, SQL that already contains 'limit' gets no row cap from SetMaxRows, so
        ' the statement's own clause governs.
        If db.aqt_type = "Y" Then
            If InStr(1, sql, "limit") > 0 Then
                add_maxrows_clause = False
            End If
        End If

        ' The cap is applied only with a positive maxrows, no explain run, no limit clause and
        ' maxrows other than 10000000. For example, maxrows 500 sets a 500-row limit, while 0
        ' leaves the driver setting unchanged.
        If maxrows > 0 And do_sqlserver_explain = False And add_maxrows_clause = True And maxrows <> 10000000 Then
            i = q.SetMaxRows(maxrows)
        End If
        ' Forces synchronous execution when the caller requires it, except for explain runs.
        If (always_sync And Not do_sqlserver_explain) Then
            i = q.SetAsyncMode(0)
        End If
        ' Cursor type 2 is used only for direct execution on aqt_type M when allow_more_rows is on
        ' and the query type is not SEL. All other non-explain runs get type 0, and explain runs
        ' leave the cursor untouched.
        If do_sqlserver_explain = False Then
            If doexec And db.aqt_type = "M" And opt.allow_more_rows.Item(db) And qi.type <> "SEL" Then
                i = q.SetCursorType(2) 'set to dynamic cursor
            Else
                i = q.SetCursorType(0)
            End If
        End If

        i = q.SetConcurrencyReadOnly()
        ' Deferred prepare is switched off either for an explicit syntax check or when the
        ' deferred_prepare option is off. If the driver refuses (non-zero return), db.syntaxchk is
        ' cleared so later calls skip this step, and an interactive syntax check warns the user
        ' this one time.
        If db.syntaxchk And (syntaxcheck Or opt.deferred_prepare.value = False) Then
            i = q.SetDeferredPrepare(False)
            If i <> 0 Then  'some odbc drivers don't support this
                If db.syntaxchk And syntaxcheck And batchmode = False Then
                    MsgBox("Warning: syntax check may not be available for this database")
                End If
                db.syntaxchk = False
            End If
        End If

        ' The timeout comes from the per-database options; 0 or less leaves the driver default in
        ' place.
        querytimeout = opt.QueryTimeOut.Item(db)
        If querytimeout > 0 Then
            i = q.SetQueryTimeout(querytimeout)
        End If

        ' Records whether a transaction was already open before this call; the value is passed to
        ' do_safe_mode along with the row count.
        in_already_trans = db.dbobj.InTransaction()
        ' Only direct execution in safe mode outside an existing transaction opens one here.
        ' started_trans then makes the exit paths roll it back or switch the mode off.
        If doexec And smode And db.dbobj.InTransaction() = False Then
            db_trans(db, True, False)
            started_trans = True
        End If
        If doexec = True Then
            i = q.ExecDirect(sql)
        Else
            i = q.Prepare(sql)
        End If
        ' Any result other than the two success codes is a failure. SQL_NO_DATA_FOUND (100) also
        ' lands here, but in that case a transaction opened here is not rolled back.
        If i <> SQL_SUCCESS And i <> SQL_SUCCESS_WITH_INFO Then
            retcode = q.GetError
            sqlstate = q.GetSQLState
            result = retcode
            If started_trans And i <> SQL_NO_DATA_FOUND Then
                'roll back transaction started via prepare
                db_rollback(db, False, False)
            End If
            GoTo done
        End If
        ' Diagnostics are collected only when the global dodiag is on.
        If i = SQL_SUCCESS_WITH_INFO And dodiag Then
            diaginfo = q.GetDiagInfo
        End If
        previous_numrows = 3 'NumRowInResultSet
        ' numrows is first read from diagnostic field 3; for direct execution it is replaced just
        ' below by GetNumRows.
        numrows = q.GetDiagFieldI(previous_numrows)
        ' A query aborted during prepare or execution ends with 'Execution cancelled' and sqlstate
        ' 'cancel', and any transaction opened here is rolled back.
        If q.IsAborted = True Then GoTo Aborted

        If doexec Then numrows = q.GetNumRows ' if execdirect, you will get the number of rows returned
        ' In safe mode, a non-empty result from do_safe_mode becomes the error and skips the
        ' remaining checks.
        If doexec And smode Then
            retcode = do_safe_mode(db, numrows, in_already_trans, sql)
            If retcode <> "" Then
                result = retcode
                GoTo done
            End If
        End If

        ' A syntax-check run goes straight to finished: the resource-limit prompt and the
        ' parameter lookup are skipped.
        If syntaxcheck Then


        Else
            If i = SQL_SUCCESS_WITH_INFO Then
                ' SQLSTATE 01616 with success-with-info prompts the user in interactive runs.
                ' Answering No returns 'resource limit exceeded' and rolls back a transaction
                ' opened here, and batch runs carry on without asking.
                If q.GetSQLState = "01616" And batchmode = False Then
                    If MsgBox("Warning: you have exceeded a resource limit threshold. " & vbCrLf & _
                    "Do you wish to continue processing your SQL?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        retcode = "resource limit exceeded"
                        result = retcode
                        If started_trans Then db_rollback(db, False, False)
                        GoTo done

                    End If
                End If
            End If
            If doexec = False Then
                odbc_numparms = q.numparms
            End If
            ' Stored procedures skip GetParmInfo and go straight to finished.
            If storedproc = True Then GoTo finished
            i = q.GetParmInfo
            If i <> SQL_SUCCESS And i <> SQL_SUCCESS_WITH_INFO Then
                retcode = q.GetError
                result = retcode
                GoTo done
            End If
            If i = SQL_SUCCESS_WITH_INFO And dodiag Then
                diaginfo = q.GetError
            End If

        End If
' Common exit: turns transaction mode back off if this call turned it on, then returns result. The
' done, err and Aborted labels below all set result and jump back here.
finished:
        If started_trans Then
            db_trans(db, False, False)
        End If
        If dbug And result <> "" Then
            mod_trace("do_prepare", "Ended with error", result)
        End If
        Return result
done:
        ' A failure that produced no driver text still gets a non-empty result, so callers never
        ' read it as success.
        If result = "" Then result = "Undiagnosed error in SQLPrepare"
        GoTo finished
err:
        result = "SQLPrepare: " & Err.Description
        GoTo finished
Aborted:
        result = "Execution cancelled"
        sqlstate = "cancel"
        If started_trans Then db_rollback(db, False, False)
        GoTo finished
    End Function

    ''' <summary>
    ''' Reads the parameters of procedure Tname into rows 1 and up of the shared query_results
    ''' array, one row per parameter. Columns 1 to 7 hold name, parameter type, data type code,
    ''' length (capped at 20000), formatted type, scale and Y/N nullability. The row count goes to
    ''' query_results_rows, procparmnum and procparmnum_disp. Driver errors are shown in a message
    ''' box, while runtime errors go to err_msg_simple and still set the counts from the rows filled
    ''' so far.
    ''' </summary>
    Public Sub getODBCProcCols(ByRef db As AQTDatabase, ByVal creator As String, ByVal Tname As String, ByVal dbname As String)
        On Error GoTo err
        Dim mname, msg, context, s As String
        Dim retcode As Short
        Dim clen, row As Integer
        Dim coltype, col_length_type As Short
        Dim dbobj As aqtdbinterface.aqtdb
        Dim ddict As AQTDBGroup
        Dim ccoltype As String
        Dim parmtype As Short
        Dim procparms As Microsoft.VisualBasic.Collection
        context = "getODBCProcCols"
        If dbug Then mod_trace(context, creator, Tname, dbname)
        retcode = 4
        If db Is Nothing Then
            s = "No database connection"
            msg = ""
            err_msg_debug(context, s, msg)
            Exit Sub
        End If
        If db.dbobj Is Nothing Then
            msg = "Not connected"
            s = ""
            err_msg_debug(context, msg, s)
            Exit Sub
        End If
        ' Grows the shared array to 500 rows by 8 columns when it has fewer than 7 columns; an
        ' array that is already wide enough is reused as it is. The loop below stops at row 500.
        If query_results_col_limit < 7 Then
            query_results_col_limit = 8
            query_results_row_limit = 500
            ReDim query_results(query_results_row_limit, query_results_col_limit)
        End If


        ddict = db.db_group
        dbobj = db.dbobj
        db.last_active = TimeOfDay
        mname = Space(255)
        ' A single name passed only as creator is treated as the procedure name with no owner.
        If Tname = "" And creator <> "" Then
            Tname = creator
            creator = ""
        End If
        If db.aqt_type = "I" And dbname = "" Then
            dbname = db.switchdbs
        End If
        ' errmsg here is the module-level variable the driver fills; an empty value means the call
        ' succeeded.
        procparms = dbobj.GetProcedureParms(dbname, creator, Tname, errmsg)

        If errmsg = "" Then
            row = 0
            For Each parms As aqtdbinterface.aqtdb_ProcedureParm In procparms
                row = row + 1
                ' At most 500 parameters are kept, and row is pinned at 500 so the counts set
                ' after the loop match what was written.
                If row > 500 Then row = 500 : Exit For
                query_results(row, 1) = parms.ParmName
                parmtype = parms.ParmType
                ' For aqt_type E, a type of 0 becomes 1, and a parameter named RETURN_VALUE
                ' becomes type 5 so the next test drops it.
                If db.aqt_type = "E" Then
                    If parmtype = 0 Then parmtype = 1
                    If query_results(row, 1) = "RETURN_VALUE" Then parmtype = 5
                End If

                query_results(row, 2) = parmtype.ToString
                ' And binds tighter than Or, so this reads: type 5, or type 3 on aqt_type V, S or
                ' Q. Such parameters are dropped by stepping row back so the next one overwrites
                ' the slot. For example, A (type 1), B (type 5), C (type 1) leave A in row 1 and C
                ' in row 2.
                If parmtype = 5 Or _
                (db.aqt_type = "V" Or db.aqt_type = "S" Or db.aqt_type = "Q") And parmtype = 3 Then
                    row = row - 1
                Else
                    coltype = parms.ParmDataType
                    query_results(row, 3) = coltype
                    ccoltype = parms.ParmTypeC
                    ' When the driver gives no type name, col_type derives one from the numeric
                    ' type through the database group.
                    If ccoltype = "" Then ccoltype = col_type(ddict, coltype, False)
                    clen = parms.ParmPrec
                    ' Lengths above 20000 are stored as '20000'; for example, a precision of
                    ' 2147483647 shows as 20000, while the formatted type in column 5 still uses
                    ' the full clen.
                    If clen > 20000 Then
                        query_results(row, 4) = "20000"
                    Else
                        query_results(row, 4) = clen
                    End If
                    col_length_type = parms.ParmScale
                    query_results(row, 5) = format_col_type(ccoltype, clen, col_length_type)
                    query_results(row, 6) = col_length_type
                    query_results(row, 7) = IIf(parms.ParmNull = True, "Y", "N")
                End If
            Next
        Else
            msg = errmsg
            MsgBox(errmsg)
        End If
' Reached both on a normal end and from err, so the counts always match the rows written.
leave_func:
        query_results_cols = 7
        query_results_rows = row
        procparmnum = row
        procparmnum_disp = procparmnum
        ' For aqt_type I, procparmnum_disp stops just before the first type-3 parameter; for
        ' example, types 1,1,3,1 give procparmnum 4 and procparmnum_disp 2.
        If db.aqt_type = "I" Then
            For row = 1 To procparmnum
                If query_results(row, 2) = "3" Then
                    procparmnum_disp = row - 1
                    Exit For
                End If
            Next
        End If
        If dbug Then
            Dim dcols As String = ""

            For row = 1 To procparmnum
                dcols &= "name=" & query_results(row, 1) & " ptype=" & query_results(row, 2) & _
                " clen=" & query_results(row, 4) & " cscale=" & query_results(row, 6) & _
                " dtype=" & query_results(row, 3) & " ctype=" & query_results(row, 5) & ";"
            Next
            mod_trace(context, dcols)
        End If

        Exit Sub
err:
        err_msg_simple(context, Err.Description)
        GoTo leave_func

    End Sub
    ''' <summary>
    ''' Fills the list box with driver names, fetching the list through GetDrivers when drivers is
    ''' Nothing. An error is reported and leaves whatever names were already added.
    ''' </summary>
    Public Sub load_drivers(ByRef lstdriver As System.Windows.Forms.ListBox, ByVal drivers As Microsoft.VisualBasic.Collection)
        On Error GoTo err
        lstdriver.Items.Clear()
        If dbug Then mod_trace("Calling Load Drivers.....")

        If drivers Is Nothing Then drivers = GetDrivers()

        For Each driversData As aqtdbinterface.aqtdb_Driver In drivers
            Dim name As String = driversData.DriverName
            lstdriver.Items.Add(name)
        Next
        Exit Sub
err:
        err_msg_simple("load_drivers", Err.Description)

    End Sub
    ''' <summary>
    ''' Runs sql once through a new query object with ExecDirect and returns empty on success or an
    ''' error text, setting sqlstate and return_code from the driver. The optional button and
    ''' toolbar button are enabled with the query key in their Tag, so AbortQuery can find the
    ''' query, and both are disabled again on every path through done. With auditing on and doaudit
    ''' set, the start and end of the statement are audited with elapsed time and row count.
    ''' </summary>
    Public Function SQLExecD(ByRef db As AQTDatabase, ByRef sql As String, ByRef doaudit As Boolean, ByRef sqlstate As String, Optional ByRef check_query_already_running As Boolean = True, Optional ByRef do_dbug As Boolean = True, Optional ByVal ca As Button = Nothing, Optional ByRef return_code As Integer = 0, Optional ByVal abortbutton As ToolStripButton = Nothing) As String
        Dim rowsfetched As Long
        Dim maxrowsallowed As Integer
        Dim messagetype As Long
        Dim elapsedtime, elapsedtime2, flushtimes, bufferfilltime, buffergetfieldtime As Single
        Dim numcells, insertbatchbufferused, bufferflushcount As Single
        On Error GoTo err
        Dim iRet, StepName As String
        Dim retcode As Integer
        Dim temp As String = ""
        Dim retmsg As String = ""
        Dim numrows As Integer
        Dim dbobj As aqtdbinterface.aqtdb
        errmsg = ""
        diagrec = ""
        StepName = "SQLExecD"

        Dim query As aqtdbinterface.aqtquery
        iRet = ""
        sqlstate = ""
        return_code = 0

        ' The audit start is written before the connection check, so a statement on a closed
        ' connection is still recorded as started.
        If opt.audit_on.Item(db) And doaudit = True Then
            do_audit_start(db, sql, True)
        End If
        If dbug Then mod_trace(StepName, sql)
        If IsDBOpen(db, Nothing) = False Then Return "No database connection"
        If db.dbobj Is Nothing Then
            Return iRet
        End If

        dbobj = db.dbobj

        query = dbobj.CreateQuery(-1)
        If query Is Nothing Then
            iRet = dbobj.GetError
            err_msg_simple(StepName, iRet)
            Return iRet
        End If

        If Not ca Is Nothing Then
            ca.Enabled = True
            ca.Tag = query.GetKey
        End If

        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = True
            abortbutton.Tag = query.GetKey
        End If

        retcode = query.ExecDirect(sql)
        ' Unlike the other helpers, SUCCESS_WITH_INFO also fills iRet, with the error text or,
        ' when dodiag is on, the diagnostic record. So a warning comes back as a non-empty string
        ' while return_code stays 1.
        If retcode <> SQL_SUCCESS Then
            iRet = query.GetError
            If retcode = SQL_SUCCESS_WITH_INFO And dodiag Then
                iRet = query.GetDiagInfo
            End If
            sqlstate = query.GetSQLState()
        End If
        numrows = query.GetNumRows 'as aqt  sets the number of rows here
        return_code = retcode
        ' Of the statistics read here, only elapsedtime is used below, formatted for the audit
        ' record.
        query.GetQueryStats(rowsfetched, maxrowsallowed, messagetype, elapsedtime, elapsedtime2, flushtimes, bufferfilltime, buffergetfieldtime, numcells, insertbatchbufferused, bufferflushcount)
        query.CloseQuery(StepName, True)
        If opt.audit_on(db) And doaudit = True Then
            'end audit of query
            temp = format_elapsed(elapsedtime)
            retmsg = iRet
            If retmsg = "" Then retmsg = "SQL executed OK"
            do_audit_end(db, sql, retmsg, temp, 0, numrows)
            If numrows > -1 Then
                retmsg = retmsg & ". Number of rows affected=" & numrows
            End If

        End If
        GoTo done
err:
        iRet = "Processing error during " & StepName & ": " & Err.Description
        err_msg_simple(StepName, Err.Description)
done:
        If Not ca Is Nothing Then ca.Enabled = False

        If Not abortbutton Is Nothing Then abortbutton.Enabled = False
        Return iRet
    End Function
    ''' <summary>
    ''' Collects up to 8 installer error records, one per line, stopping at the first index for
    ''' which SQLInstallerError returns non-zero. Exceptions are swallowed and whatever was gathered
    ''' is returned.
    ''' </summary>
    Public Function SQLInstallErr(ByRef errplace As String) As String
        ' should be called immediately after an error is returned from an aqt library function call
        Dim i, errnumber, errmsglen, installerrorcode As Integer
        Dim Msg, iRet As String
        iRet = ""
        Try
            ' A 255-character buffer receives each message; Left with the reported errmsglen drops
            ' the unused tail.
            Msg = New String(vbNullChar, 255)

            For i = 1 To 8
                errnumber = SQLInstallerError(i, installerrorcode, Msg, 255, errmsglen)
                If errnumber <> 0 Then
                    Exit For
                End If
                iRet = iRet & Left(Msg, errmsglen) & vbCrLf
            Next i
            If dbug Then
                mod_trace("SQLInstallErr", errplace, clean_text(iRet, 200))
            End If
        Catch ex As Exception
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Loads column metadata for Tname into tabinfo(slotno).cols, one column_type per column, and
    ''' sets hasblob when any type name contains 'lob' in any case. If GetColumns reports an error
    ''' and check_autoconnect reconnects, control jumps back to the result label and the lookup runs
    ''' again. numreconnects keeps this to one retry, because check_autoconnect acts only while it
    ''' is 0. On a runtime error the list is emptied, so callers see no partial set.
    ''' </summary>
    Public Sub getODBCColumns(ByRef db As AQTDatabase, ByRef slotno As Short, ByVal creator As String, ByVal Tname As String, ByVal dbname As String, ByRef hasblob As Boolean, ByVal stat As ToolStripStatusLabel)
        Dim numreconnects As Short
        On Error GoTo err
        Dim iRet As String
        Dim OCIParamPtr As String
        Dim cinfo As column_type
result:
        If dbug Then
            mod_trace("getODBCColumns", slotno, get_dbname(db), creator, Tname, dbname)
        End If

        If db Is Nothing Then
            err_msg_debug("getODBCColumns", "No database connection", "")
            Exit Sub
        End If

        If db.dbobj Is Nothing Then
            err_msg_debug("getODBCColumns", "Not connected", "")
            Exit Sub
        End If
        db.last_active = TimeString
        iRet = ""

        ' Names are trimmed before the lookup, and the column list is cleared first so a failed
        ' lookup leaves it empty.
        dbname = Trim(dbname)
        creator = Trim(creator)
        Tname = Trim(Tname)
        tabinfo(slotno).cols.Clear()

        If db.aqt_type = "I" And dbname = "" Then

            dbname = db.switchdbs
        End If

        ' The fourth argument is False only for aqt_type Y; GetODBCTables_xg passes the same flag
        ' to GetTables.
        Dim cols = db.dbobj.GetColumns(dbname, creator, Tname, db.aqt_type <> "Y", iRet)
        If iRet <> "" Then
            If check_autoconnect(db, stat, numreconnects, iRet) Then GoTo result
            err_msg_simple("getODBCColumns", iRet)
            Exit Sub
        End If

        For Each c As aqtdbinterface.aqtdb_Column In cols
            cinfo = New column_type(db)
            tabinfo(slotno).cols.Add(cinfo)
            ' Values are quoted with ' by default; for aqt_type A, types starting with DATE use #
            ' instead.
            cinfo.quote = "'"
            cinfo.Name = c.ColName
            OCIParamPtr = c.ColType
            cinfo.Type = UCase(OCIParamPtr)
            ' hasblob is only ever set True here and never cleared, so it keeps any value the
            ' caller passed in.
            If InStr(1, OCIParamPtr, "lob", CompareMethod.Text) > 0 Then hasblob = True
            If db.aqt_type = "A" Then
                If StrComp(Left(OCIParamPtr, 4), "DATE", CompareMethod.Text) = 0 Then
                    cinfo.quote = "#"
                End If
            End If
            ' Type names are adjusted per database: vertica_change_type for VE and removeinbrak
            ' for I.
            If db.aqt_type = "VE" Then
                cinfo.Type = vertica_change_type(cinfo.Type)
            End If
            If db.aqt_type = "I" Then
                cinfo.Type = removeinbrak(cinfo.Type)
            End If
            cinfo.len_Renamed = c.ColPrec
            cinfo.dscale = c.ColScale
            cinfo.desc = c.ColDesc
            ' nulls is the reverse of ColNull: ColNull True gives 'N' and False gives 'Y'.
            cinfo.nulls = IIf(c.ColNull = True, "N", "Y")
            cinfo.default_Renamed = c.ColDefault
            cinfo.colno = c.Colno
        Next

leave_func:
        If dbug Then mod_trace("getODBCColumns ended", tabinfo(slotno).cols.Count)
        Exit Sub

err:
        tabinfo(slotno).cols.Clear()
        err_msg_simple("getODBCColumns", Err.Description)
        GoTo leave_func
    End Sub
    ''' <summary>
    ''' Lists the tables of Schema, filtered by tabletype, into the grid argument (name with icon,
    ''' type, description). For a TABLE,VIEW listing it also fills the cached table list of the
    ''' database or schema. Icons are found by the object-type key from get_objtype_fromgrid, and
    ''' the last icon name is reused while consecutive rows share a key. A filter other than the
    ''' placeholder 'Filter objects' is applied after loading through do_filter_xg, and the grid is
    ''' then resized. Errors land in the module errmsg and still reach this final step.
    ''' </summary>
    Public Sub GetODBCTables_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef Schema As String, ByRef tabletype As String, ByRef objtype As String, ByRef filter_Renamed As String)
        On Error GoTo err
        Dim cache_key, context, colname As String
        Dim with_alias_clause As Boolean
        Dim result As Integer
        Dim grid_row As Xceed.Grid.DataRow
        Dim ddict As AQTDBGroup
        Dim dpic As System.Drawing.Bitmap = Nothing
        Dim last_cache_key As String = ""
        Dim imagenamed_last As String = ""
        Dim is_filter_parse_column As Boolean
        Dim tab As schematab
        Dim tablist As Microsoft.VisualBasic.Collection
        Dim result2(2) As String

        result = 0
        numprefs = 0
        with_alias_clause = False
        is_filter_parse_column = False
        cache_key = ""
        context = "GetODBCTables"
        If dbug Then mod_trace(context, Schema, tabletype)
        If db Is Nothing Then
            err_msg_debug(context, "No database connection", "")
            Exit Sub
        End If
        If db.dbobj Is Nothing Then
            err_msg_debug(context, "Not connected", "")
            Exit Sub
        End If

        ' A leading '.' is stripped from the filter; for example, '.emp' filters by 'emp'. Any
        ' filter other than the placeholder text turns filtering on.
        If Len(filter_Renamed) > 0 And filter_Renamed <> "Filter objects" Then
            with_alias_clause = True
            is_filter_parse_column = Left(filter_Renamed, 1) = "."
            If is_filter_parse_column Then filter_Renamed = Mid(filter_Renamed, 2)
            If filter_Renamed <> "" Then with_alias_clause = True
        End If
        ' Only a type list starting with 'TABLE,VIEW' refreshes a cached table list: the
        ' database's own when dbms_owner is empty, otherwise the one from the schema object. The
        ' list is cleared here and refilled in the loop.
        If ModString.strLeft(tabletype, 10) = "TABLE,VIEW" Then
            'special case - use tablist
            If db.dbms_owner = "" Then
                tablist = db.tablist
            Else
                Dim s As schemaobj = get_schemaobj(db, Schema)
                If s IsNot Nothing Then
                    tablist = s(opt.Intellisense_MaxItems.value, True, False)
                End If
            End If

            If Not IsNothing(tablist) Then tablist.Clear()
        End If
        ddict = db.db_group
        If Not xg Is Nothing Then xg.DataRows.Clear()
        Dim newtabletype As String = tabletype
        ' The rows are then labelled in the loop as Worksheet or Range from their own type, and
        ' single quotes are removed from their names.
        If db.aqt_type = "L" And Left(tabletype, 3) = "SYS" Then
            'special case as names do not include filter
            newtabletype = ""
        End If

        Dim thetables As Microsoft.VisualBasic.Collection
        ' "(noschema)" marks the tree's node for objects without a schema: the driver is given no schema.
        Dim odbc_schema As String = If(Schema = "(noschema)", "", Schema)
        ' With ODBCUseCat, the logon database is passed as the catalog; otherwise only schema,
        ' type and flag are passed.
        If db.ODBCUseCat Then
            thetables = db.dbobj.GetTables(db.logon_database, odbc_schema, newtabletype, db.aqt_type <> "Y", errmsg)
        Else
            thetables = db.dbobj.GetTables(odbc_schema, newtabletype, db.aqt_type <> "Y", errmsg)
        End If
        Dim colname_temp As String
        For Each c As aqtdbinterface.aqtdb_Table In thetables
            ' For aqt_type O, rows from another schema are skipped when a schema was asked for.
            If db.aqt_type = "O" AndAlso Len(Schema) > 0 And Schema <> c.SchemaName Then Continue For
            cache_key = ""
            colname = c.TableName
            colname_temp = c.TableType
            If db.aqt_type = "L" Then
                If Left(colname_temp, 3) = "SYS" Then colname_temp = "Worksheet" Else colname_temp = "Range"
                colname = removechar(colname, "'", False)
            End If
            result2(1) = colname
            result2(2) = colname_temp
            ' result2 carries the name and type at indexes 1 and 2 for get_objtype_fromgrid.
            cache_key = get_objtype_fromgrid(ddict, objtype, 2, result2)
            If cache_key <> "" Then
                ' The icon name is looked up again only when the key changes. dpic is reset to
                ' Nothing at each change and handed to grid_set_image with that name.
                If cache_key <> last_cache_key Or last_cache_key = "" Then
                    imagenamed_last = grid_get_cell_icon_xg(ddict, cache_key).ToLower
                    last_cache_key = cache_key
                    dpic = Nothing
                End If
            End If

            If Not xg Is Nothing Then
                grid_row = xg.DataRows.AddNew
                If cache_key <> "" Then grid_set_image(grid_row.Cells.Item(0), imagenamed_last, dpic)

                grid_row.Tag = cache_key
                grid_row.Cells.Item(0).Value = "    " & colname
                grid_row.Cells.Item(1).Value = colname_temp
                ' aqt_type Y gets no description cell.
                If db.aqt_type <> "Y" Then
                    grid_row.Cells.Item(2).Value = c.TableDesc
                End If
                grid_row.EndEdit()
                grid_row = Nothing

            End If
            If Not tablist Is Nothing Then
                tab = New schematab
                tab.tabname = colname
                tab.imagename = imagenamed_last
                tablist.Add(tab)
            End If
        Next

' The grid's Tag receives result, which stays 0 unless the filter step changes it.
leave_func:
        If Not xg Is Nothing Then
            If with_alias_clause Then
                do_filter_xg(filter_Renamed, xg, Nothing, 0, result, "object", -1, -1, "")
            End If
            xg.Tag = result

            resize_grid_xg(xg, 1.4)
            grid_resize_rows_xg(xg, db)
        End If
        Exit Sub

err:
        errmsg = Err.Description
        GoTo leave_func
    End Sub
    ''' <summary>
    ''' Adds one child node per schema under basenode, in sorted order, and rebuilds db.schemalist
    ''' with a schemaobj for each. Node keys are 'C', basenode's name without its first character, a
    ''' dot and a running index; for example, basenode 'D3' gives 'C3.0', 'C3.1'. An empty schema
    ''' name is shown as '(noschema)', the marker that GetODBCTables_xg turns back into an empty
    ''' schema. If that empty name comes first, dbms_owner is cleared.
    ''' </summary>
    Public Sub GetODBCSchemas(ByRef db As AQTDatabase, ByRef tabletype As String, ByRef basenode As TreeNode)
        On Error GoTo err
        Dim Siname, context As String
        Dim temptab As TreeNode
        Dim c As Integer = 0
        Dim schema, errmsg_local As String
        Dim list As Microsoft.VisualBasic.Collection
        errmsg_local = ""
        context = "GetODBCSchemas"
        If dbug Then mod_trace(context, tabletype)

        Siname = Mid(basenode.Name, 2)
        If db Is Nothing Then
            err_msg_debug(context, "No database connection", "")
            Exit Sub
        End If
        If db.dbobj Is Nothing Then
            err_msg_debug(context, "Not connected", "")
            Exit Sub
        End If

        list = db.schemalist
        If Not list Is Nothing Then list.Clear()
        Dim col As Microsoft.VisualBasic.Collection
        If db.ODBCUseCat Then
            col = db.dbobj.GetSchemas(db.logon_database, tabletype, errmsg_local)
        Else
            col = db.dbobj.GetSchemas(tabletype, errmsg_local)
        End If
        If errmsg_local <> "" Then
            err_msg_simple(context, errmsg_local)
            Exit Sub
        End If
        ' list schemas in alphabetic order
        Dim schemalist As New Microsoft.VisualBasic.Collection

        For Each v As aqtdbinterface.aqtdb_Schema In col
            schemalist.Add(v.SchemaName)
        Next
        schemalist = collection_sort(schemalist, True)
        For Each s As String In schemalist
            schema = s
            If schema = "" Then

                schema = "(noschema)"
                If c = 0 Then
                    db.dbms_owner = ""
                End If
            End If
            ' Nodes use the 'closed' image normally and 'open' when selected.
            temptab = basenode.Nodes.Add("C" & Siname & "." & c, schema, "closed", "open")
            If Not IsNothing(list) Then
                Dim sobject As New schemaobj
                sobject.schemaname = schema
                sobject.db = db
                list.Add(sobject)
            End If

            ' Each node's Tag carries an aqt_objtree naming the schema as creator, with objkey 0
            ' and is_parentitem False.
            Dim thiscub As New aqt_objtree
            thiscub.creator = schema
            thiscub.creatorid = ""
            thiscub.is_parentitem = False
            thiscub.objkey = 0

            temptab.Tag = thiscub
            temptab.EnsureVisible()
            c = c + 1
        Next

        Exit Sub

err:
        err_msg_simple(context, Err)

    End Sub
    ''' <summary>
    ''' Returns the driver's table types joined with ', ', an empty string when db or its connection
    ''' is missing, or the exception text.
    ''' </summary>
    Public Function getodbcTableTypes_unused(ByRef db As AQTDatabase) As String
        Dim iRet, temp As String
        Try
            iRet = ""
            If db Is Nothing Then
                err_msg_debug("getodbcTableTypes", "No database connection", "")
                GoTo done
            End If
            If db.dbobj Is Nothing Then
                err_msg_debug("getodbcTableTypes", "Not connected", "")
                GoTo done
            End If
            temp = ""

            Dim col = db.dbobj.GetTableTypes(temp)
            iRet = delimited_list_obj(col, ", ", False)
        Catch ex As Exception
            iRet = ex.Message
        End Try
done:
        Return iRet
    End Function

    ''' <summary>
    ''' Shows the running row count in the status label; for example, i=250 gives 'Fetching data -
    ''' 250 rows fetched so far. Click on Abort to cancel.', with the Pause hint in place of the
    ''' final '.' when a pause button exists. Nothing is shown in batch mode or without a label.
    ''' </summary>
    Sub fetch_message(ByVal stat As System.Windows.Forms.ToolStripLabel, ByVal i As Long, Optional ByVal HasPauseButton As Boolean = False)
        Dim p As String
        If HasPauseButton Then
            p = " or Pause to pause the query."
        Else
            p = "."
        End If
        If batchmode Then Exit Sub
        If Not stat Is Nothing Then
            stat.Text = "Fetching data - " & i & " rows fetched so far. Click on Abort to cancel" & p
        End If
    End Sub
    ''' <summary>
    ''' Finds the current database name for db and stores it in db.logon_database. Most types run a
    ''' one-value query through disp_colinfo_array_new and read query_results(1,1). Type H reads it
    ''' from dbinfo after 'CATALOG=', type DB asks the driver, and any other type returns empty
    ''' without touching logon_database. Errors are reported and give an empty result.
    ''' </summary>
    Public Function get_db_name(ByRef db As AQTDatabase, ByVal ToolStripStatusLabel1 As ToolStripStatusLabel, ByVal abortbutton As System.Windows.Forms.Button) As String
        Dim iRet As String = ""
        Dim temp, dbnamecw As String
        Dim StepName As String = "GetDBName"
        Try
            iRet = ""
            temp = ""
            Select Case db.aqt_type
                Case "M", "E"
                    temp = "select db_name()"
                Case "Y"
                    temp = "select database()"
                Case "H"
                    dbnamecw = "CATALOG="
                    If InStr(db.dbinfo, dbnamecw) > 0 Then
                        iRet = text_between(db.dbinfo, dbnamecw, ";")
                    End If
                    db.logon_database = iRet
                    Return iRet
                Case "N"
                    temp = "select database from admin._v_database where objid = current_db"
                Case "SF", "P", "YB"
                    temp = "select current_database()"
                Case "DB"
                    ' 'O' is a marker rather than SQL: it sends type DB to GetCurrentDB below
                    ' instead of running a query.
                    temp = "O"
            End Select
            If temp = "" Then

                iRet = ""
                Return iRet
            End If

            If dbug Then
                mod_trace(StepName, db.aqt_type)
            End If

            If temp = "O" Then
                iRet = db.dbobj.GetCurrentDB()
                db.logon_database = iRet
                Return iRet
            End If
            ' The single value lands in the shared query_results array, which is read straight
            ' after; with no rows, logon_database is left unchanged.
            Call disp_colinfo_array_new(db, temp, ToolStripStatusLabel1, abortbutton, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)

            If query_results_rows > 0 And query_results_cols > 0 Then
                iRet = query_results(1, 1)
                db.logon_database = query_results(1, 1)
            End If
        Catch ex As Exception
            err_msg_simple(StepName, ex.Message)
            iRet = ""
        End Try
        Return iRet
    End Function
    ''' <summary>
    ''' Decides whether result shows a lost connection and, if so, reconnects and returns True so
    ''' the caller can retry. It acts only while numreconnects is 0 and AutoReconnect is above 0,
    ''' and is triggered by a disconnected dbobj or an error text containing any code from
    ''' disconnect_errcodes or 'Database connection does not exist'. Setting 1 asks the user first
    ''' in interactive runs. A successful reconnect increments numreconnects, which blocks further
    ''' attempts, and reapplies SetConnectionOptions; a failed one rewrites result with the reason
    ''' and returns False.
    ''' </summary>
    Public Function check_autoconnect(ByVal db As AQTDatabase, ByVal s As ToolStripStatusLabel, ByRef numreconnects As Short, ByRef result As String) As Boolean
        'Check to see if there has been a connection error
        Dim retcode As Short
        Dim dolist As Boolean = True
        Dim context As String = " check_autoconnect"
        Try
            If numreconnects = 0 And opt.AutoReconnect(db) > 0 Then
                ' now check the result.....
                dolist = False
                If db.dbobj.Connected = False Then
                    dolist = True
                Else
                    Dim list_original As Microsoft.VisualBasic.Collection = splitup_line_coll(db.db_group.disconnect_errcodes, ",")
                    list_original.Add("Database connection does not exist")
                    For Each disconnect_errcode As String In list_original
                        ' disconnect_errcodes is split on commas, and each piece is searched for
                        ' anywhere in result, ignoring case.
                        If InStr(result, disconnect_errcode, CompareMethod.Text) > 0 Then dolist = True
                    Next
                End If
                If dolist = True Then
                    If opt.AutoReconnect(db) = 1 And batchmode = False Then
                        If MsgBox("Your database connection has failed, do you wish to reconnect?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical) <> MsgBoxResult.Yes Then
                            dolist = False
                        End If
                    End If
                    If dolist = True Then
                        If dbug Then mod_trace(context, "Doing automatic reconnect")
                        If Not s Is Nothing Then
                            s.Text = "Note: connection has failed, trying automatic reconnect...."
                            DoEvents()
                        End If
                        ' Any return of 0 or above counts as a successful reconnect.
                        retcode = db.dbobj.ReConnect(My.Forms.dbamdi, db.logon_database)
                        If retcode >= 0 Then
                            numreconnects = numreconnects + 1
                            db.have_disconnected = False
                            If Not db.f Is Nothing Then
                                db.f.ToolStripStatusLabel1.Text = "Reconnected to database"
                            End If
                            SetConnectionOptions(db)
                            Return True
                        Else
                            result = "Unable to reconnect to your database. " & db.dbobj.GetError
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            err_msg_debug(context, ex.Message)
        End Try


        Return False

    End Function

    ''' <summary>
    ''' Returns the rows of a system query as a collection. The rows come from a disk cache file
    ''' when get_from_cache is set and the file exists, otherwise from running sql through
    ''' disp_colinfo_collection. have_read_from_cache tells the caller which route was taken, and
    ''' any exception returns Nothing.
    ''' </summary>
    Public Function get_system_info_coll(ByVal db As AQTDatabase, ByVal sql As String, ByVal queryno As Short, ByRef querycols As Microsoft.VisualBasic.Collection, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByVal parm1 As String, ByVal parm2 As String, ByVal parm3 As String, ByVal get_from_cache As Boolean, _
                                    ByRef errmsg As String, ByRef have_read_from_cache As Boolean, ByVal Cache As DiskCache, ByVal abortbutton As System.Windows.Forms.ToolStripButton) As Microsoft.VisualBasic.Collection

        Dim maxrows As Long
        Dim col_length As Short
        Dim col_length_type As Boolean
        have_read_from_cache = False
        errmsg = ""
        Dim SystemInfoFile As String
        Try
            If Not Cache Is Nothing Then
                ' The cache file name is derived from the database, the query number and the three
                ' parameters, so each combination has its own file.
                SystemInfoFile = Cache.GetFilename(db, queryno, parm1, parm2, parm3)
            Else
                SystemInfoFile = ""
            End If
            If get_from_cache Then
                If fileexists(SystemInfoFile, True) Then
                    stat.Text = "Fetching data from cache..."
                    DoEvents()
                    Dim coll As Microsoft.VisualBasic.Collection
                    coll = Cache.cache_read(SystemInfoFile, querycols, errmsg)
                    have_read_from_cache = True
                    Return coll
                End If
            End If
            Dim coll1 As Microsoft.VisualBasic.Collection
            coll1 = disp_colinfo_collection(db, sql, stat, ca, maxrows, col_length, col_length_type, True, querycols, errmsg, False, abortbutton)

            ' A fresh result is written to the cache only when a cache exists, errmsg is empty and
            ' a collection came back.
            If Not Cache Is Nothing AndAlso errmsg = "" AndAlso coll1 IsNot Nothing Then Cache.cache_write(SystemInfoFile, querycols, coll1)

            Return coll1
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' True unless db or its dbobj is Nothing, with showmsg deciding whether a message box explains
    ''' why. An exception while checking also gives True.
    ''' </summary>
    Public Function check_db_active(ByVal db As AQTDatabase, Optional ByVal showmsg As Boolean = True) As Boolean
        Try
            If db Is Nothing Then
                If showmsg Then MsgBox("No database connection")
                Return False
            End If

            If db.dbobj Is Nothing Then
                If showmsg Then MsgBox("The connection to your database has been closed")
                Return False
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Moves db's connection to newdbname by rewriting its connect string and connecting again. The
    ''' string is split into key=value pairs, newdbname is assigned to every pair whose key is
    ''' DATABASE in any case, or a DATABASE pair is appended when none matched. The pairs are then
    ''' joined back as 'key=value;'. errmsg is written only on failure.
    ''' </summary>
    Public Sub PostgresSQLSwitchDB(ByVal db As AQTDatabase, ByVal newdbname As String, ByRef errmsg As String)
        Try
            If db Is Nothing Then Exit Sub
            If db.dbobj Is Nothing Then Exit Sub
            Dim connectstring As String
            Dim connected As Boolean = False
            connectstring = db.dbobj.ConnectString
            Dim connect_coll = split_into_value_pairs(connectstring, ";", "=", False)
            Dim rc As Integer
            For Each pp As twovals In connect_coll
                If pp.s1.ToLower = "database" Then
                    pp.s2 = newdbname
                    connected = True
                End If
            Next
            If connected = False Then connect_coll.Add(New twovals("DATABASE", newdbname))
            connectstring = ""
            For Each pp As twovals In connect_coll
                connectstring = connectstring & pp.s1 & "=" & pp.s2 & ";"
            Next

            Dim temp As String = ""
            ' The current connection is closed before connecting with the rebuilt string; each
            ' step that fails stops with its own message.
            rc = db.dbobj.Disconnect()
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                errmsg = "Error disconnecting from database: " & db.dbobj.GetError()
                Exit Sub
            End If
            rc = db.dbobj.Connect(connectstring, 0)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                errmsg = "Error connecting to database: " & db.dbobj.GetError()
                Exit Sub
            End If
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Only aqt_type O is checked, and it gives True when errmsg contains ORA-00942. Every other
    ''' type, or a Nothing db or errmsg, gives False.
    ''' </summary>
    Friend Function IsAuthError(ByVal db As AQTDatabase, ByVal errmsg As String) As Boolean
        ' Is failed display caused by a lack of authority to access some tables?
        Dim index As Boolean = False
        Try
            If Not db Is Nothing And Not errmsg Is Nothing Then
                If db.aqt_type = "O" Then
                    'Oracle
                    index = InStr(errmsg, "ORA-00942") > 0
                    Exit Try
                End If
            End If
        Catch ex As Exception
            'Nothing to do
        End Try
        Return index
    End Function
    ''' <summary>
    ''' Replaces an authority error with a fixed note; any other message passes through unchanged.
    ''' </summary>
    Friend Function AuthMsg(ByVal db As AQTDatabase, ByVal errmsg As String) As Object
        If IsAuthError(db, errmsg) Then
            Return "Note: you do not have authority to display this information"
        Else
            Return errmsg
        End If

    End Function
    ''' <summary>
    ''' Offers to switch from DBA to ALL dictionary views when an authority error occurs while
    ''' db.OracleUseDBATables is set. No offer is made when the HideOracleMsg2 setting is yes or
    ''' Have_Given_Oracle_Message2 is already set. Both flags are set before asking, so the prompt
    ''' does not come back whatever the answer. Yes sets the global option to 0 and clears
    ''' OracleUseDBATables on this database only. Exceptions are swallowed.
    ''' </summary>
    Friend Sub Check_Oracle_Error(ByVal db As AQTDatabase, ByVal errmsg As String)
        Dim hideoracledbamessage As Boolean
        Try
            hideoracledbamessage = is_yes(Get_Setting("Settings", "HideOracleMsg2", "n"))
            If Not Have_Given_Oracle_Message2 Then
                If db.OracleUseDBATables Then

                    If IsAuthError(db, errmsg) = True Then
                        If hideoracledbamessage = False Then
                            Have_Given_Oracle_Message2 = True
                            Have_Given_Oracle_Message = True ' as text in object explorer has been changed
                            Dim result = MsgBox("Your display has failed as you do not have access to the Oracle DBA Dictionary Views. " & vbCrLf & vbCrLf & _
                                       "It is recommended that you use the ALL views. Do you want to change this setting now?", MsgBoxStyle.YesNo + MsgBoxStyle.Information)
                            If result = MsgBoxResult.Yes Then
                                opt.UseOracleDBATablesNew.value = 0
                                db.OracleUseDBATables = False
                                MsgBox("Setting has been changed. You will need to Refresh your display." & vbCrLf & vbCrLf & _
                                       "You can review this setting at Options > Database Explorer > 'For Oracle, use DBA dictionary views'", MsgBoxStyle.Information)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'Nothing to do
        End Try
    End Sub
    ''' <summary>
    ''' Applies Set_Oracle_DBA_Option to every aqt_type O database in Databases.Databases.
    ''' </summary>
    Friend Sub Set_Oracle_DBA_Option_All()
        Try
            For Each db As AQTDatabase In Databases.Databases
                If db.aqt_type = "O" Then Set_Oracle_DBA_Option(db)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Option 0 clears OracleUseDBATables and 1 sets it. Any other value clears it and then, if
    ''' check_oracle_access has entries, runs the system query named by its first entry. The flag is
    ''' set only when that query returns a value rather than Nothing. A missing group or probe list
    ''' leaves it False.
    ''' </summary>
    Friend Sub Set_Oracle_DBA_Option(ByVal db As AQTDatabase)
        Try
            Dim value As String
            Select Case opt.UseOracleDBATablesNew.Item(db)
                Case 0
                    db.OracleUseDBATables = False
                Case 1
                    db.OracleUseDBATables = True
                Case Else
                    db.OracleUseDBATables = False
                    If db Is Nothing Then Exit Sub
                    If db.db_group Is Nothing Then Exit Sub
                    If db.db_group.check_oracle_access Is Nothing Then Exit Sub
                    If db.db_group.check_oracle_access.Count > 0 Then
                        Dim sq = Get_System_Query(db, CInt(db.db_group.check_oracle_access(1)))
                        value = disp_colinfo_oneval(db, sq.text, Nothing, Nothing, 0, 1, False, True, Nothing, "")
                        If value IsNot Nothing Then
                            db.OracleUseDBATables = True
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the driver list from dbenv, or Nothing if that call throws; load_drivers uses this
    ''' when it is given no list.
    ''' </summary>
    Public Function GetDrivers() As Microsoft.VisualBasic.Collection
        Try
            Return dbenv.GetDrivers
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reapplies per-connection settings: the NLS date format for aqt_type O, and transaction mode
    ''' on when autocommit is off. check_autoconnect calls it after a reconnect.
    ''' </summary>
    Friend Sub SetConnectionOptions(ByVal db As AQTDatabase)
        If db.aqt_type = "O" Then
            Dim mtemp = opt.date_format(db)
            set_oracle_nls(mtemp, db)
        End If
        If Not opt.autocommit(db) Then
            db_trans(db, True, True)
        End If

    End Sub
    ''' <summary>
    ''' Plain holders for date, time and timestamp parts as Short fields; timestamp_type adds
    ''' Integer fraction and filler fields.
    ''' </summary>
    Public Class date_type
        Public yy, mm, dd As Short
    End Class
    Public Class time_type
        Public hh, nn, ss As Short
    End Class
    Public Class timestamp_type
        Public yy, mm, dd, hh, nn, ss As Short
        Public fraction As Integer
        Public filler As Integer
    End Class
End Module
