' Breaks SQL text into its select-list columns and its FROM-list tables. splitsql_collist splits
' the column list on commas and replaces each "x.*" whose prefix matches a known table with that
' table's columns, loaded by splitsql_getallcols_onetab or, for a parenthesised table,
' splitsql_getallcols_expression, and added by sql_addalltablecols. splitsql_tablist_simple walks
' a FROM list piece by piece, peeling off JOIN clauses and separating table and correlation names
' into query_info.table_list_type entries. splitsql_table_list reads the module-level words array
' and words_count, so splitup_line must fill them first, and each splitup_line call overwrites the
' previous result.
Option Strict Off
Option Explicit On

Imports AQTInterface

Partial Module Module1


    ''' <summary>
    ''' Appends to sql_cols without clearing it; on an error control jumps to L1, so sql_cols may be
    ''' left holding only the items processed so far.
    ''' </summary>
    Public Sub splitsql_collist(ByRef db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sql_collist As String, ByRef sql_tabs As Collection, ByRef sql_cols As Collection, ByVal abortbutton As ToolStripButton)
        ' This is a new sub which splits the select list in two
        ' ie. it puts the select list in a table instead of a string
        ' It also expands "*" items into all column names

        Dim a, db_openquote As Boolean
        Dim msg As String
        Dim col As String
        Dim schema_unquoted As String
        Dim ct As tablist_type
        On Error GoTo L1

        If dbug Then mod_trace("splitsql_collist", sql_collist)

        If db Is Nothing Then
            db_openquote = False
        Else
            ' db_openquote records whether this dbms quotes identifiers with "[", so the comma
            ' split is told about bracket quoting; with no database it is False.
            db_openquote = (db.dbms_char_left = "[")
        End If

        For Each col In splitup_line_coll(sql_collist, ",", True, True, True, "", db_openquote, False, False, False, False, False, False, False)
            ' For an item such as "e.*", the prefix "e" goes through unformat_col_name and is then
            ' compared without regard to case, first with each table's correlation name and then
            ' with its quoted table name.
            If Right(col, 2) = ".*" Then
                schema_unquoted = unformat_col_name(db, Left(col, Len(col) - 2))
                a = False

                For Each ct In sql_tabs
                    a = StrComp(ct.correl, schema_unquoted, vbTextCompare) = 0
                    If Not a Then a = StrComp(ct.tabname_quoted, schema_unquoted, vbTextCompare) = 0

                    If a Then
                        ' 11.0.7
                        If Left(ct.tabname, 1) = "(" Then
                            splitsql_getallcols_expression(db, stat, ca, ct, True, abortbutton)
                        Else
                            splitsql_getallcols_onetab(db, stat, ca, ct, True, "", abortbutton)
                        End If
                        sql_addalltablecols(db, ct, sql_cols)
                        ' Jumping past the Add below means a matched "x.*" is replaced by the
                        ' expanded columns, and only the first matching table in sql_tabs is used.
                        GoTo next_col
                    End If
                Next ' sql_tabs
            End If
            ' Items with no matching table, including a bare "*" and an unmatched "x.*", are kept
            ' as written after trimming.
            sql_cols.Add(Trim(col))
next_col:
        Next 'sql_cols


        Exit Sub
