''' <summary>
''' Statements that return rows inside a script run in the statements window (dbalog): a script
''' run from the SQL window (Q1). Tables of their own: srs_*.
''' </summary>
Public Class ScriptResultSetTests

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>Runs sql on the explorer's connection; errors are given back.</summary>
    Private Shared Function Exec(ex As AQT.dbatab, sql As String) As String
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim rc = q.ExecDirect(sql)
                        Dim e = If(rc = 0 Or rc = 1, "", q.GetError)
                        q.CloseQuery("test")
                        Return e
                    End Function)
    End Function

    ''' <summary>The rows of a query on the explorer's connection, values joined by "|".</summary>
    Private Shared Function Values(ex As AQT.dbatab, sql As String) As String()
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>
    ''' A script of insert, select and update run from the SQL window: all three run, and the
    ''' select's rows show in a data window, as the SQL window's own run shows them.
    ''' </summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Script_with_a_select_runs_every_statement_and_shows_the_rows(dsn As String)
        Dim ex = Connect(dsn)
        Assert.Equal("", Exec(ex, "DROP TABLE IF EXISTS srs_script"))
        Assert.Equal("", Exec(ex, "CREATE TABLE srs_script (id INTEGER, name VARCHAR(20))"))
        Assert.Equal("", Exec(ex, "INSERT INTO srs_script VALUES (1, 'one')"))
        Dim before = OnUi(Function() AQT.Module1.last_window_created)
        Dim log = OnUi(Function()
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           w.ec.Text = "INSERT INTO srs_script VALUES (2, 'two');" & vbCrLf & "SELECT id, name FROM srs_script ORDER BY id;" & vbCrLf & "UPDATE srs_script SET name = 'deux' WHERE id = 2;" & vbCrLf
                           w.menrunquery.PerformClick()
                           Dim f = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                           CType(Member(f, "comrun"), Button).PerformClick()
                           Dim dg = CType(Member(f, "dg"), DataGridView)
                           Dim rows = dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                           f.Close()
                           w.Close()
                           Return rows
                       End Function)
        Pump()
        Dim shown = OnUi(Function()
                             Dim data = AQT.Module1.last_window_created
                             If data Is Nothing OrElse data Is before Then Return {"no data window"}
                             Dim xg = data.GetXG()
                             Dim r = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(x) String.Join("|", x.Cells.Cast(Of Xceed.Grid.Cell).Where(Function(c) c.ParentColumn.Visible).Select(Function(c) CStr(c.Value).Trim))).ToArray()
                             data.Close()
                             Return r
                         End Function)
        Assert.Equal(3, log.Length)
        Assert.All(log, Sub(r) Assert.DoesNotContain("Error", r))
        Assert.Equal({"1|one", "2|two"}, shown)
        Assert.Equal({"1|one", "2|deux"}, Values(ex, "SELECT id, name FROM srs_script ORDER BY id"))
    End Sub

End Class
