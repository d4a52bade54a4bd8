' Lays SQL text out as indented, multi-line statements, and keeps lookup data on column types and
' foreign keys. format_sql_view and format_sql_insert hand their SELECT part to format_sql_select,
' which splits it on UNION and passes each branch to format_sql_select_one. format_sql_select_one
' calls format_sql_select again for bracketed subqueries in the FROM list. Clause keywords are
' padded to nine characters, so clause text lines up at column 9 after the caller's indent.
' get_column_typeno matches a type name against the group's type rows after normalising both with
' fix_coltype, and get_fk_addone gathers column pairs under one entry of the shared f_keys
' collection.
Imports Microsoft.Win32.TaskScheduler
Partial Module Module1

    ''' <summary>
    ''' With rewrite set, the SQL is parsed into an aqtQB and regenerated by it. Otherwise
    ''' splitsql_queryinfo splits it into clause fields in qinfo, and each field is laid out in
    ''' statement order. On any exception the input sql comes back unchanged.
    ''' </summary>
    Public Function format_sql_select_one(ByRef db As AQTDatabase, ByRef sql As String, Optional ByVal sindent As Integer = 0, Optional ByVal rewrite As Boolean = False, _
            Optional ByVal showallcols As Boolean = False) As String
        Dim i As Short
        Dim ind, outstr As String
        Dim qinfo As query_info
        Dim key As String
        Dim temp(50) As String
        Dim col_cnt As Short
        Dim foundstart As Boolean
        Dim b, e As String
        Dim bl As Boolean
        Dim clist As Collection
        Dim forc_end As Short
        Dim openb, closeb As Short
        Dim tlist As Collection
        Dim cnum As String
        Dim colname As String
        Dim q As aqtQB

        Try
            If rewrite Then
                q = New aqtQB
                q.InterpretSQL(db, sql, False)
                q.Qopt.LoadOptions(db)
                If showallcols Then q.Qopt.selast = False
                q.SetTableCorrelids(True)

                Return q.GenSQL(db, "")
            End If


            '	Set qinfo of structure type so arrays can be dimensioned
            ind = Space(sindent)
            init_query_info_type(qinfo)
            key = ""
            e = ""
            outstr = ""
            init_array(temp)
            i = 0
            col_cnt = 0
            foundstart = False
            splitsql_queryinfo(db, sql, qinfo, False, True)
            format_sql_select_one = "SELECT   " & IIf(qinfo.distinct, "Distinct ", "") & IIf(qinfo.has_all_clause, "All ", "")
            If qinfo.collist <> "" Then
                ' bl is True only when the database quotes names with square brackets, and it is
                ' passed to the column splitter; with no db it stays False.
                If Not db Is Nothing Then bl = (db.dbms_char_left = "[") And (db.dbms_char_right = "]")
                clist = splitup_line_coll(qinfo.collist, ",", True, True, True, "", bl, False, False, False, False, False, False, False)
                colname = clist(1)
                outstr = format_sql_col(colname, 0, db, sindent)
                ' In comma-after style the first column gets a trailing comma only if more columns
                ' follow. In comma-before style each later column starts with Space(8) & ",", so
                ' the comma sits in column 8 and the name starts at column 9.
                format_sql_select_one = format_sql_select_one & outstr & IIf((1 < clist.Count) And Not opt.SQL_FormatCommaBeforeColname.value, ",", "")
                For i = 2 To clist.Count
                    colname = clist.Item(i)
                    outstr = format_sql_col(colname, 9, db, sindent)
                    If opt.SQL_FormatCommaBeforeColname.value Then
                        format_sql_select_one = format_sql_select_one & vbCrLf & ind & Space(8) & "," & outstr
                    Else
                        format_sql_select_one = format_sql_select_one & vbCrLf & ind & Space(9) & outstr & IIf(i < clist.Count, ",", "")
                    End If
                Next
            End If

            If qinfo.into <> "" Then format_sql_select_one = format_sql_select_one & vbCrLf & ind & "INTO     " + qinfo.into

            ' Splits the table list into at most 50 entries of temp, and col_cnt receives how many
            ' were filled.
            splitsql_table_list(qinfo.tablist, 50, col_cnt, temp)
            For i = 1 To col_cnt  ' Check for IsSelect in subqueries
                If Left$(temp(i), 1) = "(" Then
                    If IsSelect(temp(i), 2) Then
                        ' Finds the bracket that closes the subquery. For "(select x from t) a"
                        ' the close is at 17, so Mid(2, 15) gives "select x from t" to format, and
                        ' ") a" is put back after it.
                        cnum = findstring(temp(i), 2, outlen, ")", True, "", False, "", False, False, False, False, True)
                        If cnum > 0 Then
                            temp(i) = "(" & format_sql_select(db, Mid$(temp(i), 2, cnum - 2), sindent + SQL_ODBC_VER, False, False) & Mid$(temp(i), cnum)
                        End If
                    End If
                End If
            Next i

            If col_cnt > 0 Then format_sql_select_one = format_sql_select_one & vbCrLf & ind & "FROM     " + temp(1)
            For i = 2 To col_cnt
                format_sql_select_one = format_sql_select_one & vbCrLf & ind & Space(9) & temp(i)
            Next

            If qinfo.Where <> "" Then
                ' Mid from 6 drops the first five characters, the WHERE keyword, so the keyword is
                ' not written twice.
                qinfo.Where = Trim(Mid(qinfo.Where, 6))
                tlist = splitup_andor(qinfo.Where)

                format_sql_select_one = format_sql_select_one & vbCrLf & ind & "WHERE    " & tlist.Item(1)
                openb = 0
                closeb = 0
                For i = 2 To tlist.Count()
                    ' openb and closeb count brackets in all pieces before the current one, so
                    ' their difference is how deeply the current connector is nested.
                    openb = openb + count_char(tlist.Item(i - 1), "(")
                    closeb = closeb + count_char(tlist.Item(i - 1), ")")
                    split_two(tlist.Item(i), " ", key, e, True)
                    ' Depth 0 pads the connector to 9 characters. Deeper levels indent four spaces
                    ' per level, with level 1 raised to 5, and pad the connector to 4. So "and" at
                    ' depth 0 gives "AND" plus 6 spaces, and "or" at depth 1 gives 5 spaces, "OR"
                    ' and 2 spaces; both put the condition at column 9.
                    forc_end = (openb - closeb) * 4
                    If forc_end = 4 Then forc_end = 5
                    If forc_end < 0 Then forc_end = 0
                    b = Space(IIf(forc_end = 0, 9, 4) - Len(key))
                    format_sql_select_one = format_sql_select_one + vbCrLf & ind & Space(forc_end) + UCase(key) + b + e
                Next
            End If

            ' Items are split on commas and then wrapped into chunks of about 80 characters.
            If qinfo.group <> "" Then format_sql_select_one = format_sql_select_one + vbCrLf & ind & "GROUP BY " + split_into_chunks(splitup_line_coll(qinfo.group, ",", True, True, True, "", False, False, False, False, False, False, False, False), 80, SQL_ODBC_VER)

            If qinfo.having <> "" Then
                tlist = splitup_andor(qinfo.having)
                format_sql_select_one = format_sql_select_one & vbCrLf & ind & "HAVING   " & tlist.Item(1)
                ' HAVING connectors always pad to 9 characters and, unlike WHERE, ignore bracket
                ' depth.
                For i = 2 To tlist.Count
                    split_two(tlist.Item(i), " ", key, e, True)
                    format_sql_select_one = format_sql_select_one + vbCrLf & ind & UCase(key) + Space(9 - Len(key)) & e
                Next
            End If

            If qinfo.order <> "" Then format_sql_select_one = format_sql_select_one & vbCrLf & ind & "ORDER BY " + split_into_chunks(splitup_line_coll(qinfo.order, ",", True, True, True, "", False, False, False, False, False, False, False, False), 80, SQL_ODBC_VER)

            ' EndBit goes on its own line with no indent.
            If qinfo.EndBit <> "" Then format_sql_select_one = format_sql_select_one + vbCrLf + qinfo.EndBit

        Catch ex As Exception
            err_msg_debug("format_sql_one", ex.Message, "")
            format_sql_select_one = sql
        End Try
    End Function

    ''' <summary>
    ''' Each piece from the " union " split is cut where AQT_SELECT first appears, matched without
    ''' regard to case. The text before that point, such as "all ", is kept as union_word.
    ''' </summary>
    Public Function format_sql_select(ByRef db As AQTDatabase, ByRef sql As String, Optional ByVal indent As Integer = 0, Optional ByVal rewrite As Boolean = False, Optional ByVal showallcols As Boolean = False) As String
        On Error GoTo L0
        Dim unions As Collection
        Dim one_sel, word, union_word As String
        Dim pos As Integer
        format_sql_select = ""
        unions = splitup_line_coll(sql, " union ", True, True, True, "", False, True, False, False, False, False, False, False)

        For Each one_sel In unions
            pos = InStr(1, one_sel, AQT_SELECT, CompareMethod.Text)
            If pos > 0 Then
                union_word = Mid(one_sel, 1, pos - 1)
                one_sel = Mid(one_sel, pos)
            Else
                union_word = ""
            End If
            word = format_sql_select_one(db, one_sel, indent, rewrite, showallcols)
            ' The first branch has no prefix. Each later branch gets a line "UNION " & union_word
            ' before it, so "all select ..." shows as "UNION all".
            If format_sql_select <> "" Then word = ("UNION " & union_word & vbCrLf & word)
            format_sql_select = concat(format_sql_select, word, vbCrLf)
        Next
        Exit Function
L0:
        ' On error the input sql is returned unchanged.
        err_msg_simple("format_sql_sel", Err.Description, "")
        format_sql_select = sql
    End Function

    ''' <summary>
    ''' Handles both INSERT ... VALUES (...) and INSERT ... SELECT. Because sql is passed ByVal,
    ''' cleaning it does not change the caller's text, and when neither form is found the original
    ''' text is returned.
    ''' </summary>
    Public Function format_sql_insert(ByRef db As AQTDatabase, sql As String) As String
        On Error GoTo L0
        Dim chunkcnt As Short = 0
        Dim word As String = ""
        Dim pos As Integer = 0
        Dim ins, vals, colbit, selbit As String
        Dim cols As Collection = Nothing
        Dim vals_list As Collection = Nothing

        'check for insert() values ()
        format_sql_insert = sql
        selbit = ""
        ins = ""

        sql = clean_text3(sql, 10000, False)
        ' pos points at the space before "values"; pos + 6 falls inside the keyword, so
        ' text_between_brak reads the bracketed value list that follows.
        pos = findstring(sql, 1, outlen, " values", True, "", False, "", False, True, False, False, True)
        If pos > 0 Then
            vals = text_between_brak(sql, pos + 6)
        Else
            vals = ""
            pos = findstring(sql, 1, outlen, " select", True, "", False, "", False, True, False, False, True)
            If pos > 0 Then
                selbit = Trim(Mid(sql, pos + 1))
            End If
        End If

        If vals = "" And selbit = "" Then Return format_sql_insert

        ' pos comes from whichever keyword search matched, so ins holds everything before VALUES
        ' or SELECT.
        ins = Left(sql, pos - 1)
        ' A bracketed column list in the head is laid out one name per line, and ins is cut back
        ' to the text before its "(".
        colbit = text_between_brak(ins, 1)
        If colbit <> "" Then
            ins = text_before(ins, "(")
        End If
        format_sql_insert = ins

        If colbit <> "" Then

            format_sql_insert = format_sql_insert + "("
            ' The column names are kept in vals_list so that each value line can later name its
            ' column in a trailing comment.
            vals_list = splitup_line_coll(colbit, ",", True, True, True, "", False, False, False, False, False, False, False, False)
            For chunkcnt = 1 To vals_list.Count
                format_sql_insert = format_sql_insert & vbCrLf & Space(9) & vals_list.Item(chunkcnt) & IIf((chunkcnt < vals_list.Count), ",", ")")
            Next
        End If

        ' A SELECT source is formatted at indent 0 and closes the statement, because vals is empty
        ' on that path.
        If selbit <> "" Then format_sql_insert = format_sql_insert & vbCrLf & format_sql_select(db, selbit, 0, False, False)
        If vals = "" Then
            Exit Function
        End If


        cols = splitup_line_coll(vals, ",", True, True, True, "", False, False, False, False, False, False, False, False)
        format_sql_insert = format_sql_insert + vbCrLf + "Values("
        For chunkcnt = 1 To cols.Count
            ' Pads with 50 minus the value length, at least 1 space, so short values get their
            ' column comments roughly lined up. For example, "'abc'" (5 characters) gets 45
            ' spaces.
            pos = 50 - Len(cols.Item(chunkcnt))
            If pos < 1 Then pos = 1
            word = ""
            ' A comment is added only when a column list exists and has an entry at this position;
            ' surplus values get no comment.
            If Not vals_list Is Nothing Then If chunkcnt <= vals_list.Count Then word = Space(pos) & "-- " & vals_list.Item(chunkcnt)
            format_sql_insert = format_sql_insert & vbCrLf & Space(9) & cols.Item(chunkcnt) & IIf(chunkcnt < cols.Count, ",", ")") & word
        Next

        format_sql_insert = format_sql_insert + vbCrLf
        Exit Function
