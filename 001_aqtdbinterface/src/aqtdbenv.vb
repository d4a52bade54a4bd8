Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible under this ProgId, and a MarshalByRefObject, so callers in another AppDomain work on
''' this one instance by reference.
''' </summary>
<ProgId("aqtdbenv_NET.aqtdbenv")> _
Public Class aqtdbenv
    Inherits MarshalByRefObject

    Private mvarEnvHandle As IntPtr
    Private registered As Boolean
    Private errmsg As String
    Private batchmode As Boolean
    Private dbugfile As String
    Private dbug As Boolean
    Friend last_query_results() As String

    Private conn_no As Integer

    Const SQL_OPT_TRACE = 104
    Const SQL_OPT_TRACEFILE = 105
    Const SQL_OPT_TRACE_OFF = 0
    Const SQL_OPT_TRACE_ON = 1
    Const SQL_OPT_TRACE_DEFAULT = 0
    Const SQL_OPT_TRACE_FILE_DEFAULT = "\\SQL.LOG"
    Private mvarConnections As Collection
    Private pid As Integer

    Public Property Connections() As Collection
        Get
            Connections = mvarConnections
        End Get
        Set(ByVal vNewValue As Collection)
            mvarConnections = vNewValue
        End Set
    End Property

    Public ReadOnly Property EnvHandle() As IntPtr
        Get
            EnvHandle = mvarEnvHandle
        End Get
    End Property

    Public Sub GetODBCTraceInfo(ByRef traceon As Boolean, ByRef TraceFile As String)
        Dim rc As Integer
        Dim buff As String
        Dim place As String
        Dim nobytes As Integer
        Dim traceint As Integer

        On Error GoTo SH_ERROR
        nobytes = 0

        TraceFile = ""
        traceon = False
        place = "GetODBCTraceInfo"
        buff = Space(100)
        ' Tracing is set for the whole process, so the attribute is read with no connection
        ' handle. A failure is reported, but the method carries on and still reads the trace flag.
        rc = SQLGetConnectAttr(Nothing, SQL_OPT_TRACEFILE, buff, Len(buff), nobytes)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            place = "GetODBCTraceInfo" & "1 rc=" & rc
            GetErrorMsg(place)
            do_msg(errmsg)
        End If
        ' nobytes is the length the driver manager reports; the rest of the 100-space buffer is
        ' padding.
        TraceFile = Left(buff, nobytes)

        ' 4 is the byte size of the Integer that receives the flag; the value is compared against
        ' SQL_OPT_TRACE_ON below.
        rc = SQLGetConnectAttrL(Nothing, SQL_OPT_TRACE, traceint, 4, nobytes)
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            place = "GetODBCTraceInfo" & "2 rc=" & rc
            GetErrorMsg(place)
            do_msg(errmsg)
        End If

        traceon = (traceint = 1)

        Exit Sub

