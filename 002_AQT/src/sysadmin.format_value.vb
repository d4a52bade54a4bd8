' Converts one text value according to a format spec: a keyword, optionally followed by a
' bracketed argument, or several such specs joined by colons and applied left to right. An empty
' spec returns the value unchanged, and a colon-joined spec is split and each part run through a
' recursive call. Otherwise the lowercased keyword picks a branch in the Select Case, with the
' bracket contents passed as fcat. Each branch either returns directly or falls through to the
' final Return of str_val. str_val starts as the input, so a branch that neither returns nor
' resets str_val yields the value unchanged. Runtime errors jump to proc_err, which logs them and
' returns whatever str_val holds at that moment.
Option Strict Off
Option Explicit On
Partial Module sysadmin
    ''' <summary>
    ''' dataval is ByRef, so the colon-chaining path and the viewc and tstotime branches reassign
    ''' the caller's variable, not just a local copy. admp is only read by the "datavals" branch.
    ''' </summary>
    Public Function adm_format_value_obj(ByRef db As AQTDatabase, ByRef dataval As String, ByRef fmt As String, ByRef admp As admparm) As String
        Dim i As Integer
        Dim pos As Short
        ' Shared by every branch that calls splitup_line_simple; those branches read the pieces
        ' from index 1 upward.
        Dim parr(20) As String
        Dim num As Short
        Dim subval As String
        ' Any conversion or overflow error in a branch lands in proc_err rather than propagating
        ' to the caller.
        On Error GoTo proc_err
        Dim fcat As String = ""
        Dim parms As String = ""
        Dim str_val As String
        Dim keywrd As String
        Dim parm1, str1 As String
        str1 = ""
        ' Seeding str_val with the input makes unchanged input the default result for branches
        ' that fall out of the Select.
        str_val = dataval
        If Len(fmt) = 0 Then Return str_val
        Dim dval As Double
        Dim found As Boolean
        Dim p1, p2 As Short
        Dim pdate As Date
        Dim row1, row2 As Integer
        ' A spec such as "trim:left(5)" becomes two specs, applied in order, so each result feeds
        ' the next one.
        If InStr(fmt, ":") > 0 Then ' multiple formats
            Dim colf2 As Collection = splitup_line_coll(fmt, ":", True, False, False, "", False, False, False, False, False, False, False, False)
            For Each forx As String In colf2
                dataval = adm_format_value_obj(db, dataval, forx, admp)
            Next
            Return dataval
        End If
        ' The keyword is matched lowercased, but the argument is cut from the original fmt so its
        ' case is kept; "After(AS)" gives keyword "after" and parms "(AS)", from which removebrak
        ' derives fcat.
        keywrd = LCase(fmt)
        pos = InStr(keywrd, "(")
        If pos > 0 Then
            keywrd = Left(keywrd, pos - 1)
            parms = Mid(fmt, pos)
            fcat = removebrak(parms)
        End If
        Select Case keywrd
            Case "*"
                Return format_col_name(db, dataval, True, False)
            Case "bool"
                ' "Y", "yes" and "TRUE" match case-insensitively, "1" only exactly; everything
                ' else, including empty, gives "0".
                If StrComp(dataval, "y", CompareMethod.Text) = 0 Or dataval = "1" Or StrComp(dataval, "yes", CompareMethod.Text) = 0 _
                        Or StrComp(dataval, "true", CompareMethod.Text) = 0 Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case "dequote"
                ' Doubles each single quote, so O'Neil becomes O''Neil.
                Return Replace(dataval, "'", "''")
            Case "debrak"
                Return removebrak(dataval)
            ' Takes the text between the first "(" (which must not be the first character) and the
            ' last ")". If the text does not end in CRLF it is still returned, through the final
            ' Return of str_val. Without such brackets the value comes back unchanged.
            Case "debrak2"
                str_val = dataval
                pos = InStr(dataval, "(")
                If pos > 1 Then
                    p1 = InStrRev(dataval, ")")
                    If p1 > pos + 1 Then
                        str_val = Mid(dataval, pos + 1, p1 - pos - 1)
                        If Left(str_val, 2) = vbCrLf Then str_val = Mid(str_val, 3)
                        If Right(str_val, 2) = vbCrLf Then
                            str_val = Left(str_val, Len(str_val) - 2)
                            Return str_val
                        End If
                    End If
                End If
            ' str_val is emptied first, so a value without a matching bracket pair yields "". The
            ' closing position comes from findstring, searching from just after "(".
            Case "debrak3"
                str_val = ""
                pos = InStr(dataval, "(")
                If pos > 0 Then
                    p1 = InStr(pos, dataval, ")")
                    p1 = findstring(dataval, pos + 1, outlen, ")", True, "", False, "", False, False, False, False, True)
                    If p1 > 0 Then
                        Return Mid(dataval, pos + 1, p1 - pos - 1)
                    End If
                End If
            ' The argument is a list of from,to pairs with an optional default. With
            ' conv(a,Alpha,b,Beta,Other), "B" gives "Beta" (case-insensitive), and "z" gives
            ' "Other" because the count of 5 is odd. With an even count, unmatched input is
            ' returned as it is.
            Case "conv"
                parms = ","
                num = splitup_line_simple(fcat, parms, 20, parr, True, False, False, False, "", False, False, False)
                For i = 1 To num Step 2
                    If StrComp(parr(i), dataval, CompareMethod.Text) = 0 Then
                        Return parr(i + 1)
                    End If
                Next
                If num Mod 2 = 1 Then
                    Return parr(num)
                Else
                    Return dataval
                End If
            ' The first pass looks for an exact case-insensitive match, with a "<b>" entry
            ' standing for an empty value. The second pass takes the first "*" entry as a
            ' catch-all. With no admp or no match, the input falls through unchanged.
            Case "datavals"
                Dim e As Integer
                Dim p As String
                If admp Is Nothing = False Then
                    e = admp.num_datavals
                    For i = 1 To e
                        p = admp(i)
                        If p = "<b>" Then p = ""
                        If StrComp(dataval, p, CompareMethod.Text) = 0 Then
                            Return admp.dataval_array_passval(i)
                        End If
                    Next
                    e = admp.num_datavals
                    For i = 1 To e
                        If admp(i) = "*" Then
                            Return admp.dataval_array_passval(i)
                        End If
                    Next
                End If
            Case "view"
                Return get_view_text(db, dataval)
            Case "viewc"
                ' Trailing blanks and one trailing semicolon are removed, so "... WITH CHECK
                ' OPTION;" still gives "1".
                dataval = RTrim(dataval)
                If Right(dataval, 1) = ";" Then dataval = Left(dataval, Len(dataval) - 1)
                If StrComp(Right(RTrim(dataval), 12), "check option", CompareMethod.Text) = 0 Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case "vieww"
                ' Only a " with " that starts within the last 25 characters of the cleaned text
                ' counts. For "... with check option" the text after "with" is trimmed, giving
                ' "check option". Otherwise the result is "".
                str_val = ""
                subval = clean_text(dataval, 0)
                pos = InStrRev(subval, " with ", , CompareMethod.Text)
                If pos = 0 Then Return str_val
                If pos < Len(subval) - 25 Then Return str_val
                Return Trim(Mid(subval, pos + 5))
            Case "nb"
                If Len(dataval) > 0 Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case "yn"
                ' Only "0" and uppercase "N" give "No"; lowercase "n" and empty input give "Yes".
                If dataval = "0" Or dataval = "N" Then
                    Return "No"
                Else
                    Return "Yes"
                End If
            Case "after"
                ' A CRLF delimiter is searched in the raw value, since the cleaned text is not
                ' used for it; any other delimiter is searched in clean_text output. Either way,
                ' the found position is then applied to the original dataval.
                If fcat = vbCrLf Then
                    subval = dataval
                Else
                    subval = clean_text(dataval, 0)
                End If
                pos = InStr(1, subval, fcat, CompareMethod.Text)
                If pos > 0 Then
                    str_val = Mid(dataval, pos + Len(fcat))
                Else
                    str_val = Trim(dataval)
                End If
                Return clean_text_start(str_val)
            Case "after2"
                ' Unlike "after", the result starts at the match, so the delimiter itself is kept.
                pos = findstring(dataval, 1, outlen, fcat, True, "", False, "", False, True, False, False, True)
                If pos > 0 Then
                    Return Mid(dataval, pos)
                Else
                    Return dataval
                End If
            Case "before"
                ' The argument lists alternative delimiters, and the first listed one that occurs
                ' wins, not the one that occurs earliest in the text. The value is cut at that
                ' position.
                subval = clean_text(dataval, 0)
                parms = ","
                num = splitup_line_simple(fcat, parms, 20, parr, True, False, False, False, "", False, False, False)
                For i = 1 To num
                    pos = InStr(1, subval, parr(i), CompareMethod.Text)
                    If pos > 0 Then Exit For
                Next
                If pos > 0 Then
                    Return Left(dataval, pos - 1)
                Else
                    Return dataval
                End If
            Case "beforebrak"
                ' "myproc(a int)" gives "myproc", and "myproc x" also gives "myproc" through the
                ' space fallback.
                pos = InStr(dataval, "(") ' find function paramaters
                If pos = 0 Then
                    pos = InStr(dataval, " ") ' find end of function name
                End If
                If pos > 0 Then Return Left(dataval, pos - 1)
                Return dataval
            Case "beforesemi"
                pos = InStr(dataval, ";")
                If pos > 0 Then Return Left(dataval, pos - 1)
                Return dataval
            Case "contains"
                ' A bare argument such as contains(abc) is widened to "abc,1,0", so the default
                ' results are "1" and "0". The test is case-insensitive.
                If InStr(fcat, ",") = 0 Then fcat = fcat & ",1,0"
                parms = ","
                num = splitup_line_simple(fcat, parms, 3, parr, True, False, False, False, "", False, False, False)
                If InStr(1, dataval, parr(1), CompareMethod.Text) > 0 Then
                    Return parr(2)
                Else
                    Return parr(3)
                End If
            Case "wordafter"
                ' wordafter(table) on "create table foo bar" trims to "foo bar" and then takes
                ' Left up to and including the space, giving "foo " with its trailing blank. A
                ' missing keyword gives "".
                str_val = ""
                pos = InStr(1, dataval, fcat, CompareMethod.Text)
                If pos > 0 Then
                    parms = Trim(Mid(dataval, pos + Len(fcat)))
                    parms = Replace(parms, vbCrLf, " ")
                    pos = InStr(parms, " ")
                    If pos > 0 Then
                        str_val = Left(parms, pos)
                        Return str_val
                    Else
                        Return parms
                    End If
                Else
                    Return str_val
                End If
            Case "getparm"
                ' getparm(size) on "a=1 size=20 b=2" finds "size=" and returns "20 ", the trailing
                ' blank included. A value with nothing after it is returned whole, and a missing
                ' key falls through as "".
                str_val = ""
                pos = InStr(1, dataval, fcat & "=", CompareMethod.Text)
                If pos > 0 Then
                    parms = Trim(Mid(dataval, pos + Len(fcat) + 1))
                    pos = InStr(parms, " ")
                    If pos > 0 Then
                        str_val = Left(parms, pos)
                        Return str_val
                    Else
                        Return parms
                    End If
                End If
            ' The argument is mask,trueval,falseval. ifbit(4,on,off) with "6" gives "on", since 6
            ' And 4 = 4; with "2" it gives "off". Without a trueval a set bit gives "1", and
            ' without a falseval a clear bit gives "0". A non-numeric value makes CLng fail, and
            ' the handler then returns the falseval default.
            Case "ifbit"
                Dim bitval As Integer
                parms = ","
                num = splitup_line_simple(fcat, parms, 3, parr, True, False, False, False, "", False, False, False)
                bitval = CInt(Val(parr(1)))
                str_val = "0"
                If Len(parr(3)) > 0 Then
                    str_val = parr(3)
                End If
                If bitval > 0 Then
                    If (CLng(dataval) And bitval) = bitval Then
                        str_val = "1"
                        If Len(parr(2)) > 0 Then Return parr(2)
                    End If
                End If
            Case "ifeq"
                If StrComp(dataval, fcat, CompareMethod.Text) = 0 Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case "ifin"
                ' If no entry matches, the branch falls through and returns the "0" held in
                ' str_val.
                parms = ","
                num = splitup_line_simple(fcat, parms, 20, parr, True, False, False, False, "", False, False, False)
                str_val = "0"
                For i = 1 To num
                    If StrComp(parr(i), dataval, CompareMethod.Text) = 0 Then
                        Return "1"
                    End If
                Next
            ' if(ge,10) with "12" gives "1". The four numeric operators compare Val results, so
            ' non-numeric text counts as 0. eq and ne compare text case-insensitively. An unknown
            ' operator or an empty value gives "0".
            Case "if"
                found = False
                str_val = "0"
                If dataval = "" Then Return str_val
                parms = ","
                split_two(fcat, parms, parm1, str1, True)
                dval = Val(dataval)
                Select Case parm1
                    Case "ge"
                        found = (dval >= Val(str1))
                    Case "gt"
                        found = (dval > Val(str1))
                    Case "lt"
                        found = (dval < Val(str1))
                    Case "le"
                        found = (dval <= Val(str1))
                    Case "eq"
                        found = (StrComp(dataval, str1, CompareMethod.Text) = 0)
                    Case "ne"
                        found = (StrComp(dataval, str1, CompareMethod.Text) <> 0)
                End Select
                If found Then
                    Return "1"
                Else
                    Return "0"
                End If
            Case "chalter"
                ' "  CREATE VIEW v" keeps the two leading blanks and becomes "  alter VIEW v".
                ' Text without "create " is returned unchanged.
                pos = InStr(1, dataval, "create ", CompareMethod.Text)
                If pos = 0 Then
                    str_val = dataval
                Else
                    str_val = "alter " & Mid(dataval, pos + 7)
                End If
                If pos > 1 Then str_val = Left(dataval, pos - 1) & str_val
                Return str_val
            Case "schema"
                ' Returns everything before the first dot that findstring reports, for example
                ' "sch.tab" gives "sch"; "tabname" below returns the part after it.
                pos = findstring(dataval, 1, outlen, ".", False, "", False, "", False, False, False, False, True)
                If pos > 0 Then
                    Return Left(dataval, pos - 1)
                Else
                    Return dataval
                End If
            Case "oraproc2"
                ' The leading space lets a keyword at the very start match " IS " or " AS ", and
                ' the later of the two first hits is used. Since parms is one character longer in
                ' front, pos+3 in dataval lands just past the keyword and its following space. If
                ' neither keyword is found, the original value is returned.
                parms = " " & clean_text2(dataval, 0)
                pos = findstring(parms, 1, outlen, " IS ", True, "", False, "", False, True, False, False, True)
                p1 = findstring(parms, 1, outlen, " AS ", True, "", False, "", False, True, False, False, True)
                If p1 > pos Then pos = p1
                If pos > 0 Then
                    Return Mid(dataval, pos + 3)
                End If
                Return str_val
            Case "oraproc"
                ' Drops the leading token up to the first position instr_any reports for a space
                ' or line feed, then keeps text from the next space, bracket or line feed. A
                ' leading CR and then LF are stripped.
                parms = Trim(dataval)
                parm1 = " " & vbLf
                pos = instr_any(parms, parm1, 1, num)
                parms = Trim(Mid(parms, pos + 1))
                parm1 = " (" & vbLf
                pos = instr_any(parms, parm1, 1, num)
                If pos > 0 Then parms = Trim(Mid(parms, pos))
                If Left(parms, 1) = vbCr Then parms = Mid(parms, 2)
                If Left(parms, 1) = vbLf Then parms = Mid(parms, 2)
                Return parms
            Case "proctext"
                ' Same scan as "oraproc", but two leading tokens are skipped before searching for
                ' the space, bracket or line feed.
                parms = Trim(dataval)
                parm1 = " " & vbLf
                pos = instr_any(parms, parm1, 1, num)
                parms = Trim(Mid(parms, pos + 1))
                parm1 = " " & vbLf
                pos = instr_any(parms, parm1, 1, num)
                parms = Trim(Mid(parms, pos + 1))
                parm1 = " (" & vbLf
                pos = instr_any(parms, parm1, 1, num)
                parms = Trim(Mid(parms, pos))
                If Left(parms, 1) = vbCr Then parms = Mid(parms, 2)
                If Left(parms, 1) = vbLf Then parms = Mid(parms, 2)
                Return parms
            Case "trigtext"
                ' The loop retries after each "for " that is not followed by "each ". Every retry
                ' cuts parms past the match, so it always advances and ends when no "for " is
                ' left, returning the input. After "for each row" or "for each statement", the
                ' rest is returned trimmed.
                str_val = dataval
                parms = Trim(dataval)
