''' <summary>
''' Compare Objects' resync script of two PostgreSQL schemas, from the compare window and
''' through the --aqt objcomp command over the schema: a table only in the first schema and
''' two tables whose columns differ give a script with its header and every step, each statement
''' delimited, that the script window runs with no error, after which a new compare finds fewer
''' differences; the count reported matches the script. They run with the Extended edition's
''' check passed as tests begin behind licence checks. Schemas and tables of their own: rsync_*.
''' </summary>
Public Class CompareResyncTests

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Tries a property first and then a field of that name, reached by reflection.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs each statement on the explorer's connection; errors are given back.</summary>
    Private Shared Function Exec(ByVal ex As AQT.dbatab, ByVal ParamArray sqls As String()) As String
        ' Returns "" when every statement that does not start with "DROP" returned 0 or 1;
        ' otherwise it returns each failure as "statement: error".
        Return OnUi(Function()
                        Dim errs = ""
                        For Each stmt In sqls
                            Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                            Dim rc = q.ExecDirect(stmt)
                            If rc <> 0 And rc <> 1 And Not stmt.StartsWith("DROP") Then errs &= stmt & ": " & q.GetError
                            q.CloseQuery("test")
                        Next
                        If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
                        Return errs
                    End Function)
    End Function

    Private Shared Function WaitForForm(Of T As Form)() As T
        For i = 1 To 100
            ' Checks every 200 ms, up to 100 times, for a visible T, and fails with the joined
            ' Messages if none appears.
            Threading.Thread.Sleep(200)
            Dim f = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If f IsNot Nothing Then Return f
        Next
        Assert.True(False, GetType(T).Name & " did not open: " & String.Join(" / ", Messages))
        Return Nothing
    End Function

    ''' <summary>
    ''' The schemas rsync_a and rsync_b: rsync_t0 only in rsync_a, rsync_t1 with a column more in rsync_b and
    ''' rsync_t2 with a column more in rsync_a.
    ''' </summary>
    Private Shared Function Schemas() As AQT.dbatab
        Dim pg = Connect("AQTPostgres")
        ' Each difference calls for one statement: rsync_t0 needs a create, rsync_t1 needs extra
        ' dropped, and rsync_t2 needs amount added. That gives three statements.
        Assert.Equal("", Exec(pg, "DROP SCHEMA IF EXISTS rsync_a CASCADE", "DROP SCHEMA IF EXISTS rsync_b CASCADE", "CREATE SCHEMA rsync_a", "CREATE SCHEMA rsync_b",
                              "CREATE TABLE rsync_a.rsync_t0 (id INTEGER, label VARCHAR(10))",
                              "CREATE TABLE rsync_a.rsync_t1 (id INTEGER, name VARCHAR(20))", "CREATE TABLE rsync_b.rsync_t1 (id INTEGER, name VARCHAR(20), extra INTEGER)",
                              "CREATE TABLE rsync_a.rsync_t2 (id INTEGER, name VARCHAR(20), amount INTEGER)", "CREATE TABLE rsync_b.rsync_t2 (id INTEGER, name VARCHAR(20))"))
        Return pg
    End Function

    ''' <summary>
    ''' The compare window from the explorer's admin toolbar (Compare Tables), set as a user sets it
    ''' to compare all tables of rsync_a with rsync_b, writing report and the script that resyncs rsync_b
    ''' (creates included) to script, never shown.
    ''' </summary>
    Private Shared Function CompareWindow(ByVal ex As AQT.dbatab, ByVal report As String, ByVal script As String, Optional ByVal prefix As String = "rsync") As AQT.admcompare
        OnUi(Sub()
                 ' Refreshes the tree and selects Tables, clearing the selection first so the same
                 ' node counts as newly selected.
                 ex.GetType().GetMethod("menreftv_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 ' The schema node is named prefix & "_a", so rsync_a or rsfile_a.
                 ex.tv.SelectedNode = top.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = prefix & "_a")
                 ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump()
        Return OnUi(Function()
                        Dim grid = ex.getxgtab
                        grid.CurrentRow = Nothing
                        ' prefix_t1 is made the current row before the admin action opens the
                        ' compare window.
                        grid.CurrentRow = grid.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = prefix & "_t1")
                        Dim ts As ToolStrip = Member(ex, "tsadmin")
                        ' The admin item whose action title is "Compare Tables"; AndAlso calls
                        ' adm_get_action only for positive numeric tags.
                        Dim item = ts.Items.Cast(Of ToolStripItem).First(Function(it) it.Available And Val(CStr(it.Tag)) > 0 AndAlso AQT.sysadmin.adm_get_action(ex.db.db_group, CShort(Val(CStr(it.Tag)))).title = "Compare Tables")
                        ex.GetType().GetMethod("tsadmin_ItemClicked", Priv).Invoke(ex, {ts, New ToolStripItemClickedEventArgs(item)})
                        ' The compare window just opened is the last admcompare in OpenForms.
                        Dim f = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                        CType(Member(f, "_optcomp_1"), RadioButton).Checked = True
                        Dim creator As String() = Member(f, "creator")
                        creator(0) = prefix & "_a" : creator(1) = prefix & "_b"
                        CType(Member(f, "_txtschema_0"), TextBox).Text = prefix & "_a"
                        CType(Member(f, "_txtschema_1"), TextBox).Text = prefix & "_b"
                        CType(Member(f, "fprpt"), CheckBox).Checked = True
                        CType(Member(f, "txtfname"), TextBox).Text = report
                        CType(Member(f, "chkrpts"), CheckBox).Checked = False
                        CType(Member(f, "optresync3"), RadioButton).Checked = True
                        CType(Member(f, "chkresyncC"), CheckBox).Checked = True
                        CType(Member(f, "txtresync"), TextBox).Text = script
                        CType(Member(f, "cmbresync"), ComboBox).SelectedIndex = 0
                        Return f
                    End Function)
    End Function

    ''' <summary>The script's statements: the lines that end with the delimiter.</summary>
    Private Shared Function Statements(ByVal script As String) As String()
        ' Keeps only the lines whose trimmed end is ";", so "-- Resync" header lines are dropped.
        ' A statement spread over several lines would show up here only as its last line.
        Return IO.File.ReadAllLines(script).Where(Function(l) l.TrimEnd.EndsWith(";")).ToArray()
    End Function

    ''' <summary>The script as the script window loads and runs it on rsync_b's connection: each statement with its result.</summary>
    Private Shared Function RunScript(ByVal pg As AQT.dbatab, ByVal script As String) As String()
        Return OnUi(Function()
                        Dim log As New AQT.dbalog
                        ' A dbalog that is never shown is given the connection and "S", then loads
                        ' the script split on ";" and runs its rows.
                        log.setvars(pg.db, "S")
                        log.loadgrid_xg(";", False, False, script, 1)
                        log.run_rows(False)
                        Dim dg As DataGridView = Member(log, "dg")
                        ' Each row becomes "result: statement" from cells 2 and 1. An empty result
                        ' makes the row start with ":".
                        Dim r = dg.Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells(2).Value) & ": " & CStr(x.Cells(1).Value)).ToArray()
                        ' The log form is disposed here because it was never shown or closed.
                        log.Dispose()
                        Return r
                    End Function)
    End Function

    ''' <summary>The differences a compare reports: tables that differ and tables not in the other schema.</summary>
    Private Shared Function Differences(ByVal summary As String) As Integer
        ' For example, "diff=2 not in other schema=1" gives 3. A summary without this pattern
        ' fails the test, with the summary as the message.
        Dim m = Text.RegularExpressions.Regex.Match(summary, "diff=(\d+) not in other schema=(\d+)")
        Assert.True(m.Success, summary)
        Return CInt(m.Groups(1).Value) + CInt(m.Groups(2).Value)
    End Function

    <Fact>
    Public Sub CompareObjects_resync_script_holds_every_step_and_Run_Script_runs_it()
        Dim pg = Schemas()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "rsync_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        ' The compare needs the Extended edition, so regtype is set to "X" and restored in the
        ' Finally block.
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            Dim f = CompareWindow(pg, IO.Path.Combine(dir, "report.txt"), script)
            Dim first = OnUi(Function()
                                 ' The status line after the compare holds the counts, which are
                                 ' compared again after the script has run.
                                 f.GetType().GetMethod("comcomp_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                                 Return f.ToolStripStatusLabel1.Text
                             End Function)
            Dim text = IO.File.ReadAllText(script)
            Assert.Contains("-- Resync rsync_b.rsync_t1", text)
            Assert.Contains("alter table rsync_b.rsync_t1 drop column extra;", text)
            Assert.Contains("-- Resync rsync_b.rsync_t2", text)
            Dim stmts = Statements(script)
            ' Exactly three statements, in table order: the create for rsync_t0, the drop for
            ' rsync_t1 and the add for rsync_t2.
            Assert.True(stmts.Length = 3 AndAlso stmts(0).StartsWith("create table rsync_b.rsync_t0") AndAlso stmts(1) = "alter table rsync_b.rsync_t1 drop column extra;" AndAlso stmts(2).StartsWith("alter table rsync_b.rsync_t2 add amount"), text)
            Assert.StartsWith("3 objects compared. same=0 diff=2 not in other schema=1. SQL statements written to resync file: 3", first)

            ' Run Script: the script window opens on rsync_b's connection holding the script's statements
            MdiForm.BeginInvoke(Sub() f.GetType().GetMethod("btnrscript_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty}))
            Dim log = WaitForForm(Of AQT.dbalog)()
            Dim results = OnUi(Function()
                                   ' Runs the loaded statements. A row whose result is empty or
                                   ' starts with "Error" fails the check below.
                                   log.GetType().GetMethod("comrun_Click", Priv).Invoke(log, {Nothing, EventArgs.Empty})
                                   Dim dg As DataGridView = Member(log, "dg")
                                   Dim r = dg.Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells(2).Value) & ": " & CStr(x.Cells(1).Value)).ToArray()
                                   log.Close()
                                   Return r
                               End Function)
            Assert.True(results.Length = 3 And results.All(Function(r) Not r.StartsWith(":") And Not r.StartsWith("Error")), String.Join(vbLf, results))

            Dim second = OnUi(Function()
                                  ' The same window compares again after rsync_b has been changed;
                                  ' it must report fewer tables that differ or are missing.
                                  f.GetType().GetMethod("comcomp_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                                  Dim s = f.ToolStripStatusLabel1.Text
                                  f.Close()
                                  Return s
                              End Function)
            Assert.True(Differences(second) < Differences(first), first & " / " & second)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
            Exec(pg, "DROP SCHEMA IF EXISTS rsync_a CASCADE", "DROP SCHEMA IF EXISTS rsync_b CASCADE")
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A resync file per table (a name with &lt;table&gt;): the table only in the first schema, which sorts before the next pair, gets its create in its own file.</summary>
    <Fact>
    Public Sub CompareObjects_resync_file_per_table_holds_the_create_of_a_table_only_in_the_first_schema()
        Dim pg = Connect("AQTPostgres")
        Assert.Equal("", Exec(pg, "DROP SCHEMA IF EXISTS rsfile_a CASCADE", "DROP SCHEMA IF EXISTS rsfile_b CASCADE", "CREATE SCHEMA rsfile_a", "CREATE SCHEMA rsfile_b",
                              "CREATE TABLE rsfile_a.rsfile_t0 (id INTEGER)", "CREATE TABLE rsfile_a.rsfile_t1 (id INTEGER)", "CREATE TABLE rsfile_b.rsfile_t1 (id INTEGER, extra INTEGER)"))
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "rsfile_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            ' A resync name containing <table> gives one file per table. The test checks
            ' rsfile_t0.sql, which must hold the create for the copy in rsfile_b.
            Dim f = CompareWindow(pg, IO.Path.Combine(dir, "report.txt"), IO.Path.Combine(dir, "<table>.sql"), "rsfile")
            OnUi(Sub()
                     f.GetType().GetMethod("comcomp_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                     f.Close()
                 End Sub)
            Dim t0 = IO.Path.Combine(dir, "rsfile_t0.sql")
            ' The message lists the files that were written, in case rsfile_t0.sql is not among
            ' them.
            Assert.True(IO.File.Exists(t0), String.Join(", ", IO.Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName)))
            Assert.Contains("create table rsfile_b.rsfile_t0", IO.File.ReadAllText(t0))
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
            Exec(pg, "DROP SCHEMA IF EXISTS rsfile_a CASCADE", "DROP SCHEMA IF EXISTS rsfile_b CASCADE")
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ObjComp_command_over_the_schema_writes_a_delimited_script_that_runs()
        Dim pg = Schemas()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "rsync_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql"), report = IO.Path.Combine(dir, "report.txt")
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            ' the compare window's File > Object Compare Script gives the command
            Dim f = CompareWindow(pg, report, script)
            ' Posted so this thread can wait for the message box that shows the command.
            MdiForm.BeginInvoke(Sub() f.GetType().GetMethod("menbatch_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty}))
            Dim box = WaitForForm(Of AQT.dbamsgbox)()
            Dim command = OnUi(Function()
                                   Dim s = box.txtmsg.Text
                                   box.Close()
                                   f.Close()
                                   Return s
                               End Function)
            Assert.StartsWith("--aqt objcomp,", command)
            ' Runs the command on the PostgreSQL connection and returns its error text followed by
            ' the report. The report is read again on each call, so the second call sees the new
            ' compare.
            Dim run As Func(Of String) = Function() OnUi(Function()
                                                             Dim db As AQT.AQTDatabase = pg.db, newdb As AQT.AQTDatabase = Nothing
                                                             Dim res As String = ""
                                                             Dim err = AQT.Module2.interpret_aqtcomm(command, db, newdb, res)
                                                             Return err & IO.File.ReadAllText(report)
                                                         End Function)
            Dim first = run()
            Dim stmts = Statements(script)
            ' The report states the delimiter, with a CRLF after it.
            Assert.Contains("Resync delimiter: ;" & vbCrLf, first)
            Assert.Contains("3 tables compared. same=0 diff=2 not in other schema=1", first)
            ' The count written in the report must equal the number of statements in the file. \b
            ' keeps 3 from matching 30.
            Assert.Matches("SQL statements written to resync file: " & stmts.Length & "\b", first)
            Assert.True(stmts.Length = 3 AndAlso stmts(0).StartsWith("create table rsync_b.rsync_t0") AndAlso stmts(1) = "alter table rsync_b.rsync_t1 drop column extra;" AndAlso stmts(2).StartsWith("alter table rsync_b.rsync_t2 add amount"), IO.File.ReadAllText(script))

            ' This time the script runs through a hidden dbalog instead of the Run Script window.
            Dim results = RunScript(pg, script)
            Assert.True(results.Length = 3 And results.All(Function(r) Not r.StartsWith(":") And Not r.StartsWith("Error")), String.Join(vbLf, results))
            Dim second = run()
            Assert.True(Differences(second) < Differences(first), second)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
            Exec(pg, "DROP SCHEMA IF EXISTS rsync_a CASCADE", "DROP SCHEMA IF EXISTS rsync_b CASCADE")
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
