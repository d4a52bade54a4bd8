''' <summary>
''' A new row typed into a grid's insertion row is committed when the user moves to another row, as
''' Enter commits it: Authorities (A4) on PostgreSQL, a grantee and Select = Y typed into the new
''' row, a click on another row, then Preview and Run. Tables: a44_*.
''' </summary>
Public Class InsertionRowLeaveTests
    Inherits AdminHost

    <Fact>
    Public Sub Authorities_new_row_left_by_a_click_on_another_row_is_granted_by_Preview_and_Run()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.a44_leave")
                                    Assert.Equal("", Exec(ex, "create table public.a44_leave (id int)"))
                                    Choose(ex, "public", "a44_leave")
                                    AQT.sysadmin.adm_sql_entries.Clear()
                                    AdminClick(ex, "Table Privileges")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
                                    Dim g = OnUi(Function() Grid(f, "xg"))
                                    ' the new row is the last row the grid draws, below the owner's row
                                    Dim ins = OnUi(Function() View(g).RowCount - 1)
                                    ClickCell(g, ins, 0)
                                    TypeKeys(f, "postgres")
                                    ClickCell(g, ins, 1)
                                    TypeKeys(f, "Y")
                                    ClickCell(g, 0, 0)
                                    Dim shown = ShownText(f, "comprev_Click")
                                    Dim ran = OnUi(Function()
                                                       Click(f, "comrun_Click")
                                                       Dim r = String.Join("; ", AQT.sysadmin.adm_sql_entries.Cast(Of AQT.sysadmin.AQT_adm_sql).Select(Function(e) e.sql & " => " & e.result))
                                                       f.Close()
                                                       Return r
                                                   End Function)
                                    Assert.Contains("grant select on public.a44_leave to postgres", shown)
                                    Assert.Equal("grant select on public.a44_leave to postgres => OK", ran)
                                    Assert.Equal({"postgres|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = 'public' and table_name = 'a44_leave' and grantee = 'postgres'"))
                                End Sub)
    End Sub

End Class
