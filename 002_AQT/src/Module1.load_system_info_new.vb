' Reads a semicolon-delimited configuration and fills the fields and collections of the AQTDBGroup
' passed in. The lines come from a file (fetched from a repository first when IsDLFile accepts the
' name) or, when fname is empty, from the in-memory default_ini array. Each line is split into
' fields and dispatched on its first field: keyword lines set database settings directly, and
' other lines are read as headers or entries of the current menu1, menu2, menu3 or queries
' section. Section lines are handled only until the first "func" line is seen. A bad line is
' reported with its line number and skipped, while a runtime error stops the whole load; after a
' normal read, tlist_count is set and load_system_sql is called.
Imports Xceed.Grid
Imports Microsoft.Win32.TaskScheduler
Imports System.IO

Partial Module Module1

    '    load_system_info_new loads the simulated config file (in default_ini array) or the config file named in fname.

    Sub load_system_info_new(ByRef dbg As AQTDBGroup, ByRef fname As String)
        ' ff is the path actually opened: the fetched repository copy, or fname itself.
        Dim ff As String

        Dim incnt As Short
        Dim sq As ExSysQuery
        Dim sqc As ExSysQueryCol
        Dim sqnum As Short
        Dim sqlist As Collection
        Dim sqcol As ExSysQueryCol
        Dim oblist As AQTCfgObjList
        Dim obdet As AQTCfjObjDetail
        Dim dummylong As Object
        Dim dummyshort As Object
        Dim dummystring As String

        ' parms is indexed from 1 and always has at least pcount slots, so optional fields can be
        ' read by position without bounds checks; slots beyond a line's field count are blanked
        ' each time.
        Dim pcount As Short = 50
        Dim parms(pcount) As String

        ' Any runtime error from here on jumps to loadsys_error, which ends the load; line
        ' validation failures use config_error instead, which reports the line and carries on.
        On Error GoTo loadsys_error

        oblist = Nothing : obdet = Nothing
        Dim tempparms(5) As String
        init_array(tempparms)

        Dim k As Short : Dim putneg_disable As Boolean = False
        Dim menuparse As Object

        Dim dbnum As Short

        Dim indb As Boolean
        Dim i, nparm As Short
        Dim menunum, descnum, cfg_line, querycolnum, querynumstr, tempquerynum As String
        Dim q As Short : Dim s, y, objtype As String
        Dim deftabtype As String
        Dim openl As Short
        Dim at_eof As Boolean
        Dim whichchar As String
        Dim tcol As Integer
        Dim sols As Boolean
        Dim testoracs As Boolean : Dim oraflag As Boolean
        Dim temp_line As String : Dim temp_line_slash As String
        Dim testserver As Short : Dim input_query As Short : Dim output_query As Short
        Dim with_star As Boolean : Dim tempchar As String : Dim tempobjtype As String
        Dim stemp As String : Dim lentemp As Short
        Dim temp1, temp2, temp3 As String
        Dim tempschema_query As Short
        Dim tmainmenu As AQTCfgObjTree
        Dim tstring As String
        Dim qref As Short
        Dim coltemp As ODBC_ColType
        Dim objtemp As AQTCfgObjectTypes
        Dim objx_temp As AQTCfgObjectXref
        Dim lenname, lenschema, lenowner As Integer
        Dim loopcol As Short
        Dim ii As Long
        Dim onwindows As Boolean
        Dim usethispc As Boolean
        Dim dbgobjsearch As AQTCfgObjectSearch
        Dim newopt As AQTCfgOptions
        Dim newsqlparse As AQTDBGroup.AQTsqlparse
        Dim words As Collection
        Dim dfcoltype As AQTDBGroup.datafind_column_type
        Dim newtypeconv As AQTDBGroup.typeconv
        Dim oramycols As Integer
        Dim oraindex As Integer
        Dim ncol As Integer
        Dim oradbver As Short
        Dim objtype_temp As String
        Dim fix_noncontiguous_columns As Boolean
        Dim cola As Integer
        Dim colb As Integer
        Dim tempb As Boolean
        Dim missingcols As Boolean
        Dim sqlpparms As Integer
        Dim sqlpopt As Integer
        Dim sqltempstring As String
        Dim barrparms As Integer
        Dim barropt, bbcol As Integer
        Dim multiobj As Boolean
        Dim multiobjline As Boolean
        Dim bradvisfile, bradvistable, bradvistemp As String
        Dim wb As Boolean
        Dim qmadvisfile, qmadvistable, qmadvistemp As String
        Dim need_qualifier As Boolean

        Dim ranges_parsed As Integer
        Dim alt_qualifier As Boolean
        Dim objsearch_added As Boolean
        Dim tempish, temposh As String
        Dim xlength As Integer
        Dim need_cols As Boolean
        Dim cfg_obj_type As AQTCfgObjTree
        Dim tempschemalist_query As Integer
        Dim parmsep As String
        Dim v As Short = 0
        Dim exact_match As Boolean = False
        Dim querytype As String = ""
        Dim errtext As String = ""

        Dim methodname As String

        methodname = "load_system_info"

        If dbug Then mod_trace(methodname, fname, "", "", "", "", "", "", "")

        ' indb becomes True at the first "func" line and is never reset, so every menu and query
        ' line must come before the first func line.
        indb = False

        ' An empty fname means the configuration comes from default_ini and no file is opened.
        If fname <> "" Then
            ' A name that IsDLFile accepts is fetched through DLGetFileFromRepository and the
            ' fetched copy is parsed; on an error the message is shown and the sub returns.
            If IsDLFile(fname) Then
                Dim mydirectlink As String

                mydirectlink = DLGetFileFromRepository(fname, errmsg, False)
                If errmsg <> "" Then
                    err_msg(errmsg)
                    Exit Sub
                End If
                ff = mydirectlink
            Else
                ff = fname
            End If

            ' FreeFile supplies an unused file number; k is then shared by LineInput, EOF and
            ' FileClose.
            k = FreeFile()
            FileOpen(k, ff, OpenMode.Input)
        End If

        ' incnt counts lines read; it is the 1-based index into default_ini and the line number in
        ' error messages.
        incnt = 0
        at_eof = False
        ' sqlist refers to dbg.sysqueries, so queries added to it in the queries section land
        ' directly in dbg.
        sqlist = dbg.sysqueries

        While Not at_eof

            ' Incrementing before the read makes the first default_ini element read index 1.
            incnt = incnt + 1

            If fname <> "" Then
                cfg_line = LineInput(k)
                ' EOF is tested after reading, so the last line of the file is still processed in
                ' this same pass before the loop ends.
                at_eof = EOF(k)
            Else
                cfg_line = default_ini(incnt)
                ' With default_ini.Count = 3, elements 1, 2 and 3 are read and the loop stops
                ' after the third.
                at_eof = incnt >= default_ini.Count
            End If
            s = cfg_line
            ' Lines starting with an apostrophe are comments, but three act as directives:
            ' "'noparms" clears dbg.useparms, "'aqtprocparms" sets dbg.aqtprocparms, and "'v6"
            ' ends reading so no later line is processed.
            If Left(cfg_line, 1) = "'" Then
                If Mid(cfg_line, 2, 7) = "noparms" Then dbg.useparms = False
                If Mid(cfg_line, 2, 12) = "aqtprocparms" Then dbg.aqtprocparms = True

                If Mid(cfg_line, 2, 2) = "v6" Then
                    Exit While
                End If
            Else
                If Trim(cfg_line) = "" Then Continue While
                ' Fields are separated by semicolons; words(1) is the keyword or section entry
                ' title that selects how the rest of the line is read.
                words = splitup_line_coll(cfg_line, ";", True, True, True, "", False, False, False, False, False, False, False, False)

                If words.Count = 0 Then Continue While
                ' ReDim without Preserve wipes parms, which is harmless because the loop below
                ' rewrites every slot from 1 to pcount; a 60-field line grows parms to 60 slots
                ' for all later lines.
                If words.Count > pcount Then
                    pcount = words.Count
                    ReDim parms(pcount)
                End If

                For i = 1 To pcount
                    If i <= words.Count Then
                        parms(i) = words(i)
                    Else
                        parms(i) = ""
                    End If
                Next

                ' The first field selects the handler; anything not listed here falls to Case Else
                ' and is treated as a section header or section entry.
                Select Case parms(1)
                    Case "func"
                        indb = True

                        ' A trailing "*" on the column type is stripped and marks the entries as
                        ' exact matches, e.g. "CHAR*" becomes coltype "CHAR" with exactmatch True.
                        If Right(parms(2), 1) = "*" Then
                            parms(2) = Left(parms(2), Len(parms(2)) - 1)
                            exact_match = True
                        Else
                            exact_match = False
                        End If

                        'new system using multiple conversion types per column type
                        For loopcol = 3 To pcount - 1 Step 2
                            Dim newac As New AQTCfgFunc
                            newac.coltype = parms(2)

                            If loopcol + 1 > pcount OrElse loopcol > words.Count Then
                                Continue For
                            End If

                            newac.text = parms(loopcol)
                            newac.to_type = parms(loopcol + 1)

                            ' funcname is the text before the first "(", or the whole text when
                            ' there is no parenthesis, e.g. "rtrim(x)" gives "rtrim".
                            qref = InStr(parms(loopcol), "(")
                            If qref > 0 Then
                                newac.funcname = Left(parms(loopcol), qref - 1)
                            Else
                                newac.funcname = parms(loopcol)
                            End If

                            newac.exactmatch = exact_match
                            dbg.funcs.Add(newac)
                        Next

                    ' Every field from 3 to the last becomes its own AQTCfgConst sharing the same
                    ' column type and exact-match flag.
                    Case "const"
                        If Right(parms(2), 1) = "*" Then
                            parms(2) = Left(parms(2), Len(parms(2)) - 1)
                            exact_match = True
                        Else
                            exact_match = False
                        End If

                        For loopcol = 3 To words.Count
                            Dim newconst As New AQTCfgConst
                            newconst.coltype = parms(2)
                            newconst.text = parms(loopcol)
                            newconst.exactmatch = exact_match
                            dbg.consts.Add(newconst)
                        Next

                    Case "tablist"
                        ' v numbers tablist lines from 1 in file order and becomes dbg.tlist_count
                        ' after the loop.
                        v = v + 1
                        dbg.tlist(v).title = parms(2) : dbg.tlist(v).sql = parms(3)

                    Case "type" 'get column type
                        ' A type already known to get_column_typeno is updated in place instead of
                        ' duplicated, so a later line for the same type overrides the earlier one.
                        coltemp = get_column_typeno(dbg, parms(2))
                        If coltemp Is Nothing Then
                            coltemp = New ODBC_ColType
                            dbg.ODBC_ColTypes.Add(coltemp)
                        End If
                        coltemp.Name = parms(2)
                        ' The display name defaults to the type name without parentheses, e.g.
                        ' "CHAR()" shows as "CHAR", unless field 6 supplies one.
                        coltemp.disp_name = Replace(Replace(parms(2), "(", ""), ")", "")
                        ' Length and scale flags accept "y" in either case; anything else,
                        ' including an absent field, gives False.
                        coltemp.has_length = StrComp(parms(3), "y", CompareMethod.Text) = 0
                        coltemp.has_scale = StrComp(parms(4), "y", CompareMethod.Text) = 0
                        ' Val gives 0 for a non-numeric or missing field 5.
                        coltemp.dtype = Val(parms(5))
                        If parms(6) <> "" Then
                            coltemp.disp_name = parms(6)
                        End If
                        coltemp.from_cfg = True
                        coltemp.two_length_fields = is_yes(parms(7))

                    Case "obj" 'object types
                        objtemp = New AQTCfgObjectTypes
                        objtemp.Desc = parms(2)
                        objtemp.type = parms(3)
                        dbg.object_types.Add(objtemp)

                    Case "objxref"

                        objx_temp = New AQTCfgObjectXref
                        objx_temp.xrefno = Val(parms(2))
                        objx_temp.colno = Val(parms(3))
                        ' Fields 4 to 15 hold up to twelve "test=objtype" pairs stored in slots 1
                        ' to 12; field 4 "T=TABLE" sets testval(1) "T" and objtype(1) "TABLE". An
                        ' empty field or one without "=" leaves that slot's test value empty.
                        For i = 4 To 15
                            If parms(i) <> "" Then
                                qref = InStr(parms(i), "=")
                                If qref > 0 Then
                                    objx_temp.testval(i - 3) = Left(parms(i), qref - 1)
                                    objx_temp.objtype(i - 3) = Mid(parms(i), qref + 1)
                                Else
                                    objx_temp.testval(i - 3) = ""
                                End If
                            Else
                                objx_temp.testval(i - 3) = ""
                            End If
                        Next
                        dbg.object_xref.Add(objx_temp)

                    Case "db2advis"
                        dbg.db2advis = parms(2)

                    Case "db2exfmt"
                        dbg.db2exfmt = parms(2)

                    Case "sysquery"
                        ' Field 2 names the role (case-insensitive) and field 3 is read by Val as
                        ' a query number for the first group; the oradbms and explain entries
                        ' further down store field 3 as raw text instead. Unknown role names are
                        ' ignored.
                        sqnum = Val(parms(3))
                        Select Case LCase(parms(2))
                            Case "fk"
                                dbg.fktab_query = sqnum
                            Case "dep"
                                dbg.deptab_query = sqnum
                            Case "uniq"
                                dbg.uniq_query = sqnum
                            Case AQT_SCHEMA
                                dbg.schema_query = sqnum
                            Case "tables"
                                dbg.table_query = sqnum
                                dbg.table_query_tabtype = parms(4)
                            Case "explainlist"
                                dbg.explain_list = sqnum
                            Case "explaincost"
                                dbg.explain_cost = sqnum
                            Case "mode"
                                dbg.mode_sql = sqnum
                                dbg.mode_showif = parms(4)
                            Case "explaintstamp"
                                dbg.explain_timestamp = sqnum
                            Case "monswitch"
                                dbg.monitor_switches = sqnum
                            Case "oradbms"
                                dbg.oradbms = parms(3)
                            Case "explainops"
                                dbg.explainops = parms(3)
                            Case "explainstream"
                                dbg.explainstream = parms(3)
                            Case "explainremarks"
                                dbg.explainremarks = parms(3)
                            Case "explainremarksupd"
                                dbg.explainremarksupd = parms(3)
                            Case "explainsql"
                                dbg.explainsql = parms(3)
                            Case "explainsqlopt"
                                dbg.explainsqlopt = parms(3)
                            Case "explainstep"
                                dbg.explainstep = parms(3)
                            Case "explainpacklist"
                                dbg.explainpacklist = parms(3)
                            Case "explainpackage"
                                dbg.explainpackage = parms(3)
                            Case "pkgsections"
                                dbg.pkgsections = parms(3)
                            Case "explaindelone"
                                dbg.explaindelone = parms(3)
                            Case "explaindelall"
                                dbg.explaindelall = parms(3)
                            Case "explaindelpack"
                                dbg.explaindelpack = parms(3)
                        End Select

                    Case "dblist"
                        dbg.dblist_query = parms(2)

                    Case "dbcurrent"
                        dbg.dbcurrent_query = words(2)

                    Case "dbms"
                        ' Everything after the five characters "dbms;" is kept as the raw line, so
                        ' semicolons inside the function text survive, unlike other keywords.
                        dbg.dbms_function = Mid(cfg_line, 6)
                    Case "explain"
                        dbg.explain_sql = parms(2)
                        ' Fields 3 to 22 are copied to explain_sql_parms slots 1 to 20.
                        For i = 1 To 20
                            dbg.explain_sql_parms(i) = parms(i + 2)
                        Next
                    Case "displaycol"
                        Dim dpc As New display_coltype
                        dpc.coltype = parms(2) : dpc.func = parms(3)
                        dbg.display_coltypes.Add(dpc)
                    Case "schemalist"
                        ' The query number must already be loaded from the queries section above;
                        ' when no ExSysQuery has that number, the line is silently ignored.
                        tempschemalist_query = Val(parms(2))
                        sq = Nothing
                        For Each sqx As ExSysQuery In dbg.sysqueries
                            If sqx.querynum = tempschemalist_query Then sq = sqx : Exit For
                        Next
                        If sq IsNot Nothing Then
                            sq.schemalist_query = parms(3)
                        End If
                    ' menu4 lines are accepted and ignored.
                    Case "menu4"

                    Case "objsearch"
                        dbgobjsearch = New AQTCfgObjectSearch
                        dbgobjsearch.Title = parms(2)
                        ' A non-numeric query number rejects the whole line; the right-grid query
                        ' uses Val, so a non-numeric field 5 becomes 0.
                        If IsNumeric(parms(3)) Then
                            dbgobjsearch.Query = parms(3)
                        Else
                            errtext = "Query number invalid: " & parms(3)
                            GoTo config_error
                        End If
                        dbgobjsearch.ObjType = parms(4)
                        dbgobjsearch.RightGridQuery = Val(parms(5))
                        dbg.ObjSearches.Add(dbgobjsearch)

                    Case "options"
                        newopt = New AQTCfgOptions
                        newopt.OptionName = parms(2).ToLower
                        newopt.OptionValue = parms(3)
                        ' "<b>" lets a config line specify an option value of a single space.
                        If newopt.OptionValue = "<b>" Then newopt.OptionValue = " "
                        dbg.options.Add(newopt)
                    Case "keywords"
                        ' Each keywords line replaces the whole list, so the last such line wins.
                        dbg.keywords = splitup_line_coll(parms(2), ",", True, False, False, "", False, False, False, False, False, False, False, False)
                    Case "disconnect"
                        dbg.disconnect_errcodes = parms(2)

                    Case "sqlparse"
                        newsqlparse = New AQTDBGroup.AQTsqlparse
                        newsqlparse.location = parms(2).ToUpper
                        ' Only the first two space-separated words of field 3 are kept,
                        ' uppercased; an empty field 3 adds no entry.
                        words = splitup_line_coll(parms(3), " ", True, False, False, "", False, False, False, False, False, False, False, False)
                        If words.Count > 0 Then
                            newsqlparse.word1 = words(1).ToUpper
                            If words.Count > 1 Then
                                newsqlparse.word2 = words(2).ToUpper
                            Else
                                newsqlparse.word2 = ""
                            End If
                            dbg.sqlparse.Add(newsqlparse)
                        End If
                    Case "datafind"
                        ' changecase, caseon, caseoff and caseq append to collections created on
                        ' first use; "lower" sets a single value; any other field 2 defines a
                        ' datafind column type named by that field.
                        Select Case parms(2)
                            Case "changecase"
                                If dbg.datafind_changecase Is Nothing Then dbg.datafind_changecase = New Collection
                                dbg.datafind_changecase.Add(parms(3))
                            Case "caseon"
                                If dbg.datafind_caseon Is Nothing Then dbg.datafind_caseon = New Collection
                                dbg.datafind_caseon.Add(parms(3))
                            Case "caseoff"
                                If dbg.datafind_caseoff Is Nothing Then dbg.datafind_caseoff = New Collection
                                dbg.datafind_caseoff.Add(parms(3))
                            Case "caseq"
                                If dbg.datafind_caseq Is Nothing Then dbg.datafind_caseq = New Collection
                                dbg.datafind_caseq.Add(parms(3))
                            Case "lower"
                                dbg.datafind_lower = parms(3)

                            Case Else
                                dfcoltype = New AQTDBGroup.datafind_column_type
                                dfcoltype.displayname = parms(2)
                                dfcoltype.coltypes = splitup_line_coll(parms(3), ",", True, False, False, "", False, False, False, False, False, False, False, False)
                                dfcoltype.searchtype = parms(4)
                                dfcoltype.CanDoCaseIndependentSearch = is_yes(parms(5))
                                dfcoltype.NumericType = is_yes(parms(6))
                                dfcoltype.searchstring = parms(7)
                                dbg.datafind_types.Add(dfcoltype)
                        End Select
                    Case "typeconv"
                        ' The typeconvs collection is created on the first typeconv line.
                        If dbg.typeconvs Is Nothing Then dbg.typeconvs = New Collection
                        newtypeconv = New AQTDBGroup.typeconv
                        newtypeconv.to_db_type = parms(2)
                        newtypeconv.from_type = parms(3)
                        newtypeconv.to_type = parms(4)
                        newtypeconv.to_len = parms(5)
                        newtypeconv.to_dec = parms(6)
                        dbg.typeconvs.Add(newtypeconv)

                    Case Else
                        ' Section handling stops once a func line has been seen, so such lines
                        ' after it are ignored without any message.
                        If Not indb Then
                            Select Case parms(1)
                                ' menunum records the current section; each following unrecognised
                                ' line is read as an entry of it until another header changes it.
                                Case "menu1"
                                    menunum = "m1"
                                Case "menu2"
                                    menunum = "m2"
                                    descnum = parms(2)

                                    If Not IsNumeric(descnum) Then
                                        errtext = "Parameter 2 is not numeric: " & descnum
                                        GoTo config_error
                                    End If
                                    ' Each menu2 header starts a new AQTCfgObjList that later m2
                                    ' entries are appended to.
                                    oblist = New AQTCfgObjList

                                    oblist.menunum = descnum
                                    oblist.header = parms(3)
                                    dbg.ObjList.Add(oblist)
                                Case "menu3"
                                    menunum = "m3"
                                    descnum = parms(2)

                                    obdet = New AQTCfjObjDetail
                                    obdet.header = parms(3)
                                    ' Fields 4 to 8 fill obj_type(1) to obj_type(5) until a field
                                    ' of "*", "@" or "$", which becomes the flag and ends the
                                    ' scan; "menu3;5;Hdr;TABLE;VIEW;*" gives obj_type(1) TABLE,
                                    ' obj_type(2) VIEW and flag "*".
                                    q = 1
                                    While q < 6
                                        If Trim(parms(3 + q)) = "*" Or Trim(parms(3 + q)) = "@" Or Trim(parms(3 + q)) = "$" Then
                                            obdet.flag = parms(3 + q) : Exit While
                                        Else
                                            obdet.obj_type(q) = parms(3 + q)
                                        End If
                                        q = q + 1
                                    End While
                                    dbg.ObjDetails.Add(obdet)

                                Case "queries"
                                    menunum = "q"
                                Case Else
                                    If menunum = "q" Then
                                        ' A query line is number;typecode;label;sql followed by
                                        ' title and "length:func" pairs; the query is added to
                                        ' dbg.sysqueries before its type is checked.
                                        sq = New ExSysQuery
                                        tempquerynum = parms(1)
                                        If Not IsNumeric(tempquerynum) Then
                                            errtext = "Parameter 1 not numeric: " & tempquerynum
                                            GoTo config_error
                                        End If
                                        qref = CInt(Val(tempquerynum))
                                        sq.querynum = qref
                                        sqlist.Add(sq)
                                        querytype = UCase(Left(parms(2), 1))
                                        ' The first letter of field 2 decides which dbg setting
                                        ' records this query number; B becomes type "O" when field
                                        ' 4 is exactly "B", and K is stored as type "M".
                                        Select Case querytype
                                            Case "A" : dbg.acc_query = qref
                                            Case "B" : dbg.acc_query2 = qref : If parms(4) = "B" Then querytype = "O"
                                            ' C sets both col_query(1) and col_query(2); a later E
                                            ' line replaces slot 2 only.
                                            Case "C" : dbg.col_query(1) = qref : dbg.col_query(2) = qref
                                                If Len(parms(2)) > 1 Then
                                                    dbg.col_parms(1) = Mid(parms(2), 2, 1)
                                                Else
                                                    dbg.col_parms(1) = ""
                                                End If
                                                dbg.col_parms(2) = 0
                                            Case "E" : dbg.col_query(2) = qref : dbg.col_parms(2) = ""
                                            Case "F"
                                                ' The first F query goes to slot 3 and every later
                                                ' one to slot 4, so only the last F after the first
                                                ' is kept there.
                                                If dbg.col_query(3) = 0 Then
                                                    dbg.col_query(3) = qref : dbg.col_parms(3) = ""
                                                Else
                                                    dbg.col_query(4) = qref : dbg.col_parms(4) = ""
                                                End If
                                            Case "K" : dbg.pk_query = qref : querytype = "M"
                                            Case "P" : dbg.proc_query = qref
                                            Case "U" : dbg.acc_user = qref
                                            Case "R" : dbg.acc_role = qref
                                            Case "W" : dbg.view_query = qref
                                            Case "Z"
                                                Dim add_eq As Boolean = True
                                                ' expl_queries gets each query number once; a
                                                ' repeated Z line for the same number adds nothing.
                                                For Each eq As Short In dbg.expl_queries
                                                    If eq = qref Then add_eq = False
                                                Next
                                                If add_eq Then dbg.expl_queries.Add(qref)
                                        End Select
                                        sq.type = querytype
                                        ' A second letter in field 2 is the parameter type, e.g.
                                        ' "CT" gives type C and parm_type T.
                                        If Len(parms(2)) > 1 Then
                                            sq.parm_type = Mid(parms(2), 2, 1)
                                        End If
                                        sq.label = parms(3)
                                        ' A leading "(flag=...)" and then a leading "(...)" are
                                        ' stripped from the label: "(flag=r)(DB2)Tables" gives
                                        ' flag "r", showif "DB2" and label "Tables".
                                        If sq.label.StartsWith("(flag=") Then
                                            qref = InStr(sq.label, ")")
                                            If qref > 0 Then
                                                sq.flag = Mid(sq.label, 7, qref - 7)
                                                sq.label = Mid(sq.label, qref + 1)
                                            End If
                                        End If
                                        If sq.label.StartsWith("(") Then
                                            qref = InStr(sq.label, ")")
                                            If qref > 0 Then
                                                sq.showif = Mid(sq.label, 2, qref - 2)
                                                sq.label = Mid(sq.label, qref + 1)
                                            End If
                                        End If

                                        sq.text = parms(4)
                                        ' Column n takes its title from field 2n+3 and its
                                        ' "length:func" from field 2n+4, so columns start at
                                        ' fields 5 and 6.
                                        loopcol = 1

                                        ' The bound keeps field 2n+4 within parms; with pcount 50,
                                        ' n runs to 23 since 23*2+4 = 50. An empty spec field ends
                                        ' the columns early.
                                        While loopcol <= (pcount - 4) \ 2
                                            If loopcol * 2 + 4 > pcount Then Exit While
                                            If parms(loopcol * 2 + 4) = "" Then Exit While
                                            sqc = New ExSysQueryCol("")
                                            sqc.title = parms(loopcol * 2 + 3)
                                            If parms(loopcol * 2 + 4) = "" Then
                                                errtext = "Parameter " & CStr(loopcol * 2 + 3) & " is unmatched: " & parms(loopcol * 2 + 3)
                                                GoTo config_error
                                            End If
                                            ' split_two divides the spec at ":", e.g. "30:upper"
                                            ' gives length 30 and func "upper"; a non-numeric
                                            ' length rejects the line.
                                            split_two(parms(loopcol * 2 + 4), ":", temp1, temp2, True)
                                            sqc.func = temp2
                                            If IsNumeric(temp1) Then
                                                sqc.length = temp1
                                            Else
                                                errtext = "Length field (parameter " & CStr(loopcol * 2 + 4) & ") not numeric: " & parms(loopcol * 2 + 4)
                                                GoTo config_error
                                            End If
                                            sq.cols.Add(sqc)
                                            loopcol = loopcol + 1
                                        End While
                                    End If

                                    If menunum = "m1" Then
                                        tmainmenu = New AQTCfgObjTree
                                        temp3 = UCase(parms(4))

                                        ' In tablesonly mode, entries whose type field
                                        ' is_tabletype does not accept are skipped; Exit Select
                                        ' leaves only the inner section Select, so the loop goes
                                        ' on with the next line.
                                        If tablesonly Then
                                            If Not is_tabletype(temp3) Then Exit Select
                                        End If

                                        ' The key is the entry's 1-based position in ObjTree when
                                        ' it is added.
                                        tmainmenu.key = dbg.ObjTree.Count + 1
                                        tmainmenu.title = parms(1)
                                        tmainmenu.query = parms(2)

                                        tmainmenu.type = UCase(parms(4))
                                        ' A blank type defaults to "X", and the schema flag is "N"
                                        ' only for exactly "N", otherwise "Y".
                                        If Len(Trim(tmainmenu.type)) = 0 Then tmainmenu.type = "X"

                                        tmainmenu.Schema = IIf(parms(5) = "N", "N", "Y")

                                        tmainmenu.ShowIf = parms(6)
                                        descnum = parms(3)

                                        If Not IsNumeric(descnum) Then
                                            errtext = "Parameter 3 is not numeric: " & descnum
                                            GoTo config_error
                                        Else
                                            ' Field 3 must be a number from 1 to 100; it becomes
                                            ' the entry's showmenu value.
                                            If descnum < 1 Or descnum > 100 Then
                                                errtext = "Parameter 3 is out of range: " & descnum
                                                GoTo config_error
                                            End If
                                        End If

                                        tmainmenu.showmenu = descnum
                                        dbg.ObjTree.Add(tmainmenu)
                                    End If
                                    If menunum = "m2" Then
                                        ' The entry goes into the object list from the latest
                                        ' menu2 header; field 2 is converted with CInt, so a
                                        ' non-numeric value raises a runtime error that ends the
                                        ' load.
                                        Dim newobjentry As New AQTCfgObjListEntry
                                        newobjentry.title = parms(1)
                                        newobjentry.query = CInt(parms(2))
                                        newobjentry.objtype = parms(3)
                                        newobjentry.ShowIf = parms(4)
                                        newobjentry.chartname = parms(5)
                                        newobjentry.queryflag = parms(6).ToLower
                                        oblist.ObjListEntry.Add(newobjentry)
                                    End If
                                    If menunum = "m3" Then
                                        ' The detail entry is added to the latest menu3 object
                                        ' before its fields are filled; popmenu is set only when
                                        ' field 3 is numeric.
                                        Dim newdetails As New AQTCfgObjDetailEntry
                                        obdet.ObjDetailEntry.Add(newdetails)

                                        newdetails.title = parms(1)
                                        newdetails.query = Val(parms(2))

                                        If IsNumeric(parms(3)) Then
                                            newdetails.popmenu = CInt(parms(3))
                                        End If
                                        newdetails.entry_obj_type = parms(4)
                                        newdetails.ShowIf = parms(5)
                                        newdetails.chartname = parms(6)
                                    End If

                            End Select
                        End If
                End Select
                ' Skips the config_error block, which is reached only through GoTo from the checks
                ' above.
                Continue While
