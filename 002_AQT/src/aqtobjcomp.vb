''' <summary>
''' Holds the settings for comparing two database objects or schemas, reads them from a "--aqt
''' objcomp" option string and writes them back to one, and prepares the report and resync output
''' files before a comparison runs. Each two-element array uses index 0 for the first side and index
''' 1 for the second. Every keyword that SaveSettings writes is one that LoadOptions recognises, so
''' a saved string reloads to the same settings. Init_Compare must run before a comparison, because
''' it resets the genned_ counters that Resync_Stats later totals and resolves the actual output
''' file names.
''' </summary>
Class aqtobjcomp
    Public compcols_by_name As Boolean
    Public ignorecase As Boolean
    Public do_report As Boolean
    ''' <summary>
    ''' report_filename_actual is only filled by Init_Compare, from report_filename with the creator
    ''' and table name substituted in.
    ''' </summary>
    Public report_filename, report_filename_actual As String
    Public detailed_report As Boolean
    Public report_only_diffs As Boolean
    Public show_report As Boolean
    Public ignore_schema_names As Boolean
    Public gen_resync As Boolean
    Public resync_file As String
    Public resync_file_actual As String
    Public resync_schema1 As Boolean
    Public resync_ddl_opt As ddl_options
    Public resync_create As Boolean
    Public resync_drop As Boolean
    Public resync_delim As String
    ''' <summary>
    ''' Resync_Stats totals only created, drops and alters; genned_redefs is not counted there, and
    ''' genned_failed is reported separately.
    ''' </summary>
    Public genned_created, genned_drops, genned_alters, genned_redefs, genned_failed As Integer
    Public resync_show_file As Short
    Public allow_redefine As Boolean
    Public redefine_retain_name As Boolean
    ''' <summary>
    ''' When both obj entries are non-empty, SaveSettings writes the obj and objid keywords instead
    ''' of the schema, dbname and filter keywords.
    ''' </summary>
    Public obj(1), objid(1) As String
    Public resync_header_written As Boolean
    'temporary objects just for object comparison use, not stored in options file
    Public adm(1) As admobj
    ''' <summary>
    ''' Like adm, these are never written by SaveSettings or set by LoadOptions.
    ''' </summary>
    Public db(1) As AQTDatabase
    Public dbname(1), schema(1), database(1) As String
    Public filt As String
    Public objname As String
    Public options As String
    Public fileappend As Boolean

    Public Sub New()
        Dim x As Short
        For x = 0 To 1
            dbname(x) = ""
            schema(x) = ""
            database(x) = ""
            db(x) = Nothing
            adm(x) = Nothing
            obj(x) = ""
            objid(x) = ""
        Next
        filt = ""
        objname = ""
        options = ""
        compcols_by_name = False
        ignorecase = True
        ' Both default output paths sit in the folder held by opt.defdir.value.
        report_filename = opt.defdir.value & "\compare_report.txt"
        do_report = True
        detailed_report = False
        report_only_diffs = False
        show_report = True
        ignore_schema_names = False
        gen_resync = False
        resync_file = opt.defdir.value & "\object_compare.sql"
        fileappend = False
        resync_schema1 = False
        resync_ddl_opt = New ddl_options

        With resync_ddl_opt
            .appendmode = False
            .delim = ";"
            .gen72 = False
            .gendropddl = False
            .output_type = 0
        End With

        resync_create = False
        resync_drop = False
        resync_delim = ""
        ' SaveSettings writes resyncshow only when this value differs from 1, so the default
        ' round-trips by being omitted.
        resync_show_file = 1
        ' Both default to True, and SaveSettings writes them only when they are False.
        allow_redefine = True
        redefine_retain_name = True
    End Sub

    Public Sub LoadOptions(ByVal optionstring As String)
        'load prop values from option string
        'ex:  --aqt objcomp,
        Dim key, value, u As String
        Dim x As Short
        Dim coll As Collection
        Dim object_cmd As String
        ' A runtime error, for example a resyncshow value that cannot convert to Short, jumps to
        ' err_handler and abandons the remaining keywords, while those already applied stay set.
        On Error GoTo err_handler
        x = 0
        value = ""
        key = ""
        ' The prefix match is case-sensitive. The +2 skips the prefix plus one separator, so
        ' "--aqt objcomp,dbs1=X" becomes "dbs1=X".
        If Left(optionstring, Len("--aqt objcomp")) = "--aqt objcomp" Then
            ' chop off first part so option string begins with the parameters
            optionstring = Mid(optionstring, Len("--aqt objcomp") + 2)
        Else
            'if dont have the basic command, quit
            Return
        End If
        coll = splitup_line_coll(optionstring, ",", True, True, True)
        For Each object_cmd In coll
            split_two(object_cmd, "=", key, value)
            ' Keys are matched in lower case and several keywords are aliases of one field. If a
            ' key is repeated, the later entry overwrites the earlier one.
            Select Case LCase(key)
                Case "comparecolsbyname", "compcols"
                    compcols_by_name = is_yes(value)
                Case "ignorecase"
                    ignorecase = is_yes(value)
                Case "report"
                    do_report = is_yes(value)
                Case "reportfile", "file"
                    ' An empty value keeps the current report name, whereas resyncfile below
                    ' accepts an empty value as given. LoadOptions strips the quotes that
                    ' SaveSettings puts around file names.
                    If value <> "" Then report_filename = removechar(value, ControlChars.Quote)
                ' Sets the same flag as "report". SaveSettings emits only writereportfile=n,
                ' because True is the default.
                Case "writereportfile"
                    do_report = is_yes(value)
                Case "detailedreport", "detail"
                    detailed_report = is_yes(value)
                Case "onlyshowdiffs", "diffs"
                    report_only_diffs = is_yes(value)
                Case "showrep", "showreportfile"
                    show_report = is_yes(value)
                Case "ignoreschemas"
                    ignore_schema_names = is_yes(value)
                Case "genresync"
                    gen_resync = is_yes(value)
                Case "resyncfile"
                    resync_file = removechar(value, ControlChars.Quote)
                Case "resync1"
                    resync_schema1 = is_yes(value)
                Case "resynccreate"
                    resync_create = is_yes(value)
                Case "resyncdrop"
                    resync_drop = is_yes(value)
                Case "resyncshow"
                    ' The text is converted implicitly to Short, and a non-numeric value raises an
                    ' error that goes to err_handler.
                    resync_show_file = value
                Case "dbs1"
                    dbname(0) = value
                Case "dbs2"
                    dbname(1) = value
                Case "schema1"
                    schema(0) = value
                Case "schema2"
                    schema(1) = value
                Case "objname"
                    objname = value
                Case "filter"
                    filt = value
                Case "dbname1"
                    database(0) = value
                Case "dbname2"
                    database(1) = value
                Case "compare"
                    options = removebrak(value)
                Case "reportappend"
                    fileappend = is_yes(value)
                Case "allowredef"
                    allow_redefine = is_yes(value)
                Case "redefretainname"
                    redefine_retain_name = is_yes(value)
                Case "obj1"
                    obj(0) = value
                Case "obj2"
                    obj(1) = value
                Case "objid1"
                    objid(0) = value
                Case "objid2"
                    objid(1) = value
                ' Unknown keywords are ignored silently unless ralmevel is set outside batchmode.
                Case Else
                    'unrecognized keyword
                    If ralmevel And Not batchmode Then MsgBox("LoadOptions unknown option " & key)
            End Select
        Next
        Exit Sub
