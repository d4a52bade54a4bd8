' Wraps the Windows Task Scheduler library to list, create, update and delete tasks kept under one
' configured folder, `opt.ScheduleFolder`. `Sched_Task_Info` is a flat record of one task.
' `GetScheduledTasks` fills one record per task from its first trigger and first action.
' `AddUpdateScheduledTask` goes the other way: it rebuilds the triggers and a single exec action
' from a record and registers the result under `fullname`. Last-run status text comes from
' `TaskResult`, which on first use loads a code table from taskcodes.txt into the `TaskCodes`
' field. The Load* helpers build collections of display strings for months, weekdays, days of
' month and the next 31 dates.
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Class Sched_Task_Info
    Public taskname As String
    Public taskaction As String
    Public enabled As Boolean
    Public lastrun As Date
    Public nextrun As Date
    Public lastrunstatus As String
    Public desc As String

    Public state As String

    Public freq As Integer
    Public starttime As DateTime

    ''' <summary>
    ''' Any `freq` other than 0, 1 or 2, including negatives, reads as "Monthly", which covers the
    ''' value 3 that `GetScheduledTasks` stores for monthly triggers.
    ''' </summary>
    Friend ReadOnly Property freqD As String
        Get
            Select Case freq
                Case 0
                    Return "One Run only"
                Case 1
                    Return "Daily"
                Case 2
                    Return "Weekly"
                Case Else
                    Return "Monthly"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' full path name of task folder + task name
    ''' </summary>
    Friend ReadOnly Property fullname As String
        Get
            ' The path is relative to the scheduler root, so a folder value "Reports" and task
            ' "Nightly" give "Reports\Nightly", which `AddUpdateScheduledTask` passes to
            ' `RootFolder.RegisterTaskDefinition`.
            Return opt.ScheduleFolder.value & "\" & taskname
        End Get
    End Property

    ''' <summary>
    ''' Set by `GetScheduledTasks` to the library `Task` the record was read from.
    ''' </summary>
    Public schedulertask As Task

    ''' <summary>
    ''' Bit mask handed straight to the `WeeklyTrigger` constructor and read back from
    ''' `WeeklyTrigger.DaysOfWeek`.
    ''' </summary>
    Public daysofweek As Integer
    Public lastdayofmonth As Boolean
    Public daysofmonth() As Integer
    Public monthsofyear As Integer

    Public userid As String
    Public pwd As String
    Public runwhennotloggedon As Boolean
    Public startwhenavailable As Boolean
End Class


