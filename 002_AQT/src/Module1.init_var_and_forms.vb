' Resets the program's shared module-level state to starting values, applies the chosen colour
' scheme to forms, and seeds a database group with its built-in system queries. init_var
' overwrites window sizes, option fields, license fields, history records and collections, so any
' setup a form wants to change must be applied after it runs. load_system_sql builds detail frames
' for query, grid and chart objects. For each entry it takes the lowest free query number from
' load_system_get_unused_query, which rescans the group's sysqueries, so numbers stay unique only
' if each query is added before the next number is requested. initialise_form collects controls up
' to five levels deep and recolours them only when system colours are on, and set_debug_file turns
' the debug file option into a full path.
Option Explicit On

Imports System.Drawing.Design
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Viewers
Imports System.Reflection
Imports System.IO
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Microsoft.Win32
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.XlsIO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Partial Module Module1
    ''' <summary>
    ''' Puts every shared variable back to an empty, zero, False or freshly created value, so a
    ''' later caller starts from a known state. Collections and arrays are replaced rather than
    ''' emptied, so anything still holding an old collection keeps its old contents.
    ''' </summary>
    Public Sub init_var()
        ' Any failing statement jumps to errorhandler, whose Resume Next continues at the
        ' statement after the failing one, so one bad assignment does not stop the rest of the
        ' reset.
        On Error GoTo errorhandler

        dbanewtab_schema_id = ""
        dbanewtab_tname = ""
        dbanewtab_tabname = ""
        dbanewtab_tabname_id = ""
        dbanewtab_db = Nothing
        dbanewtab_schema = ""
        dbanewtab_dbname = ""

        ' The path is built from the executable's folder, so it does not depend on the current
        ' working directory.
        helpfile = My.Application.Info.DirectoryPath & "\aqtv11.chm" 'name of help file to use, containing AQT help text

        ' regtype is cleared again to an empty string in the license block further down, so after
        ' init_var finishes its value is empty, not "?".
        ModLicense.regtype = "?"
        LicenseServerFail = False

        ' sess is replaced again near the end of this routine, so the session object that survives
        ' init_var is the later one.
        sess = New ModSession

        startupmsg = ""

        'this defines the encoding type for reading and writing text files
        enc_8bit_Ascii = System.Text.Encoding.GetEncoding(1252) 'win codepage 1252 = "Western European"

        ' Sequence counters restart from zero whenever init_var runs.
        dbatab_seq = 0
        dbasql_seq = 0
        dbaqb_seq = 0
        dbamon_seq = 0
        dbaoraout_seq = 0
        dbachart_seq = 0
        dbadata_seq = 0

        monclosemsg = False
        ' New empty containers replace the database and group tables, dropping any earlier
        ' contents.
        Databases = New AQTDatabases
        DatabaseGroups = New Collection
        DB_Groups = New AQTDBGroups() 'table of groups of databases

        ' ReDim without Preserve gives words indices 0 to 1000 and discards earlier contents
        ' before init_array clears it.
        ReDim words(1000)
        Call init_array(words)

        sql_toolbar_onerow = False
        sql_toolbar_width = 0

        aqtver = ""

        ' Date.FromOADate(0) is the OLE Automation base date; it serves here and in the history
        ' records below as the empty date value.
        date_expiry_checked = Date.FromOADate(0)

        DLIM = 0
        errmsg = ""
        return_parms = ""
        ' These Int16 counters are reused by the nested loops below and can hold values only up to
        ' 32767.
        Dim i, j As Int16
        Dim col As Int16
        i = 0
        j = 0
        col = 0

        hostname = ""

        dec_delimiter_is_comma = False
        last_result = ""

        numprefs = 0
        regstartkey = 0  'trial start date
        regstartkeyU = 0
        regstartkeyV = 0

        regcarry = 0
        regcarryU = 0
        regcarryV = 0
        schema_comp = ""
        title_comp = "" 'database display title from history file
        tabname_comp = "" 'table name in connect string from history file
        signon_uid = "" 'from cmd line signon argument
        signon_pwd = "" 'from cmd line signon argument
        realuser = "" 'real mssql server account name
        signon_dbs = "" 'databases to be passed from cmd line
        quotestrings = False
        Call init_array(lstsql_array)
        Call init_array(lstop_array)

        txtdetail = ""
        part1 = 0
        part2 = 0
        part1U = 0
        part2U = 0
        part1V = 0
        part2V = 0

        query_sql = ""  'sql we submit from graph

        msgbox_fontname = ""
        msgbox_fontsize = 0
        sql_fontname = ""
        sql_fontsize = 0
        sql_fontbold = False

        savedirs = New Collection
        savetabs = New Collection
        saveinsert_fname = New Collection
        savequerys = New Collection
        savefind1 = New Collection
        savefind2 = New Collection

        ralmevel = False 'will be set in init_license()
        aqtv11user = True 'will be set in init_license()

        dbugfile = ""
        doing_click = False
        colinfo_err = ""

        days_left_in_ee_trial = 0 'user message for VE users

        sql_keywords_file = ""
        sql_keywords_Intell_file = ""
        ExitCode = 0

        frmquery_tabname = "" 'general variables for querying to form the querygrid
        frmquery_query = ""

        dbadate_result = ""
        last_save_time = 0
        reg_start_date = ""
        fname_export = ""

        Call init_array_bool(msgflag)
        dbahist_return = False
        dbaselrel_return = Nothing
        dbarename_file = ""
        dbatabfilt_value = ""
        sqlexec_numrows = 0

        diagrec = ""
        dodiag = False

        lobfileseq = 0
        lobfiledir = ""
        copylobdir = ""
        batchmode = False
        batchmode_mode_online = False
        startup_dbs = Nothing
        batchlog = ""
        batchfile = ""
        batch_fdir = ""
        startupmode = 0
        oem_mode = False
        batchapp = "" 'name of calling app if batch mode
        batchfilein = ""
        batchfileout = ""
        batchfileintime = ""

        changeconfig = False
        changeadmconfig = False
        errplace = ""
        sortmsg = ""
        setting_up = ""
        numtabs = 0
        tabnum = 0
        savesql = ""
        history_error = ""
        abort = False 'for monitor window
        abort2 = False
        formload = False
        dbug = False 'turn debug info on or off
        Call init_array(Parms)
        savepatt = ""
        dbasave_ok = False
        dbasave_fname = ""
        dbasave_runfromfile = False
        dbasave_multfiles = New Collection
        Call init_array(indkeyname)
        ' Only rows 1 to 4 and columns 1 to 40 of indname are cleared; row 0 and column 0 keep
        ' whatever they held.
        For i = 1 To 4
            For j = 1 To 40
                indname(i, j) = ""
            Next j
        Next i
        Call init_array_int(coldbnum)
        Call init_array_int(indnum)
        Call init_array(pkname)
        ' Only entries 1 to 4 of indunique are reset; entry 0 is left as it was.
        For i = 1 To 4
            indunique(i) = False
        Next i
        numparms = 0
        words_count = 0
        gotparms = False
        dbamsgwrap = False

        copycoldelim = ""  'don't lose these from command line
        copyrowdelim = ""
        copyhead = 0
        copytype = 0  'related to copyquote
        copyquote = 0
        copyoptions_changed = False
        msgfilename = ""
        genfilename = ""

        Call init_array(index_tabname)
        Call init_array(index_dbname)
        pk_tabname = ""
        pk_dbname = ""

        wintempdir = ""

        query_results_rows = 0
        query_results_cols = 0
        query_results_col_limit = 0
        j = 0
        ' Both dimensions are cleared from index 1 up to SQL_ODBC_VER inclusive; row 0 and column
        ' 0 of query_results_basic are not touched by this loop.
        For i = 1 To SQL_ODBC_VER
            For j = 1 To SQL_ODBC_VER
                query_results_basic(i, j) = ""
            Next j
        Next i
        query_results_rows_basic = 0
        query_results_cols_basic = 0
        proc_sql = ""
        proc_rc = 0

        modjoinno = 0
        dbasqlcol_calltype = ""
        getsavedquery = ""
        Call init_array(syntax_words)
        dbasource_text = ""
        monclosemsg = False
        tablesonly = False
        doexit = False
        xlalreadyopen = False
        xlfirsttime = False
        prevop = ""
        prevlevel = 0

        showhelper = False
        comresult = ""
        dbanewtab_tabonly = False
        dbanewtab_schemaonly = False
        dbanewtab_type = ""
        dbanewtab_tabname = ""
        dbanewtab_query = ""
        dbanewtab_db = Nothing
        dbanewtab_dbname = ""
        dbanewtab_schema = ""
        dbanewtab_tabname_quoted = ""
        dbanewtab_tablelist = Nothing
        dbanewtab_tname = ""
        dbanewtab_schema_id = ""
        dbanewtab_tabname_id = ""
        dbanewtab_show_objects = False
        msgboxshowlen = False
        dbarowcol_return = False
        dbarowcol_val = ""
        dbarowcol_selected_fromlist = False
        datasearch_string = ""
        datasearch2_string = ""
        datasearch_style = 0
        datasearch_return = 0
        search_string = ""
        search_case = 0
        search_fwd = 0
        search_whole = 0
        search_return = False
        search_repl = False
        syntax_tabs = 0
        syntax_numtabs = 0
        syntax_autoindent = 0

        dbapk_return = False
        dbatabexp_ok = False
        function_name = ""
        get_directory_init = ""
        optexpldet = False
        optexpldetpos = 0
        opt_backimage = ""
        optauthname = ""
        opt_num_recent_databases = 0
        optsql_listboxpos = 0
        optsql_showdata = False
        optsql_changed = False
        optsql_linenumbers = False
        optsql_wrapmode = False
        optsql_tab = 0
        opt_use_xp_toolbar = ""
        opt_always_use_period_delim = False
        optsql_cols_sorted = 0
        optcompdbs = ""
        optcomp_compareby = 0
        opt_enable_parms = False
        optsavesorted = True
        optsavesortkey = 0
        optsavesortorder = 0
        opt_plain_menus = False
        opt_log_show_state = False
        opt_log_show_num = False
        opt_script_blank = False
        opt_errcodes = ""
        got_errcodes = False
        history_filename_new = ""
        history_filename_proc_new = ""
        hist_show_sql = ""
        pivot_file = ""
        ' keywords1_exists is computed once here by fileexists on the file beside the executable,
        ' so it reflects the disk only at the moment init_var runs.
        keywords1_file = My.Application.Info.DirectoryPath & "\keywords.txt"
        keywords1_exists = fileexists(keywords1_file, True)

        batch_script_file = "" 'when using a script to control batch operations

        load_options = New AQTLoadOptions(False) 'no file loaded yet

        audit = New AQTAuditInfo 'when was database loaded, what was source etc

        ' SQLHistory is created only when it is Nothing; an existing instance is kept and every
        ' field is cleared, so other holders of that reference see the cleared values.
        If SQLHistory Is Nothing Then
            SQLHistory = New ModHistory.SQL_History
        End If
        With SQLHistory
            .key = ""
            .sqltext = ""
            .time = Date.FromOADate(0)
            .result = ""
            .elapsed = ""
            .savedas = ""
            .query = ""
            .querytime = ""
            .dbs = ""
            .expl = ""
            .runfrom = ""
        End With

        'if setups are to be changed they should be changed in form_open after a call to this subroutine
        For i = 0 To window_info.GetUpperBound(0)
            ' Every slot from 0 to the array's upper bound gets a fresh AQTWindowInfo, discarding
            ' any earlier sizes.
            window_info(i) = New AQTWindowInfo
        Next
        ' This explicit size must come after the loop above, which would otherwise replace the
        ' slot with a default AQTWindowInfo.
        window_info(SQL_QUALIFIER_TERM).Width = 870
        window_info(SQL_QUALIFIER_TERM).Height = 700

        mdimax = False 'form has not been maximized

        j = 0
        colinfo_lastslot = 0

        If ProcHistory Is Nothing Then
            ProcHistory = New ModHistory.proc_history_type
        End If
        With ProcHistory
            .pcreator = ""
            .pname = ""
            .dbs = ""
            .time = Date.FromOADate(0)
            .elapsed = ""
            .Parms = ""
            .result = ""
        End With

        procparmnum = 0  'all related to stored procedures
        procparmnum_disp = 0
        Call init_array(parmval)
        procretval = False
        proc_db = Nothing

        ' Each slot from 0 to SQL_ODBC_VER inclusive is created if missing, then cleared, so an
        ' existing sendto_type object is reused.
        For i = 0 To SQL_ODBC_VER
            If sendto(i) Is Nothing Then
                sendto(i) = New sendto_type
            End If
            With sendto(i)
                .descr = ""
                .fType = ""
                .prog = ""
                .default_Renamed = False
            End With
        Next i

        If pivot_options Is Nothing Then
            pivot_options = New pivot_options_type
        End If
        ' The group_cols loop runs after Initialize, so it writes into the array as Initialize
        ' leaves it.
        With pivot_options
            .group_cols_num = 0  'number of group_cols specified
            .Initialize()
            For i = 0 To SQL_ODBC_VER
                .group_cols(i) = ""
            Next
            .pivot_col = "" 'report column to be displayed
            .analysis_col = ""
            .sort_cols = False
            .do_pivot = False 'if true, we know we have to pivot the column
            .no_anal_col = False 'used to indicate that an analysis column has not been specified in the .aqt file
            .pivot_col_type = "" 'N if numeric, D if date or time
            .use_buckets = False
            .num_buckets = 0
            .buckets_inc_null = False
            .buckets_inc_last = False
            .tabulation = False 'are we creating a tabulation at the moment?
        End With

        ' Unlike the other records here, xdb_join is only created when missing; its fields are not
        ' reset by init_var.
        If xdb_join Is Nothing Then
            xdb_join = New xdb_join_type
        End If
        pass_where_return = False
        pass_where_action = ""
        ' Both dimensions of sql_tab_pkcols run from 0 to SQL_ACCESSIBLE_PROCEDURES inclusive, so
        ' row and column 0 are cleared here.
        For i = 0 To SQL_ACCESSIBLE_PROCEDURES
            For j = 0 To SQL_ACCESSIBLE_PROCEDURES
                sql_tab_pkcols(i, j) = ""
            Next j
        Next i
        sql_newtab_return = 0
        dbajoin_return = False
        sql_gui_closing = False
        Call init_array(sql_where_ops)
        sql_where_ops_count = 0
        dbanewtab_comfrom = ""
        sql_linestyle = False
        sql_joinlines = False
        opt_chgtabs = False
        gui_setting_up = False
        old_screen_msgid = ""

        ' Each seltabs slot from 0 to SQL_ACCESSIBLE_PROCEDURES is created if missing and then has
        ' every field cleared; seltabsnum is set to zero after the loop.
        For i = 0 To SQL_ACCESSIBLE_PROCEDURES
            If seltabs(i) Is Nothing Then
                seltabs(i) = New seltab_type
            End If
            With seltabs(i)
                .Name = ""
                .rownum = 0
                .tabnum = 0
                .Schema = ""
                .tabname = ""
                .tabname_quoted = ""
                .schema_id = ""
                .tabname_id = ""
                .objtype = ""
                .joinwhere = ""
            End With
        Next i
        seltabsnum = 0

        fk_tabname = ""
        fk_dbname = ""
        ix_dbname = ""
        ix_schema = ""
        ix_tabname = ""
        history_filename = ""
        history_filename_proc = ""
        sql_gotsomeparms = False
        x = 0 'counter for parms

        opt_flag = ""
        optmdialign = 0
        optmdisize = 0
        optmwrap = False
        optmdishrink = False
        optmdicap = 0
        opt_display_windowlist_icon = False

        flag1 = False

        ' Each license value is cleared along with its U and V variants, and all expiry flags
        ' become False, so nothing from an earlier call survives.
        ModLicense.regtype = ""
        ModLicense.regname = ""
        ModLicense.regnameU = ""
        ModLicense.regnameV = ""

        ModLicense.reg_trial_expiry_date = Date.FromOADate(0)
        ModLicense.version_trial_expired = False
        ModLicense.regkey_expired = False
        ModLicense.regkeyU_expired = False
        ModLicense.regkeyV_expired = False
        ModLicense.regkey = ""
        ModLicense.regtdays = 0
        ModLicense.regdate = 0
        ModLicense.regkeyU = ""
        ModLicense.regkeyV = ""
        ModLicense.reghash = ""
        ModLicense.reghashU = ""
        ModLicense.reghashV = ""
        usercode = ""
        syscode = ""

        ddlfname = ""
        ddlouttype = ""
        loaddatagrid = False
        outlen = 0
        batch_stoponerror = False
        nonreg_msg = ""
        unreg = ""
        copymsg = ""
        unreg2 = ""
        printtit = "" 'used to name printed output
        outseq = 0
        ddlschema = ""

        copy_msg = ""

        sqlfilter = ""
        osqlfilter = ""
        get_vals_db = Nothing
        get_vals_tname = ""
        get_vals_cname = ""
        get_vals_where = ""
        get_vals_val1 = ""
        get_vals_val2 = ""
        get_vals_opt = 0
        get_vals_numitems = 0
        get_vals_coltype = ""
        batch_parms = New Collection
        odbc_parms = New Collection
        batch_parms_filename = ""
        batch_parms_changed = False

        ' init_admin is called after the license fields are cleared and before the toolstrip
        ' colours are assigned.
        init_admin()

        'select: record/cell selected
        TS_SelectColor = System.Drawing.Color.FromArgb(CType(193, Byte), CType(210, Byte), CType(238, Byte))
        ' Each byte is an explicit red, green and blue component; FromArgb with three arguments
        ' gives a fully opaque colour.
        TS_SelectColorBorder = System.Drawing.Color.FromArgb(CType(49, Byte), CType(106, Byte), CType(197, Byte))

        'checked: e.g. prev show data menu item
        TS_CheckedColor = System.Drawing.Color.FromArgb(CType(225, Byte), CType(230, Byte), CType(232, Byte))
        ' Color is a structure, so this copies the current value; a later change to
        ' TS_SelectColorBorder does not reach TS_CheckedColorBorder or TS_PressedColorBorder.
        TS_CheckedColorBorder = TS_SelectColorBorder

        ' checked and selected
        TS_PressedColor = System.Drawing.Color.FromArgb(CType(152, Byte), CType(181, Byte), CType(226, Byte))
        TS_PressedColorBorder = TS_SelectColorBorder

        TS_BackColor = SystemColors.ButtonFace

        load_files = New Collection
        load_tables = New Collection
        load_tables_source = New Collection
        load_files_excel = New Collection
        load_files_json = New Collection

        abortddl = False

        ' Both registry paths end with a backslash so subkey names can be appended directly. The
        ' current-user path follows the layout that VB's SaveSetting and GetSetting use under
        ' HKEY_CURRENT_USER.
        LocalMachineRegName = "SOFTWARE\Zalvitra\AQT\"
        CurrentUserRegName = "Software\VB and VBA Program Settings\Zalvitra\"

        ' ReDim gives each array the indices 0 and 1 and drops any earlier contents.
        ReDim last_parms(1)  'last params to commands we issue
        ReDim last_query_results(1) 'last results of queries we issue

        global_errors = ""

        ' After the loop, each slot i it fills holds Chr(i), the character whose code is i.
        ReDim nonprint_chars(SQL_MAX_OWNER_NAME_LEN - 1)
        For i = 0 To SQL_MAX_CURSOR_NAME_LEN
            nonprint_chars(i) = Chr(i)
        Next i

        ' encryption salt
        encsalt = "ENCRYPTION_SALT_PLACEHOLDER"

        'when initalised it is assumed that the session is open
        sess = New ModSession
        ' SessionOpenClose is set True right after sess is recreated, so the flag matches the new
        ' session object.
        SessionOpenClose = True

        BetaExpiryDate = DateSerial(2022, 8, SQL_MAX_CURSOR_NAME_LEN)

        ' Exit Sub keeps normal completion from falling into the error handler.
        Exit Sub

errorhandler:
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets the form's icon from dbamdi and prepares its main menu. When system colours are enabled
    ''' or forced, it replaces hard-coded light colours with system colours. On Error Resume Next
    ''' means a control that rejects a property skips only that one statement.
    ''' </summary>
    Public Sub initialise_form(ByRef f As Form, Optional AlwaysUseSystemColors As Boolean = False)
        'initialise a form (and its controls) with selected browse form color scheme etc
        On Error Resume Next
        f.Icon = dbamdi.Icon
        If f.MainMenuStrip IsNot Nothing Then
            init_menubar(f.MainMenuStrip)
        End If
        If dbug Then Call mod_trace("form_init", f.Name, "", "", "", "", "", "", "")
        ' Five nested loops flatten the control tree into cls, so controls nested deeper than five
        ' container levels are never recoloured.
        Dim cls As Collection = New Collection
        For Each c1 As Control In f.Controls
            cls.Add(c1)
            For Each c2 As Control In c1.Controls
                cls.Add(c2)
                For Each c3 As Control In c2.Controls
                    cls.Add(c3)
                    For Each c4 As Control In c3.Controls
                        cls.Add(c4)
                        For Each c5 As Control In c4.Controls
                            cls.Add(c5)
                        Next c5
                    Next c4
                Next c3
            Next c2
        Next c1

        ' The block runs when either opt.UseSystemColors.value or AlwaysUseSystemColors is True;
        ' when both are False, only the icon, menu and trace steps take effect.
        If opt.UseSystemColors.value Or AlwaysUseSystemColors Then 'force set browse forms to black letters on grey for generality on different monitors colour modes
            f.BackColor = SystemColors.Window
            f.ForeColor = SystemColors.WindowText

            For Each c As Control In cls

                ' Turning off UseVisualStyleBackColor lets a checkbox show its BackColor instead
                ' of the theme's background.
                If TypeOf c Is System.Windows.Forms.CheckBox Then
                    Dim cb1 As CheckBox = CType(c, CheckBox)
                    cb1.UseVisualStyleBackColor = False
                End If


                ' Input controls always get Window colours. A blue label on white or transparent
                ' becomes highlight colours. Any other control changes only if it has dark text on
                ' a light background.
                If TypeOf c Is ComboBox Or TypeOf c Is ListBox Or TypeOf c Is TextBox Then
                    c.BackColor = SystemColors.Window
                    c.ForeColor = SystemColors.WindowText
                ElseIf TypeOf c Is Label And c.ForeColor = Color.Blue And (c.BackColor = Color.White Or c.BackColor = Color.Transparent) Then
                    c.ForeColor = SystemColors.HighlightText
                    c.BackColor = SystemColors.Highlight
                Else
                    ' For example, a control with Black text on White becomes ControlText on
                    ' Control, while one with red text keeps its colours because its ForeColor
                    ' matches none of the three.
                    If (c.ForeColor = Color.Black Or c.ForeColor = SystemColors.WindowText Or c.ForeColor = SystemColors.ControlText) And (c.BackColor = Color.White Or c.BackColor = SystemColors.Window Or c.BackColor = Color.Transparent) Then
                        c.BackColor = SystemColors.Control
                        c.ForeColor = SystemColors.ControlText
                    End If
                End If

                ' This check runs after the general branches, so a Userlabel always ends with
                ' these values whatever branch it took; init_colors is called only after every
                ' colour property is assigned.
                If TypeOf c Is Userlabel Then
                    'special treatment for userlabel labels
                    Dim ul As Userlabel = CType(c, Userlabel)
                    ul.ForeColor = SystemColors.ControlText
                    ul.BackColor = SystemColors.Control
                    ul.MouseOverColor = SystemColors.MenuHighlight
                    ul.CheckedColor = SystemColors.MenuHighlight
                    ul.BaseColor = SystemColors.Control

                    ul.ForeColor = SystemColors.ControlText
                    ul.CheckedForeColor = SystemColors.HighlightText
                    ul.MouseOverForeColor = SystemColors.HighlightText
                    ul.init_colors()
                End If
            Next c
        End If


    End Sub

    ''' <summary>
    ''' Only IsBalloon is set, giving rectangular tooltips; other ToolTip properties keep their
    ''' current values.
    ''' </summary>
    Public Sub initialise_tooltip(ByVal tt As ToolTip)
        ' set standard defaults - square box, colour
        tt.IsBalloon = False
    End Sub

    ''' <summary>
    ''' Returns the lowest number from 1 to 500 that no query in dbg.sysqueries uses, or 0 when all
    ''' 500 are taken. For example, with queries 1, 2 and 4 present the result is 3. Query numbers
    ''' outside 1 to 500 are ignored when marking slots.
    ''' </summary>
    Function load_system_get_unused_query(ByRef dbg As AQTDBGroup) As Int16
        Dim i As Int16
        Dim n As Int16
        Dim q As ExSysQuery
        ' Indices run from 0 to 500; slot 0 is never used, so a query number maps straight to its
        ' slot.
        Dim used_query(500) As Boolean
        load_system_get_unused_query = 0
        For i = 1 To 500
            used_query(i) = False
        Next
        For Each q In dbg.sysqueries
            n = q.querynum
            ' The range test is evaluated before the array is indexed, so zero, negative or
            ' too-large numbers never reach used_query.
            If n > 0 And n <= 500 Then
                used_query(n) = True
            End If
        Next q
        ' Scanning upward from 1 makes the first gap win, so numbers freed by removed queries are
        ' handed out again before higher ones.
        For i = 1 To 500
            If Not used_query(i) Then
                load_system_get_unused_query = i
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Adds three detail frames to dbg, for AQT_QUERY, AQT_GRD and AQT_XCF. Each frame's entries
    ''' point through their query field at a new ExSysQuery appended to dbg.sysqueries. If no free
    ''' number remains, the routine stops at once, leaving the entry just added with no query number
    ''' and later frames unbuilt.
    ''' </summary>
    Sub load_system_sql(ByRef dbg As AQTDBGroup)
        On Error GoTo errorhandler

        'initial population of system queries when connecting to a new group

        'each object may have a number of related actions
        'we create the frame for this here as the first command along with one or more queries
        Dim i As Int16
        Dim sqry As ExSysQuery
        'query system queries
        Dim e As AQTCfjObjDetail = New AQTCfjObjDetail
        ' The frame is added to dbg before it is filled; because it is an object reference, the
        ' assignments that follow still show through the collection.
        dbg.ObjDetails.Add(e)
        e.header = AQT_QUERY
        e.obj_type(1) = AQT_QUERY
        Dim ae As AQTCfgObjDetailEntry = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "SQL Text"

        ' Each call rescans dbg.sysqueries, so the number returned depends on every query added
        ' before it.
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Text for query"
        sqry.text = AQT_QUERY
        ' The type code (X, D, S or CH in this routine) is only stored here; how each is handled
        ' is decided by whatever reads sysqueries.
        sqry.type = "X"
        sqry.cols.Add(New ExSysQueryCol("Text"))
        ' Adding sqry here marks i as used before the next call to load_system_get_unused_query;
        ' without it, the next entry would get the same number.
        dbg.sysqueries.Add(sqry)

        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Contents (first 30 rows)"
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i

        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = ""
        sqry.text = AQT_QUERY
        sqry.type = "D"
        sqry.cols.Add(New ExSysQueryCol("Query"))
        dbg.sysqueries.Add(sqry)

        'grid.
        e = New AQTCfjObjDetail
        dbg.ObjDetails.Add(e)
        e.header = AQT_GRD
        e.obj_type(1) = AQT_GRD
        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "SQL Text"

        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "SQL for"
        sqry.text = "grd1"
        sqry.type = "X"
        ' The grid's SQL text query uses HIST_SQL as its single column name rather than a literal
        ' title.
        sqry.cols.Add(New ExSysQueryCol(HIST_SQL))
        dbg.sysqueries.Add(sqry)

        'grid
        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Details of Saved Results"
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Details of"
        sqry.text = "grd2"
        sqry.type = "S" 'special
        ' Entries of type S carry two columns, Parameter and Value, in that order.
        sqry.cols.Add(New ExSysQueryCol("Parameter"))
        sqry.cols.Add(New ExSysQueryCol("Value"))
        dbg.sysqueries.Add(sqry)

        'grid
        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Sample of Saved Results (first 100 rows)"
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Display of"
        sqry.text = "grd3"
        sqry.type = "S" 'special
        sqry.cols.Add(New ExSysQueryCol("Parameter"))
        sqry.cols.Add(New ExSysQueryCol("Value"))
        dbg.sysqueries.Add(sqry)

        'chart system queries
        e = New AQTCfjObjDetail
        dbg.ObjDetails.Add(e)
        e.header = AQT_XCF
        e.obj_type(1) = AQT_XCF
        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Chart"
        'now get query numbers
        'first is the XCF which will need its own query definition
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Chart for"
        sqry.text = "xcf1"
        sqry.type = "CH"
        sqry.cols.Add(New ExSysQueryCol("chart"))
        dbg.sysqueries.Add(sqry)

        'chart definition
        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Details of Chart"
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Details of"
        sqry.text = "xcf2"
        sqry.type = "S" 'special
        sqry.cols.Add(New ExSysQueryCol("Parameter"))
        sqry.cols.Add(New ExSysQueryCol("Value"))
        dbg.sysqueries.Add(sqry)


        ae = New AQTCfgObjDetailEntry
        e.ObjDetailEntry.Add(ae)
        ae.title = "Chart SQL"
        i = load_system_get_unused_query(dbg)
        If i = 0 Then 'fatal - can't find a spare query number
            Exit Sub
        End If
        ae.query = i 'query number which will hold sql info from .aqt definition
        sqry = New ExSysQuery
        sqry.querynum = i
        sqry.label = "Chart SQL"
        sqry.text = "xcf3"
        sqry.type = "X"
        sqry.cols.Add(New ExSysQueryCol(HIST_SQL))

        ' The last query is added before Exit Sub, so all nine numbers handed out are recorded in
        ' dbg.sysqueries when no number runs short.
        dbg.sysqueries.Add(sqry)

        Exit Sub

errorhandler:
        ' The error is reported with the routine name, then Resume Next continues at the following
        ' statement, so one failed step does not stop the remaining frames.
        Call err_msg_simple("load_system_sql", Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' A name containing a backslash is used as given. Any other name is placed in opt.defdir. For
    ''' example, trace.txt with defdir C:\Work gives C:\Work\trace.txt, and an empty option gives
    ''' C:\Work\aqtdebug.txt.
    ''' </summary>
    Sub set_debug_file()
        Dim s As String
        s = opt.DebugFileName.value
        If s = "" Then s = "aqtdebug.txt"
        ' InStr returns 0 when no backslash is found, so only names with at least one backslash
        ' are treated as full paths.
        If InStr(s, "\") > 0 Then
            dbugfile = s
        Else
            dbugfile = opt.defdir.value & "\" & s
        End If
    End Sub

    Sub unused_set_options_fixed(ByRef f As dbaoptions)
        'set some options default which cannot be redefined in dbaoptons form
        'called from dbaoptions - put for restriction of some options when registered for different versions EE, VE etc.
    End Sub


End Module
