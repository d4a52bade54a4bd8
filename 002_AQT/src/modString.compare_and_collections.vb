' Groups string helpers used across the program: case folding and comparison, word splitting,
' turning collections and arrays into delimited text, case-insensitive collection lookup, keyboard
' shortcut encoding, column length formatting, control-character replacement driven by opt
' settings, environment variable expansion in filenames, and XML indenting and node search. Most
' functions catch exceptions and fall back to a default result instead of raising them. The
' comparison and search functions rely on AQTLcase with HandleUnusualChars set.
' collection_add_if_not_present reuses collection_contains_value to avoid duplicates.
' replace_hex00 reads opt, and the combo sizing routines measure text with graphics from the
' dbamdi form.
Partial Module ModString

    Public Function SameTime(ByVal fname As String, ByVal time2 As String) As Boolean

        Try
            ' Files for which IsDLFile is true count as matching without their timestamps being
            ' read.
            If IsDLFile(fname) Then Return True
            ' The file's modified time is compared to time2 parsed by CDate; a gap under two
            ' seconds either way counts as the same, e.g. 10:00:01 against 10:00:02.5 gives 1.5
            ' and returns True. An unparsable time2 or a missing file reaches the catch and
            ' returns False.
            Dim secdiff As Double = FileDateTime(fname).Subtract(CDate(time2)).TotalSeconds
            Return Math.Abs(secdiff) < 2
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function AQTStrComp(ByVal string1 As String, ByVal string2 As String, ByVal compare As CompareMethod) As String

        ' The compare argument is ignored; every call uses the two-argument overload's case
        ' folding.
        Return AQTStrComp(string1, string2)

    End Function

    Public Function AQTStrComp(ByVal string1 As String, ByVal string2 As String) As String
        '-------------------------------------------------------------
        'returns results of compare guaranteed

        Try
            ' Two Nothing values compare equal (0); one Nothing against a value yields 1 whichever
            ' side is Nothing.
            If string1 Is Nothing And string2 Is Nothing Then Return 0
            If string1 Is Nothing Or string2 Is Nothing Then Return 1
            ' Both sides are lowered with the I-to-i mapping so case is ignored; the < test then
            ' orders them, giving -1, 0 or 1, and any exception yields 1.
            string1 = AQTLcase(string1, True)
            string2 = AQTLcase(string2, True)
            If string1 = string2 Then Return 0
            If string1 < string2 Then Return -1
            Return 1
        Catch ex As Exception
            Return 1

        End Try

    End Function

    Public Function AQTUcase(ByVal s As String, Optional ByVal HandleUnusualChars As Boolean = False) As String
        '--------------------------------------------------------------------

        If s Is Nothing Then Return s
        If HandleUnusualChars Then
            If InStr(s, "i") > 0 Then
                s = Replace(s, "i", "I")
            End If
        End If

        Return UCase(s)

    End Function

    Public Function AQTLcase(ByVal s As String, Optional ByVal HandleUnusualChars As Boolean = False) As String
        '--------------------------------------------------------------------

        If s Is Nothing Then Return s
        If HandleUnusualChars Then
            If InStr(s, "I") > 0 Then
                s = Replace(s, "I", "i")
            End If
        End If

        Return LCase(s)

    End Function

    ''' <summary>
    ''' Both strings are lowered the same way, and InStr returns a 1-based position in the lowered
    ''' text, or 0 when searchtxt is absent.
    ''' </summary>
    Public Function AQTInstr(ByVal txt As String, ByVal searchtxt As String) As Integer
        '--------------------------------------------------------------------
        'case insensitive instr

        Return InStr(AQTLcase(txt, True), AQTLcase(searchtxt, True))

    End Function

    ''' <summary>
    ''' Returns the word after the first space at or after spos: the text from that space on is
    ''' trimmed and cut at its next space. Example: "select a from t" with spos 1 finds the space at
    ''' 7, trims to "a from t" and returns "a".
    ''' </summary>
    Public Function get_next_word(ByVal intext As String, ByVal spos As Integer) As String

        get_next_word = ""
        ' spos 0, no space after spos, or an error all leave the result as an empty string.
        If spos = 0 Then Exit Function
        Try
            Dim p1 As Integer = InStr(spos, intext, " ")
            If p1 = 0 Then Exit Function
            Dim newtext As String = Mid(intext, p1).Trim
            p1 = InStr(newtext, " ")
            If p1 = 0 Then
                get_next_word = newtext
                Exit Function
            End If
            get_next_word = Left(newtext, p1 - 1)
        Catch ex As Exception
        End Try

    End Function

    Public Function collection_tostring(ByVal coll As Collection, _
                                   Optional ByVal delim As String = ",", _
                                   Optional ByVal replace_delim As Boolean = False, _
                                   Optional ByVal replace_crlf As Boolean = False, _
                                   Optional ByVal remove_last_delim As Boolean = False) As String
        '-----------------------------------------------------------------------
        'convert collection to delimited string
        'replaces delim char in items with dquote if replace_delim

        collection_tostring = ""
        Dim item As String
        ' Each item is followed by delim, so the result ends with a trailing delimiter unless
        ' remove_last_delim is set. Items a and b,c with delim "," give a,"b,c", because an item
        ' containing delim is wrapped in double quotes.
        For Each item In coll
            If replace_delim Then
                ' replace_delim swaps single and double quotes in the item for <squote> and
                ' <dquote> tags, before the quoting below adds its own double quotes.
                If Not item Is Nothing Then item = Replace(item, "'", "<squote>")
                If Not item Is Nothing Then item = Replace(item, """", "<dquote>")
                ' Nothing items become empty text here, before Contains is called on them.
                If item Is Nothing Then item = ""
            End If
            If replace_crlf Then
                ' replace_crlf encodes CR and LF as <cr> and <lf>, so one item cannot break the
                ' output across lines.
                If Not item Is Nothing Then item = Replace(item, Chr(13), "<cr>")
                If Not item Is Nothing Then item = Replace(item, Chr(10), "<lf>")
                If item Is Nothing Then item = ""
            End If
            If item.Contains(delim) Then item = ControlChars.Quote & item & ControlChars.Quote
            collection_tostring = collection_tostring & item & delim
        Next item
        ' The trailing delimiter is stripped only when the collection had items, by passing delim
        ' to remove_last_char.
        If remove_last_delim And coll.Count > 0 Then collection_tostring = remove_last_char(collection_tostring, delim)

    End Function

    Public Function collection_tostring_collist(ByVal coll As Collection, ByVal db As AQTDatabase) As String

        ' Items are joined with commas placed only between them, each passed through
        ' format_col_name for db; an error stops the loop and returns what was built so far.
        collection_tostring_collist = ""
        Try

            Dim item As String
            For Each item In coll
                If collection_tostring_collist <> "" Then collection_tostring_collist = collection_tostring_collist & ","
                collection_tostring_collist = collection_tostring_collist & format_col_name(db, item, False, False)
            Next item

        Catch ex As Exception

        End Try

    End Function


    Public Function array_tostring(ByVal arr() As String, ByVal arrsize As Short, ByVal delim As String) As String

        array_tostring = ""
        Try
            Dim i As Short
            Dim item As String
            ' Reads arr(1) through arr(arrsize) and skips index 0, so callers fill the array from
            ' 1; Nothing items are appended as empty text.
            For i = 1 To arrsize
                item = arr(i)
                If Not item Is Nothing Then
                    If item.Contains(delim) Then item = ControlChars.Quote & item & ControlChars.Quote
                End If
                array_tostring = array_tostring & item & delim
            Next
            ' The final delim is stripped by remove_last_char; on error the text built so far is
            ' returned.
            array_tostring = remove_last_char(array_tostring, delim)
        Catch ex As Exception
        End Try

    End Function

    Public Function collection_contains_value(ByVal coll As Collection, _
        ByVal searchfor As String, _
        Optional ByVal remove_quotes As Boolean = False) As Boolean
        '------------------------------------------------------------------
        'determine whether collection has the given string item
        Const FUNCNAME As String = "collection_contains_value"

        collection_contains_value = False
        Dim item As String
        Try
            ' A Nothing collection returns False without error.
            If coll Is Nothing Then Exit Function
            For Each item In coll
                ' remove_quotes strips double quotes from each item through removechar; searchfor
                ' itself is not changed.
                If remove_quotes Then item = removechar(item, """", False)
                ' StrComp with CompareMethod.Text ignores case, so "abc" matches "ABC". Errors are
                ' reported through err_msg_ixsafen and return False.
                If StrComp(item, searchfor, CompareMethod.Text) = 0 Then Return True
            Next item
            Exit Function
        Catch ex As Exception
            err_msg_ixsafen(FUNCNAME, ex.Message, "")
            Return False
        End Try

    End Function

    Public Function collection_find_value(ByVal coll As Collection, _
                    ByVal searchfor As String, _
                    Optional ByVal remove_quotes As Boolean = False) As Integer
        '------------------------------------------------------------------
        'find item in collection matching given string value, return index

        Const FUNCNAME As String = "collection_find_value"

        collection_find_value = 0
        Dim item As String
        Dim i As Integer
        Try
            If coll Is Nothing Then Exit Function
            For Each item In coll
                ' The counter gives a 1-based position, matching Collection's own indexing: items
                ' "A","b","B" searching "b" return 2. No match, a Nothing collection or an error
                ' returns 0.
                i = i + 1
                If remove_quotes Then item = removechar(item, """", False)
                If StrComp(item, searchfor, CompareMethod.Text) = 0 Then Return i
            Next item
            Exit Function
        Catch ex As Exception
            err_msg_ixsafen(FUNCNAME, ex.Message, "")
            Return 0
        End Try

    End Function

    Public Sub collection_add_if_not_present(ByVal coll As Collection, ByVal newval As String)
        '--------------------------------------------------------------------
        'add given item to collection if it is not already in list

        Try
            If coll Is Nothing Then Exit Sub
            ' The test is case-insensitive, so adding "ABC" to a collection holding "abc" leaves
            ' it unchanged.
            If Not collection_contains_value(coll, newval) Then
                coll.Add(newval)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Function collist_tostring(ByVal coll As Collection, Optional ByVal delim As String = ",") As String

        collist_tostring = ""
        Dim colname As String
        Dim cnt As Short = 0
        ' Items must be column_type values and only Name is used; a name containing delim is
        ' wrapped in double quotes.
        For Each coll_item As column_type In coll
            cnt = cnt + 1
            colname = coll_item.Name
            If colname.Contains(delim) Then colname = ControlChars.Quote & colname & ControlChars.Quote
            ' A space and delim follow every name but the last, decided by comparing the running
            ' count with coll.Count: names id and x give "id ,x".
            If cnt < coll.Count Then colname = colname & " " & delim
            collist_tostring = collist_tostring & colname
        Next coll_item

    End Function

    Friend Sub collection_pad_to_size(ByVal coll As Collection, ByVal colsize As Short)
        '------------------------------------------------------------------
        'pad collection with blank items until it contains colsize items
        Try
            ' Items are only ever added; a collection already at or above colsize is left alone,
            ' and a Nothing collection is absorbed by the catch.
            Do While coll.Count < colsize
                coll.Add("")
            Loop
        Catch ex As Exception
        End Try

    End Sub

    Public Function split_into_words(ByVal inline As String, _
                    Optional ByVal startpos As Integer = 1, _
                    Optional ByVal maxentries As Integer = 0) As Collection
        '------------------------------------------------------------
        'split string into collection of words by splitting on spaces
        'use textwords structure to record column & starting position of word

        Dim colnum As Integer
        Dim nextpos As Integer
        Dim item As String

        ' The input is cleaned by clean_text2 and tabs become spaces, so tab-separated words split
        ' like space-separated ones.
        inline = clean_text2(inline, 200)
        inline = Replace(inline, vbTab, " ") 'AQT7.8
        split_into_words = New Collection
        Try
            nextpos = startpos
            colnum = 1
            ' Alternates findnb for the next nonblank and findb for the blank ending that word;
            ' when nextpos is 0 the word runs to the end of the line. Scanning stops when no
            ' nonblank is left, the end of text is passed, or maxentries words are collected (0
            ' means no limit).
            Do While Not (nextpos = 0 Or colnum = 0)
                colnum = findnb(inline, nextpos, 1, False) 'find 1st nonblank
                If colnum > Len(inline) Then colnum = 0
                If colnum > 0 Then
                    nextpos = findb(inline, colnum, 1, False, True, False)
                    If nextpos = 0 Then
                        item = Mid(inline, colnum)
                    Else
                        item = Mid(inline, colnum, nextpos - colnum)
                    End If

                    Dim tw As New textwords
                    tw.text = item
                    ' startpos records the 1-based column of the word in the cleaned string, not
                    ' in the caller's original text.
                    tw.startpos = colnum
                    split_into_words.Add(tw)
                    colnum = nextpos
                    If maxentries > 0 Then
                        If split_into_words.Count >= maxentries Then colnum = 0 '1=last
                    End If
                End If
            Loop

        Catch ex As Exception
            err_msg_debug("split_into_words", ex.Message, "")
        End Try

    End Function

    Public Function remove_enclosing_brackets(ByVal instring As String) As String
        '------------------------------------------------------------------------------------
        'if instring is enclsoed in brackets, then remove brackets

        Dim outstring As String = instring.Trim
        remove_enclosing_brackets = outstring

        Try
            Do
                ' Repeats while the trimmed text starts with "(": only when the ")" found by
                ' findstring from position 2 is the last character is one layer removed by
                ' removebrak. "(a)" becomes "a", while "(a)+(b)" is returned as is since its first
                ' ")" is not last.
                If Not outstring.StartsWith("(") Then Return outstring
                Dim s As String = findstring(outstring, 2, outlen, ")", True, "", False, "", False, False, False, False, True)
                If s = Len(outstring) Then
                    outstring = removebrak(outstring)
                Else
                    Return outstring
                End If
            Loop
        Catch ex As Exception
        End Try

    End Function

    Friend Function IsQryFile(ByVal fname As String) As Boolean
        '-------------------------------------------------------------------
        'determine if fname is qry file

        Return file_ext(fname).ToLower = "qry"

    End Function

    Friend Function read_qry_file(ByVal instring As String) As String
        '------------------------------------------------------------------------------------
        'omit any --% comment lines from query text

        Dim cnt As Integer = 0
        Dim qrystring As String = instring
        Dim outstring As String = ""
        Try
            ' Splits the text on line feeds and rejoins the kept lines with Chr(10), dropping
            ' lines that begin with --%.
            Dim stmts As Collection = splitup_line_coll(instring, Chr(10), True, False, False, "", False, False, False, False, False, False, False, False)
            Dim line As String
            For Each line In stmts
                If Not line.StartsWith("--%") Then
                    cnt = cnt + 1
                    If cnt > 1 Then outstring = outstring & Chr(10)
                    outstring = outstring & line
                End If
            Next line
            ' qrystring keeps the original text until the loop completes, so any failure returns
            ' the input unchanged.
            qrystring = outstring
        Catch ex As Exception
        End Try

        Return qrystring

    End Function

    Friend Function IsIBMLic() As Boolean

        ' Case-insensitive prefix test on the registered name held in regname.
        Return regname.ToLower.StartsWith("ibm corp")

    End Function


    Friend Function get_keycode(ByVal kConvert As KeysConverter, _
        ByVal ctrl As Boolean, _
        ByVal alt As Boolean, _
        ByVal shift As Boolean, _
        ByVal dataval As String) As String

        Dim dispval As String
        dispval = IIf(ctrl, "Ctrl+", "") & IIf(alt, "Alt+", "") & IIf(shift, "Shift+", "") & _
                    dataval
        Dim intcode As Object
        ' The Keys modifier flags for ctrl, alt and shift are added to the key value KeysConverter
        ' parses from dataval, e.g. Ctrl with F5 gives Keys.Control plus Keys.F5. The combined
        ' value is returned as its ToString text, not as a display string.
        intcode = IIf(ctrl, System.Windows.Forms.Keys.Control, 0) + _
                    IIf(alt, System.Windows.Forms.Keys.Alt, 0) + _
                    IIf(shift, System.Windows.Forms.Keys.Shift, 0) + _
                    kConvert.ConvertFromString(dataval) 'convert from string
        Return intcode.ToString

    End Function

    Friend Sub interpret_keycode(ByVal kConvert As KeysConverter, _
        ByVal codeval As Keys, _
        ByRef ctrl As Boolean, _
        ByRef alt As Boolean, _
        ByRef shift As Boolean, _
        ByRef dataval As String)

        ' Outputs are reset first, so Keys.None or an error leaves every flag False and dataval
        ' empty.
        ctrl = False
        alt = False
        shift = False
        dataval = ""
        Try
            If codeval = System.Windows.Forms.Keys.None Then Exit Sub
            ' Reverses get_keycode: each modifier flag found sets its ByRef output and is
            ' subtracted from codeval, leaving only the key for KeysConverter to turn back into
            ' text.
            If codeval And System.Windows.Forms.Keys.Control Then
                ctrl = True
                codeval = codeval - System.Windows.Forms.Keys.Control
            End If
            If codeval And System.Windows.Forms.Keys.Alt Then
                alt = True
                codeval = codeval - System.Windows.Forms.Keys.Alt
            End If
            If codeval And System.Windows.Forms.Keys.Shift Then
                shift = True
                codeval = codeval - System.Windows.Forms.Keys.Shift
            End If

            dataval = kConvert.ConvertToString(codeval) 'convert to string

        Catch ex As Exception
        End Try

    End Sub

    Public Function format_column_length(ByVal l As Integer) As String

        ' Exact multiples of 1048576 are shown as a count of M, then exact multiples of 1024 as K,
        ' else the plain number: 2097152 gives 2M, 3072 gives 3K, 1000 stays 1000. A length of 0
        ' passes the first test and yields 0M.
        format_column_length = l.ToString
        Try
            Dim lx As Integer 'no conversions
            lx = Int(l / 1048576)
            If l = lx * 1048576 Then
                format_column_length = lx & "M"
                Exit Function
            End If

            ' CInt rounds here instead of truncating, but the equality test below still accepts
            ' only exact multiples, e.g. 1000 rounds to 1 and fails since 1024 is not 1000.
            lx = CInt(l / 1024)
            If l = Int(lx * 1024) Then
                format_column_length = lx & "K"
                Exit Function
            End If
        Catch ex As Exception

        End Try

    End Function

    Public Function format_column_length(ByVal l As Double) As String

        ' Same rules for Double lengths with Int truncating both quotients; a fractional length
        ' such as 1536.5 fails both tests and is returned by ToString.
        format_column_length = l.ToString
        Try
            Dim lx As Double 'no conversions
            lx = Int(l / 1048576)
            If l = lx * 1048576 Then
                format_column_length = lx & "M"
                Exit Function
            End If

            lx = Int(l / 1024)
            If l = Int(lx * 1024) Then
                format_column_length = lx & "K"
                Exit Function
            End If
        Catch ex As Exception

        End Try

    End Function
    Public Function replace_hex00(ByVal dataval As String) As String
        '--------------------------------------------------------------------------
        'replace occurences of hex 00 (null) with given char
        '( in some cases, C/DB2 pads some field values with hex 00s )

        replace_hex00 = dataval

        ' Settings are checked in order, so when replace_nonprintable is on the hex 00 option is
        ' never consulted. That branch rewrites only strings that contain one of nonprint_chars.
        If dataval Is Nothing Then
            replace_hex00 = dataval

        ElseIf opt.replace_nonprintable.value Then
            If dataval.IndexOfAny(nonprint_chars) > -1 Then
                replace_hex00 = replace_noprint_chars(dataval)
            End If

        ElseIf opt.replace_hex00.value Then
            If InStr(dataval, Chr(0)) > 0 Then
                ' Each Chr(0) becomes the trimmed replace_hex00_char, or a space when that setting
                ' is blank; with neither option on, the value is returned as given.
                Dim chval As String = opt.replace_hex00_char.value.Trim
                If chval = "" Then chval = " "
                replace_hex00 = Replace(dataval, Chr(0), chval)
            End If
        End If

    End Function

    Private Function replace_noprint_chars(ByVal instring As String) As String
        '----------------------------------------------------------------------
        'replace non-printable chars with Hex values
        'char value determined from opt.replace_noprintable_chars.value

        Dim outstring As String = instring

        Dim spec As String = opt.replace_nonprintable_chars.value
        Dim i As Short
        Dim hextxt As String
        Try
            ' Each control code 0 to 31 is replaced by the spec text with every colon swapped for
            ' the code's decimal number, e.g. a spec of <:> turns Chr(9) into <9>.
            For i = 0 To 31
                hextxt = Replace(spec, ":", i.ToString) 'replace ': for char value
                outstring = Replace(outstring, Chr(i), hextxt)
            Next
        Catch ex As Exception
        Finally
            ' Set in Finally, so a failure part way still returns the partly replaced text.
            replace_noprint_chars = outstring
        End Try

    End Function


    Friend Sub Set_CMB_Width(ByVal cmb As ComboBox)
        '------------------------------------------------------------------------------
        'adjust width of combo box to longest listitem value + 20


        'determine length of longest item value  
        Dim maxlen As Short = 5
        ' Each item's Value is measured with the combo's font on a Graphics taken from the dbamdi
        ' form. The width becomes the widest measure plus 20, never below 25 since maxlen starts
        ' at 5. Items must be ListItemObj.
        Using gra As Graphics = My.Forms.dbamdi.CreateGraphics
            Dim sizef As SizeF
            For Each listItem As ListItemObj In cmb.Items
                sizef = gra.MeasureString(listItem.Value, cmb.Font)
                If sizef.Width > maxlen Then maxlen = sizef.Width
            Next
        End Using

        cmb.Width = maxlen + 20


    End Sub

    Friend Sub Set_CMB_Width2(ByVal cmb As ComboBox)
        '------------------------------------------------------------------------------
        'adjust width of combo box to longest listitem value + 20


        'determine length of longest item value  
        Dim maxlen As Short = 5
        ' Same sizing for combos whose items are plain strings rather than ListItemObj.
        Using gra As Graphics = My.Forms.dbamdi.CreateGraphics
            Dim sizef As SizeF
            For Each listItem As String In cmb.Items
                sizef = gra.MeasureString(listItem, cmb.Font)
                If sizef.Width > maxlen Then maxlen = sizef.Width
            Next
        End Using

        cmb.Width = maxlen + 20


    End Sub

    Private Function replace_envvar(ByVal s As String) As String
        '-------------------------------------------------------------------------
        'if string contains occurences of environment vars surrounded with %%,
        'then replace with env var value

        Dim pos As Integer
        Dim pos2 As Integer
        Dim evar As String
        replace_envvar = s
        Try
            ' Scans left to right for %name% pairs and substitutes GetEnvVariableCached(name).
            ' Example: %TEMP%\x.txt with TEMP set to C:\T becomes C:\T\x.txt.
            pos = InStr(s, "%")
            Do While pos <> 0
                pos2 = InStr(pos + 1, s, "%")
                ' A lone % with no closing partner ends the scan and returns the text as it
                ' stands.
                If pos2 = 0 Then replace_envvar = s : Exit Function
                evar = (Mid(s, pos + 1, pos2 - pos - 1))
                Dim envar_val As String = GetEnvVariableCached(evar)
                ' An unknown name is put back as %name% so the text is kept.
                If envar_val Is Nothing Then envar_val = "%" & evar & "%"
                s = Left(s, pos - 1) & envar_val & Mid(s, pos2 + 1)
                ' Scanning resumes just after the inserted text, so a % inside a substituted value
                ' or a restored unknown name is not expanded again.
                pos2 = pos + Len(envar_val)
                pos = InStr(pos2, s, "%")
            Loop
            replace_envvar = s
        Catch ex As Exception
        End Try

    End Function

    Public Function format_filename(ByVal filename As String) As String
        '-------------------------------------------------------------
        'replace special values in filename, such as environment vars

        Dim f As String = filename
        Try
            ' Environment variable expansion is the only substitution applied; any exception
            ' leaves the filename as passed.
            f = replace_envvar(f)
        Catch ex As Exception
        End Try
        Return f

    End Function

    Public Function XML_Reformat(ByVal inxml As String) As String

        'format xml data, break up into lines

        Dim i As Integer
        Dim tcol As Integer
        Dim tcol2 As Integer
        Dim incr As Integer = 4 'indent increment
        Dim rval As String = inxml

        Dim p As Integer = 1
        Dim ninxml As String = inxml
        Dim taginside As String
        Dim newtaginside As Boolean

        Try
            ' After clean_text4, each tag found from position p gets a CRLF and tcol spaces put
            ' before it, with tcol tracking nesting in steps of incr (4) columns.
            ninxml = clean_text4(ninxml)

            Do
                i = InStr(p, ninxml, "<", CompareMethod.Text)
                If i = 0 Then Exit Do

                Dim j As Integer = InStr(i, ninxml, ">", CompareMethod.Text)
                ' An unclosed "<" returns the original input, dropping any line breaks already put
                ' into ninxml.
                If j = 0 Then Return rval
                taginside = Mid(ninxml, i + 1, j - i - 1)

                tcol2 = tcol
                ' A closing tag steps back one level before being placed, a self-closing tag keeps
                ' the level, and an opening tag raises the level for following tags.
                If taginside.StartsWith("/") Then
                    tcol = tcol - incr
                    ' Indentation never drops below one column once a closing tag has been seen.
                    If tcol < 1 Then tcol = 1
                    tcol2 = tcol
                ElseIf taginside.EndsWith("/") Then

                Else
                    newtaginside = True
                    Dim x As Integer = findnb(ninxml, j + 1, 1, False)
                    If x > 0 Then
                        ' When text follows an opening tag, j jumps to the next ">" so the text
                        ' and its closing tag stay on the tag's line and the level is not raised:
                        ' <a>x</a> stays on one line.
                        If Mid(ninxml, x, 1) <> "<" Then
                            j = InStr(x, ninxml, ">")
                            If j = 0 Then j = x + 1
                            newtaginside = False
                        End If
                    End If
                    ' Tags beginning with ? or ! never raise the level.
                    If taginside.StartsWith("?") Or taginside.StartsWith("!") Then
                        newtaginside = False
                    End If

                    If newtaginside Then
                        tcol2 = tcol + incr

                    End If
                End If

                ' Tags within the first two characters get no line break, so output does not start
                ' with a blank line. Elsewhere p also skips the inserted CRLF and tcol spaces
                ' (tcol + 2) so the search continues past the same tag.
                If i < 3 Then
                    p = j

                Else
                    ninxml = Left(ninxml, i - 1) & vbCrLf & New String(" ", tcol) & Mid(ninxml, i)
                    p = j + tcol + 2
                End If
                tcol = tcol2

                If j = 0 Then Exit Do
            Loop

        Catch ex As Exception
        End Try

        rval = ninxml

        Return rval

    End Function

    Friend Function XML_GetNode(ByVal xmldata As String, ByRef errmsg As String) As System.Xml.XmlNode

        errmsg = ""
        Try
            ' Parses the whole text and returns the XmlDocument itself as the node; on a parse
            ' failure errmsg gets the exception message and Nothing is returned.
            Dim xmdoc As New System.Xml.XmlDocument
            Dim xmnode As System.Xml.XmlNode = Nothing
            ' With no XmlResolver, external resources such as DTDs are not fetched while loading.
            xmdoc.XmlResolver = Nothing
            xmdoc.LoadXml(xmldata)
            Return xmdoc

        Catch ex As Exception
            errmsg = ex.Message

            Return Nothing
        End Try

    End Function

    Friend Function XML_GetNode(ByVal InNode As System.Xml.XmlNode) As System.Xml.XmlNode


        Try
            ' Depth-first search for the first level whose first child has attributes; nodes
            ' without children, and errors, return Nothing.
            If InNode.ChildNodes.Count = 0 Then Return Nothing
            Dim inod As System.Xml.XmlNode = InNode.ChildNodes(0)
            Dim onod As System.Xml.XmlNode

            Dim numatt As Short = 0
            If Not inod Is Nothing Then
                If Not inod.Attributes Is Nothing Then numatt = inod.Attributes.Count
                Debug.Print("Getting nodes for " & InNode.Name & " Attributes=" & numatt & " Children=" & inod.ChildNodes.Count)
            End If

            'see if InNode has attributes
            If Not inod Is Nothing Then
                If Not inod.Attributes Is Nothing Then
                    If inod.Attributes.Count > 0 Then
                        ' Only the first child's attributes are tested; when it has any, the
                        ' parent InNode is returned. For <r><row a="1"/></r> the result is the r
                        ' element, not row.
                        Return InNode
                    End If
                End If
            End If

            'this node does not have attributes, look in it's children
            For Each inod In InNode.ChildNodes
                ' Otherwise each child is searched the same way and the first non-Nothing result
                ' wins.
                onod = XML_GetNode(inod)
                If Not onod Is Nothing Then
                    Debug.Print("Returning node " & InNode.Name)
                    Return onod
                End If
            Next

            Return Nothing

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

End Module
