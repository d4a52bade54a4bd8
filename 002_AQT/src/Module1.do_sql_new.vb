Imports Microsoft.Win32
Imports System.Management
Imports System.Data.Odbc
Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Math
Imports aqtdbinterface
Imports Xceed.Grid
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports System.Drawing.Printing
Imports System.Web.Services
Imports Xceed.Grid.LabelElements

Partial Module Module1

    ''' <summary>
    ''' Runs one SQL statement and sends its output where showgrid directs, reporting through the
    ''' ByRef result and procok. Control moves through labelled stages: the SQL text is prepared,
    ''' do_prepare runs, parameters are bound, and the statement is executed unless doexec is set.
    ''' Getsqlinfo then runs for each result set, Finished_SQL_with_msg loops back while more result
    ''' sets exist, Finished_SQL closes the query, and Exit_sql_new handles audit, history and
    ''' reconnection. The body handles these codes: "C" stops after column info, "LI" after binding,
    ''' "LE" after execution, "P" after binding columns, "F…"/"W" write a file, "S" fills a grid,
    ''' "N" refuses a result set.
    ''' </summary>
    Sub do_sql_new(ByRef db As AQTDatabase, ByVal sqlline As String, ByVal called_from As String,
        ByRef maxrows As Integer, ByRef maxcollen As Integer, ByRef xg As Xceed.Grid.GridControl, ByVal showgrid As String,
        ByRef procok As Boolean, ByRef result As String, ByRef numcols As Integer,
        ByRef storedproc As Boolean, ByRef s As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, Optional ByRef q As aqtquery = Nothing, Optional ByRef gotparms As Boolean = False,
        Optional ByRef syntaxcheck As Boolean = False, Optional ByRef showmsgs As Boolean = False,
        Optional ByRef always_sync As Boolean = False, Optional ByVal showblobsasfiles As Boolean = True,
        Optional ByRef dbasql_form As dbasql = Nothing, Optional ByRef dbadata_form As dbadata = Nothing, Optional ByRef systemquery As Boolean = False,
        Optional ByRef allowmult As Boolean = False, Optional ByRef fetchgroup As Short = 1, Optional ByVal doexec As Boolean = False,
        Optional ByRef startrow As Integer = 1, Optional ByVal do_sql_history As Boolean = False,
        Optional ByRef do_sqlserver_explain As Boolean = False, Optional ByRef keep_abort_button_active As Boolean = False, Optional ByRef get_first_result_set As Boolean = False,
        Optional ByRef enable_get_more_rows As Boolean = True, Optional ByRef always_show_blobs_as_files As Boolean = False,
        Optional ByRef use_pass_parm_info As Boolean = False, Optional ByRef do_not_replace_parms As Boolean = False, Optional ByRef dbagui_form As dbagui = Nothing, Optional ByRef append_data As Boolean = False, Optional ByRef called_from_dbalog As Boolean = False, Optional ByRef newdb As AQTDatabase = Nothing, Optional ByRef querycols As Collection = Nothing, Optional ByVal queryparms As Collection = Nothing, Optional ByVal abortbutton As System.Windows.Forms.ToolStripButton = Nothing, Optional ByVal PauseButton As System.Windows.Forms.ToolStripButton = Nothing, Optional ByVal qr As AQTQueryReq = Nothing,
        Optional ByRef sqlstate As String = "", Optional ByRef export_options As ModExport.export_options_type = Nothing, Optional ByVal check_db_open As Boolean = True)

        ' Taken from db.dbobj. When check_db_open is False the sub carries on even if db or its
        ' dbobj is Nothing.
        Dim aqtdb As aqtdbinterface.aqtdb = Nothing
        Dim parmno As Integer
        Dim replace_count As Short

        ' Any run-time error jumps to Err_Handler. It resumes at the next line after an
        ' "Automation error" and otherwise fails into Finished_SQL.
        On Error GoTo Err_Handler

        Dim numrows As Integer
        Dim safemode_set As Boolean
        Dim time_elapsed As String
        Dim fileOut As String
        Dim parmsql As String
        Dim dbdata As dbadata
        Dim dummy As Boolean
        Dim audit_done As Boolean
        Dim result_msg As String
        Dim window_caption As String
        Dim wincaption As String
        Dim global_more As Boolean
        Dim symfv As Boolean
        Dim firstr_show_done As Boolean
        Dim result_all As String
        Dim statustext As String
        Dim myform As dbasql
        Dim more_rows As Boolean
        Dim bindparms_flag As Boolean
        Dim rs_index As Short
        Dim get_more_rows_pending As Boolean
        Dim start_multresult As Boolean
        Dim in_the_loop As Boolean
        Dim in_another_window As Boolean
        Dim split_sql As Boolean
        Dim odbc_get_parms As Boolean
        Dim maxrows_so_far As Integer
        Dim rowcount_set As Boolean
        Dim multresult As Boolean
        Dim restart_check As Boolean
        Dim pic As Integer
        Dim MyID_found As Boolean
        Dim IsSelectQuery As Boolean
        Dim maxrows_lim As Long
        Dim qparm As aqtparminfo
        Dim lobs_this_time As Boolean
        Dim grid As Xceed.Grid.GridControl
        ' These two values time the modal dialogs opened during the run. The seconds go into
        ' connection_lost_sec, which is subtracted from every elapsed time reported, so time a
        ' user spends in a dialog is not counted as query time.
        Dim kludge_startdate As TimeSpan
        Dim kludge_enddate As TimeSpan
        Dim connection_lost_sec As Double
        Dim servermsg As String
        Dim qinfo As query_info
        Dim retcode As Short
        ' Set once, before the Start label, so its value survives a restart. check_autoconnect
        ' receives it by reference on each retry.
        Dim next_conn_inactive_time As Short
        Dim check_autoconnect_flag As Boolean
        Dim noreplace As Boolean
        Dim newcol As Integer
        Dim istrans As Boolean
        Dim txset As Boolean
        Dim parm_outfile As String
        Dim errfrom As String = "do_sql"

        next_conn_inactive_time = 0