SH_ERROR:
        err_msg_simple("GetODBCTraceInfo", Err.Description)
    End Sub

    Public Sub SetBatchMode()
        batchmode = True
    End Sub

    Public Function GetVersion() As String
        Dim res As String
        Dim Path As String
        Path = GetPath()
        Dim myFile As System.Diagnostics.FileVersionInfo
        myFile = System.Diagnostics.FileVersionInfo.GetVersionInfo(Path)
        ' The result is three fields split by ";": the assembly path, the four-part file version,
        ' then the bitness text.
        res = Path + ";" + CStr(myFile.FileMajorPart) & "." & CStr(myFile.FileMinorPart) & "." & CStr(myFile.FileBuildPart) & "." & CStr(myFile.FilePrivatePart)
        ' IntPtr.Size is 4 only in a 32-bit process.
        If IntPtr.Size = 4 Then
            Path = "32"
        Else
            Path = "64"
        End If
        res = res + ";" + Path + "-bit mode - 26Sep2024"
        myFile = Nothing
        GetVersion = res
    End Function

    Public Function GetPath() As String
        Dim path2 As String
        path2 = System.Reflection.Assembly.GetExecutingAssembly().Location
        GetPath = path2
    End Function

    ''' <summary>
    ''' Searches every open connection's queries. The first key match wins, and Nothing comes back
    ''' if no query matches.
    ''' </summary>
    Public Function GetQuery(ByVal QueryKey As String) As aqtquery

        Dim wdb As aqtdb
        Dim wquery As aqtquery

        GetQuery = Nothing

        For Each wdb In mvarConnections
            For Each wquery In wdb.Queries
                If wquery.ObjectKey = QueryKey Then

                    GetQuery = wquery
                    Exit Function
                End If
            Next wquery
        Next wdb

    End Function

    Public Function GetDrivers() As Collection

        Dim DescL As Short
        Dim NameL As Short
        Dim direction As Short
        Dim wretcode As Short
        Dim wdrivername As String
        Dim wdriverdesc As String
        Dim wdrivers As Collection
        Dim driveri As aqtdb_Driver

        On Error GoTo SH_ERROR
        wdrivers = New Collection()
        'Initialise the variables..
        wdrivername = New String(" ", 255)
        wdriverdesc = New String(" ", 255)
        ' The first call must use SQL_FETCH_FIRST to restart the list, and later calls use
        ' SQL_FETCH_NEXT. The loop ends on the first result that is neither success code, whether
        ' that means no more data or an error, and whatever was gathered so far is returned.
        direction = SQL_FETCH_FIRST
        wretcode = SQLDrivers(mvarEnvHandle, direction, wdrivername, Len(wdrivername), NameL, wdriverdesc, Len(wdriverdesc), DescL)

        Do While wretcode = SQL_SUCCESS Or wretcode = SQL_SUCCESS_WITH_INFO
            driveri = New aqtdb_Driver()
            ' Mid keeps only the reported length, dropping the space padding of the 255-character
            ' buffer.
            driveri.DriverName = Mid(wdrivername, 1, NameL)
            driveri.DriverDesc = Mid(wdriverdesc, 1, DescL)
            wdrivers.Add(driveri)
            direction = SQL_FETCH_NEXT
            wretcode = SQLDrivers(mvarEnvHandle, direction, wdrivername, Len(wdrivername), NameL, wdriverdesc, Len(wdriverdesc), DescL)
        Loop
        GetDrivers = wdrivers

        Exit Function

SH_ERROR:
        err_msg_simple("GetDrivers", Err.Description)

    End Function


    Public Function GetDataSources() As Collection
        Dim DescL As Short
        Dim NameL As Short
        Dim direction As Short
        Dim wretcode As Short
        Dim wdsname As String
        Dim wdsdesc As String
        Dim wdatasources As Collection
        Dim dsi As aqtdb_DataSource
        ' prog records the last step reached, so an error is reported as, for example,
        ' "GetDataSources4".
        Dim prog As Short = 0
        On Error GoTo SH_ERROR
        wdatasources = New Collection()
        NameL = 0
        DescL = 0
        prog = 0
        ' 33 characters holds a data source name; the description gets 255.
        wdsname = New String(" ", 33)
        wdsdesc = New String(" ", 255)
        prog = 1

        wretcode = SQLDataSources(mvarEnvHandle, SQL_FETCH_FIRST, wdsname, Len(wdsname), NameL, wdsdesc, Len(wdsdesc), DescL)
        prog = 2
        Do While wretcode = SQL_SUCCESS Or wretcode = SQL_SUCCESS_WITH_INFO
            prog = 3
            dsi = New aqtdb_DataSource()
            dsi.DataSourceName = Mid(wdsname, 1, NameL)
            prog = 4
            dsi.DataSourceDesc = Mid(wdsdesc, 1, DescL)
            prog = 5
            wdatasources.Add(dsi)
            prog = 6
            wretcode = SQLDataSources(mvarEnvHandle, SQL_FETCH_NEXT, wdsname, Len(wdsname), NameL, wdsdesc, Len(wdsdesc), DescL)
        Loop
        GetDataSources = wdatasources

        Exit Function

