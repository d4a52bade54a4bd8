' Formats SQL identifiers, column types and parameter directions as text, sets Oracle session date
' formats, and splits a statement into its union parts. format_col_name decides whether a name
' needs the database's quote characters, and uses double quotes when no database is given.
' splitsql_union strips comments and line breaks, then cuts the text at each union verb of the
' database group. It recurses into parts wrapped in parentheses and passes each plain part to
' qball.AddQB, along with the verb that joined it and its bracket counts.
Imports System.Math
Imports Syncfusion.Edit.Windows
Partial Module Module1
    ''' <summary>
    ''' Returns cname unchanged unless a test jumps to need_quotes. The tests run in order: already
    ''' quoted, leading digit, blank quote character (returns unquoted), quote option, space, '@',
    ''' invalid_chars. Then, only with a database: '#' unless aqt_type is "E", case mismatch,
    ''' keywords, keywords2 and unicode. Example: with casenames 1, "Amount" differs from UCase
    ''' "AMOUNT", so the result is the name wrapped in the database's quotes.
    ''' </summary>
    Public Function format_col_name(ByRef db As AQTDatabase, ByRef cname As String, Optional ByRef dontworryaboutcase As Boolean = False, Optional ByRef always_use_quotes As Boolean = False) As String
        Dim leftquote As String, leftthing As String, rightthing As String, rightquote As String, ch As Short
        Dim keywd As String
        format_col_name = cname
        If cname = "" Then Exit Function
        If db Is Nothing Or always_use_quotes = True Then
            leftquote = """" : rightquote = """"
        Else
            leftquote = db.dbms_char_left
            rightquote = db.dbms_char_right
        End If

        leftthing = Left(cname, 1)
        rightthing = Right(cname, 1)
        ' A name that already starts and ends with a quote is returned as is, so it is never
        ' wrapped twice.
        If (leftthing = """" Or leftthing = leftquote) And (rightthing = """" Or rightthing = rightquote) Then Exit Function
        If IsNumeric(leftthing) Then GoTo need_quotes 'this one needs quotes
        If leftquote = " " Then Exit Function 'some access style table?
        If opt.quotenames.value(db) Then GoTo need_quotes 'this is the default case if you always want to quote
        If InStr(cname, " ") > 0 Then GoTo need_quotes 'spaces are bad no matter what
        If leftthing = "@" Then GoTo need_quotes
        For ch = 1 To Len(invalid_chars)
            If InStr(cname, Mid(invalid_chars, ch, 1)) > 0 Then GoTo need_quotes
        Next ch

        ' Every test below reads the database's settings, so without one the name stays unquoted
        ' from here on.
        If db Is Nothing Then Exit Function 'can't check on reserved words

        If InStr(cname, "#") > 0 And db.aqt_type <> "E" Then GoTo need_quotes 'special # if it is in a table spec
        If Not dontworryaboutcase Then
            If db.casenames = 1 And UCase(cname) <> cname Then GoTo need_quotes
            If db.casenames = 2 And LCase(cname) <> cname Then GoTo need_quotes
        End If
        For Each keywd In db.db_group.keywords
            If StrComp(cname, keywd, vbTextCompare) = 0 Then GoTo need_quotes
        Next keywd
        ' keywords2 is searched for the name with a comma on each side, so only a whole
        ' comma-delimited entry matches, not part of a longer word.
        If InStr(db.db_group.keywords2, "," & cname & ",", vbTextCompare) > 0 Then GoTo need_quotes
        If opt.unicode_cols.value Then
            If is_unicode(cname, 100) Then GoTo need_quotes
        End If
        Exit Function

need_quotes:
        'column name starts with a number, the we will add the quotes using the standard syntax.  
        'this also includes column names with a '#' in it.
        If leftquote = " " Then
            format_col_name = """" & cname & """"
        Else
            format_col_name = leftquote & cname & rightquote
        End If
    End Function
    ''' <summary>
    ''' Only for Oracle (aqt_type "O") are timestamp and interval columns wrapped in TO_CHAR. Any
    ''' other type or database returns colname unchanged.
    ''' </summary>
    Public Function format_col_name_add_function(db As AQTDatabase, colname As String, coltype As String) As String
        Dim ans, tempcoltype As String
        tempcoltype = UCase(Left(coltype, 6))
        ans = colname
        Select Case db.aqt_type
            Case "O"
                Select Case Left(tempcoltype, 6)
                    Case "TIMEST"
                        Dim dateformat As String
                        dateformat = db.dformat & " " & db.tformat
                        ' The order of these replacements matters. For example, "dd/MM/yyyy
                        ' hh:nn:ss" becomes "dd/mm/yyyy hh24:mi:ss.ff". If MM were turned to mm
                        ' before the case-sensitive mm-to-mi step, months would become minutes.
                        dateformat = Replace(dateformat, "mmm", "mon", 1, -1, vbTextCompare)
                        dateformat = Replace(dateformat, "nn", "mi")
                        dateformat = Replace(dateformat, "mm", "mi")
                        dateformat = Replace(dateformat, "MM", "mm")
                        dateformat = Replace(dateformat, "hh", "hh24", 1, -1, vbTextCompare)
                        dateformat = dateformat & ".ff"
                        ' Single quotes in the format are doubled so it can sit inside the SQL
                        ' string literal.
                        ans = "TO_CHAR(" & colname & ",'" & Replace(dateformat, "'", "''") & "')"
                    Case "INTERV"
                        ans = "TO_CHAR(" & colname & ")"
                    Case Else
                End Select
            Case Else
        End Select
        Return ans
    End Function
    ''' <summary>
    ''' Upper-cases the type and adds length and scale. Integer, date, float and similar types are
    ''' returned bare, and TEXT/NTEXT are bare only when clen is 0. DEC/NUM/CUR get (clen) or
    ''' (clen,cdeci), or nothing when clen is 0. All other types need a length: "varchar" with 20
    ''' gives "VARCHAR(20)", and clen -1 gives "(max)".
    ''' </summary>
    Public Function format_col_type(coltype As String, ByRef clen As Integer, ByRef cdeci As Short) As String
        Dim leftt As String
        Dim pos As Short
        format_col_type = ""
        If coltype = "" Then Exit Function
        coltype = UCase(coltype)
        leftt = Left(coltype, 4)
        If (Left(coltype, 3) = "INT") Or (Left(coltype, 6) = "SMALLI") Or (Left(coltype, 4) = "BIGI") Or (Left(coltype, 6) = "TINYIN") Or (leftt = AQT_DATE) Or (leftt = AQT_TIME) Or (leftt = "LONG") Or (leftt = "DOUB") Or (leftt = "IMAG") Or ((leftt = "TEXT" Or leftt = "NTEX") And clen = 0) Or (leftt = "BIT") Or leftt = "MONE" Or (leftt = "BOOL") Or (leftt = "FLOA") Then
            'simple, no lengths or decimals
            format_col_type = coltype
        ElseIf (Left(coltype, 3) = "DEC") Or (Left(coltype, 3) = "NUM") Or (Left(coltype, 3) = "CUR") Then
            '||| treatment of "NUMBER" (without any length-precision specification) is left-ovef from Oracle, it is meaningless for other DBMSes, IMHO!
            If clen = 0 Then
                format_col_type = coltype
            Else
                If cdeci = 0 Then
                    format_col_type = coltype & "(" & clen & ")"
                Else
                    format_col_type = coltype & "(" & clen & "," & cdeci & ")"
                End If
            End If
        Else 'should have lengths
            pos = InStr(coltype, "(")
            If pos = 0 Then
                Dim returnlen As String
                If clen = -1 Then
                    returnlen = "max"
                Else
                    returnlen = CStr(clen)
                End If
                format_col_type = coltype & "(" & returnlen & ")"
            Else
                ' A type that already has "(" gets clen inserted right after it, so "CHAR()" with
                ' 10 gives "CHAR(10)".
                format_col_type = Left(coltype, pos) & clen & Mid(coltype, pos + 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps direction codes 0 to 5 to names. Any other code is shown with its number, so 7 gives "?
    ''' (7)".
    ''' </summary>
    Public Function format_parm_type(ByRef ptype As Short) As String
        Select Case ptype
            Case 0 : Return "UNKNOWN"
            Case 1 : Return AQT_IN
            Case 2 : Return "INOUT"
            Case 3 : Return "RESULT"
            Case 4 : Return "OUT"
            Case 5 : Return "RC"
            Case Else : Return "? (" & ptype & ")"
        End Select
    End Function
    ''' <summary>
    ''' Stores the date format on db and its dbobj, then runs ALTER SESSION with the format
    ''' converted to Oracle tokens. Failure of the date format statement is reported through
    ''' err_msg.
    ''' </summary>
    Public Sub set_oracle_nls(ByRef date_format As String, ByRef db As AQTDatabase)
        Dim sql As String, dateformat As String, badd As String, mess_header As String
        db.dformat = date_format
        If db.dbobj IsNot Nothing Then db.dbobj.format_dateformat = date_format
        ' mmm is replaced before MM so a month-name token is not caught by the month-number
        ' change.
        dateformat = Replace(date_format, "mmm", "mon", 1, -1, vbTextCompare)
        dateformat = Replace(dateformat, "MM", "mm")
        sql = "alter session set nls_date_format = '" & Replace(dateformat, "'", "''") & "'"
        badd = SQLExecD(db, sql, False, "", True, True, Nothing, 0, Nothing)
        If badd <> "" Then
            mess_header = "Warning: cannot set Oracle NLS_DATE_FORMAT to " & dateformat
            'if you get this warning, go to sqlplus and do "select SysDate from dual" and you will probably find out 
            'what the bug is, and usually the answer is that nls_date_format is acting weird.
            err_msg(mess_header)
        End If
        ' The timestamp format is always set to this fixed pattern, whatever date_format is.
        dateformat = "yyyy-mm-dd hh24:mi:ss.ff"
        sql = "alter session set nls_timestamp_format = '" & dateformat & "'"
        badd = SQLExecD(db, sql, False, "", True, True, Nothing, 0, Nothing)
    End Sub
    Public Sub set_informix_dateformat(ByRef date_format As String, ByRef db As AQTDatabase)
    End Sub

    ''' <summary>
    ''' Works through the text one union part per pass, recursing for parenthesised parts. The
    ''' in_lbrak and in_rbrak values carry the bracket depth down, so nested groups add up their
    ''' counts.
    ''' </summary>
    Public Sub splitsql_union(sql As String, db As AQTDatabase, qball As aqtQBall, Qopt As QOptions, Optional in_unionclause As String = "", Optional is_sublevel As Boolean = False, Optional in_lbrak As Short = 0, Optional in_rbrak As Short = 0)
        Dim strr As String, pos As Integer, str2 As String, i As Short, unionclause As String, orig_str0 As String, current_union As String
        Dim lbrak As Short, rbrak As Short
        Dim hits_mult_msg As Collection = Nothing
        Dim start_cmd As String
        Try
            strr = modstring.remove_comments(sql, True)
            start_cmd = modstring.get_start_commands(sql, hits_mult_msg)
            ' When start commands or any hits are found, the text is stripped again with the
            ' second argument False.
            If start_cmd <> "" Or hits_mult_msg.Count > 0 Then
                strr = modstring.remove_comments(sql, False)
            End If
            ' Line breaks and tabs become spaces so a union verb on its own line is still found.
            strr = Replace(strr, vbCr, " ")
            strr = Replace(strr, vbTab, " ")
            strr = Trim(Replace(strr, vbLf, " "))
            pos = 1
            current_union = in_unionclause
            ' The first part at the top level is recorded as joined by "union".
            If current_union = "" Then current_union = "union"
            Dim unionverbs As Collection
            If db Is Nothing Then
                unionverbs = New Collection
                unionverbs.Add("union")
            Else : unionverbs = db.db_group.unionverbs
            End If
            Do Until pos = 0
                i = i + 1
                orig_str0 = ""
                ' orig_str0 receives the verb text that matched, which becomes the join verb of
                ' the next part.
                pos = modstring.findstring_mult(strr, unionverbs, orig_str0)
                If pos > 0 Then
                    str2 = Left(strr, pos - 1).Trim
                    unionclause = Mid(strr, pos).Trim
                Else
                    str2 = strr
                    unionclause = ""
                End If
                If unionclause <> "" Then
                    ' Skips past the verb and, if "all " follows, folds it into the verb. For
                    ' example, "select a from t union all select b from u" gives the part "select
                    ' a from t", the verb "union all" and the remainder "select b from u".
                    unionclause = Mid(unionclause, Len(orig_str0) + 1).Trim
                    If unionclause.StartsWith("all ", StringComparison.CurrentCultureIgnoreCase) Then
                        orig_str0 = orig_str0 & " all"
                        unionclause = Mid(unionclause, 5).Trim
                    End If
                End If


                lbrak = 0 : rbrak = 0
                ' Inside a parenthesised group, the first part takes one extra opening bracket and
                ' the last part takes one extra closing bracket.
                If is_sublevel Then
                    If i = 1 Then lbrak = in_lbrak + 1
                    If unionclause = "" Then rbrak = in_rbrak + 1
                End If
                ' A part both starting and ending with a parenthesis is unwrapped and split again
                ' as a sublevel.
                If str2.StartsWith("(") And str2.EndsWith(")") Then
                    str2 = Mid(str2, 2, Len(str2) - 2)
                    splitsql_union(str2, db, qball, Qopt, current_union, True, lbrak, rbrak)
                Else
                    qball.AddQB(db, str2, Qopt, current_union, lbrak, rbrak, start_cmd, hits_mult_msg)
                    ' The start commands go only with the first part added at this level.
                    start_cmd = ""
                End If
                current_union = orig_str0
                ' The loop ends after the pass where no verb is found, since the remainder is then
                ' empty.
                strr = unionclause
            Loop
        Catch ex As Exception
            ' Any error is reported as a message, and parts already added to qball stay there.
            err_msg("Error splitting SQL into union parts: " & ex.Message)
        End Try
    End Sub
End Module
