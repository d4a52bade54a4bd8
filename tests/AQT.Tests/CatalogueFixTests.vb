''' <summary>
''' On MariaDB and PostgreSQL: the headings of Explorer > Object Details >
''' Columns name what stands under them, and Tools > Run Procedure started from a Find Objects
''' result opens the found procedure with its parameters. The table cfx_items (an auto-number
''' id, a name with a default) and the procedure cfx_add(a, b) are made by the tests.
''' </summary>
Public Class CatalogueFixTests

    ''' <summary>
    ''' Public is included so that Member and Click reach members whatever their access.
    ''' </summary>
    Private Shared ReadOnly Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public

    ''' <summary>
    ''' A property of that name is tried first and then a field; a name that is neither ends in an
    ''' exception.
    ''' </summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>
    ''' The named handler is invoked with a Nothing sender and empty event args.
    ''' </summary>
    Private Shared Sub Click(o As Object, handler As String)
        o.GetType().GetMethod(handler, Priv).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>The explorer on dsn after the statements ran through its connection.</summary>
    Private Shared Function Explorer(dsn As String, ParamArray stmts As String()) As AQT.dbatab
        ' Each statement runs on its own query, which is closed before the check. A return code
        ' other than 0 or 1 fails the test, with the statement and the database's error in the
        ' message.
        Dim ex = Connect(dsn)
        OnUi(Sub()
                 For Each s In stmts
                     Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                     Dim rc = q.ExecDirect(s)
                     Dim err = q.GetError
                     q.CloseQuery("test")
                     Assert.True(rc = 0 Or rc = 1, s & ": " & err)
                 Next
             End Sub)
        Return ex
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Columns_details_stand_under_their_headings(dsn As String)
        ' On PostgreSQL the table uses SERIAL and the schema is public; on MariaDB they are
        ' AUTO_INCREMENT and SampleDb.
        Dim pg = dsn = "AQTPostgres"
        Dim ex = Explorer(dsn, "DROP TABLE IF EXISTS cfx_items",
                          "CREATE TABLE cfx_items (id " & If(pg, "SERIAL", "INTEGER AUTO_INCREMENT") & " NOT NULL PRIMARY KEY, name VARCHAR(20) DEFAULT 'none')")
        Dim schema = If(pg, "public", SampleDb)
        ' The Tables node is taken under the first root node. If the schema is not already
        ' selected, the next step goes down to it before refreshing.
        OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables"))
        Pump()
        OnUi(Sub()
                 If ex.tv.SelectedNode.Text <> schema Then ex.tv.SelectedNode = ex.tv.SelectedNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = schema)
                 Click(ex, "menrefm_Click")
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 ' The row whose first cell, trimmed, is cfx_items becomes current, which drives
                 ' the details combo box.
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = "cfx_items")
             End Sub)
        Pump()
        OnUi(Sub() ex.cmbdata.SelectedIndex = ex.cmbdata.FindStringExact("Columns"))
        Pump()
        Dim cells = OnUi(Function()
                             Dim g As Xceed.Grid.GridControl = Member(ex, "xgdata")
                             ' Each row becomes a dictionary keyed by column title, in column
                             ' order, with a null cell read as "".
                             Return g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) g.Columns.Cast(Of Xceed.Grid.Column).ToDictionary(Function(c) c.Title, Function(c) CStr(If(r.Cells(c.Index).Value, "")))).ToList()
                         End Function)
        ' The headings must come in exactly this order, so the keys of the first row are compared
        ' as an array.
        Assert.Equal({"Name", "Type", "Length", "Scale", "Nulls", "Desc", "Default", "Auto"}, cells(0).Keys.ToArray)
        Assert.Equal({"id", "True"}, {cells(0)("Name"), cells(0)("Auto")})
        Assert.Equal({"name", "False"}, {cells(1)("Name"), cells(1)("Auto")})
        Assert.Contains("none", cells(1)("Default"))
        ' Only on PostgreSQL does SERIAL show a default starting with "nextval(".
        If pg Then Assert.StartsWith("nextval(", cells(0)("Default"))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Run_Procedure_from_a_Find_Objects_result_opens_the_found_procedure(dsn As String)
        ' Each database gets its own dialect of a two-parameter procedure, and only the parameter
        ' names a and b are checked later.
        Dim ex = Explorer(dsn, "DROP PROCEDURE IF EXISTS cfx_add",
                          If(dsn = "AQTPostgres", "CREATE PROCEDURE cfx_add(IN a INTEGER, IN b INTEGER) LANGUAGE plpgsql AS $$ BEGIN RAISE NOTICE '%', a + b; END $$",
                                                  "CREATE PROCEDURE cfx_add(IN a INTEGER, IN b INTEGER) SELECT a + b"))
        Dim f = OnUi(Function()
                         Click(ex, "menobjsearch_Click")
                         ex.txtsearch.Text = "cfx_"
                         ex.cmbsearch.Text = "Contains"
                         ' Every object type is checked so that the procedure is among the results
                         ' whatever kind the search lists it under.
                         For i = 0 To ex.chkobjs.Items.Count - 1
                             ex.chkobjs.SetItemChecked(i, True)
                         Next
                         Click(ex, "btnsearch_Click")
                         Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                         ' In the search result grid the name is in the second cell, and the
                         ' matching row is made current before Run Procedure.
                         g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(1).Value).Trim = "cfx_add")
                         Click(ex, "menrunproc_Click")
                         Click(ex, "menobjsearch_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        Dim shown = OnUi(Function()
                             Dim g As Xceed.Grid.GridControl = Member(f, "xgParms")
                             ' The dialog's title and its parameter names, taken from the first
                             ' cell of each row and joined with commas, are captured before it
                             ' closes.
                             Dim r = {f.Text, String.Join(",", g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(d) CStr(d.Cells(0).Value).Trim))}
                             f.Close()
                             Return r
                         End Function)
        Assert.EndsWith("cfx_add", shown(0))
        Assert.Equal("a,b", shown(1))
    End Sub

End Class
