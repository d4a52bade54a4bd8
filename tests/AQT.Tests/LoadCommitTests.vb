''' <summary>
''' Commit Frequency and "Commit / Rollback" at a stop on the Load window: with Once
''' finished a load stopped at the third duplicate keeps or drops the rows it loaded as the stop's
''' choice says, Every Row keeps them as it goes, Every 2 rows commits each pair, a load that runs
''' to its end keeps its rows, and afterwards the connection commits each statement again.
''' </summary>
Public Class LoadCommitTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_commits_as_chosen_and_at_a_stop(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lcom_t", "CREATE TABLE lcom_t (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20), city VARCHAR(20))", "INSERT INTO lcom_t VALUES (1, 'o', 'o'), (2, 'o', 'o'), (3, 'o', 'o')")
        Choose(ex, Schema(dsn), "lcom_t")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lcom_" & dsn & ".csv")
        IO.File.WriteAllText(file, "id,name,city" & vbLf & "1,a,x" & vbLf & "20,b,y" & vbLf & "2,c,z" & vbLf & "21,d,w" & vbLf & "3,e,v" & vbLf)
        ' Commit Frequency (0 Every Row, 1 Once finished, 2 Every 2 rows), Stop after 3 (else Continue), Commit at the stop (else Rollback), the ids left
        For Each c In {(1, True, False, "1 2 3"), (1, True, True, "1 2 3 20 21"), (0, True, False, "1 2 3 20 21"), (2, True, False, "1 2 3 20 21"), (1, False, False, "1 2 3 20 21"), (2, False, False, "1 2 3 20 21")}
            Sql(ex, "DELETE FROM lcom_t WHERE id > 3")
            Dim status = LoadFile(ex, Schema(dsn), "lcom_t", file, Sub(f)
                                                                      Dim freq = {f._optcommit_0, f._optcommit_1, f._optcommit_2}(c.Item1)
                                                                      Dim atstop = If(c.Item3, f._optdup_0, f._optdup_1)
                                                                      freq.Checked = True : f.txtcomm.Text = "2" : f.txtdup.Text = "3"
                                                                      ' Commit / Rollback after Stop after, Continue last
                                                                      If c.Item2 Then f._optdupstop_1.Checked = True
                                                                      atstop.Checked = True
                                                                      If Not c.Item2 Then f._optdupstop_0.Checked = True
                                                                  End Sub)
            Assert.True(c.Item2 = status.Contains("stopped"), status)
            Assert.Equal(c.Item4, String.Join(" ", Values(ex, "SELECT id FROM lcom_t ORDER BY id")))
        Next
        IO.File.Delete(file)
        ' an edit after the load is kept for a new connection
        Sql(ex, "INSERT INTO lcom_t VALUES (99, 'n', 'n')")
        Using cn As New System.Data.Odbc.OdbcConnection("DSN=" & dsn & ";UID=aqt;PWD=aqt")
            cn.Open()
            Assert.Equal("6", CStr(New System.Data.Odbc.OdbcCommand("SELECT COUNT(*) FROM lcom_t", cn).ExecuteScalar()))
        End Using
    End Sub

End Class
