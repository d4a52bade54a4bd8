''' <summary>
''' Collects descriptive settings about one database connection as public fields and renders them
''' through ToString as a list of Key=value pairs, each ended by a semicolon, for display or
''' logging. Inheriting MarshalByRefObject lets other application domains use an instance by
''' reference through a proxy rather than a copy.
''' </summary>
Public Class aqtdb_Properties
    Inherits MarshalByRefObject ''dll
    Public Version As String = ""
    Public Owner As String = ""
    Public User As String = ""
    Public Name As String = ""
    Public Char_left As String = ""
    Public Char_right As String = ""
    Public Need_data_len As Boolean = False
    Public Supports_async As Boolean = False
    Public Txn_option As Integer = 0 'PC 018
    Public Txn_capable As Integer = 0 ''PC 018
    Public Getdata_extensions As Integer = 0 'PC 024
    Public Getdata_anycol As Boolean = False
    Public Driver_name As String = ""
    Public Namecase As Integer = 0
    Public Supports_SQLDescribeParam As Boolean = True
    Public Datasource As String = ""
    Public Sqlserver_dbname As String = ""
    Public Driver_version As String = ""
    Public Odbc_version As String = ""
    ''' <summary>
    ''' ToString reads only connection_id and db_type from this object; when it is Nothing, the
    ''' first assignment in the Try fails and ToString returns an empty string.
    ''' </summary>
    Public db As aqtdb
    Public Owner_Usage As Integer = 0
    ''' <summary>
    ''' Unlike the other string fields it has no initializer, so it starts as Nothing; the &amp;
    ''' operator treats that as empty, which gives "Keywords=;".
    ''' </summary>
    Public keywords As String

    Public Overrides Function ToString() As String
        ToString = ""
        Try
            ToString = "db=" & db.connection_id & ";"
            ToString = ToString & "DBType=" & db.db_type & ";"
            ToString = ToString & "Datasource=" & Datasource & ";"
            ToString = ToString & "DBName=" & Name & ";"
            ToString = ToString & "DBVersion=" & Version & ";"
            ToString = ToString & "SQLServerDB=" & Sqlserver_dbname & ";"
            ToString = ToString & "DriverName=" & Driver_name & ";"
            ToString = ToString & "DriverVersion=" & Driver_version & ";"
            ToString = ToString & "OwnerUsage=" & Owner_Usage.ToString & ";"
            ToString = ToString & "OwnerTerm=" & Owner & ";"
            ToString = ToString & "UserName=" & User & ";"
            ' Both delimiter characters are joined into one value, so a left "[" and a right "]"
            ' produce "Delim=[];".
            ToString = ToString & "Delim=" & Char_left & Char_right & ";"
            ToString = ToString & "NeedDataLen=" & CStr(Need_data_len) & ";"
            ToString = ToString & "SupportsAsync=" & CStr(Supports_async) & ";"
            ToString = ToString & "SupportsDescribeParm=" & CStr(Supports_SQLDescribeParam) & ";"
            ToString = ToString & "TxnOption=" & CStr(Txn_option) & ";"
            ToString = ToString & "TxnCapable=" & CStr(Txn_capable) & ";"
            ToString = ToString & "GetDataExtensions=" & CStr(Getdata_extensions) & ";"
            ToString = ToString & "GetDataAnyCol=" & CStr(Getdata_anycol) & ";"
            ToString = ToString & "NameCase=" & CStr(Namecase) & ";"
            ToString = ToString & "Keywords=" & keywords & ";"
        Catch ex As Exception

        End Try
    End Function

End Class
