''' <summary>
''' The ODBC library (aqtdbinterface) against the two real databases, through their DSNs.
''' Each test starts behind the component licence check: the private field registered of the
''' aqtdbenv instance is set by reflection, then everything goes through the library's own calls.
''' </summary>
Public Class OdbcLibraryTests

    ''' <summary>
    ''' Gives a connection of its own for each call. The user id is always aqt, and only the
    ''' password varies.
    ''' </summary>
    Private Shared Function Open(ByVal dsn As String, Optional ByVal pwd As String = "aqt") As aqtdbinterface.aqtdb
        Dim env As New aqtdbinterface.aqtdbenv
        env.SetBatchMode()
        GetType(aqtdbinterface.aqtdbenv).GetField("registered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(env, True)
        Dim db As aqtdbinterface.aqtdb = env.CreateConnection()
        Assert.NotNull(db)
        Dim rc As Integer = db.Connect("DSN=" & dsn & ";UID=aqt;PWD=" & pwd & ";", 0)
        ' Only the right password is checked, and ODBC's success and success-with-info codes (0,
        ' 1) are both accepted. With another password, the unconnected object is returned so the
        ' caller can inspect its error.
        If pwd = "aqt" Then Assert.True(rc = 0 Or rc = 1, db.GetError)
        Return db
    End Function

    ''' <summary>Runs sql with its parameters (all bound as text) and gives the query, still open.</summary>
    Private Shared Function Run(ByVal db As aqtdbinterface.aqtdb, ByVal sql As String, ParamArray values() As String) As aqtdbinterface.aqtquery
        Dim q As aqtdbinterface.aqtquery = db.CreateQuery(-1)
        Dim severe As Boolean
        Assert.Equal(0, q.Prepare(sql))
        For Each v As String In values
            ' Adds one parameter of the same shape for each value, so the count matches the
            ' statement's markers. SetParms then fills them in order.
            q.AddParm("p", 12, 20, 0, True, 1)
        Next
        Assert.Equal(0, CInt(q.SetParms(values)))
        Dim rc As Short = q.Execute(severe)
        Assert.True(rc = 0 Or rc = 1, q.GetError)
        ' The query is left open. Callers fetch from it and then call CloseQuery.
        Return q
    End Function

    Private Shared Sub Exec(ByVal db As aqtdbinterface.aqtdb, ByVal sql As String, ParamArray values() As String)
        Run(db, sql, values).CloseQuery("test")
    End Sub

    Private Shared Function NameOf1(ByVal db As aqtdbinterface.aqtdb, ByVal table As String, ByVal id As String) As String
        Dim q = Run(db, "SELECT name FROM " & table & " WHERE id = ?", id)
        Dim vals() As String = Nothing
        ' FetchOne returns 0 when it has fetched a row. The values are indexed from 1, so vals(1)
        ' is the name column. The id must match a row.
        Assert.Equal(0, q.FetchOne(vals, 0))
        q.CloseQuery("test")
        Return vals(1)
    End Function

    ''' <summary>A table of two rows, (1,'one') and (2,'two'), under a name of its own.</summary>
    Private Shared Function MakeTable(ByVal db As aqtdbinterface.aqtdb) As String
        Dim table As String = "libtest_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (id INTEGER, name VARCHAR(20))"))
        Exec(db, "INSERT INTO " & table & " (id, name) VALUES (?, ?)", "1", "one")
        Exec(db, "INSERT INTO " & table & " (id, name) VALUES (?, ?)", "2", "two")
        Return table
    End Function

    ''' <summary>
    ''' Calls one of the library's ODBC declares (its module is not public) with args, where Nothing
    ''' stands for an output argument of the declared type; args then hold what came back.
    ''' </summary>
    Private Shared Function Odbc(ByVal name As String, ByVal args() As Object) As Short
        ' The declares are looked up by name in the library's non-public ODBC module and called as
        ' shared methods.
        Dim m = GetType(aqtdbinterface.aqtdb).Assembly.GetType("aqtdbinterface.ODBC").GetMethod(name)
        Dim ps = m.GetParameters
        For i As Integer = 0 To ps.Length - 1
            ' A ByRef parameter's type is T&, and GetElementType gives T, so each output slot
            ' starts as T's default. Invoke then writes the ByRef results back into args.
            If args(i) Is Nothing Then args(i) = Activator.CreateInstance(ps(i).ParameterType.GetElementType)
        Next
        Return CShort(m.Invoke(Nothing, args))
    End Function

    Private Shared Function StmtHandle(ByVal q As aqtdbinterface.aqtquery) As IntPtr
        ' Reads the query's private statement handle, so the raw ODBC calls act on the same
        ' statement as the library.
        Return CType(GetType(aqtdbinterface.aqtquery).GetField("hstmt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(q), IntPtr)
    End Function

    Private Shared Sub DropTable(ByVal db As aqtdbinterface.aqtdb, ByVal table As String)
        ' The table is dropped first and the connection closed after it. Each test's Finally block
        ' ends its connection this way.
        db.CreateQuery(-1).ExecDirect("DROP TABLE " & table)
        db.Disconnect()
    End Sub

    <Theory>
    <InlineData("AQTMariaDB", "MariaDB")>
    <InlineData("AQTPostgres", "PostgreSQL")>
    Public Sub Connects_and_lists_tables_and_columns(ByVal dsn As String, ByVal dbms As String)
        Dim db = Open(dsn)
        Assert.Contains(dbms, db.Properties.Name)
        Dim table = MakeTable(db)
        Try
            Dim err As String = ""
            Dim names As New List(Of String)
            For Each t As aqtdbinterface.aqtdb_Table In db.GetTables("", "TABLE", dsn <> "AQTMariaDB", err)
                names.Add(t.TableName)
            Next
            Assert.Equal("", err)
            Assert.Contains(table, names)
            Dim cols As New List(Of String)
            For Each c As aqtdbinterface.aqtdb_Column In db.GetColumns("", "", table, dsn <> "AQTMariaDB", err)
                cols.Add(c.ColName)
            Next
            Assert.Equal("", err)
            ' The columns come back in the order they were created.
            Assert.Equal({"id", "name"}, cols.ToArray)
        Finally
            DropTable(db, table)
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Selects_two_rows_with_values_and_column_types(ByVal dsn As String)
        Dim db = Open(dsn)
        Dim table = MakeTable(db)
        Try
            Dim q = Run(db, "SELECT id, name FROM " & table & " WHERE id <= ? ORDER BY id", "2")
            Dim n As Integer
            ' GetColInfo sets n to the result's column count. Columns, like the fetched values, is
            ' indexed from 1.
            Assert.Equal(0, CInt(q.GetColInfo(n)))
            Assert.Equal(2, n)
            Dim idcol As aqtdbinterface.aqtcolinfo = q.Columns(1)
            Dim namecol As aqtdbinterface.aqtcolinfo = q.Columns(2)
            Assert.Equal("id", idcol.colname)
            Assert.Equal(4S, idcol.coltype)                      'SQL_INTEGER
            Assert.Contains(namecol.coltype, {12S, -9S})         'SQL_VARCHAR or SQL_WVARCHAR
            Assert.Equal(20, namecol.colprec)
            Dim rows As New List(Of String)
            Dim vals() As String = Nothing
            ' Fetching continues while FetchOne returns 0; any other code ends the loop.
            Do While q.FetchOne(vals, 0) = 0
                rows.Add(vals(1) & "=" & vals(2))
            Loop
            q.CloseQuery("test")
            Assert.Equal({"1=one", "2=two"}, rows.ToArray)
        Finally
            DropTable(db, table)
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Update_is_committed_or_rolled_back(ByVal dsn As String)
        Dim db = Open(dsn)
        Dim table = MakeTable(db)
        Try
            ' Manual transaction mode: the first update is committed and the second rolled back.
            ' Auto mode is restored before the names are read back.
            Assert.Equal(0S, db.SetTransMode(True))
            Exec(db, "UPDATE " & table & " SET name = ? WHERE id = ?", "uno", "1")
            Assert.Equal(1, db.NumRowsUpdated)
            Assert.Equal(0S, db.Commit())
            Exec(db, "UPDATE " & table & " SET name = ? WHERE id = ?", "dos", "2")
            Assert.Equal(0S, db.Rollback())
            Assert.Equal(0S, db.SetTransMode(False))
            Assert.Equal("uno", NameOf1(db, table, "1"))
            Assert.Equal("two", NameOf1(db, table, "2"))
        Finally
            DropTable(db, table)
        End Try
    End Sub

    <Theory>
    <InlineData("AQTMariaDB", "You have an error in your SQL syntax")>
    <InlineData("AQTPostgres", "syntax error")>
    Public Sub Bad_statement_gives_the_driver_message(ByVal dsn As String, ByVal message As String)
        Dim db = Open(dsn)
        Dim q = db.CreateQuery(-1)
        ' The misspelt keyword makes the server refuse the statement, and ExecDirect returns -1.
        ' The driver's message is then on both the query and the connection.
        Assert.Equal(-1, q.ExecDirect("SELEC 1 FROM nowhere"))
        Assert.Contains(message, q.GetError)
        Assert.Contains(message, db.GetError)
        Assert.NotEqual("", q.GetSQLState)
        q.CloseQuery("test")
        db.Disconnect()
    End Sub

    <Theory>
    <InlineData("AQTMariaDB", "Access denied for user 'aqt'")>
    <InlineData("AQTPostgres", "password authentication failed for user ""aqt""")>
    Public Sub Wrong_password_fails_with_the_driver_message(ByVal dsn As String, ByVal message As String)
        Dim db = Open(dsn, "wrong")
        ' Open skipped its assertion for this password, so the failed connection can be checked
        ' here.
        Assert.False(db.Connected)
        Assert.Contains(message, db.GetError)
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Data_at_execution_gives_back_the_whole_parameter_token(ByVal dsn As String)
        Dim db = Open(dsn)
        Dim q = db.CreateQuery(-1)
        ' The token buffer's address is the token itself; its contents are never written. Eight
        ' bytes are allocated for the indicator, which is written as a 64-bit value.
        Dim token As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(8)
        Dim ind As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(8)
        Dim text As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi("xyz")
        Try
            Assert.Equal(0, q.Prepare("SELECT ?"))
            Dim h As IntPtr = StmtHandle(q)
            Runtime.InteropServices.Marshal.WriteInt64(ind, -2)     'SQL_DATA_AT_EXEC
            Assert.Equal(0S, Odbc("SQLBindParameterIP", {h, 1S, 1S, 1S, 12S, New IntPtr(20), 0S, token, IntPtr.Zero, ind}))
            Assert.Equal(99S, Odbc("SQLExecute", {h}))              'SQL_NEED_DATA
            Dim args() As Object = {h, Nothing}
            ' SQLParamData hands back the bound value pointer in its output argument. It is
            ' compared as 64 bits, so a pointer cut down to 32 bits would not match.
            Assert.Equal(99S, Odbc("SQLParamData", args))
            Assert.Equal(token.ToInt64, CLng(args(1).ToString))
            ' PutData sends the 3 bytes of "xyz". The second ParamData call completes the
            ' execution and returns 0, after which the select's row can be fetched.
            Assert.Equal(0S, Odbc("SQLPutDataP", {h, text, New IntPtr(3)}))
            Assert.Equal(0S, Odbc("SQLParamDataP", {h, Nothing}))
            Dim vals() As String = Nothing
            Assert.Equal(0, q.FetchOne(vals, 0))
            Assert.Equal("xyz", vals(1))
            q.CloseQuery("test")
        Finally
            ' The unmanaged buffers are freed and the connection closed even when an assertion
            ' fails.
            Runtime.InteropServices.Marshal.FreeHGlobal(token)
            Runtime.InteropServices.Marshal.FreeHGlobal(ind)
            Runtime.InteropServices.Marshal.FreeHGlobal(text)
            db.Disconnect()
        End Try
    End Sub

    <Fact>
    Public Sub Column_attribute_beyond_32_bits_comes_back_whole()
        Dim db = Open("AQTMariaDB")
        Dim table As String = "odbcattr_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        ' The table stays empty; a SELECT over it still gives the column's metadata.
        Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (b LONGBLOB)"))
        Try
            Dim q = db.CreateQuery(-1)
            Assert.Equal(0, q.ExecDirect("SELECT b FROM " & table))
            ' The arguments are the statement, column 1 and the attribute id, with no character
            ' buffer. The two Nothing slots are the outputs, and args(6) is the numeric attribute.
            Dim args() As Object = {StmtHandle(q), 1S, 1003S, IntPtr.Zero, 0S, Nothing, Nothing}    'SQL_DESC_LENGTH
            Assert.Equal(0S, Odbc("SQLColAttribute", args))
            ' 4294967295 is above Int32.MaxValue (2147483647), so it comes back intact only if the
            ' attribute is carried as a 64-bit value.
            Assert.Equal(4294967295L, CLng(args(6).ToString))
            q.CloseQuery("test")
        Finally
            DropTable(db, table)
        End Try
    End Sub
End Class
