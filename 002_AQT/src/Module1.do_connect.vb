' Opens an ODBC connection through dbenv, registers it as a new AQTDatabase in Databases, and
' prepares what later screens need to know about it. The function builds or adjusts a connection
' string from the DSN, userid, password and database, then connects. It reads the driver
' properties, picks a type code and cfg files from the INIFILES settings, and applies per-type
' quoting, naming and date formats. It then attaches the database to an AQTDBGroup that shares a
' loaded cfg file, lets that cfg's options override the type defaults, and outside batch mode
' opens a dbatab window. The returned string is empty on success or after a caught exception,
' "100" when the driver reported insufficient sign-on information, and otherwise an error message.
Imports aqtdbinterface

Partial Module Module1

    ''' <summary>
    ''' Several ByRef parameters are written back to the caller. drivername is replaced by the name
    ''' the driver reports after connecting. uid and pwd are filled from UID= and PWD= in the final
    ''' connection string when both arrive empty. A non-empty conn means a connection-string
    ''' sign-on; an empty conn means one is built from dbs, uid, pwd and database.
    ''' </summary>
    Function do_connect(ByVal conn As String, ByRef dbs As String, ByRef uid As String, ByRef pwd As String, ByRef database As String, ByRef prompt_type As Integer, ByVal calling_form As System.Windows.Forms.Form, Optional ByRef sb As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef save_connection As Boolean = False, Optional ByVal save_pwd As Boolean = False, Optional ByRef Oracle_User_type As String = "", Optional ByRef do_not_save_prompt_type As Boolean = False, Optional ByRef db_desc As String = "", Optional ByRef newpwd As String = "", Optional ByRef drivername As String = "", Optional ByVal signon_window As Form = Nothing, Optional ByVal entrytype As String = "", Optional ByVal sb2 As ToolStripStatusLabel = Nothing, Optional ByVal add_userid_to_connection_string As Boolean = False, Optional ByVal dbsess As DBsession = Nothing) As String

        ' step_no marks progress for the error report in the Catch block. It is bumped after each
        ' phase and jumped to 20, 100, 200 and 250 at major phases, so a reported number locates
        ' the failing stage.
        Dim step_no As Short
        Dim use_default_adm As Boolean
        Dim retrn As String
        Dim db As AQTDatabase
        Dim outconn As String
        Dim with_msg As String
        Dim rc As Short
        Dim pos As Short
        Dim checktype As Short
        Dim logonprocessing As Short
        Dim dbconnectname As String
        Dim new_dbgroup As Boolean
        Dim driver_restriction As String
        Dim newdb As dbatab
        Dim app_name As String
        Dim license_suffix As String
        Dim is_sqlserver As Boolean
        Dim is_sybase As Boolean
        Dim recset_size As Integer
        Dim oracle_as As String
        Dim signon_ok As Boolean
        Dim dblist_type As DB_list_type
        Dim pfname As String
        Dim dotpos As Short
        Dim c_object As aqtdb
        Dim a_conn As String
        Dim connect_rc As Short
        Dim dbs_label As String
        Dim rown As Integer
        Dim plen As Short
        Dim sqlstmt As String
        Dim objtype As Short
        Dim cfgname As String
        Dim dbtype As String
        Dim temp As String
        Dim sybver As String
        Dim admname As String
        Dim ininame As String
        Dim txt As String
        Dim wildcard As Boolean
        Dim matched As Boolean
        Dim setting_value As String
        Dim cfgdir As String
        Dim alt_cfg_found As Boolean
        Dim oldinidir10 As Object
        Dim oldinidir9 As Object
        Dim db_group As AQTDBGroup
        Dim catname2 As String
        Dim show_it As Boolean

        Try
            outconn = ""
            rc = 0
            with_msg = ""
            pos = 0
            dbconnectname = ""
            logonprocessing = 0
            new_dbgroup = False
            driver_restriction = ""
            app_name = ""
            license_suffix = ""
            is_sqlserver = False
            is_sybase = False
            recset_size = 0
            oracle_as = ""
            step_no = 0
            signon_ok = False
            checktype = 0
            pfname = ""
            dotpos = 0
            dblist_type = Nothing
            ' a_conn keeps the connection string exactly as supplied, before password replacement
            ' and app= additions, because that untouched form is what goes into the saved history.
            a_conn = conn
            init_DB_list_type(dblist_type)
            retrn = ""

            ' signon_ok here only records that a connection string was supplied. Later it decides
            ' whether the history entry and db.connect_string keep that string or the separate
            ' userid fields.
            signon_ok = (conn <> "")
            ' When no driver name is given, it is looked up from the DSN. A supplied connection
            ' string takes precedence over that lookup.
            If (drivername = "") Then
                drivername = get_driver_for_dbs(dbs)
                If signon_ok Then drivername = get_driver_from_conn_string(conn)
            End If

            ' opt.driverlist holds the permitted driver names, each ended by a semicolon, and is
            ' searched ignoring case. For example, the list "SQL Server;Oracle;" lets drivername
            ' "sql server" through because "sql server;" is found in it. An empty list allows
            ' every driver.
            driver_restriction = opt.driverlist.value
            If driver_restriction <> "" Then
                If InStr(1, driver_restriction, drivername & ";", CompareMethod.Text) = 0 Then
                    retrn = "You are not authorised to connect to this database"
                    GoTo x
                End If
            End If

            ' Databases.Count is checked before the new database is added, so an unlicensed
            ' interactive session is refused on its third sign-on.
            If Not batchmode Then
                If Databases.Databases.Count >= 2 And Not IsLicensed() Then
                    retrn = "In the Evaluation version you can only sign onto 2 databases. Sorry."
                    GoTo x
                End If
            End If

            ' For Oracle drivers a privilege type is appended after the password in the built
            ' string, e.g. Oracle_User_type "SYSDBA" gives "PWD=p as SYSDBA;".
            oracle_as = ""
            If InStr(1, drivername, "oracle", CompareMethod.Text) > 0 Then
                If Oracle_User_type <> "" Then oracle_as = " as " & Oracle_User_type
            End If

            step_no += 1

            ' Example of a built string: dbs "SALES", uid "u", pwd "p" and database "hr" give
            ' "DSN=SALES;UID=u;PWD=p;Database=hr;". with_msg only feeds the status text.
            If Len(conn) = 0 Then
                conn = "DSN=" & dbs & ";"
                If Len(uid) > 0 Then
                    If Len(pwd) > 0 Then
                        conn = conn & "UID=" & uid & ";PWD=" & pwd & oracle_as & ";"
                    Else
                        conn = conn & "UID=" & uid & ";"
                        with_msg = "(with no password)"
                    End If
                Else
                    with_msg = "(with no userid/password)"
                End If
                If Len(database) > 0 Then conn = conn & "Database=" & database & ";"
            Else
                ' Both the EPWD and EPASSWORD keys go through Replace_Pwd before the string is
                ' used. The userid and password are appended only when the caller asks for it and
                ' both are non-empty.
                conn = Replace_Pwd(conn, "EPWD")
                conn = Replace_Pwd(conn, "EPASSWORD")
                If add_userid_to_connection_string Then
                    If uid <> "" And pwd <> "" Then conn = conn & "UID=" & uid & ";PWD=" & pwd & ";"
                    ' When entrytype equals AQT_MYSQL, every ";PWD=" in the string becomes
                    ' ";PASSWORD=".
                    If entrytype = AQT_MYSQL Then conn = Replace(conn, ";PWD=", ";PASSWORD=")
                End If
            End If
            ' Status updates are mirrored to sb2 when it is given. DoEvents lets the label repaint
            ' before the blocking connect.
            If sb IsNot Nothing Then
                If dbs = "" Then
                    dbs_label = "database"
                Else
                    dbs_label = dbs
                End If
                sb.Text = "Signing onto " & dbs_label & " " & with_msg & " - please wait"
                If sb2 IsNot Nothing Then sb2.Text = sb.Text
                DoEvents()
            End If
            step_no += 1

            ' license_suffix is "." followed by the text of regname from "(license" onward, as
            ' returned by removebrak. It is empty when regname has no such marker.
            pos = InStr(regname, "(license")
            If pos > 0 Then
                license_suffix = "." & removebrak(Mid(regname, pos))
            Else
                license_suffix = ""
            End If
            ' The application name joins the major, minor and build numbers with no separators, so
            ' version 11.2.5 gives "AQTv1125." followed by realuser and any license suffix. It is
            ' appended as app= only for Sybase and SQL Server drivers.
            app_name = "AQTv" & My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Build & "." & realuser & license_suffix
            If InStr(1, drivername, "sybase", CompareMethod.Text) > 0 Or InStr(1, drivername, "Adaptive Server Enterprise", CompareMethod.Text) > 0 Then
                ' hostname is shared and fetched only when empty, so later connects reuse it. Only
                ' what text_before returns for hostname and "." is sent.
                If hostname = "" Then hostname = get_host_name()
                conn = conn & "app=" & app_name & ";hostname=" & text_before(hostname, ".") & ";"
                is_sybase = True
            ElseIf InStr(1, drivername, "sql server", CompareMethod.Text) > 0 Then
                conn = conn & "app=" & app_name & ";"
                is_sqlserver = True
            End If
            step_no += 1

            ' If CreateConnection returns Nothing, the sign-on ends with dbenv's error text and
            ' nothing is added to Databases.
            c_object = dbenv.CreateConnection()
            If c_object Is Nothing Then
                retrn = dbenv.GetError()
                GoTo x
            End If
            step_no += 1

            ' SetConnectTimeout(30) is applied only to the two server families flagged above.
            ' Other drivers keep the connection object's own setting.
            If is_sqlserver Or is_sybase Then
                c_object.SetConnectTimeout(30)
            End If
            step_no += 1

            outconn = New String(Chr(0), 500)
            If dbug Then mod_trace("Connecting to database with " & replace_pwd_string(conn, ";"), drivername, "", "", "", "", "", "", "")

            Dim retried As Boolean = False
            ' Connect results: 100 means the driver lacked sign-on information, 0 and 1 both count
            ' as connected, and anything else is a failure.
            connect_rc = c_object.Connect(conn, prompt_type, calling_form)
            If dbug Then mod_trace("Connect completed with rc=" & connect_rc, "", "", "", "", "", "", "", "")

            ' The "100" string lets the caller tell this case apart from an error message. When
            ' prompt_type is 0, the status text points the user at the prompting option.
            If connect_rc = 100 Then
                retrn = "100"
                If sb IsNot Nothing Then
                    sb.Text = "Signon failed - insufficient information supplied"
                    If prompt_type = 0 Then sb.Text = sb.Text & ". Use Advanced > Prompt for Missing Info"
                    If sb2 IsNot Nothing Then sb2.Text = sb.Text
                End If
                GoTo x
            End If
            step_no += 1

            If connect_rc <> 0 And Not (connect_rc = 1) Then
                If Not batchmode Then
                    ' Interactive sign-ons to DSNs whose names contain access, Files or Prog get a
                    ' second attempt with prompt type 1 and no parent form. Only a 0 or 1 from
                    ' that retry jumps to connected; any other result falls through to the error
                    ' text below.
                    If InStr(1, dbs, "access", CompareMethod.Text) > 0 Or InStr(1, dbs, "Files", CompareMethod.Text) > 0 Or InStr(1, dbs, "Prog", CompareMethod.Text) > 0 Then
                        connect_rc = c_object.Connect(conn, 1, Nothing)
                        If connect_rc = 0 Or connect_rc = 1 Then GoTo connected
                    End If
                End If
                ' NUL characters are stripped before hints are appended for two recognised driver
                ' errors. For example, in 64-bit mode the mismatch hint names a 32-bit driver and
                ' asks for the 32-bit program.
                retrn = c_object.GetError()
                If retrn.Contains("architecture mismatch") Then
                    retrn = Replace(retrn, vbNullChar, "") & vbCrLf & vbCrLf & "This problem happens if you are using " & IIf(is_64bit_mode(), "64", "32") & "-bit AQT to access a " & IIf(is_64bit_mode(), "32", "64") & "-bit ODBC Driver. " & "You need to use the " & IIf(is_64bit_mode(), "32", "64") & "-bit AQT to connect to this Datasource."
                End If
                If retrn.Contains("SQLAllocHandle on SQL_HANDLE_ENV") And drivername.Contains("DB2") Then
                    retrn = Replace(retrn, vbNullChar, "") & vbCrLf & vbCrLf & "To resolve this problem you need to be a member of the DB2USERS or DB2ADM group."
                End If
                ' The failed connection object is dropped, so nothing from this attempt is
                ' registered.
                c_object = Nothing
                GoTo x
            End If
            step_no += 1