SH_ERROR:
        err_msg_simple("GetDataSources" & prog, Err.Description)

    End Function

    Public Function GetDataSources_new() As Collection
        Dim dsname As String
        Dim dsdesc As String
        Dim NameL As Integer
        Dim DescL As Integer
        Dim dsnamebuff As IntPtr
        Dim dsdescbuff As IntPtr
        Dim DescLS As Short
        Dim NameLS As Short
        Dim RetC As Short
        Dim ABuff(255) As Byte

        Try
            GetDataSources_new = New Collection()
            NameL = 0
            DescL = 0
            dsnamebuff = Marshal.AllocHGlobal(64)
            dsdescbuff = Marshal.AllocHGlobal(512 - 2)
            NameLS = 32
            DescLS = 255
            If dbug Then
                mod_trace_env("About to call SQLDataSourcesP")
            End If
            RetC = SQLDataSourcesP(mvarEnvHandle, SQL_FETCH_FIRST, dsnamebuff, NameLS, NameL, dsdescbuff, DescLS, DescL)
            If dbug Then
                mod_trace_env("Return from SQLDataSourcesP")
            End If
            ' If the first fetch fails, the diagnostics go to the debug log only, and an empty
            ' collection is returned.
            If RetC <> SQL_SUCCESS And RetC <> SQL_SUCCESS_WITH_INFO Then
                Dim dummyc As String = GetErrorMsg("SQLDataSources")
                mod_trace_env("SQLDataSources", dummyc)
                Exit Function
            End If
            Do While RetC = SQL_SUCCESS Or RetC = SQL_SUCCESS_WITH_INFO
                Marshal.Copy(dsnamebuff, ABuff, 0, NameL)
                ' The raw bytes are decoded with code page 1252, which Class_Init sets up.
                dsname = Left(enc_8bit_Ascii.GetString(ABuff), NameL)
                Marshal.Copy(dsdescbuff, ABuff, 0, DescL)
                dsdesc = Left(enc_8bit_Ascii.GetString(ABuff), DescL)
                Dim datasourcec As New aqtdb_DataSource
                datasourcec.DataSourceName = dsname
                datasourcec.DataSourceDesc = dsdesc
                GetDataSources_new.Add(datasourcec)
                RetC = SQLDataSourcesP(mvarEnvHandle, SQL_FETCH_NEXT, dsnamebuff, SQL_MAX_DSN_LENGTH, NameL, dsdescbuff, 255, DescL)
            Loop
        Catch ex As Exception
            err_msg_simple("GetDataSources", ex.Message)
        Finally
            Marshal.FreeHGlobal(dsnamebuff)
            Marshal.FreeHGlobal(dsdescbuff)
        End Try
    End Function

    Public Sub SetDebug(ByRef DebugMode As Boolean, ByRef DebugFile As String)
        Dim conn As aqtdb
        Try
            dbug = DebugMode
            dbugfile = DebugFile
            ' Debug mode is pushed to every connection already open; new ones get it in
            ' CreateConnection.
            For Each conn In mvarConnections
                conn.SetDebug(DebugMode)
            Next conn
            If dbug Then
                mod_trace_env("aqtdb path=" & GetPath())
                mod_trace_env("aqtdb version=" & GetVersion())
            End If
        Catch ex As Exception
            'catches errors relating to files which do not actually exist on the system
            'or to disconnected network drives
        End Try
    End Sub

    Public Function SetODBCTraceFile(ByRef fname As String) As Short
        Dim place As String
        Dim tlen As Integer
        Dim btext As IntPtr
        Dim rc As Short
        If dbug Then
            mod_trace_env("SetODBCTraceFile", fname)
        End If
        tlen = Len(fname)
        ' An empty name skips the call. rc then keeps its default of 0, SQL_SUCCESS, so no error
        ' is shown.
        If tlen > 0 Then
            btext = StringToBuffer(fname, False)
            rc = SQLSetConnectAttrP(Nothing, SQL_OPT_TRACEFILE, btext, tlen)
            Marshal.FreeHGlobal(btext)
            If dbug Then
                mod_trace_env("SetODBCTraceFile", fname, CStr(rc))
            End If
        End If
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
            place = "SetODBCTraceFile"
            do_msg("Error in SetODBCTraceFile rc=" & rc & GetErrorMsg(place))
        End If
        SetODBCTraceFile = rc
    End Function

    '***********************fnct class_init ****************************************
    Private Sub Class_Init()
        'Initialises the object..

        mvarEnvHandle = 0
        Dim rc As Integer
        Try
            ' If this fails, the connection collection is never created and the handle stays 0, so
            ' CreateConnection refuses to run.
            rc = SQLAllocEnv(mvarEnvHandle)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                Dim place As String
                Dim errdes As String
                place = "SQLAllocHandle"
                errdes = GetErrorMsg(place)
                msg_box("Unable to allocate an environment handle: " & vbCrLf & errdes)
                Exit Sub
            End If
            mvarConnections = New Collection
            registered = False
            batchmode = False
            dbugfile = ""
            dbug = False
            conn_no = 0
            ' Code page 1252, used to decode the byte buffers in GetDataSources_new.
            enc_8bit_Ascii = System.text.Encoding.GetEncoding(1252)
            pid = System.Diagnostics.Process.GetCurrentProcess.Id
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, or else the error text; it never shows a message box.
    ''' </summary>
    Private Function AllocHandle() As String
        Dim wMsg As String = ""
        Dim place As String
        Dim rc As Integer

        mvarEnvHandle = 0
        Try
            rc = SQLAllocEnv(mvarEnvHandle)
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then
                place = "SQLAllocHandle"
                Dim errdes As String = GetErrorMsg(place)
                wMsg = "Unable to allocate an environment handle. " & errdes

                Return wMsg
            End If

        Catch ex As Exception
            wMsg = ex.Message
        End Try
        Return wMsg
    End Function

    Public Sub New()
        MyBase.New()
        Class_Init()
    End Sub

    Private Sub err_msg_simple(ByRef place As String, ByRef errdesc As String, Optional ByRef errdata As String = "")
        ' errmsg is overwritten, so GetError returns only the most recent error.
        errmsg = "Processing error at " & place & vbCrLf & errdesc & IIf(Len(errdata) > 0, vbCrLf & errdata, "")
        If dbug Then
            mod_trace_env("Processing error", place, errdesc, errdata)
        End If
        do_msg(errmsg)
    End Sub

    ''' <summary>
    ''' In batch mode, messages are kept in errmsg and never shown.
    ''' </summary>
    Friend Sub do_msg(ByRef msg As String)
        If Not batchmode Then
            msg_box(msg)
        End If
    End Sub

    Public Function SetODBCTrace(ByRef seton As Boolean) As Short
        Dim place As String
        Dim trx As Integer
        place = "SetODBCTrace"
        Dim RetCode As Short
        Try
            If seton = True Then
                trx = 1
            Else
                trx = 0
            End If
            ' 4 is the byte size of the Integer flag: 1 is on, 0 is off. A failure here only fills
            ' errmsg, with no box; -2 means an exception was thrown.
            RetCode = SQLSetConnectAttrL(Nothing, SQL_OPT_TRACE, trx, 4)
            If RetCode <> SQL_SUCCESS And RetCode <> SQL_SUCCESS_WITH_INFO Then
                Dim errdes As String = "SetODBCTrace" & " rc=" & RetCode
                GetErrorMsg(errdes)
            End If
            SetODBCTrace = RetCode
        Catch ex As Exception
            Dim errdes As String = ex.Message
            err_msg_simple(place, errdes)
            SetODBCTrace = -2
        End Try

    End Function

    Public Function CreateConnection() As aqtdb

        Dim place As String
        Dim errdesc As String
        place = "CreateConnection"
        Dim mykey As String

        On Error GoTo HAND1
        ' Both checks leave the reason in errmsg, read through GetError, and return Nothing
        ' without raising an error.
        If Me.mvarEnvHandle = 0 Then
            errmsg = "Database environment does not exist"
            CreateConnection = Nothing
            Exit Function
        End If
        If Me.registered = False Then
            errmsg = "You are not licensed to run this component"
            CreateConnection = Nothing
            Exit Function
        End If
        CreateConnection = New aqtdb
        CreateConnection.EnvHandle = mvarEnvHandle

        CreateConnection.AllocHandle()
        CreateConnection.batchmode = Me.batchmode
        CreateConnection.dbenv = Me


        CreateConnection.SetDebug(dbug)
        ' conn_no only ever grows, so each connection gets a new key, and Collection.Add never
        ' sees a duplicate even after connections are removed.
        conn_no = conn_no + 1
        CreateConnection.connection_id = conn_no.ToString
        mykey = conn_no.ToString
        Me.mvarConnections.Add(CreateConnection, mykey)

        Exit Function

