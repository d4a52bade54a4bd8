' String helpers for cleaning and reshaping SQL text and setting strings: they strip comments and
' bracketed parts, mask passwords, split function calls, wrap lists and cut text around
' delimiters. Several pairs undo each other by turning characters into tagged markers and back:
' adm_replace_ctl_chars with adm_unreplace_ctl_chars, and replace_sql_chars with
' unreplace_sql_chars. The helpers build on each other: text_between runs text_after_last and then
' text_before, removebrak hands off to remove_from_start_end, and splitup_function and the
' start-line readers use remove_last_char to trim results. Routines that know about quoting take
' an AQTDatabase for its dbms_char_left and dbms_char_right, and use a double quote when it is
' Nothing. replace_adm_strings, replace_adm_strings_after and remove_delim also change the
' caller's variable through ByRef.
Partial Module ModString
#Region " String Functions "

    Public Function removeinbrak(ByVal s As String) As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim sa As String
        ' Works inside out: each pass takes the last "(" and the first ")" after it, so
        ' "a(b(c)d)e" becomes "a(bd)e" and then "ae". An unclosed "(" cuts off everything from it
        ' to the end, and a ")" with no "(" before it is kept.
        Do
            p1 = InStrRev(s, "(")
            If p1 = 0 Then Return s
            p2 = InStr(p1, s, ")", 1)
            If p2 > 0 Then
                sa = Mid(s, p2 + 1)
            Else
                sa = ""
            End If
            s = Left(s, p1 - 1) + sa
        Loop
    End Function

    Public Function replace_adm_strings(ByRef s As String) As String

        ' "<cr>" cannot match inside "<crt>", because the "t" comes before the ">", so the order
        ' of these two steps does not matter.
        s = Replace(s, "<cr>", vbCrLf)
        s = Replace(s, "<crt>", vbCrLf & vbTab)
        s = Replace(s, "<t>", vbTab)
        s = Replace(s, "<cb>", ", ")
        s = Replace(s, "<s>", ";")
        s = Replace(s, "<c>", ",")
        s = Replace(s, "<b>", " ")
        s = Replace(s, "<dquote>", Chr(34))
        Return s

    End Function

    Public Function replace_adm_strings_after(ByRef s As String) As String

        ' Both the result and the caller's variable get the decoded text, because s is ByRef.
        If s = "" Then Return s
        s = Replace(s, "<cc>", ",")
        s = Replace(s, "<lb>", "(")
        s = Replace(s, "<rb>", ")")
        s = Replace(s, "<lsb>", "[")
        s = Replace(s, "<rsb>", "]")
        s = Replace(s, "<lcb>", "{")
        s = Replace(s, "<rcb>", "}")
        s = Replace(s, "<s>", ";")
        s = Replace(s, "<c>", ",")
        Return s

    End Function

    Function adm_replace_ctl_chars(ByVal s As String) As String

        If s = "" Then Return s
        ' None of the markers contains a character replaced here, so no later step can re-encode
        ' part of an earlier marker.
        s = Replace(s, ",", "*aqt_cc*")
        s = Replace(s, "(", "*aqt_lb*")
        s = Replace(s, ")", "*aqt_rb*")
        s = Replace(s, "[", "*aqt_lsb*")
        s = Replace(s, "]", "*aqt_rsb*")
        s = Replace(s, "{", "*aqt_lcb*")
        s = Replace(s, "}", "*aqt_rcb*")
        s = Replace(s, ";", "*aqt_s*")
        s = Replace(s, "<", "*aqt_lt*")
        s = Replace(s, ">", "*aqt_gt*")
        Return s

    End Function

    Function adm_unreplace_ctl_chars(ByVal s As String) As String

        If s = "" Then Return s
        ' Only the exact markers written by adm_replace_ctl_chars are turned back. Input that
        ' already held text such as "*aqt_s*" also becomes the character on this pass.
        s = Replace(s, "*aqt_cc*", ",")
        s = Replace(s, "*aqt_lb*", "(")
        s = Replace(s, "*aqt_rb*", ")")
        s = Replace(s, "*aqt_lsb*", "[")
        s = Replace(s, "*aqt_rsb*", "]")
        s = Replace(s, "*aqt_lcb*", "{")
        s = Replace(s, "*aqt_rcb*", "}")
        s = Replace(s, "*aqt_s*", ";")
        s = Replace(s, "*aqt_lt*", "<")
        s = Replace(s, "*aqt_gt*", ">")
        Return s

    End Function

    Public Function replace_sql_chars(ByVal s As String) As String

        Try
            If s = "" Then Return s

            ' A CRLF pair becomes "<cr><lf>", and unreplace_sql_chars turns it back into the same
            ' two characters.
            s = Replace(s, Chr(34), "<dq>")
            s = Replace(s, vbCr, "<cr>")
            s = Replace(s, vbLf, "<lf>")
            s = Replace(s, vbTab, "<tab>")

            Return s
        Catch ex As Exception
            ' On an exception the text comes back with only the steps that ran before it encoded.
            Return s
        End Try

    End Function

    Public Function unreplace_sql_chars(ByVal s As String) As String

        Try
            If s = "" Then Return s

            s = Replace(s, "<dq>", Chr(34))
            s = Replace(s, "<cr>", vbCr)
            s = Replace(s, "<lf>", vbLf)
            s = Replace(s, "<tab>", vbTab)

            Return s
        Catch ex As Exception
            Return s
        End Try

    End Function

    Public Function format_html_color(ByRef c As Integer) As String

        Dim s As String
        ' Turns a BGR integer into RRGGBB: &HFF8000 gives "FF8000", which is padded to six digits
        ' if needed and then reversed by byte pairs to "0080FF". A negative value gives eight hex
        ' digits, and only the first six are used.
        s = Hex(c)
        If Len(s) < 6 Then s = New String("0"c, 6 - Len(s)) & s
        Return Mid(s, 5, 2) & Mid(s, 3, 2) & Mid(s, 1, 2)

    End Function
    'find first non delim char in a name - in case name has multiple schema names

    Public Function instr_name(ByRef db As AQTDatabase, ByRef s As String) As Short

        Dim t As Boolean
        Dim i As Integer
        Dim dbms_char_left As String
        Dim dbms_char_right As String
        Dim c As String

        ' Without a database, a double quote is both the opening and the closing delimiter.
        If db Is Nothing Then
            dbms_char_left = Chr(34)
        Else
            dbms_char_left = db.dbms_char_left
        End If

        If db Is Nothing Then
            dbms_char_right = Chr(34)
        Else
            dbms_char_right = db.dbms_char_right
        End If

        instr_name = 0
        t = False
        For i = 1 To Len(s)
            c = Mid(s, i, 1)

            ' t is true while inside a quoted part. For `"my.schema".tab` the dot inside the
            ' quotes is skipped and 12 is returned; 0 means no unquoted dot.
            If c = dbms_char_left AndAlso Not t Then
                t = True
            ElseIf c = dbms_char_right Then
                If t Then t = False
            ElseIf c = Chr(34) Then
                If t Then
                    t = False
                Else
                    t = True
                End If
            ElseIf c = "." Then
                If t = False Then
                    instr_name = i
                    Exit Function
                End If
            End If
        Next
    End Function

    Public Function replace_pwd_string(ByRef s As String, ByRef parmdelim As String) As String

        Dim k As Integer
        Dim r As String = ""

        ' Both keys are found without regard to case, and "pwd=" is tried first.
        k = InStr(1, s, "pwd=", 1)
        If k = 0 Then
            k = InStr(1, s, "password=", 1)
        End If
        If k > 0 Then
            ' The text from the next parameter delimiter on is kept, so "uid=a;pwd=abc;db=x" with
            ' ";" becomes "uid=a;pwd=******;db=x". With no delimiter after the key, everything
            ' after "=" is masked.
            Dim x As Integer = InStr(k, s, parmdelim)
            If x > 0 Then r = Mid(s, x)
            k = InStr(k, s, "=")
            Return Left(s, k) + New String("*", 6) + r
        End If
        Return s

    End Function

    Public Function split_into_chunks(ByRef entries As Collection, ByRef maxlen As Short, ByRef indent As Short) As String

        Dim s As String
        Dim current_line As String
        Dim current_line_len As Short
        Dim length_also_used_by_last_comma_plus_space As Short = 2
        Dim i As Short
        s = ""
        current_line = ""
        ' The first line has room for maxlen minus indent characters. Later lines start with
        ' indent-1 spaces that count toward a full maxlen.
        current_line_len = maxlen - indent

        For i = 1 To entries.Count

            ' The 2 covers the ", " added after the entry. With maxlen 20, indent 5 and entries
            ' alpha, beta, gamma, the first line "alpha, beta, " (13) cannot take gamma
            ' (13+5+2>15), so gamma starts a new line after four spaces.
            If Len(current_line) + Len(entries.Item(i)) + length_also_used_by_last_comma_plus_space > current_line_len Then
                s = concat(s, current_line, vbCrLf)
                current_line = Space(indent - 1)
                current_line_len = maxlen
            End If

            ' Every entry except the last gets ", ", so a line that is broken off keeps its
            ' trailing comma.
            current_line = current_line & entries.Item(i) & IIf(i < entries.Count, ", ", "")

        Next

        If Len(current_line) > 0 Then
            s = concat(s, current_line, vbCrLf)
        End If
        Return s

    End Function

    Public Sub splitup_function(ByVal instring As String, ByRef func As String, ByRef parm_count As Short, ByRef Parms() As String, ByRef size_of_parms_array As Short, ByVal ignore_in_brak As Boolean)

        Dim p1 As Short
        p1 = InStr(instring, "(")
        ' With no "(" the name keeps its case, and Parms is left untouched.
        If p1 = 0 Then
            func = instring
            parm_count = 0
            Exit Sub
        End If

        'remove first and last "("  or ")"

        func = LCase(Left(instring, p1 - 1))
        instring = Mid(instring, p1 + 1)
        ' Only one ")" is stripped, and only if it ends the string. The text after the first "("
        ' is then split on commas by splitup_line_simple.
        instring = remove_last_char(instring, ")")
        parm_count = splitup_line_simple(instring, ",", size_of_parms_array, Parms, True, False, True, ignore_in_brak, "", False, False, False)

    End Sub

    'remove comments

    Public Function remove_comments(ByVal sqlline As String, Optional ByVal DoNotRemoveCommands As Boolean = False) As String

        Dim i As Integer
        Dim j As Integer
        Dim s As String

        'do not remove any aqt commands

        i = 1

        Do While i > 0
            ' The search starts again from i after each removal, because removing a comment moves
            ' the following text back to position i.
            i = findstring(sqlline, i, outlen, "--", False, "", False, "", False, False, False, False, True)
            If i > 0 Then
                ' A comment runs to the next line feed. When there is none, it runs to the end of
                ' the text, which is cut off at the "--".
                j = InStr(i, sqlline, vbLf)
                If j = 0 Then

                    If DoNotRemoveCommands Then
                        s = Mid(sqlline, i)
                        If isaqtcomm(s) Then
                            Exit Do
                        End If
                    End If
                    sqlline = Left(sqlline, i - 1)
                    i = 0

                Else

                    If DoNotRemoveCommands Then
                        s = Mid(sqlline, i, j - i + 1)
                        If isaqtcomm(s) Then
                            ' A kept command is skipped by moving past its "--", so the next
                            ' search finds later comments.
                            i = i + 2
                            Continue Do
                        End If
                    End If

                    ' The line feed is removed along with the comment, so "select 1 -- x" LF "from
                    ' t" becomes "select 1 from t".
                    sqlline = Left(sqlline, i - 1) & Mid(sqlline, j + 1)

                End If
            End If
        Loop

        remove_comments = sqlline

    End Function


    Public Function remove_block_comments(ByVal sqlline As String) As String

        Dim i As Integer = 0
        Dim j As Integer
        Dim cnt As Short
        Try

            ' Caps the work at 100 comments. Any comment past that is left in the text.
            For cnt = 1 To 100

                i = findstring(sqlline, i + 1, outlen, "/*", False, "", False, "", False, False, False, False, True)

                If i = 0 Then Exit For
                j = findstring(sqlline, i, outlen, "*/", False, "", False, "", False, False, False, False, True)

                If j = 0 Then
                    sqlline = Left(sqlline, i - 1)
                Else
                    sqlline = Left(sqlline, i - 1) & Mid(sqlline, j + 2)
                End If

            Next
            remove_block_comments = sqlline
        Catch ex As Exception
            err_msg_debug("remove_block_comments", ex.Message, "")
            remove_block_comments = sqlline
        End Try

    End Function

    Public Function get_start_comments(ByVal db As AQTDatabase, ByVal sqlline As String) As String

        Dim s As String
        Dim sl As Collection
        Dim b As Boolean
        Dim bq As Boolean
        s = ""
        ' Lines are split on LF alone, so each one may still end in CR. That CR is stripped before
        ' the lines are joined with CRLF.
        sl = splitup_line_coll(sqlline, vbLf, False, False, False, "", False, False, False, False, False, False, False, False)

        For Each line As String In sl
            b = iscomment(db, line, bq)
            ' Collecting stops at the first line that iscomment does not report as a comment
            ' through either its result or bq. The lines gathered up to then are returned.
            If b Or bq Then
                line = remove_last_char(line, vbCr)
                s = concat(s, line, vbCrLf)
            Else
                Return s
            End If
        Next

        Return s

    End Function

    Public Function get_start_commands(ByVal sqlline As String) As String

        Dim s As String
        Dim sl As Collection

        s = ""
        sl = splitup_line_coll(sqlline, vbLf, False, False, False, "", False, False, False, False, False, False, False, False)

        For Each line As String In sl
            ' Only lines that start with "--" in the very first column count. Indented comments
            ' end the header.
            If line.StartsWith("--") Then
                line = remove_last_char(line, vbCr)
                s = concat(s, line, vbCrLf)
            Else
                Return s
            End If
        Next

        Return s

    End Function

    Public Function get_start_commands(ByVal sqlline As String, ByRef queryparms_string As Collection) As String

        Dim s As String
        Dim sl As Collection

        s = ""
        ' The collection is replaced on every call, so it holds only the parameter lines from this
        ' text.
        queryparms_string = New Collection
        Try
            sl = splitup_line_coll(sqlline, vbLf, False, False, False, "", False, False, False, False, False, False, False, False)
            For Each line As String In sl
                If line.StartsWith("--") Then
                    If isaqtcomm(line) Then
                        Dim c = get_aqtcomm_command(line)
                        If c = "queryparm" Or c = "setparm" Then
                            ' queryparm and setparm lines go only into the collection, keep any
                            ' trailing CR, and are left out of the returned header.
                            queryparms_string.Add(line)
                            Continue For
                        End If
                    End If
                    line = remove_last_char(line, vbCr)
                    s = concat(s, line, vbCrLf)
                Else
                    Return s
                End If
            Next
        Catch ex As Exception
        End Try
        Return s

    End Function

    Public Function remove_last_char(ByRef s As String, ByRef t As String) As String

        Dim r As String = ""
        ' Empty s, or empty t, gives "" rather than s.
        If Len(s) = 0 Then Return r

        If Len(t) = 0 Then Return r

        If s.EndsWith(t) Then
            r = Left(s, Len(s) - Len(t))
        Else
            r = s
        End If
        Return r

    End Function

    Function removefromend(ByRef s As String, ByRef remove_s As String, ByRef f As Boolean) As String

        Dim len_of_remove_s As Short

        len_of_remove_s = Len(remove_s)

        If Len(s) > len_of_remove_s + 1 Then
            ' The suffix must follow a space and must not be the whole string, so "order by col
            ' desc" with "desc" gives "order by col" and sets f.
            If AQTStrComp(Right(s, len_of_remove_s + 1), " " & remove_s, 1) = 0 Then
                removefromend = Trim(Left(s, Len(s) - len_of_remove_s - 1))
                f = True
                Exit Function
            End If
        End If
        removefromend = s
        f = False
    End Function

    Function removebrak(ByRef v As String) As String
        Return remove_from_start_end(v, "(", ")")
    End Function

    Function remove_from_start_end(ByRef v As String, ByVal c1 As String, ByVal c2 As String)

        If Len(v) > 1 Then
            ' Only one outer pair is removed, and "()" gives "".
            If Left(v, 1) = c1 And Right(v, 1) = c2 Then
                remove_from_start_end = Mid(v, 2, Len(v) - 2)
            Else
                remove_from_start_end = v
            End If
        Else
            remove_from_start_end = v
        End If

    End Function

    Public Function RemoveFromStart(ByRef s As String, ByVal remove_string As String) As String

        Dim r As String = s
        Try
            If Not (s Is Nothing) And s <> "" Then
                ' The comparison ignores case and culture. A Nothing remove_string makes
                ' StartsWith throw, and the catch then returns s unchanged.
                If s.StartsWith(remove_string, StringComparison.OrdinalIgnoreCase) Then
                    r = Mid(s, Len(remove_string) + 1)
                    Return r
                End If
            End If
        Catch ex As Exception

        End Try

        Return r

    End Function

    Public Function removechar(ByRef v As String, ByRef c As String, Optional ByRef have_remove_char As Boolean = False) As String

        Dim r As String
        have_remove_char = False
        ' Needs at least two characters, so a lone quote is left as it is, while "''" gives "" and
        ' sets the flag.
        If Len(v) < 2 Then
            r = v
        ElseIf Left(v, 1) = c And Right(v, 1) = c Then
            r = Mid(v, 2, Len(v) - 2)
            have_remove_char = True
        Else
            r = v
        End If

        Return r

    End Function

    Public Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long

        Dim StartPos As Long
        Dim OrigLen As Long
        Dim StrCharLen As Long
        Dim StrPart As String
        Dim LoopCount As Long
        Dim CompareLen As Long
        Dim CompareMD As Byte

        CharCount = 0

        If OrigString = "" Then Exit Function

        OrigLen = Len(OrigString)
        StrCharLen = Len(Chars)

        CompareLen = OrigLen - StrCharLen + 1
        ' The default is a case-insensitive Text compare.
        CompareMD = IIf(CaseSensitive = True, Microsoft.VisualBasic.CompareMethod.Binary, Microsoft.VisualBasic.CompareMethod.Text)

        ' Every start position is tested, so overlapping matches count: "aaa" holds "aa" twice. An
        ' empty Chars matches at all Len+1 positions.
        For LoopCount = 1 To CompareLen
            StrPart = Mid$(OrigString, LoopCount, StrCharLen)
            If StrComp(StrPart, Chars, CompareMD) = 0 Then
                CharCount = CharCount + 1
            End If
        Next LoopCount

    End Function

    Public Function remove_delim(ByRef db As AQTDatabase, ByRef v As String, Optional ByRef hasquotes As Boolean = False) As String

        Dim dbms_char_left As String
        Dim dbms_char_right As String
        Try
            remove_delim = ""
            hasquotes = False
            If Len(v) < 2 Then
                remove_delim = v : Exit Function
            End If

            If db Is Nothing Then
                dbms_char_left = Chr(34)
            Else
                dbms_char_left = db.dbms_char_left
            End If

            If db Is Nothing Then
                dbms_char_right = Chr(34)
            Else
                dbms_char_right = db.dbms_char_right
            End If

            ' Double quotes are always checked. The database's own delimiters are checked as well
            ' only when they differ from a double quote, so "[name]" gives "name" when the
            ' delimiters are [ and ].
            If v.StartsWith(Chr(34)) And v.EndsWith(Chr(34)) Then
                hasquotes = True
            End If

            If dbms_char_left <> "" And dbms_char_left <> Chr(34) Then
                If v.StartsWith(dbms_char_left) And v.EndsWith(dbms_char_right) Then
                    hasquotes = True
                End If
            End If

            ' v is ByRef, so the caller's string is stripped too, not only the return value.
            If hasquotes Then v = Mid(v, 2, Len(v) - 2)

        Catch ex As Exception
        End Try

        remove_delim = v
    End Function

    Public Sub splitup_parm_isthis_used(ByVal s As String, ByRef parmname As String, ByRef parmfunc As String)

        Dim p1 As Short
        Dim p2 As Short

        p1 = InStr(s, "<")
        p2 = 0
        If p1 > 0 Then
            p2 = InStr(p1, s, ">")
        End If
        ' Without a complete "<...>", all of s is taken as parmfunc. Otherwise only the text
        ' inside the first pair is split on ":", and anything outside it is dropped.
        If p1 = 0 Or p2 = 0 Then
            parmname = ""
            parmfunc = s
        Else
            s = Mid(s, p1 + 1, p2 - p1 - 1)
            split_two(s, ":", parmname, parmfunc, True)
        End If
    End Sub

    Public Function string_to_long(ByRef s As String) As Integer

        If Not IsNumeric(s) Then
            Return 0
        Else
            ' CInt rounds half to even ("2.5" gives 2), and it throws for numeric text outside
            ' Integer range, such as "1e10".
            Return CInt(s)
        End If

    End Function

    Public Function text_before(ByRef t As String, ByRef D As String) As String
        Dim x As Integer

        ' Compare mode 1 makes the search ignore case. When D is missing the whole of t is
        ' returned.
        x = InStr(1, t, D, 1)
        If x > 0 Then
            Return Left(t, x - 1)
        Else
            Return t
        End If

    End Function

    Function text_before_last(ByRef t As String, ByRef D As String) As String
        Dim x As Integer
        x = InStrRev(t, D, , 1)
        If x > 0 Then
            Return Left(t, x - 1)
        Else
            Return t
        End If
    End Function

    Function text_between(ByRef t As String, ByRef d1 As String, ByRef d2 As String) As String

        Dim p1 As String
        ' d1 is taken from its last occurrence and d2 from its first after that, so "a(b)(c)d"
        ' with "(" and ")" gives "c".
        p1 = text_after_last(t, d1)
        Return text_before(p1, d2)

    End Function

    Function text_between_first(ByRef t As String, ByRef d1 As String, ByRef d2 As String) As String

        Dim s As String
        Dim p1 As Integer
        Dim p2 As Integer


        s = ""
        ' This search is case-sensitive. The slice starts one character after d1's position, so
        ' "f(x) g(y)" gives "x", and "" is returned if either delimiter is missing.
        p1 = InStr(t, d1)
        If p1 > 0 Then
            p2 = InStr(p1 + 1, t, d2)
            If p2 > 0 Then
                s = Mid(t, p1 + 1, p2 - p1 - 1)
            End If
        End If

        Return s

    End Function

    Public Function text_after_last(ByRef t As String, ByRef D As String) As String

        Dim x As Integer

        ' When D is missing x is 0, so the result starts at position Len(D). For a one-character D
        ' that is all of t.
        x = InStrRev(t, D, , 1)

        Return Mid(t, x + Len(D))

    End Function

    Public Function text_after_first(ByRef t As String, ByRef D As String) As String
        Dim x As Integer

        ' The search ignores case. When D is missing, x is 0 and the same Len(D) start applies as
        ' in text_after_last.
        x = InStr(1, t, D, 1)

        Return Mid(t, x + Len(D))

    End Function

#End Region
End Module
