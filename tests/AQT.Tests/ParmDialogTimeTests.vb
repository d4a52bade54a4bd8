''' <summary>
''' The SQL window's elapsed time after the parameters dialog: a query with a ? parameter, answered
''' in the dialog after a few seconds, shows in the status bar a time of zero or more and less than
''' the time the dialog was open. Table k47b_t (id) of its own, made again on each run.
''' </summary>
Public Class ParmDialogTimeTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Time_after_the_parameters_dialog_is_not_negative(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS k47b_t", "CREATE TABLE k47b_t (id INTEGER)", "INSERT INTO k47b_t VALUES (1), (2)")
        Dim w = OnUi(Function()
                         Click(ex, "mensql_Click")
                         Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                     End Function)
        Pump()
        OnUi(Sub()
                 w.ec.Text = "SELECT id FROM k47b_t WHERE id = ?"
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
