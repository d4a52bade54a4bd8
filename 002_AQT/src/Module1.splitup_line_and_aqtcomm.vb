' Splits delimited text into arrays or a Collection, reads text one LF-terminated line at a time,
' recognises comment lines and command lines that start with aqtcomm, and adjusts column-type
' strings for several databases. The three splitters share one loop. They first pick a search mode
' from the delimiter and flags, then find the next delimiter from startpos, cut out the piece
' before it and move startpos past it. The text after the last delimiter found becomes the final
' piece. Each splitter clears the shared abort flag on entry and stops as soon as it is set after
' a search. The command helpers build on each other: isaqtcomm tests the prefix,
' get_aqtcomm_command extracts the lower-cased keyword, and the classifiers compare that keyword
' with fixed lists.
Option Strict Off
Option Explicit On

Partial Module Module1

    ''' <summary>
    ''' Fills outline(1..) with at most maxentries pieces and returns how many were filled, so
    ''' outline must allow index maxentries. Example "a,b,,c" with "," and maxentries 10: the pieces
    ''' are "a" (pos 2, startpos 3), "b" (pos 4, startpos 5), "" (pos 5, startpos 6), then no
    ''' delimiter is left, so outline(4)="c" and the result is 4. Empty inner pieces count. With
    ''' maxentries 2 on "a,b,c" the loop ends after "b" and returns 2, and "c" is not stored
    ''' anywhere.
    ''' </summary>
    Public Function splitup_line_simple(ByRef inline As String,
                                        ByRef delim As String,
                                        ByRef maxentries As Short,
                                        ByRef outline() As String,
                                        Optional ByRef trimvals As Boolean = True,
                                        Optional ByRef blank_extra_parms As Boolean = False,
                                        Optional ByRef ignore_in_quotes As Boolean = False,
                                        Optional ByRef ignore_in_brak As Boolean = False,
                                        Optional ByRef string_delim As String = "",
                                        Optional ByRef ignore_in_square_brak As Boolean = False,
                                        Optional ByRef ignorecase As Boolean = False,
                                        Optional no_doevents As Boolean = False) As Short
        '* Purpose: To split the line into at max. maxentries words using the string delim
        '* Inputs:  inline, maxentries, delim
        '* Outputs: words(n)
        '* Returns numbers of entries found (words) or error

        'position of next delim starts at position after first delim for second delim

        On Error GoTo L0
        Dim pos As Integer
        Dim searchtype As Short
        ' The delimiter length lets multi-character delimiters be skipped whole when startpos
        ' advances.
        Dim delimlen As Short = Len(delim)
        Dim i, iMax, entrynum As Short
        Dim startpos As Integer = 1
        abort = False
        entrynum = 0
        If string_delim <> "" Then
            searchtype = 3 'for textstring delim
        ElseIf ignore_in_quotes Or ignore_in_brak Or ignore_in_square_brak Then
            searchtype = 2
        Else
            searchtype = 1
            ' Punctuation, digits and blanks look the same in both cases, so a binary compare
            ' gives the same matches as a text compare. A delimiter containing letters uses Text
            ' compare, so "AND" also matches "and".
            If LCase$(delim) = UCase(delim) Then searchtype = 0
        End If
        iMax = maxentries
        Dim c_string As String
        For i = 1 To iMax
            Select Case searchtype
                Case 0
                    pos = InStr(startpos, inline, delim, CompareMethod.Binary)
                Case 1
                    pos = InStr(startpos, inline, delim, CompareMethod.Text)
                Case 2
                    ' Quote and bracket awareness is delegated to findstring, which receives the
                    ' bracket and case flags and returns 0 when no further delimiter qualifies.
                    pos = findstring(inline, startpos, outlen, delim, ignore_in_brak, "", False, "", ignore_in_square_brak, ignorecase, False, False, True)
                Case 3
                    pos = findstring_delim(inline, startpos, delim, string_delim)
            End Select
            ' The remainder is taken when no delimiter is left or when the abort flag was raised
            ' during the search.
            If (pos = 0) Or abort Then
                'exits if no more delims found and takes all remaining text as last entry
                outline(i) = Mid$(inline, startpos)
                If trimvals Then outline(i) = Trim$(outline(i))
                ' A remainder that is empty after optional trimming is not counted, so "a,"
                ' returns 1, not 2.
                If Len(outline(i)) = 0 Then
                    'if no string for this param take only number of last entry..
                    entrynum = i - 1
                Else
                    'else take this as last params
                    entrynum = i
                End If
                'continue and set all remaining possible parms to blank if blank_extra_parms = true
                If blank_extra_parms Then
                    ' Clears the unused slots up to maxentries so values from an earlier call on
                    ' the same array cannot be read as results.
                    For j As Short = (entrynum + 1) To maxentries
                        outline(j) = ""
                    Next j
                End If
                Return entrynum
            End If
            ' The piece runs from startpos up to the character before the delimiter, which is pos
            ' - startpos characters.
            outline(i) = Mid$(inline, startpos, pos - startpos)
            If trimvals Then outline(i) = Trim$(outline(i))
            If delim = " " Then
                startpos = findnb(inline, pos + 1, 1, False) 'omit any further blanks
            Else
                ' Example: with delimiter " AND " (length 5) found at pos 3, the next search
                ' starts at 8.
                startpos = pos + delimlen
            End If

            ' Yields to the message loop every so often during long splits, unless the caller
            ' passed no_doevents.
            If i Mod SQL_ODBC_VER = 0 And (Not no_doevents) Then Application.DoEvents()
        Next i
        Return maxentries
