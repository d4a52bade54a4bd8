''' <summary>
''' Holds the settings for comparing many tables between two databases, converts them to and from a
''' one-line "--aqt datacompmult" option string, and writes the running report for such a compare.
''' The constructor calls SetDefaults, and FromString calls it again before parsing, so an option
''' string only needs the values that differ from the defaults; ToString leaves out values still at
''' their defaults for the same reason. During a run, InitializeReport deletes report_filename and
''' writes the header, the other Report methods pass further lines to save_file for the same file,
''' and ReportComplete writes the totals. SetDatabases looks up dbname1 and dbname2 among the
''' signed-on databases and returns a message naming any it cannot find.
''' </summary>
Class AQTCompOptionsM
    Inherits AQTMultObjects ' has items table_list, filter, report_filename, match_tables

    Public dbname1 As String   ' must be named the same as in AQTDBCompOptions (used in Analyze)
    Public dbname2 As String
    Public dbs1 As AQTDatabase
    Public dbs2 As AQTDatabase
    Public schema1 As String
    Public schema2 As String
    Public compopts As String ' string of quoted options
    ''' <summary>
    ''' ToString compares report_filename against this default and writes reportfile= only when they
    ''' differ; the runscript log default works the same way.
    ''' </summary>
    Private default_report_filename As String
    Private default_script_logfile As String

    ''' <summary>
    ''' Short flags converted with set_ynprompt and get_ynprompt; 0 means off, and for
    ''' run_script_file the value 1 is not run in batchmode (see InitializeReport).
    ''' </summary>
    Public show_rpt_file As Short
    Public show_script_file As Short
    Public run_script_file As Short
    Public run_script_stoponerror As Boolean
    Public run_script_logfile As String   ' filename of script log file
    Public run_script_onlylogerrors As Boolean
    Public have_run_script As Boolean ' flags whether we have run the script for global options

    Sub New()
        MyBase.new()
        ' The defaults live in the compare subfolder of querydir and are fixed when the object is
        ' built, so a later change to querydir does not move them for an existing object.
        Dim sd As String = opt.querydir.value + "\compare\"
        default_report_filename = sd + "compmult.txt"
        default_script_logfile = sd + "datacomp_runlog.txt"

        actiontype = "Compare"
        ' Must come after the two default paths are set, because SetDefaults copies them into
        ' report_filename and run_script_logfile.
        SetDefaults()
    End Sub

    Sub SetDefaults()
        ' this replicates the main program settings
        dbname1 = ""
        dbname2 = ""
        dbs1 = Nothing
        dbs2 = Nothing
        schema1 = ""
        schema2 = ""
        filter = ""
        report_filename = default_report_filename
        compopts = ""
        show_rpt_file = 1
        show_script_file = 0
        run_script_file = 0
        have_run_script = False
        run_script_stoponerror = True
        run_script_logfile = default_script_logfile
        run_script_onlylogerrors = True
    End Sub

    Public Overrides Function ToString() As String
        ' code needs to match that in FromString
        Dim s As String

        ' dbs1 and dbs2 are always written, even when empty; with dbname1 "A", dbname2 "B" and
        ' everything else at defaults the result is "--aqt datacompmult,dbs1=A,dbs2=B".
        s = "--aqt datacompmult"
        s &= ",dbs1=" & dbname1
        If schema1 <> "" Then s &= ",schema1=" & schema1
        s &= ",dbs2=" & dbname2
        If schema2 <> "" Then s &= ",schema2=" & schema2

        ' "Filter objects" is treated like an empty filter and is not written.
        If filter <> "" And filter <> "Filter objects" Then s &= ",filter=" & filter
        If report_filename <> default_report_filename Then s &= ",reportfile=" & report_filename

        ' The empty Then branch means nothing is written while match_tables still equals its
        ' default.
        If match_tables = default_match_tables Then
        Else
            s &= ",match=""" & match_tables & """"
        End If
        ' A collection that exists but is empty still produces "include=()" or "exclude=()".
        If Not include_tables Is Nothing Then
            s &= ",include=(" & collection_tostring(include_tables, ",", , , ) & ")"
        End If
        If Not exclude_tables Is Nothing Then
            s &= ",exclude=(" & collection_tostring(exclude_tables, ",", , , ) & ")"
        End If

        If compopts <> "" Then s &= ",compoptions=(" & compopts & ")"
        If show_rpt_file <> 1 Then s &= ",showrpt=" & set_ynprompt(show_rpt_file)
        If show_script_file <> 0 Then s &= ",showscript=" & set_ynprompt(show_script_file)
        ' The three runscript sub-options are written only when runscript is on, so they are
        ' dropped from the string whenever run_script_file is 0.
        If run_script_file <> 0 Then
            s &= ",runscript=" & set_ynprompt(run_script_file)
            If Not run_script_stoponerror Then s &= ",runscript_stoponerror=n"
            If run_script_logfile <> default_script_logfile Then s &= ",runscript_logfile=" & enquote(run_script_logfile)
            If Not run_script_onlylogerrors Then s &= ",runscript_onlylogerrors=n"
        End If
        Return s
    End Function

    ' this only changes the one value and does not (cannot) reset to the default
    Public Function FromString(ByVal OptionString As String) As String
        ' options are assumed to be for multiple table compare
        Dim errmsg As String

        Dim coll As Collection ' items in on string
        Dim item As String
        Dim name As String = "" ' the key name
        Dim value As String = ""

        On Error GoTo err1

        FromString = ""
        ' The prefix is 18 characters; Mid from position 20 also skips the comma after it, so
        ' "--aqt datacompmult,dbs1=A" becomes "dbs1=A".
        If Left(OptionString, 18) = "--aqt datacompmult" Then
            OptionString = Mid(OptionString, 20)
        Else
            ' A non-empty return is an error message; an empty return means the string was
            ' accepted.
            Return "Not an AQT compmult spec"
        End If

        ' initialize the values to the "default" settings. This should match the main default settings
        SetDefaults()

        coll = splitup_line_coll(OptionString, ",", True, True, True)
        For Each item In coll
            ' if fails to split into two, returns whole line in token1
            split_two(item, "=", name, value, True)
            ' All double quotes are removed from every value, so quoted values such as the
            ' enquoted runscript log file arrive bare.
            value = removechar(value, """")
            ' remember to add expanded lower case version in case mixed case in the option spec
            Select Case name
                Case "dbs1"
                    dbname1 = value
                Case "dbs2"
                    dbname2 = value
                Case "schema1"
                    schema1 = value
                Case "schema2"
                    schema2 = value
                Case "filter"
                    filter = value
                Case "match"
                    match_tables = value  ' do not remove quotes (done later)
                Case "include"
                    ' This new collection is replaced straight away by the result of
                    ' splitup_line_coll.
                    include_tables = New Collection
                    With Me ' so don't clger up namespace
                        ' removebrak strips the parentheses that ToString puts around the list
                        ' before it is split on commas.
                        .include_tables = splitup_line_coll(removebrak(value), ",", True, True, False)
                    End With
                Case "exclude"
                    exclude_tables = New Collection
                    With Me ' so don't clger up namespace
                        .exclude_tables = splitup_line_coll(removebrak(value), ",", True, True, False)
                    End With
                Case "compoptions"
                    ' The parentheses written around compoptions by ToString are stripped here as
                    ' well.
                    compopts = removebrak(value)
                Case "reportfile"
                    report_filename = value
                Case "showrpt"
                    show_rpt_file = get_ynprompt(value)
                Case "showscript"
                    show_script_file = get_ynprompt(value)
                Case "runscript"
                    run_script_file = get_ynprompt(value)
                Case "runscript_stoponerror"
                    run_script_stoponerror = is_yes(value)
                Case "runscript_logfile"
                    run_script_logfile = value
                Case "runscript_onlylogerrors"
                    run_script_onlylogerrors = is_yes(value)
                Case Else
                    ' An unknown key does not stop the loop; later items are still applied, and
                    ' only the last unknown name is reported.
                    FromString = "Unknown parameter: " + name
            End Select
        Next
        Exit Function

