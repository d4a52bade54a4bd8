Partial Class admmult
    ''' <summary>
    ''' Fills the grid from the explorer grid the window was opened from (pass_xg: schema and name
    ''' in cells 1 and 2 when it shows schemas, else the name in cell 1), one row for each object.
    ''' With show_selected the objects that were selected in the explorer are ticked.
    ''' </summary>
    Private Sub xgload(ByVal show_selected As Boolean)
        Try
            xg.DataRows.Clear()
            If pass_xg Is Nothing Or xg.Columns.Count < 2 Then Exit Sub
            Dim selected As New List(Of String)
            If pass_selected_item IsNot Nothing Then
                For Each o As Object In pass_selected_item
                    If o IsNot Nothing Then selected.Add(LCase(o.ToString))
                Next
            End If
            For Each src As Xceed.Grid.DataRow In pass_xg.DataRows
                If Not src.Visible Then Continue For
                Dim name As String = obj_value(src.Cells(1).Value)
                If pass_grid_has_creator AndAlso src.Cells.Count > 2 Then
                    Dim n2 As String = obj_value(src.Cells(2).Value)
                    If name <> "" Then name = name & "." & n2 Else name = n2
                End If
                If name = "" Then Continue For
                Dim r As Xceed.Grid.DataRow = xg.DataRows.AddNew()
                r.Cells(0).Value = show_selected AndAlso (selected.Contains(LCase(name)) OrElse selected.Contains(LCase(obj_value(src.Cells(1).Value))))
                r.Cells(1).Value = name
                r.EndEdit()
            Next
        Catch ex As Exception
            err_msg_simple("admmult > xgload", ex.Message, "")
        End Try
    End Sub
End Class