' entrynum is set only on the normal exit path, so an error inside the loop reports the first 100
' characters of the line and returns 0.
L0:
        c_string = "split_simple"
        err_msg_simple(c_string, Left(inline, 100), Err.Description)
        Return entrynum
    End Function

    ''' <summary>
    ''' Same search-mode selection and delimiter walk as splitup_line_simple, but with no entry
    ''' limit; every piece is added to a new Collection. Empty inner pieces are kept and an empty
    ''' final remainder is dropped. Example: "a,,b," gives "a", "", "b".
    ''' </summary>
    Public Function splitup_line_coll(ByVal inline As String,
                                    ByRef delim As String,
                                    Optional ByRef trimvals As Boolean = True,
                                    Optional ByRef ignore_in_quotes As Boolean = False,
                                    Optional ByRef ignore_in_brak As Boolean = False,
                                    Optional ByRef string_delim As String = "",
                                    Optional ByRef ignore_in_square_brak As Boolean = False,
                                    Optional ByRef ignorecase As Boolean = False,
                                    Optional replace_delim As Boolean = False,
                                    Optional no_doevents As Boolean = False,
                                    Optional ByRef ignore_in_curly_brak As Boolean = False,
                                    Optional remove_cr As Boolean = False,
                                    Optional ignore_multiple_delims As Boolean = False,
                                    Optional HasEscapeChars As Boolean = False) As Collection
        '* Purpose: To split the collection text line into COLLECTION
        '* Returns numbers of entries found (words) or error

        On Error GoTo L2
        Dim pos As Integer
        Dim searchtype As Short
        Dim delimlen As Short = Len(delim)
        Dim i As Integer
        Dim startpos As Integer = 1
        Dim outstring As String
        Dim col As New Collection
        abort = False
        If string_delim <> "" Then
            searchtype = 3 'for textstring delim
        ElseIf ignore_in_quotes Or ignore_in_brak Or ignore_in_square_brak Then
            searchtype = 2
        Else
            searchtype = 1
            If LCase$(delim) = UCase(delim) Then searchtype = 0
        End If
        ' The loop ends only through a Return: when no delimiter remains, when abort is set, or in
        ' the error handler.
        Do
            i = i + 1
            Select Case searchtype
                Case 0
                    pos = InStr(startpos, inline, delim, CompareMethod.Binary)
                Case 1
                    pos = InStr(startpos, inline, delim, CompareMethod.Text)
                Case 2
                    pos = findstring(inline, startpos, outlen, delim, ignore_in_brak, "", False, "", ignore_in_square_brak, ignorecase, ignore_in_curly_brak, HasEscapeChars, True)
                Case 3
                    pos = findstring_delim(inline, startpos, delim, string_delim)
            End Select
            If (pos = 0) Or abort Then
                ' The final remainder is added only after trimming, without the placeholder
                ' replacement or CR removal applied to the earlier pieces.
                outstring = Mid(inline, startpos)
                If trimvals Then outstring = Trim(outstring)
                If outstring <> "" Then col.Add(outstring)
                Return (col)
            Else
                outstring = Mid$(inline, startpos, pos - startpos)
                If trimvals Then outstring = Trim(outstring)
                ' Turns the placeholder tokens back into single quotes, double quotes, CR and LF.
                If replace_delim Then
                    outstring = Replace(outstring, "<squote>", "'")
                    outstring = Replace(outstring, "<dquote>", Chr(34))
                    outstring = Replace(outstring, "<cr>", vbCr)
                    outstring = Replace(outstring, AQTLF, vbLf)
                    If outstring Is Nothing Then outstring = ""
                End If
                If remove_cr Then
                    outstring = remove_last_char(outstring, vbCr)
                End If
                col.Add(outstring)
                ' Each character is compared with the whole delimiter, so this applies to
                ' single-character delimiters. pos is moved to the last delimiter of a run, and
                ' startpos then lands on the next other character. Example "a,,,b": pos 2 becomes
                ' 4, startpos becomes 5, and the next piece is "b" rather than two empty pieces.
                If ignore_multiple_delims Then
                    'omit further multiple delims
                    For cpos As Integer = pos + 1 To Len(inline)
                        If Mid(inline, cpos, 1) <> delim Then
                            pos = cpos - 1
                            Exit For
                        ElseIf cpos = Len(inline) Then
                            ' If the run of delimiters reaches the end of the text, pos becomes
                            ' the last index. The next search then finds nothing and adds no empty
                            ' piece.
                            pos = Len(inline)
                            Exit For
                        End If
                    Next
                End If
                If delim = " " Then
                    startpos = findnb(inline, pos + 1, 1, False) 'omit any further blanks
                Else
                    startpos = pos + delimlen
                End If
                ' Gives the UI a turn every 100 pieces unless no_doevents is set.
                If i > 0 And i Mod 100 = 0 And Not no_doevents Then Application.DoEvents()
            End If
        Loop
        Exit Function
' On error the message includes the whole input line and the caller gets the pieces collected so
' far.
L2:
        Dim c_string As String
        c_string = "split_simple"
        err_msg_simple(c_string, inline, Err.Description)
        Return col
    End Function


    ''' <summary>
    ''' Zero-based form of splitup_line_simple. It fills outline(0) to outline(maxentries), so up to
    ''' maxentries+1 pieces, and returns the index of the last filled slot rather than a count.
    ''' Example "a,b": outline(0)="a", outline(1)="b", result 1. An empty line gives -1. The error
    ''' handler reports the message and then resumes at the statement after the one that failed.
    ''' </summary>
    Public Function splitup_line_simple_net(ByRef inline As String,
                                       ByRef delim As String,
                                       ByRef maxentries As Short,
                                       ByRef outline() As String,
                                       Optional ByRef trimvals As Boolean = True,
                                       Optional ByRef blank_extra_parms As Boolean = False,
                                       Optional ByRef ignore_in_quotes As Boolean = False,
                                       Optional ByRef ignore_in_brak As Boolean = False,
                                       Optional ByRef string_delim As String = "",
                                       Optional ByRef ignore_in_square_brak As Boolean = False,
                                       Optional ByRef ignorecase As Boolean = False) As Short
        '* Purpose: To split the line into at max. maxentries words using the string delim
        '* Inputs:  inline, maxentries, delim
        '* Outputs: words(n)
        '* Returns numbers of entries found (words) or error

        'position of next delim starts at position after first delim for second delim

        On Error GoTo L0
        Dim pos As Integer
        Dim searchtype As Short
        Dim delimlen As Short = Len(delim)
        Dim i, iMax, entrynum As Short
        Dim startpos As Integer = 1
        abort = False
        entrynum = 0
        If string_delim <> "" Then
            searchtype = 3 'for textstring delim
        ElseIf ignore_in_quotes Or ignore_in_brak Or ignore_in_square_brak Then
            searchtype = 2
        Else
            searchtype = 1
            If LCase$(delim) = UCase(delim) Then searchtype = 0
        End If
        iMax = maxentries
        Dim c_string As String
        For i = 0 To iMax
            Select Case searchtype
                Case 0
                    pos = InStr(startpos, inline, delim, CompareMethod.Binary)
                Case 1
                    pos = InStr(startpos, inline, delim, CompareMethod.Text)
                Case 2
                    pos = findstring(inline, startpos, outlen, delim, ignore_in_brak, "", False, "", ignore_in_square_brak, ignorecase, False, False, True)
                Case 3
                    pos = findstring_delim(inline, startpos, delim, string_delim)
            End Select
            If (pos = 0) Or abort Then
                outline(i) = Mid$(inline, startpos)
                If trimvals Then outline(i) = Trim$(outline(i))
                If Len(outline(i)) = 0 Then
                    entrynum = i - 1
                Else
                    entrynum = i
                End If
                If blank_extra_parms Then
                    For j As Short = (entrynum + 1) To maxentries
                        outline(j) = ""
                    Next j
                End If
                Return entrynum
            End If
            outline(i) = Mid$(inline, startpos, pos - startpos)
            If trimvals Then outline(i) = Trim$(outline(i))
            If delim = " " Then
                startpos = findnb(inline, pos + 1, 1, False) 'omit any further blanks
            Else
                startpos = pos + delimlen
            End If
            ' Yields to the message loop every 100 pieces, with no option to turn this off.
            If i > 0 And i Mod 100 = 0 Then Application.DoEvents()
        Next i

        Return maxentries
L0:
        c_string = "split_simple"
        err_msg_simple(c_string, Err.Description, "")
        Resume Next
    End Function
    ''' <summary>
    ''' Returns a freshly generated GUID in the standard hyphenated 36-character form.
    ''' </summary>
    Public Function GetUniqueId() As String
        Return System.Guid.NewGuid().ToString()
    End Function
    ''' <summary>
    ''' Ignores its arguments, leaves spos and nomore unchanged and always returns an empty string.
    ''' </summary>
    Public Function unused_get_line(ByRef inline As String, ByRef delim As String,
                                    ByRef spos As Integer, ByRef nomore As Boolean,
                                    Optional ByRef trimvals As Boolean = True,
                                    Optional ByRef ignore_in_quotes As Boolean = False,
                                    Optional ByRef ignore_in_brak As Boolean = False,
                                    Optional ByRef string_delim As String = "",
                                    Optional ByRef ignore_in_square_brak As Boolean = False) As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns the text from spos up to the next LF and moves spos to the character after that LF.
    ''' nomore is set once the text is used up. Example "ab" &amp; vbLf &amp; "cd": the first call
    ''' returns "ab" with spos 4, and the second returns "cd" with nomore True. The function never
    ''' sets nomore back to False, so the caller must initialise it. Trim removes only spaces, so a
    ''' CR before the LF stays in the result.
    ''' </summary>
    Public Function get_new_line(ByRef inline As String, ByRef spos As Integer, ByRef nomore As Boolean,
                                 Optional ByRef trimvals As Boolean = True) As String

        On Error GoTo L0
        Dim outstring As String = ""
        ' InStr needs a start of at least 1, so smaller positions are raised to 1.
        If spos < 1 Then spos = 1
        If spos > Len(inline) Then
            nomore = True
            Return outstring
        End If
        Dim lfpos As Integer = InStr(spos, inline, vbLf)
        If lfpos = 0 Then
            outstring = Mid$(inline, spos)
            If trimvals Then outstring = Trim$(outstring)
            nomore = True
            Return outstring
        End If
        outstring = Mid$(inline, spos, lfpos - spos)
        If trimvals Then outstring = Trim$(outstring)
        spos = lfpos + 1
        ' For text that ends in LF, nomore is already set on the call that returns the last line,
        ' and no empty line follows.
        If spos > Len(inline) Then nomore = True
        Return outstring