' On a runtime error the message is shown through err_msg_simple and the function returns whatever
' FromString held at that point, which may still be empty.
err1:
        errmsg = "AQTCompOptionsM.FromString"
        err_msg_simple(errmsg, Err.Description, OptionString)
        Exit Function
    End Function

    ' initialize the report
    Public Function InitializeReport(ByVal compopts As datacomp_options_type) As String
        Dim s As String
        Dim t As String
        Dim resync As String
        Dim gen_comment As String

        ' s stays empty unless save_file returns text or an exception is caught, and that text is
        ' returned to the caller.
        s = ""
        Try
            ' Deleting first makes this run's report start fresh; every later Report method writes
            ' into this same file.
            DeleteFile(report_filename)

            t = "Compare Multiple Tables run at " & Now & vbCrLf
            t &= "Compare db=" & dbname1 & IIf(schema1 <> "", " schema=" & schema1, "") & vbCrLf
            t &= "To      db=" & dbname2 & IIf(schema2 <> "", " schema=" & schema2, "") & vbCrLf
            t &= vbCrLf
            gen_comment = " (each compare will have a different file)"
            ' A "<" in the per-table report name marks a name built for each compare, so the note
            ' about separate files is added.
            t &= "Compare Report file name=" & compopts.report_filename & IIf(compopts.report_filename.Contains("<"), gen_comment, "") & vbCrLf

            resync = CompareResyncDesc(compopts.gen_sql_flag, schema1, schema2, dbname1, dbname2)
            If resync = "" Then resync = "None"
            t &= "Generate resync script=" & resync & vbCrLf

            t &= "Resync script file name=" & compopts.gen_filename(0) & IIf(compopts.IsSingleScriptFile, "", gen_comment) & vbCrLf
            Dim s2 As String = ""
            If compopts.gen_updates Then s2 = concat(s2, "update", ", ")
            If compopts.gen_inserts Then s2 = concat(s2, "insert", ", ")
            If compopts.gen_deletes Then s2 = concat(s2, "delete", ", ")
            t &= "Script statements=" & s2 & vbCrLf
            If compopts.gen_updates_as_delete_insert Then t &= "Updates will be genned as deletes/inserts" & vbCrLf
            ' will_run decides whether the log settings are listed; run_script_file of 1 in
            ' batchmode is not actually run.
            Dim will_run As Boolean = (run_script_file > 0)
            ' it is not actually run if in batchmode 
            If batchmode And run_script_file = 1 Then will_run = False
            resync = set_ynprompt(run_script_file, True)
            If run_script_file = 1 And batchmode Then will_run = False
            ' A resync spread over several files is never run, and the yes/no text is replaced by
            ' the explanation.
            If run_script_file > 0 And Not compopts.IsSingleScriptFile Then
                resync = " will not be run as not using a single script file"
                will_run = False
            End If
            t &= "Run resync script: " & resync & vbCrLf
            If will_run Then
                t &= "Stop script on error: " & set_yn(run_script_stoponerror) & vbCrLf
                t &= "Script log file: " & run_script_logfile & vbCrLf
                t &= "Write to log file: " & If(run_script_onlylogerrors, "only errors", "every statement") & vbCrLf
            End If

            t &= vbCrLf
            ' resync is reused here to hold the filter text, with "Filter objects" again counted
            ' as no filter.
            resync = filter
            If resync = "Filter objects" Then resync = ""
            If resync <> "" Then t &= "filter=" & resync & vbCrLf
            If match_tables <> "" Then t &= "match_tab=" & match_tables & vbCrLf
            If Not include_tables Is Nothing Then t &= "include=" & collection_tostring(include_tables, ",") & vbCrLf
            If Not exclude_tables Is Nothing Then t &= "exclude=" & collection_tostring(exclude_tables, ",") & vbCrLf
            s = save_file(report_filename, t)
        Catch e As Exception
            s = "Processing error writing the report file " & e.Message
        End Try
        Return s
    End Function

    ' small routines to preserve the variable report file name
    Friend Function ReportBeforeCompare(ByVal compopt As datacomp_options_type, ByVal stat As ToolStripStatusLabel) As String
        Dim t As String
        Dim st As String

        Try
            ' table(0) and table(1) are the source and target table names of the compare about to
            ' start; the status label is optional.
            st = "Comparing table " & compopt.table(0) & " to " & compopt.table(1)
            If Not stat Is Nothing Then stat.Text = st
            t = save_file(report_filename, st)
        Catch e As Exception
            t = CStr(e.Message)
        End Try
        Return t
    End Function

    Friend Sub ReportWriteOne(ByVal outline As String)
        ' what if we get an error ?
        Try
            ' Errors are swallowed, so callers of ReportWriteOne and ReportWriteSeparator get no
            ' sign that a line was lost.
            save_file(report_filename, outline)
        Catch e2 As Exception
            ' ignore error, no recovery possible, at least now
        End Try
    End Sub

    Friend Sub ReportWriteSeparator()
        ReportWriteOne(StrDup(60, "-"))
    End Sub

    ' create a report for a single table compare: return text result if cannot write report
    Friend Function ReportComplete(ByVal numcompares As Integer, ByVal tablesok As Integer, ByVal tablescomparedwitherr As Integer,
              ByVal tablesaborted As Integer, ByVal tableswithnopk As Integer, ByVal tableswithdiff As Integer, ByVal num_script_statements As Integer,
              ByRef compare_result As String, ByVal stat As ToolStripStatusLabel, ByVal resync_file As String) As String

        Try
            Dim s As String
            Dim i As Integer
            Dim s1 As String
            Dim msg2 As String
            Dim msg3 As String
            Dim msg4 As String
            Dim msg5 As String

            Const lbl = "compare"
            ' Each message starts with ". " so any that are set join into one sentence list after
            ' the totals.
            If tablescomparedwitherr > 0 Then msg2 = ". " & format_word(lbl, tablescomparedwitherr) & " had errors" Else msg2 = ""
            If tablesaborted > 0 Then msg3 = ". " & format_word(lbl, tablesaborted) & " aborted" Else msg3 = ""
            If tableswithnopk > 0 Then msg4 = ". " & format_word(lbl, tableswithnopk) & " not run as PKs not found" Else msg4 = ""
            If tableswithdiff > 0 Then msg5 = ". " & format_word("table", tableswithdiff) & " different" Else msg5 = ""

            ' Tables skipped for missing primary keys are not counted as compared; with
            ' numcompares 10 and tableswithnopk 2, i is 8.
            i = numcompares - tableswithnopk
            If i = 0 Then
                s = "No tables compared"
            Else
                s = "Completed after comparing " & format_word("table", i) & ". " & format_word("table", tablesok, False) & " same"

                ' Problems are listed in the order differences, aborts, missing keys, errors.
                s1 = msg5 & msg3 & msg4 & msg2
                If s1 <> "" Then
                    s &= s1
                Else
                    ' Reached only when all four problem counters are zero.
                    s &= ". All tables compared successfully"
                End If
            End If

            ' The script count goes on its own line and only when at least one statement was
            ' written.
            If num_script_statements > 0 Then s &= vbCrLf & num_script_statements & " script statements written to " & resync_file

            ' save in the variable also
            compare_result = s

            If Not stat Is Nothing Then stat.Text = s
            Return save_file(report_filename, s)
        Catch e As Exception
            Return CStr(e.Message)
        End Try
    End Function

    ' report some stuff after the compare is complete
    Friend Function ReportAfterCompare(ByVal compopt As datacomp_options_type, ByVal result As String) As String
        Dim s As String
        Dim t As String

        Try
            s = save_file(report_filename, result)
            ' The pointer to the per-compare report is added only when the result line was saved
            ' and rows were written to that report.
            If s = "" And compopt.report_rows_written <> 0 Then
                t = "Information has been written to " & compopt.actual_reportfile
                s = save_file(report_filename, t)
            End If

            ' I need a second save file to ensure that the output file is closed
            If s = "" Then s = save_file(report_filename, "")

            ReportAfterCompare = s
        Catch e As Exception
            Return CStr(e.Message)
        End Try
    End Function

    ' sets values in the object from the dbnames 
    Friend Function SetDatabases() As String
        Dim notfound As String

        notfound = "You are not signed onto database "
        SetDatabases = ""
        ' An empty name clears the matching database object instead of looking it up.
        If dbname1 <> "" Then
            dbs1 = Databases.GetDBWithName(dbname1)
            If dbs1 Is Nothing Then SetDatabases = notfound & dbname1
        Else
            dbs1 = Nothing
        End If

        If dbname2 <> "" Then
            dbs2 = Databases.GetDBWithName(dbname2)
            If dbs2 Is Nothing Then
                ' When both lookups fail the two names are joined into one message; the result
                ' stays empty when every named database is found.
                If SetDatabases <> "" Then
                    SetDatabases = SetDatabases & " or database " & dbname2
                Else
                    SetDatabases = notfound & dbname2
                End If
            End If
        Else
            dbs2 = Nothing
        End If
    End Function

End Class ' class AQTCompOptionsM
