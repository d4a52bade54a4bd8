''' <summary>
''' Ignore blank lines on the Load window's Options tab: an empty line and a line of null
''' markers only are skipped and counted as blank lines when the box is ticked, and loaded as rows
''' (of NULLs) like any other when it is not.
''' </summary>
Public Class LoadBlankLineTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB", True)>
    <InlineData("AQTMariaDB", False)>
    <InlineData("AQTPostgres", True)>
    <InlineData("AQTPostgres", False)>
    Public Sub Load_skips_blank_lines_only_when_ticked(dsn As String, ticked As Boolean)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lblank_t", "CREATE TABLE lblank_t (id INTEGER, name VARCHAR(20), city VARCHAR(20))")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lblank_" & dsn & ".csv")
        IO.File.WriteAllText(file, "id,name,city" & vbLf & "1,ann,paris" & vbLf & vbLf & "(null),(null),(null)" & vbLf & "2,bob,rome" & vbLf)
        Dim status = LoadFile(ex, Schema(dsn), "lblank_t", file, Sub(f) f.chkfblank.Checked = ticked)
        IO.File.Delete(file)
        Assert.Equal(If(ticked, "Loaded OK=2. Dups rejected=0. Other error=0. Blank lines ignored=2", "Loaded OK=4. Dups rejected=0. Other error=0"), status)
        Assert.Equal({If(ticked, "2|2", "4|2")}, Values(ex, "SELECT COUNT(*), COUNT(id) FROM lblank_t").ToArray)
    End Sub

End Class
