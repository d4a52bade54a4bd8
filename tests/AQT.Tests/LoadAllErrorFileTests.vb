''' <summary>
''' Load all Tables in Schema's options grid: "Write Error rows to" shows and keeps the
''' error file, "Write Duplicate Rows to" the duplicates file. lall_e1 holds (1,'orig'); the file
''' lall_e1.csv (no heading line) has a duplicate (1,a), a bad row (x,b) and a good one (2,c).
''' </summary>
Public Class LoadAllErrorFileTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Error_rows_row_sets_the_error_file(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Sql(ex, "DROP TABLE IF EXISTS " & sch & ".lall_e1", "CREATE TABLE " & sch & ".lall_e1 (id INT PRIMARY KEY, name VARCHAR(20))", "INSERT INTO " & sch & ".lall_e1 VALUES (1, 'orig')")
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "lall_" & dsn)
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "lall_e1.csv"), "1,a" & vbLf & "x,b" & vbLf & "2,c" & vbLf)
        ' the load options as a fresh install has them (other tests change them)
        OnUi(Sub()
                 AQT.ModLoad.load_options = New AQT.AQTLoadOptions(False)
                 AQT.ModLoad.load_options_mult = Nothing
                 AQT.Module2.Save_Setting("Settings", "loadoptM", "")
             End Sub)
        Dim paths = Function(f As AQT.dbaloadM) OnUi(Function() {CStr(OptionCell(f, "Write Error rows to").Value), CStr(OptionCell(f, "Write Duplicate Rows to").Value)})
        Dim w = OpenLoadAll(ex, sch, "lall_e1", dir, "lall_e1")
        Dim fresh = paths(w)
        Dim dups = fresh(1).Replace("<tname>", "lall_e1").Replace("\", "/")
        If IO.File.Exists(dups) Then IO.File.Delete(dups)
        Dim typed = dir & "/my_errors_<tname>.csv"
        OnUi(Sub()
                 OptionCell(w, "Delete table contents before loading?").Value = "False"
                 OptionCell(w, "Continue after duplicate row errors?").Value = "True"
                 OptionCell(w, "Continue after errors?").Value = "True"
                 OptionCell(w, "Write Error rows to").Value = typed
             End Sub)
        Pump()
        OnUi(Sub() w.btnload.PerformClick())
        Pump()
        OnUi(Sub() w.Close())
        Dim errors = IO.Path.Combine(dir, "my_errors_lall_e1.csv")
        Dim errorText = If(IO.File.Exists(errors), IO.File.ReadAllText(errors), "(none)")
        Dim dupText = If(IO.File.Exists(dups), IO.File.ReadAllText(dups), "(none)")
        w = OpenLoadAll(ex, sch, "lall_e1", dir, "lall_e1")
        Dim again = paths(w)
        OnUi(Sub() w.Close())
        Assert.Matches("load_errors_<tname>\.csv$", fresh(0))
        Assert.Matches("load_dups_<tname>\.csv$", fresh(1))
        Assert.Equal({"1|orig", "2|c"}, Values(ex, "SELECT id, name FROM " & sch & ".lall_e1 ORDER BY id").ToArray)
        Assert.Contains("x,b", errorText)
        Assert.Contains("1,a", dupText)
        Assert.Equal({typed, fresh(1)}, again)
    End Sub

End Class
