Partial Module Module1
    '---

    ''' <summary>
    ''' Finds a schema by name with AQTStrComp in text mode, loading db.schemalist first when it is
    ''' empty. Returns Nothing when db is Nothing, no schema matches, or an error occurs.
    ''' </summary>
    Function get_schemaobj(ByVal db As AQTDatabase, ByVal schemaname As String) As schemaobj


        Dim m As String
        Const mod_name As String = "get_schemaobj"

        get_schemaobj = Nothing

        Try
            If db Is Nothing Then
                m = "db is nothing"
                err_msg_debug(mod_name, m)
                Return Nothing
            End If
            Dim coll As Collection = db.schemalist
            If coll Is Nothing Then
                coll = New Collection
            End If
            If coll.Count = 0 Then
                err_msg_debug(mod_name, "db.schemalist is empty")
                get_schemalist(db)
                coll = db.schemalist
            End If
            If coll Is Nothing Then
                m = "coll is nothing"
                err_msg_debug(mod_name, m)
                Return Nothing
            End If
            Dim schemao As schemaobj
            For Each schemao In coll
                If AQTStrComp(schemao.schemaname, schemaname, CompareMethod.Text) = 0 Then
                    get_schemaobj = schemao
                    Return schemao
                End If
            Next
        Catch ex As Exception
            err_msg_debug(mod_name, ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads column details for a table into a tabinfo slot and returns the slot index. Returns 0
    ''' when db is Nothing or an error occurs before a slot is chosen. colinfo_err is reset after
    ''' the open check and holds any failure text.
    ''' </summary>
    Function get_colinfo(ByRef db As AQTDatabase,
                              ByVal tabname As String,
                              ByVal creator As String,
                              ByVal Tname As String,
                              ByRef dbname As String,
                              ByRef creator_id As String,
                              ByRef tname_id As String,
                              ByRef stat As System.Windows.Forms.ToolStripStatusLabel,
                              ByRef ca As System.Windows.Forms.Button,
                              Optional ByRef alwaysget As Boolean = False,
                              Optional ByRef keep_abort_button_active As Boolean = False,
                              Optional ByRef sort_columns As Boolean = False,
                              Optional ByRef called_from As String = "",
                              Optional ByVal abortbutton As System.Windows.Forms.ToolStripButton = Nothing,
                              Optional ByVal DoNotAddRowID As Boolean = False,
                              Optional ByVal tabtype As String = "T",
                              Optional ByVal TryDescribe As Boolean = True,
                              Optional ByVal servername As String = "",
                              Optional ByVal include_hidden_cols_in_sql As Boolean = False) As Short

        '
        '   mods 013100: loop and compare in deterministic order to ensure correct results
        '                check status flags before trusting results of a query
        Dim n As Integer
        Dim b As Integer
        Dim i As String
        Dim colname As String
        Dim n_colnames As Short
        Dim colnames() As String
        Dim sqlstr As String
        Dim status As Boolean
        Dim msg As String
        Dim set_stat_back As Boolean
        Dim stat_result As String
        Dim slot As Short
        Dim parmso As String
        Dim ii As Integer
        Dim new_table_name As String
        Dim db_group As AQTDBGroup
        Dim rcol As aqtdbinterface.aqtcolinfo
        Dim q As ExSysQuery
        Dim qcol As ExSysQueryCol
        Dim autocolinfo As aqtdbinterface.aqtquery
        Dim autoncols As Boolean
        Dim sysqno As Short
        Dim select_col As Short
        Dim uses_long As Boolean
        Dim uses_cfunc As Boolean
        Dim c As column_type

        Dim teradata_fix As Boolean
        Dim tdata_colinfo As Collection
        Dim begin_c As column_type
        Dim ncmatch As Short
        Const mod_name As String = "get_colinfo"

        b = 0
        autocolinfo = Nothing
        sqlstr = ""
        status = False
        parmso = ""
        set_stat_back = False
        ncmatch = 0
        teradata_fix = False
        stat_result = ""
        get_colinfo = 0
        On Error GoTo get_colinfo_err
        If dbug Then mod_trace(mod_name, AQT_MSG_HIGHLIGHT, get_dbname(db), tabname, servername & ":" & dbname, creator, Tname, CStr(alwaysget), called_from) 'debug
        If db Is Nothing Then Exit Function
        db_group = db.db_group
        ' The Throw is caught by the On Error handler, which returns 0 because no slot is chosen
        ' yet.
        If Not IsDBOpen(db, stat) Then Throw New DBErr

        colinfo_err = ""

        'this is to correct for the case where the user enters creator.table in Tablename and leaves
        'creator blank. This really should be corrected in the combo box when the name is changed but
        'that happens too much to correct everything. Just catch the problem here.
        If Len(db.dbms_owner) = 0 And Len(creator) > 0 Then 'almost certainly misplaced  name
            Tname = creator
            creator = ""
        End If

        'we may get passed a tabname of type "(select * from table)" from autocolinfo in the case where
        'the ODBC driver wants a "real" table in the query and doesn't like subqueries. In this case
        'we use the generated subquery as the table, rather than Tname, as part of the query.
        If Left(tabname, 1) = "(" Then
            autoncols = True
            sqlstr = tabname
        End If

        If Len(tabname) = 0 Then tabname = get_tabname(db, creator, Tname, False, dbname, True, False, servername)
        If Len(tabname) = 0 Then
            ' An empty table name always yields slot 1, cleared, with colinfo_err set.
            slot = 1
            get_colinfo = slot
            tabinfo(slot).tname = ""
            tabinfo(slot).dbname = db.name
            tabinfo(slot).c = creator
            tabinfo(slot).t = ""
            tabinfo(slot).database = dbname
            tabinfo(slot).tname_quoted = ""
            tabinfo(slot).sql = ""
            tabinfo(slot).cols.Clear()
            colinfo_err = "no table name"
            tabinfo(slot).cols.Clear()
            Exit Function
        End If

        'have a table name but no creator or Tname. Parse out creator/Tname (this mostly happens when
        'the table list is loaded from a configuration, but the tabname is stored in its fully qualified
        'form (all 3 parts) instead of just the 'tabname' (DB2 for NT only). This may also 'solve' problems
        'in other commands elsewhere as well, such as a SELECT into a temp table in a script.

        If Len(creator) = 0 And Len(Tname) = 0 And Not autoncols Then ' not enough
            split_tabname(db, tabname, creator, Tname, False, dbname, "")
        End If

        For n = 1 To 4
            'new scheme...check db name first, then tabname, then creator      6/5/05
            If tabinfo(n).dbname <> "" And tabinfo(n).dbname = db.name And tabinfo(n).tname = tabname And tabinfo(n).database = dbname And tabinfo(n).servername = servername And tabinfo(n).cols.Count > 0 And tabinfo(n).include_hidden_cols_in_sql = include_hidden_cols_in_sql Then
                If alwaysget Then ' get it again anyway
                    slot = n
                    get_colinfo = slot
                    colinfo_lastslot = n
                    GoTo useslot
                Else
                    get_colinfo = n
                    colinfo_lastslot = n
                    If dbug Then mod_trace(mod_name & "_exit1", get_dbname(db), tabname, creator, Tname, "slot=" & n, "numcols=" & tabinfo(n).cols.Count, "", "") 'debug
                    If sort_columns Then
                        slot = n
                        GoTo sortit
                    End If
                    Exit Function
                End If
            End If
        Next n
        colinfo_lastslot = colinfo_lastslot + 1
        ' New entries cycle through slots 1 to 3 only, since the counter goes 3 -> 4 -> 1. A cache
        ' hit sets the counter to the hit slot, so the next fresh load takes the slot after it.
        If colinfo_lastslot = 4 Then colinfo_lastslot = 1 'rotate
useslot:
        slot = colinfo_lastslot
        get_colinfo = slot
        tabinfo(slot).cols.Clear()
        'Clear out existing variables pertaining to this table name

        'to handle the case of a query as "table",  sql string may not be null
        If Not opt.qualify_unqual_tabname(db) And Len(creator) = 0 And Len(db.dbms_owner) > 0 And Not autoncols Then
            tabinfo(slot).cols.Clear()
            GoTo sort
        End If
        ' build common column list
again: 'where no col info available, try it again passing (select * from table) as the table
        msg = ""
        If autoncols Then ' substitute
            ' Strips the outer parentheses, so "(select * from T)" becomes "select * from T".
            sqlstr = Mid(sqlstr, 2, Len(sqlstr) - 2)
            ' The status label text is saved and restored after a successful probe. On failure the
            ' label shows a note instead.
            set_stat_back = Not stat Is Nothing
            If set_stat_back Then msg = stat.Text
            Dim colinfo_coll As Collection = Nothing
            tabinfo(slot).cols.Clear()
            do_sql_new(db, sqlstr, mod_name, 1000, opt.maxcol(db), Nothing, "C", status, last_result, n_colnames, False, stat, ca, autocolinfo,
                False, False, set_stat_back, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False,
                Nothing, False, False, Nothing, colinfo_coll, Nothing, abortbutton, Nothing, Nothing, "", Nothing, True)
            ncmatch = 0
            If Not colinfo_coll Is Nothing Then
                n_colnames = colinfo_coll.Count
                For b = 1 To n_colnames
                    rcol = colinfo_coll.Item(b)
                    c = New column_type(db)
                    tabinfo(slot).cols.Add(c)
                    c.Name = rcol.colname
                    c.type = col_type(db_group, rcol.coltype, False)
                    If InStr(1, c.type, "lob", CompareMethod.Text) > 0 Then
                        uses_long = True
                    End If
                    c.len_Renamed = rcol.colprec
                    c.dscale = rcol.colscale
                    c.nulls = set_yn(rcol.colnulls, False)
                    c.Desc = ""
                    c.default_Renamed = ""
                    c.quote = "'"
                    c.autoval = False
                    c.colno = b
                    ' Copies description and default by matching name from the rows saved before
                    ' the probe. ncmatch counts the names found.
                    If teradata_fix Then
                        For Each begin_c In tdata_colinfo
                            If begin_c.Name = c.Name Then
                                c.Desc = begin_c.Desc
                                c.default_Renamed = begin_c.default_Renamed
                                ncmatch = ncmatch + 1
                                Exit For
                            End If
                        Next
                    End If
                Next b
            End If
            If teradata_fix And dbug Then mod_trace(mod_name, "Teradata fix, num matched=" & CStr(ncmatch), "", "", "", "", "", "", "")
            If set_stat_back Then
                If status Then
                    stat.Text = msg
                Else
                    errmsg = "Note: unable to find columns for " & tabname & " in database " & db.name
                    If dbug Then mod_trace(mod_name, errmsg, Replace(last_result, vbCrLf, ": "), "", "", "", "", "", "")
                    stat.Text = errmsg
                    colinfo_err = errmsg
                End If
            End If
            GoTo sort
        End If
        sysqno = 2 'non-standard get columns query (probably Excel or dBase)
        If creator_id <> "" Or tname_id <> "" Then sysqno = 1 'std  get columns v$ query
        If db.aqt_type = "O" And creator = AQT_PUBLIC Then sysqno = 3 ' fancy oracle get owner query
        Cursor.Current = Cursors.WaitCursor
        Do ' get list of cols
            select_col = db_group.col_query(sysqno)
            sqlstr = Get_System_Query_Text(db, select_col)
            'if restricted, or no query, don't even try
            If Len(sqlstr) = 0 Or LCase(sqlstr) = "describe" Then ' can't do a select, try and describe
                tabinfo(slot).cols.Clear() ' this results in a describe later
                ' With TryDescribe, leaving the loop with no columns leads to the probe subquery
                ' at sort. Without it the function ends with the slot's columns cleared and its
                ' keys unchanged.
                If TryDescribe Then Exit Do Else GoTo finish1
            Else

                'this is a hack, the real thing should know how to handle SQL like the SELECT * FROM ...
                'if SQL doesn't exist, do a describe instead
                If ralmevel And db.name = "TEST390" Then sqlstr = Replace(sqlstr, "SYSIBM", "DB2390V6", 1, -1, CompareMethod.Text)
                If db.aqt_type = "H" Then sqlstr = amend_sqlmx_system_query(db, sqlstr)
                If db.aqt_type = "4" And opt.as400_sys_naming_convention(db) Then sqlstr = amend_db2400_system_query(sqlstr)
                If ralmevel Then
                    If db.aqt_type = "RB" Then sqlstr = Replace(sqlstr, "RBW_", "RB.RBW_")
                End If
                If db.aqt_type = "O" Then sqlstr = amend_oracle_system_query(db, sqlstr)

                'ODBC gets the column info also in GetODBCcolumns
                'for ODBC-like... sqlany, ingres, informix, sybase(?), access
                If db.useodbc Or Left(sqlstr, 1) = "O" Then
                    ' With catalog use on and no database given, the logon database is searched.
                    If db.ODBCUseCat And dbname = "" Then
                        getODBCColumns(db, slot, creator, Tname, db.logon_database, uses_long, stat)
                    Else
                        getODBCColumns(db, slot, creator, Tname, dbname, uses_long, stat)
                    End If
                    If tabinfo(slot).cols.Count = 0 And Not autoncols Then 'try it the hard way?
                        'cannot do tabinfo(slot).cols.clear() because this disturbs the
                        'table info of a valid table for the case where an odbc util (e.g.
                        'sqlgetcolumns) does not return the column list for a table that is
                        'visible to the user.
                        b = 0
                        GoTo giveup
                    End If
                    Exit Do
                    'end ODBC
                End If

                If Len(dbname) > 0 Then
                    sqlstr = change_sql_database(db, sqlstr, dbname, servername)
                End If

                'only for non-ODBC or -like
                '   no need to change sql if it is parameterized  8/21/2000
                parmso = Trim(db_group.col_parms(sysqno))
                ' col_parms chooses the binding: "1" binds one id, "2" binds creator id and table
                ' id, and anything else binds creator and table name with double quotes removed.
                If parmso <> "1" Then
                    If parmso = "2" Then GoTo use2
                    GoTo use3
                End If
                'if a special pseudouser (Oracle public syn) is requested with parms 1,2,
                'the parm 2 should refer to table name only, but the default case is usually
                'the fully qualified name
                sql_parms_value(2) = ""
                If tname_id <> "" Then
                    sql_parms_value(1) = tname_id  ' the table name
                Else
                    sql_parms_value(1) = creator_id 'the id name
                End If
                GoTo donexx
use2:           sql_parms_value(1) = creator_id 'the id name
                sql_parms_value(2) = tname_id  ' the table name
                GoTo donexx
use3:           sql_parms_value(1) = creator 'database-owner
                sql_parms_value(2) = Trim(Replace(Tname, """", "")) ' - table
' With no owner concept and no creator, the table name moves to parameter 1, e.g. ("", "T")
' becomes ("T", "").
donexx:         If Len(db.dbms_owner) = 0 And Len(creator) = 0 Then
                    sql_parms_value(1) = sql_parms_value(2)
                    sql_parms_value(2) = ""
                End If
                ' When parameters are not bound, the values are written into the SQL text instead.
                If Not opt.useparms(db) Or Not db_group.useparms Then
                    Parms(1) = sql_parms_value(1)
                    Parms(2) = sql_parms_value(2)
                    sqlstr = replace_parms(sqlstr, Parms, numparms, False)
                End If
                tabinfo(slot).cols.Clear()
                do_sql_new(db, sqlstr, mod_name, DLIM, 10000, Nothing, "P", status, stat_result, n_colnames, False, stat, ca, autocolinfo,
                    True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, keep_abort_button_active, False, True, False, False, False,
                    Nothing, False, False, Nothing, Nothing, Nothing, Nothing, abortbutton, Nothing, "", Nothing, True)
                If db.aqt_type = "Y" And Not autocolinfo Is Nothing Then
                    autocolinfo.Options.optbin = 0
                End If
                If Not status Or n_colnames = 0 Then
                    errmsg = "Get Columns failed with: " & stat_result
                    If dbug Then mod_trace(mod_name, errmsg, "", "", "", "", "", "", "")
                    tabinfo(slot).cols.Clear()
                    colinfo_err = stat_result
                    GoTo giveup1
                End If
                'here we check for col func, it only works for sybiq but we carry the info along...
                'generalize later with a carry flag in func_list or something
                ReDim colnames(n_colnames)
                uses_cfunc = False
                q = Get_System_Query(db, select_col)
                For Each qcol In q.cols
                    If qcol.func <> "" Then uses_cfunc = True : Exit For
                Next
                b = 0
                n = n_colnames
                colname = ""
                Dim aqt = autocolinfo
                Dim status1 = aqt.FetchOne(colnames, opt.maxcol(db), "", False, False, True, False, False, True, "", "", "", False, False)

                While status1 = 0
                    i = colnames(1)
                    ' Consecutive rows with the same column name add one column only. b counts
                    ' distinct names and becomes colno.
                    If i = colname Then
                    Else
                        colname = i
                        b = b + 1
                        ' Fields whose system-query column names a function are passed through
                        ' do_func before use.
                        If uses_cfunc Then
                            For ii = 1 To n_colnames
                                If ii <= q.cols.Count Then
                                    If q.cols(ii).func <> "" Then 'its a column function
                                        colnames(ii) = do_func(db, colnames(ii), q.cols(ii).func)
                                    End If
                                End If
                            Next ii
                        End If
                        c = New column_type(db) ' like OO
                        tabinfo(slot).cols.Add(c)
                        c.Name = colname
                        c.type = Trim(colnames(2))
                        ' Any type containing "lob", ignoring case, sets uses_long, which
                        ' gen_tabsql receives when building the table SQL.
                        If InStr(1, colnames(2), "lob", CompareMethod.Text) > 0 Then
                            uses_long = True
                        End If
                        If db.aqt_type = "H" Then
                            c.type = sqlmx_change_type(c.type)

                            'SQLMX describe (used to?)  output a string such as the following for depart:
                            'char(10) not null not droppable
                        End If
                        ' Lengths above the Int32 maximum are clamped before Val so len_Renamed
                        ' stays in 32-bit range, e.g. "4294967295" becomes "2147483647".
                        If Val(colnames(3)) > 2147483647 Then colnames(3) = "2147483647"
                        If db.aqt_type = "EX" Then c.type = exasol_change_type(c.type)
                        c.len_Renamed = Val(colnames(3))
                        c.dscale = Val(colnames(4))
                        c.nulls = colnames(5)
                        If n > 5 Then c.Desc = colnames(6)
                        If n > 7 Then c.default_Renamed = colnames(8)
                        ' Field 9 marks an identity column when it holds "Y", "1" or "128".
                        If n > 8 Then c.autoval = (colnames(9) = "Y" Or colnames(9) = "1" Or colnames(9) = "128")
                        ' Here SQL_ODBC_VER and SQL_ROW_UPDATES serve as field indices 10 and 11:
                        ' type schema and hidden flag.
                        If n > 9 Then If Not isnullstring(colnames(SQL_ODBC_VER)) Then c.type_schema = colnames(SQL_ODBC_VER)
                        If n > SQL_ODBC_VER Then c.HiddenCol = is_yes(colnames(SQL_ROW_UPDATES))
                        ' True only when both length and scale came back as empty text, as opposed
                        ' to zero.
                        c.LenScaleNull = (colnames(3) = "" And colnames(4) = "")
                        c.quote = "'"
                        c.colno = b
                    End If
                    With autocolinfo
                        status1 = .FetchOne(colnames, opt.maxcol(db), "", False, False, True, False, False, True, "", "", "", False, False)
                    End With
                End While
                ' Any fetch code other than 1, 100 or 123 counts as failure, and the partial
                ' column list is dropped.
                If status1 <> 0 And status1 <> 1 And status1 <> 100 And status1 <> 123 Then
                    stat_result = autocolinfo.GetError
                    errmsg = "Get Columns failed with: " & stat_result
                    If dbug Then mod_trace(mod_name, errmsg, "", "", "", "", "", "", "")
                    tabinfo(slot).cols.Clear()
                    colinfo_err = stat_result
                    GoTo giveup1
                End If
                ' The query is closed here, before the loop can exit for the column-name retry
                ' below.
                If Not autocolinfo Is Nothing Then autocolinfo.CloseQuery(mod_name, True) : autocolinfo = Nothing : If dbug Then mod_trace_spacer()
                'bug teradata: numcols=0 but eof() is false 
                'kluge fix for update on teradata
                'the update command fails ...row does not exist
                'because this bug crashes teradata easily, have to be careful...
                'one fix is to apply the descriptions of col by name
                If db.aqt_type = "R" Then 'was teradata, now just ODBC
                    If tabinfo(slot).cols.Count > 0 Then
                        c = tabinfo(slot).cols.Item(1)
                        ' An empty type with zero length on the first column means the type info
                        ' did not load. The rows are kept in tdata_colinfo, the slot is cleared,
                        ' and the probe subquery at sort rebuilds the columns.
                        If c.type = "" And c.len_Renamed = 0 Then '    the description info did not get loaded, use kluge
                            tdata_colinfo = New Collection
                            For Each c In tabinfo(slot).cols
                                tdata_colinfo.Add(c)
                            Next
                            teradata_fix = True ' have to do more work below
                            tabinfo(slot).cols.Clear()
                            Exit Do ' one more time for luck
                        End If
                    End If
                End If
            End If ' not DESCRIBE 
giveup:
            ' Each failed pass with no columns moves sysqno from 1 or 2 to 3, then to 4. After
            ' query 4, or once any column was read, the loop ends.
            If b = 0 And sysqno < 4 Then   ' haven't exhausted all possibilties of creators
                If sysqno < 3 Then ' still more to go
                    sysqno = 3
                Else ' try the last one
                    sysqno = 4
                End If
            Else ' give it up
                Exit Do ' prevent infinite loop
            End If
        Loop ' while getting all cols
        ' try again by matching creator(or group name?) with *
sort:
        ' Fallback of last resort: probe the table with "(select * from name)". autoncols is set
        ' first, so this runs only once and the second pass cannot loop back here.
        If tabinfo(slot).cols.Count = 0 And Not autoncols Then
            autoncols = True
            If db.aqt_type = "O" And creator = AQT_PUBLIC Then new_table_name = Tname Else new_table_name = tabname
            sqlstr = "(select * from " & new_table_name & ")"
            GoTo again
        End If
sortit:
        ' slot is 0 only when the error handler jumps here before a slot was chosen. Nothing is
        ' written and the function returns 0.
        If slot = 0 Then GoTo finish1

        If sort_columns Then
            sort_colinfo(slot)
        End If

        ' These fields are the cache keys checked at the top. They are written even after a
        ' failure that reaches sortit.
        tabinfo(slot).tname = tabname
        tabinfo(slot).dbname = db.name
        tabinfo(slot).c = creator
        tabinfo(slot).t = Tname
        tabinfo(slot).database = dbname
        tabinfo(slot).include_hidden_cols_in_sql = include_hidden_cols_in_sql
        ' For a probe, the stored SQL is the inner select rather than generated table SQL.
        If autoncols Then
            tabinfo(slot).tname_quoted = tabname
            tabinfo(slot).sql = sqlstr
        Else
            tabinfo(slot).tname_quoted = get_tabname(db, creator, Tname, True, dbname, False, False, "")
            tabinfo(slot).sql = gen_tabsql(db, slot, tabinfo(slot).tname_quoted, uses_long, tabtype, DoNotAddRowID, include_hidden_cols_in_sql)
        End If
        If dbug Then
            Dim numcols As Short
            If Not tabinfo(slot).cols Is Nothing Then numcols = tabinfo(slot).cols.Count Else numcols = -1
            mod_trace(mod_name & END_MODULE, get_dbname(db), tabname, creator, Tname, "slot=" & slot.ToString, "numcols=" & numcols.ToString, "", "")
        End If 'debug
finish1:
        ' keep_abort_button_active leaves the wait cursor set for the caller.
        If Not keep_abort_button_active Then Cursor.Current = Cursors.Default
        Exit Function

giveup1:
        If Not autocolinfo Is Nothing Then autocolinfo.CloseQuery(mod_name & "_error", True) : autocolinfo = Nothing : If dbug Then mod_trace_spacer()
        colinfo_err = errmsg
        GoTo sortit


get_colinfo_err:
        err_msg_debug(mod_name & "_error", Err.Description, "")
        colinfo_err = Err.Description
        If Not autocolinfo Is Nothing Then autocolinfo.CloseQuery(mod_name, True) : autocolinfo = Nothing : If dbug Then mod_trace_spacer()
        ' Errors close any open query and still record the slot keys at sortit.
        GoTo sortit

    End Function

End Module