' The message names the line number, file, reason and raw line; control then falls through to the
' next loop pass, so one bad line does not stop loading.
config_error:
                s = "Error processing line " & incnt & " in file " & fname & vbCr & errtext & vbCr & cfg_line
                err_msg(s)
            End If

        End While
        If fname <> "?" Then FileClose(k)

        ' tlist_count records how many tablist lines were read.
        dbg.tlist_count = v

        ' load_system_sql runs only after every line is read, so it sees the complete set of
        ' queries and settings.
        load_system_sql(dbg)

        If dbug Then mod_trace(methodname, "numlines=" & CStr(incnt), "", "", "", "", "", "", "")
        Exit Sub

loadsys_error:
        ' The cursor is restored to the default before the message is shown.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If fname <> "?" Then FileClose(k)
        ' Error 53 is the runtime "file not found" code, reported as a missing config file with
        ' the system in default mode.
        If Err.Number = 53 Then
            errtext = "Could not find database config file " & fname & vbCr & "System started in default mode"
            Call err_msg(errtext)
        Else

            errtext = "Error while loading system info in file " & fname & " (line number " & incnt & " Code=" & Str(Err.Number) & " Desc=" & Err.Description
            err_msg(errtext)
        End If
        If dbug Then mod_trace(methodname, "error=" & Err.Description & " at line " & (incnt), "", "", "", "", "", "", "")
        ' The load ends here, so lines after the failing one are never read and load_system_sql is
        ' not called.
        Exit Sub
        Resume Next
    End Sub
End Module