' Target of the retry made after check_autoconnect succeeds at Exit_sql_new. Every per-attempt
' local from here down is reset, so a retried statement starts from the same state as the first
' attempt.
Start:
        numrows = 0
        numcols = 0
        safemode_set = False
        fileOut = ""
        time_elapsed = ""
        parmsql = ""
        dummy = False
        audit_done = False
        result_msg = ""
        window_caption = ""
        global_more = False
        wincaption = ""
        symfv = False
        firstr_show_done = False
        result_all = ""
        statustext = ""
        more_rows = False
        bindparms_flag = False
        rs_index = 0
        get_more_rows_pending = False
        check_autoconnect_flag = False
        start_multresult = False
        in_the_loop = False
        in_another_window = False
        split_sql = False
        odbc_get_parms = False
        maxrows_so_far = 0
        rowcount_set = False
        multresult = False
        restart_check = False
        pic = 0
        MyID_found = False
        ' Cleared at once, so a caller never sees columns left over from an earlier run if this
        ' run stops before Getsqlinfo or the "C" path fills it again.
        querycols = Nothing
        Dim use_2k5 As Boolean = False

        ' Unless a procedure or caller-supplied parameter info is in use, queryparms starts empty
        ' and is later filled from q.Parms after do_prepare.
        If Not storedproc And Not use_pass_parm_info Then
            queryparms = Nothing
        End If

        ' showmsgs writes progress text into s.Text, so it is turned off when no status label was
        ' passed.
        If s Is Nothing Then
            showmsgs = False
        End If

        grid = Nothing
        servermsg = ""
        sqlstate = ""
        procok = True
        rs_index = 1
        result_all = ""
        symfv = False
        ' errmsg, diagrec and return_parms are module-level and shared with other routines. They
        ' are cleared so that text from a previous statement is not appended to this one's result.
        errmsg = ""
        diagrec = ""
        return_parms = ""

        ' The order of these three checks matters. An explain forces doexec on, but a syntax check
        ' or the "C" column-only mode then clears it, so either of those wins over
        ' do_sqlserver_explain.
        If do_sqlserver_explain = True Then
            doexec = True
        End If

        If syntaxcheck Then
            doexec = False
        End If

        If showgrid = "C" Then
            doexec = False
        End If

        lobs_this_time = False
        ' A startrow above 1 means rows are being continued from an earlier fetch. Control then
        ' jumps to check_restart and skips all preparation, so the caller must pass in q the query
        ' that the earlier call left open.
        restart_check = startrow > 1
        connection_lost_sec = 0.0

        If db Is Nothing And check_db_open Then
            procok = False
            result = DB_NOTHING
            Exit Sub
        End If
        If Not db Is Nothing Then
            aqtdb = db.dbobj
        End If
        If aqtdb Is Nothing And check_db_open Then
            procok = False
            result = "Database has been closed"
            Exit Sub
        End If
        ' Created when absent so that the later calls to qr.ResetSettings, qr.qc, qr.elap and
        ' qr.queryname always have an object.
        If qr Is Nothing Then
            qr = New AQTQueryReq
        End If
        qinfo = New query_info

        ' True for every "F"-prefixed showgrid, meaning file output. Each automatic row-limit step
        ' below (FETCH FIRST, rowcount, LIMIT, TOP/Sample, maxrows_lim) is skipped when it is set,
        ' so exports are not capped at maxrows.
        IsSelectQuery = Strings.Left(showgrid, 1) = "F"
        dbdata = Nothing

        ' The licence check runs at most once per calendar day, on the first statement after
        ' date_expiry_checked stops matching Today.
        If date_expiry_checked <> Today Then
            check_date_expired()
            If dbug Then
                mod_trace(errfrom, "Date changed....", "", "", "", "", "", "", "")
            End If
            CheckLicenseServerAll(True, False, False)
        End If

        ' After a licence server timeout, the connection is retried only when more than 60 minutes
        ' have passed since LicenseServerLastAttempt.
        If LicenseServerTimeout Then
            If DateDiff(DateInterval.Minute, LicenseServerLastAttempt, Now) > 60 Then
                If dbug Then
                    mod_trace(errfrom, "Retrying connection to License Server....", "", "", "", "", "", "", "")
                End If
                CheckLicenseServerAll(True, False, True)
            End If
        End If

        ' "LE" skips all text preparation and hands the values in queryparms straight to
        ' q.SetParms. The q passed in must therefore already be prepared, and the execute block
        ' below then runs it again with the new values.
        If showgrid = "LE" Then
            numparms = queryparms.Count
            If numparms > 0 Then
                ' An array declared with numparms as its bound has numparms+1 slots, indexed 0 to
                ' numparms.
                Dim parms(numparms) As String
                Dim odbc_parm As aqtparminfo
                For Each odbc_parm In queryparms
                    parms(parmno) = odbc_parm.parmvalue
                Next
                q.SetParms(parms)
            End If
        Else
            If db IsNot Nothing Then
                ' When ralmevel is set and the connection is named Netezza, catalogue prefixes
                ' "admin._" and " _v_" are rewritten to the netezza schema before anything else
                ' inspects the text.
                If ralmevel = True Then
                    If db.name = "Netezza" Then
                        sqlline = Replace(sqlline, "admin._", "netezza.")
                        sqlline = Replace(sqlline, " _v_", " netezza.v_")
                    End If
                End If
            End If
            If db IsNot Nothing Then
                If systemquery = True Then
                    If db.aqt_type = "O" Then
                        'NB this is done here because it needs to be done before finding the parmcount
                        sqlline = amend_oracle_system_query(db, sqlline)
                    End If
                End If
            End If

            in_another_window = False
            ' "A" with a grid already passed becomes "S" written into that grid. in_another_window
            ' later makes the caption "Multiple Results" and stops the data window from being
            ' shown and activated again.
            If showgrid = "A" Then
                If xg IsNot Nothing Then
                    showgrid = "S"
                    in_another_window = True
                    If dbadata_form IsNot Nothing Then
                        dbdata = dbadata_form
                    End If
                End If
            End If

            If restart_check Then GoTo check_restart

            ' A statement flagged by isaqtcomm_noreplace bypasses the parameters dialog, set-parms
            ' processing and parms_replace. It also keeps qr.qc intact when it turns out to be an
            ' aqt command.
            noreplace = isaqtcomm_noreplace(sqlline)
            If noreplace = False And Not qr Is Nothing Then
                If qr.show_parms_dialog = True Then
                    ' Choosing Cancel ends the call with procok False before anything reaches the
                    ' database. qr is reset so the next run starts clean.
                    If ShowParmsDialog(qr, db, False) = False Then
                        result = "Cancel was selected on Parameters dialog"
                        procok = False
                        qr.ResetSettings()
                        Exit Sub
                    End If
                Else
                    If NumSetParms(qr.qc.queryparms) > 0 And qr.run_setparms Then
                        ProcessSetParms(qr.qc.queryparms, db, True, True)
                    End If
                End If
            End If

            ' Holds the text before any parameter substitution or added row-limit clause changes
            ' sqlline.
            qinfo.sql_original = sqlline
            If (opt_enable_parms Or batchmode) And Not systemquery And Not noreplace Then
                sqlline = parms_replace(sqlline)
            End If

            ' Commands recognised by isaqtcomm are handled by interpret_aqtcomm and never sent as
            ' SQL. An empty return means success, and result_msg becomes the result.
            If isaqtcomm(sqlline) = True Then
                qr.include_fname = ""
                result = interpret_aqtcomm(sqlline, db, newdb, result_msg, s, ca, abortbutton, export_options, qr)
                If Len(result) = 0 Then
                    result = result_msg
                Else
                    procok = False
                End If
                If Not noreplace Then qr.qc = New QueryCommands
                Exit Sub
            End If

            If Strings.Left(showgrid, 1) = "F" Then
                showblobsasfiles = False
            End If
            ' A "(db2)" prefix of five characters is stripped and the rest goes to
            ' run_db2_command. For example, "(db2)list tables" sends "list tables". The result is
            ' whatever errmsg holds, and procok is set True either way.
            If StrComp(strLeft(sqlline, 5), "(db2)", CompareMethod.Text) = 0 Then
                sqlline = Mid(sqlline, 6)
                run_db2_command(db, sqlline, s, True, "", batchmode)
                result = errmsg
                procok = True
                qr.ResetSettings()
                Exit Sub
            Else
                ' With execdirect enabled, text with no "?" marker is executed directly. Text with
                ' a marker still goes through prepare so its values can be bound.
                If opt.execdirect(db) = True Then
                    If InStr(sqlline, "?") = 0 Or symfv Then
                        doexec = True
                    End If
                End If

                db.last_active = TimeString

                If ralmevel = True Then
                    If db.name = "TEST390" Then
                        sqlline = Replace(sqlline, "SYSIBM", "DB2390V6", 1, -1, CompareMethod.Text)
                    End If
                End If

                ' "T" is handled as "S" but sets global_more, which later keeps the data window
                ' locked (dbadata_locked).
                If showgrid = "T" Then
                    showgrid = "S"
                    global_more = True
                Else
                    global_more = False
                End If
            End If

            result = ""
            time_elapsed = ""

            If do_sql_history = True Then
                ' Running the same trimmed text on the same database again, while no saved name is
                ' set, clears do_sql_history, so no duplicate line is written at Exit_sql_new.
                ' SQLHistory is still reinitialised.
                If SQLHistory.sqltext = Trim(sqlline) And SQLHistory.dbs = db.name And SQLHistory.savedas = "" Then
                    do_sql_history = False
                End If
                SQLHistory.Init(db, sqlline, "", "")
            End If

            If systemquery = True Then
                ' System queries are classified as "SEL" without parsing. On aqt_type "Y" or "YY",
                ' a "show " statement sets symfv, which later forces replace_parms even when
                ' doexec is False.
                qinfo.type = "SEL"
                qinfo.sql = sqlline
                If db.aqt_type = "Y" Or db.aqt_type = "YY" Then
                    If StrComp(Strings.Left(sqlline, 5), "show ", CompareMethod.Text) = 0 Then
                        symfv = True
                    End If
                End If
            Else
                ' splitsql_queryinfo classifies the statement into qinfo. qinfo.type then drives
                ' audit, commit/rollback handling and safe mode. Restoring sqlline from parmsql
                ' discards any change the call made to the text.
                parmsql = sqlline
                splitsql_queryinfo(db, sqlline, qinfo, False, False)
                sqlline = parmsql
            End If

            If Not sqlline Is Nothing Then
                ' use_2k5 later forces maxrows_lim to 0, so "YY" statements that do not start with
                ' SELECT get no row cap at prepare.
                If db.aqt_type = "YY" And Not sqlline.StartsWith(AQT_SELECT, StringComparison.CurrentCultureIgnoreCase) Then
                    use_2k5 = True
                End If
            End If
            If db.aqt_type = "C" Then
                If qinfo.type = "EXP" Then
                    sqlline = ModString.clean_text(sqlline, 0)
                End If
            End If
            ' For DB2, with maxrows 500, "select * from t" becomes "select * from t Fetch First
            ' 500 Rows Only Optimize for 500 Rows". The clause is not added if "fetch", "optimize"
            ' or "with ur" appears anywhere in the text, ignoring case.
            If opt.add_fetch_rows_for_db2(db) = True And db.db2type = True And systemquery = False And opt.allow_more_rows(db) = False And Not IsSelectQuery Then
                split_sql = False
                If maxrows > 0 And StrComp(Strings.Left(sqlline, 6), AQT_SELECT, CompareMethod.Text) = 0 Then
                    If systemquery Then
                        split_sql = True
                    Else
                        split_sql = InStr(1, sqlline, "fetch", CompareMethod.Text) = 0 And InStr(1, sqlline, "optimize", CompareMethod.Text) = 0 And InStr(1, sqlline, "with ur", CompareMethod.Text) = 0
                    End If
                    If split_sql Then
                        sqlline = sqlline & " Fetch First " & maxrows & " Rows Only Optimize for " & maxrows & " Rows"
                    End If
                End If
            End If

            'rowcount option, if switched on
            If opt.rowcount(db) = True And db.sqltype And Not IsSelectQuery Then
                ' 0 sets no row limit, and it is used for system queries and when maxrows equals
                ' MAXROWSLIMIT. set_rowcount runs only when the value differs from
                ' db.last_rowcount, which avoids an extra server call. rowcount_set lets file
                ' output reset it to export_options.maxrows later.
                If systemquery Or maxrows = MAXROWSLIMIT Then
                    maxrows_so_far = 0
                Else
                    maxrows_so_far = maxrows
                End If
                If opt.allow_more_rows(db) = True And maxrows <> SQL_MAX_COLUMN_NAME_LEN Then
                    maxrows_so_far = 0
                End If
                If db.last_rowcount = maxrows_so_far Then
                    'no need to do anything
                Else
                    set_rowcount(db, maxrows_so_far)
                End If
                rowcount_set = True
            End If
            ' For PostgreSQL, MySQL and aqt_type "SF", with maxrows 200, "select * from t" becomes
            ' "select * from t limit 200". The text "select * from t limit 10" is left alone
            ' because the text after " limit " is numeric. "limit 10 offset 5" is not numeric, so
            ' a second limit would still be appended.
            If opt.postgres_setlimit(db) = True And (db.PostgreSQLType = True Or db.MySQLType = True Or db.aqt_type = "SF") And Not systemquery And opt.allow_more_rows(db) = False And Not IsSelectQuery Then
                If maxrows > 0 And StrComp(Strings.Left(sqlline, 6), AQT_SELECT, CompareMethod.Text) = 0 Then
                    split_sql = True
                    pic = InStr(1, sqlline, " limit ", CompareMethod.Text)
                    If pic > 0 Then
                        If IsNumeric(Mid(sqlline, pic + 7)) Then
                            split_sql = False
                        End If
                    End If
                    If split_sql Then
                        sqlline = sqlline & " limit " & maxrows
                    End If
                End If
            End If
            If db.TOPClauseAllowed And Not systemquery And Not opt.allow_more_rows(db) And Not IsSelectQuery Then
                If maxrows > 0 And StrComp(Strings.Left(sqlline, 3), "sel", CompareMethod.Text) = 0 Then
                    ' On aqt_type "R" with the sample option set, and for a statement that is not
                    ' a UNION, " Sample n" is appended unless a numeric " sample " clause is
                    ' already present. This mirrors the LIMIT check above.
                    If opt.teradata_add_sample_clause(db) And db.aqt_type = "R" And Not qinfo.is_union Then
                        'keep a note of Sample clause
                        split_sql = True
                        pic = InStr(1, sqlline, " sample ", CompareMethod.Text)
                        If pic > 0 Then
                            If IsNumeric(Mid(sqlline, pic + 8)) Then
                                split_sql = False
                            End If
                        End If
                        If split_sql Then
                            sqlline = sqlline & " Sample " & maxrows
                        End If
                    Else
                        If opt.add_top_clause(db) = True Then
                            ' TOP is inserted only when the text has no "top" keyword. For "select
                            ' a from t" with maxrows 100, pic is 7, the first space, giving
                            ' "select Top 100 a from t". When DISTINCT is found, pic is set 8
                            ' characters past its reported position, so TOP lands after that
                            ' keyword.
                            pic = FindKeyword(sqlline, "top", 1, True, True)
                            If pic = 0 Then
                                pic = InStr(sqlline, " ")
                                newcol = FindKeyword(sqlline, AQT_DISTINCT, 1, True, True)
                                If newcol > 0 Then
                                    pic = newcol + 8
                                End If
                                sqlline = Microsoft.VisualBasic.Left(sqlline, pic - 1) & " Top " & maxrows & Mid(sqlline, pic)
                            End If
                        End If
                    End If
                End If
            End If
            If dbug Then
                mod_trace_spacer()
                mod_trace(errfrom, "Called by " & called_from, showgrid, get_dbname(db), db.name, clean_text(sqlline, 1000), "", "", "")
                ' Only the first four entries of sql_parms_value are traced, and empty ones are
                ' skipped.
                If gotparms Then
                    Dim zz As Short
                    For zz = 1 To 4
                        If sql_parms_value(zz) = "" Then
                        Else
                            mod_trace(errfrom, "parm" & zz & "='" & sql_parms_value(zz) & "'", "", "", "", "", "", "", "")
                        End If
                    Next
                End If
            End If

            If systemquery = False Then
                ' Auditing covers every non-SELECT statement, and SELECTs too when audit_sels is
                ' set. If the start record cannot be written, the statement is not run, yet procok
                ' stays True. audit_done makes Exit_sql_new write the matching end record.
                If opt.audit_on(db) = True Then
                    audit_done = opt.audit_sels(db) Or qinfo.type <> "SEL"
                    If audit_done Then
                        result = do_audit_start(db, sqlline, True)
                        If result <> "" Then
                            result = "SQL not run as failed to write to audit file" & vbCrLf & result
                            procok = True
                            GoTo Finished_SQL
                        End If
                    End If
                End If
            Else
                audit_done = False
            End If

            If systemquery = False Then
                ' check_db_options can veto a non-SELECT statement for this connection. A
                ' non-empty message stops the run with procok False.
                If qinfo.type <> "SEL" Then
                    result = check_db_options(db, qinfo.type)
                    If Len(result) > 0 Then
                        procok = False
                        GoTo Finished_SQL
                    End If
                End If
            End If

            ' COMMIT and ROLLBACK are routed through db_commit and db_rollback rather than sent as
            ' text. A rollback naming a savepoint falls through and is executed as ordinary SQL.
            If qinfo.type = "COM" Then
                If syntaxcheck Then
                    GoTo Syntax_Checked
                End If
                result = db_commit(db, True, False)
                If Len(result) = 0 Then
                    result = "Commit processed OK"
                End If
                qr.ResetSettings()
                Exit Sub

            ElseIf qinfo.type = "ROL" And InStr(sqlline, "savepoint", CompareMethod.Text) = 0 Then
                If syntaxcheck Then
                    GoTo Syntax_Checked
                End If
                result = db_rollback(db, True, False)
                If Len(result) = 0 Then
                    result = "Rollback processed OK"
                End If
                qr.ResetSettings()
                Exit Sub
            End If
            ' With the Oracle option set, CRLF line breaks are reduced to LF before the text is
            ' prepared.
            If db.aqt_type = "O" And opt.oracle_replace_crlf(db) = True Then
                sqlline = Replace(sqlline, vbCrLf, vbLf)
            End If

            ' For direct execution or a show statement, values from sql_parms_value are written
            ' into the SQL text by replace_parms. A caller can prevent this with
            ' do_not_replace_parms.
            If (doexec Or symfv) And Not do_not_replace_parms Then
                sqlline = replace_parms(sqlline, sql_parms_value, 3, symfv)
            End If
            If systemquery And db.db_group IsNot Nothing Then
                If Not opt.useparms(db) Or Not db.db_group.useparms Then
                    'this section will ensure that any replacement parms in a system query are replaced.
                    sqlline = replace_parms(sqlline, sql_parms_value, replace_count, False)
                End If
            End If

            If opt.do_unicode(db) = True And Not systemquery Then
                ' Each database type has its own reformatter. Sybase "E" reuses the Oracle
                ' routine, and SQL Anywhere "S" also receives gotparms.
                Select Case db.aqt_type
                    Case "O"
                        If opt.unicode_oracle(db) Then
                            sqlline = unicode_oracle_reformat(sqlline, db.aqt_type)
                        End If
                    Case "M"
                        If opt.unicode_sqlserver(db) Then
                            sqlline = unicode_sqlserver_reformat(sqlline)
                        End If
                    Case "E"
                        If opt.unicode_sybase(db) Then
                            sqlline = unicode_oracle_reformat(sqlline, db.aqt_type)
                        End If
                    Case "S"
                        If opt.unicode_sybaseASA(db) Then
                            sqlline = unicode_sybaseASA_reformat(sqlline, gotparms)
                        End If
                End Select
            End If

            q = New aqtdbinterface.aqtquery
            ' The query object comes from aqtdb.CreateQuery. A Nothing result goes to Exit_Failed
            ' with aqtdb's error text, which also arms the autoconnect check.
            q = aqtdb.CreateQuery(-1)

            If q Is Nothing Then
                result = "Unable to create query: " & aqtdb.GetError
                GoTo Exit_Failed
            End If

            ' Commit-on-close is requested only outside an open transaction, so a user's explicit
            ' transaction is never committed by closing the query.
            If opt.CommitAfterEachQuery(db) Then
                If aqtdb.InTransaction = False Then
                    q.SetCommitOnQueryClose(True)
                End If
            End If

            ' In async mode, both abort controls are enabled and tagged with the query key so a
            ' click can find the running query. They are disabled again after execution unless
            ' keep_abort_button_active is set.
            If aqtdb.Options.AsyncMode <> 0 Then
                If Not ca Is Nothing Then
                    ca.Enabled = True
                    ca.Tag = q.GetKey()
                End If
                If Not abortbutton Is Nothing Then
                    abortbutton.Enabled = True
                    abortbutton.Tag = q.GetKey()
                End If
            End If

            If Not s Is Nothing Then q.SetQueryStatusLabel(s)

            If opt.safemode(db) = True And batchmode = False Then
                ' Safe mode covers UPDATE, DELETE, MERGE and TRUNCATE (except on aqt_type "N"). It
                ' applies only when the connection supports transactions, qinfo does not exempt
                ' the statement, and no transaction is already open. Batch mode turns it off.
                safemode_set = qinfo.type = "UPD" Or qinfo.type = "DEL" Or qinfo.type = "MRG" Or (qinfo.type = "TRU" And db.aqt_type <> "N")
                safemode_set = safemode_set And db.txn_capable > 0 And qinfo.DoNotDoSafeMode = False And Not aqtdb.InTransaction()
            Else
                safemode_set = False
            End If
            If showmsgs Then s.Text = "Preparing SQL - please wait"

            ' The row cap passed to do_prepare is 0 (no cap) for file output, for allow_more_rows,
            ' for SQL Server non-SELECTs and for use_2k5. Otherwise it is maxrows.
            If IsSelectQuery = True Or opt.allow_more_rows(db) = True Then
                maxrows_lim = 0
            Else
                maxrows_lim = maxrows
            End If
            If db.aqt_type = "M" And qinfo.type <> "SEL" Then
                maxrows_lim = 0
            End If
            If use_2k5 Then
                maxrows_lim = 0
            End If

            ' do_prepare returns error text, empty on success. It also fills servermsg, sqlstate
            ' and numrows through its arguments. servermsg is copied to diagrec so that
            ' Exit_sql_new appends it to the result.
            result = do_prepare(db, q, sqlline, maxrows_lim, storedproc, syntaxcheck, always_sync, doexec, do_sqlserver_explain, servermsg, sqlstate, safemode_set, numrows, qinfo)
            If servermsg <> "" Then
                diagrec = servermsg
            End If
            If Len(result) > 0 Then
                GoTo Exit_Failed
            End If

            ' And binds tighter than Or, so this reads as storedproc Or (use_pass_parm_info And
            ' queryparms present). Only otherwise does queryparms take the markers found by
            ' prepare.
            If Not (storedproc Or use_pass_parm_info And Not queryparms Is Nothing) Then
                queryparms = q.Parms
            End If
            If syntaxcheck Then
                GoTo Syntax_Checked
            End If

            ' Column-only mode returns the column list and skips execution whenever the statement
            ' reports at least one column.
            If showgrid = "C" Then
                retcode = q.GetColInfo(numcols)
                If retcode <> 0 And retcode <> 1 Then
                    result = q.GetError()
                    GoTo Exit_Failed
                End If
                querycols = q.Columns
                If numcols > 0 Then
                    GoTo Finished_SQL
                End If
            End If

            ' Records the marker count prepare found, before procedure parameters are rebuilt
            ' below. The Snowflake check compares against this count.
            If doexec = False Then
                odbc_numparms = q.numparms
            End If
            ' The caller's parameters are re-added to q in their original order. Their values are
            ' copied into sql_parms_value from index 1 upward, which is where the binding loop
            ' below reads them.
            If storedproc Or use_pass_parm_info Then
                Dim temp_queryparms As New Collection
                For Each parm_item As aqtparminfo In queryparms
                    temp_queryparms.Add(parm_item)
                Next

                q.ClearParms()

                parmno = 0
                For Each parm_item As aqtparminfo In temp_queryparms
                    q.AddParm(parm_item.parmname, parm_item.parmtype, parm_item.parmprec, parm_item.parmscale, parm_item.parmnulls, parm_item.parmptype)
                    parmno = parmno + 1
                    sql_parms_value(parmno) = parm_item.parmvalue
                Next

                If db.db_group IsNot Nothing Then
                    ' When the driver reports more markers than were supplied, the whole list is
                    ' added a second time. For example, with 2 supplied and 4 reported, q gets 4
                    ' parameters and sql_parms_value(3) and (4) repeat (1) and (2).
                    If db.db_group.snowflakeprocfix And odbc_numparms > temp_queryparms.Count Then
                        If dbug Then
                            mod_trace(errfrom, "Applied Snowflake Proc fix. Parms=" & temp_queryparms.Count & " Query Parms=" & odbc_numparms, "", "", "", "", "", "", "")
                        End If
                        Dim retparms As Integer
                        retparms = temp_queryparms.Count
                        For Each parm_item As aqtparminfo In temp_queryparms
                            q.AddParm(parm_item.parmname, parm_item.parmtype, parm_item.parmprec, parm_item.parmscale, parm_item.parmnulls, parm_item.parmptype)
                            parmno = parmno + 1
                            sql_parms_value(parmno) = parm_item.parmvalue
                        Next
                    End If
                End If
            End If
            ' From here on, both counts reflect q after any rebuild.
            odbc_numparms = q.numparms
            numparms = odbc_numparms

            ' The prompt appears only for non-procedure statements with markers whose values the
            ' caller did not already supply. sql_gotsomeparms stays set only if sql_gotparms is
            ' True for every marker from 1 to n, and one missing value is enough to show the
            ' dialog.
            If Not storedproc And odbc_numparms > 0 And Not gotparms Then
                If sql_gotsomeparms Then
                    For parmno = 1 To odbc_numparms
                        If Not sql_gotparms(parmno) Then
                            sql_gotsomeparms = False
                            Exit For
                        End If
                    Next
                End If
                If Not sql_gotsomeparms Then

                    ' The module-level parameter arrays grow when a statement has more markers
                    ' than parms_type can hold.
                    If numparms > parms_type.Length Then
                        resize_parms(numparms)
                    End If
                    For parmno = 1 To numparms
                        qparm = q.Parms(parmno)
                        parms_type(parmno) = format_col_type(col_type(db.db_group, qparm.parmtype, False), qparm.parmprec, qparm.parmscale)
                        parms_len(parmno) = qparm.parmprec
                    Next
                    dbaparms.db = db
                    dbaparms.called_from_dosql = True
                    dbaparms.testmode = False

                    Dim odbc_queryparms As New Collection
                    For parmno = 1 To numparms
                        qparm = q.Parms(parmno)
                        Dim qparm_temp As aqt_query_parm = GetODBCParm(parmno, True)
                        With qparm_temp
                            .parm_len = qparm.parmprec
                            .parm_type = format_col_type(col_type(db.db_group, qparm.parmtype, False), qparm.parmprec, qparm.parmscale)
                            .parmno = parmno
                            .IsQueryParm = True
                        End With
                        odbc_queryparms.Add(qparm_temp)
                    Next

                    ' The time spent in the dialog is stored in connection_lost_sec so that it is
                    ' excluded from the reported query time. Here the value is assigned, while the
                    ' export dialog later adds to it.
                    kludge_startdate = Now.TimeOfDay
                    dbaparms.queryparms = odbc_queryparms
                    dbaparms.showing_odbc_parms = True
                    dbaparms.testmode = False
                    dbaparms.ShowDialog()
                    kludge_enddate = Now.TimeOfDay
                    kludge_enddate = kludge_enddate.Subtract(kludge_startdate)
                    connection_lost_sec = kludge_enddate.TotalSeconds

                    ' A cancelled dialog leaves through Finished_SQL with result "SQL cancelled"
                    ' and sqlstate "cancel". procok is not changed here.
                    If dbaparms.parmsOK = False Then
                        result = "SQL cancelled"
                        sqlstate = "cancel"
                        GoTo Finished_SQL
                    End If
                    gotparms = True
                    For parmno = 1 To numparms
                        Dim qparm_temp As aqt_query_parm = odbc_queryparms(parmno)
                        sql_parms_value(parmno) = qparm_temp.Value
                    Next
                End If
            End If

            If sql_gotsomeparms Then
                ' Supplied values also carry a direction, a declared type and an output file per
                ' marker. A direction of 0 defaults to 1. Any parameter that is_out_parm reports
                ' sets odbc_get_parms, so its value is read back after execution.
                For parmno = 1 To odbc_numparms
                    qparm = q.Parms(parmno)
                    If sql_parms_ptype(parmno) = 0 Then
                        sql_parms_ptype(parmno) = 1
                    End If
                    If parmno <= queryparms.Count Then
                        Dim qparm_temp As aqtparminfo = queryparms(parmno)
                        qparm_temp.parmptype = sql_parms_ptype(parmno)
                        qparm.parmptype = sql_parms_ptype(parmno)
                        qparm.parmdtype = sql_parms_dtype(parmno)

                        If is_out_parm(db, qparm_temp) Then
                            odbc_get_parms = True
                        End If

                        ' A declared type name is translated by col_type_full_rev into a type
                        ' code, precision and scale. The precision replaces the driver's only when
                        ' it is positive.
                        If sql_parms_dtype(parmno) <> "" Then
                            col_type_full_rev(db.db_group, sql_parms_dtype(parmno), qparm_temp.parmtype, qparm_temp.parmprec, qparm_temp.parmscale)
                            qparm.parmtype = qparm_temp.parmtype
                            If qparm_temp.parmprec > 0 Then
                                qparm.parmprec = qparm_temp.parmprec
                            End If
                            qparm.parmscale = qparm_temp.parmscale
                        End If

                        qparm.OutFile = sql_parms_outfile(parmno)
                    End If
                Next
            End If
            ' Cleared so that the next call does not reuse this statement's supplied values.
            sql_gotsomeparms = False

            If odbc_numparms > 0 Then
                Dim maxsql As Short
                maxsql = sql_parms_value.Length

                ' Markers beyond queryparms.Count are skipped. A marker beyond the size of
                ' sql_parms_value is bound as NULL, as is one whose value isnullstring accepts.
                For parmno = 1 To odbc_numparms
                    If parmno > queryparms.Count Then
                    Else
                        Dim qparm_temp As aqtparminfo = queryparms(parmno)

                        ' A value that isnullstring takes for null, as Run Procedure's "(null)", is bound as SQL NULL.
                        If parmno > maxsql OrElse isnullstring(sql_parms_value(parmno)) Then
                            qparm_temp.parmvalue = Nothing
                            retcode = q.SetParmValue(parmno, Nothing)
                        Else
                            qparm_temp.parmvalue = sql_parms_value(parmno)
                            retcode = q.SetParmValue(parmno, sql_parms_value(parmno))
                        End If
                    End If
                Next

                ' "LI" passes False to BindParms. Every other mode passes True.
                bindparms_flag = showgrid <> "LI"
                retcode = q.BindParms(bindparms_flag)
                If retcode <> 0 And retcode <> 1 Then
                    result = q.GetError()
                    GoTo Exit_Failed
                End If

                Dim qinfoModified As Boolean
                qinfoModified = False
            End If

            ' "LI" stops after binding. Finished_SQL leaves q open for this mode so the caller can
            ' execute it.
            If showgrid = "LI" Then
                GoTo Finished_SQL
            End If

        End If

        ' Execution runs here only when the statement was not already executed directly. istrans
        ' records whether a transaction existed beforehand, which do_safe_mode needs, while txset
        ' marks a transaction opened here just for safe mode.
        If doexec = False Then
            istrans = db.dbobj.InTransaction()
            If safemode_set And Not db.dbobj.InTransaction() Then
                db_trans(db, True, False)
                txset = True
            Else
                txset = False
            End If

            If showmsgs Then s.Text = "Processing SQL - please wait"
            retcode = q.Execute(False)
            ' On failure, a transaction opened for safe mode is rolled back, unless retcode is
            ' 100, and then ended. The listed states and codes are then treated as "no rows"
            ' rather than errors, unless the user aborted.
            If retcode <> 0 And retcode <> 1 Then
                result = q.GetError()
                If txset = True Then
                    If retcode <> 100 Then
                        db_rollback(db, False, False)
                    End If
                    db_trans(db, False, False)
                End If
                sqlstate = q.GetSQLState()
                If (sqlstate = "01004" Or sqlstate = "00000" Or InStr(result, "SQL0100W") > 0 Or retcode = 100) And Not q.IsAborted() Then
                    'ignore one of these errors as a flag that a stored proc returned no rows.
                    result = ""
                Else
                    GoTo Exit_Failed
                End If
            End If
            numrows = q.GetNumRows()

            ' do_safe_mode decides, from the affected row count, whether the change stands. Any
            ' transaction opened here is ended afterwards, and a non-empty message fails the
            ' statement.
            If safemode_set Then
                result = do_safe_mode(db, numrows, istrans, sqlline)
                If txset = True Then
                    db_trans(db, False, False)
                End If
                If result <> "" Then
                    GoTo Exit_Failed
                End If
            End If
        End If

        ' Output parameter values are read back into queryparms after execution. A value with an
        ' OutFile is saved, with a bare name placed under opt.defdir(db), so "p.txt" becomes
        ' defdir\p.txt. Only the odbc_get_parms path lists values in return_parms.
        If odbc_get_parms Or storedproc Then
            procparmnum_disp = odbc_numparms
            For parmno = 1 To odbc_numparms
                qparm = q.Parms(parmno)
                If is_out_parm(db, qparm) Then

                    If parmno <= queryparms.Count Then
                        Dim qparm_temp As aqtparminfo = queryparms(parmno)

                        qparm_temp.parmvalue = q.GetParmValue(parmno)

                        If opt.replace_hex00(db) = True Or opt.replace_nonprintable.value = True Then
                            qparm_temp.parmvalue = replace_hex00(qparm_temp.parmvalue)
                        End If

                        parm_outfile = qparm_temp.OutFile
                        If parm_outfile <> "" Then
                            If file_dir(parm_outfile) = "" Then
                                parm_outfile = opt.defdir(db) & "\" & parm_outfile
                            End If
                            save_file(parm_outfile, qparm_temp.parmvalue, False, True, False, False, False, False)
                        End If
                        If odbc_get_parms Then
                            If parm_outfile = "" Then
                                return_parms = concat(return_parms, "parmno=" & parmno & " value=" & RTrim(qparm_temp.parmvalue), vbCrLf)
                            Else
                                return_parms = concat(return_parms, "parmno=" & parmno & " written to file " & parm_outfile, vbCrLf)
                            End If
                        End If
                    End If

                End If
            Next

        End If

        ' last_parms keeps this run's values from index 1 to the collection count for later reuse.
        ' The array is redimensioned only when at least one parameter exists.
        If queryparms IsNot Nothing Then
            Dim numall As Short
            numall = queryparms.Count
            If numall > 0 Then
                ReDim last_parms(numall)
                For parmno = 1 To numall
                    qparm = queryparms(parmno)
                    last_parms(parmno) = qparm.parmvalue
                Next
            End If
        End If

        ' "LE" ends after execution, and Finished_SQL leaves q open for the next set of values.
        If showgrid = "LE" Then
            GoTo Finished_SQL
        End If

        If Not ca Is Nothing And keep_abort_button_active = False Then
            ca.Enabled = False
            ca.Tag = ""
        End If
        If Not abortbutton Is Nothing And keep_abort_button_active = False Then
            abortbutton.Enabled = False
            abortbutton.Tag = ""
        End If

        ' abort is a module-level flag set outside this routine. Once it is set, no column info is
        ' read and no rows are fetched.
        If abort = True Then
            GoTo Finished_SQL
        End If

        If storedproc = True Then
            qinfo.procquery = True
            qinfo.ReadOnly_Renamed = True
        End If

