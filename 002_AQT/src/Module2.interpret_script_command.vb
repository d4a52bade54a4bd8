' Interprets one script command line and runs it. The prefix is stripped, date-time functions are
' expanded, and the verb is split from its comma-separated KEY=VALUE parameters and mapped to a
' command number. For most verbs, each key is checked against an allowed list and the mandatory
' ones against a Y/N mask. Each key's 1-based position in that list (parmnum) and its value
' (parmvalues) then go to a handler that switches on those positions, so reordering an allowed
' list changes what every handler reads. Verbs that parse the whole line themselves skip this
' check and go straight to dispatch. Handlers return an empty string on success or error text;
' interpret_aqtcomm returns that as its message and puts a status text in res, while the handlers
' update shared state such as complist, the batch settings and opt.
Option Strict Off
Option Explicit On

Partial Module Module2

    ''' <summary>
    ''' Returns an empty string on success, for a COMMENT line, and when a BATCHONLY note is
    ''' produced; otherwise it returns the error text. The status text goes to res. Being ByRef, db
    ''' may be replaced when an export of all tables names a database, new_db is set by COMPSCHEMA
    ''' and USE, and export_options gets a new object on EXPORT and CSVEXPORT.
    ''' </summary>
    Public Function interpret_aqtcomm(ByRef inline As String, ByRef db As AQTDatabase, ByRef new_db As AQTDatabase, Optional ByRef res As String = "", Optional ByRef stat As ToolStripStatusLabel = Nothing, Optional ByRef ca As Button = Nothing, Optional ByVal abortbutton As ToolStripButton = Nothing, Optional ByRef export_options As ModExport.export_options_type = Nothing, Optional ByRef qr As AQTQueryReq = Nothing) As String
        Dim cnum As Short
        Dim Str2, msg, msg2, allowed As String
        Dim tables As Collection
        Dim ok As Boolean
        ' Parameter slots are filled from index 1 up to numparms, so index 0 keeps its default:
        ' parmnum(0) is 0 and parmnames(0) is Nothing. Handlers that loop from 0 must tolerate
        ' this.
        Dim parmnames(33), parmvalues(33), parm_mandat, allparms(33) As String
        Dim parmnum(33) As Short
        Dim uncom_read As Boolean
        Dim l As Short

        Try
            Dim parmline, verb As String
            Dim cmdnum, numparms As Short
            Dim newdb_interim As AQTDatabase
            Dim prt As String

            'find the AQTCOMM verb at start of line (upper case)
            Str2 = ""
            allowed = ""
            parm_mandat = ""
            ' Drops the first five characters of the line, so the verb is expected to start at
            ' character 6.
            parmline = Trim(Mid(inline, 6))


            'update 10.4.8-86 : convert date-time functions into yyyy-mm-dd-hh-nn-ss using the current date and/or time EXAMPLE: date_time(-10) < today-10days 
            parmline = ModString.ReplaceDateTime(parmline)


            res = ""
            If dbug Then mod_trace("aqtcomm", inline)

            ' verb receives the text before the comma and Str2 the raw parameter list.
            ' find_aqtcomm_cmd_number yields 0 for an unknown verb.
            split_two(parmline, ",", verb, Str2, True)
            cmdnum = find_aqtcomm_cmd_number(verb)
            ' Each case sets allowed, whose key order defines the position numbers the handler
            ' switches on. It also sets parm_mandat, where character i says whether the i-th
            ' allowed key is required.
            Select Case cmdnum

                ' allowed stays empty here, so the check after this Select returns this message
                ' without running anything.
                Case 0
                    msg = "Function " & UCase(verb) & " not found. Specify one of: " & ModString.array_tostring(AQTCOMM_VERBS, AQTCOMM_VERBS.Length - 1, ",")

                ' The alltablesinschema keyword is found case-insensitively anywhere in the line.
                ' A new options object is built for every call, so no export setting carries over
                ' from an earlier EXPORT line.
                Case Func.EXPORT, Func.CSVEXPORT
                    Dim alltables As Boolean = False
                    If InStr(inline.ToLower(), "alltablesinschema") > 0 Then
                        alltables = True
                    End If
                    export_options = New ModExport.export_options_type(False)

                    msg2 = ModExport.export_set_options(export_options, inline, alltables, True)
                    If Len(msg2) > 0 Then
                        msg = msg2
                        GoTo error_end
                    End If
                    GoTo default_mand_parms


                Case Func.COMPSCHEMA
                    allowed = "CONN,DBS,USER,PWD,EPWD,DATABASE,PROMPT,CONNECTAS,BATCHONLY"
                    parm_mandat = "NNNNNNNN"

                ' With msg empty and allowed empty, the line exits at the check below. It returns
                ' no error, and res stays empty instead of getting "Command Processed OK".
                Case Func.COMMENT
                    msg = ""

                Case Func.CONNECT
                    allowed = "PARMNO,VALUE,DTYPE,PTYPE,PARMNAME,OUTFILE"
                    parm_mandat = "YNNNN"


                Case Func.USE
                    allowed = "DBS"
                    parm_mandat = "Y"

                Case Func.DISCONNECT
                    allowed = "DBS,BATCHONLY"
                    parm_mandat = "Y"

                Case Func.COMPFILE
                    allowed = "DBS1,SCHEMA1,OBJECT1,DBS2,SCHEMA2,OBJECT2,DBNAME2,FILTER,METHOD,COLMETHOD,FILE,FILEMODE,REPORT"
                    parm_mandat = "YNNYNNNNNNYN"

                Case Func.STARTUP
                    allowed = "MODE,RETURNAPP,INFILE,OUTFILE"
                    parm_mandat = "YNNNN"

                Case Func.OPTIONS
                    allowed = "SDELIM,STOPONERROR,DEBUG,LOBDIR,UR,DATEFORMAT,TIMEFORMAT,SETEXITCODE,MAXROWS"
                    parm_mandat = "NNNNN"

                Case Func.INCLUDE
                    allowed = "FILE,NOTFOUNDERROR,DELIM"
                    parm_mandat = "YNN"

                Case Func.QUERYPARM
                    allowed = "PARM,DESC,PWD,SELECT,VALUE,FILEDIR,FILETYPE,IDPARM,FREETEXT" '#95 FREETEXT NEW
                    parm_mandat = "YNNNNNN"

                Case Func.SETPARM
                    allowed = "PARM,VALUE"
                    parm_mandat = "YYN"
                ' LOAD parses its options from the full line, so the key validation below is
                ' skipped by jumping to dispatch.
                Case Func.LOAD
                    allowed = ""
                    msg2 = load_options.FromString(inline, True)
                    If Len(msg2) > 0 Then
                        msg = msg2
                        GoTo error_end
                    End If
                    GoTo default_mand_parms

                Case Func.DATACOMP
                    allowed = ""
                    msg2 = datacomp_set_options(inline)
                    If Len(msg2) > 0 Then
                        msg = msg2
                        GoTo error_end
                    End If
                    GoTo default_mand_parms

                Case Func.TRAN
                    allowed = "MODE"
                    parm_mandat = "Y"

                Case Func.OPENXLFILE
                    allowed = "FILE"
                    parm_mandat = "Y"

                Case Func.CLOSEXLFILE
                    allowed = "FILE"
                    parm_mandat = "Y"

                Case Func.RENAMEBUTTON
                    allowed = "NAME"
                    parm_mandat = "Y"

                ' CHART, SHOWREG, OBJCOMP, LOADMUL, COMPMUL and DDLGEN skip key validation. Those
                ' that need parameters read them from inline in their handlers.
                Case Func.CHART
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.SHOWREG
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.OBJCOMP
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.LOADMUL
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.DELPARM
                    allowed = "PARM"
                    parm_mandat = "Y"

                Case Func.SLEEP
                    allowed = "FOR,UNTIL"
                    parm_mandat = "NN"

                Case Func.COMPMUL
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.ACTIVATE, Func.DEACTIVATE
                    allowed = "USERNAME,COMMENTS,KEYTYPE"
                    parm_mandat = "YNN"

                Case Func.DDLGEN
                    allowed = ""
                    GoTo default_mand_parms

                Case Func.LOGMSG
                    allowed = "MSG"
                    parm_mandat = "Y"

                Case Func.SETENV
                    allowed = "PARM,VALUE,SCOPE"
                    parm_mandat = "YYN"

                Case Func.OSCMD
                    allowed = "COMMAND,SYNC"
                    parm_mandat = "YN"


                Case Func.CAPTION
                    allowed = "GRIDCAPTION,WINDOWCAPTION"
                    parm_mandat = "NN"

                Case Func.COLFORMAT
                    allowed = "COLNO,COLNAME,FORMAT"
                    parm_mandat = "NNN"


                Case Func.GRID
                    allowed = "GROUPBY,ROWNUM,VARHEIGHT,TOTALS"
                    parm_mandat = "NNNN"
            End Select

            ' Every verb that reaches here with an empty allowed list stops, returning msg as set
            ' above. The exception is CLOSEXL, which has no case above and so continues with an
            ' empty allowed list.
            If (Len(allowed) = 0) And cmdnum <> Func.CLOSEXL Then GoTo error_end

            '###############################################################################
            ' Start parms loop: for every parameter specified by the user
            '###############################################################################

            'add N to the list of mandatory parms, ensures this are part of the mandatory string below
            parm_mandat = parm_mandat & New String("N"c, 26)

            'get the list of all entered params
            numparms = splitup_line_simple(Str2, ",", 26, allparms, True, False, True, True, "", False, False, False)
            ' Before this loop the mask gets 26 extra "N" characters, so the Mid assignment below
            ' never falls outside the string. The list is split into at most 26 entries, numbered
            ' from 1.
            For cnum = 1 To numparms

                'for each of these parms, split the Key=Val
                split_two(allparms(cnum), "=", parmnames(cnum), parmvalues(cnum), True)

                'validate the key=allowed
                parmnum(cnum) = find_parm(allowed, parmnames(cnum).Trim)
                'Error if key not in allowed
                If cmdnum <> Func.OPTIONS Then
                    ' OPTIONS skips this check, so an unknown key keeps parmnum 0 and reaches the
                    ' generic-option branch of interpret_aqtcomm_options by its name. For other
                    ' verbs a known key clears its mask flag. Example: SETPARM with only "PARM=x"
                    ' turns "YYN…" into "NYN…", so VALUE is still flagged and reported as missing.
                    If parmnum(cnum) = 0 Then
                        msg = "Parameter " & UCase(parmnames(cnum)) & " of function " & UCase(verb) & " is invalid. Specify one of: " & allowed
                        GoTo error_end
                    Else
                        Mid(parm_mandat, parmnum(cnum), 1) = "N"
                    End If
                End If

            Next

            'validate the mandatory parms
            For cnum = 1 To Len(parm_mandat)
                ' Only the first remaining "Y" is reported. allowed is re-split into allparms so
                ' that allparms(cnum) gives the missing key's name; overwriting the user's entries
                ' is harmless because the function exits next.
                If Mid(parm_mandat, cnum, 1) = "Y" Then
                    numparms = splitup_line_simple(allowed, ",", 26, allparms, True, False, False, False, "", False, False, False)

                    msg = "Parameter " & allparms(cnum) & " of function " & UCase(verb) & " is mandatory, but not given"

                    GoTo error_end
                End If
            Next

