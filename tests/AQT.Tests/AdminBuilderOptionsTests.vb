''' <summary>
''' The explorer's Simple DDL Generator; the query builder (related table
''' and its join, joins/where/order regenerated and run, union full SQL, send to the SQL window,
''' Save As refused in the evaluation); Options OK saved and read back; the registration
''' screen refusing a key that is not valid and the about screen. PostgreSQL tables of their
''' own: adm_items (id, name) and adm_parts (part_no, item_id referencing adm_items, qty).
''' </summary>
Public Class AdminBuilderOptionsTests

    ''' <summary>
    ''' Public and non-public instance members are both searched, so reflection reaches the forms'
    ''' private handlers and fields; shared members are not found with these flags.
    ''' </summary>
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
    ''' <summary>
    ''' Shared by every test of the class: set once the two PostgreSQL tables are made and filled,
    ''' so later ExplorerOn calls skip the drop, create and insert steps.
    ''' </summary>
    Private Shared made As Boolean

    ''' <summary>Runs a private handler of one of the program's forms, as its menu item runs it.</summary>
    Private Shared Sub Handler(ByVal o As Object, ByVal name As String)
        ' The handler gets Nothing as sender and EventArgs.Empty, as a menu click passes them; if
        ' no method has that name, GetMethod returns Nothing and the call fails with a
        ' NullReferenceException.
        o.GetType().GetMethod(name, Flags).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The PostgreSQL explorer with schema public chosen in its tree and table as the current row
    ''' of its object list, as a user's clicks leave it; the two tables are made on first use.
    ''' </summary>
    Private Shared Function ExplorerOn(ByVal table As String) As AQT.dbatab
        Dim ex = Connect("AQTPostgres")
        OnUi(Sub()
                 If Not made Then
                     Dim db As aqtdbinterface.aqtdb = ex.db.dbobj
                     ' adm_parts goes first because its item_id references adm_items; dropping
                     ' adm_items while that reference exists would be refused.
                     db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS public.adm_parts")
                     db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS public.adm_items")
                     ' ExecDirect returning 0 is taken as success; any other value fails the test
                     ' before made is set.
                     Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE public.adm_items (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))"))
                     Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE public.adm_parts (part_no INTEGER NOT NULL PRIMARY KEY, item_id INTEGER REFERENCES public.adm_items (id), qty INTEGER)"))
                     ' Each array holds the table name, then the values in column order; for
                     ' example {"adm_parts", "10", "1", "5"} becomes INSERT INTO public.adm_parts
                     ' VALUES (?, ?, ?) with three parameters.
                     For Each row In {({"adm_items", "1", "one"}), ({"adm_items", "2", "two"}), ({"adm_parts", "10", "1", "5"}), ({"adm_parts", "11", "2", "7"}), ({"adm_parts", "12", "2", "9"})}
                         Dim q = db.CreateQuery(-1)
                         Dim severe As Boolean
                         ' One "?" for each value after the table name, so the placeholder count
                         ' follows the array length.
                         Assert.Equal(0, q.Prepare("INSERT INTO public." & row(0) & " VALUES (" & String.Join(", ", row.Skip(1).Select(Function(v) "?")) & ")"))
                         For i = 1 To row.Length - 1
                             ' The type argument is 12 only for the second value of an adm_items
                             ' row (name) and 4 for every other value; the other arguments are the
                             ' same for each parameter. And evaluates both sides, which is
                             ' harmless here.
                             q.AddParm("p", If(row(0) = "adm_items" And i = 2, 12, 4), 20, 0, True, 1)
                         Next
                         ' The values are handed over as strings, skipping the table name at index
                         ' 0.
                         Assert.Equal(0, CInt(q.SetParms(row.Skip(1).ToArray())))
                         Dim rc = q.Execute(severe)
                         ' A return code of 0 or 1 counts as success; on anything else the query's
                         ' error text becomes the failure message.
                         Assert.True(rc = 0 Or rc = 1, q.GetError)
                         q.CloseQuery("test")
                     Next
                     ' Commits only if the connection reports an open transaction. made is set
                     ' only after this, so a failed assertion above leaves it False and the next
                     ' call repeats the whole setup.
                     If db.InTransaction Then db.Commit()
                     made = True
                 End If
                 ' The path is the first root node, its first child, and that child's node titled
                 ' public; First throws if no schema has that name.
                 ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "public")
                 ' Refreshing with public selected fills the explorer's object list for that
                 ' schema.
                 Handler(ex, "menrefm_Click")
             End Sub)
        ' Lets queued UI work from the refresh finish before the object list is read.
        Pump()
        OnUi(Sub()
                 Dim grid = ex.getxgtab
                 ' Names are trimmed before comparing, so padded cell text still matches.
                 Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value).Trim = table)
                 Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & ex.ToolStripStatusLabel1.Text)
                 grid.CurrentRow = row
                 ' Making the row current must also set the explorer's Tname; the builder and the
                 ' DDL generator rely on it.
                 Assert.Equal(table, ex.Tname)
             End Sub)
        Return ex
    End Function

    ''' <summary>The query builder that the explorer's Build Query opens on table.</summary>
    Private Shared Function BuildQuery(ByVal table As String) As AQT.dbagui
        Dim ex = ExplorerOn(table)
        ' PerformClick opens the builder without blocking, so the form is looked up only after
        ' Pump.
        OnUi(Sub() ex.menqueryb.PerformClick())
        Pump()
        Return OnUi(Function() Application.OpenForms.OfType(Of AQT.dbagui)().Last())
    End Function

    <Fact>
    Public Sub SimpleDdlGenerator_writes_the_create_table_of_the_chosen_table_to_a_file()
        Dim ex = ExplorerOn("adm_items")
        ' A Guid in the name keeps runs from reading each other's output.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "adm_items_" & Guid.NewGuid().ToString("N") & ".sql")
        OnUi(Sub()
                 Handler(ex, "menddl_Click")
                 Dim ddl = Application.OpenForms.OfType(Of AQT.dbaddl)().Last()
                 Dim sel As Xceed.Grid.GridControl = ddl.GetType().GetField("_xgSel", Flags).GetValue(ddl)
                 ' Only ticked rows are joined as tick|name|type from their first three cells, so
                 ' the generator must arrive with exactly the explorer's current table chosen.
                 Assert.Equal({"True|adm_items|TABLE"}, sel.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(r) CBool(r.Cells(0).Value)).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Take(3).Select(Function(c) CStr(c.Value)))).ToArray())
                 ' The second output option sends the DDL to the file named in txtfname instead of
                 ' to a text window.
                 ddl._optto_1.Checked = True
                 ddl.txtfname.Text = file
                 ddl.comgen.PerformClick()
                 ddl.Close()
             End Sub)
        Dim text = IO.File.ReadAllText(file)
        ' The file is deleted before the assertions, so it is removed even when one fails.
        IO.File.Delete(file)
        Assert.Contains("adm_items", text)
        ' (?is) makes the match case-insensitive and lets "." span lines; int\w* accepts int,
        ' integer or int4 as the id's type.
        Assert.Matches("(?is)create table\s+\S*adm_items\s*\(\s*id\s+int\w*\s+not null.*name\s+varchar\s*\(\s*20\s*\)", text)
    End Sub

    <Fact>
    Public Sub QueryBuilder_adds_the_related_table_with_its_join()
        Dim gui = BuildQuery("adm_items")
        Dim sql = OnUi(Function()
                           ' Before any change the builder shows unqualified column names of the
                           ' single table.
                           Assert.Matches("(?is)^select id, name\s+from public\.adm_items\s*$", gui.ec.Text.Trim())
                           ' Adding the related table follows adm_parts' reference to adm_items,
                           ' so every column becomes table-qualified and the join condition comes
                           ' from that key.
                           gui.mentabrel_Click(gui.mentabrel, EventArgs.Empty)
                           Return gui.ec.Text
                       End Function)
        ' Lines are split on CRLF or LF with empty ones dropped, so the check does not depend on
        ' the line ending used.
        Assert.Equal({"select public.adm_items.id, public.adm_items.name, public.adm_parts.part_no, public.adm_parts.item_id, public.adm_parts.qty",
                      "from public.adm_items",
                      "  inner join public.adm_parts on public.adm_items.id=public.adm_parts.item_id"}, sql.Trim().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        OnUi(Sub() gui.Close())
    End Sub

    <Fact>
    Public Sub QueryBuilder_regenerates_joins_where_and_order_and_runs_the_query()
        Dim gui = BuildQuery("adm_parts")
        Dim shown = OnUi(Function()
                             ' setgui parses the statement into the builder and gensql writes it
                             ' back, so the expected text shows the builder's own form: lower-case
                             ' keywords, the join on its own line and no spaces around "=".
                             gui.setgui(gui.db, "SELECT i.name, p.qty FROM public.adm_items i INNER JOIN public.adm_parts p ON i.id = p.item_id WHERE p.qty > 6 ORDER BY p.qty DESC", 0, Nothing, False)
                             gui.gensql(gui.db)
                             Assert.Equal("select i.name, p.qty|from public.adm_items i|  inner join public.adm_parts p on i.id=p.item_id|where p.qty > 6|order by p.qty desc", String.Join("|", gui.ec.Text.Trim().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)))
                             gui.menrun_Click(gui.menrun, EventArgs.Empty)
                             ' current_xg is a private field holding the grid of the last run's
                             ' result.
                             Dim xg As Xceed.Grid.GridControl = gui.GetType().GetField("current_xg", Flags).GetValue(gui)
                             Return xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
                         End Function)
        ' Only qty 9 and 7 exceed 6; both parts reference item 2 ("two"), and the descending order
        ' puts 9 first.
        Assert.Equal({"two|9", "two|7"}, shown)
        ' SQL > Send to SQL window: the SQL window takes the builder's statement.
        Dim sent = OnUi(Function()
                            ' The SQL window last opened is the one that received the statement.
                            gui.mensql_Click(gui.mensql, EventArgs.Empty)
                            Dim w = Application.OpenForms.OfType(Of AQT.dbasql)().Last()
                            Dim text = w.ec.Text
                            gui.Close()
                            Return text
                        End Function)
        Assert.Matches("(?is)select i\.name, p\.qty\s+from public\.adm_items i\s+inner join public\.adm_parts p on i\.id=p\.item_id\s+where p\.qty > 6\s+order by p\.qty desc", sent)
    End Sub

    <Fact>
    Public Sub QueryBuilder_save_as_is_refused_in_the_evaluation()
        Dim gui = BuildQuery("adm_items")
        Dim before = OnUi(Function() Messages.Count)
        ' BeginInvoke queues the click on the UI thread without waiting, because the modal save
        ' dialog would block a synchronous call until it closed.
        MdiForm.BeginInvoke(New Action(Sub() gui.mensaveas_Click(gui.mensaveas, EventArgs.Empty)))
        Dim dlg As Form = Nothing
        ' Polls up to 40 times at 250 ms, about ten seconds, for the first visible modal form.
        For i = 1 To 40
            Pump(250)
            dlg = OnUi(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal And f.Visible))
            If dlg IsNot Nothing Then Exit For
        Next
        Dim save = Assert.IsType(Of AQT.dbasave)(dlg)
        Dim file = OnUi(Function()
                            save.txtfname.Text = "adm_query_" & Guid.NewGuid().ToString("N") & ".sql"
                            save.comok.PerformClick()
                            ' After OK the dialog's Tag holds the resolved file name; it is read
                            ' before Cancel closes the dialog.
                            Dim name = CStr(save.txtfname.Tag)
                            save.comcancel.PerformClick()
                            Return name
                        End Function)
        Pump()
        ' Only messages raised after the count taken before the click are checked.
        Dim said = OnUi(Function() Messages.Skip(before).ToList())
        Assert.Contains(said, Function(m) m.Contains("This function is disabled in the Evaluation version"))
        ' The name was resolved to a rooted path, yet no file exists there, so the refusal came
        ' after the name was taken.
        Assert.True(IO.Path.IsPathRooted(file), file)
        Assert.False(IO.File.Exists(file), file)
        OnUi(Sub() gui.Close())
    End Sub

    <Fact>
    Public Sub QueryBuilder_shows_and_runs_the_full_sql_of_a_union()
        Dim gui = BuildQuery("adm_items")
        Dim shown = OnUi(Function()
                             gui.setgui(gui.db, "SELECT name FROM public.adm_items WHERE id = 1 UNION SELECT name FROM public.adm_items WHERE id = 2", 0, Nothing, False)
                             ' The toolbar's Full SQL button, as ts_ItemClicked runs it
                             gui.toolbar_item_clicked("union")
                             Assert.Equal("select name|from public.adm_items|where id = 1|union|select name|from public.adm_items|where id = 2", String.Join("|", gui.ec.Text.Trim().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)))
                             gui.menrun_Click(gui.menrun, EventArgs.Empty)
                             Dim xg As Xceed.Grid.GridControl = gui.GetType().GetField("current_xg", Flags).GetValue(gui)
                             Return xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
                         End Function)
        ' The first branch gives "one" (id 1), the second "two" (id 2).
        Assert.Equal({"one", "two"}, shown)
        OnUi(Sub() gui.Close())
    End Sub

    ''' <summary>The program's Options dialog, opened modal from the main window's Options menu as a user opens it.</summary>
    Private Shared Function OpenOptions() As AQT.dbaoptions
        StartProgram()
        ' Queued with BeginInvoke because the Options dialog is modal and would block a
        ' synchronous call.
        MdiForm.BeginInvoke(New Action(Sub() AQT.My.MyProject.Forms.dbamdi.menopt_Click(Nothing, EventArgs.Empty)))
        For i = 1 To 40
            Pump(250)
            Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbaoptions)().FirstOrDefault(Function(o) o.Visible))
            If f IsNot Nothing Then Return f
        Next
        ' Reached only after about ten seconds of polling without a visible dialog.
        Throw New Xunit.Sdk.XunitException("the Options dialog did not open")
    End Function

    ''' <summary>
    ''' Clicks Yes, as a user does, when OK asks to create the configuration folder that a fresh
    ''' install here lacks (the folder for the cfg files); quicker than the host's timer.
    ''' </summary>
    Private Shared Sub AnswerCreateFolder(sender As Object, e As EventArgs)
        ' The forms are copied with ToList first, because clicking Yes closes a form and would
        ' change OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' The message box is found by its type name and its private msgbox_text field; ?.
            ' yields Nothing when the field is absent, CStr turns that into "", and Contains then
            ' fails, so other forms are skipped.
            If f.GetType().Name = "MessageBoxForm" AndAlso CStr(f.GetType().GetField("msgbox_text", Flags)?.GetValue(f)).Contains("Would you like to create it?") Then
                ' "&" is stripped because an accelerator key may be marked in the button text.
                f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
            End If
        Next
    End Sub

    <Fact>
    Public Sub Options_ok_saves_a_changed_option_and_the_dialog_shows_it_again()
        ' The timer is made on the UI thread so its Tick, and with it AnswerCreateFolder, runs
        ' there every 40 ms.
        Dim yes = OnUi(Function() New Timer With {.Interval = 40})
        OnUi(Sub()
                 AddHandler yes.Tick, AddressOf AnswerCreateFolder
                 yes.Start()
             End Sub)
        Dim dlg = OpenOptions()
        ' Kept so the Finally block can put the option back.
        Dim original = OnUi(Function() AQT.Module1.opt.date_format.value)
        Try
            OnUi(Sub()
                     Assert.Equal(original, dlg._txtdateformat_0.Text)
                     dlg._txtdateformat_0.Text = "dd.MM.yyyy"
                     dlg.comsave.PerformClick()
                 End Sub)
            Pump()
            Assert.Equal("dd.MM.yyyy", OnUi(Function() AQT.Module1.opt.date_format.value))
            ' OK must also have written the value to the stored settings under the key
            ' DateFormatV9.
            Assert.Equal("dd.MM.yyyy", OnUi(Function() AQT.Module2.Get_Setting(AQT.Module1.opt.registry_section, "DateFormatV9", Nothing)))
            ' A fresh dialog is opened to see that it loads the saved value rather than keeping
            ' the typed one.
            dlg = OpenOptions()
            Assert.Equal("dd.MM.yyyy", OnUi(Function() dlg._txtdateformat_0.Text))
        Finally
            ' Restores the original format by saving it again; Cancel is clicked only if OK left
            ' the dialog open, and the timer is disposed in the same UI call.
            OnUi(Sub()
                     dlg._txtdateformat_0.Text = original
                     dlg.comsave.PerformClick()
                     If dlg.Visible Then dlg.comcancel.PerformClick()
                     yes.Dispose()
                 End Sub)
            Pump()
        End Try
        ' Shows the restore in Finally reached the program's options.
        Assert.Equal(original, OnUi(Function() AQT.Module1.opt.date_format.value))
    End Sub

    <Fact>
    Public Sub Registration_refuses_a_key_that_is_not_valid()
        StartProgram()
        Dim before = OnUi(Function() Messages.Count)
        MdiForm.BeginInvoke(New Action(Sub() AQT.My.MyProject.Forms.dbamdi.mnereg_Click(Nothing, EventArgs.Empty)))
        Dim reg As AQT.dbareg = Nothing
        For i = 1 To 40
            Pump(250)
            reg = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbareg)().FirstOrDefault(Function(f) f.Visible))
            If reg IsNot Nothing Then Exit For
        Next
        Assert.NotNull(reg)
        OnUi(Sub()
                 reg.txtregname.Text = "Test User"
                 ' A name and a key of the expected shape that the program refuses.
                 reg.txtregkey.Text = "1234-5678-9012-3456-7890"
                 reg.comkey.PerformClick()
             End Sub)
        Pump()
        OnUi(Sub() reg.Close())
        Pump()
        Dim said = OnUi(Function() Messages.Skip(before).ToList())
        Assert.Contains(said, Function(m) m.Contains("Registration key incorrect"))
        ' After the refusal the program must still run unlicensed.
        Assert.False(OnUi(Function() AQT.ModLicense.IsLicensed()))
    End Sub

    <Fact>
    Public Sub About_shows_the_version_and_the_evaluation_mode()
        StartProgram()
        Dim seen As String = Nothing
        ' The form's default instance is taken and the handler attached before the menu shows it,
        ' so the labels are read once they are filled.
        Dim about = OnUi(Function() AQT.My.MyProject.Forms.dbaabout2)
        ' The four texts are joined with "|" and split again below.
        Dim look As EventHandler = Sub(s, e) seen = about.Text & "|" & about.lblusing.Text & "|" & about.lbledition.Text & "|" & about.lblversion.Text
        OnUi(Sub() AddHandler about.Shown, look)
        MdiForm.BeginInvoke(New Action(Sub() AQT.My.MyProject.Forms.dbamdi.menab_Click(Nothing, EventArgs.Empty)))
        For i = 1 To 40
            Pump(250)
            If seen IsNot Nothing Then Exit For
        Next
        ' Removed so later showings of the same default instance don't write to seen.
        OnUi(Sub() RemoveHandler about.Shown, look)
        Assert.NotNull(seen)
        Dim parts = seen.Split("|"c)
        Assert.Equal("About AQT", parts(0))
        Assert.Equal("You are using...", parts(1))
        Assert.Equal("Evaluation Mode", parts(2))
        Assert.StartsWith("AQT v11", parts(3))
    End Sub

    ' ---- a negated "= null" condition of the query builder ----

    <Fact>
    Public Sub QueryBuilder_negated_equals_null_condition_becomes_is_not_null_and_finds_the_rows()
        Dim gui = BuildQuery("adm_items")
        Dim result = OnUi(Function()
                              ' QB is a private field; the first table of the model is adm_items,
                              ' the table the builder opened on.
                              Dim qb As AQT.aqtQB = gui.GetType().GetField("QB", Flags).GetValue(gui)
                              Dim tc = qb.QTabs.Cast(Of AQT.QTab).First().Cols.Cast(Of AQT.QTabCol).First(Function(c) c.colname = "name")
                              ' Where: name = null, with Not ticked
                              qb.AddWhere(New AQT.QWhere With {.tabcol = tc, .op = "=", .value1 = "null", .opnot = True})
                              ' The negated "= null" condition must come out as "is not null".
                              gui.gensql(gui.db)
                              Dim text = gui.ec.Text
                              gui.menrun_Click(gui.menrun, EventArgs.Empty)
                              Dim xg As Xceed.Grid.GridControl = gui.GetType().GetField("current_xg", Flags).GetValue(gui)
                              Dim rows = xg.DataRows.Count
                              gui.Close()
                              Return text & "|" & rows
                          End Function)
        ' Both rows of adm_items have a name, so the count is 2; the text and count are joined by
        ' "|" and the pattern is anchored at the end.
        Assert.Matches("(?is)where\s+name\s+is not null\s*\|2$", result)
    End Sub

    ' ---- Group Window List kept under a key of its own ----

    <Fact>
    Public Sub Options_ok_saves_group_window_list_under_its_own_name_and_leaves_edit_check_number()
        Dim yes = OnUi(Function() New Timer With {.Interval = 40})
        OnUi(Sub()
                 AddHandler yes.Tick, AddressOf AnswerCreateFolder
                 yes.Start()
             End Sub)
        Dim dlg = OpenOptions()
        Dim section = OnUi(Function() AQT.Module1.opt.registry_section)
        Dim original = OnUi(Function() dlg.chkwingroup.Checked)
        Dim editCheck = OnUi(Function() dlg.chkedcheck.Checked)
        Try
            OnUi(Sub()
                     dlg.chkwingroup.Checked = Not original
                     dlg.comsave.PerformClick()
                 End Sub)
            Pump()
            Assert.Equal(Not original, OnUi(Function() AQT.Module1.opt.GroupWindowList.value))
            Assert.Equal(editCheck, OnUi(Function() AQT.Module1.opt.edit_check_number.value))
            Assert.Equal(If(Not original, "y", "n"), OnUi(Function() AQT.Module2.Get_Setting(section, "GroupWindowList", Nothing)))
            ' The default passed equals the expected value, so a missing EditCheckNumber key also
            ' passes; only a stored value that differs from the checkbox fails.
            Assert.Equal(If(editCheck, "y", "n"), OnUi(Function() AQT.Module2.Get_Setting(section, "EditCheckNumber", If(editCheck, "y", "n"))))
        Finally
            ' A new dialog is opened because OK in the Try block closed the first one.
            dlg = OpenOptions()
            OnUi(Sub()
                     dlg.chkwingroup.Checked = original
                     dlg.comsave.PerformClick()
                     If dlg.Visible Then dlg.comcancel.PerformClick()
                     yes.Dispose()
                 End Sub)
            Pump()
        End Try
    End Sub

End Class
