' Loads configuration and history settings and turns them into shared state for the rest of the
' program. It seeds a numbered table of database product entries and maps object type codes to
' positions, descriptions and grid-derived types. It builds history file paths from the global opt
' options into the history_filename_* globals and reads load options. It also builds per-table
' SELECT text through tabinfo, turns history records into tab-delimited lines and applies the
' toolbar rendering mode. get_options_hist needs opt to exist before it runs, and
' history_write_savedas writes to the path that get_options_hist stores in history_filename_new.
Imports System.Data.SqlClient
Imports System.Data.Odbc


Imports System.Drawing.Printing

Imports aqt_Oracle_classes
Imports helper
Imports Xceed.Grid
Imports Xceed.Grid.Data

Imports DB = utility_db
Imports ds = System.Data
Imports ap = System.Data.SqlClient
Imports fio = utility_functions
Imports vb = Microsoft.VisualBasic

Partial Module Module1

    ''' <summary>
    ''' Seeds entry slots 0 to 42 when the "dbs0" setting is empty or loadnew is True. Each entry
    ''' gets its slot number, a product name to match, two name values and a type code of one or two
    ''' letters, as with "ORA", "oracle", "oracle_adm", "O".
    ''' </summary>
    Sub config_get_options(ByRef loadnew As Boolean)
        On Error GoTo errhandler
        Dim i As Short

        ' Or, not OrElse, so Get_Setting is still called when loadnew is already True.
        If aqt.Get_Setting(INIFILES, "dbs0", "", False, False) = "" Or loadnew Then
            i = 0 : config_add_entry(i, "DB2/4", "db2400", "db2400_adm", "4")
            i = 1 : config_add_entry(i, "DB2 UDB", "db2400", "db2400_adm", "4")
            i = 2 : config_add_entry(i, "AS", "db2400", "db2400_adm", "4")
            i = 3 : config_add_entry(i, "DB2/MVS", "db2390", "db2390_adm", "3")
            i = 4 : config_add_entry(i, "DB2/", "db2udb", "db2udb_adm", "D")
            i = 5 : config_add_entry(i, "DB2", "db2390", "db2390_adm", "3")

            i = 6 : config_add_entry(i, "ORA", "oracle", "oracle_adm", "O")
            i = 7 : config_add_entry(i, "SQL Server", "sybasee", "sybasee_adm", "E")
            i = 8 : config_add_entry(i, "Microsoft SQL", AQT_SQLSERVER, "sqlserver_adm", "M")
            i = 9 : config_add_entry(i, "Sybase SQL Any", "sybasea", "sybasea_adm", "S")

            i = 10 : config_add_entry(i, "MySQL", AQT_MYSQL, "mysql_adm", "Y")
            i = 11 : config_add_entry(i, "SQLBASE", "sqlbase", "sqlbase_adm", "B")
            i = 12 : config_add_entry(i, "Gupta", "sqlbase", "sqlbase_adm", "B")
            i = 13 : config_add_entry(i, "INFORMIX", "informix", "informix_adm", "I")
            i = 14 : config_add_entry(i, "Adaptive Server Ent", "sybasee", "sybasee_adm", "E")
            i = 15 : config_add_entry(i, "Pervasive", "pervasive", "pervasive_adm", "V")
            i = 16 : config_add_entry(i, "Postgres", "postgresql", "postgresql_adm", "P")
            i = 17 : config_add_entry(i, "Access", "", "access_adm", "A")
            i = 18 : config_add_entry(i, "XDB", "db2390", "db2390_adm", "X")
            i = 19 : config_add_entry(i, "Sybase SQL IQ", "sybaseiq", "sybaseiq_adm", "Q")
            i = 20 : config_add_entry(i, "Firebird", "interbase", "", "F")
            i = 21 : config_add_entry(i, "Interbase", "interbase", "", "F")
            i = 22 : config_add_entry(i, "MaxDB", "maxdb", "", "Z")
            i = 23 : config_add_entry(i, "SAP IQ", "sapiq", "sapiq_adm", "SQ")
            i = 24 : config_add_entry(i, "SAP", "maxdb", "", "Z")
            i = 25 : config_add_entry(i, "Netezza", "netezza", "", "N")
            i = 26 : config_add_entry(i, "SQL Anywhere", "sybasea", "sybasea_adm", "S")
            i = 27 : config_add_entry(i, "CA-IDMS", "idms", "", "C")
            i = 28 : config_add_entry(i, "*SQL/MX", "hpsqlmx", "", "H")
            i = 29 : config_add_entry(i, "Tandem NonStop SQL", "hpsqlmp", "", "MP")
            i = 30 : config_add_entry(i, "RedBrick", "redbrick", "", "RB")
            i = 31 : config_add_entry(i, "OpenEdge", "progress", "", "PR")
            i = 32 : config_add_entry(i, "EXASol", "exasol", "", "EX")
            i = 33 : config_add_entry(i, "Teradata", "teradata", "", "R")
            i = 34 : config_add_entry(i, "Sybase IQ", "sybaseiq", "sybaseiq_adm", "Q")
            i = 35 : config_add_entry(i, "SQLite", "sqlite", "sqlite_adm", "SL")
            i = 36 : config_add_entry(i, "ingres", "ingres", "ingres_adm", AQT_IN)

            i = 37 : config_add_entry(i, GREENPLUM, "greenplum", "postgresql_adm", "G")
            i = 38 : config_add_entry(i, MARIADB, "mariadb", "mariadb_adm", "YY")
            i = 39 : config_add_entry(i, SNOWFLAKE, "snowflake", "", "SF")
            i = 40 : config_add_entry(i, REDSHIFT, REDSHIFT.ToLower, REDSHIFT.ToLower & "_adm", "RS")
            i = 41 : config_add_entry(i, "Adaptive Server", "sybasea", "sybasea_adm", "S")
            i = 42 : config_add_entry(i, "Spark", DATABRICKS.ToLower, "", "DB")
        End If

        ' On a fresh load, slots 43 to 50 get placeholder "x" entries and their dbs, ini, adm and
        ' type settings are deleted. Resume Next keeps the loop going when DeleteSetting raises
        ' for a key that is absent.
        If loadnew Then
            On Error Resume Next
            For i = 43 To 50
                config_add_entry(i, "x", "x", "", "x")
                DeleteSetting(ZALVITRA, INIFILES, "dbs" & i)
                DeleteSetting(ZALVITRA, INIFILES, "ini" & i)
                DeleteSetting(ZALVITRA, INIFILES, "adm" & i)
                DeleteSetting(ZALVITRA, INIFILES, "type" & i)
            Next i
        End If
        Exit Sub
errhandler:
            ' Reached only by errors raised before the Resume Next section, reported under the
            ' routine's name.
            Call err_msg_simple("Config_get_options", Err, "")
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the first object type whose type equals s, or 0 when s is
    ''' empty or nothing matches. If s matches the third entry in dbg.object_types, the result is 3.
    ''' </summary>
    Public Function get_objnumber(ByRef dbg As AQTDBGROUP, ByRef s As String) As Short
        Dim ot As AQTCfgObjectTypes
        Dim i, n As Short
        n = 0

        If Len(s) = 0 Then Exit Function
        i = 0
        For Each ot In dbg.object_types
            i = i + 1
            If s = ot.type Then n = i : Exit For
        Next ot
        get_objnumber = n
    End Function

    ''' <summary>
    ''' Returns the Desc of the first matching object type, or else s itself. AQT_GRD and AQT_XCF
    ''' get fixed labels only when no configured object type matched them, and an empty s comes back
    ''' empty.
    ''' </summary>
    Public Function get_objname(ByRef dbg As AQTDBGROUP, ByRef s As String) As String
        Dim ot As AQTCfgObjectTypes
        get_objname = s
        If Len(s) = 0 Then Exit Function


        For Each ot In dbg.object_types
            If s = ot.type Then get_objname = ot.Desc : Exit Function
        Next ot

        If s = AQT_GRD Then get_objname = "Saved Results"
        If s = AQT_XCF Then get_objname = "Chart"

    End Function

    ''' <summary>
    ''' Looks up the per-database background color option for db.
    ''' </summary>
    Public Function get_background_color(ByVal db As AQTDatabase) As System.Drawing.Color
        Dim clr As Color = Nothing
        clr = opt.backcolor.Item(db)
        Return clr
    End Function

    ''' <summary>
    ''' Resolves an object type in one of two modes: by the type text in grid 2 when objtype is
    ''' AQT_SQL_Err, or through a numeric cross-reference entry. A non-numeric objtype is returned
    ''' unchanged, and any runtime error gives AQT_Query_Err.
    ''' </summary>
    Public Function get_objtype_fromgrid(ByRef dbg As AQTDBGROUP, ByRef objtype As String, ByRef gridno As Short, ByRef sqldata() As String) As String
        On Error GoTo errhandler
        Dim s As String
        Dim i, idx, n, len_test As Short
        Dim xref As AQTCfgObjectXref
        get_objtype_fromgrid = ""
        idx = 0
        ' Classifies by the first letter of column 2 after trimming and upper-casing. " synonym "
        ' becomes "SYNONYM", goes to case "S" and returns AQT_SQL_Alias. An empty or unlisted
        ' first letter leaves AQT_SQL_Err as the result.
        If objtype = AQT_SQL_Err And gridno = 2 Then
            s = UCase(Trim(sqldata(2)))
            get_objtype_fromgrid = AQT_SQL_Err
            Select Case Left(s, 1)

                Case "T" : Return AQT_SQL_Table

                Case "V" : Return AQT_SQL_View

                Case "A" : Return AQT_SQL_Alias

                ' Any other "S" value, such as "SYSTEM TABLE", keeps AQT_SQL_Table.
                Case "S"
                    get_objtype_fromgrid = AQT_SQL_Table
                    If Left(s, 3) = "SYN" Then Return AQT_SQL_Alias
                Case "P" : Return AQT_SCRIPT_ID

                Case "L" : Return AQT_SQL_Sub

                Case "N" : Return AQT_SCRIPT_SUB

                Case "W" : Return AQT_SQL_Table
                Case "R" : Return AQT_SQL_View

                ' A "B" value maps to a table only when its second character is "T". Otherwise the
                ' AQT_SQL_Err set above is returned.
                Case "B"
                    If Mid(s, 2, 1) = "T" Then Return AQT_SQL_Table

            End Select
        Else
            If IsNumeric(objtype) Then
                ' A numeric objtype is an xref entry number, and a missing entry returns "".
                n = Val(objtype)
                xref = Nothing
                xref = dbg.FindXrefEntry(n)
                If xref Is Nothing Then Exit Function

                idx = xref.colno
                ' The entry's column number must lie between 1 and SQL_ODBC_VER, or the result is
                ' "". SQL_ODBC_SAG_CLI_CONFORMANCE bounds how many test values are tried.
                If idx < 1 Or idx > SQL_ODBC_VER Then Exit Function
                For i = 1 To SQL_ODBC_SAG_CLI_CONFORMANCE
                    len_test = Len(xref.testval(i))
                    ' The first empty test value ends the list of candidates.
                    If len_test = 0 Then Exit For
                    If Not sqldata Is Nothing Then
                        ' Case-insensitive prefix match on the test value's length. With test
                        ' value "PROC" and column text "procedure", Left gives "proc", the
                        ' comparison returns 0 and the paired objtype(i) is returned.
                        If StrComp(Left(sqldata(idx), len_test), xref.testval(i), CompareMethod.Text) = 0 Then
                            Return xref.objtype(i)
                        End If
                    End If
                Next i
                ' When no test value matches, or sqldata is Nothing, the first mapped type is the
                ' default.
                Return xref.objtype(1)
            End If
            get_objtype_fromgrid = objtype
        End If


        Exit Function
