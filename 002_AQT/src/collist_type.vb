''' <summary>
''' One column of the data grid's column list: its name and whether it is shown.
''' </summary>
Friend Class collist_type
    Public colname As String = ""
    Public shown_Renamed As Boolean
End Class
