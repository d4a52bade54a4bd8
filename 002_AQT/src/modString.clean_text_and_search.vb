Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Module ModString
    Friend Function find_start_of_last_quote(ByVal inline As String, ByVal maxlen As Integer) As Short
        'DESCRIPTION:  returns position of the start of last quote in a string, ignoring quotes inside comments
        Dim start_line_pos As Short, i As Integer, k As Integer
        k = maxlen
        find_start_of_last_quote = 0
        Dim single_quote As Boolean, dbl_quote As Boolean
        Try
            'DONT SEARCH ENTIRE LINE JUST MAX LEN
            If VB.Len(inline) < k Then k = VB.Len(inline)
            'loop from start of line to K and find the last starting quote that is not inside
            'comments or quotes
            For i = 1 To k
                Select Case VB.Mid(inline, i, 1)
                    Case "'" 'single quote is important if its inside of dbl quotes e.g "john's"
                        If Not dbl_quote And Not single_quote Then
                            single_quote = True
                        ElseIf single_quote Then
                            single_quote = False
                        End If
                    Case Chr(34) ' dbl quote:starting or ending comment or quote
                        If Not dbl_quote And Not single_quote Then
                            'start collecting
                            dbl_quote = True
                        ElseIf dbl_quote Then
                            'end collecting
                            dbl_quote = False
                        End If
                End Select
                ' A position counts as outside quotes only after its character is processed, so a
                ' closing quote's own position qualifies. For example, "ab 'c" returns 3.
                If Not single_quote And Not dbl_quote Then
                    ' CShort overflows above 32767. The empty Catch then returns the last value
                    ' that fit.
                    find_start_of_last_quote = CShort(i)
                End If
            Next i
            ' When every character lies inside an open quote, k is returned instead. An empty
            ' inline gives 0.
            If find_start_of_last_quote = 0 Then
                find_start_of_last_quote = CShort(k)
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function findstring_delim(ByRef fstring As String, ByVal spos As Integer, ByRef sstring As String, ByRef delim As String) As Integer
        'DESCRIPTION:  find startng position of given substring within a given string
        Dim pos2 As Integer, startpos As Integer, startpos2 As Integer, search_len As Short, endpos As Integer
        Dim within_quotes As Boolean = False
        findstring_delim = 0
        search_len = VB.Len(delim)
        If VB.Len(fstring) = 0 Then Exit Function
        If VB.Len(sstring) = 0 Then Exit Function
        ' An empty delim would match at every start position, and the step of Len(delim) would
        ' then be zero, so the search would never end.
        If search_len = 0 Then Exit Function
        If spos > VB.Len(fstring) Then Exit Function
        startpos = spos
        Do While True
            pos2 = InStr(startpos, fstring, sstring, CompareMethod.Text) 'starting pos of comment in user's command
            startpos2 = InStr(startpos, fstring, delim, CompareMethod.Text)
            endpos = VB.Len(fstring) + 1
            Dim which As Short
            which = 0
            If pos2 > 0 Then
                endpos = pos2
                which = 1
            End If
            ' Because the test is a strict <, sstring wins when sstring and delim start at the
            ' same place. Example: fstring "a '--' --x", sstring "--", delim "'". The quote at 3
            ' opens, the "--" at 4 is skipped, the quote at 6 closes, and 8 is returned.
            If startpos2 > 0 And startpos2 < endpos Then
                endpos = startpos2
                which = 2
            End If
            Select Case which
                Case 0 'not found
                    Exit Function
                Case 1 'found state 1
                    If Not within_quotes Then
                        findstring_delim = endpos
                        Exit Function
                    End If
                Case 2 'found state 2
                    within_quotes = Not within_quotes
            End Select
            ' The step is the length of delim, even after an sstring hit inside quotes. Both
            ' searches ignore case, and spos must be 1 or more.
            startpos = endpos + search_len
        Loop
    End Function


    Function clean_text(ByRef s As String, Optional ByRef maxlen As Short = 200) As String
        'DESCRIPTION: Replace newlines, carriage returns, tabs with spaces
        'limit to maxlen: truncate the string to 'maxlen' chars

        If s Is Nothing Then
            Return s
        End If

        ' Trim runs before the replacements, so tabs or line breaks at either end become spaces
        ' that stay in the result.
        Dim s2 As String = VB.Replace(VB.Trim(s), Constants.vbTab, " ")
        s2 = VB.Replace(s2, Constants.vbCr, " ")
        s2 = VB.Replace(s2, Constants.vbLf, " ")
        ' Truncation counts characters after the replacements. A maxlen of 0 or less keeps the
        ' whole string.
        If maxlen > 0 Then
            clean_text = VB.Left(s2, maxlen)
        Else
            clean_text = s2
        End If

    End Function

    Function clean_text4(ByRef s As String) As String
        'remove newlines etc but dont touch white space
        If s Is Nothing Then Return s
        Dim s2 As String
        ' Characters are removed, not replaced, so "a" & vbCrLf & "b" becomes "ab".
        s2 = VB.Replace(s, Constants.vbTab, "")
        s2 = VB.Replace(s2, Constants.vbCr, "")
        s2 = VB.Replace(s2, Constants.vbLf, "")
        Return s2
    End Function

    Function clean_errmsg(ByVal s As String) As String
        'used for cleaning oracle data error from the log file where extra info is sometimes added to explain the error
        'e.g. convert:
        '[DataDirect][ODBC SQL Server Wire Protocol driver][SQL Server]ConnectionReadFail
        'to "[SQL Server]ConnectionReadFail"
        Dim starting_pos As Short
        Dim ending_pos As Short
        starting_pos = VB.InStr(s, "[")
        ' Every complete [...] group is removed wherever it sits, so the example above comes back
        ' as "ConnectionReadFail". An unmatched "[" ends the loop and keeps the rest. Positions
        ' are Short, so text longer than 32767 characters overflows.
        Do While starting_pos
            ending_pos = VB.InStr(starting_pos + 1, s, "]")
            If ending_pos > 0 Then
                If starting_pos > 1 Then
                    s = VB.Mid(s, 1, starting_pos - 1) & VB.Mid(s, ending_pos + 1)
                Else
                    s = VB.Mid(s, ending_pos + 1)
                End If
                starting_pos = VB.InStr(s, "[")
            Else
                starting_pos = 0
            End If
        Loop
        Return s
    End Function


    Function clean_text3(ByRef s As String, Optional ByRef maxlen As Short = 200, Optional ByRef remove_comments As Boolean = False) As String
        'DESCRIPTION: 1) Replace newlines, carriage returns, tabs with spaces
        '               - IGNORES QUOTED STRINGS AND COMMENTS!!!!
        '             2) Remove extra whitespace
        'limit to maxlen: truncate the string to 'maxlen' chars. If 'maxlen' is set to 0 then process the entire string
        'quotes IS ok
        Dim word As String, i As Integer, final_pos As Integer, prevchar As String
        clean_text3 = ""
        prevchar = ""
        Dim singlequote As Boolean
        Dim dblquote As Boolean
        Dim writechar As Boolean
        Dim maxpos As Integer
        Dim incomment As Boolean
        Dim inlnecomment As Boolean

        ' maxpos limits the length of the output, not how far the scan goes into s. A maxlen of 0
        ' means no limit.
        If maxlen = 0 Then
            maxpos = VB.Len(s)
        Else
            maxpos = maxlen
        End If

        For i = 1 To VB.Len(s)
            word = VB.Mid(s, i, 1)
            writechar = True
            ' Inside a quoted string every character is copied unchanged, including tabs and line
            ' breaks.
            If singlequote Then
                If word = "'" Then
                    singlequote = False
                End If
            Else
                If dblquote Then
                    If word = Chr(34) Then
                        dblquote = False
                    End If
                Else
                    If Not singlequote And Not dblquote Then
                        If VB.Mid(s, i, 2) = "/*" Then incomment = True
                        If i > 2 Then
                            If VB.Mid(s, i - 2, 2) = "*/" Then incomment = 0
                        End If
                    End If

                    If Not singlequote And Not dblquote Then
                        If VB.Mid(s, i, 2) = "--" Then inlnecomment = True
                        If i > 2 Then
                            If VB.Mid(s, i - 2, 2) = vbCrLf Then inlnecomment = False
                        End If
                        If inlnecomment Then
                            If i > 1 Then
                                ' A line comment ends on the character after the line feed. The
                                ' line break therefore belongs to the comment and is dropped with
                                ' it.
                                If VB.Mid(s, i - 1, 1) = vbLf Then inlnecomment = False
                            End If
                        End If
                    End If

                    If remove_comments And (inlnecomment Or incomment) Then
                        ' Skipped characters bypass the length check and leave prevchar as it was.
                        GoTo skipchar
                    End If

                    Select Case word
                        Case "'"
                            If Not incomment Then singlequote = True
                        Case Chr(34)
                            If Not incomment Then dblquote = True
                        Case Constants.vbTab, Constants.vbCr, Constants.vbLf
                            word = " "
                    End Select
                    ' prevchar is updated even for blanks that are not written, so any run of
                    ' blanks becomes one space. A blank at position 1 is never written.
                    If word = " " Then 'dont duplicate inline spaces in s
                        If i > 1 Then
                            If prevchar = " " Then
                                writechar = False
                            End If
                        Else
                            writechar = False
                        End If
                    End If
                End If
            End If
            'write the character
            If writechar Then clean_text3 = clean_text3 & word
            final_pos = VB.Len(clean_text3)
            If final_pos >= maxpos Then Exit For
            prevchar = word
