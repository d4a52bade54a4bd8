' Sets up the application's global state at startup and supplies connection and file helpers used
' afterwards. init reads persisted settings through Get_Setting, fills keyword, operator and
' statement-type tables, and derives file paths from option directories, so other code sees these
' globals only after it has run. do_reconnect takes an AQTDatabase through transaction cleanup,
' disconnect and reconnect, then reapplies connection options and refreshes the current database
' name. show_file and show_help display a file's contents or a help topic, reporting problems
' through err_msg_simple or a message box.
Partial Module Module1
    ''' <summary>
    ''' Any runtime error jumps to bye, which reports it and resumes at the next statement, so one
    ''' failing setting or call does not stop the rest of init.
    ''' </summary>
    Public Sub init()
        On Error GoTo bye

        startupmode = 0
        oem_mode = False
        tablesonly = False
        dodiag = True

        'init globals
        xlfirsttime = True

        ' The version parts are joined as text with no separator, so Major 11, Minor 2, Revision 5
        ' gives "1125".
        aqtver = My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Revision

        ' Formatting 1.2 with the current culture exposes the decimal separator: a comma-decimal
        ' culture yields "1,2", which sets dec_delimiter_is_comma.
        Dim checkstr = (1.2).ToString
        dec_delimiter_is_comma = (checkstr = "1,2")

        changeconfig = False

        dbasource_text = "$1.$2"

        ' Set some globals
        nonreg_msg = "This " & LCase(FUNC_NOT_AVAIL) & " as your trial period has expired"
        unreg = "This option is not available in the Evaluation version. Sorry."
        unreg2 = "This function is disabled in the Evaluation version. Sorry."

        copymsg = "-- Thank you for evaluating Advanced Query Tool." & vbCrLf & _
                "-- Please support the developer by purchasing the product." & vbCrLf & _
                "-- AQT is very cheap for the features provided." & vbCrLf & _
                "-- See http://www.vendor.example for further information." & vbCrLf

        Dim rd As String = My.Application.Info.DirectoryPath
        Dim setting As String
        ' The install directory setting is written only when the running directory differs from
        ' the stored one, so repeated starts from the same place skip the write.
        Dim installer_location As String = Get_Setting("Signon", "Install Dir", "", False, False)
        If rd <> installer_location Then
            Save_Setting("Signon", "Install Dir", My.Application.Info.DirectoryPath, False, False, False)
        End If

        sortmsg = "Note: this has only sorted the rows displayed in the grid." & _
                " To sort the entire table use an ORDER BY clause in your SQL."

        ' Initialise System Options
        opt.mult_result_sets.value = False
        regcarry = 123132
        regcarryU = regcarry
        regcarryV = regcarry

        set_debug_file()

        copy_msg = "Data copied to clipboard"

        ' Set Defaults for the copy_to_clipboard command
        setting = Get_Setting(OPTIONS, "CopyOptions", "000", False, False)
        If setting = "" Then
            copyhead = 0
            copytype = 0
            copyquote = 0
            copycoldelim = ","
            copyrowdelim = vbCrLf
        Else
            ' Val returns 0 for a missing or non-digit character, so a short value such as "1"
            ' leaves copytype and copyquote at 0.
            copyhead = CShort(Val(Mid(setting, 1, 1)))
            copytype = CShort(Val(Mid(setting, 2, 1)))
            copyquote = CShort(Val(Mid(setting, 3, 1)))

            copycoldelim = Get_Setting(OPTIONS, "CopyCol", ",", False, False)
            copyrowdelim = Get_Setting(OPTIONS, "CopyRow", vbCrLf, False, False)

            copyoptions_replacex00 = is_yes(Get_Setting(OPTIONS, "CopyReplacex00", "n", False, False))
            copyoptions_transpose = is_yes(Get_Setting(OPTIONS, "CopyTranspose", "n", False, False))


        End If
        copyoptions_changed = False

        showhelper = False
        save_settingerrmsg = False

        Call resize_parms(SQL_MAX_COLUMN_NAME_LEN)
        Call resize_procparms(SQL_ACCESSIBLE_PROCEDURES)

        Call sendto_build(Get_Setting(OPTIONS, "FileTypes", "Text,txt;Html,html;Image,jpg", False, False))

        '-- This is the new font setting code.
        msgbox_fontname = Get_Setting(FONTS, "msgname", DEFAULT_FONT, False, False)
        msgbox_fontsize = CShort(Val(Get_Setting(FONTS, "msgsize", "8", False, False)))

        Dim def_font As String = "Consolas"
        If Not Font_Is_Installed(def_font) Then def_font = "Courier New"
        sql_fontname = Get_Setting(FONTS, "sqlname", def_font, False, False)
        sql_fontsize = CShort(Val(Get_Setting(FONTS, "sqlsize", "9", False, False)))
        sql_fontbold = IIf(Get_Setting(FONTS, "sqlbold", "0", False, False) = "1", True, False)

        ' Saved directories are passed from dir9 down to dir0, followed by the query directory, so
        ' opt.querydir is the last one handed to set_save_history.
        For x As Integer = 9 To 0 Step -1
            Call set_save_history(Get_Setting("Save", "dir" & x, "", False, False), "")
        Next x
        'add the default query_dir
        Call set_save_history(opt.querydir.value, "")

        ' Saved queries are numbered from 1 and read until the first empty entry, so a gap ends
        ' the list: with entries 1, 2 and 4 stored, only 1 and 2 are loaded, and at most 100 are
        ' read.
        savequerys.Clear()
        For x As Integer = 1 To 100 Step 1
            Dim new_setting = Get_Setting("Save", AQT_QUERY & x, "", False, False)
            If new_setting <> "" Then
                savequerys.Add(new_setting, Nothing, Nothing, Nothing)
            Else
                Exit For
            End If
        Next x
        ' Unlike the query list, each tab entry 0 to 9 is checked, and empty ones are skipped
        ' without ending the loop.
        For x As Integer = 0 To 9
            Dim new_setting = Get_Setting("Save", "tab" & x, "", False, False)
            If new_setting <> "" Then
                savetabs.Add(new_setting, Nothing, Nothing, Nothing)
            End If
        Next
        ' A size below 6, including 0 when the stored size is empty or not numeric, resets the SQL
        ' font to a fixed 8-point non-bold face.
        If sql_fontsize < 6 Then
            'fix possible bug in code
            sql_fontname = "MS Sans Serif"
            sql_fontsize = 8
            sql_fontbold = False
        End If

        savefind1 = splitup_line_coll(Get_Setting("Save", "Find1", "", False, False), vbTab, True, False, False, "", False, False, False, False, False, False, False, False)
        savefind2 = splitup_line_coll(Get_Setting("Save", "Find2", "", False, False), vbTab, True, False, False, "", False, False, False, False, False, False, False, False)

        For kk As Integer = 0 To 9
            msgflag(kk) = True
        Next kk
        ' Only indices 1 to 4 get a new table_info; index 0 is not set here.
        For kk As Integer = 1 To 4
            tabinfo(kk) = New table_info
        Next kk

        ' Populate the drop-down boxes for the Join Builder.
        lstsql_array(0) = ""
        lstsql_array(1) = "WHERE"
        lstsql_array(2) = "AND"
        lstsql_array(3) = "OR"
        lstsql_array(4) = "SELECT"

        ' In read-only mode slots 5 to 7, 14 and 16 are left unassigned rather than removed, so
        ' every other keyword keeps the same index whether or not read-only mode is on.
        If opt.readonlymode.value = False Then
            lstsql_array(5) = "UPDATE"
            lstsql_array(6) = "DELETE"
            lstsql_array(7) = "INSERT"
        End If

        lstsql_array(8) = AQT_ORDERBY
        lstsql_array(9) = "GROUP BY"
        lstsql_array(10) = "COUNT(*)"
        lstsql_array(11) = "SUM("
        lstsql_array(12) = "MAX("
        lstsql_array(13) = "FROM"


        If opt.readonlymode.value = False Then
            lstsql_array(14) = "SET"
        End If

        lstsql_array(15) = AQT_DISTINCT

        If opt.readonlymode.value = False Then
            lstsql_array(16) = "TRUNCATE"
        End If

        lstop_array(0) = ""
        lstop_array(1) = "="
        lstop_array(2) = AQT_LIKE
        lstop_array(3) = AQT_BETWEEN
        lstop_array(4) = AQT_IN
        lstop_array(5) = "NOT"
        lstop_array(6) = "<"
        lstop_array(7) = "<="
        lstop_array(8) = ">"
        lstop_array(9) = ">="
        lstop_array(10) = "<>"
        lstop_array(11) = ","
        lstop_array(12) = "%"
        lstop_array(13) = "("
        lstop_array(14) = ")"
        lstop_array(15) = Chr(172) & "="
        lstop_array(16) = "||"
        lstop_array(17) = "IS NULL"
        lstop_array(18) = "IS NOT NULL"

        '20Feb2006
        lstop_array(19) = "<newline>"
        lstop_array(20) = "<tab>"

        'if not populated then use default setup
        sql_where_ops_count = 15
        ' Two-character operators sit ahead of the single characters they begin with, e.g. ">=" at
        ' 1 before ">" at 9 and "<>" at 3 before "<" at 8; the count of 15 matches the highest
        ' filled index, with index 0 unused.
        sql_where_ops(1) = ">="
        sql_where_ops(2) = "<="
        sql_where_ops(3) = "<>"
        sql_where_ops(4) = "!="
        sql_where_ops(5) = "*="
        sql_where_ops(6) = "=*"
        sql_where_ops(7) = "="
        sql_where_ops(8) = "<"
        sql_where_ops(9) = ">"
        sql_where_ops(10) = " LIKE "
        sql_where_ops(11) = " BETWEEN "
        sql_where_ops(12) = " IS "
        sql_where_ops(13) = " IN "
        sql_where_ops(14) = "(+)"
        sql_where_ops(15) = " IN("

        testuser = (Get_Setting(OPTIONS, "testuser", "", False, False) = "Y")
        ' ralmevel is true for a fixed set of registered names, for names starting with a fixed
        ' prefix (compared in lower case), or when the testuser option is exactly "Y".
        ralmevel = (regname = "DevUserA") Or (regname.ToLower = "devuserb") Or regname.ToLower.StartsWith("vendorco") Or testuser


        syntax_words(0) = ""
        syntax_words(1) = AQT_SELECT
        syntax_words(2) = "update"
        syntax_words(3) = "delete"
        syntax_words(4) = "insert"
        syntax_words(5) = "and"
        syntax_words(6) = "or"
        syntax_words(7) = "where"
        syntax_words(8) = "like"
        syntax_words(9) = "("
        syntax_words(10) = ")"


        optcompdbs = ""
        optcomp_compareby = 0

        ' maintain a list of stmt_types supported by copy_to_Build
        Dim i As Integer = 0
        ' Each entry pairs a statement prefix with a type code; WITH and VALUE both map to SEL, so
        ' common table expressions and VALUES statements are classed as selects.
        stmt_types = New Collection
        stmt_types.Add(New stmt_type_type("SELEC", "SEL"))
        stmt_types.Add(New stmt_type_type("INSER", "INS"))
        stmt_types.Add(New stmt_type_type("UPDAT", "UPD"))
        stmt_types.Add(New stmt_type_type("DELET", "DEL"))
        stmt_types.Add(New stmt_type_type("COMMI", "COM"))
        stmt_types.Add(New stmt_type_type("ROLLB", "ROL"))
        stmt_types.Add(New stmt_type_type("WITH", "SEL"))
        stmt_types.Add(New stmt_type_type("VALUE", "SEL"))
        'these are DDL types
        stmt_types.Add(New stmt_type_type("TRUNC", "TRU"))
        stmt_types.Add(New stmt_type_type("CREAT", "CRE"))
        stmt_types.Add(New stmt_type_type("DROP", "DRO"))
        stmt_types.Add(New stmt_type_type("ALTER", "ALT"))
        stmt_types.Add(New stmt_type_type("EXPLA", "EXP"))
        stmt_types.Add(New stmt_type_type("MERGE", "MRG"))

        ' Set default loader directory
        lobfiledir = opt.defdir.value & "\lobs"
        copylobdir = lobfiledir

        ' Set defaults & globals for expl_plan
        sql_gotsomeparms = False
        ' maybe put these in "Save" key
        optexpldet = True
        optexpldetpos = 7500
        search_fwd = 1

        'format is tabs(1 byte) # tabs(2 bytes) autoindent(1 byte)
        Dim tabstring = Get_Setting(HIST_SQL, "tabs", "00410", False, False)
        ' For the default "00410": syntax_tabs = Val("0") = 0, syntax_numtabs = Val("04") = 4,
        ' syntax_autoindent = Val("1") = 1.
        syntax_tabs = CShort(Val(Left(tabstring, 1)))
        syntax_numtabs = CShort(Val(Mid(tabstring, 2, 2)))
        syntax_autoindent = CShort(Val(Mid(tabstring, 4, 1)))

        ' sqlopt init

        'format is showdata(1 byte) txtpos(1 byte) linenum(1 byte) wordwrap(1 byte = "N" for off) num tabs(1 byte)
        Dim sqlopt = Get_Setting(SETTINGS, "sqlopt", "N0Y", False, False)
        ' The default "N0Y" has only three characters, so the wrap and tab positions read as
        ' empty: wrapmode becomes True because "" is not "N", and optsql_tab becomes Val("") = 0.
        optsql_showdata = (Mid(sqlopt, 1, 1) = "Y")
        optsql_listboxpos = CShort(Val(Mid(sqlopt, 2, 1)))
        ' A list position outside 0 to 2, such as a stored "5", falls back to 0.
        If optsql_listboxpos < 0 Or optsql_listboxpos > 2 Then optsql_listboxpos = 0
        optsql_linenumbers = (Mid(sqlopt, 3, 1) = "Y")
        optsql_wrapmode = (Mid(sqlopt, 4, 1) <> "N")
        optsql_tab = CShort(Val(Mid(sqlopt, 5, 1)))
        ' Val of a single character cannot be negative, so only the upper bound needs checking; a
        ' stored "7" becomes 0.
        If optsql_tab > 3 Then optsql_tab = 0

        ' Set up defaults for the query from file
        ReDim query_colnames(200)

        ' The ReDim gives 201 elements, indices 0 to 200, which init_array then fills.
        Call init_array(query_colnames)

        'record load spec
        load_filename = opt.querydir.value & "\loadspec.txt"
        datacomp_filename = opt.querydir.value & "\datacomp_spec.txt"


        export_filename = opt.DefaultExportDirectory & "\export_spec.txt"
        pivot_file = opt.querydir.value & "\pivot_spec.txt"

        'field comp
        objcomp_filename = opt.querydir.value & "\objcomp_spec.txt"

        datasearch_style = -1

        get_vals_numitems = 500
        sql_keywords_file = My.Application.Info.DirectoryPath & "\sqlkeywords.txt"
        sql_keywords_Intell_file = My.Application.Info.DirectoryPath & "\keywords.txt"

        datacomp_set_defaults()

        opt_always_prompt = Get_Setting(SETTINGS, "AlwaysPrompt", "1", False, False)


        opt_use_xp_toolbar = Get_Setting("Toolbars", "XPStyle", "x", False, False)

        ' Make sure opt_num_hist_entries is between 0 and 100
        If opt.num_hist_entries.value < 0 Then opt.num_hist_entries.value = 0
        ' Together with the line above this clamps the history size, so 250 becomes 100 and -3
        ' becomes 0.
        If opt.num_hist_entries.value > 100 Then opt.num_hist_entries.value = 100

        opt_plain_menus = False
        opt_script_blank = False

        got_errcodes = False

        opt_always_use_period_delim = False

        batch_parms_filename = opt.defdir.value & "\parms.txt"

        ' Remembered parameters are read from defdir before opt_enable_parms is decided.
        If opt.RememberParms.value Then parms_read(batch_parms_filename)

        opt_enable_parms = Get_Setting(OPTIONS, "parms", "", False, False) = "Y"
        'if we are running in batchmode then always use parms
        If batchmode Then opt_enable_parms = True

        opt_log_show_state = False
        opt_log_show_num = False

        do_pivot_set_defaults()


        fname_export = opt.DefaultExportDirectory & "\export.xls"
        ' Unless the safe-mode choice was remembered, safe mode is switched on at every start.
        If Not opt.safemode_remembered.value Then opt.safemode.value = True


        optexp_simple_menus = (Get_Setting(OPTIONS, "DBExSimpleMenus", "N", False, False) = "Y")
        optexp_admin_toolbar_location = Get_Setting(OPTIONS, "DBExAdminToolBarLocation", "t", False, False)

        f_keys = New Collection


        'added 21.11.14
        invalid_chars = opt.invalid_chars.value

        Exit Sub