again2:
                pos = InStr(1, parms, "for ", CompareMethod.Text)
                If pos = 0 Then Return str_val
                parms = Trim(Mid(parms, pos + 4))
                If LCase(Left(parms, 5)) = "each " Then
                    parms = Trim(Mid(parms, 6))
                    If LCase(Left(parms, 3)) = "row" Then
                        parms = Trim(Mid(parms, 4))
                    ElseIf LCase(Left(parms, 9)) = "statement" Then
                        parms = Trim(Mid(parms, 10))
                    End If
                Else
                    GoTo again2
                End If
                If Left(parms, 1) = vbCr Then parms = Mid(parms, 2)
                If Left(parms, 1) = vbLf Then parms = Mid(parms, 2)
                Return Trim(parms)
            Case "repc"
                Return Replace(dataval, ",", "*")
            Case "dec"
                Return Replace(dataval, ",", ".")
            Case "dec1"
                ' "-1" becomes empty; any other value falls through with its commas already turned
                ' into dots.
                str_val = Replace(dataval, ",", ".")
                If str_val = "-1" Then Return ""
            Case "as400text"
                Return Replace(dataval, vbTab, vbCrLf)
            Case "todate"
                ' Only values whose first four characters are numeric are passed to
                ' format_date_todate.
                If IsNumeric(Left(dataval, 4)) Then
                    Return format_date_todate(db, dataval, True)
                Else
                    Return dataval
                End If
            Case "size"
                str_val = dataval
                If IsNumeric(dataval) = False Then Return str_val
                dval = Val(dataval)
                Return format_column_length(dval)
            Case "mdesc"
                ' Text before "InnoDB" is trimmed and loses a final semicolon; without "InnoDB"
                ' the input is returned unchanged.
                pos = InStr(dataval, "InnoDB")
                If pos > 0 Then
                    dataval = Trim(Left(dataval, pos - 1))
                    Return remove_last_char(dataval, ";")
                End If
            Case "ascii"
                ' After translation the string is cut at the first null character.
                str_val = Translate_EBCDIC_Ascii(dataval, True) ' convert ebcdic to ascii
                Return text_before(str_val, vbNullChar)
            Case "trimsemi"
                parms = RTrim(dataval)
                Return remove_last_char(parms, ";")
            Case "secstotime"
                ' The sign is discarded. For 3725: p1 = 1 hour, 125 remains, p2 = 2 minutes, 5
                ' remains, giving "1 hrs 02 mins 05 secs". 125 gives "2 mins 5 secs" and 42 gives
                ' "42 secs". p1 is a Short, so more than 32767 hours overflows into proc_err.
                dval = Val(dataval)
                If dval < 0 Then
                    dval = System.Math.Abs(dval)
                End If
                p1 = Int(dval / 3600)
                dval = dval - (p1 * 3600)
                p2 = Int(dval / 60)
                dval = dval - (p2 * 60)
                If p1 = 0 And p2 = 0 Then
                    Return dval & " secs"
                ElseIf p1 = 0 Then
                    Return p2 & " mins " & dval & " secs"
                Else
                    Return p1 & " hrs " & VB6Format(p2, "00") & " mins " & VB6Format(dval, "00") & " secs"
                End If
            Case "tstotime"
                ' A timestamp of the form yyyy-mm-dd-hh.mm.ss has its dots turned into colons and
                ' its dash at position 11 turned into a space, then is cut to 19 characters so
                ' IsDate can parse it.
                dataval = Replace(dataval, ".", ":")
                If Mid(dataval, 11, 1) = "-" Then
                    Mid(dataval, 11, 1) = " "
                End If
                dataval = Left(dataval, 19)
                If IsDate(dataval) Then
                    pdate = CDate(dataval)
                    str_val = pdate.ToString("HH:mm:ss")
                    ' Only the day of the month is compared with today, so the same day in another
                    ' month shows no date suffix. Input that cannot be parsed returns the original
                    ' value from str_val.
                    If DateAndTime.Day(pdate) <> DateAndTime.Day(Now()) Then
                        Return str_val & " (" & pdate.ToString("dd MMM") & ")"
                    End If
                End If
            Case "perc"
                ' An empty value falls through and returns the empty str_val.
                If dataval <> "" Then
                    Return dataval & "%"
                End If
            Case "tabname"
                pos = findstring(dataval, 1, outlen, ".", False, "", False, "", False, False, False, False, True)
                If pos > 0 Then
                    Return Mid(dataval, pos + 1)
                End If
                Return dataval
            Case "db2proc"
                ' When the nearest non-blank character before "Begin", as found by findnb
                ' searching backward, is ":", the Begin carries a label. The start moves back to
                ' the label's word, after the last space or line feed before it.
                pos = findstring(dataval, 1, outlen, "Begin", True, "", False, "", False, True, False, False, True)
                If pos > 0 Then
                    p1 = findnb(dataval, pos - 1, -1, True)
                    If p1 > 0 Then
                        parms = Mid(dataval, p1, 1)
                    Else
                        parms = ""
                    End If
                    If parms = ":" Then
                        p1 = findnb(dataval, p1 - 1, -1, True)
                        pos = InStrRev(dataval, " ", p1)
                        row1 = InStrRev(dataval, vbLf, p1)
                        If row1 > pos Then
                            pos = row1 + 1
                        End If
                    End If
                End If
                If pos > 0 Then
                    Return Mid(dataval, pos)
                Else
                    Return dataval
                End If
            Case "between"
                parms = ","
                ' between(from,to) finds " from " and then " to " in the cleaned text, and
                ' requires the second to follow the first. Adding Len(parr(1)) + 2 skips the first
                ' keyword and its two spaces. Anything else returns "".
                splitup_line_simple(fcat, parms, 2, parr, True, True, False, False, "", False, False, False)
                ' get the keywords
                subval = clean_text(dataval, 0)
                str1 = " " & parr(1) & " "
                str_val = ""
                pos = findstring(subval, 1, outlen, str1, False, "", False, "", False, True, False, False, True)
                If pos > 0 Then
                    str1 = " " & parr(2) & " "
                    p1 = findstring(subval, 1, outlen, str1, False, "", False, "", False, True, False, False, True)
                    If p1 > 0 And p1 > pos Then
                        pos = pos + Len(parr(1)) + 2
                        Return Trim(Mid(dataval, pos, p1 - pos))
                    End If
                End If
            Case "sqlmxuser"
                If IsNumeric(dataval) Then
                    dval = CDbl(dataval)
                    ' Splits the number into a whole value/256 part and a remainder part: 258 gives
                    ' "[1,2]". Non-numeric input is returned unchanged.
                    row1 = Fix(dval / 256)
                    subval = "[" & row1 & ","
                    row1 = dval Mod 256
                    Return subval & row1 & "]"
                End If
            Case "db2trigcols"
                ' An INSTEAD OF trigger has " of " twice, so the search moves on to the next " of
                ' ". The column list is the text between that " of " and " on ", giving "a, b" for
                ' "after update of a, b on tab". Otherwise the result is "".
                subval = clean_text(dataval, 0)
                str1 = " of "
                str_val = ""
                pos = findstring(subval, 1, outlen, str1, False, "", False, "", False, True, False, False, True)
                If pos > 0 Then
                    row1 = pos
                    If LCase(prevword(subval, row1, row2, False)) = "instead" Then ' instead of trigger
                        pos = findstring(subval, pos + 4, outlen, str1, False, "", False, "", False, True, False, False, True)
                    End If
                End If
                If pos > 0 Then
                    str1 = " on "
                    p1 = findstring(subval, 1, outlen, str1, False, "", False, "", False, True, False, False, True)
                    If p1 > 0 And p1 > pos Then
                        pos = pos + 4
                        Return Trim(Mid(dataval, pos, p1 - pos))
                    End If
                End If
            Case "mult"
                ' Non-numeric operands fall through and return the input unchanged.
                If IsNumeric(dataval) And IsNumeric(fcat) Then
                    Return (CLng(dataval) * CLng(fcat)).ToString
                End If
            Case "div"
                If IsNumeric(dataval) And IsNumeric(fcat) Then
                    ' "/" divides as Double and CLng then rounds half to even, so 7/2 gives "4"
                    ' and 5/2 gives "2".
                    Return CLng(CLng(dataval) / CLng(fcat)).ToString
                End If
            Case "mqt"
                ' " AS(" is tried only when " AS " is absent. An empty bracket result returns the
                ' whole value.
                pos = findstring(dataval, 1, outlen, " AS ", True, "", False, "", False, True, False, False, True)
                If pos = 0 Then
                    pos = findstring(dataval, 1, outlen, " AS(", True, "", False, "", False, True, False, False, True)
                End If
                If pos > 0 Then
                    str1 = text_between_brak(dataval, pos)
                    subval = str1
                    If subval <> "" Then Return subval
                End If
                Return dataval
            Case "formatsql"
                Dim dbnul As String = ""
                subval = format_sql(db, dataval, dbnul, False, False)
                If subval = "" Then Return dataval
                Return subval
            Case "startswith"
                ' The integer results are converted to "1" and "0" because the return type is
                ' String; the prefix test ignores case.
                If dataval.ToLower.StartsWith(fcat.ToLower) Then
                    Return 1
                End If
                Return 0
            Case "iswords"
                ' Gives 1 only when the cleaned value's leading words equal the comma list in
                ' order, ignoring case: iswords(create,view) on "CREATE VIEW x" gives 1. An empty
                ' list, or a value with fewer words than the list, gives 0.
                str_val = clean_text(dataval, 100)
                subval = str_val
                Dim cllines As Collection = splitup_line_coll(subval, " ", True, False, False, "", False, False, False, False, False, False, False, False)
                Dim colf As Collection = splitup_line_coll(fcat, ",", True, False, False, "", False, False, False, False, False, False, False, False)
                For i = 1 To colf.Count
                    If i > cllines.Count Then
                        Return 0
                    End If
                    If colf.Item(i).ToString.ToLower <> cllines.Item(i).ToString.ToLower Then
                        Return 0
                    End If
                Next
                If colf.Count > 0 Then
                    Return 1
                End If
                Return 0
            Case "left"
                ' A zero, negative or non-numeric length gives "".
                Dim ln As Integer = CInt(Val(fcat))
                If ln > 0 Then
                    Return Left(dataval, ln)
                End If
                Return ""
            Case "trim"
                Return Trim(dataval)
            Case "substr"
                parms = ","
                ' The 1-based start and length must both be positive; otherwise the value is
                ' returned whole.
                split_two_num(fcat, parms, p1, p2)
                If p1 > 0 And p2 > 0 Then
                    Return Mid(dataval, p1, p2)
                End If
                Return dataval
            Case Else
                ' An unknown keyword is traced only when dbug is set, and the input is returned
                ' unchanged.
                If dbug Then
                    mod_trace("adm_format", "invalid function " & fmt, "", "", "", "", "", "", "")
                End If
        End Select
        Return str_val
proc_err:
        ' The returned str_val reflects the failing branch's progress, and dataval may already
        ' have been changed by that branch.
        err_msg_simple("adm_format", Err.Description, dataval & ";" & fmt)
        Return str_val
    End Function
End Module
