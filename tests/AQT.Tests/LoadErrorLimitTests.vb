''' <summary>
''' The Load window's Error Handling tab: "Stop after 3" lets rows between the rejected
''' ones load and stops at the third; "Continue" (the box still saying 3) loads past any number of
''' rejected rows. Duplicate rows (a key already in the table) and other errors (a non-numeric key)
''' follow the same rule.
''' </summary>
Public Class LoadErrorLimitTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB", "1")>
    <InlineData("AQTPostgres", "1")>
    <InlineData("AQTMariaDB", "x")>
    <InlineData("AQTPostgres", "x")>
    Public Sub Load_stops_after_N_rejected_rows_or_continues(dsn As String, bad As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lelim_t", "CREATE TABLE lelim_t (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))", "INSERT INTO lelim_t VALUES (1, 'old')")
        Choose(ex, Schema(dsn), "lelim_t")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lelim_" & dsn & ".csv")
        ' Stop after 3: the rows between the first three rejected rows are loaded
        IO.File.WriteAllText(file, "id,name" & vbLf & bad & ",a" & vbLf & "2,b" & vbLf & bad & ",c" & vbLf & "4,d" & vbLf & bad & ",e" & vbLf & "6,f" & vbLf)
        Dim status = LoadFile(ex, Schema(dsn), "lelim_t", file, Sub(f)
                                                                   f._optdupstop_1.Checked = True : f.txtdup.Text = "3"
                                                                   f._optotherstop_1.Checked = True : f.txterr.Text = "3"
                                                               End Sub)
        Assert.Contains("stopped", status)
        Assert.Equal({"1", "2", "4"}, Values(ex, "SELECT id FROM lelim_t ORDER BY id").ToArray)
        ' Continue: 25 rejected rows, then 2 new rows
        IO.File.WriteAllText(file, "id,name" & vbLf & String.Concat(Enumerable.Repeat(bad & ",z" & vbLf, 25)) & "7,g" & vbLf & "8,h" & vbLf)
        status = LoadFile(ex, Schema(dsn), "lelim_t", file, Sub(f)
                                                              f._optdupstop_1.Checked = True : f.txtdup.Text = "3" : f._optdupstop_0.Checked = True
                                                              f._optotherstop_1.Checked = True : f.txterr.Text = "3" : f._optotherstop_0.Checked = True
                                                          End Sub)
        IO.File.Delete(file)
        Assert.StartsWith("Loaded OK=2", status)
        Assert.Equal({"1", "2", "4", "7", "8"}, Values(ex, "SELECT id FROM lelim_t ORDER BY id").ToArray)
    End Sub

End Class
