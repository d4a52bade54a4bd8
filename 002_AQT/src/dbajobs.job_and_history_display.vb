' Shows batch jobs, job run history and scheduled tasks in one main grid (xgJobs), with a bottom
' panel of details, history, log, export files or schedule settings for the selected row. The
' string displaymode ("j", "h" or "s") decides how RefreshMainGrid fills the grid and how
' xgJobs_CurrentRowChanged reads each row's Tag. The selection is shared between handlers through
' current_bj, current_jh and current_sched. The flag gridloading must be True while a grid is
' being rebuilt so the row-change handlers exit early, and False again before a row is selected.
' btnfix_Click also rewrites a job's bat file and then re-reads it through RedoJobInfo.
Imports System.Data.SqlClient
Imports Microsoft.Win32.TaskScheduler

Partial Friend Class dbajobs
    Inherits System.Windows.Forms.Form


    Private Sub ShowHistoryMain()
        Try

            Me.Text = "Job History (" & job_history_filename & ")"


            lblfiles.Parent = Me
            ' The file panel and its label are moved onto the tpf tab page.
            pnlfiles.Parent = tpf
            lblfiles.Parent = tpf
            ' With no Batch_Job passed, ShowHistory applies no job filter, so the main grid lists
            ' every history entry.
            ShowHistory(xgJobs, gridselJ, Me.Label2, Nothing, menhistF.Checked)
            xghist.Visible = True
            pnldet.Visible = False
            ' In mode "h", xgJobs_CurrentRowChanged reads each row Tag as a Job_History.
            displaymode = "h"
            setchecked()
            tc.SelectedTab = tpl
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the given grid with ten fixed columns and loads rows from job_history_filename
    ''' through history_read_jobs. When bj is set, the bat and sql file names of that job are passed
    ''' as filters. When bj is Nothing, both filters are empty strings. gridsel is ByRef, so the
    ''' caller's selection object is replaced by one bound to the rebuilt grid.
    ''' </summary>
    Private Sub ShowHistory(xg As Xceed.Grid.GridControl, ByRef gridsel As GridSelection, lbl As Label, bj As Batch_Job, showfullnames As Boolean)
        Dim s, sqlfname, defaultf, colwidths, coltypes, rowheight As String
        Dim showcolpicker As Boolean
        Dim allowedit, [readonly] As Boolean

        Try

            If Not bj Is Nothing Then
                lbl.Text = "History for job " & bj.jobname
                s = bj.bat_filename
                sqlfname = bj.sql_filename
            Else
                lbl.Text = "Job History"
                s = ""
                sqlfname = ""
            End If


            ' This stays True until the rows are loaded, so row-change handlers ignore the
            ' clearing and reloading.
            gridloading = True
            xg.DataRows.Clear()
            xg.Columns.Clear()
            grid_add_column_manager_row(xg)

            showcolpicker = True
            allowedit = True
            grid_setup_xg(xg, showcolpicker, allowedit, "simple")

            colwidths = "Date,Job,SQL File,Log File,Desc,Elapsed,OK?,#Stmts,#Errors,#Exports"
            defaultf = ""
            ' The grid setup above allows editing, but the columns are added with editing off.
            allowedit = False
            ' The type string has one code per column name: the three count columns get a
            ' different code from the first seven.
            grid_setcols_xg(xg, colwidths, defaultf, allowedit, "s,s,s,s,s,s,s,i,i,i", "", "", True, "", False, "")
            xg.BorderStyle = BorderStyle.FixedSingle

            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
            xg.RowSelectorPane.Visible = True


            Grid_Add_Numbers(xg)

            history_read_jobs(job_history_filename, xg, s, sqlfname, showfullnames)

        Catch ex As Exception
            err_msg_simple("dbajobs > GridSetup: ", ex.Message, "")
        End Try
        ' A separate Try, so the grid is still shown and gridloading is cleared even when loading
        ' failed.
        Try

            gridloading = False
            xg.Visible = True
            ' Clearing the current row first makes picking the first visible row a real change, so
            ' the row-change handler runs for it.
            xg.CurrentRow = Nothing
            grid_set_first_visible_row_current(xg)
        Catch ex As Exception
        End Try
        gridloading = False


    End Sub

    ''' <summary>
    ''' An explicit task takes priority, and bj.sched_task is the fallback. When neither gives a
    ''' task, the panel is cleared and set up for a new task.
    ''' </summary>
    Private Sub ShowScheduleDetails(sch As Sched_Task_Info, bj As Batch_Job)
        Dim s As String
        Dim sc As Sched_Task_Info

        Try

            ' An explicit task takes priority. When sch is Nothing, the task comes from bj if bj
            ' is set.
            If sch Is Nothing Then
                If Not bj Is Nothing Then sc = bj.sched_task
            Else
                sc = sch
            End If
            statmsg.Text = ""
            ' Switching to rb2, disabling and deleting need both an existing task and scheduling
            ' turned on.
            rb2.Enabled = (Not sc Is Nothing) And sched_enabled
            btnsdisable.Enabled = (Not sc Is Nothing) And sched_enabled
            btnsdel.Enabled = (Not sc Is Nothing) And sched_enabled

            If Not sc Is Nothing Then
                lblsched.Text = "Details of Task " & sc.taskname
                current_task = sc.schedulertask
                txttaskname.Text = sc.taskname
                txttaskdesc.Text = sc.desc
                txttaskaction.Text = sc.taskaction
                ' freq is used directly as the combo index. Only 2 and 3 load extra settings: 2
                ' loads days of the week, 3 loads days, months and the last-day flag.
                cmbtaskfreq.SelectedIndex = sc.freq
                chktaskenabled.Checked = sc.enabled
                txttasktime.Text = sc.starttime.ToString("yyyy-MM-dd HH:mm:ss")
                txttaskuserid.Text = sc.userid
                chksecopt.Checked = sc.runwhennotloggedon
                chkrunwhenposs.Checked = sc.startwhenavailable
                Select Case sc.freq
                    Case 0
                    Case 1
                    Case 2
                        SetDaysOfWeek(sc)
                    Case 3
                        SetDaysOfMonth(sc)
                        SetMonths(sc)
                        chkslastday.Checked = sc.lastdayofmonth
                End Select

                ' Both group boxes sit at the same spot to the right of btntasksel. The two lines
                ' below make at most one of them visible.
                For Each ctl As Control In {gbweek, gbmonth}
                    ctl.Left = btntasksel.Left + btntasksel.Width + 10
                    ctl.Top = chktaskenabled.Top
                Next

                gbweek.Visible = sc.freq = 2
                gbmonth.Visible = sc.freq = 3

                sched_readonly = True
            Else
                If Not bj Is Nothing Then
                    lblsched.Text = "Job " & bj.jobname & " has not been scheduled"
                    statmsg.Text = "Note: Job " & bj.jobname & " has not been scheduled. Click on ""Add Task"" to create a scheduled task."
                Else
                    lblsched.Text = "Add new Task"
                End If

                current_task = Nothing
                ' With no task, the frequency defaults to index 1, the task is marked enabled and
                ' the text fields are emptied.
                cmbtaskfreq.SelectedIndex = 1
                sched_readonly = True

                txttaskname.Text = ""
                txttaskdesc.Text = ""
                txttaskaction.Text = ""
                txttasktime.Text = ""
                chktaskenabled.Checked = True
                txttaskuserid.Text = ""
                chksecopt.Checked = False

            End If
            SetSchedControlsRO(False)

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Read-only state comes from the radio buttons. rb1 makes the task fields read-only, the name
    ''' is editable only under rb3, delete is shown only under rb2, and disable is hidden under rb3.
    ''' </summary>
    Private Sub SetSchedControlsRO(updatemode As Boolean)

        Dim b As Boolean

        b = rb1.Checked

        txttaskname.ReadOnly = Not rb3.Checked
        txttaskdesc.ReadOnly = b
        txttaskaction.ReadOnly = b
        chktaskenabled.Enabled = Not b
        txttaskuserid.ReadOnly = b
        txttasktime.ReadOnly = b
        cmbtaskfreq.Enabled = Not b
        chksecopt.Enabled = Not b
        btnsadd.Enabled = (Not b) And sched_enabled
        btntasksel.Visible = Not b
        btnselactaction.Visible = Not b

        gbweek.Enabled = Not b
        gbmonth.Enabled = Not b
        chkrunwhenposs.Enabled = Not b

        btnsdisable.Visible = (Not rb3.Checked) And sched_enabled
        btnsdel.Visible = rb2.Checked And sched_enabled

        ' Re-runs the security checkbox handler with Nothing arguments, so the controls it affects
        ' follow the new state.
        chksecopt_CheckedChanged(Nothing, Nothing)
    End Sub


    Private Sub ShowRunning_unused(xg As Xceed.Grid.GridControl)

    End Sub

    ''' <summary>
    ''' Clears the export-files grid, records the selected Job_History, and then loads its export
    ''' files and its log into txtlog2, each only when its checkbox is ticked.
    ''' </summary>
    Private Sub xgHist_CurrentRowChanged(sender As Object, e As EventArgs) Handles xghist.CurrentRowChanged
        Dim jh As Job_History

        Try
            If gridloading Then Exit Sub
            xgfiles.DataRows.Clear()

            If Not xghist.CurrentRow Is Nothing Then
                ' Rows in xghist carry their Job_History in Tag.
                jh = xghist.CurrentRow.Tag
                current_jh = jh
                If Not jh Is Nothing Then

                    If chkfiles.Checked Then
                        ShowExportFiles(jh)
                    End If

                    If chklog.Checked Then
                        ShowLogFile(jh, Nothing, txtlog2)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The old selections are cleared first, so only the type matching displaymode is set. In "j"
    ''' the Tag is a Batch_Job, in "h" a Job_History, and in "s" a Sched_Task_Info.
    ''' </summary>
    Private Sub xgJobs_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgJobs.CurrentRowChanged
        Dim ena, b As Boolean
        Dim f0 As Batch_Job

        Try
            If gridloading Then Exit Sub
            f0 = current_bj
            current_jh = Nothing
            current_bj = Nothing
            current_sched = Nothing
            statmsg.Text = ""

            Select Case displaymode
                Case "j"

                    If Not xgJobs.CurrentRow Is Nothing Then
                        current_bj = xgJobs.CurrentRow.Tag

                    End If

                    If Not current_bj Is Nothing Then
                        ShowBottomPanel(hist_item_selected)
                        ' Scheduling is offered only for a selected job that has no task yet.
                        ena = current_bj.sched_task Is Nothing
                    Else
                        ena = False
                    End If
                    btnsched.Enabled = ena And sched_enabled

                    setrunenabled()

                Case "h"

                    If Not xgJobs.CurrentRow Is Nothing Then
                        current_jh = xgJobs.CurrentRow.Tag
                    End If


                    ' In history mode, the Tag of the selected tab picks which bottom panel to
                    ' show.
                    ShowBottomPanel(tc.SelectedTab.Tag)

                Case "s"
                    If Not xgJobs.CurrentRow Is Nothing Then
                        current_sched = xgJobs.CurrentRow.Tag
                    End If

                    ' Checking rb1 first makes SetSchedControlsRO show the task read-only.
                    rb1.Checked = True
                    ShowScheduleDetails(current_sched, Nothing)

            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub displayfile(filename As String)

    End Sub
    Private Sub displaylogfile(bj As Batch_Job)
        Try

            If bj Is Nothing Then Exit Sub
            displayfile(bj.log_filename)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub showsql(bj As Batch_Job)
        Try

            If bj Is Nothing Then Exit Sub
            displayfile(bj.sql_filename)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If the bat file is below version 11, Tag holds that version. If the SET AQTCMD line is
    ''' missing, Tag is 99. The second check overwrites the label, so when both apply the
    ''' missing-command message and Tag 99 win. btnfix_Click reads this Tag. Example: a version-10
    ''' file that has the SET line shows the v10 warning with Tag 10.
    ''' </summary>
    Private Sub ShowJobDetails(bj As Batch_Job)
        Dim missingr, missingl As Boolean

        Try

            If Not bj Is Nothing Then
                lbldet.Text = "Details of job " & bj.jobname
                txtjob.Text = bj.jobname
                txtbatfile.Text = bj.bat_filename
                txtsqlfile.Text = bj.sql_filename
                txtlogfile.Text = bj.log_filenameR
                chkappend.Checked = bj.log_append

                If bj.bat_file_aqtver < 11 Then
                    lblfix.Text = "Warning: job is running AQT v" & bj.bat_file_aqtver & ". Click Fix to upgrade it to v11"
                    btnfix.Tag = bj.bat_file_aqtver
                    missingr = True

                End If

                If Not bj.has_set_cmd Then
                    lblfix.Text = "Error: the bat file lacks the required SET AQTCMD statement"
                    btnfix.Tag = 99
                    missingr = True
                End If

                lblfix.Visible = missingr
                btnfix.Visible = missingr

                If missingr Then
                    ' The fix button is placed 5 pixels to the right of the label's current width.
                    btnfix.Left = lblfix.Left + lblfix.Width + 5
                End If
            End If
            ' Runs even when bj is Nothing, which leaves the detail fields enabled.
            Me.SetJobButton(True)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' History rows show the same fields but disabled. The fix controls are hidden and the view-log
    ''' button is shown instead.
    ''' </summary>
    Private Sub ShowJobDetails(jh As Job_History)
        Try
            If jh IsNot Nothing Then
                With jh
                    lbldet.Text = "Details of job history"
                    txtjob.Text = .jobname
                    txtbatfile.Text = .batfile
                    txtsqlfile.Text = .sqlfile
                    txtlogfile.Text = .logfile
                End With
                lblfix.Visible = False
                btnfix.Visible = False
                SetJobButton(False)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' True gives the editable job layout with the append option and Panel3. False shows only
    ''' btnviewlog. Either way the detail panel becomes visible.
    ''' </summary>
    Private Sub SetJobButton(ena As Boolean)
        Me.txtjob.Enabled = ena
        Me.txtbatfile.Enabled = ena
        Me.txtsqlfile.Enabled = ena
        Me.txtlogfile.Enabled = ena
        Me.chkappend.Visible = ena
        Me.Label6.Visible = ena
        Me.pnldet.Visible = True
        Me.Panel3.Visible = ena
        Me.btnviewlog.Visible = Not ena
    End Sub

    Private Sub showbatfile(bj As Batch_Job)
        If bj Is Nothing Then Exit Sub
        displayfile(bj.bat_filename)
    End Sub
    ''' <summary>
    ''' A Job_History Tag shows current_jh, which the row-change handler set, and stops there. Any
    ''' other Tag is taken as a Batch_Job, and hist_item_selected picks the view.
    ''' </summary>
    Private Sub show_job_item()
        Dim x As Object
        Dim b As Boolean = False

        If gridloading Then Exit Sub

        If xgJobs.CurrentRow Is Nothing Then Exit Sub

        x = xgJobs.CurrentRow.Tag
        If TypeOf (x) Is ModHistory.Job_History Then
            ShowJobDetails(current_jh)
            Exit Sub
        End If


        current_bj = xgJobs.CurrentRow.Tag
        sc1.Panel2Collapsed = False
        sc2.Panel2Collapsed = True

        Select Case hist_item_selected
            Case "d"
                ShowJobDetails(current_bj)
            Case "l"
                displaylogfile(current_bj)
            Case "s"
                showsql(current_bj)
            Case "b"
                showbatfile(current_bj)
            Case "h"
                ' History is filtered to this job's bat and sql files with short names. The file
                ' and log views are then refreshed if ticked.
                ShowHistory(xghist, gridselH, lblhist, current_bj, False)
                b = True
                If chkfiles.Checked Then chkfile_checked()
                If chklog.Checked Then chklog_checked()

            Case "sch"
                rb1.Checked = True
                ShowScheduleDetails(Nothing, current_bj)
        End Select
        ' Only the "h" view leaves xghist visible.
        xghist.Visible = b

        pnldet.Visible = (hist_item_selected = "d")
        pnlhist.Visible = (hist_item_selected = "h")

    End Sub


    Private Sub ShowHist_unused(bj As Batch_Job)
    End Sub

    Private Sub btnclose_Click(sender As Object, e As EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

    Private Sub set_caption()
        Me.Text = "Batch Jobs in " & job_directory
    End Sub

    Private Sub menjobs_Click(sender As Object, e As EventArgs) Handles menjobs.Click
        ShowMainGrid("j")
        ShowBottomPanel("d")
    End Sub
    ''' <summary>
    ''' Reloads the job list while keeping the user's place. Without job_to_show, the first cell of
    ''' the current row is remembered. The row whose first cell matches is reselected after loading,
    ''' and otherwise the first visible row is used. The sort column is kept only when doing_refresh
    ''' is True.
    ''' </summary>
    Private Sub ShowJobs(Optional job_to_show As String = "", Optional doing_refresh As Boolean = False)
        Dim dr As Xceed.Grid.DataRow
        Dim b As Boolean
        Dim sortbycolname As String = ""
        Dim sortdir As Boolean
        Try


            Me.Text = "Batch Jobs (" & job_directory & ")"
            sc1.Panel1Collapsed = False
            Me.Label2.Text = "Batch Jobs"
            gridloading = True
            b = False

            ' Scheduled tasks are re-read on every load and handed to LoadJobsGrid.
            sched_jobs = ms.GetScheduledTasks()

            If job_to_show = "" Then
                If Not xgJobs.CurrentRow Is Nothing Then
                    dr = xgJobs.CurrentRow
                    job_to_show = dr.Cells(0).Value
                End If
            End If

            If xgJobs.SortedColumns.Count > 0 And doing_refresh Then
                sortbycolname = xgJobs.SortedColumns(0).FieldName
                sortdir = (xgJobs.SortedColumns(0).SortDirection = Xceed.Grid.SortDirection.Ascending)
            End If

            Modbatch.LoadJobsGrid(job_directory, job_history_filename, xgJobs, gridselJ, sched_jobs)


            ' Cleared before the row is restored, so the row-change handler runs for it.
            gridloading = False
            xgJobs.Visible = True

            If job_to_show <> "" Then
                For Each dr In xgJobs.DataRows
                    If dr.Cells(0).Value = job_to_show Then
                        xgJobs.CurrentRow = Nothing
                        xgJobs.CurrentRow = dr
                        dr.BringIntoView()
                        b = True
                        Exit For
                    End If
                Next
            End If

            If sortbycolname <> "" Then
                xgJobs.SortedColumns.Clear()
                xgJobs.SortedColumns.Add(sortbycolname, sortdir)
            End If

            If b = False Then
                xgJobs.CurrentRow = Nothing
                grid_set_first_visible_row_current(xgJobs)
            End If
            ' A new GridSelection is bound after the rows are reloaded.
            gridselJ = New GridSelection(False)
            gridselJ.SetGrid(xgJobs)
            xgJobs.Visible = True

            ' The bottom panel collapses when the list leaves no current row.
            sc1.Panel2Collapsed = xgJobs.CurrentRow Is Nothing

        Catch ex As Exception
            ' Reset here so a failed load doesn't leave the row-change handlers disabled.
            gridloading = False
            err_msg_simple("dbajobs > ShowJobs: ", ex.Message, "")
        End Try

    End Sub

    Private Sub menhist_Click(sender As Object, e As EventArgs) Handles menhist.Click
        Try
            ShowMainGrid("h")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menref_Click(sender As Object, e As EventArgs) Handles menref.Click
        RefreshMainGrid("", "", True)
    End Sub
    Private Sub ShowMainGrid(mode As String, Optional job_to_show As String = "")
        displaymode = mode
        setchecked()
        RefreshMainGrid("", job_to_show)
    End Sub
    ''' <summary>
    ''' Clears the job and history selections and reloads by displaymode. taskname is used only in
    ''' "s", and job_to_show and doing_refresh only in "j". Any other mode leaves the grid
    ''' unchanged.
    ''' </summary>
    Private Sub RefreshMainGrid(Optional taskname As String = "", Optional job_to_show As String = "", Optional doing_refresh As Boolean = False)
        Dim x As Object

        current_bj = Nothing
        current_jh = Nothing
        Select Case displaymode
            Case "j"
                ShowJobs(job_to_show, doing_refresh)
            Case "h"
                ShowHistoryMain()
            Case "s"
                ShowScheduledJobs(xgJobs, taskname)
        End Select


    End Sub


    Private Sub btnbat1_Click(sender As Object, e As EventArgs) Handles btnbat1.Click
        EditFileF(txtbatfile.Text)

    End Sub

    Private Sub btnviewsql_Click(sender As Object, e As EventArgs) Handles btnviewsql.Click
        Dim fname As String

        fname = txtsqlfile.Text
        If fname = "" Then Exit Sub
        ' A name with no directory part is taken as relative to job_directory, so "daily.sql"
        ' becomes job_directory & "\daily.sql". btnbat1 passes its path unchanged.
        If file_dir(fname) = "" Then
            fname = job_directory & "\" & fname
        End If
        EditFileF(fname)

    End Sub

    ''' <summary>
    ''' Picks the bat, sql or log name of current_bj by letter, resolves a bare name against
    ''' job_directory, and opens the file only if it exists. With no current job or an empty name,
    ''' nothing happens.
    ''' </summary>
    Private Sub EditFile(filetype As String)
        Dim fname As String

        Try

            fname = ""
            If Not current_bj Is Nothing Then

                Select Case filetype
                    Case "b"
                        fname = current_bj.bat_filename
                    Case "s"
                        fname = current_bj.sql_filename
                    Case "l"
                        fname = current_bj.log_filename
                End Select

                If fname = "" Then Exit Sub
                If file_dir(fname) = "" Then
                    fname = job_directory & "\" & fname
                End If
                If Not fileexists(fname, True) Then
                    MsgBox("File " & fname & " cannot be found")
                    Exit Sub
                End If
                edit_file(fname, Nothing)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Unlike EditFile, the name is used as given, with no directory resolution.
    ''' </summary>
    Private Sub EditFileF(fname As String)
        Try

            If fname = "" Then Exit Sub
            If Not fileexists(fname, True) Then
                MsgBox("File " & fname & " cannot be found")
                Exit Sub
            End If
            edit_file(fname, Nothing)


        Catch ex As Exception

        End Try

    End Sub
    Private Sub RunJob()
        Dim s As String

        Try

            s = ""
            If Not Me.current_bj Is Nothing Then
                RunBatchJob(current_bj.bat_filename, statmsg, True)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnok_Click(sender As Object, e As EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Private Sub tsH_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    End Sub

    ''' <summary>
    ''' With Tag 99, the SETAQTCMD line is put in front of the original lines. Otherwise every line
    ''' not starting with "rem" is split at its first space. If the part before the space contains
    ''' both "aqtv" and ".exe", it is replaced by the quoted aqtv11 executable in this application's
    ''' directory, "_x64" is kept when present, and the parameters are left as they were.
    ''' </summary>
    Private Sub btnfix_Click(sender As Object, e As EventArgs) Handles btnfix.Click
        Dim s As String
        Dim batfname As Object
        Dim origlines, newlines As Collection
        Dim i, k As Integer


        Try


            batfname = txtbatfile.Text

            origlines = read_file_lines(batfname, "", 0)
            newlines = New Collection

            If btnfix.Tag = 99 Then
                newlines.Add(SETAQTCMD)
                For Each s In origlines
                    newlines.Add(s)
                Next
            Else
                For Each s In origlines
                    If Not s.StartsWith("rem", StringComparison.OrdinalIgnoreCase) Then
                        k = findstring(s, 1, outlen, " ", False, "", False, "", False, False, False, False, True)
                        If k > 0 Then
                            ' The lowercase copy makes the "aqtv" and ".exe" tests
                            ' case-insensitive. Only the rebuilt line replaces s, so lines that
                            ' don't match keep their case.
                            Dim exepart As String = Microsoft.VisualBasic.Left(s, k - 1).ToLower
                            Dim parampart As String
                            If exepart.Contains("aqtv") And exepart.Contains(".exe") Then
                                parampart = Microsoft.VisualBasic.Mid(s, k + 1).Trim
                                Dim is64bit = exepart.ToLower.Contains("_x64")

                                Dim ourexe As String
                                ourexe = Application.ExecutablePath

                                exepart = file_dir(ourexe) & "aqtv11" & IIf(is64bit, "_x64", "") & ".exe"


                                exepart = enquote(exepart, " ", """", """")
                                s = exepart & " " & parampart

                            End If
                        End If
                    End If
                    newlines.Add(s)
                Next
            End If

            ' A result of one line or fewer is not written back, for example an empty file that
            ' only had the SET line added.
            If newlines.Count > 1 Then
                save_file_coll(batfname, newlines)

            End If

            ' The bat file is re-read even when nothing was saved.
            RedoJobInfo(batfname)


        Catch ex As Exception
            err_msg_simple("dbajobs > btnfix: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Re-parses the bat file into the current row's Batch_Job and refreshes that row. Cell 0 is
    ''' highlighted while the job still lacks the SET line or is below version 11, cell 2 shows the
    ''' sql file's base name, and the detail panel is redrawn, which hides the fix button once both
    ''' checks pass.
    ''' </summary>
    Private Sub RedoJobInfo(batfilename As String)
        Dim oldjobname, jobdesc As String
        Dim test_data_get_data As Boolean
        Dim bj As Batch_Job
        Dim bri As Batch_Run_Info

        Try
            Dim dr As Xceed.Grid.DataRow
            dr = xgJobs.CurrentRow

            If dr Is Nothing Then Exit Sub

            bj = dr.Tag

            bri = ParseBatFile(batfilename, bj.jobdesc, bj.has_set_cmd, bj.bat_file_aqtver)
            bj.sql_filename = bri.sqlfile
            bj.log_filename = bri.logfile

            Dim b As Boolean
            ' Uses the job's fields as they are after ParseBatFile. Example: SET line present and
            ' version 11 give False, so the colour is reset and the highlight removed.
            b = Not bj.has_set_cmd Or bj.bat_file_aqtver < 11

            If Not b Then
                gridselJ.ResetCellColour(dr.Cells(0))
            End If

            Grid_Set_Cell_Highlight(dr.Cells(0), b)
            dr.Cells(2).Value = file_basename(bj.sql_filename)

            ShowJobDetails(bj)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub _unused_btnlog_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' The files grid is keyed by the run's bat file and jobrunkey. Passing Nothing empties the
    ''' grid and label.
    ''' </summary>
    Private Sub ShowExportFiles(jh As Job_History)
        Dim s As String
        Dim v As SqlDataReader

        Try

            If Not jh Is Nothing Then
                lblfiles.Text = "Files For job " & jh.jobname & " run at " & jh.dt

                LoadExportFilesGrid(xgfiles, jh.batfile, jh.jobrunkey)

            Else
                xgfiles.DataRows.Clear()
                lblfiles.Text = ""

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The text box is cleared first, so an old log never stays on screen. The label shows the
    ''' log's file name, with "(Not found)" if the file is missing. lbl may be Nothing, as
    ''' xgHist_CurrentRowChanged passes, and then only the text is updated.
    ''' </summary>
    Private Sub ShowLogFile(jh As Job_History, lbl As Label, txt As TextBox)
        Dim s As String

        Try
            s = "Log file "
            txt.Text = ""
            If Not jh Is Nothing Then
                s = s & file_fname(jh.logfile)

                If fileexists(jh.logfile, True) Then
                    txt.Text = get_file_text(jh.logfile, errmsg)
                Else
                    s = s & " (Not found)"
                End If
            End If
            If Not lbl Is Nothing Then lbl.Text = s
        Catch ex As Exception
        End Try
    End Sub

End Class
