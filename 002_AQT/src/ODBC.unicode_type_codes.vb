Partial Friend Module ODBC
    ' The ODBC codes of the Unicode character types beside SQL_WCHAR.
    Public Const SQL_WVARCHAR As Integer = -9
    Public Const SQL_WLONGVARCHAR As Integer = -10
End Module
