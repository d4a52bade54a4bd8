''' <summary>
''' The wide-character (W) ODBC entry points that aqtdb and aqtquery use, with every handle,
''' pointer and SQLLEN/SQLULEN argument pointer-sized, and every string passed as a UTF-16 buffer
''' (SQLWCHAR is 2 bytes on Windows and in unixODBC alike). Lengths of SQLWCHAR buffers are in
''' characters, except for SQLGetData and SQLBindParameter, which count bytes.
''' </summary>
Module ODBCW
    ''' <summary>
    ''' The ODBC C type code for UTF-16 character data; GetDataString asks for every value in this
    ''' type, so each column arrives as text whatever its SQL type.
    ''' </summary>
    Public Const SQL_C_WCHAR As Short = -8

    ''' <summary>
    ''' The connection strings in and out are UTF-16 buffers; cbConnStrOutMax and pcbConnStrOut
    ''' count characters, and pcbConnStrOut gives the full length available even when the output was
    ''' cut short.
    ''' </summary>
    Public Declare Function SQLDriverConnectW Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal hwnd As IntPtr, ByVal szConnStrIn As IntPtr, ByVal cbConnStrIn As Short, ByVal szConnStrOut As IntPtr, ByVal cbConnStrOutMax As Short, ByRef pcbConnStrOut As Short, ByVal fDriverCompletion As Short) As Short
    Public Declare Function SQLGetInfoW Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fInfoType As Short, ByVal rgbInfoValue As IntPtr, ByVal cbInfoValueMax As Short, ByRef pcbInfoValue As Short) As Short
    Public Declare Function SQLGetDiagRecW Lib "odbc32.dll" (ByVal fHandleType As Short, ByVal handle As IntPtr, ByVal iRecord As Short, ByVal szSqlState As IntPtr, ByRef pfNativeError As Integer, ByVal szErrorMsg As IntPtr, ByVal cbErrorMsgMax As Short, ByRef pcbErrorMsg As Short) As Short
    ''' <summary>
    ''' Bound to SQLGetDiagFieldW under another name so that the info argument is a 64-bit integer
    ''' passed by reference, for numeric diagnostic fields.
    ''' </summary>
    Public Declare Function SQLGetDiagFieldL Lib "odbc32.dll" Alias "SQLGetDiagFieldW" (ByVal fHandleType As Short, ByVal handle As IntPtr, ByVal iRecord As Short, ByVal fDiagField As Short, ByRef rgbDiagInfo As Long, ByVal cbDiagInfoMax As Short, ByRef pcbDiagInfo As Short) As Short
    Public Declare Function SQLSetConnectAttrW Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fAttribute As Integer, ByVal rgbValue As IntPtr, ByVal cbValue As Integer) As Short
    Public Declare Function SQLGetConnectAttrW Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fAttribute As Integer, ByVal rgbValue As IntPtr, ByVal cbValueMax As Integer, ByRef pcbValue As Integer) As Short
    Public Declare Function SQLSetStmtAttrW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fAttribute As Integer, ByVal rgbValue As IntPtr, ByVal cbValueMax As Integer) As Short
    Public Declare Function SQLEndTran Lib "odbc32.dll" (ByVal fHandleType As Short, ByVal handle As IntPtr, ByVal fType As Short) As Short
    Public Declare Function SQLTablesW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szTable As IntPtr, ByVal cbTable As Short, ByVal szType As IntPtr, ByVal cbType As Short) As Short
    Public Declare Function SQLColumnsW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szTable As IntPtr, ByVal cbTable As Short, ByVal szColumn As IntPtr, ByVal cbColumn As Short) As Short
    Public Declare Function SQLPrimaryKeysW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szTable As IntPtr, ByVal cbTable As Short) As Short
    Public Declare Function SQLStatisticsW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szTable As IntPtr, ByVal cbTable As Short, ByVal fUnique As Short, ByVal fAccuracy As Short) As Short
    Public Declare Function SQLForeignKeysW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szPkCatalog As IntPtr, ByVal cbPkCatalog As Short, ByVal szPkSchema As IntPtr, ByVal cbPkSchema As Short, ByVal szPkTable As IntPtr, ByVal cbPkTable As Short, ByVal szFkCatalog As IntPtr, ByVal cbFkCatalog As Short, ByVal szFkSchema As IntPtr, ByVal cbFkSchema As Short, ByVal szFkTable As IntPtr, ByVal cbFkTable As Short) As Short
    Public Declare Function SQLTablePrivilegesW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szTable As IntPtr, ByVal cbTable As Short) As Short
    Public Declare Function SQLProcedureColumnsW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatalog As IntPtr, ByVal cbCatalog As Short, ByVal szSchema As IntPtr, ByVal cbSchema As Short, ByVal szProc As IntPtr, ByVal cbProc As Short, ByVal szColumn As IntPtr, ByVal cbColumn As Short) As Short
    Public Declare Function SQLGetTypeInfoW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fSqlType As Short) As Short
    ''' <summary>
    ''' pNumAttr is pointer-sized because numeric descriptor fields are SQLLEN values, 8 bytes on
    ''' 64-bit platforms.
    ''' </summary>
    Public Declare Function SQLColAttributeW Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal iCol As Short, ByVal iField As Short, ByVal pCharAttr As IntPtr, ByVal cbCharAttrMax As Short, ByRef pcbCharAttr As Short, ByRef pNumAttr As IntPtr) As Short
    ''' <summary>
    ''' SQLGetData has no W form: the C type argument decides the encoding. cbValueMax and pcbValue
    ''' are SQLLEN, so they travel as IntPtr and count bytes.
    ''' </summary>
    Public Declare Function SQLGetDataX Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As IntPtr, ByRef pcbValue As IntPtr) As Short

    ''' <summary>A UTF-16 copy of s in unmanaged memory, or a null pointer for Nothing.</summary>
    Friend Function WStr(ByVal s As String) As IntPtr
        ' Nothing becomes a null pointer, while an empty string still reaches the driver as a real
        ' zero-length value.
        If s Is Nothing Then Return IntPtr.Zero
        ' The copy is null-terminated and must be released with FreeW once the ODBC call returns;
        ' callers do this in a Finally block.
        Return System.Runtime.InteropServices.Marshal.StringToHGlobalUni(s)
    End Function

    ''' <summary>The length argument that goes with WStr: SQL_NTS, or 0 for a null pointer.</summary>
    Friend Function WLen(ByVal s As String) As Short
        If s Is Nothing Then Return 0
        ' SQL_NTS tells the driver that the string ends at its null terminator, so no length has
        ' to be counted here.
        Return CShort(SQL_NTS)
    End Function

    ''' <summary>
    ''' Skips a null pointer, so the WStr result for Nothing can be passed in without a check.
    ''' </summary>
    Friend Sub FreeW(ByVal p As IntPtr)
        If p <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
    End Sub

    ''' <summary>
    ''' Reads every diagnostic record of a handle as "SQLSTATE (native) text" lines, and hands
    ''' back the first record's SQLSTATE.
    ''' </summary>
    Friend Function DiagRecords(ByVal htype As Short, ByVal handle As IntPtr, ByRef sqlstate As String) As String
        Dim res As String = ""
        Dim recno As Short = 1
        Dim native As Integer
        Dim textlen As Short
        Dim rc As Short
        ' Six UTF-16 characters: the five-character SQLSTATE plus its terminator.
        Dim pstate As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(12)
        ' Room for 2048 UTF-16 characters; the same count goes to SQLGetDiagRecW, whose message
        ' length is in characters.
        Dim pmsg As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(2048 * 2)
        sqlstate = ""
        Try
            ' A null handle gives an empty text and an empty SQLSTATE, and the Finally block still
            ' frees both buffers.
            If handle = IntPtr.Zero Then Return ""
            Do
                rc = SQLGetDiagRecW(htype, handle, recno, pstate, native, pmsg, 2048, textlen)
                ' SQL_NO_DATA after the last record, or any error, ends the loop, so a handle with
                ' no diagnostics yields an empty string.
                If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Exit Do
                ' Read as exactly five characters rather than up to a terminator.
                Dim st As String = System.Runtime.InteropServices.Marshal.PtrToStringUni(pstate, 5)
                If recno = 1 Then sqlstate = st
                ' textlen is the full message length and may exceed the buffer, so the read is
                ' capped at 2047 characters. Records are joined by CRLF, each as SQLSTATE, native
                ' code in parentheses, then the text, e.g. "08001 (0) message".
                res = res & IIf(res = "", "", vbCrLf).ToString & st & " (" & native & ") " & System.Runtime.InteropServices.Marshal.PtrToStringUni(pmsg, Math.Min(CInt(textlen), 2047))
                ' At most 49 records are read: after record 49, recno reaches 50 and the loop
                ' stops.
                recno = CShort(recno + 1)
            Loop While recno < 50
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pstate)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pmsg)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Reads column icol of the current row as text (SQL_C_WCHAR), in pieces when the value is
    ''' longer than the buffer. isnull comes back True for SQL NULL, and the function gives Nothing.
    ''' maxlen > 0 stops after that many characters.
    ''' </summary>
    Friend Function GetDataString(ByVal hstmt As IntPtr, ByVal icol As Integer, ByRef isnull As Boolean, ByRef rc As Short, Optional ByVal maxlen As Integer = 0) As String
        ' Each piece holds at most 4096 characters; the buffer gets one extra character for the
        ' terminator the driver writes after character data.
        Const BUFCHARS As Integer = 4096
        Dim buf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal((BUFCHARS + 1) * 2)
        Dim ind As IntPtr
        Dim sb As New System.Text.StringBuilder
        isnull = False
        Try
            Do
                ' The buffer length is given in bytes, terminator included. Each call after the
                ' first continues where the previous one stopped, and ind receives the bytes still
                ' left, SQL_NO_TOTAL or SQL_NULL_DATA.
                rc = SQLGetDataX(hstmt, CShort(icol), SQL_C_WCHAR, buf, New IntPtr((BUFCHARS + 1) * 2), ind)
                ' SQL_NO_DATA means earlier calls already read the whole value, so it counts as
                ' success with the text gathered so far.
                If rc = SQL_NO_DATA_FOUND Then
                    rc = SQL_SUCCESS
                    Exit Do
                End If
                ' On an error the partial text is dropped and rc keeps the driver's code, so the
                ' caller can read the statement's diagnostics.
                If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return Nothing
                ' ind is pointer-sized and is read as 64 bits, so negative markers such as
                ' SQL_NULL_DATA compare correctly on 32-bit platforms as well.
                Dim n As Long = ind.ToInt64
                If n = SQL_NULL_DATA Then
                    isnull = True
                    rc = SQL_SUCCESS
                    Return Nothing
                End If
                Dim got As Integer
                ' ind counts the bytes left before this call, so a value larger than the buffer,
                ' or of unknown total, fills all 4096 characters. Example: 10000 characters (20000
                ' bytes) arrive as 4096 (ind 20000), 4096 (ind 11808) and 1808 (ind 3616,
                ' SQL_SUCCESS).
                If n = SQL_NO_TOTAL Or n > BUFCHARS * 2 Then got = BUFCHARS Else got = CInt(n \ 2)
                sb.Append(System.Runtime.InteropServices.Marshal.PtrToStringUni(buf, got))
                ' SQL_SUCCESS means the value is complete; SQL_SUCCESS_WITH_INFO (01004) that more follows.
                If rc = SQL_SUCCESS Then Exit Do
                ' maxlen is checked only after a piece that leaves more to come, so the text may
                ' overshoot and is trimmed below; the rest of the value stays unread.
                If maxlen > 0 AndAlso sb.Length >= maxlen Then
                    rc = SQL_SUCCESS
                    Exit Do
                End If
            Loop
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(buf)
        End Try
        ' Example: maxlen 5000 reads two pieces (8192 characters) and keeps the first 5000.
        If maxlen > 0 AndAlso sb.Length > maxlen Then sb.Length = maxlen
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads every row of an open catalog result set: each row is a String array indexed from 1,
    ''' with Nothing for NULL. Closes the cursor at the end.
    ''' </summary>
    Friend Function FetchAllRows(ByVal hstmt As IntPtr, ByRef rc As Short) As List(Of String())
        Dim rows As New List(Of String())
        Dim ncols As Short
        Dim isnull As Boolean
        ' The column count fixes the array size for every row of the result set.
        rc = SQLNumResultCols(hstmt, ncols)
        ' On failure an empty list comes back with rc holding the code, which callers such as
        ' CatalogRows test.
        If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rows
        Do
            rc = SQLFetch(hstmt)
            ' SQL_NO_DATA after the last row is the normal end, so rc is reset to success.
            If rc = SQL_NO_DATA_FOUND Then
                rc = SQL_SUCCESS
                Exit Do
            End If
            If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Exit Do
            ' The array has ncols + 1 elements and index 0 stays empty, so r(i) is column i as
            ' ODBC numbers it and catalog columns are read by their documented positions.
            Dim r(ncols) As String
            For i As Integer = 1 To ncols
                ' Columns are read in ascending order, which SQLGetData needs on drivers that lack
                ' SQL_GD_ANY_ORDER.
                r(i) = GetDataString(hstmt, i, isnull, rc)
                ' A failed read returns the rows completed so far, with rc set to the error, so
                ' the caller sees the failure.
                If rc <> SQL_SUCCESS And rc <> SQL_SUCCESS_WITH_INFO Then Return rows
            Next
            rows.Add(r)
        Loop
        ' Closes the cursor so that the statement handle can run another call.
        SQLFreeStmt(hstmt, SQL_CLOSE)
        Return rows
    End Function
End Module
