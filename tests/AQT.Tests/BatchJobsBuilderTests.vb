''' <summary>
''' Tools > Manage Batch Jobs on a new install and its Delete Job, and the query builder's
''' WITH column list renamed, on MariaDB tables of their own (prefix bjb_).
''' </summary>
Public Class BatchJobsBuilderTests
    Inherits AdminHost

    ''' <summary>Opens Tools > Manage Batch Jobs of the explorer and gives the job names it lists.</summary>
    Private Shared Function OpenJobs(ByVal ex As AQT.dbatab) As String()
        Return OnUi(Function()
                        ex.menbatch.PerformClick()
                        Dim jobs = AQT.My.MyProject.Forms.dbajobs
                        jobs.menref.PerformClick()   ' View > Refresh, for a window that another test left open
                        Return jobs.xgJobs.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                    End Function)
    End Function

    <Fact>
    Public Sub ManageBatchJobs_opens_empty_before_any_job_exists()
        Dim ex = Connect("AQTMariaDB")
        Dim dir = OnUi(Function() AQT.Module1.opt.job_directory.value).Replace("\", "/")
        ' a new install has no batch folder yet: one that other tests made is put aside meanwhile
        Dim aside = dir & "_bjb_aside"
        If IO.Directory.Exists(dir) Then IO.Directory.Move(dir, aside)
        Try
            Dim listed As String() = Nothing
            Dim errors = ErrorsOf(Sub()
                                      listed = OpenJobs(ex)
                                      OnUi(Sub() AQT.My.MyProject.Forms.dbajobs.Close())
                                  End Sub)
            Assert.Empty(errors)
            Assert.Empty(listed)
        Finally
            If IO.Directory.Exists(aside) Then
                If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
                IO.Directory.Move(aside, dir)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub ManageBatchJobs_DeleteJob_removes_the_bat_and_sql_files()
        Dim ex = Connect("AQTMariaDB")
        Dim jobdir = OnUi(Function() AQT.Module1.opt.job_directory.value)
        Dim bat As String = ""
        Assert.Equal("", OnUi(Function() AQT.Modbatch.SaveJob(jobdir, "bjb_job", "", "SELECT 1", bat, jobdir & "\bjb_job.sql", "", New Collection, "")))
        Dim dir = jobdir.Replace("\", "/")
        ' the job as the program writes it names its own file; in this test process the running file is the test assembly
        IO.File.WriteAllText(dir & "/bjb_job.bat", IO.File.ReadAllText(dir & "/bjb_job.bat").Replace(Application.ExecutablePath, GetType(AQT.dbajobs).Assembly.Location))
        Assert.True(IO.File.Exists(dir & "/bjb_job.sql"))
        Assert.Contains("bjb_job", OpenJobs(ex))
        ' Delete Job, answered Yes to deleting the job and No to its logs: the row's job goes to DeleteJob
        OnUi(Sub()
                 Dim jobs = AQT.My.MyProject.Forms.dbajobs
                 Dim row = jobs.xgJobs.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "bjb_job")
                 Dim history = CStr(jobs.GetType().GetField("job_history_filename", Priv).GetValue(jobs))
                 AQT.Modbatch.DeleteJob(row.Tag, False, history)
                 jobs.Close()
             End Sub)
        Assert.False(IO.File.Exists(dir & "/bjb_job.bat"), "the .bat file is left")
        Assert.False(IO.File.Exists(dir & "/bjb_job.sql"), "the .sql file is left")
    End Sub

    <Fact>
    Public Sub QueryBuilder_renaming_a_with_column_renames_it_in_the_select_list()
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 For Each s In {"DROP TABLE IF EXISTS bjb_sales", "CREATE TABLE bjb_sales (id INTEGER, amt INTEGER)", "INSERT INTO bjb_sales VALUES (1, 5), (1, 7), (2, 3)"}
                     ex.db.dbobj.CreateQuery(-1).ExecDirect(s)
                 Next
                 If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
             End Sub)
        Dim sw = OnUi(Function()
                          ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                          Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                      End Function)
        Dim gui = OnUi(Function()
                           sw.ec.Text = "WITH t (k, total) AS (SELECT id, SUM(amt) FROM bjb_sales GROUP BY id) SELECT t.k, t.total FROM t"
                           sw.mengui.PerformClick()
                           Return Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                       End Function)
        Pump()
        ' Edit WITH on the table's row, answered with the new column list
        OnUi(Sub()
                 Dim xgtabs As Xceed.Grid.GridControl = gui.GetType().GetProperty("xgtabs", Priv).GetValue(gui)
                 gui.sstab.SelectedIndex = 1
                 xgtabs.CurrentRow = xgtabs.DataRows(0)
                 ' the Edit WITH button stands on the page of the statement type
                 Dim page As Control = gui.btneditwith
                 Do Until TypeOf page Is TabPage
                     page = page.Parent
                 Loop
                 gui.sstab.SelectedTab = CType(page, TabPage)
                 Application.DoEvents()
                 Dim t As New Timer With {.Interval = 300}
                 AddHandler t.Tick, Sub()
                                        Dim d = Application.OpenForms.OfType(Of AQT.dbatxtdetail)().FirstOrDefault(Function(f) f.Visible)
                                        If d Is Nothing Then Return
                                        t.Stop()
                                        d.txtvalue.Text = "k, tot"
                                        d.comok.PerformClick()
                                    End Sub
                 t.Start()
             End Sub)
        Dim sql = OnUi(Function()
                           gui.btneditwith.PerformClick()
                           Return gui.ec.Text
                       End Function)
        Dim ran = OnUi(Function()
                            Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                            Dim rc = q.ExecDirect(sql)
                            Dim r = If(rc = 0 Or rc = 1, "ran", q.GetError)
                            q.CloseQuery("test")
                            Return r
                        End Function)
        OnUi(Sub()
                 gui.Close()
                 sw.Close()
             End Sub)
        Assert.Matches("(?is)select\s+(t\.)?k, (t\.)?tot\s+from t", sql)
        Assert.True(ran = "ran", ran & vbLf & sql)
    End Sub

    ''' <summary>New Column, answered with OK on the column it offers first, adds that column to the select list.</summary>
    <Fact>
    Public Sub QueryBuilder_new_column_taken_as_offered_is_added_to_the_query()
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 For Each s In {"DROP TABLE IF EXISTS bjb_newcols", "CREATE TABLE bjb_newcols (id INTEGER, amt INTEGER)"}
                     ex.db.dbobj.CreateQuery(-1).ExecDirect(s)
                 Next
                 If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
             End Sub)
        Dim sw = OnUi(Function()
                          ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                          Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                      End Function)
        Dim gui = OnUi(Function()
                           sw.ec.Text = "SELECT amt FROM bjb_newcols"
                           sw.mengui.PerformClick()
                           Return Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                       End Function)
        Pump()
        Dim sql = OnUi(Function()
                           Dim t As New Timer With {.Interval = 300}
                           AddHandler t.Tick, Sub()
                                                  Dim d = Application.OpenForms.OfType(Of AQT.dbasqlcol)().FirstOrDefault(Function(f) f.Visible)
                                                  If d Is Nothing Then Return
                                                  t.Stop()
                                                  d.comok.PerformClick()
                                              End Sub
                           t.Start()
                           gui.GetType().GetMethod("comnewcol_Click", Priv).Invoke(gui, {gui.comnewcol, EventArgs.Empty})
                           Return gui.ec.Text
                       End Function)
        OnUi(Sub()
                 gui.Close()
                 sw.Close()
             End Sub)
        Assert.Matches("(?is)select\s+amt\s*,\s*id\s+from", sql)
    End Sub

    ' ---- the script split that the batch job builder parses ----

    ''' <summary>A script split into its statements: a line comment inside a statement stays in it, and "go" on a line of its own ends a statement.</summary>
    <Fact>
    Public Sub Script_split_keeps_a_line_comment_in_its_statement_and_ends_statements_at_go()
        Dim r = OnUi(Function()
                         Dim semi = AQT.Module2.SplitSQLIntoStmts("SELECT id -- the key" & vbCrLf & "FROM stsplit_t;" & vbCrLf & "SELECT 2;", Nothing, ";")
                         Dim go = AQT.Module2.SplitSQLIntoStmts("SELECT 1" & vbCrLf & "go" & vbCrLf & "SELECT 2" & vbCrLf & "go", Nothing, "go")
                         Return New With {.Semi = semi.Cast(Of String).ToArray(), .Go = go.Cast(Of String).ToArray()}
                     End Function)
        Assert.Equal({"SELECT id -- the key" & vbCrLf & "FROM stsplit_t", "SELECT 2"}, r.Semi)
        Assert.Equal({"SELECT 1", "SELECT 2"}, r.Go)
    End Sub

End Class
