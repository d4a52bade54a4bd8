''' <summary>
''' Query builder > Related Tables on MariaDB, for a table named without schema as the
''' SQL window sends it. MariaDB tables of their own: rel_cust (id) and rel_ord
''' (id, cust_id referencing rel_cust).
''' </summary>
Public Class RelatedTablesTests
    Inherits AdminHost

    <Fact>
    Public Sub RelatedTables_on_a_MariaDB_table_named_without_schema_adds_the_table_with_its_foreign_key()
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 For Each s In {"DROP TABLE IF EXISTS rel_ord", "DROP TABLE IF EXISTS rel_cust",
                                "CREATE TABLE rel_cust (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))",
                                "CREATE TABLE rel_ord (id INTEGER NOT NULL PRIMARY KEY, cust_id INTEGER, FOREIGN KEY (cust_id) REFERENCES rel_cust (id))"}
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Dim rc = q.ExecDirect(s)
                     Assert.True(rc = 0 Or rc = 1, s & ": " & q.GetError)
                     q.CloseQuery("test")
                 Next
                 If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
             End Sub)
        ' SQL window > Query Builder with the table named without schema, then Related Tables
        Dim gui = OnUi(Function()
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim sw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           sw.ec.Text = "select * from rel_cust"
                           sw.mengui.PerformClick()
                           Return Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                       End Function)
        Pump()
        Dim before = OnUi(Function() Messages.Count)
        Dim sql = ""
        Dim errors = ErrorsOf(Sub() sql = OnUi(Function()
                                                     gui.mentabrel_Click(gui.mentabrel, EventArgs.Empty)
                                                     Return gui.ec.Text
                                                 End Function))
        Pump()
        Dim shown = OnUi(Function() Messages.Skip(before).ToArray())
        OnUi(Sub() gui.Close())
        Assert.Empty(errors)
        Assert.Empty(shown)
        Assert.Matches("(?is)from\s+\S*rel_cust\s+inner join\s+\S*rel_ord\s+on\s+\S*rel_cust\.id\s*=\s*\S*rel_ord\.cust_id", sql)
    End Sub

End Class
