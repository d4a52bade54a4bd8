''' <summary>
''' Holds the settings for comparing two tables or queries, called sides 0 and 1, plus the file
''' paths and result counters of a compare run. It converts the settings to and from a
''' comma-separated "--aqt datacomp" spec. The constructor fixes the multi-compare mode and then
''' calls SetDefaults, which sizes every array, computes default file paths from the query folder,
''' resets the options and clears the counts. To_String writes only settings that differ from those
''' defaults. FromString resets to defaults before applying each key=value pair, so a spec
''' round-trips through a fresh object, and Clone relies on exactly that. In multi-compare mode the
''' per-side table, query, key and column entries are left out of the spec unless a full script is
''' requested.
''' </summary>
Class datacomp_options_type
    ''' <summary>
    ''' True means side i is the table named in table(i), and False means it is the query in
    ''' query(i). All per-side arrays use index 0 for the first source and 1 for the second, and
    ''' SetDefaults sizes them to two entries.
    ''' </summary>
    Public comp_table() As Boolean
    Public table() As String
    ''' <summary>
    ''' Set once by the constructor and read by SetDefaultFileNames, To_String and FromString. It
    ''' must be set before SetDefaults runs so that the default paths land in the compare subfolder.
    ''' </summary>
    Dim Doing_Comp_Mult As Boolean

    Public pklist() As String
    Public cols() As String
    Public query() As String
    Public dbname() As String
    Public whereclause() As String ' 4.00
    ''' <summary>
    ''' Index 0 is the main script file. Indexes 1, 2 and 3 hold the names paired with the genfileU,
    ''' genfileI and genfileD keys, derived from index 0 by SetScriptFileNames unless the spec gives
    ''' them.
    ''' </summary>
    Public gen_filename() As String
    ''' <summary>
    ''' Any nonzero value turns on script generation. To_String writes the number itself as
    ''' genscript, and FromString reads it with CShort, so a non-numeric value raises an error and
    ''' ends parsing.
    ''' </summary>
    Public gen_sql_flag As Short
    Public showdiff As Boolean
    Public compare_blobs As Boolean

    Public do_report As Boolean
    Public report_show As Boolean
    Public maxrows As Integer
    Public maxdiffs As Integer
    Public matchcase As Boolean ' 05/14/2003
    Public matchnulls As Boolean '01/15/2004
    Public appendmode As Boolean '09/20/2004
    Public gen_sepfiles As Boolean '09/21/2004
    Public gen_sepfiles_only As Boolean '11/01/2005
    Public twopass As Boolean '10/25/2008 '10/31/2008
    Public twopass_delay As Integer '11/05/2008
    Public gen_diff As Boolean '08/31/2006
    Public diff_file As String '08/31/2006
    Public diff_file_in As String '09/04/2006
    Public ignore_diff_in_tstamp_scale As Boolean ' 02/03/2011
    Public orderby_mask() As String '12/13/2014
    ''' <summary>
    ''' Defaults to 2 and is written to the spec only when it differs, e.g. 1 gives ",numcomp=1".
    ''' </summary>
    Public numeric_compare As Short '02/09/2021

    Public report_filename As String
    Public actual_reportfile As String ' 4.00'
    Public actual_diff_file As String
    Public actual_diff_in As String
    Public actual_gen_filename() As String
    Public DL_reportfile As String ' 06/05/2016
    Public DL_diff_file As String
    Public DL_diff_in As String
    Public DL_gen_filename() As String

    'results of the Compare Exec
    Public report_rows_written As Integer
    Public rows_read1 As Integer
    Public rows_read2 As Integer
    Public rows_compared_ok As Integer
    Public rows_in_tab1_not_in_tab2 As Integer
    Public rows_in_tab2_not_in_tab1 As Integer
    Public rows_different As Integer
    Public comp_rc As Short
    Public num_script_statements As Integer ' 05/26/2010'

    'Random parameters:
    Public doing_mult_compare As Boolean
    Public twopass_use_parameterized_query As Boolean ' 03/26/2011 (Added back 07/08/2012)
    ''' <summary>
    ''' Default paths computed by SetDefaultFileNames; To_String compares file names against them to
    ''' decide whether they need writing.
    ''' </summary>
    Dim DATACOMP_DEFAULT_GENFILE As String
    Dim DATACOMP_DEFAULT_RPTFILE As String
    Dim DATACOMP_DEFAULT_DIFFFILE As String
    Dim DATACOMP_DEFAULT_XLRPT As String ' 02/16/2020 ' 02/21/2020
    Public DATACOMP_DEFAULT_RUNLOG As String ' 03/16/2016 ' 03/24/2016
    Public gen_inserts As Boolean ' 02/08/2021
    Public gen_updates As Boolean ' 02/09/2021
    Public gen_deletes As Boolean ' 02/09/2021
    Public gen_updates_as_delete_insert As Boolean ' 03/27/2016
    Public show_script_file As Short ' 12/20/2019
    Public run_script_file As Short ' 02/28/2016
    Public run_script_stoponerror As Boolean ' 03/11/2017
    Public run_script_logfile As String ' 03/16/2016
    Public run_script_onlylogerrors As Boolean ' 03/30/2016
    Public have_run_script As Boolean ' 03/16/2016

    Public gen72 As Boolean  ' 03/26/2019
    Public xl_rpt_write As Boolean ' 02/16/2020
    Public xl_rpt_filename As String ' 02/16/2020'02/21/2020
    Public xl_rpt_filename_actual As String ' 02/16/2020
    Public xl_rpt_file_format As String ' 02/21/2020
    Public xl_rpt_sheetname As String ' 02/16/2020
    Public xl_rpt_sheetname_actual As String ' 02/16/2020
    Public xl_rpt_onlydiff As Boolean ' 02/16/2020

    Public num_script_statementsA As Integer
    Public num_script_statementsU As Integer
    Public num_script_statementsI As Integer
    Public num_script_statementsD As Integer
    Public script_run_db As AQTDatabase
    Public script_run_filename As String
    Public script_run_result As String

    Public Sub Initialize() ' 06/09/2008
    End Sub
    ''' <summary>
    ''' Only options that differ from SetDefaults are appended as ",key=value" pieces, so
    ''' FromString, which starts from those defaults, recreates the same state. FullScript forces
    ''' the per-side table, query, key and column entries even in multi-compare mode.
    ''' </summary>
    Function To_String(Optional ByVal FullScript As Boolean = False) As String 'full_script is to generate a stored script.
        Dim s As String
        s = "--aqt datacomp" ' 05/26/2010'
        '01/24/2003 only if no query do we put in the table name
        If Not Doing_Comp_Mult Or FullScript Then
            If comp_table(0) Then
                s = s & ",tab1=" & enquote(table(0), """", """", """")
            Else
                s = s & ",query1=(" & query(0) & ")"
            End If
        End If
        ' Database names are written in both modes, unlike the table and key settings around them.
        If dbname(0) <> "" Then s = s & ",dbs1=" & dbname(0)
        If Not Doing_Comp_Mult Or FullScript Then
            If pklist(0) <> "" Then s = s & ",pk1=(" & pklist(0) & ")"
            If cols(0) <> "" Then s = s & ",cols1=(" & cols(0) & ")"

            If comp_table(1) Then
                s = s & ",tab2=" & enquote(table(1), """", """", """")
            Else
                s = s & ",query2=(" & query(1) & ")"
            End If
        End If
        If dbname(1) <> "" Then s = s & ",dbs2=" & dbname(1)
        If Not Doing_Comp_Mult Or FullScript Then
            If pklist(1) <> "" Then s = s & ",pk2=(" & pklist(1) & ")"
            If cols(1) <> "" Then s = s & ",cols2=(" & cols(1) & ")"
        End If
        ' Both filters hinge on side 0 being a table. If side 0 is a query, neither filter is
        ' written, even when side 1 is a table.
        If comp_table(0) Then ' 02/14/2017
            If whereclause(0) <> "" Then s = s & ",filter1=(" & whereclause(0) & ")"
            If whereclause(1) <> "" Then s = s & ",filter2=(" & whereclause(1) & ")"
        End If

        If compare_blobs Then s = s & ",blobs=y" '08/02/2002
        If showdiff Then s = s & ",showdiff=y"
        ' gen_sql_flag is a Short tested as a condition, so any nonzero value enables this block.
        ' The genfile entry is written only when it differs from the default path for the current
        ' folder and mode.
        If gen_sql_flag Then
            s = s & ",genscript=" & gen_sql_flag
            If gen_filename(0) <> DATACOMP_DEFAULT_GENFILE Then s = s & ",genfile=" & gen_filename(0)
            If show_script_file Then s = s & ",showscript=" & set_ynprompt(show_script_file, False) ' 12/20/2019
            ' All three separate names are written together whenever gen_sepfiles is set, even if
            ' the parsed spec gave only one of them.
            If gen_sepfiles Then
                s = s & ",genfileU=" & gen_filename(1)
                s = s & ",genfileI=" & gen_filename(2)
                s = s & ",genfileD=" & gen_filename(3)
                If gen_sepfiles_only Then s = s & ",gensepfilesonly=y" '11/01/2005
            End If
            If gen72 Then s = s & ",gen72=y" ' 03/26/2019
            ' The run-log options are nested under runscript. Because onlylogerrors defaults to
            ' True, only the "n" case needs writing.
            If run_script_file Then
                s = s & ",runscript=" & set_ynprompt(run_script_file, False) ' 02/28/2016
                s = s & ",runscript_stoponerror=" & set_yn(run_script_stoponerror, False) ' 03/30/2016
                If run_script_logfile <> DATACOMP_DEFAULT_RUNLOG Then s = s & ",runscript_logfile=" & enquote(run_script_logfile, """", """", """") ' 03/16/2016
                If Not run_script_onlylogerrors Then s = s & ",runscript_onlylogerrors=n" ' 03/30/2016

            End If '02/28/2016
        End If '02/08/2021
        ' do_report defaults to True, so only the off state is recorded.
        If Not do_report Then s = s & ",rpt=n"

        If report_filename <> DATACOMP_DEFAULT_RPTFILE Then s = s & ",rptfile=" & report_filename
        If report_show Then s = s & ",rptshow=y"
        If maxrows > 0 Then s = s & ",maxrows=" & maxrows
        If maxdiffs > 0 Then s = s & ",maxdiffs=" & maxdiffs

        If matchcase Then s = s & ",case=y" ' 05/14/2003
        If matchnulls Then s = s & ",nulls=y" '01/15/2004
        If appendmode Then s = s & ",append=y" '09/20/2004
        If twopass Then
            s = s & ",twopass=y"
            If twopass_delay > 0 Then s = s & ",twopass_delay=" & twopass_delay
            If Not twopass_use_parameterized_query Then s = s & ",twopass_parm=n" ' 03/26/2011 (Added back 07/08/2012)
        End If
        '08/31/2006
        If gen_diff Then s = s & ",gendiff=y" : If diff_file <> DATACOMP_DEFAULT_DIFFFILE Then s = s & ",diff_file=" & diff_file
        If ignore_diff_in_tstamp_scale Then s = s & ",ignore_tstamp_scale=y" ' 02/03/2011
        If orderby_mask(0) <> "" Then s = s & ",orderby1=""" & orderby_mask(0) & """"
        If orderby_mask(1) <> "" Then s = s & ",orderby2=""" & orderby_mask(1) & """"
        If numeric_compare <> 2 Then s = s & ",numcomp=" & numeric_compare
        ' These three switches default to True, so they are written only when turned off, and only
        ' while script generation is enabled.
        If gen_sql_flag Then
            If Not gen_inserts Then s = s & ",geninserts=n"
            If Not gen_updates Then s = s & ",genupdates=n"
            If Not gen_deletes Then s = s & ",gendeletes=n"
        End If '02/09/2021
        If gen_sql_flag Then If gen_updates_as_delete_insert Then s = s & ",gen_upd_as_del_insrt=y" ' 03/27/2016
        ' Once xl_rpt_write is on, every Excel report setting is written, defaults included.
        If xl_rpt_write Then '02/16/2020
            s = s & ",xlrpt=y"
            s = s & ",xlrpt_file=(" & xl_rpt_filename & ")" ' 02/21/2020
            s = s & ",xlrpt_sheet=(" & xl_rpt_sheetname & ")" ' 02/21/2020
            s = s & ",xlrpt_format=" & xl_rpt_file_format
            s = s & ",xlrpt_onlydiff=" & set_yn(xl_rpt_onlydiff, False)
        End If '02/16/2020
        Return s
    End Function
    ''' <summary>
    ''' s is ByRef, so stripping the prefix also shortens the caller's variable. Returns "" on
    ''' success, the prefix message when the spec lacks "--aqt datacomp" outside multi-compare mode,
    ''' or "Unknown parameter: name" otherwise.
    ''' </summary>
    Function FromString(ByRef s As String) As String
        ' A runtime error, such as CShort on a non-numeric genscript, jumps to err_handler. That
        ' handler reports it and returns the message set so far, leaving options parsed before the
        ' error applied and the rest at defaults.
        On Error GoTo err_handler
        Dim w As Short
        Dim param_name, param_value As String
        FromString = ""

        If Not Doing_Comp_Mult Then
            ' Mid from position 16 skips the 14-character prefix and the comma after it, e.g.
            ' "--aqt datacomp,tab1=A" becomes "tab1=A". In multi-compare mode there is no prefix
            ' check or stripping.
            If Left(s, 14) = "--aqt datacomp" Then s = Mid(s, 16) Else Return "Not an AQT datacomp spec"
        End If

        ' Resetting first means any key absent from the spec takes its default, which matches
        ' To_String omitting defaults.
        SetDefaults()
        ' splitup_line fills the shared words array and words_count, which the loop reads starting
        ' at index 1.
        splitup_line(s, ",", True, True) 'Replaced 12/14/11
        For w = 1 To words_count 'Modified to use words_count instead of WORDS_MAX 6/11/2010

            ' Each word is split at "=" into a name and a value, and the name is trimmed before
            ' matching.
            split_two(words(w), "=", param_name, param_value, True)
            param_name = Trim(param_name)
            Select Case param_name
                Case "tab1"
                    table(0) = param_value
                Case "dbs1"
                    dbname(0) = param_value
                Case "pk1"
                    pklist(0) = removebrak(param_value)
                Case "cols1" ' 06/09/2008
                    cols(0) = removebrak(param_value)
                Case "tab2"
                    table(1) = param_value
                Case "dbs2"
                    dbname(1) = param_value
                Case "pk2"
                    pklist(1) = removebrak(param_value)
                Case "cols2" ' 06/09/2008
                    cols(1) = removebrak(param_value)

                    'Allow extra filtering (02/14/2017)
                Case "filter1"
                    whereclause(0) = removebrak(param_value)
                Case "filter2"
                    whereclause(1) = removebrak(param_value)

                    'Blobs
                Case "blobs"
                    ' blobs, rpt, case, nulls and showdiff accept only "y" in either letter case,
                    ' while the other flags go through is_yes.
                    compare_blobs = LCase(param_value) = "y"
                Case "genscript"
                    gen_sql_flag = CShort(param_value)
                Case "genfile"
                    gen_filename(0) = param_value
                Case "rpt"
                    do_report = LCase(param_value) = "y"
                Case "rptfile"
                    report_filename = param_value
                Case "rptshow"
                    report_show = is_yes(param_value) ' 02/01/2016
                Case "maxrows"
                    ' Val returns 0 for non-numeric text, which leaves the limit off, since
                    ' To_String writes maxrows and maxdiffs only when above 0.
                    maxrows = Val(param_value)
                Case "maxdiffs"
                    maxdiffs = Val(param_value)
                Case "case"
                    matchcase = LCase(param_value) = "y"
                Case "nulls"
                    matchnulls = LCase(param_value) = "y"
                Case "showdiff"
                    showdiff = LCase(param_value) = "y"
                Case "query1"
                    ' A query entry flips the side to query mode. No key switches it back to table
                    ' mode; only SetDefaults does that.
                    query(0) = removebrak(param_value)
                    comp_table(0) = False '04/11/2003
                Case "query2"
                    query(1) = removebrak(param_value)
                    comp_table(1) = False '04/11/2003
                Case "append"
                    appendmode = is_yes(param_value)
                ' Any of the three separate-file keys turns gen_sepfiles on. Names not given keep
                ' the values SetScriptFileNames derived from the default main script name.
                Case "genfileU"
                    gen_filename(1) = param_value ' 09/21/2004
                    gen_sepfiles = True
                Case "genfileI"
                    gen_filename(2) = param_value ' 09/21/2004
                    gen_sepfiles = True
                Case "genfileD"
                    gen_filename(3) = param_value ' 09/21/2004
                    gen_sepfiles = True
                Case "gensepfilesonly" ' 11/01/2005
                    gen_sepfiles_only = is_yes(param_value) ' 02/01/2016
                Case "twopass"
                    twopass = is_yes(param_value)
                Case "twopass_delay"
                    twopass_delay = Val(param_value)
                Case "gendiff"
                    gen_diff = is_yes(param_value)
                Case "diff_file"
                    diff_file = param_value
                Case "diff_file_in"
                    diff_file_in = param_value
                Case "twopass_parm" ' 03/26/2011
                    twopass_use_parameterized_query = is_yes(param_value)
                Case "ignore_tstamp_scale"
                    ignore_diff_in_tstamp_scale = is_yes(param_value)
                Case "orderby1"
                    orderby_mask(0) = param_value
                Case "orderby2"
                    orderby_mask(1) = param_value
                Case "numcomp"
                    numeric_compare = Val(param_value)
                Case "geninserts"
                    gen_inserts = is_yes(param_value)
                Case "genupdates"
                    gen_updates = is_yes(param_value)
                Case "gendeletes"
                    gen_deletes = is_yes(param_value)
                Case "gen_upd_as_del_insrt"
                    gen_updates_as_delete_insert = is_yes(param_value)
                Case "showscript" ' 12/20/2019
                    show_script_file = get_ynprompt(param_value)
                Case "runscript" ' 02/28/2016
                    run_script_file = get_ynprompt(param_value)
                Case "runscript_stoponerror" ' 03/30/2016
                    run_script_stoponerror = is_yes(param_value)
                Case "runscript_logfile" ' 03/16/2016
                    run_script_logfile = param_value
                Case "runscript_onlylogerrors" ' 03/30/2016
                    run_script_onlylogerrors = is_yes(param_value)

                Case "xlrpt" ' 02/16/2020
                    xl_rpt_write = is_yes(param_value)
                Case "xlrpt_file" ' 02/16/2020
                    xl_rpt_filename = removebrak(param_value) ' 02/21/2020
                Case "xlrpt_sheet" ' 02/16/2020
                    xl_rpt_sheetname = removebrak(param_value) ' 02/21/2020
                Case "xlrpt_format" ' 02/16/2020
                    xl_rpt_file_format = param_value
                Case "xlrpt_onlydiff" ' 02/16/2020
                    xl_rpt_onlydiff = is_yes(param_value)

                Case "gen72" ' 03/26/2019
                    gen72 = is_yes(param_value)
                ' Unknown keys overwrite the return message and the loop continues, so only the
                ' last one is reported.
                Case Else
                    FromString = "Unknown parameter: " & param_name
            End Select '04/11/2003
        Next w
        Exit Function
err_handler:
        err_msg_simple("AQTCompOptions>FromString", Err.Description, "")
        Exit Function
    End Function
    '04/11/2003
    Sub SetDefaults() 'Can clone self by telling self to setdefaults, then issue a fromstring on the existing one.
        ReDim comp_table(1)
        ReDim table(1)
        ReDim pklist(1)
        ReDim cols(1)
        ReDim query(1)
        ReDim dbname(1)
        ReDim whereclause(1)
        ReDim gen_filename(3)
        ReDim orderby_mask(1) '12/13/2014
        ReDim actual_gen_filename(3)
        ReDim DL_gen_filename(3)

        Dim i As Short
        'Default File Names
        SetDefaultFileNames()
        For i = 0 To 1
            table(i) = ""
            dbname(i) = "" '02/09/2021
            pklist(i) = ""
            comp_table(i) = True
            cols(i) = ""
            query(i) = ""
            whereclause(i) = "" '02/14/2017
            orderby_mask(i) = "" '12/13/2014
        Next i
        compare_blobs = False
        showdiff = False
        gen_sql_flag = 0
        gen_filename(0) = DATACOMP_DEFAULT_GENFILE
        do_report = True
        report_filename = DATACOMP_DEFAULT_RPTFILE
        report_show = False
        maxrows = 0
        maxdiffs = 0
        matchcase = False
        matchnulls = False
        appendmode = False
        gen_sepfiles = False
        gen_sepfiles_only = False '11/01/2005
        SetScriptFileNames()
        For i = 0 To 3
            actual_gen_filename(i) = ""
            DL_gen_filename(i) = ""
        Next i
        twopass = False
        twopass_delay = 0
        diff_file = DATACOMP_DEFAULT_DIFFFILE
        diff_file_in = ""
        gen_diff = False
        ignore_diff_in_tstamp_scale = False '02/03/2011
        orderby_mask(0) = "" '12/13/2014
        orderby_mask(1) = "" '12/13/2014
        numeric_compare = 2 ' 02/09/2021

        actual_reportfile = "" ' 4.00
        actual_diff_file = ""
        actual_diff_in = ""
        twopass_use_parameterized_query = True ' 03/26/2011
        doing_mult_compare = False

        ' 02/09/2021
        gen_inserts = True
        gen_updates = True
        gen_deletes = True
        gen_updates_as_delete_insert = False '03/27/2016
        gen72 = False '03/26/2019

        show_script_file = 0 '12/20/2019
        run_script_file = 0 '02/28/2016
        run_script_stoponerror = True '03/11/2017
        run_script_logfile = DATACOMP_DEFAULT_RUNLOG '03/16/2016
        run_script_onlylogerrors = True '03/30/2016
        have_run_script = False '03/16/22016

        xl_rpt_write = False '02/16/2020
        xl_rpt_filename = DATACOMP_DEFAULT_XLRPT '02/16/2020
        xl_rpt_sheetname = "<tname>" '02/16/2020
        xl_rpt_file_format = "2010" '02/16/2020
        xl_rpt_onlydiff = True '02/16/2020

        ' Counters are cleared too, so a reset object reports no prior run.
        reset_counts()
    End Sub
    ''' <summary>
    ''' Default paths come from the query folder option, and multi-compare mode places them in a
    ''' "compare" subfolder. For example, folder C:\q gives C:\q\compare\datacomp_report.txt. suffix
    ''' is always empty here.
    ''' </summary>
    Private Sub SetDefaultFileNames() ' 06/09/2008
        Dim folder As String
        Dim suffix As String ' 09/11/2008
        folder = opt.querydir.value ' 02/11/2011
        suffix = ""
        If Doing_Comp_Mult Then
            folder = folder & "\compare"
            suffix = "" ' 05/03/2010
        End If

        DATACOMP_DEFAULT_GENFILE = folder & "\datacomp_script" & suffix & ".sql"
        DATACOMP_DEFAULT_RPTFILE = folder & "\datacomp_report" & suffix & ".txt"
        DATACOMP_DEFAULT_DIFFFILE = folder & "\datacomp_diff" & suffix & ".txt"
        DATACOMP_DEFAULT_XLRPT = folder & "\datacomp_xlrpt" & suffix & ".xlsx" '02/16/2020
        DATACOMP_DEFAULT_RUNLOG = folder & "\datacomp_runlog" & suffix & ".txt" '03/16/2016


    End Sub
    ''' <summary>
    ''' Zeroes only the run results and leaves options alone, so it can be called between runs as
    ''' well as from SetDefaults.
    ''' </summary>
    Sub reset_counts()
        report_rows_written = 0
        rows_read1 = 0 ' 08/08/2008'08/12/2008
        rows_read2 = 0 ' 08/08/2008'08/12/2008
        rows_compared_ok = 0
        rows_in_tab1_not_in_tab2 = 0
        rows_in_tab2_not_in_tab1 = 0
        rows_different = 0
        comp_rc = 0 ' 08/10/2008
        num_script_statements = 0 '05/26/2010
        num_script_statementsA = 0
        num_script_statementsU = 0
        num_script_statementsI = 0
        num_script_statementsD = 0
    End Sub

    'Constructors

    Sub New(Optional ByVal DoingCompMult As Boolean = False) ' 06/09/2008
        ' The mode must be stored before SetDefaults, whose default paths depend on it.
        Doing_Comp_Mult = DoingCompMult
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Copies by writing this object's spec and parsing it into a new object of the same mode, so
    ''' only settings that To_String emits are carried over. Counters, actual and DL paths, and
    ''' diff_file_in start at defaults. In multi-compare mode the per-side table, query, key and
    ''' column settings are not in the spec either, and the FromString result is not checked.
    ''' </summary>
    Function Clone() As Object ' 06/09/2008
        Dim other As New datacomp_options_type(Doing_Comp_Mult)
        Dim s As String
        s = To_String(False)
        other.FromString(s)
        Return other
    End Function

    '07/08/2021
    Sub SetScriptFileNames() ' 06/09/2008)
        Dim base_name As String
        base_name = gen_filename(0)
        gen_filename(1) = file_addtoname(base_name, "U")
        gen_filename(2) = file_addtoname(base_name, "I")
        gen_filename(3) = file_addtoname(base_name, "D")
    End Sub
    ReadOnly Property DoingMultCompare As Boolean ' 06/09/2008
        Get
            Return Doing_Comp_Mult
        End Get
    End Property
    ReadOnly Property IsSingleScriptFile As Boolean ' 02/14/2010
        'Once a database object has a "<", we treat generated scripts as multiple files
        Get
            ' True when gen_filename(0) contains no "<", e.g. "C:\q\script.sql" gives True and
            ' "C:\q\<x>.sql" gives False.
            Return (InStr(gen_filename(0), "<") = 0)
        End Get
    End Property
End Class
