' Converts identifier-like text between case styles and applies named text functions to a single
' value. dofunc hands its function text to splitup_function, which fills in the function name, an
' argument count and up to four arguments. dofunc then chooses a transformation by the lowercased
' name. Unknown names, and cases whose argument checks fail, fall through and return the value
' unchanged. The scase function reuses the sentence-casing style of docase, and getcase detects a
' style by running docase on the input and comparing the result. The numeric functions share
' tidynum, which strips thousands separators according to dec_delimiter_is_comma before the value
' is parsed.
Partial Module ModString

    ''' <summary>
    ''' opt selects the style; 0 and any value outside 1 to 6 return the input unchanged because
    ''' outval starts as inval. opt is ByRef but never assigned. HandleUnusualChars is only passed
    ''' through to AQTLcase and AQTUcase.
    ''' </summary>
    Public Function docase(ByVal inval As String, ByRef opt As Short, Optional ByVal HandleUnusualChars As Boolean = False) As String
        Dim outval As String
        Dim I As Short
        Dim CurChar As String
        outval = inval
        Dim o2 As String, Old As String, New2 As String
        Old = inval
        o2 = ""
        Select Case opt
            Case 0 ' Don't do anything
                outval = old
            Case 1  ' lcase all
                outval = AQTLcase(old, HandleUnusualChars)
            Case 2  ' ucase all
                outval = AQTUcase(old, HandleUnusualChars)
            Case 3   ' scase
                ' Lowercases everything, then capitalises the first character and every character
                ' that follows a space, underscore, hyphen, period, comma or parenthesis in the
                ' original text, so "order-line (draft)" becomes "Order-Line (Draft)". Afterwards
                ' every "sql", matched case-insensitively, becomes "SQL", so "my sql table" gives
                ' "My SQL Table".
                outval = AQTLcase(old, HandleUnusualChars)
                For I = 1 To Len(old)
                    If I = 1 Then
                        Mid$(outval, 1, 1) = AQTUcase(Left$(old, 1), HandleUnusualChars)
                    Else
                        CurChar = Mid(old, I - 1, 1)
                        If InStr(" _-.,()", CurChar) > 0 Then
                            Mid$(outval, I, 1) = AQTUcase(Mid(outval, I, 1), HandleUnusualChars)
                        End If
                    End If
                Next
                ' Handle SQL
                outval = Replace(outval, "sql", "SQL", 1, -1, CompareMethod.Text)
            Case 4 ' separate words with underscore
                ' Spaces become underscores first so they count as existing separators. An
                ' underscore is then inserted wherever a lowercase letter is followed by an
                ' uppercase one, and the whole result is uppercased, so "customerName" becomes
                ' "customer_Name" and then "CUSTOMER_NAME".
                Old = Replace(Old, " ", "_")
                For I = 1 To Len(old)
                    CurChar = Mid(old, I, 1)
                    If I > 1 Then
                        New2 = Mid(old, I - 1, 1)
                        If CurChar <> "_" And New2 <> "_" Then
                            If IsLowerCase(New2) And IsUpperCase(CurChar) Then
                                o2 &= "_"
                            End If
                        End If
                    End If
                    o2 &= CurChar
                Next
                outval = AQTUcase(o2, HandleUnusualChars)
            Case 5 ' Start With Upper Case, followed by lower case, ex: Customer Name
                ' Text with no space or underscore that is already mixed case is returned exactly
                ' as given.
                If InStr(old, " ") = 0 And InStr(old, "_") = 0 And IsMixedCase(old) Then ' Already mixed case
                    outval = old
                Else
                    For I = 1 To Len(old)
                        CurChar = Mid(old, I, 1)
                        If I > 1 Then
                            New2 = Mid(old, I - 1, 1)
                            If New2 = "_" Or New2 = " " Then
                                ' The separator was appended on the previous pass; Left drops it
                                ' before adding the uppercased character, so separators disappear:
                                ' "CUSTOMER_NAME" gives "CustomerName".
                                o2 = Left(o2, Len(o2) - 1) & AQTUcase(CurChar, HandleUnusualChars)
                            Else
                                o2 &= AQTLcase(CurChar, HandleUnusualChars)
                            End If
                        Else
                            ' A leading separator is uppercased here unchanged and then dropped on
                            ' the next pass by the branch above.
                            o2 = AQTUcase(CurChar, HandleUnusualChars)
                        End If
                    Next
                    outval = o2
                End If
            Case 6 ' Remove underscores
                ' Underscores become spaces, a space is inserted at each lowercase-to-uppercase
                ' boundary, and each word is capitalised with the rest lowercased, so both
                ' "customerName" and "CUSTOMER_NAME" give "Customer Name".
                old = Replace(old, "_", " ")
                For I = 1 To Len(old)
                    CurChar = Mid(old, I, 1)
                    If I > 1 Then
                        New2 = Mid(old, I - 1, 1)
                        If New2 = " " Or (IsLowerCase(New2) And IsUpperCase(CurChar)) Then
                            ' Adds a space only at a case boundary, never next to an existing
                            ' space, so no double spaces are produced.
                            If New2 <> " " And CurChar <> " " Then o2 &= " "
                            o2 &= AQTUcase(CurChar, HandleUnusualChars)
                        Else
                            o2 &= AQTLcase(CurChar, HandleUnusualChars)
                        End If
                    Else
                        o2 = AQTUcase(CurChar, HandleUnusualChars)
                    End If
                Next
                outval = o2
        End Select
        docase = outval
    End Function
    ''' <summary>
    ''' Tries styles 1 to 3 in order and returns the first whose output equals the input: "abc"
    ''' gives 1, "ABC" gives 2, "Abc" gives 3. Text without letters, such as "123", already matches
    ''' 1. Empty or Nothing input, no match, or any exception gives 0.
    ''' </summary>
    Friend Function getcase(ByVal s As String) As Short
        Dim X As Short
        getcase = 0
        Try
            If Not s Is Nothing And s <> "" Then
                For X = 1 To 3
                    If docase(s, X) = s Then
                        getcase = X
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Function
#Region "Functions"
    ''' <summary>
    ''' Returns the transformed value, the error description, or a date message. parmvalue is ByRef,
    ''' and the date and deperc cases overwrite it, so the caller's variable can change even when
    ''' the result is an error or the unchanged text.
    ''' </summary>
    Public Function dofunc(ByRef parmvalue As String, ByRef parmfunc As String, ByRef first_parmvalue As String) As String
        ' Replaced Conversion.val usage with CDec(x) throughout this module - 2014-11-06
        ' Replaced With CDec(X) again with Conversion.Val(X) due to localization issues
        Dim outval As String, retval As String, func As String
        Dim parmcount As Short, I As Short, J As Short
        Dim Args(4) As String
        Dim ok As Boolean
        ' Any runtime error, such as a non-numeric count given to left, mid or right, jumps to
        ' ErrorHandler, which returns Err.Description as the result instead of raising it.
        On Error GoTo ErrorHandler
        retval = ""
        parmcount = 0
        init_array(Args)
        Dim dt1, dt2 As Date
        dt1 = Date.FromOADate(0)
        dt2 = Date.FromOADate(0)
        Dim s1 As String, first_char As String
        Dim APAP As Short
        Dim ns1 As String, ns2 As String
        first_char = ""
        outval = parmvalue
        ' Split apart function
        splitup_function(parmfunc, retval, parmcount, Args, 4, False)
        ' ns1 and ns2 are the first two arguments with double quotes removed; ifnull, ifempty,
        ' ifblank and the before/after family return or search for them as literal text.
        ns1 = removechar(Args(1), Chr(34), False)
        If InStr(ns1, "]") > 0 Then
            ns1 = replace_delim(ns1)
        End If
        ns2 = removechar(Args(2), Chr(34), False)
        If InStr(ns2, "]") > 0 Then
            ns2 = replace_delim(ns2)
        End If
        ' Arguments are used from index 1; element 0 of Args is never read.
        For I = 1 To 4
            If InStr(Args(I), "]") > 0 Then
                Args(I) = replace_delim(Args(I))
            End If
        Next
        ' Function names match case-insensitively.
        func = LCase(retval)
        Select Case func
            Case "lcase"
                Return LCase(parmvalue)
            Case "ucase"
                Return UCase(parmvalue)
            Case "scase"
                Return docase(parmvalue, 3)
            Case "left"
                If parmcount > 0 Then
                    Return Left(parmvalue, Args(1))
                End If
            Case "mid"
                If parmcount = 1 Then
                    Return Mid(parmvalue, Args(1))
                ElseIf parmcount = 2 Then
                    Return Mid(parmvalue, Args(1), Args(2))
                Else
                    ' do nothing
                End If
            Case "right"
                If parmcount > 0 Then
                    Return Right(parmvalue, Args(1))
                End If
            Case "nib"
                ' Whitespace-only values become "(null)"; anything else falls through unchanged.
                If Trim(parmvalue) = "" Then
                    Return "(null)"
                End If
            Case LCase("DATE"), "date2" ' DATE # DATE assumes value is in date format; "Date2" expects text string YYYY-MM-DDTHH24:MI:SS with optional fractional portion after seconds
                Dim fractional As String
                Dim fracpos, decimals As Short
                fractional = ""
                decimals = 0
                ' Until the format is chosen, errors return "Invalid date value" instead of the
                ' generic error text.
                On Error GoTo BadValue
                If parmvalue = "" Or isnullstring(parmvalue) Then
                    Return "(null)"
                End If
                If IsDate(parmvalue) = False Then
                    ' A value shaped "yyyy-MM-dd-HH.mm.ss.ffffff" (26 characters) has its last
                    ' period at position 20, so the six digits after it become fractional and the
                    ' value is cut to 19 characters. The hyphen at position 11 then becomes a
                    ' space, and the next step turns the periods into colons.
                    If Len(parmvalue) > 20 Then
                        ' See if value contains more precision than predicted
                        fracpos = InStrRev(parmvalue, ".")
                        fractional = Mid(parmvalue, fracpos + 1)
                        If fracpos > 10 Then parmvalue = Left(parmvalue, fracpos - 1)  ' Can't assume fractional part is datetime precision unless we have confirmed that period (if any) is located after date portion
                        ' Strip out hyphens
                        If Mid(parmvalue, 11, 1) = "-" Then Mid(parmvalue, 11, 1) = " "
                    ElseIf Len(parmvalue) = 19 Then
                        If Mid(parmvalue, 11, 1) = "-" Then Mid(parmvalue, 11, 1) = " "
                    End If
                End If
                ' Periods become colons only when the value still does not parse, so "HH.mm.ss"
                ' time parts can be read.
                If IsDate(parmvalue) = False Then parmvalue = Replace(parmvalue, ".", ":")
                If IsDate(parmvalue) = False Then
                    Return "Not a valid date: " & parmvalue
                Else
                    dt1 = parmvalue
                End If
                Dim vbf As String
                Select Case Args(1)
                    Case ""
                        vbf = "yyyy-MM-dd HH:mm:ss"
                    Case "dt1"
                        vbf = "yyyy-MM-dd HH:mm:ss"
                    Case "dt2"
                        vbf = "yyyy-MM-dd-HH:mm:ss"
                    Case "dt3"
                        vbf = "yyyy-MM-dd-HH.mm.ss"
                    Case "dt4"
                        vbf = "yyyy-MM-dd HH.mm.ss"
                    Case "d"
                        vbf = "yyyy-MM-dd"
                    Case "t"
                        vbf = "HH:mm:ss"
                    ' A custom format ending in ".x…" sets decimals to the number of characters
                    ' after its last period and removes that part, so "yyyy-MM-dd HH:mm:ss.xxx"
                    ' gives decimals 3.
                    Case Else
                        vbf = Args(1)
                        If InStr(vbf, ".x") > 0 Then
                            fracpos = InStrRev(vbf, ".")
                            If fracpos > 0 Then
                                decimals = Len(vbf) - fracpos
                                vbf = Left(vbf, fracpos - 1)
                            End If
                        End If
                End Select
No_Data_Type_Specified:
                ' The date function formats with VB6Format and date2 with the .NET ToString; a
                ' rejected format returns "Invalid date format" with the argument.
                On Error GoTo BadFormat
                If LCase(func) = "date" Then
                    outval = VB6Format(dt1, vbf)
                Else
                    outval = dt1.ToString(vbf)
                End If
                On Error GoTo ErrorHandler
                ' A numeric second argument overrides any decimals taken from a ".x" suffix.
                If Args(2) <> "" Then ' decimals specified in second argument
                    If IsNumeric(Args(2)) Then
                        decimals = Args(2)
                    End If
                End If
                If decimals > 0 And InStr(vbf, "ss") > 0 Then
                    ' The captured fraction is padded with zeros or cut to length: "123456" at 3
                    ' decimals gives ".123", and an empty fraction gives ".000". This only happens
                    ' when the format contains "ss".
                    fractional = Left(fractional & "0000000000", decimals)
                    Return outval & "." & fractional
                End If
            ' Each letter a to z in the mask copies the value's character at that position (a is
            ' 1), positions past the end are skipped, and other characters are copied literally,
            ' so mask "abc-def" on "123456" gives "123-456".
            Case "mask" ' mask 1 parmvalue is masked by mask putting in % in particular places is which exist in the mask, @ signifies keep going with the preceding character; some types of special characters are pre planned to accept
                outval = ""
                For I = 1 To Len(Args(1))
                    s1 = Mid(Args(1), I, 1)
                    APAP = InStr("abcdefghijklmnopqrstuvwxyz", s1)
                    If APAP > 0 Then
                        If APAP > Len(parmvalue) Then
                            ' Do nothing
                        Else
                            outval &= Mid(parmvalue, APAP, 1)
                        End If
                    Else
                        If s1 = "%" Then
                            ' The remainder starts at the mask position of %, not after the last
                            ' letter used: "ab-%" on "12345" gives "12-45".
                            Return outval & Mid(parmvalue, I)
                        Else
                            outval &= Mid(Args(1), I, 1)
                        End If
                    End If
                Next I
            Case "rep"
                Return Replace(parmvalue, removechar(Args(1), Chr(34), False), removechar(Args(2), Chr(34), False))
            Case "trans"
                Return Translate(parmvalue, removechar(Args(1), Chr(34), False), removechar(Args(2), Chr(34), False))
            Case "ltrim"
                ' With an argument, repeated leading copies are stripped, so "0" on "000123" gives
                ' "123"; with none, leading spaces are trimmed.
                J = Len(Args(1))
                If J = 0 Then
                    Return LTrim(parmvalue)
                Else
                    ok = True
                    outval = parmvalue
                    Do While ok
                        If Left(outval, J) = Args(1) Then
                            outval = Mid(outval, J + 1)
                        Else
                            ok = False
                        End If
                    Loop
                End If
            Case "rtrim"
                ' Mirror of ltrim at the end, so "0" on "1.5000" gives "1.5".
                J = Len(Args(1))
                If J = 0 Then
                    Return RTrim(parmvalue)
                Else
                    ok = True
                    outval = parmvalue
                    Do While ok
                        If Right(outval, J) = Args(1) Then
                            outval = Left(outval, Len(outval) - J)
                        Else
                            ok = False
                        End If
                    Loop
                End If
            Case "trim"
                Return Trim(parmvalue)
            Case "nis"
                ' Tests first_parmvalue, not parmvalue; if that is non-blank, parmvalue is
                ' returned.
                If Trim(first_parmvalue) = "" Then
                    Return "(null)"
                End If
            Case "ifnull" ' value = nullstring, return first arg as is (don't return v1 parm value)
                ' Only the null marker or Nothing triggers the replacement; an empty string falls
                ' through unchanged.
                If isnullstring(parmvalue) Or parmvalue Is Nothing Then
                    Return ns1
                End If
            Case "debrak"
                Return removebrak(parmvalue)
            Case "ifempty"
                If parmvalue = "" Then
                    Return ns1
                End If
            Case "ifblank" ' Returns empty parm1 if parm 0 is empty
                If Trim(parmvalue) = "" Then Return ns1 Else Return parmvalue  ' Use trim on slimproc to set cells to blank
            Case "before"
                Return text_before(parmvalue, ns1)
            Case "after"
                ' "after" splits at the last occurrence of the text; "afterfirst" splits at the
                ' first.
                Return text_after_last(parmvalue, ns1)
            Case "beforelast"
                Return text_before_last(parmvalue, ns1)
            Case "afterfirst"
                Return text_after_first(parmvalue, ns1)
            Case "sin"
                If isnullstring(parmvalue) Or parmvalue Is Nothing Or parmvalue = "" Then ' Return single space if parm is null
                    Return " "
                End If
            Case "remove"  ' remove x characters
                ' Drops the last Val(Args(1)) characters, so 2 on "ABCDE" gives "ABC". A count
                ' longer than the value gives an empty string; zero or a negative count leaves the
                ' value unchanged.
                I = Val(Args(1))
                If I > 0 Then
                    If I > Len(parmvalue) Then
                        Return ""
                    Else
                        Return Left(outval, Len(outval) - I)
                    End If
                End If
                'drop through to Return parmvalue
            Case "lpad"
                ' New String with a String argument uses its first character under implicit
                ' conversion, so width 6 with "0" on "42" gives "000042". Values already at or
                ' beyond the width are returned unchanged, not cut.
                If IsNumeric(Args(1)) And Args(2) <> "" Then
                    I = Val(Args(1))
                    J = I - Len(parmvalue)
                    If J > 0 Then
                        outval = New String(Args(2), J) & parmvalue
                        Return Right(outval, I)
                    End If
                End If
            Case "rpad"
                If IsNumeric(Args(1)) And Args(2) <> "" Then
                    I = Val(Args(1))
                    J = I - Len(parmvalue)
                    If J > 0 Then
                        ' Same rule padding on the right; "7" with width 3 and "x" gives "7xx".
                        outval = parmvalue & New String(Args(2), J)
                        Return Left(outval, I)
                    End If
                End If
            Case "nullif"
                If Not parmvalue Is Nothing Then
                    ' Compares the trimmed lowercase value with each non-blank argument; any match
                    ' gives "(null)", otherwise the value is unchanged.
                    For I = 1 To 4
                        If Args(I).Trim <> "" Then ' Don't check for blank parm
                            If parmvalue.Trim.ToLower = Args(I).Trim.ToLower Then
                                outval = "(null)"
                            End If
                        End If
                    Next I
                End If
            Case "ifnum"
                If Not parmvalue Is Nothing Then ' parmvalue comes in as empty string; convert to nothing
                    If IsNumeric(parmvalue) Then
                        ' Re-splits with the last flag set and uses Args(1) from that pass as the
                        ' function text of a nested call. Non-numeric values fall through
                        ' unchanged, and because the nested call gets an empty first_parmvalue, a
                        ' nested nis always gives "(null)".
                        splitup_function(parmfunc, retval, parmcount, Args, 4, True)
                        Return dofunc(parmvalue, Args(1), "")
                    End If
                End If
            Case "deperc"
                If Not parmvalue Is Nothing Then
                    If parmvalue.Contains("%") Then
                        ' "12.5%" gives 0.125. If the remainder is not numeric, the caller's
                        ' parmvalue has already lost its "%", but the result is still the original
                        ' text held in outval.
                        parmvalue = Replace(parmvalue, "%", "")
                        If IsNumeric(parmvalue) Then
                            Return (CSng(Val(parmvalue)) / 100).ToString
                        End If
                    End If
                End If
            Case "trunc" ' Takes number like a rand value or a percent value and truncates to Arg(1) decimals, with no rounding
                If Not parmvalue Is Nothing Then
                    Dim val1 As String
                    Dim fracpos As Short
                    Dim fraclen As Integer
                    Dim decimals As Integer
                    ' "3.14159" with 2 gives "3.14" and with 0 gives "3". A value with no more
                    ' digits than requested falls through and returns the original parmvalue, not
                    ' the tidied one.
                    val1 = tidynum(parmvalue)
                    If IsNumeric(val1) And IsNumeric(Args(1)) Then
                        decimals = Val(Args(1))
                        fracpos = InStr(val1, ".")
                        If fracpos > 0 Then
                            If decimals = 0 Then
                                Return Left(val1, fracpos - 1)
                            End If
                            fraclen = Len(val1) - fracpos
                            If fraclen > decimals Then
                                Return Left(val1, fracpos + decimals)
                            End If
                        Else
                            Return val1
                        End If
                    End If
                End If

            Case "round"
                If Not parmvalue Is Nothing Then
                    Dim num1 As String
                    Dim decimals As Integer
                    num1 = tidynum(parmvalue)
                    If IsNumeric(num1) And IsNumeric(Args(1)) Then
                        decimals = Val(Args(1))
                        ' Formats with a "." plus zeros pattern, trims trailing zeros, then passes
                        ' the text to remove_last_char with a period, so 1.234 at 2 gives "1.23".
                        ' The pattern has no integer digit placeholder, so 0.5 becomes ".50" and
                        ' then ".5". Val always reads a period as the decimal point, which is why
                        ' tidynum converts commas first.
                        If decimals >= 0 And decimals <= 36 Then
                            If decimals = 0 Then Return CDec(Val(num1)).ToString("0", System.Globalization.CultureInfo.InvariantCulture)
                            outval = CDec(Val(num1)).ToString("." & New String("0", decimals), System.Globalization.CultureInfo.InvariantCulture)
                            outval = outval.TrimEnd("0"c)
                            Return remove_last_char(outval, ".")
                        End If
                    End If
                End If

            Case "num"
                Dim val1 As String
                val1 = tidynum(parmvalue)
                ' Returns the normalised number only for a non-empty numeric value; anything else
                ' is returned unchanged.
                If parmvalue <> "" And IsNumeric(val1) Then
                    Return val1
                End If
            Case Else

        End Select
        Return outval

' These labels are reached only through On Error jumps, and each one returns its message as the
' function's result.
ErrorHandler:
        Return Err.Description
BadValue:
        Return "Invalid date value: " & parmvalue
BadFormat:
        Return "Invalid date format: " & Args(1)
    End Function
    ''' <summary>
    ''' In comma mode "1.234,5" becomes "1234.5"; otherwise "1,234.5" becomes "1234.5". When the
    ''' stripped text is not numeric, the input is returned unchanged, so callers test IsNumeric on
    ''' the result.
    ''' </summary>
    Private Function tidynum(ByVal inval As String) As String
        Dim outval, out2 As String
        outval = inval
        If inval <> "" Then
            If dec_delimiter_is_comma Then
                out2 = Replace(inval, ".", "")
                out2 = Replace(out2, ",", ".")
            Else
                out2 = Replace(inval, ",", "")
            End If
            If IsNumeric(out2) Then outval = out2
        End If
        Return outval
    End Function
#End Region
End Module
