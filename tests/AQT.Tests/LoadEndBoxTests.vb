''' <summary>
''' The Load window's end box: a load that runs to its end with rows rejected (2 rows
''' already in the table and 2 new ones, Continue clicked for duplicates on the Error Handling
''' tab, the rest left as it is) shows the summary and offers the error report, as a stopped load
''' does.
''' </summary>
Public Class LoadEndBoxTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_with_rejected_rows_offers_the_error_report(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lend_emp", "CREATE TABLE lend_emp (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))",
            "INSERT INTO lend_emp VALUES (1, 'ann'), (2, 'bob')")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lend_" & dsn & ".csv")
        IO.File.WriteAllText(file, "id,name" & vbLf & "1,ann" & vbLf & "3,cid" & vbLf & "2,bob" & vbLf & "4,dan" & vbLf)
        Dim before = Messages.Count
        Dim status = LoadFile(ex, Schema(dsn), "lend_emp", file, Sub(f) f._optdupstop_0.PerformClick())
        IO.File.Delete(file)
        Assert.StartsWith("Loaded OK=2. Dups rejected=2", status)
        Assert.Matches("Loaded OK=2\. Dups rejected=2.*\r?\nDo you want to view the error report", NewMessages(before))
        Assert.Equal({"4"}, Values(ex, "SELECT COUNT(*) FROM lend_emp").ToArray)
    End Sub

End Class
