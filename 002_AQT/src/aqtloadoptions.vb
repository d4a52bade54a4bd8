''' <summary>
''' Holds every option for one load. SetDefaults gives them their starting values, ToString writes
''' them as one "--aqt load,..." line and FromString reads such a line back. These three must be
''' kept in step with each other.
''' </summary>
Friend Class AQTLoadOptions
    Public dbname As String 'database name
    Public db As AQTDatabase 'either dbname or db is used 

    Public Tname As String        'table name to load into

    Public column_spec As String  'columns to load (should start with a database column
    Public column_spec_types As String 'types associated with the column_spec. Used only to create the table
    Public column_null As String  'nullness associated with the column_spec. Used only to create the table

    Public source_type As String  'F=file, T=table, Q=query, X=excel file, J=json
    Public load_spec As String    'file or table columns to load in
    Public load_spec_names As String 'override for names
    Public load_spec_types As String 'override for types
    Public filename As String     'file to read in or write out

    Public fileheader As Boolean  'y= first row of csv or excel has column names 
    Public sheetname As String    'name of xlsx worksheet
    Public delim As String        'delimiter between fields
    Public sdelim As String       'string delimiter

    'used when source_type=T or Q
    Public source_tname As String 'name of source table
    Public source_dbname As String 'name of source database

    Public startrow As Integer    'row/record number to read start at
    Public numrows As Integer     'number of rows to read
    Public nullifblank As Boolean 'blank values are null
    Public todate As Boolean      'dates are truncated to dates (not datetime) unless they have a time
    Public ignoreblank As Boolean 'If True, blank lines are ignored. Default is False
    Public IgnoreIf As String

    Public create_table As Boolean  'y=create table if it doesn't exist
    Public create_table_prompt As Boolean 'y=prompt for add'l options on create table
    Public tablespace_name As String 'tablespace name to use for create table
    Public database_name As String 'database name to use for create table
    Public drop_table As Boolean 'y=if table already exists and can't be created, drop it and try again (non-recoverable)

    Public dupfile As String      'file to write dup rows to
    Public dup_continue As Boolean 'y=continue after a duplicate record
    Public dup_stopafter As Integer 'stop load after this many duplicate records
    Public dup_commit As Boolean  'commit the successful loads before writing the dups. If False, rollback

    Public errorfile As String    'file to write error rows to
    Public err_continue As Boolean 'y=continue after a load error
    Public err_stopafter As Integer 'stop the load after this many load errors
    Public err_commit As Boolean  'commit the successful loads before writing the errors. If False, rollback

    Public reportfile As String 'name of file to write message log to

    'excel options
    Public xl_start_row As Integer 'starting row to get data from
    Public xl_start_col As Short  'starting col to get data for
    Public xl_end_row As Integer  'end row to get data from
    Public xl_end_col As Short    'end col to get data for

    'load from tab options;
    Public querytext As String    'select statement used to get rows to print

    Public rows_before_commit As Integer 'commit every n rows

    Public preview_mode As Boolean 'flag only use when we're doing a preview

    'table to table load defaults
    Public same_schema_name As Boolean
    Public same_name As Boolean

    Public insert_mode As Boolean 'do an insert based load
    Public gen_script As Boolean  'instead of inserting, print script
    Public delete_contents As Boolean 'flag. If true empty the table before inserting anything else

    Public Mode As Short          'Mode to set session to via AQTDatabase.set_load_mode

    'When inserting data we update the table with this primary key if Update_mode is True
    Public update_pk As String
    Public update_mode As Boolean 'set to true when we're doing an update (not insert), requires update_pk to exist

    Public identity_insert As Boolean 'in MSSQL server load ID columns

    Public xl_use_native As Boolean 'if True, use Excel dataset cell values instead of text cell values
    Public convert_comma_to_dec As Boolean 'if True convert , to . in numbers (format independent numbers)
    Public xl_readonly As Boolean
    Public xl_use_raw_value As Boolean

    'some values that the load operations and excel export routines set;
    Public actual_reportfile As String 'the reportfile actually used
    Public actual_errorfile As String 'actual errorfile
    Public actual_dupfile As String
    Public local_filename As String
    Public DL_reportfile As String
    Public DL_errorfile As String
    Public DL_dupfile As String

    Public report_rows_written As Integer 'actual number of lines written to report file 
    Public error_rows_written As Integer 'actual number of lines written to err file
    Public dup_rows_written As Integer 'actual number of lines written to dup err file
    Public rows_read As Integer   'number of rows actually read
    Public rows_loaded As Integer 'number of rows actually loaded.

    Public default_reportfile As String
    Public default_errorfile As String
    Public default_dupfile As String
    Public reportx As Short
    Private Doing_Load_Mult As Boolean

    Public file_encoding As String 'type of encoding used in the file to load
    Public type_mapping As String 'a string containing pairs of types to map into each other (e.g. "x,DATETIME,y,DATETIME,
    'indicates x and y from this file should both be dataloaded as DATETIME
    Public format_dates As Boolean 'y=dates in tab/excel have their format on export (not just the number or string value
    Public colfunctions As Collection 'list of colfunction_type instances
    Public create_scan_rows As Integer 'rows to scan to find column types to create or modify table data types
    Public fixed_format As Boolean 'if true the file is a fixed format file.
    Public fixed_format_control_file As String 'location of control file
    Public fixed_format_style As String 'O=Oracle
    Public fixed_format_positions As Collection 'list of AQTLoadFixedFormatPositions objects (each has fix pos info for column i)
    Public use_bulk_insert As Boolean  'we'll try to add the bulk insert sql for DBs that have it
    Public bulk_statement_limit As Integer 'number of sql states we'll send before committing
    Public truncate_strings As Boolean 'if true, load will truncate long strings instead of raising an error
    Public truncate_string_report As Boolean 'if true, load will print long strings that are truncated out to the report file
    Public right_trim_strings As Boolean 'if False, we will not right-trim strings -- they'll be loaded exactly
    Public del_warning As Boolean 'if True load will ask for confirmation before deleting from target table 
    Public drop_warning As Boolean 'if True load will ask for confirmation before dropping the table 
    Public remove_commas As Boolean 'if True, remove commas from number fields
    Public JsonElement As String

    ''' <summary>
    ''' Entries in load_spec are separated by "^".
    ''' </summary>
    Public Function Get_load_spec() As Collection
        Get_load_spec = splitup_line_coll(load_spec, "^", True, False, True, "", False, False, False, False, False, False, False, False)
    End Function
    ''' <summary>
    ''' Returns one entry per comma-separated IgnoreIf item, each split into three parts at ".". If
    ''' an error occurs, the items collected so far are returned and the error is not reported.
    ''' </summary>
    Friend Function GetIgnoreIfs() As Collection
        Dim r As New Collection
        Try
            Dim a As Object = splitup_line_coll(IgnoreIf, ",", True, False, False, "", False, False, False, False, False, False, False, False)
            For Each s As String In a
                r.Add(split_three(s, ".", False, True))
            Next
        Catch ex As Exception
        End Try
        GetIgnoreIfs = r
    End Function
    Public Sub SetDefaults()
        'reset all values to their defaults

        dbname = ""
        Tname = ""
        column_spec = ""

        source_type = "F" 'file
        column_spec_types = "" : column_null = ""
        load_spec = ""
        load_spec_names = "" : load_spec_types = ""
        filename = ""

        fileheader = False
        ignoreblank = False
        IgnoreIf = ""
        sheetname = ""
        delim = "," 'delimiter character
        sdelim = """" 'string delimiter

        source_tname = "" : source_dbname = ""
        startrow = 1 'row to start reading from
        ' 0 means all rows, and ToString only writes numrows when it is above 0.
        numrows = 0 'number of rows to read (default=all)

        preview_mode = True
        nullifblank = True 'blank=null

        create_table = False 'table will not be created if it doesn't exist
        create_table_prompt = True
        tablespace_name = ""
        database_name = ""
        drop_table = False 'table will not be dropped and replaced

        dup_commit = True
        dup_continue = True
        dup_stopafter = 20 'will quit if more than this many dups
        err_commit = True
        err_continue = False
        err_stopafter = 20 'will quit if more than this many bad records

        ' When opt is Nothing, the dup, error and report file names start empty instead of
        ' pointing into the default directory.
        If Not opt Is Nothing Then
            'default dup, error and report files are stored in the default directory (load subdir when loading multiple tables)
            If Doing_Load_Mult Then
                ' The literal "<tname>" token is kept in these paths.
                default_dupfile = opt.defdir.value & "\load\load_dups_<tname>.csv"
                default_errorfile = opt.defdir.value & "\load\load_errors_<tname>.csv"
                default_reportfile = opt.defdir.value & "\load\load_report_<tname>.txt"
            Else
                default_dupfile = opt.defdir.value & "\load_dups.csv"
                default_errorfile = opt.defdir.value & "\load_errors.csv"
                default_reportfile = opt.defdir.value & "\load_report.txt"
            End If


            dupfile = default_dupfile 'start these as defaults
            errorfile = default_errorfile
            reportfile = default_reportfile
        Else
            dupfile = ""
            errorfile = ""
            reportfile = ""
        End If

        rows_before_commit = 1
        querytext = ""

        todate = True

        insert_mode = False 'do an insert based load
        gen_script = False
        update_mode = False 'do an update based load
        delete_contents = False 'delete db table contents (before load)
        Mode = 0 'load will use default values in AQTDatabase.set_load_mode
        update_pk = ""
        identity_insert = False

        xl_use_native = False
        xl_use_raw_value = False
        convert_comma_to_dec = False 'assume that decimal sep and thousands sep are setup properly
        xl_readonly = False

        ' 0 means no bound is set, and ToString only writes the bounds that are not 0.
        xl_start_row = 0
        xl_end_row = 0
        xl_start_col = 0
        xl_end_col = 0

        actual_reportfile = ""
        actual_errorfile = ""
        actual_dupfile = ""

        If Doing_Load_Mult Then
            delete_contents = True
            source_type = "T"
        End If

        file_encoding = ""
        type_mapping = ""
        format_dates = True
        colfunctions = New Collection

        ' -1 means no scan row count was given. ToString never writes -1.
        create_scan_rows = -1
        fixed_format = False
        fixed_format_control_file = ""
        fixed_format_style = "O"
        fixed_format_positions = Nothing

        use_bulk_insert = False
        bulk_statement_limit = 50
        truncate_strings = False
        truncate_string_report = False
        right_trim_strings = True
        del_warning = False
        drop_warning = False
        remove_commas = False

        JsonElement = ""

    End Sub
    Public Overrides Function ToString() As String
        Dim txt As String = "--aqt load"
        Dim t As String
        Dim o As colfunction_type

        If dbname <> "" Then txt = txt & ",dbs=" & dbname
        If Tname <> "" Then txt = txt & ",tab=" & Tname

        If column_spec <> "" Then txt = txt & ",tabcols=(" & column_spec & ")"
        If column_spec_types <> "" Then txt = txt & ",tabcols_types=(" & column_spec_types & ")"
        ' Nulls are only written when the table is to be created. tabcols_types is written either
        ' way.
        If column_null <> "" And create_table Then txt = txt & ",tabcols_nulls=(" & column_null & ")"
        ' This is only written when the value is False, so it is always "n". When reading, any
        ' value other than "n" means True.
        If Not nullifblank Then txt = txt & ",nullifblank=" & IIf(nullifblank, "y", "n")
        If Not todate Then txt = txt & ",todate=" & IIf(todate, "y", "n")

        If source_type = "F" Then
            txt = txt & ",source=file"
            If filename <> "" Then txt = txt & ",filename=" & filename
            If fileheader Then txt = txt & ",fileheader=" & IIf(fileheader, "y", "n")
            If ignoreblank Then txt = txt & ",ignoreblank=y"
            If delim <> "" Then txt = txt & ",delim=" & batch_delim_encode(delim)
            ' This is only written when it differs from the default double-quote delimiter set in
            ' SetDefaults.
            If sdelim <> """" Then txt = txt & ",sdelim=" & batch_delim_encode(sdelim)
            If file_encoding <> "" Then txt = txt & ",encoding=" & file_encoding
            ' The file loader's own default of 1000 and the "not set" value of -1 are both left
            ' out. An explicit 1000 therefore reads back as -1.
            If Not create_scan_rows = 1000 And Not create_scan_rows = -1 Then
                'if we're using the inner default don't put this in the batch file
                txt = txt & ",scanrows=" & create_scan_rows
            End If
            If fixed_format Then
                txt = txt & ",fixed=y"
                If fixed_format_control_file <> "" Then txt = txt & ",fixedfile=" & fixed_format_control_file
                If fixed_format_style <> "" Then txt = txt & ",fixedstyle=" & fixed_format_style
            End If

        ElseIf source_type = "X" Then
            txt = txt & ",source=excel"
            If filename <> "" Then txt = txt & ",filename=" & filename
            If fileheader Then txt = txt & ",fileheader=" & IIf(fileheader, "y", "n")
            If ignoreblank Then txt = txt & ",ignoreblank=y"
            If sheetname <> "" Then txt = txt & ",sheet=" & sheetname
            If xl_start_row <> 0 Then txt = txt & ",xl_srow=" & xl_start_row
            If xl_start_col <> 0 Then txt = txt & ",xl_scol=" & xl_start_col
            If xl_end_row <> 0 Then txt = txt & ",xl_erow=" & xl_end_row
            If xl_end_col <> 0 Then txt = txt & ",xl_ecol=" & xl_end_col
            If xl_use_native Then txt = txt & ",xl_native=y"
            If xl_readonly Then txt = txt & ",xl_readonly=y"
            If Not format_dates Then txt = txt & ",xl_formatdates=n"
            ' For Excel the value left out is 100 instead of 1000, as well as -1.
            If Not create_scan_rows = 100 And Not create_scan_rows = -1 Then
                'if we're using the inner default don't put this in the batch file
                txt = txt & ",scanrows=" & create_scan_rows
            End If
            ' Reading xl_native also sets xl_use_raw_value to the same value. So xlraw is written
            ' only when the two differ, and it is written after xl_native. If xlraw came first in
            ' a string, xl_native would overwrite it.
            If Not xl_use_raw_value = xl_use_native Then
                txt = txt & ",xlraw=" & set_yn(xl_use_raw_value, False)
            End If

        ElseIf source_type = "T" Then
            txt = txt & ",source=table"
            If source_dbname <> "" Then txt = txt & ",fromdbs=" & source_dbname
            If source_tname <> "" Then txt = txt & ",fromtab=" & source_tname

        ElseIf source_type = "Q" Then
            txt = txt & ",source=query"
            t = clean_text(querytext, 10000)
            t = Replace(t, """", "&dquote.")
            txt = txt & ",querytext=""" & t & """"
            txt = txt & ",fromdbs=" & source_dbname
        ElseIf source_type = "J" Then
            txt = txt & ",source=json"
            If JsonElement <> "" Then txt = txt & ",jsonelement=" & enquoteD(JsonElement)
        End If

        'all other options
        If load_spec <> "" Then txt = txt & ",loadcols=(" & load_spec & ")"
        If load_spec_names <> "" Then txt = txt & ",loadcols_names=(" & load_spec_names & ")"
        If load_spec_types <> "" Then txt = txt & ",loadcols_types=(" & load_spec_types & ")"

        If startrow > 1 Then txt = txt & ",startrow=" & startrow
        If numrows > 0 Then txt = txt & ",numrows=" & numrows
        If rows_before_commit <> 1 Then txt = txt & ",commitrows=" & rows_before_commit

        ' The file names are compared with the defaults worked out in SetDefaults. Those defaults
        ' depend on opt.defdir and on Doing_Load_Mult, so a path is only omitted when it matches
        ' the default of the object doing the writing.
        If dupfile <> default_dupfile Then txt = txt & ",dupfile=" & dupfile
        If errorfile <> default_errorfile Then txt = txt & ",errorfile=" & errorfile
        If reportfile <> default_reportfile Then txt = txt & ",reportfile=" & reportfile

        If Not dup_continue Then txt = txt & ",dupcont=" & set_yn(dup_continue, False)
        If dup_stopafter <> 20 Then txt = txt & ",dupstopafter=" & dup_stopafter
        If Not dup_commit Then txt = txt & ",dupcommit=" & set_yn(dup_commit, False)

        ' The value is written as Boolean text and is only written when True.
        If err_continue Then txt = txt & ",errcont=" & err_continue
        If err_stopafter <> 20 Then txt = txt & ",errstopafter=" & err_stopafter
        If err_commit = False Then txt = txt & ",errcommit=" & err_commit

        If create_table Then txt = txt & ",tabcreate=" & IIf(create_table, "y", "n")
        If Not create_table_prompt Then txt = txt & ",tabprompt=" & IIf(create_table_prompt, "y", "n")
        If tablespace_name <> "" Then txt = txt & ",tabspace=" & tablespace_name
        ' When reading, dbname is accepted even without tabcreate, but it is only written when
        ' create_table is True.
        If create_table And database_name <> "" Then txt = txt & ",dbname=" & database_name
        ' dropwarning is only written together with tabdrop.
        If drop_table Then
            txt = txt & ",tabdrop=" & IIf(drop_table, "y", "n")
            If drop_warning Then txt = txt & ",dropwarning=y"
        End If

        If insert_mode Then txt = txt & ",imode=y"
        If update_mode Then txt = txt & ",umode=y"
        ' script is only written when insert or update mode is on. When reading, script is
        ' accepted on its own.
        If (insert_mode Or update_mode) And gen_script Then txt = txt & ",script=y"

        ' bulkinsert needs insert mode and a limit above 1. The limit is always written together
        ' with the flag.
        If use_bulk_insert And insert_mode And bulk_statement_limit > 1 Then
            txt = txt & ",bulkinsert=y,bulklimit=" & bulk_statement_limit
        End If
        If truncate_strings = True Then
            txt = txt & ",trunc=y"
            If truncate_string_report Then txt = txt & ",reporttrunc=y"
        End If
        If right_trim_strings = False Then txt = txt & ",rtrim=n"

        ' del is always written, even as "n".
        txt = txt & ",del=" & set_yn(delete_contents, False)
        If delete_contents Then
            If del_warning Then txt = txt & ",delwarning=y"
        End If
        If Mode <> 0 Then txt = txt & ",mode=" & load_format_mode(Mode)

        If update_pk <> "" Then txt = txt & ",pk=(" & update_pk & ")"
        If identity_insert Then txt = txt & ",ident=y"
        If convert_comma_to_dec Then txt = txt & ",commatodec=y"
        If remove_commas Then txt = txt & ",removecommas=y"
        If IgnoreIf <> "" Then txt = txt & ",ignoreif=(" & IgnoreIf & ")"


        If type_mapping <> "" Then txt = txt & ",typemapping=""" & type_mapping & """"
        For Each o In colfunctions
            txt = txt & ",colfunc=(" & o.coltype & "," & enquoteD(o.colfunction) & ")"
        Next o
        'xl_use_raw_value is handled above in the xl section

        ToString = txt

    End Function
    Public Function FromString(ByVal OptionString As String, Optional ByVal HasInitialPart As Boolean = True) As String
        'equivalent to ToString, here we load all the options into this object based on the passed string

        On Error GoTo ErrorHandler
        Dim temp1 As String
        Dim skip_dirs As String = ""
        Dim Optcoll As Collection
        Dim opt As String, optname As String, optval As String

        ' Defaults are set first, and ToString leaves out most values that equal their defaults.
        ' An option missing from the string therefore has to come back as its default here. If a
        ' default in SetDefaults changes, strings written before that change will read back
        ' differently.
        SetDefaults() 'set everything to default values in case they're not specified

        FromString = ""
        If HasInitialPart Then
            ' ToString always starts with "--aqt load" and always writes ",del=", so a line it
            ' produced has a comma after the 10-character prefix. Mid from position 12 skips that
            ' prefix and the comma, so "--aqt load,dbs=x" leaves "dbs=x".
            If Left(OptionString, 10) = "--aqt load" Then
                OptionString = Mid(OptionString, 12)
            Else
                Exit Function 'not an AQT load line
            End If
        End If

        Optcoll = splitup_line_coll(OptionString, ",", True, True, True, "", False, False, False, False, False, False, False, False) 'standardize way to put all the options into a collection
        For Each opt In Optcoll
            split_two(opt, "=", optname, optval, True)
            Select Case optname.ToLower
                Case "dbs"
                    dbname = optval
                Case "tab"
                    Tname = optval

                Case "tabcols"
                    column_spec = removebrak(optval)
                Case "tabcols_types"
                    column_spec_types = removebrak(optval)
                ' This option is accepted and ignored, so it does not produce an "Unknown
                ' parameter" result.
                Case "tabcols_lens"
                Case "tabcols_nulls"
                    column_null = removebrak(optval)
                Case "nullifblank"
                    nullifblank = (LCase(optval) <> "n")
                Case "todate"
                    todate = (LCase(optval) <> "n")
                Case "source"
                    ' Any other value leaves source_type at its default, which is "F", or "T" when
                    ' loading multiple tables.
                    Select Case optval
                        Case "file"
                            source_type = "F"
                        Case "excel"
                            source_type = "X"
                        Case "table"
                            source_type = "T"
                        Case "query"
                            source_type = "Q"
                        Case "json"
                            source_type = "J"
                    End Select
                Case "loadcols"
                    load_spec = removebrak(optval)
                Case "loadcols_names"
                    load_spec_names = removebrak(optval)
                Case "loadcols_types"
                    load_spec_types = removebrak(optval)

                Case "filename"
                    filename = optval
                Case "fileheader"
                    ' Only "y", in any case, gives True. Anything else, including "yes", gives
                    ' False.
                    fileheader = (StrComp(optval, "y", vbTextCompare) = 0)
                Case "ignoreblank"
                    ignoreblank = (StrComp(optval, "y", vbTextCompare) = 0)
                Case "ignoreif"
                    IgnoreIf = removebrak(optval)
                Case "sdelim"
                    sdelim = batch_delim_decode(optval)

                Case "fromtab"
                    source_tname = optval
                Case "fromdbs"
                    source_dbname = optval

                Case "sheet"
                    sheetname = optval

                Case "startrow"
                    ' Val turns text that is not numeric into 0. A startrow of 0 is then never
                    ' written back, because ToString only writes startrow when it is above 1.
                    startrow = Val(optval)
                Case "numrows"
                    numrows = Val(optval)

                Case "dupfile"
                    ' An empty value leaves the default path in place and does not clear it.
                    If optval <> "" Then dupfile = optval
                Case "errorfile"
                    If optval <> "" Then errorfile = optval
                Case "reportfile"
                    If optval <> "" Then reportfile = optval

                Case "dupcont"
                    dup_continue = is_yes(optval)
                Case "dupstopafter"
                    dup_stopafter = Val(optval)
                Case "dupcommit"
                    dup_commit = is_yes(optval)

                Case "errcont"
                    ' Accepts 1 or 0, the yes/no form, or the Boolean text written by ToString.
                    If IsNumeric(optval) Then
                        err_continue = (Val(optval) = 1)
                    Else
                        err_continue = is_yes(optval)
                    End If

                Case "errstopafter"
                    err_stopafter = Val(optval)
                Case "errcommit"
                    ' CBool accepts the "True"/"False" text written by ToString, and numeric text.
                    ' Any other text, such as "y", raises an error and jumps to ErrorHandler, so
                    ' the options after it are not read.
                    err_commit = CBool(optval)

                Case "xl_srow"
                    ' CShort and CInt raise an error for values that do not fit, and parsing stops
                    ' at ErrorHandler.
                    xl_start_row = CInt(Val(optval))
                Case "xl_scol"
                    xl_start_col = CShort(Val(optval))
                Case "xl_erow"
                    xl_end_row = CInt(Val(optval))
                Case "xl_ecol"
                    xl_end_col = CShort(Val(optval))

                Case "xl_native"
                    xl_use_native = is_yes(optval)
                    ' This overwrites any xlraw value read earlier in the same string. ToString
                    ' writes xlraw after xl_native so that the explicit value wins.
                    xl_use_raw_value = xl_use_native
                Case "xl_formatdates"
                    format_dates = is_yes(optval)

                Case "querytext"
                    ' This reverses the "&dquote." encoding done in ToString.
                    optval = Replace(optval, "&dquote.", """")
                    querytext = optval

                Case "commitrows"
                    rows_before_commit = Val(optval)

                Case "delim"
                    delim = batch_delim_decode(optval)

                Case "tabcreate"
                    create_table = (StrComp(optval, "y", vbTextCompare) = 0)
                Case "tabprompt"
                    create_table_prompt = (StrComp(optval, "y", vbTextCompare) = 0)
                Case "tabspace"
                    tablespace_name = optval
                Case "dbname"
                    database_name = optval

                Case "tabdrop"
                    drop_table = (StrComp(optval, "y", vbTextCompare) = 0)

                Case "imode"
                    insert_mode = (StrComp(optval, "y", vbTextCompare) = 0)
                Case "bulkinsert"
                    use_bulk_insert = is_yes(optval)
                Case "bulklimit"
                    bulk_statement_limit = Val(optval)

                Case "umode"
                    update_mode = (StrComp(optval, "y", vbTextCompare) = 0)

                Case "script"
                    gen_script = (StrComp(optval, "y", vbTextCompare) = 0)

                Case "del"
                    delete_contents = (StrComp(optval, "y", vbTextCompare) = 0)

                Case "mode"
                    Mode = load_unformat_mode(optval)

                Case "pk"
                    update_pk = removebrak(optval)

                Case "ident"
                    identity_insert = is_yes(optval)

                Case "commatodec"
                    convert_comma_to_dec = is_yes(optval)
                Case "xl_readonly"
                    xl_readonly = is_yes(optval)

                Case "encoding"
                    file_encoding = optval

                Case "typemapping"
                    type_mapping = removechar(optval, """", False)
                Case "trunc"
                    truncate_strings = is_yes(optval)
                Case "reporttrunc"
                    truncate_string_report = is_yes(optval)

                Case "colfunc" 'column type and the function to apply to it
                    Dim a As String = "", b As String = ""
                    Dim af As colfunction_type
                    temp1 = removebrak(optval)
                    split_two(temp1, ",", a, b, True)
                    af = New colfunction_type
                    af.coltype = removechar(a, """", False)
                    af.colfunction = removechar(b, """", False)
                    colfunctions.Add(af)
                Case "scanrows"
                    create_scan_rows = Val(optval)

                Case "fixed"
                    fixed_format = is_yes(optval)
                Case "fixedfile"
                    fixed_format_control_file = optval
                Case "fixedstyle"
                    fixed_format_style = optval
                Case "delwarning"
                    del_warning = is_yes(optval)
                Case "dropwarning"
                    drop_warning = is_yes(optval)
                Case "rtrim"
                    right_trim_strings = is_yes(optval)
                Case "removecommas"
                    remove_commas = is_yes(optval)
                Case "xlraw"
                    xl_use_raw_value = is_yes(optval)
                Case "jsonelement"
                    JsonElement = dequote(optval)
                Case Else
                    ' An unknown name does not stop the loop. Only the last unknown name is
                    ' returned, and the return value is empty when every option was recognised.
                    FromString = "Unknown parameter: " & optname
            End Select
        Next

        Exit Function
ErrorHandler:
        ' After an error the remaining options are not parsed. Options read before the error keep
        ' their new values, and the rest keep their defaults.
        err_msg_simple("AQTLoadOptions.FromString", Err.Description, OptionString)

        Exit Function
    End Function
    Public Class colfunction_type
        Public coltype As String
        Public colfunction As String
    End Class

    ''' <summary>
    ''' Doing_Load_Mult must be set before SetDefaults runs, because it chooses the default file
    ''' paths, the source type and delete_contents.
    ''' </summary>
    Public Sub New(Optional ByVal DoingLoadMult As Boolean = False)
        Doing_Load_Mult = DoingLoadMult
        SetDefaults()
    End Sub

    ''' <summary>
    ''' MemberwiseClone is a shallow copy. The clone shares colfunctions, fixed_format_positions and
    ''' db with the original, so adding a colfunction to one shows up in both.
    ''' </summary>
    Public Function Clone() As Object
        Clone = MemberwiseClone()
    End Function
    Public Function GetEncoding() As System.Text.Encoding
        GetEncoding = AQT.Get_Encoding(file_encoding)
    End Function
    Public ReadOnly Property source_isfile As Boolean
        Get
            source_isfile = (source_type = "F" Or source_type = "X")
        End Get
    End Property

    Public ReadOnly Property source_is_JSON_XML As Boolean
        Get
            ' FromString never sets source_type to "XML", so this is only true for "XML" when the
            ' field is set directly.
            source_is_JSON_XML = (source_type = "J" Or source_type = "XML")
        End Get
    End Property
    Private Function fixed_positions_tostring() As String
        Dim x As AQTLoadFixedFormatPositions
        Dim txt As String = "("
        Dim t As String
        If Not fixed_format_positions Is Nothing Then
            For Each x In fixed_format_positions
                t = x.ToString
                txt = concat(txt, t, ",")
            Next
        End If
        ' With no positions the result is "()".
        txt = txt & ")"
        fixed_positions_tostring = txt
    End Function
    Friend Sub Fixed_Get_Positions()
        'Loads the fixed positions from the fixed_format_control_file path.
        If fixed_format_control_file = "" Then Exit Sub

        Dim ctlfiletext As String

        Try
            ' The positions are replaced with an empty collection before reading. An empty file, a
            ' failed read or a style other than "O" therefore leaves an empty list, not the
            ' previous one.
            fixed_format_positions = New Collection()
            ctlfiletext = read_file(fixed_format_control_file, 0, False, True, False, True, True, "")
            If ctlfiletext = "" Then Exit Sub
            Select Case fixed_format_style
                Case "O"
                    Fixed_Get_Positions_Oracle(ctlfiletext)
            End Select
        Catch ex As Exception
            err_msg_simple("AQTLO_FGP", ex.Message, "")
        End Try
    End Sub
    Private Sub Fixed_Get_Positions_Oracle(infile As String)
    End Sub
    Public Function fixed_format_colnames() As String
        'returns a , delim list of the colnames from fixed format positions for use in load by loader
        Dim r As String = ""
        ' This needs fixed_format_positions to be a collection. SetDefaults sets it to Nothing,
        ' and For Each over Nothing raises an error here because there is no Try block.
        For Each pos As AQTLoadFixedFormatPositions In fixed_format_positions
            r = concat(r, pos.colname, ",")
        Next pos
        Return r
    End Function
    Public Function fixed_format_types() As String
        Dim r As String = ""
        Dim t As String
        Try
            ' If fixed_format_positions is Nothing or an entry fails, the catch below returns
            ' whatever types were collected up to that point.
            For Each pos As AQTLoadFixedFormatPositions In fixed_format_positions
                t = pos.datatype
                If t.ToLower = "char" Then
                    ' Start and end positions are both inclusive. For example, startpos 5 and
                    ' endpos 14 give char(10).
                    Dim w As Short = pos.endpos - pos.startpos + 1
                    t = t & "(" & w & ")"
                End If
                r = concat(r, t, ",")
            Next pos
        Catch ex As Exception

        End Try
        Return r
    End Function
End Class
