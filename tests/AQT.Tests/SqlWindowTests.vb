''' <summary>
''' The SQL window (dbasql) on MariaDB, opened from the explorer's Run SQL menu: Run SQL fills the
''' result grid, and Run Current Statement takes the statement under the caret.
''' </summary>
Public Class SqlWindowTests

    Private Shared table As String
    Private Shared window As AQT.dbasql

    ''' <summary>
    ''' The SQL window that the explorer's Run SQL menu opens on MariaDB, over a table of its own
    ''' with the rows (1,'one') and (2,'two'), dropped and made again once per run.
    ''' </summary>
    Private Shared Function SqlWindow() As AQT.dbasql
        If window IsNot Nothing Then Return window
        Dim explorer = Connect("AQTMariaDB")
        table = "sqlwin_rows"
        window = OnUi(Function()
                          Dim db = explorer.db.dbobj
                          db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS " & table)
                          Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (id INTEGER, name VARCHAR(20))"))
                          For Each row In {({"1", "one"}), ({"2", "two"})}
                              Dim q = db.CreateQuery(-1)
                              Dim severe As Boolean
                              Assert.Equal(0, q.Prepare("INSERT INTO " & table & " (id, name) VALUES (?, ?)"))
                              q.AddParm("p", 12, 20, 0, True, 1)
                              q.AddParm("p", 12, 20, 0, True, 1)
                              Assert.Equal(0, CInt(q.SetParms(row)))
                              Assert.True(q.Execute(severe) <= 1, q.GetError)
                              q.CloseQuery("test")
                          Next
                          explorer.GetType().GetMethod("mensql_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(explorer, {explorer.mensql, EventArgs.Empty})
                          Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                      End Function)
        Pump()
        Assert.NotNull(window)
        Return window
    End Function

    ''' <summary>The grid the run filled: that of the data window that the run opened, where results go by default.</summary>
    Private Shared Function ResultGrid(ByVal w As AQT.dbasql) As Xceed.Grid.GridControl
        Dim data = If(w.dbasql_dbadata, AQT.Module1.last_window_created)
        Assert.True(data IsNot Nothing AndAlso data.Visible, "no data window shows the results")
        Return data.GetXG()
    End Function

    ''' <summary>The header and rows of the result grid, as the grid shows them.</summary>
    Private Shared Function ShownRows(ByVal w As AQT.dbasql) As List(Of String)
        Pump()
        Return OnUi(Function()
                        Dim view = ResultGrid(w).Controls.OfType(Of DataGridView).Single()
                        Dim cols = view.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
                        Dim rows As New List(Of String) From {String.Join("|", cols.Select(Function(c) c.HeaderText))}
                        For r As Integer = 0 To view.RowCount - 1
                            rows.Add(String.Join("|", cols.Select(Function(c) CStr(view.Rows(r).Cells(c.Index).FormattedValue))))
                        Next
                        Return rows
                    End Function)
    End Function

    <Fact>
    Public Sub RunSql_fills_the_result_grid_with_the_rows_and_columns()
        Dim w = SqlWindow()
        Dim grid = OnUi(Function()
                            w.ec.Text = "SELECT id, name FROM " & table & " ORDER BY id"
                            w.menrunquery.PerformClick()
                            Dim xg = ResultGrid(w)
                            Return New With {
                                .Columns = xg.Columns.Cast(Of Xceed.Grid.Column).Where(Function(c) c.Visible).Select(Function(c) c.Title).ToList(),
                                .Values = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Where(Function(c) c.ParentColumn.Visible).Select(Function(c) CStr(c.Value)))).ToList()}
                        End Function)
        Assert.Equal({"id", "name"}, grid.Columns.ToArray())
        Assert.Equal({"1|one", "2|two"}, grid.Values.ToArray())
        Assert.Equal({"id|name", "1|one", "2|two"}, ShownRows(w).ToArray())
    End Sub

    <Fact>
    Public Sub RunCurrentStatement_takes_the_statement_under_the_caret()
        Dim w = SqlWindow()
        Dim second = "SELECT name FROM " & table & " WHERE id = 2"
        Dim selected = OnUi(Function()
                                w.ec.Text = "SELECT id FROM " & table & " WHERE id = 1;" & vbCrLf & second & ";" & vbCrLf
                                w.ec.CurrentPosition = New Point(10, 2)
                                w.menruncurr.PerformClick()
                                Return w.ec.SelectedText
                            End Function)
        Assert.Equal(second, selected.TrimEnd(";"c, " "c, ControlChars.Cr, ControlChars.Lf))
        Assert.Equal({"name", "two"}, ShownRows(w).ToArray())
    End Sub

    ' Format SQL on a statement it does not format gives the statement back whole.
    <Fact>
    Public Sub FormatSql_keeps_a_statement_it_does_not_format_whole()
        Dim sql = "update sqlwin_rows set name = 'x' where id = 1"
        Dim msg = ""
        Dim text = sql
        Dim formatted = OnUi(Function() AQT.Module1.format_sql(Nothing, text, msg))
        Assert.Equal(sql, formatted)
        Assert.Equal(sql, text)
        Assert.StartsWith("SQL not formatted", msg)
    End Sub

    ''' <summary>Each condition of a WHERE with three parts joined by AND gets a line of its own.</summary>
    <Fact>
    Public Sub FormatSql_puts_each_and_condition_of_a_where_on_a_line_of_its_own()
        Dim explorer = Connect("AQTMariaDB")
        Dim formatted = OnUi(Function() AQT.Module1.format_sql(explorer.db, "SELECT id FROM t WHERE id = 1 AND name = 'b' AND id < 3", "", False, False))
        Dim lines = formatted.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray()
        Assert.Contains(lines, Function(l) Text.RegularExpressions.Regex.IsMatch(l, "^AND\s+name = 'b'$"))
        Assert.Contains(lines, Function(l) Text.RegularExpressions.Regex.IsMatch(l, "^AND\s+id < 3$"))
    End Sub

End Class