errhandler:
        ' Traces only when dbug is set. The caller always gets AQT_Query_Err on failure.
        If dbug Then Call mod_trace("get_objtype_fromgrid", objtype, Err.Description, "", "", "", "", "", "")
        get_objtype_fromgrid = AQT_Query_Err
    End Function

    ''' <summary>
    ''' Reads the "editing" setting with default "0001000". Any exception is reported under this
    ''' routine's name.
    ''' </summary>
    Public Sub get_options_editing()
        Try

            Dim v As String = Get_Setting(OPTIONS, "editing", "0001000", False, False)

        Catch ex As Exception
            Dim msg As String = ex.Message
            Call err_msg_simple("Code > get_options_editing: ", msg, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the main, procedure, export and job history paths into globals. err_num records the
    ''' step reached so an error message shows where it failed.
    ''' </summary>
    Public Sub get_options_hist()
        Dim s As String
        Dim err_num As Short
        Try
            err_num = 0
            ' Without opt none of the paths can be built, so the routine reports and returns.
            If opt Is Nothing Then Dim cmsg As String = "Error: AQT options not initialized2" : err_msg(cmsg) : Exit Sub

            err_num = 0
            s = opt.hist_fname.value
            err_num = 1
            ' Only the main history name falls back to its default and gets ".txt" added when it
            ' has no extension. "aqthist" becomes "aqthist.txt" and "hist.log" stays as it is.
            If s = "" Then s = opt.hist_fname.defaultval
            If ModString.file_ext(s) = "" Then s = s & ".txt"

            err_num = 2
            ' When the matching option is set, the name is passed through
            ' ModString.Replace_Datespec before use.
            If opt.hist_diffname.value Then
                s = ModString.Replace_Datespec(s)
            End If

            ' The directory falls back from histdir to defdir to the application folder, and a
            ' trailing backslash is added. "C:\data" with "aqthist.txt" gives
            ' "C:\data\aqthist.txt".
            Dim dir As String = opt.histdir.value

            If dir = "" Then dir = opt.defdir.value
            If dir = "" Then dir = My.Application.Info.DirectoryPath
            If Not dir.EndsWith("\") Then dir = dir & "\"

            history_filename_new = dir & s

            err_num = 3
            ' The procedure, export and job names share the same directory, but have no default or
            ' extension fallback.
            s = opt.prochist_fname.value
            If opt.prochist_diffname.value Then
                s = ModString.Replace_Datespec(s)
            End If
            history_filename_proc_new = dir & s

            err_num = 4
            s = opt.export_history_fname.value
            If opt.exporthist_diffname.value Then
                s = ModString.Replace_Datespec(s)
            End If
            history_filename_export_new = dir & s

            s = opt.job_history_fname.value
            If opt.jobhist_diffname.value Then
                s = ModString.Replace_Datespec(s)
            End If
            history_filename_jobs = dir & s


            ' For the main and procedure histories only, a path that ModDocLoc.IsDLFile accepts is
            ' kept in the *_DL global. The working path is replaced by the result of
            ' DLGetFileFromRepository, which can report through errmsg.
            If ModDocLoc.IsDLFile(history_filename_new) Then
                history_filename_DL = history_filename_new
                history_filename_new = ModDocLoc.DLGetFileFromRepository(history_filename_DL, errmsg, True)
            End If

            If ModDocLoc.IsDLFile(history_filename_proc_new) Then
                history_filename_proc_DL = history_filename_proc_new
                history_filename_proc_new = ModDocLoc.DLGetFileFromRepository(history_filename_proc_DL, errmsg, True)
            End If


        Catch ex As Exception

            Dim msg As String = ex.Message
            Call err_msg_simple("Code > get_options_hist: " & err_num & " ", msg, "")
        End Try
    End Sub
    ''' <summary>
    ''' An empty "Loadopts" setting resets load_options to its defaults. Otherwise the stored string
    ''' is parsed by FromString.
    ''' </summary>
    Public Sub get_options_load()
        Try
            Dim st As String

            st = Get_Setting(SETTINGS, "Loadopts", "", False, False)

            If st = "" Then
                load_options.SetDefaults()
            Else
                load_options.FromString(st, True)
            End If


        Catch ex As Exception

            Dim msg As String = ex.Message
            Call err_msg_simple("Code > get_options_load: ", msg, "")
        End Try
    End Sub

    '**********************************************************************
    'GET_TABSQL
    '
    Public Function get_tabsql(ByRef db As AQTDatabase, ByRef tabname As String, ByRef Schema As String, ByRef Tname As String, ByRef dbname As String, _
 ByRef schema_id As String, ByRef name_id As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Windows.Forms.Button, _
 Optional abortbutton As ToolStripButton = Nothing, Optional ByVal tabtype As String = "") As String
        ' The result starts as "Select * from " plus tabname and stays that way unless column
        ' information is needed. For aqt_type "3" with tabtype "SN", the formatted Tname is used
        ' instead of tabname.
        On Error GoTo errhandler
        'look first if an entry is in the table entry array. If found use it, else find it in the db.
        get_tabsql = "Select * from " & tabname
        Dim rowidcol, FixedCol As Boolean
        Dim rc As Short

        Dim dbg As AQTDBGROUP

        dbg = db.db_group
        If db.aqt_type = "3" And tabtype = "SN" Then get_tabsql = "Select * from " & format_col_name(db, Tname, False, False)

        ' Row ids count only when the per-database option is on and the database has a nonempty
        ' rowid_name.
        rowidcol = opt.showrowid.Item(db) And db.rowid_name <> ""
        FixedCol = db.aqt_type = "O"

        ' The plain SELECT is kept only when there is no rowid column, the type is not "O", "L" or
        ' "H", blob exclusion is off and no display column types are configured.
        If Not rowidcol And Not FixedCol And db.aqt_type <> "L" And db.aqt_type <> "H" _
 And (Not opt.exclude_blob(db) And dbg.display_coltypes.Count = 0) Then Exit Function

        ' get_colinfo returns an index into tabinfo. A return of 0, or an entry with no columns,
        ' keeps the plain SELECT.
        rc = get_colinfo(db, tabname, Schema, Tname, dbname, schema_id, name_id, stat, _
               ca, False, False, False, "", abortbutton, False, tabtype, True, "", False)
        If rc = 0 Then Exit Function

        If tabinfo(rc).cols.Count = 0 Then Exit Function
        ' Return here keeps execution from falling into the error handler.
        Return tabinfo(rc).sql
errhandler:
        ' On error the caller gets whatever SQL text had been built so far.
        Call err_msg_simple("get_tabsql", Err.Description, "")
        Return get_tabsql
    End Function
    '
    'history_proc_record_to_string
    'convert the current global procedure record to a delimited string.
    Public Function history_proc_record_to_string() As String
        ' Returns "" when no procedure name is recorded. Otherwise the fields are joined with tabs
        ' in a fixed order, and readers of this line depend on that order.
        history_proc_record_to_string = ""
        If Len(ProcHistory.pname) = 0 Then Exit Function

        Dim s, r As String
        s = ProcHistory.time

        s = s & vbTab & ProcHistory.elapsed

        ' CR and LF in the result and the parameters are replaced by cntlA and chr2 so the record
        ' stays on one line. A result of "ok" followed by CR LF becomes "ok" & cntlA & chr2.
        r = Replace(ProcHistory.result, vbCr, cntlA)
        r = Replace(r, vbLf, chr2)
        s = s & vbTab & r

        s = s & vbTab & ProcHistory.pcreator
        s = s & vbTab & ProcHistory.pname
        r = Replace(ProcHistory.Parms, vbCr, cntlA)
        r = Replace(r, vbLf, chr2)
        s = s & vbTab & r

        s = s & vbTab & ProcHistory.dbs
        s = s & vbTab & ProcHistory.pname_id

        s = s & vbTab & ProcHistory.SectionName
        s = s & vbTab & ProcHistory.Overload
        s = s & vbTab & ProcHistory.pname_id2

        history_proc_record_to_string = s

    End Function
    '
    'history_record_to_string
    'convert the current global history record to a delimited string.
    '
    Public Function history_record_to_string_unused(ByRef Hist As SQL_History) As String
        ' Returns "" for a record with no SQL text. The result field is cut to 1000 characters.
        history_record_to_string_unused = ""
        Dim s, t As String
        If Len(Hist.sqltext) = 0 Then Exit Function
        t = Hist.time

        s = t & vbTab & Hist.elapsed

        t = Replace(Hist.result, vbCr, cntlA)
        t = Replace(t, vbLf, chr2)

        s = s & vbTab & Left(t, 1000)

        s = s & vbTab & Hist.savedas


        ' Hist is ByRef, so the cleaned SQL text is written back into the caller's record before
        ' it is truncated to the hist_sql_length option.
        Hist.sqltext = clean_text_start(Hist.sqltext)
        t = Left(Hist.sqltext, opt.hist_sql_length.value)
        t = Replace(t, vbCr, cntlA)
        t = Replace(t, vbLf, chr2)
        ' Field order: time, elapsed, result, savedas, sql, dbs, query, expl, querytime, key,
        ' runfrom.
        s = s & vbTab & t & vbTab & Hist.dbs & vbTab & Hist.query & _
       vbTab & Hist.expl & vbTab & Hist.querytime & vbTab & Hist.key & vbTab & Hist.runfrom

        history_record_to_string_unused = s

    End Function
    ''' <summary>
    ''' Writes a "save" record to history_filename_new, which get_options_hist sets.
    ''' </summary>
    Public Sub history_write_savedas(ByRef sqlsave_entry As String, ByRef grdfilename As String)
        Dim s As String
        s = history_savedas_tostring(sqlsave_entry, grdfilename)
        Call save_file_history(history_filename_new, s)
    End Sub
    ''' <summary>
    ''' Produces "save", the entry and the grid file name, separated by tabs.
    ''' </summary>
    Public Function history_savedas_tostring(ByRef sqlsave_entry As String, ByRef grdfilename As String) As String
        Dim s As String
        s = "save" & vbTab & sqlsave_entry & vbTab & grdfilename
        Return s
    End Function

    ''' <summary>
    ''' "c" selects system rendering and "o" professional rendering. "x" uses a professional
    ''' renderer with Toolstrip_Colors. Any other value leaves the strip unchanged.
    ''' </summary>
    Public Sub init_menubar(ByRef mn As ToolStrip)

        Select Case opt_use_xp_toolbar
            Case "c" : mn.RenderMode = ToolStripRenderMode.System

            Case "o" : mn.RenderMode = ToolStripRenderMode.Professional

            Case "x" : mn.RenderMode = ToolStripRenderMode.ManagerRenderMode
                mn.Renderer = New ToolStripProfessionalRenderer(New Toolstrip_Colors)
        End Select


    End Sub

    ''' <summary>
    ''' Same mapping as the ToolStrip overload, except that UseSystemColors then forces system
    ''' rendering over that choice. The check is skipped while opt is Nothing.
    ''' </summary>
    Public Sub init_menubar(ByRef mn As MenuStrip)

        Select Case opt_use_xp_toolbar
            Case "c" : mn.RenderMode = ToolStripRenderMode.System

            Case "o" : mn.RenderMode = ToolStripRenderMode.Professional

            Case "x" : mn.RenderMode = ToolStripRenderMode.ManagerRenderMode
                mn.Renderer = New ToolStripProfessionalRenderer(New Toolstrip_Colors)
        End Select

        If opt IsNot Nothing Then
            If opt.UseSystemColors.value Then mn.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        End If

    End Sub

    Public Sub load_system_info_convert_v6(ByRef dbgroup As Short)

    End Sub

End Module
