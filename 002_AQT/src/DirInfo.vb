''' <summary>
''' Pairs a name with its last-write time; ToString shows only the name.
''' </summary>
Friend Class DirInfo
    Public Name As String
    Public LastWriteTime As DateTime
    Public Overrides Function ToString() As String
        ToString = Name
    End Function
End Class
