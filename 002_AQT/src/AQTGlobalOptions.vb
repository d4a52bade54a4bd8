''' <summary>
''' Holds the application's option set. Each public field is a typed option object that one of the
''' Add*Option helpers creates in the constructor and also appends to the private optionlist
''' collection. All the load, save, reset, export, lookup and file-import loops walk optionlist, so
''' a field only takes part in them if it was registered through an Add* helper. LoadOptions reads
''' every option from registry_section, then applies set_options_fixed_new, derived defaults, the
''' licence row cap and a series of "Settings" overrides that force a value and lock it. Locked
''' options are then skipped by LoadOptionsFromFile. The constructor must run first because it
''' creates optionlist and sets registry_section.
''' </summary>
Friend Class AQTGlobalOptions
    ''' <summary>
    ''' Every registered option, in registration order. The order matters in two places: the
    ''' constructor's error handler reports the last entry, and lookups by name return the first
    ''' match. Collection indexes start at 1, so optionlist(optionlist.Count) is the most recently
    ''' added option.
    ''' </summary>
    Dim optionlist As Collection
    ''' <summary>
    ''' Reset to 0 at the start of each LoadOptions call. It is then incremented once for each
    ''' option whose LoadValue call leaves the shared locked flag True.
    ''' </summary>
    Public NumOptionsFound As Integer
    Public NumOptions_FromAQTOptions As Integer
    Public AQTOptions_File As String
    ''' <summary>
    ''' Section name handed to every option's LoadValue and SaveValue. It is set once in the
    ''' constructor, before any option is registered.
    ''' </summary>
    Friend registry_section As String

    Public uncommitted_read As AQTOptionBoolean
    Public use_odbc_functions As AQTOptionBoolean
    Public useparms As AQTOptionBoolean
    Public prompt_query As AQTOptionBoolean
    ''' <summary>
    ''' Raw stored row-limit option. Callers that should see the licence cap go through the maxrows
    ''' property instead.
    ''' </summary>
    Public Vmaxrows As AQTOptionInteger
    Public stoponerror As AQTOptionBoolean
    Public timeout As AQTOptionInteger
    Public maxcol As AQTOptionInteger
    Public null_display As AQTOptionString
    Public quotenames As AQTOptionBoolean
    Public runsql As AQTOptionBoolean
    Public showrownum As AQTOptionBoolean
    Public newsqlwindow As AQTOptionBoolean
    Public newdatawindow As AQTOptionBoolean
    Public newguiwindow As AQTOptionBoolean
    Public linkdatawindow As AQTOptionBoolean
    Public chartstamps As AQTOptionBoolean
    Public numjust As AQTOptionBoolean
    Public close_when_all_windows_closed As AQTOptionBoolean
    Public semidelim As AQTOptionString
    Public prompt_to_close As AQTOptionBoolean
    Public showgby As AQTOptionBoolean
    Public dialog As AQTOptionBoolean
    Public readonlymode As AQTOptionBoolean
    Public enforce_safemode As AQTOptionBoolean
    Public mdicap As AQTOptionBoolean
    Public autocommit As AQTOptionBoolean
    Public CommitAfterEachQuery As AQTOptionBoolean
    Public grid_sel As AQTOptionBoolean
    Public allow_more_rows As AQTOptionBoolean
    Public more_rows_append As AQTOptionBoolean
    Public discint As AQTOptionInteger
    Public do_unicode As AQTOptionBoolean
    Public unicode_oracle As AQTOptionBoolean
    Public unicode_sqlserver As AQTOptionBoolean
    Public unicode_sybase As AQTOptionBoolean
    Public unicode_sybaseASA As AQTOptionBoolean
    Public unicode_cols As AQTOptionBoolean
    Public add_fetch_rows_for_db2 As AQTOptionBoolean
    Public adm_hide_adm As AQTOptionBoolean
    Public mult_same_window As AQTOptionBoolean
    Public mult_same_window2 As AQTOptionBoolean
    Public mult_blank As AQTOptionBoolean
    Public safemode As AQTOptionBoolean
    Public safenum As AQTOptionInteger
    Public safemode_remembered As AQTOptionBoolean

    Public sqlclear As AQTOptionBoolean
    Public rowcount As AQTOptionBoolean
    Public execdirect As AQTOptionBoolean
    Public replace_hex00 As AQTOptionBoolean
    Public prompt_tran As AQTOptionBoolean
    Public grid_format As AQTOptionBoolean
    Public bind_as_char As AQTOptionBoolean
    Public use_getdata_all As AQTOptionBoolean
    Public disable_save_pwd As AQTOptionBoolean
    Public disable_odbc_admin As AQTOptionBoolean
    Public disable_sysmon As AQTOptionBoolean
    Public right_trim As AQTOptionBoolean
    Public showfav As AQTOptionBoolean
    Public autosave As AQTOptionBoolean
    Public showsaved As AQTOptionBoolean
    Public ebcdic As AQTOptionBoolean
    Public show_user_in_dbname As AQTOptionBoolean
    Public taskbar_cap_width As AQTOptionInteger
    Public apply_layout_to_query As AQTOptionBoolean
    Public apply_layout_to_table As AQTOptionBoolean
    Public as400_show_headers As AQTOptionBoolean
    Public oracle_tochar_tstamp As AQTOptionBoolean
    Public postgres_setlimit As AQTOptionBoolean
    Public remove_comments As AQTOptionBoolean
    Public fixed_options As String
    Public use_server_name As AQTOptionBoolean
    Public oracle_replace_crlf As AQTOptionBoolean
    Public binary_display As AQTOptionInteger
    Public backcolor As AQTOptionColor
    Public deferred_prepare As AQTOptionBoolean
    Public cont_on_fetch_err As AQTOptionBoolean
    Public blob_showblob As AQTOptionBoolean
    Public blob_blob As AQTOptionBoolean
    Public blob_clob As AQTOptionBoolean
    Public blob_char As AQTOptionBoolean
    Public showlen As AQTOptionBoolean

    ''' <summary>
    ''' Of all the AQTOptionFile fields, only audit_dir is registered with CanBeDbsSpecificOption
    ''' True. Every other file option is created with False, so none of those appear in
    ''' LoadWinCombo.
    ''' </summary>
    Public defdir As AQTOptionFile
    Public inidir As AQTOptionFile
    Public querydir As AQTOptionFile
    Public DefExportDirectory As AQTOptionFile
    Public histdir As AQTOptionFile
    Public date_format As AQTOptionString
    Public time_format As AQTOptionString
    Public date_format_informix As AQTOptionString
    Public time_format_informix As AQTOptionString
    Public edit_check_number As AQTOptionBoolean
    Public showrowid As AQTOptionBoolean
    Public showrowvar As AQTOptionBoolean
    Public maxwidth As AQTOptionInteger
    Public maxheight As AQTOptionInteger
    Public minheight As AQTOptionInteger
    Public maxwidthSys As AQTOptionInteger
    Public audit_date As AQTOptionBoolean
    Public audit_on As AQTOptionBoolean
    Public audit_results As AQTOptionBoolean
    Public audit_sels As AQTOptionBoolean
    Public edit_prompt_update As AQTOptionBoolean
    Public edit_prompt_delete As AQTOptionBoolean
    Public edit_prompt_insert As AQTOptionBoolean
    Public edit_allow_delete As AQTOptionBoolean
    Public hist_diffname As AQTOptionBoolean
    Public hist_inc_script As AQTOptionBoolean
    Public hist_inc_gui As AQTOptionBoolean
    Public hist_inc_edit As AQTOptionBoolean
    Public hist_inc_upd As AQTOptionBoolean
    Public hist_inc_search As AQTOptionBoolean
    Public hist_inc_linked As AQTOptionBoolean
    Public hist_inc_find As AQTOptionBoolean
    Public hist_sql_length As AQTOptionInteger
    Public hist_inc_merge As AQTOptionBoolean
    Public prochist_diffname As AQTOptionBoolean
    Public exporthist_diffname As AQTOptionBoolean
    Public jobhist_diffname As AQTOptionBoolean
    Public mult_result_sets As AQTOptionBoolean
    Public edit_newline_top As AQTOptionBoolean
    Public stylesheet_name As AQTOptionString
    Public stylesheet_name_dbexplorerM As AQTOptionString
    Public stylesheet_name_dbexplorerR As AQTOptionString
    Public driverlist As AQTOptionString
    Public audit_file As AQTOptionString
    Public audit_Width As AQTOptionInteger
    Public audit_dir As AQTOptionFile
    Public audit_rows As AQTOptionInteger
    Public num_hist_entries As AQTOptionInteger
    Public db_fontname As AQTOptionString
    Public db_fontsize As AQTOptionInteger
    Public db_fontscript As AQTOptionInteger
    Public db_rowheight As AQTOptionInteger
    Public hist_fname As AQTOptionString
    Public prochist_fname As AQTOptionString
    Public write_export_history As AQTOptionBoolean
    Public export_history_fname As AQTOptionString
    Public job_history_fname As AQTOptionString
    Public idms_access_code_name As AQTOptionString
    Public idms_access_plan_name As AQTOptionString

    Public asyncmode As AQTOptionInteger
    Public showzerotime As AQTOptionBoolean
    Public dbexplorer_header_backcolor As AQTOptionColor
    Public dbexplorer_header_forecolor As AQTOptionColor
    Public EditorProgram As AQTOptionString
    Public EditorProgramArgs As AQTOptionString
    Public GroupWindowList As AQTOptionBoolean
    Public qualify_unqual_tabname As AQTOptionBoolean
    Public as400_sys_naming_convention As AQTOptionBoolean
    Public exclude_blob As AQTOptionBoolean
    Public only_look_at_UDRs As AQTOptionBoolean
    Public DisableDirectConnect As AQTOptionBoolean
    Public DisableFileDSN As AQTOptionBoolean
    Public DisableAccessConnect As AQTOptionBoolean
    Public WrapLimit As AQTOptionInteger
    Public db2explain_schema As AQTOptionString
    Public db2explain_queryno As AQTOptionInteger
    Public db2explain_use_visual_explain As AQTOptionBoolean
    Public db2explain_set_sqlid As AQTOptionBoolean
    Public job_directory As AQTOptionFile
    Public SaveSessionOnClose As AQTOptionInteger
    Public OpenSessionOnStart As AQTOptionInteger
    Public AutoSaveSession As AQTOptionBoolean
    Public AutoSaveSessionPeriod As AQTOptionInteger
    Public StartupSession32 As AQTOptionString
    Public StartupSession64 As AQTOptionString

    'Colours etc.
    Public SQL_BackColor As AQTOptionColor
    ''' <summary>
    ''' The syntax-colour fields are registered under prefixed names built in the constructor, such
    ''' as "SQL_Keyword_ForeColor". The stored key therefore comes from the prefix string, not from
    ''' the field name.
    ''' </summary>
    Public SQL_Text_ForeColor As AQTOptionColor
    Public SQL_Text_BackColor As AQTOptionColor
    Public SQL_Keyword_ForeColor As AQTOptionColor
    Public SQL_Keyword_BackColor As AQTOptionColor
    Public SQL_String_ForeColor As AQTOptionColor
    Public SQL_String_BackColor As AQTOptionColor
    Public SQL_Number_ForeColor As AQTOptionColor
    Public SQL_Number_BackColor As AQTOptionColor
    Public SQL_Comment_ForeColor As AQTOptionColor
    Public SQL_Comment_BackColor As AQTOptionColor
    Public SQL_Operator_ForeColor As AQTOptionColor
    Public SQL_Operator_BackColor As AQTOptionColor

    Public SQL_Text_Bold As AQTOptionBoolean
    Public SQL_Text_Italic As AQTOptionBoolean
    Public SQL_Keyword_Bold As AQTOptionBoolean
    Public SQL_Keyword_Italic As AQTOptionBoolean
    Public SQL_String_Bold As AQTOptionBoolean
    Public SQL_String_Italic As AQTOptionBoolean
    Public SQL_Number_Bold As AQTOptionBoolean
    Public SQL_Number_Italic As AQTOptionBoolean
    Public SQL_Comment_Bold As AQTOptionBoolean
    Public SQL_Comment_Italic As AQTOptionBoolean
    Public SQL_Operator_Bold As AQTOptionBoolean
    Public SQL_Operator_Italic As AQTOptionBoolean

    Public SQL_Col_ForeColor As AQTOptionColor
    Public SQL_Col_BackColor As AQTOptionColor
    Public SQL_Col_Bold As AQTOptionBoolean
    Public SQL_Col_Italic As AQTOptionBoolean

    Public SQL_Tab_ForeColor As AQTOptionColor
    Public SQL_Tab_BackColor As AQTOptionColor
    Public SQL_Tab_Bold As AQTOptionBoolean
    Public SQL_Tab_Italic As AQTOptionBoolean

    Public Intellisense_ShowTables As AQTOptionBoolean
    Public Intellisense_ShowColumns As AQTOptionBoolean
    Public Intellisense_MaxItems As AQTOptionInteger
    Public Intellisense_ShowVals As AQTOptionBoolean
    Public Intellisense_ShowKeywordsOnTab As AQTOptionBoolean
    Public SQL_TabSize As AQTOptionInteger
    Public SQL_AutoIndent As AQTOptionInteger
    Public SQL_UseTabs As AQTOptionBoolean
    Public SQL_Special_Chars As AQTOptionBoolean
    Public SQL_TabStops As AQTOptionString
    Public SQL_ColumnGuides As AQTOptionString
    Public SQL_ShowChangedLineIndicator As AQTOptionBoolean
    Public SQL_ChangedLineIndicatorColor As AQTOptionColor
    Public SQL_LineSpacing As AQTOptionInteger
    Public SQL_Highlight_CurrentLine As AQTOptionBoolean
    Public SQL_Highlight_CurrentLine_Colour As AQTOptionColor
    Public SQL_FormatCommaBeforeColname As AQTOptionBoolean

    Public DBTitle As AQTOptionString
    Public QueryTimeOut As AQTOptionInteger
    Public grid_format_date As AQTOptionBoolean
    Public dbug_mode As AQTOptionBoolean
    Public invalid_chars As AQTOptionString

    Public grid_selection_fore As AQTOptionColor
    Public grid_selection_back As AQTOptionColor
    Public enable_drag_select As AQTOptionBoolean
    Public grid_highlighted_row_color As AQTOptionColor
    Public grid_fixedcols_back As AQTOptionColor
    Public grid_show_splitter As AQTOptionBoolean
    Public dbadata_fontname As AQTOptionString
    Public dbadata_fontsize As AQTOptionInteger
    Public dbadata_fontscript As AQTOptionInteger
    Public ApplicationCulture As AQTOptionString
    Public UseAlternateEncryption As AQTOptionBoolean
    Public DisplayNumericAsDouble As AQTOptionBoolean
    Public AutoReconnect As AQTOptionInteger
    Public EnableMultResults As AQTOptionBoolean
    Public EnableCheckForUpdates As AQTOptionBoolean
    Public DoNotUseFilter As AQTOptionBoolean
    Public WindowListBarCloseButton As AQTOptionBoolean
    Public SQLShowDisplayButton As AQTOptionBoolean
    Public UseOracleDBATablesNew As AQTOptionInteger
    Public OracleMsgTime As AQTOptionInteger
    Public LayoutDirectory As AQTOptionFile
    Public MsgOnError As AQTOptionBoolean
    Public sql_retain_comments_at_top As AQTOptionBoolean
    Public report_styles_directory As AQTOptionFile
    Public dbasql_use_queryname_in_toolbar As AQTOptionBoolean
    Public support_unsigned_integers As AQTOptionBoolean
    Public SQL_HighlightTableCols As AQTOptionBoolean
    Public use_disk_cache_schemas As AQTOptionBoolean
    Public use_disk_cache_objects As AQTOptionBoolean
    Public disk_cache_dir As AQTOptionFile
    Public disk_cache_num_entries As AQTOptionInteger
    Public sql_parse_on_open_query As AQTOptionBoolean
    Public teradata_add_sample_clause As AQTOptionBoolean
    Public add_top_clause As AQTOptionBoolean
    Public bind_to_char_timestamp As AQTOptionBoolean
    Public use_brak_for_noparm_proc As AQTOptionBoolean
    Public group_header_text As AQTOptionString
    Public silent_activation As AQTOptionString
    Public UseFKsInTableEdit As AQTOptionBoolean
    Public NumberTabSearchCols As AQTOptionInteger
    Public DebugFileName As AQTOptionString
    Public activation_proxy As AQTOptionString
    Public activation_proxy_credentials As AQTOptionString
    Public SQLNumRecentEntries As AQTOptionInteger
    Public RememberParms As AQTOptionBoolean
    Public DisplayAdjustColWidth As AQTOptionInteger
    Public SQLAlwaysPromptForSave As AQTOptionBoolean
    Public RememberSchemaFilters As AQTOptionBoolean
    Public replace_hex00_char As AQTOptionString
    Public replace_nonprintable As AQTOptionBoolean
    Public replace_nonprintable_chars As AQTOptionString
    Public paste_fix As AQTOptionBoolean
    Public SQL_UseBlockSelection As AQTOptionBoolean
    Public ActivationMode As AQTOptionString
    Public UseSchemasInTableNames As AQTOptionBoolean
    Public HideShowPassword As AQTOptionBoolean
    Public SharedQueryDirectory As AQTOptionString
    Public AllowChangeSharedQueries As AQTOptionInteger
    Public DefaultQueryUseAllCols As AQTOptionBoolean
    Public OracleNumberFix As AQTOptionBoolean
    Public AltCfgFileSearch As AQTOptionBoolean
    Public ContactPeriod As AQTOptionInteger
    Public LOBSizeLimit As AQTOptionInteger
    Public HexDisplayAddSpace As AQTOptionBoolean
    Public HexDisplayMaxSize As AQTOptionInteger
    Public UseSystemColors As AQTOptionBoolean
    Public DisableExport As AQTOptionBoolean
    Public batch_sql_length As AQTOptionInteger
    Public BitDisplayOption As AQTOptionInteger
    Public ActivationOption1 As AQTOptionString
    Public ActivationUseSSL As AQTOptionBoolean
    Public ActivationUseTLS12 As AQTOptionBoolean
    Public ActivationShowUsage As AQTOptionBoolean
    Public aqtv11user As AQTOptionBoolean
    Public ScheduleFolder As AQTOptionString
    Public LicenseServerAddress As AQTOptionString
    Public LicenseServerAddress2 As AQTOptionString
    Public LicenseServerDelUsers As AQTOptionBoolean
    Public LicenseServerShowUsers As AQTOptionBoolean
    Public LicenseServerUseTLS12 As AQTOptionBoolean
    Public LicenseServer2UseTLS12 As AQTOptionBoolean
    Public LicenseServerTimeout As AQTOptionInteger
    Public LicenseServerRetainActivation As AQTOptionBoolean
    Public LicenseServerRegKey As AQTOptionString
    Public LicenseServerMessage1 As AQTOptionString
    Public DisableCreateSchedule As AQTOptionBoolean
    Public CheckForUpgCode As AQTOptionBoolean

    Public DLEnableInterface As AQTOptionBoolean
    Public DLProfileName As AQTOptionString
    Public DLExportMustUse As AQTOptionBoolean
    Public DLLocalDir As AQTOptionString
    Public DLDefaultMode As AQTOptionString
    Public DLShowImportProgressBox As AQTOptionBoolean
    Public DLPromptImportOptions As AQTOptionBoolean
    Public Dbadata_ShowParmsPanel As AQTOptionBoolean

    Public caption_fontname As AQTOptionString
    Public caption_fontsize As AQTOptionInteger
    Public caption_fontbold As AQTOptionBoolean
    Public caption_fontitalic As AQTOptionBoolean
    Public caption_fontalign As AQTOptionInteger
    Public caption_forecolor As AQTOptionColor
    Public caption_backcolor As AQTOptionColor

    Public RunSQLDirectly As AQTOptionBoolean
    Public OneDriveDirectory As AQTOptionFile
    Public GoogleDriveDirectory As AQTOptionFile
    Public MyDocsDirectory As AQTOptionFile
    Public ParmCharacter As AQTOptionString
    Public ShowActivationError As AQTOptionBoolean
    Public MergeOutput As AQTOptionString
    Public Qualify_MySQL_Tables As AQTOptionBoolean

    Public GetHostNameMethod As AQTOptionInteger
    Public UseOldActivationCheck As AQTOptionBoolean
    Public SaveSessionOnWindowsShutdown As AQTOptionBoolean
    Public CentreDialogForms As AQTOptionBoolean
    Public ODBCUseNTS As AQTOptionBoolean
    Public ODBCUseCAT As AQTOptionBoolean

    ''' <summary>
    ''' Registers every option, in a fixed order, under the given registry section. The arguments to
    ''' each Add* call set the stored name, the default, whether the option may be database-specific
    ''' and whether it is hidden from export. For integers they can also set a minimum and maximum.
    ''' Any error jumps to L0, which reports it and resumes at the next statement. A failing
    ''' registration therefore does not stop the rest, but the field on the failing statement can be
    ''' left as Nothing.
    ''' </summary>
    Sub New(regsection As String)
        On Error GoTo L0
        ' Both assignments must come before the first Add* call. Every helper appends to
        ' optionlist, and the section is needed later by LoadOptions and SaveOptions.
        registry_section = regsection
        optionlist = New Collection()


        ' Boolean arguments are name, default and CanBeDbsSpecificOption. NewDataWindow defaults
        ' to True and passes False for the third argument, so it is left out of the
        ' database-specific list that LoadWinCombo builds.
        newdatawindow = AddBooleanOption("NewDataWindow", True, False)
        ' With only a name and a default, both bounds are passed as 0. AddIntegerOption skips zero
        ' bounds, so MinValue and MaxValue keep whatever AQTOptionInteger's constructor gives
        ' them.
        maxcol = AddIntegerOption("MaxColSize", 500)
        showgby = AddBooleanOption("ShowGroupBy", True, True)
        prompt_query = AddBooleanOption("PromptQuery", False, True)
        dialog = AddBooleanOption("StandardSaveDialog", False, False)
        close_when_all_windows_closed = AddBooleanOption("CloseAQT", False, False)
        prompt_to_close = AddBooleanOption("PromptOnClose", True, False)
        newsqlwindow = AddBooleanOption("NewSQLWindow", True, False)
        newguiwindow = AddBooleanOption("NewQBWindow", True, False)
        quotenames = AddBooleanOption("QuoteNames", False, True)
        numjust = AddBooleanOption("RightJustify", False, True)
        showrownum = AddBooleanOption("ShowRowNumbers", True, True)
        mult_same_window = AddBooleanOption("MultQueries", False, True)
        mult_same_window2 = AddBooleanOption("MultQueries2", False, True)
        mult_blank = AddBooleanOption("MultQueriesBlankRow", True, True)
        sqlclear = AddBooleanOption("SQLWindowBlank", False, False)
        right_trim = AddBooleanOption("RightTrim", True, True)
        showfav = AddBooleanOption("ShowFavOnStart", False, True)
        autosave = AddBooleanOption("AutoSaveQueries", False, False)
        showsaved = AddBooleanOption("ShowSavedMsg", False, True)
        disable_odbc_admin = AddBooleanOption("DisableODBCAdmin", False, False)
        taskbar_cap_width = AddIntegerOption("TaskBarWidth", 15)
        mdicap = AddBooleanOption("MDICaptions", False, False)
        uncommitted_read = AddBooleanOption("UncommittedRead", True, True)
        use_odbc_functions = AddBooleanOption("ODBCMode", False, True)
        useparms = AddBooleanOption("UseParms", True, True)
        Vmaxrows = AddIntegerOption("MaxRows", 50)
        stoponerror = AddBooleanOption("StopOnError", True, True)
        timeout = AddIntegerOption("TimeOut", 30)
        null_display = AddStringOption("NullFormat", "(null)")
        runsql = AddBooleanOption("RunSQL", False, True)
        chartstamps = AddBooleanOption("CharTstamps", False, True)
        semidelim = AddStringOption("Delimiter", ";")
        readonlymode = AddBooleanOption("ReadOnlyMode", False, True)
        enforce_safemode = AddBooleanOption("EnforceSafeMode", False, True)
        autocommit = AddBooleanOption("AutoCommit", True, True)
        CommitAfterEachQuery = AddBooleanOption("CommitAfterEachQuery", False, True)
        grid_sel = AddBooleanOption("GridSell", False, True)
        adm_hide_adm = AddBooleanOption("HideAdmSystem", False, True)
        allow_more_rows = AddBooleanOption("MoreRowsFeature", False, True)
        more_rows_append = AddBooleanOption("MoreRowsAppend", False, True)
        discint = AddIntegerOption("DiscInt", 0)
        safemode = AddBooleanOption("SafeMode", True, True)
        safemode_remembered = AddBooleanOption("SafeModeRem", False, True)
        safenum = AddIntegerOption("SafeModeNumber", 1)
        do_unicode = AddBooleanOption("UnicodeMode", True, True)
        add_fetch_rows_for_db2 = AddBooleanOption("DB2FetchRows", False, True)
        bind_as_char = AddBooleanOption("BindColsToStrings", False, True)
        use_getdata_all = AddBooleanOption("UseGetDataAll", False, True)
        unicode_oracle = AddBooleanOption("UnicodeOracle", False, True)
        unicode_sqlserver = AddBooleanOption("UnicodeSQLServer", True, True)
        rowcount = AddBooleanOption("RowCount", False, True)
        execdirect = AddBooleanOption("UseExecDirect", False, True)
        unicode_sybase = AddBooleanOption("UnicodeSybase", True, True)
        linkdatawindow = AddBooleanOption("LinkSQLDataWindow", False, False)
        unicode_sybaseASA = AddBooleanOption("UnicodeSybaseA", True, True)
        replace_hex00 = AddBooleanOption("ReplaceHex00", False, True)
        prompt_tran = AddBooleanOption("PromptTranMode", False, True)
        grid_format = AddBooleanOption("GridFormatForNumeric", True, True)
        unicode_cols = AddBooleanOption("UnicodeCols", False, True)
        ebcdic = AddBooleanOption("ConvertEBCDIC", False, True)
        disable_save_pwd = AddBooleanOption("DisableSavePwd", False, False)
        show_user_in_dbname = AddBooleanOption("ShowUserName", False, True)
        apply_layout_to_query = AddBooleanOption("ApplyLayoutToQuery", False, True)
        apply_layout_to_table = AddBooleanOption("ApplyLayoutToTable", False, True)
        as400_show_headers = AddBooleanOption("ShowAS400Headers", False, True)
        oracle_tochar_tstamp = AddBooleanOption("UseTOCHARWithOracleTstamps", True, True)
        postgres_setlimit = AddBooleanOption("PostgreSQLSetLimit", False, True)
        remove_comments = AddBooleanOption("RemoveComments", True, True)
        use_server_name = AddBooleanOption("UseOracleServerName", False, True)
        oracle_replace_crlf = AddBooleanOption("OracleReplaceCRLF", True, True)
        disable_sysmon = AddBooleanOption("DisableSystemMonitor", False, True)
        binary_display = AddIntegerOption("BinaryDisplay", 2)
        backcolor = AddColorOption("BackColor", Color.FromArgb(&HFFE0FFFF), True)
        deferred_prepare = AddBooleanOption("DeferredPrepare", False, True)
        cont_on_fetch_err = AddBooleanOption("ContinueOnFetchError", False, True)
        blob_showblob = AddBooleanOption("WriteBlobsToFiles", False, True)
        blob_blob = AddBooleanOption("ShowBlobs", False, True)
        blob_clob = AddBooleanOption("ShowClobs", False, True)
        blob_char = AddBooleanOption("ShowVarchar", False, True)
        showlen = AddBooleanOption("ShowVarcharLen", False, True)
        LOBSizeLimit = AddIntegerOption("LOBSizeLimit", 5000)
        HexDisplayAddSpace = AddBooleanOption("HexDisplayAddSpace", False, True)
        HexDisplayMaxSize = AddIntegerOption("HexDisplayMaxSize", 10000)
        UseSystemColors = AddBooleanOption("UseSystemColors", False, False)
        DisableExport = AddBooleanOption("DisableExport", False, True)
        ' AddIntegerOption applies a bound only when it is non-zero. Here minimum 0 is ignored and
        ' only MaxValue = 2 is set.
        BitDisplayOption = AddIntegerOption("BitDisplayOption", 0, 0, 2)
        ' The fourth argument True marks the option hidden. Hidden options are skipped by both
        ' export functions but are still loaded, saved and reset like the rest.
        ActivationOption1 = AddStringOption("ActivationOption1", "", False, True)
        ActivationUseSSL = AddBooleanOption("ActivationUseSSL", True, False)
        ActivationUseTLS12 = AddBooleanOption("ActivationUseTLS12", True, False)
        ActivationShowUsage = AddBooleanOption("ActivationShowUsage", True, False)

        ' Shared prefix for the licence-server options, so the first stored name becomes
        ' "LicenseServerAddress".
        Dim LC As String = "LicenseServer"
        LicenseServerAddress = AddStringOption(LC & "Address", "", False, True)
        LicenseServerAddress2 = AddStringOption(LC & "Address2", "", False, True)
        ' Arguments are default False, not database-specific, hidden. The other licence-server
        ' flags below follow the same pattern.
        LicenseServerDelUsers = AddBooleanOption(LC & "DelUsers", False, False, True)
        LicenseServerShowUsers = AddBooleanOption(LC & "ShowUsers", False, False, True)
        LicenseServerUseTLS12 = AddBooleanOption(LC & "UseTLS12", False, False, True)
        LicenseServer2UseTLS12 = AddBooleanOption(LC & "2UseTLS12", False, False, True)
        ' Default 5000, MinValue 1000 and MaxValue 30000 are all applied because the bounds are
        ' non-zero. The option is neither database-specific nor exported.
        LicenseServerTimeout = AddIntegerOption(LC & "Timeout", 5000, 1000, 30000, False, True)
        LicenseServerRetainActivation = AddBooleanOption(LC & "RetainAct", False, False, True)

        ' Only three arguments are passed, so Hidden keeps its default of False. Unlike the
        ' licence-server options above it, this one and Message1 appear in exports.
        LicenseServerRegKey = AddStringOption(LC & "RegKey", "", False)
        LicenseServerMessage1 = AddStringOption(LC & "Message1", "", False)

        aqtv11user = AddBooleanOption("aqtv11user", False, False, True)
        ScheduleFolder = AddStringOption("ScheduleFolder", "AQT", False)
        DisableCreateSchedule = AddBooleanOption("DisableCreateSched", False, False)
        CheckForUpgCode = AddBooleanOption("CheckForUpgCode", True, False, True)
        ' get_default_directory is evaluated once, here at construction. These defaults are
        ' therefore fixed when the object is built and do not track later changes.
        defdir = AddFileOption("DefDir", get_default_directory("d"), False)
        inidir = AddFileOption("CfgDir", get_default_directory("c"), False)
        querydir = AddFileOption("QueryDir", get_default_directory("q"), False)
        ' Empty default. For the export directory, DefaultExportDirectory turns an empty value
        ' into a path under querydir.
        histdir = AddFileOption("HistDir", "", False)
        job_directory = AddFileOption("JobDir", get_default_directory("j"), False)
        DefExportDirectory = AddFileOption("ExportDir", "", False)
        date_format = AddStringOption("DateFormatV9", "yyyy-MM-dd", True)
        time_format = AddStringOption("TimeFormatV9", "HH:mm:ss", True)
        date_format_informix = AddStringOption("DateFormatInformixV9", "yyyy-MM-dd", True)
        time_format_informix = AddStringOption("TimeFormatInformixV9", "HH:mm:ss", True)
        ' With only a name, a boolean option defaults to False and is database-specific.
        edit_check_number = AddBooleanOption("EditCheckNumber")
        showrowid = AddBooleanOption("ShowRowID")
        showrowvar = AddBooleanOption("VariableHeight")

        ' Minimum 20 is applied. The maximum argument is left at 0, so MaxValue stays at the
        ' option class's own default.
        maxwidth = AddIntegerOption("MaxColWidth", 500, 20)
        ' Both bounds are non-zero, so the row height is limited to 10..10000 with a default of
        ' 1000.
        maxheight = AddIntegerOption("MaxRowHeight", 1000, 10, 10000)
        minheight = AddIntegerOption("MinRowHeight", 20, 10)
        maxwidthSys = AddIntegerOption("MaxColWidthSys", 500)

        DisplayAdjustColWidth = AddIntegerOption("AdjustColWidth", 5, 0, 100)

        GroupWindowList = AddBooleanOption("GroupWindowList", False, False)

        qualify_unqual_tabname = AddBooleanOption("QualifyUnqualifedTabNames", True, True)

        as400_sys_naming_convention = AddBooleanOption("SupportAS400SysNamingConvention", False, True)
        exclude_blob = AddBooleanOption("ExcludeBLOBs", False, True)
        only_look_at_UDRs = AddBooleanOption("OnlyLookatUDRs", False, True)
        DisableDirectConnect = AddBooleanOption("DisableDirectConnect", False, False)
        DisableFileDSN = AddBooleanOption("DisableFileDSN", False, False)
        DisableAccessConnect = AddBooleanOption("DisableAccessConnect", False, False)
        ' Default 60 within 20..1000, and passing False keeps it out of the database-specific
        ' list.
        WrapLimit = AddIntegerOption("WrapLimit", 60, 20, 1000, False)


        db2explain_schema = AddStringOption("DB2zOSExplainSchema")
        ' The default is given as a string literal and is converted implicitly for the Long
        ' defaultvalue parameter. The minimum -1 is non-zero, so it is applied; the maximum 0 is
        ' not.
        db2explain_queryno = AddIntegerOption("DB2zOSExplainQueryno", "678", -1)
        db2explain_use_visual_explain = AddBooleanOption("DB2zOSExplainUseVX", True, True)
        db2explain_set_sqlid = AddBooleanOption("DB2zOSExplainSetSQLID", True, True)


        audit_on = AddBooleanOption("AuditEnabled", False, True)
        ' The default audit directory is the "d" default directory with "\audit" appended. Unlike
        ' the other file options it is registered as database-specific.
        audit_dir = AddFileOption("AuditDir", get_default_directory("d") & "\audit", True)
        audit_file = AddStringOption("AuditFile", "aqt_audit_yyyymmdd.txt")
        audit_date = AddBooleanOption("AuditSepFiles", False, True)
        audit_sels = AddBooleanOption("AuditSelectStatements", False, True)
        audit_results = AddBooleanOption("AuditQueryResults", False, True)
        audit_rows = AddIntegerOption("AuditRows", 50)
        audit_Width = AddIntegerOption("AuditRowLength", 1000)
        edit_prompt_update = AddBooleanOption("EditPromptUpd")
        edit_prompt_delete = AddBooleanOption("EditPromptDel", True, True)
        edit_prompt_insert = AddBooleanOption("EditPromptInsrt", False, True)
        edit_allow_delete = AddBooleanOption("EditAllowDelete", False, True)
        edit_newline_top = AddBooleanOption("EditNewLineTop", False, True)

        hist_diffname = AddBooleanOption("HistDiffName", False, False)
        hist_inc_script = AddBooleanOption("HistIncScript", False, False)
        hist_inc_gui = AddBooleanOption("HistIncQB", False, False)
        hist_inc_edit = AddBooleanOption("HistIncEdit", False, False)
        hist_inc_upd = AddBooleanOption("HistIncUpd", False, False)
        hist_inc_search = AddBooleanOption("HistIncSearch", False, False)
        hist_inc_linked = AddBooleanOption("HistIncLinked", False, False)
        hist_inc_find = AddBooleanOption("HistIncFind", False, False)
        hist_inc_merge = AddBooleanOption("HistIncMerge", False, False)
        ' Minimum 100 is applied. Maximum 0 is skipped, so this call sets no upper bound.
        hist_sql_length = AddIntegerOption("HistSQLLength", 20000, 100, 0, False)

        prochist_diffname = AddBooleanOption("ProcHistDiffName", False, False)
        exporthist_diffname = AddBooleanOption("ExportHistDiffName", False, False)
        jobhist_diffname = AddBooleanOption("JobHistDiffName", False, False)

        mult_result_sets = AddBooleanOption("MultResult", False, True)
        stylesheet_name = AddStringOption("Stylesheet", "AQT0", True)
        ' DropDownType is set on the returned object after registration. In this constructor the
        ' stylesheet options get "s" and only the explorer font name gets "f".
        stylesheet_name.DropDownType = "s"

        stylesheet_name_dbexplorerM = AddStringOption("Explorer_StyleSheet_Middle", "DB1", True)
        stylesheet_name_dbexplorerM.DropDownType = "s"
        stylesheet_name_dbexplorerR = AddStringOption("Explorer_StyleSheet_Right", "DB1", True)
        stylesheet_name_dbexplorerR.DropDownType = "s"

        driverlist = AddStringOption("DriverList", "", True)
        ' Both bounds are 0, so none are applied.
        num_hist_entries = AddIntegerOption("NumHistEntries", 20, 0, 0, False)
        db_fontname = AddStringOption("Explorer_FontName", "Segoe UI", True)
        db_fontsize = AddIntegerOption("Explorer_FontSize", 9, 0, 0, True)
        db_fontname.DropDownType = "f"
        db_fontscript = AddIntegerOption("Explorer_FontGDI")
        ' Default 20 within 15..50. CanBeDbsSpecificOption is left at its default of True.
        db_rowheight = AddIntegerOption("Explorer_GridRowHeight", 20, 15, 50)
        hist_fname = AddStringOption("HistFile", "aqt_history.txt", False)
        prochist_fname = AddStringOption("ProcHistFile", "aqt_prochistory.txt", False)
        write_export_history = AddBooleanOption("WriteExportHistory", True, False)
        export_history_fname = AddStringOption("ExportHistFile", "export_history.txt", False)
        job_history_fname = AddStringOption("JobHistFile", "job_history.txt", False)



        idms_access_code_name = AddStringOption("IDMSAccessCode")
        idms_access_plan_name = AddStringOption("IDMSAccessPlan")

        asyncmode = AddIntegerOption("AsyncMode", 2)
        showzerotime = AddBooleanOption("ShowZeroTime", False, True)
        dbexplorer_header_backcolor = AddColorOption("Explorer_Header_BackColor", Color.FromArgb(192, 192, 255), True)
        dbexplorer_header_forecolor = AddColorOption("Explorer_Header_ForeColor", Color.White, True)
        Dim DefaultTextEditor As String
        ' The default editor path is the Windows directory from GetWinDir plus "\notepad.exe",
        ' computed once at construction.
        DefaultTextEditor = GetWinDir() & "\notepad.exe"
        EditorProgram = AddStringOption("ExternalEditorProgram", DefaultTextEditor, False)
        EditorProgramArgs = AddStringOption("EditorProgramArgs", "", False)

        'Colours etc.
        SQL_BackColor = AddColorOption("SQL_BackColor", Color.White, True)
        SQL_TabStops = AddStringOption("SQL_TabStops", "", True)
        SQL_ColumnGuides = AddStringOption("SQL_ColGuides", "", True)
        SQL_HighlightTableCols = AddBooleanOption("SQL_HighlightTabCols", False, True)

        ' oname is reassigned before each group so every option in it shares a prefix. For
        ' example, this group yields "SQL_Text_ForeColor" and "SQL_Text_Bold". Changing a prefix
        ' changes the stored keys, so values saved under the old names would no longer be read.
        Dim oname As String
        oname = "SQL_Text_"
        SQL_Text_ForeColor = AddColorOption(oname & "ForeColor", Color.Black, True)
        SQL_Text_BackColor = AddColorOption(oname & "BackColor", Color.White, True)
        SQL_Text_Bold = AddBooleanOption(oname & "Bold", False, True)
        SQL_Text_Italic = AddBooleanOption(oname & "Italic", False, True)
        ' The tab size and auto-indent options live under the "SQL_Text_" prefix:
        ' "SQL_Text_TabSize" and "SQL_Text_AutoIndent". Both use 0, 0 bounds, so neither limit is
        ' applied.
        SQL_TabSize = AddIntegerOption(oname & "TabSize", 4, 0, 0, True)
        SQL_AutoIndent = AddIntegerOption(oname & "AutoIndent", 0, 0, 0, True)

        ' The SQL_UseTabs field is stored under the name "SQL_Text_TabSpaces", not under its field
        ' name.
        SQL_UseTabs = AddBooleanOption(oname & "TabSpaces", False, True)
        SQL_Special_Chars = AddBooleanOption(oname & "SpecialChars", False, True)

        oname = "SQL_Keyword_"
        SQL_Keyword_ForeColor = AddColorOption(oname & "ForeColor", Color.Blue, True)
        SQL_Keyword_BackColor = AddColorOption(oname & "BackColor", Color.White, True)
        SQL_Keyword_Bold = AddBooleanOption(oname & "Bold", True, True)
        SQL_Keyword_Italic = AddBooleanOption(oname & "Italic", False, True)

        oname = "SQL_String_"
        SQL_String_ForeColor = AddColorOption(oname & "ForeColor", Color.DarkRed, True)
        SQL_String_BackColor = AddColorOption(oname & "BackColor", Color.FromArgb(255, 255, 204), True)
        SQL_String_Bold = AddBooleanOption(oname & "Bold", False, True)
        SQL_String_Italic = AddBooleanOption(oname & "Italic", False, True)

        oname = "SQL_Number_"
        SQL_Number_ForeColor = AddColorOption(oname & "ForeColor", Color.DarkRed, True)
        SQL_Number_BackColor = AddColorOption(oname & "BackColor", Color.FromArgb(240, 240, 255), True)
        SQL_Number_Bold = AddBooleanOption(oname & "Bold", False, True)
        SQL_Number_Italic = AddBooleanOption(oname & "Italic", False, True)

        oname = "SQL_Comment_"
        SQL_Comment_ForeColor = AddColorOption(oname & "ForeColor", Color.Green, True)
        SQL_Comment_BackColor = AddColorOption(oname & "BackColor", Color.White, True)
        SQL_Comment_Bold = AddBooleanOption(oname & "Bold", True, True)
        SQL_Comment_Italic = AddBooleanOption(oname & "Italic", True, True)

        oname = "SQL_Operator_"
        SQL_Operator_ForeColor = AddColorOption(oname & "ForeColor", Color.Black, True)
        SQL_Operator_BackColor = AddColorOption(oname & "BackColor", Color.White, True)
        SQL_Operator_Bold = AddBooleanOption(oname & "Bold", True, True)
        SQL_Operator_Italic = AddBooleanOption(oname & "Italic", False, True)


        ' The SQL_Col_* fields register under the longer prefix "SQL_Column_", and the SQL_Tab_*
        ' fields further down use "SQL_Table_".
        oname = "SQL_Column_"
        SQL_Col_ForeColor = AddColorOption(oname & "ForeColor", Color.Maroon, True)
        SQL_Col_BackColor = AddColorOption(oname & "BackColor", Color.White, True)
        SQL_Col_Bold = AddBooleanOption(oname & "Bold", False, True)
        SQL_Col_Italic = AddBooleanOption(oname & "Italic", True, True)


        oname = "SQL_Table_"
        SQL_Tab_ForeColor = AddColorOption(oname & "ForeColor", Color.Blue, True)
        SQL_Tab_BackColor = AddColorOption(oname & "BackColor", Color.Yellow, True)
        SQL_Tab_Bold = AddBooleanOption(oname & "Bold", True, True)
        SQL_Tab_Italic = AddBooleanOption(oname & "Italic", False, True)

        SQL_ShowChangedLineIndicator = AddBooleanOption("ShowChangedLineIndicator", False, False)
        SQL_ChangedLineIndicatorColor = AddColorOption("ChangedLineIndicatorColor", Color.DarkGreen, False)

        ' Both bounds are non-zero, so line spacing is kept within 1..10.
        SQL_LineSpacing = AddIntegerOption("SQLLineSpacing", 1, 1, 10, True)

        oname = "Intellisense_"
        Intellisense_ShowTables = AddBooleanOption(oname & "ShowTables", True, False)
        Intellisense_ShowColumns = AddBooleanOption(oname & "ShowCols", True, False)
        ' Default 500 with no bounds applied, because both limits are 0.
        Intellisense_MaxItems = AddIntegerOption(oname & "MaxItems", 500, 0, 0, False)
        Intellisense_ShowVals = AddBooleanOption(oname & "ShowVals", False, True)
        Intellisense_ShowKeywordsOnTab = AddBooleanOption(oname & "ShowKeywords", True, True)
        SQL_Highlight_CurrentLine = AddBooleanOption("SQLHighlightLine", False, False)
        SQL_Highlight_CurrentLine_Colour = AddColorOption("SQLHighlightLineColor", Color.Green, False)
        SQL_UseBlockSelection = AddBooleanOption("SQLUseBlockSelection", False, False)

        SQL_FormatCommaBeforeColname = AddBooleanOption("SQLFormatCommaBeforeColname", False, False)

        DBTitle = AddStringOption("DBTitle", "<dbs>", True)
        QueryTimeOut = AddIntegerOption("QueryTimeOut")
        grid_format_date = AddBooleanOption("GridFormatforDate", False, True)
        dbug_mode = AddBooleanOption("Dbug", False, False)
        DebugFileName = AddStringOption("DbugFile", "aqtdebug.txt", False)
        ' Chr(34) appends a double-quote character to the default set of characters, which is
        ' otherwise spelled out in the literal.
        invalid_chars = AddStringOption("InvalidChars", " *.=-\()[]'&<>/$!@{},$" & Chr(34), False)

        grid_selection_fore = AddColorOption("GridSelForeColor", Color.Black, False)
        grid_selection_back = AddColorOption("GridSelBackColor", Color.LightGray, False)
        enable_drag_select = AddBooleanOption("DragSelect", True, False)
        grid_highlighted_row_color = AddColorOption("HighlightedRowColor", Color.Yellow, False)
        grid_fixedcols_back = AddColorOption("FixedColBackColor", Color.Wheat, False)
        grid_show_splitter = AddBooleanOption("ShowFixedColSplitter", True, True)
        dbadata_fontname = AddStringOption("DataFontName", "Verdana", True)
        dbadata_fontsize = AddIntegerOption("DataFontSize", 8, 0, 0, True)
        dbadata_fontscript = AddIntegerOption("DataFontGDI")
        ApplicationCulture = AddStringOption("AppCulture", "", False)
        UseAlternateEncryption = AddBooleanOption("UseAltEncrypt", False, False)
        DisplayNumericAsDouble = AddBooleanOption("DisplayNumericAsDouble", False, True)
        AutoReconnect = AddIntegerOption("AutoReconnect", 0, 0, 0, True)
        EnableMultResults = AddBooleanOption("EnableMultResults", True, True)
        EnableCheckForUpdates = AddBooleanOption("EnableCheckForUpdates", True, False)
        DoNotUseFilter = AddBooleanOption("DoNotUseFilter", False, False)
        WindowListBarCloseButton = AddBooleanOption("ShowCloseOnWindowListButtons", True, False)
        SQLShowDisplayButton = AddBooleanOption("ShowDisplayButtonOnTabs", False, False)
        ' Range 0..2, but only MaxValue = 2 is applied because a zero minimum is skipped.
        UseOracleDBATablesNew = AddIntegerOption("UseOracleDBATabs", 2, 0, 2, True)
        OracleMsgTime = AddIntegerOption("OracleMsgTime", 20, 5, 1000, True)
        LayoutDirectory = AddFileOption("LayoutDirectory", "", False)
        MsgOnError = AddBooleanOption("MsgOnSQLError", False, True)
        sql_retain_comments_at_top = AddBooleanOption("SQLRetainCommentsAtTop", False, True)
        report_styles_directory = AddFileOption("ReportStylesDir", "", False)
        dbasql_use_queryname_in_toolbar = AddBooleanOption("SQLUseQueryName", False, False)
        support_unsigned_integers = AddBooleanOption("SupportUnsignedInteger", True, True)
        use_disk_cache_schemas = AddBooleanOption("UseDiskCacheSchemas", False, True)
        use_disk_cache_objects = AddBooleanOption("UseDiskCacheObjects", False, True)
        ' This default is provisional. After loading, SetDefaults recomputes it from defdir.value,
        ' and replaces the value too if it still equals the default.
        disk_cache_dir = AddFileOption("DiskCacheDirectory", get_default_directory("d") & "\cache", False)
        ' Default 10 within 1..1000.
        disk_cache_num_entries = AddIntegerOption("NumDiskCacheEntries", 10, 1, 1000, True)
        sql_parse_on_open_query = AddBooleanOption("ParseSQLOnOpenQuery", True, True)

        teradata_add_sample_clause = AddBooleanOption("TeradataAddSample", False, True)
        add_top_clause = AddBooleanOption("TeradataAddTop", False, True)
        bind_to_char_timestamp = AddBooleanOption("BindTimestampToChar", False, True)
        use_brak_for_noparm_proc = AddBooleanOption("UseBrakWithNoParmsProc", False, True)
        group_header_text = AddStringOption("GroupHeaderText", "", False)
        silent_activation = AddStringOption("SilentActivation", "", False)
        UseFKsInTableEdit = AddBooleanOption("UseFKsInTableEdit", False, True)
        ' Default 5 within 2..20, not database-specific.
        NumberTabSearchCols = AddIntegerOption("NumberTabSearchCols", 5, 2, 20, False)

        activation_proxy = AddStringOption("ActivationProxy", "", False, True)
        activation_proxy_credentials = AddStringOption("ActivationProxyCredentials", "", False, True)
        ActivationMode = AddStringOption("ActivationMode", "sd2", False, True)
        ' Default 10 within 5..100.
        SQLNumRecentEntries = AddIntegerOption("SQLNumRecentEntries", 10, 5, 100, False)
        RememberParms = AddBooleanOption("RememberParms", True, False)
        SQLAlwaysPromptForSave = AddBooleanOption("SQLAlwaysPrompt", False, False)
        RememberSchemaFilters = AddBooleanOption("RememberSchemaFilters", True, True)
        UseSchemasInTableNames = AddBooleanOption("UseSchemasInTableNames", True, True)
        replace_hex00_char = AddStringOption("ReplaceHex00Char", " ", False)
        replace_nonprintable = AddBooleanOption("ReplaceNonPrintable", False, False)
        replace_nonprintable_chars = AddStringOption("ReplaceNonPrintableWith", "$(:)", False)
        paste_fix = AddBooleanOption("PasteFix", True, True)
        SharedQueryDirectory = AddStringOption("SharedQueryDir", " ", False)
        AllowChangeSharedQueries = AddIntegerOption("AllowChangeSharedQueries", 0, 0, 0, False)
        HideShowPassword = AddBooleanOption("HideShowPassword", False, False)
        DefaultQueryUseAllCols = AddBooleanOption("DefaultQueryUseAllCols", False, True)
        OracleNumberFix = AddBooleanOption("OracleNumberFix", True, True)

        AltCfgFileSearch = AddBooleanOption("AltCfgFileSearch", False, False)

        ' Range 0..365: only MaxValue = 365 is applied. The option is hidden, so it never appears
        ' in exports.
        ContactPeriod = AddIntegerOption("ContactPeriod", 5, 0, 365, False, True)
        ' Minimum 100 is applied and no maximum is set.
        batch_sql_length = AddIntegerOption("BatchSQLLength", 1000, 100, 0, True)

        Dim DefaultReportRepository As String
        ' GetDocumentsFolder returns "" when the lookup throws. In that case the "d" default
        ' directory is used instead.
        DefaultReportRepository = GetDocumentsFolder()
        If DefaultReportRepository = "" Then DefaultReportRepository = get_default_directory("d")
        ' Ensures exactly one separator before the appended token. For example, "C:\Docs" becomes
        ' "C:\Docs\<repository>", and "C:\Docs\" gets no second backslash.
        If Not DefaultReportRepository.EndsWith("\") Then DefaultReportRepository &= "\"
        DefaultReportRepository &= "<repository>"

        ' Range 0..3 with only the maximum applied. OpenSessionOnStart below works the same way
        ' with a maximum of 2.
        SaveSessionOnClose = AddIntegerOption("SaveSessionOnClose", 1, 0, 3, False)
        OpenSessionOnStart = AddIntegerOption("OpenSessionOnStart", 1, 0, 2, False)
        AutoSaveSession = AddBooleanOption("AutoSaveSession", False, False)
        ' Default 60 within 10..3600, not database-specific.
        AutoSaveSessionPeriod = AddIntegerOption("AutoSaveSessionCheckTime", 60, 10, 3600, False)
        StartupSession32 = AddStringOption("StartupSession32", "", False)
        StartupSession64 = AddStringOption("StartupSession64", "", False)
        RunSQLDirectly = AddBooleanOption("RunSQLDirectly", True, False)
        ' The environment-variable text is stored literally as the default. This constructor does
        ' not expand it.
        OneDriveDirectory = AddFileOption("OneDriveDirectory", "%OneDrive%", False)
        GoogleDriveDirectory = AddFileOption("GoogleDriveDirectory", "%UserProfile%\Google Drive", False)
        MyDocsDirectory = AddFileOption("MyDocsDirectory", "%UserProfile%\Documents", False)

        DLEnableInterface = AddBooleanOption("DLEnableInterface", False, False)
        DLProfileName = AddStringOption("DLProfileName", "", False)
        DLExportMustUse = AddBooleanOption("DLExportMustUse", False, False)
        ' The only use of DefaultReportRepository built above is as this option's default.
        DLLocalDir = AddStringOption("DLLocalDir", DefaultReportRepository, False)
        DLDefaultMode = AddStringOption("DLDefaultMode", "createversion", False)
        DLPromptImportOptions = AddBooleanOption("DLPromptImport", False, False)
        DLShowImportProgressBox = AddBooleanOption("DLShowImportBox", True, False)

        Dbadata_ShowParmsPanel = AddBooleanOption("ShowParmsPanel", True, True)

        caption_fontname = AddStringOption("CaptionFontName", "Segoe UI", True)
        ' Minimum 8 is applied; maximum 0 leaves no upper bound set here.
        caption_fontsize = AddIntegerOption("CaptionFontSize", 12, 8, 0, True)
        caption_fontbold = AddBooleanOption("CaptionBold", True, True)
        caption_fontitalic = AddBooleanOption("CaptionItalic", False, True)
        ' Range 0..2; as with other zero minimums, only the maximum of 2 is applied.
        caption_fontalign = AddIntegerOption("CaptionAlign", 0, 0, 2, True)
        caption_forecolor = AddColorOption("CaptionForeColor", Color.Black, True)
        caption_backcolor = AddColorOption("CaptionBackColor", Color.Yellow, True)
        ParmCharacter = AddStringOption("parmchar", "$", False)
        ShowActivationError = AddBooleanOption("ShowActErr", True, False)
        MergeOutput = AddStringOption("MergeOutput", "DELETED.*, $action AS [Action], INSERTED.*", True)

        Qualify_MySQL_Tables = AddBooleanOption("QualifyMySQLTables", False, True)
        ' Range 0..3 with only MaxValue = 3 applied.
        GetHostNameMethod = AddIntegerOption("GetHostNameMethod", 0, 0, 3, False)
        UseOldActivationCheck = AddBooleanOption("UseOldActivationCheck", True, False)
        SaveSessionOnWindowsShutdown = AddBooleanOption("SaveSessionOnWindowsShutdown", True, False)
        CentreDialogForms = AddBooleanOption("CentreDialogForms", False, False)

        ODBCUseNTS = AddBooleanOption("ODBCUseNTS", False, True)
        ODBCUseCAT = AddBooleanOption("ODBCUseCAT", False, True)

        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
L0:
        ' prev is the name of the last option that registered successfully, so the failing
        ' statement is the one that follows it. The Count > 0 check avoids indexing an empty
        ' collection when the error occurs before the first Add* call.
        Dim prev As String
        prev = ""
        If optionlist.Count > 0 Then
            prev = optionlist(optionlist.Count).name
        End If
        ' After reporting, Resume Next continues with the statement after the one that failed, so
        ' the remaining options still get registered.
        err_msg("Error initializing option. Prev=" & prev & " " & Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the user's Documents path. It returns "" when the lookup throws, and the constructor
    ''' relies on that empty result to choose its fallback directory.
    ''' </summary>
    Private Function GetDocumentsFolder() As String
        Dim ret As String
        ret = ""
        Try
            ret = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Catch ex As Exception

        End Try
        Return ret
    End Function
    'This wraps maxrows and will use regtype - note that Vmaxrows does not wrap
    Public Property maxrows() As AQTOptionInteger
        Get
            ' Returns the Vmaxrows object. When the product is not licensed and regtype is
            ' non-empty, it first writes 50 into that object's value, so the cap also changes what
            ' Vmaxrows itself reports afterwards.
            maxrows = Vmaxrows
            If Not IsLicensed() And regtype <> "" Then
                maxrows.value = 50
            End If
        End Get
        Set(ByVal Value As AQTOptionInteger)
            ' Replaces only the field. optionlist still holds the object registered in the
            ' constructor, so load, save and export keep working through that one.
            Vmaxrows = Value
        End Set
    End Property
    ''' <summary>
    ''' Creates the option, appends it to optionlist so every bulk operation sees it, and returns it
    ''' for the caller's typed field. Defaults are an empty value, database-specific, and not
    ''' hidden. Names are not checked for duplicates, so name lookups return whichever matching
    ''' option was added first.
    ''' </summary>
    Friend Function AddStringOption(ByVal name As String, Optional ByVal defaultvalue As String = "",
                                    Optional ByVal CanBeDbsSpecificOption As Boolean = True, Optional Hidden As Boolean = False) As AQTOptionString
        Dim e As AQTOptionString = New AQTOptionString(name, defaultvalue, CanBeDbsSpecificOption, Hidden)
        optionlist.Add(e)
        Return e
    End Function
    ''' <summary>
    ''' Same pattern as AddStringOption, but builds an AQTOptionFile.
    ''' </summary>
    Friend Function AddFileOption(ByVal name As String, Optional ByVal defaultvalue As String = "",
                                   Optional ByVal CanBeDbsSpecificOption As Boolean = True, Optional Hidden As Boolean = False) As AQTOptionFile
        Dim e As AQTOptionFile = New AQTOptionFile(name, defaultvalue, CanBeDbsSpecificOption, Hidden)
        optionlist.Add(e)
        Return e
    End Function
    ''' <summary>
    ''' Same pattern as AddStringOption. The boolean default is False when omitted.
    ''' </summary>
    Friend Function AddBooleanOption(ByVal name As String, Optional ByVal defaultvalue As Boolean = False,
                                    Optional ByVal CanBeDbsSpecificOption As Boolean = True, Optional Hidden As Boolean = False) As AQTOptionBoolean
        Dim e As AQTOptionBoolean = New AQTOptionBoolean(name, defaultvalue, CanBeDbsSpecificOption, Hidden)
        optionlist.Add(e)
        Return e
    End Function
    ''' <summary>
    ''' Bounds are optional and a value of 0 means "not given". Because of this, zero cannot be set
    ''' as a minimum or maximum through this helper; the option keeps whatever its own constructor
    ''' provides.
    ''' </summary>
    Friend Function AddIntegerOption(ByVal name As String, Optional ByVal defaultvalue As Long = 0,
                                     Optional ByVal minvalue As Integer = 0, Optional ByVal maxvalue As Integer = 0,
                                    Optional ByVal CanBeDbsSpecificOption As Boolean = True, Optional Hidden As Boolean = False) As AQTOptionInteger
        Dim e As AQTOptionInteger = New AQTOptionInteger(name, defaultvalue, CanBeDbsSpecificOption, Hidden)
        ' Example: AddIntegerOption("X", 5, 0, 2) leaves MinValue untouched and sets MaxValue to
        ' 2.
        If minvalue <> 0 Then e.MinValue = minvalue
        If maxvalue <> 0 Then e.MaxValue = maxvalue
        optionlist.Add(e)
        Return e
    End Function
    ''' <summary>
    ''' Unlike the other helpers, a color default is required because there is no default Color
    ''' argument.
    ''' </summary>
    Friend Function AddColorOption(ByVal name As String, ByVal defaultvalue As Color,
                                  Optional ByVal CanBeDbsSpecificOption As Boolean = True, Optional Hidden As Boolean = False) As AQTOptionColor
        Dim e As AQTOptionColor = New AQTOptionColor(name, defaultvalue, CanBeDbsSpecificOption, Hidden)
        optionlist.Add(e)
        Return e
    End Function
    ''' <summary>
    ''' The order of steps matters. All options load first; set_options_fixed_new and SetDefaults
    ''' run once the loaded values exist; the licence cap comes next; and last the "Settings" flags
    ''' force values and lock them. Any exception is reported once, and every step after the failing
    ''' one is skipped.
    ''' </summary>
    Public Sub LoadOptions()
        Dim locked As Boolean
        Try
            NumOptionsFound = 0
            For Each op As AQTOptionBase In optionlist
                ' The same locked variable is reused for every option. Its value after each
                ' LoadValue call decides whether NumOptionsFound is incremented.
                op.LoadValue(registry_section, locked)
                If locked Then
                    NumOptionsFound += 1
                End If
            Next
            set_options_fixed_new()
            ' Must follow the load loop, because SetDefaults derives the cache directory from the
            ' loaded defdir value.
            SetDefaults()
            ' Applies the same cap as the maxrows getter, and also locks the option. Locking means
            ' LoadOptionsFromFile will skip MaxRows and cannot raise it.
            If Not IsLicensed() And regtype <> "" Then
                maxrows.value = 50
                maxrows.locked = True
            End If

            Dim options As String
            ' A non-empty DriverList setting replaces whatever was loaded for driverlist and locks
            ' it.
            options = Get_Setting("Settings", "DriverList", "", True, True)
            If options <> "" Then
                driverlist.value = options
                driverlist.locked = True
            End If

            ' Only the exact value "Y" forces read-only mode and locks it; any other value leaves
            ' the loaded setting alone.
            options = Get_Setting("Settings", "Mode", "", True, True)
            If options = "Y" Then
                readonlymode.value = True
                readonlymode.locked = True
            End If

            ' This flag locks driverlist without changing its value, so the value loaded earlier,
            ' or one forced above, is kept.
            options = Get_Setting("Settings", "Drivers", "", True, True)
            If options = "Y" Then
                driverlist.locked = True
            End If

            ' Each of the remaining flags works the same way: "Y" sets one specific option to True
            ' and locks it, so file imports cannot turn it back off.
            options = Get_Setting("Settings", "Admin", "", True, True)
            If options = "Y" Then
                adm_hide_adm.value = True
                adm_hide_adm.locked = True
            End If

            options = Get_Setting("Settings", "Mode2", "", True, True)
            If options = "Y" Then
                disable_save_pwd.value = True
                disable_save_pwd.locked = True
            End If

            options = Get_Setting("Settings", "Admin2", "", True, True)
            If options = "Y" Then
                disable_odbc_admin.value = True
                disable_odbc_admin.locked = True
            End If

            options = Get_Setting("Settings", "Sysmon", "", True, True)
            If options = "Y" Then
                disable_sysmon.value = True
                disable_sysmon.locked = True
            End If

        Catch ex As Exception
            err_msg_simple("LoadOptions", Err.Description, "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds text for the non-hidden options whose current valueS differs from defaultval, in the
    ''' order returned by optionlist_sorted. Entries are joined by CRLF, with none before the first
    ''' entry or after the last. With no changes it returns "".
    ''' </summary>
    Public Function ExportOptions() As String
        Dim tot, ent As String
        tot = ""
        For Each op As AQTOptionBase In optionlist_sorted()
            ' The comparison is on string forms. A value that equals the default only after
            ' conversion but has a different string form still counts as changed.
            If op.valueS <> op.defaultval And Not op.Hidden Then
                ent = op.ExportValue
                If Len(tot) > 0 Then tot &= vbCrLf
                tot &= ent
            End If
        Next
        Return tot
    End Function
    ''' <summary>
    ''' Same as ExportOptions, but includes every non-hidden option whether or not it differs from
    ''' its default.
    ''' </summary>
    Public Function ExportAllOptions() As String
        Dim tot, ent As String
        tot = ""
        For Each op As AQTOptionBase In optionlist_sorted()
            If Not op.Hidden Then
                ent = op.ExportValue
                If Len(tot) > 0 Then tot &= vbCrLf
                tot &= ent
            End If
        Next
        Return tot
    End Function
    ''' <summary>
    ''' Writes every registered option, hidden ones included, to registry_section.
    ''' </summary>
    Public Sub SaveOptions()
        For Each op As AQTOptionBase In optionlist
            op.SaveValue(registry_section)
        Next
    End Sub
    ''' <summary>
    ''' Clears the combo, then fills it with the names of the options allowed to be
    ''' database-specific, sorted by collection_sort. Any empty names are skipped. Each item is
    ''' added as a single-element object array.
    ''' </summary>
    Public Sub LoadWinCombo(ByVal cmb As Xceed.Editors.WinComboBox)
        Dim coll As Collection = New Collection()
        cmb.Items.Clear()
        For Each op As AQTOptionBase In optionlist
            If (op.CanBeDatabaseSpecificOption) Then
                coll.Add(op.name)
            End If
        Next
        coll = collection_sort(coll, True)
        For Each s As String In coll
            If Not (s = "") Then
                cmb.Items.Add(New Object() {s})
            End If
        Next
    End Sub
    ''' <summary>
    ''' Calls ResetValue on each registered option. Nothing is written to storage unless SaveOptions
    ''' is called afterwards, as DeleteOptions does.
    ''' </summary>
    Public Sub ResetOptions()
        For Each op As AQTOptionBase In optionlist
            op.ResetValue()
        Next
    End Sub
    ''' <summary>
    ''' Calls ResetChanged on every option. After this, GetChanges reports only the changes made
    ''' from this point on.
    ''' </summary>
    Public Sub ResetChanged()
        For Each op As AQTOptionBase In optionlist
            op.ResetChanged()
        Next
    End Sub

    ''' <summary>
    ''' Resetting must come before saving; in the reverse order the current values would be written
    ''' and then discarded in memory only.
    ''' </summary>
    Public Sub DeleteOptions()
        ResetOptions()
        SaveOptions()
    End Sub
    ''' <summary>
    ''' Lists each option flagged as changed as "name=value" followed by a space, so a non-empty
    ''' result always ends with a space. It returns "" when nothing changed.
    ''' </summary>
    Public Function GetChanges() As String
        Dim tname As String
        tname = ""
        For Each op As AQTOptionBase In optionlist
            If (op.changed) Then
                tname &= op.name & "=" & op.valueS & " "
            End If
        Next
        Return tname
    End Function

    ''' <summary>
    ''' desc is always returned as "". type receives the OptionType of the first option whose name
    ''' matches keyname, ignoring case, and stays "" when there is no match.
    ''' </summary>
    Public Sub get_key_type_desc_unused(ByVal keyname As String, ByRef desc As String, ByRef type As String)
        desc = ""
        type = ""
        Dim ho As AQTOptionBase

        For Each ho In optionlist
            If StrComp(ho.name, keyname, CompareMethod.Text) = 0 Then
                type = ho.OptionType
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing for every input.
    ''' </summary>
    Public Function get_option_with_desc_unused(desc As String) As AQTOptionBase
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing at once for an empty name. Otherwise it returns the first option whose name
    ''' matches, ignoring case, or Nothing when none does.
    ''' </summary>
    Public Function get_option_with_name(name As String) As AQTOptionBase
        Dim ho As AQTOptionBase
        get_option_with_name = Nothing
        If name = "" Then Exit Function
        For Each ho In optionlist
            If StrComp(ho.name, name, CompareMethod.Text) = 0 Then
                Return ho
            End If
        Next
    End Function

    ''' <summary>
    ''' Applies "name=value" lines from a file and returns how many options were set. A trailing
    ''' ";locked" also locks the option. Locked options are skipped and not counted, and unknown
    ''' names are ignored. For repeated names, the later line wins unless an earlier one locked the
    ''' option. On error the count so far is returned, because it accumulates in the function's
    ''' return value.
    ''' </summary>
    Public Function LoadOptionsFromFile(fname As String) As Integer
        On Error GoTo L0

        Dim ho As AQTOptionBase
        Dim ent2, lname, lvalue As String

        LoadOptionsFromFile = 0
        Dim ln As Collection
        ln = read_file_lines(fname, "", 0)
        lname = ""
        lvalue = ""
        ent2 = ""
        Dim settingpart, flagpart As String
        For Each ent2 In ln
            ' Cleared for every line so that the flag from a previous line cannot carry over to
            ' one without a ";" part.
            settingpart = ""
            flagpart = ""
            ' Example: "MaxRows=100;locked" gives the setting part "MaxRows=100" and the flag
            ' "locked", which in turn give the name "MaxRows" and the value "100".
            split_two(ent2, ";", settingpart, flagpart, True)
            split_two(settingpart, "=", lname, lvalue, True)
            For Each ho In optionlist
                ' Matching ignores case. Whether or not the option is applied, the search stops at
                ' the first match, so a locked match is never passed over for a later option with
                ' the same name.
                If ho.name.ToLower = lname.ToLower Then
                    If Not ho.locked Then
                        ho.valueS = lvalue
                        ' The flag is compared case-insensitively, and it only locks the option
                        ' when that option was not already locked.
                        If flagpart.ToLower = "locked" Then
                            ho.locked = True
                        End If
                        LoadOptionsFromFile = LoadOptionsFromFile + 1
                    End If
                    Exit For
                End If
            Next
        Next

        Exit Function
L0:
        err_msg_simple("LoadOptionsFromFile", Err.Description, "")
    End Function

    ''' <summary>
    ''' Same search as get_option_with_name, but with no empty-name shortcut: "" only matches an
    ''' option whose name is "". It returns Nothing when nothing matches.
    ''' </summary>
    Public Function get_option_from_name(ByVal optname As String) As AQTOptionBase
        Dim ho As AQTOptionBase
        For Each ho In optionlist
            If StrComp(ho.name, optname, CompareMethod.Text) = 0 Then
                Return ho
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Export order comes from collection_sort2, not from registration order.
    ''' </summary>
    Private Function optionlist_sorted() As Collection
        Return collection_sort2(optionlist, True)
    End Function
    Public Sub SetDefaults()
        ' Ties the disk cache default to the loaded defdir. For example, if defdir is "D:\Work",
        ' the default becomes "D:\Work\cache".
        SetDefaultOne(disk_cache_dir, defdir.value & "\cache")
    End Sub
    ''' <summary>
    ''' IsDefault is checked before defaultval is replaced, so the test uses the old default. A
    ''' value the user changed is kept, but ExportOptions will then compare it against the new
    ''' default.
    ''' </summary>
    Private Sub SetDefaultOne(ByVal optio As AQTOptionBase, ByVal defval As String)
        If optio.IsDefault Then
            optio.valueS = defval
        End If
        optio.defaultval = defval
    End Sub
    ''' <summary>
    ''' Returns ExportDir when it is set; otherwise it returns querydir plus "\Exports". For
    ''' example, a querydir of "C:\Q" with no ExportDir gives "C:\Q\Exports".
    ''' </summary>
    Public ReadOnly Property DefaultExportDirectory() As String
        Get
            If DefExportDirectory.value <> "" Then Return DefExportDirectory.value
            Return querydir.value & "\Exports"
        End Get
    End Property
End Class