' Re-entered from Finished_SQL_with_msg for each further result set, with rs_index already
' incremented.
Getsqlinfo:
        retcode = q.GetColInfo(numcols)
        If retcode <> 0 Then
            result = q.GetError()
            GoTo Exit_Failed
        End If
        querycols = q.Columns

        If showgrid = "C" Then
            GoTo Finished_SQL
        End If
        ' No columns means no result set. The message reads, for example, "SQL executed OK. Number
        ' of rows affected=3". Diagnostic text, when present, replaces the "executed OK" part, and
        ' a negative row count omits the count. Only later result sets re-read the count from q,
        ' because the first one already has numrows from execution or do_prepare.
        If numcols = 0 Then
            If rs_index > 1 Then
                numrows = q.GetNumRows()
                If dbug Then
                    mod_trace("SQLRowCount", numrows.ToString, "", "", "", "", "", "", "")
                End If
            End If

            servermsg = q.GetDiagInfo()

            If servermsg <> "" Then
                diagrec = concat(diagrec, servermsg, " ")
            End If

            sqlexec_numrows = numrows
            If storedproc Then
                result_msg = "Procedure executed OK"
            Else
                result_msg = "SQL executed OK"
            End If

            If diagrec <> "" Then
                result_msg = diagrec
                diagrec = ""
            End If
            If numrows >= 0 Then
                result_msg = result_msg & ". Number of rows affected=" & numrows
            End If
            result_all = concat(result_all, result_msg, vbCrLf)
            time_elapsed = (q.GetQueryTime() - connection_lost_sec).ToString("F2")
            ' MariaDB's ODBC driver (3.1) runs OPTIMIZE and REPAIR as statements without a result and
            ' leaves the result set the server sends unread, so the connection is made again.
            If db.is_mysql_type And (StrComp(Strings.Left(sqlline, 9), "optimize ", CompareMethod.Text) = 0 Or StrComp(Strings.Left(sqlline, 7), "repair ", CompareMethod.Text) = 0) Then
                db.dbobj.ReConnect(My.Forms.dbamdi, db.logon_database)
                SetConnectionOptions(db)
            End If
            GoTo Finished_SQL_with_msg
        End If
        ' lobs_this_time comes back True when any LOB column is being written to files. The last
        ' argument marks file output.
        retcode = q.BindCols("do_sql_new", maxcollen, showblobsasfiles, lobs_this_time, always_show_blobs_as_files, Strings.Left(showgrid, 1) = "F")
        If retcode <> 0 Then
            result = q.GetError()
            GoTo Exit_Failed
        End If
        ' The LOB file sequence cycles from 1 to 99. A value of 99 steps to 100 and wraps back to
        ' 1, which keeps names for successive queries distinct.
        If lobs_this_time = True Then
            lobfileseq = lobfileseq + 1
            If lobfileseq = 100 Then
                lobfileseq = 1
            End If
            q.SetLobFileSeq(lobfileseq)
        End If
        If qr IsNot Nothing Then
            qr.haslobfiles = lobs_this_time
            qr.lobfileseq = lobfileseq
        End If
        ' "P" stops once the columns are bound. It goes straight to Exit_sql_new, skipping
        ' CloseQuery, so the bound query stays open.
        If showgrid = "P" Then
            GoTo Exit_sql_new
        End If

