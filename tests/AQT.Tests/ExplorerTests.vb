''' <summary>
''' The database explorer (dbatab) on MariaDB and PostgreSQL, with the cfg catalogue files (the catalogue
''' path): the object tree and middle grid, filter objects, the right grid's details, display table,
''' Run SQL, add a row, summarise, find text, search table,
''' and the connection's reconnect, commit/rollback and database details.
''' </summary>
Public Class ExplorerTests

    ''' <summary>
    ''' Public and non-public instance members, used for the explorer's and dialogs' private fields
    ''' and handlers.
    ''' </summary>
    Private Shared ReadOnly Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public
    ''' <summary>
    ''' DSNs whose test tables were already made in this run; HashSet.Add returns False for a DSN
    ''' already in it, so the tables are built once per DSN.
    ''' </summary>
    Private Shared ReadOnly Prepared As New HashSet(Of String)

    ''' <summary>A member of the explorer (WithEvents fields are properties).</summary>
    Private Shared Function Member(o As Object, name As String) As Object
        ' A property is tried first and then a field; if the name matches neither, GetField
        ' returns Nothing and reading its value throws.
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs a menu handler of the explorer, as its click does.</summary>
    Private Shared Sub Click(o As Object, handler As String)
        ' Handlers are called with a Nothing sender, so this only works for handlers that do not
        ' read their sender.
        o.GetType().GetMethod(handler, Priv).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Runs sql on the explorer's connection, with values as parameters.</summary>
    Private Shared Sub Exec(ex As AQT.dbatab, sql As String, ParamArray values() As String)
        OnUi(Sub()
                 Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                 Dim severe As Boolean
                 Assert.Equal(0, q.Prepare(sql))
                 For Each v In values
                     q.AddParm("p", 12, 20, 0, True, 1)
                 Next
                 ' SetParms runs only when values were given; the statement is then run with one
                 ' string parameter per value.
                 If values.Length > 0 Then q.SetParms(values)
                 Dim rc As Short = q.Execute(severe)
                 q.CloseQuery("test")
                 ' 0 or 1 counts as success, and a DROP passes whatever it returns.
                 Assert.True(rc = 0 Or rc = 1 Or sql.StartsWith("DROP"), sql & ": " & q.GetError)
             End Sub)
    End Sub

    ''' <summary>The values of one column of a query's rows.</summary>
    Private Shared Function Values(ex As AQT.dbatab, sql As String) As List(Of String)
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            ' Fetched values start at index 1, so vals(1) is the query's first
                            ' column.
                            r.Add(vals(1))
                        Loop
                        q.CloseQuery("test")
                        Return r
                    End Function)
    End Function

    ''' <summary>A grid's rows, each as its cell values joined with "|".</summary>
    Private Shared Function GridRows(g As Xceed.Grid.GridControl) As List(Of String)
        ' Every cell is joined, visible or not; a null cell becomes an empty string and every
        ' value is trimmed.
        Return g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(If(c.Value, "")).Trim).ToArray)).ToList()
    End Function

    ''' <summary>
    ''' The explorer on dsn with the tables expl_items (id primary key, name; index on name; rows
    ''' 1 apple, 2 banana, 3 apple pie) and expl_child (a foreign key to it), made once per run;
    ''' its schema node selected and the middle grid refreshed (View > Refresh > Middle Grid).
    ''' </summary>
    Private Shared Function Explorer(dsn As String) As AQT.dbatab
        Dim ex = Connect(dsn)
        If Prepared.Add(dsn) Then
            ' The child table is dropped first because its foreign key refers to expl_items.
            Exec(ex, "DROP TABLE IF EXISTS expl_child")
            Exec(ex, "DROP TABLE IF EXISTS expl_items")
            Exec(ex, "CREATE TABLE expl_items (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))")
            Exec(ex, "CREATE INDEX expl_items_name ON expl_items (name)")
            Exec(ex, "CREATE TABLE expl_child (cid INTEGER NOT NULL PRIMARY KEY, item_id INTEGER REFERENCES expl_items (id))")
            For Each row In {"1=apple", "2=banana", "3=apple pie"}
                ' Split turns "1=apple" into the two parameters "1" and "apple" for id and name.
                Exec(ex, "INSERT INTO expl_items (id, name) VALUES (?, ?)", row.Split("="c))
            Next
        End If
        OnUi(Sub()
                 ' The Tables and Views node is selected first; then the first child named public,
                 ' (noschema) or the sample database is selected, or the types node stays selected
                 ' if none matches.
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables and Views")
                 ex.tv.SelectedNode = types
                 Dim schema = types.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "public" Or n.Text = "(noschema)" Or n.Text = SampleDb)
                 ex.tv.SelectedNode = If(schema, types)
                 ' View > Refresh > Middle Grid, so the grid lists the objects under the node just
                 ' selected.
                 Click(ex, "menrefm_Click")
             End Sub)
        Return ex
    End Function

    ''' <summary>Makes the named object the middle grid's current row, as a click on it does.</summary>
    Private Shared Sub SelectObject(ex As AQT.dbatab, name As String)
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 ' If no row has that name, FirstOrDefault gives Nothing and the grid is left with
                 ' no current row.
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = name)
             End Sub)
        Pump()
    End Sub

    ''' <summary>The right grid's rows for one of the detail views (cmbdata) of the current object.</summary>
    Private Shared Function Details(ex As AQT.dbatab, view As String) As List(Of String)
        ' FindStringExact gives -1 for an unknown view name, which leaves the list with nothing
        ' selected.
        OnUi(Sub() ex.cmbdata.SelectedIndex = ex.cmbdata.FindStringExact(view))
        Pump()
        Return OnUi(Function() GridRows(Member(ex, "xgdata")))
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Tree_and_middle_grid_list_the_tables_after_a_refresh(dsn As String)
        Dim ex = Explorer(dsn)
        Dim shown = OnUi(Function() GridRows(Member(ex, "xgtab")))
        ' List Contains compares whole rows, so each table's row must be exactly its name, TABLE
        ' and an empty third cell.
        Assert.Contains("expl_items|TABLE|", shown)
        Assert.Contains("expl_child|TABLE|", shown)
        Assert.Contains("Tables and Views", OnUi(Function() ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Right_grid_shows_the_columns_key_indexes_and_foreign_keys(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        Dim cols = Details(ex, "Columns")
        ' Only the first field of each Columns row, the column name, is compared, in the grid's
        ' order.
        Assert.Equal({"id", "name"}, cols.Select(Function(r) r.Split("|"c)(0)).ToArray)
        Assert.Equal({"id"}, Details(ex, "Primary Key").ToArray)
        ' An index row must name the index and end with its column, name.
        Assert.Contains(Details(ex, "Indexes"), Function(r) r.Contains("expl_items_name") And r.EndsWith("name"))
        Assert.Contains(Details(ex, "Dependent Tables"), Function(r) r.Contains("expl_child"))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Display_table_shows_its_rows_in_a_data_window(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        OnUi(Sub() Click(ex, "mendisp_Click"))
        Pump(1000)
        Dim rows = OnUi(Function() GridRows(AQT.Module1.last_window_created.GetXG()))
        ' The rows are sorted before comparing because the window's row order is not checked.
        Assert.Equal({"1|apple", "2|banana", "3|apple pie"}, rows.OrderBy(Function(r) r).ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Run_SQL_opens_the_SQL_window_with_a_select_of_the_table(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        Dim text = OnUi(Function()
                            Click(ex, "mensql_Click")
                            Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql).ec.Text
                        End Function)
        ' Case-insensitive and across lines: the text must start with select and later have from
        ' followed by expl_items, with or without a qualifier in front.
        Assert.Matches("(?is)^\s*select\b.*\bfrom\s+\S*expl_items", text)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Summarize_table_groups_the_rows_by_a_column(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        Dim summ = OnUi(Function()
                            Click(ex, "mensumm_Click")
                            Dim f = AQT.My.MyProject.Forms.dbasumm
                            Dim xs As Xceed.Grid.GridControl = Member(f, "xgsumm")
                            Dim xt As Xceed.Grid.GridControl = Member(f, "xgstat")
                            ' The name column is added as the grouping column and the first
                            ' statistic row as the statistic, so the generated SQL must group by
                            ' name.
                            xs.CurrentRow = xs.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "name")
                            Click(f, "btnadd1_Click")
                            xt.CurrentRow = xt.DataRows(0)
                            Click(f, "btnadd2_Click")
                            Assert.Matches("(?is)group by\s+name", f.txtsql.Text)
                            Click(f, "btnrun_Click")
                            Return f
                        End Function)
        Pump(1000)
        Dim rows = OnUi(Function() GridRows(AQT.Module1.last_window_created.GetXG()))
        ' Each name occurs once, so every group's second value is 1. Ordinal sorting puts apple
        ' pie before apple|1 because a space (0x20) sorts before | (0x7C).
        Assert.Equal({"apple pie|1", "apple|1", "banana|1"}, rows.OrderBy(Function(r) r, StringComparer.Ordinal).ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Rollback_undoes_and_commit_keeps_a_change_in_transaction_mode(dsn As String)
        Dim ex = Explorer(dsn)
        Try
            ' Each change and its Commit/Rollback run in one UI turn, so the idle-disconnect timer can't come between.
            OnUi(Sub()
                     Assert.Equal("", AQT.db_trans(ex.db, True))
                     ' Both the delete and the insert are inside the transaction, so the rollback
                     ' undoes both and the table is read as empty afterwards.
                     Exec(ex, "DELETE FROM expl_child")
                     Exec(ex, "INSERT INTO expl_child (cid, item_id) VALUES (?, ?)", "10", "1")
                     Click(ex, "menroll_Click")
                 End Sub)
            Assert.Empty(Values(ex, "SELECT cid FROM expl_child"))
            OnUi(Sub()
                     Assert.Equal("", AQT.db_trans(ex.db, True))
                     Exec(ex, "INSERT INTO expl_child (cid, item_id) VALUES (?, ?)", "11", "2")
                     Click(ex, "mencomm_Click")
                     ' A rollback after the commit must leave row 11 in place, which shows that
                     ' the commit already made it permanent.
                     ex.db.dbobj.Rollback()
                 End Sub)
            Assert.Equal({"11"}, Values(ex, "SELECT cid FROM expl_child").ToArray)
        Finally
            ' Transaction mode is switched off even after a failure, because the same explorer
            ' serves the other tests.
            OnUi(Sub() AQT.db_trans(ex.db, False))
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB", "MariaDB")>
    <InlineData("AQTPostgres", "PostgreSQL")>
    Public Sub Database_details_name_the_DBMS_and_the_driver(dsn As String, dbms As String)
        Dim ex = Explorer(dsn)
        Dim returned = False
        ' BeginInvoke lets the outer OnUi call return while the dialog's handler is still running;
        ' returned becomes True only once that handler finishes after the dialog closes.
        OnUi(Sub() ex.BeginInvoke(Sub()
                                      Click(ex, "mendbshelp_Click")
                                      returned = True
                                  End Sub))
        AdminHost.WaitForDialog(Of AQT.dbadbs)()
        Dim shown = OnUi(Function()
                             Dim f = AQT.My.MyProject.Forms.dbadbs
                             Dim all As New List(Of String)
                             Dim walk As Action(Of Control) = Sub(c)
                                                                  ' Each control is recorded as name=text, walking
                                                                  ' down through every child control, so a label can
                                                                  ' be found by name inside the joined text.
                                                                  all.Add(c.Name & "=" & c.Text)
                                                                  For Each k As Control In c.Controls : walk(k) : Next
                                                              End Sub
                             walk(f)
                             f.Close()
                             Return String.Join(" / ", all.ToArray)
                         End Function)
        ' The dialog's modal loop ends only at its next window message, and the next case shows the same
        ' form again: a repaint of the explorer gives the loop that message.
        For i = 1 To 25
            If returned Then Exit For
            OnUi(Sub() ex.Invalidate())
            Pump(200)
        Next
        ' The trailing space requires the label's text to start with the DBMS name and continue
        ' after a space.
        Assert.Contains("lbltype=" & dbms & " ", shown)
        Assert.Contains("lbldsn=" & dsn & " ", shown)
        Assert.Contains("lbluser=aqt ", shown)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Reconnect_gives_a_working_connection_again(dsn As String)
        Dim ex = Explorer(dsn)
        OnUi(Sub() Click(ex, "menreconn_Click"))
        ' The status bar text after Reconnect must report success, and the query below shows the
        ' new connection can still read the table.
        Assert.Contains("successful", OnUi(Function() ex.ToolStripStatusLabel1.Text))
        Assert.Equal({"1", "2", "3"}, Values(ex, "SELECT id FROM expl_items ORDER BY id").ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Add_new_row_inserts_the_values_typed_into_the_row_form(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        OnUi(Sub()
                 Click(ex, "menNewRow_Click")
                 Dim f = Application.OpenForms.OfType(Of AQT.dbarownew).Last()
                 Dim g As Xceed.Grid.GridControl = Member(f, "xg")
                 ' The row form lists id first and name second; their Value cells are filled with
                 ' 4 and cherry.
                 g.DataRows(0).Cells("Value").Value = "4"
                 g.DataRows(1).Cells("Value").Value = "cherry"
                 Click(f, "comupd_Click")
             End Sub)
        Pump()
        Try
            Assert.Equal({"cherry"}, Values(ex, "SELECT name FROM expl_items WHERE id = 4").ToArray)
        Finally
            ' Row 4 is removed even if the check fails, so the other tests still find only the
            ' three rows made at setup.
            Exec(ex, "DELETE FROM expl_items WHERE id = ?", "4")
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Find_text_in_table_lists_the_matching_rows(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        Dim found = OnUi(Function()
                             Click(ex, "menfindtext_Click")
                             Dim f = AQT.My.MyProject.Forms.dbafind
                             f.txtsearch.Text = "apple"
                             Click(f, "comsearch_Click")
                             Dim tables = GridRows(Member(f, "xgtables"))
                             Dim rows As New List(Of String)
                             Dim walk As Action(Of Control) = Sub(c)
                                                                  ' Every grid except the table list is treated as a
                                                                  ' results grid, and its rows are collected wherever
                                                                  ' it sits among the form's child controls.
                                                                  If TypeOf c Is Xceed.Grid.GridControl AndAlso c.Name <> "xgtables" Then rows.AddRange(GridRows(c))
                                                                  For Each k As Control In c.Controls : walk(k) : Next
                                                              End Sub
                             walk(f)
                             f.Close()
                             Return tables.Where(Function(r) r.Contains("|expl_items|")).Concat(rows).ToList()
                         End Function)
        ' The expected list is the expl_items line of the table list followed by its matching
        ' rows: apple and apple pie contain apple, banana does not.
        Assert.Equal({"True|expl_items|TABLE|1 of 2|2|2 rows found", "1|apple", "3|apple pie"}, found.ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Find_text_passes_over_a_table_with_no_text_columns(dsn As String)
        Dim ex = Explorer(dsn)
        Exec(ex, "DROP TABLE IF EXISTS notext_nums")
        Exec(ex, "CREATE TABLE notext_nums (id INTEGER NOT NULL PRIMARY KEY, qty INTEGER)")
        ' Called again only to refresh the middle grid, since the setup for this DSN already ran,
        ' so the new table is listed and can be selected.
        Explorer(dsn)
        SelectObject(ex, "notext_nums")
        Dim found = OnUi(Function()
                             Click(ex, "menfindtext_Click")
                             Dim f = AQT.My.MyProject.Forms.dbafind
                             f.txtsearch.Text = "7"
                             Click(f, "comsearch_Click")
                             Dim tables = GridRows(Member(f, "xgtables"))
                             f.Close()
                             Return tables.Where(Function(r) r.Contains("|notext_nums|")).ToList()
                         End Function)
        ' A table of only integer columns is listed with no rows found and this message, instead
        ' of being searched.
        Assert.Equal({"True|notext_nums|TABLE|0 of 2|0|No columns of the chosen types to search"}, found.ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Search_table_shows_the_rows_that_match_the_form(dsn As String)
        Dim ex = Explorer(dsn)
        SelectObject(ex, "expl_items")
        ' The Search Table dialog is opened through a queued call, so OnUi returns while it stays
        ' open.
        OnUi(Sub() ex.BeginInvoke(Sub() Click(ex, "mentabfilt_Click")))
        Pump(1500)
        OnUi(Sub()
                 Dim q = AQT.My.MyProject.Forms.frmquery
                 Dim g As Xceed.Grid.GridControl = Member(q, "xg")
                 ' The second row of the form (the name column) gets the pattern apple*, which
                 ' matches apple and apple pie but not banana.
                 g.DataRows(1).Cells("Search1").Value = "apple*"
                 q.GetType().GetMethod("gen_sql", Priv).Invoke(q, Nothing)
                 Click(q, "comok_Click")
             End Sub)
        Pump(1000)
        Dim rows = OnUi(Function() GridRows(AQT.Module1.last_window_created.GetXG()))
        Assert.Equal({"1|apple", "3|apple pie"}, rows.OrderBy(Function(r) r).ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Filter_objects_keeps_the_matching_names_in_the_middle_grid(dsn As String)
        Dim ex = Explorer(dsn)
        OnUi(Sub() ex.BeginInvoke(Sub() Click(ex, "menfilt_Click")))
        Pump(1000)
        OnUi(Sub()
                 Dim d = AQT.My.MyProject.Forms.dbatabfilt
                 d.txtfilt.Text = "expl_"
                 d.comok.PerformClick()
             End Sub)
        Pump()
        Try
            Dim shown = OnUi(Function()
                                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                                 ' Only rows the filter leaves visible are read, by their trimmed
                                 ' first cell.
                                 Return g.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToArray
                             End Function)
            Assert.Equal({"expl_child", "expl_items"}, shown)
        Finally
            ' The filter text is emptied even after a failure, so later tests see every object in
            ' the middle grid.
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
    End Sub

    <Fact>
    Public Sub Generate_text_counts_and_lists_only_the_tables_shown()
        Dim ex = Explorer("AQTMariaDB")
        ' Filtering to expl_items leaves one table shown, so the generated text has a single entry
        ' and no separator.
        OnUi(Sub() ex.txtfilter.Text = "expl_items")
        Pump()
        Try
            SelectObject(ex, "expl_items")
            Details(ex, "Columns")
            ' Tools > Generate Text: one "$0:$2" per table shown, separated by ", "
            Dim f = OnUi(Function()
                             Click(ex, "mengensource_Click")
                             Dim g = AQT.My.MyProject.Forms.dbasource
                             g._optdelim_2.Checked = True
                             g.txtsource.Text = "$0:$2"
                             Return g
                         End Function)
            Dim text = AdminHost.ShownText(f, "comgen_Click")
            OnUi(Sub() f.Close())
            ' With only one table shown, the expected text is one entry, 1:expl_items, with no ",
            ' " separator.
            Assert.Equal("1:expl_items", text)
        Finally
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
    End Sub

End Class
