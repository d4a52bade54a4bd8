''' <summary>
''' Run Procedure's history, Retrieve: a PostgreSQL procedure's
''' run picked from the history comes back with each stored value in its own parameter, and as a
''' procedure after a function has run. Objects of their own: PostgreSQL schema rph_sch with
''' rph_addp (procedure) and rph_mulf (function).
''' </summary>
Public Class RunProcHistoryTests
    Inherits AdminHost

    ''' <summary>Opens Run Procedure on the routine made current in the explorer (Procedures or Functions of rph_sch) and runs it with values.</summary>
    Private Shared Function OpenAndRun(ex As AQT.dbatab, type As String, name As String, ParamArray values As String()) As AQT.dbarunproc
        SelectObject(ex, type, "rph_sch", name)
        Dim f = OpenRunProcedure(ex)
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(f, "xgParms")
                 For i = 0 To values.Length - 1
                     g.DataRows(i).Cells(1).Value = values(i)
                 Next
             End Sub)
        Return Run(f)
    End Function

    Private Shared Function Run(f As AQT.dbarunproc) As AQT.dbarunproc
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Return f
    End Function

    ''' <summary>The run's result rows as the result pane shows them, or the result text when there are none.</summary>
    Private Shared Function Result(f As AQT.dbarunproc) As String
        Return OnUi(Function()
                        Dim g As Xceed.Grid.GridControl = Member(f, "last_xg")
                        Return If(g Is Nothing, CStr(Member(f, "comresult")), String.Join(",", GridRows(g)))
                    End Function)
    End Function

    ''' <summary>Opens the history from the Run Procedure window, picks the latest run of rph_sch.rph_addp with parms (as shown), and Retrieves it.</summary>
    Private Shared Sub Retrieve(f As AQT.dbarunproc, parms As String)
        OnUi(Sub() f.BeginInvoke(New Action(Sub() Click(f, "menhist_Click"))))
        Dim hist = WaitForDialog(Of AQT.dbaprochist)()
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(hist, "xgHist")
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).Last(Function(r) CStr(r.Cells(3).Value) = "rph_sch.rph_addp" AndAlso CStr(r.Cells(4).Value) = parms)
                 Click(hist, "comret_Click")
             End Sub)
        Pump()
    End Sub

    Private Shared Function Setup() As AQT.dbatab
        Dim ex = Connect("AQTPostgres")
        Sql(ex, "DROP SCHEMA IF EXISTS rph_sch CASCADE", "CREATE SCHEMA rph_sch",
            "CREATE PROCEDURE rph_sch.rph_addp(IN a INTEGER, INOUT b INTEGER) LANGUAGE plpgsql AS $$ BEGIN b := a + b; END $$",
            "CREATE FUNCTION rph_sch.rph_mulf(a INTEGER, b INTEGER) RETURNS INTEGER LANGUAGE sql AS 'SELECT a * b'")
        Return ex
    End Function

    <Fact>
    Public Sub History_retrieve_puts_each_stored_value_in_its_parameter_and_reruns()
        Dim ex = Setup()
        Dim before = Messages.Count
        Dim f = OpenAndRun(ex, "Procedures", "rph_addp", "2", "5")
        Dim first = Result(f)
        Retrieve(f, "2,5,")
        Dim values = OnUi(Function() CType(Member(f, "xgParms"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
        Dim again = Result(Run(f))
        OnUi(Sub() f.Close())
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({"2", "5"}, values)
        Assert.Equal("7", first)
        Assert.Equal("7", again)
    End Sub

    <Fact>
    Public Sub History_retrieve_after_a_function_runs_the_procedure_as_a_procedure()
        Dim ex = Setup()
        Dim before = Messages.Count
        OpenAndRun(ex, "Procedures", "rph_addp", "3", "4")
        Dim f = OpenAndRun(ex, "Functions", "rph_mulf", "6", "7")
        Dim func = Result(f)
        Retrieve(f, "3,4,")
        Dim title = OnUi(Function() f.Text)
        Dim proc = Result(Run(f))
        OnUi(Sub() f.Close())
        Assert.Empty(Messages.Skip(before))
        Assert.Equal("42", func)
        Assert.Contains("Run Procedure", title)
        Assert.Equal("7", proc)
    End Sub

    <Fact>
    Public Sub History_saved_to_a_file_keeps_every_entry_shown()
        Dim ex = Connect("AQTPostgres")
        Sql(ex, "DROP SCHEMA IF EXISTS phsave_sch CASCADE", "CREATE SCHEMA phsave_sch",
            "CREATE PROCEDURE phsave_sch.phsave_addp(IN a INTEGER, INOUT b INTEGER) LANGUAGE plpgsql AS $$ BEGIN b := a + b; END $$")
        SelectObject(ex, "Procedures", "phsave_sch", "phsave_addp")
        Dim f = OpenRunProcedure(ex)
        For Each b In {"2", "4"}
            OnUi(Sub()
                     Dim g As Xceed.Grid.GridControl = Member(f, "xgParms")
                     g.DataRows(0).Cells(1).Value = "1"
                     g.DataRows(1).Cells(1).Value = b
                 End Sub)
            Run(f)
        Next
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "phsave_hist_" & Guid.NewGuid.ToString("N").Substring(0, 8) & ".txt")
        OnUi(Sub() f.BeginInvoke(New Action(Sub() Click(f, "menhist_Click"))))
        Dim hist = WaitForDialog(Of AQT.dbaprochist)()
        ' Save As writes the grid's rows to the file chosen
        Dim shown = OnUi(Function()
                             Dim n = CType(Member(hist, "xgHist"), Xceed.Grid.GridControl).DataRows.Count
                             hist.GetType().GetMethod("write_history", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(hist, {file, n, False})
                             hist.Close()
                             Return n
                         End Function)
        Pump()
        OnUi(Sub() f.Close())
        Dim lines = IO.File.ReadAllLines(file, Text.Encoding.Unicode).Where(Function(l) l.Trim <> "").Count()
        IO.File.Delete(file)
        Assert.True(shown >= 2)
        Assert.Equal(shown, lines)
    End Sub

End Class
