''' <summary>
''' The data window's parameters panel: a query with a parameter, run from the SQL window, shows its
''' rows with the panel; a new value typed there and Go run the query again with that value. A ?
''' query answered in the parameters dialog after a few seconds shows in the status bar a time of
''' zero or more and less than the time the dialog was open. Tables ppg_emp (id, dept) and ppg_t
''' (id) of their own, made again on each run.
''' </summary>
Public Class ParmPanelGoTests
    Inherits AdminHost

    ''' <summary>The SQL window of a new connection to dsn, after stmts are run there.</summary>
    Private Shared Function SqlWindow(dsn As String, ParamArray stmts() As String) As AQT.dbasql
        Dim ex = Connect(dsn)
        Sql(ex, stmts)
        Dim w = OnUi(Function()
                         Click(ex, "mensql_Click")
                         Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                     End Function)
        Pump()
        Return w
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Go_runs_the_query_with_the_value_typed_in_the_panel(dsn As String)
        Dim w = SqlWindow(dsn, "DROP TABLE IF EXISTS ppg_emp", "CREATE TABLE ppg_emp (id INTEGER, dept INTEGER)", "INSERT INTO ppg_emp VALUES (11, 1), (21, 2), (31, 3), (32, 3)")
        ' Parameters switched on, as OK on Parameters > View/Edit Parameters sets them; Run: the
        ' parameters dialog asks for pdept, OK takes its value 2
        OnUi(Sub()
                 AQT.Module1.opt_enable_parms = True
                 w.ec.Text = "--aqt queryparm,parm=pdept,value=2" & vbCrLf & "SELECT id, dept FROM ppg_emp WHERE dept = $pdept ORDER BY id"
                 MdiForm.BeginInvoke(Sub() w.menrunquery.PerformClick())
             End Sub)
        Try
            Dim ask = WaitForDialog(Of AQT.dbaparms)()
            OnUi(Sub() ask.comok.PerformClick())
            Pump(500)
            Dim data = OnUi(Function() If(w.dbasql_dbadata, AQT.Module1.last_window_created))
            Assert.Equal({"21|2"}, OnUi(Function() GridRows(data.GetXG())))
            ' The value typed in the panel, then Go: the rows of that dept
            For Each dept As String In {"1", "3"}
                Dim rows = OnUi(Function()
                                    Dim value = data.panelparms.Controls.OfType(Of TextBox).Single(Function(c) TypeOf c.Tag Is AQT.aqt_query_parm And Not c.Name.StartsWith("D"))
                                    value.Text = dept
                                    data.btngo.PerformClick()
                                    Return GridRows(data.GetXG())
                                End Function)
                Assert.Equal(If(dept = "1", {"11|1"}, {"31|3", "32|3"}), rows)
            Next
            OnUi(Sub() data.Close())
        Finally
            OnUi(Sub()
                     AQT.Module1.opt_enable_parms = False
                     w.Close()
                 End Sub)
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Time_after_the_parameters_dialog_is_not_negative(dsn As String)
        Dim w = SqlWindow(dsn, "DROP TABLE IF EXISTS ppg_t", "CREATE TABLE ppg_t (id INTEGER)", "INSERT INTO ppg_t VALUES (1), (2)")
        OnUi(Sub()
                 w.ec.Text = "SELECT id FROM ppg_t WHERE id = ?"
                 MdiForm.BeginInvoke(Sub() w.menrunquery.PerformClick())
             End Sub)
        Try
            Dim ask = WaitForDialog(Of AQT.dbaparms)()
            Pump(3000)
            OnUi(Sub()
                     ask.Panel1.Controls.OfType(Of TextBox).Single(Function(c) TypeOf c.Tag Is AQT.aqt_query_parm And Not c.Name.StartsWith("D")).Text = "2"
                     ask.comok.PerformClick()
                 End Sub)
            Pump(500)
            Dim shown = OnUi(Function() w.statsql.Text)
            Dim m = System.Text.RegularExpressions.Regex.Match(shown, "\((-?[0-9.]+) secs\)$")
            Assert.True(m.Success, shown)
            Dim secs = Val(m.Groups(1).Value)
            Assert.True(secs >= 0 And secs < 3, shown)
            Dim data = OnUi(Function() If(w.dbasql_dbadata, AQT.Module1.last_window_created))
            Assert.Equal({"2"}, OnUi(Function() GridRows(data.GetXG())))
            OnUi(Sub() data.Close())
        Finally
            OnUi(Sub() w.Close())
        End Try
    End Sub

End Class
