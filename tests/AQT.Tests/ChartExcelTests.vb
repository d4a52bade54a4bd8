''' <summary>
''' Charts and Excel on MariaDB: Chart SQL draws the query's numbers as a series;
''' a script's export statement writes the rows to a native .xlsx workbook; and the
''' Data Loader loads a worksheet's rows into a table.
''' </summary>
Public Class ChartExcelTests

    ''' <summary>The explorer on MariaDB and a new table of its own, made from the columns and rows given.</summary>
    Private Shared Function MakeTable(ByVal columns As String, ByVal rows As String()()) As Tuple(Of AQT.dbatab, String)
        Dim explorer = Connect("AQTMariaDB")
        ' The "N" format gives 32 hex digits, and the first 10 make a name unlikely to clash with
        ' other tests or with tables left from earlier runs.
        Dim table = "chartxl_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        OnUi(Sub()
                 Dim db = explorer.db.dbobj
                 ' The columns text is placed verbatim in the parentheses, and the create must
                 ' return 0.
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (" & columns & ")"))
                 For Each row In rows
                     Dim q = db.CreateQuery(-1)
                     Dim severe As Boolean
                     ' Adds one "?" per value, so {"a", "10"} gives "VALUES (?,?)". Each parameter
                     ' is added with the same arguments whatever the column, and the values are
                     ' passed as strings.
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " VALUES (" & String.Join(",", row.Select(Function(v) "?")) & ")"))
                     For Each v In row
                         q.AddParm("p", 12, 20, 0, True, 1)
                     Next
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     ' Results up to 1 pass; anything higher fails with GetError's text.
                     Assert.True(q.Execute(severe) <= 1, q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
        Return Tuple.Create(explorer, table)
    End Function

    Private Shared Sub Drop(ByVal made As Tuple(Of AQT.dbatab, String))
        ' Called from Finally blocks, so the table is dropped even after a failed assertion; the
        ' return code is not checked.
        OnUi(Sub() made.Item1.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & made.Item2))
    End Sub

    <Fact>
    Public Sub ChartSql_draws_the_query_values_as_a_series()
        Dim made = MakeTable("label VARCHAR(10), amount INTEGER", {({"a", "10"}), ({"b", "20"}), ({"c", "35"})})
        Try
            ' ORDER BY label fixes the order a, b, c that the assertions expect.
            Dim sql = "SELECT label, amount FROM " & made.Item2 & " ORDER BY label"
            Dim chart = OnUi(Function()
                                 ' as the SQL window's Chart SQL does
                                 Dim d As New AQT.dbachart
                                 d.db = made.Item1.db
                                 d.xg = Nothing
                                 d.setvars(made.Item2, "", sql, True, made.Item1.db, "", "", "", "", False)
                                 d.Show()
                                 Return d
                             End Function)
            Pump()
            Dim series = OnUi(Function()
                                  ' the user ticks the data column, picks the label column and clicks Chart
                                  chart.lstdata.SetItemChecked(chart.lstdata.Items.IndexOf("amount"), True)
                                  chart.lstlabels.SelectedItem = "label"
                                  chart.comchart.PerformClick()
                                  Dim s = chart.xc.Charts(0).Series(0)
                                  ' Values, labels and the series count are copied out before
                                  ' Close, so the assertions can run after the form is gone. With
                                  ' one data column ticked there must be exactly one series.
                                  Dim r = New With {.Values = s.Values.Cast(Of Object).Select(Function(v) CDbl(v)).ToArray(),
                                                    .Labels = s.Labels.Cast(Of Object).Select(Function(v) CStr(v)).ToArray(),
                                                    .Count = chart.xc.Charts(0).Series.Count}
                                  chart.Close()
                                  Return r
                              End Function)
            Assert.Equal(1, series.Count)
            Assert.Equal({10.0, 20.0, 35.0}, series.Values)
            Assert.Equal({"a", "b", "c"}, series.Labels)
        Finally
            Drop(made)
        End Try
    End Sub

    <Fact>
    Public Sub Export_to_Excel_writes_a_native_workbook_with_the_header_and_rows()
        Dim made = MakeTable("id INTEGER, name VARCHAR(20), amount INTEGER", {({"1", "ann", "10"}), ({"2", "bob", "20"})})
        Try
            ' Export: a script's export statement, then its query, run by the program's script runner
            Dim exported = OnUi(Function()
                                    Dim stmts As New Collection
                                    ' The export statement comes before the query in the same
                                    ' collection: an xlsx file named after the table, a sheet
                                    ' called People, a header row and no prompt.
                                    stmts.Add("--aqt export,file=" & made.Item2 & ".xlsx,type=excel,xlnative=yes,xlfiletype=xlsx,sheet=People,header=yes,prompt=no")
                                    stmts.Add("SELECT id, name, amount FROM " & made.Item2 & " ORDER BY id")
                                    Dim result = "", ok As Boolean
                                    AQT.Module1.do_sql_mult(made.Item1.db, stmts, result, ok, "", True, False, False, "", True, 1, False, "", New AQT.AQTQueryReq, Nothing, Nothing, "S")
                                    ' ok is False when the script fails, and result then carries
                                    ' the message.
                                    Assert.True(ok, result)
                                    ' The workbook lands in the default export directory;
                                    ' backslashes become forward slashes before FileInfo opens the
                                    ' path.
                                    Return (AQT.Module1.opt.DefaultExportDirectory & "\" & made.Item2 & ".xlsx").Replace("\", "/")
                                End Function)
            Using p As New OfficeOpenXml.ExcelPackage(New IO.FileInfo(exported))
                Dim ws = p.Workbook.Worksheets("People")
                Assert.NotNull(ws)
                ' Reads a 3 by 3 block from row 1, column 1: the header, then both rows, each
                ' joined by "|". CStr turns the numeric cells into "1" and "10".
                Dim cells = Enumerable.Range(1, 3).Select(Function(r) String.Join("|", Enumerable.Range(1, 3).Select(Function(c) CStr(ws.Cells(r, c).Value)))).ToArray()
                Assert.Equal({"id|name|amount", "1|ann|10", "2|bob|20"}, cells)
            End Using
            ' The file is deleted only when the assertions passed, while the table is dropped in
            ' Finally either way.
            IO.File.Delete(exported)
        Finally
            Drop(made)
        End Try
    End Sub

    <Fact>
    Public Sub Load_from_Excel_inserts_the_worksheet_rows_into_the_table()
        ' An empty rows array leaves the target empty, so after loading it holds only the
        ' worksheet's rows.
        Dim target = MakeTable("id INTEGER, name VARCHAR(20), amount INTEGER", {})
        Dim written = IO.Path.Combine(IO.Path.GetTempPath(), target.Item2 & ".xlsx")
        Try
            ' a workbook written here, loaded through the Data Loader's own steps
            Using p As New OfficeOpenXml.ExcelPackage()
                Dim ws = p.Workbook.Worksheets.Add("Rows")
                Dim data = {({"id", "name", "amount"}), ({"7", "cy", "70"}), ({"8", "di", "80"})}
                For r = 0 To 2
                    For c = 0 To 2
                        ' Row 0 is the header. In data rows the id and amount columns (0 and 2)
                        ' are stored as integers and name as text; for example "7" becomes the
                        ' number 7 and "cy" stays a string.
                        ws.Cells(r + 1, c + 1).Value = If(r > 0 AndAlso c <> 1, CObj(CInt(data(r)(c))), data(r)(c))
                    Next
                Next
                p.SaveAs(New IO.FileInfo(written))
            End Using
            Dim loaded = OnUi(Function()
                                  ' load_options is shared module state, so a fresh instance
                                  ' replaces whatever an earlier load left before the statement is
                                  ' parsed.
                                  AQT.ModLoad.load_options = New AQT.AQTLoadOptions(False)
                                  ' FromString must return an empty string for this load
                                  ' statement: the target table, the Excel file, the sheet Rows
                                  ' and a header row.
                                  Assert.Equal("", AQT.ModLoad.load_options.FromString("--aqt load,dbs=" & target.Item1.db.name & ",tab=" & target.Item2 & ",source=excel,filename=" & written & ",sheet=Rows,fileheader=y,xl_native=y,imode=y"))
                                  ' db is set after parsing, pointing the load at the explorer's
                                  ' open connection.
                                  AQT.ModLoad.load_options.db = target.Item1.db
                                  Dim engine As New Syncfusion.XlsIO.ExcelEngine
                                  Dim wb As Syncfusion.XlsIO.IWorkbook = Nothing
                                  Dim errmsg = ""
                                  ' wb is passed in and also returned; a Nothing result fails with
                                  ' errmsg.
                                  wb = AQT.ModLoad.excel_open_workbook(written, engine.Excel, wb, errmsg, Nothing, Nothing, True)
                                  Assert.True(wb IsNot Nothing, errmsg)
                                  Dim worked As Boolean, rc As Object = Nothing
                                  Dim msg = AQT.ModLoad.load_data(Nothing, Nothing, False, {""}, {""}, worked, rc, Nothing, Nothing, Nothing, 0, "", engine, wb, Nothing, Nothing, Nothing)
                                  ' The workbook is closed before the assertion, so a failed load
                                  ' still releases the file.
                                  wb.Close()
                                  ' worked must be True and rc 0; msg explains a failure.
                                  Assert.True(worked And CInt(rc) = 0, msg)
                                  Dim q = target.Item1.db.dbobj.CreateQuery(-1)
                                  Dim severe As Boolean
                                  Assert.Equal(0, q.Prepare("SELECT id, name, amount FROM " & target.Item2 & " ORDER BY id"))
                                  Assert.True(q.Execute(severe) <= 1, q.GetError)
                                  Dim rows As New List(Of String)
                                  Dim vals() As String = Nothing
                                  ' FetchOne returns 0 while rows remain. The three columns are
                                  ' read from indexes 1 to 3 of vals.
                                  Do While q.FetchOne(vals, 0) = 0
                                      rows.Add(vals(1) & "|" & vals(2) & "|" & vals(3))
                                  Loop
                                  q.CloseQuery("test")
                                  Return rows
                              End Function)
            ' Only the two data rows must arrive; the header row is not loaded.
            Assert.Equal({"7|cy|70", "8|di|80"}, loaded.ToArray())
        Finally
            IO.File.Delete(written)
            Drop(target)
        End Try
    End Sub

    ' ---- rows left out of a chart (AQTChart.load_series) ----

    <Fact>
    Public Sub ChartSql_leaves_out_the_axis_label_of_a_row_whose_values_are_all_null()
        Dim made = MakeTable("label VARCHAR(10), amount INTEGER", {({"a", "10"}), ({"b", "20"}), ({"c", "35"})})
        Try
            ' Row b now has no value in the only charted column.
            OnUi(Sub() made.Item1.db.dbobj.CreateQuery(-1).ExecDirect("UPDATE " & made.Item2 & " SET amount = NULL WHERE label = 'b'"))
            Dim sql = "SELECT label, amount FROM " & made.Item2 & " ORDER BY label"
            Dim chart = OnUi(Function()
                                 Dim d As New AQT.dbachart
                                 d.db = made.Item1.db
                                 d.xg = Nothing
                                 d.setvars(made.Item2, "", sql, True, made.Item1.db, "", "", "", "", False)
                                 d.Show()
                                 Return d
                             End Function)
            Pump()
            Dim drawn = OnUi(Function()
                                 ' nulls are left out (the default); the user charts the amount by label
                                 chart.lstdata.SetItemChecked(chart.lstdata.Items.IndexOf("amount"), True)
                                 chart.lstlabels.SelectedItem = "label"
                                 chart.comchart.PerformClick()
                                 Dim s = chart.xc.Charts(0).Series(0)
                                 Dim r = New With {.Values = s.Values.Cast(Of Object).Select(Function(v) CDbl(v)).ToArray(),
                                                   .Axis = CType(chart.xc.Charts(0).Axes(2), Xceed.Chart.Core.Axis).Labels.ToArray()}
                                 chart.Close()
                                 Return r
                             End Function)
            ' With nulls left out, b gives neither a point nor an axis label: the values are 10
            ' and 35, the labels a and c.
            Assert.Equal({10.0, 35.0}, drawn.Values)
            Assert.Equal({"a", "c"}, drawn.Axis)
        Finally
            Drop(made)
        End Try
    End Sub

    ' ---- a chart's exclusion rule in the chart's script ----

    ''' <summary>An exclusion value holding a comma, written with the chart's script and read back, is whole again.</summary>
    <Fact>
    Public Sub Chart_exclusion_value_with_a_comma_is_read_back_whole()
        Dim back = OnUi(Function()
                            Dim xc As New Xceed.Chart.ChartControl
                            ' The rule is written by one AQTChart and read back by a second one on
                            ' the same chart control.
                            Dim ch As New AQT.AQTChart(xc)
                            ch.ExcludeVals.Add(New AQT.AQTChartEx With {.ExcludeCol = "label", .ExcludeOp = "=", .ExcludeVal = "b,c"})
                            Dim script = ch.ToScript(xc, False, False, "")
                            Dim again As New AQT.AQTChart(xc)
                            again.FromScript(script, False)
                            Dim x = CType(again.ExcludeVals(1), AQT.AQTChartEx)
                            ' The three parts read back are joined by "|", so a value cut at its
                            ' comma shows up as a wrong string.
                            Return x.ExcludeCol & "|" & x.ExcludeOp & "|" & x.ExcludeVal
                        End Function)
        Assert.Equal("label|=|b,c", back)
    End Sub

    ''' <summary>Chart SQL with quoted identifiers, saved with the chart's script and read back, is the same SQL.</summary>
    <Fact>
    Public Sub Chart_sql_with_double_quotes_is_read_back_the_same()
        ' The double quotes enclose an alias that holds a comma and a space, and a table name that
        ' holds a space.
        Dim sql = "SELECT label AS ""Label, text"", amount FROM ""chart data"""
        Dim back = OnUi(Function()
                            Dim xc As New Xceed.Chart.ChartControl
                            Dim ch As New AQT.AQTChart(xc)
                            ch.sql = sql
                            ch.dbname = "AQTMariaDB"
                            ' True is passed to both ToScript and FromScript, so the SQL is
                            ' written and read in the same mode.
                            Dim script = ch.ToScript(xc, True, False, "")
                            Dim again As New AQT.AQTChart(xc)
                            again.FromScript(script, True)
                            Return again.sql & "|" & again.dbname
                        End Function)
        ' Both the SQL and dbname must come back unchanged.
        Assert.Equal(sql & "|AQTMariaDB", back)
    End Sub

End Class
