''' <summary>
''' Compare > To Saved Results of a data window, the explorer's Referenced Tables of a child
''' table, the query builder on a WITH query and View > Procedure Parameters after a
''' call with OUT parameters. Tables and procedures of their own, prefixed cpq_.
''' </summary>
Public Class CompareProcQueryTests

    ''' <summary>
    ''' Reflection reaches the private menu handlers and the grid properties (xgComp, xgtab, xgdata,
    ''' xgtabs) that the tests read, on instances only.
    ''' </summary>
    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>Runs each statement on the explorer's connection.</summary>
    Private Shared Sub Exec(ByVal ex As AQT.dbatab, ParamArray sql() As String)
        ' A return code of 0 or 1 counts as success. A statement that starts with "DROP"
        ' (case-sensitive) passes whatever it returns. The statement text is the assertion
        ' message, so a failure names the statement that failed.
        OnUi(Sub()
                 For Each s In sql
                     Dim rc = ex.db.dbobj.CreateQuery(-1).ExecDirect(s)
                     Assert.True(rc = 0 Or rc = 1 Or s.StartsWith("DROP"), s)
                 Next
                 ' Commits any transaction the statements left open, so the changes are not left
                 ' pending on this connection when the windows query the tables.
                 If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
             End Sub)
    End Sub

    ''' <summary>The SQL window that the explorer's Run SQL menu opens.</summary>
    Private Shared Function SqlWindow(ByVal ex As AQT.dbatab) As AQT.dbasql
        Return OnUi(Function()
                        ' Calls the private Run SQL handler with the menu item as sender, as a
                        ' click would. The new window is then taken as the MDI parent's active
                        ' child, so this relies on the handler activating it.
                        ex.GetType().GetMethod("mensql_Click", Flags).Invoke(ex, {ex.mensql, EventArgs.Empty})
                        Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                    End Function)
    End Function

    ''' <summary>Compare > To Saved Results against file: the differences the compare window lists.</summary>
    Private Shared Function CompareTo(ByVal w As AQT.dbadata, ByVal file As String) As String()
        ' The compare menu asks for the saved results file, and WithFileDialog supplies file while
        ' the click runs.
        WithFileDialog(False, file, Sub() w.mencompare.PerformClick())
        Return OnUi(Function()
                        Dim cr = AQT.My.MyProject.Forms.dbacompr
                        ' Each listed difference becomes its first four cells joined by "|": key,
                        ' column, current value, saved value. For example, "2|name|zwei|two".
                        Dim comp As Xceed.Grid.GridControl = cr.GetType().GetProperty("xgComp", Flags).GetValue(cr)
                        Dim rows = comp.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Take(4).Select(Function(c) CStr(c.Value)))).ToArray()
                        ' Closing the form means a later CompareTo works on a fresh default
                        ' instance from My.Forms rather than on this one.
                        cr.Close()
                        Return rows
                    End Function)
    End Function

    <Fact>
    Public Sub CompareToSavedResults_shows_only_the_changed_row()
        Dim ex = Connect("AQTMariaDB")
        ' The DATE column is included so the compare must find the unchanged dates equal to the
        ' saved ones; only the name may show up as changed.
        Exec(ex, "DROP TABLE IF EXISTS cpq_dates", "CREATE TABLE cpq_dates (id INTEGER PRIMARY KEY, d DATE, name VARCHAR(20))",
             "INSERT INTO cpq_dates VALUES (1, '2024-01-05', 'one'), (2, '2024-02-06', 'two')")
        Dim sw = SqlWindow(ex)
        Dim w = OnUi(Function()
                         sw.ec.Text = "SELECT id, d, name FROM cpq_dates ORDER BY id"
                         sw.menrunquery.PerformClick()
                         ' Falls back to Module1.last_window_created when the SQL window holds no
                         ' data window reference.
                         Return If(sw.dbasql_dbadata, AQT.Module1.last_window_created)
                     End Function)
        Pump()
        ' A GUID in the name keeps repeated runs from reusing a file; the file is deleted at the
        ' end.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "cpq_" & Guid.NewGuid.ToString("N") & ".grd")
        WithFileDialog(True, file, Sub() w.mensave.PerformClick())
        Assert.True(IO.File.Exists(file), "no results file written")
        ' A baseline: comparing against results just saved must list nothing.
        Assert.Empty(CompareTo(w, file))
        Exec(ex, "UPDATE cpq_dates SET name = 'zwei' WHERE id = 2")
        ' Raises the toolbar's ItemClicked with the "refresh" item so the grid re-reads the table;
        ' without it, the grid would still hold 'two'.
        OnUi(Sub() GetType(AQT.dbadata).GetMethod("ts_ItemClicked", Flags).Invoke(w, {w.ts, New ToolStripItemClickedEventArgs(w.ts.Items("refresh"))}))
        Pump()
        ' Only row 2's name shows up: key 2, column name, new value 'zwei', saved value 'two'.
        Assert.Equal({"2|name|zwei|two"}, CompareTo(w, file))
        OnUi(Sub()
                 w.Close()
                 sw.Close()
             End Sub)
        IO.File.Delete(file)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub ReferencedTables_of_a_child_table_lists_its_parent(ByVal dsn As String)
        Dim ex = Connect(dsn)
        ' The child is dropped before the parent because its foreign key would block dropping
        ' cpq_parent.
        Exec(ex, "DROP TABLE IF EXISTS cpq_child", "DROP TABLE IF EXISTS cpq_parent", "CREATE TABLE cpq_parent (id INTEGER NOT NULL PRIMARY KEY)",
             "CREATE TABLE cpq_child (cid INTEGER NOT NULL PRIMARY KEY, pid INTEGER REFERENCES cpq_parent (id))")
        ' View > Refresh > Tree, then the schema's tables in the middle grid; the shared explorer is
        ' left on its top node, so the next test's choice of the schema lists the schema again
        OnUi(Sub() ex.GetType().GetMethod("menreftv_Click", Flags).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        OnUi(Sub()
                 ' "Tables and Views" is selected first, then the schema node below it: "public"
                 ' on PostgreSQL or SampleDb on MariaDB. If neither exists, the types node stays
                 ' selected.
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables and Views")
                 ex.tv.SelectedNode = types
                 ex.tv.SelectedNode = If(types.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "public" Or n.Text = SampleDb), types)
                 ' Refreshes the middle grid for the selected node, which fills xgtab with the
                 ' schema's tables.
                 ex.GetType().GetMethod("menrefm_Click", Flags).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump()
        Dim shown = OnUi(Function()
                             Dim g As Xceed.Grid.GridControl = ex.GetType().GetProperty("xgtab", Flags).GetValue(ex)
                             ' Makes cpq_child the current row. DoEvents lets the selection
                             ' handlers run before the data list is switched.
                             g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = "cpq_child")
                             Application.DoEvents()
                             ' FindString matches the start of an item, ignoring case.
                             ex.cmbdata.SelectedIndex = ex.cmbdata.FindString("Referenced Tables")
                             Application.DoEvents()
                             Dim d As Xceed.Grid.GridControl = ex.GetType().GetProperty("xgdata", Flags).GetValue(ex)
                             ' Cell 1 of each row holds a referenced table name, taken from the
                             ' list the explorer's own menu produced.
                             Dim fromcfg = d.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value).Trim).ToArray()
                             ' the same list as a database with no catalogue file gets it (ODBC catalogue, Module1's "R" entry)
                             AQT.Module1.get_odbc_fk_xg(ex.db, d, If(dsn = "AQTMariaDB", "", "public"), "cpq_child", "F", 0)
                             ' The first element is the joined list from the menu. Each ODBC row
                             ' follows as table|column|referenced column, so the expected result
                             ' is {"cpq_parent", "cpq_parent|pid|id"}.
                             Return {String.Join(",", fromcfg)}.Concat(d.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value).Trim & "|" & CStr(r.Cells(2).Value).Trim & "|" & CStr(r.Cells(3).Value).Trim)).ToArray()
                         End Function)
        ' Runs before the assertion, so the tree is back on its top node even when the check
        ' fails.
        OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0))
        Assert.Equal({"cpq_parent", "cpq_parent|pid|id"}, shown)
    End Sub

    <Fact>
    Public Sub BuildQuery_on_a_with_query_shows_its_tables_and_edits_the_with_columns()
        Dim ex = Connect("AQTMariaDB")
        Exec(ex, "DROP TABLE IF EXISTS cpq_items", "CREATE TABLE cpq_items (id INTEGER PRIMARY KEY, name VARCHAR(20))", "INSERT INTO cpq_items VALUES (1, 'one'), (2, 'two')")
        Dim sw = SqlWindow(ex)
        Dim gui = OnUi(Function()
                           sw.ec.Text = "WITH w AS (SELECT id, name FROM cpq_items) SELECT id, name FROM w"
                           sw.mengui.PerformClick()
                           ' The builder is the most recently opened dbagui form.
                           Return Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                       End Function)
        Pump()
        Dim xgtabs As Xceed.Grid.GridControl = OnUi(Function() gui.GetType().GetProperty("xgtabs", Flags).GetValue(gui))
        Dim tabs = OnUi(Function()
                            ' Page 1 lists the query's tables. The WITH's subquery appears as a
                            ' single parenthesised entry in cell 0.
                            gui.sstab.SelectedIndex = 1
                            Return xgtabs.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                        End Function)
        Assert.Equal({"(SELECT id, name FROM cpq_items)"}, tabs)
        ' the Edit WITH button stands on the page of the statement type
        Assert.True(OnUi(Function()
                             Dim page As Control = gui.btneditwith
                             ' Walks up from the button to its TabPage and selects that page. A
                             ' control on an unselected page reports Visible as False, whatever
                             ' its own setting.
                             Do Until TypeOf page Is TabPage
                                 page = page.Parent
                             Loop
                             gui.sstab.SelectedTab = CType(page, TabPage)
                             Application.DoEvents()
                             Return gui.btneditwith.Visible
                         End Function), "the Edit WITH button is hidden")
        ' the WITH column list is typed into the text window that Edit WITH opens, then OK
        OnUi(Sub()
                              ' Edit WITH opens its text window modally, so the PerformClick below
                              ' does not return until the window closes. This timer is started
                              ' first and ticks inside the modal loop every 300 ms. Once it finds
                              ' the visible dbatxtdetail, it stops itself, types the column list
                              ' and presses OK.
                              Dim t As New Timer With {.Interval = 300}
                              AddHandler t.Tick, Sub()
                                                     Dim d = Application.OpenForms.OfType(Of AQT.dbatxtdetail)().FirstOrDefault(Function(f) f.Visible)
                                                     If d Is Nothing Then Return
                                                     t.Stop()
                                                     d.txtvalue.Text = "k, label"
                                                     d.comok.PerformClick()
                                                 End Sub
                              t.Start()
                          End Sub)
        Dim sql = OnUi(Function()
                           gui.btneditwith.PerformClick()
                           Return gui.ec.Text
                       End Function)
        ' The column list is added after the WITH name, and the outer select is rewritten to k,
        ' label. (?is) ignores case and lets "." cross line breaks; \s+ allows any line layout.
        Assert.Matches("(?is)^with w \(k, label\) as \(SELECT id, name FROM cpq_items\)\s+select k, label\s+from w\s*$", sql.Trim())
        ' Cell 2 of the WITH row in the tables grid now shows the new column names.
        Assert.Contains("k, label", OnUi(Function() CStr(xgtabs.DataRows(0).Cells(2).Value)))
        OnUi(Sub()
                 gui.Close()
                 sw.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub ProcedureParameters_shows_the_out_values_after_a_call()
        Dim ex = Connect("AQTMariaDB")
        ' With a = 2, the procedure sets c = 20 and s = 'got 2', which the box must show.
        Exec(ex, "DROP PROCEDURE IF EXISTS cpq_p", "CREATE PROCEDURE cpq_p (IN a INT, OUT c INT, OUT s VARCHAR(20)) BEGIN SET c = a * 10; SET s = CONCAT('got ', a); END")
        Dim sw = SqlWindow(ex)
        Dim visible = OnUi(Function()
                               sw.ec.Text = "call cpq_p(2, @c, @s)"
                               sw.menrunquery.PerformClick()
                               ' Available is read rather than Visible, because Visible is False
                               ' while the menu is closed even for an item that is switched on.
                               Return sw.menproc2.Available
                           End Function)
        Assert.True(visible, "View > Procedure Parameters stays hidden")
        ' the box comes up modal: its text is read and it is closed as a user clicks OK
        MdiForm.BeginInvoke(New Action(Sub() sw.menproc2.PerformClick()))
        Dim said As String = Nothing
        For i = 1 To 40
            Pump(250)
            said = OnUi(Function()
                            Dim box = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(f) f.Visible)
                            If box Is Nothing Then Return Nothing
                            ' The box's title and message text are joined by ": ".
                            Dim text = box.Text & ": " & box.txtmsg.Text
                            ' Pressing OK ends the modal loop, so the posted click can return.
                            box.comok.PerformClick()
                            Return text
                        End Function)
            If said IsNot Nothing Then Exit For
        Next
        Assert.Equal("Procedure Parameters: parm=@c value=20" & vbCrLf & "parm=@s value=got 2", said)
        OnUi(Sub() sw.Close())
    End Sub

End Class