L1:
        msg = "splitsql_collist"
        err_msg_simple(msg, Err.Description, sql_collist)
    End Sub

    Public Sub splitsql_getallcols(ByRef db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sql_tabs As Collection, Optional ByRef viewowner As String = "")
        'viewowner may be specified if database is an oracle database and the
        'user is trying to get tab cols from another schema through a view.
        For Each ct As tablist_type In sql_tabs
            ' Entries with an empty name, or with got_cols already set, are skipped, so a table
            ' whose columns are already loaded is not looked up again.
            If Len(ct.tabname) > 0 And Not ct.got_cols Then
                ' 11.0.7
                If Left(ct.tabname, 1) = "(" Then
                    splitsql_getallcols_expression(db, stat, ca, ct)
                Else
                    splitsql_getallcols_onetab(db, stat, ca, ct, True, viewowner)
                End If
            End If
        Next
    End Sub

    Public Sub splitsql_getallcols_onetab(ByRef db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sqltab As tablist_type, Optional ByRef setinsql As Boolean = True, Optional ByRef viewowner As String = "", Optional ByVal abortbutton As ToolStripButton = Nothing)


        On Error GoTo L0

        Dim owner_unquoted As String = ""
        Dim tabname_unquoted As String = ""
        Dim tabname As String = ""
        Dim a As Boolean = False

        ' split_tabname fills owner_unquoted, tabname_unquoted and tabname from the quoted name;
        ' this runs even without a database, but the early exit below then leaves sqltab without
        ' columns.
        split_tabname(db, sqltab.tabname_quoted, owner_unquoted, tabname_unquoted, sqltab.quoted, tabname, "")
        If dbug Then mod_trace("splitsql_getallcols_onetab", get_dbname(db), sqltab.tabname_quoted, tabname, owner_unquoted, tabname_unquoted, "", "", "")
        If db Is Nothing Then Exit Sub

        ' a records whether the name had no owner; it decides both the default owner below and
        ' whether the fallback lookups further down run.
        a = Len(owner_unquoted) = 0

        If a Then
            If Len(db.dbms_owner) > 0 Then
                ' If you have got a database owner,
                ' then, gather cols for the db owner"s table
                If opt.qualify_unqual_tabname(db) Then
                    ' The current user becomes the owner, with its case set by casenames: 1
                    ' upper-cases it, 2 lower-cases it, anything else keeps it as is, so a user
                    ' "scott" with casenames 1 gives "SCOTT".
                    Select Case db.casenames
                        Case 1
                            owner_unquoted = UCase(db.dbms_user)
                        Case 2
                            owner_unquoted = LCase(db.dbms_user)
                        Case Else
                            owner_unquoted = db.dbms_user
                    End Select
                Else
                    owner_unquoted = ""
                End If
            End If
        End If

        sql_get_tab_cols(db, tabname, owner_unquoted, tabname_unquoted, setinsql, stat, ca, sqltab, "", Nothing)

        ' The fallbacks only run for a name given without an owner whose first lookup found no
        ' columns.
        If a And sqltab.cols.Count = 0 Then

            ' For aqt_type "O" the view owner is tried first when one is given, then AQT_PUBLIC,
            ' each only while no columns have been found; these calls pass an empty tabname.
            If db.aqt_type = "O" Then
                If Len(viewowner) > 0 Then
                    owner_unquoted = viewowner
                    sql_get_tab_cols(db, "", owner_unquoted, tabname_unquoted, True, stat, ca, sqltab, "", Nothing)
                End If
                If sqltab.cols.Count = 0 Then
                    owner_unquoted = AQT_PUBLIC
                    sql_get_tab_cols(db, "", owner_unquoted, tabname_unquoted, True, stat, ca, sqltab, "", Nothing)
                End If
            End If
            ' For aqt_type "M" or "E" the lookup is repeated with owner "dbo", and only this call
            ' passes abortbutton on.
            If db.aqt_type = "M" Or db.aqt_type = "E" Then
                owner_unquoted = "dbo"
                ' Don"t change to fixed mq for mssql 2005?
                sql_get_tab_cols(db, tabname, owner_unquoted, tabname_unquoted, True, stat, ca, sqltab, "", abortbutton)
            End If
        End If

        ' qual_tabname is built from the last owner tried, which may be a fallback owner even when
        ' that lookup also found nothing.
        sqltab.qual_tabname = get_tabname(db, owner_unquoted, tabname_unquoted, True, tabname, False, False, "")

        Exit Sub
