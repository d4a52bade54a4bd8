''' <summary>
''' Holds the parts of a SQL CASE expression for the query builder, and gensql renders them as text.
''' </summary>
Friend Class QBCase
    Public HasCaseExpression As Boolean = True
    Public tab As QTab = Nothing
    Public col As QTabCol = Nothing
    Public func As String = ""
    Public whenclauses As New Collection
    Public elsepart As String = ""
    Public Class WhenClause
        Public whenpart As String
        Public thenpart As String
    End Class
    Friend Function gensql() As String
        gensql = ""
        Try
            Dim coltext As String = ""
            Dim gap As String = "   "
            ' The operand after CASE is built only when HasCaseExpression is set or there are no
            ' clauses; it is the formatted column when both tab and col are set, and otherwise the
            ' raw func text.
            If HasCaseExpression Or whenclauses.Count = 0 Then
                If tab IsNot Nothing And col IsNot Nothing Then
                    coltext = col.formatted_name(func)
                Else
                    coltext = func
                End If
            End If
            ' With no WHEN clauses the result is just that operand, with no CASE wrapper.
            If whenclauses.Count = 0 Then gensql = coltext : Exit Function
            gensql = "CASE " & coltext & vbCrLf
            Dim wc As WhenClause
            For Each wc In whenclauses
                gensql = gensql & gap & "WHEN " & wc.whenpart & " THEN " & wc.thenpart & vbCrLf
            Next
            If elsepart <> "" Then
                gensql = gensql & gap & "ELSE " & elsepart & vbCrLf
            End If
            gensql = gensql & "END"
        Catch ex As Exception

        End Try
    End Function
End Class
