''' <summary>
''' One ODBC connection, created by aqtdbenv.CreateConnection. It connects through
''' SQLDriverConnect, reads the driver's properties, runs the catalog calls, and owns the
''' transaction state and the queries (aqtquery) opened on it. Every failure leaves its text in
''' GetError; functions give the ODBC return code.
''' </summary>
<System.Runtime.InteropServices.ProgId("aqtdb_NET.aqtdb")> _
Public Class aqtdb
    Inherits MarshalByRefObject

    ''' <summary>
    ''' The values are the ODBC SQL_TXN_* values, which SetIsolationMode passes unchanged to
    ''' SQL_ATTR_TXN_ISOLATION.
    ''' </summary>
    Public Enum TransactionIsolation
        ReadUncommitted = 1
        ReadCommitted = 2
    End Enum

    ''' <summary>
    ''' ODBC connection attribute identifiers used with SQLSetConnectAttrW and SQLGetConnectAttrW.
    ''' </summary>
    Const SQL_ATTR_AUTOCOMMIT As Integer = 102
    Const SQL_ATTR_LOGIN_TIMEOUT As Integer = 103
    Const SQL_ATTR_TXN_ISOLATION As Integer = 108
    Const SQL_ATTR_CURRENT_CATALOG As Integer = 109
    Const SQL_ATTR_CONNECTION_DEAD As Integer = 1209

    ''' <summary>
    ''' AllocHandle allocates the connection under this environment handle, so it must be set
    ''' through EnvHandle before the first Connect.
    ''' </summary>
    Private mvarEnvHandle As IntPtr
    ''' <summary>
    ''' Allocated once and reused: Disconnect leaves it allocated, so Connect and ReConnect work on
    ''' the same handle again.
    ''' </summary>
    Private hdbc As IntPtr
    Private mvarConnected As Boolean
    ''' <summary>
    ''' True while autocommit is off (SetTransMode True); Disconnect rolls back while it is set, and
    ''' CountUpdate counts only while it is set.
    ''' </summary>
    Private mvarInTransaction As Boolean
    ''' <summary>
    ''' Open queries keyed by their ObjectKey; Disconnect frees their statements and starts a new
    ''' collection.
    ''' </summary>
    Private mvarQueries As New Collection
    Private mvarProperties As New aqtdb_Properties
    Private mvarOptions As New aqtoptions
    Private mvarConnectString As String = ""
    Private errmsg As String = ""
    Private dbug As Boolean
    ''' <summary>
    ''' Running number that makes each query name unique on this connection.
    ''' </summary>
    Private query_no As Integer
    ''' <summary>
    ''' Statements and rows changed in the current transaction; CountUpdate adds to them, and
    ''' SetTransMode, Commit and Rollback reset them to zero.
    ''' </summary>
    Private mvarNumUpdates As Integer
    Private mvarNumRowsUpdated As Integer

    Public Property batchmode As Boolean
    Public Property connection_id As String = ""
    Public Property db_type As String = ""
    Public Property format_binstart As String = "x'"
    Public Property format_binend As String = "'"
    Public Property format_dateformat As String = ""
    Public Property format_timeformat As String = ""
    Public Property format_tsdelim As String = ""
    Friend Property dbenv As aqtdbenv

    Public Property EnvHandle() As IntPtr
        Get
            EnvHandle = mvarEnvHandle
        End Get
        Set(ByVal value As IntPtr)
            mvarEnvHandle = value
        End Set
    End Property

    Friend ReadOnly Property DbcHandle() As IntPtr
        Get
            DbcHandle = hdbc
        End Get
    End Property

    ''' <summary>
    ''' Disconnect replaces the collection, so a reference taken before it still points to the old
    ''' collection.
    ''' </summary>
    Public ReadOnly Property Queries() As Collection
        Get
            Queries = mvarQueries
        End Get
    End Property

    Public ReadOnly Property Properties() As aqtdb_Properties
        Get
            Properties = mvarProperties
        End Get
    End Property

    ''' <summary>
    ''' May be set to Nothing; CreateQuery then treats the async option as off.
    ''' </summary>
    Public Property Options() As aqtoptions
        Get
            Options = mvarOptions
        End Get
        Set(ByVal value As aqtoptions)
            mvarOptions = value
        End Set
    End Property

    ''' <summary>True after a successful Connect, until Disconnect or the driver reports the link dead.</summary>
    Public ReadOnly Property Connected() As Boolean
        Get
            ' The flag is checked first, so a connection that was never opened makes no driver
            ' call.
            If Not mvarConnected Then Return False
            Dim dead As Integer = 0
            Dim outlen As Integer
            ' Eight zeroed bytes, so a driver that writes fewer bytes still leaves a defined value
            ' to read.
            Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
            Try
                System.Runtime.InteropServices.Marshal.WriteInt64(p, 0)
                ' Only SQL_SUCCESS is read; a driver without SQL_ATTR_CONNECTION_DEAD leaves dead
                ' at 0, so the connection counts as alive.
                If SQLGetConnectAttrW(hdbc, SQL_ATTR_CONNECTION_DEAD, p, 4, outlen) = SQL_SUCCESS Then
                    dead = System.Runtime.InteropServices.Marshal.ReadInt32(p)
                End If
            Finally
                System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
            End Try
            ' SQL_CD_TRUE (1) reports a lost link and SQL_CD_FALSE (0) a live one.
            Return dead = 0
        End Get
    End Property

    ''' <summary>The completed connection string the driver handed back, as used by ReConnect.</summary>
    Public ReadOnly Property ConnectString() As String
        Get
            ConnectString = mvarConnectString
        End Get
    End Property

    Public ReadOnly Property ConnectInfo() As String
        Get
            ConnectInfo = mvarConnectString
        End Get
    End Property

    Public ReadOnly Property DisplayDBInfo() As String
        Get
            DisplayDBInfo = mvarProperties.ToString()
        End Get
    End Property

    Public ReadOnly Property NumUpdates() As Integer
        Get
            NumUpdates = mvarNumUpdates
        End Get
    End Property

    Public ReadOnly Property NumRowsUpdated() As Integer
        Get
            NumRowsUpdated = mvarNumRowsUpdated
        End Get
    End Property

    Public Function InTransaction() As Boolean
        InTransaction = mvarInTransaction
    End Function

    Public Function GetError() As String
        GetError = errmsg
    End Function

    Public Sub SetDebug(ByVal DebugMode As Boolean)
        dbug = DebugMode
    End Sub

    Friend Sub mod_trace(ByVal p As String, Optional ByVal p1 As String = "", Optional ByVal p2 As String = "", Optional ByVal p3 As String = "")
        ' Tracing needs both debug mode and the owning environment; without either, the call does
        ' nothing.
        If dbug And Not dbenv Is Nothing Then
            dbenv.mod_trace_env("aqtdb " & connection_id, p, p1, p2, p3)
        End If
    End Sub

    ''' <summary>Called by a query after a statement changed rows, so idle checks see open work.</summary>
    Friend Sub CountUpdate(ByVal nrows As Integer)
        ' Calls outside a transaction are ignored, and so are counts of zero or below, such as -1
        ' for an unknown row count. Example: an UPDATE of 3 rows inside a transaction adds 1 to
        ' NumUpdates and 3 to NumRowsUpdated.
        If mvarInTransaction And nrows > 0 Then
            mvarNumUpdates += 1
            mvarNumRowsUpdated += nrows
        End If
    End Sub

    ''' <summary>Sets errmsg from the connection's diagnostics, prefixed with the step.</summary>
    Private Function SetErrorFromDbc(ByVal place As String, ByVal rc As Integer) As Integer
        Dim st As String = ""
        ' The connection's diagnostic records replace errmsg; place only goes to the trace.
        Dim diag As String = DiagRecords(SQL_HANDLE_DBC, hdbc, st)
        ' Used when the driver left no record, e.g. "rc=-1" for SQL_ERROR.
        If diag = "" Then diag = "rc=" & rc
        errmsg = diag
        mod_trace("Error in " & place, diag)
        ' Returning rc lets callers write Return SetErrorFromDbc(...) and pass the code straight
        ' through.
        Return rc
    End Function

    Friend Sub SetErrorText(ByVal s As String)
        errmsg = s
    End Sub

    Public Sub AllocHandle()
        Dim rc As Short
        ' Reset first, so a failed allocation leaves a null handle, which Connect tests before it
        ' goes on.
        hdbc = IntPtr.Zero
        rc = SQLAllocConnect(mvarEnvHandle, hdbc)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            Dim st As String = ""
            ' No connection handle exists yet, so the diagnostics come from the environment
            ' handle.
            errmsg = "Unable to allocate a connection handle " & DiagRecords(SQL_HANDLE_ENV, mvarEnvHandle, st)
        End If
    End Sub

    Public Sub SetConnectTimeout(ByVal seconds As Integer)
        ' The login timeout has to be on the handle before SQLDriverConnect, so the handle is
        ' allocated here if Connect has not yet done so.
        If hdbc = IntPtr.Zero Then AllocHandle()
        ' An integer attribute travels in the pointer argument itself, with SQL_IS_UINTEGER as its
        ' length.
        SQLSetConnectAttrW(hdbc, SQL_ATTR_LOGIN_TIMEOUT, New IntPtr(seconds), SQL_IS_UINTEGER)
    End Sub

    ''' <summary>
    ''' Connects with SQLDriverConnect. prompt is the driver completion mode (0 no prompt, 1
    ''' complete, 2 prompt, 3 complete required); the form, if any, is the parent of the driver's
    ''' dialog. Returns the ODBC code: 0/1 connected, 100 the user cancelled the dialog.
    ''' </summary>
    Public Function Connect(ByVal connstr As String, ByVal prompt As Integer, Optional ByVal frm As System.Windows.Forms.Form = Nothing) As Integer
        Dim rc As Short
        Dim outlen As Short
        Dim hwnd As IntPtr = IntPtr.Zero
        Dim pin As IntPtr
        Dim pout As IntPtr
        errmsg = ""
        ' SetConnectTimeout may already have allocated the handle; if allocation fails, errmsg
        ' holds the environment's diagnostics and SQL_ERROR comes back.
        If hdbc = IntPtr.Zero Then AllocHandle()
        If hdbc = IntPtr.Zero Then Return SQL_ERROR
        ' The form's window becomes the parent of any dialog the driver shows; with no form, hwnd
        ' stays null.
        If Not frm Is Nothing Then hwnd = frm.Handle
        mod_trace("Connect", "prompt=" & prompt)
        pin = WStr(connstr)
        ' Room for 4096 UTF-16 characters, the count passed as cbConnStrOutMax.
        pout = System.Runtime.InteropServices.Marshal.AllocHGlobal(4096 * 2)
        Try
            rc = SQLDriverConnectW(hdbc, hwnd, pin, CShort(SQL_NTS), pout, 4096, outlen, CShort(prompt))
            If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then
                ' outlen is the full length the driver had, so a longer string is cut to 4095
                ' characters, which is what the buffer holds besides its terminator. The text is
                ' kept only on success, for ReConnect.
                mvarConnectString = System.Runtime.InteropServices.Marshal.PtrToStringUni(pout, Math.Min(CInt(outlen), 4095))
            End If
        Finally
            FreeW(pin)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pout)
        End Try
        ' SQL_NO_DATA (100) means the dialog was cancelled; it is returned as it is and is not
        ' treated as a failure with diagnostics.
        If rc = SQL_NO_DATA_FOUND Then
            errmsg = "Connection cancelled"
            Return rc
        End If
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            Return SetErrorFromDbc("SQLDriverConnect", rc)
        End If
        ' The state changes only after success; a failed attempt leaves the earlier values in
        ' place.
        mvarConnected = True
        mvarInTransaction = False
        ' The driver properties are read once per connection, right after connecting.
        GetProperties()
        Return rc
    End Function

    ''' <summary>Disconnects and connects again with the completed connection string, then
    ''' switches to dbname when one is given.</summary>
    Public Function ReConnect(ByVal frm As System.Windows.Forms.Form, ByVal dbname As String) As Integer
        Dim rc As Integer
        ' Copied before Disconnect; prompt 0 (no prompt) then needs the completed string to hold
        ' everything the driver asks for.
        Dim cs As String = mvarConnectString
        Disconnect()
        rc = Connect(cs, 0, frm)
        ' The database is switched only when the reconnect succeeded and a name was given.
        If (rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO) And dbname <> "" Then
            SetConnectQualifier(dbname)
        End If
        Return rc
    End Function

    Public Function Disconnect() As Short
        Dim rc As Short
        Dim q As aqtquery
        errmsg = ""
        ' Each query's statement is freed before the connection goes, even when the connection is
        ' not open.
        For Each q In mvarQueries
            q.FreeStatement()
        Next q
        mvarQueries = New Collection
        If Not mvarConnected Then Return SQL_SUCCESS
        ' An open manual-commit transaction is rolled back first, because SQLDisconnect refuses to
        ' run while one is open.
        If mvarInTransaction Then SQLEndTran(SQL_HANDLE_DBC, hdbc, SQL_ROLLBACK)
        rc = SQLDisconnect(hdbc)
        ' On failure the connection still counts as connected, and the handle stays allocated.
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            Return SetErrorFromDbc("SQLDisconnect", rc)
        End If
        mvarConnected = False
        mvarInTransaction = False
        mod_trace("Disconnected")
        Return rc
    End Function

    Private Function InfoString(ByVal infotype As Short) As String
        ' 4096 bytes. SQLGetInfoW counts this buffer and outlen in bytes, so passing 4094 leaves
        ' room for a two-byte terminator.
        Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(4096)
        Dim outlen As Short
        Dim rc As Short
        Try
            rc = SQLGetInfoW(hdbc, infotype, p, 4094, outlen)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return ""
            ' outlen is in bytes; it is halved to characters and capped at 2046, the buffer's
            ' capacity. Example: a 10-character DBMS name gives outlen 20 and reads 10 characters.
            ' Any failure gives an empty string.
            Return System.Runtime.InteropServices.Marshal.PtrToStringUni(p, Math.Min(CInt(outlen) \ 2, 2046))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
        End Try
    End Function

    ''' <summary>A numeric SQLGetInfo value: 2 bytes for SQLUSMALLINT types, else 4.</summary>
    Private Function InfoNumber(ByVal infotype As Short, ByVal size As Short) As Integer
        ' Eight zeroed bytes, so a smaller value written by the driver leaves the rest defined.
        Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
        Dim outlen As Short
        Try
            System.Runtime.InteropServices.Marshal.WriteInt64(p, 0)
            ' Any result other than SQL_SUCCESS, SQL_SUCCESS_WITH_INFO included, gives 0, so an
            ' unsupported info type reads as 0 or False.
            If SQLGetInfoW(hdbc, infotype, p, size, outlen) <> SQL_SUCCESS Then Return 0
            ' size must match the info type: 2 for SQLUSMALLINT values such as SQL_TXN_CAPABLE and
            ' SQL_IDENTIFIER_CASE, and 4 for SQLUINTEGER values and bitmasks.
            If size = 2 Then Return System.Runtime.InteropServices.Marshal.ReadInt16(p)
            Return System.Runtime.InteropServices.Marshal.ReadInt32(p)
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
        End Try
    End Function

    Private Sub GetProperties()
        With mvarProperties
            .db = Me
            .Name = InfoString(17)               'SQL_DBMS_NAME
            .Version = InfoString(18)            'SQL_DBMS_VER
            .Datasource = InfoString(2)          'SQL_DATA_SOURCE_NAME
            .Driver_name = InfoString(6)         'SQL_DRIVER_NAME
            .Driver_version = InfoString(7)      'SQL_DRIVER_VER
            .Odbc_version = InfoString(77)       'SQL_DRIVER_ODBC_VER
            .User = InfoString(47)               'SQL_USER_NAME
            .Owner = InfoString(39)              'SQL_SCHEMA_TERM
            .keywords = InfoString(89)           'SQL_KEYWORDS
            ' SQL_NEED_LONG_DATA_LEN is a "Y" or "N" string; anything but "Y", a failed call
            ' included, gives False.
            .Need_data_len = (InfoString(111) = "Y") 'SQL_NEED_LONG_DATA_LEN
            .Supports_async = InfoNumber(10021, 4) <> 0 'SQL_ASYNC_MODE
            .Txn_option = InfoNumber(72, 4)      'SQL_TXN_ISOLATION_OPTION
            .Txn_capable = InfoNumber(46, 2)     'SQL_TXN_CAPABLE
            .Getdata_extensions = InfoNumber(81, 4) 'SQL_GETDATA_EXTENSIONS
            ' Bit 1 of the SQL_GETDATA_EXTENSIONS mask is SQL_GD_ANY_COLUMN.
            .Getdata_anycol = (.Getdata_extensions And 1) <> 0 'SQL_GD_ANY_COLUMN
            .Namecase = InfoNumber(28, 2)        'SQL_IDENTIFIER_CASE
            .Owner_Usage = InfoNumber(91, 4)     'SQL_SCHEMA_USAGE
            ' Function id 58 is SQL_API_SQLDESCRIBEPARAM.
            .Supports_SQLDescribeParam = IsFunctionSupported(58)
            ' Info type 16 is SQL_DATABASE_NAME. It is asked for only when the DBMS name contains
            ' "SQL Server", compared without regard to case.
            If InStr(1, .Name, "SQL Server", CompareMethod.Text) > 0 Then .Sqlserver_dbname = InfoString(16)
            Dim q As String = InfoString(29)     'SQL_IDENTIFIER_QUOTE_CHAR
            ' A blank quote character means the driver does not quote identifiers, so both sides
            ' stay empty. "[" is paired with "]", and any other character quotes both sides, e.g.
            ' a double quote gives "name".
            If Trim(q) = "" Then
                .Char_left = ""
                .Char_right = ""
            ElseIf q = "[" Then
                .Char_left = "["
                .Char_right = "]"
            Else
                .Char_left = q
                .Char_right = q
            End If
        End With
        mod_trace("Connected", mvarProperties.ToString)
    End Sub

    Public Function IsFunctionSupported(ByVal functionid As Integer) As Boolean
        Dim exists As Short = 0
        ' Given a single function id, SQLGetFunctions sets exists to SQL_TRUE or SQL_FALSE; a
        ' failed call counts as unsupported.
        If SQLGetFunctions(hdbc, CShort(functionid), exists) <> SQL_SUCCESS Then Return False
        Return exists <> 0
    End Function

    Public Function GetCurrentDB() As String
        errmsg = ""
        ' 1026 bytes hold 512 UTF-16 characters and a terminator; the 1024 passed and outlen are
        ' both in bytes.
        Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(1026)
        Dim outlen As Integer
        Dim rc As Short
        Try
            rc = SQLGetConnectAttrW(hdbc, SQL_ATTR_CURRENT_CATALOG, p, 1024, outlen)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                SetErrorFromDbc("GetCurrentDB", rc)
                Return ""
            End If
            ' outlen is halved to characters and capped at 512, so a longer catalog name is cut
            ' instead of being read past the buffer.
            Return System.Runtime.InteropServices.Marshal.PtrToStringUni(p, Math.Min(outlen \ 2, 512))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
        End Try
    End Function

    Public Function SetConnectQualifier(ByVal dbname As String) As Short
        errmsg = ""
        Dim p As IntPtr = WStr(dbname)
        Dim rc As Short
        Try
            ' SQL_NTS gives the length of the character attribute.
            rc = SQLSetConnectAttrW(hdbc, SQL_ATTR_CURRENT_CATALOG, p, SQL_NTS)
        Finally
            FreeW(p)
        End Try
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then SetErrorFromDbc("SetConnectQualifier", rc)
        Return rc
    End Function

    ''' <summary>True switches autocommit off (a transaction runs until Commit or Rollback);
    ''' False switches it on again, which commits the open work.</summary>
    Public Function SetTransMode(ByVal seton As Boolean) As Short
        Dim rc As Short
        errmsg = ""
        ' seton True selects SQL_AUTOCOMMIT_OFF and False selects SQL_AUTOCOMMIT_ON; IIf returns
        ' an Object, so CInt converts it before it goes into the pointer argument.
        rc = SQLSetConnectAttrW(hdbc, SQL_ATTR_AUTOCOMMIT, New IntPtr(CInt(IIf(seton, SQL_AUTOCOMMIT_OFF, SQL_AUTOCOMMIT_ON))), SQL_IS_UINTEGER)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return SetErrorFromDbc("SetTransMode", rc)
        ' The flag and the counters change only when the driver has accepted the mode.
        mvarInTransaction = seton
        mvarNumUpdates = 0
        mvarNumRowsUpdated = 0
        mod_trace("SetTransMode", CStr(seton))
        Return rc
    End Function

    Private Function EndTran(ByVal completion As Short, ByVal place As String) As Short
        Dim rc As Short
        errmsg = ""
        ' mvarInTransaction stays as it is, so in manual-commit mode the next statement starts a
        ' new transaction.
        rc = SQLEndTran(SQL_HANDLE_DBC, hdbc, completion)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return SetErrorFromDbc(place, rc)
        ' The counters are reset only on success; after a failed commit they still show the
        ' pending work.
        mvarNumUpdates = 0
        mvarNumRowsUpdated = 0
        mod_trace(place)
        Return rc
    End Function

    Public Function Commit() As Short
        Return EndTran(SQL_COMMIT, "Commit")
    End Function

    Public Function Rollback() As Short
        Return EndTran(SQL_ROLLBACK, "Rollback")
    End Function

    Public Function SetIsolationMode(ByVal isolation As TransactionIsolation) As Short
        Dim rc As Short
        errmsg = ""
        ' The enum value is the SQL_TXN_* value itself and goes into the pointer argument as an
        ' integer.
        rc = SQLSetConnectAttrW(hdbc, SQL_ATTR_TXN_ISOLATION, New IntPtr(CInt(isolation)), SQL_IS_UINTEGER)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return SetErrorFromDbc("SetIsolationMode", rc)
        Return rc
    End Function

    ''' <summary>The SQL_TXN_* isolation value of the connection (1 read uncommitted, 2 read committed ...).</summary>
    Public Function GetIsolationMode() As Integer
        Dim v As Integer = 0
        Dim outlen As Integer
        Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
        Try
            System.Runtime.InteropServices.Marshal.WriteInt64(p, 0)
            ' Only SQL_SUCCESS is read; any other result gives 0, which matches no SQL_TXN_*
            ' value.
            If SQLGetConnectAttrW(hdbc, SQL_ATTR_TXN_ISOLATION, p, 4, outlen) = SQL_SUCCESS Then
                v = System.Runtime.InteropServices.Marshal.ReadInt32(p)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
        End Try
        Return v
    End Function

    ''' <summary>
    ''' A new query on this connection, added to Queries. asyncmode -1 takes the connection's
    ''' option (Options.AsyncMode), 0 or 1 sets it for this query.
    ''' </summary>
    Public Function CreateQuery(ByVal asyncmode As Integer) As aqtquery
        Dim q As New aqtquery
        errmsg = ""
        ' A query needs an open connection, and no number is used up when this check fails.
        If Not mvarConnected Then
            errmsg = "Not connected to a database"
            Return Nothing
        End If
        ' The number is taken before Init, so a failed Init still uses it. Names run
        ' connection_id_1, connection_id_2 and so on, e.g. "db1_3" for the third query on
        ' connection_id "db1".
        query_no += 1
        If Not q.Init(Me, connection_id & "_" & query_no) Then
            errmsg = q.GetError
            Return Nothing
        End If
        ' -1 leaves the query synchronous unless Options.AsyncMode is nonzero; any other value
        ' goes to SetAsyncMode unchanged.
        If asyncmode = -1 Then
            If Not mvarOptions Is Nothing AndAlso mvarOptions.AsyncMode <> 0 Then q.SetAsyncMode(1)
        Else
            q.SetAsyncMode(asyncmode)
        End If
        ' Registered under its ObjectKey so that RemoveQuery and Disconnect can find it.
        mvarQueries.Add(q, q.ObjectKey)
        Return q
    End Function

    Friend Sub RemoveQuery(ByVal q As aqtquery)
        ' Removing a key that is not in the collection, for instance after Disconnect replaced it,
        ' throws; the exception is ignored, so the call then does nothing.
        Try
            mvarQueries.Remove(q.ObjectKey)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Runs sql and gives the first column of the first row ("" for none or NULL).</summary>
    Public Function GetDataOneVal(ByVal sql As String, ByRef errtext As String) As String
        Dim q As aqtquery
        Dim vals() As String = Nothing
        Dim rc As Integer
        errtext = ""
        GetDataOneVal = ""
        ' Mode 0 runs the statement synchronously, whatever the connection's options say.
        q = CreateQuery(0)
        If q Is Nothing Then
            errtext = errmsg
            Exit Function
        End If
        rc = q.ExecDirect(sql)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            errtext = q.GetError
        ElseIf q.FetchOne(vals, 0) = 0 Then
            If UBound(vals) >= 1 Then
                If Not vals(1) Is Nothing Then GetDataOneVal = vals(1)
            End If
        End If
        ' The query is closed on every path once it exists, failed execution included.
        q.CloseQuery("GetDataOneVal")
    End Function

    ''' <summary>
    ''' Runs one catalog function on a fresh statement and gives its rows, or Nothing with
    ''' errtext set.
    ''' </summary>
    Private Function CatalogRows(ByVal place As String, ByVal call_it As Func(Of IntPtr, Short), ByRef errtext As String) As List(Of String())
        Dim hstmt As IntPtr
        Dim rc As Short
        Dim st As String = ""
        errtext = ""
        errmsg = ""
        ' Each catalog call runs on its own statement, separate from the statements of open
        ' queries.
        rc = SQLAllocStmt(hdbc, hstmt)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            ' An allocation failure is reported from the connection's diagnostics, as no statement
            ' handle exists.
            SetErrorFromDbc(place, rc)
            errtext = errmsg
            Return Nothing
        End If
        Try
            rc = call_it(hstmt)
            Dim rows As List(Of String()) = Nothing
            ' Rows are fetched only when the catalog call succeeded; FetchAllRows then overwrites
            ' rc with its own result.
            If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then rows = FetchAllRows(hstmt, rc)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                ' The statement's diagnostics are read here, before Finally frees the handle they
                ' belong to.
                errmsg = DiagRecords(SQL_HANDLE_STMT, hstmt, st)
                If errmsg = "" Then errmsg = place & " rc=" & rc
                errtext = errmsg
                mod_trace("Error in " & place, errmsg)
                Return Nothing
            End If
            mod_trace(place, CStr(rows.Count) & " rows")
            Return rows
        Finally
            ' Freed on every path: success, failure or exception.
            SQLFreeHandle(SQL_HANDLE_STMT, hstmt)
        End Try
    End Function

    ''' <summary>Runs a catalog function that takes up to 3 names (catalog, schema, object);
    ''' Nothing passes a null pointer.</summary>
    Private Delegate Function Cat3(ByVal h As IntPtr, ByVal a As IntPtr, ByVal la As Short, ByVal b As IntPtr, ByVal lb As Short, ByVal c As IntPtr, ByVal lc As Short) As Short

    Private Function Nz(ByVal s As String) As String
        ' Empty text becomes Nothing, which WStr turns into a null pointer, so an empty argument
        ' leaves that part of a catalog call unrestricted.
        If s Is Nothing OrElse s = "" Then Return Nothing
        Return s
    End Function

    Private Function Str0(ByVal s As String) As String
        ' Turns SQL NULL columns, which arrive as Nothing, into empty strings for the result
        ' objects.
        If s Is Nothing Then Return ""
        Return s
    End Function

    Private Function TablesCall(ByVal place As String, ByVal cat As String, ByVal schema As String, ByVal tab As String, ByVal ttype As String, ByRef errtext As String) As List(Of String())
        ' The four names are converted for the call and freed in Finally once SQLTablesW returns,
        ' even if it throws.
        Return CatalogRows(place, Function(h As IntPtr) As Short
                                      Dim p1 As IntPtr = WStr(cat), p2 As IntPtr = WStr(schema), p3 As IntPtr = WStr(tab), p4 As IntPtr = WStr(ttype)
                                      Try
                                          Return SQLTablesW(h, p1, WLen(cat), p2, WLen(schema), p3, WLen(tab), p4, WLen(ttype))
                                      Finally
                                          FreeW(p1) : FreeW(p2) : FreeW(p3) : FreeW(p4)
                                      End Try
                                  End Function, errtext)
    End Function

    ''' <summary>
    ''' Follows the same pattern as TablesCall, for catalog functions with three name arguments such
    ''' as SQLPrimaryKeysW and SQLTablePrivilegesW.
    ''' </summary>
    Private Function Names3(ByVal place As String, ByVal fn As Cat3, ByVal cat As String, ByVal schema As String, ByVal obj As String, ByRef errtext As String) As List(Of String())
        Return CatalogRows(place, Function(h As IntPtr) As Short
                                      Dim p1 As IntPtr = WStr(cat), p2 As IntPtr = WStr(schema), p3 As IntPtr = WStr(obj)
                                      Try
                                          Return fn(h, p1, WLen(cat), p2, WLen(schema), p3, WLen(obj))
                                      Finally
                                          FreeW(p1) : FreeW(p2) : FreeW(p3)
                                      End Try
                                  End Function, errtext)
    End Function

    ''' <summary>Tables of a schema (all schemas when empty) with the given comma-separated
    ''' types. useschema False leaves the schema out of the call, for drivers without schemas.</summary>
    Public Function GetTables(ByVal dbname As String, ByVal schema As String, ByVal tabletype As String, ByVal useschema As Boolean, ByRef errtext As String) As Collection
        Dim res As New Collection
        Dim rows As List(Of String())
        Dim sch As String = Nothing
        ' With useschema False, the schema name goes in as the catalog when no dbname is given.
        ' Example: dbname "", schema "sales", useschema False calls SQLTables with catalog "sales"
        ' and a null schema.
        If useschema Then sch = Nz(schema)
        If Not useschema And Nz(dbname) Is Nothing Then dbname = Nz(schema)
        ' "%" matches every table name; an empty tabletype gives a null type list, which means
        ' every type.
        rows = TablesCall("GetTables", Nz(dbname), sch, "%", Nz(tabletype), errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim t As New aqtdb_Table
            ' SQLTables columns: 1 TABLE_CAT, 2 TABLE_SCHEM, 3 TABLE_NAME, 4 TABLE_TYPE, 5
            ' REMARKS. Without schemas, the catalog column is reported as the schema.
            t.SchemaName = Str0(IIf(useschema, r(2), r(1)))
            t.TableName = Str0(r(3))
            t.TableType = Str0(r(4))
            t.TableDesc = Str0(r(5))
            res.Add(t)
        Next
        Return res
    End Function

    Public Function GetTables(ByVal schema As String, ByVal tabletype As String, ByVal useschema As Boolean, ByRef errtext As String) As Collection
        Return GetTables("", schema, tabletype, useschema, errtext)
    End Function

    ''' <summary>The schemas; with a table type, only schemas holding objects of that type.</summary>
    Public Function GetSchemas(ByVal dbname As String, ByVal tabletype As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        Dim rows As List(Of String())
        Dim seen As New List(Of String)
        ' With no type and no dbname, empty catalog and table names with schema "%" form the
        ' SQL_ALL_SCHEMAS call, which returns one row per schema; Str0(Nz()) passes an empty
        ' string, not a null pointer, as that form needs.
        If Nz(tabletype) Is Nothing Then
            rows = TablesCall("GetSchemas", Str0(Nz(dbname)), "%", "", "", errtext)
        Else
            ' With a type, every table of that type is listed, one row per table, and the schema
            ' column is gathered below.
            rows = TablesCall("GetSchemas", Nz(dbname), "%", "%", tabletype, errtext)
        End If
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim s As String = Str0(r(2))
            ' A schema that holds several tables appears once, in first-seen order. Example: three
            ' tables in "dbo" give one aqtdb_Schema.
            If Not seen.Contains(s) Then
                seen.Add(s)
                Dim sc As New aqtdb_Schema
                sc.SchemaName = s
                res.Add(sc)
            End If
        Next
        Return res
    End Function

    Public Function GetSchemas(ByVal tabletype As String, ByRef errtext As String) As Collection
        Return GetSchemas("", tabletype, errtext)
    End Function

    ''' <summary>The catalog (database) names, as strings.</summary>
    Public Function GetCatalogs(ByRef errtext As String) As Collection
        Dim res As New Collection
        ' "%" as catalog with empty schema and table names is the SQL_ALL_CATALOGS form, and
        ' column 1 holds each catalog.
        Dim rows As List(Of String()) = TablesCall("GetCatalogs", "%", "", "", "", errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            res.Add(Str0(r(1)))
        Next
        Return res
    End Function

    ''' <summary>The table types the driver knows, as strings.</summary>
    Public Function GetTableTypes(ByRef errtext As String) As Collection
        Dim res As New Collection
        ' "%" as type with the three names empty is the SQL_ALL_TABLE_TYPES form, and column 4
        ' holds each type.
        Dim rows As List(Of String()) = TablesCall("GetTableTypes", "", "", "", "%", errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            res.Add(Str0(r(4)))
        Next
        Return res
    End Function

    Public Function GetColumns(ByVal dbname As String, ByVal creator As String, ByVal Tname As String, ByVal useschema As Boolean, ByRef errtext As String) As Collection
        Dim res As New Collection
        Dim rows As List(Of String())
        Dim sch As String = Nothing
        If useschema Then sch = Nz(creator)
        ' The same catalog-for-schema substitution as in GetTables, for drivers without schemas.
        If Not useschema And Nz(dbname) Is Nothing Then dbname = Nz(creator)
        rows = CatalogRows("GetColumns", Function(h As IntPtr) As Short
                                             ' Tname is passed as given, not through Nz, so an
                                             ' empty name stays an empty string; "%" selects every
                                             ' column of the table.
                                             Dim p1 As IntPtr = WStr(Nz(dbname)), p2 As IntPtr = WStr(sch), p3 As IntPtr = WStr(Tname), p4 As IntPtr = WStr("%")
                                             Try
                                                 Return SQLColumnsW(h, p1, WLen(Nz(dbname)), p2, WLen(sch), p3, WLen(Tname), p4, WLen("%"))
                                             Finally
                                                 FreeW(p1) : FreeW(p2) : FreeW(p3) : FreeW(p4)
                                             End Try
                                         End Function, errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim c As New aqtdb_Column
            ' SQLColumns columns: 4 COLUMN_NAME, 6 TYPE_NAME, 7 COLUMN_SIZE, 9 DECIMAL_DIGITS, 11
            ' NULLABLE, 12 REMARKS, 13 COLUMN_DEF, 17 ORDINAL_POSITION.
            c.ColName = Str0(r(4))
            c.ColType = Str0(r(6))
            ' Val gives a Double, which is capped at Integer.MaxValue before CInt, so a size of
            ' 4294967295 becomes 2147483647 instead of overflowing.
            c.ColPrec = CInt(Math.Min(Val(Str0(r(7))), Integer.MaxValue))
            c.ColScale = CShort(Val(Str0(r(9))))
            ' ColNull is True when NULLABLE is 0 (SQL_NO_NULLS); nullable and unknown both give
            ' False.
            c.ColNull = (Val(Str0(r(11))) = 0)
            c.ColDesc = Str0(r(12))
            ' A result set of only 12 columns has no COLUMN_DEF or ORDINAL_POSITION, and the
            ' column number then falls back to the row's position, 1 for the first row.
            If UBound(r) >= 13 Then c.ColDefault = Str0(r(13))
            If UBound(r) >= 17 Then c.Colno = CShort(Val(Str0(r(17)))) Else c.Colno = CShort(res.Count + 1)
            res.Add(c)
        Next
        Return res
    End Function

    Public Function GetPrimaryKey(ByVal dbname As String, ByVal creator As String, ByVal Tname As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        ' The catalog and schema go through Nz, while the table name is passed as given.
        Dim rows As List(Of String()) = Names3("GetPrimaryKey", AddressOf SQLPrimaryKeysW, Nz(dbname), Nz(creator), Tname, errtext)
        If rows Is Nothing Then Return res
        ' Sorted numerically on KEY_SEQ (column 5), so a key's columns come in key order; Val puts
        ' 10 after 9, where text order would put it after 1.
        rows.Sort(Function(a, b) Val(Str0(a(5))).CompareTo(Val(Str0(b(5)))))
        For Each r As String() In rows
            Dim k As New aqtdb_PrimaryKey
            ' Column 4 is COLUMN_NAME and column 6 is PK_NAME.
            k.IndColName = Str0(r(4))
            k.PKName = Str0(r(6))
            res.Add(k)
        Next
        Return res
    End Function

    Private Function StatisticsRows(ByVal place As String, ByVal dbname As String, ByVal creator As String, ByVal Tname As String, ByVal uniqueonly As Boolean, ByRef errtext As String) As List(Of String())
        Return CatalogRows(place, Function(h As IntPtr) As Short
                                      Dim p1 As IntPtr = WStr(dbname), p2 As IntPtr = WStr(creator), p3 As IntPtr = WStr(Tname)
                                      Try
                                          ' uniqueonly selects SQL_INDEX_UNIQUE, otherwise
                                          ' SQL_INDEX_ALL; SQL_ENSURE asks for accurate
                                          ' CARDINALITY and PAGES values.
                                          Return SQLStatisticsW(h, p1, WLen(dbname), p2, WLen(creator), p3, WLen(Tname), CShort(IIf(uniqueonly, SQL_INDEX_UNIQUE, SQL_INDEX_ALL)), SQL_ENSURE)
                                      Finally
                                          FreeW(p1) : FreeW(p2) : FreeW(p3)
                                      End Try
                                  End Function, errtext)
    End Function

    ''' <summary>The columns of the table's first unique index, for drivers without SQLPrimaryKeys.</summary>
    Public Function GetPrimaryIndex(ByVal dbname As String, ByVal creator As String, ByVal Tname As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        Dim rows As List(Of String()) = StatisticsRows("GetPrimaryIndex", Nz(dbname), Nz(creator), Tname, True, errtext)
        If rows Is Nothing Then Return res
        Dim first As String = Nothing
        For Each r As String() In rows
            ' SQLStatistics columns: 4 NON_UNIQUE, 6 INDEX_NAME, 7 TYPE (0 marks the table's
            ' statistics row), 9 COLUMN_NAME.
            If Val(Str0(r(7))) = 0 Then Continue For 'SQL_TABLE_STAT row
            If Val(Str0(r(4))) <> 0 Then Continue For 'NON_UNIQUE
            ' The result set is ordered by NON_UNIQUE, TYPE, INDEX_QUALIFIER, INDEX_NAME and
            ' ORDINAL_POSITION, so each index's rows are adjacent; the first unique index is
            ' taken, and the loop ends at the next index name. Example: rows PK_a(id), PK_a(line),
            ' UX_b(code) give id and line.
            If first Is Nothing Then first = Str0(r(6))
            If Str0(r(6)) <> first Then Exit For
            Dim k As New aqtdb_PrimaryIndex
            k.PKName = first
            k.IndColName = Str0(r(9))
            res.Add(k)
        Next
        Return res
    End Function

    Public Function GetIndexes(ByVal creator As String, ByVal Tname As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        ' The catalog is always a null pointer here, and the uniqueonly argument False selects
        ' every index, unique or not.
        Dim rows As List(Of String()) = StatisticsRows("GetIndexes", Nothing, Nz(creator), Tname, False, errtext)
        If rows Is Nothing Then Return res
        Dim ix As aqtdb_Index = Nothing
        For Each r As String() In rows
            ' The table's statistics row (TYPE 0) carries no index and is skipped.
            If Val(Str0(r(7))) = 0 Then Continue For
            ' Consecutive rows with the same INDEX_QUALIFIER (column 5) and INDEX_NAME (column 6)
            ' form one index, and a change starts a new one.
            If ix Is Nothing OrElse ix.IndexName <> Str0(r(6)) OrElse ix.IndexSchema <> Str0(r(5)) Then
                ix = New aqtdb_Index
                ix.IndexSchema = Str0(r(5))
                ix.IndexName = Str0(r(6))
                ' NON_UNIQUE 0 means that the index is unique.
                ix.Unique = (Val(Str0(r(4))) = 0)
                res.Add(ix)
            End If
            Dim c As New aqtdb_IndexColumn
            c.IndexColName = Str0(r(9))
            ' Column 8 is ORDINAL_POSITION and column 9 is COLUMN_NAME.
            c.OrdinalPosition = CShort(Val(Str0(r(8))))
            ' ASC_OR_DESC is "A", "D" or NULL; only "D" counts as descending, so NULL, for an
            ' unknown order, reads as ascending.
            c.Ascending = (Str0(r(10)) <> "D")
            ix.IndexCols.Add(c)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Foreign keys of the table: fktype "P" or "F" gives the keys the table holds (its parent
    ''' tables), any other value the keys of other tables that point at it (its dependents).
    ''' </summary>
    Public Function GetForeignKeys(ByVal creator As String, ByVal Tname As String, ByVal fktype As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        ' Example: fktype "F" puts the table on the foreign-key side and lists the parents it
        ' references; "D" or "" puts it on the primary-key side and lists the tables that
        ' reference it.
        Dim fkside As Boolean = (fktype = "P" Or fktype = "F")
        Dim sch As String = Nz(creator)
        Dim rows As List(Of String()) = CatalogRows("GetForeignKeys", Function(h As IntPtr) As Short
                                                                          Dim ps As String = Nothing, pt As String = Nothing, fs As String = Nothing, ft As String = Nothing
                                                                          If fkside Then
                                                                              ' The table's schema and name fill only one side;
                                                                              ' the other side stays a null pointer, which
                                                                              ' SQLForeignKeys leaves unrestricted.
                                                                              fs = sch : ft = Tname
                                                                          Else
                                                                              ps = sch : pt = Tname
                                                                          End If
                                                                          Dim p2 As IntPtr = WStr(ps), p3 As IntPtr = WStr(pt), p5 As IntPtr = WStr(fs), p6 As IntPtr = WStr(ft)
                                                                          Try
                                                                              ' Both catalog arguments are null pointers with
                                                                              ' length 0.
                                                                              Return SQLForeignKeysW(h, IntPtr.Zero, 0, p2, WLen(ps), p3, WLen(pt), IntPtr.Zero, 0, p5, WLen(fs), p6, WLen(ft))
                                                                          Finally
                                                                              FreeW(p2) : FreeW(p3) : FreeW(p5) : FreeW(p6)
                                                                          End Try
                                                                      End Function, errtext)
        If rows Is Nothing Then Return res
        Dim fk As aqtdb_ForeignKey = Nothing
        For Each r As String() In rows
            ' SQLForeignKeys columns: 1 to 4 are the primary-key catalog, schema, table and
            ' column, and 5 to 8 the same for the foreign key; then 9 KEY_SEQ, 10 UPDATE_RULE, 11
            ' DELETE_RULE, 12 FK_NAME.
            Dim seq As Integer = CInt(Val(Str0(r(9))))
            ' A new key starts at KEY_SEQ 1 or when FK_NAME or either table name changes; any
            ' other row adds a column pair to the current key. Example: a key over (a, b) arrives
            ' as rows with KEY_SEQ 1 and 2 and gives one aqtdb_ForeignKey with two pairs, and two
            ' unnamed keys between the same tables are still split by KEY_SEQ.
            If fk Is Nothing OrElse seq <= 1 OrElse fk.f_kname <> Str0(r(12)) OrElse fk.fk_tabname <> Str0(r(7)) OrElse fk.pk_tabname <> Str0(r(3)) Then
                fk = New aqtdb_ForeignKey
                fk.pk_dbname = Str0(r(1))
                fk.pk_schema = Str0(r(2))
                fk.pk_tabname = Str0(r(3))
                fk.fk_dbname = Str0(r(5))
                fk.fk_schema = Str0(r(6))
                fk.fk_tabname = Str0(r(7))
                ' UPDATE_RULE and DELETE_RULE keep the driver's numeric codes as text, or "" when
                ' they are NULL.
                fk.upd_rule = Str0(r(10))
                fk.del_rule = Str0(r(11))
                fk.f_kname = Str0(r(12))
                res.Add(fk)
            End If
            Dim c As New aqtdb_ForeignKeyCol
            c.pkcol = Str0(r(4))
            c.fkcol = Str0(r(8))
            fk.fkcols.Add(c)
        Next
        Return res
    End Function

    Public Function GetTablePrivileges(ByVal creator As String, ByVal Tname As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        ' The catalog is always a null pointer; the result has one row for each privilege and
        ' grantee.
        Dim rows As List(Of String()) = Names3("GetTablePrivileges", AddressOf SQLTablePrivilegesW, Nothing, Nz(creator), Tname, errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim p As New aqtdb_TablePrivilege
            ' SQLTablePrivileges columns: 2 TABLE_SCHEM, 3 TABLE_NAME, 4 GRANTOR, 5 GRANTEE, 6
            ' PRIVILEGE, 7 IS_GRANTABLE.
            p.SchemaName = Str0(r(2))
            p.TableName = Str0(r(3))
            p.Grantor = Str0(r(4))
            p.Grantee = Str0(r(5))
            p.Privilege = Str0(r(6))
            p.Grantable = Str0(r(7))
            res.Add(p)
        Next
        Return res
    End Function

    Public Function GetProcedureParms(ByVal dbname As String, ByVal creator As String, ByVal Tname As String, ByRef errtext As String) As Collection
        Dim res As New Collection
        Dim cat As String = Nz(dbname), sch As String = Nz(creator)
        Dim rows As List(Of String()) = CatalogRows("GetProcedureParms", Function(h As IntPtr) As Short
                                                                             ' "%" lists every parameter and result column of the
                                                                             ' matching procedures.
                                                                             Dim p1 As IntPtr = WStr(cat), p2 As IntPtr = WStr(sch), p3 As IntPtr = WStr(Tname), p4 As IntPtr = WStr("%")
                                                                             Try
                                                                                 Return SQLProcedureColumnsW(h, p1, WLen(cat), p2, WLen(sch), p3, WLen(Tname), p4, WLen("%"))
                                                                             Finally
                                                                                 FreeW(p1) : FreeW(p2) : FreeW(p3) : FreeW(p4)
                                                                             End Try
                                                                         End Function, errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim p As New aqtdb_ProcedureParm
            ' SQLProcedureColumns columns: 4 COLUMN_NAME, 5 COLUMN_TYPE, 6 DATA_TYPE, 7 TYPE_NAME,
            ' 8 COLUMN_SIZE, 10 DECIMAL_DIGITS, 12 NULLABLE.
            p.ParmName = Str0(r(4))
            p.ParmType = CShort(Val(Str0(r(5))))
            p.ParmDataType = CShort(Val(Str0(r(6))))
            p.ParmTypeC = Str0(r(7))
            ' Capped at Integer.MaxValue before conversion, as in GetColumns.
            p.ParmPrec = CInt(Math.Min(Val(Str0(r(8))), Integer.MaxValue))
            p.ParmScale = CShort(Val(Str0(r(10))))
            ' Here nullable and unknown (NULLABLE 1 or 2) give True and only SQL_NO_NULLS gives
            ' False, which is the reverse sense of ColNull in GetColumns.
            p.ParmNull = (Val(Str0(r(12))) <> 0)
            ' Numbered by position among all rows from 1, rows for return values and result-set
            ' columns included.
            p.ParmNo = CShort(res.Count + 1)
            res.Add(p)
        Next
        Return res
    End Function

    ''' <summary>The data types of the data source (SQLGetTypeInfo).</summary>
    Public Function GetTypes(ByRef errtext As String) As Collection
        Dim res As New Collection
        ' SQL_ALL_TYPES asks for every data type that the source supports, one row each.
        Dim rows As List(Of String()) = CatalogRows("GetTypes", Function(h As IntPtr) SQLGetTypeInfoW(h, SQL_ALL_TYPES), errtext)
        If rows Is Nothing Then Return res
        For Each r As String() In rows
            Dim t As New aqtdb_Type
            ' SQLGetTypeInfo columns: 1 TYPE_NAME, 2 DATA_TYPE, 4 LITERAL_PREFIX, 6 CREATE_PARAMS.
            t.TypeName = Str0(r(1))
            t.DataType = CShort(Val(Str0(r(2))))
            t.LiteralPrefix = Str0(r(4))
            t.TypeParms = Str0(r(6))
            res.Add(t)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Allocates nothing; the connection handle comes later from AllocHandle, once EnvHandle is
    ''' set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class