' A continuation fetch rejoins here. The caption comes from a named query when one exists, and
' otherwise from get_query_caption.
check_restart:
        If Len(qr.queryname) > 0 Then
            window_caption = get_short_queryname(qr.queryname)
            wincaption = window_caption
        Else
            window_caption = get_query_caption(db, qinfo, rs_index, wincaption, qr.procname)
        End If

        ' Later result sets shown in separate windows get numbered captions. For example, the
        ' second one appends " (2)".
        If rs_index > 1 And Not in_another_window Then
            wincaption = wincaption & " (" & rs_index & ")"
        End If

        ' Output going into another window is retitled "Mult Results" and its qinfo.sql is marked
        ' as multiple statements. This happens only on the first pass, not on a restart.
        If in_another_window = True And restart_check = False Then
            window_caption = "Mult Results"
            qinfo.sql = "Multiple Statements"
            If showgrid = "S" And Not dbdata Is Nothing Then
                dbamdi.set_dbadata_caption(dbdata, window_caption, window_caption)
            End If
            window_caption = "Multiple Results"
        End If

        ' A query containing an export statement is forced to file output whatever mode was
        ' requested.
        If qr.has_export_stmt Then
            showgrid = "F"
        End If

        If qr IsNot Nothing Then
            qinfo.qc = qr.qc
            qinfo.BuildParmsPanel = qr.BuildParmsPanel
            qinfo.DoingRefresh = qr.DoingRefresh
        End If

        If Strings.Left(showgrid, 1) = "F" Or showgrid = "W" Then
            ' For "FP" with outseq 0, the export dialog collects the options, and flag1 is not set
            ' here. Its value after the dialog decides below whether anything is fetched. If the
            ' connection dropped during the dialog, the run stops with AQT_DISC.
            If showgrid = "FP" And outseq = 0 Then
                If export_options Is Nothing Then
                    export_options = New ModExport.export_options_type(False)
                    export_options.GetSavedOptions(False)
                End If
                parmsql = sqlline
                Dim dbaoutput_form As New dbaoutput
                dbaoutput_form.db = db
                dbaoutput_form.sql = sqlline
                dbaoutput_form.Tname = qinfo.tab1_quoted

                dbaoutput_form.queryname = window_caption
                dbaoutput_form.numcols = numcols
                dbaoutput_form.querycols = q.Columns
                dbaoutput_form.export_options = export_options
                dbaoutput_form.CalledFromAddJob = False
                kludge_startdate = Now.TimeOfDay
                dbaoutput_form.ShowDialog()
                kludge_enddate = Now.TimeOfDay
                kludge_enddate = kludge_enddate.Subtract(kludge_startdate)
                connection_lost_sec += kludge_enddate.TotalSeconds
                s.Text = ""
                If db.have_disconnected Then
                    result = AQT_DISC
                    q = Nothing
                    procok = False
                    GoTo Finished_SQL
                End If

            Else
                flag1 = True
            End If

            If Strings.Left(showgrid, 1) = "F" Then
                If flag1 Then
                    ' When this run set a rowcount, it is changed to the export's own maxrows so
                    ' the server limit matches what the export asked for.
                    If rowcount_set Then
                        If db.last_rowcount <> export_options.maxrows Then
                            set_rowcount(db, export_options.maxrows)
                        End If
                    End If

                    If showmsgs Then s.Text = "Fetching data - please wait, or click on Abort"
                    result_msg = get_data_file(export_options, db, q, q.Columns, procok, maxrows, s, ca, showgrid, fileOut, window_caption, qinfo.tab1_quoted, Nothing, abortbutton, qinfo, keep_abort_button_active, qr)
                    result = result_msg
                Else
                    result = "Cancel was selected from the Export Data window"
                    procok = False
                    s.Text = result
                End If
            Else
                ' "W" writes the rows using default export options and then opens the resulting
                ' file in a new SQL window.
                Dim export_temp As New ModExport.export_options_type(False)
                result_msg = get_data_file(export_temp, db, q, q.Columns, procok, maxrows, s, ca, showgrid, fileOut, window_caption, qinfo.tab1_quoted, Nothing, abortbutton, qinfo, keep_abort_button_active, qr)

                If Len(fileOut) > 0 Then
                    myform = dbamdi.getsqlform(True, True)
                    myform.setvars(fileOut, db, "", "", "", "", "", False, True, True, 0, False, True)
                End If
            End If
            ' Reported time excludes seconds spent in dialogs. Diagnostic text is placed before
            ' the fetch message in result_all.
            time_elapsed = (q.GetQueryTime() - connection_lost_sec).ToString("F2")
            If Not s Is Nothing Then
                s.Text = result_msg & " (" & time_elapsed & " secs)"
            End If
            diagrec = q.GetDiagInfo()
            If diagrec <> "" Then
                result_all = concat(result_all, diagrec, vbCrLf)
                diagrec = ""
            End If
            result_all = result_all & result_msg
        Else
            If showgrid = "N" Then
                result = "Warning: SQL returns a result-set, but cannot display it"
                procok = False
            Else
                ' And binds before Or: ((later result set And same-window option And not grid
                ' format) Or in_another_window) And xg present. When this is True, rows are added
                ' to the existing grid instead of opening a new window. On the first pass an empty
                ' grid turns it off.
                in_the_loop = (rs_index > 1 And opt.mult_same_window(db) And Not opt.grid_format(db) Or in_another_window) And xg IsNot Nothing
                If in_the_loop Then
                    If Not MyID_found And xg.DataRows.Count = 0 Then
                        in_the_loop = False
                    End If
                End If
                MyID_found = True

                If qr.qc.WindowCaption <> "" Then
                    wincaption = qr.qc.GetWindowCaption
                    window_caption = qr.qc.GetWindowCaption
                End If
                ' The grid is taken from whichever calling window qr records. Checks run in the
                ' order SQL, query builder, find, procedure, and each later window that is set
                ' replaces the earlier choice. A grid supplied this way turns off get-more-rows,
                ' and because enable_get_more_rows is ByRef the caller sees that change.
                If showgrid = "S" And (Not in_the_loop Or dbdata Is Nothing) Then
                    grid = Nothing
                    dummy = firstr_show_done
                    If qr IsNot Nothing Then
                        If qr.sql_window IsNot Nothing Then
                            If in_the_loop = True Then
                                grid = xg
                            Else
                                grid = qr.sql_window.get_display_grid(dummy, window_caption, wincaption, dbdata, qr, False)
                            End If
                        End If
                        If qr.qb_window IsNot Nothing Then
                            If in_the_loop = True Then
                                grid = xg
                            Else
                                grid = qr.qb_window.get_display_grid(dummy, window_caption, wincaption, dbdata, qr)
                            End If
                        End If
                        If qr.find_window IsNot Nothing Then
                            grid = qr.find_window.get_display_grid(dummy, window_caption, wincaption, dbdata, qr)
                        End If
                        If qr.proc_window IsNot Nothing Then
                            grid = qr.proc_window.get_display_grid(dummy, window_caption, wincaption, dbdata, qr)
                        End If
                    End If
                    ' With no window-provided grid, either a new data form is opened or the
                    ' caller's dbadata_form is reused and retitled.
                    If grid Is Nothing Then
                        If dbadata_form Is Nothing Then
                            Dim button_id As String
                            If qr Is Nothing Then
                                button_id = ""
                            Else
                                button_id = qr.button_id
                            End If
                            dbdata = dbamdi.getform(dummy, window_caption, parmsql, wincaption, button_id)
                        Else
                            dbdata = dbadata_form
                            dbamdi.set_dbadata_caption(dbdata, window_caption, wincaption)
                        End If
                    Else
                        enable_get_more_rows = False
                    End If
                End If
                If showgrid = "S" Then
                    If Not dbdata Is Nothing Then
                        If in_another_window = False Then
                            dbdata.cleanup_lobfiles()
                        End If
                        grid = dbdata.GetXG
                    End If
                    ' The first grid used is handed back through xg, so later result sets in the
                    ' same window can be appended to it.
                    If xg Is Nothing Then
                        xg = grid
                    End If
                Else
                    grid = xg
                End If

                If Not dbdata Is Nothing Then
                    last_window_created = dbdata
                End If

                s.Text = "Fetching data - please wait"
                If Not dbdata Is Nothing Then
                    dbdata.aqtq = q
                    If Not in_the_loop Then
                        dbdata.setup_grid_cols()
                    End If
                End If
                ' get_data_xg fills the grid and sets more_rows when rows remain unfetched. A
                ' pending fetch is kept only when allow_more_rows and enable_get_more_rows both
                ' permit it.
                result_msg = get_data_xg(db, q, grid, maxrows, numcols, s, ca, storedproc, procok, more_rows, startrow, in_the_loop, dbdata, abortbutton, PauseButton, qr, qinfo)
                get_more_rows_pending = more_rows
                If opt.allow_more_rows(db) = False Or enable_get_more_rows = False Then
                    get_more_rows_pending = False
                End If
                ' A value below -10 seconds is taken as a fetch that crossed midnight, and a day
                ' of 86400 seconds is added. For example, -86395.5 becomes 4.5.
                If qr.elap < -10.0 Then
                    qr.elap = qr.elap + 86400
                End If
                time_elapsed = (qr.elap - connection_lost_sec).ToString("F2")
                statustext = result_msg & " (" & time_elapsed & " secs)"
                s.Text = statustext
                If Not qinfo Is Nothing Then
                    If Not qinfo.qc.GridCaption Is Nothing Then
                        GridSetCaption(grid, db, qinfo.qc.GridCaption, True)
                    End If
                End If
                If showgrid = "S" And Not dbdata Is Nothing Then
                    dbdata.dbadata_dbasql = dbasql_form
                    dbdata.dbadata_dbagui = dbagui_form
                    ' The window is locked against reuse when the options ask for a new window
                    ' each time, in "T" mode, or while more rows are pending.
                    dbdata.dbadata_locked = opt.newdatawindow(db) Or global_more Or get_more_rows_pending

                    If opt.linkdatawindow(db) Then
                        If Not dbasql_form Is Nothing Then
                            dbasql_form.dbasql_dbadata = dbdata
                        End If
                        If Not dbagui_form Is Nothing Then
                            dbagui_form.dbadata_form = dbdata
                        End If
                    End If

                    'If more to come, set flag
                    dbdata.more_rows = get_more_rows_pending

                    If qr.qc Is Nothing Then
                        qr.qc = New QueryCommands
                    End If
                    ' The restart flag passed here is true only when rows are being appended to an
                    ' existing grid and this is not a continuation fetch.
                    dbdata.setvars(q, db, time_elapsed, window_caption, (in_the_loop And Not restart_check), qr.qc.layoutfile, False, Nothing, False, qr.qc.GridCaption, qr.qc.GridOptions, False, "")
                    If dbdata.mentotals IsNot Nothing Then
                        dbdata.mentotals.Checked = False
                    End If
                    ' Footer value rows, which show totals, are hidden and the totals menu is
                    ' unchecked, because the new data has not been totalled.
                    Dim row1 As Xceed.Grid.Row
                    For Each row1 In dbdata.GetXG.FixedFooterRows
                        If TypeOf row1 Is ValueRow Then
                            CType(row1, Xceed.Grid.ValueRow).Visible = False
                        End If
                    Next

                    If in_another_window = False Then
                        dbdata.Show()
                        dbdata.Activate()
                    End If
                End If

                diagrec = q.GetDiagInfo()
                If diagrec <> "" Then
                    result_all = concat(result_all, diagrec, vbCrLf)
                    diagrec = ""
                End If
                result_all = concat(result_all, result_msg, vbCrLf)
            End If

        End If
        firstr_show_done = True

        If qr IsNot Nothing Then
            qr.ResetSettings()
        End If