HAND1:
        errdesc = Err.Description
        err_msg_simple(place, errdesc)

    End Function

    Friend Sub mod_trace_env(ByRef p As String, Optional ByRef p1 As String = "", Optional ByRef p2 As String = "", Optional ByRef p3 As String = "", Optional ByRef p4 As String = "", Optional ByRef p5 As String = "", Optional ByRef p6 As String = "", Optional ByRef p7 As String = "", Optional ByRef p8 As String = "")
        Dim fnum As Short

        On Error GoTo mod_trace_engt

        fnum = FreeFile()

        FileOpen(fnum, dbugfile, OpenMode.Append)
        Dim msg As String
        ' Each line is a timestamp with six fractional digits, then nine ";"-separated fields,
        ' with blank fields kept empty, so every line has the same column count.
        msg = Now.ToString("yyyy-MM-dd HH:mm:ss.ffffff") & ";" & p & ";" & p1 & ";" & p2 & ";" & p3 & ";" & p4 & ";" & p5 & ";" & p6 & ";" & p7 & ";" & p8
        PrintLine(fnum, msg)

        FileClose(fnum)

        Exit Sub

mod_trace_engt:

        ' Any file error turns debug logging off, so a bad or unreachable log path fails once
        ' instead of on every call.
        dbug = False
        On Error Resume Next
        FileClose(fnum)
    End Sub


    Public Sub SetLicense(ByRef LicenseName As String, ByRef LicenseKey As Long)
        ' Cleared first, so a failed call also revokes an earlier successful registration.
        registered = False
        ' The length check counts the name as given, spaces included, while the key is computed
        ' with spaces removed.
        If Len(LicenseName) < 5 Then
            Exit Sub
        End If
        If LicenseKey <> do_enc(LicenseName) Then
            Exit Sub
        End If
        registered = True
    End Sub

    Private Function do_enc(ByVal LicenseName As String) As Long
        Dim preenc As String
        Dim i As Integer
        Dim factor As Integer
        ' Case and spaces do not affect the key.
        preenc = LCase(LicenseName)
        preenc = Replace(preenc, " ", "")
        do_enc = 345188 'magic number
        For i = 1 To Len(preenc)
            ' The weight depends on the character position: 28 for positions 1 to 4 and 19 for 6
            ' to 10. Position 5 matches no test, so it keeps the weight 28 from position 4.
            ' Positions 11 to 20 use 13, and later ones use 8.
            If i < 5 Then factor = 28
            If i > 5 Then factor = 19
            If i > 10 Then factor = 13
            If i > 20 Then factor = 8
            do_enc = do_enc + Asc(Mid(preenc, i, 1)) * factor * i
        Next i
    End Function

    Public Function GetError() As String

        GetError = errmsg

    End Function

    Private Function GetErrorMsg(ByRef errplace As String) As String

        Dim NativeError As Integer
        Dim SQLState As String
        Dim MsgText As String
        Dim TextLength As Short
        Dim ErrorMessage As String
        Dim RowCount As Short
        Dim retCode As Short

        ' Allocate message strings
        SQLState = Space(512)
        MsgText = Space(10)
        On Error Resume Next

        retCode = SQL_SUCCESS
        ErrorMessage = ""
        Do While retCode = SQL_SUCCESS
            ' Diagnostics are read from the environment handle until a call stops returning
            ' SQL_SUCCESS. The first one is prefixed with a space, and each later one goes on a
            ' new line.
            retCode = SQLError(EnvHandle, 0, 0, MsgText, NativeError, SQLState, 512, TextLength)
            If retCode = SQL_SUCCESS Then
                ErrorMessage = ErrorMessage & IIf(Len(ErrorMessage) = 0, " ", vbCrLf) & Left(MsgText, 5) & "(" & NativeError & ")" & Trim(SQLState)
            Else
                GoTo NO_MORE_DIAGS
            End If
        Loop

NO_MORE_DIAGS:

        GetErrorMsg = ErrorMessage
        ' A side effect: errmsg is replaced even when no diagnostics were found.
        errmsg = "Error during " & errplace & vbCrLf & ErrorMessage

    End Function

    Public Sub CloseHandle()
        Try
            If mvarEnvHandle <> 0 Then
                SQLFreeHandle(SQL_HANDLE_ENV, mvarEnvHandle)
            End If
            ' Reset to 0 so that CreateConnection refuses to run afterwards and a second call does
            ' nothing.
            mvarEnvHandle = 0
        Catch ex As Exception
        End Try

    End Sub

End Class
