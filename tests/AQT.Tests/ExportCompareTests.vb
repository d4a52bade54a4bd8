''' <summary>
''' Export and schema compare on PostgreSQL (and MariaDB as a target), through the explorer's own
''' menu handlers with their dialogs answered as a user answers them: Export Data in each file
''' format, Export all tables in schema, the export script reused, the export
''' history, Export to Table from a MariaDB SQL window into PostgreSQL, and the
''' simple compares of two tables' definitions and of two schemas, and the scripted
''' schema compare.
''' </summary>
Public Class ExportCompareTests

    ''' <summary>
    ''' Matches public and non-public instance members, so Member and Handler reach form controls
    ''' and event handlers whatever their declared access; shared members are not matched.
    ''' </summary>
    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Looks the name up as a property first and as a field second; when neither exists GetField
    ''' returns Nothing and the GetValue call throws, so a misspelt name fails the test at once.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs a handler as a click would, with Nothing as sender and EventArgs.Empty, so the method
    ''' must take the usual (sender, e) pair and must not read its sender.
    ''' </summary>
    Private Shared Sub Handler(ByVal o As Object, ByVal name As String)
        o.GetType().GetMethod(name, Flags).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Creates a table named prefix plus eight hex characters of a new GUID, such as "xexp_"
    ''' followed by eight characters, so repeated runs never reuse a name; it then inserts each row
    ''' through a prepared statement and returns the generated name.
    ''' </summary>
    Private Shared Function NewTable(ByVal explorer As AQT.dbatab, ByVal prefix As String, ByVal columns As String, ByVal rows As String()()) As String
        Dim table = prefix & Guid.NewGuid.ToString("N").Substring(0, 8)
        OnUi(Sub()
                 Dim db = explorer.db.dbobj
                 ' ExecDirect must return 0; any other code fails here, before any row is
                 ' inserted.
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (" & columns & ")"))
                 For Each row In rows
                     Dim q = db.CreateQuery(-1)
                     Dim severe As Boolean
                     ' One placeholder per value: a row of three values gives "VALUES (?,?,?)".
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " VALUES (" & String.Join(",", row.Select(Function(v) "?")) & ")"))
                     For Each v In row
                         ' Each value gets a parameter registered with the same arguments whatever
                         ' the column type, so the AddParm calls always match the placeholders in
                         ' count.
                         q.AddParm("p", 12, 40, 0, True, 1)
                     Next
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     ' Execute results of 0 or 1 pass; anything higher fails with the query's own
                     ' error text as the message.
                     Assert.True(q.Execute(severe) <= 1, q.GetError)
                     ' Each row's query is closed before the next row creates its own.
                     q.CloseQuery("test")
                 Next
             End Sub)
        Return table
    End Function

    ''' <summary>
    ''' The result of the DROP is not checked, so cleanup in a Finally block goes on even if the
    ''' table is already gone.
    ''' </summary>
    Private Shared Sub Drop(ByVal explorer As AQT.dbatab, ByVal table As String)
        OnUi(Sub() explorer.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & table))
    End Sub

    ''' <summary>
    ''' Runs a query and returns each fetched row as its values joined by "|", with null values
    ''' written as "NULL".
    ''' </summary>
    Private Shared Function Rows(ByVal explorer As AQT.dbatab, ByVal sql As String) As String()
        Return OnUi(Function()
                        Dim q = explorer.db.dbobj.CreateQuery(-1)
                        Dim severe As Boolean
                        Assert.Equal(0, q.Prepare(sql))
                        Assert.True(q.Execute(severe) <= 1, q.GetError)
                        Dim r As New List(Of String)
                        Dim vals() As String = Nothing
                        ' Fetches until FetchOne returns something other than 0.
                        Do While q.FetchOne(vals, 0) = 0
                            ' The first element of vals is skipped: an array of Nothing, "1",
                            ' "ann" becomes "1|ann".
                            r.Add(String.Join("|", vals.Skip(1).Select(Function(v) If(v Is Nothing, "NULL", v))))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>
    ''' Each data row becomes its cell values joined by "|"; CStr turns a Nothing cell into "",
    ''' which is why expected rows contain "||".
    ''' </summary>
    Private Shared Function GridText(ByVal xg As Xceed.Grid.GridControl) As String()
        Return xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    ''' <summary>A new directory for the files of one test, written the Windows way as the program expects.</summary>
    Private Shared Function NewDir(ByVal prefix As String) As String
        ' Eight hex characters of a new GUID keep each test's directory apart.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), prefix & Guid.NewGuid.ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(dir)
        ' The program is handed backslash paths; the tests turn them back with Replace("\", "/")
        ' before reading or deleting through IO themselves.
        Return dir.Replace("/", "\")
    End Function

    ''' <summary>Waits until the program shows a form of the given type.</summary>
    Private Shared Function WaitForForm(Of T As Form)() As T
        ' Polls at most 100 times, 200 ms apart, so about 20 seconds; each poll reads
        ' Application.OpenForms through OnUi, and only a visible form of type T counts.
        For i = 1 To 100
            Threading.Thread.Sleep(200)
            Dim f = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If f IsNot Nothing Then Return f
        Next
        ' On timeout the failure text carries the collected Messages, showing what the program
        ' displayed instead of the form.
        Assert.True(False, GetType(T).Name & " did not open: " & String.Join(" / ", Messages))
        ' Never reached, since Assert.True(False, …) throws first; it only satisfies the
        ' function's return.
        Return Nothing
    End Function

    ''' <summary>Clicks a schema in the explorer's tree and, when given, a table in its object list, as a user does.</summary>
    Private Shared Sub SelectTable(ByVal explorer As AQT.dbatab, ByVal schema As String, ByVal table As String)
        OnUi(Sub()
                 ' The tree handler runs first, before the schema node is looked up, so schemas
                 ' created by the test can be found; the lookup takes the children two levels
                 ' below the first root node.
                 Handler(explorer, "menreftv_Click")
                 Dim tv = CType(Member(explorer, "tv"), TreeView)
                 tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = schema)
                 ' The object-list handler runs only after the schema node is selected, so it
                 ' works on that schema; Pump then lets the UI settle before the grid is read.
                 Handler(explorer, "menrefm_Click")
             End Sub)
        Pump()
        ' An empty table name stops after the schema is chosen, which the schema compare test
        ' uses.
        If table = "" Then Return
        OnUi(Sub()
                 Dim xg = CType(Member(explorer, "xgtab"), Xceed.Grid.GridControl)
                 ' The first cell only has to end with the table name; the Tname assertion then
                 ' proves the explorer took that row as its current table.
                 xg.CurrentRow = xg.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).EndsWith(table))
                 Assert.Equal(table, explorer.Tname)
             End Sub)
    End Sub

    ''' <summary>
    ''' Tools > Export Data on the explorer's current table. In the export dialog that it shows,
    ''' the format is picked in the tree and the file name typed; then work runs (before Run is clicked).
    ''' </summary>
    Private Shared Function ExportDialog(ByVal explorer As AQT.dbatab, ByVal format As String, ByVal file As String, ByVal work As Action(Of AQT.dbaoutput)) As String
        ' The click is queued with BeginInvoke rather than called, because the handler opens the
        ' export dialog and would not return until it closes; the test thread waits for the dialog
        ' instead.
        MdiForm.BeginInvoke(Sub() Handler(explorer, "menexport_Click"))
        Dim dialog = WaitForForm(Of AQT.dbaoutput)()
        OnUi(Sub()
                 ' The format is picked before the file name is typed, and work runs in the same
                 ' UI call, so Run sees both values.
                 dialog.nodeclick(format)
                 dialog.cmbfile.Text = file
                 work(dialog)
             End Sub)
        ' Lets the export started by work finish before the dialog is disposed and the status
        ' read.
        Pump()
        Return OnUi(Function()
                        dialog.Dispose() ' the program leaves its modal dialogs to the finalizer, which fails under Mono at exit
                        ' The explorer's status text is returned and used only in failure
                        ' messages.
                        Return CStr(Member(explorer, "ToolStripStatusLabel1").Text)
                    End Function)
    End Function

    ''' <summary>
    ''' Runs the dialog with Run clicked, checks that the file exists and returns its text with
    ''' carriage returns removed, so expected text uses vbLf on every platform.
    ''' </summary>
    Private Shared Function Export(ByVal explorer As AQT.dbatab, ByVal format As String, ByVal file As String) As String
        Dim status = ExportDialog(explorer, format, file, Sub(d) d.comrun.PerformClick())
        ' The dialog was given a backslash path; the file system is read with forward slashes.
        Dim unixFile = file.Replace("\", "/")
        Assert.True(IO.File.Exists(unixFile), "no file written: " & status & " / " & String.Join(" / ", Messages))
        Return IO.File.ReadAllText(unixFile).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub ExportData_writes_the_table_in_each_file_format()
        Dim explorer = Connect("AQTPostgres")
        ' The second name holds a comma, so the delimited formats must quote or keep it intact.
        Dim table = NewTable(explorer, "xexp_", "id INTEGER, name VARCHAR(20), amount DECIMAL(8,2)", {({"1", "ann", "1.50"}), ({"2", "bob, jr", "20.00"})})
        Dim dir = NewDir("xexp_")
        Try
            SelectTable(explorer, "public", table)
            Dim out = Function(fmt As String) Export(explorer, fmt, dir & "\" & fmt & ".out")
            ' Delimited output quotes the text column and leaves numbers bare: the first row
            ' becomes 1,"ann",1.50.
            Assert.Equal("id,name,amount" & vbLf & "1,""ann"",1.50" & vbLf & "2,""bob, jr"",20.00" & vbLf, out("del"))
            ' Fixed-width lines are compared with trailing spaces trimmed and empty lines dropped,
            ' so only the column padding between values matters.
            Assert.Equal({"id          name                amount", "1           ann                 1.50", "2           bob, jr             20.00"},
                         out("fixed").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd()).ToArray())
            Dim html = out("html")
            Assert.Contains("<th>id</th>" & vbLf & "<th>name</th>" & vbLf & "<th>amount</th>", html)
            Assert.Contains("<td class=evenrows>bob, jr</td>", html)
            ' Insert statements qualify the table with its schema and put text in single quotes.
            Assert.Equal("Insert into public." & table & " values(1, 'ann', 1.50);" & vbLf & "Insert into public." & table & " values(2, 'bob, jr', 20.00);" & vbLf, out("insert"))
            Dim doc = System.Xml.Linq.XDocument.Parse(out("xml"))
            ' Each child element of the XML root holds one row, with its columns as attributes.
            Assert.Equal({"1|ann|1.50", "2|bob, jr|20.00"}, doc.Root.Elements().Select(Function(e) e.Attribute("id").Value & "|" & e.Attribute("name").Value & "|" & e.Attribute("amount").Value).ToArray())
            Dim json = out("json")
            Assert.Contains("""name"":""bob, jr""", json)
            ' JSON writes the decimal unquoted, keeping both decimals.
            Assert.Contains("""amount"":20.00", json)
            ' In grid output the rows start after three lines; each value, the last included, is
            ' followed by a tab.
            Assert.Equal({"1" & vbTab & "ann" & vbTab & "1.50" & vbTab, "2" & vbTab & "bob, jr" & vbTab & "20.00" & vbTab}, out("grid").Split({vbLf}, StringSplitOptions.None).Skip(3).Take(2).ToArray())
        Finally
            Drop(explorer, table)
            ' The directory is deleted through its forward-slash form.
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub InsertColumnNames_copied_from_a_table_replace_the_names()
        Dim explorer = Connect("AQTPostgres")
        ' Neither table needs rows; only their column names are compared.
        Dim source = NewTable(explorer, "xicn_src_", "id INTEGER, name VARCHAR(20)", {})
        Dim target = NewTable(explorer, "xicn_tgt_", "tid INTEGER, tname VARCHAR(20)", {})
        Try
            SelectTable(explorer, "public", source)
            MdiForm.BeginInvoke(Sub() Handler(explorer, "menexport_Click"))
            Dim dialog = WaitForForm(Of AQT.dbaoutput)()
            OnUi(Sub()
                     ' The insert format is chosen before the column-names button, whose handler
                     ' is queued because it opens a modal dialog.
                     dialog.nodeclick("insert")
                     MdiForm.BeginInvoke(Sub() Handler(dialog, "comcol_Click"))
                 End Sub)
            Dim names = WaitForForm(Of AQT.dbainsertc)()
            ' The copy button is queued too: it opens the table picker, which must be answered
            ' from this thread.
            OnUi(Sub() MdiForm.BeginInvoke(Sub() Handler(names, "comcopy_Click")))
            Dim pick = WaitForForm(Of AQT.dbanewtab)()
            ' Lets the picker fill its grid before a row is looked for.
            Pump()
            OnUi(Sub()
                     Dim xg = CType(Member(pick, "xgNewTab"), Xceed.Grid.GridControl)
                     ' The cell text is trimmed before the exact match with the target name.
                     xg.CurrentRow = xg.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim() = target)
                     pick.comok.PerformClick()
                 End Sub)
            Pump()
            Dim shown = OnUi(Function()
                                 ' The second cell of each column-names row; after the copy these
                                 ' must be the target's tid and tname, not the source's id and
                                 ' name.
                                 Dim r = CType(Member(names, "xgcols"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(d) CStr(d.Cells(1).Value)).ToArray()
                                 ' Windows close innermost first, each followed by Pump, and the
                                 ' two dialogs are disposed explicitly at the end, as ExportDialog
                                 ' does for its dialog.
                                 names.Close()
                                 Return r
                             End Function)
            Pump()
            OnUi(Sub() dialog.Close())
            Pump()
            OnUi(Sub()
                     dialog.Dispose()
                     pick.Dispose()
                 End Sub)
            Assert.Equal({"tid", "tname"}, shown)
        Finally
            Drop(explorer, source)
            Drop(explorer, target)
        End Try
    End Sub

    <Fact>
    Public Sub ExportAllTablesInSchema_writes_one_file_per_table()
        Dim explorer = Connect("AQTPostgres")
        ' Both tables share a prefix with its own random part, so the dialog's filter matches
        ' exactly these two.
        Dim prefix = "xall" & Guid.NewGuid.ToString("N").Substring(0, 6) & "_"
        Dim t1 = NewTable(explorer, prefix & "a", "id INTEGER", {({"1"}), ({"2"})})
        Dim t2 = NewTable(explorer, prefix & "b", "name VARCHAR(10)", {({"x"})})
        Dim dir = NewDir("xall_")
        Try
            SelectTable(explorer, "public", t1)
            ' Called directly rather than queued; the test still waits for the dialog to show
            ' afterwards.
            OnUi(Sub() Handler(explorer, "menexportall_Click"))
            Dim dialog = WaitForForm(Of AQT.dbaoutput)()
            Pump()
            Dim status = OnUi(Function()
                                  ' the user filters the tables, selects them all, picks a file name per table and runs
                                  dialog.txtfilter.Text = prefix
                                  dialog.btnselall.PerformClick()
                                  dialog.nodeclick("del")
                                  ' The "<table>" part of the name is filled per table, as the two
                                  ' file paths asserted below show.
                                  dialog.cmbfile.Text = dir & "\<table>.csv"
                                  dialog.comrun.PerformClick()
                                  ' The status is read while the dialog is still open, before
                                  ' Close.
                                  Dim st = dialog.statmsg.Text
                                  dialog.Close()
                                  Return st
                              End Function)
            Assert.StartsWith("Completed after processing 2 tables. All tables exported successfully", status)
            ' The integer column comes out bare and the text column quoted, as "x" in the second
            ' file shows.
            Assert.Equal("id" & vbLf & "1" & vbLf & "2" & vbLf, IO.File.ReadAllText(dir.Replace("\", "/") & "/" & t1 & ".csv").Replace(vbCr, ""))
            Assert.Equal("name" & vbLf & """x""" & vbLf, IO.File.ReadAllText(dir.Replace("\", "/") & "/" & t2 & ".csv").Replace(vbCr, ""))
        Finally
            Drop(explorer, t1)
            Drop(explorer, t2)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportScript_shown_by_the_dialog_runs_the_same_export_again()
        Dim explorer = Connect("AQTPostgres")
        Dim table = NewTable(explorer, "xscr_", "id INTEGER, name VARCHAR(20)", {({"1", "ann"}), ({"2", "bob"})})
        Dim dir = NewDir("xscr_")
        Try
            SelectTable(explorer, "public", table)
            ' Filled by the delegate queued inside the dialog's work below.
            Dim script As String = Nothing
            ExportDialog(explorer, "json", dir & "\first.json",
                         Sub(d)
                             ' File > View Export script: its text is read from the window it shows, which is then closed
                             d.BeginInvoke(Sub()
                                               ' Queued before the menu click, so it runs from the
                                               ' message loop of the window that click shows,
                                               ' copies its text and closes it, letting
                                               ' PerformClick return.
                                               Dim box = AQT.My.MyProject.Forms.dbamsgbox
                                               script = box.txtmsg.Text
                                               box.Close()
                                               box.Dispose()
                                           End Sub)
                             d.meng.PerformClick()
                             ' Run then makes the first export, whose file the rerun must match.
                             d.comrun.PerformClick()
                         End Sub)
            ' The script begins with the file and type the dialog was given.
            Assert.StartsWith("--aqt export,file=""" & dir & "\first.json"",type=json,", script)
            ' the script runs again with a plain file name, which the program puts in its export directory
            Dim second = "xscr_" & Guid.NewGuid.ToString("N") & ".json"
            Dim written = OnUi(Function()
                                   Dim stmts As New Collection
                                   ' The full path is swapped for a bare name, and the script
                                   ' statement is followed by the query it applies to.
                                   stmts.Add(script.Replace(dir & "\first.json", second))
                                   stmts.Add("SELECT * FROM public." & table)
                                   Dim result = "", ok As Boolean
                                   ' The same do_sql_mult call as RunExportScript below; ok
                                   ' reports success and result carries text for the failure
                                   ' message.
                                   AQT.Module1.do_sql_mult(explorer.db, stmts, result, ok, "", True, False, False, "", True, 1, False, "", New AQT.AQTQueryReq, Nothing, Nothing, "S")
                                   Assert.True(ok, result)
                                   ' A bare file name resolves in opt.DefaultExportDirectory, so
                                   ' the file is looked for there.
                                   Return (AQT.Module1.opt.DefaultExportDirectory & "\" & second).Replace("\", "/")
                               End Function)
            ' The rerun must reproduce the first export's text exactly.
            Assert.Equal(IO.File.ReadAllText(dir.Replace("\", "/") & "/first.json"), IO.File.ReadAllText(written))
            IO.File.Delete(written)
        Finally
            Drop(explorer, table)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportHistory_lists_the_export_just_made()
        Dim explorer = Connect("AQTPostgres")
        Dim table = NewTable(explorer, "xhist_", "id INTEGER", {({"1"}), ({"2"}), ({"3"})})
        Dim dir = NewDir("xhist_")
        Try
            SelectTable(explorer, "public", table)
            ExportDialog(explorer, "del", dir & "\hist.csv",
                         Sub(d)
                             ' History is switched on before Run so this export is recorded.
                             d.chkhist.Checked = True
                             d.comrun.PerformClick()
                         End Sub)
            Dim shown = OnUi(Function()
                                 Handler(explorer, "menexphist_Click")
                                 Dim hist = AQT.My.MyProject.Forms.dbaexporthist
                                 Dim r = GridText(CType(Member(hist, "xgHist"), Xceed.Grid.GridControl))
                                 hist.Close()
                                 Return r
                             End Function)
            ' A history row must name both the file and the explorer's database.
            Assert.Contains(shown, Function(r) r.Contains("hist.csv") And r.Contains(explorer.db.name))
        Finally
            Drop(explorer, table)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportHistory_opened_from_another_file_lists_that_file_s_jobs()
        Dim explorer = Connect("AQTPostgres")
        Dim dir = NewDir("xhfile_")
        Dim file = dir.Replace("\", "/") & "/xhfile_hist.txt"
        ' One semicolon-separated history record; its job field "xhfile_joba.bat" must appear in
        ' the job list without the extension, after "All".
        IO.File.WriteAllText(file, "2026-01-01 10:00:00;out.csv;;3;aqtsample;;;;xhfile_joba.bat;1;;N" & vbCrLf)
        Try
            Dim hist = OnUi(Function()
                                Handler(explorer, "menexphist_Click")
                                Return AQT.My.MyProject.Forms.dbaexporthist
                            End Function)
            ' WithFileDialog answers the open-file dialog that menopen_Click shows with this file.
            WithFileDialog(False, file, Sub() Handler(hist, "menopen_Click"))
            Dim jobs = OnUi(Function()
                                ' The job list's items are read as text before the window closes.
                                Dim r = hist.cmbjob.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray()
                                hist.Close()
                                Return r
                            End Function)
            Assert.Equal({"All", "xhfile_joba"}, jobs)
        Finally
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportToTable_copies_the_query_rows_into_a_new_table_of_another_database()
        Dim source = Connect("AQTMariaDB")
        Dim target = Connect("AQTPostgres")
        ' The table is created in the MariaDB source; the copy will be made in PostgreSQL.
        Dim table = NewTable(source, "xtab_", "id INTEGER, name VARCHAR(20)", {({"1", "ann"}), ({"2", "bob"})})
        Dim copy = table & "_copy"
        Try
            ' SQL window > Export to Table: the dialog takes the target database and a new table name
            Dim w = OnUi(Function()
                             Handler(source, "mensql_Click")
                             ' The handler opens a SQL window that becomes the active MDI child,
                             ' and the query is typed into it.
                             Dim sw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                             sw.ec.Text = "SELECT id, name FROM " & table & " ORDER BY id"
                             Return sw
                         End Function)
            Pump()
            ' Queued because the handler opens the modal table-export dialog.
            MdiForm.BeginInvoke(Sub() Handler(w, "menload_Click"))
            Dim dialog = WaitForForm(Of AQT.dbatabexp)()
            Dim status = OnUi(Function()
                                  ' The target is chosen by database name and the new table by the
                                  ' text typed.
                                  dialog.cmbdbs.Text = target.db.name
                                  dialog.txttable.Text = copy
                                  dialog.comok.PerformClick()
                                  ' The status is read after OK and before Cancel closes the
                                  ' dialog.
                                  Dim st = dialog.tsl1.Text
                                  dialog.comcan.PerformClick()
                                  dialog.Dispose()
                                  Return st
                              End Function)
            ' "Loaded OK=2" reports the two source rows copied.
            Assert.StartsWith("Loaded OK=2", status)
            Assert.Equal({"1|ann", "2|bob"}, Rows(target, "SELECT id, name FROM " & copy & " ORDER BY id"))
            OnUi(Sub() w.Close())
        Finally
            Drop(source, table)
            ' The copy lives in the target database, so it is dropped through that connection.
            Drop(target, copy)
        End Try
    End Sub

    <Fact>
    Public Sub CompareDefinition_shows_the_column_differences_of_two_tables()
        Dim explorer = Connect("AQTPostgres")
        Dim t1 = NewTable(explorer, "pcmp1_", "id INTEGER, name VARCHAR(20), amount DECIMAL(8,2)", {})
        Dim t2 = NewTable(explorer, "pcmp2_", "id INTEGER, name VARCHAR(30), created DATE", {})
        Try
            ' Simple Compare > Compare definition to another table: the other table is picked in dbanewtab
            SelectTable(explorer, "public", t1)
            ' Queued because the compare handler opens the modal table picker.
            MdiForm.BeginInvoke(Sub() Handler(explorer, "mencompare_Click"))
            Dim pick = WaitForForm(Of AQT.dbanewtab)()
            Pump()
            OnUi(Sub()
                     Dim xg = CType(Member(pick, "xgNewTab"), Xceed.Grid.GridControl)
                     ' The other table is found by trimmed first cell, as in the insert-column
                     ' test.
                     xg.CurrentRow = xg.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim() = t2)
                     pick.comok.PerformClick()
                 End Sub)
            ' The compare window appears once the picker's OK is handled.
            Dim comp = WaitForForm(Of AQT.dbacomp)()
            Pump()
            Dim shown = OnUi(Function()
                                 Dim r = GridText(CType(Member(comp, "xgcomp"), Xceed.Grid.GridControl))
                                 Dim st = CType(Member(comp, "statmsg"), StatusStrip).Items(0).Text
                                 comp.Close()
                                 comp.Dispose()
                                 pick.Dispose()
                                 Return New With {.Rows = r, .Status = st}
                             End Function)
            ' Columns are paired by position: id matches; name differs only in length (20 against
            ' 30); amount against created differs in name, type, length and scale, and each pair's
            ' result lists what differs.
            Assert.Equal({"id|INT4|10||Y|id|INT4|10||Y|OK", "name|VARCHAR|20||Y|name|VARCHAR|30||Y|len",
                          "amount|NUMERIC|8|2|Y|created|DATE|10||Y|name,type,len,scale"}, shown.Rows)
            ' Any difference in a pair makes the whole result "Tables are different".
            Assert.Equal("Tables are different", shown.Status)
        Finally
            Drop(explorer, t1)
            Drop(explorer, t2)
        End Try
    End Sub

    ''' <summary>Two new schemas: one table the same in both, one with a longer column in the second, and one only in each.</summary>
    Private Shared Function NewSchemas(ByVal explorer As AQT.dbatab) As String()
        ' Six random hex characters per schema keep each run's schemas apart.
        Dim s1 = "pcs1_" & Guid.NewGuid.ToString("N").Substring(0, 6), s2 = "pcs2_" & Guid.NewGuid.ToString("N").Substring(0, 6)
        OnUi(Sub()
                 For Each ddl In {"CREATE SCHEMA " & s1, "CREATE SCHEMA " & s2,
                                  "CREATE TABLE " & s1 & ".same (id INTEGER)", "CREATE TABLE " & s2 & ".same (id INTEGER)",
                                  "CREATE TABLE " & s1 & ".changed (id INTEGER, name VARCHAR(20))", "CREATE TABLE " & s2 & ".changed (id INTEGER, name VARCHAR(30))",
                                  "CREATE TABLE " & s1 & ".only1 (id INTEGER)", "CREATE TABLE " & s2 & ".only2 (id INTEGER)"}
                     ' Every DDL statement must return 0, so a failed schema or table stops the
                     ' test here.
                     Assert.Equal(0, explorer.db.dbobj.CreateQuery(-1).ExecDirect(ddl))
                 Next
             End Sub)
        Return {s1, s2}
    End Function

    Private Shared Sub DropSchemas(ByVal explorer As AQT.dbatab, ByVal schemas As String())
        OnUi(Sub()
                 For Each s In schemas
                     ' CASCADE drops each schema with its tables; results are ignored so cleanup
                     ' always completes, and the tree handler then runs after the drops.
                     explorer.db.dbobj.CreateQuery(-1).ExecDirect("DROP SCHEMA " & s & " CASCADE")
                 Next
                 Handler(explorer, "menreftv_Click")
             End Sub)
    End Sub

    <Fact>
    Public Sub CompareSchemas_lists_the_tables_that_differ()
        Dim explorer = Connect("AQTPostgres")
        Dim schemas = NewSchemas(explorer)
        Try
            ' Simple Compare > Compare all tables in schema: the other schema is picked in dbanewtab's tree
            SelectTable(explorer, schemas(0), "")
            MdiForm.BeginInvoke(Sub() Handler(explorer, "mencomps_Click"))
            Dim pick = WaitForForm(Of AQT.dbanewtab)()
            Pump()
            OnUi(Sub()
                     Dim tv = CType(Member(pick, "tv"), TreeView)
                     ' The second schema is picked in the picker's own tree, along the same
                     ' two-level path used in SelectTable.
                     tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = schemas(1))
                     pick.comok.PerformClick()
                 End Sub)
            Dim comp = WaitForForm(Of AQT.dbacomplist)()
            Dim shown = OnUi(Function()
                                 ' The option is set before comdoit is clicked, and the grid and
                                 ' status are read right after, in the same UI call.
                                 CType(Member(comp, "_optwhat_1"), RadioButton).Checked = True
                                 CType(Member(comp, "comdoit"), Button).PerformClick()
                                 Dim r = GridText(CType(Member(comp, "xgcomp"), Xceed.Grid.GridControl))
                                 Dim st = CType(Member(comp, "ToolStripStatusLabel1"), ToolStripStatusLabel).Text
                                 comp.Close()
                                 pick.Dispose()
                                 Return New With {.Rows = r, .Status = st}
                             End Function)
            ' Rows come ordered by table name; a table missing from one schema leaves that side's
            ' cells empty.
            Assert.Equal({"changed||changed||Cols different: Column 2", "only1||||Table not in Schema2", "||only2||Table not in Schema1", "same||same||OK"}, shown.Rows)
            ' Four tables were compared; same is the only one without a difference, hence 3.
            Assert.Equal("4 tables compared. 3 differences found.", shown.Status)
        Finally
            DropSchemas(explorer, schemas)
        End Try
    End Sub

    <Fact>
    Public Sub CompSchema_command_writes_the_differences_to_its_report_file()
        Dim explorer = Connect("AQTPostgres")
        Dim schemas = NewSchemas(explorer)
        Dim dir = NewDir("pcsf_")
        Try
            Dim res = OnUi(Function()
                               Dim db As AQT.AQTDatabase = explorer.db, newdb As AQT.AQTDatabase = Nothing
                               Dim r As String = ""
                               ' Both schemas come from the same database, full method, report
                               ' only differences, replacing any earlier file; an empty err means
                               ' the command was accepted.
                               Dim err = AQT.Module2.interpret_aqtcomm("--aqt compschema,dbs1=" & db.name & ",schema1=" & schemas(0) & ",dbs2=" & db.name & ",schema2=" & schemas(1) &
                                                                       ",method=full,report=diff,filemode=replace,file=" & dir & "\report.txt", db, newdb, r)
                               Assert.True(err = "", err)
                               Return r
                           End Function)
            Dim report = IO.File.ReadAllText(dir.Replace("\", "/") & "/report.txt")
            Assert.Equal("Command Processed OK", res)
            ' Carriage returns are removed and empty lines dropped before the report is split.
            Dim lines = report.Replace(vbCr, "").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Only tabbed lines not starting with "Table" are kept; "same" must be absent because
            ' report=diff leaves out tables that match.
            Assert.Equal({"changed" & vbTab & vbTab & vbTab & "Cols different: Column 2", "only1" & vbTab & vbTab & vbTab & "Table not in Schema2",
                          "only2" & vbTab & vbTab & vbTab & "Table not in Schema1"}, lines.Where(Function(l) l.Contains(vbTab) And Not l.StartsWith("Table")).ToArray())
            Assert.Contains("4 tables compared. 3 differences found.", lines)
        Finally
            DropSchemas(explorer, schemas)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    ' --- export script statements on plain input ---

    ''' <summary>Runs an export script statement ($dir stands for a new directory) and its query through the program's script runner, error dialogs answered with OK; the directory.</summary>
    Private Shared Function RunExportScript(ByVal explorer As AQT.dbatab, ByVal export As String, ByVal sql As String) As String
        ' Forward slashes here, since $dir is put into the script's file paths and the tests read
        ' the files through IO directly.
        Dim dir = NewDir("xstmt_").Replace("\", "/")
        Dim result = "", ok As Boolean
        ' ErrorsOf gathers the error dialogs raised while the script runs; the test passes only
        ' when ok is True and none were raised.
        Dim errors = AdminHost.ErrorsOf(Sub() OnUi(Sub()
                                                       ' The export statement comes first, then the query
                                                       ' whose rows it writes.
                                                       Dim stmts As New Collection From {export.Replace("$dir", dir), sql}
                                                       AQT.Module1.do_sql_mult(explorer.db, stmts, result, ok, "", True, False, False, "", True, 1, False, "", New AQT.AQTQueryReq, Nothing, Nothing, "S")
                                                   End Sub))
        Assert.True(ok And errors.Count = 0, result & " / " & String.Join(" / ", errors))
        Return dir
    End Function

    <Fact>
    Public Sub ExportScript_in_fast_mode_appending_to_a_new_file_creates_it()
        Dim explorer = Connect("AQTPostgres")
        ' Appending in fast mode to a file that does not exist yet must create it.
        Dim dir = RunExportScript(explorer, "--aqt export,file=$dir/new.csv,type=csv,filemode=append,fastmode=yes,prompt=no", "SELECT 'ann,1' AS line")
        Try
            Assert.True(IO.File.Exists(dir & "/new.csv"), "no file written: " & String.Join(" / ", Messages))
            Assert.Contains("ann", IO.File.ReadAllText(dir & "/new.csv"))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportScript_to_json_split_by_file_limit_writes_valid_json_in_every_file()
        Dim explorer = Connect("AQTPostgres")
        ' A limit of one row per file with two rows must give two files.
        Dim dir = RunExportScript(explorer, "--aqt export,file=$dir/xjson_rows.json,type=json,multfiles=yes,filelimit=1,prompt=no", "SELECT 1 AS id UNION ALL SELECT 2")
        Try
            Dim files = IO.Directory.GetFiles(dir, "*.json")
            Assert.Equal(2, files.Length)
            For Each f In files
                ' After spaces are removed no file may hold ",{", so no file lists a second object
                ' after a comma.
                Assert.DoesNotContain(",{", IO.File.ReadAllText(f).Replace(" ", ""))
            Next
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportScript_to_XmlDataset_escapes_an_ampersand_in_a_column_name()
        Dim explorer = Connect("AQTPostgres")
        ' The column alias holds an ampersand; XDocument.Parse throws if it is written unescaped.
        Dim dir = RunExportScript(explorer, "--aqt export,file=$dir/ds.xml,type=xml,xmlformat=XmlDataset,prompt=no", "SELECT 1 AS ""a&b""")
        Try
            Dim doc = System.Xml.Linq.XDocument.Parse(IO.File.ReadAllText(dir & "/ds.xml"))
            Assert.Contains("a&b", doc.Descendants("column").Select(Function(e) e.Value))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' A batch job's native Excel export into a workbook that another program holds open (it may read
    ''' it, not write it): the save fails and the job's log says so.
    ''' </summary>
    <Fact>
    Public Sub Native_Excel_export_whose_save_fails_says_so_in_the_batch_log()
        Dim explorer = Connect("AQTPostgres")
        Dim table = NewTable(explorer, "xlsave_", "id INTEGER", {({"1"})})
        Dim dir = NewDir("xlsave_")
        ' a name with no folder goes to the default export folder
        Dim book = OnUi(Function() (AQT.Module1.opt.DefaultExportDirectory & "\" & table & ".xlsx").Replace("\", "/"))
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(book))
            ' A workbook with a different sheet is created first, so the file exists before the
            ' job runs.
            Using p As New OfficeOpenXml.ExcelPackage()
                p.Workbook.Worksheets.Add("Other").Cells(1, 1).Value = "x"
                p.SaveAs(New IO.FileInfo(book))
            End Using
            IO.File.WriteAllText(dir.Replace("\", "/") & "/main.sql",
                "--aqt use,dbs=" & OnUi(Function() explorer.db.name) & vbLf &
                "--aqt export,file=" & table & ".xlsx,type=excel,xlnative=yes,xlfiletype=xlsx,sheet=People,header=yes,prompt=no" & vbLf &
                "SELECT id FROM " & table & ";" & vbLf)
            ' The workbook is held open for reading with FileShare.Read only: others may read it
            ' but not write, so the job's save must fail.
            Using held As New IO.FileStream(book, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                OnUi(Sub()
                         ' The collection's count is kept so the parameters added by the batch run
                         ' can be removed afterwards.
                         Dim parms = AQT.Module1.batch_parms.Count
                         Try
                             ' The startup command names the SQL file and the log; run.log is then
                             ' read from the same directory.
                             AQT.Modbatch.check_startup_command("sqlfile=" & dir & "\main.sql,logfile=run.log")
                             AQT.Modbatch.process_batch_file(Nothing, AQT.Module1.batchfile, ";", 1, New AQT.ModExport.export_options_type(False), False, Nothing)
                         Finally
                             ' Module-level batch state is reset in Finally, even when the job
                             ' throws, so later tests in the process do not run in batch mode.
                             AQT.Module1.batchmode = False
                             AQT.Module1.batchfile = ""
                             AQT.Module1.batchlog = ""
                             AQT.Module1.ExitCode = 0
                             While AQT.Module1.batch_parms.Count > parms
                                 ' Collection indexes start at 1, so removing at Count drops the
                                 ' last item until the earlier count is back.
                                 AQT.Module1.batch_parms.Remove(AQT.Module1.batch_parms.Count)
                             End While
                         End Try
                     End Sub)
            End Using
            ' The log must report the failed save.
            Assert.Contains("Processing error at SaveExcelFile", IO.File.ReadAllText(dir.Replace("\", "/") & "/run.log"))
        Finally
            Drop(explorer, table)
            IO.File.Delete(book)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportData_to_native_Excel_without_an_extension_names_the_file_xlsx()
        Dim explorer = Connect("AQTPostgres")
        Dim table = NewTable(explorer, "xlnat_", "id INTEGER", {({"1"})})
        Dim dir = NewDir("xlnat_")
        Try
            SelectTable(explorer, "public", table)
            ExportDialog(explorer, "excel", dir & "\xlnat_book",
                         Sub(d)
                             d.chkxlnative.Checked = True
                             d.comrun.PerformClick()
                         End Sub)
            ' The directory must hold exactly one file, the given name with ".xlsx" added.
            Assert.Equal({"xlnat_book.xlsx"}, IO.Directory.GetFiles(dir.Replace("\", "/")).Select(Function(f) IO.Path.GetFileName(f)).ToArray())
        Finally
            Drop(explorer, table)
            IO.Directory.Delete(dir.Replace("\", "/"), True)
        End Try
    End Sub

End Class
