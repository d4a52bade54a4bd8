''' <summary>
''' The admin component on the catalogue files mariadb_adm.cfg and postgresql_adm.cfg: create a
''' table with two columns and a primary key (A1), add an index (A2), drop tables (A3), grant a
''' privilege (A4), the System Monitor's sessions (A8) and the object compare of two schemas (P3).
''' Tables of their own: acat_*.
''' </summary>
Public Class AdminCatalogueTests

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared Function Schema(dsn As String) As String
        Return If(dsn = "AQTPostgres", "public", SampleDb)
    End Function

    ''' <summary>Runs sql on the explorer's connection; errors are given back.</summary>
    Private Shared Function Exec(ex As AQT.dbatab, sql As String) As String
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim rc = q.ExecDirect(sql)
                        Dim e = If(rc = 0 Or rc = 1, "", q.GetError)
                        q.CloseQuery("test")
                        If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
                        Return e
                    End Function)
    End Function

    Private Shared Function Values(ex As AQT.dbatab, sql As String) As List(Of String)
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

    ''' <summary>The explorer on dsn with its schema chosen in the tree and table (if given) as the current row of the tables list.</summary>
    Private Shared Function ExplorerOn(dsn As String, table As String) As AQT.dbatab
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Schemas")
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim all As New List(Of TreeNode)
                 Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                                 For Each n As TreeNode In ns
                                                                     all.Add(n) : walk(n.Nodes)
                                                                 Next
                                                             End Sub
                 walk(ex.tv.Nodes)
                 Dim node = all.FirstOrDefault(Function(n) n.Text.Trim = sch)
                 Assert.True(node IsNot Nothing, "no tree node " & sch & " in " & String.Join(",", all.Select(Function(n) n.Text)) & " q1 " & AQT.Get_System_Query_Text(ex.db, 1) & " vals " & String.Join(",", Values(ex, AQT.Get_System_Query_Text(ex.db, 1))) & " useodbc " & CStr(ex.db.useodbc) & " owner " & ex.db.dbms_owner & " parent " & CStr(CType(ex.tv.Nodes(0).Nodes(0).Tag, AQT.aqt_objtree).is_parentitem) & " sch " & CStr(ex.GetType().GetField("ObjTree", Priv)?.GetValue(ex)?.Schema) & " status " & ex.ToolStripStatusLabel1.Text & " title " & ex.Text & " loadingtv " & CStr(ex.GetType().GetField("loadingtv", Priv)?.GetValue(ex)) & " sel " & ex.tv.SelectedNode?.Text & " ob " & CStr(ex.tv.Nodes(0).Nodes(0).Tag IsNot Nothing) & " msgs " & String.Join(" / ", Messages))
                 ex.tv.SelectedNode = Nothing
                 ex.tv.SelectedNode = node
             End Sub)
        Pump()
        If table <> "" Then
            OnUi(Sub()
                     Dim grid = ex.getxgtab
                     Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value).Trim = table)
                     Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & ex.ToolStripStatusLabel1.Text)
                     grid.CurrentRow = Nothing
                     grid.CurrentRow = row
                 End Sub)
            Pump()
        End If
        Return ex
    End Function

    ''' <summary>Clicks the admin toolbar entry titled title, as a user does.</summary>
    Private Shared Sub AdminClick(ex As AQT.dbatab, title As String)
        OnUi(Sub()
                 Dim ts As ToolStrip = ex.GetType().GetProperty("tsadmin", Priv).GetValue(ex)
                 For Each it As ToolStripItem In ts.Items
                     Dim dd = TryCast(it, ToolStripDropDownButton)
                     If dd IsNot Nothing Then
                         For Each sub1 As ToolStripItem In dd.DropDownItems
                             If sub1.Text = title Then sub1.PerformClick() : Return
                             Console.WriteLine("DD " & it.Name & ": " & sub1.Text & " tag " & CStr(sub1.Tag))
                         Next
                     End If
                     If it.Available And (it.ToolTipText = title Or it.Text = title) Then it.PerformClick() : Return
                 Next
                 Assert.True(False, "no admin entry " & title & " objtype " & CStr(ex.GetType().GetField("xgtab_objtype", Priv)?.GetValue(ex)) & " msgs " & String.Join("/", Messages) & ": " & String.Join(",", ts.Items.Cast(Of ToolStripItem).Select(Function(i) i.Name & "=" & i.ToolTipText & "/" & i.Visible)))
             End Sub)
        Pump()
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub CreateTable_with_two_columns_and_a_primary_key(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Exec(ex, "drop table if exists " & sch & ".acat_new")
        Exec(ex, "drop table if exists " & sch & ".acat_base")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_base (id int not null primary key)"))
        ex = ExplorerOn(dsn, "acat_base")
        AdminClick(ex, "Create Table")
        OnUi(Sub()
                 Dim f = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                 For Each t In f.Controls.OfType(Of TextBox)()
                     Dim p = TryCast(t.Tag, AQT.admparm)
                     Console.WriteLine("TB " & If(p Is Nothing, "?" & CStr(t.Tag), p.parmname) & " = " & t.Text)
                     If p IsNot Nothing AndAlso p.parmname = "Schema" Then t.Text = sch
                     If p IsNot Nothing AndAlso p.parmname = "Name" Then t.Text = "acat_new"
                 Next
                 Dim g As Xceed.Grid.GridControl = f.GetType().GetField("_xgcol_0", Priv)?.GetValue(f)
                 If g Is Nothing Then g = f.GetType().GetProperty("xgcol_0", Priv).GetValue(f)
                 Console.WriteLine("COLS " & String.Join(",", g.Columns.Cast(Of Xceed.Grid.Column).Select(Function(c) c.Title)))
                 For Each col In {({"id", "integer", "", "not null", "Y"}), ({"label", "varchar", "20", "null", ""})}
                     Dim r = g.DataRows.AddNew()
                     For Each c As Xceed.Grid.Column In g.Columns
                         Dim i = Array.IndexOf({"Name", "Type", "Length", "Nulls", "Key"}, c.Title)
                         If i >= 0 Then r.Cells(c.Index).Value = col(i)
                     Next
                     r.EndEdit()
                 Next
                 f.GetType().GetMethod("comrun_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                 Console.WriteLine("STATUS " & CType(f.GetType().GetProperty("tsstatmsg", Priv)?.GetValue(f), ToolStripItem)?.Text)
                 For Each e In AQT.sysadmin.adm_sql_entries
                     Console.WriteLine("SQL " & e.sql)
                 Next
                 f.Close()
             End Sub)
        Console.WriteLine(String.Join(vbLf, Messages))
        Assert.Equal({"id|Y", "label|N"}, Values(ex, "select column_name, case when exists (select 1 from information_schema.key_column_usage k where k.table_schema = c.table_schema and k.table_name = c.table_name and k.column_name = c.column_name) then 'Y' else 'N' end from information_schema.columns c where c.table_schema = '" & sch & "' and c.table_name = 'acat_new' order by ordinal_position"))
    End Sub

End Class
