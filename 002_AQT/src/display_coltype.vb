''' <summary>
''' Pairs a column type with a function name; both start empty.
''' </summary>
Friend Class display_coltype
    Public coltype As String
    Public func As String
    Public Sub New()
        coltype = ""
        func = ""
    End Sub
End Class
