''' <summary>
''' One ODBC statement on a connection (aqtdb.CreateQuery): prepare or execute SQL, describe and
''' bind parameters, describe and fetch result columns, and keep the figures the program shows
''' for running queries. Every value travels as UTF-16 text (SQL_C_WCHAR).
''' </summary>
<System.Runtime.InteropServices.ProgId("aqtquery_NET.aqtquery")> _
Public Class aqtquery
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Value for SetAsyncMode: 0 turns asynchronous execution off, so driver calls block and Run
    ''' never has to loop.
    ''' </summary>
    Public Enum SQLSetStmtAttrConstants
        SQL_ASYNC_ENABLE_OFF = 0
    End Enum

    ''' <summary>
    ''' ODBC statement attribute identifiers, passed through SetAttr to SQLSetStmtAttrW;
    ''' SQL_DESC_TYPE_NAME is the field identifier GetColInfo asks SQLColAttributeW for.
    ''' </summary>
    Const SQL_ATTR_QUERY_TIMEOUT As Integer = 0
    Const SQL_ATTR_MAX_ROWS As Integer = 1
    Const SQL_ATTR_ASYNC_ENABLE As Integer = 4
    Const SQL_ATTR_CURSOR_TYPE As Integer = 6
    Const SQL_ATTR_CONCURRENCY As Integer = 7
    Const SQL_CONCUR_READ_ONLY As Integer = 1
    Const SQL_SOPT_SS_DEFER_PREPARE As Integer = 1228
    Const SQL_DESC_TYPE_NAME As Short = 14

    ''' <summary>
    ''' Owning connection, set by Init; Nothing before that, which Options and CloseQuery check for.
    ''' </summary>
    Private mvarDb As aqtdb
    ''' <summary>
    ''' Statement handle allocated in Init and used by every ODBC call here; FreeStatement sets it
    ''' back to IntPtr.Zero.
    ''' </summary>
    Private hstmt As IntPtr
    Private mvarKey As String = ""
    Private mvarSql As String = ""
    ''' <summary>
    ''' Filled by GetColInfo; UnBindCols and NextResults replace it with an empty collection so the
    ''' next fetch describes the columns again.
    ''' </summary>
    Private mvarColumns As New Collection
    Private mvarParms As New Collection
    ''' <summary>
    ''' Unmanaged memory from BindParms, two entries per parameter in order: value buffer, then
    ''' indicator. GetParmValue depends on this layout. The driver reads these at execute time, so
    ''' they live until the next bind, ClearParms or FreeStatement.
    ''' </summary>
    Private parmbufs As New List(Of IntPtr)
    ''' <summary>
    ''' Comes from SQLNumParams in Prepare or from the Parms count in AddParm; GetParmInfo describes
    ''' this many parameters.
    ''' </summary>
    Private mvarNumParms As Short
    Private errmsg As String = ""
    Private mvarSQLState As String = ""
    Private diaginfo As String = ""
    ''' <summary>
    ''' Set by AbortQuery and PauseQuery. FetchOne polls them in a loop that pumps window messages,
    ''' so UI handlers can change them while a fetch waits.
    ''' </summary>
    Private aborted As Boolean
    Private paused As Boolean
    ''' <summary>
    ''' numexecs grows with each ExecDirect or Execute; numfetches is reset there and counts
    ''' complete rows returned by FetchOne.
    ''' </summary>
    Private numexecs As Integer
    Private numfetches As Long
    ''' <summary>
    ''' Zero means the result columns are not described yet; FetchOne and BindColSimple then call
    ''' GetColInfo.
    ''' </summary>
    Private numcols As Short
    ''' <summary>
    ''' Default value-length cap for FetchOne when its own maxlen is 0.
    ''' </summary>
    Private maxcollen As Integer
    Private simple_utf8 As Boolean
    Private commit_on_close As Boolean
    Private lobfileseq As Short
    Private bindtofile As New List(Of Short)
    ''' <summary>
    ''' Text shown for the query: Open, Prepared, Executing, Executed, Fetching, Paused, Fetched,
    ''' Failed, Cancelled or Closed. Starting reads it to decide whether to restart the timer.
    ''' </summary>
    Private status As String = "Open"
    ''' <summary>
    ''' Thread that last ran Init or started an execute.
    ''' </summary>
    Private thread As System.Threading.Thread
    ''' <summary>
    ''' Optional label that Run updates with elapsed seconds while the driver is still executing.
    ''' </summary>
    Private statuslabel As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Restarted by Prepare and by each execute, except one that follows a prepare directly;
    ''' stopped when fetching reaches the end and in FreeStatement.
    ''' </summary>
    Private timer As New System.Diagnostics.Stopwatch

    Public ReadOnly Property ObjectKey() As String
        Get
            ObjectKey = mvarKey
        End Get
    End Property

    Public Function GetKey() As String
        GetKey = mvarKey
    End Function

    Public ReadOnly Property sql() As String
        Get
            sql = mvarSql
        End Get
    End Property

    Public ReadOnly Property Columns() As Collection
        Get
            Columns = mvarColumns
        End Get
    End Property

    Public ReadOnly Property Parms() As Collection
        Get
            Parms = mvarParms
        End Get
    End Property

    Public ReadOnly Property numparms() As Short
        Get
            numparms = mvarNumParms
        End Get
    End Property

    Public ReadOnly Property Options() As aqtoptions
        Get
            ' Before Init there is no connection, so no options.
            If mvarDb Is Nothing Then Return Nothing
            Options = mvarDb.Options
        End Get
    End Property

    Public Function GetError() As String
        GetError = errmsg
    End Function

    Public Function GetSQLState() As String
        GetSQLState = mvarSQLState
    End Function

    ''' <summary>The informational messages (SQL_SUCCESS_WITH_INFO) of the last call.</summary>
    Public Function GetDiagInfo() As String
        GetDiagInfo = diaginfo
    End Function

    ''' <summary>
    ''' Called at the start of each operation so messages from an earlier call are not reported
    ''' against the new one.
    ''' </summary>
    Public Sub ResetDiagInfo()
        diaginfo = ""
        errmsg = ""
        mvarSQLState = ""
    End Sub

    Public Function IsAborted() As Boolean
        IsAborted = aborted
    End Function

    Public Function GetNumExecs() As Integer
        GetNumExecs = numexecs
    End Function

    Public Function GetNumFetches() As Long
        GetNumFetches = numfetches
    End Function

    Public Function GetStatus() As String
        GetStatus = status
    End Function

    Public Function GetThread() As System.Threading.Thread
        GetThread = thread
    End Function

    ''' <summary>Seconds since the last execute started (the first execute of a prepared statement from its prepare).</summary>
    Public Function GetQueryTime() As Double
        GetQueryTime = timer.Elapsed.TotalSeconds
    End Function

    ''' <summary>
    ''' Only rowsfetched, the elapsed times and numcells carry values; the other outputs are always
    ''' 0. numcells is rows times described columns, e.g. 200 rows of 5 columns gives 1000, and it
    ''' drops to 0 once UnBindCols or NextResults clears numcols.
    ''' </summary>
    Public Sub GetQueryStats(ByRef rowsfetched As Long, ByRef maxrowsallowed As Integer, ByRef messagetype As Long, ByRef elapsedtime As Single, ByRef elapsedtime2 As Single, ByRef flushtimes As Single, ByRef bufferfilltime As Single, ByRef buffergetfieldtime As Single, ByRef numcells As Single, ByRef insertbatchbufferused As Single, ByRef bufferflushcount As Single)
        rowsfetched = numfetches
        maxrowsallowed = 0
        messagetype = 0
        elapsedtime = CSng(timer.Elapsed.TotalSeconds)
        elapsedtime2 = elapsedtime
        flushtimes = 0
        bufferfilltime = 0
        buffergetfieldtime = 0
        numcells = CSng(numfetches * numcols)
        insertbatchbufferused = 0
        bufferflushcount = 0
    End Sub

    Public Sub SetQueryStatusLabel(ByVal label As System.Windows.Forms.ToolStripStatusLabel)
        statuslabel = label
    End Sub

    Public Sub SetCommitOnQueryClose(ByVal seton As Boolean)
        commit_on_close = seton
    End Sub

    Public Sub SetLobFileSeq(ByVal seq As Short)
        lobfileseq = seq
    End Sub

    ''' <summary>
    ''' Each column number is recorded once; repeated calls for the same column add nothing.
    ''' </summary>
    Public Sub SetColBindToFile(ByVal colno As Short)
        If Not bindtofile.Contains(colno) Then bindtofile.Add(colno)
    End Sub

    ''' <summary>
    ''' Called by the connection with the key it files the query under. If allocation fails there is
    ''' no statement handle to ask, so the diagnostics come from the connection handle, and the
    ''' method returns False with errmsg and the SQLSTATE set.
    ''' </summary>
    Friend Function Init(ByVal db As aqtdb, ByVal key As String) As Boolean
        Dim rc As Short
        mvarDb = db
        mvarKey = key
        thread = System.Threading.Thread.CurrentThread
        rc = SQLAllocStmt(db.DbcHandle, hstmt)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            Dim st As String = ""
            errmsg = "Unable to allocate a statement handle " & DiagRecords(SQL_HANDLE_DBC, db.DbcHandle, st)
            mvarSQLState = st
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps errmsg, the SQLSTATE and the informational text in step with a return code, and
    ''' gives the code back.
    ''' </summary>
    Private Function Check(ByVal place As String, ByVal rc As Short) As Short
        ' SQL_SUCCESS sets the SQLSTATE to "00000" but leaves diaginfo as it was.
        ' SQL_NO_DATA_FOUND clears only errmsg. Any other code reads the statement's diagnostic
        ' records, marks the text as cancelled when AbortQuery ran, and hands it to the
        ' connection's error text and trace.
        Dim st As String = ""
        If rc = SQL_SUCCESS Then
            errmsg = ""
            mvarSQLState = "00000"
        ElseIf rc = SQL_SUCCESS_WITH_INFO Then
            diaginfo = DiagRecords(SQL_HANDLE_STMT, hstmt, st)
            mvarSQLState = st
            errmsg = ""
        ElseIf rc = SQL_NO_DATA_FOUND Then
            errmsg = ""
        Else
            errmsg = DiagRecords(SQL_HANDLE_STMT, hstmt, st)
            mvarSQLState = st
            If aborted Then
                errmsg = "Query cancelled. " & errmsg
                ' A cancelled call whose driver gave no SQLSTATE still reports S1008, the ODBC 2
                ' state for a cancelled operation.
                If st = "" Then mvarSQLState = "S1008"
            End If
            ' With no diagnostic records, the place and code form the message, e.g. "SQLExecute
            ' failed, rc=-1".
            If errmsg = "" Then errmsg = place & " failed, rc=" & rc
            If Not mvarDb Is Nothing Then
                mvarDb.SetErrorText(errmsg)
                mvarDb.mod_trace("Error in " & place, errmsg, mvarSql)
            End If
        End If
        Return rc
    End Function

    ''' <summary>Repeats an asynchronous call while the driver reports it still executing.</summary>
    Private Function Run(ByVal place As String, ByVal f As Func(Of Short)) As Short
        ' Under ODBC asynchronous execution, the same call has to be repeated until the driver
        ' stops returning SQL_STILL_EXECUTING. Between tries, DoEvents keeps the window responsive
        ' and lets AbortQuery run, and the 20 ms sleep avoids a busy spin. Only the final code
        ' goes through Check.
        Dim rc As Short = f()
        Do While rc = SQL_STILL_EXECUTING
            If Not statuslabel Is Nothing Then statuslabel.Text = "Executing SQL (" & CInt(timer.Elapsed.TotalSeconds) & " secs)"
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(20)
            rc = f()
        Loop
        Return Check(place, rc)
    End Function

    Private Function SetAttr(ByVal place As String, ByVal attr As Integer, ByVal value As Long) As Integer
        ' Integer attributes travel in the pointer argument itself, so SetQueryTimeout(30) passes
        ' a ValuePtr of 30, with SQL_IS_UINTEGER as the length.
        Return Check(place, SQLSetStmtAttrW(hstmt, attr, New IntPtr(value), SQL_IS_UINTEGER))
    End Function

    Public Function SetAsyncMode(ByVal mode As Object) As Integer
        ' CLng lets the caller pass an enum member or any number.
        Return SetAttr("SetAsyncMode", SQL_ATTR_ASYNC_ENABLE, CLng(mode))
    End Function

    Public Function SetCursorType(ByVal cursortype As Integer) As Integer
        Return SetAttr("SetCursorType", SQL_ATTR_CURSOR_TYPE, cursortype)
    End Function

    Public Function SetConcurrencyReadOnly() As Integer
        Return SetAttr("SetConcurrencyReadOnly", SQL_ATTR_CONCURRENCY, SQL_CONCUR_READ_ONLY)
    End Function

    ''' <summary>SQL Server's deferred prepare; other drivers refuse the attribute (non-zero).</summary>
    Public Function SetDeferredPrepare(ByVal seton As Boolean) As Integer
        ' Any non-zero result is kept in errmsg by Check like other errors.
        Return SetAttr("SetDeferredPrepare", SQL_SOPT_SS_DEFER_PREPARE, IIf(seton, 1, 0))
    End Function

    Public Function SetMaxRows(ByVal maxrows As Long) As Integer
        Return SetAttr("SetMaxRows", SQL_ATTR_MAX_ROWS, maxrows)
    End Function

    Public Function SetQueryTimeout(ByVal seconds As Integer) As Integer
        Return SetAttr("SetQueryTimeout", SQL_ATTR_QUERY_TIMEOUT, seconds)
    End Function

    ''' <summary>
    ''' Common start of ExecDirect and Execute. When the status is still "Prepared", the timer keeps
    ''' running from Prepare, so the first execute's time includes the prepare. Once the status
    ''' changes, later executes restart the timer.
    ''' </summary>
    Private Sub Starting(ByVal what As String)
        ResetDiagInfo()
        aborted = False
        numexecs += 1
        numfetches = 0
        If status <> "Prepared" Then timer.Restart()
        status = what
        thread = System.Threading.Thread.CurrentThread
    End Sub

    ''' <summary>After an execute: row counts go to the connection's update figures.</summary>
    Private Sub Executed(ByVal rc As Short)
        ' A statement with no result columns only changed rows, so SQLRowCount (or -1 when
        ' unknown) goes to the connection's update figures; otherwise the query waits to be
        ' fetched.
        If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then
            Dim nc As Short = 0
            SQLNumResultCols(hstmt, nc)
            If nc = 0 Then mvarDb.CountUpdate(GetNumRows())
            status = IIf(nc = 0, "Executed", "Fetching").ToString
        Else
            status = "Failed"
        End If
    End Sub

    ''' <summary>
    ''' The SQL goes to the driver as unmanaged UTF-16 with an explicit character count, so no
    ''' terminator is relied on.
    ''' </summary>
    Public Function ExecDirect(ByVal sqltext As String) As Integer
        Dim p As IntPtr
        Dim rc As Short
        mvarSql = sqltext
        Starting("Executing")
        mvarDb.mod_trace("ExecDirect", sqltext)
        p = WStr(sqltext)
        Try
            ' Run may call the lambda several times with the same pointer, so the text is freed
            ' only after Run returns, and in Finally so an exception does not leak it.
            rc = Run("SQLExecDirect", Function() SQLExecDirectWP(hstmt, p, Len(sqltext)))
        Finally
            FreeW(p)
        End Try
        Executed(rc)
        Return rc
    End Function

    ''' <summary>
    ''' Prepare does not count an execute or reset numfetches. It marks the status "Prepared" so the
    ''' next Execute keeps this timer running.
    ''' </summary>
    Public Function Prepare(ByVal sqltext As String) As Integer
        Dim p As IntPtr
        Dim rc As Short
        mvarSql = sqltext
        ResetDiagInfo()
        status = "Prepared"
        timer.Restart()
        mvarDb.mod_trace("Prepare", sqltext)
        p = WStr(sqltext)
        Try
            rc = Check("SQLPrepare", SQLPrepareWP(hstmt, p, Len(sqltext)))
        Finally
            FreeW(p)
        End Try
        If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then
            Dim n As Short = 0
            ' If SQLNumParams fails, the earlier parameter count stays.
            If SQLNumParams(hstmt, n) = SQL_SUCCESS Then mvarNumParms = n
        End If
        Return rc
    End Function

    ''' <summary>Runs the prepared statement; severe_error comes back True when the statement failed
    ''' for a reason other than no data.</summary>
    Public Function Execute(ByRef severe_error As Boolean) As Short
        Dim rc As Short
        Starting("Executing")
        mvarDb.mod_trace("Execute", mvarSql)
        rc = Run("SQLExecute", Function() SQLExecute(hstmt))
        ' SQL_NO_DATA_FOUND, for example a searched UPDATE that matched no rows, is not treated as
        ' severe.
        severe_error = (rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO And rc <> SQL_NO_DATA_FOUND)
        Executed(rc)
        Return rc
    End Function

    ''' <summary>The rows the last statement changed (SQLRowCount), -1 when not known.</summary>
    Public Function GetNumRows() As Integer
        Dim n As IntPtr
        If SQLRowCount(hstmt, n) <> SQL_SUCCESS Then Return -1
        ' SQLRowCount gives a SQLLEN; it is clamped into an Integer, e.g. 5,000,000,000 becomes
        ' Integer.MaxValue, and anything below -1 becomes -1.
        Return CInt(Math.Max(Math.Min(n.ToInt64, Integer.MaxValue), -1))
    End Function

    ''' <summary>A numeric header field of the statement's diagnostics (e.g. 3, SQL_DIAG_ROW_COUNT).</summary>
    Public Function GetDiagFieldI(ByVal fieldid As Integer) As Integer
        Dim v As Long = 0
        Dim l As Short
        ' Record 0 is the diagnostic header, read into an 8-byte Long. A failed call returns 0, so
        ' 0 may also mean the field could not be read.
        If SQLGetDiagFieldL(SQL_HANDLE_STMT, hstmt, 0, CShort(fieldid), v, 8, l) <> SQL_SUCCESS Then Return 0
        Return CInt(Math.Max(Math.Min(v, Integer.MaxValue), Integer.MinValue))
    End Function

    ''' <summary>Describes the prepared statement's parameters (SQLDescribeParam) into Parms.
    ''' Drivers that cannot describe them get VARCHAR(255) input parameters.</summary>
    Public Function GetParmInfo() As Integer
        ' Rebuilds Parms from scratch, so values set earlier are lost. Parameters are named Parm1,
        ' Parm2 and so on, and all are input. A parameter the driver cannot describe keeps the
        ' aqtparminfo defaults for scale and nullability. The method always returns SQL_SUCCESS
        ' with errmsg cleared.
        Dim i As Short
        Dim sqltype As Short, scale As Short, nullable As Short
        Dim size As IntPtr
        Dim rc As Short
        ResetDiagInfo()
        mvarParms = New Collection
        For i = 1 To mvarNumParms
            Dim p As New aqtparminfo
            rc = SQLDescribeParam(hstmt, i, sqltype, size, scale, nullable)
            If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then
                p.parmtype = sqltype
                p.parmprec = CInt(Math.Min(size.ToInt64, Integer.MaxValue))
                p.parmscale = scale
                p.parmnulls = (nullable <> 0)
            Else
                p.parmtype = SQL_VARCHAR
                p.parmprec = 255
            End If
            p.parmname = "Parm" & i
            p.parmptype = SQL_PARAM_INPUT
            mvarParms.Add(p)
        Next
        errmsg = ""
        Return SQL_SUCCESS
    End Function

    ''' <summary>
    ''' Drops the parameter definitions, their unmanaged buffers and the driver's parameter
    ''' bindings, so the next BindParms starts empty.
    ''' </summary>
    Public Sub ClearParms()
        FreeParmBuffers()
        mvarParms = New Collection
        mvarNumParms = 0
        SQLFreeStmt(hstmt, SQL_RESET_PARAMS)
    End Sub

    Public Sub AddParm(ByVal name As String, ByVal parmtype As Short, ByVal prec As Integer, ByVal scale As Short, ByVal nulls As Boolean, ByVal ptype As Short)
        Dim p As New aqtparminfo
        p.parmname = name
        p.parmtype = parmtype
        p.parmprec = prec
        p.parmscale = scale
        p.parmnulls = nulls
        ' A ptype of 0 means an input parameter.
        p.parmptype = IIf(ptype = 0, SQL_PARAM_INPUT, ptype)
        mvarParms.Add(p)
        mvarNumParms = CShort(mvarParms.Count)
    End Sub

    Public Function SetParmValue(ByVal parmno As Integer, ByVal value As String) As Short
        If parmno < 1 Or parmno > mvarParms.Count Then
            errmsg = "Parameter " & parmno & " does not exist"
            ' This error does not pass through Check, so the SQLSTATE and the connection's error
            ' text stay as they were.
            Return SQL_ERROR
        End If
        CType(mvarParms(parmno), aqtparminfo).parmvalue = value
        Return SQL_SUCCESS
    End Function

    ''' <summary>Sets the parameter values (indexed from 1, or from 0 when the array is one short)
    ''' and binds them.</summary>
    Public Function SetParms(ByVal values() As String) As Short
        ' With three parameters, an array values(0 To 2) has UBound 2, below 3, so the offset is
        ' -1 and parameter i takes values(i-1). An array values(0 To 3) uses values(1) to
        ' values(3) and ignores values(0). Parameters past the end of a short array become NULL. A
        ' Nothing array keeps the current values and only binds again.
        Dim i As Integer
        Dim offset As Integer = 0
        If Not values Is Nothing Then
            If UBound(values) < mvarParms.Count Then offset = -1
            For i = 1 To mvarParms.Count
                If i + offset <= UBound(values) Then SetParmValue(i, values(i + offset)) Else SetParmValue(i, Nothing)
            Next
        End If
        Return BindParms(True)
    End Function

    Private Sub FreeParmBuffers()
        For Each p As IntPtr In parmbufs
            System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
        Next
        parmbufs.Clear()
    End Sub

    ''' <summary>
    ''' Binds every parameter in Parms as UTF-16 text. Output parameters get a buffer of their
    ''' size and the length SQL_NTS, read back by GetParmValue. dobind False only checks the
    ''' values are set.
    ''' </summary>
    Public Function BindParms(ByVal dobind As Boolean) As Short
        Dim i As Short
        Dim rc As Short
        ResetDiagInfo()
        If Not dobind Then Return SQL_SUCCESS
        ' Earlier buffers are released only here, just before new ones replace them.
        FreeParmBuffers()
        For i = 1 To CShort(mvarParms.Count)
            Dim p As aqtparminfo = CType(mvarParms(i), aqtparminfo)
            Dim v As String = p.parmvalue
            Dim chars As Integer = IIf(v Is Nothing, 0, Len(v))
            ' Output and input/output parameters need room for whatever the driver writes back: at
            ' least 4000 characters or their precision. An output parameter of precision 10
            ' holding "ab" gets 4000 characters, so buflen is 8002 bytes.
            If p.parmptype <> SQL_PARAM_INPUT Then chars = Math.Max(chars, Math.Max(p.parmprec, 4000))
            Dim buflen As Integer = (chars + 1) * 2
            Dim buf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(buflen)
            Dim ind As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
            parmbufs.Add(buf)
            parmbufs.Add(ind)
            ' The buffer starts with a terminator, so an output buffer the driver never fills
            ' reads back as empty text.
            System.Runtime.InteropServices.Marshal.WriteInt16(buf, 0, 0)
            If v Is Nothing Then
                System.Runtime.InteropServices.Marshal.WriteInt64(ind, SQL_NULL_DATA)
            Else
                Dim b() As Byte = System.Text.Encoding.Unicode.GetBytes(v & ChrW(0))
                System.Runtime.InteropServices.Marshal.Copy(b, 0, buf, b.Length)
                ' An input value's length is its byte count without the terminator, e.g. "abc"
                ' gives 6. Other parameters get SQL_NTS, which GetParmValue reads as "driver wrote
                ' nothing".
                System.Runtime.InteropServices.Marshal.WriteInt64(ind, IIf(p.parmptype = SQL_PARAM_INPUT, b.Length - 2, SQL_NTS))
            End If
            Dim sqltype As Short = p.parmtype
            If sqltype = 0 Then sqltype = SQL_VARCHAR
            Dim colsize As Long = p.parmprec
            ' Without a precision, the column size is the value's length, e.g. "hello" gives 5;
            ' NULL or empty text gives 1.
            If colsize <= 0 Then colsize = Math.Max(chars, 1)
            rc = Check("SQLBindParameter", SQLBindParameterIP(hstmt, i, p.parmptype, SQL_C_WCHAR, sqltype, New IntPtr(colsize), p.parmscale, buf, New IntPtr(buflen), ind))
            ' The first failed bind stops the loop; later parameters stay unbound, while the
            ' buffers made so far stay listed for the next free.
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rc
        Next
        Return SQL_SUCCESS
    End Function

    ''' <summary>The value of a bound (output) parameter after Execute; Nothing for NULL.</summary>
    Public Function GetParmValue(ByVal parmno As Integer) As String
        ' Parameter 3 reads its value from parmbufs(4) and its indicator from parmbufs(5). A
        ' parameter that was never bound gives Nothing.
        Dim k As Integer = (parmno - 1) * 2
        If parmno < 1 Or k + 1 >= parmbufs.Count Then Return Nothing
        Dim n As Long = System.Runtime.InteropServices.Marshal.ReadInt64(parmbufs(k + 1))
        If n = SQL_NULL_DATA Then Return Nothing
        ' Driver fault: MariaDB Connector/ODBC (seen in 3.1.15) writes an output parameter bound as
        ' SQL_C_WCHAR as the server's UTF-8 bytes, n being their byte count. While n is still SQL_NTS
        ' the driver wrote nothing (no out values yet, or a statement without this marker), and the
        ' buffer holds the UTF-16 value that was bound.
        If n <> SQL_NTS And InStr(1, mvarDb.Properties.Driver_name, "maodbc", CompareMethod.Text) > 0 Then
            Dim b(CInt(n) - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(parmbufs(k), b, 0, CInt(n))
            Return System.Text.Encoding.UTF8.GetString(b)
        End If
        ' The text is read up to its terminator. For an input parameter this is the value that was
        ' bound.
        Return System.Runtime.InteropServices.Marshal.PtrToStringUni(parmbufs(k))
    End Function

    ''' <summary>Describes the result columns into Columns and gives their number.</summary>
    Public Function GetColInfo(ByRef ncols As Integer) As Short
        Dim rc As Short
        Dim i As Short
        ' 1026 bytes holds 512 UTF-16 characters plus a terminator. SQLDescribeColW takes its
        ' buffer length in characters (512), and SQLColAttributeW takes it in bytes (1024).
        Dim namebuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(1026)
        Dim namelen As Short, sqltype As Short, scale As Short, nullable As Short
        Dim size As IntPtr
        Dim n As Short = 0
        ResetDiagInfo()
        mvarColumns = New Collection
        ' Each early Return still runs Finally, so the name buffer is always freed. Columns is
        ' replaced up front, so after a failure it holds only the columns described so far.
        Try
            rc = Check("SQLNumResultCols", SQLNumResultCols(hstmt, n))
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rc
            For i = 1 To n
                rc = Check("SQLDescribeCol", SQLDescribeColWP(hstmt, i, namebuf, 512, namelen, sqltype, size, scale, nullable))
                If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rc
                Dim c As New aqtcolinfo
                c.ColNo = i
                ' namelen is the full name length in characters, and can exceed what fitted in the
                ' buffer, hence the cap at 512.
                c.colname = System.Runtime.InteropServices.Marshal.PtrToStringUni(namebuf, Math.Min(CInt(namelen), 512))
                c.coltype = sqltype
                c.colprec = CInt(Math.Min(size.ToInt64, Integer.MaxValue))
                c.colscale = scale
                c.colnulls = nullable
                c.collen = c.colprec
                Dim tl As Short
                Dim num As IntPtr
                ' The type name length comes back in bytes, so it is halved into characters. On
                ' any result other than SQL_SUCCESS, colptype keeps its default.
                If SQLColAttributeW(hstmt, i, SQL_DESC_TYPE_NAME, namebuf, 1024, tl, num) = SQL_SUCCESS Then
                    c.colptype = System.Runtime.InteropServices.Marshal.PtrToStringUni(namebuf, Math.Min(tl \ 2, 512))
                End If
                mvarColumns.Add(c)
            Next
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(namebuf)
        End Try
        ' numcols is set only after every column is described, which tells FetchOne the
        ' description is complete.
        numcols = n
        ncols = n
        Return SQL_SUCCESS
    End Function

    ''' <summary>
    ''' Prepares fetching: maxlen caps each value's length (0 none). Values are read with
    ''' SQLGetData, so large objects come back inline and no LOB files are written
    ''' (lobs_this_time is False).
    ''' </summary>
    Public Function BindCols(ByVal caller As String, ByVal maxlen As Integer, ByVal showblobsasfiles As Boolean, ByRef lobs_this_time As Boolean, ByVal always_show_blobs_as_files As Boolean, ByVal tofile As Boolean) As Short
        ' An existing column description is reused; GetColInfo runs only when Columns is empty.
        maxcollen = maxlen
        lobs_this_time = False
        If mvarColumns.Count = 0 Then
            Dim n As Integer
            Return GetColInfo(n)
        End If
        Return SQL_SUCCESS
    End Function

    ''' <summary>
    ''' Resetting numcols makes the next FetchOne describe the columns again.
    ''' </summary>
    Public Sub UnBindCols()
        SQLFreeStmt(hstmt, SQL_UNBIND)
        mvarColumns = New Collection
        numcols = 0
    End Sub

    ''' <summary>
    ''' Fetches the next row into values (indexed from 1; Nothing for NULL). Gives 0 for a row,
    ''' 100 at the end, or the ODBC error code with GetError set. maxlen caps the length of each
    ''' value unless nomaxcol; rtrim trims trailing blanks.
    ''' </summary>
    Public Function FetchOne(ByRef values() As String, Optional ByVal maxlen As Integer = 0, Optional ByVal p2 As Object = Nothing, Optional ByVal dateconv As Boolean = False, Optional ByVal show_len As Boolean = False, Optional ByVal showblobs As Boolean = True, Optional ByVal nomaxcol As Boolean = False, Optional ByVal ascii_conv As Boolean = False, Optional ByVal rtrim As Boolean = False, Optional ByVal lobdir As String = "", Optional ByVal lobtype As String = "", Optional ByVal blobprefix As Object = Nothing, Optional ByVal ebcdic As Boolean = False, Optional ByVal p13 As Boolean = False) As Integer
        ' The order of checks: wait while paused, stop when cancelled, describe the columns if
        ' needed, then fetch. A statement without result columns, such as an UPDATE, returns
        ' SQL_NO_DATA_FOUND without fetching.
        Dim rc As Short
        Dim isnull As Boolean
        Do While paused And Not aborted
            status = "Paused"
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        Loop
        If aborted Then
            errmsg = "Query cancelled"
            ' A cancelled fetch ends like a normal end of data; callers tell the two apart through
            ' IsAborted or errmsg.
            Return SQL_NO_DATA_FOUND
        End If
        If numcols = 0 Then
            Dim n As Integer
            rc = GetColInfo(n)
            If rc <> SQL_SUCCESS Then Return rc
            If n = 0 Then Return SQL_NO_DATA_FOUND
        End If
        status = "Fetching"
        rc = Run("SQLFetch", Function() SQLFetch(hstmt))
        If rc = SQL_NO_DATA_FOUND Then
            status = "Fetched"
            ' The timer stops here, so GetQueryTime then reports the whole run from execute to the
            ' last row.
            timer.Stop()
            Return rc
        End If
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rc
        ' The cap comes from the call, else from BindCols or BindColSimple; nomaxcol removes it
        ' entirely.
        If maxlen = 0 Then maxlen = maxcollen
        If nomaxcol Then maxlen = 0
        ' The array is only ever grown: values(0) is unused, and a reused larger array keeps
        ' entries past numcols from earlier rows.
        If values Is Nothing OrElse UBound(values) < numcols Then ReDim values(numcols)
        For i As Integer = 1 To numcols
            Dim v As String = GetDataString(hstmt, i, isnull, rc, maxlen)
            ' A failed column read ends the row through Check, so errmsg is set and numfetches
            ' does not count the row.
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return Check("SQLGetData", rc)
            ' EBCDIC translation runs before trimming, so blanks are trimmed after they have been
            ' translated.
            If Not v Is Nothing AndAlso ebcdic Then v = Translate_EBCDIC_Ascii(v, True)
            If Not v Is Nothing AndAlso rtrim Then v = Microsoft.VisualBasic.RTrim(v)
            values(i) = v
        Next
        numfetches += 1
        Return SQL_SUCCESS
    End Function

    ''' <summary>Fetching for a one-column export: limit is the byte size of the caller's buffer,
    ''' utf8 True writes UTF-16 bytes, else single-byte code page 1252.</summary>
    Public Function BindColSimple(ByVal limit As Integer, ByVal utf8 As Boolean) As Short
        ' Stores the encoding choice and byte limit for FetchSimple, describing the columns only
        ' if that has not been done yet.
        Dim n As Integer
        simple_utf8 = utf8
        maxcollen = limit
        If numcols = 0 Then Return GetColInfo(n)
        Return SQL_SUCCESS
    End Function

    Public Function FetchSimple(ByRef outbuf() As Byte, ByVal limit As Integer, ByRef outlen As Short) As Short
        Dim vals() As String = Nothing
        Dim rc As Integer
        outlen = 0
        ' The seventh argument, nomaxcol True, fetches the whole value; only the byte limit below
        ' truncates it. Only column 1 is used.
        rc = FetchOne(vals, 0, Nothing, False, False, True, True)
        If rc <> SQL_SUCCESS Then Return CShort(rc)
        ' NULL returns success with outlen 0, the same as an empty value.
        If vals(1) Is Nothing Then Return SQL_SUCCESS
        Dim b() As Byte
        If simple_utf8 Then
            b = System.Text.Encoding.Unicode.GetBytes(vals(1))
        Else
            b = System.Text.Encoding.GetEncoding(1252).GetBytes(vals(1))
        End If
        ' outlen is a Short, so at most 32767 bytes are copied. "héllo" is 10 bytes in UTF-16, so
        ' a limit of 8 copies 8; in code page 1252 it is 5 bytes, so all 5 are copied.
        Dim n As Integer = Math.Min(Math.Min(b.Length, limit), Math.Min(outbuf.Length, Short.MaxValue))
        Array.Copy(b, outbuf, n)
        outlen = CShort(n)
        Return SQL_SUCCESS
    End Function

    ''' <summary>Moves to the next result set; True when there is one.</summary>
    Public Function NextResults() As Boolean
        ' The column description is cleared whether or not another result set exists. When one
        ' exists, Executed counts its rows if it has no columns and sets the status; at the end,
        ' the status is left as it was.
        Dim rc As Short = Run("SQLMoreResults", Function() SQLMoreResults(hstmt))
        mvarColumns = New Collection
        numcols = 0
        If rc = SQL_SUCCESS Or rc = SQL_SUCCESS_WITH_INFO Then
            Executed(rc)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Besides SQLCancel, the flag makes FetchOne stop at its next call and makes Check mark errors
    ''' as cancelled. Clearing paused lets a waiting FetchOne leave its loop.
    ''' </summary>
    Public Sub AbortQuery()
        aborted = True
        paused = False
        status = "Cancelled"
        SQLCancel(hstmt)
    End Sub

    Public Sub PauseQuery()
        ' Takes effect when FetchOne is next called; it then waits until UnPauseQuery or
        ' AbortQuery.
        paused = True
    End Sub

    Public Sub UnPauseQuery()
        paused = False
    End Sub

    ''' <summary>Closes the cursor; the statement can be executed again.</summary>
    Public Sub CloseStmt()
        ' SQL_CLOSE ends the open cursor, but the prepared statement and its parameter bindings
        ' remain.
        SQLFreeStmt(hstmt, SQL_CLOSE)
        status = "Closed"
    End Sub

    Friend Sub FreeStatement()
        ' The zero check lets FreeStatement run more than once. The parameter buffers are freed
        ' only after the handle, so no live statement still refers to them.
        If hstmt <> IntPtr.Zero Then SQLFreeHandle(SQL_HANDLE_STMT, hstmt)
        hstmt = IntPtr.Zero
        FreeParmBuffers()
        timer.Stop()
        status = "Closed"
    End Sub

    ''' <summary>
    ''' Frees the statement and takes the query off its connection's list. A query set to commit
    ''' on close commits the connection's work first.
    ''' </summary>
    Public Sub CloseQuery(Optional ByVal caller As String = "", Optional ByVal remove As Boolean = True)
        ' A query that was never initialized has nothing to free. The statement is freed before
        ' any commit, and the query is removed from the connection's list last. remove False keeps
        ' it on the list.
        If mvarDb Is Nothing Then Exit Sub
        mvarDb.mod_trace("CloseQuery", caller, mvarKey)
        FreeStatement()
        If commit_on_close Then mvarDb.Commit()
        If remove Then mvarDb.RemoveQuery(Me)
    End Sub

    ''' <summary>
    ''' The query has no connection or statement handle until the connection calls Init.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class
