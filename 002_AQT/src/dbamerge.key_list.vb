Partial Class dbamerge
    ''' <summary>
    ''' Puts the key columns found for the table (index slot 3) into the columns its rows are
    ''' matched on: txtcols1 for the target (index 0), txtcols2 for the source (index 1).
    ''' </summary>
    Private Sub set_pk_list(Optional ByVal index As Object = 0)
        Dim cols As String = pk_setcols(3)
        If CInt(Val(CStr(index))) = 0 Then
            txtcols1.Text = cols
        Else
            txtcols2.Text = cols
        End If
    End Sub
End Class
