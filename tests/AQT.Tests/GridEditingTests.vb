''' <summary>
''' Editing in the grid stand-in as the program's windows use it, on MariaDB: columns typed into
''' Create Table's insertion row and the data window's filter row. Tables: gedit_*.
''' </summary>
Public Class GridEditingTests

    ''' <summary>
    ''' Priv reaches both public and non-public instance members, so the tests can read a form's
    ''' private controls and call its private click handlers by name.
    ''' </summary>
    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Member looks for a property first and falls back to a field. If neither exists, GetField
    ''' returns Nothing and the GetValue call throws a NullReferenceException, so a misspelled name
    ''' fails the test at this point.
    ''' </summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs sql on the explorer's connection.</summary>
    Private Shared Sub Exec(sql As String)
        Dim ex = Connect("AQTMariaDB")
        ' Any ExecDirect result other than 0 fails the assertion, so a failed DROP or CREATE stops
        ' the test before any window is touched.
        OnUi(Sub() Assert.Equal(0, ex.db.dbobj.CreateQuery(-1).ExecDirect(sql)))
    End Sub

    ''' <summary>The explorer on MariaDB with its schema chosen in the tree and table as the current row of the tables list.</summary>
    Private Shared Function ExplorerOn(table As String) As AQT.dbatab
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 ' The Tables node is reselected only while it has no children. Clearing
                 ' SelectedNode first makes the next assignment a real change of selection, even
                 ' if top was already selected.
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 ' Flattens the whole tree depth first, so the schema node is found at whatever
                 ' depth it sits. walk calls itself on each node's children.
                 Dim all As New List(Of TreeNode)
                 Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                                 For Each n As TreeNode In ns
                                                                     all.Add(n) : walk(n.Nodes)
                                                                 Next
                                                             End Sub
                 walk(ex.tv.Nodes)
                 ex.tv.SelectedNode = Nothing
                 ' First throws if no node's trimmed text equals SampleDb, which ends the test
                 ' there.
                 ex.tv.SelectedNode = all.First(Function(n) n.Text.Trim = SampleDb)
             End Sub)
        Pump()
        ' The handler is invoked with a Nothing sender and empty arguments, the way a menu click
        ' reaches it. It lists the schema's objects in the grid that the next step reads.
        OnUi(Sub() ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        OnUi(Sub()
                 Dim grid = ex.getxgtab
                 ' CurrentRow is cleared first so that setting the table's row is always a change.
                 ' Row text is compared after Trim, and First throws if the table is not listed.
                 grid.CurrentRow = Nothing
                 grid.CurrentRow = grid.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value).Trim = table)
             End Sub)
        Pump()
        Return ex
    End Function

    ''' <summary>Clicks the admin toolbar entry titled title, as a user does.</summary>
    Private Shared Sub AdminClick(ex As AQT.dbatab, title As String)
        OnUi(Sub()
                 Dim ts As ToolStrip = Member(ex, "tsadmin")
                 ' Only one level of drop-down buttons on tsadmin is searched. The first item
                 ' whose text equals title exactly is clicked, and Return leaves the lambda. If
                 ' nothing matches, nothing is clicked and no error is raised.
                 For Each it As ToolStripItem In ts.Items
                     Dim dd = TryCast(it, ToolStripDropDownButton)
                     If dd IsNot Nothing Then
                         For Each sub1 As ToolStripItem In dd.DropDownItems
                             If sub1.Text = title Then sub1.PerformClick() : Return
                         Next
                     End If
                 Next
             End Sub)
        Pump()
    End Sub

    ''' <summary>Types text into a cell through its editor and leaves it (as Tab does).</summary>
    Private Shared Sub Type(cell As Xceed.Grid.Cell, text As String)
        ' The text goes into the editor control, not into the cell's Value. It therefore passes
        ' through the editor the way keystrokes would, and LeaveEdit(True) keeps it.
        cell.EnterEdit()
        cell.CellEditorControl.Text = text
        cell.LeaveEdit(True)
    End Sub

    ''' <summary>Types a column's values into the insertion row, then ends the row as Enter does.</summary>
    Private Shared Sub EnterColumn(ins As Xceed.Grid.InsertionRow, ParamArray values() As String)
        For i = 0 To values.Length - 1
            ' Values map to cells 0, 1, 2 and so on in order. A Nothing entry skips its cell,
            ' which keeps whatever it already held from an earlier attempt.
            If values(i) IsNot Nothing Then Type(ins.Cells(i), values(i))
        Next
        ' Ending the row is where the form checks the typed values and either adds the column or
        ' refuses it.
        ins.EndEdit()
    End Sub

    <Fact>
    Public Sub CreateTable_columns_typed_into_the_insertion_row_and_Preview_SQL()
        Exec("DROP TABLE IF EXISTS gedit_base")
        ' gedit_base only gives the explorer a table row to stand on, so the admin click has a
        ' current table.
        Exec("CREATE TABLE gedit_base (id INTEGER PRIMARY KEY)")
        AdminClick(ExplorerOn("gedit_base"), "Create Table")
        ' The last open admtab is taken to be the Create Table form that the click just opened.
        Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admtab)().Last())
        Dim refused = OnUi(Function()
                               Dim ins As Xceed.Grid.InsertionRow = Member(f, "InsertionRow1")
                               Dim walk As Action(Of Control) = Sub(c)
                                                                    For Each cc As Control In c.Controls
                                                                        Dim p = TryCast(cc.Tag, AQT.admparm)
                                                                        ' Only text boxes tagged with an admparm are
                                                                        ' touched: Schema gets SampleDb, Name gets
                                                                        ' gedit_new, and every other one keeps its text.
                                                                        If TypeOf cc Is TextBox AndAlso p IsNot Nothing Then cc.Text = If(p.parmname = "Schema", SampleDb, If(p.parmname = "Name", "gedit_new", cc.Text))
                                                                        walk(cc)
                                                                    Next
                                                                End Sub
                               walk(f)
                               ' the type left empty: the program's own message, no row added, the typed values kept
                               EnterColumn(ins, "id", Nothing, "11", Nothing, "N", Nothing, "Y")
                               Dim shown = CType(Member(f, "tsstatmsg"), ToolStripItem).Text & "|" & CType(Member(f, "xgcol_0"), Xceed.Grid.GridControl).DataRows.Count & "|" & CStr(ins.Cells(0).Value)
                               ' the type typed (Nulls again, which the program sets to N when the row's edit begins again)
                               EnterColumn(ins, Nothing, "int", Nothing, Nothing, "N")
                               EnterColumn(ins, "label", "varchar", "20", Nothing, "Y", Nothing, "N")
                               EnterColumn(ins, "amount", "decimal", "10", "2", "Y", Nothing, "N")
                               Return shown
                           End Function)
        Assert.Equal("Warning: you must supply a value for the following parameters: Type|0|id", refused)
        ' BeginInvoke queues the Preview SQL handler, which leaves this code free to poll for the
        ' message box that the handler shows.
        MdiForm.BeginInvoke(New Action(Sub() f.GetType().GetMethod("comprev_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})))
        Dim sql As String = Nothing
        For i = 1 To 25
            Pump(200)
            sql = OnUi(Function()
                           Dim box = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(x) x.Visible)
                           If box Is Nothing Then Return Nothing
                           Dim text = box.txtmsg.Text
                           box.comok.PerformClick()
                           Return text
                       End Function)
            If sql IsNot Nothing Then Exit For
        Next
        ' The form is closed before the assertion, so a failing check does not leave it open for
        ' later tests.
        OnUi(Sub() f.Close())
        Assert.Contains("create table " & SampleDb & ".gedit_new (id int not null primary key, label varchar(20) null, amount decimal(10,2) null)", sql)
    End Sub

    <Fact>
    Public Sub FilterRow_takes_a_listed_value_and_keeps_it_for_one_no_row_has()
        Exec("DROP TABLE IF EXISTS gedit_data")
        Exec("CREATE TABLE gedit_data (id INTEGER PRIMARY KEY, name VARCHAR(20))")
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 ' Each row is inserted through a prepared statement with two parameters, giving
                 ' ids 1 and 3 the name "one" and id 2 the name "two".
                 For Each row In {({"1", "one"}), ({"2", "two"}), ({"3", "one"})}
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Assert.Equal(0, q.Prepare("INSERT INTO gedit_data VALUES (?, ?)"))
                     q.AddParm("p", 12, 20, 0, True, 1)
                     q.AddParm("p", 12, 20, 0, True, 1)
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     ' An Execute result above 1 fails, with the query's error text as the
                     ' assertion message.
                     Assert.True(q.Execute(False) <= 1, q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
        ex = ExplorerOn("gedit_data")
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 ex.GetType().GetMethod("mendisp_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump(1000)
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        Dim before = Messages.Count
        ' the user picks "one" by typing it, then types abc, which no row has; each ends with Enter
        Dim typed = OnUi(Function()
                             w.menfilterrow.PerformClick()
                             Dim xg = w.GetXG()
                             ' The filter row is found among the fixed header rows by the runtime
                             ' name of its type.
                             Dim fr = xg.FixedHeaderRows.Cast(Of Xceed.Grid.Row).OfType(Of Xceed.Grid.CellRow).First(Function(x) x.GetType.Name = "FilterRow")
                             Dim shown As New List(Of String)
                             For Each typedText In {"one", "abc"}
                                 Type(fr.Cells("name"), typedText)
                                 fr.EndEdit()
                                 ' Each pass records the visible ids joined by "," plus the filter
                                 ' cell's display text. "one" matches ids 1 and 3, giving
                                 ' "1,3|one". The test expects the same entry after "abc", meaning
                                 ' the filter and the cell keep "one", with no message shown.
                                 shown.Add(String.Join(",", xg.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(x) x.Visible).Select(Function(x) CStr(x.Cells(0).Value))) & "|" & fr.Cells("name").GetDisplayText())
                             Next
                             Return shown
                         End Function)
        Pump()
        OnUi(Sub() w.Close())
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({"1,3|one", "1,3|one"}, typed)
    End Sub

End Class
