' Starts up and shuts down the main MDI window. Load runs a fixed sequence: initialisation, window
' placement and colours, culture, batch mode, licence activation and contact, trial checks,
' version-upgrade migration, and then opening one thing: a saved or startup session, startup
' databases, a startup file, recent databases marked connect_on_start, or the connect dialog. Load
' sets SessionOpenClose, session_autosave and AQTSession, and FormClosing reads them to decide
' whether to prompt for a session, save it, and delete the autosave session. Resize only adjusts
' child windows and toolbars.
Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form

    Private Sub dbamdi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim startupsess As Boolean
        Dim trust As Boolean
        Dim startupsessid As Boolean
        Dim ErrIndex As Short
        Dim skipsess As Boolean = False
        ' The handler at load_err shows the error and resumes at the next statement, so a failing
        ' step never stops Load; later steps may run on partly initialised state.
        On Error GoTo load_err
        Dim startupframe, startupbtn As Short
        Application.EnableVisualStyles()
        ' These calls run before anything else in Load reads opt, batchmode, regkey or the startup
        ' variables.
        init_Options()
        read_command_file()
        read_license_file()
        init_AQT()
        If Not batchmode Then
            ' The 3/12 pair is also passed to window_savepos_simple in FormClosing, so both calls
            ' address the same stored placement.
            startupframe = 3
            startupbtn = 12
            window_setpos_simple(Me, startupframe, startupbtn, "MainWindow", False, True, 0, 0, 1000, 700, True, False)
        End If
        ' High-contrast mode forces system colours for this run, whatever the saved option says.
        If SystemInformation.HighContrast Then
            opt.UseSystemColors.value = True
        End If
        If opt.UseSystemColors.value Then
            ts.BackColor = SystemColors.Window
            ts.ForeColor = SystemColors.WindowText
            ' The MdiClient paints the area behind the child windows; only the first one found is
            ' recoloured.
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is MdiClient Then
                    ctrl.BackColor = SystemColors.AppWorkspace
                    Exit For
                End If
            Next
        End If
        If Not batchmode Then
            init_windowlist_toolbar()
            toolbar_location(optmdialign, False)
        End If
        Dim applCulture As String = opt.ApplicationCulture.Value
        If applCulture <> "" Then
            CultureSet(applCulture)
            CurrentCulture = Nothing
        End If
        ' SetBatchMode is only called when dbenv exists, but do_batch_mode runs either way.
        If batchmode Then
            If Not dbenv Is Nothing Then
                dbenv.SetBatchMode()
            End If
            do_batch_mode()
        End If
        If batchmode_mode_online Then
            do_batch_mode()
        End If
        set_caption(Nothing)
        init_menu()
        ' trust is passed in as True and then overwritten. VB's Or evaluates both sides, so trust
        ' is True when either the server address or the reg key is empty; for example, address set
        ' and key empty gives True.
        trust = True
        CheckLicenseServerAll(trust, True, False)
        trust = opt.LicenseServerAddress.value = "" Or opt.LicenseServerRegKey.value = ""
        Dim actopt1val As String = opt.ActivationOption1.value
        ' With ActivationOption1 set and a regkey of at least 12 characters, the numeric values of
        ' three substrings are summed and compared as text with the option; a match clears trust.
        ' The length check makes sure Mid(regkey, 11, 2) reads two real characters.
        If actopt1val <> "" And Len(regkey) >= 12 Then
            Dim actval As Single
            actval = Val(Mid(regkey, 7, 4)) + Val(Mid(regkey, 2, 4)) + Val(Mid(regkey, 11, 2))
            trust = Not (actval.ToString = actopt1val)
        End If
        If dbug Then mod_trace("CheckActivation", "", "", "", "", "", "", "", "")
        ' Activation runs only interactively and only while trust is still True.
        If Not batchmode And trust Then
            Dim uname As String = ""
            Dim comment As String = ""
            ' The value is read as comma-separated name=value pairs, with case-insensitive names.
            ' Only username and comments are used and a later duplicate wins;
            ' "UserName=user1,comments=x" gives uname "user1". startupsessid becomes True whenever
            ' the option is non-empty, even if no pair matched.
            If opt.silent_activation.value <> "" Then
                Dim l As Collection
                l = splitup_line_coll(opt.silent_activation.value, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                Dim i As String
                For Each i In l
                    Dim assign As String = ""
                    Dim val As String = ""
                    split_two(i, "=", assign, val, True)
                    Select Case assign.ToLower
                        Case "username"
                            uname = val
                        Case "comments"
                            comment = val
                    End Select
                Next
                startupsessid = True
            End If

            Dim ncollreg As Collection = Nothing
            Dim actpass As String = ""
            If opt.LicenseServerAddress.value <> "" Then
                actpass = opt.LicenseServerRegKey.value
            End If
            Dim showerr As Boolean
            showerr = opt.ShowActivationError.value
            ' ncollreg goes in as Nothing and is tested afterwards, so the contact step below runs
            ' only if this call hands back a collection.
            reg_activation_licenses_if_required(uname, comment, startupsessid, False, showerr, ncollreg, actpass)
            Set_Licensed_State(True)
            If opt.ContactPeriod.value > 0 And Not ncollreg Is Nothing Then
                Dim secname, settingname As String
                Dim defval As String
                secname = "Register"
                settingname = "LastContact"
                defval = ""
                Dim fched As Boolean = True
                ' fched starts True, so a missing or non-date LastContact always triggers contact.
                ' With ContactPeriod 30, a contact 10 days ago skips it, 40 days ago triggers it,
                ' and a future date (days < 0) also triggers it. LastContact is not written here.
                Dim lastcontact As String = Get_Setting(secname, settingname, defval, False, False)
                If IsDate(lastcontact) Then
                    Dim days As Integer
                    days = DateDiff(DateInterval.Day, CDate(lastcontact), Now)
                    fched = (days >= opt.ContactPeriod.value) Or (days < 0)
                End If
                If fched Then
                    Dim aservice As New aqtservice.aqtserv

                    ' One aqtserv instance is shared by every twovals entry; each entry's s1 and
                    ' s2 are passed to DoAQTUseRunThread.
                    For Each i As twovals In ncollreg
                        If dbug Then mod_trace("AQTUse", i.s1, i.s2, "", "", "", "", "", "")
                        DoAQTUseRunThread(aservice, i.s1, i.s2)
                    Next
                End If
            End If

        End If
        If Not batchmode Then

            ' Any regmode other than "R" shows the about dialog modally before startup continues.
            If regmode <> "R" Then
                dbaabout2.mode = regmode
                dbaabout2.showingabout = False
                dbaabout2.ShowDialog()
            End If
        End If
        ' For trial type "F", regtdays of 61 or more shows the expiry message, calls go_home and
        ' ends the process at once. A value from 31 to 60 calls go_home, pauses 2 seconds, and
        ' then startup continues; for example, 45 continues after the pause.
        If regtype = "F" Then
            If regtdays > 30 Then
                If regtdays > 60 Then
                    MsgBox("AQT trial has expired. AQT will cease running.", MsgBoxStyle.OkOnly, "AQT Trial Expired")
                    go_home("R")
                    End
                Else
                    go_home("R")
                End If
                Sleep(2000)
            End If
        End If
        If Not batchmode Then
            ' Upgrade migration runs only in interactive mode.
            send_ver_msg()
        End If

        Dim defsess, defsessname As String
        defsess = Nothing
        defsessname = ""
        If Not batchmode Then
            ' The startup session is picked by process bitness. A non-empty value turns off
            ' SessionOpenClose for the whole run, which skips the session dialog, autosave,
            ' system-session cleanup and session saving on close.
            If is_64bit_mode() Then
                startupsession = opt.StartupSession64.value
            Else
                startupsession = opt.StartupSession32.value
            End If
            If startupsession <> "" Then
                startupsess = False
                defsess = startupsession
                SessionOpenClose = False
            End If
        End If

        If dbug Then
            mod_trace("check_sessions", "", "", "", "", "", "", "", "")
        End If
        If Not batchmode And SessionOpenClose Then
            Dim startupsesscoll As Collection
            ' The last entry of the returned collection is taken as the most recent system
            ' session. A non-zero ErrIndex later forces the dialog to open in mode 3 with ShowAll.
            startupsesscoll = sess.GetSavedSessions(False, ErrIndex, True)
            If ErrIndex > 0 Then
                ErrIndex = ErrIndex
            End If
            If startupsesscoll.Count > 0 Then
                defsessname = startupsesscoll(startupsesscoll.Count)
            End If
            ' Mode 0 shows the dialog only for two or more system sessions; with exactly one, that
            ' session opens directly. Mode 1 shows it for any. Mode 2 asks GetSavedSessions with
            ' True as its first argument and shows the dialog if that returns anything.
            Select Case opt.OpenSessionOnStart.value
                Case 0
                    startupsess = startupsesscoll.Count > 1
                    If startupsesscoll.Count = 1 Then
                        defsess = defsessname
                    End If
                Case 1
                    startupsess = startupsesscoll.Count > 0
                Case 2
                    startupsess = sess.GetSavedSessions(True, ErrIndex, False).Count > 0
            End Select
            If ErrIndex > 0 Then
                startupsess = True
            End If

            If startupsess Then
                Me.Text = "AQT"
                With dbasessions
                    .ResponseOK = False
                    .MostRecentSystemSess = defsessname
                    .selected_session = ""
                    .openmode = 0
                    If opt.OpenSessionOnStart.value = 2 Or ErrIndex > 0 Then
                        .openmode = 3
                        .ShowAll = True
                    End If
                    .NumSystemSessions = startupsesscoll.Count
                    .ShowDialog()
                    ' After the dialog, defsess is the selection only when the user confirmed and
                    ' SessionOpenClose is still True; otherwise it is "". MostRecentSystemSess is
                    ' read back because the dialog may change it.
                    If defsess Is Nothing Then
                        defsess = ""
                    End If
                    If .ResponseOK And SessionOpenClose Then
                        defsess = .selected_session
                    Else
                        defsess = ""
                    End If
                    defsessname = .MostRecentSystemSess
                End With
            End If
            ' With nothing to open, the connect dialog is shown now, and skipsess stops it being
            ' shown a second time at the end of Load.
            If defsess Is Nothing Or defsess = "" Then
                menconnect_Click(menconnect, New System.EventArgs())
                skipsess = True
            End If

        End If
        ' For startupmode 2 the batch file runs with three display options temporarily forced.
        ' Because load_err resumes at the next statement, the restores below still run if
        ' process_batch_file raises an error. Clearing batchfile keeps it from being reused.
        If startupmode = 2 Then
            Dim save_show_new, save_show_data, save_allow_more As Boolean
            Dim db As AQTDatabase
            db = Nothing
            outseq = 0
            save_show_new = opt.newdatawindow.value
            save_show_data = optsql_showdata
            save_allow_more = opt.allow_more_rows.value
            opt.newdatawindow.value = True
            optsql_showdata = False
            opt.allow_more_rows.value = False
            process_batch_file(db, batchfile, ";", 1, New export_options_type(False), False, Nothing)
            opt.newdatawindow.value = save_show_new
            optsql_showdata = save_show_data
            opt.allow_more_rows.value = save_allow_more
            batchfile = ""
        End If
        ' The main window becomes visible before any session is restored, so Panel1's progress
        ' message can be seen.
        Show()
        ' A linked batch file ends Load here, which skips autosave setup, session restore and
        ' every startup connection.
        If batchfilein <> "" Then
            get_linked_sql()
            Exit Sub
        Else
            menup.Visible = opt.EnableCheckForUpdates.value
        End If

        ' The autosave session created here is deleted in FormClosing unless it is saved under a
        ' name.
        If opt.AutoSaveSession.value And SessionOpenClose Then
            AQTSession = sess.CreateSession()
            session_autosave = True
        Else
            session_autosave = False
        End If

        Dim startedflag As Boolean = False
        ' Panel1 is visible only while OpenSavedSession runs. On failure, a message appears only
        ' for a configured startup session, and then the connect dialog opens.
        If defsess <> "" Then
            Panel1.Visible = True

            If startupsession <> "" Then
                lblsessmsg.Text = "Restoring startup session """ & defsess & """" & " - please wait"
            End If
            Dim sessopened As Boolean = sess.OpenSavedSession(defsess, CType(stat, ToolStrip), CType(statsess2, ToolStripLabel), True)
            Panel1.Visible = False
            If sessopened Then
                startedflag = True
            Else
                If startupsession <> "" Then
                    MsgBox("Session " & startupsession & " cannot be found")
                End If
                menconnect_Click(menconnect, New System.EventArgs())
                skipsess = True
            End If

        End If


        lblsessmsg.Text = "Restoring your session - please wait"

        ' If the opened session is a system session, it is deleted once restored. Otherwise the
        ' most recent system session is deleted, after its name passes through remove_last_char
        ' with "(*)".
        If SessionOpenClose Then
            If sess.IsSystemSession(defsess) Then
                sess.DeleteSession(defsess, False)
            Else
                If sess.IsSystemSession(defsessname) Then
                    defsessname = remove_last_char(defsessname, "(*)")
                    sess.DeleteSession(defsessname, False)
                End If
            End If
        End If


        ' A restored session replaces every startup connection below.
        If startedflag Then
            Exit Sub
        End If
        Dim proceed_conn As Boolean
        proceed_conn = True
        ' Precedence is startup_dbs first, then startupfile, then recent databases with
        ' connect_on_start. proceed_conn turns False once any of these opens something.
        If Not startup_dbs Is Nothing Then
            If do_connect_startup(startup_dbs, Batch_Run) Then
                proceed_conn = False
            Else
                proceed_conn = True
            End If
        Else
            If Not startupfile Is Nothing Then
                Dim db As AQTDatabase
                db = Nothing
                ' An xcf file opens as a chart with no database. Any other file is read as SQL
                ' text into a new SQL window, bound to the first connected database (Item is
                ' 1-based) or to Nothing.
                If file_extL(startupfile) = "xcf" Then
                    Dim chart As New dbachart

                    chart.db = db
                    chart.xg = Nothing
                    chart.setvars("", "", "", True, db, "", "", "", startupfile, True)
                    chart.Hide_Design_Panel()
                    If mdimax Then chart.WindowState = FormWindowState.Maximized
                    chart.Show()
                    proceed_conn = False
                Else
                    Dim sql_text As String
                    Dim newtabsql As dbasql
                    database_connect(Nothing, False, True)
                    If Databases.Databases.Count > 0 Then
                        db = CType(Databases.Databases.Item(1), AQTDatabase)
                    End If
                    sql_text = get_file_text(startupfile, errmsg)
                    newtabsql = getsqlform(False, True)
                    newtabsql.setvars(sql_text, db, "", "", "", batchfile, FileDateTimeS(startupfile), False, True, True, 0, False, True)
                    If mdimax Then newtabsql.WindowState = FormWindowState.Maximized
                    newtabsql.Show()
                    proceed_conn = False
                End If
            Else
                ' Each flagged entry is connected in turn, with its name shown in the title. If
                ' newtab stays Nothing, the old title is put back; otherwise the connect dialog is
                ' no longer needed.
                For Each svdb As DB_list_type In recentdbs
                    If svdb.connect_on_start Then
                        Dim sav_form_text As String
                        sav_form_text = Me.Text
                        Me.Text = "Connecting to " & svdb.dbs & "..."
                        database_connect(svdb, False, False)
                        If newtab Is Nothing Then
                            Me.Text = sav_form_text
                        Else
                            proceed_conn = False
                        End If
                    End If
                Next
            End If
        End If

        ' The connect dialog appears only when startupmode is 0 or nothing is connected, nothing
        ' was opened above, and it was not already shown. Otherwise dbaconnect2 is closed.
        If (startupmode = 0 Or Databases.Databases.Count = 0) And proceed_conn Then
            If Not skipsess Then
                menconnect_Click(menconnect, New System.EventArgs())
            End If
        Else
            dbaconnect2.Close()
        End If
        Exit Sub
load_err:
        MsgBox("Error initializing AQT. " & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The window list is rebuilt each time the dropdown opens, so it reflects the forms open at
    ''' that moment. Senders that are not dropdown buttons are ignored.
    ''' </summary>
    Public Sub ts_downdropdown_opening(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo dd_err
        Dim ddbutton As ToolStripDropDownButton
        If TypeOf sender Is ToolStripDropDownButton Then
            ddbutton = CType(sender, ToolStripDropDownButton)
            build_window_list_ts(ddbutton)
        End If
        Exit Sub
dd_err:
        err_msg_simple("ts_item_dd", Err.Description, "")
    End Sub

    Public Sub ts_dropdown_item_clicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        On Error GoTo click_err
        If keypress_Renamed Then
            Exit Sub
        End If
        Dim itemname As String
        Dim frm As Form
        ' An item tagged with a buttontag brings its form to the front and focuses it.
        If Not e.ClickedItem.Tag Is Nothing Then
            If TypeOf e.ClickedItem.Tag Is buttontag Then
                frm = CType(e.ClickedItem.Tag, buttontag).f
                frm.Select()
                frm.Focus()
                Exit Sub
            End If
        End If
        itemname = e.ClickedItem.Name
        If strLeft(itemname, 1) = "x" Then
            itemname = Mid(itemname, 2)
        End If
        If itemname = "" Then
            Exit Sub
        End If
        Exit Sub
click_err:
        err_msg_simple("ts_dropdown_item_clicked", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Under On Error Resume Next, any failing migration step is skipped and the rest still run,
    ''' including recording the version.
    ''' </summary>
    Public Sub send_ver_msg()
        On Error Resume Next
        Dim lastver, shortver, fullver, cmpver As String
        lastver = Get_Setting("Signon", "Version", "", False, False)
        ' When Build is 0, shortver is "Major.Minor". Otherwise the build is appended without a
        ' dot, so 11.2.5 gives shortver "11.25" and fullver "11.2.5".
        If My.Application.Info.Version.Build = 0 Then
            shortver = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            fullver = shortver
        Else
            shortver = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Build
            fullver = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
        End If
        cmpver = shortver
        ' A leading "10" or "11" is replaced with "a" or "b", so "11.25" becomes "b.25". Because
        ' letters sort after digits, these versions compare as newer than any "9.xx" string.
        If cmpver.StartsWith("10") Then
            cmpver = "a" & Mid(cmpver, 3)
        End If
        If cmpver.StartsWith("11") Then
            cmpver = "b" & Mid(cmpver, 3)
        End If
        Dim helpid As Integer
        Dim curinidir, firstchar, demodb As String
        If lastver <> "" And lastver < cmpver Then
            dbalic.ShowDialog()
            If lastver.StartsWith("b") Then
                helpid = 1396
            Else
                helpid = 453
            End If
            If MsgBox("Thank you for upgrading to AQT Version " & fullver & vbCrLf & "Do you want to see the new features of this release?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                show_help(helpid, Me)
            End If
            config_check()
            enc_migrate_saved_pwds()
            Save_Setting("Fonts", "sqlbold", "0", False, False, False)
            sql_fontbold = False
            curinidir = opt.inidir.value
            ' The ini directory is moved only when it still equals the default with "v11" replaced
            ' by "v10", and the new default directory exists.
            If curinidir.Contains("v10") Then
                Dim olddir As String = Replace(opt.inidir.defaultval, "v11", "v10")
                If curinidir = olddir Then
                    If direxists(opt.inidir.defaultval) Then
                        opt.inidir.value = opt.inidir.defaultval
                        opt.inidir.SaveValue("Options")
                    End If
                End If
            End If
            If Val(Strings.Left(lastver, 1)) < 7 Then
                ' Each history file is converted only when the new-format file is missing and the
                ' old one exists, so conversion never overwrites existing new data.
                If Not fileexists(history_filename_new, True) And fileexists(history_filename, True) Then
                    history_convert()
                End If
                If Not fileexists(history_filename_proc_new, True) And fileexists(history_filename_proc, True) Then
                    historyproc_convert()
                End If
            End If
            firstchar = Strings.Left(lastver, 1)
            ' The IsNumeric check keeps "a" and "b" prefixed versions out of the pre-9 upgrade
            ' path.
            If IsNumeric(firstchar) Then
                If Val(firstchar) < 9 Then
                    mentit_Click(mentit(1), New System.EventArgs())
                    init_v9_upgrade()
                End If
            End If
            If lastver = "9.00" Then
                set_options_from_v8_date()
            End If
            ' This is a string comparison: "9.05" gives "9.0", which is below "9.1", so the
            ' data-grid fonts are copied from the Fonts section into the options.
            If Strings.Left(lastver, 3) < "9.1" Then
                opt.dbadata_fontname.value = Get_Setting("Fonts", "dataname", opt.dbadata_fontname.defaultval, False, False)
                opt.dbadata_fontsize.value = CInt(Val(Get_Setting("Fonts", "datasize", Str(opt.dbadata_fontsize.defaultval), False, False)))
                opt.dbadata_fontname.SaveValue("Options")
                opt.dbadata_fontsize.SaveValue("Options")
            End If
            ' The sample database is rebuilt only where one already exists.
            demodb = appdir & "\aqtdemo.mdb"
            If fileexists(demodb, True) Then
                remove_sample_database()
                create_sample_database(False)
            End If
        End If
        If lastver < cmpver Then
            Save_Setting("Signon", "Version", cmpver, False, False, False)
        End If
    End Sub

    Private Sub dbamdi_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim hassomething As Boolean
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim cansave As Boolean
        Dim savesess As Boolean
        Dim sess_name As String = ""
        Dim sess_desc As String = ""
        Try
            ' Batch mode, missing options or an already-cancelled close skip everything, including
            ' saving the window position.
            If batchmode Then
                Exit Sub
            End If
            If opt Is Nothing Then
                Exit Sub
            End If
            If eventArgs.Cancel Then
                Exit Sub
            End If
            Dim delsess As Boolean
            window_savepos_simple(Me, 3, 12, False, 0, 0)
            cansave = True

            ' SessionHasSomethingToSave is asked only when some form of session saving is enabled.
            If (opt.SaveSessionOnClose.value > 0 Or session_autosave) And SessionOpenClose Then
                hassomething = sess.SessionHasSomethingToSave()
            End If
            savesess = False
            If hassomething Then
                ' On Windows shutdown the session is saved without any dialog, and the GoTo skips
                ' the close-connections prompt. sess_name stays "", so the autosave session is
                ' kept.
                If opt.SaveSessionOnWindowsShutdown.value Then
                    If eventArgs.CloseReason = CloseReason.WindowsShutDown Then
                        savesess = True
                        cansave = False
                        If dbug Then
                            mod_trace("Saving session due to Windows shutdown", "", "", "", "", "", "", "", "")
                        End If
                        GoTo savesession
                    End If
                End If
                ' Modes 1 and 3 show the save dialog, with 3 showing the full form; declining to
                ' close cancels the shutdown. Mode 2 saves silently under an empty name. Setting
                ' cansave to False stops the connection prompt below.
                Select Case opt.SaveSessionOnClose.value
                    Case 1, 3
                        dbasessionsave.ShowExitOption = True
                        dbasessionsave.showfull = (opt.SaveSessionOnClose.value = 3)
                        dbasessionsave.ShowDialog()
                        If Not dbasessionsave.CloseAQT Then
                            eventArgs.Cancel = True
                            Exit Sub
                        End If
                        savesess = dbasessionsave.SaveSession
                        sess_name = dbasessionsave.SessionName
                        sess_desc = dbasessionsave.SessionDesc
                        cansave = False
                    Case 2
                        savesess = True
                    Case Else

                End Select
            End If
            ' The close prompt appears only with open connections, the option on, doexit False,
            ' and no session dialog shown.
            If Databases.Databases.Count > 0 And opt.prompt_to_close.value And Not doexit And cansave Then
                If MsgBox("Do you want to close all connections and exit AQT?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    eventArgs.Cancel = True
                    Exit Sub
                End If
            End If
savesession:
            ClosingAQT = True
            delsess = False
            ' The autosave session is deleted when the session was saved under a name or not saved
            ' at all. A save with an empty name, as in mode 2 or on shutdown, keeps AQTSession.
            If savesess Then
                If sess_name <> "" Then delsess = True
                SavingSessionOnExit = True
                stat.Visible = True
                sess.SaveSession(sess_name, sess_desc, True, statmsg)
                stat.Visible = False
            Else
                delsess = True
            End If
            If delsess And Not AQTSession Is Nothing Then
                sess.DeleteSession(AQTSession.sessid, False)
            End If
        Catch ex As Exception
            ' The status strip shown during the save is hidden again if anything in closing fails.
            stat.Visible = False
            err_msg_simple("dbamdi_FormClosing", ex.Message, "")
        End Try
    End Sub

    Private Sub dbamdi_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim frm As Form
        On Error Resume Next
        ' Minimising the main window also minimises every open form named dbaddl or dbattip.
        If WindowState = FormWindowState.Minimized Then
            For Each frm In My.Application.OpenForms
                If frm.Name = "dbaddl" Or frm.Name = "dbattip" Then
                    frm.WindowState = FormWindowState.Minimized
                End If
            Next
        End If

        resize_buttons()
        check_toolbar_size_ts()

        ' The signon window is adjusted only when the main window is not minimised.
        If WindowState <> FormWindowState.Minimized Then
            Resize_Signon_Window()
        End If
    End Sub
End Class
