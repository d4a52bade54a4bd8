''' <summary>
''' Starts the program once per test run as a user starts it: dbamdi as the main form on a UI
''' thread of its own, with its whole start-up in Load. The dialogs that start-up shows are
''' answered as a new user answers them (Accept on the licence agreement, OK on the evaluation
''' screen and on message boxes, whose texts are kept in Messages). Test code runs on that thread
''' through OnUi. Tests begin behind the component licence check: Unlock sets the private field
''' registered of the program's own aqtdbenv instance, after start-up created it.
''' </summary>
Friend Module ProgramHost

    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The sample database that the data sources name (MariaDB's schema of the same name).</summary>
    Public ReadOnly SampleDb As String = If(Environment.GetEnvironmentVariable("AQT_SAMPLEDB"), "aqtsample")
    Private uiThread As Threading.Thread
    Private ReadOnly started As New Threading.ManualResetEvent(False)
    Private mainForm As Form

    Public ReadOnly Property MdiForm As Form
        Get
            StartProgram()
            Return mainForm
        End Get
    End Property

    Public Sub StartProgram()
        SyncLock Messages
            If uiThread Is Nothing Then
                uiThread = New Threading.Thread(AddressOf UiMain)
                uiThread.SetApartmentState(Threading.ApartmentState.STA)
                uiThread.IsBackground = True
                uiThread.Start()
            End If
        End SyncLock
        Assert.True(started.WaitOne(180000), "the program did not finish its start-up")
    End Sub

    Private Sub UiMain()
        Dim answer As New Timer With {.Interval = 250}
        AddHandler answer.Tick, AddressOf AnswerDialogs
        answer.Start()
        mainForm = AQT.My.MyProject.Forms.dbamdi
        AddHandler mainForm.Shown, Sub() started.Set()
        Application.Run(mainForm)
    End Sub

    ''' <summary>Clicks the button a new user clicks on each dialog that is open.</summary>
    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Select Case f.GetType().Name
                Case "dbalic" : Click(f, "Command1")
                Case "dbaabout2" : If f.Modal Then Click(f, "btnok")
                Case "MessageBoxForm"
                    SyncLock Messages
                        Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Messages.Add(f.Text & ": " & CStr(text?.GetValue(f)))
                    End SyncLock
                    f.Close()
            End Select
        Next
    End Sub

    Private Sub Click(f As Form, button As String)
        Dim b = TryCast(f.Controls.Find(button, True).FirstOrDefault(), Button)
        If b IsNot Nothing Then b.PerformClick()
    End Sub

    ''' <summary>Runs work on the program's UI thread and gives back its result.</summary>
    ''' <summary>Runs a handler that shows the program's save or open file dialog and answers it with path, as a user types it and clicks Save/Open.</summary>
    Public Sub WithFileDialog(save As Boolean, path As String, work As Action)
        Dim dlg = OnUi(Function() If(save, CType(AQT.My.MyProject.Forms.dbamdi.dlgSave, FileDialog), AQT.My.MyProject.Forms.dbamdi.dlgOpen))
        MdiForm.BeginInvoke(work)
        Dim answered = False
        For i = 1 To 100
            Threading.Thread.Sleep(200)
            answered = OnUi(Function()
                                Dim f = TryCast(GetType(CommonDialog).GetField("form", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), Form)
                                If f Is Nothing OrElse Not f.Visible Then Return False
                                CType(GetType(FileDialog).GetField("fileNameComboBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), ComboBox).Text = path
                                CType(GetType(FileDialog).GetField("openSaveButton", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                                Return True
                            End Function)
            If answered Then Exit For
        Next
        Assert.True(answered, "no file dialog came up")
        Pump(1000)
    End Sub

    Public Function OnUi(Of T)(work As Func(Of T)) As T
        Return CType(MdiForm.Invoke(work), T)
    End Function

    Public Sub OnUi(work As Action)
        MdiForm.Invoke(work)
    End Sub

    ''' <summary>Lets the UI thread handle its pending messages (timers, layout, dialogs).</summary>
    Public Sub Pump(Optional ms As Integer = 300)
        Threading.Thread.Sleep(ms)
        OnUi(Sub() Application.DoEvents())
    End Sub

    ''' <summary>Sets the component licence of the program's own aqtdbenv, as the guide's tests do.</summary>
    Public Sub Unlock()
        StartProgram()
        OnUi(Sub() GetType(aqtdbinterface.aqtdbenv).GetField("registered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(AQT.Module1.dbenv, True))
    End Sub

    Private ReadOnly explorers As New Dictionary(Of String, AQT.dbatab)

    ''' <summary>
    ''' Connects through the program's own do_connect, as the connect dialog does, and gives the
    ''' explorer window that it opens. The evaluation allows two open databases, so each data
    ''' source is connected once per run and its window shared by the tests.
    ''' </summary>
    Public Function Connect(dsn As String) As AQT.dbatab
        Unlock()
        SyncLock explorers
            If explorers.ContainsKey(dsn) AndAlso explorers(dsn).IsDisposed Then explorers.Remove(dsn)
            If Not explorers.ContainsKey(dsn) Then
                ' Databases that other tests left signed on (scripts, sessions, the connect dialog) are
                ' disconnected first, as the disconnect command does: the evaluation allows two.
                OnUi(Sub()
                         For Each db In AQT.Module1.Databases.Databases.Cast(Of AQT.AQTDatabase).ToList()
                             If Not explorers.Values.Any(Function(e) e.db Is db) Then
                                 db.dbobj.Disconnect()
                                 AQT.Module1.Databases.Databases.Remove(db.key)
                             End If
                         Next
                     End Sub)
                explorers(dsn) = OnUi(Function()
                                          Dim dbs = dsn, uid = "aqt", pwd = "aqt", database = ""
                                          Dim prompt As Integer = 0
                                          Assert.Equal("", AQT.Module1.do_connect("DSN=" & dsn & ";UID=aqt;PWD=aqt;", dbs, uid, pwd, database, prompt, Nothing))
                                          Return AQT.My.MyProject.Forms.dbamdi.newtab
                                      End Function)
            End If
            Return explorers(dsn)
        End SyncLock
    End Function

    ''' <summary>On the UI thread: True when no form's Load is running. A form is Visible while its Load runs, and a Load that pumps messages (DoEvents) would let a test's call in half way.</summary>
    Friend Function NotInLoad() As Boolean
        Return Not New Diagnostics.StackTrace().GetFrames().Any(Function(fr) fr.GetMethod().Name = "OnLoad" AndAlso GetType(Form).IsAssignableFrom(fr.GetMethod().DeclaringType))
    End Function

End Module
