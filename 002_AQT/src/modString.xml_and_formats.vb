' Helpers for strings and formats, kept in a partial module. One group turns the children of an
' XML node into collections of name/value elements, infers a type letter for each attribute name,
' and fills an Xceed grid. XML_ShowCollectionInGrid calls XML_Get_Datatypes first, so the typed
' columns exist before any rows are written. The other helpers handle keyword and character
' searches, text encodings, number and date formatting, and name/value pair splitting. Option
' Strict Off lets some of them rely on implicit conversions, such as a Double result returned as
' Integer.
Option Strict Off
Imports AQTDBINTERFACE
Partial Module ModString

    ''' <summary>
    ''' Builds one element per child of InNode, tagged "a", whose elvalueC holds one name/value
    ''' element per XML attribute, with the raw string value. Grandchildren and inner text are not
    ''' read. nodename comes back as the name of the first child, which is the repeating element
    ''' name.
    ''' </summary>
    Public Function XML_ParseToCollection(ByVal InNode As System.Xml.XmlNode, ByRef nodename As String) As Collection
        ' input is
        ' InNode should be top root node
        ' nodename should be blank 
        ' the structure acts like a Json structure and can be converted to/from a Json string
        ' top level is an array with name = 
        ' underneath should be objects which are collections
        ' at some point underneath should be the primary subject node 
        ' the attributes of this node can be quite complex and are treated as just several values as pairs of name/value where the value can directly be a string value like 'abcd'
        ' or a simple numeric like -234.23
        ' or all the other simple string values such as  {abc:"kkdkk", ddd: "eee", OK}
        ' these values are converted to Elements (name/value pair) none are treated as Object or Array  - types elements of Json
        ' these elements are then processes again and can be recognized based on their name (for instance Aqtparameters needs further processing)
        ' but at the end of the processing they shoudl be moved to the output table in their simplest form
        Dim outrtn As New Collection
        Dim xmlchild As System.Xml.XmlNode
        Dim xmlatt As System.Xml.XmlAttribute
        Dim json As modJson.Json_element
        Dim att As modJson.Json_element

        nodename = ""
        Try
            For Each xmlchild In InNode.ChildNodes
                json = New modJson.Json_element
                json.eltype = "a"
                json.elvalueC = New Collection
                If nodename = "" Then nodename = xmlchild.Name
                For Each xmlatt In xmlchild.Attributes
                    att = New modJson.Json_element
                    att.elname = xmlatt.Name
                    att.elvalue = xmlatt.Value
                    json.elvalueC.Add(att)
                Next
                outrtn.Add(json)
            Next
        Catch ex As Exception
            ' Any exception ends the walk, but the elements already added are still returned
            ' below.
            err_msg_simple("XML_ParseToCollection ", ex)
        End Try
        Return outrtn
    End Function
    Public Function XML_ParseToCollection_old(ByVal InNode As System.Xml.XmlNode, ByRef nodename As String) As Collection
        Dim outrtn As Collection
        Return outrtn
    End Function
    ''' <summary>
    ''' Rebuilds the grid in place: it clears rows and columns, adds typed columns, adds one row per
    ''' "o" element, then gives every column a common descriptor and applies width and style.
    ''' </summary>
    Public Sub XML_ShowCollectionInGrid(ByVal xmldata As Collection, ByVal xg As Xceed.Grid.GridControl)
        Dim xmlcoll As Collection
        Dim hcolfixed As Boolean
        Dim vrowfixed As Boolean
        Dim vals As twovals
        Dim drow As Xceed.Grid.DataRow
        Dim xrow As modJson.Json_element
        Dim xcell As modJson.Json_element
        Dim cellname As String
        Dim cellcolumn As Xceed.Grid.Column
        Dim colindex As Integer
        Dim thiscell As Xceed.Grid.Cell

        Try
            hcolfixed = True
            vrowfixed = True
            grid_setup_xg(xg, hcolfixed, vrowfixed, "simple")
            With xg
                .DataRows.Clear()
                .Columns.Clear()

                ' add the columns based on the processing
                xmlcoll = XML_Get_Datatypes(xmldata) ' this should have an item for each column
                For Each vals In xmlcoll
                    cellcolumn = New Xceed.Grid.Column(vals.s1, grid_set_coltype(vals.s2))
                    cellcolumn.Tag = vals.s2
                    .Columns.Add(cellcolumn)
                    cellcolumn.NullText = "(null)"
                Next


                For Each xrow In xmldata
                    drow = Nothing
                    If xrow.eltype = "o" Then
                        For Each xcell In xrow.elvalueC
                            cellname = xcell.elname
                            If cellname <> "" Then
                                cellcolumn = xg.Columns(cellname)
                                If cellcolumn Is Nothing Then
                                    cellcolumn = New Xceed.Grid.Column(cellname)
                                    colindex = .Columns.Add(cellcolumn)
                                Else
                                    colindex = cellcolumn.Index
                                End If
                                ' The row is created lazily, so an element with no named cells
                                ' adds no row.
                                If drow Is Nothing Then
                                    drow = .DataRows.AddNew
                                End If

                                Dim v As String
                                v = xcell.elvalue
                                ' A Nothing elvalue means the value is a nested collection, which
                                ' is flattened into comma-separated text.
                                If v Is Nothing Then
                                    v = collection_tostring(xcell.elvalueC, ",", False)
                                Else

                                    v = JSON_convert_data(v)
                                End If
                                v = RTrim(v)
                                ' After the trailing spaces are trimmed, the literal text "null"
                                ' becomes Nothing, so the cell shows the column's NullText
                                ' "(null)".
                                If v = "null" Then v = Nothing
                                thiscell = drow.Cells(colindex)
                                grid_set_cell_value(thiscell, v, CStr(cellcolumn.Tag))

                            End If
                        Next
                        ' EndEdit commits the row opened by AddNew; without it the new row is left
                        ' in edit.
                        If drow Is Nothing = False Then drow.EndEdit()
                    End If
                Next

                Dim cc As Xceed.Grid.Column
                For Each cc In .Columns
                    ' Every column, including those added during the row pass, gets the same
                    ' descriptor (coltype 1, length 50, nulls -1), whatever type was inferred.
                    Dim ci As New aqtdbinterface.aqtcolinfo
                    ci.coltype = 1
                    ci.collen = 50
                    ci.colprec = 0
                    ci.colptype = CStr(0)
                    ci.colscale = 0
                    ci.colname = cc.Title
                    ci.colnulls = -1
                    cc.Tag = ci
                Next

                GridSetColWidth(xg, opt.maxwidth.value, False)
                GridApplyStyle(xg, opt.stylesheet_name.value, "simple")
                xg.BorderStyle = BorderStyle.FixedSingle
                GridSetOptions(xg, True, True)
            End With
        Catch ex As Exception
            err_msg_simple("XML_ShowCollectionInGrid ", ex)
        End Try
        ' This is set outside the Try so the grid is shown even when filling stopped part way.
        xg.Visible = True
    End Sub
    Public Sub XML_ShowCollectionInGrid_old(ByVal xmldata As Collection, ByVal xg As Xceed.Grid.GridControl)
    End Sub
    Private Function XML_GetColtypes(ByVal xmlcoll As Collection) As Collection
        Dim result As New Collection
        Return result
    End Function
    ''' <summary>
    ''' Returns one twovals per distinct attribute name, in first-seen order, with s1 as the name
    ''' and s2 as a type letter. A numeric value sets "n", "true" or "false" sets "b", and any other
    ''' text sets "c". Once a column is "c" it stays "c"; otherwise the latest typed value wins.
    ''' Values "12" then "true" end as "b"; "12", "abc", "7" end as "c".
    ''' </summary>
    Public Function XML_Get_Datatypes(ByVal xmldata As Collection) As Collection
        Dim outrtn As New Collection
        Dim xrow As modJson.Json_element
        Dim xcell As modJson.Json_element
        Dim cellname As String
        Dim cellvalue As String
        Dim drow As Xceed.Grid.DataRow
        Dim existingcoltype As String
        Dim val1 As twovals
        Dim val2 As twovals
        Dim coldata As twovals
        Try
            For Each xrow In xmldata
                drow = Nothing
                If xrow.eltype = "o" Then
                    For Each xcell In xrow.elvalueC
                        cellname = xcell.elname
                        ' Cells holding a nested collection are skipped, so they get no typed
                        ' column.
                        If xcell.elvalueC Is Nothing Then ' attributes can only be simple values
                            ' see if the column has already been defined
                            coldata = Nothing
                            ' A linear search over the columns found so far, so the work grows
                            ' with columns times cells.
                            For Each val1 In outrtn
                                If val1.s1 = cellname Then
                                    ' coldata refers to the same object stored in outrtn, so
                                    ' changing s2 later updates the returned list.
                                    coldata = val1
                                    Exit For
                                End If
                            Next val1
                            If coldata Is Nothing Then
                                coldata = New twovals(cellname, "")
                                outrtn.Add(coldata)
                            End If
                            existingcoltype = coldata.s2
                            cellvalue = xcell.elvalue
                            If cellvalue Is Nothing Then
                            Else
                                If cellvalue <> "" And cellvalue <> "null" And existingcoltype <> "c" Then
                                    If IsNumeric(cellvalue) Then
                                        coldata.s2 = "n"
                                    ElseIf cellvalue = "true" Or cellvalue = "false" Then
                                        coldata.s2 = "b"
                                    Else
                                        coldata.s2 = "c"
                                    End If
                                End If
                            End If
                        End If
                    Next ' xcell
                End If
            Next ' xrow

            ' now anything left to character
            For Each val2 In outrtn
                If val2.s2 = "" Then val2.s2 = "c"
            Next
        Catch ex As Exception
        End Try
        Return outrtn
    End Function
    Public Function XML_Get_Datatypes_old(ByVal xmldata As Collection) As Collection
        Dim outrtn As Collection
        Return outrtn
    End Function
    ''' <summary>
    ''' A 1-based search like InStr that can stop at StopSearchAt. For "abcabc", spos 2, "c", stop
    ''' 4: the count is 4-2+1=3, IndexOf scans indices 1..3 ("bca") and finds 2, so the result is 3.
    ''' </summary>
    Public Function InStr2(ByVal spos As Integer, ByVal searchstring As String, ByVal searchfor As String, Optional ByVal StopSearchAt As Integer = 0) As Integer
        Dim r As Integer
        Dim finish_point As Integer
        Try
            If StopSearchAt > 0 Then
                ' .net version of instr need to use indexof which can't specify the total length
                If StopSearchAt > Len(searchstring) Then
                    finish_point = Len(searchstring)
                Else
                    finish_point = StopSearchAt
                End If
                finish_point = finish_point - spos + 1
                r = searchstring.IndexOf(searchfor, spos - 1, finish_point)
                ' When there is no match, IndexOf gives -1, so the result is 0, the same not-found
                ' value InStr uses; an invalid start or count throws and also returns 0.
                Return r + 1
            Else
                r = InStr(spos, searchstring, searchfor)
                Return r
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Friend Function IsSpecialChar(ByVal s As String) As Boolean
        ' s is searched for as a substring, so a two-character s such as vbCrLf also counts as
        ' special.
        Dim chars As Object = " <>[]{}(),+.@&$*!~-\" & vbCrLf
        Return InStr(CStr(chars), s) > 0
    End Function
    Friend Function IsHttp(dataval As String) As Boolean
        If dataval Is Nothing Then Return False
        ' The comparison ignores case under the current culture; Nothing gives False.
        Return dataval.StartsWith("http://", StringComparison.CurrentCultureIgnoreCase) Or _
            dataval.StartsWith("https://", StringComparison.CurrentCultureIgnoreCase)
    End Function
    ''' <summary>
    ''' A numeric string is taken as a code page; names are matched without regard to case. Unknown
    ''' names, a bad code page or any exception leave the default enc_8bit_Ascii.
    ''' </summary>
    Friend Function Get_Encoding(ByVal encoding As String) As System.Text.Encoding
        Dim er As System.Text.Encoding
        er = enc_8bit_Ascii
        Try
            If IsNumeric(encoding) Then
                er = System.Text.Encoding.GetEncoding(CInt(encoding))
            Else
                Select Case encoding.ToLower
                    Case "ascii"
                        er = System.Text.Encoding.ASCII
                    Case "unicode"
                        er = System.Text.Encoding.Unicode
                    Case "bigendian"
                        er = System.Text.Encoding.BigEndianUnicode
                    Case "utf8"
                        er = System.Text.Encoding.UTF8
                    Case "utf7"
                        er = System.Text.Encoding.UTF7
                    Case "utf32"
                        er = System.Text.Encoding.UTF32
                    Case Else
                        er = enc_8bit_Ascii
                End Select
            End If
        Catch ex As Exception
        End Try
        Return er
    End Function
    ''' <summary>
    ''' The items are the same names Get_Encoding recognises, so a chosen item maps directly; the
    ''' blank item falls to Get_Encoding's default.
    ''' </summary>
    Friend Sub LoadEncoding(ByVal cmb As System.Windows.Forms.ComboBox, ByVal initvalue As String)
        With cmb
            .Items.Clear()
            .Items.Add("")
            .Items.Add("ascii")
            .Items.Add("unicode")
            .Items.Add("bigendian")
            .Items.Add("utf7")
            .Items.Add("utf8")
            .Items.Add("utf32")
        End With
        cmb.Text = initvalue
    End Sub
    ''' <summary>
    ''' Returns the earliest position at which any of the words is found as a whole keyword, or 0.
    ''' foundword is cut from s, so it keeps s's casing. On a tie the earlier word in the collection
    ''' wins because the test is strict: in "select a union all select b" both "union" and "union
    ''' all" match at 10, and "union" is returned.
    ''' </summary>
    Friend Function findstring_mult(ByVal s As String, ByVal search_words As Collection, ByRef foundword As String) As Integer
        Dim outpos As Integer
        Dim word As String
        Dim pos As Integer

        outpos = 0
        foundword = ""
        Try
            For Each word In search_words
                pos = FindKeyword(s, word)
                If pos > 0 And (pos < outpos Or outpos = 0) Then
                    outpos = pos
                    foundword = Mid(s, pos, Len(word))
                End If
            Next
        Catch ex As Exception

        End Try
        Return outpos
    End Function
    ''' <summary>
    ''' Calls findstring repeatedly and accepts a hit only when the characters on both sides are in
    ''' keysep or the hit is at a string boundary. In "x fromage from t", the hit at 3 is followed
    ''' by "a", so the search moves on and returns 11.
    ''' </summary>
    Friend Function FindKeyword(ByVal s As String, ByVal keyword As String, Optional ByVal spos As Integer = 1, Optional ByVal ignore_in_brak As Boolean = True, Optional ByVal ignoreinsquarebrak As Boolean = True) As Integer
        Dim keysep As String
        Dim thispos As Integer

        Try
            keysep = Chr(13) & Chr(10) & Chr(9) & "()[]{}*-+=\|/<>, "
            thispos = spos
            While thispos <> 0
                thispos = findstring(s, thispos, outlen, keyword, ignore_in_brak, , , , ignoreinsquarebrak, True)
                If thispos = 0 Then Return 0
                ' At position 1 there is no preceding character, so only the following character
                ' is checked.
                If thispos > 1 Then
                    If InStr(keysep, Mid(s, thispos - 1, 1)) = 0 Then
                        thispos = thispos + 1
                        Continue While
                    End If
                End If
                If thispos < Len(s) Then
                    ' When the keyword ends on the last character, Mid returns an empty string,
                    ' which InStr reports as found, so a match at the end of the string is
                    ' accepted.
                    If InStr(keysep, Mid(s, thispos + Len(keyword), 1)) = 0 Then
                        thispos = thispos + 1
                        Continue While
                    End If
                End If
                Return thispos
            End While


        Catch ex As Exception
        End Try
        Return 0
    End Function
    Public Function VB6Format(ByVal numval As Integer, ByVal format As String) As String
        Return numval.ToString(format)
    End Function
    Public Function VB6Format(ByVal numval As Double, ByVal format As String) As String
        Return numval.ToString(format)
    End Function
    Public Function VB6Format(ByVal dateval As DateTime, ByVal format As String) As String
        ' VB6 tokens are mapped to .NET ones: "yymmdd" becomes month-based "yyMMdd" first, then
        ' "nn" (minutes) becomes "mm" and "hh" becomes 24-hour "HH". So "yymmdd hhnn" becomes
        ' "yyMMdd HHmm".
        format = Replace(format, "yymmdd", "yyMMdd")
        format = Replace(format, "nn", "mm")
        format = Replace(format, "hh", "HH")
        Return dateval.ToString(format)
    End Function
    Public Function VB6FontChange(ByVal f As System.Drawing.Font, ByVal fontsize As Integer) As System.Drawing.Font
        ' Only the family and the new size are kept; style such as bold is not carried over.
        Return New System.Drawing.Font(f.FontFamily, fontsize)
    End Function
    ''' <summary>
    ''' An index out of range returns an empty string instead of throwing.
    ''' </summary>
    Public Function VB6GetItemString(ByVal lst As ListBox, ByVal i As Integer) As String
        If i >= 0 And i < lst.Items.Count Then
            Return lst.Items(i).ToString
        End If
        Return ""
    End Function
    Public Function VB6GetItemString(ByVal lst As CheckedListBox, ByVal i As Integer) As String
        If i >= 0 And i < lst.Items.Count Then
            Return lst.Items(i).ToString
        End If
        Return ""

    End Function
    Public Function VB6GetItemString(ByVal cmb As ComboBox, ByVal i As Integer) As String
        If i >= 0 And i < cmb.Items.Count Then
            Return cmb.Items(i).ToString
        End If
        Return ""
    End Function
    Public Function VB6TwipsToPixels(ByVal inval As Integer) As Integer
        ' this is only semi-correct but adjust for the common case to get close to the correct size
        Return inval \ 15
    End Function
    ''' <summary>
    ''' Splits "a=1;b='x'" on item_delim, then splits each piece once on item_pair_delim and
    ''' dequotes the value. Errors are swallowed and the pairs built so far are returned.
    ''' </summary>
    Public Function splitup_parm_pairs(ByVal s As String, Optional ByVal item_delim As String = ";", Optional ByVal item_pair_delim As String = "=") As Collection
        Dim outrtn As New Collection
        Dim c As Collection
        Dim ss As String
        Dim twos As twovals
        Try
            c = splitup_line_coll(s, item_delim, True, False, False)
            For Each ss In c
                Dim s1 As String
                Dim s2 As String
                s1 = ""
                s2 = ""
                split_two(ss, item_pair_delim, s1, s2, True)
                twos = New twovals(s1, dequote(s2))
                outrtn.Add(twos)

            Next
        Catch ex As Exception

        End Try
        Return outrtn
    End Function
    ''' <summary>
    ''' Returns the 1-based position of the earliest of searchchars at or after spos. It can skip
    ''' characters inside double quotes and characters preceded by a backslash. If nothing is found
    ''' it returns Len(s). For a"b,c",d with "," from 1, the quote at 2 comes first, the closing
    ''' quote is at 6, the search resumes at 7 and returns 7.
    ''' </summary>
    Public Function findfirstchar(ByVal s As String, ByVal searchchars As String, ByVal spos As Integer, ByVal IgnoreInDquote As Boolean, ByVal IgnoreIfEscaped As Boolean) As Integer
        Dim l As Integer
        Dim pos As Integer
        Dim nextpos As Integer
        Dim ch As String

        Try

            Do
                l = Len(s)

                ' check for a dquote quote facing the wrong way 
                If IgnoreInDquote Then
                    nextpos = InStr(spos, s, Chr(34))
                    If nextpos > 0 And nextpos < l Then l = nextpos
                End If
                For Each ch In searchchars
                    pos = InStr(spos, s, ch)

                    ' if the char is after the start point then check to see if it is before the current end position
                    If pos > 0 And pos < l Then
                        l = pos
                    End If
                Next

                ' An escaped hit does not count; the search restarts just after it.
                If l > 1 And l < Len(s) And IgnoreIfEscaped Then
                    If Mid(s, l - 1, 1) = "\" Then
                        spos = l + 1
                        GoTo nextbegin
                    End If
                End If
                ' if in double quotes then find next quote
                If l = nextpos And IgnoreInDquote Then
                    l = FindNextChar(s, Chr(34), l + 1, IgnoreIfEscaped)
                    If l = 0 Then
                        ' With no closing quote, the rest of the string counts as quoted and the
                        ' end position is returned.
                        Return Len(s)
                    End If
                    spos = l + 1
                Else
                    Exit Do
                End If

