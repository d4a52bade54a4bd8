' Stand-in for the Windows Task Scheduler (Microsoft.Win32.TaskScheduler), which can't be had here: the members ModSchedule calls.
' Tasks are registered with their triggers and action, kept as one XML file each in a folder of their own under the
' user's application-data folder ("Task Scheduler"), listed, read back, enabled or disabled and deleted. Nothing runs them.
Namespace Microsoft.Win32.TaskScheduler

    Public Enum TaskCreation
        Create = 2
        Update = 4
    End Enum

    Public Enum TaskLogonType
        None = 0
        Password = 1
        S4U = 2
        InteractiveToken = 3
    End Enum

    Public Enum TaskState
        Unknown = 0
        Disabled = 1
        Queued = 2
        Ready = 3
        Running = 4
    End Enum

    Public Enum TaskTriggerType
        Time = 1
        Daily = 2
        Weekly = 3
        Monthly = 4
    End Enum

    Public MustInherit Class Action
    End Class

    Public Class ExecAction
        Inherits Action

        Public Property Path As String = ""
        Public Property WorkingDirectory As String = ""

        Public Overrides Function ToString() As String
            Return Path
        End Function
    End Class

    Public MustInherit Class Trigger
        Public Property StartBoundary As Date = Date.Now

        Public MustOverride ReadOnly Property TriggerType As TaskTriggerType

        ''' <summary>Whether the trigger fires on this day (at the start boundary's time of day).</summary>
        Friend MustOverride Function FiresOn(day As Date) As Boolean

        ''' <summary>The first firing after a moment, or Date.MinValue when there is none within two years.</summary>
        Friend Function NextAfter(moment As Date) As Date
            Dim day As Date = If(moment > StartBoundary, moment.Date, StartBoundary.Date)
            For i As Integer = 0 To 366 * 2
                Dim at As Date = day.AddDays(i) + StartBoundary.TimeOfDay
                If at >= StartBoundary AndAlso at > moment AndAlso FiresOn(at.Date) Then Return at
            Next
            Return Date.MinValue
        End Function
    End Class

    Public Class TimeTrigger
        Inherits Trigger

        Public Overrides ReadOnly Property TriggerType As TaskTriggerType
            Get
                Return TaskTriggerType.Time
            End Get
        End Property

        Friend Overrides Function FiresOn(day As Date) As Boolean
            Return day = StartBoundary.Date
        End Function
    End Class

    Public Class DailyTrigger
        Inherits Trigger

        Friend ReadOnly DaysInterval As Integer

        Public Sub New(daysInterval As Integer)
            Me.DaysInterval = Math.Max(1, daysInterval)
        End Sub

        Public Overrides ReadOnly Property TriggerType As TaskTriggerType
            Get
                Return TaskTriggerType.Daily
            End Get
        End Property

        Friend Overrides Function FiresOn(day As Date) As Boolean
            Return CInt((day - StartBoundary.Date).TotalDays) Mod DaysInterval = 0
        End Function
    End Class

    ''' <summary>Days of the week as a mask: Sunday 1, Monday 2, Tuesday 4 ... Saturday 64.</summary>
    Public Class WeeklyTrigger
        Inherits Trigger

        Private ReadOnly m_days As Integer

        Public Sub New(daysOfWeek As Integer)
            m_days = daysOfWeek
        End Sub

        Public ReadOnly Property DaysOfWeek As Integer
            Get
                Return m_days
            End Get
        End Property

        Public Overrides ReadOnly Property TriggerType As TaskTriggerType
            Get
                Return TaskTriggerType.Weekly
            End Get
        End Property

        Friend Overrides Function FiresOn(day As Date) As Boolean
            Return (m_days And (1 << CInt(day.DayOfWeek))) <> 0
        End Function
    End Class

    ''' <summary>Months of the year as a mask (January 1, February 2 ... December 2048); day 32 means the last day of the month.</summary>
    Public Class MonthlyTrigger
        Inherits Trigger

        Private ReadOnly m_months As Integer
        Private ReadOnly m_lastDay As Boolean

        Public Sub New(dayOfMonth As Integer, monthsOfYear As Integer)
            m_months = monthsOfYear
            If dayOfMonth >= 32 Then
                m_lastDay = True
                DaysOfMonth = New Integer() {}
            Else
                DaysOfMonth = New Integer() {dayOfMonth}
            End If
        End Sub

        Public Property DaysOfMonth As Integer()

        Public ReadOnly Property MonthsOfYear As Integer
            Get
                Return m_months
            End Get
        End Property

        Public ReadOnly Property RunOnLastDayOfMonth As Boolean
            Get
                Return m_lastDay
            End Get
        End Property

        Public Overrides ReadOnly Property TriggerType As TaskTriggerType
            Get
                Return TaskTriggerType.Monthly
            End Get
        End Property

        Friend Overrides Function FiresOn(day As Date) As Boolean
            If (m_months And (1 << (day.Month - 1))) = 0 Then Return False
            If m_lastDay AndAlso day.Day = Date.DaysInMonth(day.Year, day.Month) Then Return True
            Return DaysOfMonth IsNot Nothing AndAlso Array.IndexOf(DaysOfMonth, day.Day) >= 0
        End Function
    End Class

    Public Class TaskDefinition_Actions
        Implements IEnumerable(Of Action)

        Private ReadOnly m_list As New List(Of Action)

        Public Sub Add(action As ExecAction)
            m_list.Add(action)
        End Sub

        Public Sub Clear()
            m_list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Action) Implements IEnumerable(Of Action).GetEnumerator
            Return m_list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class TaskDefinition_Principal
        Public Property UserId As String = ""
        Public Property LogonType As TaskLogonType = TaskLogonType.InteractiveToken
    End Class

    Public Class TaskDefinition_RegistrationInfo
        Public Property Description As String = ""
    End Class

    Public Class TaskDefinition_Settings
        Public Property StartWhenAvailable As Boolean
    End Class

    Public Class TaskDefinition_Triggers
        Private ReadOnly m_list As New List(Of Trigger)

        Public Sub Add(trigger As Object)
            m_list.Add(CType(trigger, Trigger))
        End Sub

        Public Sub Clear()
            m_list.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Public Function Item(index As Integer) As Trigger
            Return m_list(index)
        End Function

        Friend ReadOnly Property All As List(Of Trigger)
            Get
                Return m_list
            End Get
        End Property
    End Class

    Public Class TaskDefinition
        Public ReadOnly Property Actions As New TaskDefinition_Actions
        Public ReadOnly Property Principal As New TaskDefinition_Principal
        Public ReadOnly Property RegistrationInfo As New TaskDefinition_RegistrationInfo
        Public ReadOnly Property Settings As New TaskDefinition_Settings
        Public ReadOnly Property Triggers As New TaskDefinition_Triggers
    End Class

    ''' <summary>A registered task: its definition as stored in its file.</summary>
    Public Class Task
        Private ReadOnly m_file As String
        Private ReadOnly m_name As String
        Private ReadOnly m_def As TaskDefinition
        Private m_enabled As Boolean

        Friend Sub New(file As String, name As String, def As TaskDefinition, enabled As Boolean)
            m_file = file
            m_name = name
            m_def = def
            m_enabled = enabled
        End Sub

        Public ReadOnly Property Definition As TaskDefinition
            Get
                Return m_def
            End Get
        End Property

        Public Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
            Set(value As Boolean)
                m_enabled = value
                TaskStore.Write(m_file, m_name, m_def, m_enabled)
            End Set
        End Property

        ''' <summary>Never: nothing runs the tasks here.</summary>
        Public ReadOnly Property LastRunTime As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        ''' <summary>0x41303: the task has not yet run.</summary>
        Public ReadOnly Property LastTaskResult As Integer
            Get
                Return &H41303
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property NextRunTime As Date
            Get
                If Not m_enabled Then Return Date.MinValue
                Dim best As Date = Date.MinValue
                For Each t As Trigger In m_def.Triggers.All
                    Dim n As Date = t.NextAfter(Date.Now)
                    If n <> Date.MinValue AndAlso (best = Date.MinValue OrElse n < best) Then best = n
                Next
                Return best
            End Get
        End Property

        Public ReadOnly Property State As TaskState
            Get
                ' Only Ready or Disabled comes back here, because nothing runs a task. The library
                ' also reports Running or Queued while an instance of the task is running or
                ' waiting to run.
                Return If(m_enabled, TaskState.Ready, TaskState.Disabled)
            End Get
        End Property
    End Class

    Public Class TaskFolder_Tasks
        Implements IEnumerable(Of Task)

        Private ReadOnly m_dir As String

        Friend Sub New(dir As String)
            m_dir = dir
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Task) Implements IEnumerable(Of Task).GetEnumerator
            Dim l As New List(Of Task)
            If IO.Directory.Exists(m_dir) Then
                For Each f As String In IO.Directory.GetFiles(m_dir, "*.xml").OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                    l.Add(TaskStore.Read(f))
                Next
            End If
            Return l.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A folder of tasks: a directory below the store's root.</summary>
    Public Class TaskFolder
        Private ReadOnly m_path As String

        Friend Sub New(path As String)
            m_path = TaskStore.Clean(path)
        End Sub

        Public Sub DeleteTask(name As String, exceptionOnNotExists As Boolean)
            Dim f As String = TaskStore.FileOf(m_path, name)
            If IO.File.Exists(f) Then
                IO.File.Delete(f)
            ElseIf exceptionOnNotExists Then
                Throw New IO.FileNotFoundException("The task " & name & " does not exist", name)
            End If
        End Sub

        Public ReadOnly Property Tasks As TaskFolder_Tasks
            Get
                Return New TaskFolder_Tasks(TaskStore.DirOf(m_path))
            End Get
        End Property

        ''' <summary>Registers a definition under a path (folders separated by "\") below this folder.</summary>
        Public Function RegisterTaskDefinition(path As String, definition As TaskDefinition, createType As TaskCreation, userId As String,
                                               password As String, logonType As Object, sddl As String) As Task
            Dim full As String = TaskStore.Clean(m_path & "\" & path)
            Dim cut As Integer = full.LastIndexOf("\"c)
            Dim folder As String = If(cut < 0, "", full.Substring(0, cut))
            Dim name As String = full.Substring(cut + 1)
            If name = "" Then Throw New ArgumentException("A task needs a name")
            Dim f As String = TaskStore.FileOf(folder, name)
            Dim exists As Boolean = IO.File.Exists(f)
            Dim enabled As Boolean = True
            If exists Then
                If (createType And TaskCreation.Update) = 0 Then Throw New InvalidOperationException("The task " & name & " already exists")
                enabled = TaskStore.Read(f).Enabled
            ElseIf (createType And TaskCreation.Create) = 0 Then
                Throw New IO.FileNotFoundException("The task " & name & " does not exist", name)
            End If
            ' The sddl argument is ignored here. The library hands it to the Task Scheduler
            ' service, which sets it as the task's security descriptor.
            definition.Principal.UserId = If(userId, "")
            If logonType IsNot Nothing Then definition.Principal.LogonType = CType(logonType, TaskLogonType)
            ' the password is not kept: nothing here logs on to run the task
            TaskStore.Write(f, name, definition, enabled)
            Return TaskStore.Read(f)
        End Function
    End Class

    Public Class TaskService
        Implements IDisposable

        ''' <summary>Holds nothing to release: the tasks are files.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function GetFolder(path As String) As TaskFolder
            ' This stub gives a folder for any path, even one with no directory behind it. The
            ' library's GetFolder gives Nothing for a folder the service does not recognise.
            Return New TaskFolder(path)
        End Function

        Public Function NewTask() As TaskDefinition
            Return New TaskDefinition()
        End Function

        Public ReadOnly Property RootFolder As TaskFolder
            Get
                Return New TaskFolder("")
            End Get
        End Property
    End Class

    ''' <summary>The task files: one XML file per task, in a directory per task folder.</summary>
    Friend NotInheritable Class TaskStore
        Friend Shared ReadOnly Property Root As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Task Scheduler")
            End Get
        End Property

        Friend Shared Function Clean(path As String) As String
            Return String.Join("\", (If(path, "")).Split("\"c, "/"c).Where(Function(p) p <> ""))
        End Function

        Friend Shared Function DirOf(folder As String) As String
            Dim d As String = Root
            For Each part As String In Clean(folder).Split("\"c).Where(Function(p) p <> "")
                d = IO.Path.Combine(d, Uri.EscapeDataString(part))
            Next
            Return d
        End Function

        Friend Shared Function FileOf(folder As String, name As String) As String
            Return IO.Path.Combine(DirOf(folder), Uri.EscapeDataString(name.ToLowerInvariant()) & ".xml")
        End Function

        Private Shared Function D(v As Date) As String
            Return v.ToString("s", Globalization.CultureInfo.InvariantCulture)
        End Function

        Friend Shared Sub Write(file As String, name As String, def As TaskDefinition, enabled As Boolean)
            Dim doc As New Xml.XmlDocument()
            Dim t = doc.AppendChild(doc.CreateElement("Task"))
            Dim add = Function(parent As Xml.XmlNode, tag As String, value As String) As Xml.XmlElement
                          Dim e = doc.CreateElement(tag)
                          e.InnerText = value
                          parent.AppendChild(e)
                          Return e
                      End Function
            add(t, "Name", name)
            add(t, "Enabled", If(enabled, "true", "false"))
            add(t, "Description", def.RegistrationInfo.Description)
            add(t, "StartWhenAvailable", If(def.Settings.StartWhenAvailable, "true", "false"))
            add(t, "UserId", def.Principal.UserId)
            add(t, "LogonType", CInt(def.Principal.LogonType).ToString())
            Dim trs = t.AppendChild(doc.CreateElement("Triggers"))
            For Each tr As Trigger In def.Triggers.All
                Dim e = doc.CreateElement(tr.TriggerType.ToString())
                trs.AppendChild(e)
                e.SetAttribute("Start", D(tr.StartBoundary))
                Select Case tr.TriggerType
                    Case TaskTriggerType.Daily
                        e.SetAttribute("Interval", CType(tr, DailyTrigger).DaysInterval.ToString())
                    Case TaskTriggerType.Weekly
                        e.SetAttribute("Days", CType(tr, WeeklyTrigger).DaysOfWeek.ToString())
                    Case TaskTriggerType.Monthly
                        Dim m = CType(tr, MonthlyTrigger)
                        e.SetAttribute("Months", m.MonthsOfYear.ToString())
                        e.SetAttribute("LastDay", If(m.RunOnLastDayOfMonth, "true", "false"))
                        e.SetAttribute("Days", String.Join(",", If(m.DaysOfMonth, New Integer() {})))
                End Select
            Next
            Dim acts = t.AppendChild(doc.CreateElement("Actions"))
            For Each a As Action In def.Actions
                Dim x = TryCast(a, ExecAction)
                If x Is Nothing Then Continue For
                Dim e = doc.CreateElement("Exec")
                acts.AppendChild(e)
                e.SetAttribute("Path", x.Path)
                e.SetAttribute("WorkingDirectory", x.WorkingDirectory)
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            doc.Save(file)
        End Sub

        Friend Shared Function Read(file As String) As Task
            Dim doc As New Xml.XmlDocument()
            doc.Load(file)
            Dim t = doc.DocumentElement
            Dim txt = Function(tag As String) As String
                          Dim n = t.SelectSingleNode(tag)
                          Return If(n Is Nothing, "", n.InnerText)
                      End Function
            Dim def As New TaskDefinition()
            def.RegistrationInfo.Description = txt("Description")
            def.Settings.StartWhenAvailable = (txt("StartWhenAvailable") = "true")
            def.Principal.UserId = txt("UserId")
            If txt("LogonType") <> "" Then def.Principal.LogonType = CType(CInt(txt("LogonType")), TaskLogonType)
            For Each e As Xml.XmlElement In t.SelectNodes("Triggers/*")
                Dim tr As Trigger
                Select Case e.Name
                    Case "Daily" : tr = New DailyTrigger(CInt(e.GetAttribute("Interval")))
                    Case "Weekly" : tr = New WeeklyTrigger(CInt(e.GetAttribute("Days")))
                    Case "Monthly"
                        Dim m As New MonthlyTrigger(If(e.GetAttribute("LastDay") = "true", 32, 1), CInt(e.GetAttribute("Months")))
                        m.DaysOfMonth = e.GetAttribute("Days").Split(","c).Where(Function(s) s <> "").Select(Function(s) CInt(s)).ToArray()
                        tr = m
                    Case Else : tr = New TimeTrigger()
                End Select
                tr.StartBoundary = Date.Parse(e.GetAttribute("Start"), Globalization.CultureInfo.InvariantCulture)
                def.Triggers.Add(tr)
            Next
            For Each e As Xml.XmlElement In t.SelectNodes("Actions/Exec")
                def.Actions.Add(New ExecAction With {.Path = e.GetAttribute("Path"), .WorkingDirectory = e.GetAttribute("WorkingDirectory")})
            Next
            Return New Task(file, txt("Name"), def, txt("Enabled") = "true")
        End Function
    End Class

End Namespace