L0:
        err_msg_simple("format_sql_insert", Err.Description, "")
    End Function

    ''' <summary>
    ''' Splits a view definition into a header and a SELECT body. The header's column list goes one
    ''' name per line, the body goes through format_sql_select, and a trailing WITH CHECK or WITH
    ''' READ clause is put back on its own line.
    ''' </summary>
    Public Function format_sql_view(ByRef db As AQTDatabase, ByRef sql As String) As String
        Dim temppos As Integer
        Dim temp, topl, botl, tempwords(2), otherupd As String
        Dim colnames, lastbit, select_bit As String
        On Error GoTo L0
        Dim i As Short
        temppos = 0
        topl = ""
        botl = ""
        init_array(tempwords)
        ' Find the start of the select bit of the query
        lastbit = ""
        otherupd = ""
        colnames = ""
        select_bit = ""
        format_sql_view = ""
        ' The body start is searched in order: " select ", then "(select ", and for aqt_type "R"
        ' also " sel ".
        temppos = findstring(sql, 1, outlen, " select ", False, "", False, "", False, True, False, False, True)
        If temppos = 0 Then temppos = findstring(sql, 1, outlen, "(select ", False, "", False, "", False, True, False, False, True)
        If (temppos = 0) And (db.aqt_type = "R") Then
            temppos = findstring(sql, 1, outlen, " sel ", False, "", False, "", False, True, False, False, True)
        End If
        If temppos > 0 Then
            topl = Left$(sql.ToString, temppos)
            botl = Mid$(sql.ToString, temppos + 1)
            ' The first "(" in the header starts the column list. colnames holds the header up to
            ' and including that bracket.
            temppos = InStr(topl, "(")
            If temppos > 0 Then
                colnames = Mid$(topl, 1, temppos)
                topl = Mid$(topl, temppos + 1)
                ' Removing comments and making return at a space to make things easy...
                topl = clean_text(topl, 0)
                temppos = InStr(1, topl, ")")
                If temppos > 0 Then
                    otherupd = Left$(topl, temppos - 1)
                    topl = Mid$(topl, temppos)
                    ' Splits into the module-level words array and words_count, then rejoins the
                    ' names with nine-space indents and comma plus newline.
                    words_count = splitup_line_simple(otherupd, ",", 1000, words, True, False, True, False, "", False, False, False)
                    otherupd = ""
                    For i = 1 To words_count
                        otherupd = otherupd & Space(9) & words(i) & IIf(i < words_count, "," & vbCrLf, "")
                    Next
                End If
                topl = colnames & vbCrLf & otherupd & topl
            End If
            ' Looks for the last " with " in the body. It is held back as lastbit only if the next
            ' words are "check" (first or second word) or "read" as the first word. For example, "
            ' with cascaded check option" has "check" as its second word. This keeps the clause
            ' out of the SELECT formatter.
            temppos = InStrRev(botl, " with ", , CompareMethod.Text)
            If temppos > 0 Then
                temp = Mid$(botl, temppos + 6)
                splitup_line_simple(temp, " ", 2, tempwords, True, True, True, True, "", False, False, False)
                If StrComp(tempwords(1), "check", CompareMethod.Text) = 0 Or StrComp(tempwords(2), "check", CompareMethod.Text) = 0 Or StrComp(tempwords(1), "read", CompareMethod.Text) = 0 Then
                    lastbit = Mid(botl, temppos + 1)
                    botl = Left$(botl, temppos)
                End If
            End If
            select_bit = format_sql_select(db, botl, 0, False, False)
            format_sql_view = topl & vbCrLf & select_bit
            If Len(lastbit) > 0 Then format_sql_view = format_sql_view & vbCrLf & lastbit
            Exit Function
        Else
            ' No SELECT found, so the view text is returned as given.
            format_sql_view = sql
            Exit Function
        End If
L0:
        err_msg_simple("format_sql_view", Err.Description, "")
    End Function

    ''' <summary>
    ''' Returns the first row in dbg.ODBC_ColTypes whose display name matches coltype,
    ''' case-insensitively, or Nothing. Before comparing, the row name has "char(" changed to
    ''' "character(" and both sides go through fix_coltype.
    ''' </summary>
    Public Function get_column_typeno(ByRef dbg As AQTDBGroup, ByRef coltype As String) As ODBC_ColType
        Dim row As ODBC_ColType
        Dim b, temp As String
        If coltype Is Nothing Then Return Nothing
        temp = removeinbrak(coltype)
        temp = fix_coltype(temp)
        get_column_typeno = Nothing
        For Each row In dbg.ODBC_ColTypes
            b = LCase(row.disp_name)
            If b <> "" Then b = Replace(b, "char(", "character(")
            If StrComp(temp, fix_coltype(b), CompareMethod.Text) = 0 Then
                Return row
            End If
        Next
    End Function

    Public Function fix_coltype(ByVal coltype As String) As String
        Dim pos As Short
        Dim temp As String
        coltype = coltype.Trim.ToLower
        pos = InStr(coltype, "char", CompareMethod.Text)
        If pos > 0 Then
            temp = Mid$(coltype, pos + 4, 1)
            ' Only a "char" followed by "(", a space or the end of the text triggers the change,
            ' so "character" is left alone. Replace then changes every "char", so "varchar(10)"
            ' becomes "varcharacter(10)".
            If temp = "(" Or temp = " " Or temp = "" Then coltype = Replace(coltype, "char", "character")
        End If
        ' The uppercase result is harmless for matching, because get_column_typeno compares
        ' without regard to case.
        If coltype = "int" Then coltype = "INTEGER"
        Return coltype
    End Function

    ''' <summary>
    ''' Called once per column pair of a foreign key. The key's seven identity fields select an
    ''' existing f_keys entry, or a new one is created. The pair (col1 as the primary-key column,
    ''' col2 as the foreign-key column) is then appended, so a multi-column key builds up under one
    ''' object.
    ''' </summary>
    Public Sub get_fk_addone(ByRef db As AQTDatabase, ByRef newfk As fkobj, ByRef col1 As String, ByRef col2 As String)
        Dim newfkb As fkobj
        Dim newcol As fkcolobj
        Dim found As Boolean = False
        For Each newfkb In f_keys
            With newfkb
                If (.pk_dbname = newfk.pk_dbname) And (.pk_schema = newfk.pk_schema) And (.pk_tabname = newfk.pk_tabname) And (.fk_dbname = newfk.fk_dbname) _
                    And (.fk_schema = newfk.fk_schema) And (.fk_tabname = newfk.fk_tabname) And (.f_kname = newfk.f_kname) Then
                    found = True
                    Exit For
                End If
            End With
        Next
        ' The update and delete rules and the full table names are set only when the entry is
        ' created; later calls for the same key leave them as they are.
        If Not found Then
            newfkb = New fkobj
            f_keys.Add(newfkb)
            With newfkb
                .pk_dbname = newfk.pk_dbname
                .pk_schema = newfk.pk_schema
                .pk_tabname = newfk.pk_tabname
                .fk_dbname = newfk.fk_dbname
                .fk_schema = newfk.fk_schema
                .fk_tabname = newfk.fk_tabname
                .f_kname = newfk.f_kname
                .upd_rule = newfk.upd_rule
                .del_rule = newfk.del_rule
                .pk_fullname = get_tabname(db, .pk_schema, .pk_tabname, False, "", False, False, "")
                .fk_fullname = get_tabname(db, .fk_schema, .fk_tabname, False, "", False, False, "")
                .cols.Clear()
            End With
        End If
        ' Pairs are appended with no duplicate check, so repeating a call adds the same pair
        ' twice.
        newcol = New fkcolobj
        newfkb.cols.Add(newcol)
        newcol.pk_colname = col1
        newcol.fk_colname = col2
    End Sub

End Module
