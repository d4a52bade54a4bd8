''' <summary>
''' The SQL window's jobs beyond running SQL, on
''' PostgreSQL, through the window that the explorer's Run SQL menu opens and the handlers its menus
''' call. The table jsql_rows holds (1,'one'), (2,'two'), (3,'two'), made again once per run.
''' </summary>
Public Class SqlWindowJobsTests

    ''' <summary>
    ''' The table every test here reads; SqlWindow makes it and its three rows on first use.
    ''' </summary>
    Private Const table As String = "jsql_rows"
    ''' <summary>
    ''' Shared by all tests in the class: the first SqlWindow call opens it and the rest reuse it,
    ''' so each test sets ec.Text itself before use.
    ''' </summary>
    Private Shared window As AQT.dbasql

    Private Shared Function SqlWindow() As AQT.dbasql
        ' Returning the cached window means the table is built only once per test run.
        If window IsNot Nothing Then Return window
        Dim explorer = Connect("AQTPostgres")
        window = OnUi(Function()
                          Dim db = explorer.db.dbobj
                          ' The drop's return code is not checked; the create's is, so a leftover
                          ' table would show up there.
                          db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS " & table)
                          Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (id INTEGER PRIMARY KEY, name VARCHAR(20))"))
                          ' Two rows share the name 'two', which gives Analyse its distinct count
                          ' of 2 and its one duplicate group.
                          For Each row In {({"1", "one"}), ({"2", "two"}), ({"3", "two"})}
                              Dim q = db.CreateQuery(-1)
                              Dim severe As Boolean
                              ' Two ? markers, one per AddParm call below; SetParms fills them in
                              ' order from the row array, e.g. {"2","two"}.
                              Assert.Equal(0, q.Prepare("INSERT INTO " & table & " (id, name) VALUES (?, ?)"))
                              q.AddParm("p", 12, 20, 0, True, 1)
                              q.AddParm("p", 12, 20, 0, True, 1)
                              Assert.Equal(0, CInt(q.SetParms(row)))
                              ' A result of 0 or 1 counts as success; otherwise the query's error
                              ' text becomes the assertion message.
                              Assert.True(q.Execute(severe) <= 1, q.GetError)
                              q.CloseQuery("test")
                          Next
                          ' The explorer's Run SQL handler opens the SQL window, which becomes the
                          ' MDI frame's active child.
                          Handler(explorer, "mensql_Click")
                          Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                      End Function)
        Pump()
        Assert.NotNull(window)
        Return window
    End Function

    ''' <summary>Calls a form's menu or button handler as a click on it does.</summary>
    Private Shared Sub Handler(f As Object, name As String, ParamArray args As Object())
        Dim m = f.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
        ' With no args it passes (Nothing, EventArgs.Empty), the usual sender and event pair;
        ' otherwise the args go as given, as item_clicked takes a key and a table name.
        m.Invoke(f, If(args.Length > 0, args, {Nothing, EventArgs.Empty}))
    End Sub

    ''' <summary>A form's private field or control.</summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Const all = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim p = o.GetType().GetProperty(name, all)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, all).GetValue(o)
    End Function

    ''' <summary>Starts a handler that shows a modal dialog, and gives the dialog once it shows.</summary>
    Private Shared Function Dialog(Of T As Form)(f As Form, handlerName As String) As T
        ' BeginInvoke queues the handler, so OnUi returns before the modal dialog blocks the UI
        ' thread, and the dialog can then be looked for from the test thread.
        OnUi(Sub() f.BeginInvoke(New Action(Sub() Handler(f, handlerName))))
        ' Polls up to 50 times with 200 ms pumps, about ten seconds, before failing with the
        ' dialog type's name.
        For i = 1 To 50
            Pump(200)
            Dim d = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If d IsNot Nothing Then Return d
        Next
        Throw New Xunit.Sdk.XunitException("no " & GetType(T).Name & " dialog")
    End Function

    ''' <summary>Header and rows of the grid that the last run filled (in its data window).</summary>
    Private Shared Function Shown(w As AQT.dbasql) As String()
        ' Pump first lets the run finish filling its grid.
        Pump()
        Return OnUi(Function()
                        ' Uses the SQL window's own data window when it has one, else the last
                        ' data window made anywhere.
                        Dim xg = If(w.dbasql_dbadata, AQT.Module1.last_window_created).GetXG()
                        Dim cols = xg.Columns.Cast(Of Xceed.Grid.Column).Where(Function(c) c.Visible).ToList()
                        ' The first element joins the visible column titles, then comes one
                        ' element per row, so a count query gives {"count","3"}.
                        Dim rows As New List(Of String) From {String.Join("|", cols.Select(Function(c) c.Title))}
                        rows.AddRange(xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Where(Function(c) c.ParentColumn.Visible).Select(Function(c) CStr(c.Value)))))
                        Return rows.ToArray()
                    End Function)
    End Function

    ''' <summary>Runs SQL as Run SQL does and gives what its grid shows.</summary>
    Private Shared Function Shown(w As AQT.dbasql, sql As String) As String()
        OnUi(Sub()
                 w.ec.Text = sql
                 w.menrunquery.PerformClick()
             End Sub)
        Return Shown(w)
    End Function

    ''' <summary>Check Syntax prepares only: the DELETE is not run. (PostgreSQL's driver defers the server's parse to
    ''' execution, so there the check cannot report a syntax error.)</summary>
    <Fact>
    Public Sub CheckSyntax_prepares_the_statement_without_running_it()
        Dim w = SqlWindow()
        Dim status = OnUi(Function()
                              w.ec.Text = "DELETE FROM " & table & " WHERE id = 3"
                              ' Calls the Check Syntax handler directly; its outcome is shown in
                              ' the status bar text read next.
                              Handler(w, "mensynt_Click")
                              Return w.statsql.Text
                          End Function)
        Assert.StartsWith("Syntax checked OK", status)
        ' A count still at 3 shows that the DELETE of id 3 was not executed.
        Assert.Equal({"count", "3"}, Shown(w, "SELECT count(*) AS count FROM " & table))
    End Sub

    <Fact>
    Public Sub EditMenu_formats_comments_and_uncomments_the_sql()
        Dim w = SqlWindow()
        Dim texts = OnUi(Function()
                             ' Each edit action works on the selection, so the whole text is
                             ' selected before item_clicked runs with the action's key.
                             Dim edit = Sub(key As String)
                                            w.ec.SelectAll()
                                            Handler(w, "item_clicked", key, "")
                                        End Sub
                             w.ec.Text = "select id, name from " & table & " where id = 1 order by name"
                             edit("format")
                             Dim formatted = w.ec.Text
                             w.ec.Text = "select id" & vbCrLf & "from " & table
                             edit("comment")
                             Dim commented = w.ec.Text
                             ' Uncomment runs on the commented text, so the round trip must give
                             ' back the two original lines.
                             edit("uncomment")
                             Return {formatted, commented, w.ec.Text}
                         End Function).Select(Function(s) s.Replace(vbCrLf, vbLf)).ToArray()
        Assert.Equal("SELECT   id," & vbLf & "         name" & vbLf & "FROM     " & table & vbLf & "WHERE    id = 1" & vbLf & "ORDER BY name", texts(0))
        Assert.Equal("--select id" & vbLf & "--from " & table, texts(1))
        Assert.Equal("select id" & vbLf & "from " & table, texts(2))
    End Sub

    <Fact>
    Public Sub SwitchToAnotherTable_rewrites_the_sql_and_lists_its_columns()
        Dim w = SqlWindow()
        Dim result = OnUi(Function()
                              w.ec.Text = ""
                              ' With an empty editor, the "table1" key and a table name write a
                              ' select-all query for that table and fill the column list; the
                              ' query is compared in lower case.
                              Handler(w, "item_clicked", "table1", table)
                              Return {w.ec.Text.Trim(), String.Join(",", w.lstcol.Items.Cast(Of Object))}
                          End Function)
        Assert.Equal("select * from " & table, result(0).ToLower())
        Assert.Equal("id,name", result(1))
    End Sub

    <Fact>
    Public Sub Analyse_counts_rows_distinct_values_and_duplicates()
        Dim w = SqlWindow()
        OnUi(Sub() Handler(w, "item_clicked", "table1", table))
        ' Counts the rows of the table switched to, 3 here.
        OnUi(Sub() w.menrows.PerformClick())
        Assert.Equal({"number_of_rows", "3"}, Shown(w))
        OnUi(Sub()
                 w.lstcol.SelectedItems.Clear()
                 ' Leaves only the name column selected, the column the distinct and duplicate
                 ' counts are taken on.
                 w.lstcol.SetSelected(w.lstcol.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "name"), True)
                 w.mendistinct.PerformClick()
             End Sub)
        ' The names one, two and two give 2 distinct values.
        Assert.Equal({"Distinct values", "2"}, Shown(w))
        OnUi(Sub() w.mendup.PerformClick())
        ' Only 'two' occurs more than once, twice.
        Assert.Equal({"name|count", "two|2"}, Shown(w))
    End Sub

    <Fact>
    Public Sub ColumnList_offers_the_columns_of_the_query_table()
        Dim w = SqlWindow()
        Dim items = OnUi(Function()
                             w.ec.Text = "SELECT  FROM " & table
                             ' Puts the caret in the gap between SELECT and FROM, where the column
                             ' list is asked for.
                             w.ec.CurrentPosition = New Point(8, 1)
                             w.menintcol.PerformClick()
                             ' The choices offered are read from the editor's context-choice list.
                             Return w.ec.ContextChoiceController.Items.Cast(Of Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem).Select(Function(i) i.Text).ToArray()
                         End Function)
        Assert.Equal({"id", "name"}, items)
    End Sub

    <Fact>
    Public Sub ExportToSqlWindow_writes_the_rows_into_a_new_sql_window()
        Dim w = SqlWindow()
        Dim text = OnUi(Function()
                            w.ec.Text = "SELECT id, name FROM " & table & " ORDER BY id"
                            w.menwin.PerformClick()
                            Dim target = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                            ' NotSame shows the rows went into a newly opened SQL window, not back
                            ' into the source window.
                            Assert.NotSame(w, target)
                            Return target.ec.Text
                        End Function)
        ' Empty entries are dropped, so trailing line breaks do not count as rows.
        Assert.Equal({"1,one", "2,two", "3,two"}, text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub History_lists_the_runs_and_retrieves_one_into_the_window()
        Dim w = SqlWindow()
        Dim earlier = "SELECT name FROM " & table & " WHERE id = 3"
        OnUi(Sub()
                 w.ec.Text = earlier
                 w.menrunquery.PerformClick()
                 ' Other text is put in before the history opens, so the retrieve is seen
                 ' replacing it.
                 w.ec.Text = "SELECT 1"
                 w.menhist.PerformClick()
             End Sub)
        Pump()
        Dim retrieved = OnUi(Function()
                                 ' Single also asserts that just one history window is open.
                                 Dim hist = Application.OpenForms.OfType(Of AQT.dbahist).Single()
                                 Dim xg = CType(Member(hist, "xgHist"), Xceed.Grid.GridControl)
                                 ' Last picks the latest of any rows holding the query's text in
                                 ' any cell.
                                 xg.CurrentRow = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Last(Function(r) r.Cells.Cast(Of Xceed.Grid.Cell).Any(Function(c) CStr(c.Value) = earlier))
                                 ' Retrieve writes the chosen query into the SQL window's editor,
                                 ' read back in the same UI call.
                                 Handler(hist, "comret_Click")
                                 Return w.ec.Text
                             End Function)
        Assert.Equal(earlier, retrieved.Trim())
    End Sub

    <Fact>
    Public Sub History_filter_with_a_minus_hides_the_runs_that_hold_the_text()
        Dim w = SqlWindow()
        ' The alias negfilt_col marks the run that the filter must hide.
        Dim hidden = "SELECT name AS negfilt_col FROM " & table & " WHERE id = 2"
        OnUi(Sub()
                 w.ec.Text = "SELECT name FROM " & table & " WHERE id = 1"
                 w.menrunquery.PerformClick()
                 w.ec.Text = hidden
                 w.menrunquery.PerformClick()
                 w.menhist.PerformClick()
             End Sub)
        Pump()
        Dim shown = OnUi(Function()
                             Dim hist = Application.OpenForms.OfType(Of AQT.dbahist).Last()
                             Dim xg = CType(Member(hist, "xgHist"), Xceed.Grid.GridControl)
                             ' A leading minus in the filter text hides the runs whose text holds
                             ' the rest; it is applied through the Go button's handler.
                             CType(Member(hist, "txtfilter"), TextBox).Text = "-negfilt_col"
                             Handler(hist, "btnfiltgo_Click")
                             ' Only rows still visible count; the third cell holds the run's SQL.
                             Dim r = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(d) d.Visible).Select(Function(d) CStr(d.Cells(2).Value)).ToList()
                             hist.Close()
                             Return r
                         End Function)
        ' NotEmpty ensures the filter did not simply hide every row.
        Assert.NotEmpty(shown)
        Assert.DoesNotContain(shown, Function(s) s.Contains("negfilt_col"))
    End Sub

    <Fact>
    Public Sub Open_reads_a_query_file_and_Save_is_refused_in_the_evaluation()
        Dim w = SqlWindow()
        Dim sql = "SELECT name FROM " & table & " WHERE id = 2"
        OnUi(Sub() w.ec.Text = "")
        ' Open works through the modal save dialog, so Dialog waits for it to show.
        Dim open = Dialog(Of AQT.dbasave)(w, "menget_Click")
        ' The file is written into the dialog's own directory, and the name is typed below without
        ' the extension the file carries.
        Dim file = OnUi(Function() IO.Path.Combine(CStr(Member(open, "fdir")).Replace("\", "/"), "jsql_open.sql"))
        IO.File.WriteAllText(file, sql)
        OnUi(Sub()
                 CType(Member(open, "txtfname"), TextBox).Text = "jsql_open"
                 CType(Member(open, "comok"), Button).PerformClick()
             End Sub)
        Pump()
        Assert.Equal(sql, OnUi(Function() w.ec.Text).Trim())
        OnUi(Sub()
                 w.ec.Text = "SELECT 2"
                 ' Save is tried with other text; as it is refused, the file must still hold the
                 ' first query.
                 w.mensave.PerformClick()
             End Sub)
        Pump()
        Dim kept = IO.File.ReadAllText(file)
        OnUi(Sub()
                 w.ec.Text = sql
                 Handler(w, "menclear_Click")
             End Sub)
        Assert.Equal(sql, kept)
        SyncLock Messages
            ' The refusal shows as a message that contains the text of AQT.Module1.unreg.
            Assert.Contains(Messages, Function(m) m.Contains(AQT.Module1.unreg))
        End SyncLock
    End Sub

    <Fact>
    Public Sub CreateBatchJob_saves_the_job_with_its_sql()
        Dim w = SqlWindow()
        Dim sql = "SELECT id FROM " & table & " WHERE id = 1"
        OnUi(Sub() w.ec.Text = sql)
        Dim add = Dialog(Of AQT.dbabatchadd)(w, "menbatch_Click")
        OnUi(Sub()
                 CType(Member(add, "txtname"), TextBox).Text = "jsql_job"
                 Dim save = CType(Member(add, "btnsave"), Button)
                 ' Next is clicked until Save becomes enabled, up to six times, so the test does
                 ' not hang on the number of wizard steps.
                 For i = 1 To 6
                     If Not save.Enabled Then CType(Member(add, "btnnext"), Button).PerformClick()
                 Next
                 save.PerformClick()
             End Sub)
        Pump(1000)
        SyncLock Messages
            Assert.Contains(Messages, Function(m) m.Contains("Job jsql_job saved"))
        End SyncLock
        ' Job files are searched recursively under HOME: one must be a .bat and one must hold the
        ' SQL.
        Dim files = IO.Directory.GetFiles(Environment.GetEnvironmentVariable("HOME"), "jsql_job*", IO.SearchOption.AllDirectories)
        Assert.Contains(files, Function(f) f.EndsWith(".bat"))
        Assert.Contains(files, Function(f) IO.File.ReadAllText(f).Contains(sql))
    End Sub

    ''' <summary>Wrap on a selection that ends inside a line leaves the rest of that line right after it; on a
    ''' selection that ends at a line end, the next line stays a line of its own.</summary>
    <Fact>
    Public Sub Wrap_leaves_the_text_after_the_selection_where_it_was()
        Dim w = SqlWindow()
        Dim sql = "select id from t" & vbCrLf & "select name from u"
        Dim texts = OnUi(Function()
                             w.ec.Text = sql
                             w.ec.SetSelection(1, 1, 10, 1)      ' "select id"
                             Handler(w, "menwrap60_Click")
                             Dim insideLine = w.ec.Text
                             w.ec.Text = sql
                             w.ec.SetSelection(1, 1, 17, 1)      ' the whole first line
                             Handler(w, "menwrap60_Click")
                             Return {insideLine, w.ec.Text}
                         End Function).Select(Function(s) s.Replace(vbCrLf, vbLf).TrimEnd(ControlChars.Lf)).ToArray()
        ' In both cases the text must come back exactly as given, with no line moved or joined.
        Assert.Equal("select id from t" & vbLf & "select name from u", texts(0))
        Assert.Equal("select id from t" & vbLf & "select name from u", texts(1))
    End Sub

    ''' <summary>Copy Cell Values to SQL formats each value by the type of its own column, also after the columns
    ''' were moved: a name moved in front of the number is pasted quoted, the number unquoted.</summary>
    <Fact>
    Public Sub CopyCellValuesToSql_formats_a_moved_column_by_its_own_type()
        Dim w = SqlWindow()
        Dim pasted = OnUi(Function()
                              ' Clicked again in Finally to switch back, since later tests share
                              ' this window and read results from data windows.
                              w.mendata.PerformClick()              ' results in the window's own grid
                              Try
                                  w.ec.Text = "SELECT id, name FROM " & table & " ORDER BY id"
                                  w.menrunquery.PerformClick()
                                  Dim xg = CType(Member(w, "current_xg"), Xceed.Grid.GridControl)
                                  ' Moves name to the front on screen only; the query's column
                                  ' order stays id, name.
                                  xg.Columns("name").VisibleIndex = 0
                                  CType(Member(w, "current_grdSel"), AQT.GridSelection).SetSelection(0, 0, 0, 1)
                                  w.ec.Text = ""
                                  w.CopyCellValueToSQLToolStripMenuItem.PerformClick()
                                  Return w.ec.Text
                              Finally
                                  w.mendata.PerformClick()
                              End Try
                          End Function)
        ' Values come in on-screen order: the name first and quoted, the id unquoted.
        Assert.Equal("'one',1", pasted.Trim())
    End Sub

    ''' <summary>With an unnamed query, the status bar's table field shows the table the window was switched to.</summary>
    <Fact>
    Public Sub SwitchToAnotherTable_shows_the_table_in_the_status_bar()
        Dim w = SqlWindow()
        Dim shown = OnUi(Function()
                             Handler(w, "item_clicked", "table1", table)
                             ' The status bar's table field is read right after the switch.
                             Return CType(Member(w, "statcol2"), ToolStripStatusLabel).Text
                         End Function)
        Assert.Contains(table, shown)
    End Sub

    ' ---- the batch job's export file mode ----

    ''' <summary>A file mode changed on the export step (Replace, then back to Create New) is saved as the one chosen last.</summary>
    <Fact>
    Public Sub CreateBatchJob_saves_the_file_mode_chosen_last()
        Dim w = SqlWindow()
        OnUi(Sub() w.ec.Text = "SELECT id FROM " & table & " WHERE id = 2")
        Dim add = Dialog(Of AQT.dbabatchadd)(w, "menbatch_Click")
        OnUi(Sub()
                 CType(Member(add, "txtname"), TextBox).Text = "bjfmode_job"
                 Dim nxt = CType(Member(add, "btnnext"), Button)
                 Dim mode = CType(Member(add, "cmbfilemode"), ComboBox)
                 nxt.PerformClick()               ' name, to the SQL step
                 nxt.PerformClick()               ' SQL, to the export step
                 mode.SelectedIndex = 1           ' Replace
                 nxt.PerformClick()               ' to the schedule step
                 ' Back on the export step, the mode is changed once more.
                 CType(Member(add, "btnprev"), Button).PerformClick()
                 mode.SelectedIndex = 0           ' Create New after all
                 nxt.PerformClick()
                 CType(Member(add, "btnsave"), Button).PerformClick()
             End Sub)
        Pump(1000)
        Dim files = IO.Directory.GetFiles(Environment.GetEnvironmentVariable("HOME"), "bjfmode_job*", IO.SearchOption.AllDirectories)
        ' One saved file must hold filemode=new and none filemode=replace, so the last choice is
        ' the one kept.
        Assert.Contains(files, Function(f) IO.File.ReadAllText(f).Contains("filemode=new"))
        Assert.DoesNotContain(files, Function(f) IO.File.ReadAllText(f).Contains("filemode=replace"))
    End Sub

End Class
