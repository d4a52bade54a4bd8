''' <summary>
''' Holds a file's names, extension, full path, size and last-write time; ToString shows only Name.
''' </summary>
Friend Class FileInfo
    Public FileName As String
    Public Extension As String
    Public FullName As String
    Public Name As String
    Public Length As Long
    Public LastWriteTime As DateTime
    Public Overrides Function ToString() As String
        ToString = Name
    End Function
End Class
