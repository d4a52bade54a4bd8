Partial Module ModString


    Function sql_remove_comment(ByRef db As AQTDatabase, ByRef s As String, ByRef full_line_comment As Boolean, ByRef aqtcomm As Boolean) As String
        'Remove any comment from the sql line.
        'full_line_comment is returned true if there is no sql before the comment
        'aqtcomm is true if we are in an AQT comment block such as "/*\" ..  "\*/"
        Dim commln As Short
        On Error GoTo err_handler
        full_line_comment = False
        ' A whole-line comment returns "" with full_line_comment set true.
        If iscomment(db, s, aqtcomm) Then
            sql_remove_comment = ""
            full_line_comment = True
            Exit Function
        End If
        If Not aqtcomm Then
            If InStr(s, "--") <> 0 Then
                ' The final True skips "--" inside single quotes; double-quoted text is also
                ' skipped by findstring.
                commln = findstring(s, 1, outlen, "--", False, "", False, "", False, False, False, False, True)
                If commln Then
                    If InStrRev(s, "/*", commln) <> 0 Or InStr(commln, s, "*/") <> 0 Then
                        'This must not be an sql comment but an AQT comment - ignore it
                    Else
                        'Ignore any text after the comment start
                        'and if that is all there is on the line return a null string.
                        sql_remove_comment = Left(s, commln - 1)
                        Exit Function
                    End If
                End If
            End If
        End If
        sql_remove_comment = s
        Exit Function
