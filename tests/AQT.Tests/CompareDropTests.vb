''' <summary>
''' Compare Objects of two PostgreSQL schemas with DROP ticked (P3, issue 37): postgresql_adm.cfg's
''' table and column objects give the drop table, drop column and alter column statements, which
''' Run Script runs. With the Extended edition's check passed as tests begin behind licence checks.
''' Schemas of their own: p37_*.
''' </summary>
Public Class CompareDropTests
    Inherits AdminHost

    ''' <summary>Compare Objects of p37_a with p37_b, DROP ticked: the script drops the table and the column p37_a lacks and alters the column that differs; Run Script runs it and a new compare finds every table the same.</summary>
    <Fact>
    Public Sub Compare_with_DROP_writes_drop_and_alter_statements_that_Run_Script_runs()
        Dim pg = Connect("AQTPostgres")
        For Each stmt In {"drop schema if exists p37_a cascade", "drop schema if exists p37_b cascade", "create schema p37_a", "create schema p37_b",
                         "create table p37_a.p37_t1 (id int, name varchar(20))", "create table p37_b.p37_t1 (id int, name varchar(20), extra int)",
                         "create table p37_a.p37_t2 (id int, code varchar(10) not null)", "create table p37_b.p37_t2 (id int, code int)", "create table p37_b.p37_t0 (id int)"}
            Assert.Equal("", Exec(pg, stmt))
        Next
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "p37_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Extended("AQTPostgres", Sub(ex)
                                    OnUi(Sub() ex.GetType().GetMethod("menreftv_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
                                    Choose(ex, "p37_a", "p37_t1")
                                    AdminClick(ex, "Compare Tables")
                                    Dim f = OnUi(Function()
                                                     Dim c = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                                                     CType(Member(c, "_optcomp_1"), RadioButton).Checked = True
                                                     Dim creator As String() = Member(c, "creator")
                                                     creator(0) = "p37_a" : creator(1) = "p37_b"
                                                     CType(Member(c, "_txtschema_0"), TextBox).Text = "p37_a"
                                                     CType(Member(c, "_txtschema_1"), TextBox).Text = "p37_b"
                                                     CType(Member(c, "chkrpts"), CheckBox).Checked = False
                                                     CType(Member(c, "optresync3"), RadioButton).Checked = True
                                                     CType(Member(c, "chkresyncD"), CheckBox).Checked = True
                                                     CType(Member(c, "txtresync"), TextBox).Text = script
                                                     CType(Member(c, "cmbresync"), ComboBox).SelectedIndex = 0
                                                     Click(c, "comcomp_Click")
                                                     Return c
                                                 End Function)
                                    Dim stmts = IO.File.ReadAllLines(script).Where(Function(l) l.TrimEnd.EndsWith(";")).ToArray()
                                    Assert.Equal({"alter table p37_b.p37_t1 drop column extra;", "alter table p37_b.p37_t2 alter column code set not null;",
                                                  "alter table p37_b.p37_t2 alter column code type VARCHAR(10) using code::VARCHAR(10);", "drop table p37_b.p37_t0;"}, stmts.OrderBy(Function(x) x))
                                    MdiForm.BeginInvoke(Sub() Click(f, "btnrscript_Click"))
                                    Dim log As AQT.dbalog = Nothing
                                    For i = 1 To 100
                                        Pump(200)
                                        log = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbalog)().FirstOrDefault(Function(x) x.Visible))
                                        If log IsNot Nothing Then Exit For
                                    Next
                                    Dim results = OnUi(Function()
                                                           Click(log, "comrun_Click")
                                                           Dim r = CType(Member(log, "dg"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells(2).Value)).ToArray()
                                                           log.Close()
                                                           Return r
                                                       End Function)
                                    Assert.True(results.Length = 4 And results.All(Function(r) r <> "" And Not r.StartsWith("Error")), String.Join(vbLf, results))
                                    Dim again = OnUi(Function()
                                                         Click(f, "comcomp_Click")
                                                         f.Close()
                                                         Return f.ToolStripStatusLabel1.Text
                                                     End Function)
                                    Assert.StartsWith("2 objects compared. same=2 diff=0 not in other schema=0.", again)
                                End Sub)
        Exec(pg, "drop schema if exists p37_a cascade")
        Exec(pg, "drop schema if exists p37_b cascade")
        IO.Directory.Delete(dir, True)
    End Sub

End Class