L0:
        Dim c_string As String = "get_line_new"
        err_msg_simple(c_string, Err.Description, "")
        Return outstring
    End Function

    ''' <summary>
    ''' Reverses the whole line, splits it on blanks with splitup_line, and then reverses words(1)
    ''' to words(10) back. The words come out in reverse order. Example "x BETWEEN 1 AND 5" gives
    ''' words(1)="5", words(2)="AND", words(3)="1". The words array must have at least ten slots.
    ''' </summary>
    Public Sub splitup_line_rev(ByVal inline As String,
                             ByRef delim As String,
                             ByRef ignorequotes As Boolean)
        '* Purpose: To split the line into words parts (varible word(1..n)
        '*          words seperated by the string delim. Works also for SQL Text
        'reverses string and splits in reversed order then reverses back single words
        'used to analyze BETWEEN constructs
        Dim linerev As String
        linerev = StrReverse(inline)
        splitup_line(linerev, " ", True, True)
        Dim i As Short
        For i = 1 To 10
            words(i) = StrReverse(words(i))
        Next i
    End Sub

    ''' <summary>
    ''' A command line is reported as not a comment and sets aqtcommand to True for the caller.
    ''' Otherwise a leading "--" counts as a comment, and when db.aqt_type is "O" so do "REM " in
    ''' any case and "@". The tests do not skip leading blanks. If an error occurs, the message is
    ''' reported and the default False is returned.
    ''' </summary>
    Public Function iscomment(ByRef db As AQTDatabase, ByRef sqltext As String,
                              Optional ByRef aqtcommand As Boolean = False) As Boolean
        'evaluates if the sqltext is a comment
        On Error GoTo L0
        If isaqtcomm(sqltext) Then aqtcommand = True : Return False
        aqtcommand = False
        If sqltext.StartsWith("--") Then Return True
        If db IsNot Nothing Then
            If db.aqt_type = "O" Then
                If sqltext.StartsWith("REM ", StringComparison.OrdinalIgnoreCase) Then Return True
                If sqltext.StartsWith("@") Then Return True
            End If
        End If
        Return False
L0:
        Dim c_string As String = "iscomment"
        err_msg_simple(c_string, Err.Description, "")
    End Function

    ''' <summary>
    ''' Because s is lowercased before the test, this matches only when aqtcomm itself is lower
    ''' case.
    ''' </summary>
    Public Function isaqtcomm(ByRef s As String) As Boolean
        'initially for SET PARM Command
        If s Is Nothing Then Return False
        Return s.ToLower.StartsWith(aqtcomm)
    End Function

    ''' <summary>
    ''' The keyword comes back lower-cased, so the listed names are matched without regard to case
    ''' in the command text.
    ''' </summary>
    Public Function isaqtcomm_runable(ByRef sql As String) As Boolean
        'Commands that may be executed directly
        Dim atype As String = get_aqtcomm_command(sql)
        Select Case atype
            Case "datacomp", "compschema", "load", "connect", "renamebutt", "chart",
                "showreg", "objcomp", "loadmult", "datacompmult", "activate", "deactivate", "genddl"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Public Function isaqtcomm_inline_unused(ByRef sql As String) As Boolean
        Dim atype As String = get_aqtcomm_command(sql)
        Select Case atype
            Case SETPARM, QUERYPARM, "options"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Keywords in this list, including the SETPARM and QUERYPARM constants, return True; all
    ''' others return False.
    ''' </summary>
    Public Function isaqtcomm_noreplace(ByRef sql As String) As Boolean
        Dim atype As String = get_aqtcomm_command(sql)
        Select Case atype
            Case QUERYPARM, SETPARM, "caption", "chart", "gridoptions", "colformat"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Skips the first five characters of the command, trims the rest and keeps the part
    ''' text_before gives for the first comma, in lower case. Text that is not a command, or any
    ''' exception, yields an empty string.
    ''' </summary>
    Public Function get_aqtcomm_command(ByRef sql As String) As String
        Dim sqlc As String
        get_aqtcomm_command = ""
        Try
            If isaqtcomm(sql) Then
                sqlc = Trim$(Mid$(sql, 6))
                sqlc = text_before(sqlc, ",")
                get_aqtcomm_command = sqlc.ToLower
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' For an options command, splits the text after the first comma into quote-aware
    ''' comma-separated pieces. Each piece is cut at "=" into a name and a value, and the value of
    ''' the first option named sdelim (in any case) is returned. Otherwise the result is an empty
    ''' string. sql is passed ByVal, so changing it here does not affect the caller.
    ''' </summary>
    Public Function isaqtcomm_sdelim(sql As String) As String


        isaqtcomm_sdelim = ""
        If get_aqtcomm_command(sql) = "options" Then
            sql = text_after_first(sql, ",")
            Dim opts As Collection = splitup_line_coll(sql, ",", True, True, False, "", False, False, False, False, False, False, False, False)
            For Each sln As String In opts
                Dim optname As String = "", optval As String = ""
                split_two(sln, "=", optname, optval, True)
                If optname.ToLower = "sdelim" Then
                    isaqtcomm_sdelim = optval
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' The test lowercases s, so it matches only when AQTFILE is lower case.
    ''' </summary>
    Public Function isaqtfile(ByRef s As String) As Boolean
        If s Is Nothing Then Return False
        Return s.ToLower.StartsWith(AQTFILE)
    End Function


    ''' <summary>
    ''' Returns at once without reading or changing any argument.
    ''' </summary>
    Private Sub unused_sql_analyse_collist(ByRef db As AQTDatabase, ByRef sql_tabs_count As Short, ByRef sql_tabs() As tablist_type,
                                    ByRef sql_tab_cols(,) As sqlcolumn_type, ByRef sql_colexpressions() As String, ByRef sql_colexpressions_count As Short)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns at once without reading or changing any argument.
    ''' </summary>
    Private Sub unused_sql_analyse_one_col(ByRef db As AQTDatabase, ByRef colstring1 As String, ByRef tnum As Short, ByRef cnum As Short,
                                    ByRef cfunc As String,
                                    ByRef asname As String,
                                    ByRef sql_tabs_count As Short, ByRef sql_tabs() As tablist_type)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads column information for table t through get_colinfo and copies every column not marked
    ''' hidden into sqltab.cols. The copy holds the name, formatted type and description, with pkcol
    ''' cleared and insql cleared only when setinsql is True.
    ''' </summary>
    Public Sub sql_get_tab_cols(ByRef db As AQTDatabase,
                        ByRef D As String,
                        ByRef c As String, ByRef t As String,
                        ByRef setinsql As Boolean,
                        ByRef stat As ToolStripStatusLabel, ByRef ca As Button,
                        ByRef sqltab As tablist_type,
                        Optional ByRef tabexpression As String = "",
                        Optional abortbutton As ToolStripButton = Nothing
                        )
        Dim ret As Short = get_colinfo(db, tabexpression, c, t, D, "", "", stat, ca, False, False, False, "", abortbutton, False, "T", True, "", False)
        ' got_cols is set and the list cleared before the result is checked, so a lookup that
        ' returns 0 leaves an empty list marked as loaded.
        sqltab.got_cols = True
        sqltab.cols.Clear()
        If ret = 0 Then Exit Sub
        ' A non-zero ret is the tabinfo index that holds the table's columns.
        For Each col As column_type In tabinfo(ret).cols
            If col.HiddenCol = False Then
                Dim sqlc As New sqlcolumn_type
                sqltab.cols.Add(sqlc)
                sqlc.colname = col.Name
                sqlc.coltype = format_col_type(col.type, col.len_Renamed, col.dscale)
                sqlc.coldesc = col.Desc
                If setinsql Then sqlc.insql = False
                sqlc.pkcol = False
            End If
        Next
    End Sub

    Public Sub swap(ByRef firstval As String, ByRef secondval As String)
        Dim tmpstring As String
        tmpstring = firstval
        firstval = secondval
        secondval = tmpstring
    End Sub

    Public Sub swapl(ByRef firstval As Integer, ByRef secondval As Integer)
        Dim tmpnum As Integer
        tmpnum = firstval
        firstval = secondval
        secondval = tmpnum
    End Sub

    ''' <summary>
    ''' Moves a leading SIGNED or UNSIGNED qualifier to the end, for example "SIGNED INTEGER"
    ''' becomes "INTEGER SIGNED". Both prefix tests are case-sensitive. "UNSIGNED" does not start
    ''' with "SIGNED", so only one branch can apply.
    ''' </summary>
    Public Function sqlmx_change_type(ByVal coltype As String) As String
        Dim tmpstr As String = coltype
        Const tsigned As String = "SIGNED"
        If Left(coltype, 6) = tsigned Then
            tmpstr = Mid$(coltype, 8) & " " & tsigned
        End If
        Const tunsigned As String = "UNSIGNED"
        If Left$(coltype, 8) = tunsigned Then
            tmpstr = Mid$(coltype, SQL_ODBC_VER) & " " & tunsigned
        End If
        Return tmpstr
    End Function

    ''' <summary>
    ''' For types containing CHAR or DECIMAL, keeps what text_before returns for "(", so the
    ''' bracketed size part is dropped. Other types are returned unchanged.
    ''' </summary>
    Public Function exasol_change_type(ByVal coltype As String) As String
        Dim tmpstr As String = coltype
        If InStr(coltype, "CHAR") > 0 Or InStr(coltype, "DECIMAL") Then
            tmpstr = text_before(coltype, "(")
        End If
        Return tmpstr
    End Function

    ''' <summary>
    ''' Unlike the Exasol version, every type is cut at "(", whatever its name.
    ''' </summary>
    Public Function vertica_change_type(ByVal coltype As String) As String
        Return text_before(coltype, "(")
    End Function

End Module
