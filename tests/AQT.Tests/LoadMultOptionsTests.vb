''' <summary>
''' LOADMULT's load options: a --aqt loadmult line run in an SQL window takes more than
''' one option in loadoptions=(...), and the line that Load all Tables in Schema's View Load Script
''' shows runs as written. lmult_l1 holds (1,'orig') and lmult_l2 is empty; the files lmult_l1.csv
''' (1,a 2,b 3,c) and lmult_l2.csv (1,x 2,y) have no heading line.
''' </summary>
Public Class LoadMultOptionsTests
    Inherits AdminHost

    ''' <summary>The tables made again and the files written to a folder of their own; the folder.</summary>
    Private Shared Function Setup(ex As AQT.dbatab, dsn As String) As String
        Dim sch = Schema(dsn)
        Sql(ex, "DROP TABLE IF EXISTS " & sch & ".lmult_l1", "DROP TABLE IF EXISTS " & sch & ".lmult_l2",
            "CREATE TABLE " & sch & ".lmult_l1 (id INT PRIMARY KEY, name VARCHAR(20))", "CREATE TABLE " & sch & ".lmult_l2 (id INT PRIMARY KEY, name VARCHAR(20))",
            "INSERT INTO " & sch & ".lmult_l1 VALUES (1, 'orig')")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "lmult_" & dsn)
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "lmult_l1.csv"), "1,a" & vbLf & "2,b" & vbLf & "3,c" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(dir, "lmult_l2.csv"), "1,x" & vbLf & "2,y" & vbLf)
        Return dir
    End Function

    ''' <summary>Runs line in an SQL window opened from the explorer, as Run SQL does, and checks the window's status, both tables and the load report.</summary>
    Private Shared Sub RunAndCheck(ex As AQT.dbatab, dsn As String, line As String)
        Dim status = OnUi(Function()
                              Click(ex, "mensql_Click")
                              Dim w = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                              w.ec.Text = line
                              w.menrunquery.PerformClick()
                              Dim s = w.statsql.Text
                              w.Close()
                              Return s
                          End Function)
        Pump()
        Assert.DoesNotContain("Unknown parameter", status)
        Assert.Equal({"1|orig", "2|b", "3|c"}, Values(ex, "SELECT id, name FROM " & Schema(dsn) & ".lmult_l1 ORDER BY id").ToArray)
        Assert.Equal({"1|x", "2|y"}, Values(ex, "SELECT id, name FROM " & Schema(dsn) & ".lmult_l2 ORDER BY id").ToArray)
        Dim report = IO.File.ReadAllText(OnUi(Function() AQT.Module1.opt.defdir.value).Replace("\", "/") & "/load/loadmult.txt")
        Assert.Matches("lmult_l1 from file .*\r?\nLoaded OK=2\. Dups rejected=1\.", report)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Loadmult_line_takes_two_load_options(dsn As String)
        Dim ex = Connect(dsn)
        Dim dir = Setup(ex, dsn)
        RunAndCheck(ex, dsn, "--aqt loadmult,dbs=" & dsn & ",schema=" & Schema(dsn) & ",source_type=F,dir=" & dir & "/,filetype=csv,colnames=no,filter=lmult_l,loadoptions=(del=n,dupcont=y)")
    End Sub

    ''' <summary>Load all Tables in Schema from the explorer: no source schema, files from the folder with no heading line, the two tables ticked, the contents kept; View Load Script's line, run in an SQL window.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub View_Load_Script_line_runs_as_written(dsn As String)
        Dim ex = Connect(dsn)
        Dim dir = Setup(ex, dsn)
        Dim f = OpenLoadAll(ex, Schema(dsn), "lmult_l1", dir, "lmult_l")
        OnUi(Sub() OptionCell(f, "Delete table contents before loading?").Value = "False")
        Pump()
        Dim line = ShownText(f, "menviewopt_Click")
        OnUi(Sub() f.Close())
        Assert.StartsWith("--aqt loadmult,", line)
        RunAndCheck(ex, dsn, line)
    End Sub

    ' --- a created table's column type from a file column that mixes numbers and dates ---

    <Fact>
    Public Sub Loadmult_create_mode_makes_a_column_of_numbers_and_dates_character()
        Dim ex = Connect("AQTPostgres")
        Sql(ex, "DROP TABLE IF EXISTS public.lmixed_vals")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "lmixed_vals_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "lmixed_vals.csv"), "v" & vbLf & "1" & vbLf & "2020-01-05" & vbLf)
        Try
            Dim res = ""
            Dim errors = ErrorsOf(Sub() res = OnUi(Function()
                                               Dim db As AQT.AQTDatabase = ex.db, newdb As AQT.AQTDatabase = Nothing
                                               Dim r As String = ""
                                               Return AQT.Module2.interpret_aqtcomm("--aqt loadmult,dbs=" & ex.db.name & ",schema=public,source_type=F,dir=" & dir & ",filetype=csv,filter=lmixed_vals,createmode=yes,showrpt=0", db, newdb, r) & r
                                           End Function))
            Assert.True({"1", "2020-01-05"}.SequenceEqual(Values(ex, "SELECT v FROM public.lmixed_vals ORDER BY v")), res & " / " & String.Join(" / ", errors))
        Finally
            Sql(ex, "DROP TABLE IF EXISTS public.lmixed_vals")
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
