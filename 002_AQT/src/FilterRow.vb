''' <summary>
''' Header row of the data grid whose cells are FilterCells: each lists the distinct values of
''' its column, and ApplyFilters shows only the data rows that match every cell's choice.
''' </summary>
Friend Class FilterRow
    Inherits Xceed.Grid.ValueRow

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Function CreateCell(ByVal parentColumn As Xceed.Grid.Column) As Xceed.Grid.Cell
        Return New FilterCell(parentColumn)
    End Function

    Private Function grid() As Xceed.Grid.GridControl
        For Each c As Xceed.Grid.Cell In Me.Cells
            If c.GridControl IsNot Nothing Then Return c.GridControl
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds every cell's list of values from the grid's rows.
    ''' </summary>
    Public Sub FillFilters()
        For Each c As Xceed.Grid.Cell In Me.Cells
            If TypeOf c Is FilterCell Then CType(c, FilterCell).FillFilterList()
        Next
    End Sub

    ''' <summary>
    ''' Hides the data rows that do not match the value chosen in each filter cell: the any entry
    ''' matches all, the null entry null values, any other entry equal values.
    ''' </summary>
    Public Sub ApplyFilters()
        Dim xg As Xceed.Grid.GridControl = grid()
        If xg Is Nothing Then Exit Sub
        Dim filters As New List(Of FilterCell)
        For Each c As Xceed.Grid.Cell In Me.Cells
            If TypeOf c Is FilterCell Then
                Dim fc As FilterCell = CType(c, FilterCell)
                Dim fi As FilterInfo = fc.FilterInfo
                If fi IsNot Nothing AndAlso fi.Key.FilterKeyType <> FilterKeyType.AnyValue Then filters.Add(fc)
            End If
        Next
        For Each row As Xceed.Grid.DataRow In xg.DataRows
            Dim show As Boolean = True
            For Each fc As FilterCell In filters
                Dim key As FilterKey = fc.FilterInfo.Key
                Dim v As Object = row.Cells(fc.FieldName).Value
                Dim isnull As Boolean = v Is Nothing OrElse IsDBNull(v)
                If key.FilterKeyType = FilterKeyType.NullValue Then
                    show = isnull
                Else
                    show = Not isnull AndAlso key.Equals(New FilterKey(FilterKeyType.TrueValue, v))
                End If
                If Not show Then Exit For
            Next
            row.Visible = show
        Next
    End Sub
End Class