Class ModSchedule

    ''' <summary>
    ''' Cache of code/text pairs, left Nothing until the first `TaskResult` call loads it.
    ''' </summary>
    Private TaskCodes As Collection

    ' create or update the specified task
    Friend Function AddUpdateScheduledTask(task As Task, t As Sched_Task_Info, ByRef procok As Boolean) As String
        ' Reset first so every early return or exception leaves the caller's flag False.
        procok = False
        Try
            Using ts As TaskService = New TaskService
            Dim td As TaskDefinition
            Dim gw As ExecAction
            Dim tr As Trigger = Nothing

            ' Checked inside the `Using` block, so the `TaskService` is still disposed on this
            ' early return.
            If opt.DisableCreateSchedule.value Then
                Return "Error: you are not authorized for this function"
            End If

            Dim addtask As Boolean = (task Is Nothing)
            Dim action As String
            If addtask Then
                action = "added"
                ' `GetScheduledTask` matches names case-insensitively, so adding "backup" is
                ' refused when "Backup" exists.
                If Not GetScheduledTask(t.taskname) Is Nothing Then
                    Return "Error: task " & t.taskname & " already exists"
                End If
                td = ts.NewTask()
            Else
                action = "updated"
                td = task.Definition
                ' remove triggers and actions - we'll add new ones later
                td.Triggers.Clear()
                td.Actions.Clear()
            End If

            td.RegistrationInfo.Description = t.desc
            td.Settings.StartWhenAvailable = t.startwhenavailable

            ' triggers
            Select Case t.freq
                Case 0
                    ' One Run only
                    tr = New TimeTrigger
                    tr.StartBoundary = t.starttime
                    td.Triggers.Add(tr)
                Case 1
                    ' Daily
                    tr = New DailyTrigger(1)
                    tr.StartBoundary = t.starttime
                    td.Triggers.Add(tr)
                Case 2
                    ' Weekly
                    Dim wt As New WeeklyTrigger(t.daysofweek)
                    wt.StartBoundary = t.starttime
                    td.Triggers.Add(wt)
                Case 3
                    ' Monthly
                    Dim mt As MonthlyTrigger
                    ' This branch leaves `DaysOfMonth` unset; the other branch copies the record's
                    ' day array into the trigger.
                    If t.lastdayofmonth Then
                        mt = New MonthlyTrigger(32, t.monthsofyear)
                        mt.StartBoundary = t.starttime
                        td.Triggers.Add(mt)
                    Else
                        mt = New MonthlyTrigger(1, t.monthsofyear)
                        mt.DaysOfMonth = t.daysofmonth
                        mt.StartBoundary = t.starttime
                        td.Triggers.Add(mt)
                    End If

            End Select

            ' actions
            gw = New ExecAction
            With gw
                .Path = t.taskaction
                .WorkingDirectory = opt.defdir.value
            End With
            td.Actions.Add(gw)

            ' The creation flag follows `addtask`, so the add path and the update path register
            ' through the same call.
            Dim flags As TaskCreation
            If addtask Then
                flags = TaskCreation.Create
            Else
                flags = TaskCreation.Update
            End If

            ' principals
            Dim regtask As Task
            ' `runwhennotloggedon` forces password logon. Otherwise an empty password (VB also
            ' treats Nothing as "") uses the interactive token, and a non-empty one still
            ' registers with password logon.
            If t.runwhennotloggedon Then
                regtask = ts.RootFolder.RegisterTaskDefinition(t.fullname, td, flags, t.userid, t.pwd, TaskLogonType.Password, vbNullString)
            Else
                If t.pwd = "" Then
                    regtask = ts.RootFolder.RegisterTaskDefinition(t.fullname, td, flags, t.userid, vbNullString, TaskLogonType.InteractiveToken, vbNullString)
                Else
                    regtask = ts.RootFolder.RegisterTaskDefinition(t.fullname, td, flags, t.userid, t.pwd, TaskLogonType.Password, vbNullString)
                End If
            End If
            ' Enabled is applied to the `Task` returned by registration, after the definition is
            ' stored.
            regtask.Enabled = t.enabled
            procok = True
            Return "Task " & t.taskname & " " & action & " OK"
            End Using
        Catch ex As Exception
            Return "Error: " & ex.Message
        End Try

    End Function


    ''' <summary>
    ''' Performs the same trigger and action rebuild as `AddUpdateScheduledTask`, but always with
    ''' `TaskCreation.Update`. It treats every `freq` above 2 as monthly and uses the interactive
    ''' token whenever `runwhennotloggedon` is False.
    ''' </summary>
    Friend Function UpdateSchedulerTask_unused(task As Task, t As Sched_Task_Info) As String
        Try
            Dim gw As ExecAction
            Dim tr As Trigger = Nothing
            Dim td As TaskDefinition = task.Definition
            td.RegistrationInfo.Description = t.desc

            ' Applied to the existing task object before the definition is re-registered.
            task.Enabled = t.enabled

            ' triggers
            td.Triggers.Clear()
            Select Case t.freq
                Case 0
                    ' One Run only
                    tr = New TimeTrigger
                    tr.StartBoundary = t.starttime
                    td.Triggers.Add(tr)
                Case 1
                    ' Daily
                    tr = New DailyTrigger(1)
                    tr.StartBoundary = t.starttime
                    td.Triggers.Add(tr)
                Case 2
                    ' Weekly
                    Dim wt As New WeeklyTrigger(t.daysofweek)
                    wt.StartBoundary = t.starttime
                    td.Triggers.Add(wt)
                Case Else
                    ' Monthly
                    Dim mt As MonthlyTrigger
                    If t.lastdayofmonth Then
                        mt = New MonthlyTrigger(32, t.monthsofyear)
                        mt.StartBoundary = t.starttime
                        td.Triggers.Add(mt)
                    Else
                        mt = New MonthlyTrigger(1, t.monthsofyear)
                        mt.DaysOfMonth = t.daysofmonth
                        mt.StartBoundary = t.starttime
                        td.Triggers.Add(mt)
                    End If
            End Select

            ' actions
            td.Actions.Clear()
            gw = New ExecAction
            With gw
                .Path = t.taskaction
                .WorkingDirectory = opt.defdir.value
            End With
            td.Actions.Add(gw)


            ' principals
            Dim ts As New TaskService
            If t.runwhennotloggedon Then
                ts.RootFolder.RegisterTaskDefinition(t.fullname, td, TaskCreation.Update, t.userid, t.pwd, TaskLogonType.Password, vbNullString)
            Else
                ts.RootFolder.RegisterTaskDefinition(t.fullname, td, TaskCreation.Update, t.userid, vbNullString, TaskLogonType.InteractiveToken, vbNullString)
            End If

            Return "Task " & task.Name & "updated OK"

        Catch ex As Exception
            Return "Error updating task " & task.Name & ": " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' An exception ends the loop, and the records gathered so far are returned; a missing folder
    ''' yields an empty collection.
    ''' </summary>
    Function GetScheduledTasks() As Collection
        Dim tasks As New Collection
        Try
            Dim ts As New TaskService
            Dim tf As TaskFolder = ts.GetFolder(opt.ScheduleFolder.value)

            For Each stask As Task In tf.Tasks
                Dim t As New Sched_Task_Info
                With t
                    .taskname = stask.Name
                    .enabled = stask.Enabled
                    .lastrun = stask.LastRunTime
                    .nextrun = stask.NextRunTime
                    .lastrunstatus = TaskResult(stask)
                    .state = TaskStateTostring(stask)
                    .desc = stask.Definition.RegistrationInfo.Description

                    'triggers
                    If stask.Definition.Triggers.Count > 0 Then
                        Dim tt As Trigger
                        ' Only the first trigger is read. A trigger of another type leaves `freq`
                        ' at 0, which `freqD` shows as "One Run only".
                        tt = stask.Definition.Triggers.Item(0)
                        .starttime = tt.StartBoundary
                        Select Case tt.TriggerType

                            Case TaskTriggerType.Time
                                .freq = 0
                            Case TaskTriggerType.Daily
                                .freq = 1
                            Case TaskTriggerType.Weekly
                                .freq = 2
                                Dim wt As WeeklyTrigger = tt
                                .daysofweek = wt.DaysOfWeek
                            Case TaskTriggerType.Monthly
                                .freq = 3
                                Dim mt As MonthlyTrigger = tt
                                .daysofmonth = mt.DaysOfMonth
                                .monthsofyear = mt.MonthsOfYear
                                .lastdayofmonth = mt.RunOnLastDayOfMonth

                        End Select
                    End If

                    .schedulertask = stask
                    .userid = stask.Definition.Principal.UserId
                    ' Mirrors how `AddUpdateScheduledTask` registers, so only password logon reads
                    ' back as run-when-not-logged-on.
                    .runwhennotloggedon = (stask.Definition.Principal.LogonType = TaskLogonType.Password)
                    .startwhenavailable = stask.Definition.Settings.StartWhenAvailable

                End With
                ' The record is added before `taskaction` is set; the collection holds the same
                ' object, so the later assignment still shows.
                tasks.Add(t)

                ' Only the first action's text is kept.
                For Each act As TaskScheduler.Action In stask.Definition.Actions
                    t.taskaction = act.ToString
                    Exit For
                Next
            Next

        Catch ex As Exception
        End Try
        Return tasks
    End Function

    ''' <summary>
    ''' Names are compared lower-cased. The result is Nothing when no name matches, the folder is
    ''' missing, or anything throws.
    ''' </summary>
    Friend Function GetScheduledTask(taskname As String) As Task
        GetScheduledTask = Nothing
        Try
            Dim ts As New TaskService
            Dim tf As TaskFolder = ts.GetFolder(opt.ScheduleFolder.value)
            If Not tf Is Nothing Then
                For Each t As Task In tf.Tasks
                    If t.Name.ToLower = taskname.ToLower Then
                        GetScheduledTask = t
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Function

    Private Function DaysOfWeek_unused(days As Integer) As String
        Return ""
    End Function

    ''' <summary>
    ''' Bits 0 to 30 stand for days 1 to 31. For example, days = 5 sets bits 0 and 2, building
    ''' "1,3," before `remove_last_char` is applied with the comma.
    ''' </summary>
    Private Function DaysOfMonth(days As Long) As String
        Dim d As String = ""
        For i As Integer = 0 To 30
            If (days And CLng(2 ^ i)) <> 0 Then
                d = d & (i + 1).ToString & ","
            End If
        Next
        Const comma As String = ","
        d = remove_last_char(d, comma)
        Return d
    End Function

    ''' <summary>
    ''' A Ready task maps to an empty string so idle tasks show a blank state; states not listed
    ''' give "Unknown".
    ''' </summary>
    Friend Function TaskStateTostring(task As Task) As String

        Select Case task.State

            Case TaskState.Disabled
                Return "Disabled"
            Case TaskState.Queued
                Return "Queued"
            Case TaskState.Ready
                Return ""
            Case TaskState.Running
                Return "Running"
            Case Else
                Return "Unknown"
        End Select
    End Function

    Friend Function TaskResult(task As Task) As String
        ' The hex code is the fallback result, for example 255 gives "0xFF", and it stands when no
        ' table entry matches or an error occurs.
        TaskResult = "0x" & Hex(task.LastTaskResult)
        Try
            If TaskCodes Is Nothing Then
                TaskCodes = LoadTaskCodes()
            End If
            Dim s As twovals
            For Each s In TaskCodes
                ' Each key is parsed as base-16 text; a key that fails to parse throws, which ends
                ' the search and leaves the hex fallback.
                If Convert.ToInt32(s.s1, 16) = task.LastTaskResult Then
                    Return s.s2
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads "code=text" lines from taskcodes.txt in the executable's folder and skips lines
    ''' missing either side. A missing file gives an empty collection, which `TaskResult` then
    ''' caches and never reloads.
    ''' </summary>
    Private Function LoadTaskCodes() As Collection
        Dim c As New Collection
        Try
            Dim logfile As Object = file_dir(System.Windows.Forms.Application.ExecutablePath) & "taskcodes.txt"
            For Each s As String In read_file_lines(CStr(logfile), "", 0)
                Dim s1 As String = ""
                Dim s2 As String = ""
                split_two(s, "=", s1, s2, True)
                If s1 <> "" And s2 <> "" Then
                    c.Add(New twovals(s1, s2))
                End If
            Next
        Catch ex As Exception
        End Try
        Return c
    End Function

    ''' <summary>
    ''' Any failure, such as a missing folder, becomes an error message with `procok` still False.
    ''' </summary>
    Public Function DeleteScheduledTask(taskname As String, ByRef procok As Boolean) As String
        procok = False
        Try
            Using ts As New TaskService
            Dim tf As TaskFolder = ts.GetFolder(opt.ScheduleFolder.value)
            tf.DeleteTask(taskname, True)
            procok = True
            Return "Task " & taskname & " deleted"
            End Using
        Catch ex As Exception
            Return "Error deleting task " & taskname & ": " & ex.Message
        End Try
    End Function

    Friend Function LoadMonths(LongName As Boolean) As Collection
        LoadMonths = New Collection
        Try
            Dim fmt As String
            If LongName Then
                fmt = "MMMM"
            Else
                fmt = "MMM"
            End If
            ' Day and month are both 1, so the string parses to the same date whichever order the
            ' current culture uses; adding 0 to 11 months gives January to December in culture
            ' month names.
            Dim d As Date = Convert.ToDateTime("1/1/2000")
            For i As Integer = 0 To 11
                LoadMonths.Add(d.AddMonths(i).ToString(fmt))
            Next
        Catch ex As Exception
        End Try
    End Function

    Friend Function LoadDaysOfWeek() As Collection
        LoadDaysOfWeek = New Collection
        Try
            Dim d As Date = Convert.ToDateTime("1/1/2000")
            ' 2000-01-01 was a Saturday, so starting at i = 1 lists Sunday through Saturday using
            ' the English enum names.
            For i As Integer = 1 To 7
                LoadDaysOfWeek.Add(d.AddDays(i).DayOfWeek.ToString)
            Next
        Catch ex As Exception
        End Try
    End Function

    Friend Function LoadNextMonth() As Collection
        LoadNextMonth = New Collection
        Try
            ' Today plus the next 30 days, in sortable yyyy-MM-dd form.
            For i As Integer = 0 To 30
                LoadNextMonth.Add(Now.AddDays(i).ToString("yyyy-MM-dd"))
            Next
        Catch ex As Exception
        End Try
    End Function

    Friend Function LoadDaysOfMonth() As Collection
        LoadDaysOfMonth = New Collection
        Try
            For i As Integer = 1 To 31
                LoadDaysOfMonth.Add(i.ToString)
            Next
            ' Placed after 1 to 31, so it is item 32 of this 1-based collection.
            LoadDaysOfMonth.Add("Last day of month")
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Fixed notice text about the Windows Task Scheduler and the authority it needs.
    ''' </summary>
    Friend Function SchedMesssage() As String
        Return "This feature uses the Windows Task Scheduler. To use this, you need to have the appropriate Windows authority."
    End Function
End Class
