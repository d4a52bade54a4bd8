' Holds a data source name and description; ToString returns the name alone.
Option Explicit On
Public Class aqtdb_DataSource
    Inherits MarshalByRefObject
    Public DataSourceName As String = ""
    Public DataSourceDesc As String = ""
    Public Overrides Function ToString() As String
        Return DataSourceName
    End Function
End Class
