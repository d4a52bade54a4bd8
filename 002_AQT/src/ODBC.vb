''' <summary>
''' Gathers ODBC API constants and declares SQLConfigDataSource from the ODBC installer library. The
''' constants cover return codes, SQL and C data type codes, statement-free options, commit and
''' rollback, driver-connect prompt modes, API function ids, cursor kinds and parameter kinds. Being
''' a Friend module, these names are visible only inside this assembly.
''' </summary>
Friend Module ODBC

   ''' <summary>
   ''' Several values repeat across groups, so compare a value only against constants meant for the
   ''' same argument: SQL_NTS and SQL_VARBINARY are both -3, and SQL_IS_POINTER and
   ''' SQL_LONGVARBINARY are both -4.
   ''' </summary>
   Public Const SQL_NTS As Integer = -3
   Public Const SQL_IS_POINTER As Integer = -4
   Public Const SQL_SQLSTATE_SIZE As Integer = 5
   Public Const SQL_MAX_DSN_LENGTH As Integer = 32
   Public Const SQL_STILL_EXECUTING As Integer = 2
   ''' <summary>
   ''' These three are SQLFreeStmt options.
   ''' </summary>
   Public Const SQL_DROP As Integer = 1
   Public Const SQL_UNBIND As Integer = 2
   Public Const SQL_RESET_PARAMS As Integer = 3
   Public Const SQL_C_DEFAULT As Integer = 99
   Public Const SQL_COMMIT As Integer = 0
   Public Const SQL_ROLLBACK As Integer = 1
   Public Const SQL_NUMERIC As Integer = 2
   Public Const SQL_DECIMAL As Integer = 3
   Public Const SQL_FLOAT As Integer = 6
   Public Const SQL_REAL As Integer = 7
   Public Const SQL_DOUBLE As Integer = 8
   Public Const SQL_VARCHAR As Integer = 12
   Public Const SQL_BLOB As Integer = -98
   Public Const SQL_CLOB As Integer = -99
   ''' <summary>
   ''' The range 1..12 covers the positive type codes here, such as SQL_DATE 9 through SQL_VARCHAR
   ''' 12; negative codes such as SQL_BIGINT -5 fall outside it.
   ''' </summary>
   Public Const SQL_TYPE_MIN As Integer = 1
   Public Const SQL_TYPE_NULL As Integer = 0
   Public Const SQL_TYPE_MAX As Integer = 12
   Public Const SQL_DATE As Integer = 9
   Public Const SQL_TIME As Integer = 10
   Public Const SQL_TIMESTAMP As Integer = 11
   Public Const SQL_LONGVARCHAR As Integer = -1
   Public Const SQL_BINARY As Integer = -2
   Public Const SQL_VARBINARY As Integer = -3
   Public Const SQL_LONGVARBINARY As Integer = -4
   Public Const SQL_BIGINT As Integer = -5
   Public Const SQL_TINYINT As Integer = -6
   Public Const SQL_BIT As Integer = -7
   Public Const SQL_WCHAR As Integer = -8
   Public Const SQL_TYPE_DRIVER_START As Integer = -80
   ''' <summary>
   ''' C buffer type codes; SQL_C_DOUBLE 8 and SQL_C_FLOAT 7 share their numbers with SQL_DOUBLE and
   ''' SQL_REAL.
   ''' </summary>
   Public Const SQL_C_LONG As Integer = 4
   Public Const SQL_C_SHORT As Integer = 5
   Public Const SQL_C_FLOAT As Integer = 7
   Public Const SQL_C_DOUBLE As Integer = 8
   ''' <summary>
   ''' These are length-indicator markers, not lengths.
   ''' </summary>
   Public Const SQL_NULL_DATA As Integer = -1
   Public Const SQL_DATA_AT_EXEC As Integer = -2
   ''' <summary>
   ''' Typed Short to match the fRequest argument of SQLConfigDataSource; 1-3 act on user data
   ''' sources, 4-6 on system ones.
   ''' </summary>
   Public Const ODBC_ADD_DSN As Short = 1
   Public Const ODBC_CONFIG_DSN As Short = 2
   Public Const ODBC_REMOVE_DSN As Short = 3
   Public Const ODBC_ADD_SYS_DSN As Short = 4
   Public Const ODBC_CONFIG_SYS_DSN As Short = 5
   Public Const ODBC_REMOVE_SYS_DSN As Short = 6
   Public Const SQL_DRIVER_NOPROMPT As Integer = 0
   Public Const SQL_DRIVER_COMPLETE As Integer = 1
   Public Const SQL_DRIVER_PROMPT As Integer = 2
   Public Const SQL_DRIVER_COMPLETE_REQUIRED As Integer = 3
   Public Const SQL_API_SQLSTATISTICS As Integer = 53
   Public Const SQL_API_SQLFOREIGNKEYS As Integer = 60
   Public Const SQL_API_SQLPRIMARYKEYS As Integer = 65
   Public Const SQL_API_SQLTABLEPRIVILEGES As Integer = 70
   Public Const SQL_CURSOR_FORWARD_ONLY As Integer = 0
   Public Const SQL_CURSOR_DYNAMIC As Integer = 2
   Public Const SQL_PARAM_TYPE_UNKNOWN As Integer = 0
   Public Const SQL_PARAM_INPUT As Integer = 1
   Public Const SQL_PARAM_INPUT_OUTPUT As Integer = 2
   Public Const SQL_RESULT_COL As Integer = 3
   Public Const SQL_PARAM_OUTPUT As Integer = 4
   Public Const SQL_PARAM_RC As Integer = 5

   ''' <summary>
   ''' Declared Ansi, so strings are passed as ANSI text; a nonzero result means success.
   ''' </summary>
   Public Declare Ansi Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwnd As IntPtr, ByVal fRequest As Short, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Short

End Module