L0:
        err_msg_simple("getallcols_onetab", Err.Description, "")
    End Sub
    Private Sub splitsql_getallcols_expression(ByRef db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef sqltab As tablist_type, Optional ByRef setinsql As Boolean = True, Optional ByVal abortbutton As ToolStripButton = Nothing)
        ' 11.0.7
        sql_get_tab_cols(db, "", "", "", False, stat, ca, sqltab, sqltab.tabname_quoted, abortbutton)
    End Sub

    Private Sub sql_addalltablecols_old(ByRef db As AQTDatabase, ByRef tnum As Short, ByRef sql_tabs() As tablist_type, ByRef sql_colexpressions() As String, ByRef sql_colexpressions_count As Short)
        'Obsolete
    End Sub

    Private Sub sql_addalltablecols(ByRef db As AQTDatabase, ByRef sqltab As tablist_type, ByRef sql_cols As Collection)

        Dim item As String
        ' When no columns are known the star form is kept, "correl.*" or "*", so the select list
        ' still asks for every column.
        If sqltab.cols.Count = 0 Then
            If Len(sqltab.correl) > 0 Then
                item = sqltab.correl & ".*"
            Else
                item = "*"
            End If
            sql_cols.Add(item)

        Else
            ' Each column is marked as used in the SQL and added with the correlation prefix when
            ' there is one, so correlation "e" with columns id and name gives "e.id" and "e.name",
            ' subject to format_col_name's quoting.
            For Each sqlcol As sqlcolumn_type In sqltab.cols

                sqlcol.insql = True
                If Len(sqltab.correl) > 0 Then
                    item = format_col_name(db, sqltab.correl, True, False) & "."
                Else
                    item = ""
                End If
                item = item & format_col_name(db, sqlcol.colname, False, False)
                sql_cols.Add(item)

            Next
        End If
    End Sub


    Public Sub splitsql_tablist_simple(ByRef db As AQTDatabase, ByRef tablist As String, ByRef table1 As String, ByRef table1_quoted As String, ByRef table_list As Collection)

        On Error GoTo L0

        Dim p As Integer = 0

        Dim tablist_piece As String = ""
        Dim tabname As String = ""
        Dim correl As String = ""
        Dim changed As String = ""
        Dim quoted As Boolean = False
        Dim owner As String = ""
        Dim schema_unquoted As String = ""
        Dim tabname_unquoted As String = ""
        Dim tabname_unquoted_new As String = ""
        Dim tabname_quoted As String = ""
        Dim mod2 As Boolean = False
        Dim modify As Boolean = False
        Dim step_name As String = ""
        Dim tabname_out As String = ""
        Dim table As query_info.table_list_type

        step_name = "splitsql_tablist_simple"

        ' Outputs are reset first, so a caller always gets a fresh list, and table1 is empty when
        ' no piece yields a table.
        table_list.Clear()
        table1 = ""
        table1_quoted = ""

        ' An outer pair of brackets around the whole list is removed unless the inner text starts
        ' with select, so a subquery stays whole.
        If tablist.StartsWith("(") Then
            If Not Mid(tablist, 2).Trim.ToLower.StartsWith(AQT_SELECT) Then
                tablist = remove_enclosing_brackets(tablist)
            End If
        End If

        For Each tablist_piece In splitup_line_coll(tablist, ",", True, True, True, "", True, False, False, False, False, False, False, False)

            ' A comma piece can hold a chain of joins; each pass takes one table off the front and
            ' leaves the rest in tablist_piece.
            Do While Len(tablist_piece)
                p = findstring(AQTUcase(tablist_piece, True), 1, outlen, " JOIN ", True, "", False, "", False, False, False, False, True)
                ' With no JOIN left, this is the last table of the piece, and any ON or USING
                ' condition after it is cut off.
                If p = 0 Then
                    tabname_unquoted = Trim(tablist_piece)
                    p = findstring(UCase(tabname_unquoted), 1, outlen, " ON ", True, "", False, "", False, False, False, False, True)
                    If p = 0 Then
                        p = findstring(AQTUcase(tabname_unquoted, True), 1, outlen, " USING ", True, "", False, "", False, False, False, False, True)
                    End If
                    If p > 0 Then tabname_unquoted = Trim(Left(tabname_unquoted, p))
                    tablist_piece = ""
                Else
                    tabname_unquoted = Trim(Left(tablist_piece, p))
                    ' Adding 6 skips the length of " JOIN ", leaving the text after the keyword
                    ' for the next pass.
                    tablist_piece = Mid(tablist_piece, p + 6)
                    mod2 = True
                    ' Trailing join words are stripped until one whole pass removes nothing, as
                    ' the flags report removals: "emp e left outer" loses "outer" and then "left"
                    ' in the first pass, and the second pass removes nothing and ends the loop.
                    Do While mod2
                        tabname_unquoted = removefromend(tabname_unquoted, "outer", mod2)
                        tabname_unquoted = removefromend(tabname_unquoted, "inner", modify)
                        mod2 = mod2 Or modify
                        tabname_unquoted = removefromend(tabname_unquoted, "left", modify)
                        mod2 = mod2 Or modify
                        tabname_unquoted = removefromend(tabname_unquoted, "right", modify)
                        mod2 = mod2 Or modify
                        tabname_unquoted = removefromend(tabname_unquoted, "full", modify)
                        mod2 = mod2 Or modify
                    Loop
                End If
                ' A name starting with "[" has all its square brackets turned into double quotes
                ' before it is split.
                If Left(tabname_unquoted, 1) = "[" Then
                    tabname_unquoted = Replace(tabname_unquoted, "[", Chr(34))
                    tabname_unquoted = Replace(tabname_unquoted, "]", Chr(34))
                End If
                Dim db_openquote As Boolean
                If db Is Nothing Then
                    db_openquote = False
                Else
                    db_openquote = (db.dbms_char_left = "[")
                End If
                ' The first space outside quotes normally separates the table name from its
                ' correlation name.
                p = findstring(tabname_unquoted, 1, outlen, " ", True, "", False, "", db_openquote, False, False, False, True)
                If p > 0 Then
                    Dim prev_char As String = Mid(tabname_unquoted, p - 1, 1)
                    Dim n As Integer = findnb(tabname_unquoted, p, 1, False)
                    If n > 0 Then
                        Dim next_char As String = Mid(tabname_unquoted, n, 1)
                        ' When that space sits next to a dot, as in "dbo . emp e", the search
                        ' moves past the word after the dot so the qualified name stays in one
                        ' piece.
                        If next_char = "." Or prev_char = "." Then
                            n = findnb(tabname_unquoted, n + 1, 1, False)
                            If n > 0 Then
                                p = findstring(tabname_unquoted, n, outlen, " ", True, "", False, "", db_openquote, False, False, False, True)
                            End If
                        End If
                    End If
                End If
                ' No space found means there is no correlation name.
                If p = 0 Then
                    tabname = tabname_unquoted
                    correl = ""
                Else
                    ' Table name precedes Correlation name...
                    tabname = Left(tabname_unquoted, p - 1)
                    tabname_unquoted = Trim(Mid(tabname_unquoted, p + 1))

                    p = findstring(tabname_unquoted, 1, outlen, " ", True, "", False, "", False, False, False, False, True)
                    If p > 0 Then
                        ' A leading "as" is dropped so the following word becomes the correlation
                        ' name; a leading "on" means the text is a join condition, so no
                        ' correlation name is taken.
                        If StrComp(Left(tabname_unquoted, 3), "as ", vbTextCompare) = 0 Then
                            tabname_unquoted = Trim(Mid(tabname_unquoted, 4))
                            p = findstring(tabname_unquoted, 1, outlen, " ", True, "", False, "", False, False, False, False, True)
                        ElseIf StrComp(Left(tabname_unquoted, 3), "on ", vbTextCompare) = 0 Then
                            ' Watch out for "on":
                            tabname_unquoted = ""
                            p = 0
                        End If
                    End If
                    If p = 0 Then
                        correl = tabname_unquoted
                    Else
                        correl = Trim(Left(tabname_unquoted, p - 1))
                    End If
                End If

                ' sql_interpet_table_name turns the raw table and correlation text into the owner,
                ' unquoted and quoted forms; only the quoted name and correlation are stored in
                ' the list.
                sql_interpet_table_name(db, tabname & " " & correl, tabname_out, changed, correl, owner, schema_unquoted, quoted, tabname_unquoted_new, tabname_quoted)

                table = New query_info.table_list_type
                table.table = tabname_quoted
                table.correl = correl
                table_list.Add(table)
                ' Only the first table found sets table1 and table1_quoted.
                If table_list.Count = 1 Then
                    table1 = tabname_unquoted_new
                    table1_quoted = tabname_quoted
                End If
                tablist_piece = Trim(tablist_piece)
            Loop
        Next

        If dbug Then
            mod_trace(step_name, "Numtabs=" & table_list.Count, Replace(tablist, Chr(1), ";"), table1_quoted, "", "", "", "", "")
        End If

        Exit Sub
