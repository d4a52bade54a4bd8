''' <summary>
''' The run log (dbalog) treats comment lines as the SQL window does, under the program's option
''' to remove comments: a script of two statements under Generate DDL's title blocks of dashes,
''' run from the SQL window, runs both (Compare Objects' Run Script: CompareDropTests). MariaDB
''' takes "--" as a comment only when a space follows. Tables of their own: rlc_*.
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
        For Each t In {"rlc_ddl1", "rlc_ddl2"}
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
        Assert.Equal({"rlc_ddl1", "rlc_ddl2"}, Values(ex, "select table_name from information_schema.tables where table_schema = '" & Schema(dsn) & "' and table_name like 'rlc_ddl%' order by table_name"))
        For Each t In {"rlc_ddl1", "rlc_ddl2"}
            Exec(ex, "drop table if exists " & t)
        Next
    End Sub

End Class
