Partial Module Database
    ''' <summary>
    ''' Column type codes of aqtcolinfo.coltype that the row editor formats specially.
    ''' </summary>
    Public Enum COL_TYPE_ENUM As Short
        DB_DT_BINARY = -2
        DB_DT_BIT = -7
        DB_DT_DATE = 9
        DB_DT_TIME = 10
        DB_DT_TIMESTAMP = 11
    End Enum
End Module
