''' <summary>
''' The Load window's Error Handling tab: on the Duplicate Row Errors and Other Errors
''' lines, Continue / Stop after is one choice and Commit / Rollback another. A fresh window shows
''' the default choices (Continue on duplicates), Stop after 3 with Rollback can be set on both
''' lines together, and the choices are kept when the window is opened again.
''' </summary>
Public Class LoadErrorChoiceTests
    Inherits AdminHost

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Error_choices_are_two_choices_and_kept(dsn As String)
        Dim ex = Connect(dsn)
        Sql(ex, "DROP TABLE IF EXISTS lech_t", "CREATE TABLE lech_t (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lech_" & dsn & ".csv")
        IO.File.WriteAllText(file, "id,name" & vbLf & "1,a" & vbLf & "2,b" & vbLf)
        ' the load options as the program's start-up makes them (no load done yet)
        OnUi(Sub() AQT.ModLoad.load_options = New AQT.AQTLoadOptions(False))
        Dim fresh = "", chosen = ""
        Dim status = LoadFile(ex, Schema(dsn), "lech_t", file, Sub(f)
                                                                  fresh = Shown(f)
                                                                  f._optdupstop_1.Checked = True : f.txtdup.Text = "3" : f._optdup_1.Checked = True
                                                                  f._optotherstop_1.Checked = True : f.txterr.Text = "3" : f._optother_1.Checked = True
                                                                  chosen = Shown(f)
                                                              End Sub)
        IO.File.Delete(file)
        Assert.StartsWith("Loaded OK=2", status)
        Assert.Equal("Continue 20 Commit / Stop after 20 Commit", fresh)
        Assert.Equal("Stop after 3 Rollback / Stop after 3 Rollback", chosen)
        Dim again = OnUi(Function()
                             GetType(AQT.dbatab).GetMethod("load_data", Priv, Nothing, {GetType(String), GetType(String), GetType(String)}, Nothing).Invoke(ex, {"T", Schema(dsn), "lech_t"})
                             Dim f = AQT.My.MyProject.Forms.dbaload
                             Application.DoEvents()
                             Dim s = Shown(f)
                             f.Close()
                             Return s
                         End Function)
        Assert.Equal("Stop after 3 Rollback / Stop after 3 Rollback", again)
    End Sub

    ' A new Load window clears Create new table (the last load created its table): box and option agree.
    <Fact>
    Public Sub Create_new_table_is_cleared_on_a_new_window()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP TABLE IF EXISTS lnewtab_t", "CREATE TABLE lnewtab_t (id INTEGER)")
        OnUi(Sub() AQT.ModLoad.load_options.create_table = True)
        Dim shown = OnUi(Function()
                             GetType(AQT.dbatab).GetMethod("load_data", Priv, Nothing, {GetType(String), GetType(String), GetType(String)}, Nothing).Invoke(ex, {"T", SampleDb, "lnewtab_t"})
                             Dim f = AQT.My.MyProject.Forms.dbaload
                             Application.DoEvents()
                             Dim s = f.chkcreate.Checked & "/" & AQT.ModLoad.load_options.create_table
                             f.Close()
                             Return s
                         End Function)
        Assert.Equal("False/False", shown)
    End Sub

    ' Mapping tab, Insert on the second source row: the new row lands above it and takes its order.
    <Fact>
    Public Sub Insert_puts_the_new_mapping_row_above_the_current_row()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP TABLE IF EXISTS lmapins_t", "CREATE TABLE lmapins_t (id INTEGER, name VARCHAR(20), city VARCHAR(20))")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "lmapins_t.csv")
        IO.File.WriteAllText(file, "id,name,city" & vbLf & "1,ann,rome" & vbLf)
        Dim rows = OnUi(Function()
                            GetType(AQT.dbatab).GetMethod("load_data", Priv, Nothing, {GetType(String), GetType(String), GetType(String)}, Nothing).Invoke(ex, {"T", SampleDb, "lmapins_t"})
                            Dim f = AQT.My.MyProject.Forms.dbaload
                            Application.DoEvents()
                            f.tvsource.SelectedNode = f.tvsource.Nodes.Find("F", True)(0)
                            f._cmbfile_0.Text = file
                            f.chkrowflag.Checked = True
                            f.ss.SelectedTab = f._ss_TabPage1
                            Application.DoEvents()
                            Grid(f, "xgSource").CurrentRow = Grid(f, "xgSource").DataRows(1)
                            f._comabove_0.PerformClick()
                            Dim r = GridRows(Grid(f, "xgSource")).Select(Function(x) x.Split("|"c)(0) & ":" & x.Split("|"c)(4)).ToArray()
                            f.Close()
                            Return r
                        End Function)
        IO.File.Delete(file)
        Assert.Equal({"id:0", ":1", "name:2", "city:3"}, rows)
    End Sub

    ''' <summary>The checked buttons and the count on each line of the Error Handling tab.</summary>
    Private Shared Function Shown(f As AQT.dbaload) As String
        Dim checkedText = Function(bs As RadioButton()) String.Join("+", bs.Where(Function(b) b.Checked).Select(Function(b) b.Text))
        Return checkedText({f._optdupstop_0, f._optdupstop_1}) & " " & f.txtdup.Text & " " & checkedText({f._optdup_0, f._optdup_1}) & " / " &
               checkedText({f._optotherstop_0, f._optotherstop_1}) & " " & f.txterr.Text & " " & checkedText({f._optother_0, f._optother_1})
    End Function

End Class
