''' <summary>
''' Compare Two Tables with a column's Compare? box unticked: the column is left out of the
''' compare, the others compared as before. Tables: dcu_*.
''' </summary>
Public Class DataCompareUntickTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Unticked_column_is_left_out_of_the_compare(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        For Each t As String In {"dcu_dc1", "dcu_dc2"}
            Exec(ex, "drop table if exists " & sch & "." & t)
            Sql(ex, "create table " & sch & "." & t & " (id int not null primary key, name varchar(20), qty int, note varchar(20))")
        Next
        Sql(ex, "insert into " & sch & ".dcu_dc1 values (1,'a',1,'x'),(2,'b',2,'y'),(3,'c',3,'z')",
                "insert into " & sch & ".dcu_dc2 values (1,'a',1,'other'),(2,'b',5,'y'),(4,'d',4,'w')")
        Dim f = OnUi(Function()
                         AQT.ModComp.datacomp_options = New AQT.datacomp_options_type(False)
                         ' Tools > Compare Data on table 1, as the explorer opens it; the compare-to table typed in
                         ex.GetType().GetMethod("compare_data", Priv).Invoke(ex, {sch, "dcu_dc1"})
                         Dim d = AQT.My.MyProject.Forms.dbadatacomp
                         Application.DoEvents()
                         d._txttable_1.Text = AQT.Module1.get_tabname(ex.db, sch, "dcu_dc2", True, "", False, False, "")
                         d.GetType().GetMethod("_txttable_1_Leave", Priv).Invoke(d, {d, EventArgs.Empty})
                         ' the Columns tab, where Compare? of note is unticked
                         CType(Member(d, "ss"), TabControl).SelectedTab = Member(d, "_ss_TabPage2")
                         Return d
                     End Function)
        Pump()
        Dim g = OnUi(Function() Grid(f, "xgcols0"))
        ClickCell(g, OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).ToList().FindIndex(Function(r) CStr(r.Cells(2).Value) = "note")), 1)
        ' Compare takes the focus from the box as the mouse does, which ends its edit
        OnUi(Sub() f.comcomp.Focus())
        Pump()
        Dim result = OnUi(Function()
                              Dim ticks = GridRows(g)
                              f.comcomp.PerformClick()
                              Dim co = AQT.ModComp.datacomp_options
                              Return New With {.Ticks = String.Join(",", ticks), .Status = f.ToolStripStatusLabel1.Text,
                                               .Counts = co.rows_compared_ok & "," & co.rows_different & "," & co.rows_in_tab1_not_in_tab2 & "," & co.rows_in_tab2_not_in_tab1}
                          End Function)
        OnUi(Sub() f.Close())
        Assert.Contains("False|False|note|", result.Ticks)
        Assert.StartsWith("Compare complete", result.Status)
        Assert.Equal("1,1,1,1", result.Counts)
    End Sub

End Class
