''' <summary>
''' Holds a column's number, name and format string, all starting empty or zero.
''' </summary>
Friend Class ColumnFormatting

    Public colno As Integer
    Public colname As String
    Public colformat As String

    Public Sub New()
        colno = 0
        colname = ""
        colformat = ""
    End Sub

End Class