' Reached both after validation and by the direct jumps above. For the direct jumps, numparms is
' still 0 and the parameter arrays are empty.
default_mand_parms:

            Select Case cmdnum

                Case Func.EXPORT, Func.CSVEXPORT
                    ' A BATCHONLY export outside batch mode is ignored: qr is marked as having no
                    ' export and prt stays empty, so the line is reported as processed OK.
                    If export_options.batchonly = True And batchmode = False Then
                        'ignore this assign to file line
                        If Not qr Is Nothing Then qr.has_export_stmt = False
                    Else
                        If export_options.export_all_tables_in_schema Then
                            If (export_options.dbname <> "") Then
                                ' Assigns the caller's db through ByRef, so the named database
                                ' remains the caller's db after this command.
                                db = get_db(export_options.dbname)
                            End If
                            ' When no database is available, the text goes both to res and to prt.
                            ' prt makes the line fail further down with "***ERROR: " plus the same
                            ' text.
                            If db Is Nothing Then
                                res = "Cannot connect to database " & export_options.dbname
                                prt = res
                            Else
                                tables = ModExport.ExportGetTablesToProcess(db, export_options)
                                prt = ModExport.Export_multiple_Tables(db, export_options, tables, stat, ok, ca, abortbutton)
                                ' On success, the summary returned by Export_multiple_Tables
                                ' becomes the status in res and prt is cleared so the later check
                                ' passes. On failure, prt keeps the error text.
                                If ok Then
                                    res = prt
                                    prt = ""
                                End If
                            End If
                        Else
                            ' A single-target export only validates the output file here. It also
                            ' marks qr, so the export happens where qr.has_export_stmt is read.
                            prt = Module2.interpret_aqtcomm_export(numparms, parmnum, parmvalues, export_options, qr)

                        End If
                    End If

                Case Func.COMPSCHEMA
                    ' COMPSCHEMA dispatches to interpret_aqtcomm_connect, which can return a
                    ' connection in newdb_interim and set uncom_read. new_db is only replaced when
                    ' a connection came back.
                    prt = interpret_aqtcomm_connect(numparms, parmnum, parmvalues, newdb_interim, uncom_read)


                    If Not newdb_interim Is Nothing Then
                        'assign global variables with the new connection
                        new_db = newdb_interim
                    End If

                Case Func.CONNECT
                    prt = interpret_aqtcomm_parms(db, numparms, parmnum, parmvalues)

                Case Func.USE
                    prt = interpret_aqtcomm_use(numparms, parmnum, parmvalues, newdb_interim)

                    If Not newdb_interim Is Nothing Then
                        'assign global variables with the new active database
                        new_db = newdb_interim
                    End If

                    If dbug Then mod_trace("aqtcomm.newdbs=", get_dbname(newdb_interim))

                Case Func.COMPFILE
                    prt = interpret_aqtcomm_compschema(numparms, parmnum, parmvalues)

                Case Func.STARTUP
                    prt = interpret_aqtcomm_startup(numparms, parmnum, parmvalues)

                Case Func.OPTIONS
                    prt = interpret_aqtcomm_options(numparms, parmnum, parmvalues, db, parmnames)


                Case Func.INCLUDE
                    prt = interpret_aqtcomm_include(numparms, parmnum, parmvalues, qr)

                Case Func.QUERYPARM
                    ' QUERYPARM and SETPARM act on the query's parameter list. Without a qr, prt
                    ' stays empty and the line is reported OK without effect.
                    If Not qr Is Nothing Then
                        prt = interpret_aqtcomm_queryparm(inline, qr.qc.queryparms)
                    End If

                Case Func.SETPARM
                    If Not qr Is Nothing Then
                        prt = interpret_aqtcomm_setparm(inline, qr.qc.queryparms)
                    End If

                Case Func.LOAD
                    prt = interpret_aqtcomm_load(inline, stat, ca, abortbutton, res, l)


                Case Func.DATACOMP
                    prt = interpret_aqtcomm_datacomp(inline, stat, ca, res, ok, abortbutton)

                Case Func.TRAN
                    prt = interpret_aqtcomm_tran(numparms, parmnum, parmvalues, db)

                Case Func.DISCONNECT


                    prt = interpret_aqtcomm_disconnect(numparms, parmnum, parmvalues, uncom_read)


                Case Func.CLOSEXL
                    prt = interpret_aqtcomm_closexl()

                Case Func.OPENXLFILE
                    prt = interpret_aqtcomm_layout(numparms, parmnum, parmvalues, qr)

                Case Func.RENAMEBUTTON
                    prt = interpret_aqtcomm_renamebutt(parmvalues)

                Case Func.CLOSEXLFILE
                    prt = interpret_aqtcomm_closexl_file(parmvalues)

                Case Func.CHART
                    prt = interpret_aqtcomm_chart(inline, db, stat, ca, res)

                Case Func.SHOWREG
                    prt = interpret_aqtcomm_showreg()

                Case Func.OBJCOMP
                    prt = interpret_aqtcomm_objcomp(db, inline, stat, ca, res, abortbutton)

                Case Func.LOADMUL
                    prt = interpret_aqtcomm_loadmult(inline, stat, ca, res, abortbutton)

                Case Func.DELPARM
                    prt = interpret_aqtcomm_delparm(numparms, parmnum, parmvalues)

                Case Func.SLEEP
                    prt = interpret_aqtcomm_sleep(numparms, parmnum, parmvalues)

                Case Func.COMPMUL
                    prt = interpret_aqtcomm_compmult(inline, stat, ca, res, ok, abortbutton)

                Case Func.ACTIVATE
                    prt = interpret_aqtcomm_activate(True, numparms, parmnum, parmvalues)

                Case Func.DEACTIVATE
                    prt = interpret_aqtcomm_activate(False, numparms, parmnum, parmvalues)

                Case Func.DDLGEN
                    prt = interpret_aqtcomm_ddlgen(inline, stat, ca, res, abortbutton)

                Case Func.LOGMSG
                    prt = interpret_aqtcomm_writemsg(numparms, parmnum, parmvalues)

                Case Func.SETENV
                    prt = interpret_aqtcomm_setenv(numparms, parmnum, parmvalues)

                Case Func.OSCMD
                    prt = interpret_aqtcomm_oscmd(numparms, parmnum, parmvalues, stat)

                Case Func.CAPTION
                    prt = interpret_aqtcomm_caption(numparms, parmnum, parmvalues, qr)

                Case Func.COLFORMAT
                    prt = interpret_aqtcomm_colformat(numparms, parmnum, parmvalues, qr)

                Case Func.GRID
                    prt = interpret_aqtcomm_gridoption(numparms, parmnum, parmvalues, qr)

            End Select

            ' uncom_read can only come back True from the COMPSCHEMA and DISCONNECT handlers.
            ' Outside batch mode, the note goes to res and msg is left unset, so the caller sees
            ' no error message.
            If uncom_read And batchmode = False Then
                res = "Note: statement not run as BATCHONLY specified"
                GoTo error_end
            End If

            ' DATACOMP and COMPMUL report success through ok from their handlers. For every other
            ' verb, ok is derived from prt being empty, which also overrides the ok set by the
            ' all-tables export.
            If cmdnum <> Func.DATACOMP And cmdnum <> Func.COMPMUL Then

                ok = (Len(prt) = 0)

            End If

            ' Any non-empty handler text is reported with the "***ERROR: " prefix, including texts
            ' that begin with "Note:".
            If Not ok Then
                msg = "***ERROR: " & prt
                GoTo error_end
            End If

            ' Handlers that left res empty get the default status text.
            If Len(res) = 0 Then
                res = "Command Processed OK"
            End If

        Catch ex As Exception
            ' Exceptions from parsing or from any handler end here. msg carries the exception text
            ' and the cursor is still reset below.
            msg = "Error interpretting command: " & ex.Message
        End Try

        ' Runs only after normal completion or an exception; every GoTo error_end skips it.
        Cursor.Current = Cursors.Default