connected:
            If sb IsNot Nothing Then
                sb.Text = "Signon successful"
                If sb2 IsNot Nothing Then sb2.Text = sb.Text
                DoEvents()
            End If

            step_no = 20
            ' The database joins Databases before any of its fields are filled, so reset_dbslist
            ' runs while the new entry still holds only default values.
            db = New AQTDatabase
            Databases.Add(db)
            step_no += 1
            reset_dbslist()
            step_no += 1
            db.dbms_name = c_object.Properties.Name
            db.dsn_name = dbs
            db.dbobj = c_object
            db.dbms_name = c_object.Properties.Name
            db.dsn_name = dbs
            db.dbobj = c_object
            step_no += 1

            ' A fresh options object is set up for this database and handed to the connection
            ' object as its Options.
            db.aqtopt = New aqtdbinterface.aqtoptions
            setup_aqtoptions(db.aqtopt, db)
            c_object.Options = db.aqtopt
            step_no += 1

            ' When the sign-on is saved, a history entry is built. For connection-string sign-ons
            ' it keeps the string as supplied and clears the separate fields; otherwise it keeps
            ' the uid, database, prompt type and Oracle privilege.
            If save_connection Then
                step_no += 1
                ' opt.disable_save_pwd overrides the caller's save_pwd. A password is stored only
                ' after do_enc(pwd, 2), and is stored empty or left empty otherwise.
                If opt.disable_save_pwd.value Then
                    save_pwd = False
                End If
                step_no += 1
                dblist_type.dbs = dbs
                dblist_type.Desc = ""
                dblist_type.driver = drivername
                dblist_type.entrytype = entrytype

                If signon_ok Then
                    dblist_type.uid = ""
                    dblist_type.pwd = ""
                    dblist_type.database = ""
                    dblist_type.prompt_type = 0
                    dblist_type.oracle_priv = ""
                    dblist_type.connect_string = a_conn
                    If add_userid_to_connection_string Then
                        dblist_type.uid = uid
                        If save_pwd Then
                            dblist_type.pwd = do_enc(pwd, 2)
                        End If
                    End If
                Else
                    dblist_type.uid = uid
                    If save_pwd Then
                        dblist_type.pwd = do_enc(pwd, 2)
                    Else
                        dblist_type.pwd = ""
                    End If
                    dblist_type.database = database
                    ' When do_not_save_prompt_type is set, 0 is stored instead of the prompt type
                    ' used for this sign-on.
                    dblist_type.prompt_type = CInt(IIf(do_not_save_prompt_type, 0, prompt_type))
                    dblist_type.oracle_priv = Oracle_User_type
                    dblist_type.connect_string = ""
                End If
                step_no += 1
                database_history(dblist_type)
            End If
            step_no += 1

            ' Isolation follows opt.uncommitted_read for this database first. A ur option in the
            ' cfg file can change it again further down.
            db_isolation(db, opt.uncommitted_read(db))

            rown = 0
            plen = 0
            sqlstmt = ""
            objtype = 0
            cfgname = ""
            dbtype = ""
            sybver = ""
            temp = ""
            admname = ""
            ininame = ""
            txt = ""

            If dbug Then mod_trace("get_dbinfo", CStr(checktype), "", "", "", "", "", "", "")
            If sb IsNot Nothing Then
                sb.Text = "Getting information on your database"
                If sb2 IsNot Nothing Then sb2.Text = sb.Text
                DoEvents()
            End If

            db.dbms_ver = c_object.Properties.Version
            db.dbms_owner = c_object.Properties.Owner
            step_no += 1
            ' MySQL servers get an empty dbms_user here. Any database that is_mysql_type reports
            ' is cleared again once the type code is known.
            If InStr(1, db.dbms_name, "MySQL", CompareMethod.Text) = 0 Then
                db.dbms_user = c_object.Properties.User
            Else
                db.dbms_user = ""
            End If
            ' drivername is overwritten with the name the driver reports, and because it is ByRef
            ' the caller sees this value.
            drivername = c_object.Properties.Driver_name
            db.driver_name = drivername
            db.driver_ver = c_object.Properties.Driver_version
            ' Only the first character is capitalised, e.g. owner "scott" becomes "Scott".
            ' One-character owners are left unchanged.
            If Len(db.dbms_owner) > 1 Then Mid(db.dbms_owner, 1, 1) = UCase(Mid(db.dbms_owner, 1, 1))
            step_no += 1

            ' When ralmevel is set, these overrides replace the reported DBMS name or version for
            ' particular DSNs. DSNs ending in 390 or zos always end with version 10.02, and those
            ' ending in 400 with 5.2.
            If ralmevel And db.name = "aqtdemo2" Then db.dbms_owner = "owner"
            db.dbms_char_left = c_object.Properties.Char_left
            db.dbms_char_right = db.dbms_char_left
            db.need_data_len = c_object.Properties.Need_data_len
            db.dbsasync = c_object.Properties.Supports_async
            db.txn_option = c_object.Properties.Txn_option
            db.txn_capable = c_object.Properties.Txn_capable
            db.getdata = c_object.Properties.Getdata_extensions
            db.getdata_anycolumn = c_object.Properties.Getdata_anycol
            db.casenames = c_object.Properties.Namecase
            step_no += 1

            If ralmevel And (Right(dbs, 3) = "390" Or Right(dbs, 3) = "zos") Then
                db.dbms_name = "DB2"
                db.dbms_ver = ""
                If db.dbms_ver = "" Then db.dbms_ver = "10.02"
            End If
            If ralmevel And Right(dbs, 3) = "400" Then
                db.dbms_name = "DB2/400"
                db.dbms_ver = ""
                If db.dbms_ver = "" Then db.dbms_ver = "5.2"
            End If
            If ralmevel Then
                If dbs = "Netezza" Then db.dbms_name = "NetezzaSQL"
                If dbs = "IDMS" Then db.dbms_name = "CA-IDMS"
                If dbs = "HPSQLMX" Then db.dbms_name = "Nonstop"
                If dbs = "REDBRICK" Then db.dbms_name = "redbrick"
                If dbs = "DATABRICKS" Then db.dbms_name = "Spark SQL"
            End If

            ' db.ver is a number built from the version string with leading zeros removed from the
            ' part after the first dot. For example, "7.06.03" gives "7" & "." & Val("06.03"),
            ' which is "7.6.03", and Val of that is 7.6. This is the value the MaxDB test below
            ' compares with 7.6. A version with no dot is passed to Val whole.
            dotpos = InStr(db.dbms_ver, ".")
            If dotpos = 0 Then
                temp = db.dbms_ver
            Else
                temp = Left(db.dbms_ver, dotpos - 1) & "." & Val(Mid(db.dbms_ver, dotpos + 1))
            End If
            db.ver = Val(temp)
            step_no += 1

            wildcard = False
            db.inifile = ""
            admname = ""
            dbtype = "?"
            ininame = ""
            ' cfgdir is the inidir option or, when that is empty, the program directory, and it
            ' always ends in a backslash.
            cfgdir = CStr(IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value))
            If Not cfgdir.EndsWith("\") Then cfgdir &= "\"

            ' The INIFILES settings hold up to 51 rules, keys dbs0 to dbs50, tested in order. The
            ' first match supplies the cfg base name (ini), the admin cfg name (adm) and the type
            ' code (type). A rule starting with * matches anywhere in the DBMS name; otherwise it
            ' must be a prefix. Both forms ignore case, so *SQL matches "Microsoft SQL Server",
            ' and Oracle matches "Oracle8". Empty rules are skipped, and with no match dbtype
            ' stays "?" and no cfg file is set.
            For pos = 0 To 50
                setting_value = Get_Setting(INIFILES, "dbs" & pos, "", False, False)
                wildcard = False
                If setting_value.StartsWith("*") Then
                    wildcard = True
                    setting_value = Mid(setting_value, 2)
                End If
                plen = Len(setting_value)
                If plen > 0 Then
                    If wildcard Then
                        matched = InStr(db.dbms_name, setting_value, CompareMethod.Text) > 0
                    Else
                        matched = UCase(Left(setting_value, plen)) = UCase(Left(db.dbms_name, plen))
                    End If
                    If matched Then
                        temp = Get_Setting(INIFILES, "ini" & pos, "", False, False)
                        ininame = temp & ".cfg"
                        If temp = "" Then
                            db.inifile = ""
                        Else
                            db.inifile = cfgdir & ininame
                        End If
                        admname = Get_Setting(INIFILES, "adm" & pos, "", False, False)
                        ' A rule without adm falls back to the ini name plus _adm. An empty ini
                        ' leaves db.inifile empty, which later puts the database in ODBC mode.
                        If admname = "" Then admname = temp & "_adm"
                        dbtype = Get_Setting(INIFILES, "type" & pos, "", False, False)
                        Exit For
                    End If
                End If
            Next
            step_no += 1

            alt_cfg_found = False
            Dim altcfg As String
            Dim altcfg2 As String
            Dim altadm As String
            Dim dsn_part As String
            Dim driver_part As String
            ' With AltCfgFileSearch on, a cfg named after the DSN, with spaces turned to
            ' underscores ("My Data" gives My_Data.cfg), wins over one named after the driver.
            ' Either one replaces the rule-based file, and a matching _adm.cfg beside it becomes
            ' the admin file.
            If opt.AltCfgFileSearch.value Then
                altadm = ""
                dsn_part = Replace(db.dsn_name, " ", "_")
                driver_part = text_before(db.driver_name, ".")
                altcfg = cfgdir & dsn_part & ".cfg"
                altcfg2 = cfgdir & driver_part & ".cfg"
                If fileexists(altcfg, True) Then
                    db.inifile = altcfg
                    altcfg = dsn_part
                    alt_cfg_found = True
                ElseIf fileexists(altcfg2, True) Then
                    db.inifile = altcfg2
                    altcfg = driver_part
                    alt_cfg_found = True
                End If
                altadm = cfgdir & altcfg & "_adm.cfg"
                If fileexists(altadm, True) Then db.adm_inifile = altadm
            End If

            ' An inidir setting equal to the default with v11 replaced by v10 or v9 is reset to
            ' the default and saved back to OPTIONS.
            oldinidir10 = Replace(opt.inidir.defaultval, "v11", "v10")
            oldinidir9 = Replace(opt.inidir.defaultval, "v11", "v9")
            If opt.inidir.value = oldinidir10 Or opt.inidir.value = oldinidir9 Then
                If dbug Then mod_trace("do_connect", "cfg directory changed from " & opt.inidir.value & " to " & opt.inidir.defaultval, "", "", "", "", "", "", "")
                opt.inidir.ResetValue()
                opt.inidir.SaveValue(OPTIONS)
            End If

            ' If no admin file has been chosen yet, the rule's admin cfg is used when it exists,
            ' otherwise default_adm.cfg. use_default_adm records which one was used, and stays
            ' False when the alternate search supplied the file.
            If db.adm_inifile = "" Then
                db.adm_inifile = cfgdir & admname & ".cfg"
                If Not fileexists(db.adm_inifile, True) Then admname = ""
                If admname = "" Then
                    admname = "default_adm"
                    use_default_adm = True
                Else
                    use_default_adm = False
                End If
                db.adm_inifile = cfgdir & admname & ".cfg"
            End If
            step_no += 1

            ' A version-specific variant replaces the cfg when it exists. For example,
            ' "oracle.cfg" with dbms_ver "12.01" becomes "oracle_v12.cfg"; the last four
            ' characters are cut before the suffix is added.
            If db.inifile <> "" Then
                temp = Left(db.inifile, Len(db.inifile) - 4) & "_v" & Val(text_before(db.dbms_ver, ".")) & ".cfg"
                If fileexists(temp, True) Then db.inifile = temp
            End If
            step_no += 1

            If db.adm_inifile <> "" Then
                temp = Left(db.adm_inifile, Len(db.adm_inifile) - 4) & "_v" & Val(text_before(db.dbms_ver, ".")) & ".cfg"
                If fileexists(temp, True) Then db.adm_inifile = temp
            End If
            step_no += 1

            ' adm_inifile is non-empty here because the block above fills it whenever it was
            ' empty. The user variant swaps .cfg for _usr.cfg, so mysql_adm.cfg becomes
            ' mysql_adm_usr.cfg.
            db.adm_inifile_usr = Left(db.adm_inifile, Len(db.adm_inifile) - 4) & "_usr.cfg"

            ' These name tests override any type code from the INIFILES rules. ACC gives A, SAP
            ' and MAXDB give Z, TEXT gives T, an exact EXCEL gives L, BTRIEVE gives W and TERA
            ' gives R. All but the BTRIEVE test ignore case.
            If UCase(Left(db.dbms_name, 3)) = "ACC" Then dbtype = "A"
            If UCase(Left(db.dbms_name, 3)) = "SAP" Then dbtype = "Z"
            If UCase(Left(db.dbms_name, 5)) = "MAXDB" Then dbtype = "Z"
            If UCase(Left(db.dbms_name, 4)) = "TEXT" Then dbtype = "T"
            If UCase(db.dbms_name) = "EXCEL" Then dbtype = "L"
            If db.dbms_name = "BTRIEVE" Then dbtype = "W"
            If UCase(Left(db.dbms_name, 4)) = "TERA" Then dbtype = "R"
            step_no += 1

            If db.dbms_name.StartsWith("1010") Then dbtype = "10"
            If db.dbms_name.StartsWith("Vertica ") Then dbtype = "VE"
            ' Defaults set before the per-type settings: no system owner, single-quoted date
            ' literals, no row id column, and SQLDescribeParam treated as supported.
            c_object.Properties.Supports_SQLDescribeParam = True
            db.dbsysowner = ""
            db.datechar = "'"
            db.rowid_name = ""
            db.supports_SQLDescribeParam = True
            step_no += 1

            ' Each type code adjusts identifier quoting, name case, system owner, row id and
            ' binary literal markers on db and on the connection object. Options loaded from the
            ' cfg further down can override any of these.
            Select Case dbtype
                Case "D", "3", "4"
                    c_object.format_binstart = "x'"
                    c_object.format_binend = "'"
                    db.rowid_name = "RID(:) as RID"
                Case "M"
                    db.casenames = 3
                    db.dbsysowner = "dbo."
                    db.dbms_char_left = """"
                    db.dbms_char_right = """"
                    db.dbms_char_left = "["
                    db.dbms_char_right = "]"
                    c_object.Properties.Char_left = "["
                    c_object.Properties.Char_right = "]"
                    c_object.Properties.Namecase = 3
                Case "S", "Q", "SQ"
                    db.dbms_char_left = """"
                    db.dbms_char_right = """"
                    db.casenames = 3
                    c_object.Properties.Char_left = """"
                    c_object.Properties.Char_right = """"
                    c_object.Properties.Namecase = 3
                Case "O"
                    db.rowid_name = "ROWID"
                Case "E"
                    db.dbsysowner = "dbo."
                    db.casenames = 3
                    db.dbms_char_left = """"
                    db.dbms_char_right = """"
                    c_object.Properties.Namecase = 3
                    c_object.Properties.Char_left = """"
                    c_object.Properties.Char_right = """"
                Case "A"
                    db.casenames = 3
                    db.datechar = "#"
                    db.dbms_char_left = "["
                    db.dbms_char_right = "]"
                    c_object.Properties.Namecase = 3
                Case "Y"
                    db.dbms_owner = ""
                    db.dbsysowner = "dbo."
                    db.casenames = 3
                    c_object.Properties.Namecase = 3
                Case "YY"
                    db.dbms_owner = "x"
                    db.casenames = 3
                    c_object.Properties.Namecase = 3
                Case "P", "RS"
                    db.dbms_owner = "x"
                    db.dbsysowner = ""
                    db.rowid_name = "oid"
                Case "I"
                    db.casenames = 2
                    db.rowid_name = "ROWID"
                    db.dbsysowner = "informix."
                    ' Informix drivers whose version contains 3.82 have SQLDescribeParam turned
                    ' off on both db and the connection object.
                    If InStr(db.driver_ver, "3.82") > 0 Then db.supports_SQLDescribeParam = False
                    c_object.Properties.Namecase = 2
                    If InStr(db.driver_ver, "3.82") > 0 Then c_object.Properties.Supports_SQLDescribeParam = False
                Case "Z"
                    db.rowid_name = "SYSKEY"
                Case "T"
                    db.dbms_char_left = """"
                    db.dbms_char_right = """"
                Case "V"
                Case "L"
                    db.datechar = "#"
                Case "B"
                    db.rowid_name = "ROWID"
                Case "10"
                    db.dbms_owner = ""
                Case "VE"
                    db.aqtopt.ColtypeFix = True
                Case "DB"
                    db.dbsysowner = "x"
            End Select
            step_no += 1

            db.dformat = AQT_YMD
            db.tformat = "HH:mm:ss"
            db.tsdelim = " "
            db.showts = "S"
            Select Case dbtype
                Case "D"
                    db.tsdelim = " "
                    db.tformat = "HH:mm:ss"
                    db.showts = "A"
                    c_object.format_tsdelim = " "
                    c_object.format_timeformat = "HH:mm:ss"
                Case "3"
                    db.tsdelim = "-"
                    db.tformat = "HH.mm.ss"
                    db.showts = "A"
                    c_object.format_tsdelim = "-"
                    c_object.format_timeformat = "HH.mm.ss"
                Case "4"
                    db.tsdelim = "-"
                    db.tformat = "HH.mm.ss"
                    db.showts = "A"
                    c_object.format_tsdelim = "-"
                    c_object.format_timeformat = "HH.mm.ss"
                Case "O"
                    db.dformat = opt.date_format(db)
                    c_object.format_dateformat = opt.date_format(db)
                Case "I"
                    db.dformat = opt.date_format_informix(db)
                    db.tformat = opt.time_format_informix(db)
                    c_object.format_dateformat = opt.date_format_informix(db)
                    c_object.format_timeformat = opt.time_format_informix(db)
                Case "Z"
                Case "H"
                    db.showts = "A"
            End Select
            step_no += 1

            Dim gd As String
            Dim gl As String
            ' And binds tighter than Or. This block therefore runs for type M with a version
            ' starting 07 or having 8 in its first two characters, and for any type whose db.ver
            ' is 9 or more. Inside it, only a generic sqlserver.cfg is swapped, and only when the
            ' new file exists: db.ver 10.5 picks sqlserver2008.cfg and 9 picks sqlserver2005.cfg.
            If dbtype = "M" And (Left(db.dbms_ver, 2) = "07" Or InStr(Left(db.dbms_ver, 2), "8") > 0) Or db.ver >= 9 Then
                gd = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\"
                If Right(db.inifile, 13) = "sqlserver.cfg" Then
                    If db.ver >= 10 Then
                        cfgname = gd & "sqlserver2008.cfg"
                    ElseIf db.ver >= 9 Then
                        cfgname = gd & "sqlserver2005.cfg"
                    ElseIf InStr(Left(db.dbms_ver, 2), "8") > 0 Then
                        cfgname = gd & "\sqlserver2000.cfg"
                    Else
                        cfgname = gd & "sqlserver7.cfg"
                    End If
                    If fileexists(cfgname, True) Then db.inifile = cfgname
                End If
                If db.adm_inifile.ToLower.Contains("sqlserver_adm.cfg") Then
                    If db.ver >= 10 Then
                        gl = gd & "sqlserver2008_adm.cfg"
                        If fileexists(gl, True) Then db.adm_inifile = gl
                    End If
                End If
            End If
            step_no += 1

            ' For type E the digit after "11.00." or "11.0." is read, so "11.00.3" gives 3. A
            ' digit of 1, 2 or 3 switches sybasee.cfg to sybasee1103.cfg when that file exists.
            If dbtype = "E" Then
                pos = InStr(db.dbms_ver, "11.00")
                sybver = ""
                If pos > 0 Then
                    sybver = Mid(db.dbms_ver, pos + 6, 1)
                Else
                    pos = InStr(db.dbms_ver, "11.0")
                    If pos > 0 Then sybver = Mid(db.dbms_ver, pos + 5, 1)
                End If
                If sybver = "3" Or sybver = "2" Or sybver = "1" Then
                    If Right(db.inifile, 11) = "sybasee.cfg" Then
                        cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\sybasee1103.cfg"
                        If fileexists(cfgname, True) Then db.inifile = cfgname
                    End If
                End If
            End If
            step_no += 1

            ' Version 05 servers of types D and 3 switch their generic cfg files to the version 5
            ' variants, again only when the file exists.
            If dbtype = "D" And Left(db.dbms_ver, 2) = "05" Then
                If Right(db.inifile, 10) = "db2udb.cfg" Then
                    cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\db2udb5.cfg"
                    If fileexists(cfgname, True) Then db.inifile = cfgname
                End If
            End If
            If dbtype = "3" And Left(db.dbms_ver, 2) = "05" Then
                If Right(db.inifile, 10) = "db2390.cfg" Then
                    cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\db23905.cfg"
                    If fileexists(cfgname, True) Then db.inifile = cfgname
                End If
            End If
            step_no += 1

            ' Type Z at 7.6 or later uses maxdb_v7.cfg, and type Y at 5 or later uses the mysql5
            ' cfg and admin files, each only when present.
            If dbtype = "Z" And db.ver >= 7.6 Then
                If Right(db.inifile, 9) = "maxdb.cfg" Then
                    cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\maxdb_v7.cfg"
                    If fileexists(cfgname, True) Then db.inifile = cfgname
                End If
            End If
            step_no += 1

            If dbtype = "Y" And db.ver >= 5 Then
                If Right(db.inifile, 9) = "mysql.cfg" Then
                    cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\mysql5.cfg"
                    If fileexists(cfgname, True) Then db.inifile = cfgname
                End If
                If Right(db.adm_inifile, 13) = "mysql_adm.cfg" Then
                    cfgname = IIf(opt.inidir.value = "", My.Application.Info.DirectoryPath, opt.inidir.value) & "\mysql5_adm.cfg"
                    If fileexists(cfgname, True) Then db.adm_inifile = cfgname
                End If
            End If
            step_no += 1

            If dbug Then mod_trace("cfg=" & db.inifile, "adm=" & db.adm_inifile, "always-use-ODBC=" & opt.use_odbc_functions(db).ToString, "", "", "", "", "", "")
            step_no += 1

            ' Type flags are derived once the code is final, and c_object.db_type gets the same
            ' code.
            db.db2type = (dbtype = "D" Or dbtype = "3" Or dbtype = "4" Or dbtype = "X")
            db.sqltype = (dbtype = "M" Or dbtype = "E")
            db.aqt_type = dbtype
            If db.is_mysql_type Then db.dbms_user = ""
            c_object.db_type = dbtype
            step_no += 1

            db.syntaxchk = True
            ' ODBC mode is used when there is no cfg file or the option forces it. It is also
            ' forced below when the named cfg file is missing or a type V probe fails, and a
            ' useodbc option in the cfg can set it again.
            db.useodbc = db.inifile = "" Or opt.use_odbc_functions(db)
            db.supports_SQLForeignKeys = c_object.IsFunctionSupported(65)
            db.supports_SQLPrimaryKey = c_object.IsFunctionSupported(60)
            db.supports_SQLStatistics = c_object.IsFunctionSupported(53)
            db.supports_SQLTablePrivileges = c_object.IsFunctionSupported(70)
            step_no += 1

            ' A missing cfg file is reported to the user and the database continues in ODBC mode
            ' rather than failing the sign-on.
            If db.inifile <> "" Then
                If Not fileexists(db.inifile, True) Then
                    err_msg("Could not find database config file " & db.inifile & vbCrLf & "System started in default mode")
                    If dbug Then mod_trace("Cannot find cfg file " & db.inifile, "", "", "", "", "", "", "", "")
                    db.useodbc = True
                End If
            End If
            If dbug Then mod_trace("end of dbinfo", "", "", "", "", "", "", "", "")
            step_no += 1

            ' For type V a count query against X$File is run, and any error text left in errmsg
            ' switches the database to ODBC mode.
            If db.aqt_type = "V" Then
                sqlstmt = "Select count(*) from  X$File"
                SQLExecD(db, sqlstmt, False, "", True, True, Nothing, 0, Nothing)
                If errmsg <> "" Then db.useodbc = True
            End If

            ' User file names are keyed by DSN. For DSN "Sales" the udr file is the defdir (or the
            ' program directory) plus sales.udr, and the favourites and key files are
            ' defdir\favSales.txt and defdir\keySales.txt.
            temp = CStr(IIf(opt.defdir.value = "", My.Application.Info.DirectoryPath, opt.defdir.value))
            If Right(temp, 1) <> "\" Then temp &= "\"
            db.udr_filename = temp & LCase(db.dsn_name) & ".udr"
            db.have_disconnected = False
            db.dbinfo = c_object.ConnectInfo

            Dim vpairs As Collection
            Dim sv As ModString.twovals
            ' When the caller gave neither userid nor password, they are taken from the UID= and
            ' PWD= pairs in the final connection string. Keys are matched ignoring case, and the
            ' values are written back through the ByRef parameters.
            If uid = "" And pwd = "" Then
                vpairs = split_into_value_pairs(conn, ";", "=", False)
                For Each sv In vpairs
                    Select Case sv.s1.ToLower
                        Case "uid"
                            uid = sv.s2
                        Case "pwd"
                            pwd = sv.s2
                    End Select
                Next
            End If

            db.uid = uid
            db.pwd = pwd
            db.uid = uid
            db.pwd = pwd

            ' Only connection-string sign-ons keep the string on db, in its final form after
            ' Replace_Pwd and any app= additions.
            If signon_ok Then
                db.connect_string = conn
            Else
                db.connect_string = ""
            End If

            db.prompt_type = prompt_type
            db.logon_database = database
            db.oracleuser = Oracle_User_type
            db.fav_fname = opt.defdir.value & "\fav" & db.dsn_name & ".txt"
            db.pk_filename = opt.defdir.value & "\key" & db.dsn_name & ".txt"
            ' has_pkfile is True only if the key file exists at connect time.
            db.has_pkfile = fileexists(db.pk_filename, True)
            db.db2_instance = ""

            db.prompt_type = prompt_type
            db.logon_database = database
            db.oracleuser = Oracle_User_type
            db.fav_fname = opt.defdir.value & "\fav" & db.dsn_name & ".txt"
            db.pk_filename = opt.defdir.value & "\key" & db.dsn_name & ".txt"
            db.has_pkfile = fileexists(db.pk_filename, True)
            db.db2_instance = ""
            step_no += 1

            ' logon_database is replaced by what get_db_name returns, and then the option profile
            ' and the database options are applied.
            db.logon_database = get_db_name(db, sb, Nothing)
            db.OptProfile = GetProfileForDbs(db)
            set_db_options(db)

            ' Databases sharing a cfg file share one AQTDBGroup. In ODBC mode inifile is cleared,
            ' so a new group labelled (none) is always created.
            step_no = 100
            db_group = Nothing
            Dim stay_connected_to_database As Boolean = True
            new_dbgroup = True
            If Not db.useodbc Then
                db_group = DB_Groups.GetGroupwithCfgFile(db.inifile)
            Else
                db.inifile = ""
            End If
            If db_group Is Nothing Then
                db_group = New AQTDBGroup
                DB_Groups.Add(db_group)
                db_group.inifile = db.inifile
                If db_group.inifile = "" Then db_group.inifile = "(none)"
            Else
                new_dbgroup = False
            End If
            db.db_group = db_group

            If dbug Then mod_trace("***Signon", dbs, get_dbname(db), "", "", "", "", "", "")

            ' The group's default_cfg flag takes use_default_adm from this connection, whether the
            ' group is new or shared.
            db_group.actions.default_cfg = use_default_adm
            step_no += 1

            ' Only a group with an empty object tree loads column types and its cfg contents. The
            ' first database of a group does the loading, and later ones reuse it.
            If db_group.ObjTree.Count = 0 Then
                If sb IsNot Nothing Then sb.Text = "Loading cfg file"
                If sb2 IsNot Nothing Then sb2.Text = sb.Text
                DoEvents()
                getODBC_Coltypes(db)
                If db.useodbc Then load_system_odbc(db)
                load_system_info(db_group, db.inifile)
            End If
            step_no += 1

            ' The ODBC NTS and catalog flags start from the options and may be replaced by the cfg
            ' options next.
            db.ODBCUseNTS = opt.ODBCUseNTS(db)
            db.ODBCUseCat = opt.ODBCUseCAT(db)

            ' Options from the group's cfg are applied after the type defaults, so they win. Names
            ' are matched ignoring case, and values are used as text or read with Val or is_yes.
            ' odbcusents also sets db.aqtopt.ODBCUseNTS, which is True when either the option or
            ' the cfg asks for it.
            For Each option_value As AQTCfgOptions In db_group.options
                temp = option_value.OptionValue
                Select Case option_value.OptionName.ToLower
                    Case "dateformat"
                        db.dformat = temp
                        c_object.format_dateformat = temp
                    Case "timeformat"
                        db.tformat = temp
                        c_object.format_timeformat = temp
                    Case "tsdelim"
                        db.tsdelim = temp
                        c_object.format_tsdelim = temp
                    Case "showts"
                        db.showts = temp
                    Case "binstart"
                        c_object.format_binstart = temp
                        c_object.format_binstart = temp
                    Case "binend"
                        c_object.format_binend = temp
                        c_object.format_binend = temp
                    Case "casenames"
                        db.casenames = Val(temp)
                        c_object.Properties.Namecase = Val(temp)
                    Case "rowidname"
                        db.rowid_name = temp
                    Case "deliml"
                        db.dbms_char_left = temp
                        c_object.Properties.Char_left = temp
                    Case "delimr"
                        db.dbms_char_right = temp
                        c_object.Properties.Char_right = temp
                    ' tsfix only turns TimeStampFix on; its value is ignored.
                    Case "tsfix"
                        c_object.Options.TimeStampFix = True
                    Case "usepk"
                        db.UseSQLPrimaryKey = is_yes(temp)
                    Case "useodbc"
                        db.useodbc = is_yes(temp)
                    Case "hasschemas"
                        If is_yes(temp) Then
                            db.dbms_owner = "x"
                        Else
                            db.dbms_owner = ""
                        End If
                    Case "odbcusents"
                        db.ODBCUseNTS = is_yes(temp)
                        If db.aqtopt IsNot Nothing Then
                            db.aqtopt.ODBCUseNTS = opt.ODBCUseNTS(db) Or db.ODBCUseNTS
                        End If
                    Case "odbcusecat"
                        db.ODBCUseCat = is_yes(temp)
                    Case "ur"
                        If dbug Then mod_trace("Uncommitted Read option set in cfg file to " & temp, "", "", "", "", "", "", "", "")
                        db_isolation(db, is_yes(temp))
                    Case Else
                        If ralmevel Then MsgBox("cfg file has unknown Option " & option_value.OptionName)
                End Select
            Next
            step_no += 1

            ' Wrapping the keyword list in commas puts a comma before and after every keyword, the
            ' first and last included.
            db_group.keywords2 = "," & db.dbobj.Properties.keywords & ","

            ' A group with a database list query and no system owner gets dbsysowner "xx".
            If Len(db_group.dblist_query) > 0 And Len(db.dbsysowner) = 0 Then
                db.dbsysowner = "xx"
            End If

            catname2 = db.dbobj.Properties.Sqlserver_dbname
            If ralmevel And dbs = "HPSQLMX" Then
                catname2 = "\APSGP3(3,380)"
            End If
            ' Type H reads catalog and schema through get_sqlmx_catschema. It uses the
            ' Sqlserver_dbname property, or a fixed catalog name when ralmevel is set and the DSN
            ' is HPSQLMX.
            If db.aqt_type = "H" Then get_sqlmx_catschema(db, catname2)

            set_dbname(db)

            ' If the cfg names a mode query and its showif condition (when present) passes, that
            ' system query is amended and run. The first result cell then becomes db.mode; with no
            ' rows or columns, db.mode is left unchanged.
            If db_group.mode_sql <> "" Then
                If db.db_group.mode_showif <> "" Then
                    show_it = adm_showif(db, db.db_group.mode_showif, Nothing)
                Else
                    show_it = True
                End If
                If show_it Then
                    sqlstmt = Get_System_Query_Text(db, CShort(db_group.mode_sql))
                    If sqlstmt <> "" Then
                        sqlstmt = amend_system_query(db, sqlstmt, "", "")
                        disp_colinfo_array_new(db, sqlstmt, Nothing, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
                        If query_results_cols > 0 And query_results_rows > 0 Then
                            db.mode = query_results(1, 1)
                        End If
                    End If
                End If
            End If

            ' Type O gets the Oracle DBA option check. A cache is created only when disk caching
            ' of schemas or objects is enabled.
            If dbtype = "O" Then Set_Oracle_DBA_Option(db)

            If opt.use_disk_cache_schemas(db) Or opt.use_disk_cache_objects(db) Then db.NewCache()

            ' Outside batch mode a dbatab child of dbamdi is created for this database and
            ' session. dbamdi.newtab is set before Show, After_Load is called once the form is
            ' shown, and the sign-on window goes behind it.
            If Not batchmode Then
                If sb IsNot Nothing Then sb.Text = "Setting up Database Explorer window for " & dbs & " ..."
                If sb2 IsNot Nothing Then sb2.Text = sb.Text
                DoEvents()

                step_no = 200
                newdb = New dbatab

                step_no = 250
                newdb.MdiParent = dbamdi
                dbamdi.newtab = newdb
                newdb.db = db
                newdb.db_group = db.db_group
                newdb.dbsess = dbsess

                newdb.BringToFront()
                If signon_window IsNot Nothing Then
                    signon_window.SendToBack()
                End If
                newdb.Show()
                newdb.After_Load()
            End If

            If dbug Then mod_trace(c_object.DisplayDBInfo, "", "", "", "", "", "", "", "")

            step_no += 1
            ' Connection options and the database name are set last, after any window exists.
            SetConnectionOptions(db)

            step_no += 1
            set_dbname(db)

        Catch ex As Exception
            ' Any exception is reported with the step number, and the function returns an empty
            ' string. A database already added to Databases is not removed.
            err_msg_simple("do_connect", ex, step_no.ToString)
            retrn = ""
        End Try
' Every early exit jumps here, with retrn holding either the error text or "100".
x:
        Return retrn
    End Function

End Module
