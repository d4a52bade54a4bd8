''' <summary>
''' The data window's Refresh keeps each column's alignment: a table with text, decimal and date
''' columns is opened as the explorer's Display Table opens it, refreshed with the toolbar's
''' Refresh, and its columns' alignments (and the alignment the grid draws their cells with) are
''' the same as before, the text and date columns not turned right-aligned.
''' </summary>
Public Class GridAlignmentTests
    Inherits AdminHost

    ''' <summary>Each column's title, alignment and the alignment its first cell is drawn with, joined by "|".</summary>
    Private Shared Function Alignments(g As Xceed.Grid.GridControl) As String()
        Dim v = View(g)
        Return g.Columns.Cast(Of Xceed.Grid.Column).Select(Function(c)
                                                               Dim dc = v.Columns.Cast(Of DataGridViewColumn).First(Function(x) x.Tag Is c)
                                                               Dim e As New DataGridViewCellFormattingEventArgs(dc.Index, 0, "", GetType(String), New DataGridViewCellStyle)
                                                               GetType(DataGridView).GetMethod("OnCellFormatting", Priv).Invoke(v, {e})
                                                               Return c.Title & "|" & c.HorizontalAlignment.ToString & "|" & e.CellStyle.Alignment.ToString
                                                           End Function).ToArray()
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Refresh_keeps_the_columns_alignment(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS k48a_emp", "CREATE TABLE k48a_emp (name VARCHAR(20), dept VARCHAR(20), salary DECIMAL(10,2), hired DATE)",
            "INSERT INTO k48a_emp VALUES ('Ann', 'sales', 1200.50, '2020-01-15'), ('Bob', 'stock', 980.00, '2021-06-01'), ('Cid', 'office', 1500.25, '2019-11-30')")
        Dim before As String() = Nothing
        Dim after As String() = Nothing
        Dim errs = ErrorsOf(Sub()
                                Dim w = OnUi(Function()
                                                 ' Table > Display Table, as the explorer runs it
                                                 Dim open = Application.OpenForms.OfType(Of AQT.dbadata).ToList()
                                                 ex.GetType().GetMethod("display_table", Priv).Invoke(ex, {"T", "", Schema(dsn), "k48a_emp", "", "", "T"})
                                                 Application.DoEvents()
                                                 Return Application.OpenForms.OfType(Of AQT.dbadata).Except(open).Single()
                                             End Function)
                                Pump()
                                before = OnUi(Function() Alignments(w.GetXG()))
                                ' the toolbar's Refresh button
                                OnUi(Sub() w.GetType().GetMethod("ts_ItemClicked", Priv).Invoke(w, {w.ts, New ToolStripItemClickedEventArgs(w.ts.Items("refresh"))}))
                                Pump()
                                after = OnUi(Function() Alignments(w.GetXG()))
                                OnUi(Sub() w.Close())
                            End Sub)
        Assert.Empty(errs)
        Assert.Equal(4, before.Length)
        Assert.Equal(before, after)
        For Each c In after.Where(Function(a) Not a.StartsWith("salary"))
            Assert.DoesNotContain("Right", c)
        Next
    End Sub

End Class