skipchar:
        Next i
        Return clean_text3.Trim()
    End Function


    Function clean_text_start(ByRef s As String) As String
        'DESCRIPTION: 1) remove any blanks or returns from start of string

        Dim i As Integer
        i = 1
        Do
            If i > VB.Len(s) Then Return ""
            Select Case VB.Mid(s, i, 1)
                Case Constants.vbTab, " ", Constants.vbCr, Constants.vbLf
                Case Else
                    Exit Do
            End Select
            i = i + 1
        Loop
        Return VB.Mid(s, i)
    End Function

    Function clean_text_end(ByRef s As String) As String
        'DESCRIPTION: remove any blanks or returns from end of string

        Dim i As Integer
        i = VB.Len(s)
        Do While i <> 0
            Select Case VB.Mid(s, i, 1)
                Case Constants.vbTab, " ", Constants.vbCr, Constants.vbLf
                Case Else
                    Exit Do
            End Select
            i = i - 1
        Loop
        Return VB.Left(s, i)
    End Function
    Function clean_sybase_explain(ByRef s As String) As String
        'DESCRIPTION: Sybase is a massive pain in the ass....
        'remove the header data that it puts at the bottom of property pages, etc
        'Fix the shitty ass syntax that sybase uses for explain ouput as it isnt even valid and it  completely annoying

        Dim word As Short, quotepos As Short
        clean_sybase_explain = ""
        ' words and words_count are not declared here, so this call overwrites whatever they held
        ' for other code.
        words_count = splitup_line_simple(s, vbCrLf, 1000, words, True, False, False, False, "", False, False, False)
        For word = 1 To words_count
            'find the last quote
            quotepos = VB.InStrRev(words(word), "]")
            If quotepos > 0 Then
                words(word) = VB.Mid(words(word), quotepos + 1)
            End If
            'eliminate returns and linefeeds from the words
            words(word) = VB.Replace(words(word), Constants.vbCr, "")
            words(word) = VB.Replace(words(word), Constants.vbLf, "")
            'Fix the shitty ass syntax that sybase uses for explain ouput as it isnt even valid and its completely annoying
            If VB.Trim(words(word)) = "FROM TABLE" Then clean_sybase_explain = clean_sybase_explain & vbCrLf
            If words(word) <> "" Then
                clean_sybase_explain = clean_sybase_explain & words(word) & vbCrLf
            Else

            End If
        Next word
        Return clean_sybase_explain
    End Function

    Function clean_text2(ByRef s As String, Optional ByRef maxlen As Short = 200) As String
        'DESCRIPTION: return cleaned text as in 'clean_text' but truncate at maxlen by making the string into a single
        '             block of human readable text

        Dim s2 As String = VB.Replace(s, Constants.vbCr, " ")
        ' Unlike clean_text, tabs and outer blanks stay, and each vbCrLf becomes two spaces.
        s2 = VB.Replace(s2, Constants.vbLf, " ")

        If maxlen = 0 Then
            clean_text2 = s2
        Else
            clean_text2 = VB.Left(s2, maxlen)
        End If


    End Function


    Function format_elapsed(ByRef elap As Single) As String
        'DESCRIPTION:  Generic function to fix the elapsed time in seconds returned in the log file
        'this is necessary because of some not-so-well-understood characteristics
        'of the clocks...on both NT and UNIX.
        'sometimes sql server and oracle dont correct for leap seconds..
        'Therefore, the answer may be more than 86400 seconds,

        Dim s As String
        ' elap is ByRef, so the caller's value is corrected as well. Values below -1 get one day
        ' added: -86000.5 becomes 399.5 and prints "399.50". Values from -1 to 0, and values above
        ' 86400, pass unchanged.
        If elap < -1 Then
            elap = elap + (60 * 60 * 24) '24 hours
        End If

        ' The "." in the format is the current culture's decimal separator, so some locales print
        ' a comma.
        s = elap.ToString("#####0.00")
        format_elapsed = s
    End Function

    Sub getchars(ByRef keyval As String, ByRef keypart As String, ByRef charpart As String)
        'DESCRIPTION:  pull out the numeric parts and the character parts of a string
        Dim val_Renamed As String
        Dim i As Short
        Dim c As String
        val_Renamed = VB.Replace(keyval, "-", "")
        ' Only keypart is reset. charpart is appended to, so the caller must clear it first.
        ' "AB-12" gives keypart "12" and adds "AB" to charpart.
        keypart = ""
        For i = 1 To VB.Len(val_Renamed)
            c = VB.Mid(val_Renamed, i, 1)
            If VB.IsNumeric(c) Then
                keypart = keypart & c
            Else
                charpart = charpart & c
            End If
        Next i
    End Sub


    Function is_ctl_char(ByRef s As String) As Boolean
        'DESCRIPTION:  is character a tab or space or carriage return or line feed
        is_ctl_char = s = " " Or s = Constants.vbCr Or s = Constants.vbLf Or s = Constants.vbTab

    End Function


    Function IsLowerCase(ByRef s As String) As Boolean
        ' A string with no letters, such as "123" or "", counts as both lower and upper case and
        ' never as mixed.
        IsLowerCase = s = VB.LCase(s)
    End Function
    Function IsUpperCase(ByRef s As String) As Boolean
        IsUpperCase = s = VB.UCase(s)
    End Function
    Function IsMixedCase(ByRef s As String) As Boolean
        IsMixedCase = s <> VB.UCase(s) And s <> VB.LCase(s)
    End Function

    ''' <summary>
    ''' "(null)" must match exactly, while "NULL" matches in any case.
    ''' </summary>
    Function isnullstring(ByRef s As String) As Boolean
        'DESCRIPTION:  Is string in (null) from sql server or null from oracle
        'Access for optics, sybase
        isnullstring = (s = "(null)" Or VB.UCase(s) = "NULL")
    End Function

    Function is_yes(ByRef s As String) As Boolean
        'DESCRIPTION:  Is string yes for y/n dialog boxes
        Dim c As String
        c = VB.Left(VB.LCase(s), 1)
        ' Only the first letter counts, in any case, so "Yes", "t" and "True" pass while "1" and
        ' "" do not.
        is_yes = (c = "y" Or c = "t") 'y/1 or true/1

    End Function

    Public Function null_to_blank(ByRef s As String) As String
        'DESCRIPTION:  convert str = 'null' to blank string
        If isnullstring(s) Then
            null_to_blank = ""
        Else
            null_to_blank = s
        End If
    End Function

    Function instr_any(ByRef sstring As String, ByRef tstring As String, ByRef startpos As Integer, ByRef foundpos As Short) As Integer
        'returns pos of first char in tstring found in sstring from startpos
        'returns the char found in 'foundpos'
        Dim i As Short
        Dim minpos As Short
        Dim pos As Short
        minpos = 0
        For i = 1 To VB.Len(tstring)
            pos = VB.InStr(startpos, sstring, VB.Mid(tstring, i, 1))
            If pos > 0 Then
                ' foundpos is the index of the matched character within tstring. It is left
                ' unchanged when nothing is found and 0 is returned.
                If pos < minpos Or minpos = 0 Then
                    minpos = pos
                    foundpos = i
                End If
            End If
        Next i
        instr_any = minpos
    End Function

    Function instr_count(ByRef searchin As String, ByRef searchfor As String, ByRef startpos As Integer, ByRef searchcount As Short) As Integer
        'find "searchfor"  in "searchin" starting to look at 'startpos' instring
        'keep going "searchcount" times
        'returns value of last occurence of "searchfor" instring
        'eg.  instr_and_count("123457890ab0ab","ab",1,2) returns 12 (the second occurence of ab instring
        'if cant find "searchfor" "searchcount" times, returns 0
        Dim pos As Short
        Dim searchpos As Short
        Dim i As Short
        searchpos = CShort(startpos)
        instr_count = 0
        For i = 1 To searchcount
            If searchpos > VB.Len(searchin) Then Exit Function
            pos = VB.InStr(searchpos, searchin, searchfor, CompareMethod.Text)
            If pos = 0 Then Exit Function
            instr_count = pos
            ' Searching again from pos + 1 lets matches overlap: "aaa" with "aa" and count 2
            ' returns 2. For "123457890ab0ab", "ab", 1, 2 the result is 13. The search ignores
            ' case.
            searchpos = pos + 1
        Next i
    End Function

    Function instrrev_count(ByRef searchin As String, ByRef searchfor As String, ByRef startpos As Integer, ByRef searchcount As Short) As Integer
        'find "searchfor"  in "searchin" starting to look at 'startpos' instring (going backwards)
        'keep going "searchcount" times
        'returns value of LAST occurence of "searchfor" (going backwards) instring
        'eg.  instr_and_count("123457890ab0ab","ab",15,2) returns 14 (the second occurence of ab instring
        'if cant find "searchfor" "searchcount" times, returns 0
        Dim pos As Short
        Dim searchpos As Short
        Dim i As Short
        searchpos = CShort(startpos)
        instrrev_count = 0
        For i = 1 To searchcount
            If searchpos = 0 Then Exit Function
            pos = VB.InStrRev(searchin, searchfor, searchpos, CompareMethod.Text)
            If pos = 0 Then Exit Function
            instrrev_count = pos
            ' Each match must end before the previous one starts, so matches never overlap. For
            ' "123457890ab0ab", "ab", start 14, count 2 the result is 10. A start beyond
            ' Len(searchin) finds nothing, and -1 searches from the end.
            searchpos = pos - 1
        Next i
    End Function

    Function parm_text(ByRef parmno As Short, ByRef parmval As String, Optional ByRef aqt_type As String = "", Optional ByRef datatype As String = "") As String
        'DESCRIPTION:  build the parameter comment line for a parameter number and value
        Dim dtype_text As String = ""
        If aqt_type = "E" And datatype <> "" Then dtype_text = ",dtype=""" & datatype & """"
        ' Example: parmno 3, value abc, aqt_type "E" and datatype "int" give --aqt
        ' parms,parmno=3,value=abc,dtype="int". parmval is inserted as it is, without quoting.
        Return "--aqt parms,parmno=" & CStr(CInt(parmno)) & ",value=" & parmval & dtype_text
    End Function

    Public Function prevword(ByRef s As String, ByRef spos As Integer, ByRef wordpos As Integer, Optional ByVal ignore_ctl_chars As Boolean = False) As String
        'DESCRIPTION:  return the word that ends at or before spos, searching backwards
        Try
            Dim blankpos As Integer, nbpos As Integer
            nbpos = findnb(s, spos, -1, ignore_ctl_chars)
            If nbpos = 0 Then prevword = "" : Exit Function
            If ignore_ctl_chars Then
                If VB.Mid(s, nbpos, 1) = "," Then
                    ' Starting one place left of a trailing comma keeps findb from stopping on it,
                    ' so the comma stays in the word. For example, "select x," with spos 9 gives
                    ' "x," and wordpos 8.
                    blankpos = findb(s, nbpos - 1, -1, True, True, True)
                Else
                    blankpos = findb(s, nbpos, -1, True, True, True)
                End If
            Else
                blankpos = VB.InStrRev(s, " ", nbpos)
            End If
            ' Both findb and InStrRev give 0 when no blank comes before the word, so wordpos
            ' becomes 1 and the word runs from the start of s.
            wordpos = blankpos + 1
            prevword = VB.Mid(s, wordpos, nbpos - blankpos)
        Catch e As Exception
            err_msg_phil("prevword", Err.Description, "")
            prevword = ""
        End Try
    End Function

    Function put_semidelim(ByVal db As AQTDatabase) As String
        'DESCRIPTION:  Similar to parmtext but for load.
        'Not used in AQT anymore. Added just to support AQTv10_conv_semi.aqt
        Dim oldsemi As String
        oldsemi = opt.semidelim(db)
        put_semidelim = ""
        ' "/" and "go" are put on a line of their own. The match is case-sensitive, so "GO" is
        ' returned as it is.
        If oldsemi = "/" Then
            put_semidelim = Constants.vbCrLf & "/"
        ElseIf oldsemi = "go" Then
            put_semidelim = Constants.vbCrLf & "go"
        Else
            put_semidelim = oldsemi
        End If

    End Function

    Function quote_string(ByRef db As AQTDatabase, ByRef val_Renamed As String, Optional ByVal do_not_add_if_already_there As Boolean = False) As String
        'DESCRIPTION:
        'returns the string with quotes around it correct for the db object type
        '(handles text or numbers- just adds quotes for now because oracle does not interpret)
        'also escapes any qoutes that are already in it
        'if do_not_add_if_already_there = true then if string already has quotes on it then do not add more quotes to it
        'sybase/sqlserver:
        'always double up existing delimiters
        'Oracle:
        'if string contains quote, use double quotes instead, otherwise use single quote

        If do_not_add_if_already_there Then
            ' Only single quotes are checked. A lone "'" both starts and ends with one, so it is
            ' returned unchanged.
            If val_Renamed.StartsWith("'") And val_Renamed.EndsWith("'") Then
                quote_string = val_Renamed
                Exit Function
            End If
        End If

        If Not db Is Nothing Then
            If db.aqt_type = "I" Then
                ' oracle: if single quote in string, then use a double quote as the delimiter:  ['Joan' => "'Joan'"]
                If InStr(val_Renamed, "'") > 0 Then
                    quote_string = Chr(34) & Replace(val_Renamed, Chr(34), Chr(34) & Chr(34)) & Chr(34)
                Else
                    quote_string = "'" & val_Renamed & "'"
                End If
                Exit Function
            ElseIf db.aqt_type = "Y" Then
                'sybase: backslashes need to be escaped (odbc doesnt need to do this)
                If val_Renamed <> "" Then
                    ' val_Renamed is ByRef, so the caller's string keeps the doubled backslashes.
                    ' The value then falls through to the single-quote doubling below.
                    val_Renamed = Replace(val_Renamed, "\", "\\")
                End If
            End If
        End If

        'double up all single quotes (works for sybase, oracle, sql server)
        quote_string = "'" & Replace(val_Renamed, "'", "''") & "'"

    End Function


    Public Function file_dir(ByRef fname As String) As String
        'DESCRIPTION: Get the directory part of a full path and filename
        Dim pos As Short
        pos = Math.Max(VB.InStrRev(fname, "\"), VB.InStrRev(fname, "/"))
        ' The trailing separator is kept: "C:\x\y.sql" gives "C:\x\", "/x/y.sql" gives "/x/".
        If pos > 0 Then
            file_dir = VB.Left(fname, pos)
        Else
            file_dir = ""
        End If
    End Function

    Public Function parent_dir(ByRef dirname As String) As String
        parent_dir = dirname
        Try
            Dim dirinfo As DirectoryInfo = New DirectoryInfo(dirname)
            If Not dirinfo Is Nothing Then
                ' A root has no Parent and a bad path throws; either way the Catch returns dirname
                ' unchanged. A relative path comes back resolved against the current directory.
                parent_dir = dirinfo.Parent.FullName
            End If
        Catch e As Exception
            'do nothing
        End Try
    End Function

    Public Function findnb(ByRef s As String, ByRef startpos As Integer, Optional ByRef dirn As Short = 1, Optional ByRef ignore_ctl_chars As Boolean = False) As Integer
        'DESCRIPTION:  find next non-blank character in string starting at startpos in dirn direction
        'IN THIS VERSION, SHOULD USE INSTEAD OF INSTR, RIGHT TO FIND THE NON-BLANK AND CONSIDER RETURNS AND TABS AS NON-BLANK

        Dim c As String, maxpos As Integer
        findnb = 0
        Try
            findnb = startpos
            If startpos <= 0 Then findnb = 0 : Exit Function
            If s = "" Then Exit Function
            ' A forward start past the end returns startpos unchanged, not 0.
            If dirn = 1 Then
                maxpos = VB.Len(s)
                If startpos > maxpos Then Exit Function
            Else
                maxpos = 1
                If startpos < maxpos Then Exit Function
            End If

            ' When no non-blank is found, the loop variable ends one step past maxpos. A forward
            ' search then returns Len(s) + 1 and a backward search returns 0, so only the backward
            ' case gives 0.
            For findnb = startpos To maxpos Step dirn
                c = VB.Mid(s, findnb, 1)
                If ignore_ctl_chars Then
                    ' Without ignore_ctl_chars only the space is blank, and tabs and line breaks
                    ' count as non-blank.
                    If c <> " " And c <> vbCr And c <> vbLf And c <> vbTab Then
                        Exit Function
                    End If
                Else
                    If c <> " " Then
                        Exit Function
                    End If
                End If

            Next findnb
        Catch e As Exception
            err_msg_phil("findnb", e.Message, "")
            findnb = 0
        End Try
    End Function
    Public Function findnb_char(ByRef s As String, ByRef startpos As Integer, Optional ByRef dirn As Short = 1, Optional ByRef ignore_ctl_chars As Boolean = False) As String
        'DESCRIPTION:  find next non-blank character in string starting at startpos in dirn direction
        'similar to findnp but returns character instead of the position
        Dim p As Integer
        p = findnb(s, startpos, dirn, ignore_ctl_chars)
        ' p is 0 only for a backward search that finds nothing or a startpos of 0 or less. A
        ' forward search over trailing blanks gives "" from Mid instead of Nothing.
        If p = 0 Then findnb_char = Nothing : Exit Function

        findnb_char = VB.Mid(s, p, 1)
    End Function


    Public Function findb(ByRef s As String, ByRef startpos As Integer, Optional ByRef dirn As Short = 1, Optional ByRef ignore_ctl_chars As Boolean = False, Optional ByVal ignore_in_quote As Boolean = False, Optional ByVal ignore_in_squareBrak As Boolean = False) As Integer
        'DESCRIPTION:  find next blank in string starting at startpos in dirn direction
        findb = startpos
        If s = "" Then Exit Function
        Dim c As String, maxpos As Integer
        If dirn = 1 Then
            maxpos = VB.Len(s)
            If startpos > maxpos Then Exit Function
        Else
            maxpos = 1
            If startpos < maxpos Then Exit Function
        End If
        Dim inOneQuote As Boolean = False
        Dim inTwoQuote As Boolean = False
        Dim inOneBrak As Boolean = False
        Dim inTwoBrak As Boolean = False

        ' If no blank is found, findb ends one step past maxpos: Len(s) + 1 forward, 0 backward.
        ' An empty s or an out-of-range startpos returns startpos itself.
        For findb = startpos To maxpos Step dirn
            c = VB.Mid(s, findb, 1)
            'state machine to track if char is within quotes or square brackets
            If (ignore_in_quote And (inOneQuote Or inTwoQuote)) Or (ignore_in_squareBrak And (inOneBrak Or inTwoBrak)) Then
                c = c 'skip
            ElseIf ignore_ctl_chars Then
                If c = " " Or c = vbCr Or c = vbLf Or c = vbTab Or c = "," Or c = "(" Or c = "=" Then
                    Exit For
                End If
            Else
                If c = " " Then
                    Exit For
                End If
            End If
            ' Quote and bracket state is toggled after the test, so the opening quote or bracket
            ' is still checked itself. "[" and "]" flip the same flag, so the pairing also holds
            ' when scanning backwards.
            If c = Chr(39) Then inOneQuote = Not inOneQuote 'single quo
            If c = Chr(34) Then inTwoQuote = Not inTwoQuote 'double quo
            If c = "[" Then inOneBrak = Not inOneBrak
            If c = "]" Then inOneBrak = Not inOneBrak
        Next findb
    End Function

    Public Function Find_Next_Word(ByVal s As String, ByVal pos As String, ByRef spos As Integer, ByRef epos As Integer) As String
        Try
            ' pos is a String converted to Integer here. A non-numeric pos throws, and the Catch
            ' returns "".
            spos = findnb(s, pos, 1, False)
            If spos = 0 Then
                Find_Next_Word = "" : Exit Function
            End If
            ' The word ends at the next space only, so tabs and line breaks stay inside it. With
            ' no later space, it runs to the end of s.
            epos = InStr(spos, s, " ")
            If epos = 0 Then
                epos = Len(s)
            Else
                epos = epos - 1
            End If
            Return Mid(s, spos, epos - spos + 1)
        Catch ex As Exception
            'do nothing
        End Try
        Find_Next_Word = ""
    End Function


End Module
