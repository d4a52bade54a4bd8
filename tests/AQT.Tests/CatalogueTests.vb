''' <summary>
''' The explorer's catalogue files cfg/mariadb.cfg and cfg/postgresql.cfg on MariaDB and PostgreSQL:
''' the tree of object types and schemas, the right grid's details and view text,
''' Find Objects, Run Procedure, Explain and Compare all Tables in Schema.
''' The objects cat_items (id primary key, name; index on name), cat_child (a foreign key to it),
''' the view cat_view and the routine cat_double are made once per run.
''' </summary>
Public Class CatalogueTests

    ''' <summary>
    ''' Public, NonPublic and Instance together let Member and Click reach the forms' private
    ''' controls and handlers as well as public ones. Every member looked up belongs to a form
    ''' object, so Instance is needed.
    ''' </summary>
    Private Shared ReadOnly Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public
    ''' <summary>
    ''' Holds the DSNs whose sample objects were already made in this run. It is shared by every
    ''' test in the class, so Explorer rebuilds the objects only on the first call for each DSN.
    ''' </summary>
    Private Shared ReadOnly Prepared As New HashSet(Of String)

    ''' <summary>
    ''' Looks for a property of that name first and falls back to a field. If neither exists,
    ''' GetField gives Nothing and the GetValue call throws, which fails the test.
    ''' </summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs the named event handler as a click would, passing a Nothing sender and empty EventArgs.
    ''' </summary>
    Private Shared Sub Click(o As Object, handler As String)
        o.GetType().GetMethod(handler, Priv).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Turns each data row into one string of trimmed cell texts joined by "|", with a null cell
    ''' giving an empty part. For example, the cells cat_items, TABLE and Nothing become
    ''' "cat_items|TABLE|", the form the assertions compare against.
    ''' </summary>
    Private Shared Function GridRows(g As Xceed.Grid.GridControl) As List(Of String)
        Return g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(If(c.Value, "")).Trim).ToArray)).ToList()
    End Function

    ''' <summary>
    ''' On PostgreSQL the sample objects live in the public schema; any other DSN uses SampleDb as
    ''' the schema name.
    ''' </summary>
    Private Shared Function Schema(dsn As String) As String
        Return If(dsn = "AQTPostgres", "public", SampleDb)
    End Function

    ''' <summary>The explorer on dsn with the sample objects made once per run.</summary>
    Private Shared Function Explorer(dsn As String) As AQT.dbatab
        Dim ex = Connect(dsn)
        ' HashSet.Add returns True only the first time a DSN is added. So the drop-and-create
        ' script runs once per DSN, even though every test calls Explorer.
        If Prepared.Add(dsn) Then
            OnUi(Sub()
                     ' The view and cat_child depend on cat_items, so they are dropped before it.
                     ' IF EXISTS lets the drops pass on a database that has none of the objects
                     ' yet.
                     Dim stmts As New List(Of String) From {"DROP VIEW IF EXISTS cat_view", "DROP TABLE IF EXISTS cat_child", "DROP TABLE IF EXISTS cat_items",
                         "CREATE TABLE cat_items (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))", "CREATE INDEX cat_items_name ON cat_items (name)",
                         "CREATE TABLE cat_child (cid INTEGER NOT NULL PRIMARY KEY, item_id INTEGER REFERENCES cat_items (id))",
                         "INSERT INTO cat_items (id, name) VALUES (1, 'apple')", "CREATE VIEW cat_view AS SELECT id, name FROM cat_items"}
                     ' On PostgreSQL the doubled value comes back in the INOUT parameter, while
                     ' the MariaDB procedure returns it as a one-row SELECT. For n = 21 both give
                     ' 42, which the Run Procedure test expects.
                     If dsn = "AQTPostgres" Then
                         stmts.Add("DROP PROCEDURE IF EXISTS cat_double")
                         stmts.Add("CREATE PROCEDURE cat_double(IN n INTEGER, INOUT doubled INTEGER DEFAULT NULL) LANGUAGE plpgsql AS $$ BEGIN doubled := n * 2; END $$")
                     Else
                         stmts.Add("DROP PROCEDURE IF EXISTS cat_double")
                         stmts.Add("CREATE PROCEDURE cat_double(IN n INTEGER) SELECT n * 2 AS doubled")
                     End If
                     For Each s In stmts
                         Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                         Dim rc = q.ExecDirect(s)
                         ' The error text is taken before CloseQuery and kept for the assertion
                         ' message.
                         Dim err = q.GetError
                         q.CloseQuery("test")
                         ' A return code of 0 or 1 passes; any other code fails and reports the
                         ' statement with its error text.
                         Assert.True(rc = 0 Or rc = 1, s & ": " & err)
                     Next
                 End Sub)
        End If
        Return ex
    End Function

    ''' <summary>Selects the schema under the tree's object type node, as clicks on both do, and refreshes the middle grid.</summary>
    Private Shared Function Browse(ex As AQT.dbatab, type As String, schemaName As String) As List(Of String)
        ' Picks the object type child of the first root node by its exact text. First throws if
        ' the type is not there.
        OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = type))
        Pump()
        OnUi(Sub()
                 ' If selecting the type already left the schema node selected, that node is kept;
                 ' otherwise the schema is picked among the selected node's children. The refresh
                 ' handler then fills the xgtab grid for that selection.
                 If ex.tv.SelectedNode.Text <> schemaName Then ex.tv.SelectedNode = ex.tv.SelectedNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = schemaName)
                 Click(ex, "menrefm_Click")
             End Sub)
        Pump()
        Return OnUi(Function() GridRows(Member(ex, "xgtab")))
    End Function

    Private Shared Sub SelectObject(ex As AQT.dbatab, name As String)
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 ' The row whose first cell, trimmed, equals the name becomes the current row;
                 ' Details reads the right grid after this selection.
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = name)
             End Sub)
        Pump()
    End Sub

    Private Shared Function Details(ex As AQT.dbatab, view As String) As List(Of String)
        ' FindStringExact gives -1 when no item matches, and setting SelectedIndex to -1 clears
        ' the selection instead of raising an error.
        OnUi(Sub() ex.cmbdata.SelectedIndex = ex.cmbdata.FindStringExact(view))
        Pump()
        Return OnUi(Function() GridRows(Member(ex, "xgdata")))
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Tree_shows_the_object_types_and_the_schemas(dsn As String)
        Dim ex = Explorer(dsn)
        ' A missing cfg file fails here with a plain message instead of later as a wrong tree.
        Assert.DoesNotContain(Messages.ToArray, Function(m) m.Contains("Could not find database config file"))
        Dim types = OnUi(Function() ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
        ' The six type nodes must appear in exactly this order.
        Assert.Equal({"Tables and Views", "Tables", "Views", "Indexes", "Procedures", "Functions"}, types)
        Dim tables = Browse(ex, "Tables", Schema(dsn))
        ' The third cell of the table row is empty, hence the trailing "|". cat_view must be
        ' absent, so Tables lists no views.
        Assert.Contains("cat_items|TABLE|", tables)
        Assert.DoesNotContain(tables, Function(r) r.StartsWith("cat_view|"))
        ' After Browse the selected node is the schema node, so its parent's children are the
        ' schemas under Tables.
        Assert.Contains(OnUi(Function() ex.tv.SelectedNode.Parent.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()), Function(s) s = Schema(dsn))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Right_grid_shows_columns_keys_indexes_and_the_view_text(dsn As String)
        Dim ex = Explorer(dsn)
        Browse(ex, "Tables", Schema(dsn))
        SelectObject(ex, "cat_items")
        ' Only the first cell of each column row is compared, so the other cells may differ
        ' between the databases.
        Assert.Equal({"id", "name"}, Details(ex, "Columns").Select(Function(r) r.Split("|"c)(0)).ToArray)
        Assert.Equal({"id"}, Details(ex, "Primary Key").ToArray)
        Assert.Contains(Details(ex, "Indexes"), Function(r) r.StartsWith("cat_items_name|N|name"))
        ' cat_child must be listed because its item_id references cat_items (id).
        Assert.Contains(Details(ex, "Dependent Tables"), Function(r) r.Contains("|cat_child|"))
        Browse(ex, "Views", Schema(dsn))
        SelectObject(ex, "cat_view")
        Details(ex, "View Text")
        ' ec's text counts only while ec is visible; otherwise the empty string fails the match.
        ' (?is) ignores case and lets .* cross line breaks in the stored text.
        Assert.Matches("(?is)select.*cat_items", OnUi(Function() If(ex.ec.Visible, ex.ec.Text, "")))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Find_Objects_finds_a_table_by_part_of_its_name(dsn As String)
        Dim ex = Explorer(dsn)
        Dim found = OnUi(Function()
                             Click(ex, "menobjsearch_Click")
                             ' "at_ite" lies inside "cat_items" but neither starts nor ends it, so
                             ' only a Contains search finds it.
                             ex.txtsearch.Text = "at_ite"
                             ex.cmbsearch.Text = "Contains"
                             Click(ex, "btnsearch_Click")
                             Dim rows = GridRows(Member(ex, "xgtab"))
                             ' The rows are read before menobjsearch_Click is clicked a second
                             ' time.
                             Click(ex, "menobjsearch_Click")
                             Return rows
                         End Function)
        ' Search rows begin with the schema, unlike the rows Browse returns.
        Assert.Contains(Schema(dsn) & "|cat_items|TABLE", found)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Run_Procedure_runs_a_procedure_with_an_in_parameter(dsn As String)
        Dim ex = Explorer(dsn)
        Browse(ex, "Procedures", Schema(dsn))
        SelectObject(ex, "cat_double")
        Details(ex, "Procedure Text")
        ' Checking the text first shows that the procedure exists with its doubling body before it
        ' is run.
        Assert.Contains("n * 2", OnUi(Function() If(ex.ec.Visible, ex.ec.Text, "")))
        Dim f = OnUi(Function()
                         Click(ex, "menrunproc_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(f, "xgParms")
                 ' The value goes in the second cell of the first parameter row: 21 doubled gives
                 ' the 42 expected below.
                 g.DataRows(0).Cells(1).Value = "21"
                 If g.DataRows.Count > 1 Then g.DataRows(1).Cells(1).Value = "0" ' PostgreSQL gives the result back in the INOUT parameter
                 Click(f, "comrun_Click")
             End Sub)
        Pump(1000)
        Dim rows = OnUi(Function()
                            Dim g As Xceed.Grid.GridControl = Member(f, "last_xg")
                            ' With no result grid the list is empty, and the equality check fails
                            ' with a readable difference.
                            Return If(g Is Nothing, New List(Of String), GridRows(g))
                        End Function)
        OnUi(Sub() f.Close())
        Assert.Equal({"42"}, rows.ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Explain_shows_a_plan_for_a_select(dsn As String)
        Dim ex = Explorer(dsn)
        Browse(ex, "Tables", Schema(dsn))
        SelectObject(ex, "cat_items")
        ' The window that was last created before Explain is kept, so that only a newer result
        ' window counts.
        Dim before = OnUi(Function() AQT.Module1.last_window_created)
        Dim w = OnUi(Function()
                         Click(ex, "mensql_Click")
                         Dim sqlw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                         sqlw.ec.Text = "SELECT name FROM cat_items WHERE id = 1"
                         ' BeginInvoke queues the Explain click instead of running it inside this
                         ' call, so the function returns and the loop below can poll while Explain
                         ' runs.
                         sqlw.BeginInvoke(Sub() Click(sqlw, "menexpl_Click"))
                         Return sqlw
                     End Function)
        ' PostgreSQL shows the plan in the Explain window (cfg explain entries), MariaDB as the result of EXPLAIN.
        Dim plan As List(Of String) = Nothing
        ' Tries up to 30 times, pumping 300 each time; Nothing from the UI call means neither form
        ' of plan has shown yet.
        For i = 1 To 30
            Pump(300)
            plan = OnUi(Function()
                            Dim d = Application.OpenForms.OfType(Of AQT.dbaexpl).FirstOrDefault(Function(x) x.Visible)
                            If d IsNot Nothing Then
                                Dim r = GridRows(Member(d, "xgex"))
                                ' The plan dialog is closed once its xgex rows are read.
                                d.Close()
                                Return r
                            End If
                            Dim lw = AQT.Module1.last_window_created
                            ' No window newer than before means no EXPLAIN result has shown yet.
                            If lw Is Nothing OrElse lw Is before Then Return Nothing
                            Dim rows = GridRows(lw.GetXG())
                            ' The result window shows before its rows are fetched.
                            If rows.Count = 0 Then Return Nothing
                            lw.Close()
                            Return rows
                        End Function)
            If plan IsNot Nothing Then Exit For
        Next
        OnUi(Sub() w.Close())
        ' If nothing appeared in time, plan is still Nothing and the assertion fails.
        Assert.Contains(plan, Function(r) r.Contains("cat_items"))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Compare_all_Tables_in_Schema_lists_and_compares_the_tables(dsn As String)
        Dim ex = Explorer(dsn)
        Browse(ex, "Tables", Schema(dsn))
        SelectObject(ex, "cat_items")
        Dim rows = OnUi(Function()
                            ' The target the schema dialog would give: the same schema.
                            AQT.ModComp.datacomp_options_mult = New AQT.AQTCompOptionsM With {.dbs2 = ex.db, .dbname2 = ex.db.name, .schema2 = Schema(dsn)}
                            Click(ex, "mencompM_Click")
                            Dim f = AQT.My.MyProject.Forms.dbadatacompM
                            ' Selecting all before Compare makes sure cat_items is among the
                            ' tables compared.
                            Click(f, "menselall_Click")
                            Click(f, "btncomp_Click")
                            Dim r = GridRows(Member(f, "xg"))
                            f.Close()
                            Return r
                        End Function)
        ' The cat_items row must match these cells exactly. cat_view must have no row, so the
        ' compare lists only tables.
        Assert.Contains(rows, Function(r) r.Contains("|cat_items|cat_items|Compared OK|1|1|1|0|0|0"))
        Assert.DoesNotContain(rows, Function(r) r.Contains("|cat_view|"))
    End Sub

End Class
