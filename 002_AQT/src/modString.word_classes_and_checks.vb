' Gathers small helpers: holder classes used as stacks of words with positions, string pairs or
' triples, and numbered SQL lines, plus independent checks and conversions. The helpers classify
' SQL text, scan and clear change flags on parameter collections, find tree nodes by path, split
' column lists, and parse or adjust dates and connection strings. No state is shared between them.
' Most functions swallow exceptions and return a default (False, Nothing, 0 or the input) instead
' of raising.
Partial Module ModString

    'this enables a collection (stack) of words in text and their starting position
    Public Class textwords
        Public text As String
        Public startpos As Integer
        ''' <summary>
        ''' Returning only the text lets a list of these show the words alone.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    'this enables us to use List(of twovals) as a stack of 2 values
    Public Class twovals
        Public s1, s2 As String
        Public Sub New(ByVal value1 As String, ByVal value2 As String)
            s1 = value1
            s2 = value2
        End Sub
        ''' <summary>
        ''' Only s1 is returned, so a displayed list of pairs shows just the first value.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return s1
        End Function
    End Class

    'this enables us to use List(of threevals) as a stack of 3 values
    Public Class threevals
        Public s1, s2, s3 As String
        Public Sub New(ByVal value1 As String, ByVal value2 As String, ByVal value3 As String)
            s1 = value1
            s2 = value2
            s3 = value3
        End Sub
    End Class

    'this enables us to represent lines in a file with their sequence numbers
    Public Class file_sql_line
        Public smtmno As Integer
        Public sql As String
        Public lineno As Integer
        ''' <summary>
        ''' Returns only the statement text, so the statement and line numbers stay hidden when the
        ''' object is displayed.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return sql
        End Function
    End Class

    Friend Function IsSelectStmt(ByVal sql As String) As Boolean
        Try
            'empty sql is false
            If sql Is Nothing Or sql = "" Then Return False

            ' The prefix test runs on the text dequote returns, not on the raw input.
            sql = ModString.dequote(sql)

            ' Case-insensitive prefix match. "show " needs its trailing space, but "with" and
            ' "values" do not, so any text starting with those letters also counts as a query.
            If sql.StartsWith("select", StringComparison.OrdinalIgnoreCase) _
            Or sql.StartsWith("show ", StringComparison.OrdinalIgnoreCase) _
            Or sql.StartsWith("with", StringComparison.OrdinalIgnoreCase) _
            Or sql.StartsWith("values", StringComparison.OrdinalIgnoreCase) Then Return True

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function ParmsChanged(ByVal inparms As Collection) As Boolean
        ' The result stays False when the collection is empty or when the loop throws, for example
        ' on an item that is not an aqtparm.
        ParmsChanged = False
        Try

            For Each p As aqtparm In inparms
                If p.HasChanged = True Then
                    Return True
                End If
            Next

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Clears every flag so ParmsChanged returns False until a parameter changes again. An
    ''' exception stops the loop, leaving the remaining flags set.
    ''' </summary>
    Friend Sub ResetParmsChanged(ByVal inparms As Collection)
        Try
            For Each p As aqtparm In inparms
                p.HasChanged = False
            Next

        Catch ex As Exception
        End Try

    End Sub

    Public Function StartsWith(ByVal s As String, ByVal startstring As String) As Boolean

        ' Nothing or empty input gives False. Otherwise the test is a case-insensitive prefix
        ' check.
        If s Is Nothing Or s = "" Then Return False
        Return s.StartsWith(startstring, StringComparison.OrdinalIgnoreCase)

    End Function

    ''' <summary>
    ''' Scans every node from get_all_nodes and returns the first whose FullPath equals fullpath,
    ''' optionally selecting it. Returns Nothing when there is no match.
    ''' </summary>
    Friend Function Get_Node_From_Path(ByVal tv As TreeView, ByVal fullpath As String, ByVal setselected As Boolean, ByVal ignorefirstlevel As Boolean) As TreeNode
        Get_Node_From_Path = Nothing
        ' When the first level is ignored, both the target and each node path go through
        ' text_after_first with the tree's own separator, so they are compared in the same form.
        If ignorefirstlevel = True Then
            fullpath = text_after_first(fullpath, tv.PathSeparator)
        End If
        Try
            For Each n As TreeNode In get_all_nodes(tv)
                Dim n_fullpath As String = n.FullPath
                If ignorefirstlevel = True Then
                    n_fullpath = text_after_first(n_fullpath, tv.PathSeparator)
                End If
                If n_fullpath = fullpath Then
                    If setselected Then
                        tv.SelectedNode = n
                    End If
                    Return n
                End If
            Next

        Catch ex As Exception
        End Try

    End Function

    Friend Function splitup_collist(ByVal collist As String, ByVal db As AQTDatabase) As Collection
        splitup_collist = New Collection
        Try
            Dim is_sqlserver As Boolean = False
            Dim left_delim As String = ""
            If Not (db Is Nothing) Then
                is_sqlserver = db.dbms_char_left = "["
                ' Only a backtick is handed to the splitter as the left delimiter; for other DBMS
                ' delimiters an empty string is passed.
                If db.dbms_char_left = "`" Then left_delim = db.dbms_char_left
            End If

            Dim allcollist As Collection = Module1.splitup_line_coll(collist, ",", True, True, False, left_delim, True, False, False, False, False, False, False, False)

            For Each col As String In allcollist
                Dim dequoted As Boolean = False
                ' remove_delim is applied to each piece. Its dequoted result is not used. If an
                ' exception occurs, the caller gets the columns added so far.
                col = ModString.remove_delim(db, col, dequoted)
                splitup_collist.Add(col)
            Next
        Catch ex As Exception
        End Try
    End Function

    Friend Function StringLength(ByVal ctrl As Control) As Integer

        Try
            ' Gives the pixel width of the control's text in its current font, or 0 on any
            ' failure.
            StringLength = TextRenderer.MeasureText(ctrl.Text, ctrl.Font).Width

        Catch ex As Exception
            Return 0
        End Try

    End Function

    Friend Function DateEndOfDay(ByVal d As Date) As Date

        ' Seconds, then minutes, then hours are moved to their maximum. Each step lands exactly on
        ' 59 or 23, so nothing carries into the next field. Example: 14:05:30 gains 29 s, then 54
        ' min, then 9 h, giving 23:59:59 on the same day. Milliseconds are left unchanged.
        d = d.AddSeconds(59 - d.Second)
        d = d.AddMinutes(59 - d.Minute)
        d = d.AddHours(23 - d.Hour)
        Return d

    End Function

    Friend Function IsExcelFile(filetype As String) As Boolean
        Try
            If filetype Is Nothing Then Return False
            ' Any type beginning with "xls", such as "xlsx", counts as Excel.
            Return filetype.StartsWith("xls", StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try

    End Function

    Friend Function ReplaceDateTime(instring As String) As String
        Try
            ' The tag "<date>" needs its closing bracket, so it does not touch "<datetime>", which
            ' is handled on its own below.
            Dim newstring As String = Replace(instring, "<date>", Now.ToString("yyyyMMdd"))
            newstring = Replace(newstring, "<time>", Now.ToString("HHmmss"))
            newstring = Replace(newstring, "<datetime>", Now.ToString("yyyyMMddHHmmss"))
            Return newstring
        Catch ex As Exception
            Return instring
        End Try
    End Function


    Friend Function Replace_Pwd(ByVal conn As String, ByVal searchfor As String) As String
        'any string part starting with the string we are searchinfor will have the password in the text after.
        'the string will be encoded, so fix that.
        'This only apply to the AQT connection for now, maybe it needs to expand to all sources access by AQT, not a priority at the present time.
        Replace_Pwd = conn
        Try
            ' If searchfor does not occur (case-insensitive), the string is returned unchanged.
            If InStr(conn, searchfor, CompareMethod.Text) = 0 Then
                Return conn
            End If
            Dim new_connstring As String = ""
            Dim in_elements() As String = Split(conn, ";")
            Dim out_elements As String = ""
            For Each el As String In in_elements
                ' Elements with the prefix are rebuilt with a decoded value. Other non-empty
                ' elements are copied as they are, and each kept element ends in ";".
                If el.StartsWith(searchfor, StringComparison.OrdinalIgnoreCase) Then
                    'this one is the encoded password
                    Dim pos As Integer = InStr(el, "=")
                    If pos > 0 Then
                        Dim s1 As Object = Mid(el, pos + 1)
                        ' Mid(el, 2, pos - 1) starts at the second character. For el = "xPwd=abc",
                        ' pos is 5 and the kept key is "Pwd=", followed by do_dec("abc"). Prefixed
                        ' elements with no "=" are dropped.
                        new_connstring = new_connstring & Mid(el, 2, pos - 1) & do_dec(CType(s1, String)) & ";"
                    End If
                Else
                    If el <> "" Then
                        new_connstring = new_connstring & el & ";"
                    End If
                End If
            Next
            Return new_connstring
        Catch ex As Exception
        End Try
    End Function

    Friend Function ToDate(ByVal instring As String, ByVal datespec As String, ByRef errmsg As String) As Date
        Try
            errmsg = ""
            ' Because the spec is lowercased, the "MM" search below never matches and the "mm"
            ' fallback finds the month.
            datespec = datespec.ToLower

            'find the year
            Dim pos As Integer = InStr(datespec, "yyyy")
            Dim found As String
            Dim y As Integer
            If pos > 0 Then
                found = Mid(instring, pos, 4)
                If IsNumeric(found) Then
                    y = CType(found, Integer)
                Else
                    errmsg = "Invalid year: " & found
                    ' A non-numeric part sets errmsg and returns Nothing, which is the Date
                    ' minimum value.
                    Return Nothing
                End If
            End If

            Dim m As Integer
            pos = InStr(datespec, "MM")
            If pos = 0 Then pos = InStr(datespec, "mm")
            If pos > 0 Then
                found = Mid(instring, pos, 2)
                If IsNumeric(found) Then
                    m = CType(found, Integer)
                Else
                    errmsg = "Invalid month: " & found
                    Return Nothing
                End If
            End If

            Dim day As Integer
            pos = InStr(datespec, "dd")
            If pos > 0 Then
                found = Mid(instring, pos, 2)
                If IsNumeric(found) Then
                    day = CType(found, Integer)
                Else
                    errmsg = "Invalid day: " & found
                    Return Nothing
                End If
            End If

            ' A part missing from the spec stays 0, and DateSerial rolls zeros over. A month of 0,
            ' for example, gives December of the year before.
            Return DateSerial(y, m, day)
        Catch ex As Exception
            errmsg = ex.Message
            Return Nothing
        End Try

    End Function

    Friend Function IsRefCursor(ByVal parmtype As String) As Boolean
        ' Culture-aware, case-insensitive check for the prefix "ref".
        Return parmtype.StartsWith("ref", StringComparison.CurrentCultureIgnoreCase)
    End Function


End Module
