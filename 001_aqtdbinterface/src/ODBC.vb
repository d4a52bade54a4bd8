' Declares the constants, native entry points and record layouts a VB program needs to call the
' ODBC driver manager directly through platform invoke, with no managed data provider in between.
' Handles travel as IntPtr values: an environment handle is allocated first, a connection handle
' from it, then statement handles from the connection, and they are released in the reverse order.
' Most constants are numeric codes that are either passed into these calls or compared against
' what the driver writes back. Several entry points are declared more than once under different
' names, so one native function can take String, Integer, IntPtr or 64-bit arguments. The
' structures at the end mirror the driver's date, time and timestamp buffers so values can be read
' straight into them, and MAXCOLS is the one piece of mutable state.
Imports System.Runtime.InteropServices
''' <summary>
''' A Module makes every member shared and usable without qualification anywhere in the project, so
''' these names behave as global definitions and a changed value here changes it for every caller at
''' once.
''' </summary>
Module ODBC
    ' SQLRETURN including SQLINTEGER  SQLSMALLINT  SQLFLOAT 
    ' These are VB Long (4-bytes), VB Integer (2-bytes),  VB Single (4-bytes), VB Double (8-bytes) respecitively.

    ' SQLHANDLE is (int *)
    ' SQLHENV is Long  (4-bytes)
    ' SQLHDBC  Long  (4-bytes)
    ' SQLHSTMT is Long  (4-bytes)

    Public Const SQL_NTS As Integer = -3
    ''' <summary>
    ''' SQL_NTS (-3), just above, goes in a string-length argument to say the text ends at its first
    ''' null character instead of giving a count. SQL_IS_POINTER and the SQL_IS_* values below go in
    ''' the length argument of the attribute setters to describe what kind of value is being passed
    ''' rather than a byte length.
    ''' </summary>
    Public Const SQL_IS_POINTER As Integer = -4

    ''' <summary>
    ''' A SQLSTATE is five characters, so the buffer handed to SQLError or SQLGetDiagRec needs room
    ''' for six once the terminating null is counted.
    ''' </summary>
    Public Const SQL_SQLSTATE_SIZE As Integer = 5
    ''' <summary>
    ''' A data source name is at most 32 characters, so a DSN buffer for SQLDataSources needs 33
    ''' including the terminator.
    ''' </summary>
    Public Const SQL_MAX_DSN_LENGTH As Integer = 32


    ''' <summary>
    ''' These describe a fixed-size number passed as an attribute value: signed or unsigned, 32-bit
    ''' or 16-bit. With one of them in the length argument the driver reads no byte count for that
    ''' value.
    ''' </summary>
    Public Const SQL_IS_UINTEGER As Integer = -5
    Public Const SQL_IS_INTEGER As Integer = -6
    Public Const SQL_IS_USMALLINT As Integer = -7
    Public Const SQL_IS_SMALLINT As Integer = -8

    ' SQL Return Code Constants
    Public Const SQL_ERROR As Integer = -1
    ''' <summary>
    ''' The SQL* entry points below return codes like these as a Short. SQL_SUCCESS (0) and
    ''' SQL_SUCCESS_WITH_INFO (1) both mean success, so a test written as rc = SQL_SUCCESS treats
    ''' warnings as failures, while (rc And Not 1) = 0 accepts exactly 0 and 1: for -1 it gives -2
    ''' and for 100 it gives 100. SQL_ERROR and SQL_SUCCESS_WITH_INFO leave diagnostic records to
    ''' read back; SQL_INVALID_HANDLE has no valid handle to attach them to.
    ''' </summary>
    Public Const SQL_INVALID_HANDLE As Integer = -2
    ''' <summary>
    ''' SQL_NO_DATA_FOUND ends a loop rather than reporting a failure: SQLFetch returns it after the
    ''' last row, SQLGetDiagRec past the last record, SQLMoreResults when no result set is left, and
    ''' SQLDrivers or SQLDataSources when the list is exhausted.
    ''' </summary>
    Public Const SQL_NO_DATA_FOUND As Integer = 100
    Public Const SQL_SUCCESS As Integer = 0
    Public Const SQL_SUCCESS_WITH_INFO As Integer = 1
    ''' <summary>
    ''' SQL_STILL_EXECUTING is returned only after asynchronous execution has been enabled with
    ''' SQL_ASYNC_ENABLE; the same call must then be repeated with identical arguments until it
    ''' returns something else.
    ''' </summary>
    Public Const SQL_STILL_EXECUTING As Integer = 2

    'SQLFreeStmt Option Constants
    Public Const SQL_DROP As Integer = 1
    ''' <summary>
    ''' Options for SQLFreeStmt. SQL_CLOSE (0, declared further down) closes the cursor but keeps
    ''' bindings, SQL_UNBIND releases column bindings, SQL_RESET_PARAMS releases parameter bindings,
    ''' and SQL_DROP (1) frees the statement handle itself, after which that IntPtr must not be used
    ''' again.
    ''' </summary>
    Public Const SQL_UNBIND As Integer = 2
    Public Const SQL_RESET_PARAMS As Integer = 3

    'SQLTransact Constant
    Public Const SQL_C_DEFAULT As Integer = 99
    ''' <summary>
    ''' SQL_COMMIT and SQL_ROLLBACK are the fType argument of SQLTransact. SQL_C_DEFAULT (99) just
    ''' above is a C buffer type code that asks the driver to choose the C type from the column's
    ''' SQL type. 99 is also SQL_NEED_DATA and SQL_MAX_COLUMNS_IN_ORDER_BY, so which meaning applies
    ''' depends on the argument or return value the number appears in.
    ''' </summary>
    Public Const SQL_COMMIT As Integer = 0
    Public Const SQL_ROLLBACK As Integer = 1

    'SQLGetTypeInfo Constants
    Public Const SQL_NUMERIC As Integer = 2
    ''' <summary>
    ''' SQL data type codes describe the column on the database side. SQLDescribeCol reports them,
    ''' and SQLGetTypeInfo and the fSqlType argument of SQLBindParameter take them. The C type codes
    ''' further down describe the program's buffer instead, and the two sets share only some
    ''' numbers.
    ''' </summary>
    Public Const SQL_DECIMAL As Integer = 3
    Public Const SQL_INTEGER As Integer = 4
    Public Const SQL_SMALLINT As Integer = 5
    Public Const SQL_FLOAT As Integer = 6
    Public Const SQL_REAL As Integer = 7
    Public Const SQL_DOUBLE As Integer = 8
    Public Const SQL_VARCHAR As Integer = 12

    ''' <summary>
    ''' Driver-specific type codes lie at or below SQL_TYPE_DRIVER_START (-80). -98 and -99 fall in
    ''' that range, as does SQL_XML (-370), so code that knows only the standard types needs its own
    ''' branch for them.
    ''' </summary>
    Public Const SQL_BLOB = -98
    Public Const SQL_CLOB = -99

    ''' <summary>
    ''' These bound the standard codes 1 through 12, CHAR through VARCHAR. A test SQL_TYPE_MIN &lt;=
    ''' t &lt;= SQL_TYPE_MAX accepts DATE (9) and rejects LONGVARCHAR (-1) or BIGINT (-5).
    ''' SQL_TYPE_NULL (0) sits just below the range and has the same value as SQL_ALL_TYPES.
    ''' </summary>
    Public Const SQL_TYPE_MIN As Integer = 1
    Public Const SQL_TYPE_NULL As Integer = 0
    Public Const SQL_TYPE_MAX As Integer = 12

    ' these 12, minimal types, above must be translated when used
    Public Const SQL_DATE As Integer = 9 ' SQL92 Date, Time and Timestamp
    ''' <summary>
    ''' The same numbers are reused below as SQL_C_DATE, SQL_C_TIME and SQL_C_TIMESTAMP. Values read
    ''' with those C types land in the DATE_STRUCT/date_type, TIME_STRUCT/time_type and
    ''' TIMESTAMP_STRUCT/timestamp_type layouts at the end of this module.
    ''' </summary>
    Public Const SQL_TIME As Integer = 10
    Public Const SQL_TIMESTAMP As Integer = 11

    ' these require interpretational code for different databases
    Public Const SQL_LONGVARCHAR As Integer = -1
    ''' <summary>
    ''' A driver may report any of these negative standard codes for a column. Binary kinds are read
    ''' as SQL_C_BINARY bytes, and long kinds can be read in pieces by calling SQLGetData repeatedly
    ''' on the same column. BIGINT holds 64 bits, so it does not fit a 4-byte Integer. SQL_WCHAR
    ''' data takes two bytes per character in the buffer.
    ''' </summary>
    Public Const SQL_BINARY As Integer = -2
    Public Const SQL_VARBINARY As Integer = -3
    Public Const SQL_LONGVARBINARY As Integer = -4
    Public Const SQL_BIGINT As Integer = -5
    Public Const SQL_TINYINT As Integer = -6
    Public Const SQL_BIT As Integer = -7
    Public Const SQL_WCHAR As Integer = -8
    Public Const SQL_TYPE_DRIVER_START As Integer = -80
    ''' <summary>
    ''' SQL_XML is declared As Long while its neighbours are Integer; when it is compared with a
    ''' Short type code from SQLDescribeCol, the comparison widens to Long and -370 still matches.
    ''' </summary>
    Public Const SQL_XML As Long = -370

    ' C type constants are different than SQL Types
    Public Const SQL_C_LONG As Integer = SQL_INTEGER
    ''' <summary>
    ''' C type codes name the layout of the program-side buffer passed to SQLBindCol, SQLGetData and
    ''' SQLBindParameter: SQL_C_LONG (4) is a 4-byte Integer, SQL_C_SHORT (5) a 2-byte Short,
    ''' SQL_C_FLOAT (7) a Single and SQL_C_DOUBLE (8) a Double. The driver writes that many bytes,
    ''' so the buffer must be at least that large.
    ''' </summary>
    Public Const SQL_C_SHORT As Integer = SQL_SMALLINT
    Public Const SQL_C_FLOAT As Integer = SQL_REAL
    Public Const SQL_C_DOUBLE As Integer = SQL_DOUBLE

    ' DB2 UDB Specific Timestamp Structure
    Public Const SQL_C_TIMESTAMP_EXT_TZ As Short = -364


    '======================================================
    '     Diagnostic Message Constants
    '================================================

    Public Const SQL_MAX_MESSAGE_LENGTH As Integer = 512

    'these values are in the CLI, but not in ODBC
    Public Const SQL_CHAR As Integer = 1
    ''' <summary>
    ''' SQL_C_CHAR holds single-byte characters followed by a null, so a buffer for n characters
    ''' needs n + 1 bytes. A shorter buffer is filled and truncated, and the call returns
    ''' SQL_SUCCESS_WITH_INFO. SQL_MAX_MESSAGE_LENGTH (512) above is a usual size for the message
    ''' buffer passed to SQLError and SQLGetDiagRec.
    ''' </summary>
    Public Const SQL_C_CHAR As Integer = SQL_CHAR

    ' Result Set Constants
    Public Const SQL_CLOSE As Integer = 0

    'Special Handle values
    Public Const SQL_NULL_HANDLE As Integer = 0

    'handle types
    Public Const SQL_HANDLE_ENV As Short = 1
    ''' <summary>
    ''' Handle types go in the htype argument of SQLAllocHandle, SQLFreeHandle, SQLGetDiagRec and
    ''' SQLGetDiagField. Allocation runs ENV with SQL_NULL_HANDLE (0) as the parent, then DBC with
    ''' the environment as parent, then STMT with the connection as parent. Freeing runs the other
    ''' way, because a parent cannot be freed while it still has children.
    ''' </summary>
    Public Const SQL_HANDLE_DBC As Short = 2
    Public Const SQL_HANDLE_STMT As Short = 3
    'following values are only for describe in iSeries (as400)
    Public Const SQL_HANDLE_DESC As Short = 4

    ' Null terminated values (yuk!)
    Public Const SQL_NO_NULLS As Integer = 0
    ''' <summary>
    ''' Values written to pfNullable by SQLDescribeColP, SQLDescribeColWP and SQLDescribeParam.
    ''' SQL_NULLABLE_UNKNOWN (2) means the driver cannot tell, so a column reported as 2 still has
    ''' to be checked for SQL_NULL_DATA when it is read.
    ''' </summary>
    Public Const SQL_NULLABLE As Integer = 1
    Public Const SQL_NULLABLE_UNKNOWN As Integer = 2

    ' Indicator return codes for SQLBindCol
    Public Const SQL_NULL_DATA As Integer = -1
    ''' <summary>
    ''' The driver writes SQL_NULL_DATA (-1) into the length/indicator of SQLBindCol or SQLGetData
    ''' when a value is null, and the program writes it into a parameter's indicator to send a null.
    ''' The value buffer is not filled in that case, so the indicator has to be tested first.
    ''' SQL_DATA_AT_EXEC (-2) in a parameter's indicator defers the value to SQLParamData and
    ''' SQLPutData at execute time.
    ''' </summary>
    Public Const SQL_DATA_AT_EXEC As Integer = -2

    '===================================================================
    '            SQL API calls: SQLColAttributes option constants
    '===================================================================
    Public Const SQL_COLUMN_COUNT As Integer = 0
    ''' <summary>
    ''' Field identifiers for the FieldIdentifier argument of SQLColAttribute. Numeric fields such
    ''' as SQL_COLUMN_TYPE or SQL_COLUMN_DISPLAY_SIZE come back through NumericAttributePtr. Text
    ''' fields such as SQL_COLUMN_NAME or SQL_COLUMN_TABLE_NAME are written into the character
    ''' buffer, with their length in StringLengthPtr.
    ''' </summary>
    Public Const SQL_COLUMN_NAME As Integer = 1
    Public Const SQL_COLUMN_TYPE As Integer = 2
    Public Const SQL_COLUMN_LENGTH As Integer = 3
    Public Const SQL_COLUMN_PRECISION As Integer = 4
    Public Const SQL_COLUMN_SCALE As Integer = 5
    Public Const SQL_COLUMN_DISPLAY_SIZE As Integer = 6
    Public Const SQL_COLUMN_NULLABLE As Integer = 7
    Public Const SQL_COLUMN_UNSIGNED As Integer = 8
    Public Const SQL_COLUMN_MONEY As Integer = 9
    Public Const SQL_COLUMN_UPDATABLE As Integer = 10
    Public Const SQL_COLUMN_AUTO_INCREMENT As Integer = 11
    Public Const SQL_COLUMN_CASE_SENSITIVE As Integer = 12
    Public Const SQL_COLUMN_SEARCHABLE As Integer = 13
    Public Const SQL_COLUMN_TYPE_NAME As Integer = 14
    Public Const SQL_COLUMN_TABLE_NAME As Integer = 15
    Public Const SQL_COLUMN_OWNER_NAME As Integer = 16
    Public Const SQL_COLUMN_QUALIFIER_NAME As Integer = 17
    Public Const SQL_COLUMN_LABEL As Integer = 18
    ''' <summary>
    ''' This is the upper bound of the identifiers above and shares 18 with SQL_COLUMN_LABEL, so a
    ''' loop from SQL_COLUMN_COUNT to SQL_COLATT_OPT_MAX visits 19 identifiers, 0 through 18.
    ''' </summary>
    Public Const SQL_COLATT_OPT_MAX As Integer = 18

    ' Valid return values available through SQLColAttributes for column size when passed SQL_COLUMN_UPDATABLE
    Public Const SQL_ATTR_READONLY As Integer = 0
    ''' <summary>
    ''' Returned through NumericAttributePtr for SQL_COLUMN_UPDATABLE: 0 means read-only, 1 means
    ''' writable, and 2 means the driver cannot tell.
    ''' </summary>
    Public Const SQL_ATTR_WRITE As Integer = 1
    Public Const SQL_ATTR_READWRITE_UNKNOWN As Integer = 2

    ' Valid return values available through SQLColAttributes for column size when passed SQL_COLUMN_SEARCHABLE
    Public Const SQL_UNSEARCHABLE As Integer = 0
    ''' <summary>
    ''' Returned for SQL_COLUMN_SEARCHABLE: 0 means the column cannot appear in a WHERE clause, 1
    ''' means only with LIKE, 2 means with every operator except LIKE, and 3 means with any
    ''' operator.
    ''' </summary>
    Public Const SQL_LIKE_ONLY As Integer = 1
    Public Const SQL_ALL_EXCEPT_LIKE As Integer = 2
    Public Const SQL_SEARCHABLE As Integer = 3

    ''' <summary>
    ''' These are the null values for the three handle slots of SQLError. The most specific non-null
    ''' handle chooses whose messages are read, so (henv, SQL_NULL_HDBC, SQL_NULL_HSTMT) reads
    ''' environment-level messages.
    ''' </summary>
    Public Const SQL_NULL_HENV As Integer = 0
    Public Const SQL_NULL_HDBC As Integer = 0
    Public Const SQL_NULL_HSTMT As Integer = 0

    ' Maximum Data Source Name Length
    Public Const SQL_MAX_OPTION_STRING_LENGTH As Short = 256

    'Import Return Code related to ODBC 3.0
    Public Const SQL_NEED_DATA As Integer = 99

    ' offset added to base type for translated data
    Public Const SQL_SIGNED_OFFSET As Integer = -20
    ''' <summary>
    ''' The signed and unsigned C integer codes below are the base code plus one of these offsets:
    ''' SQL_C_SLONG = 4 + (-20) = -16 and SQL_C_ULONG = 4 + (-22) = -18. For shorts, 5 gives -15 and
    ''' -17; for tiny integers, -6 gives -26 and -28. SQL_NEED_DATA (99), above, comes back from
    ''' SQLExecute, SQLExecDirect or SQLParamData while a data-at-exec parameter still needs its
    ''' value.
    ''' </summary>
    Public Const SQL_UNSIGNED_OFFSET As Integer = -22

    'C Data Type Constants
    'these are left out, they are done using SQL Values. Defined in sqlext
    Public Const SQL_C_DATE As Integer = SQL_DATE
    Public Const SQL_C_TIME As Integer = SQL_TIME
    Public Const SQL_C_TIMESTAMP As Integer = SQL_TIMESTAMP
    Public Const SQL_C_BINARY As Integer = SQL_BINARY
    Public Const SQL_C_BIT As Integer = SQL_BIT
    Public Const SQL_C_TINYINT As Integer = SQL_TINYINT
    ''' <summary>
    ''' The signed and unsigned forms tell the driver how to read the same bytes. SQL_C_USHORT can
    ''' put 40000 into a 2-byte buffer, and a VB Short then shows it as 40000 - 65536 = -25536,
    ''' whereas SQL_C_SSHORT stays within -32768..32767.
    ''' </summary>
    Public Const SQL_C_SLONG As Integer = (SQL_C_LONG + SQL_SIGNED_OFFSET)
    Public Const SQL_C_SSHORT As Integer = (SQL_C_SHORT + SQL_SIGNED_OFFSET)
    Public Const SQL_C_STINYINT As Integer = (SQL_TINYINT + SQL_SIGNED_OFFSET)
    Public Const SQL_C_ULONG As Integer = (SQL_C_LONG + SQL_UNSIGNED_OFFSET)
    Public Const SQL_C_USHORT As Integer = (SQL_C_SHORT + SQL_UNSIGNED_OFFSET)
    Public Const SQL_C_UTINYINT As Integer = (SQL_TINYINT + SQL_UNSIGNED_OFFSET)
    ''' <summary>
    ''' SQL_C_BOOKMARK equals SQL_C_ULONG (-18), so a bookmark is a 4-byte unsigned value that fits
    ''' an Integer buffer bit for bit.
    ''' </summary>
    Public Const SQL_C_BOOKMARK As Integer = SQL_C_ULONG

    'SQL_DRIVER Parameter Information for SQLConfigDataSource
    Public Const ODBC_ADD_DSN As Short = 1
    ''' <summary>
    ''' fRequest values for SQLConfigDataSource. ADD, CONFIG and REMOVE (1-3) act on user data
    ''' sources; the SYS forms (4-6) act on system data sources, which are shared by every user of
    ''' the machine and may need administrative rights to change.
    ''' </summary>
    Public Const ODBC_CONFIG_DSN As Short = 2
    Public Const ODBC_REMOVE_DSN As Short = 3
    Public Const ODBC_ADD_SYS_DSN As Short = 4
    Public Const ODBC_CONFIG_SYS_DSN As Short = 5
    Public Const ODBC_REMOVE_SYS_DSN As Short = 6

    ' SQLGetTypeInfo

    Public Const SQL_ALL_TYPES As Integer = 0

    'SQLGetDescField Constants

    Public Const SQL_DESC_PRECISION = 1005

    'other for iseries
    Public Const SQL_DESC_CARDINALITY As Short = 1040
    ''' <summary>
    ''' Descriptor field identifiers for SQLSetDescField and SQLSetDescFieldP. The first passes the
    ''' value itself as an Integer and the second passes an IntPtr, so a field that holds an
    ''' address, such as the _PTR one, goes through the IntPtr form.
    ''' </summary>
    Public Const SQL_DESC_CARDINALITY_PTR As Short = 1043


    '   SQLSetConnectAttr Attributes

    Public Const SQL_ATTR_AUTO_IPD As Integer = 10001
    ''' <summary>
    ''' Statement attributes that name the four descriptors attached to a statement: application row
    ''' and parameter, implementation row and parameter. SQLGetStmtAttr returns such a descriptor
    ''' handle through its ByRef IntPtr, and that handle can then be passed to SQLSetDescField.
    ''' </summary>
    Public Const SQL_ATTR_APP_ROW_DESC As Integer = 10010
    Public Const SQL_ATTR_APP_PARAM_DESC As Integer = 10011
    Public Const SQL_ATTR_IMP_ROW_DESC As Integer = 10012
    Public Const SQL_ATTR_IMP_PARAM_DESC As Integer = 10013
    Public Const SQL_ATTR_METADATA_ID As Integer = 10014
    ''' <summary>
    ''' These attribute identifiers share -1 and -2 with SQL_ERROR and SQL_INVALID_HANDLE; they
    ''' carry their attribute meaning only in the attribute argument.
    ''' </summary>
    Public Const SQL_ATTR_CURSOR_SCROLLABLE As Integer = (-1)
    Public Const SQL_ATTR_CURSOR_SENSITIVITY As Integer = (-2)

    '=========================================
    '          SQLDriverConnect Constants
    '============================================
    Public Const SQL_DRIVER_NOPROMPT As Integer = 0
    ''' <summary>
    ''' fDrvrComp values for SQLDriverConnect. SQL_DRIVER_NOPROMPT (0) fails instead of showing a
    ''' dialog when the connection string is incomplete, and it fits a call with hwnd 0. The other
    ''' three may show a dialog, so they need a window handle to own it.
    ''' </summary>
    Public Const SQL_DRIVER_COMPLETE As Integer = 1
    Public Const SQL_DRIVER_PROMPT As Integer = 2
    Public Const SQL_DRIVER_COMPLETE_REQUIRED As Integer = 3

    ''' <summary>
    ''' The driver writes SQL_NO_TOTAL into a length/indicator when it cannot tell how many bytes
    ''' remain, for example while long data is read in pieces with SQLGetData. The loop then keeps
    ''' reading until SQL_NO_DATA_FOUND instead of counting down.
    ''' </summary>
    Public Const SQL_NO_TOTAL As Integer = (-4)
    ''' <summary>
    ''' SQL_DEFAULT_PARAM in a parameter's indicator asks for the procedure parameter's default
    ''' value, and SQL_IGNORE tells bulk or positioned operations to leave that column out.
    ''' </summary>
    Public Const SQL_DEFAULT_PARAM As Integer = (-5)
    Public Const SQL_IGNORE As Integer = (-6)
    ''' <summary>
    ''' A data-at-exec indicator that announces its total length is this offset minus the length:
    ''' announcing 5000 bytes stores -100 - 5000 = -5100, which tells a driver that needs the size
    ''' in advance how much SQLPutData will send.
    ''' </summary>
    Public Const SQL_LEN_DATA_AT_EXEC_OFFSET = (-100)


    '=====================================
    '          SQL Function Prototype Values
    '========================================
    Public Const SQL_API_SQLALLOCCONNECT As Integer = 1
    ''' <summary>
    ''' Function identifiers for SQLGetFunctions. Core functions run from 1 to SQL_NUM_FUNCTIONS
    ''' (23); extension functions run from SQL_EXT_API_START (40) to SQL_EXT_API_LAST (72), so 24
    ''' through 39 have no identifier here.
    ''' </summary>
    Public Const SQL_API_SQLALLOCENV As Integer = 2
    Public Const SQL_API_SQLALLOCSTMT As Integer = 3
    Public Const SQL_API_SQLBINDCOL As Integer = 4
    Public Const SQL_API_SQLCANCEL As Integer = 5
    Public Const SQL_API_SQLCOLATTRIBUTES As Integer = 6
    Public Const SQL_API_SQLCONNECT As Integer = 7
    Public Const SQL_API_SQLDESCRIBECOL As Integer = 8
    Public Const SQL_API_SQLDISCONNECT As Integer = 9
    Public Const SQL_API_SQLERROR As Integer = 10
    Public Const SQL_API_SQLEXECDIRECT As Integer = 11
    Public Const SQL_API_SQLEXECUTE As Integer = 12
    Public Const SQL_API_SQLFETCH As Integer = 13
    Public Const SQL_API_SQLFREECONNECT As Integer = 14
    Public Const SQL_API_SQLFREEENV As Integer = 15
    Public Const SQL_API_SQLFREESTMT As Integer = 16
    Public Const SQL_API_SQLGETCURSORNAME As Integer = 17
    Public Const SQL_API_SQLNUMRESULTCOLS As Integer = 18
    Public Const SQL_API_SQLPREPARE As Integer = 19
    Public Const SQL_API_SQLROWCOUNT As Integer = 20
    Public Const SQL_API_SQLSETCURSORNAME As Integer = 21
    Public Const SQL_API_SQLSETPARAM As Integer = 22
    Public Const SQL_API_SQLTRANSACT As Integer = 23
    Public Const SQL_NUM_FUNCTIONS As Integer = 23
    Public Const SQL_EXT_API_START As Integer = 40
    Public Const SQL_API_SQLCOLUMNS As Integer = 40
    Public Const SQL_API_SQLDRIVERCONNECT As Integer = 41
    Public Const SQL_API_SQLGETCONNECTOPTION As Integer = 42
    Public Const SQL_API_SQLGETDATA As Integer = 43
    Public Const SQL_API_SQLGETFUNCTIONS As Integer = 44
    Public Const SQL_API_SQLGETINFO As Integer = 45
    Public Const SQL_API_SQLGETSTMTOPTION As Integer = 46
    Public Const SQL_API_SQLGETTYPEINFO As Integer = 47
    Public Const SQL_API_SQLPARAMDATA As Integer = 48
    Public Const SQL_API_SQLPUTDATA As Integer = 49
    Public Const SQL_API_SQLSETCONNECTOPTION As Integer = 50
    Public Const SQL_API_SQLSETSTMTOPTION As Integer = 51
    Public Const SQL_API_SQLSPECIALCOLUMNS As Integer = 52
    Public Const SQL_API_SQLSTATISTICS As Integer = 53
    Public Const SQL_API_SQLTABLES As Integer = 54
    Public Const SQL_API_SQLBROWSECONNECT As Integer = 55
    Public Const SQL_API_SQLCOLUMNPRIVILEGES As Integer = 56
    Public Const SQL_API_SQLDATASOURCES As Integer = 57
    Public Const SQL_API_SQLDESCRIBEPARAM As Integer = 58
    Public Const SQL_API_SQLEXTENDEDFETCH As Integer = 59
    Public Const SQL_API_SQLFOREIGNKEYS As Integer = 60
    Public Const SQL_API_SQLMORERESULTS As Integer = 61
    Public Const SQL_API_SQLNATIVESQL As Integer = 62
    Public Const SQL_API_SQLNUMPARAMS As Integer = 63
    Public Const SQL_API_SQLPARAMOPTIONS As Integer = 64
    Public Const SQL_API_SQLPRIMARYKEYS As Integer = 65
    Public Const SQL_API_SQLPROCEDURECOLUMNS As Integer = 66
    Public Const SQL_API_SQLPROCEDURES As Integer = 67
    Public Const SQL_API_SQLSETPOS As Integer = 68
    Public Const SQL_API_SQLSETSCROLLOPTIONS As Integer = 69
    Public Const SQL_API_SQLTABLEPRIVILEGES As Integer = 70
    Public Const SQL_API_SQLDRIVERS As Integer = 71
    Public Const SQL_API_SQLBINDPARAMETER As Integer = 72
    Public Const SQL_EXT_API_LAST As Integer = 72
    ''' <summary>
    ''' Passing SQL_API_ALL_FUNCTIONS (0) makes SQLGetFunctions fill 100 Short flags, one per
    ''' identifier, so pfExists must be the first element of a Short array of at least 100, passed
    ''' ByRef. Flag n is non-zero when function n exists; a single identifier writes just one Short.
    ''' </summary>
    Public Const SQL_API_ALL_FUNCTIONS As Integer = 0

    ' These aren't a official ODBC Definitions abut VB type libaries will not allow use to turn off warnings 
    ' for 64-bit conversions.

    'SQLGetInfo

    Public Const SQL_NUM_EXTENSIONS As Integer = 33
    ''' <summary>
    ''' SQLGetInfo information types. The function-list types and the SQL_CONVERT_* types return a
    ''' 32-bit mask read through SQLGetInfoL into an Integer. SQL_CONVERT_CHAR, for example, returns
    ''' SQL_CVT_* bits naming the types a CHAR value can be converted to with the CONVERT function.
    ''' </summary>
    Public Const SQL_CONVERT_FUNCTIONS As Integer = 48
    Public Const SQL_NUMERIC_FUNCTIONS As Integer = 49
    Public Const SQL_STRING_FUNCTIONS As Integer = 50
    Public Const SQL_SYSTEM_FUNCTIONS As Integer = 51
    Public Const SQL_TIMEDATE_FUNCTIONS As Integer = 52
    Public Const SQL_CONVERT_BIGINT As Integer = 53
    Public Const SQL_CONVERT_BINARY As Integer = 54
    Public Const SQL_CONVERT_BIT As Integer = 55
    Public Const SQL_CONVERT_CHAR As Integer = 56
    Public Const SQL_CONVERT_DATE As Integer = 57
    Public Const SQL_CONVERT_DECIMAL As Integer = 58
    Public Const SQL_CONVERT_DOUBLE As Integer = 59
    Public Const SQL_CONVERT_FLOAT As Integer = 60
    Public Const SQL_CONVERT_INTEGER As Integer = 61
    Public Const SQL_CONVERT_LONGVARCHAR As Integer = 62
    Public Const SQL_CONVERT_NUMERIC As Integer = 63
    Public Const SQL_CONVERT_REAL As Integer = 64
    Public Const SQL_CONVERT_SMALLINT As Integer = 65
    Public Const SQL_CONVERT_TIME As Integer = 66
    Public Const SQL_CONVERT_TIMESTAMP As Integer = 67
    Public Const SQL_CONVERT_TINYINT As Integer = 68
    Public Const SQL_CONVERT_VARBINARY As Integer = 69
    Public Const SQL_CONVERT_VARCHAR As Integer = 70
    Public Const SQL_CONVERT_LONGVARBINARY As Integer = 71
    Public Const SQL_ODBC_SQL_OPT_IEF As Integer = 73
    Public Const SQL_CORRELATION_NAME As Integer = 74
    Public Const SQL_NON_NULLABLE_COLUMNS As Integer = 75

    ''' <summary>
    ''' SQL_DRIVER_ODBC_VER, SQL_KEYWORDS and SQL_SPECIAL_CHARACTERS return text, read through
    ''' SQLGetInfo with a String pre-sized to cbInfoMax. Most of the other types in this block
    ''' return numbers or masks and go through SQLGetInfoL.
    ''' </summary>
    Public Const SQL_DRIVER_HLIB As Integer = 76
    Public Const SQL_DRIVER_ODBC_VER As Integer = 77
    Public Const SQL_LOCK_TYPES As Integer = 78
    Public Const SQL_POS_OPERATIONS As Integer = 79
    Public Const SQL_POSITIONED_STATEMENTS As Integer = 80
    Public Const SQL_GETDATA_EXTENSIONS As Integer = 81
    Public Const SQL_BOOKMARK_PERSISTENCE As Integer = 82
    Public Const SQL_STATIC_SENSITIVITY As Integer = 83
    Public Const SQL_FILE_USAGE As Integer = 84
    Public Const SQL_NULL_COLLATION As Integer = 85
    Public Const SQL_ALTER_TABLE As Integer = 86
    Public Const SQL_COLUMN_ALIAS As Integer = 87
    Public Const SQL_GROUP_BY As Integer = 88
    Public Const SQL_KEYWORDS As Integer = 89
    Public Const SQL_ORDER_BY_COLUMNS_IN_SELECT As Integer = 90
    ''' <summary>
    ''' SQL_OWNER_USAGE is declared As Long. Passing it where an Integer is expected, such as the
    ''' fInfoType argument of SQLGetInfoL, narrows a constant, which VB accepts because 91 fits.
    ''' </summary>
    Public Const SQL_OWNER_USAGE As Long = 91
    Public Const SQL_SPECIAL_CHARACTERS As Integer = 94
    Public Const SQL_SUBQUERIES As Integer = 95
    Public Const SQL_UNION As Integer = 96
    Public Const SQL_MAX_COLUMNS_IN_GROUP_BY As Integer = 97
    Public Const SQL_MAX_COLUMNS_IN_INDEX As Integer = 98
    Public Const SQL_MAX_COLUMNS_IN_ORDER_BY As Integer = 99
    ''' <summary>
    ''' These SQL_MAX_* types return numbers through SQLGetInfoL. A returned 0 means the driver sets
    ''' no limit or does not know it, so 0 must not be used directly as a buffer size or loop bound.
    ''' </summary>
    Public Const SQL_MAX_COLUMNS_IN_SELECT As Integer = 100
    Public Const SQL_MAX_COLUMNS_IN_TABLE As Integer = 101
    Public Const SQL_MAX_INDEX_SIZE As Integer = 102
    Public Const SQL_MAX_ROW_SIZE_INCLUDES_LONG As Integer = 103
    Public Const SQL_MAX_ROW_SIZE As Integer = 104
    Public Const SQL_MAX_STATEMENT_LEN As Integer = 105
    Public Const SQL_MAX_TABLES_IN_SELECT As Integer = 106
    Public Const SQL_MAX_USER_NAME_LEN As Integer = 107
    Public Const SQL_MAX_CHAR_LITERAL_LEN As Integer = 108
    Public Const SQL_TIMEDATE_ADD_INTERVALS As Integer = 109
    Public Const SQL_TIMEDATE_DIFF_INTERVALS As Integer = 110
    Public Const SQL_NEED_LONG_DATA_LEN As Integer = 111
    Public Const SQL_MAX_BINARY_LITERAL_LEN As Integer = 112
    Public Const SQL_LIKE_ESCAPE_CLAUSE As Integer = 113
    Public Const SQL_QUALIFIER_LOCATION As Integer = 114
    ''' <summary>
    ''' SQL_INFO_LAST is the last standard type in this block; codes from SQL_INFO_DRIVER_START
    ''' (1000) upward belong to individual drivers.
    ''' </summary>
    Public Const SQL_INFO_LAST As Integer = 114


    'Driver-Specific Value Ranges
    Public Const SQL_INFO_DRIVER_START As Integer = 1000

    'SQL_CONVERT_*
    Public Const SQL_CVT_CHAR As Integer = &H1
    ''' <summary>
    ''' SQL_CVT_* bits are combined in the mask returned for a SQL_CONVERT_&lt;type&gt; request, and
    ''' one is tested with (mask And SQL_CVT_INTEGER) &lt;&gt; 0. A mask of &amp;H109 means CHAR
    ''' (&amp;H1), INTEGER (&amp;H8) and VARCHAR (&amp;H100) are valid targets.
    ''' </summary>
    Public Const SQL_CVT_NUMERIC As Integer = &H2
    Public Const SQL_CVT_DECIMAL As Integer = &H4
    Public Const SQL_CVT_INTEGER As Integer = &H8
    Public Const SQL_CVT_SMALLINT As Integer = &H10
    Public Const SQL_CVT_FLOAT As Integer = &H20
    Public Const SQL_CVT_REAL As Integer = &H40
    Public Const SQL_CVT_DOUBLE As Integer = &H80
    Public Const SQL_CVT_VARCHAR As Integer = &H100
    Public Const SQL_CVT_LONGVARCHAR As Integer = &H200
    Public Const SQL_CVT_BINARY As Integer = &H400
    Public Const SQL_CVT_VARBINARY As Integer = &H800
    Public Const SQL_CVT_BIT As Integer = &H1000
    Public Const SQL_CVT_TINYINT As Integer = &H2000
    Public Const SQL_CVT_BIGINT As Integer = &H4000
    Public Const SQL_CVT_DATE As Integer = &H8000
    Public Const SQL_CVT_TIME As Integer = &H10000
    Public Const SQL_CVT_TIMESTAMP As Integer = &H20000
    Public Const SQL_CVT_LONGVARBINARY As Integer = &H40000

    'SQL_CONVERT_FUNCTIONS
    Public Const SQL_FN_CVT_CONVERT As Integer = &H1

    'SQL_STRING_FUNCTIONS
    Public Const SQL_FN_STR_CONCAT As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_STRING_FUNCTIONS mask. A mask of &amp;H811 is CONCAT (&amp;H1) + LENGTH
    ''' (&amp;H10) + SUBSTRING (&amp;H800).
    ''' </summary>
    Public Const SQL_FN_STR_INSERT As Integer = &H2
    Public Const SQL_FN_STR_LEFT As Integer = &H4
    Public Const SQL_FN_STR_LTRIM As Integer = &H8
    Public Const SQL_FN_STR_LENGTH As Integer = &H10
    Public Const SQL_FN_STR_LOCATE As Integer = &H20
    Public Const SQL_FN_STR_LCASE As Integer = &H40
    Public Const SQL_FN_STR_REPEAT As Integer = &H80
    Public Const SQL_FN_STR_REPLACE As Integer = &H100
    Public Const SQL_FN_STR_RIGHT As Integer = &H200
    Public Const SQL_FN_STR_RTRIM As Integer = &H400
    Public Const SQL_FN_STR_SUBSTRING As Integer = &H800
    Public Const SQL_FN_STR_UCASE As Integer = &H1000
    Public Const SQL_FN_STR_ASCII As Integer = &H2000
    Public Const SQL_FN_STR_CHAR As Integer = &H4000
    Public Const SQL_FN_STR_DIFFERENCE As Integer = &H8000
    Public Const SQL_FN_STR_LOCATE_2 As Integer = &H10000
    Public Const SQL_FN_STR_SOUNDEX As Integer = &H20000
    Public Const SQL_FN_STR_SPACE As Integer = &H40000


    'SQL_NUMERIC_FUNCTIONS
    Public Const SQL_FN_NUM_ABS As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_NUMERIC_FUNCTIONS mask. The highest, TRUNCATE at &amp;H800000, leaves the
    ''' sign bit of a 32-bit Integer clear. CEILING together with FLOOR is &amp;H20 Or &amp;H200 =
    ''' &amp;H220.
    ''' </summary>
    Public Const SQL_FN_NUM_ACOS As Integer = &H2
    Public Const SQL_FN_NUM_ASIN As Integer = &H4
    Public Const SQL_FN_NUM_ATAN As Integer = &H8
    Public Const SQL_FN_NUM_ATAN2 As Integer = &H10
    Public Const SQL_FN_NUM_CEILING As Integer = &H20
    Public Const SQL_FN_NUM_COS As Integer = &H40
    Public Const SQL_FN_NUM_COT As Integer = &H80
    Public Const SQL_FN_NUM_EXP As Integer = &H100
    Public Const SQL_FN_NUM_FLOOR As Integer = &H200
    Public Const SQL_FN_NUM_LOG As Integer = &H400
    Public Const SQL_FN_NUM_MOD As Integer = &H800
    Public Const SQL_FN_NUM_SIGN As Integer = &H1000
    Public Const SQL_FN_NUM_SIN As Integer = &H2000
    Public Const SQL_FN_NUM_SQRT As Integer = &H4000
    Public Const SQL_FN_NUM_TAN As Integer = &H8000
    Public Const SQL_FN_NUM_PI As Integer = &H10000
    Public Const SQL_FN_NUM_RAND As Integer = &H20000
    Public Const SQL_FN_NUM_DEGREES As Integer = &H40000
    Public Const SQL_FN_NUM_LOG10 As Integer = &H80000
    Public Const SQL_FN_NUM_POWER As Integer = &H100000
    Public Const SQL_FN_NUM_RADIANS As Integer = &H200000
    Public Const SQL_FN_NUM_ROUND As Integer = &H400000
    Public Const SQL_FN_NUM_TRUNCATE As Integer = &H800000

    'SQL_TIMEDATE_FUNCTIONS
    Public Const SQL_FN_TD_NOW As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_TIMEDATE_FUNCTIONS mask. &amp;H130 reports YEAR (&amp;H100), MONTH
    ''' (&amp;H20) and DAYOFYEAR (&amp;H10).
    ''' </summary>
    Public Const SQL_FN_TD_CURDATE As Integer = &H2
    Public Const SQL_FN_TD_DAYOFMONTH As Integer = &H4
    Public Const SQL_FN_TD_DAYOFWEEK As Integer = &H8
    Public Const SQL_FN_TD_DAYOFYEAR As Integer = &H10
    Public Const SQL_FN_TD_MONTH As Integer = &H20
    Public Const SQL_FN_TD_QUARTER As Integer = &H40
    Public Const SQL_FN_TD_WEEK As Integer = &H80
    Public Const SQL_FN_TD_YEAR As Integer = &H100
    Public Const SQL_FN_TD_CURTIME As Integer = &H200
    Public Const SQL_FN_TD_HOUR As Integer = &H400
    Public Const SQL_FN_TD_MINUTE As Integer = &H800
    Public Const SQL_FN_TD_SECOND As Integer = &H1000
    Public Const SQL_FN_TD_TIMESTAMPADD As Integer = &H2000
    Public Const SQL_FN_TD_TIMESTAMPDIFF As Integer = &H4000
    Public Const SQL_FN_TD_DAYNAME As Integer = &H8000
    Public Const SQL_FN_TD_MONTHNAME As Integer = &H10000

    'SQL_SYSTEM_FUNCTIONS
    Public Const SQL_FN_SYS_USERNAME As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_SYSTEM_FUNCTIONS mask; a mask of 0 means none of USER, DATABASE or IFNULL
    ''' can be used in escape sequences.
    ''' </summary>
    Public Const SQL_FN_SYS_DBNAME As Integer = &H2
    Public Const SQL_FN_SYS_IFNULL As Integer = &H4

    'SQL_TIMEDATE_ADD_INTERVALS and SQL_TIMEDATE_DIFF_INTERVALS
    Public Const SQL_FN_TSI_FRAC_SECOND As Integer = &H1
    ''' <summary>
    ''' Bits of the masks returned for SQL_TIMEDATE_ADD_INTERVALS and SQL_TIMEDATE_DIFF_INTERVALS.
    ''' DAY, MONTH and YEAR together are &amp;H10 + &amp;H40 + &amp;H100 = &amp;H150.
    ''' </summary>
    Public Const SQL_FN_TSI_SECOND As Integer = &H2
    Public Const SQL_FN_TSI_MINUTE As Integer = &H4
    Public Const SQL_FN_TSI_HOUR As Integer = &H8
    Public Const SQL_FN_TSI_DAY As Integer = &H10
    Public Const SQL_FN_TSI_WEEK As Integer = &H20
    Public Const SQL_FN_TSI_MONTH As Integer = &H40
    Public Const SQL_FN_TSI_QUARTER As Integer = &H80
    Public Const SQL_FN_TSI_YEAR As Integer = &H100

    'SQL_ODBC_API_CONFORMANCE values
    Public Const SQL_OAC_NONE As Integer = &H0
    ''' <summary>
    ''' From here on, blocks labelled "values" are single values compared with =, while those
    ''' labelled "masks" are bit sets tested with And. These three are single conformance levels.
    ''' </summary>
    Public Const SQL_OAC_LEVEL1 As Integer = &H1
    Public Const SQL_OAC_LEVEL2 As Integer = &H2

    'SQL_ODBC_SAG_CLI_CONFORMANCE values
    Public Const SQL_OSCC_NOT_COMPLIANT As Integer = &H0
    Public Const SQL_OSCC_COMPLIANT As Integer = &H1

    'SQL_ODBC_SQL_CONFORMANCE values
    Public Const SQL_OSC_MINIMUM As Integer = &H0
    Public Const SQL_OSC_CORE As Integer = &H1
    Public Const SQL_OSC_EXTENDED As Integer = &H2

    ' SQL_CONCAT_NULL_BEHAVIOR values
    Public Const SQL_CB_NULL As Integer = &H0
    ''' <summary>
    ''' Returned for SQL_CONCAT_NULL_BEHAVIOR: with SQL_CB_NULL (0), joining a NULL to a string
    ''' yields NULL; with SQL_CB_NON_NULL (1), it yields the non-null operand.
    ''' </summary>
    Public Const SQL_CB_NON_NULL As Integer = &H1

    'SQL_CURSOR_COMMIT_BEHAVIOR and
    'SQL_CURSOR_ROLLBACK_BEHAVIOR values Note: These are documented incorrectly in MSDN as 1 or 2).
    Public Const SQL_CB_DELETE As Integer = &H0
    ''' <summary>
    ''' Returned for SQL_CURSOR_COMMIT_BEHAVIOR and SQL_CURSOR_ROLLBACK_BEHAVIOR. 0 closes cursors
    ''' and deletes prepared statements, so they must be prepared again; 1 closes cursors but keeps
    ''' prepared statements; 2 keeps both. These share numbers with SQL_CB_NULL and SQL_CB_NON_NULL,
    ''' which belong to a different information type.
    ''' </summary>
    Public Const SQL_CB_CLOSE As Integer = &H1
    Public Const SQL_CB_PRESERVE As Integer = &H2

    'SQL_IDENTIFIER_CASE values
    Public Const SQL_IC_UPPER As Integer = &H1
    ''' <summary>
    ''' Values for SQL_IDENTIFIER_CASE: 1 stores unquoted names in upper case, 2 in lower case, 3
    ''' compares them case-sensitively, and 4 keeps mixed case but compares without regard to case.
    ''' </summary>
    Public Const SQL_IC_LOWER As Integer = &H2
    Public Const SQL_IC_SENSITIVE As Integer = &H3
    Public Const SQL_IC_MIXED As Integer = &H4

    ' SQL_TXN_CAPABLE values
    Public Const SQL_TC_NONE As Integer = &H0
    ''' <summary>
    ''' Values for SQL_TXN_CAPABLE. 0 means no transactions; 3 commits open work when DDL appears
    ''' inside a transaction, and 4 ignores the DDL.
    ''' </summary>
    Public Const SQL_TC_DML As Integer = &H1
    Public Const SQL_TC_ALL As Integer = &H2
    Public Const SQL_TC_DDL_COMMIT As Integer = &H3
    Public Const SQL_TC_DDL_IGNORE As Integer = &H4

    'SQL_SCROLL_OPTIONS masks
    Public Const SQL_SO_FORWARD_ONLY As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_SCROLL_OPTIONS mask, listing the cursor kinds the driver supports;
    ''' FORWARD_ONLY (&amp;H1) is the one a driver can report with nothing else.
    ''' </summary>
    Public Const SQL_SO_KEYSET_DRIVEN As Integer = &H2
    Public Const SQL_SO_DYNAMIC As Integer = &H4
    Public Const SQL_SO_MIXED As Integer = &H8
    Public Const SQL_SO_STATIC As Integer = &H10

    'SQL_SCROLL_CONCURRENCY masks
    Public Const SQL_SCCO_READ_ONLY As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_SCROLL_CONCURRENCY mask: READ_ONLY allows no updates, LOCK takes locks, and
    ''' the two OPT forms detect conflicts by row version or by comparing values.
    ''' </summary>
    Public Const SQL_SCCO_LOCK As Integer = &H2
    Public Const SQL_SCCO_OPT_ROWVER As Integer = &H4
    Public Const SQL_SCCO_OPT_VALUES As Integer = &H8

    'SQL_FETCH_DIRECTION masks
    Public Const SQL_FD_FETCH_NEXT As Integer = &H1
    ''' <summary>
    ''' These bits differ from the SQL_FETCH_* orientation values further down: SQL_FETCH_PRIOR is 4
    ''' while SQL_FD_FETCH_PRIOR is &amp;H8, so a direction must be tested against the mask with its
    ''' SQL_FD_* bit, not its SQL_FETCH_* number.
    ''' </summary>
    Public Const SQL_FD_FETCH_FIRST As Integer = &H2
    Public Const SQL_FD_FETCH_LAST As Integer = &H4
    Public Const SQL_FD_FETCH_PRIOR As Integer = &H8
    Public Const SQL_FD_FETCH_ABSOLUTE As Integer = &H10
    Public Const SQL_FD_FETCH_RELATIVE As Integer = &H20
    Public Const SQL_FD_FETCH_RESUME As Integer = &H40
    Public Const SQL_FD_FETCH_BOOKMARK As Integer = &H80

    'SQL_TXN_ISOLATION_OPTION masks
    Public Const SQL_TXN_READ_UNCOMMITTED As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_TXN_ISOLATION_OPTION mask; the SQL_TXN_ISOLATION connection option takes
    ''' exactly one of these bits as its value.
    ''' </summary>
    Public Const SQL_TXN_READ_COMMITTED As Integer = &H2
    Public Const SQL_TXN_REPEATABLE_READ As Integer = &H4
    Public Const SQL_TXN_SERIALIZABLE As Integer = &H8
    Public Const SQL_TXN_VERSIONING As Integer = &H10

    'SQL_CORRELATION_NAME values
    Public Const SQL_CN_NONE As Integer = &H0
    Public Const SQL_CN_DIFFERENT As Integer = &H1
    Public Const SQL_CN_ANY As Integer = &H2

    'SQL_NON_NULLABLE_COLUMNS values
    Public Const SQL_NNC_NULL As Integer = &H0
    Public Const SQL_NNC_NON_NULL As Integer = &H1

    'SQL_NULL_COLLATION values
    Public Const SQL_NC_HIGH As Integer = &H0
    Public Const SQL_NC_LOW As Integer = &H1
    Public Const SQL_NC_START As Integer = &H2
    Public Const SQL_NC_END As Integer = &H4

    'SQL_FILE_USAGE values
    Public Const SQL_FILE_NOT_SUPPORTED As Integer = &H0
    Public Const SQL_FILE_TABLE As Integer = &H1
    Public Const SQL_FILE_QUALIFIER As Integer = &H2

    'SQL_GETDATA_EXTENSIONS values
    Public Const SQL_GD_ANY_COLUMN As Integer = &H1
    ''' <summary>
    ''' Bits for SQL_GETDATA_EXTENSIONS. Without ANY_COLUMN, SQLGetData may be used only on columns
    ''' after the last bound column; without ANY_ORDER, columns must be read in ascending order;
    ''' BLOCK allows it with rowsets larger than one row, and BOUND allows it on bound columns.
    ''' </summary>
    Public Const SQL_GD_ANY_ORDER As Integer = &H2
    Public Const SQL_GD_BLOCK As Integer = &H4
    Public Const SQL_GD_BOUND As Integer = &H8

    'SQL_ALTER_TABLE values
    Public Const SQL_AT_ADD_COLUMN As Integer = &H1
    Public Const SQL_AT_DROP_COLUMN As Integer = &H2

    'SQL_POSITIONED_STATEMENTS masks
    Public Const SQL_PS_POSITIONED_DELETE As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_POSITIONED_STATEMENTS mask, saying whether UPDATE or DELETE ... WHERE
    ''' CURRENT OF and SELECT ... FOR UPDATE are accepted.
    ''' </summary>
    Public Const SQL_PS_POSITIONED_UPDATE As Integer = &H2
    Public Const SQL_PS_SELECT_FOR_UPDATE As Integer = &H4

    'SQL_GROUP_BY values
    Public Const SQL_GB_NOT_SUPPORTED As Integer = &H0
    ''' <summary>
    ''' Values for SQL_GROUP_BY, describing how the GROUP BY column list must relate to the select
    ''' list.
    ''' </summary>
    Public Const SQL_GB_GROUP_BY_EQUALS_SELECT As Integer = &H1
    Public Const SQL_GB_GROUP_BY_CONTAINS_SELECT As Integer = &H2
    Public Const SQL_GB_NO_RELATION As Integer = &H3

    'SQL_OWNER_USAGE masks
    Public Const SQL_OU_DML_STATEMENTS As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_OWNER_USAGE mask: where a schema prefix may appear, such as in DML
    ''' statements, procedure calls, or table, index and privilege definitions.
    ''' </summary>
    Public Const SQL_OU_PROCEDURE_INVOCATION As Integer = &H2
    Public Const SQL_OU_TABLE_DEFINITION As Integer = &H4
    Public Const SQL_OU_INDEX_DEFINITION As Integer = &H8
    Public Const SQL_OU_PRIVILEGE_DEFINITION As Integer = &H10

    'SQL_QUALIFIER_USAGE masks
    Public Const SQL_QU_DML_STATEMENTS As Integer = &H1
    Public Const SQL_QU_PROCEDURE_INVOCATION As Integer = &H2
    Public Const SQL_QU_TABLE_DEFINITION As Integer = &H4
    Public Const SQL_QU_INDEX_DEFINITION As Integer = &H8
    Public Const SQL_QU_PRIVILEGE_DEFINITION As Integer = &H10

    'SQL_SUBQUERIES masks
    Public Const SQL_SQ_COMPARISON As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_SUBQUERIES mask; CORRELATED_SUBQUERIES applies to whichever of the other
    ''' four kinds are reported.
    ''' </summary>
    Public Const SQL_SQ_EXISTS As Integer = &H2
    Public Const SQL_SQ_IN As Integer = &H4
    Public Const SQL_SQ_QUANTIFIED As Integer = &H8
    Public Const SQL_SQ_CORRELATED_SUBQUERIES As Integer = &H10

    'SQL_UNION masks
    Public Const SQL_U_UNION As Integer = &H1
    Public Const SQL_U_UNION_ALL As Integer = &H2

    'SQL_BOOKMARK_PERSISTENCE values
    Public Const SQL_BP_CLOSE As Integer = &H1
    ''' <summary>
    ''' Bits for SQL_BOOKMARK_PERSISTENCE, naming the operations after which a bookmark is still
    ''' valid.
    ''' </summary>
    Public Const SQL_BP_DELETE As Integer = &H2
    Public Const SQL_BP_DROP As Integer = &H4
    Public Const SQL_BP_TRANSACTION As Integer = &H8
    Public Const SQL_BP_UPDATE As Integer = &H10
    Public Const SQL_BP_OTHER_HSTMT As Integer = &H20
    Public Const SQL_BP_SCROLL As Integer = &H40

    'SQL_STATIC_SENSITIVITY values
    Public Const SQL_SS_ADDITIONS As Integer = &H1
    Public Const SQL_SS_DELETIONS As Integer = &H2
    Public Const SQL_SS_UPDATES As Integer = &H4

    'SQL_LOCK_TYPES masks
    Public Const SQL_LCK_NO_CHANGE As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_LOCK_TYPES mask, matching the fLock values SQL_LOCK_* accepted by SQLSetPos
    ''' below.
    ''' </summary>
    Public Const SQL_LCK_EXCLUSIVE As Integer = &H2
    Public Const SQL_LCK_UNLOCK As Integer = &H4

    'SQL_POS_OPERATIONS masks
    Public Const SQL_POS_POSITION As Integer = &H1
    ''' <summary>
    ''' Bits of the SQL_POS_OPERATIONS mask, matching the fOption values SQL_POSITION through
    ''' SQL_ADD accepted by SQLSetPos below.
    ''' </summary>
    Public Const SQL_POS_REFRESH As Integer = &H2
    Public Const SQL_POS_UPDATE As Integer = &H4
    Public Const SQL_POS_DELETE As Integer = &H8
    Public Const SQL_POS_ADD As Integer = &H10

    'SQL_QUALIFIER_LOCATION values
    Public Const SQL_QL_START As Integer = &H1
    Public Const SQL_QL_END As Integer = &H2

    '================================
    '      SQLGetStmtOption/SQLSetStmtOption Constants
    '===============================================

    ' SQLSetStmtOption

    Public Const SQL_QUERY_TIMEOUT As Integer = 0
    ''' <summary>
    ''' Statement attribute identifiers for SQLSetStmtAttr and SQLGetStmtAttr. SQL_QUERY_TIMEOUT is
    ''' in seconds, with 0 meaning no timeout, and SQL_MAX_ROWS of 0 means no row limit.
    ''' SQL_ROWSET_SIZE sets how many rows SQLExtendedFetch returns per call, and therefore how many
    ''' entries its row-status array and each bound column array need.
    ''' </summary>
    Public Const SQL_MAX_ROWS As Integer = 1
    Public Const SQL_ASYNC_ENABLE As Integer = 4 '  same as SQL_ATTR_ASYNC_ENABLE
    Public Const SQL_CURSOR_TYPE As Integer = 6
    Public Const SQL_CONCURRENCY As Integer = 7
    Public Const SQL_KEYSET_SIZE As Integer = 8
    Public Const SQL_ROWSET_SIZE As Integer = 9
    Public Const SQL_SIMULATE_CURSOR As Integer = 10
    Public Const SQL_RETRIEVE_DATA As Integer = 11
    Public Const SQL_USE_BOOKMARKS As Integer = 12
    Public Const SQL_GET_BOOKMARK As Integer = 13
    ''' <summary>
    ''' Driver-specific statement attributes above 1000. Several numbers carry two names: 1250,
    ''' 1251, 1257 and 1264 each appear twice. SQL_NODESCRIBE and SQL_ATTR_NODESCRIBE also equal
    ''' SQL_ATTR_NODESCRIBE_OUTPUT (1251), so any of these spellings sets the same attribute.
    ''' </summary>
    Public Const SQL_CURSOR_HOLD As Integer = 1250
    Public Const SQL_ATTR_CURSOR_HOLD As Integer = 1250
    Public Const SQL_NODESCRIBE_OUTPUT As Integer = 1251
    Public Const SQL_ATTR_NODESCRIBE_OUTPUT As Integer = 1251
    Public Const SQL_NODESCRIBE_INPUT As Integer = 1264
    Public Const SQL_ATTR_NODESCRIBE_INPUT As Integer = 1264
    Public Const SQL_NODESCRIBE As Integer = 1251
    Public Const SQL_ATTR_NODESCRIBE As Integer = 1251
    Public Const SQL_CLOSE_BEHAVIOR As Integer = 1257
    Public Const SQL_ATTR_CLOSE_BEHAVIOR As Integer = 1257
    Public Const SQL_ATTR_CLOSEOPEN As Integer = 1265
    Public Const SQL_ATTR_CURRENT_PACKAGE_SET As Integer = 1276
    Public Const SQL_ATTR_DEFERRED_PREPARE As Integer = 1277
    Public Const SQL_ATTR_EARLYCLOSE As Integer = 1268
    Public Const SQL_ATTR_PROCESSCTL As Integer = 1278
    Public Const SQL_ATTR_PREFETCH As Integer = 1285
    Public Const SQL_ATTR_ENABLE_IPD_SETTING As Integer = 1286
    ''' <summary>
    ''' Values for SQL_ATTR_DEFERRED_PREPARE: with ON (1), preparation can be held back until
    ''' execution, so errors in the statement text can surface at SQLExecute instead of SQLPrepare.
    ''' </summary>
    Public Const SQL_DEFERRED_PREPARE_ON As Integer = 1
    Public Const SQL_DEFERRED_PREPARE_OFF As Integer = 0
    Public Const SQL_DEFERRED_PREPARE_DEFAULT As Integer = 1 'how we decide to default deferred prepare

    'DB2 Setting defaults rather than using 0
    Public Const SQL_QUERY_TIMEOUT_DEFAULT As Integer = 0
    ''' <summary>
    ''' Defaults for statement options, where 0 means no timeout, no row limit, escape scanning on,
    ''' and no length cap.
    ''' </summary>
    Public Const SQL_MAX_ROWS_DEFAULT As Integer = 0
    Public Const SQL_NOSCAN_OFF As Integer = 0
    Public Const SQL_NOSCAN_ON As Integer = 1
    Public Const SQL_NOSCAN_DEFAULT As Integer = 0
    Public Const SQL_MAX_LENGTH_DEFAULT As Integer = 0

    'these attributes aren't implemented by the Microsoft SQLServer Client
    Public Const SQL_ASYNC_ENABLE_OFF As Integer = 0
    ''' <summary>
    ''' With SQL_ASYNC_ENABLE set to SQL_ASYNC_ENABLE_ON, calls on the statement can return
    ''' SQL_STILL_EXECUTING (2) and must be called again until they finish.
    ''' </summary>
    Public Const SQL_ASYNC_ENABLE_ON As Integer = 1
    Public Const SQL_ASYNC_ENABLE_DEFAULT As Integer = 0

    'supported with the following "*_DEFAULT" values, their values are the same
    '    as VBSQL.BAS
    Public Const SQL_BIND_BY_COLUMN As Integer = 0
    'SQL_CONCURRENCY options
    Public Const SQL_CONCUR_READ_ONLY As Integer = 1
    'SQL_CURSOR_TYPE options
    Public Const SQL_CURSOR_FORWARD_ONLY As Integer = 0
    ''' <summary>
    ''' Values for SQL_CURSOR_TYPE. SQL_CURSOR_FORWARD_ONLY (0) moves only forward with SQLFetch;
    ''' DYNAMIC (2) and STATIC (3) accept the other orientations of SQLExtendedFetch.
    ''' </summary>
    Public Const SQL_CURSOR_DYNAMIC As Integer = 2
    Public Const SQL_CURSOR_STATIC As Integer = 3
    ''' <summary>
    ''' With the default rowset size of 1, SQLExtendedFetch returns one row per call and its status
    ''' array needs one entry.
    ''' </summary>
    Public Const SQL_ROWSET_SIZE_DEFAULT As Integer = 1
    Public Const SQL_KEYSET_SIZE_DEFAULT As Integer = 0
    ''' <summary>
    ''' Values for SQL_SIMULATE_CURSOR, telling whether positioned statements simulated by the
    ''' driver are guaranteed to touch just one row (2), are attempted that way (1), or may touch
    ''' several (0).
    ''' </summary>
    Public Const SQL_SC_NON_UNIQUE As Integer = 0
    Public Const SQL_SC_TRY_UNIQUE As Integer = 1
    Public Const SQL_SC_UNIQUE As Integer = 2
    ''' <summary>
    ''' Values for SQL_RETRIEVE_DATA: with SQL_RD_OFF a fetch positions the cursor without filling
    ''' bound buffers.
    ''' </summary>
    Public Const SQL_RD_OFF As Integer = 0
    Public Const SQL_RD_ON As Integer = 1
    Public Const SQL_RD_DEFAULT As Integer = 1
    ''' <summary>
    ''' Values for SQL_USE_BOOKMARKS; it has to be turned on before the statement is executed if
    ''' bookmarks will be read.
    ''' </summary>
    Public Const SQL_UB_OFF As Integer = 0
    Public Const SQL_UB_ON As Integer = 1
    Public Const SQL_UB_DEFAULT As Integer = 1

    '============================
    '      SQLSetConnectOptions Constants

    Public Const SQL_ACCESS_MODE As Integer = 101
    ''' <summary>
    ''' Connection attribute identifiers for SQLSetConnectAttr and SQLGetConnectAttr. Numeric ones
    ''' such as SQL_AUTOCOMMIT go through the IntPtr and Integer forms; text ones such as
    ''' SQL_OPT_TRACEFILE or SQL_CURRENT_QUALIFIER go through the String forms, with SQL_NTS as the
    ''' length.
    ''' </summary>
    Public Const SQL_AUTOCOMMIT As Integer = 102
    ''' <summary>
    ''' SQL_LOGIN_TIMEOUT, in seconds, applies to the connect call, so it has to be set on the
    ''' connection handle before connecting.
    ''' </summary>
    Public Const SQL_LOGIN_TIMEOUT As Integer = 103
    Public Const SQL_OPT_TRACE As Integer = 104
    Public Const SQL_OPT_TRACEFILE As Integer = 105
    Public Const SQL_TRANSLATE_DLL As Integer = 106
    Public Const SQL_TRANSLATE_OPTION As Integer = 107
    ''' <summary>
    ''' SQL_TXN_ISOLATION takes one SQL_TXN_* bit from the isolation masks above, such as
    ''' SQL_TXN_READ_COMMITTED (&amp;H2).
    ''' </summary>
    Public Const SQL_TXN_ISOLATION As Integer = 108
    Public Const SQL_CURRENT_QUALIFIER As Integer = 109


    ' these are Driver-specific attributes, these 2 don't appear to be implemented by the SQL Server 

    Public Const SQL_CONNECT_OPT_DRVR_START As Integer = 1000
    ' Assume the DB2 ODBC Driver is used

    Public Const SQL_ODBC_CURSORS As Integer = 110
    ''' <summary>
    ''' SQL_ODBC_CURSORS chooses the cursor library and is set before connecting; its values are the
    ''' SQL_CUR_* constants below.
    ''' </summary>
    Public Const SQL_QUIET_MODE As Integer = 111
    Public Const SQL_PACKET_SIZE As Integer = 112

    ''' <summary>
    ''' These bound the standard connection options above: an option v is one of them when 101 &lt;=
    ''' v &lt;= 112, so SQL_PACKET_SIZE (112) is inside, and codes from SQL_CONNECT_OPT_DRVR_START
    ''' (1000) belong to drivers.
    ''' </summary>
    Public Const SQL_CONN_OPT_MAX As Integer = 112
    Public Const SQL_CONN_OPT_MIN As Integer = 101

    '==================================
    '     SQLSetConnectOptions and SQLGetConnectOptions constants
    '=================================================================


    ' Also Config File options
    Public Const SQL_MODE_READ_WRITE As Integer = 0
    ''' <summary>
    ''' Values for SQL_ACCESS_MODE: READ_ONLY (1) tells the driver no updates will be made on the
    ''' connection.
    ''' </summary>
    Public Const SQL_MODE_READ_ONLY As Integer = 1
    Public Const SQL_MODE_DEFAULT As Integer = SQL_MODE_READ_WRITE  ' not specified in DB2 spec, in MSSQLServer could be a SQLAllocConnect option value

    ''' <summary>
    ''' With SQL_AUTOCOMMIT_ON each statement commits by itself, so SQLTransact has nothing to end.
    ''' With SQL_AUTOCOMMIT_OFF, changes wait for SQLTransact with SQL_COMMIT or SQL_ROLLBACK.
    ''' </summary>
    Public Const SQL_AUTOCOMMIT_OFF As Integer = 0
    Public Const SQL_AUTOCOMMIT_ON As Integer = 1
    Public Const SQL_AUTOCOMMIT_DEFAULT As Integer = SQL_AUTOCOMMIT_ON  '  same as DB2 ODBC specification default

    '  not specified in ODBC but has a Default Driver value of 15 seconds
    ' not implemented in MSSQLServer but in an #ifndef WIN32 section, used as Timeout in ODBC.INF file
    Public Const SQL_LOGIN_TIMEOUT_DEFAULT As Integer = 15

    ''' <summary>
    ''' Values for SQL_OPT_TRACE. The default file name below is a VB string, where backslash is not
    ''' an escape, so it holds two backslash characters followed by SQL.LOG.
    ''' </summary>
    Public Const SQL_OPT_TRACE_OFF As Integer = 0
    Public Const SQL_OPT_TRACE_ON As Integer = 1
    Public Const SQL_OPT_TRACE_DEFAULT As Integer = SQL_OPT_TRACE_OFF  ' same as DB2 64-bit ODBC spec and MSSQLServer

    ' DB2 uses Unix file path / but ODBC.INF uses \\
    Public Const SQL_OPT_TRACE_FILE_DEFAULT As String = "\\SQL.LOG"

    ''' <summary>
    ''' Values for SQL_ODBC_CURSORS: 0 uses the cursor library only when the driver lacks scrolling,
    ''' 1 uses it regardless, and 2 uses the driver's own cursors, which is the default chosen here.
    ''' </summary>
    Public Const SQL_CUR_USE_IF_NEEDED As Integer = 0
    Public Const SQL_CUR_USE_ODBC As Integer = 1
    Public Const SQL_CUR_USE_DRIVER As Integer = 2
    Public Const SQL_CUR_DEFAULT As Integer = SQL_CUR_USE_DRIVER   'different from MSSQLServer default

    '============================================================================
    '      Special Columns Information Constants
    '=====================================
    Public Const SQL_BEST_ROWID As Integer = 1
    ''' <summary>
    ''' fColType values for SQLSpecialColumns: SQL_BEST_ROWID (1) asks for the columns that identify
    ''' a row, and SQL_ROWVER (2) asks for columns the database updates on every change. The
    ''' SQL_SCOPE_* values for fScope say how long a returned row identifier stays valid: current
    ''' row (0), transaction (1) or session (2).
    ''' </summary>
    Public Const SQL_ROWVER As Integer = 2
    Public Const SQL_SCOPE_CURROW As Integer = 0
    Public Const SQL_SCOPE_TRANSACTION As Integer = 1
    Public Const SQL_SCOPE_SESSION As Integer = 2


    '=====================================
    '    SQLGetData and SQLExtendedFetch Constants
    '===================================================
    Public Const SQL_FETCH_NEXT As Integer = 1
    ''' <summary>
    ''' Orientation values for the fFetchType of SQLExtendedFetch and the fDirection of SQLDrivers
    ''' and SQLDataSources. Enumeration calls once with SQL_FETCH_FIRST (2), then with
    ''' SQL_FETCH_NEXT (1) until SQL_NO_DATA_FOUND. For ABSOLUTE and RELATIVE, the irow argument
    ''' gives the row number or the offset.
    ''' </summary>
    Public Const SQL_FETCH_FIRST As Integer = 2
    Public Const SQL_FETCH_LAST As Integer = 3
    Public Const SQL_FETCH_PRIOR As Integer = 4
    Public Const SQL_FETCH_ABSOLUTE As Integer = 5
    Public Const SQL_FETCH_RELATIVE As Integer = 6
    Public Const SQL_FETCH_BOOKMARK As Integer = 8

    '==================================================================
    '    SQLExtendedFetch Status Array Constants
    '============================================
    Public Const SQL_ROW_SUCCESS As Integer = 0
    ''' <summary>
    ''' SQLExtendedFetch writes these into the Short array passed as rgfRowStatus, one entry per
    ''' rowset row. With a rowset size of 10 and only 7 rows left, entries 7 to 9 (counting from 0)
    ''' hold SQL_ROW_NOROW (3), and pcrow is set to 7.
    ''' </summary>
    Public Const SQL_ROW_DELETED As Integer = 1
    Public Const SQL_ROW_UPDATED As Integer = 2
    Public Const SQL_ROW_NOROW As Integer = 3
    Public Const SQL_ROW_ADDED As Integer = 4
    Public Const SQL_ROW_ERROR As Integer = 5

    '==================================================================
    '    SQLForeignKeys Constants for ODBC 3.0
    '===================================================================

    Public Const SQL_CASCADE As Integer = 0
    ''' <summary>
    ''' Values found in the UPDATE_RULE and DELETE_RULE columns of the SQLForeignKeys result.
    ''' </summary>
    Public Const SQL_RESTRICT As Integer = 1
    Public Const SQL_SET_NULL As Integer = 2
    Public Const SQL_NO_ACTION As Integer = 3
    Public Const SQL_SET_DEFAULT As Integer = 4

    '======================================================================
    '   SQLBindParameter Constants
    '======================================================================

    Public Const SQL_PARAM_TYPE_UNKNOWN As Integer = 0
    ''' <summary>
    ''' fParamType values for SQLBindParameter, and COLUMN_TYPE values in the SQLProcedureColumns
    ''' result. For OUTPUT and INPUT_OUTPUT parameters, the bound buffer and indicator receive
    ''' values after execution, so they must stay allocated until then.
    ''' </summary>
    Public Const SQL_PARAM_INPUT As Integer = 1
    Public Const SQL_PARAM_INPUT_OUTPUT As Integer = 2
    Public Const SQL_RESULT_COL As Integer = 3
    Public Const SQL_PARAM_OUTPUT As Integer = 4
    Public Const SQL_PARAM_RC As Integer = 5


    '================================
    '            SQL Statitics
    '===================================================
    Public Const SQL_INDEX_UNIQUE As Integer = 0
    ''' <summary>
    ''' fUnique for SQLStatistics: SQL_INDEX_UNIQUE (0) lists only unique indexes and SQL_INDEX_ALL
    ''' (1) lists all of them.
    ''' </summary>
    Public Const SQL_INDEX_ALL As Integer = 1

    ''' <summary>
    ''' fAccuracy for SQLStatistics: SQL_ENSURE (1) makes the driver produce the cardinality and
    ''' page figures, while SQL_QUICK (0) returns them only if they are readily available.
    ''' </summary>
    Public Const SQL_ENSURE As Integer = 1
    Public Const SQL_QUICK As Integer = 0

    ''' <summary>
    ''' Values in the TYPE column of the SQLStatistics result. A row with SQL_TABLE_STAT (0)
    ''' describes the table itself, not an index, so its index columns are null.
    ''' </summary>
    Public Const SQL_TABLE_STAT As Integer = 0
    Public Const SQL_INDEX_CLUSTERED As Integer = 1
    Public Const SQL_INDEX_HASHED As Integer = 2
    Public Const SQL_INDEX_OTHER As Integer = 3

    '=================================================
    '        Procedure Constants
    '===================================================

    Public Const SQL_PT_UNKNOWN As Integer = 0
    ''' <summary>
    ''' Values in the PROCEDURE_TYPE column of the SQLProcedures result, telling whether a routine
    ''' returns a value.
    ''' </summary>
    Public Const SQL_PT_PROCEDURE As Integer = 1
    Public Const SQL_PT_FUNCTION As Integer = 2

    ''' <summary>
    ''' Values for the PSEUDO_COLUMN column of the SQLSpecialColumns result.
    ''' </summary>
    Public Const SQL_PC_UNKNOWN As Integer = 0
    Public Const SQL_PC_NON_PSEUDO As Integer = 1
    Public Const SQL_PC_PSEUDO As Integer = 2


    '===========================================================================
    '                   SQLSetPos and SQLBulkOperations Constants
    '============================================================================
    Public Const SQL_ENTIRE_ROWSET As Integer = 0

    ''' <summary>
    ''' fOption values for SQLSetPos, which acts on the row irow of the current rowset, or on the
    ''' whole rowset when irow is SQL_ENTIRE_ROWSET (0).
    ''' </summary>
    Public Const SQL_POSITION As Integer = 0
    Public Const SQL_REFRESH As Integer = 1
    Public Const SQL_UPDATE As Integer = 2
    Public Const SQL_DELETE As Integer = 3
    Public Const SQL_ADD As Integer = 4

    ''' <summary>
    ''' fLock values for SQLSetPos; the SQL_LCK_* mask bits above report which of these a driver
    ''' supports.
    ''' </summary>
    Public Const SQL_LOCK_NO_CHANGE As Integer = 0
    Public Const SQL_LOCK_EXCLUSIVE As Integer = 1
    Public Const SQL_LOCK_UNLOCK As Integer = 2

    '=======================================================================
    '             Odd Values
    '=========================================
    ' These values don't appear to be defined in the ODBC C++ header files supplied on this CDROM
    Public Const SQL_DATABASE_NAME As Integer = 16 'SQLGetDatabase

    '********* OLD DEFITIONS

    Public Const SQL_FD_FETCH_PREV As Integer = SQL_FD_FETCH_PRIOR
    ''' <summary>
    ''' Alternative names for constants above: each one evaluates to the same number as its target,
    ''' so SQL_FETCH_PREV is 4 and SQL_CR_PRESERVE is 2, and the two spellings compare equal.
    ''' </summary>
    Public Const SQL_FETCH_PREV As Integer = SQL_FETCH_PRIOR
    Public Const SQL_SCCO_OPT_TIMESTAMP As Integer = SQL_SCCO_OPT_ROWVER
    Public Const SQL_CC_DELETE As Integer = SQL_CB_DELETE
    Public Const SQL_CR_DELETE As Integer = SQL_CC_DELETE
    Public Const SQL_CC_CLOSE = SQL_CB_CLOSE
    Public Const SQL_CR_CLOSE As Integer = SQL_CC_CLOSE
    Public Const SQL_CC_PRESERVE As Integer = SQL_CB_PRESERVE
    Public Const SQL_CR_PRESERVE As Integer = SQL_CC_PRESERVE
    Public Const SQL_FETCH_RESUME = 7
    ''' <summary>
    ''' crowKeyset values for SQLSetScrollOptions: 0 is forward-only, -1 keyset-driven, -2 dynamic
    ''' and -3 static. A positive number is instead a keyset size in rows.
    ''' </summary>
    Public Const SQL_SCROLL_FORWARD_ONLY As Integer = 0
    Public Const SQL_SCROLL_KEYSET_DRIVEN As Integer = (-1)
    Public Const SQL_SCROLL_DYNAMIC As Integer = (-2)
    Public Const SQL_SCROLL_STATIC As Integer = (-3)
    ''' <summary>
    ''' Twips per millimetre: 1440 twips per inch divided by 25.4 mm is about 56.69, rounded here to
    ''' 56.7, so a 10 mm width comes to 567 twips.
    ''' </summary>
    Public Const TwipsPerMM As Double = 56.7

    'SQLGetInfo information types
    Public Const SQL_INFO_FIRST As Integer = 0
    ''' <summary>
    ''' SQLGetInfo types 0 to 47, plus 72 and 10021. SQL_DATABASE_NAME (16), declared above, fills
    ''' the gap between 15 and 17. Some types, such as SQL_ACTIVE_CONNECTIONS, return a 16-bit value
    ''' that fills only the low two bytes of the Integer passed to SQLGetInfoL, so that Integer
    ''' should start at 0.
    ''' </summary>
    Public Const SQL_ACTIVE_CONNECTIONS As Integer = 0
    Public Const SQL_ACTIVE_STATEMENTS As Integer = 1
    Public Const SQL_DATA_SOURCE_NAME As Integer = 2
    Public Const SQL_DRIVER_HDBC As Integer = 3
    Public Const SQL_DRIVER_HENV As Integer = 4
    Public Const SQL_DRIVER_HSTMT As Integer = 5
    Public Const SQL_DRIVER_NAME As Integer = 6
    Public Const SQL_DRIVER_VER As Integer = 7
    Public Const SQL_FETCH_DIRECTION As Integer = 8
    Public Const SQL_ODBC_API_CONFORMANCE As Integer = 9
    Public Const SQL_ODBC_VER As Integer = 10
    Public Const SQL_ROW_UPDATES As Integer = 11
    Public Const SQL_ODBC_SAG_CLI_CONFORMANCE As Integer = 12
    Public Const SQL_SERVER_NAME As Integer = 13
    Public Const SQL_SEARCH_PATTERN_ESCAPE As Integer = 14
    Public Const SQL_ODBC_SQL_CONFORMANCE As Integer = 15
    Public Const SQL_DBMS_NAME As Integer = 17
    Public Const SQL_DBMS_VER As Integer = 18
    Public Const SQL_ACCESSIBLE_TABLES As Integer = 19
    Public Const SQL_ACCESSIBLE_PROCEDURES As Integer = 20
    Public Const SQL_PROCEDURES As Integer = 21
    Public Const SQL_CONCAT_NULL_BEHAVIOR As Integer = 22
    Public Const SQL_CURSOR_COMMIT_BEHAVIOR As Integer = 23
    Public Const SQL_CURSOR_ROLLBACK_BEHAVIOR As Integer = 24
    Public Const SQL_DATA_SOURCE_READ_ONLY As Integer = 25
    Public Const SQL_DEFAULT_TXN_ISOLATION As Integer = 26
    Public Const SQL_EXPRESSIONS_IN_ORDERBY As Integer = 27
    Public Const SQL_IDENTIFIER_CASE As Integer = 28
    Public Const SQL_IDENTIFIER_QUOTE_CHAR As Integer = 29
    Public Const SQL_MAX_COLUMN_NAME_LEN As Integer = 30
    Public Const SQL_MAX_CURSOR_NAME_LEN As Integer = 31
    Public Const SQL_MAX_OWNER_NAME_LEN As Integer = 32
    Public Const SQL_MAX_PROCEDURE_NAME_LEN As Integer = 33
    Public Const SQL_MAX_QUALIFIER_NAME_LEN As Integer = 34
    Public Const SQL_MAX_TABLE_NAME_LEN As Integer = 35
    Public Const SQL_MULT_RESULT_SETS As Integer = 36
    Public Const SQL_MULTIPLE_ACTIVE_TXN As Integer = 37
    Public Const SQL_OUTER_JOINS As Integer = 38
    Public Const SQL_OWNER_TERM As Integer = 39
    Public Const SQL_PROCEDURE_TERM As Integer = 40
    Public Const SQL_QUALIFIER_NAME_SEPARATOR As Integer = 41
    Public Const SQL_QUALIFIER_TERM As Integer = 42
    Public Const SQL_SCROLL_CONCURRENCY As Integer = 43
    Public Const SQL_SCROLL_OPTIONS As Integer = 44
    Public Const SQL_TABLE_TERM As Integer = 45
    Public Const SQL_TXN_CAPABLE As Integer = 46
    Public Const SQL_USER_NAME As Integer = 47
    Public Const SQL_TXN_ISOLATION_OPTION As Integer = 72
    ''' <summary>
    ''' SQL_ASYNC_MODE reports whether asynchronous execution works per connection or per statement;
    ''' the answer is read through SQLGetInfoL.
    ''' </summary>
    Public Const SQL_ASYNC_MODE As Integer = 10021

    ''' <summary>
    ''' Both write the new statement handle into the ByRef IntPtr, which is usable only when the
    ''' call returns SQL_SUCCESS or SQL_SUCCESS_WITH_INFO. In SQLAllocHandle, htype picks what to
    ''' create and the second argument is the parent: SQL_NULL_HANDLE for an environment, the
    ''' environment for a connection, the connection for a statement.
    ''' </summary>
    Public Declare Function SQLAllocStmt Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByRef phstmt As IntPtr) As Short
    Public Declare Function SQLAllocHandle Lib "odbc32.dll" (ByVal htype As Short, ByVal hdbc As IntPtr, ByRef phstmt As IntPtr) As Short
    ''' <summary>
    ''' Prepares text once so SQLExecute can run it repeatedly with different bound parameter
    ''' values. The Declare has no Unicode or Auto modifier, so the String is marshalled as an ANSI
    ''' character pointer, and cbSqlStr is a byte count or SQL_NTS.
    ''' </summary>
    Public Declare Function SQLPrepare Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szSqlStr As String, ByVal cbSqlStr As Integer) As Short
    ''' <summary>
    ''' Same entry point with the text supplied in unmanaged memory: cbSqlStr counts bytes or is
    ''' SQL_NTS, and the pointer must stay valid until the call returns.
    ''' </summary>
    Public Declare Function SQLPrepareP Lib "odbc32.dll" Alias "SQLPrepare" (ByVal hstmt As IntPtr, ByVal hValPtr As IntPtr, ByVal cbSqlStr As Integer) As Short ' szSqlStr as binary string input
    ''' <summary>
    ''' The wide-character entry point: cbSqlStr counts characters, not bytes, so 20 characters
    ''' occupying 40 bytes are passed as 20, or as SQL_NTS.
    ''' </summary>
    Public Declare Function SQLPrepareWP Lib "odbc32.dll" Alias "SQLPrepareW" (ByVal hstmt As IntPtr, ByVal hValPtr As IntPtr, ByVal cbSqlStr As Integer) As Short ' szSqlStr as wide string input
    ''' <summary>
    ''' Runs the most recently prepared statement with the current parameter bindings. The bound
    ''' buffers are read at this moment, so their values must be in place first. The call returns
    ''' SQL_NEED_DATA when a parameter was bound as data-at-exec.
    ''' </summary>
    Public Declare Function SQLExecute Lib "odbc32.dll" (ByVal hstmt As IntPtr) As Short
    ''' <summary>
    ''' Allocates a connection handle under an existing environment; SQLAllocEnv below has to run
    ''' first to supply henv.
    ''' </summary>
    Public Declare Function SQLAllocConnect Lib "odbc32.dll" (ByVal henv As IntPtr, ByRef phdbc As IntPtr) As Short
    Public Declare Function SQLAllocEnv Lib "odbc32.dll" (ByRef phenv As IntPtr) As Short
    ''' <summary>
    ''' Binds result column icol (numbered from 1) to unmanaged memory: each SQLFetch writes the
    ''' value at rgbValue and its length, or SQL_NULL_DATA, at pcbValue. The driver keeps both
    ''' addresses after this call returns, so the memory must be unmanaged or pinned and must
    ''' outlive the binding, until SQLFreeStmt with SQL_UNBIND or SQL_DROP. cbValueMax here is a
    ''' 32-bit Integer.
    ''' </summary>
    Public Declare Function SQLBindColP Lib "odbc32.dll" Alias "SQLBindCol" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Integer, ByVal pcbValue As IntPtr) As Short
    ''' <summary>
    ''' Same binding with a 64-bit buffer length, matching the pointer-sized length type of 64-bit
    ''' ODBC. In that case the indicator at pcbValue is also 8 bytes wide and needs 8 bytes of
    ''' storage.
    ''' </summary>
    Public Declare Function SQLBindColP64 Lib "odbc32.dll" Alias "SQLBindCol" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Int64, ByVal pcbValue As IntPtr) As Short
    ''' <summary>
    ''' Stops a statement that is running asynchronously, or abandons a data-at-exec sequence of
    ''' SQLParamData and SQLPutData before all values are sent.
    ''' </summary>
    Public Declare Function SQLCancel Lib "odbc32.dll" (ByVal hstmt As IntPtr) As Short
    ''' <summary>
    ''' Describes result column icol (from 1) after SQLPrepare or SQLExecDirect. The name goes into
    ''' the caller's unmanaged buffer of cbColNameMax bytes, terminator included, so a 6-character
    ''' name needs at least 7. pcbColName returns the full name length; a value at or above the
    ''' buffer size means the name was cut off. Type, column size (pointer-sized, hence IntPtr),
    ''' decimal digits and nullability fill the remaining ByRef arguments.
    ''' </summary>
    Public Declare Function SQLDescribeColP Lib "odbc32.dll" Alias "SQLDescribeCol" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal szColNamePtr As IntPtr, ByVal cbColNameMax As Short, ByRef pcbColName As Short, ByRef pfSqlType As Short, ByRef pcbColDef As IntPtr, ByRef pibScale As Short, ByRef pfNullable As Short) As Short
    ''' <summary>
    ''' Wide form: cbColNameMax and pcbColName count characters, so a 7-character buffer needs 14
    ''' bytes of memory.
    ''' </summary>
    Public Declare Function SQLDescribeColWP Lib "odbc32.dll" Alias "SQLDescribeColW" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal szColNamePtr As IntPtr, ByVal cbColNameMax As Short, ByRef pcbColName As Short, ByRef pfSqlType As Short, ByRef pcbColDef As IntPtr, ByRef pibScale As Short, ByRef pfNullable As Short) As Short ' Wide character.
    ''' <summary>
    ''' Reads one attribute of result column ColumnNumber, chosen by FieldIdentifier from the
    ''' SQL_COLUMN_* list. Text goes into CharacterAttributePtr, up to BufferLength bytes, with its
    ''' length through StringLengthPtr; numbers come back through NumericAttributePtr.
    ''' </summary>
    Public Declare Function SQLColAttribute Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal ColumnNumber As Short, ByVal FieldIdentifier As Short, ByVal CharacterAttributePtr As IntPtr, ByVal BufferLength As Short, ByRef StringLengthPtr As IntPtr, ByRef NumericAttributePtr As IntPtr) As Short
    ''' <summary>
    ''' Closes the connection. It has to come before SQLFreeConnect, and it fails while a
    ''' manual-commit transaction is still open, until that transaction is committed or rolled back.
    ''' </summary>
    Public Declare Function SQLDisconnect Lib "odbc32.dll" (ByVal hdbc As IntPtr) As Short
    ''' <summary>
    ''' Prepares and executes in one step, suited to statements run once. The text is ANSI in
    ''' unmanaged memory, with a byte count or SQL_NTS. It returns SQL_NEED_DATA in the same way as
    ''' SQLExecute.
    ''' </summary>
    Public Declare Function SQLExecDirectP Lib "odbc32.dll" Alias "SQLExecDirect" (ByVal hstmt As IntPtr, ByVal szSqlPtr As IntPtr, ByVal cbSqlStr As Integer) As Short
    ''' <summary>
    ''' Wide form: cbSqlStr counts characters or is SQL_NTS.
    ''' </summary>
    Public Declare Function SQLExecDirectWP Lib "odbc32.dll" Alias "SQLExecDirectW" (ByVal hstmt As IntPtr, ByVal szSqlPtr As IntPtr, ByVal cbSqlStr As Integer) As Short ' Wide character input:
    ''' <summary>
    ''' Moves to the next row and fills every bound column. Columns not bound can then be read with
    ''' SQLGetData. After the last row it returns SQL_NO_DATA_FOUND.
    ''' </summary>
    Public Declare Function SQLFetch Lib "odbc32.dll" (ByVal hstmt As IntPtr) As Short
    ''' <summary>
    ''' Frees a connection handle after SQLDisconnect; SQLFreeEnv frees the environment last, once
    ''' all its connections are gone.
    ''' </summary>
    Public Declare Function SQLFreeConnect Lib "odbc32.dll" (ByVal hdbc As IntPtr) As Short
    Public Declare Function SQLFreeEnv Lib "odbc32.dll" (ByVal henv As IntPtr) As Short
    ''' <summary>
    ''' This comes from the installer library, not odbc32, and returns a Boolean-style Short,
    ''' non-zero on success, unlike the SQL_* codes. lpszAttributes holds keyword=value pairs, each
    ''' ended by a null character, with an extra null at the end, for example "DSN=x" &amp; Chr(0)
    ''' &amp; "DATABASE=y" &amp; Chr(0) &amp; Chr(0). An hwnd of 0 keeps the driver from showing its
    ''' setup dialog.
    ''' </summary>
    Public Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwnd As Integer, ByVal fRequest As Short, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Short
    ''' <summary>
    ''' Opens the data source administration dialog, owned by the window hwnd.
    ''' </summary>
    Public Declare Function SQLManageDataSources Lib "ODBCCP32.DLL" (ByVal hwnd As Integer) As Short
    ''' <summary>
    ''' A count of 0 means the statement produced no result set, as with UPDATE or INSERT, so there
    ''' is nothing to fetch.
    ''' </summary>
    Public Declare Function SQLNumResultCols Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByRef pccol As Short) As Short
    ''' <summary>
    ''' Rows affected by the last UPDATE, INSERT or DELETE, written as a pointer-sized value; -1
    ''' means the count is not available, which is common after a SELECT.
    ''' </summary>
    Public Declare Function SQLRowCount Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByRef pcrow As IntPtr) As Short
    ''' <summary>
    ''' Names the statement's cursor so that another statement can refer to it in UPDATE or DELETE
    ''' ... WHERE CURRENT OF.
    ''' </summary>
    Public Declare Function SQLSetCursorName Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCursor As String, ByVal cbCursor As Short) As Short
    ''' <summary>
    ''' These declarations all call SQLTables and differ only in which of the four search arguments
    ''' are String and which are Integer or IntPtr. A String goes as an ANSI search pattern. An
    ''' Integer or IntPtr slot lets the caller pass 0, with a length of 0, in place of that
    ''' argument. Pick the form whose shape matches which arguments are supplied; a table-type list
    ''' looks like "'TABLE','VIEW'".
    ''' </summary>
    Public Declare Function SQLTablesT Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As Integer, ByVal cbTblName As Short, ByVal szTblType As String, ByVal cbTblType As Short) As Short
    Public Declare Function SQLTables Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szTblQualifier As String, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal szTblType As String, ByVal cbTblType As Short) As Short

    Public Declare Function SQLTablesD Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal szTblType As String, ByVal cbTblType As Short) As Short
    Public Declare Function SQLTables2 Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As String, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As Integer, ByVal cbTblName As Short, ByVal szTblType As Integer, ByVal cbTblType As Short) As Short
    Public Declare Function SQLTablesN Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As Integer, ByVal cbTblName As Short, ByVal szTblType As Integer, ByVal cbTblType As Short) As Short
    Public Declare Function SQLTablesTS Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As Integer, ByVal cbTblName As Short, ByVal szTblType As String, ByVal cbTblType As Short) As Short
    Public Declare Function SQLTablesTS2 Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As Integer, ByVal cbTblName As Short, ByVal szTblType As Integer, ByVal cbTblType As Short) As Short
    ''' <summary>
    ''' All four search arguments here are unmanaged pointers, so text can be passed as ANSI memory
    ''' and an argument can be left out with IntPtr.Zero.
    ''' </summary>
    Public Declare Function SQLTablesP Lib "odbc32.dll" Alias "SQLTables" (ByVal hstmt As IntPtr, ByVal szTblQualifier As IntPtr, ByVal cbTblQualifier As Short, ByVal szTblOwner As IntPtr, ByVal cbTblOwner As Short, ByVal szTblName As IntPtr, ByVal cbTblName As Short, ByVal szTblType As IntPtr, ByVal cbTblType As Short) As Short
    ''' <summary>
    ''' Returns one row per matching column, ordered by catalog, schema, table and ordinal position.
    ''' In the three shapes declared, the column-name argument is an Integer, so a call with 0 there
    ''' asks for every column of the table.
    ''' </summary>
    Public Declare Function SQLColumnsDCT Lib "odbc32.dll" Alias "SQLColumns" (ByVal hstmt As IntPtr, ByVal szCatQualifier As String, ByVal cbCatQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal szColumns As Integer, ByVal cbColumns As Short) As Short
    Public Declare Function SQLColumnsCT Lib "odbc32.dll" Alias "SQLColumns" (ByVal hstmt As IntPtr, ByVal szCatQualifier As Integer, ByVal cbCatQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal szColumns As Integer, ByVal cbColumns As Short) As Short
    Public Declare Function SQLColumnsT Lib "odbc32.dll" Alias "SQLColumns" (ByVal hstmt As IntPtr, ByVal szCatQualifier As Integer, ByVal cbCatQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal szColumns As Integer, ByVal cbColumns As Short) As Short
    ''' <summary>
    ''' Returns one row per privilege granted on each matching table; the shapes differ in which
    ''' arguments are text.
    ''' </summary>
    Public Declare Function SQLTablePrivileges Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal szCatQualifier As IntPtr, ByVal cbCatQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short) As Short
    Public Declare Function SQLTablePrivilegesT Lib "odbc32.dll" Alias "SQLTablePrivileges" (ByVal hstmt As IntPtr, ByVal szCatQualifier As Integer, ByVal cbCatQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short) As Short
    ''' <summary>
    ''' After the handle, the first three argument pairs name the primary-key table (catalog,
    ''' schema, name) and the last three the foreign-key table. Filling only the primary-key table
    ''' returns foreign keys elsewhere that reference it; filling only the foreign-key table returns
    ''' the keys that table references. SQLForeignKeysP1 and P2 take the primary-key table as
    ''' Strings, F1 and F2 the foreign-key table.
    ''' </summary>
    Public Declare Function SQLForeignKeysP1 Lib "odbc32.dll" Alias "SQLForeignKeys" (ByVal hstmt As IntPtr, ByVal PTQual As Integer, ByVal p2 As Short, ByVal PTOwnr As String, ByVal p4 As Short, ByVal PTName As String, ByVal p6 As Short, ByVal FTQual As Integer, ByVal FTQf As Short, ByVal FTOwnr As Integer, ByVal p10 As Short, ByVal FTName As Integer, ByVal p12 As Short) As Short
    Public Declare Function SQLForeignKeysP2 Lib "odbc32.dll" Alias "SQLForeignKeys" (ByVal hstmt As IntPtr, ByVal PTQual As Integer, ByVal p2 As Short, ByVal PTOwnr As Integer, ByVal p4 As Short, ByVal PTName As String, ByVal p6 As Short, ByVal FTQual As Integer, ByVal FTQf As Short, ByVal FTOwnr As Integer, ByVal p10 As Short, ByVal FTName As Integer, ByVal p12 As Short) As Short
    Public Declare Function SQLForeignKeysF1 Lib "odbc32.dll" Alias "SQLForeignKeys" (ByVal hstmt As IntPtr, ByVal PTQual As Integer, ByVal p2 As Short, ByVal PTOwnr As Integer, ByVal p4 As Short, ByVal PTName As Integer, ByVal p6 As Short, ByVal FTQual As Integer, ByVal FTQf As Short, ByVal FTOwnr As String, ByVal p10 As Short, ByVal FTName As String, ByVal p12 As Short) As Short
    Public Declare Function SQLForeignKeysF2 Lib "odbc32.dll" Alias "SQLForeignKeys" (ByVal hstmt As IntPtr, ByVal PTQual As Integer, ByVal p2 As Short, ByVal PTOwnr As Integer, ByVal p4 As Short, ByVal PTName As Integer, ByVal p6 As Short, ByVal FTQual As Integer, ByVal FTQf As Short, ByVal FTOwnr As Integer, ByVal p10 As Short, ByVal FTName As String, ByVal p12 As Short) As Short

    ''' <summary>
    ''' With a connection handle it ends that connection's transaction by SQL_COMMIT or
    ''' SQL_ROLLBACK. With SQL_NULL_HDBC and an environment handle it ends the transactions of every
    ''' connection in that environment. It matters only while autocommit is off.
    ''' </summary>
    Public Declare Function SQLTransact Lib "odbc32.dll" (ByVal henv As IntPtr, ByVal hdbc As IntPtr, ByVal fType As Short) As Short

    ''' <summary>
    ''' Binds parameter marker ipar, numbered from 1 in the order the ? marks appear, to unmanaged
    ''' memory. The value at rgbValue and the indicator at pcbValue are read when the statement
    ''' executes, not when this is called, so both must stay valid and unmoved until then and until
    ''' SQL_RESET_PARAMS or SQL_DROP. fCType describes the buffer, fSqlType the target column,
    ''' cbColDef its size and ibScale its decimal digits.
    ''' </summary>
    Public Declare Function SQLBindParameterP Lib "odbc32.dll" Alias "SQLBindParameter" (ByVal hstmt As IntPtr, ByVal ipar As Short, ByVal fParamType As Short, ByVal fCType As Short, ByVal fSqlType As Short, ByVal cbColDef As Integer, ByVal ibScale As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Integer, ByVal pcbValue As IntPtr) As Short
    ''' <summary>
    ''' Same binding with the column size and buffer length as pointer-sized IntPtr values, which
    ''' follow the width of the running process.
    ''' </summary>
    Public Declare Function SQLBindParameterIP Lib "odbc32.dll" Alias "SQLBindParameter" (ByVal hstmt As IntPtr, ByVal ipar As Short, ByVal fParamType As Short, ByVal fCType As Short, ByVal fSqlType As Short, ByVal cbColDef As IntPtr, ByVal ibScale As Short, ByVal rgbValuePtr As IntPtr, ByVal cbValueMax As IntPtr, ByVal pcbValue As IntPtr) As Short
    ''' <summary>
    ''' Same binding with 64-bit column size and buffer length, for 64-bit processes, where the
    ''' indicator at pcbValue is 8 bytes wide.
    ''' </summary>
    Public Declare Function SQLBindParameterP64 Lib "odbc32.dll" Alias "SQLBindParameter" (ByVal hstmt As IntPtr, ByVal ipar As Short, ByVal fParamType As Short, ByVal fCType As Short, ByVal fSqlType As Short, ByVal cbColDef As Int64, ByVal ibScale As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Int64, ByVal pcbValue As IntPtr) As Short
    Public Declare Function SQLBindParameterIP64 Lib "odbc32.dll" Alias "SQLBindParameter" (ByVal hstmt As IntPtr, ByVal ipar As Short, ByVal fParamType As Short, ByVal fCType As Short, ByVal fSqlType As Short, ByVal cbColDef As Int64, ByVal ibScale As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Int64, ByVal pcbValue As IntPtr) As Short

    ''' <summary>
    ''' Connects with a full connection string instead of a data source name alone. cbCSIn may be
    ''' SQL_NTS. szCSOut must be a String pre-sized to cbCSMax and receives the completed string;
    ''' cbCSOut returns its full length, and a value at or above cbCSMax means it was cut off.
    ''' </summary>
    Public Declare Function SQLDriverConnect Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal hwnd As Integer, ByVal szCSIn As String, ByVal cbCSIn As Short, ByVal szCSOut As String, ByVal cbCSMax As Short, ByRef cbCSOut As Short, ByVal fDrvrComp As Short) As Short
    ''' <summary>
    ''' The String form reads a text connection attribute into a pre-sized String; the Integer form
    ''' below reads a numeric one, such as SQL_AUTOCOMMIT, into an Integer.
    ''' </summary>
    Public Declare Function SQLGetConnectAttr Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fOption As Short, ByVal pvParam As String, ByVal cbInfoMax As Integer, ByRef cbInfoOut As Integer) As Short
    Public Declare Function SQLGetConnectAttrL Lib "odbc32.dll" Alias "SQLGetConnectAttr" (ByVal hdbc As IntPtr, ByVal fOption As Integer, ByRef pvParam As Integer, ByVal cbInfoMax As Integer, ByRef cbInfoOut As Integer) As Short

    ''' <summary>
    ''' Reports whether the connected driver supports function fFunction. The answer depends on the
    ''' driver, so the call belongs after connecting.
    ''' </summary>
    Public Declare Function SQLGetFunctions Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fFunction As Short, ByRef pfExists As Short) As Short

    ''' <summary>
    ''' Needs a connected handle. For text types, rgbInfoValue is a String pre-sized to cbInfoMax,
    ''' and a cbInfoOut of cbInfoMax or more means the text was cut off. The Integer form below
    ''' takes the numeric and mask types.
    ''' </summary>
    Public Declare Function SQLGetInfo Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal fInfoType As Integer, ByVal rgbInfoValue As String, ByVal cbInfoMax As Integer, ByRef cbInfoOut As Integer) As Short
    Public Declare Function SQLGetInfoL Lib "odbc32.dll" Alias "SQLGetInfo" (ByVal hdbc As IntPtr, ByVal fInfoType As Integer, ByRef rgbInfoValue As Integer, ByVal cbInfoMax As Integer, ByRef cbInfoOut As Integer) As Short

    ''' <summary>
    ''' Reads one diagnostic field. recno 0 addresses the header, such as the number of records, and
    ''' 1 upward the individual records. The Integer form takes numeric fields and the String form
    ''' text fields in a pre-sized String.
    ''' </summary>
    Public Declare Function SQLGetDiagFieldI Lib "odbc32.dll" Alias "SQLGetDiagField" (ByVal HandleType As Short, ByVal handle As IntPtr, ByVal recno As Short, ByVal diagid As Short, ByRef DiagInfo As Integer, ByVal DiagInfoLen As Integer, ByRef DiagInfoReturnedLen As Integer) As Short
    Public Declare Function SQLGetDiagFieldS Lib "odbc32.dll" Alias "SQLGetDiagField" (ByVal HandleType As Short, ByVal handle As IntPtr, ByVal recno As Short, ByVal diagid As Short, ByVal DiagInfo As String, ByVal DiagInfoLen As Integer, ByRef DiagInfoReturnedLen As Integer) As Short

    ''' <summary>
    ''' Produces a result set describing the data types the source supports; SQL_ALL_TYPES (0) lists
    ''' them all. It is fetched like any query, and the cursor has to be closed with SQL_CLOSE
    ''' before the handle runs another statement.
    ''' </summary>
    Public Declare Function SQLGetTypeInfo Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fSqlType As Short) As Short
    ''' <summary>
    ''' After SQLExecute or SQLExecDirect returns SQL_NEED_DATA, this returns SQL_NEED_DATA again,
    ''' with prgbValue set to the rgbValue given to SQLBindParameter for the next data-at-exec
    ''' parameter. Its value is then sent with one or more SQLPutData calls before SQLParamData is
    ''' called again. Once every value is sent it returns the statement's own result. The two
    ''' declarations are identical.
    ''' </summary>
    Public Declare Function SQLParamData Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByRef prgbValue As IntPtr) As Short
    Public Declare Function SQLParamDataP Lib "odbc32.dll" Alias "SQLParamData" (ByVal hstmt As IntPtr, ByRef prgbValue As IntPtr) As Short
    ''' <summary>
    ''' Pass one element of a Byte array ByRef so the driver reads cbValue bytes starting there:
    ''' sending 10000 bytes in 4096-byte pieces takes three calls, passing arr(0), arr(4096) and
    ''' arr(8192) with 4096, 4096 and 1808. A cbValue of SQL_NULL_DATA sends a null.
    ''' </summary>
    Public Declare Function SQLPutData Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByRef rgbValue As Byte, ByVal cbValue As IntPtr) As Short
    ''' <summary>
    ''' Same call with the data in unmanaged memory at rgbValuePtr.
    ''' </summary>
    Public Declare Function SQLPutDataP Lib "odbc32.dll" Alias "SQLPutData" (ByVal hstmt As IntPtr, ByVal rgbValuePtr As IntPtr, ByVal cbValue As IntPtr) As Short
    ''' <summary>
    ''' Returns table statistics and index columns for one table. The table name here is an exact
    ''' name, not a pattern, and the first row may be the SQL_TABLE_STAT row.
    ''' </summary>
    Public Declare Function SQLStatisticsCT Lib "odbc32.dll" Alias "SQLStatistics" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal fUnique As Short, ByVal fAccuracy As Short) As Short
    Public Declare Function SQLStatisticsT Lib "odbc32.dll" Alias "SQLStatistics" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal fUnique As Short, ByVal fAccuracy As Short) As Short
    ''' <summary>
    ''' Lists installed drivers: call first with SQL_FETCH_FIRST, then with SQL_FETCH_NEXT, until
    ''' SQL_NO_DATA_FOUND. Both output Strings must be pre-sized to their Max arguments. The
    ''' attribute text comes as keyword=value pairs separated by nulls.
    ''' </summary>
    Public Declare Function SQLDrivers Lib "odbc32.dll" (ByVal henv As IntPtr, ByVal fDirection As Short, ByVal szDriverDesc As String, ByVal cbDriverDescMax As Short, ByRef pcbDriverDesc As Short, ByVal szDriverAttr As String, ByVal cbDrvrAttrMax As Short, ByRef pcbDrvrAttr As Short) As Short
    ''' <summary>
    ''' Lists data sources with the same FIRST/NEXT loop; the name buffer needs SQL_MAX_DSN_LENGTH +
    ''' 1 = 33 characters. The IntPtr form below writes into unmanaged buffers instead.
    ''' </summary>
    Public Declare Function SQLDataSources Lib "odbc32.dll" (ByVal henv As IntPtr, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
    Public Declare Function SQLDataSourcesP Lib "odbc32.dll" Alias "SQLDataSources" (ByVal henv As IntPtr, ByVal fDirection As Short, ByVal szDSN As IntPtr, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As IntPtr, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short

    ''' <summary>
    ''' After SQLPrepare, reports the SQL type, size, decimal digits and nullability the driver
    ''' expects for marker ipar, which can feed fSqlType and cbColDef of SQLBindParameter. Support
    ''' can be checked first with SQLGetFunctions and SQL_API_SQLDESCRIBEPARAM.
    ''' </summary>
    Public Declare Function SQLDescribeParam Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal ipar As Short, ByRef pfSqlType As Short, ByRef pcbColDef As IntPtr, ByRef pibScale As Short, ByRef pfNullable As Short) As Short
    ''' <summary>
    ''' Fetches a rowset of SQL_ROWSET_SIZE rows in the direction fFetchType, using irow for
    ''' ABSOLUTE, RELATIVE and BOOKMARK. pcrow receives the number of rows fetched, and rgfRowStatus
    ''' is the first element of a Short array with one slot per rowset row. Bound buffers then need
    ''' one element per row.
    ''' </summary>
    Public Declare Function SQLExtendedFetch Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fFetchType As Short, ByVal irow As Integer, ByRef pcrow As Integer, ByRef rgfRowStatus As Short) As Short
    Public Declare Function SQLForeignKeys Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal PTQual As Integer, ByVal p2 As Short, ByVal PTOwnr As Integer, ByVal p4 As Short, ByVal PTName As Integer, ByVal p6 As Short, ByVal FTQual As Integer, ByVal FTQf As Short, ByVal FTOwnr As Integer, ByVal p10 As Short, ByVal FTName As Integer, ByVal p12 As Short) As Short
    ''' <summary>
    ''' Moves to the next result set of a batch or procedure call and returns SQL_NO_DATA_FOUND when
    ''' none is left; loop until then, reading each set in turn.
    ''' </summary>
    Public Declare Function SQLMoreResults Lib "odbc32.dll" (ByVal hstmt As IntPtr) As Short
    ''' <summary>
    ''' Returns the statement text the driver would send, with escape clauses translated, into a
    ''' String pre-sized to cbSqlStrMax; pcbSqlStr gives its full length.
    ''' </summary>
    Public Declare Function SQLNativeSql Lib "odbc32.dll" (ByVal hdbc As IntPtr, ByVal szSqlStrIn As String, ByVal cbSqlStrIn As Integer, ByVal szSqlStr As String, ByVal cbSqlStrMax As Integer, ByRef pcbSqlStr As Integer) As Short
    ''' <summary>
    ''' Counts the ? markers in the prepared statement, which gives how many SQLBindParameter calls
    ''' it needs.
    ''' </summary>
    Public Declare Function SQLNumParams Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByRef pcpar As Short) As Short
    ''' <summary>
    ''' Sets crow sets of parameter values to be used by one execution; pirow receives the number of
    ''' the set being processed.
    ''' </summary>
    Public Declare Function SQLParamOptions Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal crow As Short, ByRef pirow As Integer) As Short

    ''' <summary>
    ''' Returns the primary-key columns of one table, one row per column, with KEY_SEQ giving each
    ''' column's position in the key.
    ''' </summary>
    Public Declare Function SQLPrimaryKeysDCT Lib "odbc32.dll" Alias "SQLPrimaryKeys" (ByVal hstmt As IntPtr, ByVal szTblQualifier As String, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short) As Short
    Public Declare Function SQLPrimaryKeysCT Lib "odbc32.dll" Alias "SQLPrimaryKeys" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short) As Short
    Public Declare Function SQLPrimaryKeysT Lib "odbc32.dll" Alias "SQLPrimaryKeys" (ByVal hstmt As IntPtr, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short) As Short

    ''' <summary>
    ''' fColType takes SQL_BEST_ROWID or SQL_ROWVER, fScope a SQL_SCOPE_* value, and fNullable
    ''' SQL_NO_NULLS to leave out columns that can be null. The overloads differ only in which name
    ''' arguments are Integer.
    ''' </summary>
    Public Declare Function SQLSpecialColumns Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fColType As Short, ByVal szTblQualifier As String, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal fScope As Short, ByVal fNullable As Short) As Short
    Public Declare Function SQLSpecialColumns1 Lib "odbc32.dll" Alias "SQLSpecialColumns" (ByVal hstmt As IntPtr, ByVal fColType As Short, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As String, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal fScope As Short, ByVal fNullable As Short) As Short
    Public Declare Function SQLSpecialColumns2 Lib "odbc32.dll" Alias "SQLSpecialColumns" (ByVal hstmt As IntPtr, ByVal fColType As Short, ByVal szTblQualifier As Integer, ByVal cbTblQualifier As Short, ByVal szTblOwner As Integer, ByVal cbTblOwner As Short, ByVal szTblName As String, ByVal cbTblName As Short, ByVal fScope As Short, ByVal fNullable As Short) As Short

    ''' <summary>
    ''' Returns one row per parameter or result column of matching procedures; the COLUMN_TYPE
    ''' column uses the SQL_PARAM_* values above.
    ''' </summary>
    Public Declare Function SQLProcedureColumnsDCT Lib "odbc32.dll" Alias "SQLProcedureColumns" (ByVal hstmt As IntPtr, ByVal szProcQualifier As String, ByVal cbProcQualifier As Short, ByVal szProcOwner As String, ByVal cbProcOwner As Short, ByVal szProcName As String, ByVal cbProcName As Short, ByVal szColName As String, ByVal cbColName As Short) As Short
    Public Declare Function SQLProcedureColumnsCT Lib "odbc32.dll" Alias "SQLProcedureColumns" (ByVal hstmt As IntPtr, ByVal szProcQualifier As Integer, ByVal cbProcQualifier As Short, ByVal szProcOwner As String, ByVal cbProcOwner As Short, ByVal szProcName As String, ByVal cbProcName As Short, ByVal szColName As Integer, ByVal cbColName As Short) As Short
    Public Declare Function SQLProcedureColumnsT Lib "odbc32.dll" Alias "SQLProcedureColumns" (ByVal hstmt As IntPtr, ByVal szProcQualifier As Integer, ByVal cbProcQualifier As Short, ByVal szProcOwner As Integer, ByVal cbProcOwner As Short, ByVal szProcName As String, ByVal cbProcName As Short, ByVal szColName As String, ByVal cbColName As Short) As Short

    ''' <summary>
    ''' irow numbers rows within the current rowset from 1, with 0 meaning the whole rowset. It is a
    ''' Short here, so at most 32767 rows can be addressed this way.
    ''' </summary>
    Public Declare Function SQLSetPos Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal irow As Short, ByVal fOption As Short, ByVal fLock As Short) As Short
    ''' <summary>
    ''' crowKeyset takes a SQL_SCROLL_* value or a positive keyset size no smaller than crowRowset,
    ''' the number of rows per rowset; fConcurrency takes a SQL_CONCUR_* value.
    ''' </summary>
    Public Declare Function SQLSetScrollOptions Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fConcurrency As Short, ByVal crowKeyset As Integer, ByVal crowRowset As Short) As Short
    ''' <summary>
    ''' vParam is passed by value as an Integer, so this form suits numeric attributes such as
    ''' SQL_QUERY_TIMEOUT, with vLen SQL_IS_INTEGER or SQL_IS_UINTEGER.
    ''' </summary>
    Public Declare Function SQLSetStmtAttr Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fAttr As Integer, ByVal vParam As Integer, ByVal vLen As Integer) As Short
    ''' <summary>
    ''' ValuePtr receives a pointer-sized value, such as a descriptor handle asked for with
    ''' SQL_ATTR_APP_ROW_DESC.
    ''' </summary>
    Public Declare Function SQLGetStmtAttr Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal Attr As Integer, ByRef ValuePtr As IntPtr, ByVal BufferLen As Integer, ByRef BufferLenPtr As Integer) As Short
    ''' <summary>
    ''' Three shapes of SQLSetConnectAttr: an unmanaged pointer, a String with SQL_NTS as its length
    ''' for text attributes, and a number carried in the IntPtr slot for numeric attributes such as
    ''' SQL_AUTOCOMMIT.
    ''' </summary>
    Public Declare Function SQLSetConnectAttrP Lib "odbc32.dll" Alias "SQLSetConnectAttr" (ByVal hstmt As IntPtr, ByVal fAttr As Integer, ByVal vParamP As IntPtr, ByVal vLen As Integer) As Short
    Public Declare Function SQLSetConnectAttr Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fAttr As Integer, ByVal vParam As String, ByVal vLen As Integer) As Short
    Public Declare Function SQLSetConnectAttrL Lib "odbc32.dll" Alias "SQLSetConnectAttr" (ByVal hstmt As IntPtr, ByVal fAttr As Integer, ByVal vParam As IntPtr, ByVal vLen As Integer) As Short 'used for DB2 style compiles


    ''' <summary>
    ''' Reads column icol of the current row into unmanaged memory, for unbound columns or for long
    ''' data read in pieces. Each call continues where the previous one stopped:
    ''' SQL_SUCCESS_WITH_INFO means more remains, and SQL_NO_DATA_FOUND means nothing does. For
    ''' SQL_C_CHAR each piece ends with a null, so a 256-byte buffer carries 255 characters per
    ''' call.
    ''' </summary>
    Public Declare Function SQLGetDataP Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByVal rgbValue As IntPtr, ByVal cbValueMax As Integer, ByRef pcbValue As Integer) As Short
    ''' <summary>
    ''' These fixed-size forms need fCType to match the variable: SQL_C_SHORT or SQL_C_SSHORT for
    ''' Short, SQL_C_LONG or SQL_C_SLONG for Integer, SQL_C_DOUBLE for Double. The driver writes
    ''' that many bytes and disregards cbValueMax for fixed-size C types. pcbValue must be checked
    ''' for SQL_NULL_DATA before the value is used.
    ''' </summary>
    Public Declare Function SQLGetDataI Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As Short, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    Public Declare Function SQLGetDataL Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As Integer, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    Public Declare Function SQLGetDataD Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As Double, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    ''' <summary>
    ''' The structure forms take SQL_C_TIMESTAMP (11), SQL_C_DATE (9) and SQL_C_TIME (10)
    ''' respectively; the driver fills the fields in declaration order, year first.
    ''' </summary>
    Public Declare Function SQLGetDataTS Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As timestamp_type, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    Public Declare Function SQLGetDataDATE Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As date_type, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    Public Declare Function SQLGetDataTIME Lib "odbc32.dll" Alias "SQLGetData" (ByVal hstmt As IntPtr, ByVal icol As Short, ByVal fCType As Short, ByRef rgbValue As time_type, ByVal cbValueMax As IntPtr, ByRef pcbValue As Integer) As Short
    ''' <summary>
    ''' fOption takes SQL_CLOSE, SQL_DROP, SQL_UNBIND or SQL_RESET_PARAMS. A SQL_CLOSE is needed
    ''' before a handle with an open cursor executes another statement.
    ''' </summary>
    Public Declare Function SQLFreeStmt Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal fOption As Short) As Short

    ''' <summary>
    ''' Here the handle type comes first and the handle second, the reverse of SQLFreeStmt's order.
    ''' </summary>
    Public Declare Function SQLFreeHandle Lib "odbc32.dll" (ByVal fOption As Short, ByVal hstmt As IntPtr) As Short

    ''' <summary>
    ''' The most specific non-null handle among henv, hdbc and hstmt chooses whose messages are
    ''' read. Each call returns the next message and removes it, ending with SQL_NO_DATA_FOUND.
    ''' szSqlState needs 6 characters and szErrorMsg cbErrorMsgMax characters, both as pre-sized
    ''' Strings; pcbErrorMsg gives the full message length.
    ''' </summary>
    Public Declare Function SQLError Lib "odbc32.dll" (ByVal henv As IntPtr, ByVal hdbc As IntPtr, ByVal hstmt As IntPtr, ByVal szSqlState As String, ByRef pfNativeError As Integer, ByVal szErrorMsg As String, ByVal cbErrorMsgMax As Short, ByRef pcbErrorMsg As Short) As Short

    ''' <summary>
    ''' recno starts at 1 and rises until SQL_NO_DATA_FOUND. Reading a record does not remove it, so
    ''' the same recno returns the same record again. The records are replaced by the next call made
    ''' on that handle.
    ''' </summary>
    Public Declare Function SQLGetDiagRec Lib "odbc32.dll" (ByVal htype As Short, ByVal handle As IntPtr, ByVal recno As Short, ByVal szSqlState As String, ByRef pfNativeError As Integer, ByVal szErrorMsg As String, ByVal cbErrorMsgMax As Short, ByRef pcbErrorMsg As Short) As Short

    ''' <summary>
    ''' The handle passed here is a descriptor handle, for example one obtained from SQLGetStmtAttr.
    ''' The Integer form sets numeric fields by value and the IntPtr form sets fields that hold an
    ''' address.
    ''' </summary>
    Public Declare Function SQLSetDescField Lib "odbc32.dll" (ByVal hstmt As IntPtr, ByVal RecNumber As Short, ByVal FieldId As Short, ByVal Value As Integer, ByVal BufferLength As Integer) As Short
    Public Declare Function SQLSetDescFieldP Lib "odbc32.dll" Alias "SQLSetDescField" (ByVal hstmt As IntPtr, ByVal RecNumber As Short, ByVal FieldId As Short, ByVal ValuePtr As IntPtr, ByVal BufferLength As Integer) As Short

    ''' <summary>
    ''' This is module-wide state shared by every caller. It holds 0 until assigned, and as a Short
    ''' it tops out at 32767, the same range as ODBC column numbers.
    ''' </summary>
    Public MAXCOLS As Short

    ''' <summary>
    ''' VB structures default to sequential layout, so these three Shorts occupy 6 bytes in year,
    ''' month, day order, the layout the driver writes for a date.
    ''' </summary>
    Structure DATE_STRUCT
        Dim year_Renamed As Short
        Dim month_Renamed As Short
        Dim day_Renamed As Short
    End Structure

    ''' <summary>
    ''' Six Shorts followed by an Integer make 16 bytes. fraction counts nanoseconds, so half a
    ''' second is 500000000.
    ''' </summary>
    Structure TIMESTAMP_STRUCT
        Dim year_Renamed As Short
        Dim month_Renamed As Short
        Dim day_Renamed As Short
        Dim hour_Renamed As Short
        Dim minute_Renamed As Short
        Dim second_Renamed As Short
        Dim fraction As Integer
    End Structure

    ''' <summary>
    ''' Three Shorts, 6 bytes, in hour, minute, second order.
    ''' </summary>
    Structure TIME_STRUCT
        Dim hour_Renamed As Short
        Dim minute_Renamed As Short
        Dim second_Renamed As Short
    End Structure

    'commonly used for data return
    Structure date_type
        ''' <summary>
        ''' Same 6-byte layout as DATE_STRUCT; SQLGetDataDATE fills it in yy, mm, dd order, with
        ''' month 1 to 12 and day 1 to 31.
        ''' </summary>
        Dim yy As Short
        Dim mm As Short
        Dim dd As Short
    End Structure

    ''' <summary>
    ''' Same 6-byte layout as TIME_STRUCT, read by SQLGetDataTIME: hours 0 to 23, then minutes and
    ''' seconds.
    ''' </summary>
    Structure time_type
        Dim hh As Short
        Dim nn As Short
        Dim ss As Short
    End Structure

    ''' <summary>
    ''' Read by SQLGetDataTS. The first 16 bytes match TIMESTAMP_STRUCT, and fraction is again in
    ''' nanoseconds.
    ''' </summary>
    Structure timestamp_type
        Dim yy As Short
        Dim mm As Short
        Dim dd As Short
        Dim hh As Short
        Dim nn As Short
        Dim ss As Short
        Dim fraction As Integer
        ''' <summary>
        ''' filler adds 4 bytes after fraction, making the structure 20 bytes, while a
        ''' SQL_C_TIMESTAMP value fills 16, so filler keeps whatever value the caller gave it.
        ''' </summary>
        Dim filler As Integer
    End Structure

    ' Not sure whey this routines is here.
    Public Sub SQLServerExtensions()

    End Sub
End Module