nextbegin:
            Loop
            spos = l
            Return spos
        Catch ex As Exception
            ' After logging, the function returns its default value, 0.
            err_msg_debug("findfirstchar", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Scales by 1024 to K, M or G once the value passes 2 of the next unit. 3000 gives tval 2.93,
    ''' shown as "3.00K". 5,000,000 gives mval 4.77, shown as "5.00M". Values within 2048 are shown
    ''' raw.
    ''' </summary>
    Public Function format_number(ByVal inval As Single, ByVal txt As String) As String
        Dim tval As New Single
        Dim mval As New Single
        Dim gval As New Single
        Dim strg As String

        tval = inval / 1024
        If tval > 2 Then
            mval = tval / 1024
            If mval > 2 Then
                ' format_one_number takes an Integer, so the Single is rounded on the way in (4.77
                ' becomes 5).
                strg = format_one_number(mval) & "M"
            Else
                strg = format_one_number(tval) & "K"
            End If
            gval = mval / 1024
            If gval > 2 Then strg = format_one_number(gval) & "G"
            If txt = "" Then
                format_number = strg
            Else
                ' When txt is given, it is pluralised with a trailing "s", so "byte" gives "5.00M
                ' bytes".
                format_number = strg & " " & txt & "s"
            End If
        Else
            If txt = "" Then
                format_number = Format(inval, "F2")
            Else
                format_number = format_word(txt, inval)
            End If

        End If
    End Function
    ''' <summary>
    ''' Over 1000 the value is shown with no decimals. From 11 to 1000 the ".00" is dropped, so 500
    ''' gives "500". At 10 or below two decimals stay, so 7 gives "7.00".
    ''' </summary>
    Public Function format_one_number(ByVal inval As Integer) As String
        Dim t As String
        If inval > 1000 Then
            format_one_number = Format(inval, "F0")
        Else
            t = Format(inval, "F2")
            If inval > 10 Then
                If t.EndsWith(".00") Then
                    t = Left(t, Len(t) - 3)
                End If
            End If
            format_one_number = t
        End If
    End Function
    Friend Function SetDefaultUnionVerbs() As Collection
        ' Order matters: findstring_mult keeps the earlier word on a tie, so "union" is reported
        ' before "union all".
        SetDefaultUnionVerbs = New Collection
        SetDefaultUnionVerbs.Add("union")
        SetDefaultUnionVerbs.Add("union all")

    End Function
    ''' <summary>
    ''' For an x'hex' constant this returns the byte count. For x'0A1B' the trimmed length is 7;
    ''' minus the prefix and quotes that is 4, and half is 2. Otherwise the untrimmed length is
    ''' returned.
    ''' </summary>
    Friend Function GetParmTextLength(ByVal txt As String) As Integer
        Dim t As String
        ' need to adjust for x'hex' constants and quotes
        t = txt.Trim
        If t.ToLower.StartsWith("x'") And t.EndsWith("'") Then
            ' "/" gives a Double that is converted to Integer, so an odd digit count rounds:
            ' x'ABC' gives 1.5, returned as 2.
            Return (t.Length - 3) / 2
        Else
            Return txt.Length
        End If
    End Function

    ''' <summary>
    ''' A database with a blank dbms_owner always counts as qualified. Otherwise the name is
    ''' qualified only when split_tabname returns a database part. Any exception also returns True.
    ''' </summary>
    Friend Function IsTabnameQualified(ByVal db As AQTDatabase, ByVal tabname As String) As Boolean
        Dim dbname As String
        Dim user As String
        Try
            dbname = ""
            user = ""
            If db.dbms_owner = "" Then
                IsTabnameQualified = True
            Else
                split_tabname(db, tabname, dbname, user, False, "", "")
                If dbname = "" = True Then
                    IsTabnameQualified = False
                Else
                    IsTabnameQualified = True
                End If
            End If

        Catch ex As Exception
            Return True
        End Try
    End Function

    Friend Function IsCollectionEmpty(ByVal coll As Collection) As Boolean
        If coll Is Nothing Then Return True
        Return (coll.Count = 0)
    End Function
    Friend Function format_datetime(ByVal d As Date) As String
        Dim r As String

        r = ""
        Try

            ' The date part is left out on 1899-12-31, and the time is added only when it is not
            ' midnight. So a time-only value gives "HH:mm:ss", a midnight value gives just the
            ' date, and both on that base day give "".
            If d.Year = 1899 And d.Month = 12 And d.Day = 31 Then
            Else
                r = d.ToString("yyyy-MM-dd")
            End If
            If d.Hour > 0 Or d.Minute > 0 Or d.Second > 0 Then
                If r <> "" Then r = r & " "
                r = r & d.ToString("HH:mm:ss")
            End If
        Catch ex As Exception

        End Try
        Return r
    End Function
    ''' <summary>
    ''' Tokens are replaced only in lowercase, in the order yyyy, mm, dd, ww, with today's values.
    ''' Since the substituted text is digits, a later replacement cannot hit it. The week number is
    ''' padded to two digits, so week 5 becomes "05".
    ''' </summary>
    Friend Function Replace_Datespec(ByVal instring As String) As String
        Dim r As String
        r = instring
        r = Replace(r, "yyyy", Today.ToString("yyyy"))
        r = Replace(r, "mm", Today.ToString("MM"))
        r = Replace(r, "dd", Today.ToString("dd"))
        Dim ww As String
        ww = DatePart(DateInterval.WeekOfYear, Today)
        ww = Right("0" & ww, 2)
        r = Replace(r, "ww", ww)
        Return r
    End Function

    ''' <summary>
    ''' Any failure returns Nothing, unlike the collection overload, which returns the pairs built
    ''' so far.
    ''' </summary>
    Friend Function split_into_value_pairs(ByVal instring As String, Optional ByVal pairdelim As String = ",", Optional ByVal valuedelim As String = "=", Optional ByVal ignore_in_brak As Boolean = False) As Collection
        Dim pairs As Collection
        Try
            pairs = splitup_line_coll(instring, pairdelim, True, True, ignore_in_brak)
            split_into_value_pairs = split_into_value_pairs(pairs, valuedelim)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Friend Function split_into_value_pairs(ByVal lines As Collection, Optional ByVal valuedelim As String = "=") As Collection
        Dim outrtn As New Collection
        Dim s As String
        Dim snam As String
        Dim svalue As String
        Dim v As twovals
        Try
            For Each s In lines
                snam = ""
                svalue = ""
                ' Each line is split on valuedelim, and both sides are then trimmed.
                split_two(s, valuedelim, snam, svalue, True)
                v = New twovals(snam.Trim, svalue.Trim)
                outrtn.Add(v)
            Next
        Catch ex As Exception

        End Try
        Return outrtn
    End Function
    ''' <summary>
    ''' Sets parmvalue on every parm whose name matches a line's name, ignoring case. A later line
    ''' for the same name overrides an earlier one, and unmatched lines are ignored. There is no
    ''' Try, so exceptions reach the caller.
    ''' </summary>
    Friend Sub Update_parms_from_lines(ByVal lines As Collection, ByVal parms As Collection)

        Dim s As String
        Dim snam As String
        Dim svalue As String
        Dim pparmup As aqtparm
        For Each s In lines
            snam = ""
            svalue = ""
            split_two(s.Trim, "=", snam, svalue, True)
            For Each pparmup In parms
                If pparmup.parmname.ToLower = snam.ToLower Then
                    pparmup.parmvalue = svalue
                End If
            Next
        Next

    End Sub
End Module
