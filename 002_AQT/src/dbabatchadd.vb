''' <summary>
''' Collects a new batch job through a four-step wizard: job name, SQL text, export settings and
''' schedule. Each step is a panel chosen by ShowPanel, and btnnext_Click checks the current step
''' before moving on. When leaving the SQL step, ParseSQL scans the script to find the databases
''' that need connect statements and whether a SELECT needs an export statement; the export step is
''' skipped when none is needed. SetExportOptionsFromWindow and SetWindowFromExportOptions copy
''' settings between the export controls and eo, and export_save_settings turns eo into export_stmt.
''' SaveBatchJob passes the shared fields (jobname, jobtext, export_stmt, connects_required) to
''' SaveJob, then builds a task with SetTaskInfo when a frequency is chosen.
''' </summary>
Friend Class dbabatchadd
    ''' <summary>
    ''' Starts as the base name of queryname, and is replaced by the checked txtname text when the
    ''' user leaves step 1.
    ''' </summary>
    Public jobname As String
    ''' <summary>
    ''' Text that is saved as the job body: either the text in ec, or a single "--aqt include" line
    ''' that points at the linked query file.
    ''' </summary>
    Public jobtext As String
    ''' <summary>
    ''' db1 is used to split and classify statements and to build the export statement; its name is
    ''' added to the connect list once the script holds any plain SQL statement.
    ''' </summary>
    Public db1, db2 As AQTDatabase
    ''' <summary>
    ''' Statement delimiter passed to SplitSQLIntoStmts; InitWindow fills it from opt.semidelim when
    ''' the caller leaves it empty.
    ''' </summary>
    Public delim As String
    Public queryname As String
    ''' <summary>
    ''' Tag number (1 to 4) of the panel on show, which btnnext_Click and btnprev_Click use to work
    ''' out the next step.
    ''' </summary>
    Private current_panel As Short
    ''' <summary>
    ''' Holds the step panels; ShowPanel finds a panel by its Tag, so the order in this collection
    ''' does not matter.
    ''' </summary>
    Private panels As Collection
    Public ms As ModSchedule
    ''' <summary>
    ''' Set True only after SaveJob succeeds, so a caller can tell a saved job from a cancelled one.
    ''' </summary>
    Public saved As Boolean
    ''' <summary>
    ''' Copied from chkshow when the job is saved.
    ''' </summary>
    Public show_control_panel As Boolean
    ''' <summary>
    ''' Placeholder text for txthour, passed to FilterEnter and FilterReset.
    ''' </summary>
    Public hourtext As String = "hh:mm:ss"
    ''' <summary>
    ''' Set by ParseSQL: True when a SELECT comes before any export command. When it is False the
    ''' wizard skips the export panel in both directions.
    ''' </summary>
    Private needs_export_stmt As Boolean
    ''' <summary>
    ''' First SELECT in the script; btnexpadv_Click runs it to get the column list for the advanced
    ''' export dialog.
    ''' </summary>
    Private first_select_stmt As String
    ''' <summary>
    ''' Column cache for first_select_stmt. It is cleared each time step 2 is left, so a changed
    ''' script is queried again.
    ''' </summary>
    Private first_select_stmt_querycols As Collection
    ''' <summary>
    ''' Export settings that the export panel edits and export_save_settings turns into export_stmt.
    ''' </summary>
    Private eo As ModExport.export_options_type
    ''' <summary>
    ''' AQTDatabase objects that need a connect statement in the job, filled by ParseSQL.
    ''' </summary>
    Private connects_required As Collection
    Private export_stmt As String
    ''' <summary>
    ''' basefilename holds the &lt;jobname&gt; and &lt;datetime&gt; placeholders and gets an
    ''' extension from SetFilename; basefilenamexl is the fixed workbook name used for Excel output.
    ''' </summary>
    Private basefilename, basefilenamexl As String
    Private basesheetname As String
    Private sqlfilename As String
    ''' <summary>
    ''' Help topic for the panel on show, changed by ShowPanel and used by the help button and F1.
    ''' </summary>
    Private helpid As Integer = 2412
    ''' <summary>
    ''' Folder that holds job files, taken from opt.job_directory; sqlfilename is built inside it.
    ''' </summary>
    Private jobdir As String

    Private Sub dbabatchadd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        init_ec(ec, True)
        Me.Width = 700
        Me.Height = 550
        ec.ContextMenuEnabled = True
        ' A caller may pass in its own ms; a new ModSchedule is created only when none was given.
        If ms Is Nothing Then
            ms = New ModSchedule
        End If
        init_ts(tsed)

        Dim tbuts, tool As String, showcaption As Short
        tbuts = "rownum,,cut,copy,paste,,find,findnext,replace,goto,,undo,redo,,comment,uncomment,commb,uncommb,,format,unformat,,brak,braksel"
        tool = "jobadd"
        setup_toolbar_ts(tsed, tool, get_toolbar_info(tool, tbuts, showcaption), showcaption)
        lblsched.Text = ms.SchedMesssage()

        ' Added in the order Panel1, Panel2, Panel4, Panel3, but each panel's Tag decides its step
        ' number.
        panels = New Collection
        panels.Add(Panel1)
        panels.Add(Panel2)
        panels.Add(Panel4)
        panels.Add(Panel3)
        ShowPanel(1)

        ' The <jobname> and <datetime> placeholders are stored in the file name as they stand.
        basefilename = opt.DefaultExportDirectory & "\<jobname>_<datetime>"
        basefilenamexl = opt.DefaultExportDirectory & "\export.xlsx"
        basesheetname = "<jobname>_<datetime>"

        SetButtonImage(btnsave, "save")
        SetButtonImage(btnsaverun, "run")
        SetButtonPositionsRight({btncan, btnsaverun, btnsave}, 10)
        ' Index 0 means no schedule: SaveBatchJob checks the time and schedules a task only when
        ' the index is above 0.
        cmbfreq.SelectedIndex = 0
        Button1.Visible = False
        ' Resets all job and export state, so it must run after panels and basefilename are set
        ' up.
        InitWindow()
    End Sub
    Private Sub InitWindow()
        Try
            Dim col As Collection = Nothing
            ' The whole body is in a Try whose Catch does nothing, so a failure part way leaves
            ' the later fields unset.
            show_control_panel = False
            saved = False
            ' Only an empty delim is replaced, so a delimiter set by the caller is kept.
            If delim = "" Then
                delim = opt.semidelim.value
            End If
            jobdir = opt.job_directory.value
            txtname.Text = ""
            txtdesc.Text = ""
            ' A job opened from a query takes the query's base name as its default job name.
            If queryname <> "" Then
                jobname = file_basename(queryname)
            Else
                jobname = ""
            End If
            txtname.Text = jobname
            txtname.Select()
            init_context_menu(cmed)
            ec.ShowLineNumbers = True
            rbquery1.Text = "Link job to existing query"
            ' Linking to a query can only be chosen when a queryname was given; the default is to
            ' save the SQL in the job's own script file.
            rbquery1.Enabled = (queryname <> "")
            rbquery0.Checked = True
            If queryname <> "" Then
                rbquery1.Text &= " (" & queryname & ")"
            End If
            butt_setchecked(tsed, "rownum", ec.ShowLineNumbers)
            ec.Text = jobtext
            ' Default export is a new comma-separated file at basefilename with no prompt;
            ' write_as_unicode follows opt.do_unicode.
            eo = New export_options_type(False)
            With eo
                .filename = basefilename
                .delim = ","
                .newfile = True
                .prompt = False
                .insert_tabname = "<schema>.<table>"
                .insert_inc_cols = False
                .write_as_unicode = opt.do_unicode.value
            End With

            ts.Renderer = New toolstrip_noborder_renderer
            ' Fills the export controls from the defaults just set in eo.
            SetWindowFromExportOptions()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the panel whose Tag equals panelno and hides every other one, then sets the navigation
    ''' buttons and helpid for that step.
    ''' </summary>
    Private Sub ShowPanel(ByVal panelno As Short)
        Dim maxpanel As Integer
        Try
            ' With scheduling disabled the wizard ends at step 3, so Save, Save-and-run and
            ' chkshow are enabled there and Next is disabled.
            If opt.DisableCreateSchedule.value Then
                maxpanel = 3
            Else
                maxpanel = 4
            End If
            For Each p As Panel In panels
                ' Tag is compared with a Short, so each panel's Tag must hold its step number.
                If p.Tag = panelno Then
                    p.Dock = DockStyle.Fill
                    p.BringToFront()
                    btnprev.Enabled = (panelno > 1)
                    btnnext.Enabled = (panelno < maxpanel)
                    btnsave.Enabled = (panelno = maxpanel)
                    btnsaverun.Enabled = (panelno = maxpanel)
                    chkshow.Enabled = (panelno = maxpanel)
                    current_panel = panelno
                    p.Visible = True
                Else
                    p.Visible = False
                End If
            Next
            ' Each step has its own help topic: 1 → 2412, 2 → 2414, 3 → 2416, 4 → 2422.
            Select Case panelno
                Case "1"
                    helpid = 2412
                Case "2"
                    helpid = 2414
                Case "3"
                    helpid = 2416
                Case "4"
                    helpid = 2422
            End Select
            setmsg("", False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetJobDetails()

    End Sub
    ''' <summary>
    ''' Splits sql into statements and sorts them. AQT command lines give database names, and the
    ''' first plain statement adds db1's name. SELECTs decide needsexport and first_select_stmt. The
    ''' collected names are then resolved to connected databases in dbs, with a warning added for
    ''' each name that cannot be resolved. The caller must pass in a warnings collection that has
    ''' already been created, because this method only adds to it.
    ''' </summary>
    Private Sub ParseSQL(ByVal sql As String, _
                         ByRef dbs As Collection, _
                         ByRef warnings As Collection, _
                         ByRef needsexport As Boolean, _
                         ByRef has_select As Boolean, _
                         ByRef first_select_stmt As String)
        Dim stmts, newdbnames, olddbnames As Collection
        Dim newdbname_done, has_export_cmd As Boolean
        Dim exp As export_options_type
        ' Outputs are reset first, so a failure part way still returns empty values rather than
        ' values left from an earlier call.
        needsexport = False
        has_select = False
        first_select_stmt = ""
        dbs = New Collection
        Try
            ' newdbnames holds databases the job will use; olddbnames holds names seen on import
            ' commands, and those names are left out of the connect list.
            olddbnames = New Collection
            newdbnames = New Collection
            newdbname_done = False
            has_export_cmd = False

            stmts = SplitSQLIntoStmts(sql, db1, delim)
            For Each st As String In stmts
                If isaqtcomm(st) Then
                    Dim cmdpart As String = ""
                    Dim commpart As String = ""
                    Dim do_this_command As Boolean = False
                    Dim do_this_command_old As Boolean = False
                    Dim cmdnum As Integer
                    Dim maxlen As Short = 10000
                    ' The command is cleaned and trimmed before it is split, so the prefix check
                    ' below sees the text from its first character.
                    st = clean_text(st, maxlen).Trim
                    ' Splits at the first comma only, so "--aqt export,file=x,dbs=y" gives cmdpart
                    ' "--aqt export" and commpart "file=x,dbs=y".
                    split_two(st, ",", cmdpart, commpart, True)
                    If cmdpart.StartsWith("--aqt") Then
                        ' "--aqt" is five characters, so Mid from position 6 keeps the command
                        ' word, for example "export".
                        cmdpart = Mid(cmdpart, 6).Trim
                    End If
                    cmdnum = find_aqtcomm_cmd_number(cmdpart)
                    Select Case cmdnum
                        Case 1, 14 'export
                            has_export_cmd = True
                            exp = New export_options_type(False)
                            export_set_options(exp, st, False, True)
                            ' An export command counts toward has_export_cmd whenever it appears,
                            ' but it adds database names only when it exports all tables in a
                            ' schema.
                            If exp.export_all_tables_in_schema Then
                                do_this_command = True
                            End If
                        Case 2 'import   
                            ' Names on import commands go to olddbnames, which removes them from
                            ' the connect list below.
                            do_this_command_old = True
                        Case 12 To 13, 21, 23, 24, 27
                            do_this_command = True
                    End Select
                    If do_this_command Or do_this_command_old Then
                        Dim split_off As Collection
                        Dim s1, s2 As String
                        ' The part after the command is read as comma-separated key=value pairs,
                        ' and only the database keys listed below are collected.
                        split_off = splitup_line_coll(commpart, ",")
                        s1 = "" : s2 = ""
                        For Each s As String In split_off
                            split_two(s, "=", s1, s2, True)
                            s2 = dequote(s2)
                            Select Case s1.ToLower
                                Case "dbs1", "dbs2", "dbs", _
                                     "fromdbs", _
                                     "source_dbs"
                                    ' Empty values are ignored, and collection_add_if_not_present
                                    ' keeps each name once.
                                    If s2 <> "" Then
                                        If do_this_command_old Then
                                            collection_add_if_not_present(olddbnames, s2)
                                        Else
                                            collection_add_if_not_present(newdbnames, s2)
                                        End If
                                    End If
                                Case Else
                            End Select
                        Next
                    End If
                Else
                    Dim queryinfo As New query_info
                    ' The first plain statement adds db1's name once; newdbname_done stops it
                    ' being added again for later statements.
                    If db1 IsNot Nothing And Not newdbname_done Then
                        collection_add_if_not_present(newdbnames, db1.name)
                        newdbname_done = True
                    End If
                    splitsql_queryinfo(db1, st, queryinfo)
                    If queryinfo.type = "SEL" Then
                        ' Only the first SELECT in the script is kept.
                        If first_select_stmt = "" Then
                            first_select_stmt = st
                        End If
                        has_select = True
                        ' Order matters: for "select ...; --aqt export ..." the SELECT is seen
                        ' before the export, so needsexport becomes True; with the export first it
                        ' stays False.
                        If Not has_export_cmd Then
                            needsexport = True
                        End If
                    End If
                End If
            Next
            ' A name seen on an import command is left out even when it also appears elsewhere.
            For Each nm As String In newdbnames
                If Not collection_contains_value(olddbnames, nm) Then
                    Dim myad As AQTDatabase = Databases.GetDBWithName(nm)
                    ' Databases.GetDBWithName returns Nothing for a name that is not connected,
                    ' and that becomes a warning instead of a connect entry.
                    If myad Is Nothing Then
                        warnings.Add("You are not connected to database " & nm & ". You need to be connected to this database for AQT to include a connect statement in your script.")
                    Else
                        dbs.Add(myad)
                    End If
                End If
            Next
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        Dim batfilename As String = ""
        ' The form closes only when SaveBatchJob reports success, so a failed check keeps the
        ' wizard open.
        If SaveBatchJob(batfilename) Then
            Me.Close()
        End If
    End Sub
    Private Sub btnsaverun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsaverun.Click
        Dim batfilename As String = ""
        If SaveBatchJob(batfilename) Then
            ' The job runs only after it has been saved, using the batch file name that
            ' SaveBatchJob filled in.
            RunBatchJob(batfilename, statmsg, True)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Checks the schedule time, saves a linked query when one was chosen, calls SaveJob, and
    ''' schedules the task when a frequency is set. It returns True only when all of these get that
    ''' far; each early exit returns False.
    ''' </summary>
    Private Function SaveBatchJob(ByRef batfilename As String) As Boolean
        Dim ok As Boolean = False
        Try
            ' Any frequency above 0 needs a valid time in txthour before anything is saved.
            If cmbfreq.SelectedIndex > 0 Then
                If Not IsDate(txthour.Text) Then
                    txthour.Select()
                    setmsg("Enter a valid time", True)
                    Exit Function
                End If
            End If
            ' Index 1 is a single run: the date from cmbday and the time from txthour are joined,
            ' so a time already past can be seen before saving.
            If cmbfreq.SelectedIndex = 1 Then
                Dim tm As Date
                Dim dt As Date
                Dim dtm As Date
                If IsDate(txthour.Text) Then
                    tm = CDate(txthour.Text)
                Else
                    tm = Now()
                End If
                If IsDate(cmbday.Text) Then
                    dt = CDate(cmbday.Text)
                Else
                    dt = Now()
                End If
                dtm = New Date(dt.Year, dt.Month, dt.Day, tm.Hour, tm.Minute, tm.Second)
                ' For example, a date of today with 09:00:00 at 10:15 is in the past, and the user
                ' must confirm before the job is saved.
                If dtm < Now Then
                    If MsgBox("Time has already past. Continue to save the Job?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Else
                        txthour.Select()
                        Exit Function
                    End If
                End If
            End If
            Dim res, res2 As String
            Dim sms, userid As String
            Dim sl As Boolean
            userid = ""
            If queryname <> "" And rbquery1.Checked Then
                ' With a linked query, the text in ec is written back to the query file; a
                ' non-empty return from save_file ends the save with False.
                res2 = save_file(queryname, ec.Text, False, True, False, False, False, True)
                If res2 <> "" Then
                    ok = False
                    Exit Function
                End If
                ' For a linked query, queryname is passed to SaveJob in the userid argument.
                userid = queryname
            End If

            ' An empty return means success; any other text is the error shown to the user.
            res = SaveJob(jobdir, jobname, txtdesc.Text, jobtext, batfilename, sqlfilename, export_stmt, connects_required, userid)
            If res = "" Then
                If cmbfreq.SelectedIndex > 0 Then
                    Dim ti As Sched_Task_Info
                    ti = SetTaskInfo(batfilename)
                    sms = ms.AddUpdateScheduledTask(Nothing, ti, sl)
                    ' A failed schedule does not undo the save; its message is added to the
                    ' success text, for example "Job x saved, however could not be scheduled
                    ' (...)".
                    If Not sl Then
                        res = ", however could not be scheduled (" & sms & ")"
                    End If
                End If
                MsgBox("Job " & jobname & " saved" & res, MsgBoxStyle.Information)
            Else
                MsgBox(res, MsgBoxStyle.Exclamation)
                Exit Function
            End If
            saved = True
            show_control_panel = chkshow.Checked
            ok = True
        Catch ex As Exception

        End Try
        Return ok
    End Function
    ''' <summary>
    ''' Builds the task for ms.AddUpdateScheduledTask from the form. The start time is the date for
    ''' the chosen frequency joined with txthour's time, and the batch file is the task action.
    ''' </summary>
    Private Function SetTaskInfo(ByVal batfilename As String) As Sched_Task_Info
        Dim tinfo As New Sched_Task_Info
        Dim dt As Date
        Dim tm As Date
        Dim tmdt As Date
        Try
            With tinfo
                .taskname = txtname.Text
                .desc = txtdesc.Text
                ' cmbfreq index 0 means no schedule, so the task frequency is the index minus one:
                ' index 1 → 0, index 4 → 3.
                .freq = cmbfreq.SelectedIndex - 1
                .state = ""
                dt = Now()
                ' CDate throws on bad text; SaveBatchJob checks txthour before calling, but the
                ' empty Catch would otherwise return a partly filled task.
                tm = CDate(txthour.Text)
                Select Case cmbfreq.SelectedIndex
                    Case 1
                        If IsDate(cmbday.Text) Then
                            dt = CDate(cmbday.Text)
                        Else
                            dt = Now()
                        End If
                    Case 2
                        ' For Daily the day list is not used, so the start date is today.
                        dt = Now()
                    Case 3 'weekly cmbday.selectedindex = 0 = Sunday
                        ' One bit per weekday, starting at Sunday: for example SelectedIndex 3
                        ' gives 2^3 = 8.
                        .daysofweek = 2 ^ cmbday.SelectedIndex 'daysofweek is a bit mask   
                    Case 4
                        Dim da(0) As Integer
                        ' The 32nd list entry (index 31) is taken as the last-day option, marked
                        ' by lastdayofmonth with day 0; any other index n gives day n + 1, so
                        ' index 4 → day 5.
                        If cmbday.SelectedIndex = 31 Then
                            .lastdayofmonth = True
                            da(0) = 0
                        Else
                            da(0) = cmbday.SelectedIndex + 1
                        End If
                        .daysofmonth = da
                        ' 4095 has the twelve low bits set, one per month.
                        .monthsofyear = 4095 'all months of the year
                End Select

                ' For weekly and monthly schedules dt stays Now, so the first start is today at
                ' the chosen time.
                tmdt = New Date(dt.Year, dt.Month, dt.Day, tm.Hour, tm.Minute, tm.Second)
                .starttime = tmdt
                .taskaction = batfilename
                .enabled = True
                .runwhennotloggedon = False
                .startwhenavailable = False
                .userid = ""
            End With
        Catch ex As Exception
        End Try
        Return tinfo
    End Function
    ''' <summary>
    ''' A highlighted message gets a light green background; an empty message clears the highlight.
    ''' </summary>
    Private Sub setmsg(ByVal msg As String, ByVal highlight As Boolean)
        statmsg.Text = msg
        If highlight Then
            statmsg.BackColor = Color.LightGreen
        Else
            statmsg.BackColor = SystemColors.Control
        End If
    End Sub
    Private Sub btncan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncan.Click
        Me.Close()
    End Sub
    Private Sub btnprev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnprev.Click
        ' Going back from step 4 without an export skips step 3: ep = 3 with needs_export_stmt
        ' False becomes 2.
        Dim ep As Integer = current_panel - 1
        If ep = 3 And Not needs_export_stmt Then
            ep = 2
        End If
        ShowPanel(ep)
    End Sub
    Private Sub btnnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnext.Click
        Dim ep As Integer = current_panel + 1
        Select Case current_panel
            Case 1
                ' Spaces are replaced with underscores before the empty and duplicate checks, so
                ' "my job" is checked and saved as "my_job".
                txtname.Text = Replace(txtname.Text, " ", "_")
                If txtname.Text = "" Then
                    setmsg("Enter a Job Name", True)
                    txtname.Focus()
                    Exit Sub
                End If
                If JobExists(txtname.Text) Then
                    setmsg("Job already exists", True)
                    txtname.Focus()
                    Exit Sub
                End If
                jobname = txtname.Text
                ' The script file is named after the job in jobdir, and its path is shown on the
                ' "save in script file" choice.
                sqlfilename = jobdir & "\" & jobname & ".sql"
                rbquery0.Text = "Save query in script file (" & sqlfilename & ")"
            Case 2
                If ec.Text = "" Then
                    setmsg("Enter some SQL text", True)
                    Exit Sub
                End If
                If txthour.Text = "" Then
                    ' Default time is one hour ahead with seconds set to zero: at 14:20:37 it
                    ' gives "15:20:00".
                    txthour.Text = Now.AddHours(1).ToString("HH:mm:00")
                End If
                Dim warnings As New Collection
                If queryname <> "" And rbquery1.Checked Then
                    ' A linked job stores only an include line, while ParseSQL below still reads
                    ' the text in ec to find connects and exports.
                    jobtext = "--aqt include,file=" & enquote(queryname)
                Else
                    jobtext = ec.Text
                End If
                ' has_select is passed as a literal False, so that result is discarded.
                ParseSQL(ec.Text, connects_required, warnings, needs_export_stmt, False, first_select_stmt)
                ' Any unresolved database stops the wizard at step 2, and all warnings are shown
                ' in one message.
                If warnings.Count > 0 Then
                    Dim s As String = ""
                    For Each s1 As String In warnings
                        If s <> "" Then
                            s &= vbCrLf
                        End If
                        s &= s1 & vbCrLf
                    Next
                    MsgBox(s)
                    Exit Sub
                End If
                ' Cleared so btnexpadv_Click queries the current first SELECT again instead of
                ' using columns from an earlier script.
                first_select_stmt_querycols = Nothing
                If needs_export_stmt Then
                    export_get_recent_filenames()
                    If cmbftype.SelectedIndex = -1 Then
                        cmbftype.SelectedIndex = 0
                    End If
                    ' Called directly so the export panels and default file name are set even when
                    ' the index did not change and no event fired.
                    cmbftype_SelectedIndexChanged(Nothing, Nothing)
                Else
                    ' With no export needed, the export step (panel 3) is skipped unless scheduling
                    ' is disabled, when it is the last step. btnprev_Click skips it when going back.
                    If Not opt.DisableCreateSchedule.value Then
                        ' Jumping to step 4 skips the export panel; with scheduling disabled, ep
                        ' stays 3.
                        ep = 4
                    End If
                End If

                btnnext.Focus()
            Case 3
                ' Leaving step 3 commits the export controls into eo and builds export_stmt, which
                ' SaveJob writes into the job.
                SetExportOptionsFromWindow()
                export_stmt = export_save_settings(eo, db1)
            Case 4
        End Select
        ShowPanel(ep)
    End Sub

    ''' <summary>
    ''' Copies the export controls into eo, creating eo if it is Nothing. File types use
    ''' one-character codes in delim ("X", "G", "I", " ", "H", "M", "J"), which
    ''' SetWindowFromExportOptions maps back to list positions.
    ''' </summary>
    Private Sub SetExportOptionsFromWindow()
        If eo Is Nothing Then
            eo = New export_options_type(False)
        End If
        Try
            With eo
                .filename = cmbfile.Text
                Select Case cmbftype.SelectedIndex
                    Case 1 'Excel
                        .delim = "X"
                    Case 2 'Grid
                        .delim = "G"
                    Case 3 'Insert
                        .delim = "I"
                    Case 4 'Fixed
                        .delim = " "
                    Case 5
                        .delim = "H"
                    Case 6
                        .delim = "M" 'XML
                    Case 7
                        .delim = "J" 'JSON
                    Case Else
                        ' Only the csv type (index 0) reads cmbdelim: positions 0–2 are comma, tab
                        ' and semicolon, and any other entry is used as typed.
                        Select Case cmbdelim.SelectedIndex
                            Case 0
                                .delim = ","
                            Case 1
                                .delim = vbTab
                            Case 2
                                .delim = ";"
                            Case Else
                                .delim = cmbdelim.Text
                        End Select
                End Select
                .sheetname = txtsheet.Text
                ' txtmaxrows must hold an integer. Otherwise maxrows keeps its previous value.
                Try
                    .maxrows = CInt(txtmaxrows.Text)
                Catch exrows As Exception
                End Try
                .stringdelimval = txtsdelim.Text

                ' The flag for the chosen mode is set and the other two flags are cleared.
                Select Case cmbfilemode.SelectedIndex
                    Case 0
                        .newfile = True
                        .overwrite = False
                        .append = False
                    Case 1
                        .newfile = False
                        .overwrite = True
                        .append = False
                    Case 2
                        .newfile = False
                        .overwrite = False
                        .append = True
                End Select
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' pnlday is enabled for index 1 (single date), 3 (weekly) and 4 (monthly) but not for none or
    ''' daily; the time panel and schedule label need any index above 0.
    ''' </summary>
    Private Sub cbmfreq_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbfreq.SelectedIndexChanged
        Dim b As Boolean
        Dim col As Collection
        Try
            b = cmbfreq.SelectedIndex > 2 Or cmbfreq.SelectedIndex = 1
            col = Nothing
            pnlday.Enabled = b
            b = cmbfreq.SelectedIndex > 0
            pnlhour.Enabled = b
            lblsched.Visible = b
            Select Case cmbfreq.SelectedIndex
                Case 1
                    ' cmbday is refilled for the frequency so its positions match what SetTaskInfo
                    ' expects: dates, weekdays from Sunday, or month days followed by a last-day
                    ' entry.
                    col = ms.LoadNextMonth()
                Case 3
                    col = ms.LoadDaysOfWeek()
                Case 4
                    col = ms.LoadDaysOfMonth()
            End Select
            If col IsNot Nothing Then
                Dim s As String
                cmbday.Items.Clear()
                For Each s In col
                    cmbday.Items.Add(s)
                Next
                ' The first entry is selected each time the list is refilled.
                cmbday.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub lblhour_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblhour.TextChanged

    End Sub

    ''' <summary>
    ''' FilterEnter and FilterReset are given txthour and hourtext.
    ''' </summary>
    Private Sub lblhour_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblhour.Enter
        FilterEnter(txthour, hourtext)
    End Sub

    Private Sub lblhour_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblhour.Leave
        FilterReset(txthour, hourtext)
    End Sub

    Private Sub txthour_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txthour.TextChanged

    End Sub

    Private Sub tsed_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsed.ItemClicked
        Dim b As Boolean
        ' After each toolbar action the find-next, undo/redo and line number buttons are updated
        ' to match ec.
        edit_item_clicked(Nothing, ec, e.ClickedItem.Name, Nothing, Nothing, Nothing)
        b = CBool(ec.FindControl.SearchText <> "")
        butt_setenabled(tsed, "findnext", b)
        set_undoredo()
        butt_setchecked(tsed, "rownum", ec.ShowLineNumbers)
    End Sub

    Sub set_undoredo()
        Dim b As Boolean
        b = ec.CanRedo
        butt_setenabled(tsed, "redo", b)
        b = ec.CanUndo
        butt_setenabled(tsed, "undo", b)
    End Sub

    Private Sub cmbftype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbftype.SelectedIndexChanged
        Try
            ' The csv and Excel option panels share one position, and at most one is visible at a
            ' time.
            pnlcsv.Visible = (cmbftype.SelectedIndex = 0)
            pnlxl.Visible = (cmbftype.SelectedIndex = 1)
            pnlcsv.Location = pnlxl.Location
            ' Only the insert statements type (index 3) writes nulls as the word NULL; every other
            ' type writes an empty string.
            If cmbftype.SelectedIndex = 3 Then
                eo.outnull = "NULL"
            Else
                eo.outnull = ""
            End If
            ' Refills the recent folder and file lists for the type, then SetFilename replaces the
            ' file name with the default for that type.
            Export_Load_dirs(cmbdir, cmbfile, cmbftype.SelectedIndex.ToString)
            SetFilename()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets cmbfile to basefilename plus the type's extension, or basefilenamexl for Excel, so the
    ''' placeholders stay in the name. For csv, a basefilename of D\&lt;jobname&gt;_&lt;datetime&gt;
    ''' gives D\&lt;jobname&gt;_&lt;datetime&gt;.csv. Excel also fills an empty sheet name with
    ''' basesheetname.
    ''' </summary>
    Private Sub SetFilename()
        Try
            Dim fn As String
            fn = basefilename
            Select Case cmbftype.SelectedIndex
                Case 0           'csv
                    cmbfile.Text = fn & ".csv"
                Case 1           'excel
                    cmbfile.Text = basefilenamexl
                    If txtsheet.Text = "" Then
                        txtsheet.Text = basesheetname
                    End If
                Case 2           'saved grid
                    cmbfile.Text = fn & ".grd"
                Case 3    'insert statements
                    cmbfile.Text = fn & ".sql"
                Case 4    'fixed format
                    cmbfile.Text = fn & ".txt"
                Case 5    'html
                    cmbfile.Text = fn & ".html"
                Case 6    'xml
                    cmbfile.Text = fn & ".xml"
                Case 7    'json
                    cmbfile.Text = fn & ".json"
            End Select
            ' Puts the cursor at the start, so the folder part of a long path is on show.
            cmbfile.Select(0, 0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtfname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If cmbftype.SelectedIndex = 1 Then
                basefilenamexl = file_name(cmbfilemode.Text)
            Else
                basefilename = file_name(cmbfilemode.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a save dialog with a filter list for the current file type and puts the chosen path
    ''' into cmbfile; a cancelled dialog changes nothing.
    ''' </summary>
    Private Sub btnselfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselfile.Click
        Try
            Dim spt, fn, df As String
            Select Case cmbftype.SelectedIndex
                Case 1           'excel
                    spt = "Excel 2007 Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls|XML Spreadsheet (*.xml)|*.xml"
                Case 2           'saved grid
                    spt = "All Files (*.*)|*.*|Grid Files (*.grd)|*.grd"
                Case 3    'insert statements
                    spt = "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql"
                Case 4    'fixed format
                    spt = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt"
                Case 5    'html format
                    spt = "All Files (*.*)|*.*|HTML Files (*.html)|*.html"
                Case 6    'xml format
                    spt = "All Files (*.*)|*.*|XML Files (*.xml)|*.xml"
                Case 7    'json format
                    spt = "All Files (*.*)|*.*|JSON Files (*.json)|*.json"
                Case Else      'csv
                    spt = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv"
            End Select
            df = cmbfile.Text
            ' The placeholders' angle brackets cannot appear in Windows file names, so they are
            ' swapped for parentheses for the dialog and swapped back afterwards.
            df = Replace(df, "<", "(")
            df = Replace(df, ">", ")")
            fn = get_save_file_name(df, spt, _
                                        1, "", "", True)
            If fn = "" Then Exit Sub
            fn = Replace(fn, "(", "<")
            fn = Replace(fn, ")", ">")
            cmbfile.Text = fn
            ' When opt.DLExportMustUse is set, a name that IsDLFile rejects brings up a message.
            If opt.DLExportMustUse.value And Not IsDLFile(fn) Then
                MsgBox("You must export to a Data Locator file")
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub unused_SetFileName(ByVal fullfilename As String)
        cmbfile.Text = fullfilename
    End Sub
    Private Sub unused_cmbdir_AddOne(ByVal fname As String)

    End Sub

    Private Sub btnexpadv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexpadv.Click
        Try
            Dim qin As New query_info
            Dim stmt As Object
            ' stmt keeps the settings from before the dialog, so they can be put back into eo
            ' afterwards.
            SetExportOptionsFromWindow()
            stmt = export_save_settings(eo, db1)
            splitsql_queryinfo(db1, first_select_stmt, qin)
            ' The first SELECT is run only once to fill first_select_stmt_querycols, and later
            ' clicks reuse the cached columns.
            If first_select_stmt_querycols Is Nothing Then
                do_sql_new(db1, first_select_stmt, "addbatch>btnexpadv", _
                  50, 50, Nothing, "C", False, "", 0, _
                  False, Nothing, Nothing, Nothing, False, False, False, False, True, Nothing, _
                  Nothing, False, False, 1, False, 1, False, False, False, False, _
                  True, False, False, False, Nothing, False, False, Nothing, first_select_stmt_querycols, Nothing, _
                  Nothing, Nothing, Nothing, "", Nothing, True)
            End If
            Dim dbao As New dbaoutput
            With dbao
                .db = db1
                .sql = first_select_stmt
                .Tname = qin.tab1_quoted
                .queryname = ""
                ' With no columns, the dialog gets no querycols and numcols = 0.
                If first_select_stmt_querycols Is Nothing Then
                    .querycols = Nothing
                    .numcols = 0
                Else
                    .numcols = first_select_stmt_querycols.Count
                    .querycols = first_select_stmt_querycols
                End If
                .export_options = eo
                .CalledFromAddJob = True
                .ShowDialog()
            End With
            ' When flag1 is set the controls are refreshed from eo; otherwise eo is rebuilt from
            ' the saved statement.
            If flag1 Then
                Me.SetWindowFromExportOptions()
            Else
                export_set_options(eo, stmt, False, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the export controls from eo, the reverse of SetExportOptionsFromWindow. Setting
    ''' cmbftype.SelectedIndex can raise cmbftype_SelectedIndexChanged, which changes cmbfile, so
    ''' cmbfile is set from eo.filename after the type.
    ''' </summary>
    Private Sub SetWindowFromExportOptions()
        Try
            Select Case eo.delim
                Case "X"
                    Me.cmbftype.SelectedIndex = 1
                Case "G"
                    Me.cmbftype.SelectedIndex = 2
                Case "I"
                    Me.cmbftype.SelectedIndex = 3
                Case " "
                    Me.cmbftype.SelectedIndex = 4
                Case "H"
                    Me.cmbftype.SelectedIndex = 5
                Case "M"
                    Me.cmbftype.SelectedIndex = 6
                Case "J"
                    Me.cmbftype.SelectedIndex = 7
                Case Else
                    Me.cmbftype.SelectedIndex = 0
            End Select
            Me.cmbfile.Text = eo.filename
            ' newfile takes precedence over overwrite, and append is chosen only when neither is
            ' set.
            If eo.newfile Then
                Me.cmbfilemode.SelectedIndex = 0
            ElseIf eo.overwrite Then
                Me.cmbfilemode.SelectedIndex = 1
            Else
                Me.cmbfilemode.SelectedIndex = 2
            End If
            txtsheet.Text = eo.sheetname
            txtsdelim.Text = eo.stringdelimval
            txtmaxrows.Text = eo.maxrows
            ' The delimiter is also placed in cmbdelim; for a non-csv code such as "X" that code
            ' becomes the cmbdelim text.
            Select Case eo.delim
                Case ","
                    cmbdelim.SelectedIndex = 0
                Case vbTab
                    cmbdelim.SelectedIndex = 1
                Case ";"
                    cmbdelim.SelectedIndex = 2
                Case Else
                    cmbdelim.Text = eo.delim
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Function unused_todelim(ByVal delim As String) As String
        Select Case delim
            Case ","
                Return "Comma"
            Case vbTab
                Return "Tab"
            Case ":"
                Return "Semicolon"
            Case Else
                Return delim
        End Select
    End Function
    Private Function unused_fromdelim(ByVal delim As String) As String
        Select Case delim.ToLower
            Case "comma"
                Return ","
            Case "semicolon"
                Return ";"
            Case "tab"
                Return vbTab
            Case Else
                Return delim
        End Select
    End Function
    ''' <summary>
    ''' Toggles the recent-folder list, placed just under cmbfile at the same width; Panel3_Click
    ''' and cmbdir_SelectedIndexChanged hide it again.
    ''' </summary>
    Private Sub btndirs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndirs.Click
        Try
            With cmbdir
                .Visible = Not .Visible
                .Left = cmbfile.Left
                .Top = cmbfile.Top + cmbfile.Height + 5
                .Width = cmbfile.Width
                .Height = 150
                .BringToFront()
            End With
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmbdir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbdir.SelectedIndexChanged
        Try
            ' The chosen folder text is joined with file_fname of the current name, and the list
            ' is hidden after the pick.
            cmbfile.Text = cmbdir.Text & file_fname(cmbfile.Text)
            cmbdir.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hidden in Load. When philc is set, it builds the full job script and shows it in a message
    ''' box: an options line, one connect script per required database, the export statement, then
    ''' jobtext, with &lt;jobname&gt; replaced.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim jobdir, logsdir As String
        Dim upfilename As Object
        Dim s As String
        Try
            If philc Then
                jobdir = opt.job_directory.value
                logsdir = jobdir & "\logs"
                Create_Dir_If_Doesnt_Exist(jobdir, True)
                Create_Dir_If_Doesnt_Exist(logsdir, True)
                upfilename = jobdir & "\" & jobname

                SetExportOptionsFromWindow()
                export_stmt = export_save_settings(eo, db1)
                s = ""
                s = "--aqt options,stoponerror=yes" & vbCrLf & vbCrLf
                For Each c As AQTDatabase In connects_required
                    s &= c.GetConnectScript & vbCrLf
                Next
                ' A blank line separates the connect block only when there is at least one
                ' connect.
                If connects_required.Count > 0 Then
                    s &= vbCrLf
                End If
                If export_stmt <> "" Then
                    s &= vbCrLf & export_stmt & vbCrLf
                End If
                s &= vbCrLf & jobtext
                s = Replace(s, "<jobname>", jobname)
                MsgBox(s)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Try
            ' Shows help for the current step through helpid, which ShowPanel keeps up to date.
            show_help(helpid, Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Panel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel3.Click
        Try
            If cmbdir.Visible Then
                cmbdir.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dbabatchadd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F1 opens the same help topic as the help button.
            If e.KeyCode = Keys.F1 Then
                show_help(helpid, Me)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
