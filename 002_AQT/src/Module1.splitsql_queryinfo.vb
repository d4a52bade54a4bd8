' Breaks one SQL statement into the parts kept in a query_info record. These parts are leading
' comments, any CREATE or bracketed wrapper, the statement type, the column list, table list,
' WHERE, GROUP BY, HAVING and ORDER BY text with their positions, a SELECT INTO target and
' trailing terminator text. The text is first stripped of comments, tabs, line breaks and a final
' semicolon, then cut down step by step, so later positions refer to the reduced text rather than
' the caller's string. Per-database rules come from the AQTDatabase passed in (delimiter style,
' union verbs, start and end patterns, TOP support); with no database, default union verbs are
' used and the pattern rules are skipped. Table names are left to splitsql_tablist_simple, and
' several cases mark the record read-only, such as grouping, a procedure call or other than one
' table.
Partial Module Module1

    ''' <summary>
    ''' Used as the distance from the start of " DISTINCT " to the first character after it (ten
    ''' characters) when DISTINCT is removed from the column list.
    ''' </summary>
    Public Const SQL_ODBC_VER = &HA
    ''' <summary>
    ''' Used as a minimum length: a WITH found fewer than this many characters before the end of the
    ''' text is ignored.
    ''' </summary>
    Public Const SQL_ACCESSIBLE_PROCEDURES = &H14

    'Used to break an SQL statement into its bits (collist, tablist, where clause etc...)
    Public Sub splitsql_queryinfo(ByRef db As AQTDatabase, ByVal sql As String, ByRef q As query_info, Optional ByRef union_warning As Boolean = False, Optional ByVal retain_delimiters As Boolean = False)

        Dim word_start As Integer
        Dim word_end As Integer
        ' Start positions of SELECT, FROM, WHERE, GROUP, HAVING, ORDER and an end sentinel; pos2
        ' records which clause each slot holds once they are sorted.
        Dim posit(8) As Integer
        Dim pos2(8) As Short
        Dim p1 As Integer
        Dim p2 As Integer
        Dim sqlu As String
        Dim postype As Integer
        Dim NT As String
        Dim i As Integer
        Dim j As Integer
        Dim ml As Boolean
        Dim vb6 As Short
        Dim split_token As String
        Dim uv As Collection
        Dim s1 As String
        Dim s2 As String
        Dim s3 As Short
        Dim s4 As String
        Dim clause As String
        Dim st As stmt_type_type

        On Error GoTo oops
        If dbug Then
            s1 = "splitsql_queryinfo"
            s2 = get_dbname(db)
            s3 = 100
            s4 = clean_text(sql, s3)
            mod_trace(s1, s2, s4, "", "", "", "", "", "")
        End If
        ml = False
        split_token = ""
        ' Every output field is reset first because q is ByRef and may hold a previous statement's
        ' results; the early Exit Sub paths rely on these defaults.
        q.pos_sel = 0
        q.pos_from = 0
        q.pos_having = 0
        q.pos_order = 0
        q.pos_where = 0
        q.pos_group = 0

        q.ReadOnly_Renamed = False
        q.numtabs = 0
        q.collist = ""
        q.tablist = ""
        q.Where = ""
        q.order = ""
        q.group = ""
        q.having = ""
        q.into = ""
        q.tab1_quoted = ""
        q.table_list = New Collection
        q.tab1 = ""
        q.sql = sql
        q.db = db
        q.groupquery = False
        q.procquery = False
        q.wrapper = ""
        q.stmt_type = "S"
        q.distinct = False
        q.type = "SEL"
        q.is_union = False
        q.Comments = ""
        q.EndBit = ""
        q.is_with = False

        q.Comments = get_start_comments(db, sql)
        sqlu = Replace(remove_comments(sql, False), vbCr, " ")
        sqlu = Trim(sqlu)

        If Left(sqlu, 2) = "/*" Then    'Remove a leading start comment from the start of the procedure
            p1 = InStr(sqlu, "*/")
            If p1 > 0 Then
                q.Comments = concat(q.Comments, Mid(sqlu, 1, p1 + 1), vbCrLf)
                sqlu = Trim(Mid(sqlu, p1 + 2))
            End If
        End If
        sqlu = remove_block_comments(sqlu)
        sqlu = Replace(sqlu, vbTab, " ")
        sqlu = Trim(Replace(sqlu, vbLf, " "))
        ' One trailing semicolon is dropped so it does not end up in the last clause or in a
        ' procedure name.
        If Right(sqlu, 1) = ";" Then
            sqlu = Left(sqlu, Len(sqlu) - 1)
        End If

        ' NT holds the first five characters in upper case (e.g. "SELEC", "EXEC "), the key for
        ' both the procedure-call test and the stmt_types lookup; only the left side is trimmed,
        ' so "EXECUTE" gives "EXECU" and is not taken as "EXEC ".
        NT = LTrim(UCase(Left(sqlu, 5)))
        If Left(NT, 1) = "(" Then 'when the statement starts with a bracket, look past it
            NT = UCase(Left(Trim(Mid(sqlu, 2)), 5))
        End If

        ' ml is passed to FindKeyword and findstring; it stays False when retain_delimiters is set
        ' or there is no database.
        If Not db Is Nothing And Not retain_delimiters Then
            If db.dbms_char_left = "[" Then ml = True 'TSQL uses [..] for quoted strings
        End If

        ' This first SELECT position only decides whether a WITH comes first and where a CREATE
        ' prefix ends; it is recomputed below once sqlu has been cut or rewritten.
        q.pos_sel = FindKeyword(sqlu, AQT_SELECT, 1, True, ml)
        If Not db Is Nothing Then
            If q.pos_sel = 0 And db.aqt_type = "R" Then
                q.pos_sel = FindKeyword(sqlu, "SEL", 1, True, ml)
            End If
        End If

        q.pos_with = FindKeyword(sqlu, AQT_WITH, 1, True, True)
        If sqlu.Length - q.pos_with < SQL_ACCESSIBLE_PROCEDURES Then q.pos_with = 0
        ' A WITH counts only when it lies before a found SELECT; with no SELECT, pos_sel is 0 and
        ' is_with stays False.
        If q.pos_with > 0 And q.pos_with < q.pos_sel Then q.is_with = True

        Dim pos_first_stmt As Integer
        If q.is_with Then
            pos_first_stmt = q.pos_with
        Else
            pos_first_stmt = q.pos_sel
        End If

        ' Example: "CREATE VIEW v AS SELECT a FROM t" gives wrapper "CREATE VIEW v AS $sql" and
        ' leaves sqlu as "SELECT a FROM t".
        If pos_first_stmt > 0 And (sqlu.StartsWith("CREATE ", StringComparison.CurrentCultureIgnoreCase) Or sqlu.StartsWith("REPLACE ", StringComparison.CurrentCultureIgnoreCase)) Then 'View Create
            q.wrapper = Left(sqlu, pos_first_stmt - 1) & "$sql"
            sqlu = Mid(sqlu, pos_first_stmt)
            NT = UCase(Left(Trim(Mid(sqlu, 1)), 5))
            pos_first_stmt = 1
        End If

        If q.is_with Then
            ' Interpret_WITH_statement returns rewritten text and fills q.tabexpressions, so
            ' whitespace is normalised again afterwards.
            sqlu = Interpret_WITH_statement(sqlu, q.tabexpressions)
            sqlu = Replace(sqlu, vbTab, " ")
            sqlu = Trim(Replace(sqlu, vbLf, " "))
            q.stmt_type = "W" 'A WITH statement. It is set to 'W' in case the SELECT turns out to be an INSERT etc..
        End If

        If db Is Nothing Then
            uv = SetDefaultUnionVerbs()
        Else
            uv = db.db_group.unionverbs
        End If

        ' Everything from the first union verb on is dropped from both sql and sqlu, e.g. "SELECT
        ' a FROM t UNION SELECT b FROM u" keeps only "SELECT a FROM t ".
        p1 = findstring_mult(sqlu, uv, "")
        If p1 > 0 Then
            sql = Left(sql, p1 - 1)
            sqlu = Left(sqlu, p1 - 1)
            If union_warning Then
                MsgBox("Your SQL consists of multiple Select statements Unioned together. AQT will only process the first Select statement", MsgBoxStyle.Information)
            End If
            q.is_union = True
        End If

        ' A leading "{" or an EXEC/CALL key makes this a procedure call; the sub then ends with
        ' only procname, type, procquery and the read-only flag changed from the defaults.
        If Left(sqlu, 1) = "{" Or NT = "EXEC " Or NT = "CALL " Then  'stored procedure call (JDBC or EXEC SQL)
            q.procquery = True
            q.tab1 = ""
            q.tab1_quoted = ""

            If Left(sqlu, 1) = "{" Then sqlu = Trim(Mid(sqlu, 2))
            sqlu = Trim(sqlu)

            ' The name is the text after the first five characters, up to the first space or "(",
            ' whichever comes first; with neither, 20 caps it at 19 characters. Example: "{call
            ' foo(1)}" becomes "call foo(1)}", NT is "foo(1)}" and procname is "foo".
            NT = Trim(Mid(sqlu, 6))
            p1 = InStr(NT, " ")
            If p1 = 0 Then p1 = 20
            p2 = InStr(NT, "(")
            If p2 = 0 Then p2 = 20
            If p2 < p1 Then
                p1 = p2
            End If
            q.procname = Left(NT, p1 - 1)
            q.ReadOnly_Renamed = True
            q.type = "PROC"
            Exit Sub
        End If

        ' The type comes from the first stmt_types entry whose intype equals the trimmed
        ' five-character key; with no match it stays "UNK".
        q.type = "UNK"
        For Each st In stmt_types
            If Trim(NT) = st.intype Then
                q.type = st.outtype
                If Not db Is Nothing Then
                    If q.type = "EXP" And (db.aqt_type = "Y" Or db.aqt_type = "R") Then q.type = "SEL"
                End If
                Exit For
            End If
        Next st

        q.DoNotDoSafeMode = False
        If q.type = "MRG" And Not db Is Nothing Then
            'We do not know which one of the tables (target/source etc..) we should update during DoSafeOK or GetExecuteMode
            'Rather than decide the incorrect one, we just set q.DoNotDoSafeMode to True so we are not shown a "Run Safe Mode button" yet.
            If db.aqt_type = "M" And sqlu.ToLower().Contains("output") Then
                q.DoNotDoSafeMode = True
            End If
        End If

        ' The column list starts at character 8 of the SELECT clause, after "SELECT "; for the
        ' "SEL" form it starts at 5.
        vb6 = 8

        ' Recomputed because sqlu may have been cut at a CREATE prefix or a union verb, or
        ' rewritten for WITH.
        q.pos_sel = FindKeyword(sqlu, AQT_SELECT, 1, True, ml)
        If Not db Is Nothing Then
            If q.pos_sel = 0 And db.aqt_type = "R" Then
                q.pos_sel = FindKeyword(sqlu, "SEL", 1, True, ml)
                If q.pos_sel > 0 Then vb6 = 5
            End If
        End If

        ' Statements without SELECT end here, so collist, tablist and the clause fields keep their
        ' empty defaults.
        If q.pos_sel = 0 Then Exit Sub

        Dim poslc2 As Integer
        Dim outlen2 As Short
        Dim ucheck2 As Boolean
        Dim foundquote As Boolean
        Dim word2 As String

        ' Text before SELECT becomes the wrapper and sets stmt_type "O". When the character findnb
        ' reports is "(", findstring locates its closing ")"; the wrapper then also keeps the text
        ' after it, and sqlu is cut just before that ")".
        If q.pos_sel > 1 Then
            poslc2 = q.pos_sel - 1
            outlen2 = -1
            ucheck2 = False

            p1 = findnb(sqlu, poslc2, outlen2, ucheck2)
            If p1 > 0 Then 'Bracket preceds Select. If this is a wrapper. add it to the wrapper
                q.wrapper = Left(sqlu, q.pos_sel - 1) & "$sql"
                q.stmt_type = "O"
                If Mid(sqlu, p1, 1) = "(" Then
                    p1 = findstring(sqlu, p1, outlen, ")", True, "", False, "", ml, False, False, False, True)
                    If p1 > 1 Then
                        q.wrapper = Left(sqlu, q.pos_sel - 1) & "$sql" & Mid(sqlu, p1)
                        sqlu = Mid(sqlu, 1, p1 - 1)
                    End If
                End If
            End If
        End If

        foundquote = False
        If Not db Is Nothing Then
            'look for a command terminator pattern at the end of the sql
            For Each x As AQTDBGroup.AQTsqlparse In db.db_group.sqlparse
                If x.location = AQT_END Then
                    p1 = findstring(sqlu, 1, outlen, " " & x.word1, False, "", False, "", False, True, False, False, True)
                    If p1 > 0 Then 'found a pattern
                        ' Steps past the leading space that was searched for, so p1 points at
                        ' word1.
                        p1 = p1 + 1
                        word2 = x.word2
                        If word2 = "" Then
                            foundquote = True
                        Else
                            If word2 = "NUM" Then
                                foundquote = IsNumeric(get_next_word(sqlu, p1))
                            Else
                                foundquote = (get_next_word(sqlu, p1) = x.word2)
                            End If
                        End If
                        If foundquote Then
                            q.EndBit = Mid(sqlu, p1)
                            sqlu = Mid(sqlu, 1, p1 - 1)
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' Without FROM the table clause starts at Len(sqlu)+1, so tablist comes out empty.
        q.pos_from = findstring(sqlu, q.pos_sel, outlen, " FROM ", True, "", False, "", ml, True, False, False, True)
        If q.pos_from = 0 Then q.pos_from = Len(sqlu) + 1

        posit(0) = q.pos_sel
        posit(1) = q.pos_from
        p1 = q.pos_from
        ' Each keyword is searched from the last one found, so a WHERE inside the column list is
        ' not taken as the clause start; a missing clause stays 0.
        posit(2) = FindKeyword(sqlu, "WHERE", p1, True, True)
        If posit(2) > 1 Then p1 = posit(2)
        posit(3) = FindKeyword(sqlu, "GROUP", p1, True, True)
        If posit(3) > 1 Then p1 = posit(3)
        posit(4) = FindKeyword(sqlu, "HAVING", p1, True, True)
        If posit(4) > 1 Then p1 = posit(4)
        posit(5) = FindKeyword(sqlu, "ORDER", p1, True, True)
        If posit(5) > 1 Then p1 = posit(5)
        ' End sentinel, so the last real clause runs to the end of the text.
        posit(6) = Len(sql) + 1
        For i = 0 To 6
            pos2(i) = CShort(i)
        Next
        Dim swap_text As String
        ' Sorts the positions ascending while carrying the clause index in pos2; missing clauses
        ' (0) move to the front and are skipped below.
        For i = 0 To 5
            For j = i + 1 To 6
                If posit(i) > posit(j) Then
                    swap_text = CStr(posit(i))
                    posit(i) = posit(j)
                    posit(j) = CInt(swap_text)
                    swap_text = CStr(pos2(i))
                    pos2(i) = pos2(j)
                    pos2(j) = CShort(swap_text)
                End If
            Next
        Next

        postype = 0

        ' postype starts at 0 because SELECT is the earliest keyword found; after each clause it
        ' takes the type of the next slot. Example: SELECT 1, FROM 10, WHERE 20, end 30 and three
        ' zeros sort to 0,0,0,1,10,20,30, giving collist from characters 1-9, tablist 10-19 and
        ' Where 20-29.
        For i = 1 To 6 'split the statement into its clauses
            If posit(i - 1) > 0 Then
                clause = Mid(sqlu, posit(i - 1), posit(i) - posit(i - 1))
                Select Case postype
                    Case 0
                        q.collist = Trim(Mid(clause, vb6))
                        q.pos_collist = posit(i - 1) + vb6 - 1
                    Case 1
                        q.tablist = Trim(Mid(clause, 6))
                    Case 2
                        ' Where keeps its WHERE keyword; the other clauses drop theirs by fixed
                        ' character counts (FROM, "GROUP BY", HAVING, then ORDER and BY).
                        q.Where = Trim(clause)
                        q.pos_where = posit(i - 1)
                    Case 3
                        q.group = Trim(Mid(clause, 9))
                        q.pos_group = posit(i - 1)
                    Case 4
                        q.having = Trim(Mid(clause, 7))
                        q.pos_having = posit(i - 1)
                    Case 5
                        q.order = Trim(Mid(clause, 6))
                        ' Second cut removes the "BY" left after ORDER, e.g. "BY a DESC" gives "a
                        ' DESC".
                        q.order = Trim(Mid(q.order, 3))
                        q.pos_order = posit(i - 1)
                End Select
                postype = pos2(i)
            End If
        Next i

        If Len(q.group) > 0 Then
            q.groupquery = True
            q.ReadOnly_Renamed = True
        End If

        Dim col_word As String

        foundquote = False
        If Not db Is Nothing Then
            'look for TO'word/number'... structures in the column list
            For Each x As AQTDBGroup.AQTsqlparse In db.db_group.sqlparse
                If x.location = "SEL" Then
                    If q.collist.ToUpper.StartsWith(x.word1 & " ") Then 'RawColumn = "TO 'D'... ". Is a target column definition
                        col_word = get_next_word(q.collist, 1).ToUpper()
                        If col_word = "" Then
                            Exit For
                        End If
                        word2 = x.word2
                        If word2 = "" Then
                            foundquote = True
                        Else
                            If word2 = "NUM" Then
                                foundquote = IsNumeric(col_word)
                            Else
                                foundquote = (col_word = x.word2)
                            End If
                        End If

                        If foundquote Then
                            'Take out TO 'ABC' from the start of the SELECT column list
                            ' but retain it for the where clause. This allows selecting from a variable number of 
                            ' different tables - based on that column definition.
                            If x.word2 = "" Then
                                p1 = Len(x.word1)
                            Else
                                p1 = InStr(q.collist, col_word, CompareMethod.Text) + Len(col_word) - 1
                            End If
                            q.SelBit = Left(q.collist, p1)
                            q.collist = Trim(Mid(q.collist, p1 + 1))


                            ' pos_collist is advanced by the number of characters cut off before
                            ' trimming.
                            q.pos_collist = q.pos_collist + p1
                        End If
                    End If
                End If
            Next
        End If

        ' "DISTINCT " is 9 characters; pos_collist is then reset from the position of " DISTINCT "
        ' in sqlu plus its 10 characters, the first character after it.
        If StrComp(Left(q.collist, 9), "DISTINCT ", CompareMethod.Text) = 0 Then
            q.collist = Trim(Mid(q.collist, 9))
            p1 = InStr(sqlu, " DISTINCT ", CompareMethod.Text)
            q.pos_collist = p1 + SQL_ODBC_VER
            q.distinct = True
        End If
        ' "ALL " is 4 characters, so pos_collist advances by 4.
        If q.collist.StartsWith("ALL ", StringComparison.CurrentCultureIgnoreCase) Then
            q.collist = Trim(Mid(q.collist, 4))
            q.has_all_clause = True
            q.pos_collist = q.pos_collist + 4
        End If

        If Not db Is Nothing Then
            If db.TOPClauseAllowed Then 'Remove the TOP clause  if set.
                ' Example: for "TOP 10 a, b" the first non-blank after TOP is "1" at 5, the next
                ' space is at 7, so TopClauseText is "10", collist becomes "a, b" and pos_collist
                ' grows by 7. A bracketed count ends after its ")", and PERCENT and WITH TIES are
                ' taken into the clause when they follow.
                If q.collist.StartsWith("top", StringComparison.CurrentCultureIgnoreCase) Then
                    p1 = findnb(q.collist, 4, 1, False)
                    If Mid(q.collist, p1, 1) = "(" Then
                        p1 = InStr(p1, q.collist, ")") + 1
                    Else
                        p1 = InStr(p1, q.collist, " ")
                    End If
                    If Find_Next_Word(q.collist, p1, word_start, word_end).ToLower = "percent" Then p1 = word_end + 1
                    ' WITH is consumed when it follows the count, and TIES only if it comes next.
                    If Find_Next_Word(q.collist, p1, word_start, word_end).ToLower = AQT_WITH Then 'with ties
                        p1 = word_end + 1
                        If Find_Next_Word(q.collist, p1, word_start, word_end).ToLower = "ties" Then p1 = word_end + 1
                    End If
                    q.pos_collist = q.pos_collist + p1
                    q.TopClauseText = Mid(q.collist, 4, p1 - 3).Trim()
                    q.collist = Mid(q.collist, p1 + 1).Trim()
                End If
            End If
        End If

        ' A plain InStr check skips the findstring scan when " INTO " is absent; findstring then
        ' gives the position used. A match makes this a SELECT INTO: text after the 6-character "
        ' INTO " goes to q.into and the type becomes INS.
        p2 = InStr(1, q.collist, " INTO ", CompareMethod.Text)
        If p2 > 0 Then
            p2 = findstring(q.collist, 1, outlen, " INTO ", False, "", False, "", ml, True, False, False, True)
        End If
        If p2 > 0 Then
            q.into = Trim(Mid(q.collist, p2 + 6))
            q.collist = Trim(Left(q.collist, p2 - 1))
            q.stmt_type = "I"
            q.type = "INS"
        End If


        ' splitsql_tablist_simple fills tab1, tab1_quoted and table_list from the FROM text; any
        ' count other than one table makes the query read-only.
        splitsql_tablist_simple(db, q.tablist, q.tab1, q.tab1_quoted, q.table_list)

        q.numtabs = CShort(q.table_list.Count)
        If q.numtabs <> 1 Then
            q.ReadOnly_Renamed = True
        End If

        If Left(q.tab1_quoted, 1) = "(" Then 'This code means there are too many open brackets in the From clause
            q.ReadOnly_Renamed = True
        End If

        Exit Sub
' On any error the message is passed to err_msg_debug and the sub ends, leaving q with whatever
' was set before the error; Err.Description is then set back to the saved text.
oops:
        s1 = "splitsql_queryinfo"
        s2 = Err.Description
        s4 = ""
        err_msg_debug(s1, s2, s4)
        Err.Description = s2
    End Sub

End Module
