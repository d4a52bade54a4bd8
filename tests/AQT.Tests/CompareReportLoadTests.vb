''' <summary>
''' Tools > Compare all Tables in Schema with "Ignore case?" off, the object compare's report
''' file of two schemas and Load all Tables in Schema creating a new table from a file
''' (LOADMULT). PostgreSQL schemas and MariaDB tables of their own: crl_*.
''' </summary>
Public Class CompareReportLoadTests

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Tries a property first and then a field. A name matching neither makes GetField return
    ''' Nothing, so the call fails at once.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs each statement on the explorer's connection; errors are given back.</summary>
    Private Shared Function Exec(ByVal ex As AQT.dbatab, ByVal ParamArray sqls As String()) As String
        ' Collects "statement: error" for each failing statement that does not start with "DROP".
        ' Callers assert that the result is "", meaning every other statement returned 0 or 1.
        Return OnUi(Function()
                        Dim errs = ""
                        For Each stmt In sqls
                            Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                            Dim rc = q.ExecDirect(stmt)
                            If rc <> 0 And rc <> 1 And Not stmt.StartsWith("DROP") Then errs &= stmt & ": " & q.GetError
                            ' Each query object is closed before the next one is created.
                            q.CloseQuery("test")
                        Next
                        If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
                        Return errs
                    End Function)
    End Function

    ''' <summary>
    ''' A failed query gives its error text as the only element.
    ''' </summary>
    Private Shared Function Rows(ByVal ex As AQT.dbatab, ByVal sql As String) As String()
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        If q.ExecDirect(sql) <> 0 Then Return {q.GetError}
                        Dim vals() As String = Nothing
                        ' The first element of vals is skipped and the column values are joined by
                        ' "|". For example, id 1 and name ann give "1|ann".
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    Private Shared Function WaitForForm(Of T As Form)() As T
        ' Checks every 200 ms, up to 100 times, for a visible form of type T. On a timeout it
        ' fails with the joined Messages as the message.
        For i = 1 To 100
            Threading.Thread.Sleep(200)
            Dim f = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If f IsNot Nothing Then Return f
        Next
        Assert.True(False, GetType(T).Name & " did not open: " & String.Join(" / ", Messages))
        Return Nothing
    End Function

    ''' <summary>The PostgreSQL explorer with schema chosen under its Tables node and, if given, table as the current row.</summary>
    Private Shared Function ExplorerOn(ByVal schema As String, ByVal table As String) As AQT.dbatab
        Dim ex = Connect("AQTPostgres")
        OnUi(Sub()
                 ' Refreshes the tree and then selects the Tables node. SelectedNode is cleared
                 ' first so that reselecting the same node still counts as a new selection.
                 ex.GetType().GetMethod("menreftv_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 ' The Tables node is looked up again after Pump rather than reused from the first
                 ' lambda.
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 Dim node = top.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text.Trim = schema)
                 ' The message carries the explorer's status text, to show why the schema node is
                 ' missing.
                 Assert.True(node IsNot Nothing, "no tree node " & schema & ": " & ex.ToolStripStatusLabel1.Text)
                 ex.tv.SelectedNode = node
                 ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump()
        If table <> "" Then
            OnUi(Sub()
                     Dim grid = ex.getxgtab
                     ' Clearing CurrentRow first makes setting the row a change even when it was
                     ' already current.
                     grid.CurrentRow = Nothing
                     grid.CurrentRow = grid.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = table)
                 End Sub)
            Pump()
        End If
        Return ex
    End Function

    <Fact>
    Public Sub CompareAllTablesInSchema_counts_case_differences_when_ignore_case_is_off()
        Dim pg = Connect("AQTPostgres")
        ' The two tables differ only in case, in row 2: 'two' against 'TWO'.
        Assert.Equal("", Exec(pg, "DROP SCHEMA IF EXISTS crl_k4a CASCADE", "DROP SCHEMA IF EXISTS crl_k4b CASCADE", "CREATE SCHEMA crl_k4a", "CREATE SCHEMA crl_k4b",
                              "CREATE TABLE crl_k4a.crl_case (id INTEGER PRIMARY KEY, name VARCHAR(10))", "CREATE TABLE crl_k4b.crl_case (id INTEGER PRIMARY KEY, name VARCHAR(10))",
                              "INSERT INTO crl_k4a.crl_case VALUES (1, 'one'), (2, 'two')", "INSERT INTO crl_k4b.crl_case VALUES (1, 'one'), (2, 'TWO')"))
        Dim ex = ExplorerOn("crl_k4a", "")
        ' as on a new install: no Compare-to schema chosen yet, so the window asks for it
        OnUi(Sub() AQT.ModComp.datacomp_options_mult = Nothing)
        ' Posted rather than called, so this thread can wait for the picker with WaitForForm.
        MdiForm.BeginInvoke(Sub() ex.GetType().GetMethod("mencompM_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Dim pick = WaitForForm(Of AQT.dbanewtab)()
        Pump()
        OnUi(Sub()
                 Dim tv = CType(Member(pick, "tv"), TreeView)
                 Dim tables = tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 ' The schema is chosen in the picker's own tree, not in the explorer's.
                 tv.SelectedNode = tables.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "crl_k4b")
                 pick.comok.PerformClick()
             End Sub)
        Dim comp = WaitForForm(Of AQT.dbadatacompM)()
        Pump(1000)
        Dim counts = OnUi(Function()
                              Dim opts = CType(Member(comp, "xgopts"), Xceed.Grid.GridControl)
                              ' Cell 0 holds the option label and cell 1 its value. shown keeps
                              ' the value from before the change.
                              Dim box = opts.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "Ignore case?")
                              Dim shown = CStr(box.Cells(1).Value)
                              box.Cells(1).Value = "False"   ' the user unticks "Ignore case?"
                              comp.cmbshowrpt.SelectedIndex = 0   ' and asks for no report to be shown
                              CType(Member(comp, "btncomp"), Button).PerformClick()
                              ' In the crl_case row, cell 6 holds the OK count and cell 9 the Diff
                              ' count. With case respected, row 1 matches and row 2 differs,
                              ' giving OK=1 Diff=1.
                              Dim row = CType(Member(comp, "xg"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(1).Value) = "crl_case")
                              Return shown & ": OK=" & CStr(row.Cells(6).Value) & " Diff=" & CStr(row.Cells(9).Value)
                          End Function)
        OnUi(Sub() comp.Close())
        ' The schemas are dropped before the assertion, so a mismatch does not leave them behind.
        Exec(pg, "DROP SCHEMA IF EXISTS crl_k4a CASCADE", "DROP SCHEMA IF EXISTS crl_k4b CASCADE")
        ' the default compare ignores case, as the box first shows; unticked, 'two' and 'TWO' differ
        Assert.Equal("True: OK=1 Diff=1", counts)
    End Sub

    <Fact>
    Public Sub CompareObjects_report_file_holds_the_lines_of_every_object()
        Dim pg = Connect("AQTPostgres")
        ' Covers the four outcomes: crl_same is equal, crl_changed differs (VARCHAR(20) against
        ' VARCHAR(30)), crl_only1 exists only in crl_p3a, and crl_only2 only in crl_p3b.
        Assert.Equal("", Exec(pg, "DROP SCHEMA IF EXISTS crl_p3a CASCADE", "DROP SCHEMA IF EXISTS crl_p3b CASCADE", "CREATE SCHEMA crl_p3a", "CREATE SCHEMA crl_p3b",
                              "CREATE TABLE crl_p3a.crl_same (id INTEGER)", "CREATE TABLE crl_p3b.crl_same (id INTEGER)",
                              "CREATE TABLE crl_p3a.crl_changed (id INTEGER, name VARCHAR(20))", "CREATE TABLE crl_p3b.crl_changed (id INTEGER, name VARCHAR(30))",
                              "CREATE TABLE crl_p3a.crl_only1 (id INTEGER)", "CREATE TABLE crl_p3b.crl_only2 (id INTEGER)"))
        Dim report = IO.Path.Combine(IO.Path.GetTempPath(), "crl_p3_" & Guid.NewGuid.ToString("N") & ".txt")
        Dim ex = ExplorerOn("crl_p3a", "crl_changed")
        ' comparing all objects of a schema needs the Extended edition
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            OnUi(Sub()
                     Dim ts As ToolStrip = Member(ex, "tsadmin")
                     ' Picks the available admin item whose Tag is a positive action number whose
                     ' title, for the connection's group, is "Compare Tables". AndAlso keeps
                     ' adm_get_action from being called for other tags.
                     Dim item = ts.Items.Cast(Of ToolStripItem).First(Function(it) it.Available And Val(CStr(it.Tag)) > 0 AndAlso AQT.sysadmin.adm_get_action(ex.db.db_group, CShort(Val(CStr(it.Tag)))).title = "Compare Tables")
                     ex.GetType().GetMethod("tsadmin_ItemClicked", Priv).Invoke(ex, {ts, New ToolStripItemClickedEventArgs(item)})
                 End Sub)
            Pump()
            OnUi(Sub()
                     Dim f = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                     ' Sets the window as a user would: the second compare option, both schema
                     ' names in creator and in the text boxes, and a report written to report.
                     CType(Member(f, "_optcomp_1"), RadioButton).Checked = True
                     Dim creator As String() = Member(f, "creator")
                     creator(0) = "crl_p3a" : creator(1) = "crl_p3b"
                     CType(Member(f, "_txtschema_0"), TextBox).Text = "crl_p3a"
                     CType(Member(f, "_txtschema_1"), TextBox).Text = "crl_p3b"
                     CType(Member(f, "fprpt"), CheckBox).Checked = True
                     CType(Member(f, "txtfname"), TextBox).Text = report
                     ' The compare runs inside the handler, so the report exists once it returns.
                     f.GetType().GetMethod("comcomp_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                     f.Close()
                 End Sub)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
            Exec(pg, "DROP SCHEMA IF EXISTS crl_p3a CASCADE", "DROP SCHEMA IF EXISTS crl_p3b CASCADE")
        End Try
        ' Read after the Finally block, so the report is checked after the schemas are gone.
        Dim lines = IO.File.ReadAllLines(report)
        IO.File.Delete(report)
        Dim text = String.Join(vbLf, lines)
        ' Each of the following checks looks for one line: the header, the schema being compared,
        ' and one outcome line per table.
        Assert.True(lines.Any(Function(l) l.StartsWith("Schema comparison report")), text)
        Assert.True(lines.Any(Function(l) l.StartsWith("Comparing: Schema crl_p3a")), text)
        Assert.True(lines.Any(Function(l) l.Contains("crl_changed") And l.Contains("is different from")), text)
        Assert.True(lines.Any(Function(l) l.Contains("crl_only1") And l.Contains("is not present in schema2")), text)
        Assert.True(lines.Any(Function(l) l.Contains("crl_only2") And l.Contains("is not present in schema1")), text)
        Assert.True(lines.Any(Function(l) l.Contains("crl_same") And l.Contains("is the same as")), text)
    End Sub

    <Fact>
    Public Sub LoadMult_creates_a_new_table_from_a_csv_file()
        Dim ex = Connect("AQTMariaDB")
        Exec(ex, "DROP TABLE IF EXISTS crl_newload")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "crl_load_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' The file is named after the filter, crl_newload, and it has a header line, id,name,
        ' followed by two rows.
        IO.File.WriteAllText(dir & "/crl_newload.csv", "id,name" & vbLf & "1,ann" & vbLf & "2,bob" & vbLf)
        Try
            Dim res = OnUi(Function()
                               Dim db As AQT.AQTDatabase = ex.db, newdb As AQT.AQTDatabase = Nothing
                               Dim r As String = ""
                               ' Builds a loadmult command for csv files in dir, matched by the
                               ' filter, with createmode=y so that the table is created. The
                               ' returned error text is followed by r, for the failure message.
                               Return AQT.Module2.interpret_aqtcomm("--aqt loadmult,dbs=" & ex.db.name & ",source_type=F,dir=" & dir & ",filetype=csv,filter=crl_newload,createmode=y,showrpt=0,reportfile=" & dir & "/report.txt", db, newdb, r) & r
                           End Function)
            Dim loaded = Rows(ex, "SELECT id, name FROM crl_newload ORDER BY id")
            ' The message shows the rows loaded, the command's output and the report file, to
            ' explain a failure.
            Assert.True({"1|ann", "2|bob"}.SequenceEqual(loaded), String.Join(",", loaded) & " / " & res & " / " & IO.File.ReadAllText(dir & "/report.txt"))
        Finally
            Exec(ex, "DROP TABLE IF EXISTS crl_newload")
            ' Deletes the directory along with the csv and the report.
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
