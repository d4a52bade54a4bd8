''' <summary>
''' Admin forms' runs of several statements, which go to the log window (dbalog): each statement's
''' result comes back to the form that handed them over, as after a run of one statement.
''' Authorities (admauth) on PostgreSQL: a revoke and a grant in one Run leave nothing to Preview,
''' and a privilege set back generates its revoke. Drop Tables (admmult): both tables dropped and
''' both rows unticked. They run with the Extended edition's check passed as tests begin behind
''' licence checks. Tables of their own: alog_*.
''' </summary>
Public Class AdminLogResultsTests
    Inherits AdminHost

    Private Shared ReadOnly errors As New List(Of String)
    Private Shared errorAnswer As Timer

    ''' <summary>Closes the program's error dialog (dbaerr) as a user clicks OK on it, keeping its text in errors.</summary>
    Private Shared Sub AnswerErrors()
        errors.Clear()
        If errorAnswer IsNot Nothing Then Return
        OnUi(Sub()
                 errorAnswer = New Timer With {.Interval = 250}
                 AddHandler errorAnswer.Tick, Sub()
                                                  For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                                                      errors.Add(f.lbltext.Text)
                                                      f.comok.PerformClick()
                                                  Next
                                              End Sub
                 errorAnswer.Start()
             End Sub)
    End Sub

    ''' <summary>Sets grantee's cell in column title to value, as a user picks it.</summary>
    Private Shared Sub SetCell(f As AQT.admauth, grantee As String, title As String, value As String)
        Dim g = Grid(f, "xg")
        Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value) = grantee)
        Assert.True(row IsNot Nothing, "no row " & grantee)
        Dim col = g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = title)
        g.CurrentRow = row
        g.CurrentColumn = col
        row.Cells(col.Index).Value = value
    End Sub

    ''' <summary>Clicks Run and gives back the log window's results, closing it as a user does.</summary>
    Private Shared Function RunToLog(f As Form) As String()
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Return OnUi(Function()
                        Dim d = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                        Dim dg As DataGridView = d.GetType().GetProperty("dg", Priv).GetValue(d)
                        Dim rows = dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value) & " => " & CStr(r.Cells(2).Value)).ToArray()
                        d.Close()
                        Return rows
                    End Function)
    End Function

    ''' <summary>A revoke from one grantee and a grant of two privileges to another in one Run: afterwards Preview finds nothing changed, and Insert set back generates its revoke.</summary>
    <Fact>
    Public Sub Authorities_two_statement_run_makes_the_new_baseline()
        Extended("AQTPostgres", Sub(ex)
                                    AnswerErrors()
                                    Exec(ex, "drop table if exists public.alog_auth")
                                    Assert.Equal("", Exec(ex, "create table public.alog_auth (id int)"))
                                    Assert.Equal("", Exec(ex, "grant select on public.alog_auth to postgres"))
                                    Assert.Equal("", Exec(ex, "grant update on public.alog_auth to public"))
                                    Choose(ex, "public", "alog_auth")
                                    AdminClick(ex, "Table Privileges")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
                                    OnUi(Sub()
                                             SetCell(f, "postgres", "Select", "N")
                                             SetCell(f, "PUBLIC", "Select", "Y")
                                             SetCell(f, "PUBLIC", "Insert", "Y")
                                         End Sub)
                                    Dim log = RunToLog(f)
                                    Dim ran = OnUi(Function() AQT.sysadmin.adm_sql_entries.Cast(Of AQT.sysadmin.AQT_adm_sql).Select(Function(e) e.sql & " => " & e.result).ToArray())
                                    Dim unchanged = ShownText(f, "comprev_Click", 10)
                                    Dim said = OnUi(Function() CType(f.GetType().GetProperty("ToolStripStatusLabel1", Priv).GetValue(f), ToolStripStatusLabel).Text)
                                    OnUi(Sub() SetCell(f, "PUBLIC", "Insert", "N"))
                                    Dim setback = ShownText(f, "comprev_Click", 10)
                                    OnUi(Sub() f.Close())
                                    Assert.All(log, Sub(l) Assert.Contains(" => SQL executed OK", l))
                                    Assert.Equal({"grant select, insert on public.alog_auth to PUBLIC => OK", "revoke select on public.alog_auth from postgres => OK"}, ran)
                                    Assert.Equal("", unchanged)
                                    Assert.Equal("No entries generated", said)
                                    Assert.Equal("revoke insert on public.alog_auth from PUBLIC", setback.Trim().TrimEnd(";"c))
                                    Assert.Empty(errors)
                                End Sub)
    End Sub

    ''' <summary>Drop Tables with two tables ticked: the log runs both and hands their results back, which unticks both rows.</summary>
    <Fact>
    Public Sub DropTables_two_statement_run_unticks_the_dropped_rows()
        Extended("AQTPostgres", Sub(ex)
                                    AnswerErrors()
                                    Dim names = {"alog_drop1", "alog_drop2"}
                                    For Each t In names
                                        Exec(ex, "drop table if exists public." & t)
                                        Assert.Equal("", Exec(ex, "create table public." & t & " (id int)"))
                                    Next
                                    Choose(ex, "public", "alog_drop1")
                                    AdminClick(ex, "Drop Tables")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admmult)().Last())
                                    Dim rows = OnUi(Function() Grid(f, "xg").DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(r) names.Contains(CStr(r.Cells(2).Value).Trim)).ToList())
                                    OnUi(Sub() rows.ForEach(Sub(r) r.Cells(0).Value = True))
                                    Dim log = RunToLog(f)
                                    Dim ticked = OnUi(Function() rows.Select(Function(r) CBool(r.Cells(0).Value)).ToArray())
                                    OnUi(Sub() f.Close())
                                    Assert.Equal(2, log.Length)
                                    Assert.All(log, Sub(l) Assert.Contains(" => SQL executed OK", l))
                                    Assert.Equal({False, False}, ticked)
                                    Assert.Empty(errors)
                                    Assert.Empty(Values(ex, "select table_name from information_schema.tables where table_schema = 'public' and table_name like 'alog_drop%'"))
                                End Sub)
    End Sub

    ' --- Authorities highlighting ---

    ''' <summary>Authorities: a privilege changed in the first privilege column turns yellow when the user moves on to another cell, as one in a later column does.</summary>
    <Fact>
    Public Sub Authorities_change_in_the_first_privilege_column_is_highlighted()
        Extended("AQTPostgres", Sub(ex)
                                    AnswerErrors()
                                    Exec(ex, "drop table if exists public.aauth_tab")
                                    Assert.Equal("", Exec(ex, "create table public.aauth_tab (id int)"))
                                    Assert.Equal("", Exec(ex, "grant select, update on public.aauth_tab to postgres"))
                                    Choose(ex, "public", "aauth_tab")
                                    AdminClick(ex, "Table Privileges")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
                                    Dim colours = OnUi(Function()
                                                           SetCell(f, "postgres", "Select", "N")
                                                           SetCell(f, "postgres", "Update", "N")
                                                           Dim g = Grid(f, "xg")
                                                           g.CurrentColumn = g.Columns(0)
                                                           Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "postgres")
                                                           Return {"Select", "Update"}.Select(Function(t) t & "=" & row.Cells(g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = t).Index).BackColor.Name).ToArray()
                                                       End Function)
                                    OnUi(Sub() f.Close())
                                    Exec(ex, "drop table if exists public.aauth_tab")
                                    Assert.Equal({"Select=Yellow", "Update=Yellow"}, colours)
                                    Assert.Empty(errors)
                                End Sub)
    End Sub

End Class
