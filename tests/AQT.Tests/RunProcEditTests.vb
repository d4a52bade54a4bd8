''' <summary>
''' Run Procedure: parameter values typed into the parameter grid with the mouse and keyboard,
''' and on MariaDB an INOUT parameter's value read back into its cell (an OUT parameter is read back
''' by the program's select of its session variable, in a result grid).
''' Objects: PostgreSQL schema rpe_sch with procedure rpe_calc; MariaDB procedures rpe_calc and rpeio_calc.
''' </summary>
Public Class RunProcEditTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Parameters_typed_into_the_grid_are_the_runs_values(dsn As String)
        Dim ex = Connect(dsn)
        Dim schema = If(dsn = "AQTPostgres", "rpe_sch", SampleDb)
        If dsn = "AQTPostgres" Then
            Sql(ex, "DROP SCHEMA IF EXISTS rpe_sch CASCADE", "CREATE SCHEMA rpe_sch",
                "CREATE PROCEDURE rpe_sch.rpe_calc(IN a INTEGER, INOUT b INTEGER, OUT c INTEGER) LANGUAGE plpgsql AS $$ BEGIN c := a * b; b := a + b; END $$")
        Else
            Sql(ex, "DROP PROCEDURE IF EXISTS rpe_calc",
                "CREATE PROCEDURE rpe_calc(IN a INTEGER, IN b INTEGER, OUT c INTEGER) SET c = a * b")
        End If
        SelectObject(ex, "Procedures", schema, "rpe_calc")
        Dim before = Messages.Count
        Dim f = OpenRunProcedure(ex)
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        ' a: click, type, Enter. b: click, type, then a click on c's cell leaves it; c (OUT) starts no editor.
        ClickCell(g, 0, 1)
        TypeKeys(f, "21", Keys.Enter)
        ClickCell(g, 1, 1)
        TypeKeys(f, "2")
        ClickCell(g, 2, 1)
        Assert.False(OnUi(Function() g.DataRows(2).Cells(1).IsBeingEdited), "the OUT parameter's cell took an edit")
        Assert.Equal({"21", "2", ""}, OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()))
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        ' The run's result grid: PostgreSQL gives b and c back as a row, MariaDB its OUT parameter c.
        Dim result = OnUi(Function()
                              Dim r As Xceed.Grid.GridControl = Member(f, "last_xg")
                              Dim rows = r.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(d) String.Join("|", d.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
                              f.Close()
                              Return rows
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({If(dsn = "AQTPostgres", "23|42", "42")}, result)
    End Sub

    ''' <summary>The values are typed into the cells; the cell's text is compared whole (a NUL in it is not passed over). A procedure that also returns rows gets its out values only after them.</summary>
    <Theory>
    <InlineData("rpeio_calc", "")>
    <InlineData("rpeio_rows", " SELECT a AS x;")>
    Public Sub MariaDB_inout_value_comes_back_into_its_cell(proc As String, rows As String)
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP PROCEDURE IF EXISTS " & proc,
            "CREATE PROCEDURE " & proc & "(IN a INTEGER, INOUT b INTEGER, OUT c INTEGER) BEGIN SET c = a * b; SET b = a + b;" & rows & " END")
        SelectObject(ex, "Procedures", SampleDb, proc)
        Dim before = Messages.Count
        Dim f = OpenRunProcedure(ex)
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        ClickCell(g, 0, 1)
        TypeKeys(f, "21", Keys.Enter)
        ClickCell(g, 1, 1)
        TypeKeys(f, "2")
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Dim values = OnUi(Function()
                              Dim v = g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                              f.Close()
                              Return v
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal("21|23", String.Join("|", values.Take(2)))
    End Sub

End Class
