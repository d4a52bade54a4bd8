''' <summary>
''' Holds the settings for loading many tables at once into one target database and schema, taking
''' them from tables of another database, from delimited files in a directory, or from worksheets of
''' an Excel workbook. ToString and FromString turn these settings into, and back out of, one "--aqt
''' loadmult" option line; only values that differ from the defaults set by SetDefaults are written.
''' SetDatabases turns the database names into signed-on database objects, which GetTargetColl and
''' GetSourceColl then use to list tables, while GetFilesInDirectory and GetWorksheetsInExcelFile
''' list file and worksheet sources. During a run InitializeReport comes first, because it creates
''' the report directory and removes any earlier report; ReportBeforeLoad, ReportAfterLoad and
''' ReportComplete then add their text to that same file.
''' </summary>
Friend Class AQTLoadOptionsMult
    Inherits AQTMultObjects
    ''' <summary>
    ''' Built once, when the instance is created, from the current default directory option.
    ''' ToString compares report_filename against this value, so the default report name is never
    ''' written to the option line.
    ''' </summary>
    Dim default_report_filename As String = opt.defdir.value & "\load\loadmult.txt"
    Public dbname As String 'OK to load all tables to this database
    Public source_dbname As String 'if loading from another database
    Public db As AQTDatabase
    Public source_db As AQTDatabase
    Public schema As String
    Public source_schema As String
    Public loadopts As String
    ''' <summary>
    ''' Decides which source fields ToString writes and which details InitializeReport and
    ''' ReportBeforeLoad show. InitializeReport and ReportBeforeLoad treat any value other than T or
    ''' F as Excel.
    ''' </summary>
    Public source_type As String   'T=Table  F=File  X=Excel
    Public directory As String 'if loading from files
    Public filetype As String 'e.g. csv, tab
    Public delim As String 'usually , or tab
    Public excel_filename As String
    Public first_line_has_colnames As Boolean
    Public create_table_mode As Boolean  'create new table if it doesn't exist
    ''' <summary>
    ''' 1 is the default and is left out of ToString. FromString sets it to 0 when the showrpt value
    ''' is not numeric.
    ''' </summary>
    Public show_report_file As Short

    Public Sub New()
        actiontype = "Load"
        SetDefaults()
    End Sub

    ''' <summary>
    ''' FromString calls this before parsing, so any key missing from an option line falls back to
    ''' the value set here. That is what lets ToString leave default values out.
    ''' </summary>
    Public Sub SetDefaults()
        dbname = ""
        source_dbname = ""
        db = Nothing
        source_db = Nothing
        schema = ""
        source_schema = ""
        filter = ""
        match_tables = default_match_tables
        include_tables = Nothing
        exclude_tables = Nothing
        report_filename = default_report_filename
        loadopts = ""
        source_type = "T"
        directory = opt.querydir.value
        filetype = "csv"
        delim = ","
        excel_filename = ""
        first_line_has_colnames = True
        create_table_mode = False
        show_report_file = 1
    End Sub

    Public Overrides Function ToString() As String
        Dim s As String
        If True Then
            s = "--aqt loadmult"
            s = s & ",dbs=" & dbname
            If schema <> "" Then s = s & ",schema=" & schema
            s = s & ",source_type=" & source_type
            Select Case source_type
                Case "T"
                    s = s & ",source_dbs=" & source_dbname
                    If source_schema <> "" Then s = s & ",source_schema=" & source_schema
                Case "F"
                    s = s & ",dir=" & Chr(34) & directory & Chr(34)
                    s = s & ",filetype=" & filetype
                    ' The delimiter is encoded so that a tab or a comma can sit inside the
                    ' comma-separated option line; FromString decodes it with batch_delim_decode.
                    s = s & ",delim=" & batch_delim_encode(delim)
                Case "X"
                    s = s & ",xlfile=" & excel_filename
            End Select
            ' Written when no only: FromString takes a missing colnames as yes for files and worksheets.
            If source_type <> "T" And Not first_line_has_colnames Then s = s & ",colnames=no"
            ' "Filter objects" is treated like an empty filter, both here and in InitializeReport.
            If filter <> "" And filter <> "Filter objects" Then s = s & ",filter=" & filter
            If report_filename <> default_report_filename Then
                s = s & ",reportfile=" & report_filename
            End If
            If show_report_file <> 1 Then
                s = s & ",showrpt=" & show_report_file
            End If
            If match_tables <> default_match_tables Then
                s = s & ",match=" & Chr(34) & match_tables & Chr(34)
            End If
            If include_tables IsNot Nothing Then
                s = s & ",include=" & "(" & collection_tostring(include_tables) & ")"
            End If
            If exclude_tables IsNot Nothing Then
                s = s & ",exclude=" & "(" & collection_tostring(exclude_tables) & ")"
            End If
            If create_table_mode Then s = s & ",createmode=yes"
            If loadopts <> "" Then
                s = s & ",loadoptions=(" & loadopts & ")"
            End If
            Return s
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string on success. Otherwise it returns a message: the prefix check, or the
    ''' last unknown key seen. Parsing does not stop at an unknown key, so only the last one is
    ''' named.
    ''' </summary>
    Public Function FromString(ByVal OptionString As String) As String
        On Error GoTo err1
        Dim sts As String
        Dim part, sx, key, value As String
        Dim coll As Collection

        key = ""
        value = ""
        sts = ""

        If Left(OptionString, 14) = "--aqt loadmult" Then
            ' Skips the 14-character prefix and the separator after it. For example, "--aqt
            ' loadmult,dbs=PROD" becomes "dbs=PROD".
            OptionString = Mid(OptionString, 16)
        Else
            Return "Not an AQT loadmult spec"
        End If

        SetDefaults()

        sx = OptionString

        ' Commas inside the bracketed include, exclude and loadoptions lists do not split the line.
        coll = splitup_line_coll(sx, ",", True, True, True)

        For Each part In coll
            split_two(part, "=", key, value)
            ' Removes every double quote, which strips the quotes ToString puts around dir and
            ' match. A value therefore cannot keep a quote character of its own.
            value = removechar(value, Chr(34))
            Select Case key
                Case "dbs"
                    dbname = value
                Case "source_dbs"
                    source_dbname = value
                Case "schema"
                    schema = value
                Case "source_type"
                    source_type = value
                Case "source_schema"
                    source_schema = value
                Case "dir"
                    directory = value
                Case "filetype"
                    filetype = value
                Case "delim"
                    delim = batch_delim_decode(value)
                Case "xlfile"
                    excel_filename = value
                Case "colnames"
                    first_line_has_colnames = is_yes(value)
                Case "filter"
                    filter = value
                Case "match"
                    match_tables = value
                Case "include"
                    include_tables = New Collection
                    ' The bracketed list written by ToString has its brackets removed, and its
                    ' items are split on commas into the collection.
                    include_tables = splitup_line_coll( _
                        removebrak(value), ",", True, True, False, "")
                Case "exclude"
                    exclude_tables = New Collection
                    exclude_tables = splitup_line_coll( _
                        removebrak(value), ",", True, True, False, "")
                Case "loadoptions"
                    loadopts = removebrak(value)
                Case "reportfile"
                    report_filename = value
                Case "createmode"
                    create_table_mode = is_yes(value)
                Case "showrpt"
                    ' CShort can still fail on a numeric value that is out of range; that jumps to
                    ' err1.
                    If IsNumeric(value) Then
                        show_report_file = CShort(value)
                    Else
                        show_report_file = 0
                    End If
                Case Else
                    sts = "Unknown parameter: " & key
            End Select
        Next

        Return sts
