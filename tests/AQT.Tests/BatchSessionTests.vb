''' <summary>
''' Batch jobs and sessions: a script of SQL and --aqt commands run with no window, set up from a
''' command line by the program's check_startup_command and run by process_batch_file, as
''' do_batch_mode runs it (do_batch_mode itself ends the process, so the test calls what it calls).
''' </summary>
Public Class BatchSessionTests

    ''' <summary>A new folder for a job, as this machine's path and as the program writes it (backslashes).</summary>
    Private Shared Function JobDir(ByRef programPath As String) As String
        ' Each job folder gets a name with a GUID in "N" format (32 hex digits, no hyphens), so
        ' repeated or parallel runs never share a folder or its files.
        Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "bsess_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        ' The ByRef parameter gets the backslash form that the program writes and that the log and
        ' history assertions compare against; on a Unix machine "/tmp/bsess_x" becomes
        ' "\tmp\bsess_x". The returned value stays the real path for the IO calls.
        programPath = d.Replace("/", "\")
        Return d
    End Function

    ''' <summary>
    ''' This test runs one job. Its script uses use, writemsg, include, sleep and setparm, and
    ''' "$tab" comes from the command line. Rows 1 and 2 come from the included file and row 3 from
    ''' the setparm value. The final SELECT names a missing table, so the job must end with exit
    ''' code 8 while the earlier rows stay in the table.
    ''' </summary>
    <Fact>
    Public Sub BatchJob_runs_sql_and_commands_writes_the_log_and_history_and_exits_8_on_a_failed_statement()
        Dim explorer = Connect("AQTMariaDB")
        Dim dbname = OnUi(Function() explorer.db.name)
        ' JobDir fills this with the backslash path, which is used on the command line and in the
        ' expected log text.
        Dim winDir As String = ""
        Dim dir = JobDir(winDir)
        ' "$tab" is resolved from the command-line pair tab=bsess_batch and "$third" from the
        ' setparm line above it. The file is split on vbLf only.
        IO.File.WriteAllText(IO.Path.Combine(dir, "main.sql"),
            "--aqt use,dbs=" & dbname & vbLf &
            "--aqt writemsg,msg=starting $tab" & vbLf &
            "DROP TABLE IF EXISTS $tab;" & vbLf &
            "CREATE TABLE $tab (id INTEGER, name VARCHAR(20));" & vbLf &
            "--aqt include,file=inc.sql" & vbLf &
            "--aqt sleep,for=1" & vbLf &
            "--aqt setparm,parm=third,value=3" & vbLf &
            "INSERT INTO $tab (id, name) VALUES ($third, 'three');" & vbLf &
            "SELECT * FROM bsess_no_such_table;" & vbLf)
        ' The included file's two inserts must land before the setparm insert, so the ordered
        ' read-back "1,2,3" shows that include runs in place.
        IO.File.WriteAllText(IO.Path.Combine(dir, "inc.sql"),
            "INSERT INTO $tab (id, name) VALUES (1, 'one');" & vbLf &
            "INSERT INTO $tab (id, name) VALUES (2, 'two');" & vbLf)
        Dim run = OnUi(Function()
                           ' The count is recorded so that the Finally block can drop the
                           ' parameters this command line adds, such as tab, and leave the earlier
                           ' ones.
                           Dim parms = AQT.Module1.batch_parms.Count
                           Try
                               ' A single comma-separated string of key=value pairs sets up the
                               ' run through module state (batchmode, batchfile, batchlog). The
                               ' log file is given as a bare name, and the test expects it to be
                               ' placed in the SQL file's folder.
                               AQT.Modbatch.check_startup_command("sqlfile=" & winDir & "\main.sql,logfile=run.log,tab=bsess_batch")
                               ' batchmode is read straight after setup because the Finally block
                               ' clears it before any assertion runs.
                               Dim setUp = AQT.Module1.batchmode
                               ' ExitCode is module-wide, so it is zeroed here to make the
                               ' asserted 8 come only from this run.
                               AQT.Module1.ExitCode = 0
                               ' This is the call that do_batch_mode would make, fed the file that
                               ' check_startup_command stored in batchfile.
                               Dim ok = AQT.Modbatch.process_batch_file(Nothing, AQT.Module1.batchfile, ";", 1, New AQT.ModExport.export_options_type(False), True, Nothing)
                               ' The table is read back through a new query on the explorer's own
                               ' connection, separate from the job.
                               Dim q = explorer.db.dbobj.CreateQuery(-1)
                               Dim rows As New List(Of String)
                               Dim vals() As String = Nothing
                               ' A return of 0 or 1 from ExecDirect counts as success here.
                               ' FetchOne returns 0 while it delivers a row, and vals is indexed
                               ' from 1, so vals(1) is id and vals(2) is name.
                               If q.ExecDirect("SELECT id, name FROM bsess_batch ORDER BY id") <= 1 Then
                                   Do While q.FetchOne(vals, 0) = 0
                                       rows.Add(vals(1) & "|" & vals(2))
                                   Loop
                               End If
                               q.CloseQuery("test")
                               ' Everything the assertions need is captured on the UI thread, so
                               ' the assertions can run after OnUi returns.
                               Return New With {.SetUp = setUp, .Ok = ok, .Code = AQT.Module1.ExitCode, .Log = AQT.Module1.batchlog, .Rows = rows,
                                                .History = AQT.Module1.history_filename_jobs}
                           Finally
                               ' Module-level batch state is reset even on failure; otherwise
                               ' later tests in the same process would start in batch mode or
                               ' reuse this job's log and history.
                               AQT.Module1.batchmode = False
                               AQT.Module1.batchfile = ""
                               AQT.Module1.batchlog = ""
                               AQT.ModHistory.JobHistory = Nothing
                               ' Entries are removed from the end by their count until batch_parms
                               ' is back to its recorded size.
                               While AQT.Module1.batch_parms.Count > parms
                                   AQT.Module1.batch_parms.Remove(AQT.Module1.batch_parms.Count)
                               End While
                           End Try
                       End Function)
        Assert.True(run.SetUp, "the command line did not start a batch run")
        ' The log path is the job folder in backslash form plus the name given as logfile.
        Assert.Equal(winDir & "\run.log", run.Log)
        Dim log = IO.File.ReadAllText(IO.Path.Combine(dir, "run.log"))
        Assert.Contains("starting bsess_batch", log)
        ' The include step logs the included file's full path in the program's backslash form.
        Assert.Contains("Processing file: " & winDir & "\inc.sql", log)
        Assert.Contains("Sleeping for 1 secs", log)
        Assert.Contains("Running : SELECT * FROM bsess_no_such_table", log)
        Assert.Equal({"1|one", "2|two", "3|three"}, run.Rows.ToArray())
        ' The failed SELECT alone yields 8, even though every statement before it worked.
        Assert.Equal(8, run.Code)
        ' The history file name is in backslash form, so it is turned back into slashes to open it
        ' on this machine.
        Assert.Contains(winDir & "\main.sql", IO.File.ReadAllText(run.History.Replace("\", "/")))
    End Sub

    ''' <summary>A batch run whose SQL file is not there fails: process_batch_file gives False and the exit code is 8.</summary>
    <Fact>
    Public Sub BatchJob_whose_sql_file_is_missing_fails_with_exit_code_8()
        ' No database connection is made, since the run fails on the missing file before it
        ' executes any statement.
        StartProgram()
        Dim run = OnUi(Function()
                           AQT.Module1.ExitCode = 0
                           ' The path is built under the temp folder, and nothing in this test
                           ' creates a file there.
                           Dim ok = AQT.Modbatch.process_batch_file(Nothing, IO.Path.Combine(IO.Path.GetTempPath(), "nofile_batch.sql"), ";", 1, New AQT.ModExport.export_options_type(False), False, Nothing)
                           Dim code = AQT.Module1.ExitCode
                           ' ExitCode is read first and then zeroed, so the failure does not carry
                           ' over to the next test.
                           AQT.Module1.ExitCode = 0
                           ' Both results are returned as strings so that a single Equal checks
                           ' them together.
                           Return {CStr(ok), CStr(code)}
                       End Function)
        Assert.Equal({"False", "8"}, run)
    End Sub

    ''' <summary>
    ''' In a SQL window, the insert made after "tran,mode=on" is undone by the ROLLBACK, while the
    ''' insert after "tran,mode=off" stays. Only id 2 should remain.
    ''' </summary>
    <Fact>
    Public Sub RunSql_runs_a_script_of_sql_and_aqt_commands_in_the_sql_window()
        Dim explorer = Connect("AQTMariaDB")
        Dim rows = OnUi(Function()
                            ' mensql_Click is private and is invoked through reflection. The SQL
                            ' window it opens becomes the MDI parent's active child, which the
                            ' next line relies on.
                            explorer.GetType().GetMethod("mensql_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(explorer, {explorer.mensql, EventArgs.Empty})
                            Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                            ' The script holds several statements, and btnmult is checked before
                            ' the run.
                            w.btnmult.Checked = True
                            w.ec.Text = "DROP TABLE IF EXISTS bsess_win;" & vbCrLf &
                                        "CREATE TABLE bsess_win (id INTEGER);" & vbCrLf &
                                        "--aqt tran,mode=on" & vbCrLf &
                                        "INSERT INTO bsess_win (id) VALUES (1);" & vbCrLf &
                                        "ROLLBACK;" & vbCrLf &
                                        "--aqt tran,mode=off" & vbCrLf &
                                        "INSERT INTO bsess_win (id) VALUES (2);" & vbCrLf
                            ' PerformClick runs the script synchronously on the UI thread, so the
                            ' table can be read straight after.
                            w.menrunquery.PerformClick()
                            Dim q = explorer.db.dbobj.CreateQuery(-1)
                            Dim found As New List(Of String)
                            Dim vals() As String = Nothing
                            If q.ExecDirect("SELECT id FROM bsess_win ORDER BY id") <= 1 Then
                                Do While q.FetchOne(vals, 0) = 0
                                    found.Add(vals(1))
                                Loop
                            End If
                            q.CloseQuery("test")
                            w.Close()
                            Return found
                        End Function)
        Assert.Equal({"2"}, rows.ToArray())
    End Sub

    ''' <summary>
    ''' Sessions: what Save Session and Open Session call once their dialogs are
    ''' answered. The explorer is not asserted: its password is not saved here (see the report).
    ''' </summary>
    <Fact>
    Public Sub Session_saved_and_opened_again_restores_the_sql_window_and_its_text()
        Dim explorer = Connect("AQTMariaDB")
        ' The text is distinctive so that the restored window can be recognised among any others.
        Dim text = "SELECT 'bsess session' AS t FROM DUAL"
        Dim restored = OnUi(Function()
                                explorer.GetType().GetMethod("mensql_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(explorer, {explorer.mensql, EventArgs.Empty})
                                Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                                w.ec.Text = text
                                ' The session is saved while the SQL window holding the text is
                                ' still open; the window is closed afterwards.
                                AQT.Module1.sess.SaveSession("bsess_sess", "batch helper", False, New ToolStripStatusLabel)
                                w.Close()
                                ' The children are recorded before opening, so only windows that
                                ' OpenSavedSession creates are counted.
                                Dim before = AQT.My.MyProject.Forms.dbamdi.MdiChildren.ToList()
                                Dim ok = AQT.Module1.sess.OpenSavedSession("bsess_sess", Nothing, New ToolStripStatusLabel, False)
                                Dim opened = AQT.My.MyProject.Forms.dbamdi.MdiChildren.Where(Function(f) Not before.Contains(f)).ToList()
                                ' Only the new SQL windows whose editor text matches exactly
                                ' count, so a result of 1 means the window came back once with its
                                ' text.
                                Dim found = opened.OfType(Of AQT.dbasql).Where(Function(f) f.ec.Text = text).ToList()
                                ' Every SQL window the open created is closed, whether or not its
                                ' text matched.
                                For Each f In opened.OfType(Of AQT.dbasql)
                                    f.Close()
                                Next
                                Return found.Count
                            End Function)
        Assert.Equal(1, restored)
    End Sub

    ''' <summary>A script whose first line is "--aqt startup,mode=online" runs, its SQL through a SQL window, and the GUI goes on.</summary>
    <Fact>
    Public Sub Batch_file_with_startup_online_runs_its_sql_in_a_sql_window_and_leaves_the_gui_on()
        Dim explorer = Connect("AQTMariaDB")
        Dim dbname = OnUi(Function() explorer.db.name)
        Dim winDir As String = ""
        Dim dir = JobDir(winDir)
        ' Because the script's first line is "--aqt startup,mode=online", check_startup_command
        ' must set online mode instead of batchmode.
        IO.File.WriteAllText(IO.Path.Combine(dir, "online.sql"),
            "--aqt startup,mode=online" & vbLf &
            "--aqt use,dbs=" & dbname & vbLf &
            "DROP TABLE IF EXISTS bsess_online;" & vbLf &
            "CREATE TABLE bsess_online (id INTEGER);" & vbLf &
            "INSERT INTO bsess_online (id) VALUES (5);" & vbLf)
        Dim run = OnUi(Function()
                           ' startupmode and the forms that are open are recorded so the Finally
                           ' block can restore the mode and close only what the run opened.
                           Dim mode = AQT.Module1.startupmode
                           Dim before = Application.OpenForms.Cast(Of Form).ToList()
                           Try
                               AQT.Modbatch.check_startup_command("sqlfile=" & winDir & "\online.sql")
                               ' The flags are read before the run; "False,True" means no
                               ' windowless batch run but online mode on.
                               Dim flags = AQT.Module1.batchmode & "," & AQT.Module1.batchmode_mode_online
                               AQT.Modbatch.process_batch_file(Nothing, AQT.Module1.batchfile, ";", 1, New AQT.ModExport.export_options_type(False), True, Nothing)
                               Dim q = explorer.db.dbobj.CreateQuery(-1)
                               Dim rows As New List(Of String)
                               Dim vals() As String = Nothing
                               If q.ExecDirect("SELECT id FROM bsess_online") <= 1 Then
                                   Do While q.FetchOne(vals, 0) = 0
                                       rows.Add(vals(1))
                                   Loop
                               End If
                               q.CloseQuery("test")
                               ' The run must leave startupmode at 2 (a Short) and a SQL window as
                               ' the active MDI child.
                               Return New With {.Flags = flags, .Mode = AQT.Module1.startupmode, .Rows = rows,
                                                .SqlWindow = TypeOf AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild Is AQT.dbasql}
                           Finally
                               For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) Not before.Contains(x)).ToList()
                                   f.Close()   ' the SQL windows the run opened (left open, they fail in finalizers at exit)
                               Next
                               AQT.Module1.startupmode = mode
                               AQT.Module1.batchmode = False
                               AQT.Module1.batchmode_mode_online = False
                               AQT.Module1.batchfile = ""
                               AQT.Module1.batchlog = ""
                           End Try
                       End Function)
        Assert.Equal("False,True", run.Flags)
        Assert.Equal(2S, run.Mode)
        Assert.True(run.SqlWindow, "the statements did not go through a SQL window")
        Assert.Equal({"5"}, run.Rows.ToArray())
    End Sub

    ''' <summary>One command as "aqtv11_x64.exe -verb,parms" passes it (run_startup_command ends the process, so its call is made here).</summary>
    <Fact>
    Public Sub One_command_gives_an_empty_message_when_processed_and_the_error_otherwise()
        Dim answers = OnUi(Function()
                               Dim results As New List(Of String)
                               ' The three lines are a valid command, an unknown verb, and sleep
                               ' with a parameter name other than the "for" used in the first
                               ' test.
                               For Each line In {"--aqt writemsg,msg=hello", "--aqt nosuchverb,x=1", "--aqt sleep,seconds=1"}
                                   Dim db As AQT.AQTDatabase = Nothing, other As AQT.AQTDatabase = Nothing
                                   ' interpret_aqtcomm returns an empty string when the command
                                   ' was processed, and otherwise an error text naming the
                                   ' function or parameter.
                                   results.Add(AQT.Module2.interpret_aqtcomm(line, db, other))
                               Next
                               Return results
                           End Function)
        Assert.True(String.IsNullOrEmpty(answers(0)), answers(0))   ' run_startup_command: "Command Processed OK"
        Assert.StartsWith("Function NOSUCHVERB not found", answers(1))
        Assert.StartsWith("Parameter SECONDS of function SLEEP is invalid", answers(2))
    End Sub

    ''' <summary>Create Batch Job (ShowBatchAdd, the wizard dbabatchadd) writes the job's .bat and .sql in the job folder.</summary>
    <Fact>
    Public Sub CreateBatchJob_writes_the_bat_and_sql_files_of_the_job()
        Dim explorer = Connect("AQTMariaDB")
        Dim sql = "INSERT INTO bsess_job_rows (id) VALUES (1)"
        ' The call is queued with BeginInvoke, so OnUi returns while the wizard is up and the test
        ' can reach it from this thread.
        OnUi(Sub() MdiForm.BeginInvoke(Sub() AQT.Modbatch.ShowBatchAdd(explorer.db, Nothing, sql, "")))
        Dim wizard As AQT.dbabatchadd = Nothing
        ' The wizard is polled for up to 40 × 250 ms, which is 10 seconds.
        For i = 1 To 40
            Pump(250)
            wizard = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbabatchadd).FirstOrDefault(Function(f) f.Visible))
            If wizard IsNot Nothing Then Exit For
        Next
        Assert.NotNull(wizard)
        Dim jobdir = OnUi(Function()
                              ' The job name becomes the file names bsess_job.bat and
                              ' bsess_job.sql in the job folder.
                              wizard.txtname.Text = "bsess_job"
                              ' The two clicks on Next walk the wizard to the step where it saves.
                              wizard.btnnext.PerformClick()
                              wizard.btnnext.PerformClick()
                              wizard.chkshow.Checked = False
                              wizard.btnsave.PerformClick()
                              ' The job folder comes from the program's options, in the program's
                              ' backslash form.
                              Return AQT.Module1.opt.job_directory.value
                          End Function)
        ' The loop waits up to 5 seconds for the wizard to close after the save before it reads
        ' the files.
        For i = 1 To 20
            Pump(250)
            If Not OnUi(Function() wizard.Visible) Then Exit For
        Next
        Dim dir = jobdir.Replace("\", "/")
        Dim bat = IO.File.ReadAllText(IO.Path.Combine(dir, "bsess_job.bat"))
        Assert.Contains("set aqtcmd=%cmdcmdline%", bat)
        Assert.Contains("sqlfile=", bat)
        Assert.Contains(sql, IO.File.ReadAllText(IO.Path.Combine(dir, "bsess_job.sql")))
    End Sub

    ''' <summary>
    ''' Run Job starts the job's .bat file when the job folder's name holds a space, and not a program
    ''' beside that folder named like the folder's first word (the .bat files here are shell scripts).
    ''' </summary>
    <Fact>
    Public Sub RunBatchJob_starts_the_job_in_a_folder_whose_name_has_a_space()
        StartProgram()
        ' The parent folder's name carries 8 hex digits from a GUID so that runs stay apart.
        Dim parent = IO.Path.Combine(IO.Path.GetTempPath(), "brunjob_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Dim dir = IO.Path.Combine(parent, "nightly run")
        IO.Directory.CreateDirectory(dir)
        ' The job script sits in "nightly run" and writes job.txt. A script named "nightly" beside
        ' that folder writes other.txt, so a path cut at the space would run the wrong one.
        For Each script In {(IO.Path.Combine(dir, "brunjob.bat"), "job"), (IO.Path.Combine(parent, "nightly"), "other")}
            IO.File.WriteAllText(script.Item1, "#!/bin/sh" & vbLf & "echo ran > '" & IO.Path.Combine(parent, script.Item2 & ".txt") & "'" & vbLf)
            ' Both files are shell scripts, so they need the execute bit before they can be
            ' started.
            Process.Start("chmod", "+x """ & script.Item1 & """").WaitForExit()
        Next
        Try
            OnUi(Sub() AQT.Modbatch.RunBatchJob(IO.Path.Combine(dir, "brunjob.bat"), New ToolStripStatusLabel, False))
            ' The loop waits up to 5 seconds for any marker file to appear.
            For i = 1 To 50
                If IO.Directory.GetFiles(parent, "*.txt").Length > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' The extra 300 ms gives a second script, if one started, time to write its file
            ' before the check that only job.txt exists.
            Threading.Thread.Sleep(300)
            Assert.Equal({"job.txt"}, IO.Directory.GetFiles(parent, "*.txt").Select(Function(f) IO.Path.GetFileName(f)).ToArray())
        Finally
            ' The whole parent folder is deleted, including both scripts and any marker files.
            IO.Directory.Delete(parent, True)
        End Try
    End Sub

    ''' <summary>Manage Sessions (sess.ManageSessions, the dialog dbasessions) lists a saved session with its description and databases.</summary>
    <Fact>
    Public Sub ManageSessions_lists_the_saved_session_with_its_details()
        Connect("AQTMariaDB")
        OnUi(Sub()
                 AQT.Module1.sess.SaveSession("bsess_m3", "m3 session", False, New ToolStripStatusLabel)
                 ' ManageSessions is queued with BeginInvoke so that OnUi returns and the dialog
                 ' can be found by polling.
                 MdiForm.BeginInvoke(Sub() AQT.Module1.sess.ManageSessions())
             End Sub)
        Dim dialog As AQT.dbasessions = Nothing
        For i = 1 To 40
            Pump(250)
            dialog = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbasessions).FirstOrDefault(Function(f) f.Visible))
            If dialog IsNot Nothing Then Exit For
        Next
        Assert.NotNull(dialog)
        Dim shown = OnUi(Function()
                             Dim items = dialog.lst.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()
                             ' Selecting the item fills txtdesc and txtdb, which are read right
                             ' after.
                             dialog.lst.SelectedItem = "bsess_m3"
                             Dim detail = New With {.Items = items, .Desc = dialog.txtdesc.Text, .Dbs = dialog.txtdb.Text}
                             dialog.btncan.PerformClick()
                             Return detail
                         End Function)
        ' Messages are pumped so that the cancelled dialog finishes closing before the assertions.
        Pump()
        Assert.Contains("bsess_m3", shown.Items)
        Assert.Equal("m3 session", shown.Desc)
        Assert.Contains("AQTMariaDB", shown.Dbs)
    End Sub

End Class
