''' <summary>
''' Saved passwords, paths from the file dialogs in this machine's "/" form (the
''' Load all Tables in Schema folder listing), the program's file name as the batch jobs name
''' it (Manage Batch Jobs) and the copy command (Copy SQL in the query builder), on MariaDB tables
''' of their own (prefix pp_).
''' </summary>
Public Class PasswordsPathsTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Mdi As AQT.dbamdi
        Get
            Return AQT.My.MyProject.Forms.dbamdi
        End Get
    End Property

    ''' <summary>
    ''' Closes the explorers that ProgramHost shares (it connects them again when a test asks), so
    ''' that a test can make its own connections within the evaluation's two.
    ''' </summary>
    Private Shared Sub FreeConnections()
        Unlock()
        Dim hosted = CType(GetType(ProgramHost).GetField("explorers", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Dictionary(Of String, AQT.dbatab))
        SyncLock hosted
            OnUi(Sub()
                     For Each ex In hosted.Values
                         ex.Close()
                     Next
                 End Sub)
            hosted.Clear()
        End SyncLock
        Disconnect()
        Pump()
    End Sub

    ''' <summary>
    ''' Disconnects every database left connected (a restored session connects the databases of
    ''' other windows too), as the disconnect command does, and shows the connect dialog as the
    ''' start leaves it.
    ''' </summary>
    Private Shared Sub Disconnect()
        OnUi(Sub()
                 For Each db In AQT.Module1.Databases.Databases.Cast(Of AQT.AQTDatabase).ToList()
                     Dim d As AQT.AQTDatabase = Nothing, n As AQT.AQTDatabase = Nothing
                     AQT.Module2.interpret_aqtcomm("--aqt disconnect,dbs=" & db.dsn_name, d, n)
                 Next
                 Mdi.database_connect(Nothing, False, True)
             End Sub)
    End Sub

    Private Shared Function WaitForForm(Of T As Form)() As T
        For i = 1 To 100
            Threading.Thread.Sleep(200)
            Dim f = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If f IsNot Nothing Then Return f
        Next
        Assert.True(False, GetType(T).Name & " did not open: " & String.Join(" / ", Messages))
        Return Nothing
    End Function

    ''' <summary>Runs SQL statements on the explorer's database and gives the rows of the last one, values joined by "|".</summary>
    Private Shared Function Sql(ByVal ex As AQT.dbatab, ParamArray stmts As String()) As String()
        Return OnUi(Function()
                        Dim r As New List(Of String)
                        For Each s In stmts
                            Dim q = ex.db.dbobj.CreateQuery(-1)
                            Assert.True(q.ExecDirect(s) <= 1, s & ": " & q.GetError)
                            Dim vals() As String = Nothing
                            If s.StartsWith("SELECT") Then
                                Do While q.FetchOne(vals, 0) = 0
                                    r.Add(String.Join("|", vals.Skip(1)))
                                Loop
                            End If
                            q.CloseQuery("test")
                        Next
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>The MariaDB explorer with table (label, amount; a 10, b 20, c 35) made and current in its Tables list, the list whose refresh renews the program's table list.</summary>
    Private Shared Function ExplorerOn(ByVal table As String) As AQT.dbatab
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP TABLE IF EXISTS " & table, "CREATE TABLE " & table & " (label VARCHAR(10), amount INTEGER)",
            "INSERT INTO " & table & " VALUES ('a', 10), ('b', 20), ('c', 35)")
        OnUi(Sub()
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables")
                 ex.tv.SelectedNode = types
                 ex.tv.SelectedNode = If(types.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "(noschema)" Or n.Text = SampleDb), types)
                 ex.GetType().GetMethod("menrefm_Click", Flags).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim g = ex.getxgtab
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = table)
             End Sub)
        Pump()
        Return ex
    End Function

    ''' <summary>The connect dialog as the main window shows it, with the data source or recent entry named dbs signed on.</summary>
    Private Shared Function SignOn(ByVal recent As Boolean) As AQT.dbatab
        OnUi(Sub() Mdi.database_connect(Nothing, False, True))
        Dim dlg = WaitForForm(Of AQT.dbaconnect2)()
        Dim ex = OnUi(Function()
                          Mdi.newtab = Nothing
                          If recent Then
                              dlg.lvrecent.Items.Cast(Of ListViewItem).First(Function(i) i.Text.Contains("AQTMariaDB")).Selected = True
                          Else
                              dlg.lvwall.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "AQTMariaDB").Selected = True
                              dlg.txtuser.Text = "aqt"
                              dlg.txtpwd.Text = "aqt"
                              dlg.chkrpass.Checked = True
                          End If
                          dlg.btnsignon.PerformClick()
                          Return Mdi.newtab
                      End Function)
        Pump()
        Return ex
    End Function

    <Fact>
    Public Sub SavePwd_connect_shows_no_error_and_the_recent_connection_reconnects_with_it()
        FreeConnections()
        Dim before = Messages.Count
        Try
            Dim first = SignOn(False)
            Assert.True(first IsNot Nothing, String.Join(" / ", Messages.Skip(before)))
            OnUi(Sub() first.Close())
            Pump()
            Dim again = SignOn(True)
            Assert.True(again IsNot Nothing, String.Join(" / ", Messages.Skip(before)))
            Assert.Equal({"1"}, Sql(again, "SELECT 1"))
            OnUi(Sub() again.Close())
            Assert.Empty(Messages.Skip(before).Where(Function(m) Not m.Contains("Could not find database config file")))
        Finally
            Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub Session_saved_with_an_explorer_reopens_it_connected()
        FreeConnections()
        OnUi(Sub()
                 For Each f In Mdi.MdiChildren
                     f.Close()   ' windows other tests left: the session is to hold the explorer alone
                 Next
             End Sub)
        Try
            Dim ex = SignOn(False)
            Assert.NotNull(ex)
            Dim opened = OnUi(Function()
                                  AQT.Module1.sess.SaveSession("pp_sess", "explorer", False, New ToolStripStatusLabel)
                                  ex.Close()
                                  Application.DoEvents()
                                  Dim before = Mdi.MdiChildren.ToList()
                                  AQT.Module1.sess.OpenSavedSession("pp_sess", Nothing, New ToolStripStatusLabel, False)
                                  Return Mdi.MdiChildren.Where(Function(f) Not before.Contains(f)).ToList()
                              End Function)
            Try
                Dim explorer = opened.OfType(Of AQT.dbatab).Single(Function(f) f.db IsNot Nothing AndAlso f.db.dbobj IsNot Nothing)
                Assert.Equal({"1"}, Sql(explorer, "SELECT 1"))
            Finally
                OnUi(Sub()
                         For Each f In opened
                             f.Close()   ' the session's windows, the explorer's connection with them
                         Next
                     End Sub)
            End Try
        Finally
            Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub Chart_saved_and_opened_through_the_file_dialog_with_a_slash_path()
        Dim ex = ExplorerOn("pp_chart")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "pp_chart_" & Guid.NewGuid.ToString("N") & ".xcf")
        Dim before = Messages.Count
        Dim chart = OnUi(Function()
                             ex.GetType().GetMethod("menchart_Click", Flags).Invoke(ex, {Nothing, EventArgs.Empty})
                             Return Mdi.MdiChildren.OfType(Of AQT.dbachart).Last()
                         End Function)
        Pump()
        Try
            OnUi(Sub()
                     chart.lstdata.SetItemChecked(chart.lstdata.Items.IndexOf("amount"), True)
                     chart.lstlabels.SelectedItem = "label"
                     chart.comchart.PerformClick()
                 End Sub)
            WithFileDialog(True, file, Sub() chart.mensave.PerformClick())
            Assert.True(IO.File.Exists(file), "no chart file: " & String.Join(" / ", Messages.Skip(before)))
            OnUi(Sub() chart.xc.Charts(0).Series.Clear())
            WithFileDialog(False, file, Sub() chart.menopenchart.PerformClick())
            Dim values = OnUi(Function() String.Join(",", chart.xc.Charts(0).Series(0).Values.Cast(Of Object).Select(Function(v) CStr(CDbl(v)))))
            Assert.Equal("10,20,35", values)
            Assert.Empty(Messages.Skip(before))
        Finally
            OnUi(Sub() chart.Close())
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ExportAllTablesInSchema_to_a_slash_folder_writes_every_table()
        Sql(Connect("AQTMariaDB"), "DROP TABLE IF EXISTS pp_xb", "CREATE TABLE pp_xb (name VARCHAR(10))", "INSERT INTO pp_xb VALUES ('x')")
        Dim ex = ExplorerOn("pp_xa")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "pp_xall_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            OnUi(Sub() ex.GetType().GetMethod("menexportall_Click", Flags).Invoke(ex, {Nothing, EventArgs.Empty}))
            Dim dialog = WaitForForm(Of AQT.dbaoutput)()
            Pump()
            Dim status = OnUi(Function()
                                  dialog.txtfilter.Text = "pp_x"
                                  dialog.btnselall.PerformClick()
                                  dialog.nodeclick("del")
                                  dialog.cmbfile.Text = dir & "/<table>.csv"
                                  dialog.comrun.PerformClick()
                                  Dim st = dialog.statmsg.Text
                                  dialog.Close()
                                  Return st
                              End Function)
            Assert.StartsWith("Completed after processing 2 tables. All tables exported successfully", status)
            Assert.Equal("name" & vbLf & """x""" & vbLf, IO.File.ReadAllText(dir & "/pp_xb.csv").Replace(vbCr, ""))
            Assert.StartsWith("label,amount" & vbLf & """a"",10", IO.File.ReadAllText(dir & "/pp_xa.csv").Replace(vbCr, ""))
            ' an export script's file= with a rooted path is written there, not under the Exports folder
            OnUi(Sub()
                     Dim stmts As New Collection From {"--aqt export,file=" & dir & "/script.csv,type=csv,prompt=no", "SELECT name FROM pp_xb"}
                     Dim result = "", ok As Boolean
                     AQT.Module1.do_sql_mult(ex.db, stmts, result, ok, "", True, False, False, "", True, 1, False, "", New AQT.AQTQueryReq, Nothing, Nothing, "S")
                     Assert.True(ok, result)
                 End Sub)
            Assert.True(IO.File.Exists(dir & "/script.csv"), "the script's export file is not at its path")
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub LoadAllTablesInSchema_from_a_folder_loads_each_file_into_its_table()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP TABLE IF EXISTS pp_la", "DROP TABLE IF EXISTS pp_lb", "CREATE TABLE pp_la (id INTEGER)", "CREATE TABLE pp_lb (name VARCHAR(10))")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "pp_load_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(dir & "/pp_la.csv", "id" & vbLf & "1" & vbLf & "2" & vbLf)
        IO.File.WriteAllText(dir & "/pp_lb.csv", "name" & vbLf & "x" & vbLf)
        Try
            Dim res = OnUi(Function()
                               Dim db As AQT.AQTDatabase = ex.db, newdb As AQT.AQTDatabase = Nothing
                               Dim r As String = ""
                               Return AQT.Module2.interpret_aqtcomm("--aqt loadmult,dbs=" & ex.db.name & ",source_type=F,dir=" & dir & ",filetype=csv,filter=pp_l,createmode=yes,showrpt=0", db, newdb, r) & r
                           End Function)
            Assert.True({"1", "2"}.SequenceEqual(Sql(ex, "SELECT id FROM pp_la ORDER BY id")), res)
            Assert.True({"x"}.SequenceEqual(Sql(ex, "SELECT name FROM pp_lb")), res)
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ManageBatchJobs_shows_a_new_jobs_sql_file()
        Unlock()
        Dim jobdir = OnUi(Function() AQT.Module1.opt.job_directory.value)
        Dim bat As String = ""
        Dim saved = OnUi(Function() AQT.Modbatch.SaveJob(jobdir, "pp_job", "paths job", "SELECT 1", bat, jobdir & "\pp_job.sql", "", New Collection, ""))
        Assert.Equal("", saved)
        ' the job as the program writes it names its own file; in this test process the running file is the test assembly
        Dim unixBat = bat.Replace("\", "/")
        IO.File.WriteAllText(unixBat, IO.File.ReadAllText(unixBat).Replace(Application.ExecutablePath, GetType(AQT.dbajobs).Assembly.Location))
        Dim shown = OnUi(Function()
                             Dim jobs = AQT.My.MyProject.Forms.dbajobs
                             jobs.Show()
                             jobs.menref.PerformClick()   ' View > Refresh, for a window that another job left open
                             Dim row = jobs.xgJobs.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value) = "pp_job")
                             Dim s = If(row Is Nothing, "no row in " & jobdir & ": " & String.Join(",", jobs.xgJobs.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value))) & " / " & String.Join(" / ", Messages), CStr(row.Cells(2).Value))
                             jobs.Close()
                             Return s
                         End Function)
        Assert.True(shown = "pp_job", shown)
    End Sub

    <Fact>
    Public Sub QueryBuilder_CopySQL_puts_the_sql_on_the_clipboard()
        Dim ex = ExplorerOn("pp_copy")
        Dim before = Messages.Count
        Dim copied = OnUi(Function()
                              ex.menqueryb.PerformClick()
                              Dim gui = Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                              gui.mencopyc.PerformClick()
                              Dim r = New With {.Sql = gui.ec.Text, .Clip = Clipboard.GetText()}
                              gui.Close()
                              Return r
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Contains("pp_copy", copied.Sql)
        Assert.Equal(copied.Sql, copied.Clip)
    End Sub

End Class
