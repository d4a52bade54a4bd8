''' <summary>
''' Admin actions of the catalogue files mariadb_adm.cfg and postgresql_adm.cfg: Authorities' Add to
''' grid > Users and a grant to a chosen user, revoke then grant back without Refresh,
''' the DDL generator for two tables and the toolbar's Alter button adding a column.
''' They run with the Extended edition's check passed as tests begin behind licence checks: the
''' module's regtype is "X" after sign-on, and is given back afterwards. Tables of their own: aact_*.
''' </summary>
Public Class AdminActionsTests
    Inherits AdminHost

    ''' <summary>Sets the Select authority of grantee's row to value, as a user picks it, and runs the form.</summary>
    Private Shared Function SetAndRun(f As AQT.admauth, grantee As String, value As String) As String
        Dim g = Grid(f, "xg")
        Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value) = grantee)
        Assert.True(row IsNot Nothing, "no row " & grantee & " in " & String.Join(",", g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value))))
        g.CurrentRow = row
        g.CurrentColumn = g.Columns(1)
        row.Cells(1).Value = value
        AQT.sysadmin.adm_sql_entries.Clear()
        Click(f, "comrun_Click")
        Return String.Join("; ", AQT.sysadmin.adm_sql_entries.Cast(Of AQT.sysadmin.AQT_adm_sql).Select(Function(e) e.sql & " => " & e.result))
    End Function

    ''' <summary>Add to grid > Users fills the grid with the database's users; Select for a chosen one generates the grant (run on PostgreSQL).</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Authorities_Users_list_fills_and_a_grant_to_a_chosen_user_is_generated(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Dim user = If(dsn = "AQTPostgres", "postgres", "'aqt'@'localhost'")
                          Exec(ex, "drop table if exists " & sch & ".aact_users")
                          Assert.Equal("", Exec(ex, "create table " & sch & ".aact_users (id int)"))
                          Choose(ex, sch, "aact_users")
                          AdminClick(ex, "Table Privileges")
                          Dim ran = OnUi(Function()
                                             Dim f = Application.OpenForms.OfType(Of AQT.admauth)().Last()
                                             Click(f, "_comshow_0_Click")
                                             Return SetAndRun(f, user, "Y")
                                         End Function)
                          OnUi(Sub() Application.OpenForms.OfType(Of AQT.admauth)().Last().Close())
                          Assert.StartsWith("grant select on " & sch & ".aact_users to " & user & " => ", ran)
                          ' The sample database's user aqt holds no GRANT OPTION on MariaDB, so the server refuses the grant there.
                          If dsn = "AQTMariaDB" Then Assert.Contains("GRANT command denied", ran) : Return
                          Assert.Equal({"postgres|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = 'public' and table_name = 'aact_users' and grantee = 'postgres'"))
                      End Sub)
    End Sub

    ''' <summary>After a run the values just run are the grid's new baseline: revoke, then grant back, each generates and runs its statement without a Refresh.</summary>
    <Fact>
    Public Sub Authorities_revoke_then_grant_back_without_Refresh()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.aact_regrant")
                                    Assert.Equal("", Exec(ex, "create table public.aact_regrant (id int)"))
                                    Assert.Equal("", Exec(ex, "grant select on public.aact_regrant to postgres"))
                                    Choose(ex, "public", "aact_regrant")
                                    AdminClick(ex, "Table Privileges")
                                    Dim ran = OnUi(Function()
                                                       Dim f = Application.OpenForms.OfType(Of AQT.admauth)().Last()
                                                       Return {SetAndRun(f, "postgres", "N"), SetAndRun(f, "postgres", "Y")}
                                                   End Function)
                                    OnUi(Sub() Application.OpenForms.OfType(Of AQT.admauth)().Last().Close())
                                    Assert.Equal({"revoke select on public.aact_regrant from postgres => OK", "grant select on public.aact_regrant to postgres => OK"}, ran)
                                    Assert.Equal({"postgres|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = 'public' and table_name = 'aact_regrant' and grantee = 'postgres'"))
                                End Sub)
    End Sub

    ''' <summary>The admin toolbar's DDL button opens the generator, which writes the DDL of two chosen tables to text and to a file.</summary>
    <Theory>
    <InlineData("AQTMariaDB", "id int not null primary key, label varchar(20) null")>
    <InlineData("AQTPostgres", "id INT4 not null primary key, label VARCHAR(20) null")>
    Public Sub DDL_button_generates_the_DDL_of_two_tables_to_text_and_to_a_file(dsn As String, columns As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "aact_ddl_" & dsn & ".sql")
                          IO.File.Delete(file)
                          For Each t In {"aact_ddl1", "aact_ddl2"}
                              Exec(ex, "drop table if exists " & sch & "." & t)
                              Assert.Equal("", Exec(ex, "create table " & sch & "." & t & " (id int not null primary key, label varchar(20))"))
                          Next
                          Choose(ex, sch, "aact_ddl1")
                          AdminClick(ex, "Generate DDL")
                          Dim f = OnUi(Function()
                                           Dim d = Application.OpenForms.OfType(Of AQT.admddl)().Last()
                                           CType(d.GetType().GetProperty("_optsend_0", Priv).GetValue(d), RadioButton).Checked = True
                                           For Each r As Xceed.Grid.DataRow In Grid(d, "xg").DataRows
                                               r.Cells(0).Value = {"aact_ddl1", "aact_ddl2"}.Contains(CStr(r.Cells(1).Value))
                                           Next
                                           Return d
                                       End Function)
                          Dim text = ShownText(f, "comgen_Click")
                          OnUi(Sub()
                                   CType(f.GetType().GetProperty("_optsend_1", Priv).GetValue(f), RadioButton).Checked = True
                                   CType(f.GetType().GetProperty("txtfile", Priv).GetValue(f), TextBox).Text = file
                                   Click(f, "comgen_Click")
                                   f.Close()
                               End Sub)
                          For Each t In {"aact_ddl1", "aact_ddl2"}
                              Dim ddl = "create table " & sch & "." & t & " (" & columns & ");"
                              Assert.Contains(ddl, text)
                              Assert.Contains(ddl, IO.File.ReadAllText(file))
                          Next
                      End Sub)
    End Sub

    ''' <summary>A show-if of several conditions holds only when every one of them holds.</summary>
    <Fact>
    Public Sub ShowIf_of_two_conditions_fails_when_the_second_fails()
        Dim ex = Connect("AQTPostgres")
        Assert.Equal({True, False}, OnUi(Function() {AQT.sysadmin.adm_showif(ex.db, "v:ge:0,v:ge:0", Nothing), AQT.sysadmin.adm_showif(ex.db, "v:ge:0,v:lt:0", Nothing)}))
    End Sub

    ''' <summary>DDL options saved with "include commit" ticked (Options > Save, then Options > Open) come back with it ticked and view formatting left off.</summary>
    <Fact>
    Public Sub DDL_options_saved_with_include_commit_open_with_it_ticked()
        StartProgram()
        Dim back = OnUi(Function()
                            Dim opened As New AQT.ddl_options
                            Assert.Equal("", opened.FromString(New AQT.ddl_options With {.include_commit = True}.To_String(True)))
                            Return {opened.include_commit, opened.format_view_defn}
                        End Function)
        Assert.Equal({True, False}, back)
    End Sub

    ''' <summary>The admin toolbar's Alter button opens the table form in alter mode, where a column typed into the columns grid's insertion row is added to the table by Run.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Alter_button_adds_a_column_to_the_table(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          AlterTable(ex, sch, "aact_alt", "id int not null primary key")
                          OnUi(Sub()
                                   Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                   Dim ins As Xceed.Grid.InsertionRow = t.GetType().GetProperty("InsertionRow1", Priv).GetValue(t)
                                   Assert.True(ins.Visible, "no insertion row in " & t.Text)
                                   ' Typed through each cell's editor and left (as Tab does), then the row ended as Enter does.
                                   For Each c As Xceed.Grid.Column In Grid(t, "xgcol_0").Columns
                                       Dim i = Array.IndexOf({"Name", "Type", "Length", "Nulls", "Key"}, c.Title)
                                       If i < 0 Then Continue For
                                       ins.Cells(c.Index).EnterEdit()
                                       ins.Cells(c.Index).CellEditorControl.Text = {"note", "varchar", "30", "Y", "N"}(i)
                                       ins.Cells(c.Index).LeaveEdit(True)
                                   Next
                                   ins.EndEdit()
                                   Click(t, "comrun_Click")
                                   t.Close()
                               End Sub)
                          Assert.Equal({"id", "note|30"}, Values(ex, "select column_name, character_maximum_length from information_schema.columns where table_schema = '" & sch & "' and table_name = 'aact_alt' order by ordinal_position").Select(Function(v) v.TrimEnd("|"c)))
                      End Sub)
    End Sub

End Class
