' Groups string helpers used across the program: timestamp parsing, Base64 encoding and decoding,
' splitting on delimiters, splitting file paths, counting characters, Y/N/prompt conversions,
' character-table translation and showing XML in a tree or grid. Base64Encode and Base64Decode
' both build their result through addstring with a running position counter and then cut the
' buffer to that position minus one. text_between_brak, split_two and split_three pass the
' module-level outlen to findstring as an output argument. XML_ShowData walks the document through
' the recursive XML_Show_AddNode, while XML_ShowInGrid converts the XML to a collection and hands
' one array of it to the grid writer.
Imports System.Xml
Imports Xceed.Grid

Partial Module ModString
    Public Function TimeStampToDate(ByVal tstamp As String) As DateTime
        ' A DateTime cannot be Nothing, so this sets the default DateTime value, which is returned
        ' when tstamp is null or does not form a valid date.
        TimeStampToDate = Nothing
        If tstamp Is Nothing Then Exit Function
        ' Characters 1 to 10 are read as the date and characters 12 to 19 as the time, with dots
        ' turned into colons so IsDate and DateTime.Parse accept it.
        Dim datepart = Left(tstamp, 10)
        Dim tpart = Mid(tstamp, 12, 8)
        Dim datestr As String = datepart & " " & Replace(tpart, ".", ":")
        If IsDate(datestr) Then
            TimeStampToDate = DateTime.Parse(datestr)
        End If
    End Function
    Public Function Base64Encode(ByRef inData As String) As String
        ' Any runtime error jumps to L0, which logs the failure and returns Nothing; basestr is
        ' set before each step so the log shows which step failed.
        On Error GoTo L0
        Dim mymsg As String
        Dim c As String
        Dim pos1 As Integer
        Dim rlen As Integer = 1
        c = ""
        Dim basestr As Integer
        Dim mychar As String
        Dim byte3 As String
        Dim obytes As String
        Dim onebyte As Integer
        Dim twobyte As Integer
        Dim thirdbyte As Integer
        'loop through indata in chunks of 3 bytes
        basestr = 0
        Dim inlen As Integer = Len(inData)
        For pos1 = 1 To inlen Step 3
            basestr = 1
            ' Packs three characters into one 24-bit number. For "Man" this is 77*65536 + 97*256 +
            ' 110 = 5071214, octal 23260556. The pairs 23, 26, 05, 56 are 19, 22, 5, 46, which
            ' index "TWFu". The first character always exists, so plain Asc is used; the next two
            ' go through MyASC, which gives 0 past the end of the input.
            onebyte = 65536 * Asc(Mid(inData, pos1, 1))
            twobyte = CInt(256 * MyASC(Mid(inData, pos1 + 1, 1)))
            thirdbyte = MyASC(Mid(inData, pos1 + 2, 1))
            byte3 = (onebyte + twobyte + thirdbyte).ToString
            basestr = 2
            byte3 = Oct(CInt(byte3))
            basestr = 3
            ' Left-pads the octal text to 8 digits so each 2-digit pair is exactly one 6-bit group
            ' (values 0 to 63).
            byte3 = New String("0", 8 - Len(byte3)) & byte3
            basestr = 4
            obytes = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ" & "abcdefghijklmnopqrstuvwxyz" & "0123456789+/", CInt("&o" & Mid(byte3, 1, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ" & "abcdefghijklmnopqrstuvwxyz" & "0123456789+/", CInt("&o" & Mid(byte3, 3, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ" & "abcdefghijklmnopqrstuvwxyz" & "0123456789+/", CInt("&o" & Mid(byte3, 5, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZ" & "abcdefghijklmnopqrstuvwxyz" & "0123456789+/", CInt("&o" & Mid(byte3, 7, 2)) + 1, 1)
            basestr = 5
            addstring(c, obytes, rlen)
            basestr = 6
            ' pos1 takes the values 1, 4, 7 and so on, so this is true after the chunk ending at
            ' input character 57, 114 and so on. Each output line then holds 19 chunks, which is
            ' 76 characters.
            If (pos1 + 2) Mod 57 = 0 Then
                'start a new "line"
                mychar = vbCrLf
                addstring(c, mychar, rlen)
            End If
        Next
        basestr = 7
        'return resulting string
        If rlen > 1 Then
            ' rlen is the next write position used by addstring, so the encoded text is its first
            ' rlen - 1 characters.
            c = Microsoft.VisualBasic.Left(c, rlen - 1)
        Else
            c = ""
        End If
        'pad the result with '=' per requirement
        Select Case (Len(inData) Mod 3)
            ' With one real byte in the last chunk, the two zero-filled trailing characters become
            ' "==". For example "M" gives 77*65536 = 5046272, encoded as "TQAA", then "TQ==".
            Case 1
                c = Microsoft.VisualBasic.Left(c, Len(c) - 2) & "=="
            Case 2
                ' With two real bytes only the last character is zero-filled, so a single "="
                ' replaces it.
                c = Left(c, Len(c) - 1) & "="
        End Select

        ' Returns here so the normal path never falls through into the error handler below.
        Return c

L0:
        mymsg = "b64enc"
        ' The log carries the step marker, the partial byte values, the loop position and a hex
        ' dump of the input.
        err_msg_simple(mymsg, Err, basestr.ToString & " Data=" & onebyte & "+" & twobyte & "+" & thirdbyte & "+" & byte3 & "i=" & pos1 & " Indata=" & hexdump(inData))

        Return Nothing
    End Function
    ''' <summary>
    ''' Decodes four characters at a time into three bytes. A length that is not a multiple of 4, or
    ''' a character outside the alphabet, shows a message box and returns an empty string.
    ''' </summary>
    Public Function Base64Decode(ByVal base64String As String) As String
        ' strip out crlf per requirement
        base64String = Replace(base64String, vbCrLf, "")
        base64String = Replace(base64String, vbTab, "") 'added 11/15/2019
        base64String = Replace(base64String, " ", "") 'added 11/15/2019

        Dim instringlen As Integer

        instringlen = Len(base64String)
        Base64Decode = ""
        ' Checked after removing line breaks, tabs and spaces, so wrapped output from Base64Encode
        ' is accepted.
        If instringlen Mod 4 <> 0 Then
            MsgBox("Bad Base64 string", MsgBoxStyle.OkOnly)
            Exit Function
        End If

        Dim outpos As Integer = 1
        Dim c As String = ""

        Dim byte3 As String
        Dim mychar As String
        Dim cval As String
        Dim i
        Dim k As Integer
        Dim tdata As String
        For i = 1 To instringlen Step 4
            ' k is the number of real bytes in this group; each "=" lowers it by one and counts as
            ' 0 in the value.
            k = 3
            byte3 = 0
            For j As Short = 0 To 3
                mychar = Mid(base64String, i + j, 1)
                If mychar = "=" Then
                    k = k - 1
                    cval = 0
                Else
                    cval = CStr(InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ" _
                    & "abcdefghijklmnopqrstuvwxyz" _
                    & "0123456789+/", mychar) - 1)
                End If
                ' InStr returns 0 for a character not in the alphabet, so -1 marks an invalid
                ' character.
                If cval = -1 Then
                    MsgBox("Base64Decode Bad character In Base64 string - " & mychar, MsgBoxStyle.OkOnly)
                    Exit Function
                End If
                ' byte3 is a String but is used in arithmetic through implicit conversion. For
                ' "TQ==" it reaches 19*262144 + 16*4096 = 5046272.
                byte3 = 64 * byte3 + cval
            Next

            byte3 = Hex(CInt(byte3))
            ' Hex 4D0000 is padded to 6 digits and split into pairs 4D, 00 and 00. With k = 1,
            ' only "M" is kept.
            byte3 = New String("0", 6 - Len(byte3)) & byte3

            tdata = Chr(CByte("&H" & Mid(byte3, 1, 2))) & _
             Chr(CByte("&H" & Mid(byte3, 3, 2))) & _
             Chr(CByte("&H" & Mid(byte3, 5, 2)))

            addstring(c, Left(tdata, k), outpos)

        Next i
        'return resulting string
        If outpos > 1 Then
            c = Left(c, outpos - 1)
        Else
            c = ""
        End If

        Return c

    End Function
    ''' <summary>
    ''' Mid past the end of a string yields "", on which Asc would fail, so empty input returns 0.
    ''' The result is declared String, so callers convert it back to a number.
    ''' </summary>
    Public Function MyASC(ByRef OneChar As String) As String
        'avoid Asc error with null parameter
        If OneChar = "" Then
            Return 0
        End If
        Return Asc(OneChar)
    End Function
    Public Function text_between_brak(ByRef t As String, Optional ByRef spos As Integer = 1) As String

        text_between_brak = ""
        Dim pos1, pos2 As Integer
        ' Finds the first "(" at or after spos, then the next ")" after it. The text between them
        ' is returned, or "" if either bracket is missing.
        pos1 = findstring(t, spos, outlen, "(", True, "", False, "", False, False, False, False, True)
        If pos1 > 0 Then
            pos2 = findstring(t, (pos1 + 1), outlen, ")", True, "", False, "", False, False, False, False, True)
            If pos2 > 0 Then text_between_brak = Mid(t, pos1 + 1, pos2 - pos1 - 1)
        End If

    End Function
    Friend Sub split_two(ByRef s As String, ByRef D As String, ByRef val1 As String, ByRef val2 As String, Optional ByRef simplefind As Boolean = True)
        ' this breaks out 2 values from a string separated by delimter (D).  Currently true if a space or slash or other character within
        ' quotes
        Dim pos1 As Short

        ' simplefind uses plain InStr; otherwise findstring is used with its flag set, which the
        ' comment above describes as skipping delimiters inside quotes.
        If simplefind Then
            pos1 = InStr(s, D)
        Else
            pos1 = findstring(s, 1, outlen, D, True, "", False, "", False, False, False, False, True)
        End If
        ' With no delimiter, the whole string goes to val1 and val2 is empty.
        If pos1 = 0 Then
            val1 = s
            val2 = ""
        Else
            val1 = Left(s, pos1 - 1)
            val2 = Mid(s, pos1 + Len(D))
            ' Only val2 loses one pair of surrounding double quotes. For example, a="b c" split on
            ' "=" gives a and b c.
            If Left(val2, 1) = """" And _
                Right(val2, 1) = """" And _
                Len(val2) > 1 Then
                val2 = Mid(val2, 2, Len(val2) - 2)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Val reads the leading number of each part and yields 0 for empty or non-numeric text, so
    ''' "10,20" split on "," gives 10 and 20, and "10" gives 10 and 0.
    ''' </summary>
    Public Sub split_two_num(ByRef s As String, ByRef D As String, ByRef val1 As Short, ByRef val2 As Short)

        Dim pos1 As Short
        pos1 = InStr(s, D)
        If pos1 = 0 Then
            val1 = Val(s)
            val2 = 0
        Else
            val1 = Val(Left(s, pos1 - 1))
            ' The second part starts one character past the delimiter's start position.
            val2 = Val(Mid(s, pos1 + 1))
        End If

    End Sub

    ''' <summary>
    ''' Splits at the first delimiter, then searches the remainder once more, so any further
    ''' delimiters stay in val3. For example, "a.b.c.d" on "." gives "a", "b" and "c.d". Missing
    ''' parts come back as "".
    ''' </summary>
    Friend Function split_three(ByRef s As String, ByRef D As String, Optional ByRef simplefind As Boolean = True, Optional remove_quotes As Boolean = False) As threevals
        ' this breaks out 3 values from a string separated by delimter (D)
        Dim val1, val2, val3 As String
        Dim pos1 As Short

        If simplefind Then
            pos1 = InStr(s, D)
        Else
            pos1 = findstring(s, 1, outlen, D, True, "", False, "", False, False, False, False, True)
        End If
        If pos1 = 0 Then
            val1 = s
            val2 = ""
            val3 = ""
        Else
            val1 = Left(s, pos1 - 1)
            Dim s2 As String = Mid(s, pos1 + Len(D))
            If simplefind Then
                pos1 = InStr(s2, D)
            Else
                pos1 = findstring(s2, 1, outlen, D, True, "", False, "", False, False, False, False, True)
            End If
            If pos1 = 0 Then
                val2 = s2
                val3 = ""
            Else
                val2 = Left(s2, pos1 - 1)
                val3 = Mid(s2, pos1 + Len(D))
            End If

        End If
        If remove_quotes Then
            ' Each of the three parts is passed to remove_last_char with a double quote, and only
            ' when remove_quotes is set.
            val1 = remove_last_char(val1, """")
            val2 = remove_last_char(val2, """")
            val3 = remove_last_char(val3, """")
        End If

        Return New threevals(val1, val2, val3)

    End Function
    Public Function file_ext(ByRef fname As String) As String
        'this exists when the name has period followed by ext on end
        Try


            ' Uses the last period, so "report.tar.gz" gives "gz"; a name with no period gives "".
            Dim pos1 As Short = InStrRev(fname, ".")
            If pos1 > 0 Then
                Return Mid(fname, pos1 + 1)
            End If
        Catch ex As Exception
            ' error intended to catch characters that cause InStrRev to fail.  Should not occur now...
        End Try
        Return ""
    End Function
    Public Function file_extL(ByRef fname As String) As String
        Return file_ext(fname).ToLower
    End Function


    Public Function file_name(ByRef fname As String) As String
        'gets filename before extension
        Dim pos1 As Short = InStrRev(fname, ".")
        If pos1 > 0 Then
            Return Mid(fname, 1, pos1 - 1)
        Else
            Return fname
        End If
    End Function
    Public Function file_fname(ByRef fname As String) As String
        'gets filename no directory
        Dim pos1 As Short = Math.Max(InStrRev(fname, "\"), InStrRev(fname, "/"))
        If pos1 > 0 Then
            Return Mid(fname, pos1 + 1)
        Else
            Return fname
        End If
    End Function

    Public Function file_basename(ByRef fname As String) As String
        'gets filename no directory and no file type.
        Return file_name(file_fname(fname))
    End Function

    ''' <summary>
    ''' Looks only at the first startpos characters and finds the last occurrence of any character
    ''' listed in tstring. foundpos receives that character's index in tstring. For "a/b\c" with
    ''' tstring "\/" and startpos 5, it returns 4 with foundpos 1. If nothing is found it returns 0
    ''' and leaves foundpos unchanged.
    ''' </summary>
    Public Function instrrev_any(ByRef sstring As String, ByRef tstring As String, ByRef startpos As Integer, ByRef foundpos As Short) As Integer
        instrrev_any = 0
        Dim pos1 As Short
        Dim sval As Short
        Dim s As String = Microsoft.VisualBasic.Left(sstring, startpos)
        For pos1 = 1 To Len(tstring)
            sval = InStrRev(s, Mid(tstring, pos1, 1))
            If sval > 0 Then
                If sval > instrrev_any Then
                    instrrev_any = sval
                    foundpos = pos1
                End If
            End If

        Next

    End Function

    Public Sub split_filename(ByRef fullname As String, ByRef fname As String, ByRef fdir As String)
        Dim pos1 As Short = Math.Max(InStrRev(fullname, "\"), InStrRev(fullname, "/"))
        ' When there is no separator, pos1 is 0, so fname is the whole name and fdir is "".
        fname = Mid(fullname, pos1 + 1)
        If pos1 > 0 Then
            ' The directory is returned without its trailing separator, so "c:\dir\f.txt" gives
            ' "c:\dir" and "f.txt".
            fdir = Left(fullname, pos1 - 1)
        Else
            fdir = ""
        End If
    End Sub
    Public Function count_char(ByRef s As String, ByRef c As String) As Short
        Dim pos1 As Integer = 1
        Dim cnt As Short = 0
        Try
            ' Each search restarts one character after the last match, and the loop ends when
            ' InStr returns 0.
            Do While pos1 <> 0
                pos1 = InStr(pos1, s, c)
                If pos1 > 0 Then
                    cnt = cnt + 1
                    ' Stops at 32000 so the count stays within the Short return type.
                    If cnt >= 32000 Then
                        cnt = 32000
                        Exit Do
                    End If
                    pos1 = pos1 + 1
                End If
            Loop
        Catch ex As Exception
            'error intended to catch overflow returned by instr for "very large" tables
        End Try
        count_char = cnt
    End Function
    ''' <summary>
    ''' Works like count_char with an Integer count and no cap.
    ''' </summary>
    Public Function count_char_long(ByRef s As String, ByRef c As String) As Integer
        Dim pos1 As Integer = 1
        Dim cnt As Integer = 0

        Do While pos1 <> 0
            pos1 = InStr(pos1, s, c)
            If pos1 > 0 Then
                cnt = cnt + 1
                pos1 = pos1 + 1
            End If
        Loop
        count_char_long = cnt
    End Function

    Public Function set_yn(ByRef s As Boolean, Optional ByRef lowercase As Boolean = False) As String
        If s Then
            set_yn = "Y"
        Else
            set_yn = "N"
        End If
        If lowercase Then set_yn = LCase(set_yn)
    End Function
    ''' <summary>
    ''' Maps 0 to "n", 1 to "prompt" and any other value to "y". The note added to "prompt" depends
    ''' on the module-level batchmode flag, not on batchmsg.
    ''' </summary>
    Public Function set_ynprompt(ByRef inval As Short, Optional batchmsg As Boolean = False) As String
        Select Case inval

            Case 0

                set_ynprompt = "n"
            Case 1
                Dim tmsg As String = ""
                If batchmode Then tmsg = " (in batch, script will not be run)"
                set_ynprompt = "prompt" & tmsg

            Case Else
                set_ynprompt = "y"
        End Select
    End Function
    Public Function get_ynprompt(ByRef inval As String) As Short
        ' Reverses set_ynprompt using only the first letter, case-insensitive, so "prompt" gives
        ' 1. Other numeric text is returned as its value, and anything else gives 0.
        Select Case Left(inval, 1).ToLower
            Case "n"
                Return 0
            Case "p"
                Return 1
            Case "y"
                Return 2
            Case Else
                If IsNumeric(inval) Then
                    Return Val(inval)
                Else
                    Return "0"
                End If
        End Select

    End Function
    ''' <summary>
    ''' Converts a Boolean to 1 or 0.
    ''' </summary>
    Public Function set_check(ByRef s As Boolean) As Short
        If s Then
            Return 1
        End If
        Return 0
    End Function


    Public Function Translate_EBCDIC_Ascii(InText As String, ByRef ebcdic_to_ascii As Boolean) As String
        Dim ChgText As String, xlation As String
        If ebcdic_to_ascii Then
            ' The table is indexed by character code plus one, so code 0 maps to the table's first
            ' character.
            xlation = EBCDIC_To_ASCII_Table()

        Else
            xlation = ASCII_To_EBCDIC_Table()

        End If
        ' Preallocates a buffer of the same length, which the Mid statement then overwrites one
        ' character at a time.
        ChgText = Space(Len(InText))
        Dim i As Integer
        For i = 1 To Len(InText)
            Mid(ChgText, i, 1) = Mid(xlation, Asc(Mid(InText, i, 1)) + 1, 1)
        Next
        Return ChgText
    End Function

    Public Function Translate(ByRef s As String, ByRef mask1 As String, ByRef mask2 As String) As String
        Dim j As Short
        Translate = s
        For j = 1 To Len(mask1)
            ' Replacements run one after another over the whole string, so a later pair also acts
            ' on output of an earlier one: "ab" with mask1 "ab" and mask2 "bc" gives "bb" and then
            ' "cc". When mask2 is shorter, Mid returns "" and the character is removed.
            Translate = Replace(Translate, Mid(mask1, j, 1), Mid(mask2, j, 1))
        Next j
    End Function
    Public Function trunc(ByRef s As String, ByRef maxlen As Short) As String
        If Len(s) <= maxlen Then
            Return s
        End If
        ' Keeps maxlen - 3 characters and adds "...", so the result is exactly maxlen long. For
        ' example, "abcdefgh" with 6 gives "abc...".
        Return Microsoft.VisualBasic.Left(s, maxlen - 3) & "..."
    End Function

    Public Function count_char_int(s As String, c As String) As Integer
        'returns # of times a character appears in string
        ' replaces count_char for use of both.  count_char returns Short and is needed for syntax highlighting.
        Dim pos1 As Integer = 1
        Dim cnt As Integer = 0
        Do While pos1 <> 0
            pos1 = InStr(pos1, s, c)
            If pos1 > 0 Then
                cnt = cnt + 1
                pos1 = pos1 + 1
            End If
        Loop
        Return cnt
    End Function
    Public Function get_obj_value(ByVal o As Object) As String
        ' Returns "" for Nothing instead of failing on ToString.
        If o Is Nothing Then
            get_obj_value = ""
        Else
            get_obj_value = o.ToString
        End If
    End Function
    Public Function IsSelect(ByVal s As String, Optional ByVal startpos As Short = 1) As String
        ' returns true if the first word is SELECT
        s = Mid(s, startpos).Trim
        ' The check starts at startpos, ignores surrounding blanks and case, and tests only the
        ' leading text.
        Return s.ToLower.StartsWith("select")

    End Function
    ''' <summary>
    ''' Returns "" on success or the error text on failure, so callers test the return value instead
    ''' of catching exceptions.
    ''' </summary>
    Public Function XML_ShowData(ByVal s As String, ByRef tv As TreeView, CompactMode As Boolean) As String

        Dim doc = New XmlDocument()
        Try
            Dim xpath As String = opt.defdir.value & "\data.xml"
            ' Drops anything before the first "<" so that leading text does not stop the parse.
            Dim pos As Integer = InStr(s, "<")
            If pos > 0 Then s = Mid(s, pos)

            ' 9/26/2022
            ' code added to prevent access of external files
            doc.XmlResolver = Nothing
            ' With XmlResolver set to Nothing, external entities and DTDs named in the XML are not
            ' fetched while loading.
            doc.LoadXml(s)

            ' The tree is hidden while nodes are added and is made visible again only at the end
            ' of the success path; if an exception occurs after this point, it stays hidden.
            tv.Visible = False
            tv.Nodes.Clear()
            tv.ImageList = dbamdi.imglAQT
            Dim node = New TreeNode(doc.DocumentElement.Name)
            node.ImageKey = "XML"
            node.SelectedImageKey = "XML"
            tv.Nodes.Add(node)
            XML_Show_AddNode(doc.DocumentElement, node, CompactMode)
            tv.ExpandAll()
            node.EnsureVisible()
        Catch ex As XmlException
            Dim m = ex.Message
            ' An XmlException mentioning end of file gets a hint that the value may have been cut
            ' by the display limit.
            If ex.Message.ToLower.Contains("end of file") Then

                m = m & vbCrLf & vbCrLf & "This Error indicates that your XML value may be truncated. Increase Options > Display Limits To display the entire XML value"

            End If
            Return m
        Catch ex As Exception
            Return ex.Message

        End Try
        tv.Visible = True
        Return ""
    End Function
    Friend Sub XML_ShowInGrid(ByVal s As String, ByRef xg As GridControl, ByRef nodename As String, ByRef elap As String, ts As ToolStripStatusLabel)
        'adapted from xmltojsongrid project.

        Dim doc = New XmlDocument
        Dim xmls As XmlNode
        Dim myerror As String = ""


        ' nodename is always cleared; elap is not set in this routine.
        nodename = ""
        Try
            Dim pos As Integer = InStr(s, "<")
            If pos > 0 Then s = Mid(s, pos)
            xg.DataRows.Clear()
            xg.Columns.Clear()
            xmls = XML_GetNode(s, myerror)
            ' XML_GetNode reports parse problems through myerror; those show in the status label
            ' and nothing is written.
            If myerror <> "" Or xmls Is Nothing Then
                ts.Text = myerror
                Exit Sub
            End If
            ' try loading an array
            Dim c As New Collection
            ' The XML is converted to a collection so that JSON_Get_Arrays can look for repeated
            ' data. It returns the arrays found and sets arrayname to the one that is written.
            Convert_XML_to_JSON(c, xmls, Nothing)

            ' discover the arrays.  If one exists, return the collection name.
            Dim arrays As Collection
            Dim thearray As Collection = Nothing
            Dim arrayname As String = ""

            arrays = JSON_Get_Arrays(c, arrayname)
            If arrays.Count > 0 Then
                ts.Text = "Note: writing data to grid....."
                ' DoEvents lets the status label repaint before the grid write, which may be long.
                DoEvents()
                thearray = JSON_Get_One_Array(c, arrayname)
                XML_ShowCollectionInGrid(thearray, xg)
                ts.Text = format_word("row", xg.DataRows.Count, False) & " written to grid"
            Else
                ts.Text = "Cannot find data in your XML file"

            End If

        Catch ex As Exception
            MsgBox("Error parsing XML file " & ex.Message)
        End Try

    End Sub


    Friend Sub XML_ShowInGrid_old(ByVal s As String, ByRef xg As GridControl, ByRef nodename As String, ByRef elap As String)
    End Sub

    Friend Sub ShowXMLInGrid_old(ByVal s As String, ByRef xg As GridControl)
    End Sub

    ''' <summary>
    ''' Recursively copies an XML node's attributes and children into tree nodes. Any exception is
    ''' swallowed, leaving whatever part of the tree was already built.
    ''' </summary>
    Private Sub XML_Show_AddNode(ByRef inXmlNode As XmlNode, ByRef inTreeNode As TreeNode, ByVal CompactMode As Boolean)
        Dim xNode As XmlNode
        Dim tNode As TreeNode
        Dim xmlatt As XmlAttribute
        Try
            ' modifications here aug 10/2020 to handle xml attributes at a node
            If inXmlNode.Attributes IsNot Nothing Then
                Dim myval As String
                ' Compact mode puts attributes into the node's own text, so a id="1" becomes "a
                ' (id=1)". Otherwise each attribute becomes its own child node.
                If CompactMode Then
                    Dim attributestr As String = ""
                    For Each xmlatt In inXmlNode.Attributes
                        myval = xmlatt.Name & "=" & IIf(xmlatt.Value Is Nothing, "", xmlatt.Value)
                        attributestr = attributestr & myval & " "
                    Next
                    If attributestr <> "" Then
                        inTreeNode.Text = inXmlNode.Name & " (" & attributestr.Trim & ")"
                    End If
                Else

                    For Each xmlatt In inXmlNode.Attributes
                        myval = xmlatt.Name & "=" & IIf(xmlatt.Value Is Nothing, "", xmlatt.Value)
                        tNode = New TreeNode(myval)
                        tNode.ImageKey = "xmlatt"
                        tNode.SelectedImageKey = "xmlatt"
                        inTreeNode.Nodes.Add(tNode)
                    Next

                End If
            End If
            For Each xNode In inXmlNode.ChildNodes

                ' create new tree node
                Dim ImageKey As String
                If xNode.Name = "#text" Then
                    ' In compact mode, a text value that is an element's only child is folded into
                    ' the parent text, so <a id="1">x</a> shows as "a (id=1) (x)", and the method
                    ' returns without further recursion.
                    If inXmlNode.ChildNodes.Count = 1 And CompactMode Then
                        inTreeNode.Text = inTreeNode.Text & " (" & xNode.Value & ")"
                        Exit Sub
                    Else
                        tNode = New TreeNode(xNode.Value)
                        ImageKey = "text"
                    End If
                Else
                    ' Any other child node, an element or otherwise, is shown by its Name and then
                    ' recursed into.
                    tNode = New TreeNode(xNode.Name)
                    ImageKey = "xmlelement"
                End If
                tNode.ImageKey = ImageKey
                tNode.SelectedImageKey = ImageKey
                inTreeNode.Nodes.Add(tNode)

                ' recurrssive call to add child node
                XML_Show_AddNode(xNode, tNode, CompactMode)

            Next xNode
        Catch ex As Exception
        End Try
    End Sub


    Public Function SameTime(ByVal time1 As DateTime, ByVal time2 As String) As Boolean
        Try
            ' time2 is parsed with CDate; text that cannot be parsed gives False through the
            ' Catch.
            Dim TotalSeconds As Double = time1.Subtract(CDate(time2)).TotalSeconds
            ' Times count as the same when they are less than 2 seconds apart in either direction.
            Return Math.Abs(TotalSeconds) < 2
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
