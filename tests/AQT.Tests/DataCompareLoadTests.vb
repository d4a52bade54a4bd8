''' <summary>
''' Data compare and data load on MariaDB through the program's own batch commands: DATACOMP
''' compares two tables and writes the resync script, which the script window (dbalog) runs to
''' make the tables the same; LOAD loads a delimited file into a table.
''' The results are read back from the database.
''' </summary>
Public Class DataCompareLoadTests

    ''' <summary>
    ''' Creates a table with a new name and inserts each row through a prepared statement. Every
    ''' step is asserted to succeed. The caller gets the name and drops the table.
    ''' </summary>
    Private Shared Function NewTable(ByVal explorer As AQT.dbatab, ByVal prefix As String, ByVal columns As String, ByVal rows As String()()) As String
        ' The name is the prefix plus the first 10 characters of a GUID in "N" format, which has
        ' no hyphens. For example, "dcmp1_" gives a 16-character name that differs on each run.
        Dim table = prefix & Guid.NewGuid.ToString("N").Substring(0, 10)
        OnUi(Sub()
                 Dim db = explorer.db.dbobj
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (" & columns & ")"))
                 For Each row In rows
                     ' A new query is created, prepared and closed for each row, so no parameters
                     ' carry over from one row to the next.
                     Dim q = db.CreateQuery(-1)
                     Dim severe As Boolean
                     ' There is one "?" placeholder per value, so a three-value row gives "VALUES
                     ' (?,?,?)".
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " VALUES (" & String.Join(",", row.Select(Function(v) "?")) & ")"))
                     For Each v In row
                         ' Each value gets a parameter with the same fixed settings, so the
                         ' parameter count matches the placeholders.
                         q.AddParm("p", 12, 40, 0, True, 1)
                     Next
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     ' Return codes 0 and 1 are both accepted, and the query's error text becomes
                     ' the failure message.
                     Assert.True(q.Execute(severe) <= 1, q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
        Return table
    End Function

    ''' <summary>The table's rows in key order, each as its values joined by "|" (NULL for null).</summary>
    Private Shared Function Rows(ByVal explorer As AQT.dbatab, ByVal sql As String) As String()
        Return OnUi(Function()
                        Dim q = explorer.db.dbobj.CreateQuery(-1)
                        Dim severe As Boolean
                        Assert.Equal(0, q.Prepare(sql))
                        Assert.True(q.Execute(severe) <= 1, q.GetError)
                        Dim r As New List(Of String)
                        Dim vals() As String = Nothing
                        ' Rows are fetched until FetchOne returns non-zero. The first element of
                        ' vals is skipped, so the output holds only the selected columns, in
                        ' select order.
                        Do While q.FetchOne(vals, 0) = 0
                            ' Nothing becomes "NULL", so a null can be told apart from text: 2,
                            ' Jones, null gives "2|Jones|NULL".
                            r.Add(String.Join("|", vals.Skip(1).Select(Function(v) If(v Is Nothing, "NULL", v))))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>Runs one batch command line as a script runs it and gives its message.</summary>
    Private Shared Function Command(ByVal explorer As AQT.dbatab, ByVal line As String) As String
        Return OnUi(Function()
                        Dim db As AQT.AQTDatabase = explorer.db, newdb As AQT.AQTDatabase = Nothing
                        Dim res As String = ""
                        ' interpret_aqtcomm returns an error text, which is empty on success, and
                        ' puts the command's message in res. newdb is passed as Nothing and is not
                        ' read afterwards.
                        Dim err = AQT.Module2.interpret_aqtcomm(line, db, newdb, res)
                        Assert.True(err = "", err)
                        Return res
                    End Function)
    End Function

    <Fact>
    Public Sub DataCompare_finds_the_differences_and_its_script_makes_the_tables_the_same()
        Dim explorer = Connect("AQTMariaDB")
        Dim cols = "id INTEGER PRIMARY KEY, name VARCHAR(20), amount DECIMAL(10,2)"
        ' Against table 2, row 1 matches because DECIMAL(10,2) stores "1.5" as 1.50. Row 2 differs
        ' in amount (2.00 against 2.25), row 3 is only in table 1 and row 4 is only in table 2,
        ' which gives the counts 1,1,1,1.
        Dim t1 = NewTable(explorer, "dcmp1_", cols, {({"1", "one", "1.50"}), ({"2", "two", "2.00"}), ({"3", "three", "3.00"})})
        Dim t2 = NewTable(explorer, "dcmp2_", cols, {({"1", "one", "1.5"}), ({"2", "two", "2.25"}), ({"4", "four", "4.00"})})
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "dcmp_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script = IO.Path.Combine(dir, "resync.sql")
        Try
            ' genscript=1 with genfile writes the resync script to the given path. The report goes
            ' to the same temporary folder, so the Finally block removes both.
            Dim compare = "--aqt datacomp,tab1=" & t1 & ",dbs1=AQTMariaDB,tab2=" & t2 & ",dbs2=AQTMariaDB,genscript=1,genfile=" & script & ",rptfile=" & IO.Path.Combine(dir, "report.txt")
            Dim res = Command(explorer, compare)
            ' The counts are read from the shared datacomp_options after the command returns, in
            ' this order: compared ok, different, only in table 1, only in table 2.
            Dim counts = OnUi(Function() New Integer() {AQT.ModComp.datacomp_options.rows_compared_ok, AQT.ModComp.datacomp_options.rows_different,
                                                         AQT.ModComp.datacomp_options.rows_in_tab1_not_in_tab2, AQT.ModComp.datacomp_options.rows_in_tab2_not_in_tab1})
            Assert.True({1, 1, 1, 1}.SequenceEqual(counts), res)

            ' the script window runs the resync script on table 1
            Dim failed = OnUi(Function()
                                  Dim log As New AQT.dbalog
                                  log.setvars(explorer.db, "S")
                                  ' The script file is loaded into the script window's grid, with
                                  ' ";" as the first argument, and then run on table 1's
                                  ' connection. The test treats the result of run_rows as a count
                                  ' of failed statements.
                                  log.loadgrid_xg(";", False, False, script, 1)
                                  Dim n = log.run_rows(False)
                                  log.Dispose()
                                  Return n
                              End Function)
            Assert.Equal(0, failed)
            ' After the script, table 1 holds table 2's data: row 2 now has 2.25, row 3 is gone
            ' and row 4 is added. Row 1 reads back as 1.50 because of the column's scale.
            Assert.Equal({"1|one|1.50", "2|two|2.25", "4|four|4.00"}, Rows(explorer, "SELECT id, name, amount FROM " & t1 & " ORDER BY id"))

            ' Running the same command again must find all three rows equal and no differences.
            Command(explorer, compare)
            Assert.Equal(3, OnUi(Function() AQT.ModComp.datacomp_options.rows_compared_ok))
            Assert.Equal(0, OnUi(Function() AQT.ModComp.datacomp_options.rows_different + AQT.ModComp.datacomp_options.rows_in_tab1_not_in_tab2 + AQT.ModComp.datacomp_options.rows_in_tab2_not_in_tab1))
        Finally
            OnUi(Sub()
                     ' The drop results are not checked, so cleanup goes on to delete the folder
                     ' either way.
                     explorer.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & t1)
                     explorer.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & t2)
                 End Sub)
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Load_puts_the_rows_of_a_delimited_file_into_the_table()
        Dim explorer = Connect("AQTMariaDB")
        ' An empty rows array means NewTable runs only the CREATE, so the table starts empty.
        Dim table = NewTable(explorer, "dload_", "id INTEGER PRIMARY KEY, name VARCHAR(40), amount DECIMAL(10,2), created DATE", {})
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "dload_" & Guid.NewGuid.ToString("N") & ".csv")
        ' The file has a header, a quoted field containing a comma, an empty amount, and a quoted
        ' field with doubled quotes. The third data line is written as 3,"He said
        ' ""hi""",7,2024-03-04, and lines end with LF only.
        IO.File.WriteAllText(file, "id,name,amount,created" & vbLf & "1,""Smith, John"",10.50,2024-01-02" & vbLf & "2,Jones,,2024-02-03" & vbLf & "3,""He said """"hi"""""",7,2024-03-04" & vbLf)
        Try
            ' fileheader=y keeps the header line out of the data, so three rows are loaded.
            Dim res = Command(explorer, "--aqt load,dbs=AQTMariaDB,tab=" & table & ",source=file,filename=" & file & ",fileheader=y,delim=comma")
            Assert.StartsWith("Loaded OK=3", res)
            ' The quoted comma survives, each doubled quote becomes one quote, the empty amount is
            ' stored as NULL, and 7 reads back as 7.00 through DECIMAL(10,2).
            Assert.Equal({"1|Smith, John|10.50|2024-01-02", "2|Jones|NULL|2024-02-03", "3|He said ""hi""|7.00|2024-03-04"},
                         Rows(explorer, "SELECT id, name, amount, created FROM " & table & " ORDER BY id"))
        Finally
            OnUi(Sub() explorer.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & table))
            IO.File.Delete(file)
        End Try
    End Sub

End Class