err_handler:
        err_msg_simple("aqtobjcomp.LoadOptions", Err.Description)
    End Sub

    Public Function SaveSettings(ByVal FullOptions As Boolean) As String
        'generate the option string based on current options settings in this object
        Dim s As String
        s = "--aqt objcomp"
        Dim usename As Boolean
        ' Name mode (usename True) applies when either object entry is empty, and it drives which
        ' keywords follow.
        usename = (obj(0) = "" Or obj(1) = "")
        If FullOptions Then 'add the db,object,and filter details
            s &= ",dbs1=" & dbname(0)
            If usename Then
                s &= ",schema1=" & schema(0)
            Else
                s &= ",obj1=" & obj(0)
                If objid(0) <> "" Then s &= ",objid1=" & objid(0)
            End If
            s &= ",dbs2=" & dbname(1)
            If usename Then
                s &= ",schema2=" & schema(1)
            Else
                s &= ",obj2=" & obj(1)
                If objid(1) <> "" Then s &= ",objid2=" & objid(1)
            End If
            If usename Then
                If database(0) <> "" Then s &= ",dbname1=" & database(0)
                If database(1) <> "" Then s &= ",dbname2=" & database(1)
                If filt <> "" Then s &= ",filter=" & filt
            End If
            ' objname is written in both modes.
            s &= ",objname=" & objname
        End If
        If Not do_report Then s = s & ",writereportfile=n"
        ' The report settings are written whether or not FullOptions is set.
        s = s & ",reportfile=""" & report_filename & """,detailedreport=" & set_yn(detailed_report, True) & ",onlyshowdiffs=" & set_yn(report_only_diffs, True) & ",showreportfile=" & set_yn(show_report, True) & ",reportappend=" & set_yn(fileappend, True) & ",ignorecase=" & set_yn(ignorecase, True) & ",comparecolsbyname=" & set_yn(compcols_by_name, True) & ",ignoreschemas=" & set_yn(ignore_schema_names, True)
        ' Resync keywords are emitted only when gen_resync is True. Otherwise a reload keeps the
        ' constructor defaults, in which gen_resync is False.
        If gen_resync Then
            Dim w As String
            ' resynccreate and resyncdrop are written only in name mode.
            If usename Then 'if comparing at big-object level, show "resynccreate" option
                w = ",resynccreate=" & set_yn(resync_create, True) & ",resyncdrop=" & set_yn(resync_drop, True)
            Else
                w = ""
            End If
            s = s & ",genresync=" & set_yn(gen_resync, True) & ",resyncfile=""" & resync_file & """,resync1=" & set_yn(resync_schema1, True) & w
            s = s & IIf(resync_show_file <> 1, ",resyncshow=" & resync_show_file, "") & IIf(allow_redefine = False, ",allowredef=n", "") & IIf(redefine_retain_name = False, ",redefretainname=n", "")
        End If
        Return s
    End Function

    Public Function check_mandatory() As String
        'verify that required items have been filled in
        Dim x As Short
        ' Returns the message for the first missing item, checking both databases first. An empty
        ' string means that every checked item is present; schema and obj entries are not checked.
        For x = 0 To 1
            If dbname(x) = "" Then Return "Database name not specified"
        Next
        If objname = "" Then Return "Object Name not specified"
        If report_filename = "" Then Return "Report file not specified"
        Return ""
    End Function

    Public Sub Init_Compare(ByVal creator As String, ByVal tname As String)
        genned_created = 0
        genned_drops = 0
        genned_alters = 0
        genned_failed = 0
        genned_redefs = 0
        resync_header_written = False
        ' The actual names are recomputed on every call, so a new creator or table name gets its
        ' own file.
        report_filename_actual = export_replace_parms(report_filename, creator, tname, "", False)
        If do_report Then
            ' Without append mode, the old report is deleted. In append mode, if the file already
            ' has content, a line of 60 dashes is saved first to separate the runs.
            If Not fileappend Then DeleteFile(report_filename_actual) Else If FileSize(report_filename_actual) > 0 Then save_file(report_filename_actual, New String("-"c, 60), True, True, False, False, False, False)
        End If
        resync_file_actual = export_replace_parms(resync_file, creator, tname, "", False)
        If gen_resync Then
            ' The resync file is always deleted when resync is on, so each run starts a fresh
            ' script.
            resync_delim = ";"
            DeleteFile(resync_file_actual)
        End If
    End Sub

    ''' <summary>
    ''' With no declared return type, this returns Object holding the summary string.
    ''' </summary>
    Friend Function Resync_Stats()
        Dim s As String
        ' Example: with 2 created, 1 drop, 3 alters and 1 failed, the message reports 6 statements
        ' and then adds the failure sentence for 1 change.
        Dim genned As Integer = genned_created + genned_drops + genned_alters
        If genned > 0 Or genned_failed > 0 Then
            s = "SQL statements written to resync file: " & genned
            If genned_failed > 0 Then s &= ". SQL for " & format_word("change", genned_failed, False) & " could not be generated."
        Else
            s = "No resync script created"
        End If
        Return s
    End Function
End Class
