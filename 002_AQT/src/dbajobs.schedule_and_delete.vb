' Backs the scheduling, job-deletion and history-editing controls of the jobs form. To add or
' update a task, SetSchedFromWindow reads the window into a Sched_Task_Info, CheckOne checks the
' required text boxes, and the result goes to AddUpdateScheduledTask, either with current_task or
' with Nothing. Handlers share form state: current_task, current_bj, current_sched, job_directory
' and job_history_filename. History rows removed from xgJobs change only the grid until
' write_history rewrites the file, either from the save menu or from a purge. Most handlers catch
' exceptions and end quietly, leaving the form as it was at the point of failure.
Option Strict Off
Option Explicit On

Imports AQT.Modbatch
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports System.IO
Imports Microsoft.Win32.TaskScheduler
Imports AQT.ModHistory

Partial Friend Class dbajobs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Packs the checked state of the first maxentries items into an integer, with item i as bit i.
    ''' For example, with items 0 and 2 checked the result is 1 Or 4 = 5. maxentries is first cut
    ''' down to the item count, so a 7-item list read with 12 still loops only 0..6.
    ''' </summary>
    Private Function GetBitsFromListbox(ByVal lb As CheckedListBox, ByVal maxentries As Integer) As Integer

        Dim bitval As Integer
        Try
            If lb.Items.Count < maxentries Then maxentries = lb.Items.Count

            For i As Integer = 0 To maxentries - 1
                If lb.GetItemChecked(i) Then
                    ' 2 ^ i gives a Double; with Option Strict Off it is converted back to Integer
                    ' implicitly before the Or.
                    bitval = bitval Or (2 ^ i)
                End If
            Next

        Catch ex As Exception

        End Try
        Return bitval
    End Function


    ''' <summary>
    ''' Returns the checked day numbers in ascending order, for example {3, 15} when days 3 and 15
    ''' are ticked. With nothing ticked it returns the one-element array from ReDim dom(0), holding
    ''' 0.
    ''' </summary>
    Private Function GetDaysOfMonth() As Integer()

        Dim dom() As Integer
        ReDim dom(0)
        Try

            Dim chosencnt As Integer = lstdaysofm.CheckedItems.Count
            If chosencnt > 0 Then
                ReDim dom(chosencnt - 1)
                Dim x As Integer = 0
                ' Reads items 0..30 as days 1..31, so the list needs 31 items. A shorter list
                ' throws, and the array is returned partly filled.
                For d = 1 To 31
                    If lstdaysofm.GetItemChecked(d - 1) Then
                        dom(x) = d
                        x = x + 1
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Return dom
    End Function

    ''' <summary>
    ''' Builds the schedule first, then validates. In update mode (rb2) it changes current_task;
    ''' otherwise it needs a task name and creates a new task.
    ''' </summary>
    Private Sub bntsadd_Click(sender As Object, e As EventArgs) Handles btnsadd.Click
        Dim new_sched_inf As Sched_Task_Info
        Dim ok As Boolean
        Dim msg As String
        Try

            new_sched_inf = SetSchedFromWindow()
            If Not CheckOne(txttaskaction, "Batch File") Then Exit Sub

            ' A user id and password are demanded only when the task must run while no one is
            ' logged on.
            If new_sched_inf.runwhennotloggedon Then
                If Not CheckOne(txttaskuserid, lbluserid.Text) Then Exit Sub
                If Not CheckOne(txttaskpwd, lblpwd.Text) Then Exit Sub
            End If
            msg = ""
            If rb2.Checked Then
                msg = ms.AddUpdateScheduledTask(current_task, new_sched_inf, ok)
            Else
                If Not CheckOne(txttaskname, lbltname.Text) Then Exit Sub            ' <- New task
                msg = ms.AddUpdateScheduledTask(Nothing, new_sched_inf, ok)
            End If

            ' Any message returned by AddUpdateScheduledTask is shown, whether or not it
            ' succeeded.
            If msg <> "" Then
                MsgBox(msg)
            End If
            ' The grid is reloaded only when ok comes back True, passing the new task name.
            If ok Then
                RefreshMainGrid(new_sched_inf.taskname, "", False)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fails only on an exactly empty string, so blanks pass. On failure it writes the error to
    ''' statmsg, which recolours through statmsg_TextChanged, and moves focus to the box.
    ''' </summary>
    Private Function CheckOne(ByVal itm As TextBox, ByVal itmname As String) As Boolean

        If itm.Text = "" Then
            statmsg.Text = "Error: " & itmname & " must be entered"
            itm.Select()
            Return False
        End If

        Return True
    End Function

    Private Function SetSchedFromWindow() As Sched_Task_Info
        ' Get all the info from the window and create a new sched object and assign to it
        Dim si As New Sched_Task_Info
        Try

            With si

                .taskname = txttaskname.Text
                .desc = txttaskdesc.Text
                .freq = cmbtaskfreq.SelectedIndex
                .state = ""
                ' Index 2 fills only daysofweek. Every other index fills daysofmonth and
                ' monthsofyear instead, so the two sets are never both taken from the window.
                Select Case cmbtaskfreq.SelectedIndex
                    Case 2
                        .daysofweek = GetDaysOfWeek()
                    Case Else
                        .daysofmonth = GetDaysOfMonth()
                        .monthsofyear = GetMonths()
                        .lastdayofmonth = False
                End Select

                .taskaction = txttaskaction.Text
                .enabled = chktaskenabled.Checked
                ' Unparseable time text falls back to the current moment rather than failing.
                If IsDate(txttasktime.Text) Then
                    .starttime = CDate(txttasktime.Text)
                Else
                    .starttime = Now
                End If

                .runwhennotloggedon = chksecopt.Checked
                .startwhenavailable = chkrunwhenposs.Checked
                .userid = txttaskuserid.Text
                ' The password is copied only when the security option is ticked. The user id is
                ' copied in all cases.
                If chksecopt.Checked Then
                    .pwd = txttaskpwd.Text
                End If
            End With


        Catch ex As Exception

        End Try
        Return si
    End Function


    Private Sub btnselact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselactaction.Click
        Try
            Dim sfile As String
            Dim defname As String = job_directory & "\sample.bat"
            Dim fltr As String = "Bat Files (*.bat)|*.bat"
            Dim intval As Short = 1
            Dim ttl As String = "Select Batch Job"
            Dim fd As System.Windows.Forms.OpenFileDialog = Nothing

            ' An empty string back means the dialog produced no file, and nothing changes.
            sfile = get_open_file_name(defname, fltr, intval, ttl, fd, job_directory)
            If sfile <> "" Then
                txttaskaction.Text = sfile

                ' The batch file's base name becomes the task name only when none has been typed
                ' yet, so a user-entered name is kept.
                If txttaskname.Text = "" Then txttaskname.Text = file_basename(sfile)

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnsdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsdel.Click
        Dim ok As Boolean
        Try
            ' Deletion message is shown whatever the result. The grid is touched only when ok is
            ' True and a current row exists.
            If Not current_task Is Nothing Then
                If MsgBox("Do you really want to delete task " & current_task.Name, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MsgBox(ms.DeleteScheduledTask(current_task.Name, ok))
                    If ok Then
                        If Not xgJobs.CurrentRow Is Nothing Then
                            ' If the selected row holds this task it is removed directly;
                            ' otherwise the whole grid is reloaded to drop the task.
                            If Object.Equals(xgJobs.CurrentRow.Tag, current_task) Then
                                xgJobs.CurrentRow.Remove()
                            Else
                                RefreshMainGrid("", "", False)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnsidable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsdisable.Click

        Try
            ' Both conditions are evaluated because And does not short-circuit; the toggle needs a
            ' current task and sched_enabled.
            If Not current_task Is Nothing And sched_enabled Then
                current_task.Enabled = Not current_task.Enabled
                ' Setting this box fires chksact_CheckedChanged, which relabels btnsdisable to
                ' match the new state.
                chktaskenabled.Checked = current_task.Enabled
                If Not xgJobs.CurrentRow Is Nothing Then
                    With DirectCast(xgJobs.CurrentRow, Xceed.Grid.DataRow)
                        ' Cell 2 holds the enabled flag and cell 3 the state text; this updates
                        ' them in place without reloading the grid.
                        .Cells(2).Value = current_task.Enabled
                        .Cells(3).Value = ms.TaskStateTostring(current_task)
                    End With

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chksact_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktaskenabled.CheckedChanged
        Dim t As String

        Try

            ' Button offers the opposite of the current state: a checked box gives "Disable Task",
            ' an unchecked one "Enable Task".
            If chktaskenabled.Checked Then
                t = "Dis"
                ChangeButtonImage(btnsdisable, "schedDIS", Nothing)
            Else
                t = "En"
                ChangeButtonImage(btnsdisable, "schedENA", Nothing)
            End If

            t &= "able Task"
            btnsdisable.Text = t


        Catch ex As Exception

        End Try
    End Sub

    Private Sub statmsg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(statmsg)
    End Sub

    Private Sub chksecopt_CheckedChanged(sender As Object, e As EventArgs) Handles chksecopt.CheckedChanged
        ' Label15 appears only when the security option is on and rb1 is not selected.
        Label15.Visible = chksecopt.Checked And Not rb1.Checked
    End Sub

    Private Sub rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1.CheckedChanged, rb2.CheckedChanged
        Try
            ' Read-only mode follows rb1 alone.
            sched_readonly = rb1.Checked

            If rb2.Checked Then
                btnsadd.Text = "Update Task"
                ChangeButtonImage(btnsadd, "sched", "oved")
            Else
                btnsadd.Text = "Add New Task"
                ChangeButtonImage(btnsadd, "sched", "ovadd")
            End If

            If rb1.Checked Then
                ShowScheduleDetails(current_sched, current_bj)
            ElseIf rb2.Checked Then
                ShowScheduleDetails(current_sched, current_bj)
                SetSchedControlsRO(True)
            ElseIf rb3.Checked Then
                SetupNewSchedule(current_bj)
            End If
        Catch

        End Try
    End Sub

    Private Sub btndeljob_Click(sender As Object, e As EventArgs) Handles btndeljob.Click
        DeleteOneJob(current_bj)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then offers to delete each scheduled task whose action matches the
    ''' job's batch file, then deletes the job (optionally with logs) and optionally its history. It
    ''' removes the grid row last.
    ''' </summary>
    Private Sub DeleteOneJob(bj As Batch_Job)
        Dim si As Sched_Task_Info
        Dim for_job As New Collection
        Dim log As Boolean
        Dim str_enl As String
        Dim str_these As String


        Try

            If bj Is Nothing Then
                Exit Sub
            End If

            If MsgBox("Do you really want to delete job " & bj.jobname & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) <> MsgBoxResult.Yes Then Exit Sub

            For Each si In ms.GetScheduledTasks
                ' Both sides are trimmed before comparing, so surrounding spaces do not prevent a
                ' match.
                If si.taskaction.Trim = bj.bat_filename.Trim Then  ' Got a match
                    for_job.Add(si)
                End If
            Next

            If for_job.Count > 0 Then
                If for_job.Count = 1 Then
                    str_enl = "a scheduled task"
                    str_these = "this"
                Else
                    ' With two matches the prompt reads "This job has 2 scheduled tasks. Delete
                    ' these also?".
                    str_enl = for_job.Count & " scheduled tasks"
                    str_these = "these"
                End If
                If MsgBox("This job has " & str_enl & ". Delete " & str_these & " also?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    For Each si In for_job
                        Dim ok As Boolean
                        Dim msg As String
                        msg = ms.DeleteScheduledTask(si.taskname, ok)
                        ' The first failed task deletion ends the whole operation. The job file,
                        ' logs and history are then left in place, and tasks already deleted stay
                        ' deleted.
                        If Not ok Then
                            MsgBox("Unable to delete task " & si.taskname & "(" & msg & ")")
                            Exit Sub
                        End If
                    Next
                End If
            End If

            ' Delete the job file
            log = False
            If MsgBox("Delete the log file/s?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                log = True
            End If
            ' Declining task deletion does not stop this step; the job is deleted even with its
            ' tasks still scheduled.
            DeleteJob(bj, log, job_history_filename)

            ' Delete the History
            If MsgBox("Delete the job history?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DeleteHistoryForJob(bj.bat_filename, Nothing, job_history_filename, False, False, False)
            End If

            ' The row is removed only if the selected row still holds this job.
            If Object.Equals(xgJobs.CurrentRow.Tag, bj) Then
                xgJobs.CurrentRow.Remove()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnlogfile_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub txttaskuserid_TextChanged(sender As Object, e As EventArgs) Handles txttaskuserid.TextChanged
        Try
            ' Password field is enabled only while the user id has non-blank text.
            Dim ok As Boolean = txttaskuserid.Text.Trim <> ""
            lblpwd.Enabled = ok
            txttaskpwd.Enabled = ok
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menpurgehist_Click(sender As Object, e As EventArgs) Handles menpurgeH.Click
        Try
            ' Blank input cancels. Non-numeric input is rejected, and negatives become 0. For
            ' example "2.6" becomes 3 through CInt of Val. A value of 0 rewrites the history file
            ' empty.
            Dim ns As String = InputBox("Enter the number of entries you wish to retain in the Job History file ")

            Dim n As Integer
            If ns = "" Then Exit Sub
            If Not IsNumeric(ns) Then
                MsgBox("You must enter a numeric value")
                Exit Sub
            End If
            n = CInt(Val(ns))
            If n < 0 Then n = 0
            ' Keeps the newest n grid rows in the file, then reloads the grid from it.
            write_history(job_history_filename, n)
            RefreshMainGrid("", job_to_show, False)

        Catch ex As Exception
            err_msg_simple("dbaprochist > menpurge_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites fname in UTF-16 with the last numentries rows of xgJobs, each written from its
    ''' Job_History tag. It assumes every row is tagged with a Job_History.
    ''' </summary>
    Private Sub write_history(ByRef fname As String, ByRef numentries As Integer, Optional domsg As Boolean = False)
        Dim fo As StreamWriter = Nothing
        Dim x As Integer
        Dim start_entry As Integer
        Dim lin As String
        Dim rtn As Integer
        Dim jh As Job_History
        Try

            ' For example, with 10 rows and 4 to keep, start_entry is 7 and rows 7..10 are
            ' written. A count above the row total clamps to 1, which writes all rows.
            start_entry = xgJobs.DataRows.Count - numentries + 1
            If start_entry < 1 Then start_entry = 1
            lin = ""

            fo = My.Computer.FileSystem.OpenTextFileWriter(fname, False, System.Text.Encoding.Unicode)

            For x = start_entry To xgJobs.DataRows.Count
                jh = DirectCast(xgJobs.DataRows(x - 1).Tag, Job_History)
                lin = jh.To_String()
                fo.WriteLine(lin)
                rtn += 1
            Next x

            fo.Close()
            If domsg Then
                MsgBox(rtn & " entries written to " & fname, MsgBoxStyle.Information)
            End If
            ' Exit Sub keeps the success path out of the Catch block.
            Exit Sub

        Catch ex As Exception
            ' On failure the writer is closed if it was opened. The file keeps only the lines
            ' written before the error.
            Try
                If fo IsNot Nothing Then
                    fo.Close()
                End If
            Catch ex2 As Exception

            End Try
            err_msg_simple("write_history", ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shift ends a range selection, and Ctrl clears the current row and starts nothing. A plain
    ''' cell change starts a new selection.
    ''' </summary>
    Private Sub xgJobs_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgJobs.CurrentCellChanged
        If gridsel IsNot Nothing Then

            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel.EndSelection()
                Exit Sub
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                xgJobs.CurrentRow = Nothing
                Exit Sub
            End If

            gridsel.StartSel()
        End If
    End Sub
    Private Sub mendel_Click(sender As Object, e As EventArgs) Handles mendel.Click, mendel2.Click
        DeleteEntries(xgJobs, gridsel)
    End Sub

    ''' <summary>
    ''' Only the grid rows are removed. The history file changes when the user saves it, as the
    ''' status note says.
    ''' </summary>
    Private Sub DeleteEntries(ByVal xg As GridControl, ByVal gs As GridSelection)
        Try

            Dim x As Integer = 0

            For Each row As Xceed.Grid.DataRow In gs.GetRows
                xg.DataRows.Remove(row)
                x += 1
            Next
            If x > 0 Then
                statmsg.Text = "Note: " & format_word("row", x, False) & " removed. Click on Ctrl+S to save the History File"
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mensave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensave.Click
        Dim fname As String
        Dim fltr As String
        Dim indx As Short
        Dim t As String
        Try
            fltr = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            indx = 1
            t = ""

            ' Suggests the current history filename as the default.
            fname = get_save_file_name(job_history_filename, fltr, indx, t, "", True)
            If fname <> "" Then

                ' Passing the full row count makes start_entry 1, so every row is written.
                write_history(fname, xgJobs.DataRows.Count)
            End If
        Catch ex As Exception
            err_msg_simple("dbsjobs > mensave", ex, "")
        End Try
    End Sub
    Private Sub btneditsql_Click(sender As Object, e As EventArgs) Handles btneditsql.Click
        Try
            Dim mdf2 As dbasql
            Dim msg As String = ""
            Dim fname As String
            Dim txt As String

            fname = txtsqlfile.Text
            If fname = "" Then Exit Sub
            ' A name with no directory part is taken as relative to job_directory.
            If file_dir(fname) = "" Then fname = job_directory & "\" & fname

            txt = get_query_text(fname, msg, 0)
            ' A non-empty msg means the query could not be read; it is shown instead of opening
            ' the editor.
            If msg = "" Then

                mdf2 = dbamdi.getsqlform(True, True)
                ' The editor is opened as an MDI child with the file's text, path and file time.
                mdf2.setvars(txt, Nothing, "", "", "", fname, FileTime(fname), False, True, True, 0, False, True)

                mdf2.MdiParent = dbamdi
                mdf2.Show()
                mdf2.Activate()
            Else
                MsgBox(msg)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btndeljobhist_Click(sender As Object, e As EventArgs) Handles btndeljobhist.Click
        Dim ok As Boolean
        Try
            If current_bj Is Nothing Then Exit Sub

            ' The job item is redisplayed only when ok comes back True.
            DeleteHistoryForJob(current_bj.bat_filename, Nothing, job_history_filename, True, ok, True)
            If ok Then show_job_item()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors xgJobs_CurrentCellChanged for the history grid, using gridselH.
    ''' </summary>
    Private Sub xghist_CurrentCellChanged(sender As Object, e As EventArgs) Handles xghist.CurrentCellChanged
        If gridselH IsNot Nothing Then

            If My.Computer.Keyboard.ShiftKeyDown Then
                gridselH.EndSelection()
                Exit Sub
            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                xghist.CurrentRow = Nothing
                Exit Sub
            End If

            gridselH.StartSel()
        End If
    End Sub

    Private Sub menhistF_CheckedChanged(sender As Object, e As EventArgs) Handles menhistF.CheckedChanged
        RefreshMainGrid("", "", False)
    End Sub

    Private Sub btnviewlog_Click(sender As Object, e As EventArgs) Handles btnviewlog.Click
        EditFileF(txtlogfile.Text)
    End Sub

    Private Sub btnbig_Click(sender As Object, e As EventArgs) Handles btnbig.Click
        Try
            ' Size changes by 2 points and is rounded by CInt; for example 9.75 gives 11.75, then
            ' 12. If the change throws, the font stays as it was.
            txtlog.Font = VB6FontChange(txtlog.Font, CInt(txtlog.Font.SizeInPoints + 2))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnsmall_Click(sender As Object, e As EventArgs) Handles btnsmall.Click
        Try
            ' Same as btnbig_Click but 2 points smaller, with the same rounding and failure
            ' behaviour.
            txtlog.Font = VB6FontChange(txtlog.Font, CInt(txtlog.Font.SizeInPoints - 2))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menrefM_Click(sender As Object, e As EventArgs) Handles menrefM.Click
        RefreshMainGrid("", "", True)
    End Sub

    Private Sub btnrefH_Click(sender As Object, e As EventArgs) Handles btnrefH.Click
        ShowBottomPanel("h")
    End Sub
End Class
