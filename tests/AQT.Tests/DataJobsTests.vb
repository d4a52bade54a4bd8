''' <summary>
''' Data jobs against the two real databases, through the program's own windows and routines:
''' comparing the data of two tables (the data-compare window's compare_data), loading a
''' delimited file into a table (the Load window's load_data), and the data window's column
''' list (Column info opens dbacols).
''' </summary>
Public Class DataJobsTests

    ''' <summary>
    ''' These are the flags for reaching the program's private instance members by reflection:
    ''' compare_data, _txttable_1_Leave, the xg0 and xg1 properties, and display_table.
    ''' </summary>
    Private Shared ReadOnly Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>Texts of the program's error dialogs (dbaerr) shown during a test, each closed with OK.</summary>
    Private Shared ReadOnly Errors As New List(Of String)
    ''' <summary>
    ''' The timer is shared by every test in the class. It is created once and keeps running, while
    ''' Errors is emptied at the start of each test.
    ''' </summary>
    Private Shared errorAnswer As Timer

    ''' <summary>Answers the program's error dialog, which ProgramHost leaves open, keeping its text.</summary>
    Private Shared Sub WatchErrors()
        ' The program is started before the timer is set up. Errors is cleared on each call, so a
        ' test sees only the dialogs raised during its own run.
        StartProgram()
        OnUi(Sub()
                 Errors.Clear()
                 ' The handler is added only on the first call; later calls would otherwise stack
                 ' extra handlers on the same timer.
                 If errorAnswer IsNot Nothing Then Exit Sub
                 errorAnswer = New Timer With {.Interval = 250}
                 AddHandler errorAnswer.Tick, Sub()
                                                  ' Every 250 ms, each visible error dialog has its
                                                  ' text kept and is closed with OK. ToList copies the
                                                  ' forms first, so dialogs closing do not change the
                                                  ' collection being walked.
                                                  For Each f In Application.OpenForms.OfType(Of AQT.dbaerr).Where(Function(x) x.Visible).ToList()
                                                      Errors.Add(f.lbltext.Text)
                                                      f.comok.PerformClick()
                                                  Next
                                              End Sub
                 errorAnswer.Start()
             End Sub)
    End Sub

    ''' <summary>Runs sql on the program's connection db, with its values as parameters.</summary>
    Private Shared Sub Exec(db As AQT.AQTDatabase, sql As String, ParamArray values() As String)
        OnUi(Sub()
                 Dim q As aqtdbinterface.aqtquery = db.dbobj.CreateQuery(-1)
                 Dim severe As Boolean
                 Assert.Equal(0, q.Prepare(sql))
                 For Each v In values
                     ' One parameter with the same fixed settings is added per value, matching the
                     ' "?" placeholders in sql.
                     q.AddParm("p", 12, 20, 0, True, 1)
                 Next
                 ' SetParms is called only when values were given, so plain statements such as
                 ' CREATE run without binding.
                 If values.Length > 0 Then q.SetParms(values)
                 Dim rc As Short = q.Execute(severe)
                 ' The query is closed before the check, so a failing assert does not leave it
                 ' open.
                 q.CloseQuery("test")
                 ' Return codes 0 and 1 pass. Statements starting with "DROP" pass whatever they
                 ' return, which lets MakeTable drop a table that is not there.
                 Assert.True(rc = 0 Or rc = 1 Or sql.StartsWith("DROP"), sql & ": " & q.GetError)
             End Sub)
    End Sub

    ''' <summary>The rows of a query, each as its values joined with "|".</summary>
    Private Shared Function Rows(db As AQT.AQTDatabase, sql As String) As List(Of String)
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            ' Nulls become empty strings and trailing "|" characters are trimmed.
                            ' So a row 1, null reads "1", not "1|".
                            r.Add(String.Join("|", vals.Skip(1).Take(vals.Length - 1).Select(Function(v) If(v, "")).ToArray).TrimEnd("|"c))
                        Loop
                        q.CloseQuery("test")
                        Return r
                    End Function)
    End Function

    ''' <summary>A new table (id primary key, name) with the given rows "id=name".</summary>
    Private Shared Sub MakeTable(db As AQT.AQTDatabase, table As String, ParamArray data() As String)
        ' The table is dropped and created again, so each run starts from the given rows only.
        Exec(db, "DROP TABLE IF EXISTS " & table)
        Exec(db, "CREATE TABLE " & table & " (id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))")
        For Each d In data
            ' Each entry is split at "=": "2=deux" inserts id "2" and name "deux". For "a=b=c",
            ' only "b" is taken as the name.
            Exec(db, "INSERT INTO " & table & " (id, name) VALUES (?, ?)", d.Split("="c)(0), d.Split("="c)(1))
        Next
    End Sub

    Private Shared Function Schema(dsn As String) As String
        ' MariaDB uses SampleDb as its schema, and every other DSN uses "public".
        Return If(dsn = "AQTMariaDB", SampleDb, "public")
    End Function

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Data_compare_window_finds_changed_missing_and_extra_rows(dsn As String)
        WatchErrors()
        Dim tab = Connect(dsn)
        Dim db As AQT.AQTDatabase = tab.db
        ' Against tdata_comp2, row 1 matches, row 2 differs (two against deux), row 3 is only in
        ' table 1 and row 4 is only in table 2, so each count must be 1.
        MakeTable(db, "tdata_comp1", "1=one", "2=two", "3=three")
        MakeTable(db, "tdata_comp2", "1=one", "2=deux", "4=four")
        Dim result = OnUi(Function()
                              ' a compare of its own: none of the options an earlier compare left
                              AQT.ModComp.datacomp_options = New AQT.datacomp_options_type(False)
                              ' Tools > Compare Data on table 1, as the explorer opens it
                              GetType(AQT.dbatab).GetMethod("compare_data", Priv).Invoke(tab, {Schema(dsn), "tdata_comp1"})
                              ' The window opened by compare_data is the project's default
                              ' dbadatacomp instance, which the test reads from My.Forms.
                              Dim f = AQT.My.MyProject.Forms.dbadatacomp
                              ' DoEvents lets the new window handle its pending messages before
                              ' its controls are set.
                              Application.DoEvents()
                              ' the user names the compare-to table and leaves the box
                              f._txttable_1.Text = AQT.Module1.get_tabname(db, Schema(dsn), "tdata_comp2", True, "", False, False, "")
                              ' Setting Text does not fire Leave, so the private handler is
                              ' invoked directly to make the window take in the second table.
                              GetType(AQT.dbadatacomp).GetMethod("_txttable_1_Leave", Priv).Invoke(f, {f, EventArgs.Empty})
                              f.comcomp.PerformClick()
                              Dim co = AQT.ModComp.datacomp_options
                              ' The result grids are private properties, read by reflection. The
                              ' first grid's id and name are in cells 1 and 2, the second grid's
                              ' in cells 0 and 1.
                              Dim xg0 = CType(GetType(AQT.dbadatacomp).GetProperty("xg0", Priv).GetValue(f), Xceed.Grid.GridControl)
                              Dim xg1 = CType(GetType(AQT.dbadatacomp).GetProperty("xg1", Priv).GetValue(f), Xceed.Grid.GridControl)
                              Return New With {.Status = f.ToolStripStatusLabel1.Text, .Ok = co.rows_compared_ok, .Diff = co.rows_different,
                                               .Only1 = co.rows_in_tab1_not_in_tab2, .Only2 = co.rows_in_tab2_not_in_tab1,
                                               .Grid1 = xg0.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).ToList(),
                                               .Grid2 = xg1.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(1).Value)).ToList()}
                          End Function)
        ' The window is closed outside the measured block, so it goes away before any assert can
        ' fail.
        OnUi(Sub() AQT.My.MyProject.Forms.dbadatacomp.Close())
        ' Errors are joined into one string, so a failure shows the dialog texts instead of a bare
        ' count.
        Assert.Equal("", String.Join(vbLf, Errors))
        Assert.StartsWith("Compare complete", result.Status)
        Assert.Equal(1, result.Ok)
        Assert.Equal(1, result.Diff)
        Assert.Equal(1, result.Only1)
        Assert.Equal(1, result.Only2)
        Assert.Contains("2|two", result.Grid1)
        Assert.Contains("2|deux", result.Grid2)
        Assert.Contains("3|three", result.Grid1)
        Assert.Contains("4|four", result.Grid2)
    End Sub

    <Fact>
    Public Sub Data_compare_window_with_an_empty_two_pass_delay_compares_without_an_error()
        WatchErrors()
        Dim tab = Connect("AQTMariaDB")
        Dim db As AQT.AQTDatabase = tab.db
        MakeTable(db, "dcdelay_comp1", "1=one", "2=two")
        MakeTable(db, "dcdelay_comp2", "1=one", "2=deux")
        Dim result = OnUi(Function()
                              AQT.ModComp.datacomp_options = New AQT.datacomp_options_type(False)
                              ' Table 2 differs from table 1 only in row 2, so one differing row
                              ' is expected.
                              GetType(AQT.dbatab).GetMethod("compare_data", Priv).Invoke(tab, {SampleDb, "dcdelay_comp1"})
                              Dim f = AQT.My.MyProject.Forms.dbadatacomp
                              Application.DoEvents()
                              f._txttable_1.Text = AQT.Module1.get_tabname(db, SampleDb, "dcdelay_comp2", True, "", False, False, "")
                              GetType(AQT.dbadatacomp).GetMethod("_txttable_1_Leave", Priv).Invoke(f, {f, EventArgs.Empty})
                              ' the user clears the two-pass delay box
                              f.txttwopassd.Text = ""
                              f.comcomp.PerformClick()
                              ' The status text and rows_different are joined with "|", so both
                              ' asserts work on one string.
                              Return f.ToolStripStatusLabel1.Text & "|" & AQT.ModComp.datacomp_options.rows_different
                          End Function)
        ' Pump is called before checking Errors, so a dialog raised after the click still reaches
        ' the Errors list.
        Pump()
        OnUi(Sub() AQT.My.MyProject.Forms.dbadatacomp.Close())
        Assert.Equal("", String.Join(vbLf, Errors))
        Assert.StartsWith("Compare complete", result)
        ' "|1" at the end confirms that the one differing row was still found with the delay box
        ' empty.
        Assert.EndsWith("|1", result)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Load_puts_a_delimited_file_into_a_table(dsn As String)
        WatchErrors()
        Dim tab = Connect(dsn)
        Dim db As AQT.AQTDatabase = tab.db
        ' With no data, MakeTable leaves the table empty, so only the loaded rows are read back.
        MakeTable(db, "tdata_load")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "tdata_load_" & dsn & ".csv")
        ' There is a header line, CRLF line ends, and a quoted field containing a comma, which
        ' must load as the single value "two, too".
        IO.File.WriteAllText(file, "id,name" & vbCrLf & "1,one" & vbCrLf & "2,""two, too""" & vbCrLf & "3,three" & vbCrLf)
        Dim msg = AdminHost.LoadFile(tab, Schema(dsn), "tdata_load", file)
        ' The file is deleted before the asserts, so a failed assert does not leave it in the temp
        ' folder.
        IO.File.Delete(file)
        Assert.Equal("", String.Join(vbLf, Errors))
        ' Three data lines are loaded, which means the header line is not counted.
        Assert.StartsWith("Loaded OK=3", msg)
        Assert.Equal({"1|one", "2|two, too", "3|three"}, Rows(db, "SELECT id, name FROM tdata_load ORDER BY id").ToArray)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Column_info_of_the_data_window_lists_the_columns(dsn As String)
        WatchErrors()
        Dim tab = Connect(dsn)
        MakeTable(tab.db, "tdata_cols", "1=one")
        Dim shown As New List(Of String)
        OnUi(Sub()
                 ' Table > Display Table, as the explorer runs it
                 Dim before = Application.OpenForms.OfType(Of AQT.dbadata).ToList()
                 GetType(AQT.dbatab).GetMethod("display_table", Priv).Invoke(tab, {"T", "", Schema(dsn), "tdata_cols", "", "", "T"})
                 Application.DoEvents()
                 ' Comparing the open forms with the list taken before display_table finds the one
                 ' new data window. Single fails if none or several appeared.
                 Dim data = Application.OpenForms.OfType(Of AQT.dbadata).Except(before).Single()
                 ' Column info is a modal dialog: read it and close it as the user does
                 Dim answer As New Timer With {.Interval = 200}
                 ' The handler waits until the column dialog is visible, then stops, so it reads
                 ' the dialog once. It takes the first cell of each row and closes the dialog with
                 ' OK.
                 AddHandler answer.Tick, Sub()
                                             Dim cols = Application.OpenForms.OfType(Of AQT.dbacols).FirstOrDefault()
                                             If cols Is Nothing OrElse Not cols.Visible Then Exit Sub
                                             answer.Stop()
                                             For Each r As Xceed.Grid.DataRow In cols.xgCols.DataRows
                                                 shown.Add(CStr(r.Cells(0).Value))
                                             Next
                                             cols.Button1btnok.PerformClick()
                                         End Sub
                 ' The timer starts before the click because PerformClick on a modal dialog
                 ' returns only after the dialog is closed. The timer still ticks inside the
                 ' dialog's own message loop.
                 answer.Start()
                 data.mencols.PerformClick()
                 ' Both the timer and the data window are released after the dialog has been
                 ' answered.
                 answer.Dispose()
                 data.Close()
             End Sub)
        Assert.Equal("", String.Join(vbLf, Errors))
        ' Only the two columns from MakeTable must be listed, in table order.
        Assert.Equal({"id", "name"}, shown.ToArray)
    End Sub

    <Fact>
    Public Sub Json_file_read_for_a_load_keeps_the_fields_after_an_empty_array()
        StartProgram()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jsonarr_rows.json")
        ' Each row has an empty "tags" array between "id" and "name", so the read must reach
        ' "name" after the empty array.
        IO.File.WriteAllText(file, "{""rows"":[{""id"":1,""tags"":[],""name"":""ann""},{""id"":2,""tags"":[],""name"":""bob""}]}")
        ' what the Load window's JSON file box reads: the file, its "rows" array and the array's columns
        Dim read = OnUi(Function()
                            Dim errmsg = ""
                            ' The file is read and its "rows" array is taken out, as the Load
                            ' window's JSON box does.
                            Dim rows = AQT.modJson.JSON_Get_One_Array(AQT.modJson.JSON_ReadFile(file, Nothing, New ToolStripStatusLabel, Nothing, errmsg), "rows")
                            ' The result is the row count plus the names that JSON_Get_Datatypes
                            ' gives, so "2:id,name" means both rows were read and "tags" adds no
                            ' column.
                            Return rows.Count & ":" & String.Join(",", AQT.modJson.JSON_Get_Datatypes(rows).Cast(Of AQT.ModString.twovals).Select(Function(t) t.s1))
                        End Function)
        IO.File.Delete(file)
        Assert.Equal("2:id,name", read)
    End Sub

    ' ---- compare of delimited and binary files (ModComp) ----

    <Fact>
    Public Sub File_compare_finds_the_first_differing_byte_and_decimal_columns_match()
        StartProgram()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "fcmp_files")
        IO.Directory.CreateDirectory(dir)
        Dim f1 = IO.Path.Combine(dir, "a.out"), f2 = IO.Path.Combine(dir, "b.out")
        Dim size As Integer
        ' plain text that differs at the sixth byte (offset 5)
        IO.File.WriteAllText(f1, "abcdeX")
        IO.File.WriteAllText(f2, "abcdeY")
        ' "abcdeX" and "abcdeY" first differ at zero-based offset 5, which compare_files reports
        ' as byte 5.
        Dim text = OnUi(Function() AQT.ModComp.compare_files(f1, f2, size))
        ' binary output whose bytes are no valid UTF-16, differing in the first byte
        IO.File.WriteAllBytes(f1, {&H0, &HD8, &H0, &HD8})
        IO.File.WriteAllBytes(f2, {&H1, &HD8, &H0, &HD8})
        ' The two byte arrays differ only in their first byte, so the report must be byte 0 even
        ' though the bytes are no valid UTF-16.
        Dim binary = OnUi(Function() AQT.ModComp.compare_files(f1, f2, size))
        IO.Directory.Delete(dir, True)
        Assert.Equal("Files are different at byte 5", text)
        Assert.Equal("Files are different at byte 0", binary)
        ' a delimited-file column read as decimal in the second file only: ".5" is 0.5
        Assert.Equal(0S, OnUi(Function() AQT.ModComp.compare_one("0.5", "char", ".5", "decimal", 0S)))
    End Sub

End Class
