''' <summary>
''' Load with Column Functions: on the Load window's Options tab the column type
''' "char", then "all", is given the function "ucase"; a delimited file loaded through that
''' window must put its text columns in upper case and its int column as it is.
''' </summary>
Public Class LoadColumnFunctionTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_applies_the_column_functions_of_the_options_tab(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lcfun_emp", "CREATE TABLE lcfun_emp (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20), city VARCHAR(20))")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lcfun_" & dsn & ".csv")
        IO.File.WriteAllText(file, "id,name,city" & vbCrLf & "1,anna,paris" & vbCrLf & "20,bob,rome" & vbCrLf)
        Try
            For Each coltype In {"char", "all"}
                Sql(ex, "DELETE FROM lcfun_emp")
                Dim status = LoadFile(ex, Schema(dsn), "lcfun_emp", file, Sub(f)
                                                                             f.ss.SelectedTab = f._ss_TabPage2
                                                                             f.txtcoltype1.Text = coltype
                                                                             f.txtcolfunc1.Text = "ucase"
                                                                         End Sub)
                Assert.StartsWith("Loaded OK=2", status)
                Assert.Equal({"1|ANNA|PARIS", "20|BOB|ROME"}, Values(ex, "SELECT id, name, city FROM lcfun_emp ORDER BY id").ToArray)
            Next
        Finally
            IO.File.Delete(file)
            ' the column functions stay in the program's load options for the next Load window
            OnUi(Sub() AQT.ModLoad.load_options.colfunctions.Clear())
        End Try
    End Sub

    ' The column function round with 0 decimals gives the rounded whole number.
    <Fact>
    Public Sub Column_function_round_with_no_decimals_gives_the_whole_number()
        Dim rounded = OnUi(Function() {"2.6", "2.4", "10.2", "-7.5"}.Select(Function(v) AQT.ModString.dofunc(v, "round(0)", "")).ToArray())
        Assert.Equal({"3", "2", "10", "-8"}, rounded)
    End Sub

End Class
