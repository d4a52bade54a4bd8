Partial Module Module2
    ''' <summary>
    ''' The key columns held in index slot indexentry, as a comma list (the form pk files and the
    ''' key boxes use).
    ''' </summary>
    Public Function pk_setcols(ByVal indexentry As Object) As String
        Dim j As Short = CShort(Val(CStr(indexentry)))
        Dim s As String = ""
        For i As Integer = 1 To indnum(j)
            s = concat(s, indname(j, i), ",")
        Next
        Return s
    End Function
End Module
