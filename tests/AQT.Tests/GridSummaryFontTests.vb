''' <summary>
''' The grid stand-in's summary cells and row fonts as the program's forms use them: the data
''' window's Group Calculations shown as text rows (D15) on MariaDB, and Alter > Delete Column (A1)
''' on both databases. Tables: s44_*.
''' </summary>
Public Class GridSummaryFontTests
    Inherits AdminHost

    ''' <summary>Group Calculations with "Show as text row": each group's text row reads that group's values.</summary>
    <Fact>
    Public Sub GroupCalculations_as_text_rows_show_each_groups_values()
        Dim ex = Connect("AQTMariaDB")
        Exec(ex, "drop table if exists s44_calc")
        Assert.Equal("", Exec(ex, "create table s44_calc (id int primary key, grp varchar(10), amount decimal(10,2))"))
        Assert.Equal("", Exec(ex, "insert into s44_calc values (1,'a',1.50),(2,'a',2.00),(3,'b',3.00),(4,'b',4.25),(5,'b',1.00)"))
        Choose(ex, SampleDb, "s44_calc")
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 Click(ex, "mendisp_Click")
             End Sub)
        Pump(1000)
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        ' grouped by grp, as dropping its title on the group-by row does; then Tools > Group Calculations
        OnUi(Sub()
                 w.GetXG().GroupTemplates.Add(New Xceed.Grid.Group("grp"))
                 w.GetXG().UpdateGrouping()
             End Sub)
        Pump()
        Dim before = Messages.Count
        MdiForm.BeginInvoke(Sub() Click(w, "mencalc_Click"))
        Pump(1000)
        Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadatatot)().Single())
        Dim g = OnUi(Function() Grid(f, "xg"))
        Dim rowOf = OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToList())
        ' Min of id, Count of grp, Sum and Avg of amount, "Show as text row", OK
        ClickCell(g, rowOf.IndexOf("id"), 4)
        ClickCell(g, rowOf.IndexOf("grp"), 5)
        ClickCell(g, rowOf.IndexOf("amount"), 1)
        ClickCell(g, rowOf.IndexOf("amount"), 2)
        OnUi(Sub()
                 f.ckbTextRow.Checked = True
                 Click(f, "comok_Click")
             End Sub)
        Pump()
        Dim texts = OnUi(Function() w.GetXG().Groups.Cast(Of Xceed.Grid.Group).Select(Function(gr) gr.FooterRows.OfType(Of Xceed.Grid.TextRow).Single().Text).ToArray())
        OnUi(Sub() w.Close())
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({"Min of id is 1  Count of grp is 2  Sum of amount is 3.5  Average of amount is 1.75 ",
                      "Min of id is 3  Count of grp is 3  Sum of amount is 8.25  Average of amount is 2.75 "}, texts)
    End Sub

    ''' <summary>Alter Table, a column's row current, Delete Column: the row is struck out, the button reads Undelete, and Run drops the column.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Alter_Delete_Column_strikes_the_row_out_and_Run_drops_it(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Exec(ex, "drop table if exists " & sch & ".s44_del")
                          Assert.Equal("", Exec(ex, "create table " & sch & ".s44_del (id int not null primary key, note varchar(20))"))
                          Choose(ex, sch, "s44_del")
                          Dim before = Messages.Count
                          AdminClick(ex, "Alter Table")
                          Dim shown = ""
                          Dim errors = ErrorsOf(Sub() shown = OnUi(Function()
                                                                       Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                                       Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                                                       g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "note")
                                                                       Click(t, "comdelcol_Click")
                                                                       Return CType(Member(t, "comdelcol"), Control).Text & "|" & CType(g.CurrentRow, Xceed.Grid.DataRow).Font?.Strikeout
                                                                   End Function))
                          OnUi(Sub() Click(Application.OpenForms.OfType(Of AQT.admtab)().Last(), "comrun_Click"))
                          For i = 1 To 50
                              If Values(ex, "select column_name from information_schema.columns where table_schema = '" & sch & "' and table_name = 's44_del'").Count = 1 Then Exit For
                              Pump(200)
                          Next
                          OnUi(Sub()
                                   For Each l In Application.OpenForms.OfType(Of AQT.dbalog)().ToList() : l.Close() : Next
                                   Application.OpenForms.OfType(Of AQT.admtab)().Last().Close()
                               End Sub)
                          Assert.Empty(errors)
                          Assert.Equal("", NewMessages(before))
                          Assert.Equal("Undelete|True", shown)
                          Assert.Equal({"id"}, Values(ex, "select column_name from information_schema.columns where table_schema = '" & sch & "' and table_name = 's44_del'"))
                      End Sub)
    End Sub

End Class
