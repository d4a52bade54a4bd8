''' <summary>
''' ToString yields SchemaName alone, which is an empty string when no schema information was set.
''' </summary>
Public Class aqtdb_Schema
    Inherits MarshalByRefObject ''dll

    Public SchemaName As String = "" 'VARCHAR fixed length 0=no schema info

    Public Overrides Function ToString() As String
        Return SchemaName
    End Function


End Class

''' <summary>
''' ToString gives only TableName, so tables with the same name in different schemas print the same.
''' </summary>
Public Class aqtdb_Table
    Inherits MarshalByRefObject ''dll
    Public SchemaName As String = ""
    Public TableName As String = ""
    Public TableType As String = "" 'VARCHAR variable. for rev 2.01 db_tables call up to 1024
    Public TableDesc As String = ""

    Public Overrides Function ToString() As String
        Return TableName
    End Function


End Class

''' <summary>
''' One privilege row. All fields start as empty strings.
''' </summary>
Public Class aqtdb_TablePrivilege
    Inherits MarshalByRefObject ''dll

    Public SchemaName As String = ""
    Public TableName As String = ""
    Public Grantor As String = "" 'VARCHAR 
    Public Grantee As String = "" 'VARCHAR
    Public Privilege As String = "" 'VARCHAR
    Public Grantable As String = "" 'VARCHAR
End Class

''' <summary>
''' DataType starts at 0 and the strings start empty.
''' </summary>
Public Class aqtdb_Type
    Inherits MarshalByRefObject ''dll

    Public TypeName As String = ""
    Public DataType As Short = 0
    Public LiteralPrefix As String = ""
    Public TypeParms As String = ""
End Class
