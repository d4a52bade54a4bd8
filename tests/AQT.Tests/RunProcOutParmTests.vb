''' <summary>
''' Run Procedure (E20) on MariaDB: the value of an INOUT parameter comes back into its parameter
''' cell after the run (an OUT parameter is read back by the program's select of its session
''' variable, in a result grid). Objects: MariaDB procedure o35_calc.
''' </summary>
Public Class RunProcOutParmTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    Private Shared Sub Click(o As Object, handler As String)
        o.GetType().GetMethod(handler, Flags).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Sub Sql(ex As AQT.dbatab, ParamArray stmts As String())
        OnUi(Sub()
                 For Each s In stmts
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Dim rc = q.ExecDirect(s)
                     Assert.True(rc = 0 Or rc = 1, s & ": " & q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
    End Sub

    ''' <summary>Shows the procedures of schema in the middle grid and makes name current. A schema made after the tree was read needs the tree read again; a single schema is selected by the program itself.</summary>
    Private Shared Sub SelectObject(ex As AQT.dbatab, schema As String, name As String)
        For attempt = 1 To 3
            OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Procedures"))
            Pump()
            Dim found = OnUi(Function()
                                 Dim node = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Procedures").Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = schema)
                                 If node Is Nothing Then ex.RefreshExplorer() : Return False
                                 ex.tv.SelectedNode = node
                                 Click(ex, "menrefm_Click")
                                 Return True
                             End Function)
            Pump()
            If found Then Exit For
        Next
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = name)
             End Sub)
        Pump()
    End Sub

    <Fact>
    Public Sub MariaDB_inout_value_comes_back_into_its_cell()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP PROCEDURE IF EXISTS o35_calc",
            "CREATE PROCEDURE o35_calc(IN a INTEGER, INOUT b INTEGER, OUT c INTEGER) BEGIN SET c = a * b; SET b = a + b; END")
        SelectObject(ex, SampleDb, "o35_calc")
        Dim before = Messages.Count
        Dim f = OnUi(Function()
                         Click(ex, "menrunproc_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        OnUi(Sub()
                 g.DataRows(0).Cells(1).Value = "21"
                 g.DataRows(1).Cells(1).Value = "2"
             End Sub)
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Dim values = OnUi(Function()
                              Dim v = g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                              f.Close()
                              Return v
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({"21", "23"}, values.Take(2))
    End Sub

End Class
