''' <summary>
''' Holds a single file name in a public field and has no behaviour.
''' </summary>
Public Class DLdata
    Public DLFileName As String
End Class