Finished_SQL_with_msg:
        ' The routine moves on to further result sets only after a successful, non-system query
        ' with the option on, or when numcols is 0 and get_first_result_set is set. Rows still
        ' pending always block the move, because q must stay on the current result set for the
        ' later fetch.
        start_multresult = procok And Not systemquery And opt.EnableMultResults(db)
        If numcols = 0 And get_first_result_set Then
            start_multresult = True
        End If
        If get_more_rows_pending Then
            start_multresult = False
        End If
        If (db.sqltype Or db.aqt_type = "R") And start_multresult Then
            If more_rows And Not opt.mult_result_sets(db) And qinfo.type <> "PROC" And Not get_first_result_set Then
                start_multresult = False
            End If
        End If
        ' After 30000 result sets the feature is switched off and the change is saved to OPTIONS,
        ' ending a loop that never finishes.
        If rs_index >= 30000 Then
            start_multresult = False
            opt.EnableMultResults.value = False
            opt.EnableMultResults.SaveValue(OPTIONS)
        End If

        If start_multresult Then
            ' Each further result set goes back through Getsqlinfo. Columns are unbound first once
            ' a set has been shown, so the next set can bind its own columns.
            If q.NextResults() = True Then
                rs_index = rs_index + 1
                If firstr_show_done Then
                    q.UnBindCols()
                End If
                GoTo Getsqlinfo
            End If
        End If

        ' A MySQL-type server sends a procedure's OUT and INOUT values after its rows, so they are read again once all results are done.
        If db.is_mysql_type And storedproc And Not q Is Nothing Then
            ' Math.Min keeps parmno within both q's markers and queryparms.
            For parmno = 1 To Math.Min(odbc_numparms, queryparms.Count)
                If is_out_parm(db, q.Parms(parmno)) Then CType(queryparms(parmno), aqtparminfo).parmvalue = q.GetParmValue(parmno)
            Next
        End If
        ' A CALL on a MySQL-type database gives its OUT parameters back in the @variables it
        ' names: their values are read after the call and handed on with their names.
        If db.is_mysql_type And qinfo IsNot Nothing AndAlso qinfo.procquery Then
            ' Each distinct @name is listed once, in the order it first appears. For example,
            ' "call p(@a, @b, @a)" leads to "select @a, @b" on a separate query that is closed
            ' afterwards.
            Dim outvars As New List(Of String)
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(sqlline, "@\w+")
                If Not outvars.Contains(m.Value) Then outvars.Add(m.Value)
            Next
            If outvars.Count > 0 Then
                Dim vq As aqtquery = db.dbobj.CreateQuery(-1)
                Dim vals() As String = Nothing
                retcode = vq.ExecDirect("select " & String.Join(", ", outvars))
                If (retcode = 0 Or retcode = 1) AndAlso vq.FetchOne(vals, 0) = 0 Then
                    For parmno = 1 To outvars.Count
                        return_parms = concat(return_parms, "parm=" & outvars(parmno - 1) & " value=" & RTrim(vals(parmno)), vbCrLf)
                    Next
                End If
                vq.CloseQuery("do_sql_new")
            End If
        End If
        ' Returned parameter values are appended to the message, and a non-empty combined message
        ' replaces result.
        If return_parms <> "" Then
            result_all = result_all & ". Parms returned: " & return_parms
        End If
        If Len(result_all) > 0 Then result = result_all

