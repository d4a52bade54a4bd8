''' <summary>
''' The table and column objects of postgresql_adm.cfg (issue 37): the column types the form shows
''' are the driver's (INT4, VARCHAR, NUMERIC), so a type picked in a row clears a length or scale
''' it can't take; tables and columns have drop SQL and the column cells alter SQL. Generate DDL
''' with its commented-out drop (A6), Alter adding a column and changing an existing one (A1),
''' Compare Objects with DROP ticked and Run Script (P3). With the Extended edition's check passed
''' as tests begin behind licence checks. Tables and schemas of their own: p37_*.
''' </summary>
Public Class AdminPgDdlTests
    Inherits AdminHost

    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>The columns as information_schema.columns tells them: name, type, length, precision, scale, nullable, default.</summary>
    Private Shared Function Columns(ex As AQT.dbatab, sch As String, table As String) As List(Of String)
        Return Values(ex, "select column_name, data_type, character_maximum_length, numeric_precision, numeric_scale, is_nullable, column_default from information_schema.columns where table_schema = '" & sch & "' and table_name = '" & table & "' order by ordinal_position")
    End Function

    ''' <summary>Edits one cell of row as a user does: enters it, types value (or picks it from the cell's list), and leaves it.</summary>
    Private Shared Sub EditCell(g As Xceed.Grid.GridControl, row As Xceed.Grid.CellRow, title As String, value As String)
        Dim cell = row.Cells(g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = title).Index)
        cell.EnterEdit()
        Dim list = TryCast(cell.CellEditorControl, Xceed.Editors.WinComboBox)
        If list IsNot Nothing Then
            list.SelectedIndex = Enumerable.Range(0, list.Items.Count).First(Function(i) list.Items(i).ToString = value)
        Else
            cell.CellEditorControl.Text = value
        End If
        cell.LeaveEdit(True)
    End Sub

    ''' <summary>Generate DDL with its drop option as it opens: the DDL holds the commented-out drop and, run under another name, makes the same columns.</summary>
    <Fact>
    Public Sub DDL_holds_the_commented_drop_and_makes_the_same_columns()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.p37_ddl")
                                    Exec(ex, "drop table if exists public.p37_copy")
                                    Assert.Equal("", Exec(ex, "create table public.p37_ddl (id int primary key, label varchar(20) not null, amount decimal(9,2) default 0, note text, day date)"))
                                    Choose(ex, "public", "p37_ddl")
                                    AdminClick(ex, "Generate DDL")
                                    Dim f = OnUi(Function()
                                                     Dim d = Application.OpenForms.OfType(Of AQT.admddl)().Last()
                                                     Assert.True(CType(Member(d, "chkdrop"), CheckBox).Checked)
                                                     CType(Member(d, "_optsend_0"), RadioButton).Checked = True
                                                     For Each r As Xceed.Grid.DataRow In CType(Member(d, "xg"), Xceed.Grid.GridControl).DataRows
                                                         r.Cells(0).Value = CStr(r.Cells(1).Value) = "p37_ddl"
                                                     Next
                                                     Return d
                                                 End Function)
                                    MdiForm.BeginInvoke(Sub() Click(f, "comgen_Click"))
                                    Dim text As String = Nothing
                                    For i = 1 To 100
                                        Pump(200)
                                        text = OnUi(Function()
                                                        Dim m = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(x) x.Visible)
                                                        If m Is Nothing Then Return Nothing
                                                        Dim t = m.txtmsg.Text
                                                        m.Close()
                                                        f.Close()
                                                        Return t
                                                    End Function)
                                        If text IsNot Nothing Then Exit For
                                    Next
                                    Assert.Contains("--drop table public.p37_ddl", text)
                                    Dim start = text.IndexOf("create table public.p37_ddl (")
                                    Assert.True(start >= 0, text)
                                    Dim ddl = text.Substring(start, text.IndexOf(");", start) + 1 - start)
                                    Assert.Equal("", Exec(ex, ddl.Replace(".p37_ddl (", ".p37_copy (")))
                                    Assert.Equal(Columns(ex, "public", "p37_ddl"), Columns(ex, "public", "p37_copy"))
                                End Sub)
    End Sub

    ''' <summary>Alter Table: a new row below numeric(9,2) with INT4 picked adds an integer column; an existing column's Nulls and type changed are altered.</summary>
    <Fact>
    Public Sub Alter_adds_an_int_column_below_a_numeric_row_and_changes_a_columns_nulls_and_type()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.p37_alt")
                                    Assert.Equal("", Exec(ex, "create table public.p37_alt (id int primary key, code varchar(20) not null, amount numeric(9,2), note text)"))
                                    Choose(ex, "public", "p37_alt")
                                    Dim before = Messages.Count
                                    AdminClick(ex, "Alter Table")
                                    Dim added = OnUi(Function()
                                                         Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                         Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                                         Dim ins As Xceed.Grid.InsertionRow = Member(t, "InsertionRow1")
                                                         EditCell(g, ins, "Name", "qty")
                                                         EditCell(g, ins, "Type", "INT4")
                                                         Dim cells = String.Join("|", ins.Cells.Cast(Of Xceed.Grid.Cell).Take(4).Select(Function(c) CStr(c.Value)))
                                                         ins.EndEdit()
                                                         Dim code = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "code")
                                                         EditCell(g, code, "Nulls", "Y")
                                                         EditCell(g, code, "Type", "TEXT")
                                                         Click(t, "comrun_Click")
                                                         Return cells
                                                     End Function)
                                    Assert.Equal("qty|INT4||", added)
                                    For i = 1 To 50
                                        If Columns(ex, "public", "p37_alt").Count = 5 AndAlso Columns(ex, "public", "p37_alt")(1).Contains("|YES|") Then Exit For
                                        Pump(200)
                                    Next
                                    OnUi(Sub()
                                             For Each l In Application.OpenForms.OfType(Of AQT.dbalog)().ToList() : l.Close() : Next
                                             Application.OpenForms.OfType(Of AQT.admtab)().Last().Close()
                                         End Sub)
                                    Assert.Equal("", String.Join(" / ", Messages.Skip(before)))
                                    Dim cols = Columns(ex, "public", "p37_alt")
                                    Assert.Equal("code|text||||YES|", cols(1))
                                    Assert.Equal("qty|integer||32|0|YES|", cols(4))
                                End Sub)
    End Sub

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