L0:

        err_msg_simple(step_name, Err.Description, "")
    End Sub

    Public Sub splitsql_table_list(ByRef tablist As String, ByRef maxtabs As Short, ByRef numtabs As Short, ByRef tabclauses() As String)
        On Error GoTo L0

        Dim numw As Short
        Dim numw_in_table As Short
        Dim characters As String
        Dim word As String
        Dim currword As String
        Dim nextword As String
        Dim p As Integer
        Dim newp As Integer
        Dim ucs As String

        numtabs = 0
        numw = 1
        splitup_line(tablist, ",", True, True)

        Do While numw <= words_count

            ' Every comma piece but the last gets its comma put back, so each clause ends as it
            ' did in the original list.
            characters = Trim(Trim(words(numw)) & Trim(IIf(numw < words_count, ",", "")))
            ' ")join" is split into ") join" so a join straight after a closing bracket is found
            ' by the search for " JOIN ".
            characters = Replace(characters, ")join", ") join", , , vbTextCompare)
            numw_in_table = 0
            nextword = 1

            Do While Len(characters)
                ucs = UCase(characters)
                ' Each search starts one past the previous match, so successive JOINs in the same
                ' piece are found in order.
                numw_in_table = findstring(ucs, numw_in_table + 1, outlen, " JOIN ", False, "", False, "", False, False, False, False, True)

                If numw_in_table = 0 Then
                    currword = Mid(characters, nextword)
                    characters = ""
                Else
                    ' The next clause normally starts at JOIN itself; when the word before it is
                    ' "outer", "inner", "left", "right" or "full" (and, after "outer", the word
                    ' before that), the start moves back to that word so the join type stays with
                    ' the table that follows.
                    newp = numw_in_table + 1
                    word = prevword(characters, CInt(numw_in_table), p, False)
                    If LCase(word) = "outer" Then
                        newp = p
                        word = prevword(characters, p - 1, p, False)
                    End If
                    Select Case LCase(word)
                        Case "inner", "left", "right", "full"
                            newp = p
                    End Select
                    currword = Mid(characters, nextword, newp - nextword)
                    nextword = newp
                End If
                numtabs = numtabs + 1
                tabclauses(numtabs) = currword

                ' tabclauses is filled from index 1 and must hold at least maxtabs entries;
                ' reaching maxtabs ends the whole split, even mid-piece.
                If numtabs >= maxtabs Then
                    Exit Sub
                End If
            Loop

            numw = numw + 1
        Loop

        Exit Sub
