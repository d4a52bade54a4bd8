''' <summary>
''' A data window's column alignments through Layout > Save Layout and Layout > Load Layout: two
''' columns set Right and Center in the Amend Layout dialog (dbadataformat) come back so, and the
''' columns left general stay general, in a new window of the same table. Table: k48b_emp.
''' </summary>
Public Class LayoutAlignmentTests
    Inherits AdminHost

    ''' <summary>The table's data window, as the explorer's Display Table opens it.</summary>
    Private Shared Function Display(ex As AQT.dbatab, dsn As String) As AQT.dbadata
        Choose(ex, Schema(dsn), "k48b_emp")
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 Click(ex, "mendisp_Click")
             End Sub)
        Pump(1000)
        Return OnUi(Function() AQT.Module1.last_window_created)
    End Function

    ''' <summary>Each column's title and alignment, as "title=alignment" in display order.</summary>
    Private Shared Function Alignments(w As AQT.dbadata) As String
        Return OnUi(Function() String.Join(", ", w.GetXG().Columns.Cast(Of Xceed.Grid.Column).OrderBy(Function(c) c.VisibleIndex).Select(Function(c) c.Title & "=" & c.HorizontalAlignment.ToString)))
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Saved_layout_loads_back_each_columns_alignment(dsn As String)
        Dim ex = Connect(dsn)
        Exec(ex, "drop table if exists k48b_emp")
        Assert.Equal("", Exec(ex, "create table k48b_emp (name varchar(20), city varchar(20), salary decimal(10,2), hired date)"))
        Assert.Equal("", Exec(ex, "insert into k48b_emp values ('Ann','Oslo',1200.50,date '2020-01-15'),('Bob','Rome',980.00,date '2021-06-30'),('Cy','Lima',1500.25,date '2019-11-02')"))
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "k48b_layout_" & dsn & ".txt")
        IO.File.Delete(file)
        Dim before = Messages.Count
        Dim w = Display(ex, dsn)
        Dim shown As String = Nothing
        Dim errors = ErrorsOf(Sub()
                                  ' Amend Layout: city's Alignment picked Right, salary's Center, then OK
                                  MdiForm.BeginInvoke(Sub() w.mendataformat.PerformClick())
                                  Dim f = WaitForDialog(Of AQT.dbadataformat)()
                                  OnUi(Sub()
                                           Dim g = Grid(f, "xg")
                                           For Each pick In {("city", 2), ("salary", 1)}
                                               Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells("Column").Value) = pick.Item1)
                                               Dim cell = row.Cells("Alignment")
                                               cell.EnterEdit()
                                               CType(cell.CellEditorControl, Xceed.Editors.WinComboBox).SelectedIndex = pick.Item2
                                               cell.LeaveEdit(True)
                                               row.EndEdit()
                                           Next
                                           f.comok.PerformClick()
                                       End Sub)
                                  Pump()
                                  shown = Alignments(w)
                                  WithFileDialog(True, file, Sub() w.menlaysave.PerformClick())
                                  OnUi(Sub() w.Close())
                                  w = Display(ex, dsn)
                                  WithFileDialog(False, file, Sub() w.menlayload.PerformClick())
                              End Sub)
        Assert.Empty(errors)
        Assert.Equal("", NewMessages(before))
        Assert.Equal("name=Default, city=Right, salary=Center, hired=Default", shown)
        Assert.Equal(shown, Alignments(w))
    End Sub

End Class
