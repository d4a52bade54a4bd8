''' <summary>
''' Describes one query column: a title, a function and a length that starts at 10; a length of 1
''' marks the column hidden.
''' </summary>
Friend Class ExSysQueryCol
    Public title As String
    Public length As Short
    Public func As String
    Public Sub New(ByVal ColTitle As String)
        title = ColTitle
        length = 10
        func = ""
    End Sub
    ReadOnly Property visible() As Boolean
        Get
            visible = (length <> 1)
        End Get
    End Property
End Class
