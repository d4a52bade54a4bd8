''' <summary>
''' Parses JSON text into a tree of Json_element objects held in VB Collections, searches that tree
''' for arrays, and shows it in an Xceed grid or a TreeView; XML files are converted into the same
''' tree so the same walkers serve both. For the grid, text goes through clean_text4 and the
''' recursive JSON_Parse_new, then JSON_Get_Arrays picks the named array with the most items and
''' JSON_Get_One_Array fetches its rows. JSON_Get_Datatypes and JSON_Get_Value derive column types
''' and cell text from rows of that shape. The abort flag is cleared when reading or parsing starts
''' and is polled by the parser, and DoEvents calls let the status label repaint and other UI events
''' run during long work. replace_JSON_chars and unreplace_JSON_chars escape and unescape single
''' values.
''' </summary>
Module modJson
    ''' <summary>
    ''' One node of the parsed tree. Scalars keep their text in elvalue, while objects and arrays
    ''' keep their children in elvalueC.
    ''' </summary>
    Class Json_element
        Public elname As String = ""
        Public elvalue As String = ""
        ''' <summary>
        ''' Stays Nothing for scalars. Every walker in this module tests this field, not eltype, to
        ''' tell leaves from containers.
        ''' </summary>
        Public elvalueC As Collection = Nothing
        ''' <summary>
        ''' "o" when the parser met a brace, "a" when it met a square bracket, and "" for scalars.
        ''' Convert_XML_to_JSON assigns these by its own rules.
        ''' </summary>
        Public eltype As String = ""
        Public ellevel As Integer = 0
    End Class
    ''' <summary>
    ''' Returns the top-level elements of the file. On a read error or empty file the result is
    ''' empty and errmsg is set. On an exception the result holds whatever was parsed so far. ts is
    ''' dereferenced without a check, unlike the two buttons. The Finally block disables both
    ''' buttons on every exit path.
    ''' </summary>
    Friend Function JSON_ReadFile(jsonfilename As String, abortbutton As ToolStripButton, ts As ToolStripStatusLabel, ca As Button, ByRef errmsg As String) As Collection
        JSON_ReadFile = New Collection
        errmsg = ""
        Try
            ' Cleared before the buttons are enabled, so an abort left over from an earlier run
            ' cannot stop this one.
            abort = False
            If abortbutton IsNot Nothing Then abortbutton.Enabled = True
            If ca IsNot Nothing Then ca.Enabled = True
            ts.Text = "Reading file...."
            Dim jsonstring As String
            Dim startpos As Integer
            ' read_file reports failures through errmsg rather than by throwing, so errmsg is
            ' checked before the content.
            jsonstring = read_file(jsonfilename, 0, False, True, False, True, True, errmsg)
            If errmsg <> "" Then
                errmsg = "Error reading JSON file: " & errmsg
                ts.Text = errmsg
                Exit Function
            End If

            If jsonstring = "" Then
                errmsg = "JSON file is not found or empty"
                ts.Text = errmsg
                Exit Function
            End If
            DoEvents()
            ' The cursor is 1-based because the parser reads characters with Mid.
            startpos = 1
            jsonstring = clean_text4(jsonstring)
            ' The function name acts as the return variable, so the parser fills the collection
            ' that is returned.
            Call JSON_Parse_new(JSON_ReadFile, jsonstring, startpos, ts)
            ts.Text = ""
        Catch ex As Exception
            errmsg = ex.Message
        Finally
            If abortbutton IsNot Nothing Then abortbutton.Enabled = False
            If ca IsNot Nothing Then ca.Enabled = False
        End Try
    End Function
    Function unused_JSON_FindEndValue(s As String, spos As Integer) As Integer

    End Function
    ''' <summary>
    ''' Walks the tree depth first and lists a twovals of name and item count, as a string, for
    ''' every named array, each parent before its descendants. Unnamed arrays, such as a bare
    ''' top-level array, are not listed but are still searched. default_array gets the name with the
    ''' largest count. Because the test is a strict greater-than, ties keep the first one found.
    ''' Example: "rows" with 3 items holding a nested "tags" with 5 gives default "tags". If no
    ''' array has items, default_array stays "".
    ''' </summary>
    Function JSON_Get_Arrays(c As Collection, ByRef default_array As String) As Collection
        ' return a collection of JSON arrays
        JSON_Get_Arrays = New Collection
        default_array = ""
        Dim maxcount As Integer
        Try
            For Each je As Json_element In c
                If je.elvalueC IsNot Nothing Then
                    If je.elname <> "" And je.eltype = "a" Then

                        Dim tv As twovals = New twovals(je.elname, je.elvalueC.Count.ToString)
                        JSON_Get_Arrays.Add(tv)
                    End If
                    ' Recurses into objects as well as arrays, so arrays nested at any depth are
                    ' collected.
                    For Each tv As twovals In JSON_Get_Arrays(je.elvalueC, "")
                        JSON_Get_Arrays.Add(tv)
                    Next

                End If
            Next
            maxcount = 0
            For Each tv As twovals In JSON_Get_Arrays
                ' Counts are stored as text, so Val converts them back for the comparison.
                If Val(tv.s2) > maxcount Then
                    maxcount = Val(tv.s2)
                    default_array = tv.s1
                End If
            Next
        Catch ex As Exception
            err_msg_simple("JSON_Get_Arrays", ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Returns the child collection of the first array named arrayname, in depth-first document
    ''' order. It returns Nothing if there is none. An object with that name does not match, but it
    ''' is descended into.
    ''' </summary>
    Function JSON_Get_One_Array(c As Collection, arrayname As String) As Collection
        JSON_Get_One_Array = Nothing
        Try
            For Each je As Json_element In c
                If je.elvalueC IsNot Nothing Then
                    If je.elname = arrayname And je.eltype = "a" Then
                        JSON_Get_One_Array = je.elvalueC
                        Exit Function
                    Else
                        Dim jj As Collection = JSON_Get_One_Array(je.elvalueC, arrayname)
                        If jj IsNot Nothing Then
                            JSON_Get_One_Array = jj
                            Exit Function
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            err_msg_simple("JSON_Get_One_Array", ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Emits numbers and true/false in any letter case bare. Nothing becomes an empty quoted pair,
    ''' and everything else is wrapped in double quotes as it stands.
    ''' </summary>
    Private Function Json_quote(s As String) As String
        If s Is Nothing Then
            Return Chr(34) & Chr(34)
        ElseIf IsNumeric(s) Then
            Return s
        ElseIf s.ToLower = "false" Or s.ToLower = "true" Then
            Return s
        Else
            Return Chr(34) & s & Chr(34)
        End If
    End Function
    ''' <summary>
    ''' Quotes a name only when it holds a space or colon, so the " : " separator in tree labels
    ''' stays unambiguous.
    ''' </summary>
    Private Function Json_quote_name(s As String) As String
        If s Is Nothing Then
            Return Nothing
        ElseIf s.Contains(" ") Or s.Contains(":") Then
            Return Chr(34) & s & Chr(34)
        Else
            Return s
        End If
    End Function
    ''' <summary>
    ''' True as soon as any array is found at any depth below c. Objects are descended into, and an
    ''' exception ends the search with the value reached so far.
    ''' </summary>
    Function JSON_HasArrays(c As Collection) As Boolean
        JSON_HasArrays = False
        Try
            For Each je As Json_element In c
                If je.elvalueC IsNot Nothing Then
                    If je.eltype = "a" Then
                        JSON_HasArrays = True
                        Exit Function
                    Else
                        JSON_HasArrays = JSON_HasArrays(je.elvalueC)
                        If JSON_HasArrays Then
                            JSON_HasArrays = True
                            Exit Function
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    Function unused_JSON_Parse(s As String, parentcoll As Collection) As Collection

    End Function
    ''' <summary>
    ''' Recursive descent over the cleaned text, with spos as a shared 1-based cursor. Each loop
    ''' pass adds one element: an optional name up to ':', then either a nested container parsed by
    ''' a recursive call or a scalar up to the next delimiter. A nested call returns with spos on
    ''' its closing bracket, which the caller steps past. Exceptions are swallowed, leaving c partly
    ''' filled.
    ''' </summary>
    Sub JSON_Parse_new(c As Collection, s As String, ByRef spos As Integer, ts As ToolStripStatusLabel)
        Dim endloop As Boolean
        Try
            abort = False
            Dim pos2 As Integer
            spos = findnb(s, spos, 1, False)
            ' A cursor at or past the last character adds nothing, so the caller gets an empty
            ' collection.
            If spos >= Len(s) Then Exit Sub
            Select Case Mid(s, spos, 1)
                ' An empty object or array returns with spos on its closing bracket, leaving c
                ' empty, and the caller steps past it.
                Case "]", "}"
                    Exit Sub
            End Select

            ' <************ Iterates until the end of the collection in the JSON data ************>
            While Not endloop
                If abort Then
                    Exit While
                End If
                Dim je As Json_element = New Json_element
                ' The element is added before its contents are parsed, so an abort or exception
                ' mid-element still leaves it in c, partly filled.
                c.Add(je)
                Select Case Mid(s, spos, 1)
                    ' A brace at the start of an item is an unnamed object, such as a row inside
                    ' an array, so no name is searched for.
                    Case "{"
                        je.elname = ""
                    Case Else
                        '<=========== Added the ":" character with the proper code below
                        pos2 = findfirstchar(s, ":,]}", spos, True, True)


                        ' With no delimiter left, parsing stops and the element just added stays
                        ' empty.
                        If pos2 = 0 Then Exit Sub
                        Select Case Mid(s, pos2, 1)
                            Case ":"
                                je.elname = dequote(Mid(s, spos, pos2 - spos).Trim)
                                spos = findnb(s, pos2 + 1, 1, False)
                        End Select

                End Select
                Select Case Mid(s, spos, 1)
                    Case "{", "["
                        If Mid(s, spos, 1) = "{" Then
                            je.eltype = "o"
                        Else
                            je.eltype = "a"
                        End If
                        je.elvalueC = New Collection
                        ' Skips the opening bracket. The recursive call leaves spos on the
                        ' matching closing bracket, and the following += 1 moves past it. Example:
                        ' for `[1,2]` the inner call ends on ']' and the caller continues just
                        ' after it.
                        spos += 1
                        JSON_Parse_new(je.elvalueC, s, spos, ts)
                        spos += 1

                        ' Continue so we don't get caught in a trap with the following Exit sub
                        GoTo findnext
                    Case Else
                        '  get the value
                        pos2 = findfirstchar(s, ",]}", spos, True, True)
                        If pos2 > 0 Then
                            je.elvalue = Mid(s, spos, pos2 - spos)
                            spos = pos2
                        Else
                            je.elvalue = Mid(s, spos)
                            spos = Len(s)
                        End If
                        ' Values stay as trimmed text after dequote. Numbers, true, false and null
                        ' remain strings here and are typed later by JSON_Get_Datatypes.
                        je.elvalue = dequote(je.elvalue.Trim)

                        If pos2 = 0 Then
                            Exit Sub
                        End If
                End Select
findnext:
                spos = findnb(s, spos, 1, False)
                ' A comma means another sibling follows. Anything else, normally a closing
                ' bracket, ends this level with spos left on it for the caller.
                If Mid(s, spos, 1) = "," Then
                    spos = findnb(s, spos + 1, 1, False)
                Else
                    endloop = True
                End If
                ' c.Count counts only the siblings at this level, so progress shows for large flat
                ' collections. DoEvents lets UI events run, and any change to abort is seen at the
                ' top of the next pass.
                If c.Count Mod 100 = 0 And ts IsNot Nothing Then
                    ts.Text = "Note: parsing JSON file (" & c.Count & " items parsed so far)"
                    DoEvents()
                End If
            End While
            If abort And ts IsNot Nothing Then ts.Text = "Parsing aborted after " & c.Count & " items"

        Catch ex As Exception

        End Try

    End Sub

    Function unused_JSON_ParseToCollection(s As String, toplevel As Boolean) As Collection

    End Function
    ''' <summary>
    ''' Parses s and hands the items of the largest named array to XML_ShowCollectionInGrid. A
    ''' document with no named array anywhere, such as a bare array of scalars, only sets the status
    ''' message. Errors are shown in a message box rather than returned.
    ''' </summary>
    Friend Sub JSON_ShowInGrid(s As String, ByRef xg As Xceed.Grid.GridControl, ts As ToolStripStatusLabel)
        Try
            ts.Text = "Note: parsing JSON file....."
            DoEvents()
            ' read into collection
            Dim xmldata As Collection
            Dim startpos As Integer = 1
            xmldata = New Collection
            s = clean_text4(s)
            Call JSON_Parse_new(xmldata, s, startpos, ts)

            ' now decide what to display
            Dim colarrays As Collection
            Dim defaultarray As String = ""
            Dim idatacol As Collection = Nothing
            colarrays = JSON_Get_Arrays(xmldata, defaultarray)
            If colarrays.Count > 0 Then
                ts.Text = "Note: writing data to grid....."
                DoEvents()
                ' When every named array is empty, defaultarray is "", so this search matches the
                ' first unnamed array, or returns Nothing if there is none.
                idatacol = JSON_Get_One_Array(xmldata, defaultarray)
                XML_ShowCollectionInGrid(idatacol, xg)
                ts.Text = ""
            Else
                ts.Text = "Cannot find data in your file"
            End If
        Catch ex As Exception
            MsgBox("Error parsing JSON file " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one child node per element under nd and recurses into containers. Each node's key
    ''' equals its label. Returns "" on success or the exception text, and nodes added before a
    ''' failure remain.
    ''' </summary>
    Function JSON_ShowInTree(c As Collection, ByRef nd As TreeNode) As String
        Try
            Dim thisnd As TreeNode
            Dim icounter As Integer = 0
            For Each je As Json_element In c
                Dim nodename As String
                If je.elvalueC Is Nothing Then
                    If je.elname = "" Then
                        ' Unnamed scalars are array items, so only the value is shown.
                        nodename = Json_quote_name(je.elvalue)
                    Else
                        nodename = Json_quote_name(je.elname) & " : " & Json_quote(je.elvalue)
                    End If

                    nd.Nodes.Add(nodename, nodename, "xmlatt", "xmlatt")
                Else
                    nodename = Json_quote_name(je.elname)
                    ' Unnamed containers are labelled with their 0-based index among all siblings,
                    ' scalars included. Example: the third item of an array is labelled "2".
                    If nodename = "" Then nodename = icounter
                    ' Arrays get the "jsons" image key and objects get "jsonc", while scalars use
                    ' "xmlatt".
                    thisnd = nd.Nodes.Add(nodename, nodename, IIf(je.eltype = "a", "jsons", "jsonc"))
                    JSON_ShowInTree(je.elvalueC, thisnd)
                End If
                icounter += 1
            Next

        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function
    Function unused_JSON_ShowInTree_Short(c As Collection, ByRef nd As TreeNode) As String
        Try
            Dim thisnd As TreeNode
            Dim icounter As Integer = 0
            For Each je As Json_element In c
                If je.elvalueC Is Nothing Then

                Else
                    Dim nodename As String
                    Dim nodehasarrays As Boolean = False
                    nodehasarrays = JSON_HasArrays(je.elvalueC)
                    nodename = Json_quote_name(je.elname)

                    If nodename = "" Then nodename = icounter
                    If nodehasarrays = False And je.eltype = "a" Then
                        nodename = nodename & " (" & je.elvalueC.Count & " items)"
                    End If
                    Dim icon As String = IIf(je.eltype = "a", "jsons", "jsonc")
                    thisnd = nd.Nodes.Add(nodename, nodename, icon, icon)
                    If nodehasarrays Then
                        unused_JSON_ShowInTree_Short(je.elvalueC, thisnd)
                    End If
                End If
                icounter += 1
            Next

        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Builds a JSON literal from one cell value. Empty input gives "" regardless of coltype. Type
    ''' "N" is returned unchanged, "Y" is lowercased, and every other type is escaped and quoted. An
    ''' exception returns the input unquoted, because the result was set before any changes.
    ''' </summary>
    Friend Function replace_JSON_chars(instring As String, coltype As String)
        replace_JSON_chars = instring
        Try
            If instring = "" Then
                replace_JSON_chars = Chr(34) & Chr(34)
                Exit Function
            End If
            Select Case coltype
                Case "N"
                    ' don't quote numbers
                    replace_JSON_chars = instring
                    Exit Function
                Case "Y"
                    ' Return boolean values in lower case
                    replace_JSON_chars = instring.ToLower
                    Exit Function
            End Select

            ' Backslashes are doubled first, so the backslashes added by the later escapes are not
            ' doubled again.
            instring = Replace(instring, "\", "\\")
            instring = Replace(instring, "/", Chr(92) & "/")
            instring = Replace(instring, vbCr, "\r")
            instring = Replace(instring, vbLf, "\n")
            instring = Replace(instring, vbTab, "\t")

            instring = Replace(instring, Chr(34), "\" & Chr(34))
            Dim codepage As Short
            For codepage = 0 To 31

                Dim codepagechar As String = Chr(codepage)
                Dim hexchar As String = Right("0000" & Hex(codepage), 4)
                instring = Replace(instring, codepagechar, "\u" & hexchar)
            Next

            replace_JSON_chars = Chr(34) & instring & Chr(34)
        Catch ex As Exception

        End Try
    End Function
    Friend Function unreplace_JSON_chars(instring As String)
        unreplace_JSON_chars = instring
        Try
            ' Only a bare pair of double quotes counts as the empty value.
            If instring = "" & Chr(34) & Chr(34) Then
                unreplace_JSON_chars = ""
                Exit Function
            End If
            ' All escapes are decoded in one pass: \r, \n, \t, \u0000 to \u001F, and the backslash
            ' in front of each of \ / ' < > & and the double quote is removed. The surrounding
            ' quotes of a value are only removed in the empty case above.
            instring = System.Text.RegularExpressions.Regex.Replace(instring, "\\([rnt]|u00[01][0-9A-F]|[\\/'<>&""])", AddressOf unreplace_JSON_match)


            unreplace_JSON_chars = instring
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Group 1 holds the text after the backslash. A 5-character match is "u" plus four hex digits,
    ''' so "u001F" gives code 31. Any other single character is returned as is, which drops the
    ''' backslash.
    ''' </summary>
    Private Function unreplace_JSON_match(m As System.Text.RegularExpressions.Match) As String
        Dim esc As String = m.Groups(1).Value
        Select Case esc
            Case "r"
                Return vbCr
            Case "n"
                Return vbLf
            Case "t"
                Return vbTab
        End Select
        If esc.Length = 5 Then Return ChrW(Convert.ToInt32(esc.Substring(1), 16))
        Return esc
    End Function
    ''' <summary>
    ''' Reformats values whose first 10 characters pass IsDate. A "T" at position 11 switches to
    ''' date-and-time output: every "T" becomes a space and the text from the first "+" on is cut
    ''' off. Values shorter than 10 characters, non-dates and values CDate rejects are returned
    ''' unchanged.
    ''' </summary>
    Friend Function JSON_convert_data(dataval As String) As String
        JSON_convert_data = dataval
        Try
            If Len(dataval) < 10 Then
                Exit Function
            End If
            Dim datestr As String
            Dim datef As String
            datestr = Left(dataval, 10)
            datef = ""
            Dim mydateformat As String = "yyyy-MM-dd"
            If IsDate(datestr) Then
                If Mid(dataval, 11, 1) = "T" Then
                    dataval = Replace(dataval, "T", " ")
                    If InStr(dataval, "+") > 0 Then
                        dataval = Left(dataval, InStr(dataval, "+") - 1)
                    End If
                    mydateformat = "yyyy-MM-dd HH:mm:ss"
                End If
                dataval = CDate(dataval).ToString(mydateformat)

            End If
            JSON_convert_data = dataval
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Infers one type per column from the scalar fields of the top-level object rows, keeping
    ''' columns in first-seen order. Nested containers inside a row are skipped. "c" is final once
    ''' set. "n" and "b" can be replaced by a later value, so 1 then true gives "b", and 1, x, 2
    ''' gives "c".
    ''' </summary>
    Friend Function JSON_Get_Datatypes(xmldata As Collection) As Collection
        JSON_Get_Datatypes = New Collection
        ' Go through xml data to get datatypes for all cols
        Try
            For Each je As Json_element In xmldata
                Dim datarow As Xceed.Grid.DataRow = Nothing
                If je.eltype = "o" AndAlso je.elvalueC IsNot Nothing Then
                    For Each jroweltype As Json_element In je.elvalueC
                        Dim colname As String = jroweltype.elname
                        If jroweltype.elvalueC Is Nothing Then
                            ' find element in collection
                            Dim jcoleltype As twovals = Nothing
                            For Each jcol As twovals In JSON_Get_Datatypes
                                If jcol.s1 = colname Then
                                    jcoleltype = jcol
                                    Exit For
                                End If
                            Next
                            If jcoleltype Is Nothing Then
                                jcoleltype = New twovals(colname, "")
                                JSON_Get_Datatypes.Add(jcoleltype)
                            End If
                            Dim curtype As String = jcoleltype.s2
                            Dim value As String = jroweltype.elvalue
                            ' Empty and null values leave the current type alone, and columns seen
                            ' only with such values end as "c" in the loop below.
                            If value <> "" And value <> "null" And curtype <> "c" Then
                                If IsNumeric(value) Then
                                    jcoleltype.s2 = "n"
                                ElseIf value = "true" Or value = "false" Then
                                    jcoleltype.s2 = "b"
                                Else
                                    jcoleltype.s2 = "c"
                                End If

                            End If
                        End If
                    Next
                End If
            Next
            For Each jcol As twovals In JSON_Get_Datatypes
                If jcol.s2 = "" Then
                    jcol.s2 = "c"
                End If
            Next
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' colno is a 1-based index into json_colinfo, whose entry supplies the column name. The first
    ''' field in the row with that name is returned through JSON_convert_data. A missing field gives
    ''' "". An index below 1 throws inside the Try, and the Finally returns "".
    ''' </summary>
    Friend Function JSON_Get_Value(jsonelement As Collection, colno As Integer, json_colinfo As Collection) As String
        JSON_Get_Value = ""
        Dim jval As String = ""
        Try
            If jsonelement Is Nothing Then
                JSON_Get_Value = ""
                Exit Function
            End If
            If colno > json_colinfo.Count Then
                JSON_Get_Value = ""
                Exit Function
            End If
            Dim colname As String = CType(json_colinfo.Item(colno), twovals).s1
            For Each jval_el As Json_element In jsonelement
                If jval_el.elname = colname Then
                    jval = jval_el.elvalue
                    Exit For
                End If
            Next
            jval = JSON_convert_data(jval)

        Catch ex As Exception

        Finally
            ' Runs on every exit, including the early Exit Function paths, so the result is always
            ' the value of jval.
            JSON_Get_Value = jval
        End Try
    End Function
    Function unused_XML_Get_Arrays(InNode As Xml.XmlNode, ByRef default_array As String) As Collection

    End Function
    ''' <summary>
    ''' Returns the first node that has children and whose name matches, testing InNode itself
    ''' before a depth-first search of its descendants. Childless nodes never match. It returns
    ''' Nothing when nothing matches or an error is reported.
    ''' </summary>
    Function XML_Get_One_Array(InNode As Xml.XmlNode, arrayname As String) As Xml.XmlNode
        XML_Get_One_Array = Nothing
        Try
            ' only want nodes with children
            If InNode.ChildNodes.Count > 0 Then
                If InNode.Name = arrayname Then
                    Return InNode
                Else
                    For Each cnode As Xml.XmlNode In InNode.ChildNodes
                        If cnode.ChildNodes.Count > 0 Then
                            If cnode.Name = arrayname Then
                                Return cnode
                            Else
                                Dim sn As Xml.XmlNode = XML_Get_One_Array(cnode, arrayname)
                                If sn IsNot Nothing Then
                                    Return sn
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            err_msg_simple("XML_Get_One_Array", ex, "")
        End Try
    End Function


    ''' <summary>
    ''' Converts an XML node into Json_element form. When je is Nothing, a new root element is
    ''' created and added to c. Otherwise the caller's element is filled. Attributes and child
    ''' elements become entries in elvalueC. Example: in rows/row/id with text, id becomes a scalar,
    ''' row stays "o", and rows becomes "a".
    ''' </summary>
    Friend Sub Convert_XML_to_JSON(c As Collection, inNode As Xml.XmlNode, ByRef je As Json_element)
        Try
            Dim nattr As Integer
            If inNode.Attributes IsNot Nothing Then
                nattr = inNode.Attributes.Count

            End If
            ' A node with neither attributes nor children adds nothing. An element the parent
            ' already created for it keeps type "o" and no children.
            If nattr = 0 And inNode.ChildNodes.Count = 0 Then
                Exit Sub
            End If
            ' Make this a JSON collection
            If je Is Nothing Then
                je = New Json_element
                je.elname = inNode.Name
                je.eltype = "o"
                c.Add(je)
            End If

            If inNode.Attributes IsNot Nothing Then
                For Each a As Xml.XmlAttribute In inNode.Attributes
                    ' The attribute name is compared as written, so only the exact name "i:nil"
                    ' with value "true" marks the element as empty.
                    If a.Name = "i:nil" And a.Value = "true" Then
                        je.elvalue = ""
                        je.eltype = ""
                    Else
                        If je.elvalueC Is Nothing Then
                            je.elvalueC = New Collection
                        End If
                        Dim jsub As New Json_element
                        jsub.elname = a.Name
                        jsub.elvalue = a.Value
                        je.elvalueC.Add(jsub)
                    End If
                Next
            End If
            For Each cnode As Xml.XmlNode In inNode.ChildNodes
                ' Text or CDATA sets the value and clears the type, making the element a leaf even if
                ' attributes were added as children. When there are several text nodes, the last
                ' one wins.
                If cnode.NodeType = Xml.XmlNodeType.Text Or cnode.NodeType = Xml.XmlNodeType.CDATA Then
                    je.elvalue = cnode.Value
                    je.eltype = ""
                ElseIf cnode.NodeType = Xml.XmlNodeType.Element Then
                    ' collection if have 1> child nodes
                    If je.elvalueC Is Nothing Then
                        je.elvalueC = New Collection
                    End If
                    Dim iuplevel As New Json_element
                    je.elvalueC.Add(iuplevel)
                    iuplevel.elname = cnode.Name
                    iuplevel.eltype = "o"
                    Convert_XML_to_JSON(je.elvalueC, cnode, iuplevel)
                End If
            Next

            ' set array element if any children arrays
            If je.elvalueC IsNot Nothing Then
                ' Any child with a non-empty type turns this element into "a". Records whose
                ' children are all leaves stay "o", and their containers become arrays that
                ' JSON_Get_Arrays can find.
                For Each iinlevel As Json_element In je.elvalueC
                    If iinlevel.eltype <> "" Then
                        je.eltype = "a" ' child element is array
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns a collection holding the converted root element. Failures are reported through
    ''' errmsg and leave the collection empty. elap is set only when conversion completes.
    ''' </summary>
    Friend Function XML_ReadFile(xmlfilename As String, ByRef elap As String, ByRef errmsg As String) As Collection
        XML_ReadFile = New Collection
        Dim xml As String = ""
        Dim t As aqttimer
        errmsg = ""
        Try
            Dim idelim As Integer
            t = New aqttimer(1)
            xml = read_file(xmlfilename, 0, False, True, False, True, True, errmsg)
            If errmsg <> "" Then Exit Function
            If xml = "" Then
                errmsg = "XML file is not found or is empty"
                Exit Function
            End If
            ' Anything before the first "<" is dropped before parsing.
            idelim = InStr(xml, "<")
            If idelim > 0 Then
                xml = Mid(xml, idelim)
            End If
            Dim xmlnode As Xml.XmlNode
            xmlnode = XML_GetNode(xml, errmsg)
            If errmsg <> "" Or xmlnode Is Nothing Then Exit Function
            Convert_XML_to_JSON(XML_ReadFile, xmlnode, Nothing)
            elap = t.GetElapsedSecsF
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' True for Nothing or for an element named "metadata" in any letter case, and False otherwise.
    ''' </summary>
    Friend Function XML_Ignore_element(je As Json_element) As Boolean
        XML_Ignore_element = False
        Try
            If je Is Nothing Then
                XML_Ignore_element = True
                Exit Function
            End If
            If je.elname.ToLower = "metadata" Then
                XML_Ignore_element = True
                Exit Function
            End If
        Catch ex As Exception

        End Try
    End Function

End Module
