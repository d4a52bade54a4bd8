''' <summary>
''' Holds one WITH-clause entry: alias, defining expression, column list.
''' </summary>
Friend Class QWith
    Public AliasName As String
    Public Expression As String
    Public collist As String
End Class
