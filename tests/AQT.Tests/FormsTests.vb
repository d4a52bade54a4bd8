''' <summary>
''' Forms opened from the explorer's menus (Build Query, Configure Admin Component,
''' Merge Table), the data window's find panel (Display Table, then find) and the SQL window's
''' Summarize, each on a small MariaDB table of its own chosen in the explorer as a user chooses it.
''' </summary>
Public Class FormsTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>A control or field of one of the program's forms that the tests can't name (Private).</summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    ''' <summary>
    ''' Creates table name (id, fruit) with the given fruits in aqtsample through the explorer's own
    ''' connection, values as parameters, then lists the tables again (View > Refresh > Middle Grid)
    ''' and makes the table's row the current one, as a click on it does.
    ''' </summary>
    Private Shared Function ExplorerOnTable(ByVal table As String, ParamArray fruits() As String) As AQT.dbatab
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 Dim db As aqtdbinterface.aqtdb = ex.db.dbobj
                 db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS " & table)
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (id INTEGER PRIMARY KEY, fruit VARCHAR(20))"))
                 For i = 0 To fruits.Length - 1
                     Dim q = db.CreateQuery(-1)
                     Dim severe As Boolean
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " (id, fruit) VALUES (?, ?)"))
                     q.AddParm("p", 12, 20, 0, True, 1)
                     q.AddParm("p", 12, 20, 0, True, 1)
                     Assert.Equal(0, CInt(q.SetParms(New String() {CStr(i + 1), fruits(i)})))
                     Dim rc = q.Execute(severe)
                     Assert.True(rc = 0 Or rc = 1, q.GetError)
                     q.CloseQuery("test")
                 Next
                 If db.InTransaction Then db.Commit()
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables and Views")
                 ex.tv.SelectedNode = types
                 ex.tv.SelectedNode = types.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = SampleDb)
                 CType(Member(ex, "menrefm"), ToolStripMenuItem).PerformClick()
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim grid As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) r.Cells.Cast(Of Xceed.Grid.Cell).Any(Function(c) CStr(c.Value).EndsWith(table)))
                 Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & CType(Member(ex, "ToolStripStatusLabel1"), ToolStripStatusLabel).Text)
                 grid.CurrentRow = row
                 Assert.Equal(table, ex.Tname)
             End Sub)
        Return ex
    End Function

    ''' <summary>The open form of that type that came up last.</summary>
    Private Shared Function Shown(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    <Fact>
    Public Sub QueryBuilderAdminConfigAndMergeOpenFromTheExplorerMenus()
        Dim ex = ExplorerOnTable("forms_merge", "plum", "pear")

        OnUi(Sub() CType(Member(ex, "menqueryb"), ToolStripMenuItem).PerformClick())
        Pump()
        OnUi(Sub()
                 Dim gui = Shown(Of AQT.dbagui)()
                 Assert.True(gui IsNot Nothing AndAlso gui.Visible, "Build Query did not show the query builder")
                 Assert.StartsWith("Build Query", gui.Text)
                 Assert.True(gui.ts.Visible And gui.tc.Visible And gui.sstab.Visible And gui.ec.Visible)
                 Assert.Matches("from (\w+\.)?forms_merge", gui.ec.Text)
                 ' The table's own window in the builder lists its columns, each with its check box.
                 Dim tab = Application.OpenForms.OfType(Of AQT.dbaguitab)().Last(Function(f) f.Text.Contains("forms_merge"))
                 Dim panel As Panel = Member(tab, "Panel2")
                 Assert.True(tab.Visible)
                 Assert.Equal({"id", "fruit"}, panel.Controls.OfType(Of Label).Select(Function(l) l.Text).ToArray())
                 Assert.Equal(2, panel.Controls.OfType(Of CheckBox).Count)
                 gui.Close()
             End Sub)

        ' Tools > Configure Admin Component is listed only when the DBMS's admin cfg file exists
        ' (set_showadm), which this machine lacks; its handler is run as the item runs it.
        OnUi(Sub() CType(Member(ex, "menconfiga"), ToolStripMenuItem).PerformClick())
        Pump()
        OnUi(Sub()
                 Dim cfg = Shown(Of AQT.admconfig)()
                 Assert.True(cfg IsNot Nothing AndAlso cfg.Visible, "Configure Admin Component did not show its form")
                 Assert.True(cfg.SSTab1.Visible And cfg.ss.Visible And cfg.cmbotype.Visible And cfg.comadd.Visible)
                 Assert.True(cfg.SSTab1.TabPages.Count >= 9 And cfg.xgact.Columns.Count > 0)
                 cfg.Close()
             End Sub)

        OnUi(Sub() CType(Member(ex, "menmerge"), ToolStripMenuItem).PerformClick())
        Pump()
        OnUi(Sub()
                 Dim merge = Shown(Of AQT.dbamerge)()
                 Assert.True(merge IsNot Nothing AndAlso merge.Visible, "Merge Table did not show its form")
                 Assert.Contains("forms_merge", merge.txtinto.Text)
                 Assert.True(merge.btnok.Visible And merge.txtfrom.Visible And merge.tc.Visible And merge.cmbdbs.Visible)
                 Assert.Equal(3, merge.tc.TabPages.Count)
                 merge.Close()
             End Sub)
    End Sub

    ''' <summary>The user admin file that the admin configuration writes keeps a user action that has no parameter lines.</summary>
    <Fact>
    Public Sub AdminConfigUserFileKeepsAUserActionWithoutParameters()
        StartProgram()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "uadm_" & Guid.NewGuid.ToString("N") & ".cfg")
        Dim regtype = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            OnUi(Sub()
                     Dim act As New AQT.AQTCfgActions
                     act.admactions.Add(New AQT.admactionobj With {.title = "uadm entry", .actiontype = "M", .user_entry = True})
                     AQT.sysadmin.write_admin_info(act, file, True)
                 End Sub)
            Assert.True(IO.File.Exists(file), "the user admin file was deleted")
            Assert.StartsWith("action;;uadm entry;M;", IO.File.ReadAllText(file))
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = regtype)
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub FindPanelFindsAValueAndStepsThroughItsMatches()
        Dim ex = ExplorerOnTable("forms_find", "plum", "pear", "fig", "pear")
        OnUi(Sub() CType(Member(ex, "mendisp"), ToolStripMenuItem).PerformClick())
        Dim data As AQT.dbadata = Nothing
        For i = 1 To 40
            Pump()
            data = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadata)().FirstOrDefault(Function(f) CType(Member(f, "xgData"), Xceed.Grid.GridControl).DataRows.Count = 4))
            If data IsNot Nothing Then Exit For
        Next
        Assert.True(data IsNot Nothing, "Display Table did not show the table's 4 rows")

        ' The id of the row and the text of the cell that the find made current.
        Dim grid As Xceed.Grid.GridControl = OnUi(Function() Member(data, "xgData"))
        Dim current = Function() OnUi(Function() CStr(CType(grid.CurrentRow, Xceed.Grid.DataRow).Cells(0).Value) & ":" & CStr(grid.CurrentCell.Value))
        Dim press = Sub(item As String) OnUi(Sub()
                                                 Dim strip = data.tsfind
                                                 GetType(ToolStrip).GetMethod("OnItemClicked", Flags).Invoke(strip, {New ToolStripItemClickedEventArgs(strip.Items(item))})
                                             End Sub)

        OnUi(Sub()
                 data.menfindp.PerformClick()
                 Assert.True(data.pnlfind.Visible, "the find panel is not shown")
                 data.txtfind.Text = "pear"
             End Sub)
        Assert.Equal("2:pear", current())
        press("right")
        Assert.Equal("4:pear", current())
        press("left")
        Assert.Equal("2:pear", current())
        OnUi(Sub() data.Close())
    End Sub

    ''' <summary>Merge Table with only the second extra clause set (Match, Delete) and the first left at none: its SQL deletes.</summary>
    <Fact>
    Public Sub MergeSecondExtraClauseKeepsItsOwnAction()
        Dim ex = ExplorerOnTable("mrgclause_into", "plum")
        OnUi(Sub() CType(Member(ex, "menmerge"), ToolStripMenuItem).PerformClick())
        Pump()
        Dim sql = OnUi(Function()
                           Dim merge = Shown(Of AQT.dbamerge)()
                           merge.txtfrom.Text = "mrgclause_into"
                           merge.txtcols1.Text = "id"
                           merge.txtcols2.Text = "id"
                           merge.rbMN.Checked = True
                           merge.rbNN.Checked = True
                           merge.cmb2.SelectedIndex = 0
                           merge.rb2d.Checked = True
                           merge.btnsql.PerformClick()
                           Dim text = CType(Member(merge, "dbasql_form"), AQT.dbasql).ec.Text
                           merge.Close()
                           Return text
                       End Function)
        Assert.True(Text.RegularExpressions.Regex.IsMatch(sql, "(?i)when matched then delete"), sql)
    End Sub

    ''' <summary>
    ''' Summarize on "select count(*) ... group by fruit" in the SQL window: with both lists emptied,
    ''' then the row count and id put in, the SQL groups by id alone.
    ''' </summary>
    <Fact>
    Public Sub SummarizeGroupsOnlyByTheListedColumns()
        Dim ex = ExplorerOnTable("sumregen_fruit", "plum", "pear")
        Dim sql = OnUi(Function()
                           CType(Member(ex, "mensql"), ToolStripMenuItem).PerformClick()
                           Dim sw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           sw.ec.Text = "select count(*) from sumregen_fruit group by fruit"
                           sw.mensumm.PerformClick()
                           Dim f = AQT.My.MyProject.Forms.dbasumm
                           Dim xs As Xceed.Grid.GridControl = Member(f, "xgsumm")
                           Dim xt As Xceed.Grid.GridControl = Member(f, "xgstat")
                           f.lstsumm.SelectedIndex = 0
                           f.btndel1.PerformClick()
                           f.lststat.SelectedIndex = 0
                           f.btndel2.PerformClick()
                           xt.CurrentRow = xt.DataRows(0)
                           f.GetType().GetMethod("btnadd2_Click", Flags).Invoke(f, {Nothing, EventArgs.Empty})
                           xs.CurrentRow = xs.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "id")
                           f.GetType().GetMethod("btnadd1_Click", Flags).Invoke(f, {Nothing, EventArgs.Empty})
                           Dim text = f.txtsql.Text
                           f.Close()
                           sw.Close()
                           Return text
                       End Function)
        Assert.True(Text.RegularExpressions.Regex.IsMatch(sql, "(?is)group by\s+\S*id\s*$"), sql)
    End Sub

    ''' <summary>
    ''' Summarize on the summary query "select fruit, count(*) ... group by fruit" keeps fruit as
    ''' the group-by column and count(*) as the statistic in the SQL it makes.
    ''' </summary>
    <Fact>
    Public Sub SummarizeKeepsTheGroupColumnAndStatisticOfASummaryQuery()
        Dim ex = ExplorerOnTable("sumopen_fruit", "plum", "pear")
        Dim sql = OnUi(Function()
                           CType(Member(ex, "mensql"), ToolStripMenuItem).PerformClick()
                           Dim sw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           sw.ec.Text = "select fruit, count(*) from sumopen_fruit group by fruit"
                           sw.mensumm.PerformClick()
                           Dim f = AQT.My.MyProject.Forms.dbasumm
                           Dim text = f.txtsql.Text
                           f.Close()
                           sw.Close()
                           Return text
                       End Function)
        Assert.True(Text.RegularExpressions.Regex.IsMatch(sql, "(?is)^select\s+\S*fruit\s*,\s*count\(\*\)\s+from\s.*group by\s+\S*fruit\s*$"), sql)
    End Sub

End Class
