''' <summary>
''' A data window's column alignments: a table with text, decimal and date columns, opened as the
''' explorer's Display Table opens it. The toolbar's Refresh keeps each column's alignment (and the
''' alignment the grid draws its cells with), the text and date columns not turned right-aligned.
''' Two columns set Right and Center in the Amend Layout dialog (dbadataformat) come back so through
''' Layout > Save Layout and Layout > Load Layout in a new window, and the columns left general stay
''' general. Table galign_emp of its own, made again on each run.
''' </summary>
Public Class GridAlignmentTests
    Inherits AdminHost

    ''' <summary>The table made again, and its data window as the explorer's Display Table opens it.</summary>
    Private Shared Function Display(ex As AQT.dbatab, dsn As String, Optional make As Boolean = True) As AQT.dbadata
        If make Then Sql(ex, "DROP TABLE IF EXISTS galign_emp", "CREATE TABLE galign_emp (name VARCHAR(20), city VARCHAR(20), salary DECIMAL(10,2), hired DATE)",
                         "INSERT INTO galign_emp VALUES ('Ann', 'Oslo', 1200.50, '2020-01-15'), ('Bob', 'Rome', 980.00, '2021-06-01'), ('Cid', 'Lima', 1500.25, '2019-11-30')")
        Choose(ex, Schema(dsn), "galign_emp")
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 Click(ex, "mendisp_Click")
             End Sub)
        Pump(1000)
        Return OnUi(Function() AQT.Module1.last_window_created)
    End Function

    ''' <summary>Each column's title, alignment and the alignment its first cell is drawn with, joined by "|".</summary>
    Private Shared Function Alignments(w As AQT.dbadata) As String()
        Return OnUi(Function()
                        Dim g = w.GetXG()
                        Dim v = View(g)
                        Return g.Columns.Cast(Of Xceed.Grid.Column).Select(Function(c)
                                                                               Dim dc = v.Columns.Cast(Of DataGridViewColumn).First(Function(x) x.Tag Is c)
                                                                               Dim e As New DataGridViewCellFormattingEventArgs(dc.Index, 0, "", GetType(String), New DataGridViewCellStyle)
                                                                               GetType(DataGridView).GetMethod("OnCellFormatting", Priv).Invoke(v, {e})
                                                                               Return c.Title & "|" & c.HorizontalAlignment.ToString & "|" & e.CellStyle.Alignment.ToString
                                                                           End Function).ToArray()
                    End Function)
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Refresh_keeps_the_columns_alignment(dsn As String)
        Dim ex = Connect(dsn)
        Dim before As String() = Nothing
        Dim after As String() = Nothing
        Dim errs = ErrorsOf(Sub()
                                Dim w = Display(ex, dsn)
                                before = Alignments(w)
                                ' the toolbar's Refresh button
                                OnUi(Sub() w.GetType().GetMethod("ts_ItemClicked", Priv).Invoke(w, {w.ts, New ToolStripItemClickedEventArgs(w.ts.Items("refresh"))}))
                                Pump()
                                after = Alignments(w)
                                OnUi(Sub() w.Close())
                            End Sub)
        Assert.Empty(errs)
        Assert.Equal(4, before.Length)
        Assert.Equal(before, after)
        For Each c In after.Where(Function(a) Not a.StartsWith("salary"))
            Assert.DoesNotContain("Right", c)
        Next
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Saved_layout_loads_back_each_columns_alignment(dsn As String)
        Dim ex = Connect(dsn)
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "galign_layout_" & dsn & ".txt")
        IO.File.Delete(file)
        Dim before = Messages.Count
        Dim w = Display(ex, dsn)
        Dim shown As String() = Nothing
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
                                  w = Display(ex, dsn, False)
                                  WithFileDialog(False, file, Sub() w.menlayload.PerformClick())
                              End Sub)
        Assert.Empty(errors)
        Assert.Equal("", NewMessages(before))
        Assert.Equal({"name|Default|NotSet", "city|Right|MiddleRight", "salary|Center|MiddleCenter", "hired|Default|NotSet"}, shown)
        Assert.Equal(shown, Alignments(w))
        OnUi(Sub() w.Close())
    End Sub

End Class
