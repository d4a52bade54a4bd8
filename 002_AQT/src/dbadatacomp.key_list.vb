Partial Class dbadatacomp
    ''' <summary>
    ''' Puts the key columns found for table index (index slot 3) into its key box.
    ''' </summary>
    Private Sub set_pk_list(Optional ByVal index As Object = 0)
        Dim i As Short = CShort(Val(CStr(index)))
        txtpk(i).Text = pk_setcols(3)
    End Sub
End Class
