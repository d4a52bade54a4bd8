' Reads a database-group configuration one line at a time and fills the passed AQTDBGroup with
' functions, constants, column types, object lists, menus, query definitions and many single
' settings. The lines come from a local file, from a file fetched from the repository, or from the
' built-in default_ini collection when no name is given. Each non-comment line is split on
' semicolons into the shared words array, and its first word picks the handler. Rows that follow a
' menu1, menu2, menu3 or queries header are attached to that section through item_type and the
' latest cfg_obj or cfg_objdetail. A bad line is reported and skipped, while a runtime error ends
' the whole load; after a normal finish the tablist count is stored and load_system_sql runs, so
' that SQL is loaded only once the file settings are in place.
Partial Module Module1

    ''' <summary>
    ''' fname selects the source: empty means default_ini, a repository name is downloaded first,
    ''' and anything else is opened as a local path. dbg is filled in place. Collections such as
    ''' funcs, consts, sysqueries, ObjTree and ObjList are added to without being created here, so
    ''' they must already exist. Only check_oracle_access, the datafind case lists and typeconvs are
    ''' created on first use.
    ''' </summary>
    Public Sub load_system_info(ByRef dbg As AQTDBGroup, ByRef fname As String)
        Dim calltype As String
        Dim filenum As Short
        Dim word_cnt As Short
        Dim line_no As Short
        Dim s_ignorecase As Boolean
        Dim ignore_lines As Boolean
        Dim item_type As String
        Dim line As String
        Dim linex As String
        Dim menu_num As String
        Dim num As String
        Dim temp_obj As String
        Dim temp As String
        Dim query_id As String
        Dim parm As Short
        Dim at_end As Boolean
        Dim item_no As Short
        Dim tlist_no As Short
        Dim tmpstr(5) As String
        Dim tmpval As String
        Dim tmpval2 As String
        Dim new_query As ExSysQuery
        Dim new_col As ExSysQueryCol
        Dim query_num As Short
        ' query_collection points at dbg.sysqueries, so a query added through it is found by the
        ' schemalist lookup, which loops over dbg.sysqueries.
        Dim query_collection As Microsoft.VisualBasic.Collection
        Dim newfunc As AQTCfgFunc
        Dim newconst As AQTCfgConst
        ' currq stays True while a Z query number has not yet been found in dbg.expl_queries.
        Dim currq As Boolean
        Dim expl_q As Short

        Dim cfg_obj As AQTCfgObjList = Nothing
        ' These hold the latest menu2 and menu3 headers, so that the rows which follow each header
        ' can be appended to it.
        Dim cfg_objdetail As AQTCfjObjDetail = Nothing

        ' Any runtime error jumps to handle_error and ends the load: the remaining lines are not
        ' read and load_system_sql is not called. One example is CShort on a non-numeric field in
        ' a menu row.
        On Error GoTo handle_error
        word_cnt = 0
        s_ignorecase = False
        ignore_lines = False
        line_no = 0
        line = ""
        linex = ""
        item_type = ""
        menu_num = ""
        num = ""
        temp_obj = ""
        temp = ""
        query_id = ""
        parm = 0
        at_end = False
        item_no = 0
        tlist_no = 0
        init_array(tmpstr)
        tmpval = ""
        tmpval2 = ""
        query_collection = dbg.sysqueries

        ' With debugging on, the start of the load and the source name are traced.
        If dbug Then mod_trace("load_system_info", fname, "", "", "", "", "", "", "")
        ignore_lines = False

        'Get the file line by line.
        'We have to eliminate the comments, separate the command from the arguments
        'and put it in a command array.
        '
        'The .INI file is read from disk or from the repository.
        If fname <> "" Then

            Dim tmpfile As String

            ' IsDLFile decides whether fname names a repository file, which must be downloaded to
            ' a temporary local file before it can be read.
            If IsDLFile(fname) Then

                ' File is in the repository, we need to get it (download) from there.
                '
                tmpfile = DLGetFileFromRepository(fname, errmsg, False)

                ' A non-empty error text from the download means there is no usable local copy.
                ' The method reports it and returns before any setting of dbg is changed and
                ' before load_system_sql runs.
                If errmsg <> "" Then

                    err_msg(errmsg)

                    Exit Sub ' we return here.

                End If

                ' FreeFile supplies an unused file number, and the loop reads through that same
                ' handle with LineInput and EOF.
                filenum = FreeFile()

                FileOpen(filenum, tmpfile, OpenMode.Input)

            Else

                tmpfile = fname

                filenum = FreeFile()

                FileOpen(filenum, tmpfile, OpenMode.Input)

            End If

        End If

        line_no = 0
        at_end = False
        ' Each pass handles one line. at_end is computed after the read, so the last line of the
        ' file or collection is still processed in the pass that sets it.
        While at_end = False
            ' line_no counts from 1. It is both the index into default_ini and the number shown in
            ' error messages and in the final trace.
            line_no = CShort(line_no + 1)
            If fname <> "" Then
                line = LineInput(filenum)
                at_end = EOF(filenum)
            Else ' if no name then read the default_ini collection
                ' default_ini is read as a one-based collection. With three items, passes 1 to 3
                ' read items 1 to 3, and pass 3 sets at_end.
                line = CStr(default_ini.Item(line_no))
                at_end = (line_no >= default_ini.Count)
            End If
            linex = line
            ' Lines starting with an apostrophe are comments, but some prefixes right after the
            ' apostrophe act as switches on dbg or on the reading itself.
            If Left(line, 1) = "'" Then 'Line is a comment
                If Mid(line, 2, 7) = "noparms" Then
                    ' A "'noparms" comment turns useparms off for the whole group, whatever lines
                    ' come before or after it.
                    dbg.useparms = False
                End If

                If Mid(line, 2, SQL_ODBC_SAG_CLI_CONFORMANCE) = "aqtprocparms" Then
                    ' An "'aqtprocparms" marker turns on dbg.aqtprocparms. Comment lines never
                    ' turn it off.
                    dbg.aqtprocparms = True
                End If

                ' A "'v6" comment stops reading, and later lines are ignored. The file is still
                ' closed, tlist_count is still set and load_system_sql still runs.
                If Mid(line, 2, 2) = "v6" Then
                    Exit While
                End If
            Else
                ' Blank or whitespace-only lines have no effect.
                If Trim(line) = "" Then 'Line is blank.
                Else
                    'Something there, read in the bulk of the information.
                    Call splitup_line(line, ";", False, True)

                    ' Keywords are tested in order. The standalone settings come before the
                    ' ignore_lines test, so they are still read after a func line, while section
                    ' headers and section rows are not.
                    If words(1) = "func" Then

                        'OK we have a "func" line. Format should be:
                        '  First Token is "func"
                        '  Second Token is the "type" of data the function changes.
                        '  Then comes the pairs of data.
                        '
                        '  First of each pair is the function(), second is the
                        'datatype of the result.

                        'First, is there a * needed after the type?
                        'This will make the function ONLY match to that exact type, without
                        'checking for a dot or paren after the type. The necessity for this
                        'arises because "Date" matches to "Datetime", and this trips up
                        'Informix.

                        ignore_lines = True
                        ' A trailing "*" on the type is removed and recorded as exactmatch for
                        ' every pair on the line; "Date*" stores coltype "Date" with exactmatch
                        ' True. ignore_lines, set just above, is never cleared, so from the first
                        ' func line to the end of input every menu header and section row is
                        ' skipped.
                        If (Right(words(2), 1) = "*") Then
                            words(2) = Left(words(2), Len(words(2)) - 1)
                            s_ignorecase = True
                        Else
                            s_ignorecase = False
                        End If
                        ' Fields from the third onward are read in pairs of function text and
                        ' result type. "func;CHAR;substr(x,1,2);VARCHAR" gives text
                        ' "substr(x,1,2)", funcname "substr" and to_type "VARCHAR".
                        For word_cnt = 3 To words_count Step 2
                            newfunc = New AQTCfgFunc
                            newfunc.coltype = words(2)
                            newfunc.text = words(word_cnt)
                            newfunc.to_type = words(word_cnt + 1)
                            ' funcname is the text before the first opening parenthesis, or the
                            ' whole text when there is none.
                            parm = InStr(words(word_cnt), "(")
                            If parm > 0 Then
                                newfunc.funcname = Left(words(word_cnt), parm - 1)
                            Else
                                newfunc.funcname = words(word_cnt)
                            End If
                            newfunc.exactmatch = s_ignorecase
                            dbg.funcs.Add(newfunc)
                        Next word_cnt

                    ElseIf words(1) = "const" Then

                        'OK we have a "const" line. Format should be:
                        '  First Token is "const"
                        '  Second Token is the "type" of data the constant changes.
                        '  Then comes the list of texts to substitute in.

                        If (Right(words(2), 1) = "*") Then
                            words(2) = Left(words(2), Len(words(2)) - 1)
                            s_ignorecase = True
                        Else
                            s_ignorecase = False
                        End If

                        ' Each field after the type becomes a separate constant entry sharing the
                        ' same coltype and exactmatch. A line with four substitution texts adds
                        ' four entries.
                        For word_cnt = 3 To words_count Step 1
                            newconst = New AQTCfgConst
                            newconst.coltype = words(2)
                            newconst.text = words(word_cnt)
                            newconst.exactmatch = s_ignorecase
                            dbg.consts.Add(newconst)
                        Next word_cnt

                    ElseIf words(1) = "tablist" Then
                        ' tablist lines fill dbg.tlist from slot 1 in input order, and the final
                        ' count is stored in tlist_count after the loop. An index beyond the
                        ' bounds of tlist raises an error that ends the load.
                        tlist_no = CShort(tlist_no + 1)
                        dbg.tlist(tlist_no).title = words(2)
                        dbg.tlist(tlist_no).sql = words(3)

                    ElseIf words(1) = "type" Then
                        Dim new_coltype As ODBC_ColType
                        ' An existing column type with the same name is updated instead of added
                        ' again. A later type line for the same name therefore overrides the
                        ' earlier one field by field.
                        new_coltype = get_column_typeno(dbg, words(2))
                        If new_coltype Is Nothing Then
                            new_coltype = New ODBC_ColType
                            dbg.ODBC_ColTypes.Add(new_coltype)
                        End If

                        new_coltype.Name = words(2)
                        ' disp_name defaults to the name with its parentheses removed, so
                        ' "DECIMAL()" gives "DECIMAL". A non-empty sixth field replaces it below.
                        new_coltype.disp_name = Replace(Replace(words(2), "(", ""), ")", "")
                        ' The length and scale flags accept "y" in either case, and any other text
                        ' gives False.
                        new_coltype.has_length = StrComp(words(3), "y", vbTextCompare) = 0
                        new_coltype.has_scale = StrComp(words(4), "y", vbTextCompare) = 0
                        ' Val returns 0 for a non-numeric fifth field, so dtype becomes 0 rather
                        ' than raising an error.
                        new_coltype.dtype = CShort(Val(words(5)))
                        If words(6) <> "" Then
                            new_coltype.disp_name = words(6)
                        End If
                        new_coltype.from_cfg = True
                        new_coltype.two_length_fields = is_yes(words(7))

                    ElseIf words(1) = "obj" Then
                        ' A Dim with As New inside the branch runs each time the branch is
                        ' reached, so every obj line adds its own object.
                        Dim new_objtype As New AQTCfgObjectTypes
                        new_objtype.Desc = words(2)
                        new_objtype.type = words(3)
                        dbg.object_types.Add(new_objtype)

                    ElseIf words(1) = "objxref" Then
                        Dim new_objxref As New AQTCfgObjectXref
                        ' xrefno and colno go through Val, so a non-numeric field becomes 0
                        ' instead of causing an error.
                        new_objxref.xrefno = CShort(Val(words(2)))
                        new_objxref.colno = CShort(Val(words(3)))
                        ' Fields from the fourth onward are "test=type" pairs stored at index
                        ' item_no - 3, so field 4 fills slot 1. "V=VIEW" gives testval "V" and
                        ' objtype "VIEW". An empty field, or one with no "=", leaves testval empty
                        ' and does not set objtype.
                        For item_no = 4 To SQL_ODBC_SQL_CONFORMANCE
                            If words(item_no) <> "" Then
                                parm = InStr(words(item_no), "=")
                                If parm > 0 Then
                                    new_objxref.testval(item_no - 3) = Left(words(item_no), parm - 1)
                                    new_objxref.objtype(item_no - 3) = Mid(words(item_no), parm + 1)
                                Else
                                    new_objxref.testval(item_no - 3) = ""
                                End If
                            Else
                                new_objxref.testval(item_no - 3) = ""
                            End If
                        Next item_no
                        dbg.object_xref.Add(new_objxref)

                    ElseIf words(1) = "db2advis" Then
                        dbg.db2advis = words(2)

                    ElseIf words(1) = "db2exfmt" Then
                        dbg.db2exfmt = words(2)

                    ElseIf words(1) = "sysquery" Then
                        ' The third field is parsed once with Val and reused as the query number
                        ' for most selectors. A non-numeric value becomes 0.
                        word_cnt = CShort(Val(words(3)))
                        ' The selector is compared in lower case, so "FK" and "fk" both match. An
                        ' unknown selector is ignored without an error.
                        Select Case LCase(words(2))
                            Case "fk"
                                dbg.fktab_query = word_cnt
                            Case "dep"
                                dbg.deptab_query = word_cnt
                            Case "uniq"
                                dbg.uniq_query = word_cnt
                            Case AQT_SCHEMA
                                dbg.schema_query = word_cnt
                            Case "tables"
                                dbg.table_query = word_cnt
                                ' For the tables selector, the fourth field is kept as the
                                ' table-type filter that goes with the query.
                                dbg.table_query_tabtype = words(4)
                            Case "explainlist"
                                dbg.explain_list = word_cnt
                            Case "explaincost"
                                dbg.explain_cost = word_cnt
                            Case "mode"
                                ' mode stores the number as text, and its fourth field becomes the
                                ' show condition.
                                dbg.mode_sql = CStr(word_cnt)
                                dbg.mode_showif = words(4)
                            Case "explaintstamp"
                                dbg.explain_timestamp = word_cnt
                            Case "monswitch"
                                dbg.monitor_switches = word_cnt
                            Case "oradbms"
                                ' oradbms keeps the raw third field rather than the parsed number.
                                dbg.oradbms = words(3)
                            Case "explainops"
                                dbg.explainops = word_cnt
                            Case "explainstream"
                                dbg.explainstream = word_cnt
                            Case "explainremarks"
                                dbg.explainremarks = word_cnt
                            Case "explainremarksupd"
                                dbg.explainremarksupd = word_cnt
                            Case "explainsql"
                                dbg.explainsql = word_cnt
                            Case "explainsqlopt"
                                dbg.explainsqlopt = word_cnt
                            Case "explaindelone"
                                dbg.explaindelone = word_cnt
                            Case "explaindelall"
                                dbg.explaindelall = word_cnt
                            Case "explaindelpack"
                                dbg.explaindelpack = word_cnt
                            Case "explainstep"
                                dbg.explainstep = word_cnt
                            Case "explainobj"
                                dbg.explainobj = word_cnt
                            Case "explainpacklist"
                                dbg.explainpacklist = word_cnt
                            Case "explainpackage"
                                dbg.explainpackage = word_cnt
                            Case "pkgsections"
                                dbg.pkgsections = word_cnt
                            Case "procparms"
                                dbg.proc_query = word_cnt
                            Case "funcparms"
                                dbg.func_query = word_cnt
                            Case "funcret"
                                dbg.func_ret = word_cnt
                            Case "dba"
                                ' dba may appear several times. Each number is appended to a
                                ' collection that is created on first use, so the order of the
                                ' lines is kept.
                                If dbg.check_oracle_access Is Nothing Then
                                    dbg.check_oracle_access = New Microsoft.VisualBasic.Collection
                                End If
                                dbg.check_oracle_access.Add(word_cnt)
                            Case "packargs"
                                dbg.packsection_query = word_cnt
                        End Select

                    ElseIf words(1) = "dblist" Then
                        dbg.dblist_query = words(2)

                    ElseIf words(1) = "dbcurrent" Then
                        dbg.dbcurrent_query = words(2)

                    ElseIf words(1) = "dbms" Then
                        ' The rest of the raw line after its first five characters is kept, so
                        ' semicolons in the dbms text survive, unlike the split fields. For
                        ' example, "dbms;a;b" stores "a;b", which assumes the line starts with
                        ' exactly "dbms;".
                        dbg.dbms_function = Mid(line, 6)

                    ElseIf words(1) = "explain" Then
                        dbg.explain_sql = words(2)
                        ' The explain parameters come from the fields after the SQL: parameter 1
                        ' is words(3), parameter 2 is words(4), and so on.
                        For word_cnt = 1 To SQL_ACCESSIBLE_PROCEDURES
                            dbg.explain_sql_parms(word_cnt) = words(word_cnt + 2)
                        Next word_cnt

                    ElseIf words(1) = "displaycol" Then
                        Dim new_disp As New display_coltype
                        new_disp.coltype = words(2)
                        new_disp.func = words(3)
                        dbg.display_coltypes.Add(new_disp)

                    ElseIf words(1) = "schemalist" Then
                        word_cnt = CShort(Val(words(2)))
                        new_query = Nothing
                        ' Only a query already loaded with this number is found, so its query row
                        ' must come earlier in the input. Otherwise the schemalist line has no
                        ' effect.
                        For Each sysq As ExSysQuery In dbg.sysqueries
                            If sysq.querynum = word_cnt Then
                                new_query = sysq
                                Exit For
                            End If
                        Next
                        If new_query IsNot Nothing Then
                            new_query.schemalist_query = words(3)
                        End If

                    ElseIf words(1) = "menu4" Then
                        ' menu4 lines are not used

                    ElseIf words(1) = "objsearch" Then
                        Dim new_search As New AQTCfgObjectSearch
                        new_search.Title = words(2)
                        ' A non-numeric query number is reported as a line error, and the search
                        ' is not added.
                        If IsNumeric(words(3)) Then
                            new_search.Query = CShort(CInt(words(3)))
                        Else
                            temp = "Query number invalid: " & words(3)
                            GoTo line_error
                        End If
                        new_search.ObjType = words(4)
                        ' RightGridQuery goes through Val, so an empty or non-numeric fifth field
                        ' gives 0.
                        new_search.RightGridQuery = CShort(Val(words(5)))
                        dbg.ObjSearches.Add(new_search)

                    ElseIf words(1) = "options" Then
                        Dim new_option As New AQTCfgOptions
                        ' Option names are stored in lower case. A value of "<b>" is stored as a
                        ' single space.
                        new_option.OptionName = words(2).ToLower()
                        new_option.OptionValue = words(3)
                        If new_option.OptionValue = "<b>" Then
                            new_option.OptionValue = " "
                        End If
                        dbg.options.Add(new_option)

                    ElseIf words(1) = "keywords" Then
                        ' The keyword list is split on commas and replaces any list set by an
                        ' earlier keywords line.
                        dbg.keywords = splitup_line_coll(words(2), ",", True, False, False, "", False, False, False, False, False, False, False, False)

                    ElseIf words(1) = "disconnect" Then
                        dbg.disconnect_errcodes = words(2)

                    ElseIf words(1) = "sqlparse" Then
                        Dim new_parse As New AQTDBGroup.AQTsqlparse
                        Dim parse_words As Microsoft.VisualBasic.Collection
                        ' The location and the first two space-separated words are stored in upper
                        ' case. An empty third field adds nothing, and a single word leaves word2
                        ' empty.
                        new_parse.location = words(2).ToUpper()
                        parse_words = splitup_line_coll(words(3), " ", True, False, False, "", False, False, False, False, False, False, False, False)
                        If parse_words.Count > 0 Then
                            new_parse.word1 = parse_words(1).ToUpper()
                            If parse_words.Count > 1 Then
                                new_parse.word2 = parse_words(2).ToUpper()
                            Else
                                new_parse.word2 = ""
                            End If
                            dbg.sqlparse.Add(new_parse)
                        End If

                    ElseIf words(1) = "datafind" Then
                        ' The four case lists collect values across lines in collections created
                        ' on first use, and lower keeps only the last value. Any other second
                        ' field defines a searchable column type.
                        Select Case words(2)
                            Case "changecase"
                                If dbg.datafind_changecase Is Nothing Then
                                    dbg.datafind_changecase = New Microsoft.VisualBasic.Collection
                                End If
                                dbg.datafind_changecase.Add(words(3))
                            Case "caseon"
                                If dbg.datafind_caseon Is Nothing Then
                                    dbg.datafind_caseon = New Microsoft.VisualBasic.Collection
                                End If
                                dbg.datafind_caseon.Add(words(3))
                            Case "caseoff"
                                If dbg.datafind_caseoff Is Nothing Then
                                    dbg.datafind_caseoff = New Microsoft.VisualBasic.Collection
                                End If
                                dbg.datafind_caseoff.Add(words(3))
                            Case "caseq"
                                If dbg.datafind_caseq Is Nothing Then
                                    dbg.datafind_caseq = New Microsoft.VisualBasic.Collection
                                End If
                                dbg.datafind_caseq.Add(words(3))
                            Case "lower"
                                dbg.datafind_lower = words(3)
                            Case Else
                                Dim new_dftype As New AQTDBGroup.datafind_column_type
                                new_dftype.displayname = words(2)
                                ' The column types are a comma list, and the two flag fields are
                                ' read through is_yes.
                                new_dftype.coltypes = splitup_line_coll(words(3), ",", True, False, False, "", False, False, False, False, False, False, False, False)
                                new_dftype.searchtype = words(4)
                                new_dftype.CanDoCaseIndependentSearch = is_yes(words(5))
                                new_dftype.NumericType = is_yes(words(6))
                                new_dftype.searchstring = words(7)
                                dbg.datafind_types.Add(new_dftype)
                        End Select

                    ElseIf words(1) = "typeconv" Then
                        ' The conversion list is created on first use. Lengths and decimals are
                        ' kept as text, exactly as written.
                        If dbg.typeconvs Is Nothing Then
                            dbg.typeconvs = New Microsoft.VisualBasic.Collection
                        End If
                        Dim new_typeconv As New AQTDBGroup.typeconv
                        new_typeconv.to_db_type = words(2)
                        new_typeconv.from_type = words(3)
                        new_typeconv.to_type = words(4)
                        new_typeconv.to_len = words(5)
                        new_typeconv.to_dec = words(6)
                        dbg.typeconvs.Add(new_typeconv)

                    ElseIf words(1) = "unionverbs" Then
                        ' Up to five verbs are read from fields 2 to 6, and empty fields are
                        ' skipped.
                        For item_no = 2 To 6
                            If words(item_no) <> "" Then
                                dbg.unionverbs.Add(words(item_no))
                            End If
                        Next item_no

                    ElseIf words(1) = "insertcol" Then
                        Dim new_insert As New display_coltype
                        new_insert.coltype = words(2)
                        new_insert.func = words(3)
                        dbg.insert_coltypes.Add(new_insert)

                    ElseIf words(1) = "deltab" Then
                        dbg.deltab = words(2)

                    ElseIf words(1) = "runproc" Then
                        dbg.runproc = words(2)

                    ElseIf words(1) = "runfunc" Then
                        dbg.runfunc = words(2)

                    ElseIf words(1) = "runproc0" Then
                        ' runproc0 stores 1 for a yes value and 2 for anything else.
                        If is_yes(words(2)) Then
                            dbg.runproc0 = 1
                        Else
                            dbg.runproc0 = 2
                        End If

                    ElseIf words(1) = "snowflakeprocfix" Then
                        dbg.snowflakeprocfix = is_yes(words(2))

                    ElseIf ignore_lines Then
                        ' after a "func" line the menu and query lines are skipped

                    ElseIf words(1) = "menu1" Then
                        ' menu1 only switches the section. Its rows build ObjTree entries further
                        ' down.
                        item_type = "m1"

                    ElseIf words(1) = "menu2" Then
                        item_type = "m2"
                        menu_num = words(2)
                        ' When the menu number is not numeric, item_type is cleared, so the rows
                        ' that follow are dropped rather than attached to the previous menu2 list.
                        If Not IsNumeric(menu_num) Then
                            temp = "Parameter 2 is not numeric: " & menu_num
                            item_type = ""
                            GoTo line_error
                        End If
                        ' cfg_obj keeps pointing at this list, so each following m2 row adds an
                        ' entry to it.
                        cfg_obj = New AQTCfgObjList
                        cfg_obj.menunum = CShort(menu_num)
                        cfg_obj.header = words(3)
                        dbg.ObjList.Add(cfg_obj)

                    ElseIf words(1) = "menu3" Then
                        item_type = "m3"
                        menu_num = words(2)
                        cfg_objdetail = New AQTCfjObjDetail
                        cfg_objdetail.header = words(3)
                        ' Up to five object types come from fields 4 to 8, and the first field
                        ' equal to "*", "@" or "$" becomes the flag and ends the list.
                        ' "menu3;1;Detail;TABLE;VIEW;@" gives obj_type(1) TABLE, obj_type(2) VIEW
                        ' and flag "@".
                        For item_no = 1 To 5
                            If words(3 + item_no) = "*" Or words(3 + item_no) = "@" Or words(3 + item_no) = "$" Then
                                cfg_objdetail.flag = words(3 + item_no)
                                Exit For
                            End If
                            cfg_objdetail.obj_type(item_no) = words(3 + item_no)
                        Next item_no
                        dbg.ObjDetails.Add(cfg_objdetail)

                    ElseIf words(1) = "queries" Then
                        ' queries switches the section, so the following rows are parsed as
                        ' numbered query definitions.
                        item_type = "q"

                    Else

                        '***Start of query processing
                        If item_type = "q" Then
                            ' A query row holds the number, a type code, the label, the SQL text,
                            ' and then pairs of column title and column spec.
                            new_query = New ExSysQuery
                            query_id = words(1)
                            ' A non-numeric query number is reported as a line error, and no query
                            ' is added for that row.
                            If Not IsNumeric(query_id) Then
                                temp = "Parameter 1 not numeric: " & query_id
                                GoTo line_error
                            End If

                            query_num = CShort(Val(query_id))
                            new_query.querynum = query_num
                            ' The query is added before its columns are parsed. A line error later
                            ' on this row leaves the query in the collection with the columns read
                            ' so far.
                            query_collection.Add(new_query)

                            ' Only the first letter of the second field picks the role. A second
                            ' letter is handled after the Select.
                            calltype = UCase(Left(words(2), 1))
                            Select Case calltype
                                Case "A"
                                    dbg.acc_query = query_num
                                Case "B"
                                    dbg.acc_query2 = query_num
                                    ' words(4) is the SQL text field here, so type "O" is chosen
                                    ' only when that field is exactly "B".
                                    If words(4) = "B" Then
                                        calltype = "O" ' special ODBC, may use same query as multiple databases
                                    End If
                                ' C fills both slots 1 and 2, and a later E line replaces slot 2.
                                ' The second letter of a C code is also copied to col_parms(1), so
                                ' "CX" gives "X".
                                Case "C" 'Columns includes longs and max data lengths
                                    dbg.col_query(1) = query_num
                                    dbg.col_query(2) = query_num
                                    If Len(words(2)) > 1 Then
                                        dbg.col_parms(1) = Mid(words(2), 2, 1)
                                    Else
                                        dbg.col_parms(1) = ""
                                    End If
                                    dbg.col_parms(2) = CStr(0)
                                Case "E" 'extended data available on col query
                                    dbg.col_query(2) = query_num
                                    dbg.col_parms(2) = ""
                                Case "F"
                                    ' The first F query fills slot 3, and every later F query
                                    ' overwrites slot 4.
                                    If dbg.col_query(3) = 0 Then
                                        dbg.col_query(3) = query_num
                                        dbg.col_parms(3) = ""
                                    Else
                                        dbg.col_query(4) = query_num
                                        dbg.col_parms(4) = ""
                                    End If
                                Case "K"
                                    dbg.pk_query = query_num
                                    ' A K query is recorded as the primary key query, but the type
                                    ' stored on the query is "M".
                                    calltype = "M"
                                Case "P"
                                    dbg.proc_query = query_num
                                Case "U"
                                    dbg.acc_user = query_num
                                Case "R"
                                    dbg.acc_role = query_num
                                Case "W"
                                    dbg.view_query = query_num
                                Case "Z"
                                    'add the query number to expl_queries if it isn't there yet.
                                    currq = True
                                    ' Z query numbers are kept in expl_queries without duplicates,
                                    ' in the order they are first seen.
                                    For Each expl_q In dbg.expl_queries
                                        If expl_q = query_num Then
                                            currq = False
                                        End If
                                    Next
                                    If currq Then
                                        dbg.expl_queries.Add(query_num)
                                    End If
                            End Select

                            new_query.type = calltype

                            ' A second letter "A" marks the data for ASCII display, and any other
                            ' second letter is stored as parm_type. "CA" sets the display flag,
                            ' and "CX" sets parm_type "X".
                            If Len(words(2)) > 1 Then
                                Select Case Mid(words(2), 2, 1)
                                    Case "A"
                                        new_query.display_data_as_ascii = True
                                    Case Else
                                        new_query.parm_type = Mid(words(2), 2, 1)
                                End Select
                            End If

                            new_query.label = words(3)

                            ' strip off the (flag=...) and then the (showif) prefix from label
                            If new_query.label.StartsWith("(flag=") Then
                                ' For "(flag=ab)Tables" the ")" is at position 9, so the flag is 2
                                ' characters from position 7, which is "ab", and the label becomes
                                ' "Tables". Without a ")", the label is left unchanged.
                                parm = InStr(new_query.label, ")")
                                If parm > 0 Then
                                    new_query.flag = Mid(new_query.label, 7, parm - 7)
                                    new_query.label = Mid(new_query.label, parm + 1)
                                End If
                            End If

                            ' This step runs after the flag step, so "(flag=ab)(cond)Tables"
                            ' yields flag "ab", showif "cond" and label "Tables".
                            If new_query.label.StartsWith("(") = True Then
                                parm = InStr(new_query.label, ")")
                                If parm > 0 Then
                                    new_query.showif = Mid(new_query.label, 2, parm - 2)
                                    new_query.label = Mid(new_query.label, parm + 1)
                                End If
                            End If

                            new_query.text = words(4)
                            ' Column pair n uses the title words(2n+3) and the spec words(2n+4).
                            ' Pair 1 reads fields 5 and 6, and pair 2 reads fields 7 and 8, up to
                            ' 50 pairs.
                            For word_cnt = 1 To 50
                                ' Reading stops at the first empty spec or when the spec index
                                ' passes words_count. The jump ends this input line and skips the
                                ' menu checks below, which cannot apply while item_type is "q".
                                If words(word_cnt * 2 + 4) = "" Or word_cnt * 2 + 4 > words_count Then GoTo next_line
                                new_col = New ExSysQueryCol("")
                                new_col.title = (words(word_cnt * 2 + 3))

                                If words(word_cnt * 2 + 4) = "" Then
                                    temp = "Parameter " & CStr(word_cnt * 2 + 3) & " is unmatched: " & words(word_cnt * 2 + 3)
                                    GoTo line_error
                                Else
                                    ' The spec is split at ":". The part placed in tmpval must be
                                    ' numeric and becomes the column length, and tmpval2 becomes
                                    ' the column function.
                                    Call split_two(words(word_cnt * 2 + 4), ":", tmpval, tmpval2, True)
                                    new_col.func = tmpval2
                                    If IsNumeric(tmpval) Then
                                        new_col.length = CShort(tmpval)
                                    Else
                                        temp = "Length field (parameter " & CStr(word_cnt * 2 + 4) & ") not numeric: " & (words(word_cnt * 2 + 4))
                                        GoTo line_error
                                    End If
                                End If

                                ' A column is added only after its length has passed the numeric
                                ' check.
                                new_query.cols.Add(new_col)
                            Next word_cnt

                        End If '*** End of query processing

                        '***Start of menu item processing
                        If item_type = "m1" Then

                            Dim tree_obj As New AQTCfgObjTree

                            ' The type field is compared in upper case, both for the tables-only
                            ' filter and for the stored type.
                            temp_obj = UCase(words(4))

                            ' if tables only then we bypass table which are non table.. ie. V for views;

                            If tablesonly Then

                                ' When tablesonly is set, rows whose type is not a table type are
                                ' skipped before they are added, so they use no key.
                                If is_tabletype(temp_obj) = False Then

                                    Continue While

                                End If

                            End If

                            ' The key is the position the entry will take, so keys run 1, 2, 3 in
                            ' the order the kept rows are added.
                            tree_obj.key = CShort(dbg.ObjTree.Count + 1)
                            tree_obj.title = words(1)
                            ' CShort on a non-numeric query field raises an error that ends the
                            ' whole load, not just this line.
                            tree_obj.query = CShort(words(2))
                            tree_obj.type = UCase(words(4))
                            ' just to be sure that we have valid element for class and for sorting to occur.

                            If Len(Trim(tree_obj.type)) = 0 Then
                                tree_obj.type = "X"
                            End If

                            ' Schema is "N" only when the fifth field is exactly "N". Anything
                            ' else, empty included, gives "Y".
                            tree_obj.Schema = IIf(words(5) = "N", "N", "Y")
                            tree_obj.ShowIf = words(6)

                            num = words(3)

                            '*** It must be numeric
                            If Not IsNumeric(num) Then
                                temp = "Parameter 3 is not numeric: " & num
                                GoTo line_error
                            End If

                            '*** and inside 1 & 100 both inclusive
                            If CDbl(num) < 1 Or CDbl(num) > 100 Then
                                temp = "Parameter 3 is out of range: " & num
                                GoTo line_error
                            End If

                            ' showmenu is set only after the third field has passed both the
                            ' numeric check and the range check of 1 to 100 inclusive.
                            tree_obj.showmenu = CShort(num)

                            dbg.ObjTree.Add(tree_obj)

                        End If '*** End of menu item processing

                        '***Start of menu2 header processing
                        If item_type = "m2" Then
                            ' A new entry object is created for each row and added to whichever
                            ' menu2 header cfg_obj points at.
                            Dim entry As New AQTCfgObjListEntry
                            entry.title = words(1)
                            entry.query = CShort(words(2))
                            entry.objtype = words(3)
                            entry.ShowIf = words(4)
                            entry.chartname = words(5)
                            ' queryflag is stored in lower case, so flag comparisons elsewhere can
                            ' use lower-case text.
                            entry.queryflag = words(6).ToLower()
                            cfg_obj.ObjListEntry.Add(entry)

                        End If '*** End of menu2 processing


                        If item_type = "m3" Then
                            Dim cfg_objdetailentry As New AQTCfgObjDetailEntry
                            cfg_objdetail.ObjDetailEntry.Add(cfg_objdetailentry)

                            cfg_objdetailentry.title = words(1)
                            ' The query number goes through Val, so non-numeric text gives 0.
                            ' popmenu is set only when the third field is numeric.
                            cfg_objdetailentry.query = CShort(Val(words(2)))
                            If IsNumeric(words(3)) Then
                                cfg_objdetailentry.popmenu = CShort(words(3))
                            End If
                            cfg_objdetailentry.entry_obj_type = words(4)
                            cfg_objdetailentry.ShowIf = words(5)
                            cfg_objdetailentry.chartname = words(6)

                        End If

                    End If

                    ' A line that was handled successfully continues the loop here and never
                    ' reaches the error report.
                    Continue While

line_error:
                    ' The report names the line number, the source name, the reason held in temp
                    ' and the raw line. Loading then goes on with the next line.
                    err_msg("Error processing line " & CStr(line_no) & " in file " & fname & vbCr & temp & vbCr & linex)

                End If 'of blank line

            End If

' The column loop of a query row jumps here to end that row and go on to the next input line.
next_line:
        End While

        ' The input file is closed after the loop and before load_system_sql runs.
        If fname <> "?" Then FileClose(filenum)

        ' tlist_count equals the number of tablist lines that were read.
        dbg.tlist_count = tlist_no
        load_system_sql(dbg) 'Load the system SQL after ini file.
        If dbug Then
            ' The traced count covers every line read, comments and blanks included. After a "'v6"
            ' stop it is the number of the line where reading stopped.
            mod_trace("load_system_info", "numlines=" & CStr(line_no), "", "", "", "", "", "", "")
        End If

        Exit Sub

handle_error:
        ' The default mouse cursor is restored before the error is reported.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If fname <> "?" Then FileClose(filenum)
        ' Error 53 is the Visual Basic file-not-found error, which is reported as a missing config
        ' file. Other errors are shown with their number, their description and the line being
        ' read.
        If Err.Number = 53 Then
            err_msg("Could not find database config file " & fname & vbCr & "System started in default mode")
        Else
            err_msg("Error while loading system info in file " & fname & " (line number " & CStr(line_no) & " Code=" & Str(Err.Number) & " Desc=" & Err.Description)
        End If
        If dbug Then
            ' With debugging on, the error description and the line number are also written to the
            ' trace.
            mod_trace("load_system_info", "error=" & Err.Description & " at line " & CStr(line_no), "", "", "", "", "", "", "")
        End If

        Exit Sub
        Resume Next

    End Sub

End Module
