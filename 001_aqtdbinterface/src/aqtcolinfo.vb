''' <summary>
''' One result column of a query: name, ODBC SQL type code, size, scale and nullability, as
''' SQLDescribeCol reports them. Passed by reference across application domains like the other
''' records of the library.
''' </summary>
Public Class aqtcolinfo
    Inherits MarshalByRefObject

    Public Property colname As String = ""
    ''' <summary>The ODBC SQL type code (SQL_INTEGER = 4, SQL_VARCHAR = 12 ...).</summary>
    Public Property coltype As Short = 0
    ''' <summary>The column size (precision for numbers, characters for text).</summary>
    Public Property colprec As Integer = 0
    Public Property colscale As Integer = 0
    ''' <summary>The display or buffer length the query uses when it reads the column.</summary>
    Public Property collen As Integer = 0
    ''' <summary>SQL_NO_NULLS 0, SQL_NULLABLE 1, SQL_NULLABLE_UNKNOWN 2; -1 when not known.</summary>
    Public Property colnulls As Integer = -1
    ''' <summary>The type name the driver gives (SQL_DESC_TYPE_NAME), or a caller's own type text.</summary>
    Public Property colptype As String = ""
    Public Property ColNo As Integer = 0
    ''' <summary>The caller's query-builder column that this result column came from.</summary>
    Public Property QBCol As Object
    Public Property Tag As Object

    Public Overrides Function ToString() As String
        Return colname
    End Function
End Class

''' <summary>
''' Column type codes that callers set on an aqtcolinfo.coltype for data that did not come from a
''' driver; they are the ODBC SQL type codes of the same kind.
''' </summary>
Public Enum aqtwintypes As Short
    aqtinteger = 4
    aqtdate = 9
End Enum

''' <summary>
''' Field type codes compared against aqtcolinfo.coltype. An Oracle DATE holds a time of day too,
''' and Oracle's ODBC driver reports it as SQL_TIMESTAMP (11).
''' </summary>
Public Enum aqtfieldtype As Short
    ORA_DATE = 11
End Enum