err_handler:
        ' The return value is never set on this path, so callers get Nothing.
        err_msg_simple("sql_remove_comment", Err.Description, "")
        Exit Function
    End Function

    Function remove_comments_from_start_of_sql(ByRef sql As String) As String
        Dim coll As Collection
        'Remove comments from the start of the sql
        'Return the SQL from the first line not starting with a comment.
        Dim l As String
        Dim is_comm As Boolean
        Dim skip_line As Boolean
        Dim scount As Short
        Dim newsql As String
        Try
            scount = 0
            newsql = ""
            is_comm = False
            coll = splitup_line_coll(sql, vbLf, False, False, False, "", False, False, False, False, False, False, False, False)
            For Each l In coll
                ' Lines are split on LF, so a trailing CR is stripped to handle CRLF input.
                l = remove_last_char(l, vbCr)
                scount = scount + 1
                If Not is_comm Then
                    If iscomment(Nothing, l, False) Or Len(Trim(l)) = 0 Then
                        skip_line = True
                    Else
                        'First line which is not a comment found
                        If scount = 1 Then
                            ' If the first line is already SQL, the original text is returned
                            ' unchanged, line endings included.
                            Return sql
                        End If
                        ' Once the first SQL line is found, every later line is kept, including
                        ' comments and blank lines.
                        is_comm = True
                        skip_line = False
                    End If
                End If
                If is_comm Or Not skip_line Then
                    ' Lines are rejoined with CRLF, so LF-only input comes back with CRLF. If
                    ' every line is a comment or blank, "" is returned.
                    newsql = concat(newsql, l, vbCrLf)
                End If
            Next
            Return newsql

        Catch ex As Exception
            err_msg_simple("remove_comments_from_start_of_sql", ex.Message, "")
        End Try
        ' On an exception the input is returned unchanged.
        Return sql
    End Function

    ''' <summary>
    ''' Returns the 1-based position of delim in inline, or 0. in_dquote, in_squote and in_comm are
    ''' ByRef so quote and block-comment state carry across calls line by line.
    ''' </summary>
    Function scan_for_delim(ByRef db As AQTDatabase, ByRef inline As String, ByVal delim As String, ByRef spos As Integer, ByRef scan_forward As Boolean, ByRef in_dquote As Boolean, ByRef in_squote As Boolean, ByRef in_comm As Boolean, ByRef delim_length As Short) As Integer
        Dim endpos As Long
        Dim s As String
        Dim startpos As Long
        Dim i As Long
        Dim stepi As Long
        Dim full_comm As Boolean
        Dim aqtcomm As Boolean
        On Error GoTo err_handler
        full_comm = False
        aqtcomm = False
        scan_for_delim = 0
        If iscomment(db, inline, False) Then
            Exit Function
        End If
        ' Comments are stripped only for backward scans; a forward scan tracks them through
        ' in_comm.
        If Not scan_forward Then
            inline = sql_remove_comment(db, inline, full_comm, aqtcomm)
        End If
        If Len(inline) = 0 Then Exit Function
        If delim = "/" Then
            ' "/" and "go" count only in column 1, and only when scanning from the line start or
            ' backwards.
            If spos <= 1 Or Not scan_forward Then
                'This is a special routine to handle the oracle "/" command.
                If Left(inline, 1) = "/" And Mid(inline, 2, 1) <> "*" Then
                    scan_for_delim = 1
                    delim_length = 1
                End If
            End If
            Exit Function
        End If
        If delim = "go" Then
            If spos <= 1 Or Not scan_forward Then
                'This is a special routine to handle the ms server "go" command.
                If LCase(Left(inline, 2)) = "go" Then
                    scan_for_delim = 1
                    delim_length = 2
                    ' A backward scan reports 2 here, not 1.
                    If Not scan_forward Then
                        scan_for_delim = 2
                        Exit Function
                    End If
                End If
            End If
            Exit Function
        End If
        If delim = " " Then
            'Have a space as a delimiter???!!
            Exit Function
        End If
        If scan_forward Then
            startpos = spos
            endpos = Len(inline)
            stepi = 1
        Else
            startpos = spos
            endpos = 1
            stepi = -1
        End If
        For i = startpos To endpos Step stepi
            s = Mid(inline, i, 1)
            ' Each character is compared with the whole delim, so only a single-character delim
            ' can match in this loop.
            If s = delim Then
                If Not in_dquote And Not in_squote And Not in_comm Then
                    scan_for_delim = i
                    delim_length = Len(delim)
                    Exit Function
                End If
            Else
                If s = "'" Then
                    ' Check for the Access single Quote Delimiter
                    If Not db Is Nothing Then
                        ' For aqt_type "Y", a quote preceded by "\" inside a single-quoted string
                        ' does not end the string.
                        If db.aqt_type = "Y" And in_squote Then
                            ' Note - Sybase with quoted identifier on can also use single quote for quoting strings
                            If i > 1 Then
                                If (Mid(inline, i - 1, 1) = "\") Then
                                    ' hit single quote Has Escape!!!!
                                    GoTo stillInString
                                End If
                            End If
                        End If
                    End If
                    If Not in_dquote And Not in_comm Then in_squote = Not in_squote
                Else
                    If s = Chr(34) Then
                        If Not in_squote And Not in_comm Then in_dquote = Not in_dquote
                    Else
                        If s = "/" Then
                            If Mid(inline, i + 1, 1) = "*" And Not in_dquote And Not in_squote Then in_comm = scan_forward
                        Else
                            If s = "*" Then
                                If Mid(inline, i + 1, 1) = "/" And Not in_dquote And Not in_squote Then in_comm = Not scan_forward
                            Else
                                If s = "-" Then
                                    ' Outside quotes and block comments, the rest of the line is a
                                    ' comment, so no delimiter is reported.
                                    If Mid(inline, i + 1, 1) = "-" And Not in_dquote And Not in_squote And Not in_comm Then
                                        'A -- comment gives no end delim
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
stillInString:
        Next i
        Exit Function
err_handler:
        err_msg_simple("get_sql_line", Err.Description, "")
        Exit Function
    End Function


    Function replace_delim(ByRef v As String) As String
        Dim inst, inend As Integer
        Dim val, y As String
        val = v
        inst = 1
        Do While inst <> 0
            inst = InStr(inst, val, "[")
            If inst > 0 Then
                inend = InStr(inst, val, "]")
                If inend > 0 Then
                    y = Mid(val, inst + 1, inend - inst - 1)
                    y = batch_delim_decode(y)
                    ' The brackets are removed and the decoded text put in their place, e.g.
                    ' "a[x]b" becomes "a" + batch_delim_decode("x") + "b".
                    val = Left(val, inst - 1) + y + Mid(val, inend + 1)
                    ' The scan moves past the decoded text so it is not decoded again.
                    inst = inst + Len(y)
                    If Len(y) = 0 Then inst = inst + 1
                Else
                    ' An unmatched "[" ends processing and leaves the rest as it is.
                    inst = 0
                End If
            End If
        Loop
        replace_delim = val
    End Function

    Function replace_delimiters(ByVal s As String) As String
        ' CRLF is replaced as a pair first; a lone CR or LF is left as it is.
        s = Replace(s, vbCrLf, "<cr>")
        s = Replace(s, vbTab, "<t>")
        s = Replace(s, ";", "<s>")
        s = Replace(s, ",", "<c>")
        s = Replace(s, Chr(34), "<dquote>")
        replace_delimiters = s
    End Function

    Function replace_delimitersQ(ByVal s As String) As String
        'Replace delimiters + quotes
        If s Is Nothing Or s = "" Then Return ""
        s = Replace(s, "'", "<sq>")
        Return replace_delimiters(s)
    End Function

    Function unreplace_delimitersQ(ByVal s As String) As String
        'Unreplace delimiters + quotes
        If s Is Nothing Or s = "" Then Return ""
        s = Replace(s, "<sq>", "'")
        ' Only "<sq>" is restored here; the other tokens are passed to replace_adm_strings.
        Return replace_adm_strings(s)
    End Function


    Function replace_outside_quotes(ByVal s As String, ByVal from_string As String, ByVal to_string As String, ByVal delim As String) As String
        'Replace the from_string with the to_string only in areas where the delim is in contact with the text
        Dim sq As String
        Dim pos1, pos2 As Integer
        If s = from_string Then
            Return to_string
        End If
        sq = s
        pos1 = 1
        pos2 = 1
        ' pos 1 and 2 are the lt and gt end (0 if no gt)

        Do While pos2 > 0 And pos1 > 0
            pos2 = InStr(pos1, s, delim)
            If pos2 = 0 Then
                'Nothing more to do
                sq = Left(sq, pos1) & Replace(Mid(sq, pos1 + 1), from_string, to_string)
                Return sq
            End If
            'Found a delim - lets do the replace
            sq = replace_range(sq, from_string, to_string, pos1, pos2, pos2)

            'Next piece to process
            pos1 = InStr(pos2 + 1, sq, delim, CompareMethod.Text)
        Loop
        Return sq
    End Function


    Function replace_range(ByVal s As String, ByVal from_string As String, ByVal to_string As String, ByVal spos As Integer, ByVal epos As Integer, ByRef new_epos As Integer) As String
        Dim s1, s2, s3 As String
        If spos > 1 Then
            s1 = Left(s, spos - 1)
        Else
            s1 = ""
        End If
        ' Replacement is limited to positions spos..epos inclusive. For example, "aXbXc" with X to
        ' YY over 1..3 gives "aYYbXc" with new_epos 4.
        s2 = Replace(Mid(s, spos, epos - spos + 1), from_string, to_string)
        s3 = Mid(s, epos + 1)
        new_epos = Len(s1) + Len(s2)
        Return s1 & s2 & s3
    End Function

    Sub addstring(ByRef s As String, ByRef addstring As String, ByRef strpos As Integer)
        Dim j As Integer
        If Len(s) = 0 Then
            ' s is a space-padded buffer and strpos is the next 1-based write position, so the
            ' caller must trim the padding.
            s = Space(1000)
        End If
        If strpos = 0 Then
            strpos = 1
        End If
        j = strpos + Len(addstring)
        If j > Len(s) Then
            ' Growth doubles the buffer and adds room for addstring. For example, 1000 chars with
            ' 10 added at 995 grows the buffer to 2010.
            s = s + Space(Len(s) + Len(addstring))
        End If
        Mid(s, strpos) = addstring
        strpos = strpos + Len(addstring)
        Exit Sub
    End Sub

    Function concat(ByRef s As String, ByRef addstring As String, Optional ByRef delim As String = vbCrLf) As String
        ' No delimiter is added while s is empty. An empty addstring still adds a delimiter when s
        ' is not empty.
        If Len(s) > 0 Then
            concat = s + delim + addstring
        Else
            concat = addstring
        End If
    End Function

    Sub copy_array(ByRef from_array() As String, ByRef to_array() As String, ByRef numentries As Short)
        Dim i As Short
        ' Indices 0 to numentries inclusive are copied, so to_array must have at least that upper
        ' bound.
        For i = 0 To numentries
            to_array(i) = from_array(i)
        Next i
    End Sub

    Function delimited_list(ByRef arr() As String, Optional ByRef delim As String = ", ", Optional ByRef numentries As Short = 0, Optional ByRef enquote As Boolean = False) As String
        Dim i As Short
        Dim amax As Short
        Dim s, v As String
        ' Index 0 is never included, and numentries 0 means up to UBound(arr).
        If numentries = 0 Then
            amax = UBound(arr)
        Else
            amax = numentries
        End If
        s = ""
        'Need to do this in reverse so that if appropriate a concatenate is done in the right way, ie.. not reversed!
        For i = amax To 1 Step -1
            ' Building from the end drops trailing empty entries but keeps inner ones. For
            ' example, "a", "", "b", "" gives "a, , b".
            If Len(s) > 0 Or Len(arr(i)) > 0 Then
                v = arr(i)
                If enquote Then
                    ' Only values that contain the delimiter are put in double quotes.
                    If InStr(v, delim) > 0 Then
                        v = Chr(34) + arr(i) + Chr(34)
                    End If
                End If
                If Len(s) = 0 Then
                    s = v
                Else
                    s = v + delim + s
                End If
            End If
        Next i
        delimited_list = s
    End Function

    Function delimited_list_obj(ByRef obj As Collection, Optional ByRef delim As String = ", ", Optional ByRef enquote As Boolean = False) As String
        Dim v As Object
        Dim s, es As String
        delimited_list_obj = ""
        s = ""
        For Each v In obj
            ' The delimiter is added only after a non-empty result, so a leading empty item
            ' vanishes. For example, "", "a" gives "a".
            If s <> "" Then
                s = s & delim
            End If
            es = v.ToString
            If enquote Then
                If InStr(es, delim) > 0 Then
                    es = Chr(34) + es + Chr(34)
                End If
            End If
            s = s & es
        Next v
        delimited_list_obj = s
    End Function

    Function delimited_list_int(ByRef arr() As Short, Optional ByRef delim As String = ", ") As String
        Dim i As Short
        Dim s As String
        s = ""
        For i = 1 To UBound(arr)
            ' Index 0 and values that are zero or negative are left out.
            If arr(i) > 0 Then
                If Len(s) = 0 Then
                    s = CStr(arr(i))
                Else
                    s = s + delim + CStr(arr(i))
                End If
            End If
        Next i
        delimited_list_int = s
    End Function

    Function fixedlen(ByRef s As String, ByRef l As Short) As String
        Dim v As String
        Dim p As Integer
        p = l - Len(s)
        v = s
        ' Shorter strings are padded on the right; longer ones are returned untruncated.
        If p > 0 Then
            v = v + Space(p)
        End If
        fixedlen = v
    End Function

    Function findstring(ByRef fstring As String, ByVal spos As Integer, ByRef outlen As Short, ByRef sstring As String, ByRef ignoreinbrak As Boolean, Optional ByRef sstring2 As String = "", Optional ByRef fdelim As Boolean = False, Optional ByRef xstring As String = "", Optional ByRef ignoreinsquarebrak As Boolean = False, Optional ByRef ignorecase As Boolean = False, Optional ByVal ignore_in_curly_brak As Boolean = False, Optional HasEscapeChars As Boolean = False, Optional IgnoreInSingleQuote As Boolean = True) As Integer
        'This function has been modified 23 Mar 94 to allow the last spos to be incremented by 1 - 
        '  was giving problems when the search string finished with the desired search char
        'It has also been modified 26 Mar 94 to cope with double quotes and the string being terminated 
        '  with a doubles quote and the sstring being only for single chars
        'Returns the next occurance of sstring allowing for the ignoreinbrak and double quote strings etc
        'with the param of outlen giving the actual length of the string
        '  in case there are multiple strings that may have been found
        'This finds the match to the rightmost string
        'Full string matches are only found if there is a space before or after the string
        'The string is NOT necesarily returned with any leading or trailing space
        'Any string between "'" are ignored
        'ignoreinbrak if true causes this to ignore a string in ()
        'fdelim causes it to fund the first instance of a delimeter in the string
        ' unless ignoreinbrak is in force
        'xstring is used in this case.
        Dim delimloc As Integer
        Dim epos As Integer
        Dim tpos As Integer
        Dim dqpos As Integer
        Dim bpos As Integer
        Dim ebpos As Integer
        Dim cbpos As Integer
        Dim ecbpos As Integer
        Dim t_justin_bpos As Integer
        Dim t_justin_sbpos As Integer
        Dim t_in_icurbrak As Integer
        Dim slen As Short
        Dim icase As Short
        Dim checkin, checkinsbrak, checks As Boolean
        Dim in_dquote As Short
        Dim in_brak As Short
        Dim in_sbrak As Short
        Dim in_cbrak As Short
        Dim in_xbrak As Short
        If ignorecase Then
            icase = 1
        Else
            icase = 0
        End If
        in_dquote = 0
        in_brak = 0
        in_sbrak = 0
        in_cbrak = 0
        in_xbrak = 0
        findstring = 0
        ' With ignoreinbrak and a search for ")", nested pairs are counted so that inner closing
        ' brackets are passed over.
        checkin = ignoreinbrak And sstring = ")"
        checkinsbrak = ignoreinsquarebrak And sstring = "]"
        checks = Len(sstring2) > 0

        Do While True
            ' While inside a tracked bracket level, only the interfering characters are searched
            ' until the level closes.
            If in_dquote = 0 And in_brak = 0 And in_sbrak = 0 And in_xbrak = 0 Then
                If Len(sstring) > 0 Then
                    ' icase 1 makes InStr compare as text (case-insensitive) and 0 compares
                    ' binary; sstring2 is always compared as text.
                    epos = InStr(spos, fstring, sstring, icase)
                Else
                    epos = 0
                End If
                slen = 1
                If checks Then
                    dqpos = InStr(spos, fstring, sstring2, CompareMethod.Text)
                    If dqpos > 0 Then
                        ' When both strings occur, the one that starts later is used.
                        If epos = 0 Or dqpos > epos Then
                            epos = dqpos
                            slen = Len(sstring2)
                        End If
                    End If
                End If
                If epos = 0 Then
                    Exit Function
                End If
            Else
                epos = 0
            End If
            'Search for other strings that may interfere.
            bpos = 0
            ebpos = 0
            delimloc = 0
            t_justin_sbpos = 0
            t_in_icurbrak = 0
            If IgnoreInSingleQuote Then
                dqpos = InStr2(spos, fstring, "'", epos)
            End If
            t_justin_bpos = InStr2(spos, fstring, Chr(34), epos)
            If ignoreinbrak Then
                bpos = InStr2(spos, fstring, "(", epos)
                ebpos = InStr2(spos, fstring, ")", epos)
            End If
            If ignoreinsquarebrak Then
                cbpos = InStr2(spos, fstring, "[", epos)
                ecbpos = InStr2(spos, fstring, "]", epos)
            End If
            If ignore_in_curly_brak Then
                t_justin_sbpos = InStr2(spos, fstring, "{", epos)
                t_in_icurbrak = InStr2(spos, fstring, "}", epos)
            End If
            'Search for the next delimiter char if required
            If fdelim Then
                xstring = ""
                If xstring <> "" Then
                    delimloc = InStr(spos, fstring, xstring, CompareMethod.Text)
                End If
            End If
            'Now have the set of break strings - look for the first
            'Put in some dummy value as dummy values

            tpos = Len(fstring) + 1
            ' tpos becomes the smallest positive candidate position; Len(fstring) + 1 means none
            ' was found, which gives a result of 0 with outlen 1.
            If epos > 0 Then
                tpos = epos
            End If
            If t_justin_bpos > 0 And t_justin_bpos < tpos Then tpos = t_justin_bpos
            If dqpos > 0 And dqpos < tpos Then tpos = dqpos
            If bpos > 0 And bpos < tpos Then tpos = bpos
            If ebpos > 0 And ebpos < tpos Then tpos = ebpos
            If delimloc > 0 And delimloc < tpos Then tpos = delimloc
            If cbpos > 0 And cbpos < tpos Then tpos = cbpos
            If ecbpos > 0 And ecbpos < tpos Then tpos = ecbpos
            If t_justin_sbpos > 0 And t_justin_sbpos < tpos Then tpos = t_justin_sbpos
            If t_in_icurbrak > 0 And t_in_icurbrak < tpos Then tpos = t_in_icurbrak


            If HasEscapeChars Then
                ' need to be sure that the delimiter isn't escaped
                If tpos <> epos And tpos > 1 Then
                    If Mid(fstring, tpos - 1, 1) = "\" Then
                        ' Note: don't handle adjacent quotes "\"" ---- escape followed by closing quote
                        spos = tpos + 1
                        Continue Do
                    End If
                End If

            End If
            If tpos = Len(fstring) + 1 Then
                findstring = 0
                outlen = 1
                Exit Function
            End If
            ' Select Case takes the first case that equals tpos, so when two candidates share a
            ' position (epos and dqpos when searching for "'") the search string match wins over
            ' the quote handling.
            Select Case tpos
                Case epos
                    ' Just got the end string - check if it is in there
                    If checkinsbrak Then
                        epos = epos
                    End If

                    If checkin And in_brak > 0 Then
                        in_brak = in_brak - 1
                    End If
                    If checkinsbrak And in_cbrak > 0 Then
                        in_cbrak = in_cbrak - 1
                    End If
                    ' A match is accepted only when no double quote, round, square or curly
                    ' bracket level is still open.
                    If in_dquote = 0 And in_brak = 0 And in_sbrak = 0 And in_cbrak = 0 And in_xbrak = 0 Then
                        'Ok found the string required
                        findstring = tpos + (slen - 1)
                        outlen = Len(sstring)
                        Exit Function
                    End If
                Case dqpos
                    'Found a single quote - extract any string
                    If HasEscapeChars Then
                        tpos = FindNextChar(fstring, "'", tpos + 1, True)
                    Else
                        tpos = InStr(tpos + 1, fstring, "'")
                    End If
                    ' An unterminated single-quoted string ends the search with 0.
                    If tpos = 0 Then Exit Function
                Case t_justin_bpos
                    'Found a double quote - extract any string
                    If HasEscapeChars Then
                        tpos = FindNextChar(fstring, Chr(34), tpos + 1, True)
                    Else
                        tpos = InStr(tpos + 1, fstring, Chr(34))
                    End If
                    If tpos = 0 Then Exit Function
                Case bpos
                    If in_dquote = 0 And in_sbrak = 0 Then in_brak = in_brak + 1
                Case ebpos
                    If in_dquote = 0 And in_sbrak = 0 And in_brak > 0 Then in_brak = in_brak - 1
                Case delimloc
                    'Ok found the character
                    findstring = tpos + (slen - 1)
                    outlen = Len(xstring)
                    Exit Function
                Case cbpos
                    If in_sbrak = 0 Then in_cbrak = in_cbrak + 1
                Case ecbpos
                    If in_sbrak = 0 And in_cbrak > 0 Then in_cbrak = in_cbrak - 1
                Case t_justin_sbpos
                    If in_cbrak = 0 Then in_xbrak = in_xbrak + 1
                Case t_in_icurbrak
                    If in_cbrak = 0 Then
                        If in_xbrak > 0 Then in_xbrak = in_xbrak - 1
                    End If
                Case Else
            End Select
            ' After a quoted string tpos is its closing quote, so the scan resumes after the
            ' closing quote.
            spos = tpos + slen

        Loop
    End Function

    Private Function FindNextChar(ByVal fstring As String, ByVal sstring As String, ByVal spos As Integer, ByVal HasEscapeChar As Boolean) As Integer
        'This attempts to find the next character within a string despite an escape character.
        Dim endpos As Integer
        Try
estring:
            endpos = InStr(spos, fstring, sstring)
            If endpos = 0 Then Return 0
            ' A match preceded by "\" is skipped, and the search continues after it.
            If endpos > 1 And HasEscapeChar Then
                If Mid(fstring, endpos - 1, 1) = "\" Then
                    ' Has escape!!!!
                    spos = endpos + 1
                    GoTo estring
                End If
            End If
            Return endpos
        Catch ex As Exception
            ' Any exception reports not found.
            Return 0
        End Try
    End Function

    Private Function Unused_RemoveEscapeChars(ByVal fstring As String) As String
        ' remove possible escape characters
        'This doesn't check for adjacent escape chars
        Dim s As String
        Dim s2 As String
        Dim i As Short
        s = fstring    ' will do a search on fstring - then return same
        Try
            s2 = "[]{};:<>?/'!@#$%^&*()\" & Chr(34)

            For i = 1 To Len(s2)
                Dim s3 As String
                s3 = Mid(s2, i, 1)
                ' Removes a "\" in front of each listed punctuation character; a doubled backslash
                ' is not treated specially.
                s = Replace(s, "\" & s3, s3)
            Next
        Catch ex As Exception
        End Try

        Return s
    End Function



    Function findstring_test(ByRef fstring As String, ByVal spos As Integer, ByRef sstring As String) As Integer
        'Finds the rightmost string.
        Dim epos As Integer
        Dim cnt As Integer
        Dim tspos As Integer
        Dim seg As String
        epos = 0
        Do While True
            tspos = InStr(spos, fstring, sstring, CompareMethod.Text)
            If tspos = 0 Then
                Exit Function
            End If
            seg = Mid(fstring, spos, tspos - spos)
            cnt = count_char(seg, "'")
            ' An occurrence counts only when the text from spos up to it holds even numbers of
            ' single and double quotes. Text compare is used, and 0 means none was found.
            If cnt Mod 2 = 0 Then
                'Not in brak - check for "'"
                cnt = count_char(seg, Chr(34))
                If cnt Mod 2 = 0 Then
                    'Found it!
                    epos = tspos
                    Exit Do
                End If
            End If
            spos = tspos + 1
        Loop
        findstring_test = epos
    End Function


    Function findstring_rev(ByRef fstring As String, ByVal spos As Integer, ByRef sstring As String) As Integer
        'Assumes a search of the whole string anyway????
        'Finds the rightmost string.
        Dim slen As Integer
        Dim dqpos As Integer
        Dim sqpos As Integer
        Dim tpos As Integer
        Dim tspos As Integer
        findstring_rev = 0
        slen = Len(sstring)
        ' An empty search string or a spos of 0 returns 0.
        If slen < 1 Or spos = 0 Then
            Exit Function
        End If
        Do While True
            'Note hard to tell character strings etc here - any position will do???
            tspos = InStrRev(fstring, sstring, spos, CompareMethod.Text)
            If tspos = 0 Then
                Exit Function
            End If
            sqpos = InStrRev(fstring, "'", spos)
            dqpos = InStrRev(fstring, Chr(34), spos)
            tpos = tspos
            ' If a quote lies between the match and spos, the search jumps back to the opening
            ' quote and continues before it.
            If dqpos > tpos Then tpos = dqpos
            If sqpos > tpos Then tpos = sqpos
            Select Case tpos
                Case tspos
                    'Found a good string found
                    findstring_rev = tpos
                    Exit Function
                Case sqpos
                    'Found a single quote - extract any string
                    tpos = InStrRev(fstring, "'", tpos - 1)
                    If tpos = 0 Then Exit Function
                Case dqpos
                    'Found a double quote - extract any string
                    tpos = InStrRev(fstring, Chr(34), tpos - 1)
                    If tpos = 0 Then Exit Function
                Case Else
            End Select
            spos = tpos - slen
            If spos < 1 Then Exit Function
        Loop
    End Function

    Function findstring_rev2(ByRef fstring As String, ByVal spos As Integer, ByRef string1 As String, ByRef string2 As String) As Integer
        'Finds the rightmost character of string 1/2
        Dim i As Integer
        Dim inq, indq As Boolean    'At least one arne't Access Databases
        Dim s1, s2 As String
        Dim t As String
        findstring_rev2 = 0
        s1 = LCase(string1)
        s2 = LCase(string2)
        ' Scans forward from 1 to spos, keeping the last case-insensitive single-character match
        ' outside quotes.
        For i = 1 To spos
            t = LCase(Mid(fstring, i, 1))
            If t = "'" Then
                inq = Not inq
            Else
                If t = Chr(34) Then
                    indq = Not indq
                Else
                    If t = s1 OrElse t = s2 Then
                        If Not inq And Not indq Then findstring_rev2 = i
                    End If
                End If
            End If
        Next
    End Function


    Function findstring_rev_any(ByRef fstring As String, ByVal spos As Integer, ByRef search_string As String) As Integer
        'Finds the rightmost character matched by the search string
        Dim i As Integer
        Dim inq, indq As Boolean    'At least one aren't Access Databases
        Dim s As String
        Dim t As String
        findstring_rev_any = 0
        s = LCase(search_string)
        For i = 1 To spos
            t = LCase(Mid(fstring, i, 1))
            If t = "'" Then
                inq = Not inq
            ElseIf t = Chr(34) Then
                indq = Not indq
            Else
                ' Any character of search_string counts, case-insensitively; the last match
                ' outside quotes up to spos wins.
                If InStr(s, t) > 0 Then
                    If Not inq And Not indq Then findstring_rev_any = i
                End If
            End If
        Next
    End Function


End Module
