' Runs SQL scripts unattended from a command line and manages the .bat jobs that launch them.
' check_startup_command reads the program's arguments into the shared Batch_Run record and into
' the module-level batchfile, batchlog and JobHistory values. do_batch_mode then passes batchfile
' to process_batch_file, which runs each statement, recurses into included files, writes a .pid
' file holding the .bat name while it runs, and logs every step through batch_message. On the job
' side, JobGenBatch writes .bat files whose first line copies %cmdcmdline% into aqtcmd, so
' GetBatFileName can later find the launching .bat, and ParseBatFile reads those files back.
' GetBatchJobs merges the parsed jobs with live .pid files, the job history file and scheduled
' tasks for the jobs grid, and the delete routines remove a job's files and history lines.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports aqtdbinterface.aqtdb
Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Grid

Module Modbatch

    ''' <summary>
    ''' Set by check_startup_command when the arguments name a SQL file; process_batch_file writes
    ''' and removes the .pid file only when this is set, and reads rundesc from it for the history
    ''' entry.
    ''' </summary>
    Public Batch_Run As Batch_Run_Info


    ''' <summary>
    ''' One job as shown in the jobs grid, assembled by GetBatchJobs from a .bat file, its parsed
    ''' command line, its running state, its last history entry and any matching scheduled task.
    ''' </summary>
    Friend Class Batch_Job
        Public jobname As String = ""
        Public jobdesc As String = ""
        ''' <summary>
        ''' Timestamp string copied from the matching Job_History entry; it stays empty when no
        ''' entry is found or while the job is running, because the lookup is skipped then.
        ''' </summary>
        Public lastrun As String = ""
        Public bat_filename As String
        Public sql_filename As String
        Public log_filename As String
        ''' <summary>
        ''' Stays 11 unless ParseBatFile finds an older executable name on the command line;
        ''' LoadJobsGrid highlights jobs with values below 11.
        ''' </summary>
        Public bat_file_aqtver As Integer
        ''' <summary>
        ''' True when the .bat starts with the SETAQTCMD line; without it the aqtcmd variable is not
        ''' set, and GetBatFileName cannot identify the .bat at run time.
        ''' </summary>
        Public has_set_cmd As Boolean = False
        Public log_append As Boolean = False
        Public IsRunning As Boolean = False
        ''' <summary>
        ''' The last scheduled task whose action equals this .bat path, ignoring case and outer
        ''' spaces; Nothing when none matches.
        ''' </summary>
        Public sched_task As Sched_Task_Info = Nothing
        Public Sub New()
            bat_file_aqtver = 11
        End Sub
        ''' <summary>
        ''' Fills only the &lt;jobname&gt; placeholder and leaves &lt;datetime&gt; in place, so the
        ''' result can still be a template rather than a real file name, which DeleteJob allows for.
        ''' </summary>
        Friend ReadOnly Property log_filenameR As String
            Get
                Return Replace(log_filename, "<jobname>", jobname)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One live run found by GetRunningJobs: the process id taken from the .pid file's name, and
    ''' the .bat name stored inside that file.
    ''' </summary>
    Friend Class Procinfo
        Public pid As Integer
        Public batch_filename As String
    End Class

    ''' <summary>
    ''' Parsed arguments of one run. interpret_command_line fills it for the current process
    ''' (setparms True) and for each .bat that ParseBatFile reads (setparms False).
    ''' </summary>
    Friend Class Batch_Run_Info
        ''' <summary>
        ''' Set by check_startup_command in yyyyMMddHHmmss form; it replaces &lt;time&gt; and
        ''' &lt;datetime&gt; in logfile and identifies the run in the job history.
        ''' </summary>
        Public runkey As String = ""
        Public sqlfile As String = ""
        Public logfile As String = ""
        ''' <summary>
        ''' Set by ParseBatFile to the .bat file's base name; interpret_command_line does not change
        ''' it.
        ''' </summary>
        Public jobname As String = ""
        ''' <summary>
        ''' Folder used to complete relative SQL and log names: taken from a jobdir key, else from
        ''' the SQL file's folder, else from the .bat's folder.
        ''' </summary>
        Public jobdir As String = ""
        Public logappend As Boolean = True
        ''' <summary>
        ''' Taken from desc=; parms_replace is applied to it when it is written into the job
        ''' history.
        ''' </summary>
        Public rundesc As String = ""
        Public process_file As String = ""  ' For "is job running?" detection.  This is the name of the .pid file of the current process
        Public batch_filename As String = "" ' filename of the .bat file that is running
        Public aqtexe_version As String = "" ' Which version of AQT to run
        Public conn As String = ""
        Public dbname As String = ""
        ''' <summary>
        ''' Accepts two argument styles. Text containing "=" is read as comma-separated key=value
        ''' pairs; anything else is read as up to three space-separated positional values: SQL file,
        ''' log file and noappend. setparms decides whether the call may change global state
        ''' (startup_dbs, option values, SessionOpenClose, batch_parms). ParseBatFile passes False,
        ''' so reading a .bat for display only fills this record.
        ''' </summary>
        Public Sub interpret_command_line(c As String, ByVal setparms As Boolean, qualify_filenames As Boolean)
            Try
                Dim pv As Collection
                Dim appendval As String = ""
                logappend = True
                If dbug Then
                    mod_trace("=======>Startup command2" + c)
                End If
                ' A positional SQL file name that contains "=" would be read as key=value input.
                If c.Contains("=") Then
                    pv = split_into_value_pairs(c, ",", "=")
                    ' This is where the command-line parameters are passed in setup-script style, e.g. sqlfile="myfile.sql", logfile="c:\a\log.log"
                    For Each tv As twovals In pv
                        Dim v As Object = dequote(tv.s2)
                        Select Case tv.s1.ToLower
                            Case "sqlfile"
                                sqlfile = v
                            Case "logfile"
                                logfile = v
                            Case "jobdir"
                                jobdir = v
                            Case "append"
                                logappend = is_yes(v)
                            Case "desc"
                                rundesc = v
                            Case "conn"
                                conn = v
                                ' startup_dbs receives the whole argument string, not just the
                                ' conn value.
                                If setparms Then startup_dbs = c
                            Case "db"
                                dbname = v
                            Case "options"
                                ' Option changes apply only to the running process. The value is
                                ' split again at "=" into an option name and its new value, so
                                ' options="name=value" sets that option unless it is locked.
                                If Not setparms Then Exit Select
                                Dim s1 As String = ""
                                Dim s2 As String = ""
                                split_two(v, "=", s1, s2)
                                Dim o As AQTOptionBase = opt.get_option_with_name(s1)
                                If o IsNot Nothing Then
                                    If Not o.locked Then
                                        o.valueS = s2
                                    End If
                                Else
                                    ' Names that are not options are checked here: sessions
                                    ' switches SessionOpenClose, and any other name is ignored.
                                    Select Case s1.ToLower
                                        Case "sessions"
                                            SessionOpenClose = is_yes(s2)
                                        Case Else

                                    End Select
                                End If
                            Case Else
                                ' Any key not handled above becomes a named entry in batch_parms,
                                ' with its value dequoted.
                                If setparms Then
                                    Dim np As New aqt_global_parm
                                    np.Name = tv.s1
                                    np.Value = dequote(tv.s2)
                                    batch_parms.Add(np)
                                End If
                        End Select
                    Next
                    ' Defaults are filled in only when a SQL file was given. The job directory
                    ' comes from the SQL file's directory, then from the directory of batch_filename
                    ' when set, otherwise of the launching .bat file.
                    If sqlfile <> "" Then
                        If jobdir = "" Then
                            jobdir = file_dir(sqlfile)
                        End If
                        If jobdir = "" Then
                            jobdir = file_dir(If(batch_filename <> "", batch_filename, GetBatFileName()))   ' Might as well set the job directory to the directory of the .bat file we're reading
                        End If
                        ' Default log name, relative to the job folder. The block below makes it
                        ' absolute.
                        If logfile = "" Then
                            logfile = "logs\<jobname>_<datetime>.log"
                        End If
                        If jobdir <> "" Then
                            ' A bare SQL file name is placed in jobdir; a name with any folder
                            ' part is kept as given.
                            If file_dir(sqlfile) = "" Then
                                sqlfile = jobdir + "\" + sqlfile
                            End If
                            Dim ld As String = file_dir(logfile)
                            ' A log path counts as absolute only when it has a drive colon or a \\
                            ' share prefix; anything else, including a relative folder, goes under
                            ' jobdir. Example: with jobdir C:\jobs and the default
                            ' logs\<jobname>_<datetime>.log, ld is "logs", so logfile becomes
                            ' C:\jobs\logs\<jobname>_<datetime>.log.
                            If ld = "" Or Not (ld.Contains(":") Or ld.StartsWith("\\")) Then
                                logfile = jobdir + "\" + logfile
                            End If
                        End If
                    End If
                Else
                    ' Format is sqlfile, logfile, append
                    Dim vartypes As Collection
                    ' Example: daily.sql noappend gives sqlfile daily.sql, no log file (so
                    ' aqt_output.log below) and logappend False, because noappend is accepted in
                    ' the second position as well as the third. This style does not apply the
                    ' jobdir defaults.
                    vartypes = splitup_line_coll(c, " ")
                    ' These locals shadow the fields with the same names, which is why the
                    ' assignments below use Me.
                    Dim sqlfile As String
                    Dim logfile As String
                    Dim append As String
                    If vartypes.Count > 0 Then
                        sqlfile = dequote(vartypes(1).ToString)
                    Else
                        sqlfile = ""
                    End If
                    If vartypes.Count > 1 Then
                        logfile = dequote(vartypes(2).ToString)
                    Else
                        logfile = ""
                    End If
                    If vartypes.Count > 2 Then
                        append = dequote(vartypes(3).ToString)
                    Else
                        append = ""
                    End If
                    Me.sqlfile = sqlfile
                    If logfile <> "" Then
                        If logfile.ToLower = "noappend" Then
                            appendval = logfile
                        Else
                            Me.logfile = logfile
                        End If
                    End If
                    If append <> "" Then appendval = append
                    If appendval.ToLower = "noappend" Then
                        logappend = False
                    End If
                    If Me.logfile = "" Then
                        Me.logfile = "aqt_output.log"
                    End If
                End If
                ' Only <time> and <datetime> are filled here; <jobname> is left for
                ' check_startup_command, which knows the .bat name.
                If runkey <> "" Then
                    logfile = Replace(logfile, "<time>", runkey)
                    logfile = Replace(logfile, "<datetime>", runkey)
                End If
                ' Collapses doubled backslashes but keeps the first character. Replace with a
                ' start of 2 returns the text from position 2 on, so \\host\share\\a.sql becomes
                ' "\" + "\host\share\a.sql", which keeps the share prefix, and C:\a\\b.sql becomes
                ' C:\a\b.sql.
                If InStr(sqlfile, "\\") > 0 Then
                    sqlfile = Left(sqlfile, 1) + Replace(sqlfile, "\\", "\", 2)
                End If
                If InStr(logfile, "\\") > 0 Then
                    logfile = Left(logfile, 1) + Replace(logfile, "\\", "\", 2)
                End If
                ' The file is named after this process's id so that GetRunningJobs can match it to
                ' a live process.
                process_file = opt.job_directory.value + "\" + CStr(System.Diagnostics.Process.GetCurrentProcess.Id) + ".pid"
                If dbug Then
                    mod_trace("====> Running batch file", "sqlfile=" + sqlfile, "logfile=" + logfile)
                End If
            Catch ex As Exception
                err_msg_simple("Utils > check_batch_run: ", ex.Message)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' First line of every .bat that JobGenBatch writes. It copies cmd.exe's %cmdcmdline% into the
    ''' aqtcmd variable, which GetBatFileName reads to learn which .bat started the program;
    ''' ParseBatFile checks for this line by prefix, ignoring case.
    ''' </summary>
    Friend SETAQTCMD As String = "set aqtcmd=%cmdcmdline%"

    Sub check_startup_command(ByRef c As String)
        Try
            Dim cmd_line_parms As Collection = splitup_line_coll(c, " ")
            Dim firstvar As String
            Dim firstvarstripped As String
            If cmd_line_parms.Count > 0 Then
                firstvar = dequote(cmd_line_parms(1).ToString)
            Else
                firstvar = ""
            End If
            If cmd_line_parms.Count > 1 Then
                firstvarstripped = dequote(cmd_line_parms(2).ToString)
            Else
                firstvarstripped = ""
            End If
            ' Only the first two space-separated arguments are examined; -e is compared without
            ' case, and the argument after it is the file.
            If StrComp(firstvar, "-e", CompareMethod.Text) = 0 Then
                ' -e is followed by a script file name
                startupfile = firstvarstripped
                Exit Sub
            End If
            Dim ext2 = file_extL(firstvar)
            If ext2 = "xcf" Or ext2 = "ddl" Then startupfile = firstvar : Exit Sub
            If ext2 = "mdb" Or ext2 = "xls" Or ext2 = "dbf" Or ext2 = "csv" Or ext2 = "accdb" Or ext2 = "xlsx" Then startup_dbs = firstvar : Exit Sub
            Dim dt As Date
            dt = Now
            ' Starts off for every batch run; process_batch_file stops at the first failing
            ' statement only when this is True.
            batch_stoponerror = False
            Batch_Run = New Batch_Run_Info
            Batch_Run.runkey = dt.ToString("yyyyMMddHHmmss")
            Batch_Run.interpret_command_line(c, True, False)
            ' Without a SQL file the start is interactive, and none of the batch state below is
            ' set.
            If Batch_Run.sqlfile = "" Then
                Exit Sub
            End If
            '-------------------------------------------------------------------------------------------------------
            '  Running from this point on the assumption that this application launched from a .bat file
            '-------------------------------------------------------------------------------------------------------
            batchmode = True
            ' Empty when the launching .bat did not set aqtcmd; in that case the SQL file's name
            ' supplies <jobname> and the folder fallbacks below.
            Batch_Run.batch_filename = GetBatFileName()
            Dim bfname As String
            If Batch_Run.batch_filename <> "" Then
                bfname = file_basename(Batch_Run.batch_filename)
            Else
                bfname = file_basename(Batch_Run.sqlfile)
            End If
            Batch_Run.logfile = Replace(Batch_Run.logfile, "<jobname>", file_name(bfname))
            ' When the SQL file still has no folder, it is taken from the .bat's folder, or else
            ' from the current directory. FileInfo resolves the relative name test.txt against the
            ' current directory without the file having to exist.
            If file_dir(Batch_Run.sqlfile) = "" Then
                Dim dir2 As String
                If Batch_Run.batch_filename = "" Then
                    dir2 = My.Computer.FileSystem.GetFileInfo("test.txt").DirectoryName
                Else
                    dir2 = file_dir(Batch_Run.batch_filename)
                End If
                If dir2 <> "" Then
                    Batch_Run.sqlfile = remove_last_char(dir2, "\") + "\" + Batch_Run.sqlfile
                End If
            End If
            ' A log name with no folder is placed beside the SQL file.
            If file_dir(Batch_Run.logfile) = "" Then
                Batch_Run.logfile = file_dir(Batch_Run.sqlfile) + Batch_Run.logfile
            End If
            batchfile = Batch_Run.sqlfile
            batchlog = Batch_Run.logfile
            batch_fdir = file_dir(Batch_Run.sqlfile)
            batch_script_file = Batch_Run.sqlfile
            ' The SQL file is scanned before any log folder or history is created. A startup
            ' command containing mode=online ends batch handling here, with batchmode off and
            ' batchmode_mode_online on, so normal windows start as usual.
            Dim batlines As Collection = read_file_lines(batchfile)
            For Each l As String In batlines
                If isaqtcomm(l) Then
                    If get_aqtcomm_command(l) = "startup" Then
                        If l.ToLower.Contains("mode=online") Then
                            ' If we're running in batch mode = online, then allow the startup command to load like normal.  Otherwise, don't show graphics (except message window maybe)
                            batchmode_mode_online = True
                            batchmode = False
                            Exit Sub
                        End If
                    End If
                End If
            Next

            ' The log and job folders must exist before the first batch_message, which appends to
            ' batchlog.
            Create_Dir_If_Doesnt_Exist(file_dir(batchlog), True)
            Create_Dir_If_Doesnt_Exist(Batch_Run.jobdir, True)
            ' With appending off, the previous log is deleted so this run starts a fresh file.
            If Not Batch_Run.logappend Then
                DeleteFile(batchlog)
            End If

            ' Only the run's identity is filled here; process_batch_file adds statement counts,
            ' elapsed time and the return code, then writes the entry after the top-level file.
            JobHistory = New Job_History
            JobHistory.dt = dt.ToString("yyyy-MM-dd HH:mm:ss")
            With JobHistory
                .batfile = Batch_Run.batch_filename
                .jobrunkey = Batch_Run.runkey
                .sqlfile = batchfile
                .logfile = batchlog
                .username = realuser
                .machinename = get_host_name()
                .job_history_file = history_filename_jobs
            End With

            Exit Sub
        Catch ex As Exception
            err_msg_simple("Utils > check_batch_run: ", ex.Message)
        End Try
    End Sub

    Public Sub interpret_command_line_unused(c As String, setparms As Boolean, br As Batch_Run_Info)
        Try
            Dim pv As Collection
            Dim appendval As String = ""
            If br IsNot Nothing Then br.logappend = True
            If c.Contains("=") Then
                pv = split_into_value_pairs(c, ",", "=")
                For Each tv As twovals In pv
                    Dim v As Object = dequote(tv.s2)
                    Select Case tv.s1.ToLower
                        Case "sqlfile"
                            If br IsNot Nothing Then br.sqlfile = v
                        Case "logfile"
                            If br IsNot Nothing Then br.logfile = v
                        Case "jobdir"
                            If br IsNot Nothing Then br.jobdir = v
                        Case "append"
                            If br IsNot Nothing Then br.logappend = is_yes(v)
                        Case "desc"
                            If br IsNot Nothing Then br.rundesc = v
                        Case "conn"
                            startup_dbs = c
                        Case "option"
                            Dim s1 As String = ""
                            Dim s2 As String = ""
                            split_two(v, "=", s1, s2)
                            Dim o As AQTOptionBase = opt.get_option_with_name(s1)
                            If o IsNot Nothing Then
                                If Not o.locked Then
                                    o.valueS = v
                                End If
                            End If
                        Case Else
                            If setparms Then
                                Dim np As New aqt_global_parm
                                np.Name = tv.s1
                                np.Value = dequote(tv.s2)
                                batch_parms.Add(np)
                            End If
                    End Select
                Next
                If br IsNot Nothing Then
                    If br.sqlfile <> "" Then
                        If br.logfile = "" Then
                            br.logfile = "<jobname>_<datetime>.log"
                        End If
                        If br.jobdir = "" Then
                            br.jobdir = opt.job_directory.value
                        End If
                        If file_dir(br.sqlfile) = "" Then
                            br.sqlfile = br.jobdir + "\" + br.sqlfile
                        End If
                        If file_dir(br.logfile) = "" Then
                            br.logfile = br.jobdir + "\logs\" + br.logfile
                        End If
                    End If
                End If
            Else
                ' Format is sqlfile, logfile, append
                Dim vartypes As Collection
                vartypes = splitup_line_coll(c, " ")
                Dim sqlfile As String
                Dim logfile As String
                Dim append As String
                If vartypes.Count > 0 Then
                    sqlfile = dequote(vartypes(1).ToString)
                Else
                    sqlfile = ""
                End If
                If vartypes.Count > 1 Then
                    logfile = dequote(vartypes(2).ToString)
                Else
                    logfile = ""
                End If
                If vartypes.Count > 2 Then
                    append = dequote(vartypes(3).ToString)
                Else
                    append = ""
                End If
                If br IsNot Nothing Then
                    br.sqlfile = sqlfile
                    If logfile <> "" Then
                        If logfile.ToLower = "noappend" Then
                            appendval = logfile
                        Else
                            If br IsNot Nothing Then br.logfile = logfile
                        End If
                    End If
                    appendval = append
                    If appendval.ToLower = "noappend" Then
                        If br IsNot Nothing Then br.logappend = False
                    End If
                    If br.logfile = "" Then
                        br.logfile = "aqt_output.log"
                    End If
                End If
                If br.runkey <> "" Then
                    br.logfile = Replace(br.logfile, "<time>", br.runkey)
                    br.logfile = Replace(br.logfile, "<datetime>", br.runkey)
                End If
                br.logfile = Replace(br.logfile, "\\", "\")
                br.process_file = opt.job_directory.value + "\" + CStr(System.Diagnostics.Process.GetCurrentProcess.Id) + ".pid"
            End If
        Catch ex As Exception
            err_msg_simple("Utils > check_batch_run: ", ex.Message)
        End Try
    End Sub

    Public Sub check_batch_run_old(ByRef c As String)
    End Sub


    ''' <summary>
    ''' Runs the prepared batch script from start to finish and, when startupmode is 1, ends the
    ''' process. It logs a header and licence notices, runs batchfile through process_batch_file at
    ''' level 1 with history logging, disconnects every open database, and exits with ExitCode.
    ''' process_batch_file sets ExitCode to 8 on failures, and this method uses 16 when an exception
    ''' reaches it.
    ''' </summary>
    Sub do_batch_mode()
        Try
            Dim emsg As String = ""
            Dim orig_logfile As String = ""
            ' When the log is a repository file (IsDLFile), messages go to the local copy from
            ' DLGetLocalFile, and that copy is saved back with DLSaveFileToRepository just before
            ' exit.
            If IsDLFile(batchlog) Then
                orig_logfile = batchlog
                batchlog = DLGetLocalFile(batchlog)
            End If
            Dim msg As String
            ExitCode = 0
            msg = "-----" + AQT_Version() + " started. " + aqt_edition(True) + "."
            emsg = ""
            batch_message(msg, emsg)
            outseq = 0
            If startupmsg <> "" Then
                msg = startupmsg
                emsg = ""
                batch_message(msg, emsg)
            End If
            ' End stops the process right after this notice. The other licence notices below are
            ' only logged, and processing continues.
            If regmode = "EE" Then
                msg = "AQT has expired and will cease working"
                emsg = ""
                batch_message(msg, emsg)
                End
            End If
            If regmode = "SE" Then
                msg = "The License Server has denied permission for AQT to run"
                emsg = ""
                batch_message(msg, emsg)
            End If
            If Not regkeyA Or Not regkeyUA Or Not regkeyVA Then
                msg = "Your license key has not been activated"
                emsg = ""
                batch_message(msg, emsg)
            End If
            If regtype = "E" Then
                msg = "AQT is in Evaluation mode. Exports will be limited to 50 rows"
                emsg = ""
                batch_message(msg, emsg)
                ' When the day count is not yet known it is fetched first; a result of zero keeps
                ' the day line out of the log.
                If regtdays = 0 Then
                    get_trial_days(True)
                End If
                If regtdays > 0 Then
                    msg = "Day " + regtdays.ToString + " of your 30-day trial period"
                    emsg = ""
                    batch_message(msg, emsg)
                End If
            End If
            ' With startupmode 1 this method ends the process after the run; any other non-zero
            ' value returns to the caller with batchfile cleared.
            If startupmode = 0 Then
                startupmode = 1
            End If
            Dim export_options As export_options_type
            ' Saved export settings are loaded once and shared by every file and include in the
            ' run; get_data_file_msg uses them after the run.
            export_options = New export_options_type(False)
            export_options.GetSavedOptions(False)

            If JobHistory IsNot Nothing Then
                msg = "Running batch file " + JobHistory.batfile
                emsg = ""
                batch_message(msg, emsg)
            End If
            Dim bd As AQTDatabase = Nothing
            ' bd starts as Nothing, so the script must connect before plain SQL can run;
            ' process_batch_file takes it ByRef and may replace it.
            process_batch_file(bd, batchfile, ";", 1, export_options, True, Nothing)

            If JobHistory IsNot Nothing Then
                JobHistory.rc = ExitCode
            End If

            If startupmode = 1 Then
                Dim i As Integer
                Dim dberrmsg As String
                Dim db As AQTDatabase
                For Each db In AQT.Databases.Databases
                    With db.dbobj
                        i = .Disconnect()
                        ' Disconnect results 0 and 1 count as success. Any other code logs the
                        ' database name and its error text but leaves ExitCode unchanged.
                        If (i <> 0) And (i <> 1) Then
                            dberrmsg = .GetError()
                            emsg = ""
                            batch_message("Error disconnecting from database " & db.name, emsg)
                            emsg = ""
                            batch_message(dberrmsg, emsg)
                        End If
                    End With
                Next
                emsg = ""
                batch_message("-----AQT finished", emsg)
                get_data_file_msg(export_options)

                emsg = ""
                batch_message("-----AQT terminating code " + ExitCode.ToString, emsg)
                If orig_logfile <> "" Then
                    DLSaveFileToRepository(batchlog, "createversion", opt.DLProfileName.value, orig_logfile, "", "", "", errmsg)
                End If
                ' The process exit code is ExitCode, which the calling .bat or scheduler can test.
                Environment.Exit(ExitCode)
                End
            Else
                batchfile = ""
                Exit Sub
            End If
        Catch ex As Exception
            Dim emsg As String
            emsg = ""
            ' Any exception that escapes exits with 16, which distinguishes it from the 8 used for
            ' statement and file failures.
            batch_message("Batch processing finished with severe error: " + ex.Message, emsg)
            ExitCode = 16
            Environment.Exit(ExitCode)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Runs one script file. It returns False when the file does not exist, when an exception
    ''' occurs, or when stoponerror ends it early. Each non-comment statement from splitup_sql_file
    ''' is parameter-substituted, logged, and run either as a command or as SQL. db, delim and qr
    ''' carry state from statement to statement, and, because db is ByRef and qr is passed down,
    ''' between a file and the files it includes. batch_level counts include depth: level 1 owns the
    ''' .pid file, and log_history decides whether the history entry is written.
    ''' </summary>
    Function process_batch_file(ByRef db As AQTDatabase, ByRef fname As String, delim As String, batch_level As Short, ByRef export_options As ModExport.export_options_type, log_history As Boolean, qr As AQTQueryReq) As Boolean
        Dim b As Boolean = False
        Dim emsg As String = ""
        Dim errmsg As String = ""
        Dim emsg2 As String = ""
        Dim sql As String
        Dim myc As Collection
        Dim ctxt As String = "process_batch_file"
        Dim Exec_Time As Date
        Dim j As Integer
        Dim int_result As Integer
        b = False
        Try
            errmsg = ""
            b = True
            Dim sql_ok As Boolean = True
            Dim msg1 As String
            Exec_Time = Now
            If db Is Nothing Then
                msg1 = ""
            Else
                msg1 = " against database " + db.name
            End If
            emsg2 = ""
            batch_message("Processing file: " + fname + msg1, emsg2)
            ' At the top level the .pid file is written with the .bat name as its content.
            ' GetRunningJobs reads it to show the job as running, and the second Try below deletes
            ' it however the first Try ends.
            If batch_level = 1 And Batch_Run IsNot Nothing Then
                save_file(Batch_Run.process_file, Batch_Run.batch_filename, False, True, False, False, False, False)
            End If
            Dim f2 As String
            f2 = ""
            Dim f As String = fname
            ' A repository file is fetched to a local path first; f2 receives the detail used in
            ' the error message.
            If IsDLFile(fname) Then
                f = DLGetFileFromRepository(fname, f2)
                If f = "" Then
                    emsg = "Cannot get file from repository " + f2
                    emsg2 = ""
                    batch_message(emsg, emsg2)
                    sql_ok = False
                    Exit Try
                End If
            End If
            ' A missing file sets ExitCode 8 and falls through to the history and .pid cleanup
            ' below.
            If Not fileexists(f) Then
                emsg = "File does not exist"
                emsg2 = ""
                batch_message(emsg, emsg2)
                sql_ok = False
                b = False
                ExitCode = 8
                Exit Try
            End If
            myc = splitup_sql_file(db, f, delim, 1, sql_ok, f2, Nothing, 0, Nothing, Nothing, False, True)
            If Not sql_ok Then
                emsg = "Error reading file " + f + " " + f2
                emsg2 = ""
                batch_message(emsg, emsg2)
                sql_ok = False
                ExitCode = 8
                Exit Try
            End If
            Dim s2 As String = ""
            abort = False
            ' A qr passed in by an including file is kept, so settings made before the include
            ' carry into it; otherwise a fresh one is made with show_parms_dialog on.
            If qr Is Nothing Then
                qr = New AQTQueryReq
                qr.show_parms_dialog = True
            End If
            For Each l As file_sql_line In myc
                sql = l.sql.Trim
                ' We call sql_remove_comments to check if the SQL line is a comment
                ' but we pass the sql line with linefeeds still in it, so that the continuation 
                ' setting is preserved.  This is necessary to handle lines that have line continuation (a trailing comma for example)
                '--------------------------------------------------------------------------------------------------------------
                If sql_remove_comment(db, sql, False, False) <> "" Then
                    ' j counts every non-comment statement, commands included, for the end-of-file
                    ' message.
                    j = j + 1
                    sql = parms_replace(sql)
                    emsg2 = ""
                    ' The logged text is shortened by clean_text3 to the batch_sql_length option.
                    batch_message("Running : " + clean_text3(sql, opt.batch_sql_length.value, False), emsg2)
                    If isaqtcomm(sql) Then
                        ' These hand-off fields are cleared before each command, so afterwards
                        ' only what this command set is acted on: a new connection in cmdbd, a new
                        ' delimiter in batch_delim, or an include request in qr.include_fname.
                        qr.include_fname = ""
                        qr.include_db = Nothing
                        batch_delim = Nothing
                        errmsg = ""
                        Dim cmdbd As AQTDatabase = Nothing
                        emsg2 = ""
                        do_sql_new(db, sql, ctxt, opt.maxrows(db), opt.maxcol(db), Nothing, "F", sql_ok, errmsg, int_result, False, Nothing, Nothing, Nothing, True, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, cmdbd, Nothing, Nothing, Nothing, Nothing, qr, emsg2, export_options, False)

                        If Len(errmsg) = 0 Then
                            errmsg = "Command processed OK"
                        End If
                        emsg2 = ""
                        batch_message("Finished: " + errmsg, emsg2)

                        ' A command that connects returns the new database in cmdbd. It becomes
                        ' current for the rest of this file and, through the ByRef db, for the
                        ' caller as well.
                        If cmdbd IsNot Nothing Then
                            db = cmdbd
                        End If
                        If batch_delim IsNot Nothing Then
                            delim = batch_delim
                        End If
                        If qr.include_fname <> "" Then
                            ' A file that includes itself would recurse without end, so the
                            ' request is refused; the check compares only with this file's own
                            ' name.
                            If qr.include_fname = fname Then
                                emsg2 = ""
                                batch_message("A file cannot INCLUDE itself", emsg2)
                                qr.include_fname = ""
                            Else
                                Dim db2 As AQTDatabase
                                Dim dlm As String = ""
                                Dim vf As String = ""
                                ' An include may name its own delimiter and database; otherwise it
                                ' inherits the current ones.
                                If qr.include_delim <> Nothing Then
                                    dlm = qr.include_delim
                                Else
                                    dlm = delim
                                End If
                                vf = qr.include_fname
                                If qr.include_db Is Nothing Then
                                    db2 = db
                                Else
                                    db2 = qr.include_db
                                End If
                                qr.include_fname = ""
                                ' With no named database, a connection made inside the included
                                ' file comes back through the ByRef db2 and becomes current here;
                                ' with a named one, the current connection is kept. The include's
                                ' result replaces sql_ok, so a failed include counts as a failed
                                ' statement and can trigger stoponerror.
                                Dim include_named_db As Boolean = qr.include_db IsNot Nothing
                                sql_ok = process_batch_file(db2, vf, dlm, batch_level + 1S, export_options, False, qr)
                                If Not include_named_db Then
                                    db = db2
                                End If
                            End If
                        End If
                    Else
                        ' In batch mode, plain SQL needs a connection from an earlier connect
                        ' command; without one the statement fails and is not sent.
                        If batchmode Then
                            If db Is Nothing Then
                                emsg2 = ""
                                batch_message("Cannot run SQL statement as no current database connection. Use --aqt connect", emsg2)
                                sql_ok = False
                            Else
                                emsg2 = ""
                                do_sql_new(db, sql, ctxt, opt.maxrows(db), opt.maxcol(db), Nothing, "F", sql_ok, errmsg, int_result, False, Nothing, Nothing, Nothing, True, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, qr, emsg2, export_options, True)

                                If Len(errmsg) = 0 Then
                                    errmsg = "Command processed OK"
                                End If
                                emsg2 = ""
                                batch_message("Finished: " + errmsg, emsg2)
                            End If
                        Else
                            ' Outside batch mode (an online startup) the statement runs in a SQL
                            ' window instead.
                            Dim sqlform As dbasql
                            sqlform = My.Forms.dbamdi.getsqlform(False, True)
                            sqlform.setvars(sql, db, "", "", "", "", "", False, True, True, 0, False, True)
                            sqlform.do_sql(sql, "S", "", "", False, sql_ok, errmsg, Nothing, Nothing, False, Nothing)
                            emsg2 = ""
                            batch_message("Finished: " + errmsg, emsg2)
                        End If
                        ' qr is renewed after each SQL statement, so settings made by commands
                        ' apply only up to the next statement.
                        qr = New AQTQueryReq
                        qr.show_parms_dialog = True
                    End If
                    If batchmode And JobHistory IsNot Nothing Then
                        JobHistory.num_stmts = JobHistory.num_stmts + 1
                        If Not sql_ok Then
                            JobHistory.num_failed = JobHistory.num_failed + 1
                        End If
                    End If
                End If
                ' Any failure sets ExitCode 8 even when processing goes on; with batch_stoponerror
                ' set, the rest of the file is skipped as well.
                If Not sql_ok Then
                    ExitCode = 8
                End If
                If batch_stoponerror And Not sql_ok Then
                    emsg2 = ""
                    batch_message("-----File processing terminated due to error", emsg2)
                    b = False
                    Exit For
                End If
            Next
            ShowParmsDialog(qr, db, True)
            emsg2 = ""
            batch_message("-----End of file " + fname + ". Number of statements processed=" + j.ToString, emsg2)
        Catch ex As Exception
            emsg2 = ex.Message
            errmsg = ""
            err_msg_simple(ctxt, emsg2, errmsg)
            b = False
            ExitCode = 8
        End Try
        ' Runs whether or not the file succeeded. Elapsed time is measured from the start of this
        ' call, so at the top level, the only level where log_history is passed True, it covers
        ' the whole run including includes.
        Try
            If log_history And JobHistory IsNot Nothing Then
                Dim elap_sec As Single
                Dim t As TimeSpan
                t = Now.Subtract(Exec_Time)
                elap_sec = t.TotalSeconds
                With JobHistory
                    .elapsed = format_elapsed(elap_sec)
                    .rc = ExitCode
                    .rundesc = parms_replace(Batch_Run.rundesc)
                    .WriteHistory(.job_history_file)
                End With
                If dbug Then
                    mod_trace("LogHistory", JobHistory.job_history_file)
                End If
            End If
            If batch_level = 1 And Batch_Run IsNot Nothing Then
                DeleteFile(Batch_Run.process_file)
            End If
        Catch ex As Exception
        End Try
        Return b
    End Function

    Function process_batch_file_old(ByRef db As AQTDatabase, ByRef fname As String, delim As String, batch_level As Short, ByRef export_options As ModExport.export_options_type, log_history As Boolean) As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Appends one timestamped line to the batch log, or to fn when fn is not empty; when both are
    ''' empty nothing is written. Because fn is ByRef, callers pass a variable they have just set to
    ''' empty, which is why emsg and emsg2 are reset before each call: a leftover value would be
    ''' taken as the target file name. Write errors go to err_msg_debug and are not raised.
    ''' </summary>
    Friend Sub batch_message(s As String, Optional ByRef fn As String = "")
        Dim f As String = ""
        Dim p As String
        Try
            p = ","
            s = replace_pwd_string(s, p)
            Dim t As String
            If fn = "" Then
                f = batchlog
            Else
                f = fn
            End If
            If f = "" Then
                Exit Sub
            End If
            t = Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + s + vbCrLf
            My.Computer.FileSystem.WriteAllText(f, t, True)
            If dbug Then
                mod_trace("batch", s)
            End If
            Exit Sub
        Catch ex As Exception
            err_msg_debug("Error writing to batch log " + f + vbCrLf, ex.Message, "")
        End Try
    End Sub


    '========================================================================
    '===  Batch Job Functions
    '========================================================================

    '   Job                      The name of the batch job
    '   Desc                     The description of the batch job (in rem desc=xxx )
    '   SQL File                 The sql file that gets executed
    '   Last Run                 When the job was last run
    '   Scheduled Task           If the job is scheduled, then name(s) of scheduled tasks that execute the job

    Private Function JobGenBatch(jobdir As String, sqlfilename As String, joblogname As String, jobdesc As String) As String
        ' Builds the .bat text: the SETAQTCMD line, a rem desc= line when a description is given,
        ' a blank line, then the quoted executable path followed by sqlfile="name". For the
        ' description Nightly load and daily.sql, the last two non-blank lines are rem
        ' desc=Nightly load and the quoted path with sqlfile="daily.sql". Line breaks in the
        ' description become spaces, so ParseBatFile, which reads desc= from a single rem line,
        ' gets it back whole.
        Dim bt As String = ""
        Try
            bt = SETAQTCMD + vbCrLf
            If jobdesc <> "" Then
                bt += "rem desc=" + Replace(jobdesc, vbCrLf, " ") + vbCrLf
            End If
            bt += vbCrLf + """" + Application.ExecutablePath + """" + " sqlfile=""" + sqlfilename + """"
        Catch ex As Exception
        End Try
        Return bt
    End Function

    Friend Sub ScriptJobSchedule()
    End Sub


    ''' <summary>
    ''' Opens the add-job dialog modally with the query text; after a save that asks for it, the
    ''' jobs window opens on the new job by name.
    ''' </summary>
    Friend Sub ShowBatchAdd(db1 As AQTDatabase, db2 As AQTDatabase, sql As String, queryname As String)

        With My.Forms.dbabatchadd
            .db1 = db1
            .db2 = db2
            .jobname = ""
            .jobtext = sql
            .queryname = queryname
            .ShowDialog()
            If .saved And .show_control_panel Then
                My.Forms.dbajobs.job_to_show = My.Forms.dbabatchadd.jobname
                My.Forms.dbajobs.Show()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads a saved query into a SQL window bound to the named database and file. A read error, or
    ''' a True result from check_file_save, ends it without showing anything.
    ''' </summary>
    Friend Sub ShowInSQLWindow(dbname As String, fname As String)
        Try
            Dim sqlform2 As dbasql
            Dim sql As String
            Dim errmsg As String
            Dim db As AQTDatabase
            errmsg = ""
            sql = get_query_text(fname, errmsg)
            If errmsg <> "" Then
                Exit Sub
            End If
            sqlform2 = My.Forms.dbamdi.getsqlform(False, True)
            If sqlform2.check_file_save Then
                Exit Sub
            End If
            db = get_db(dbname)
            sqlform2.setvars(sql, db, "", "", "", fname, ModFile.FileTime(fname), False, True)
            sqlform2.retrieved_text = ""
            sqlform2.MdiParent = My.Forms.dbamdi
            sqlform2.Show()
            sqlform2.Activate()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' This returns one Batch_Job per .bat file in d (none when d can't be listed, as before the
    ''' first job makes it), or Nothing on any other error. Running state and
    ''' last run are looked up only when GetLastRun is True. A job whose name matches an earlier one
    ''' is dropped; when the name is empty, the SQL file is compared instead.
    ''' </summary>
    Friend Function GetBatchJobs(d As String, GetLastRun As Boolean, JobHistoryFilename As String, sched_jobs As Collection) As Collection
        Try
            Dim sjs As Collection

            sjs = ModFile.GetFilesInDir(d, "*.bat")
            If sjs Is Nothing Then Return New Collection
            Dim jh_lines As Collection = Nothing
            ' Lines from the job history file
            Dim prl As Collection = Nothing
            ' History lines and live .pid entries are read once here and reused for every .bat in
            ' the loop.
            If GetLastRun Then
                jh_lines = ModFile.read_file_lines(JobHistoryFilename)
                prl = GetRunningJobs()
            End If
            Dim batjobs As New Collection
            Dim i As Integer
            For Each f As String In sjs
                Dim myjob As New Batch_Job
                Dim bj As Batch_Run_Info
                myjob.bat_filename = f
                ' ParseBatFile fills jobdesc, has_set_cmd and bat_file_aqtver through ByRef
                ' arguments and returns the parsed command line.
                bj = ParseBatFile(myjob.bat_filename, myjob.jobdesc, myjob.has_set_cmd, myjob.bat_file_aqtver)
                myjob.jobname = bj.jobname
                myjob.sql_filename = bj.sqlfile
                myjob.log_filename = bj.logfile
                myjob.log_append = bj.logappend
                Dim already_found As Boolean = False
                ' Look for the job name first, then the sql file name 
                ' (sql filename can be duplicated, but job name should be unique)
                For Each ost As Batch_Job In batjobs
                    If myjob.jobname = "" Then
                        If ost.sql_filename = myjob.sql_filename Then
                            already_found = True
                        End If
                    Else
                        If ost.jobname = myjob.jobname Then
                            already_found = True
                        End If
                    End If
                Next
                If GetLastRun Then
                    ' Get last run time
                    myjob.IsRunning = False
                    ' A job counts as running when a live .pid file holds exactly this .bat path;
                    ' this comparison is case-sensitive, unlike the scheduled-task match below.
                    For Each p As Procinfo In prl
                        If p.batch_filename = myjob.bat_filename Then
                            myjob.IsRunning = True
                        End If
                    Next
                    If Not myjob.IsRunning Then
                        ' Get last run time from the job history file
                        Dim jj As String
                        Dim j As Integer
                        j = jh_lines.Count
                        ' Scanning backward from the last history line finds the entry nearest the
                        ' end of the file for this .bat first.
                        For i = j To 1 Step -1
                            jj = jh_lines.Item(i)
                            Dim jh_line_object As New Job_History
                            jh_line_object.FromHistory(jj)
                            If jh_line_object.batfile = myjob.bat_filename Then
                                myjob.lastrun = jh_line_object.dt
                                Exit For
                            End If
                        Next
                        ' If there is no entry in jhistory_jobs for the .bat file (pre v9.6.0)
                        ' Then get the info using the .sql file name and the batfile==""
                        If myjob.lastrun = "" Then
                            Dim j2 As Integer = jh_lines.Count
                            For i = j2 To 1 Step -1
                                Dim jj2 As String = jh_lines.Item(i)
                                Dim jh_oj2 As New Job_History
                                jh_oj2.FromHistory(jj2)
                                If jh_oj2.sqlfile = myjob.sql_filename And jh_oj2.batfile = "" Then
                                    myjob.lastrun = jh_oj2.dt
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
                ' Task actions are compared with the .bat path ignoring case and outer spaces;
                ' when several tasks match, the last one is kept.
                If sched_jobs IsNot Nothing Then
                    For Each sj As Sched_Task_Info In sched_jobs
                        If sj.taskaction.Trim.ToLower = myjob.bat_filename.Trim.ToLower Then
                            myjob.sched_task = sj
                        End If
                    Next
                End If
                ' A duplicate is still parsed and looked up above, but it is not added.
                If Not already_found Then
                    batjobs.Add(myjob)
                End If
            Next
            Return batjobs
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Compares names, ignoring case, against the jobs in the configured job directory. It returns
    ''' False when no name matches, when the listing returns Nothing, or when an exception occurs.
    ''' </summary>
    Friend Function JobExists(jobname As String) As Boolean
        Try
            Dim batjobs As Collection
            batjobs = GetBatchJobs(opt.job_directory.value, False, "", Nothing)
            If batjobs Is Nothing Then
                JobExists = False
                Exit Function
            End If
            For Each bj As Batch_Job In batjobs
                If StrComp(jobname, bj.jobname, CompareMethod.Text) = 0 Then
                    JobExists = True
                    Exit Function
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads a .bat back into a Batch_Run_Info whose job name is the .bat's base name. desc= on a
    ''' rem line sets jobdesc, and the SETAQTCMD prefix sets has_set_cmd. The first line whose first
    ''' word contains both .exe and aqtv is parsed by interpret_command_line without touching
    ''' globals, and the scan stops there.
    ''' </summary>
    Friend Function ParseBatFile(batfilename As String, ByRef jobdesc As String, ByRef has_set_cmd As Boolean, ByRef bat_file_aqtver As Integer) As Batch_Run_Info
        Dim bi As New Batch_Run_Info
        Try
            Dim l As String = ""
            Dim bl As Collection
            bl = ModFile.read_file_lines(batfilename)
            has_set_cmd = False
            jobdesc = ""
            bat_file_aqtver = 11
            bi.jobname = file_basename(batfilename)
            bi.batch_filename = batfilename
            For Each x As String In bl
                x = Trim(x)
                If x.ToLower.StartsWith("rem") Then
                    Dim p As Integer
                    ' InStr with a Text comparison finds desc= in any case; the trimmed text after
                    ' it is the description, and a later rem line with desc= replaces an earlier
                    ' one.
                    p = InStr(x, "desc=", CompareMethod.Text)
                    If p > 0 Then
                        jobdesc = Mid(x, p + 5).Trim()
                    End If
                ElseIf x = "" Then
                Else
                    ' look for aqtv9/aqtv10/aqtv10_x64.exe
                    If x.StartsWith(SETAQTCMD, StringComparison.CurrentCultureIgnoreCase) Then
                        has_set_cmd = True
                    End If
                    Dim f1 As String = ""
                    Dim f2 As String = ""
                    ' split_two divides the line at a space into the program word and its
                    ' arguments.
                    split_two(x, " ", f1, f2)
                    ' This is set for every non-rem line, so the value kept comes from the
                    ' executable line where the loop stops, or from the last line when there is no
                    ' such line. Example: a first word containing aqtv10_x64.exe gives 10; any
                    ' name not listed here gives 11.
                    If f1.Contains("aqtv10.exe") Or f1.Contains("aqtv10_x64.exe") Then
                        bat_file_aqtver = 10
                    ElseIf f1.Contains("aqtv9.exe") Or f1.Contains("aqtv9_x64.exe") Then
                        bat_file_aqtver = 9
                    Else
                        bat_file_aqtver = 11
                    End If
                    If f1.Contains(".exe") And f1.Contains("aqtv") Then
                        bi.interpret_command_line(f2, False, True)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return bi
    End Function

    ''' <summary>
    ''' Starts the .bat through Shell in a minimized window and returns without waiting, so results
    ''' show up later in the history. A missing file only updates the status label, and a label of
    ''' Nothing is allowed.
    ''' </summary>
    Friend Sub RunBatchJob(batfilename As String, stat As ToolStripStatusLabel, show_longer_msg As Boolean)
        Try
            If fileexists(batfilename) Then
                Shell(enquoteD(batfilename), AppWinStyle.MinimizedFocus)
                If stat IsNot Nothing Then
                    stat.Text = "Job " + file_basename(batfilename) + " submitted " + IIf(show_longer_msg, ". Check the History tab to see the results once it has completed.", "")
                End If
            Else
                If stat IsNot Nothing Then
                    stat.Text = "Job " + batfilename + " could not be found"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes a job as a .bat in jobdir and, unless the job is just an include, a generated SQL
    ''' script at sqlfilename. Returns an empty string on success, or the first error message.
    ''' connects must be a collection, since it is counted, and each of its databases adds its
    ''' connect script. jobdir\logs is created so the default log path that interpret_command_line
    ''' derives has a folder to write into.
    ''' </summary>
    Friend Function SaveJob(ByVal jobdir As String, ByVal jobname As String, ByVal jobdesc As String, ByVal jobtext As String, ByRef batfilename As String, ByVal sqlfilename As String, export_stmt As String, connects As Collection, include_filename As String) As String
        Try
            Dim f As String
            Dim jd2 As String = jobdir + "\logs"
            Dim sql_in_one_file As Boolean = False
            Create_Dir_If_Doesnt_Exist(jobdir, True)
            Create_Dir_If_Doesnt_Exist(jd2, True)
            batfilename = jobdir + "\" + jobname + ".bat"
            Dim tss As String
            ' A job that is only an include, with no connections and no export, points the .bat
            ' straight at the include file, and no SQL file is written.
            If include_filename <> "" And connects.Count = 0 And export_stmt = "" Then
                tss = include_filename
                sql_in_one_file = True
            Else
                tss = file_fname(sqlfilename)
            End If
            f = JobGenBatch(jobdir, tss, jobname + "_<datetime>.log", jobdesc)
            Dim m As String = save_file(batfilename, f, False, True, False, False, False, True)
            If m <> "" Then
                SaveJob = m
                Exit Function
            End If
            Dim s As String = ""
            ' The generated script turns stoponerror on first, then connects, then runs the export
            ' statement, then the include command or the job text.
            s = "--aqt options,stoponerror=yes" + vbCrLf + vbCrLf
            Dim db As AQTDatabase
            For Each db In connects
                s += db.GetConnectScript() + vbCrLf
            Next
            If connects.Count > 0 Then
                s += vbCrLf
            End If
            If export_stmt <> "" Then
                s += export_stmt + vbCrLf
            End If
            If Not sql_in_one_file Then
                If include_filename <> "" Then
                    s = s + vbCrLf + "--aqt include,file=" + enquote(include_filename, ",") + vbCrLf
                Else
                    s = s + vbCrLf + jobtext
                End If
                ' <jobname> in the script text is replaced now, when saving, unlike in log names,
                ' where it is filled at run time.
                s = Replace(s, "<jobname>", jobname)
                m = save_file(sqlfilename, s, False, True, False, False, False, True)
                If m <> "" Then
                    SaveJob = m
                    Exit Function
                End If
            End If
            SaveJob = ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the jobs grid with columns Job, Desc, SQL File, Last Run and Scheduled Task: one
    ''' row per job from GetBatchJobs, with running state and last run looked up. Each row's Tag
    ''' holds its Batch_Job for later actions. The grid is hidden while rows are added; styling,
    ''' sizing and the sort on Job run in a second Try, so the grid is shown again even when loading
    ''' failed.
    ''' </summary>
    Friend Sub LoadJobsGrid(ByRef job_directory As String, ByRef job_history_filename As String, ByRef xg As Xceed.Grid.GridControl, gridsel As GridSelection, sched_jobs As Collection)
        Dim cols As Collection
        Try
            xg.DataRows.Clear()
            xg.Columns.Clear()
            grid_add_column_manager_row(xg)
            grid_setup_xg(xg, True, True, "simple")
            grid_setcols_xg(xg, "Job,Desc,SQL File,Last Run,Scheduled Task", "", False, "", "", "", True, "", False, "")
            xg.RowSelectorPane.Visible = True
            Grid_Add_Numbers(xg)
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
            xg.DataRows.Clear()
            xg.Visible = False
            cols = GetBatchJobs(job_directory, True, job_history_filename, sched_jobs)
            For Each bj As Batch_Job In cols
                Dim dr As Xceed.Grid.DataRow
                dr = xg.DataRows.AddNew
                dr.Cells(0).Value = bj.jobname
                ' Flags jobs whose .bat lacks the SETAQTCMD line or names an older executable
                ' version.
                Grid_Set_Cell_Highlight(dr.Cells(0), bj.has_set_cmd = False Or bj.bat_file_aqtver < 11)
                dr.Cells(1).Value = bj.jobdesc
                dr.Cells(2).Value = file_basename(bj.sql_filename)
                If bj.IsRunning Then
                    dr.Cells(3).Value = "Running..."
                    BatchHighlightRunning(dr.Cells(3))
                Else
                    dr.Cells(3).Value = bj.lastrun
                    ' A last run within 24 hours is highlighted green.
                    BatchHighlightRecentTime(dr.Cells(3), bj.lastrun)
                End If
                If bj.sched_task IsNot Nothing Then
                    dr.Cells(4).Value = bj.sched_task.taskname
                End If
                dr.Tag = bj
                dr.EndEdit()
            Next
            xg.CurrentRow = Nothing
        Catch ex As Exception
            err_msg_simple("read_jobs", ex)
        End Try
        Try
            GridApplyStyle(xg, "", "AQT1")
            GridSetColWidth(xg, 500, False)
            SetRowSelectorWidth(xg)
            xg.Columns(0).SortDirection = SortDirection.Ascending
            grid_set_first_visible_row_current(xg)
            xg.Visible = True
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Finds the launching .bat or .cmd from the aqtcmd variable that the SETAQTCMD line sets, and
    ''' returns an empty string when the variable is not set or nothing matches. cmd.exe's command
    ''' line can wrap the path in extra quotes; the two replacements turn ""&lt;path&gt;.bat" " into
    ''' "&lt;path&gt;.bat", and the first space-separated token containing .bat or .cmd is dequoted
    ''' twice.
    ''' </summary>
    Friend Function GetBatFileName() As String
        Try
            GetBatFileName = ""
            Dim v As String
            Dim c As Collection
            v = GetEnvVariable("aqtcmd")
            If v = "" Then
                GetBatFileName = ""
                Exit Function
            End If
            v = Replace(v, """""", """")
            v = Replace(v, """ """, """")
            c = splitup_line_coll(v, " ")
            For Each x As String In c
                If (x.ToLower.Contains(".bat") Or x.ToLower.Contains(".cmd")) Then
                    x = dequote(x).Trim
                    x = dequote(x).Trim
                    batch_message("bat file is " + x)
                    Return x
                End If
            Next
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Friend Function GetRunningJobs() As Collection
        Dim runkeys As New Collection
        Try
            ' process_batch_file writes these files as <pid>.pid, with the .bat name inside; names
            ' that are not numeric are skipped.
            For Each f As String In GetFilesInDir(opt.job_directory.value, "*.pid")
                Dim x As String
                x = file_basename(f)
                If IsNumeric(x) Then
                    Dim i As Integer
                    i = CInt(x)
                    Dim p As Process
                    Try
                        ' GetProcessById throws when no process has that id; the exception is
                        ' turned into Nothing, so the file is treated as stale and deleted.
                        p = Process.GetProcessById(i)
                    Catch ex As Exception
                        p = Nothing
                    End Try
                    If p IsNot Nothing Then
                        ' An id reused by a process whose name lacks aqt fails this check, and its
                        ' file is also treated as stale.
                        If Not p.ProcessName.Contains("aqt") Then
                            p = Nothing
                        End If
                    End If
                    If p Is Nothing Then
                        DeleteFile(f)
                    Else
                        Dim mp As New Procinfo
                        mp.batch_filename = read_file(f)
                        mp.pid = i
                        runkeys.Add(mp)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return runkeys
    End Function

    ''' <summary>
    ''' Colors a cell green when its date is less than 24 hours in the past, or, with futuretime,
    ''' less than 24 hours ahead. Colors are reset first, so other or unparsable values keep the
    ''' defaults. DateDiff counts hour boundaries crossed: 10:55 to 10:50 the next day counts as 24
    ''' and is not highlighted, while 10:05 to 09:55 counts as 23.
    ''' </summary>
    Friend Sub BatchHighlightRecentTime(c As Xceed.Grid.Cell, dateval As String, Optional futuretime As Boolean = False)
        Try
            c.ResetBackColor()
            c.ResetForeColor()
            If IsDate(dateval) Then
                Dim d As Date
                d = CDate(dateval)
                If futuretime Then
                    If DateDiff(DateInterval.Hour, Now, d) < 24 Then
                        c.BackColor = Color.LightGreen
                    End If
                Else
                    If DateDiff(DateInterval.Hour, d, Now) < 24 Then
                        c.BackColor = Color.LightGreen
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marks a running job's cell red with white text and sets its text to exactly Running....
    ''' </summary>
    Friend Sub BatchHighlightRunning(c As Xceed.Grid.Cell)
        If c.Value.StartsWith("Running") Then
            c.Value = "Running..."
            c.BackColor = Color.Red
            c.ForeColor = Color.White
        Else
            c.ResetBackgroundImage()
            c.ResetForeColor()
        End If
    End Sub

    ''' <summary>
    ''' Deletes a job's .bat and SQL file and, when asked, its logs. A log name still holding a
    ''' placeholder such as &lt;datetime&gt; names no single file, so the actual log paths are taken
    ''' from the job's history entries instead.
    ''' </summary>
    Friend Sub DeleteJob(bj As Batch_Job, delete_log_files As Boolean, job_history_filename As String)
        Try
            If bj IsNot Nothing Then
                DeleteFile(bj.bat_filename)
                ' A SQL file named without a folder sits beside the .bat file.
                DeleteFile(IIf(file_dir(bj.sql_filename) = "", file_dir(bj.bat_filename), "") + bj.sql_filename)
                If delete_log_files Then
                    ' log file includes a wildcard
                    If bj.log_filename.Contains("<") Then
                        Dim jh As Collection
                        jh = history_read_jobs_coll(job_history_filename, bj.bat_filename, "")
                        For Each b2 As Job_History In jh
                            DeleteFile(b2.logfile)
                        Next
                    Else
                        DeleteFile(bj.log_filename)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes job history entries and rewrites the history file with the rest. With coll Nothing,
    ''' every entry for batfilename goes; otherwise only entries that match one in coll on both
    ''' batfile and jobrunkey. deleted becomes True only after the new file is written, and stays
    ''' False when nothing matched, the user declined, or writing failed.
    ''' </summary>
    Friend Sub DeleteHistoryForJob(batfilename As String, coll As Collection, history_filename As String, domsg As Boolean, ByRef deleted As Boolean, delete_log_files As Boolean)
        Dim sw As StreamWriter = Nothing
        deleted = False
        Try

            Dim jh As Collection
            Dim jh_new As Collection
            Dim jh_deleting As Collection
            jh_new = New Collection
            jh_deleting = New Collection
            jh = history_read_jobs_coll(history_filename, "", "")
            For Each j As Job_History In jh
                Dim to_be_deleted As Boolean = False
                If coll Is Nothing Then
                    to_be_deleted = j.batfile = batfilename
                Else
                    For Each j2 As Job_History In coll
                        If j2.batfile = j.batfile And j2.jobrunkey = j.jobrunkey Then
                            to_be_deleted = True
                            Exit For
                        End If
                    Next
                End If
                If to_be_deleted Then
                    jh_deleting.Add(j)
                Else
                    jh_new.Add(j)
                End If
            Next
            If jh_deleting.Count = 0 Then
                Exit Sub
            End If
            If domsg Then
                If jh_deleting.Count > 0 Then
                    If MsgBox(format_word("entry", jh_deleting.Count) + " will be deleted. Continue?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                        Exit Sub
                    End If
                End If
            End If
            ' When asked, the log file of each removed entry is deleted before the history file is
            ' rewritten.
            If delete_log_files Then
                For Each j As Job_History In jh_deleting
                    DeleteFile(j.logfile)
                Next
            End If
            ' The file is opened for overwrite (append False) and written as Unicode, one
            ' To_String line per kept entry.
            sw = My.Computer.FileSystem.OpenTextFileWriter(history_filename, False, System.Text.Encoding.Unicode)
            For Each x As Job_History In jh_new
                sw.WriteLine(x.To_String())
            Next
            sw.Close()
            deleted = True
        Catch ex As Exception
            Try
                If sw IsNot Nothing Then sw.Close()
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

End Module
