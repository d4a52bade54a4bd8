''' <summary>
''' Rows the database refuses on load: only a duplicate key counts under "Dups rejected"
''' and goes to the duplicates file; a row breaking NOT NULL counts under "Other error" and goes to
''' the error file, on both databases (MariaDB reports both as SQLSTATE 23000).
''' </summary>
Public Class LoadIntegrityErrorTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_counts_only_duplicate_keys_as_duplicates(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lint_t", "CREATE TABLE lint_t (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))", "INSERT INTO lint_t VALUES (1, 'old')")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lint_" & dsn & ".csv")
        Dim dups = IO.Path.Combine(IO.Path.GetTempPath(), "lint_" & dsn & "_dups.csv")
        Dim errs = IO.Path.Combine(IO.Path.GetTempPath(), "lint_" & dsn & "_errs.csv")
        IO.File.Delete(dups) : IO.File.Delete(errs)
        IO.File.WriteAllText(file, "id,name" & vbLf & "1,a" & vbLf & "(null),b" & vbLf & "2,c" & vbLf)
        Dim status = LoadFile(ex, Schema(dsn), "lint_t", file, Sub(f)
                                                                   f.chkfblank.Checked = False
                                                                   f._txtoutfile_0.Text = dups : f._txtoutfile_1.Text = errs
                                                               End Sub)
        IO.File.Delete(file)
        Assert.Equal("Loaded OK=1. Dups rejected=1. Other error=1", status)
        Assert.Equal({"1,a"}, IO.File.ReadAllLines(dups))
        Assert.Equal({"(null),b"}, IO.File.ReadAllLines(errs))
        Assert.Equal({"1", "2"}, Values(ex, "SELECT id FROM lint_t ORDER BY id").ToArray)
    End Sub

End Class