bye:
        Call err_msg_simple("init", Err.Description, "")
        Resume Next
    End Sub
    ''' <summary>
    ''' If the connection is still live, an open transaction is dealt with first and the connection
    ''' is dropped; every path that gets past these checks then calls ReConnect.
    ''' </summary>
    Sub do_reconnect(ByRef db As AQTDatabase, ByRef stat As ToolStripStatusLabel)
        Try
            Dim db_name As String, temp As String
            Dim m As Integer

            If db Is Nothing Then
                MsgBox(DB_NOTHING)
                Exit Sub
            End If

            Dim o = db.dbobj
            Dim dbname = db.name

            ' A database already marked as disconnected skips transaction handling and Disconnect
            ' and goes straight to ReConnect.
            If db.have_disconnected = True Then
            Else
                If db.dbobj.InTransaction() Then
                    'kill the current transaction if no updates done
                    If db.dbobj.NumUpdates = 0 Then
                        db_commit(db, True, False)
                        db_trans(db, False, True)
                    Else
                        ' With updates pending the user chooses: Cancel leaves everything as is,
                        ' Yes commits and stops if the commit returns a non-empty result, and No
                        ' goes on to disconnect without committing.
                        m = MsgBox(do_msg(6, db), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel)

                        If m = MsgBoxResult.Cancel Then Exit Sub
                        If m = MsgBoxResult.Yes Then
                            temp = db_commit(db, True, False)
                            If temp <> "" Then
                                MsgBox("Unable to Commit. Will not disconnect / reconnect" & vbCrLf & errmsg)
                                Exit Sub
                            End If
                            db_trans(db, False, True)
                        End If
                    End If
                End If

                m = o.Disconnect()

                ' Results 0 and 1 both continue to the reconnect; any other value, such as 2 or
                ' -1, reports the error and stops.
                If m <> 0 And m <> 1 Then
                    'return value of 1 means DB does not support disconnect function
                    temp = o.GetError
                    MsgBox("Note: unable to disconnect from database " & dbname & vbCrLf & temp)
                    Exit Sub
                End If
            End If

            Cursor.Current = Cursors.WaitCursor
            ' A logon database beginning with "(def" passes an empty database name to ReConnect
            ' instead of the stored one.
            If db.logon_database.StartsWith("(def") Then
                m = o.ReConnect(dbamdi, "")
            Else
                m = o.ReConnect(dbamdi, db.logon_database)
            End If
            Cursor.Current = Cursors.Default

            ' m = 0  logged on ok, m = 1 forget user name and password and retry sign-on. m = -1 don't retry sign on
            If m < 0 Or m > 1 Then
                ' Anything outside 0 to 1, including -1, is reported as a failure;
                ' have_disconnected is cleared only on success, so a failed reconnect leaves it
                ' unchanged.
                temp = o.GetError
                MsgBox("Reconnect failed" & vbCrLf & temp, vbHelp, "Signon Error")
                stat.Text = "Reconnect to " & dbname & " failed"
            Else
                stat.Text = "Reconnect to " & dbname & " successful"
                db.have_disconnected = False
            End If

            ' Connection options and the database name are refreshed whether or not ReConnect
            ' succeeded; switchdbs changes only when a non-empty name comes back.
            Call SetConnectionOptions(db)

            db_name = get_db_name(db, stat, Nothing)

            If db_name <> "" Then db.switchdbs = db_name
        Catch ex As Exception
            Call err_msg_simple("do_reconnect", ex.Message, "")
        End Try
    End Sub
    Sub unused_Main()
    End Sub
    ''' <summary>
    ''' Shows a file's text in msg_box, with frm and show_mono passed through; errors are reported
    ''' via err_msg_simple.
    ''' </summary>
    Public Sub show_file(showfname As String, Optional ByRef frm As Windows.Forms.Form = Nothing, Optional ByRef show_mono As Boolean = False)
        On Error GoTo fileerr
        If dbug Then Call mod_trace("show_file", showfname, "", "", "", "", "", "", "")
        ' flag1 is cleared and passed to read_file, which may set it; when it is True the title
        ' marks the text as a sample.
        flag1 = False
        ' Files recognised by IsDLFile go to DLViewFile and bypass the existence check and the
        ' read below.
        If IsDLFile(showfname) Then
            DLViewFile(showfname)
            Exit Sub
        End If
        ' A missing file ends the call here with no message of its own.
        If fileexists(showfname, True) = False Then Exit Sub
        Dim filetext As String = read_file(showfname, MAXCOLSLIMIT, False, True, flag1, True, True, "")
        If flag1 = True Then
            msg_box(filetext, frm, "Sample of " & showfname & " (first 100K bytes shown)", False, False, False, False, Nothing, False, Nothing, show_mono, 0, False, False, "", False, False, Nothing)
        Else
            msg_box(filetext, frm, showfname, False, False, False, False, Nothing, False, Nothing, show_mono, 0, False, False, "", False, False, Nothing)
        End If
        Exit Sub
fileerr:
        FileClose(x)
        Call err_msg_simple("show_file", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Opens the help topic for contextid with f as parent when given and dbamdi otherwise; a
    ''' missing help file gets a message, and any exception is discarded without one.
    ''' </summary>
    Sub show_help(ByRef contextid As Integer, Optional f As Windows.Forms.Form = Nothing)
        Try
            If dbug Then Call mod_trace("Help", contextid.ToString, "", "", "", "", "", "", "")

            If fileexists(helpfile, True) = False Then
                MsgBox("Help file " & helpfile & "  could not be found", MsgBoxStyle.Exclamation)
                Exit Sub
            Else
                If IsNothing(f) Then
                    Help.ShowHelp(dbamdi, helpfile, HelpNavigator.TopicId, contextid.ToString)
                Else
                    Help.ShowHelp(f, helpfile, HelpNavigator.TopicId, contextid.ToString)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
End Module
