''' <summary>
''' Two integer-backed index kinds: a data source index (0) or a group index (1).
''' </summary>
Public Enum IndexTypeEnum As Integer
   DataSourceIndex = 0
   GroupIndex = 1
End Enum
