''' <summary>
''' Compare Objects with DROP ticked: on PostgreSQL, of two schemas, postgresql_adm.cfg's
''' table and column objects give the drop table, drop column and alter column statements, which
''' Run Script runs; on MariaDB, of two tables, Run Script runs the resync file under its
''' title block of dashes, which MariaDB takes as a comment only when a space follows. With the
''' Extended edition's check passed as tests begin behind licence checks. Objects of their own: cdrop_*, cdropt_*.
''' </summary>
Public Class CompareDropTests
    Inherits AdminHost

    ''' <summary>Compare Objects' options for a resync file with DROP ticked and no reports, then Compare.</summary>
    Private Shared Function CompareWithDrop(c As AQT.admcompare, script As String) As AQT.admcompare
        CType(Member(c, "chkrpts"), CheckBox).Checked = False
        CType(Member(c, "optresync3"), RadioButton).Checked = True
        CType(Member(c, "chkresyncD"), CheckBox).Checked = True
        CType(Member(c, "txtresync"), TextBox).Text = script
        CType(Member(c, "cmbresync"), ComboBox).SelectedIndex = 0
        Click(c, "comcomp_Click")
        Return c
    End Function

    ''' <summary>Run Script, then Run All in the log it opens: the result of each statement.</summary>
    Private Shared Function RunScript(f As AQT.admcompare) As String()
        MdiForm.BeginInvoke(Sub() Click(f, "btnrscript_Click"))
        Dim log = WaitForDialog(Of AQT.dbalog)()
        Return OnUi(Function()
                        Click(log, "comrun_Click")
                        Dim r = CType(Member(log, "dg"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells(2).Value)).ToArray()
                        log.Close()
                        Return r
                    End Function)
    End Function

    ''' <summary>Compare Objects of cdrop_a with cdrop_b, DROP ticked: the script drops the table and the column cdrop_a lacks and alters the column that differs; Run Script runs it and a new compare finds every table the same.</summary>
    <Fact>
    Public Sub Compare_with_DROP_writes_drop_and_alter_statements_that_Run_Script_runs()
        Dim pg = Connect("AQTPostgres")
        For Each stmt In {"drop schema if exists cdrop_a cascade", "drop schema if exists cdrop_b cascade", "create schema cdrop_a", "create schema cdrop_b",
                         "create table cdrop_a.cdrop_t1 (id int, name varchar(20))", "create table cdrop_b.cdrop_t1 (id int, name varchar(20), extra int)",
                         "create table cdrop_a.cdrop_t2 (id int, code varchar(10) not null)", "create table cdrop_b.cdrop_t2 (id int, code int)", "create table cdrop_b.cdrop_t0 (id int)"}
            Assert.Equal("", Exec(pg, stmt))
        Next
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "cdrop_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Extended("AQTPostgres", Sub(ex)
                                    OnUi(Sub() ex.GetType().GetMethod("menreftv_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
                                    Choose(ex, "cdrop_a", "cdrop_t1")
                                    AdminClick(ex, "Compare Tables")
                                    Dim f = OnUi(Function()
                                                     Dim c = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                                                     CType(Member(c, "_optcomp_1"), RadioButton).Checked = True
                                                     Dim creator As String() = Member(c, "creator")
                                                     creator(0) = "cdrop_a" : creator(1) = "cdrop_b"
                                                     CType(Member(c, "_txtschema_0"), TextBox).Text = "cdrop_a"
                                                     CType(Member(c, "_txtschema_1"), TextBox).Text = "cdrop_b"
                                                     Return CompareWithDrop(c, script)
                                                 End Function)
                                    Dim stmts = IO.File.ReadAllLines(script).Where(Function(l) l.TrimEnd.EndsWith(";")).ToArray()
                                    Assert.Equal({"alter table cdrop_b.cdrop_t1 drop column extra;", "alter table cdrop_b.cdrop_t2 alter column code set not null;",
                                                  "alter table cdrop_b.cdrop_t2 alter column code type VARCHAR(10) using code::VARCHAR(10);", "drop table cdrop_b.cdrop_t0;"}, stmts.OrderBy(Function(x) x))
                                    Dim results = RunScript(f)
                                    Assert.True(results.Length = 4 And results.All(Function(r) r <> "" And Not r.StartsWith("Error")), String.Join(vbLf, results))
                                    Dim again = OnUi(Function()
                                                         Click(f, "comcomp_Click")
                                                         f.Close()
                                                         Return f.ToolStripStatusLabel1.Text
                                                     End Function)
                                    Assert.StartsWith("2 objects compared. same=2 diff=0 not in other schema=0.", again)
                                End Sub)
        Exec(pg, "drop schema if exists cdrop_a cascade")
        Exec(pg, "drop schema if exists cdrop_b cascade")
        IO.Directory.Delete(dir, True)
    End Sub

    ''' <summary>Compare Objects of the MariaDB table cdropt_a with cdropt_b, DROP ticked: Run Script runs the resync file under its title block of dashes, and a new compare finds the tables the same.</summary>
    <Fact>
    Public Sub Compare_resync_with_DROP_runs_through_Run_Script_on_MariaDB()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "cdropt_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Extended("AQTMariaDB", Sub(ex)
                                   For Each stmt In {"drop table if exists cdropt_a", "drop table if exists cdropt_b", "create table cdropt_a (id int, name varchar(20))", "create table cdropt_b (id int, name varchar(20), extra int)"}
                                       Assert.Equal("", Exec(ex, stmt))
                                   Next
                                   Choose(ex, SampleDb, "cdropt_a")
                                   AdminClick(ex, "Compare Tables")
                                   Dim f = OnUi(Function()
                                                    Dim c = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                                                    Dim creator As String() = Member(c, "creator"), tname As String() = Member(c, "Tname")
                                                    creator(1) = SampleDb : tname(1) = "cdropt_b"
                                                    CType(Member(c, "_txtobj_1"), TextBox).Text = SampleDb & ".cdropt_b"
                                                    CType(Member(c, "_txtschema_1"), TextBox).Text = SampleDb
                                                    Return CompareWithDrop(c, script)
                                                End Function)
                                   Dim text = IO.File.ReadAllText(script)
                                   Assert.Contains(New String("-"c, 50), text)
                                   Dim results = RunScript(f)
                                   Dim again = OnUi(Function()
                                                        Click(f, "comcomp_Click")
                                                        f.Close()
                                                        Return CType(Member(f, "btnrscript"), Button).Enabled
                                                    End Function)
                                   Dim columns = Values(ex, "select column_name from information_schema.columns where table_schema = '" & SampleDb & "' and table_name = 'cdropt_b' order by ordinal_position")
                                   Exec(ex, "drop table if exists cdropt_a")
                                   Exec(ex, "drop table if exists cdropt_b")
                                   Assert.True(results.Length > 0 And results.All(Function(r) r <> "" And Not r.StartsWith("Error")), String.Join(vbLf, results) & vbLf & text)
                                   Assert.Equal({"id", "name"}, columns)
                                   Assert.False(again, "a new compare still wrote a resync file")
                               End Sub)
        IO.Directory.Delete(dir, True)
    End Sub

    ' --- Compare keeps "only differences" ---

    ''' <summary>Compare Objects of two PostgreSQL schemas, one table the same and one not, with View > only differences ticked: after Compare the option is still ticked and only the differing table's row shows.</summary>
    <Fact>
    Public Sub Compare_keeps_only_differences_ticked_and_applied()
        Dim pg = Connect("AQTPostgres")
        For Each stmt In {"drop schema if exists cdiff_a cascade", "drop schema if exists cdiff_b cascade", "create schema cdiff_a", "create schema cdiff_b",
                         "create table cdiff_a.cdiff_t1 (id int)", "create table cdiff_b.cdiff_t1 (id int)",
                         "create table cdiff_a.cdiff_t2 (id int, name varchar(20))", "create table cdiff_b.cdiff_t2 (id int)"}
            Assert.Equal("", Exec(pg, stmt))
        Next
        Extended("AQTPostgres", Sub(ex)
                                    OnUi(Sub() ex.GetType().GetMethod("menreftv_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
                                    Choose(ex, "cdiff_a", "cdiff_t1")
                                    AdminClick(ex, "Compare Tables")
                                    Dim shown = OnUi(Function()
                                                         Dim c = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                                                         CType(Member(c, "_optcomp_1"), RadioButton).Checked = True
                                                         Dim creator As String() = Member(c, "creator")
                                                         creator(0) = "cdiff_a" : creator(1) = "cdiff_b"
                                                         CType(Member(c, "_txtschema_0"), TextBox).Text = "cdiff_a"
                                                         CType(Member(c, "_txtschema_1"), TextBox).Text = "cdiff_b"
                                                         CType(Member(c, "chkrpts"), CheckBox).Checked = False
                                                         Click(c, "chkdiff_Click")
                                                         Click(c, "comcomp_Click")
                                                         Dim rows = Grid(c, "xgresults").DataRows.Cast(Of Xceed.Grid.DataRow).ToList()
                                                         Dim r = CType(Member(c, "mendiff"), ToolStripMenuItem).Checked & "|" & rows.Where(Function(x) x.Visible).Count() & "/" & rows.Count
                                                         c.Close()
                                                         Return r
                                                     End Function)
                                    Assert.Equal("True|1/2", shown)
                                End Sub)
        Exec(pg, "drop schema if exists cdiff_a cascade")
        Exec(pg, "drop schema if exists cdiff_b cascade")
    End Sub

End Class