' Reached on any runtime error during parsing. Fields already parsed keep their new values, and
' the rest keep their defaults.
err1:
        err_msg_simple("AQTLoadOptionsMult.FromString", Err.Description, OptionString)
        Return sts
    End Function

    ''' <summary>
    ''' An empty name sets the matching database to Nothing without an error. When both named
    ''' databases are missing, the message names both, as in "You are not signed onto database A or
    ''' database B".
    ''' </summary>
    Friend Function SetDatabases() As String
        Dim sts, err_msg As String
        err_msg = "You are not signed onto database "
        sts = ""
        If dbname <> "" Then
            db = Databases.GetDBWithName(dbname)
            If db Is Nothing Then
                sts = err_msg & dbname
            End If
        Else
            db = Nothing
        End If
        If source_dbname <> "" Then
            source_db = Databases.GetDBWithName(source_dbname)
            If source_db Is Nothing Then
                If sts <> "" Then
                    sts = sts & " or database " & source_dbname
                Else
                    sts = err_msg & source_dbname
                End If
            End If
        Else
            source_db = Nothing
        End If
        Return sts
    End Function

    ''' <summary>
    ''' Must run before the other Report functions. It makes sure the report's directory exists,
    ''' deletes any old report, and then writes a header listing the settings. It returns
    ''' save_file's result, which callers treat as an error message when it is not empty.
    ''' </summary>
    Public Function InitializeReport() As String
        Dim s As String
        Dim source_text As String
        s = ""
        Try
            Create_Dir_If_Doesnt_Exist(file_dir(report_filename), True)
            DeleteFile(report_filename)
            s = "Load Multiple Tables run at " & Now & vbCrLf
            s = s & "dbname=" & dbname & vbCrLf
            s = s & "schema=" & schema & vbCrLf
            Select Case source_type
                Case "T"
                    source_text = "table"
                Case "F"
                    source_text = "file"
                ' Any source type other than T or F is labelled as an Excel workbook. The detail
                ' lines below are written only for the exact value "X".
                Case Else
                    source_text = "Excel workbook"
            End Select
            s = s & "load from=" & source_text & vbCrLf
            Select Case source_type
                Case "T"
                    s = s & "source_dbname=" & source_dbname & vbCrLf
                    s = s & "source_schema=" & source_schema & vbCrLf
                Case "F"
                    s = s & "directory=" & directory & vbCrLf
                    s = s & "file type=" & filetype & vbCrLf
                Case "X"
                    s = s & "Excel workbook=" & excel_filename & vbCrLf
            End Select
            If filter <> "" And filter <> "Filter objects" Then
                s = s & "filter=" & filter & vbCrLf
            End If
            ' Unlike ToString, this writes match_tables whenever it is not empty, even when it
            ' equals the default.
            If match_tables <> "" Then
                s = s & "match_tab=" & match_tables & vbCrLf
            End If
            If include_tables IsNot Nothing Then
                s = s & "include=" & collection_tostring(include_tables) & vbCrLf
            End If
            If exclude_tables IsNot Nothing Then
                s = s & "exclude=" & collection_tostring(exclude_tables) & vbCrLf
            End If
            Return save_file(report_filename, s, True)
        Catch ex As Exception
            Return "Processing error writing the report file " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds a line such as "Loading table T1 from file a.csv", shows it on the status label when
    ''' one is passed, and adds it to the report.
    ''' </summary>
    Friend Function ReportBeforeLoad(ByVal loadopt As AQTLoadOptions, _
      ByVal stat As ToolStripStatusLabel) As String
        Try
            Dim s1, s2 As String
            Select Case source_type
                Case "T"
                    s2 = "table " & loadopt.source_tname
                Case "F"
                    s2 = "file " & loadopt.filename
                Case Else
                    s2 = "worksheet " & loadopt.filename & _
                    "(" & loadopt.sheetname & ")"
            End Select
            s1 = "Loading table " & loadopt.Tname & " from " & s2
            If stat IsNot Nothing Then
                stat.Text = s1
            End If
            Return save_file(report_filename, s1, True)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Writes the load result. If the single load wrote report rows, it adds a line pointing to
    ''' that load's own report file. It then writes an empty entry to separate loads. Each step runs
    ''' only when the step before returned an empty message.
    ''' </summary>
    Friend Function ReportAfterLoad(ByVal loadopt As AQTLoadOptions, _
      ByVal result As String) As String
        Try
            Dim errmsg, s As String
            errmsg = save_file(report_filename, result, True)
            If errmsg = "" And loadopt.report_rows_written <> 0 Then
                s = "Information has been written to " & _
                    loadopt.actual_reportfile
                errmsg = save_file(report_filename, s, True)
            End If
            If errmsg = "" Then
                errmsg = save_file(report_filename, "", True)
            End If
            Return errmsg
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Writes the closing summary. errmsg is set to the summary only when some loads had errors or
    ''' were aborted; otherwise it stays empty. The aborted count comes before the error count, for
    ''' example "Completed after loading ... . 2 loads aborted. 1 load had errors", with the counts
    ''' worded by format_word.
    ''' </summary>
    Friend Function ReportComplete(ByVal numloads As Integer, _
        ByVal tablesloadedwitherr As Integer, _
        ByVal tablesaborted As Integer, _
        ByVal stat As ToolStripStatusLabel, _
        ByRef errmsg As String) As String
        Try
            Dim numloads_err, numloads_abortmsg, s As String
            errmsg = ""
            If tablesloadedwitherr > 0 Then
                numloads_err = ". " & _
                    format_word("load", tablesloadedwitherr).ToLower & _
                     " had errors"
            Else
                numloads_err = ""
            End If
            If tablesaborted > 0 Then
                numloads_abortmsg = ". " & _
                    format_word("load", tablesaborted).ToLower & _
                     " aborted"
            Else
                numloads_abortmsg = ""
            End If
            s = "Completed after loading " & _
                format_word("table", numloads).ToLower
            ' When both counts are zero, the summary ends with the all-successful sentence
            ' instead.
            If numloads_err <> "" Or numloads_abortmsg <> "" Then
                s = s & numloads_abortmsg & numloads_err
                errmsg = s
            Else
                s = s & ". All tables loaded successfully"
            End If
            If stat IsNot Nothing Then
                stat.Text = s
            End If
            Return save_file(report_filename, s, True)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Lists tables in the target database and schema. db must be set first by SetDatabases; the
    ''' fourth argument is always True here.
    ''' </summary>
    Public Function GetTargetColl(Optional refresh As Boolean = False) As Collection
        GetTargetColl = GetTableCollection2(db, schema, refresh, True)
    End Function

    Public Function GetSourceColl(Optional refresh As Boolean = False) As Collection
        ' Lists tables of the source database and schema. The fourth argument comes from the
        ' shared load_options_mult instance, not from this object's create_table_mode field.
        GetSourceColl = GetTableCollection2(source_db, _
            source_schema, refresh, _
            load_options_mult.create_table_mode)
    End Function

    ''' <summary>
    ''' Returns the file names found in directory that have the chosen file type. If any exception
    ''' occurs, it returns whatever was collected before it, which may be an empty collection.
    ''' </summary>
    Public Function GetFilesInDirectory() As Collection
        Dim files, s1 As Collection
        Dim f, s2 As String
        files = New Collection
        Try
            s1 = GetFilesInDir(directory, "*." & filetype)
            For Each f In s1
                ' Keeps only files whose extension matches filetype exactly, ignoring case,
                ' whatever the wildcard search returned.
                If file_ext(f).ToLower = filetype.ToLower Then
                    s2 = file_fname(f)
                    files.Add(file_name(s2))
                End If
            Next
        Catch ex As Exception
        End Try
        Return files
    End Function

    ''' <summary>
    ''' Returns the worksheet names of excel_filename. If the workbook cannot be opened, or listing
    ''' its sheets fails, it returns an empty collection; the failure is traced only when dbug is
    ''' set.
    ''' </summary>
    Public Function GetWorksheetsInExcelFile(ByVal statmsg As ToolStripStatusLabel) As Collection
        Dim workbook As Syncfusion.XlsIO.IWorkbook = Nothing
        Try
            Dim excelengine As New Syncfusion.XlsIO.ExcelEngine
            workbook = excel_open_workbook(excel_filename, excelengine.Excel, workbook, _
                errmsg, xa, statmsg, False)
            ' errmsg and xa are not declared in this function; excel_open_workbook fills errmsg,
            ' and that value is checked here.
            If errmsg = "" And workbook IsNot Nothing Then
                GetWorksheetsInExcelFile = excel_get_sheets_in_workbook(workbook)
            Else
                If dbug Then mod_trace( _
                    "AQTLoadMult>GetWorksheets1", errmsg)
                GetWorksheetsInExcelFile = New Collection
            End If
        Catch ex As Exception
            If dbug Then mod_trace( _
                    "AQTLoadMult>GetWorksheets2", ex.Message)
            GetWorksheetsInExcelFile = New Collection
        End Try
        ' Kept apart from the main Try, so the workbook is closed after both success and failure.
        ' Any error raised while closing is ignored.
        Try
            If workbook IsNot Nothing Then
                workbook.Close()
            End If
        Catch ex As Exception
        End Try
    End Function
End Class