L0:
        err_msg_simple("splitsql_table_list", Err.Description, "")
    End Sub

    Public Sub splitup_line(ByVal inline As String, ByRef delim As String, ByRef ignorequotes As Boolean, Optional ByRef ignore_in_brak As Boolean = True)
        On Error GoTo L0

        Dim ctr As Integer
        Dim pos As Integer
        Dim dlen As Integer
        Dim c As Short

        dlen = Len(delim)

        ' All 1000 slots of words are cleared, so nothing from an earlier split survives into this
        ' one.
        For c = 1 To 1000
            words(c) = ""
        Next

        abort = False

        ' words_count stays 1000 if the loop ends without reaching the last piece, either after
        ' 1000 delimiters or when abort becomes set.
        words_count = 1000 'initialise to high value, then set to low actual value

        For ctr = 1 To 1000
            If ignorequotes Or ignore_in_brak Then
                ' findstring is used whenever quotes or brackets are to be respected; only when
                ' both flags are False is a plain InStr used.
                pos = findstring(inline, 1, outlen, delim, ignore_in_brak)
            Else
                pos = InStr(inline, delim)
            End If

            If pos = 0 Then
                words(ctr) = Trim(inline)
                ' A trailing empty piece is not counted, so "a,b," gives words "a" and "b" with
                ' words_count 2.
                If Len(words(ctr)) = 0 Then
                    words_count = ctr - 1
                Else
                    words_count = ctr
                End If
                Exit For
            End If

            ' Each piece is cut without trimming, and the rest is left-trimmed, so pieces keep any
            ' spaces before the delimiter.
            words(ctr) = Left(inline, pos - 1)
            inline = LTrim(Mid(inline, pos + dlen))

            If abort Then Exit For

        Next
        ' The slot after the last piece is blanked so a reader running one past words_count finds
        ' an empty word.
        If words_count < 1000 Then
            words(words_count + 1) = ""
        End If
        Exit Sub
L0:
        err_msg_simple("splitup_line", Err.Description, "")
    End Sub

End Module