error_end:
        interpret_aqtcomm = msg

    End Function

#Region "SCRIPT STATEMENTS"

    ''' <summary>
    ''' Only checks the export target already held in export_options; the parameter arrays are not
    ''' read. An error from check_file is returned unchanged. Otherwise qr is flagged as having an
    ''' export statement and outseq is reset to 0.
    ''' </summary>
    Function interpret_aqtcomm_export(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef export_options As ModExport.export_options_type, ByVal qr As AQTQueryReq) As String
        Dim res, msg As String

        res = ""

        msg = ModExport.check_file(export_options, False)
        If Len(msg) > 0 Then
            res = msg
        Else
            If Not qr Is Nothing Then qr.has_export_stmt = True
            outseq = 0
        End If
        interpret_aqtcomm_export = res
    End Function

    ''' <summary>
    ''' The match is exact and case-sensitive against six lower-case form names, so "DBASQL" returns
    ''' False.
    ''' </summary>
    Function is_mdi_child(ByRef formname As String) As Boolean
        'UPDATE 8.3.4 : Add DBAORAOUT FORM
        is_mdi_child = formname = "dbadata" Or formname = "dbagui" Or formname = "dbatab" Or formname = "dbasql" Or formname = "dbaoraout" Or formname = "admmon"
    End Function

    ''' <summary>
    ''' Handles COMPFILE: it fills the shared complist from the parameters, enforces schema rules
    ''' per database, then runs do_tablist_compare. It returns the first validation error or an
    ''' empty string.
    ''' </summary>
    Function interpret_aqtcomm_compschema(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        Dim cnum, ca_num As Short
        Dim res, msg As String

        On Error GoTo bad_end

        ' complist is created once and reused. The flags and schema/query fields are reset on each
        ' call, but db1, db2, dbname2, filter_Renamed and file are only assigned when given, so
        ' they can keep values from an earlier COMPFILE line.
        If complist Is Nothing Then
            complist = New AQTCompList
        End If

        complist.filerep = False

        complist.schema1 = ""
        complist.schema2 = ""
        complist.query1 = ""
        complist.query2 = ""
        complist.compcols = False
        complist.compbycol = True
        complist.reportall = True

        res = ""
        ' Starts at 0, where parmnum(0) is 0 and matches no case. The numbers are positions in the
        ' COMPFILE allowed list: 1 DBS1, 2 SCHEMA1, 3 OBJECT1, 4 DBS2, 5 SCHEMA2, 6 OBJECT2, 7
        ' DBNAME2, 8 FILTER, 9 METHOD, 10 COLMETHOD, 11 FILE, 12 FILEMODE, 13 REPORT.
        For cnum = 0 To numentries
            Select Case parmnum(cnum)
                Case 1
                    'DBS1
                    complist.db1 = Databases.GetDBWithName(parmvalue(cnum))
                    If complist.db1 Is Nothing Then
                        res = "Dbs " & parmvalue(cnum) & " not found"
                    End If
                Case 4
                    'DBS2
                    complist.db2 = Databases.GetDBWithName(parmvalue(cnum))
                    If complist.db2 Is Nothing Then
                        res = "Dbs " & parmvalue(cnum) & " not found"
                    End If
                Case 2
                    'SCHEMA1
                    complist.schema1 = parmvalue(cnum)
                Case 5
                    'SCHEMA2
                    complist.schema2 = parmvalue(cnum)
                Case 3
                    'QUERY1
                    complist.query1 = parmvalue(cnum)
                Case 6
                    'QUERY2
                    complist.query2 = parmvalue(cnum)
                Case 7
                    'DBNAME2
                    complist.dbname2 = parmvalue(cnum)
                Case 8
                    'FILTER
                    complist.filter_Renamed = parmvalue(cnum)
                Case 11
                    'FILE
                    complist.file = parmvalue(cnum)
                ' Position 9 is METHOD: FAST gives 1 and FULL gives 2, so compcols is True only
                ' for FULL. An invalid value leaves compcols False before the loop exits.
                Case 9
                    'COMPARECOLUMNS
                    msg = "FAST,FULL"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        res = "Compare method " & UCase(parmvalue(cnum)) & " invalid. Specify one of: " & msg
                    End If
                    complist.compcols = (ca_num = 2)
                ' Position 10 is COLMETHOD: COLNO gives 1, so compbycol is True only for COLNO and
                ' False for NAME.
                Case 10
                    'COMPAREBY
                    msg = "COLNO,NAME"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        res = "Column compare method " & parmvalue(cnum) & " invalid. Specify one of: " & msg
                    End If
                    complist.compbycol = (ca_num = 1)
                Case 12
                    'FILEMODE
                    msg = "APPEND,REPLACE"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        res = "File mode " & parmvalue(cnum) & " invalid. Specify one of: " & msg
                    End If
                    ' REPLACE is position 2, so filerep is True only for FILEMODE=REPLACE; APPEND
                    ' leaves it False.
                    complist.filerep = (ca_num = 2)
                Case 13
                    'REPORT
                    msg = "ALL,DIFF"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        res = "Reporte " & parmvalue(cnum) & " invalid. Specify one of: " & msg
                    End If
                    complist.reportall = (ca_num = 1)
            End Select

            ' The first invalid value ends processing, and fields already assigned from earlier
            ' parameters stay in complist.
            If res <> "" Then
                interpret_aqtcomm_compschema = res
                Exit Function
            End If
        Next cnum

        'if database is not schema based then Schema parameter cannot be given
        If Len(complist.db1.dbms_owner) > 0 Then
            ' A database with a non-empty dbms_owner requires a schema; for other databases, any
            ' given schema is discarded. This needs db1 and db2 to be set, which the mandatory
            ' DBS1/DBS2 flags and the not-found checks provide; a Nothing here would end in
            ' bad_end.
            If complist.schema1 = "" Then
                interpret_aqtcomm_compschema = " Parameter SCHEMA1 must be given"
                Exit Function
            End If
        Else
            complist.schema1 = ""
        End If
        If Len(complist.db2.dbms_owner) > 0 Then
            If complist.schema2 = "" Then
                interpret_aqtcomm_compschema = " Parameter SCHEMA2 must be given"
                Exit Function
            End If
        Else
            complist.schema2 = ""
        End If
        ' OBJECT1 given without OBJECT2 applies the same object selection to both databases.
        If complist.query2 = "" Then complist.query2 = complist.query1


        ' The comparison's outcome is not returned; res is still empty here, so success is
        ' reported unless the call raises.
        Call do_tablist_compare(complist.db1, complist.query1, complist.schema1, complist.filter_Renamed, complist.db2, complist.query2, complist.schema2, complist.dbname2, complist.compcols, complist.compbycol, Nothing, Nothing, True, complist.file, complist.filerep, complist.reportall, Nothing)

        interpret_aqtcomm_compschema = res
        Exit Function

bad_end:
        ' Any runtime error in this function, including inside do_tablist_compare, is returned as
        ' text instead of being raised to interpret_aqtcomm.
        interpret_aqtcomm_compschema = "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Handles STARTUP by setting the global startup and batch variables from MODE, RETURNAPP,
    ''' INFILE and OUTFILE. It returns the first invalid-mode error, otherwise an empty string.
    ''' </summary>
    Function interpret_aqtcomm_startup(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        Dim cnum, ca_num As Short
        Dim res, msg As String

        On Error GoTo bad_end

        ' batchapp and batchfileout are cleared on every call, so omitting them resets them.
        ' batchfilein is not cleared and keeps any earlier value.
        batchapp = ""
        batchfileout = ""
        res = ""

        For cnum = 0 To numentries
            Select Case parmnum(cnum)
                Case 1
                    'MODE online/batch
                    msg = "BATCH,ONLINE,LINK,CONVERSE"
                    ' Positions are BATCH 1, ONLINE 2, LINK 3, CONVERSE 4. Example: MODE=LINK
                    ' gives 3, which clears batchmode and stores 3 in startupmode.
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        res = "Startup mode " & UCase(parmvalue(cnum)) & " invalid. Specify one of: " & msg
                    End If
                    'batch parameter prevails over sql mode parameter
                    If ca_num > 1 Then batchmode = False
                    ' An invalid mode stores 0 in startupmode before the function returns its
                    ' error.
                    startupmode = ca_num

                Case 2
                    'RETURNAPP
                    batchapp = parmvalue(cnum)
                Case 3
                    'INPUT
                    batchfilein = parmvalue(cnum)

                Case 4
                    'OUTPUT
                    batchfileout = parmvalue(cnum)

            End Select
            If res <> "" Then interpret_aqtcomm_startup = res : Exit Function
        Next cnum

        interpret_aqtcomm_startup = res
        Exit Function

bad_end:
        interpret_aqtcomm_startup = "Processing error: " & Err.Description

    End Function

    ''' <summary>
    ''' Handles OPTIONS: named keys map to fixed settings, and unknown keys (parmnum 0) are looked
    ''' up as generic options by name. Settings take effect one by one, and processing stops at the
    ''' first problem.
    ''' </summary>
    Function interpret_aqtcomm_options(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByVal db As AQTDatabase, parm_name() As String) As String
        Dim cnum, ca_num As Short
        Dim msg, yesnomsg, s_value As String
        Dim i_value As Integer
        Dim uncom_read As Boolean
        Dim option_obj As AQTOptionBase

        Dim res As String = ""

        On Error GoTo bad_end
        yesnomsg = " is invalid. Specify one of: YES,NO"
        For cnum = 0 To numentries

            ' The numbers are positions in the OPTIONS allowed list: 1 SDELIM, 2 STOPONERROR, 3
            ' DEBUG, 4 LOBDIR, 5 UR, 6 DATEFORMAT, 7 TIMEFORMAT, 8 SETEXITCODE, 9 MAXROWS.
            Select Case parmnum(cnum)
                Case 1
                    'DELIM
                    batch_delim = batch_delim_decode(parmvalue(cnum))
                Case 2
                    'STOPONERROR
                    msg = "YES,NO"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        interpret_aqtcomm_options = "STOPONERROR" & yesnomsg
                        Exit Function
                    End If
                    batch_stoponerror = (ca_num = 1)
                Case 3
                    'DEBUG
                    msg = "YES,NO"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        interpret_aqtcomm_options = "DEBUG" & yesnomsg
                        Exit Function
                    End If
                    dbug = (ca_num = 1)

                    'update 073 clarifies that debug info will be written into a file when turned on in the middle of a script
                    If dbug And batchmode Then batch_message("Debug information will be written to " & dbugfile, "")


                    ' init_dbug runs only when debugging is switched on. dbenv.SetDebug gets the
                    ' new state in both cases, so DEBUG=NO also turns it off there.
                    If dbug Then init_dbug()

                    dbenv.SetDebug(dbug, dbugfile)
                Case 4
                    'LOBDIR

                    If direxists(parmvalue(cnum)) = False Then
                        interpret_aqtcomm_options = "Directory " & parmvalue(cnum) & " does not exist"
                        Exit Function
                    End If

                    lobfiledir = parmvalue(cnum)
                ' UR=YES is ignored when db.txn_option is even. Example: txn_option 4 gives 4 Mod
                ' 2 = 0, so the note is returned, whereas 5 passes on. UR=NO skips this test.
                Case 5
                    'UNCOMMITTED READ
                    msg = "YES,NO"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        interpret_aqtcomm_options = "UR" & yesnomsg
                        Exit Function
                    End If
                    uncom_read = (ca_num = 1)
                    If db Is Nothing Then
                        interpret_aqtcomm_options = "Error: no database connection"
                        Exit Function
                    End If

                    If (uncom_read And (db.txn_option Mod 2 = 0)) Then
                        interpret_aqtcomm_options = "Note: your database does not support Uncommitted Read. This setting will be ignored"
                        Exit Function
                    End If
                    ' Each of these notes exits the function with non-empty text, so
                    ' interpret_aqtcomm reports it with the "***ERROR: " prefix.
                    If db.dbobj.InTransaction Then
                        interpret_aqtcomm_options = "Note: you cannot change the Isolation Level while in Transaction Mode"
                        Exit Function
                    End If
                    ' A non-empty result from db_isolation means the change failed; the global
                    ' errmsg is appended and opt.uncommitted_read is left as it was.
                    If Len(db_isolation(db, uncom_read)) > 0 Then
                        res = "Note: error changing Isolation level. Setting will not be changed" & vbCrLf & errmsg
                    Else
                        opt.uncommitted_read.value = uncom_read
                    End If

                Case 6
                    'DATEFORMAT
                    s_value = parmvalue(cnum)
                    ' InStr is case-sensitive here, so the format must contain lower-case yyyy, mm
                    ' and dd; "YYYY-MM-DD" is rejected with a message box and no returned error.
                    If InStr(s_value, "yyyy") = 0 Or InStr(s_value, "mm") = 0 Or InStr(s_value, "dd") = 0 Then
                        MsgBox("Date format must have: yyyy, mm (or mmm) and dd")
                    Else
                        opt.date_format.value = s_value
                        ' "mmm" is replaced before "mm" so month names survive. Example:
                        ' "dd-mmm-yyyy" becomes "dd-MMM-yyyy", and the second Replace finds no
                        ' lower-case "mm"; "yyyy-mm-dd" becomes "yyyy-MM-dd".
                        opt.date_format.value = Replace(opt.date_format.value, "mmm", "MMM")
                        opt.date_format.value = Replace(opt.date_format.value, "mm", "MM")
                    End If
                    ' The per-database copy is refreshed for every open database, even when the
                    ' new format was rejected and the global value is unchanged.
                    For Each dbs As AQTDatabase In Databases.Databases
                        dbs.aqtopt.date_format = opt.date_format(dbs)
                    Next

                Case 7
                    'TIMEFORMAT
                    s_value = parmvalue(cnum)
                    ' Same case-sensitive check as for dates, but the time format is stored
                    ' without conversion.
                    If InStr(s_value, "hh") = 0 Or InStr(s_value, "nn") = 0 Or InStr(s_value, "ss") = 0 Then
                        MsgBox("Time format must have: hh, nn and ss")
                    Else
                        opt.time_format.value = s_value
                    End If
                    For Each dbs As AQTDatabase In Databases.Databases
                        dbs.aqtopt.time_format = opt.time_format(dbs)
                    Next

                Case 8
                    'SETEXITCODE
                    msg = "YES,NO"
                    ca_num = find_parm(msg, parmvalue(cnum))
                    If ca_num = 0 Then
                        interpret_aqtcomm_options = "SETEXITCODE" & yesnomsg
                        Exit Function
                    End If
                    batch_setexitcode = (ca_num = 1)

                Case 9
                    'set maxrows parameter
                    If IsNumeric(parmvalue(cnum)) Then
                        ' A non-numeric value is silently ignored. Val then CInt rounds to even,
                        ' so "2.5" gives 2 and "3.5" gives 4, while a value beyond Integer range
                        ' ends in bad_end.
                        i_value = CInt(Val(parmvalue(cnum)))
                        opt.maxrows.value = i_value
                    End If

                Case 0
                    ' generic options
                    If cnum > 0 Then
                        option_obj = opt.get_option_from_name((parm_name(cnum)))
                        If Not option_obj Is Nothing Then
                            If option_obj.locked Then
                                res = "Option is Locked and cannot be changed"
                            Else
                                ' Only number, string, boolean and color are handled. An option of
                                ' any other type is left unchanged and no error is returned.
                                Select Case option_obj.OptionType
                                    Case "number"
                                        If IsNumeric(parmvalue(cnum)) Then
                                            option_obj.valueS = Val(parmvalue(cnum))
                                        Else
                                            res = "Value not numeric"
                                        End If
                                    Case "string"
                                        option_obj.valueS = parmvalue(cnum)
                                        ' Changing the option named like opt.DebugFileName also
                                        ' calls set_debug_file, so the new file name takes effect
                                        ' immediately.
                                        If option_obj.name = opt.DebugFileName.name Then
                                            set_debug_file()
                                        End If

                                    Case "boolean"
                                        msg = "YES,NO"
                                        ca_num = find_parm(msg, parmvalue(cnum))
                                        If ca_num = 0 Then
                                            interpret_aqtcomm_options = parm_name(cnum) & yesnomsg
                                            Exit Function
                                        End If
                                        ' Boolean options are stored as "y" or "n"; YES is
                                        ' position 1.
                                        option_obj.valueS = If(ca_num = 1, "y", "n")
                                    Case "color"
                                        res = "This type of option cannot be set"

                                End Select
                            End If
                        Else
                            res = "Unknown option """ & parm_name(cnum) & """"
                        End If
                    End If

            End Select
            ' The first error ends processing, and options from earlier parameters on the same
            ' line stay applied.
            If res <> "" Then interpret_aqtcomm_options = res : Exit Function
        Next cnum

        interpret_aqtcomm_options = res

        Exit Function

bad_end:
        interpret_aqtcomm_options = "Processing error: " & Err.Description

    End Function

#End Region

End Module
