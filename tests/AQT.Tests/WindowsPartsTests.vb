''' <summary>
''' The program's calls into Windows parts, run as the program runs them: a job scheduled through
''' ModSchedule and the DoEvents wrapper, whose kernel32 Sleep is mapped to this machine's
''' counterpart in the program's .config.
''' </summary>
Public Class WindowsPartsTests

    ''' <summary>
    ''' Runs the program's scheduling class ModSchedule and Module1.DoEvents through OnUi after
    ''' StartProgram. The scheduling test first deletes any task left under the same name, then
    ''' checks the messages from adding and deleting, the fields the listing reads back, and that
    ''' the task is gone.
    ''' </summary>
    <Fact>
    Public Sub ScheduledJobIsListedAndDeletedAgain()
        StartProgram()
        Dim r = OnUi(Function()
                         Dim ms As New AQT.ModSchedule
                         Dim ok As Boolean
                         ' The result and ok of this first delete are ignored, since no task may
                         ' exist yet.
                         ms.DeleteScheduledTask("twin_nightly", ok)
                         Dim t As New AQT.Sched_Task_Info With {
                             .taskname = "twin_nightly", .taskaction = "/jobs/twin_nightly.bat", .desc = "nightly load",
                             .enabled = True, .freq = 1, .starttime = New Date(2030, 1, 2, 3, 4, 0), .userid = "", .pwd = ""}
                         Dim added = ms.AddUpdateScheduledTask(Nothing, t, ok)
                         Dim listed = ms.GetScheduledTasks().Cast(Of AQT.Sched_Task_Info).FirstOrDefault(Function(x) x.taskname = "twin_nightly")
                         Dim deleted = ms.DeleteScheduledTask("twin_nightly", ok)
                         Dim left = ms.GetScheduledTasks().Cast(Of AQT.Sched_Task_Info).Any(Function(x) x.taskname = "twin_nightly")
                         Return New With {added, listed, deleted, ok, left}
                     End Function)
        Assert.Equal("Task twin_nightly added OK", r.added)
        Assert.NotNull(r.listed)
        Assert.Equal("/jobs/twin_nightly.bat", r.listed.taskaction)
        ' A freq of 1 is expected to be listed with freqD "Daily".
        Assert.Equal("Daily", r.listed.freqD)
        Assert.Equal(New Date(2030, 1, 2, 3, 4, 0), r.listed.starttime)
        Assert.True(r.listed.enabled)
        Assert.Equal("Task twin_nightly deleted", r.deleted)
        Assert.True(r.ok)
        Assert.False(r.left)
    End Sub

    <Fact>
    Public Sub DoEventsWrapperSleepsThroughItsMappedLibrary()
        StartProgram()
        Dim watch = Stopwatch.StartNew()
        OnUi(Sub() AQT.Module1.DoEvents())
        ' The bound only catches a hang or a very long sleep; any call under five seconds passes.
        Assert.True(watch.ElapsedMilliseconds < 5000)
    End Sub

End Class
