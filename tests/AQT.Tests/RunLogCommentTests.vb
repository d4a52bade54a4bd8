''' <summary>
''' The run log (dbalog) treats comment lines as the SQL window does, under the program's option
''' to remove comments: a script of two statements under Generate DDL's title blocks of dashes,
''' run from the SQL window (A6), runs both; Compare Objects' resync file under its title block
''' of dashes runs through Run Script (P3). MariaDB takes "--" as a comment only when a space
''' follows. Tables of their own: q42_*.
''' </summary>
Public Class RunLogCommentTests
    Inherits AdminHost

    ''' <summary>Generate DDL's text for two tables, run from the SQL window: the log runs both creates and both tables are made.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub DDL_of_two_tables_with_dashed_titles_runs_from_the_SQL_window(dsn As String)
        Dim ex = Connect(dsn)
        Dim dashes = New String("-"c, 50)
        Dim script = ""
        For Each t In {"q42_ddl1", "q42_ddl2"}
            Assert.Equal("", Exec(ex, "drop table if exists " & t))
            script &= dashes & vbCrLf & "-- Create Table " & t & vbCrLf & dashes & vbCrLf & "--drop table " & t & ";" & vbCrLf & "create table " & t & " (id int, name varchar(20));" & vbCrLf
        Next
        Dim log = OnUi(Function()
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           w.ec.Text = script
                           w.menrunquery.PerformClick()
                           Dim f = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                           Click(f, "comrun_Click")
                           Dim rows = CType(Member(f, "dg"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
                           f.Close()
                           w.Close()
                           Return rows
                       End Function)
        Assert.Equal(2, log.Length)
        Assert.All(log, Sub(r) Assert.DoesNotContain("Error", r))
        Assert.Equal({"q42_ddl1", "q42_ddl2"}, Values(ex, "select table_name from information_schema.tables where table_schema = '" & Schema(dsn) & "' and table_name like 'q42_ddl%' order by table_name"))
        For Each t In {"q42_ddl1", "q42_ddl2"}
            Exec(ex, "drop table if exists " & t)
        Next
    End Sub

    ''' <summary>Compare Objects of the MariaDB table q42_a with q42_b, DROP ticked: Run Script runs the resync file under its title block of dashes, and a new compare finds the tables the same.</summary>
    <Fact>
    Public Sub Compare_resync_with_DROP_runs_through_Run_Script_on_MariaDB()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "q42_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Extended("AQTMariaDB", Sub(ex)
                                   For Each stmt In {"drop table if exists q42_a", "drop table if exists q42_b", "create table q42_a (id int, name varchar(20))", "create table q42_b (id int, name varchar(20), extra int)"}
                                       Assert.Equal("", Exec(ex, stmt))
                                   Next
                                   Choose(ex, SampleDb, "q42_a")
                                   AdminClick(ex, "Compare Tables")
                                   Dim f = OnUi(Function()
                                                    Dim c = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                                                    Dim creator As String() = Member(c, "creator"), tname As String() = Member(c, "Tname")
                                                    creator(1) = SampleDb : tname(1) = "q42_b"
                                                    CType(Member(c, "_txtobj_1"), TextBox).Text = SampleDb & ".q42_b"
                                                    CType(Member(c, "_txtschema_1"), TextBox).Text = SampleDb
                                                    CType(Member(c, "chkrpts"), CheckBox).Checked = False
                                                    CType(Member(c, "optresync3"), RadioButton).Checked = True
                                                    CType(Member(c, "chkresyncD"), CheckBox).Checked = True
                                                    CType(Member(c, "txtresync"), TextBox).Text = script
                                                    CType(Member(c, "cmbresync"), ComboBox).SelectedIndex = 0
                                                    Click(c, "comcomp_Click")
                                                    Return c
                                                End Function)
                                   Dim text = IO.File.ReadAllText(script)
                                   Assert.Contains(New String("-"c, 50), text)
                                   MdiForm.BeginInvoke(Sub() Click(f, "btnrscript_Click"))
                                   Dim log = WaitForDialog(Of AQT.dbalog)()
                                   Dim results = OnUi(Function()
                                                          Click(log, "comrun_Click")
                                                          Dim r = CType(Member(log, "dg"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells(2).Value)).ToArray()
                                                          log.Close()
                                                          Return r
                                                      End Function)
                                   Dim again = OnUi(Function()
                                                        Click(f, "comcomp_Click")
                                                        f.Close()
                                                        Return CType(Member(f, "btnrscript"), Button).Enabled
                                                    End Function)
                                   Dim columns = Values(ex, "select column_name from information_schema.columns where table_schema = '" & SampleDb & "' and table_name = 'q42_b' order by ordinal_position")
                                   Exec(ex, "drop table if exists q42_a")
                                   Exec(ex, "drop table if exists q42_b")
                                   Assert.True(results.Length > 0 And results.All(Function(r) r <> "" And Not r.StartsWith("Error")), String.Join(vbLf, results) & vbLf & text)
                                   Assert.Equal({"id", "name"}, columns)
                                   Assert.False(again, "a new compare still wrote a resync file")
                               End Sub)
        IO.Directory.Delete(dir, True)
    End Sub

End Class
