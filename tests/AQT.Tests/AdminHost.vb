''' <summary>
''' Helpers shared by the tests of the administration component (AdminActionsTests,
''' AdminCatalogueTests, AdminColumnTests, AdminLogResultsTests): SQL on the explorer's
''' connection, the Extended edition's check passed as tests begin behind licence checks, the
''' explorer's table chosen, the admin toolbar clicked, a form's grid and handlers. Those classes
''' inherit it.
''' </summary>
Public MustInherit Class AdminHost

    Friend Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Friend Shared Function Schema(dsn As String) As String
        Return If(dsn = "AQTPostgres", "public", SampleDb)
    End Function

    ''' <summary>Runs sql on the explorer's connection; errors are given back.</summary>
    Friend Shared Function Exec(ex As AQT.dbatab, sql As String) As String
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim rc = q.ExecDirect(sql)
                        Dim e = If(rc = 0 Or rc = 1, "", q.GetError)
                        q.CloseQuery("test")
                        If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
                        Return e
                    End Function)
    End Function

    Friend Shared Function Values(ex As AQT.dbatab, sql As String) As List(Of String)
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r
                    End Function)
    End Function

    ''' <summary>Signs on to dsn with the Extended edition's check passed, runs the test, and gives the check back.</summary>
    Friend Shared Sub Extended(dsn As String, test As Action(Of AQT.dbatab))
        Dim ex = Connect(dsn)
        Dim saved = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            test(ex)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = saved)
        End Try
    End Sub

    ''' <summary>The explorer with its schema chosen in the tree and table as the current row of the tables list.</summary>
    Friend Shared Sub Choose(ex As AQT.dbatab, sch As String, table As String, Optional list As String = "Tables")
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = list)
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = list)
                 Dim node = top_nodes(top.Nodes).FirstOrDefault(Function(n) n.Text.Trim = sch)
                 Assert.True(node IsNot Nothing, "no tree node " & sch & ": " & ex.ToolStripStatusLabel1.Text)
                 ex.tv.SelectedNode = Nothing
                 ex.tv.SelectedNode = node
             End Sub)
        Pump()
        OnUi(Sub() ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        OnUi(Sub()
                 Dim grid = ex.getxgtab
                 Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value).Trim = table)
                 Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & ex.ToolStripStatusLabel1.Text)
                 grid.CurrentRow = Nothing
                 grid.CurrentRow = row
             End Sub)
        Pump()
    End Sub

    Friend Shared Function top_nodes(ns As TreeNodeCollection) As List(Of TreeNode)
        Dim all As New List(Of TreeNode)
        For Each n As TreeNode In ns
            all.Add(n) : all.AddRange(top_nodes(n.Nodes))
        Next
        Return all
    End Function

    ''' <summary>Clicks the admin toolbar entry titled title (a drop-down item, or a button that runs one action), as a user does.</summary>
    Friend Shared Sub AdminClick(ex As AQT.dbatab, title As String)
        OnUi(Sub()
                 Dim ts As ToolStrip = ex.GetType().GetProperty("tsadmin", Priv).GetValue(ex)
                 For Each it As ToolStripItem In ts.Items
                     Dim dd = TryCast(it, ToolStripDropDownButton)
                     If dd IsNot Nothing And it.Available Then
                         For Each sub1 As ToolStripItem In dd.DropDownItems
                             If sub1.Text = title Then sub1.PerformClick() : Return
                         Next
                     End If
                     If it.Available And Val(CStr(it.Tag)) > 0 AndAlso AQT.sysadmin.adm_get_action(ex.db.db_group, CShort(Val(CStr(it.Tag)))).title = title Then
                         ex.GetType().GetMethod("tsadmin_ItemClicked", Priv).Invoke(ex, {ts, New ToolStripItemClickedEventArgs(it)})
                         Return
                     End If
                 Next
                 Assert.True(False, "no admin entry " & title)
             End Sub)
        Pump()
    End Sub

    Friend Shared Function Grid(f As Form, name As String) As Xceed.Grid.GridControl
        Dim p = f.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(f)
        Return f.GetType().GetField(name, Priv).GetValue(f)
    End Function

    Friend Shared Sub Click(f As Form, handler As String)
        f.GetType().GetMethod(handler, Priv).Invoke(f, {Nothing, EventArgs.Empty})
    End Sub

End Class
