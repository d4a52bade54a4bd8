''' <summary>
''' The log window (dbalog) run again after the admin form that handed it its statements:
''' Run All once Authorities is closed leaves the program running with the results in the log, and
''' Run Selected of a failed Drop Tables statement unticks that statement's own row. The Close
''' button lies inside the window. PostgreSQL, with the Extended edition's check passed as tests
''' begin behind licence checks. Tables of their own: logw_*.
''' </summary>
Public Class LogWindowTests
    Inherits AdminHost

    ''' <summary>The log window last opened, after the admin form's Run has handed it its statements and it has run them.</summary>
    Private Shared Function RunToLog(f As Form) As AQT.dbalog
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Return OnUi(Function() Application.OpenForms.OfType(Of AQT.dbalog)().Last())
    End Function

    ''' <summary>Each row of the log as "statement => result".</summary>
    Private Shared Function Results(d As AQT.dbalog) As String()
        Return OnUi(Function() CType(d.GetType().GetProperty("dg", Priv).GetValue(d), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value) & " => " & CStr(r.Cells(2).Value)).ToArray())
    End Function

    ''' <summary>Authorities hands two statements to the log; Authorities is closed, then Run All in the log runs them again and the log shows their results.</summary>
    <Fact>
    Public Sub Run_All_after_Authorities_is_closed_shows_the_results()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.logw_auth")
                                    Assert.Equal("", Exec(ex, "create table public.logw_auth (id int)"))
                                    Assert.Equal("", Exec(ex, "grant select on public.logw_auth to postgres"))
                                    Assert.Equal("", Exec(ex, "grant update on public.logw_auth to public"))
                                    Choose(ex, "public", "logw_auth")
                                    AdminClick(ex, "Table Privileges")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
                                    OnUi(Sub()
                                             Dim g = Grid(f, "xg")
                                             For Each who In {"postgres", "PUBLIC"}
                                                 Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = who)
                                                 Dim col = g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = "Select")
                                                 g.CurrentRow = row
                                                 g.CurrentColumn = col
                                                 row.Cells(col.Index).Value = If(who = "PUBLIC", "Y", "N")
                                             Next
                                         End Sub)
                                    Dim d = RunToLog(f)
                                    OnUi(Sub() f.Close())
                                    Pump()
                                    OnUi(Sub() Click(d, "comrun_Click"))
                                    Pump()
                                    Dim said = OnUi(Function() d.Controls.OfType(Of StatusStrip)().First().Items(0).Text)
                                    Dim log = Results(d)
                                    Dim close As Button = OnUi(Function() d.GetType().GetProperty("comclose", Priv).GetValue(d))
                                    Dim inside = OnUi(Function() close.Parent.RectangleToScreen(close.Bounds))
                                    Dim window = OnUi(Function() d.RectangleToScreen(d.ClientRectangle))
                                    OnUi(Sub() d.Close())
                                    Assert.Equal(2, log.Length)
                                    Assert.All(log, Sub(l) Assert.Contains(" => SQL executed OK", l))
                                    Assert.Equal("2 statements run, 0 failed", said)
                                    Assert.True(window.Contains(inside), "Close at " & inside.ToString & " outside " & window.ToString)
                                End Sub)
    End Sub

    ''' <summary>Drop Tables with two tables ticked, one referenced by a foreign key: its drop is refused. Once the referencing table is dropped, Run Selected of that statement unticks its row.</summary>
    <Fact>
    Public Sub Run_Selected_unticks_the_row_of_the_statement_run()
        Extended("AQTPostgres", Sub(ex)
                                    Dim names = {"logw_drop1", "logw_drop2"}
                                    Exec(ex, "drop table if exists public.logw_ref")
                                    For Each t In names
                                        Exec(ex, "drop table if exists public." & t)
                                        Assert.Equal("", Exec(ex, "create table public." & t & " (id int primary key)"))
                                    Next
                                    Assert.Equal("", Exec(ex, "create table public.logw_ref (id int references public.logw_drop2)"))
                                    Choose(ex, "public", "logw_drop1")
                                    AdminClick(ex, "Drop Tables")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admmult)().Last())
                                    Dim rows = OnUi(Function() Grid(f, "xg").DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(r) names.Contains(CStr(r.Cells(2).Value).Trim)).ToList())
                                    OnUi(Sub() rows.ForEach(Sub(r) r.Cells(0).Value = True))
                                    Dim d = RunToLog(f)
                                    Dim first = OnUi(Function() rows.Select(Function(r) CBool(r.Cells(0).Value)).ToArray())
                                    Assert.Equal("", Exec(ex, "drop table public.logw_ref"))
                                    OnUi(Sub()
                                             Dim dg As DataGridView = d.GetType().GetProperty("dg", Priv).GetValue(d)
                                             dg.ClearSelection()
                                             dg.Rows(1).Selected = True
                                             Click(d, "comrunsel_Click")
                                         End Sub)
                                    Pump()
                                    Dim log = Results(d)
                                    Dim ticked = OnUi(Function() rows.Select(Function(r) CBool(r.Cells(0).Value)).ToArray())
                                    OnUi(Sub()
                                             d.Close()
                                             f.Close()
                                         End Sub)
                                    Assert.Equal({False, True}, first)
                                    Assert.All(log, Sub(l) Assert.Contains(" => SQL executed OK", l))
                                    Assert.Equal({False, False}, ticked)
                                    Assert.Empty(Values(ex, "select table_name from information_schema.tables where table_schema = 'public' and table_name like 'logw_drop%'"))
                                End Sub)
    End Sub

End Class
