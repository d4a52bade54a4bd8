Partial Class dbafind
    ''' <summary>
    ''' Searches one table for the search strings: the query GenSearchSQL makes over the columns of
    ''' the chosen types runs into a new result tab, the matching cells are highlighted and, with
    ''' replace on, the replace statements are written. num_retrieved gets the rows found;
    ''' colour is 0 (rows found or none), 1 (no column to search) or 2 (the query failed);
    ''' comments gets the query and the case warnings. Returns the text for the Result cell.
    ''' </summary>
    Private Function SearchTable(ByVal creator As String, ByVal tname As String, ByVal fullname As String, ByVal fopt As datafindoptions,
                                 ByVal row As Xceed.Grid.DataRow, ByRef num_retrieved As Integer, ByRef colour As Short,
                                 ByRef numcolssearched As Short, ByRef cols_searched As Collection, ByRef comments As String) As String
        Dim fw As System.IO.StreamWriter = Nothing
        num_retrieved = 0
        colour = 0
        comments = ""
        Try
            Dim casewarning As String = ""
            Dim sql As String = GenSearchSQL(creator, tname, fullname, fopt, numcolssearched, casewarning, cols_searched)
            If cols_searched Is Nothing Then cols_searched = New Collection
            If sql Is Nothing OrElse sql = "" Then
                colour = 1
                Return "No columns of the chosen types to search"
            End If
            comments = sql
            If casewarning <> "" Then comments = comments & vbCrLf & "-- Case sensitive search for: " & casewarning

            ' replace statements: keyed on the table's primary key, or on the value alone with
            ' mass update
            dbafind_pkcols = New Collection
            dbafind_pk_msg = False
            If dbafind_do_replace Then
                get_primary_key(db, 3, creator, tname, "", statmsg, Nothing, False, "", Nothing)
                Dim w As String = "<colname> = <oldval>"
                For i As Integer = 1 To indnum(3)
                    dbafind_pkcols.Add(indname(3, i))
                    w = w & " and " & format_col_name(db, indname(3, i), False, False) & " = <" & i & ">"
                Next
                dbafind_replace_sql = "update " & fullname & " set <colname> = <newval> where " & w
            End If

            lastxg = Nothing
            last_button_caption = tname
            last_query_caption = fullname
            RunQuery(sql, Nothing)
            Dim xg As Xceed.Grid.GridControl = lastxg
            If xg Is Nothing Then
                colour = 2
                Return "Search failed: " & statmsg.Text
            End If
            num_retrieved = xg.DataRows.Count
            If num_retrieved = 0 Then Return "Not found"
            add_tab(xg)
            Dim res As String = ""
            For Each s As String In fopt.SearchString
                Dim r As String = HighlightRows(xg, s, fullname, fw)
                If r <> "" Then res = r
            Next
            If res <> "" Then
                colour = 2
                Return res
            End If
            Return format_word("row", num_retrieved) & " found"
        Catch ex As Exception
            colour = 2
            Return ex.Message
        Finally
            file_close(fw)
        End Try
    End Function
End Class
