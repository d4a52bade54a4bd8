''' <summary>
''' Export then Load with the export's default null text: a table with NULLs in
''' a text and a decimal column is exported to a delimited file through Tools > Export Data with
''' the null text left at "(null)", then that file is loaded into an empty copy through the Load
''' window; the load must take "(null)" for SQL NULL, as the program's isnullstring does.
''' </summary>
Public Class LoadNullTextTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_takes_the_exports_default_null_text_for_null(dsn As String)
        Dim ex = Connect(dsn)
        Dim cols = " (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20), salary DECIMAL(8,2))"
        Sql(ex, "DROP TABLE IF EXISTS lnull_emp", "DROP TABLE IF EXISTS lnull_copy", "CREATE TABLE lnull_emp" & cols, "CREATE TABLE lnull_copy" & cols,
            "INSERT INTO lnull_emp VALUES (1, 'ann', 1.50), (2, NULL, NULL), (3, 'bob', 20.00)")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lnull_" & dsn & ".csv")
        IO.File.Delete(file)
        Choose(ex, Schema(dsn), "lnull_emp")
        Dim status = ""
        Dim errors = ErrorsOf(Sub()
                                  ' Tools > Export Data, delimited, the null text left as the dialog sets it
                                  MdiForm.BeginInvoke(Sub() Click(ex, "menexport_Click"))
                                  Dim d = WaitForDialog(Of AQT.dbaoutput)()
                                  OnUi(Sub()
                                           d.nodeclick("del")
                                           d.cmbfile.Text = file.Replace("/", "\")
                                           d.comrun.PerformClick()
                                       End Sub)
                                  Pump()
                                  OnUi(Sub() d.Dispose())
                                  ' Tools > Data Loader on the copy
                                  status = LoadFile(ex, Schema(dsn), "lnull_copy", file)
                              End Sub)
        Assert.Contains("(null)", IO.File.ReadAllText(file))
        IO.File.Delete(file)
        Assert.Equal("", String.Join(vbLf, errors))
        Assert.StartsWith("Loaded OK=3", status)
        Dim counts = "SELECT COUNT(*), COUNT(name), COUNT(salary), SUM(salary) FROM "
        Assert.Equal(Values(ex, counts & "lnull_emp"), Values(ex, counts & "lnull_copy"))
        Assert.Equal({"3|2|2|21.50"}, Values(ex, counts & "lnull_copy").ToArray)
    End Sub

End Class