Finished_SQL:
        ' The query is closed here unless rows are still pending or the mode is "LI" or "LE". In
        ' those cases q stays open for the caller and db.doingquery is cleared instead.
        If get_more_rows_pending = False And showgrid <> "LI" And showgrid <> "LE" Then
            If Not q Is Nothing Then
                q.CloseQuery("do_sql_new", True)
                If dbug Then
                    mod_trace_spacer()
                End If
                q = Nothing
            End If

            If Not ca Is Nothing And keep_abort_button_active = False Then
                ca.Enabled = False
                ca.Tag = ""
            End If
            If Not abortbutton Is Nothing And keep_abort_button_active = False Then
                abortbutton.Enabled = False
                abortbutton.Tag = ""
            End If
        Else
            db.doingquery = False
        End If

' Also the landing point for "P". This tail sets qr.elap, writes the audit end and history
' records, updates last_active, and may retry the connection.
Exit_sql_new:
        If Not q Is Nothing Then
            time_elapsed = (q.GetQueryTime() - connection_lost_sec).ToString("F2")
        End If
        If Not qr Is Nothing Then
            qr.elap = Val(time_elapsed)
        End If
        If audit_done = True Then
            do_audit_end(db, sqlline, result, time_elapsed, numrows, False)
        End If
        ' Server diagnostics are appended to the result when no error message was produced.
        If errmsg = "" And diagrec <> "" Then
            result = concat(result, diagrec, vbCrLf)
        End If
        If do_sql_history = True Then
            SQLHistory.result = result
            SQLHistory.elapsed = time_elapsed
            history_write_one(history_filename_new, SQLHistory.To_String(opt.hist_sql_length.value))
        End If

        If opt.discint(db) > 0 Then
            db.last_active = TimeString
        End If
        If keep_abort_button_active = False Then
            Cursor.Current = Cursors.Default
        End If
        ' check_autoconnect_flag is set only by Exit_Failed. A True return from check_autoconnect
        ' restarts the whole statement at Start with all per-attempt state reset.
        If check_autoconnect_flag Then
            If check_autoconnect(db, s, next_conn_inactive_time, result) Then
                GoTo Start
            End If
        End If
        If Not qr Is Nothing Then
            qr.ResetSettings()
        End If
        Exit Sub

Err_Handler:
        ' For this error the failing step is simply skipped, and execution resumes at the line
        ' after it.
        If Err.Description = "Automation error" Then
            ' Cancel task could not be started or client has terminated
            If dbug Then
                mod_trace("SQL_Prep", "Cancel task could not be started", "", "", "", "", "", "", "")
            End If
            Resume Next
        End If
        procok = False
        err_msg_simple("do_sql_new", Err.Description, "")
        result = errmsg
        GoTo Finished_SQL

' Every failure after the query is created arrives here. It sets procok False and arms the
' reconnect check before sharing the Finished_SQL cleanup.
Exit_Failed:
        If Not q Is Nothing Then
            time_elapsed = (q.GetQueryTime() - connection_lost_sec).ToString("F2")
        End If

        procok = False
        check_autoconnect_flag = True

        GoTo Finished_SQL

Syntax_Checked:
        ' Reached after a successful prepare in syntax-check mode, or when checking COMMIT or
        ' ROLLBACK. procok stays True.
        result = "Syntax checked OK"
        GoTo Finished_SQL
        Resume Next
    End Sub

End Module
