''' <summary>
''' Statements that return rows inside a script run in the statements window (dbalog): a script
''' run from the SQL window. Tables of their own: srs_*.
''' </summary>
Public Class ScriptResultSetTests

    ''' <summary>
    ''' Reflection flags for the program's forms: private and public instance members alike, so
    ''' controls and handlers declared Friend or Private are both found.
    ''' </summary>
    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Holds the text of each error dialog the timer closed since the last AnswerErrors call; tests
    ''' assert it is empty at their end.
    ''' </summary>
    Private Shared ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' Shared across tests: it is created once on the UI thread and keeps running, so later calls
    ''' only clear the list.
    ''' </summary>
    Private Shared errorAnswer As Timer

    ''' <summary>Closes the program's error dialog (dbaerr) as a user clicks OK on it, keeping its text in errors.</summary>
    Private Shared Sub AnswerErrors()
        ' Clearing first means each test sees only the errors raised after its own call, even
        ' though the timer runs on between tests.
        errors.Clear()
        ' Returning here keeps a single timer, so a dialog is not answered and recorded twice.
        If errorAnswer IsNot Nothing Then Return
        OnUi(Sub()
                 ' A WinForms Timer ticks on the thread that created it, so it is made inside OnUi
                 ' to be able to touch the forms; every 250 ms it looks for visible error dialogs.
                 errorAnswer = New Timer With {.Interval = 250}
                 AddHandler errorAnswer.Tick, Sub()
                                                  ' ToList takes a snapshot first, because clicking OK
                                                  ' closes the form and would change
                                                  ' Application.OpenForms while it is being
                                                  ' enumerated.
                                                  For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                                                      errors.Add(f.lbltext.Text)
                                                      f.comok.PerformClick()
                                                  Next
                                              End Sub
                 errorAnswer.Start()
             End Sub)
    End Sub

    ''' <summary>
    ''' A property is tried first, then a field; a name that is neither makes GetField give Nothing,
    ''' and the call then throws a NullReferenceException.
    ''' </summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs sql on the explorer's connection; errors are given back.</summary>
    Private Shared Function Exec(ex As AQT.dbatab, sql As String) As String
        ' Runs on the UI thread, where the explorer form and its connection object live.
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim rc = q.ExecDirect(sql)
                        ' Return codes 0 and 1 both count as success and give an empty string; any
                        ' other code gives the query's error text, so a test compares with "" and
                        ' shows the message on failure.
                        Dim e = If(rc = 0 Or rc = 1, "", q.GetError)
                        ' The query is closed on both paths before its result is handed back.
                        q.CloseQuery("test")
                        Return e
                    End Function)
    End Function

    ''' <summary>The rows of a query on the explorer's connection, values joined by "|".</summary>
    Private Shared Function Values(ex As AQT.dbatab, sql As String) As String()
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        ' Asserting here fails the test at once on a bad query instead of handing
                        ' back an empty list.
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        ' FetchOne fills vals and gives 0 while rows remain; the first element of
                        ' each array is left out, so "SELECT id, name" gives rows such as "1|one".
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>
    ''' A script of insert, select and update run from the SQL window: all three run, and the
    ''' select's rows show in a data window, as the SQL window's own run shows them.
    ''' </summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Script_with_a_select_runs_every_statement_and_shows_the_rows(dsn As String)
        Dim ex = Connect(dsn)
        ' Starts the error-dialog watcher before the script runs, so an error dialog it raises is
        ' closed and its text recorded rather than left open.
        AnswerErrors()
        ' Dropping first lets the test run again on a database where an earlier run left the
        ' table.
        Assert.Equal("", Exec(ex, "DROP TABLE IF EXISTS srs_script"))
        Assert.Equal("", Exec(ex, "CREATE TABLE srs_script (id INTEGER, name VARCHAR(20))"))
        Assert.Equal("", Exec(ex, "INSERT INTO srs_script VALUES (1, 'one')"))
        ' Remembers the last data window before the run, so a new one can be told apart
        ' afterwards.
        Dim before = OnUi(Function() AQT.Module1.last_window_created)
        Dim log = OnUi(Function()
                           ' Opens the SQL window through the explorer's own menu handler, which
                           ' makes it the active MDI child read on the next line.
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           ' The update changes row 2 after the select has read it, so the select
                           ' should show 'two' while the table afterwards holds 'deux'.
                           w.ec.Text = "INSERT INTO srs_script VALUES (2, 'two');" & vbCrLf & "SELECT id, name FROM srs_script ORDER BY id;" & vbCrLf & "UPDATE srs_script SET name = 'deux' WHERE id = 2;" & vbCrLf
                           w.menrunquery.PerformClick()
                           ' Running a text of several statements opens the statements window,
                           ' taken as the last dbalog open.
                           Dim f = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                           ' Clicking Run there executes each statement in turn; its grid then has
                           ' one row per statement, with the outcome text in the third cell.
                           CType(Member(f, "comrun"), Button).PerformClick()
                           Dim dg = CType(Member(f, "dg"), DataGridView)
                           Dim rows = dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                           ' Both windows close inside the same UI call, so they do not stay open
                           ' into later tests.
                           f.Close()
                           w.Close()
                           Return rows
                       End Function)
        ' Pump lets the data window opened by the select finish showing before it is read.
        Pump()
        Dim shown = OnUi(Function()
                             Dim data = AQT.Module1.last_window_created
                             ' When no new data window was made, a marker row is returned so the
                             ' assertion below fails with a readable value instead of a null
                             ' reference.
                             If data Is Nothing OrElse data Is before Then Return {"no data window"}
                             Dim xg = data.GetXG()
                             ' Only cells of visible columns count and values are trimmed, so the
                             ' first row reads "1|one" as on screen.
                             Dim r = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(x) String.Join("|", x.Cells.Cast(Of Xceed.Grid.Cell).Where(Function(c) c.ParentColumn.Visible).Select(Function(c) CStr(c.Value).Trim))).ToArray()
                             data.Close()
                             Return r
                         End Function)
        Assert.Empty(errors)
        ' Three log rows show that each of the three statements ran.
        Assert.Equal(3, log.Length)
        Assert.All(log, Sub(r) Assert.DoesNotContain("Error", r))
        Assert.Equal({"1|one", "2|two"}, shown)
        ' A direct query shows that the update after the select also ran: row 2 now holds 'deux'.
        Assert.Equal({"1|one", "2|deux"}, Values(ex, "SELECT id, name FROM srs_script ORDER BY id"))
    End Sub

    ''' <summary>The explorer on MariaDB with the sample schema chosen in the tree and its tables listed (Refresh); gives the status text.</summary>
    Private Shared Function ShowTables(ex As AQT.dbatab) As String
        OnUi(Sub()
                 ' When the Tables node has no children yet, selecting it makes the tree load
                 ' them; the selection is cleared first so picking top counts as a change even if
                 ' it was already selected.
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim all As New List(Of TreeNode)
                 ' Walks the whole tree depth first, so the SampleDb node is found at whatever
                 ' level it sits; First throws if it is absent.
                 Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                                 For Each n As TreeNode In ns
                                                                     all.Add(n) : walk(n.Nodes)
                                                                 Next
                                                             End Sub
                 walk(ex.tv.Nodes)
                 ex.tv.SelectedNode = Nothing
                 ex.tv.SelectedNode = all.First(Function(n) n.Text.Trim = SampleDb)
             End Sub)
        Pump()
        ' The refresh handler is called with Nothing as sender; the status text read afterwards is
        ' returned for callers to check.
        OnUi(Sub() ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        Return OnUi(Function() ex.ToolStripStatusLabel1.Text)
    End Function

    ''' <summary>
    ''' Administration > Optimize Tables on two MariaDB tables (the Extended edition's check passed, as
    ''' tests pass licence checks): both run, and the explorer's refresh and a query on the same
    ''' connection work afterwards.
    ''' </summary>
    <Fact>
    Public Sub OptimizeTables_on_two_tables_leaves_the_connection_usable()
        Dim ex = Connect("AQTMariaDB")
        AnswerErrors()
        For Each t In {"srs_opt1", "srs_opt2"}
            Assert.Equal("", Exec(ex, "DROP TABLE IF EXISTS " & t))
            Assert.Equal("", Exec(ex, "CREATE TABLE " & t & " (id INTEGER)"))
        Next
        ' Lists the tables, so the explorer's table grid holds srs_opt1 for selection below.
        ShowTables(ex)
        ' The licence type is saved so the Finally block restores it even if a step throws; later
        ' tests would otherwise run with the changed value.
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        Dim log As String()
        Try
            OnUi(Sub() AQT.ModLicense.regtype = "X")
            OnUi(Sub()
                     Dim grid = ex.getxgtab
                     ' Makes srs_opt1 the current row, giving the admin action a table to start
                     ' from.
                     grid.CurrentRow = grid.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = "srs_opt1")
                     Dim ts As ToolStrip = ex.GetType().GetProperty("tsadmin", Priv).GetValue(ex)
                     ' Searches every drop-down button on the admin tool strip for the item by its
                     ' text and clicks each match.
                     For Each it In ts.Items.OfType(Of ToolStripDropDownButton)()
                         For Each sub1 As ToolStripItem In it.DropDownItems
                             If sub1.Text = "Optimize Tables" Then sub1.PerformClick()
                         Next
                     Next
                 End Sub)
            Pump()
            OnUi(Sub()
                     Dim f = Application.OpenForms.OfType(Of AQT.admmult)().Last()
                     Dim g As Xceed.Grid.GridControl = f.GetType().GetProperty("xg", Priv).GetValue(f)
                     For Each r As Xceed.Grid.DataRow In g.DataRows
                         ' Ticks the first cell of exactly the two test tables, matched on the
                         ' trimmed name in the third cell, and unticks every other row, so the run
                         ' touches no other table.
                         r.Cells(0).Value = {"srs_opt1", "srs_opt2"}.Contains(CStr(r.Cells(2).Value).Trim)
                     Next
                     f.GetType().GetMethod("comrun_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                 End Sub)
            ' The longer pump gives both optimize statements time to finish before the log is
            ' read.
            Pump(1000)
            log = OnUi(Function()
                           Dim d = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                           Dim rows = CType(Member(d, "dg"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                           d.Close()
                           Application.OpenForms.OfType(Of AQT.admmult)().Last().Close()
                           Return rows
                       End Function)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
        End Try
        ' One log row per ticked table.
        Assert.Equal(2, log.Length)
        Assert.All(log, Sub(r) Assert.DoesNotContain("Error", r))
        ' Listing the tables again after the run checks that the explorer's own queries still work
        ' on the connection.
        Dim status = ShowTables(ex)
        Assert.Empty(errors)
        Assert.DoesNotContain("(2014)", status)
        Assert.Contains("srs_opt2", OnUi(Function() ex.getxgtab.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToArray()))
        ' A plain query on the same connection must still give its one row.
        Assert.Equal({"1"}, Values(ex, "SELECT 1"))
    End Sub

End Class
