''' <summary>
''' Run Procedure: an IN parameter whose Value cell holds the program's null text "(null)",
''' as the window fills it on opening, reaches the server as SQL NULL. Objects: procedure
''' npar_nullin (MariaDB's sample schema, PostgreSQL's public).
''' </summary>
Public Class NullParameterTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Null_text_in_an_integer_in_cell_runs_as_sql_null(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP PROCEDURE IF EXISTS npar_nullin",
            If(dsn = "AQTPostgres",
               "CREATE PROCEDURE npar_nullin(IN a INTEGER, OUT r VARCHAR) LANGUAGE plpgsql AS $$ BEGIN r := CASE WHEN a IS NULL THEN 'a is null' ELSE 'a is ' || a END; END $$",
               "CREATE PROCEDURE npar_nullin(IN a INTEGER, OUT r VARCHAR(20)) SET r = IF(a IS NULL, 'a is null', CONCAT('a is ', a))"))
        SelectObject(ex, "Procedures", Schema(dsn), "npar_nullin")
        Dim before = Messages.Count
        Dim f = OpenRunProcedure(ex)
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        Assert.Equal("(null)", OnUi(Function() CStr(g.DataRows(0).Cells(1).Value)))
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Dim result = OnUi(Function()
                              Dim r As Xceed.Grid.GridControl = Member(f, "last_xg")
                              Dim rows = If(r Is Nothing, {f.statlabel.Text}, GridRows(r))
                              f.Close()
                              Return rows
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({"a is null"}, result)
    End Sub

End Class
