Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports Microsoft.Win32.TaskScheduler


Partial Module Module1

    ''' <summary>
    ''' Splits a table reference into its parts. Each extra dot shifts the earlier parts one place
    ''' left, so "srv.db.own.tab t" gives servername "srv", dname "db", creator "own", Tname "tab"
    ''' and correl "t". A leading select or with is kept whole as an expression.
    ''' </summary>
    Public Sub sql_interpet_table_name(ByRef db As AQTDatabase, ByRef tabstring As String, ByRef servername As String, ByRef dname As String, ByRef correl As String, ByRef creator As String, ByRef Tname As String, ByRef quoted As Boolean, ByRef fullname As String, ByRef quotedname As String)
        Dim f As Boolean, g As Boolean, pf As String, sf As String, p As Integer

        ' correl and Tname are not cleared here. Each branch below assigns them.
        servername = ""
        dname = ""
        creator = ""
        quoted = False
        'db may be null here
        If db Is Nothing Then
            ' With no database, a double quote serves as both the left and the right delimiter.
            pf = """"
            sf = """"
        Else
            pf = db.dbms_char_left
            sf = db.dbms_char_right
        End If
        If Not db Is Nothing Then
            ' For "I" databases, text before the first colon is the database name, so "d1:own.tab"
            ' gives dname "d1".
            If db.aqt_type = "I" Then
                p = findstring(tabstring, 1, outlen, ":", False, "", False, "", False, False, False, False, True)
                If p > 0 Then
                    dname = Left(tabstring, p - 1)
                    tabstring = Mid(tabstring, p + 1)
                End If
            End If
        End If

        tabstring = Trim(tabstring)
        ' For a parenthesised source, the text after the last ")" is the alias, with a leading "as
        ' " dropped. "(select 1) as x" gives correl "x" and tabstring "select 1".
        If Left(tabstring, 1) = "(" Then
            p = InStrRev(tabstring, ")")
            If p > 0 Then
                correl = Trim(Mid(tabstring, p + 1))
                If StrComp(Left(correl, 3), "as ", CompareMethod.Text) = 0 Then
                    correl = Trim(Mid(correl, 4))
                End If
                tabstring = Mid(tabstring, 2, p - 2)
            Else
                ' With no closing parenthesis, only the leading "(" is dropped.
                tabstring = Mid(tabstring, 2, Len(tabstring) - 1)
            End If
            tabstring = Trim(tabstring)
        End If

        tabstring = remove_enclosing_brackets(tabstring)

        'copy expression directly
        If tabstring.ToLower.StartsWith(AQT_SELECT) Or _
        tabstring.ToLower.StartsWith(AQT_WITH) Then
            'expression
            Tname = "(expression)"
            fullname = Tname
            ' Line breaks are removed so the expression fits on one line inside the outer
            ' parentheses.
            quotedname = "(" & Replace(tabstring, vbNewLine, "") & ")"
            correl = unformat_col_name(db, Trim(correl))
        Else
            ' The first part before the dot starts as the owner. The following splits move it to
            ' dname and then to servername.
            p = findstring(tabstring, 1, outlen, ".", False, "", False, "", True, False, False, False, True)
            If p > 0 Then
                creator = Left(tabstring, p - 1).Trim()
                tabstring = Mid(tabstring, p + 1).Trim()
                p = instr_name(db, tabstring)
                If p > 0 Then
                    dname = creator
                    creator = Left(tabstring, p - 1)
                    tabstring = Mid(tabstring, p + 1)
                    p = instr_name(db, tabstring)
                    If p > 0 Then
                        servername = dname
                        dname = creator
                        creator = Left(tabstring, p - 1)
                        tabstring = Mid(tabstring, p + 1)
                    End If
                End If
            End If
            ' UCase keeps the length, so positions found in the upper-case copy are valid in
            ' tabstring. p + 4 skips the four characters of " AS ".
            p = findstring(UCase(tabstring), 1, outlen, " AS ", False, "", False, "", False, False, False, False, True)
            If p > 0 Then
                Tname = Trim(Left(tabstring, p - 1))
                correl = Trim(Mid(tabstring, p + 4))
            Else
                tabstring = Trim(tabstring)
                ' Without AS, the name ends at the delimiter that matches how it starts: the
                ' database's right delimiter, a closing double quote, or else the first space.
                Select Case Left(tabstring, 1)
                    Case pf
                        sf = sf
                    Case """"
                        sf = """"
                    Case Else
                        sf = " "
                End Select
                ' The search starts at position 2 so an opening delimiter cannot match itself.
                p = findstring(tabstring, 2, outlen, sf, False, "", False, "", False, False, False, False, True)
                If p > 0 Then
                    ' A space terminator is excluded from the name. A closing delimiter is kept,
                    ' so with "[" and "]" the text "[my tab] t" gives Tname "[my tab]".
                    If sf = " " Then
                        Tname = Left(tabstring, p - 1)
                    Else
                        Tname = Left(tabstring, p)
                    End If
                    correl = Mid(tabstring, p + 1)
                Else
                    Tname = tabstring
                End If
            End If

            ' Whether the parts were quoted must be read before unformat_col_name strips the
            ' delimiters. Quoted owners and names are exempt from the case folding below.
            f = (Left(creator, 1) = pf Or Left(creator, 1) = """")
            creator = unformat_col_name(db, Trim(creator))
            Tname = Trim(Tname)
            g = (Left(Tname, 1) = pf Or Left(Tname, 1) = """")
            Tname = unformat_col_name(db, Trim(Tname))
            dname = Trim(dname)

            If Not db Is Nothing Then
                Select Case db.casenames
                    '1 = uppercase, 2=lowercase, 3=as is
                    Case 1
                        If Not f Then creator = AQTUcase(creator, True)
                        If Not g Then Tname = AQTUcase(Tname, True)
                        ' dname is folded even when the owner or name was quoted.
                        If Len(dname) > 0 Then dname = AQTUcase(dname, True)
                    Case 2
                        If Not f Then creator = AQTLcase(creator, True)
                        If Not g Then Tname = AQTLcase(Tname, True)
                        If Len(dname) > 0 Then dname = AQTLcase(dname, True)
                End Select
            End If
            correl = unformat_col_name(db, Trim(correl))
            quoted = f Or g
            If Not db Is Nothing Then
                ' On a database with no owner concept, a two-part name is database.table.
                ' "sales.orders" gives dname "sales" and an empty creator.
                If db.dbms_owner = "" And creator <> "" Then
                    dname = creator
                    creator = ""
                End If
            End If
            ' fullname never adds delimiters. quotedname adds them when either the owner or the
            ' name was quoted in the input.
            fullname = get_tabname(db, creator, Tname, False, dname, False, False, servername)
            quotedname = get_tabname(db, creator, Tname, quoted, dname, False, False, servername)
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive mapping: IN 1, INOUT 2, RESULT 3, OUT 4, and anything else 0.
    ''' </summary>
    Public Function unformat_parm_type(ByRef ptype As String) As Short

        Select Case UCase(ptype)
            Case AQT_IN
                Return 1
            Case "INOUT"
                Return 2
            Case "RESULT"
                Return 3
            Case "OUT"
                Return 4
            Case Else
                Return 0
        End Select

    End Function
    ''' <summary>
    ''' valtype is a numeric type code. When fType is 1, the date, binary, bit and default branches
    ''' leave the value unquoted.
    ''' </summary>
    Public Function format_literal(ByRef db As AQTDatabase, ByRef val_Renamed As String, _
    ByRef valtype As Short, Optional ByRef fType As Short = 0, Optional ByRef do_to_date As Boolean = False, _
    Optional ByRef nulls_only_check_optnull As Boolean = False, _
    Optional ByVal do_not_add_if_already_there As Boolean = False, _
    Optional ByVal DataType As String = "", _
    Optional ByVal UseColumnFunction As Boolean = False) As String

        ' Function for formating values returned in recordsets from sample data etc
        mod_trace("format_literal", val_Renamed)

        Dim res As String, doquotes As Boolean, aqttype As String, rhs As String

        ' Apply data literal formatting rules first if the string is one of the following: nulls, dates, numbers, string...etc.
        If nulls_only_check_optnull Then
            rhs = opt.null_display.Item(db)
            doquotes = val_Renamed = rhs And rhs <> ""
        Else
            doquotes = isnullstring(val_Renamed) Or val_Renamed Is Nothing
        End If

        If doquotes Then
            res = "Null"

        ElseIf val_Renamed = "(blank)" Then
            res = "''"

        Else
            ' The first insert_coltypes entry whose coltype matches DataType, ignoring case, wins.
            ' Every ":" in its func is replaced by the raw value, so func "F(:)" with value 5
            ' gives "F(5)".
            If UseColumnFunction And db Is Nothing = False Then
                For Each disp As display_coltype In db.db_group.insert_coltypes

                    If StrComp(DataType, disp.coltype, CompareMethod.Text) = 0 Then
                        res = Replace(disp.func, Chr(58), val_Renamed)
                        Return res
                    End If

                Next
            End If

            res = val_Renamed
            aqttype = get_aqt_type(db)
            Select Case valtype
                ' Numeric codes pass through unquoted. An empty value becomes Null.
                Case 2 To 8, -6, -5
                    If val_Renamed = "" Then
                        res = "Null"
                    Else
                        res = val_Renamed
                    End If

                Case 9 To 11
                    If fType <> 1 Then
                        If Len(val_Renamed) > 0 Then
                            ' Codes 9, 10 and 11 are DATE, TIME and TIMESTAMP, as the typed
                            ' keywords in the "H"/"MP" branch show.
                            If do_to_date And aqttype = "O" Then
                                res = ODBCCode.format_date_todate(db, val_Renamed, True)
                                'Added DATE, TIME, TIMESTAMP Qualifiers into the action
                            ElseIf aqttype = "H" Or aqttype = "MP" Then
                                rhs = quote_string(db, val_Renamed, do_not_add_if_already_there)
                                Select Case valtype
                                    Case 9 : res = "DATE " & rhs
                                    Case 10 : res = "TIME " & rhs
                                    Case 11 : res = "TIMESTAMP " & rhs
                                End Select
                            Else
                                ' Only values starting with a digit are wrapped in datechar.
                                ' Anything else is returned as typed, and with no db the raw value
                                ' is returned.
                                If db IsNot Nothing Then
                                    If do_not_add_if_already_there AndAlso val_Renamed.StartsWith(db.datechar) And val_Renamed.EndsWith(db.datechar) Then
                                        Return res
                                    End If

                                    If IsNumeric(Left(val_Renamed, 1)) Then
                                        res = db.datechar & val_Renamed & db.datechar
                                    End If
                                End If

                            End If
                        Else
                            ' An empty date or time becomes Null.
                            res = "Null"
                        End If

                    End If
                Case -4 To -2
                    If fType <> 1 Then
                        If do_not_add_if_already_there AndAlso val_Renamed.StartsWith("'") And val_Renamed.EndsWith("'") Then Return res
                        ' A value already in x'..' form is kept, with doubled quotes turned back
                        ' into single quotes.
                        If Left(val_Renamed, 2) = "x'" Then
                            res = Replace(val_Renamed, "''", "'")
                        Else
                            res = "'" & val_Renamed & "'"
                        End If
                    End If
                    ' For "O", these values become HEXTORAW('...'). An empty value yields an empty
                    ' string rather than Null.
                    If valtype = -3 AndAlso db IsNot Nothing AndAlso db.aqt_type = "O" Then
                        If Len(val_Renamed) = 0 Then
                            res = ""
                        Else
                            If LCase(Left(res, 2)) = "0x" Then
                                rhs = Mid(res, 3)
                            Else
                                rhs = StringToHex(val_Renamed, 0, False, False)
                            End If
                            res = "HEXTORAW('" & rhs & "')"
                        End If
                    End If


                Case -7
                    If fType <> 1 Then
                        If aqttype <> "Z" Then
                            ' Only the first four letters are compared, ignoring case, so "True "
                            ' gives 1 and "false" gives 0. On "Z" the value is left as is.
                            Select Case UCase(Left(Trim(val_Renamed), 4))
                                Case "TRUE" : res = "1"
                                Case "FALS" : res = "0"
                                Case "" : res = "Null"
                                Case Else : res = val_Renamed
                            End Select
                        End If

                    End If

                Case 93
                    If do_to_date And aqttype = "O" Then
                        res = ODBCCode.format_date_totimestamp(db, val_Renamed, True, False)
                    Else
                        res = quote_string(db, val_Renamed, do_not_add_if_already_there)
                    End If

                Case Else
                    ' The binary delimiters default to x' and ' when there is no db. A value
                    ' already wrapped in them is not quoted again.
                    Dim bn_start As String = "x'"
                    Dim bn_end As String = "'"
                    If Not db Is Nothing Then

                        bn_start = db.dbobj.format_binstart
                        bn_end = db.dbobj.format_binend

                    End If
                    If (val_Renamed.StartsWith(bn_start) And val_Renamed.EndsWith(bn_end)) Then
                        res = val_Renamed
                    Else
                        If fType <> 1 Then
                            res = quote_string(db, val_Renamed, do_not_add_if_already_there)
                        End If
                    End If


            End Select
        End If
        Return res

    End Function
    ''' <summary>
    ''' Every line has ten ';'-separated fields, even when parameters are empty: a timestamp with
    ''' six fractional digits, p, then p1 to p8.
    ''' </summary>
    Public Sub mod_trace(ByRef p As String, Optional ByRef p1 As String = "", Optional ByRef p2 As String = "", Optional ByRef p3 As String = "", Optional ByRef p4 As String = "", Optional ByRef p5 As String = "", Optional ByRef p6 As String = "", Optional ByRef p7 As String = "", Optional ByRef p8 As String = "")

        'Try to write trace information but then turn off if the file can't be written to.
        'This is because trace is only set at start of program
        On Error GoTo en
        If dbug Then
            Dim s As String = Now.ToString("yyyy-MM-dd HH:mm:ss.ffffff")
            Dim r As String = s & ";" & p & ";" & p1 & ";" & _
            p2 & ";" & p3 & ";" & p4 & ";" & p5 & ";" & _
            p6 & ";" & p7 & ";" & p8
            file_write_one_line(dbugfile, r, True, False)
        End If
        Exit Sub
en:
        ' Turning dbug off stops every later call from trying to write again.
        dbug = False
        err_msg("Error writing to debug file " & dbugfile & ". Debug mode will be switched off" & vbCrLf & Err.Description)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Write failures are swallowed here and, unlike mod_trace, dbug stays on.
    ''' </summary>
    Public Sub mod_trace_spacer()
        Try
            If dbug Then
                Dim s As String = New String("="c, 60)
                file_write_one_line(dbugfile, s, True, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set the current SQL Server Database for a database connection
    ''' </summary>
    ''' <param name="db">AQTDatabase object</param>
    ''' <remarks>Nov 2013 FIX3 #336</remarks>
    Public Sub set_sqlserver_database(ByRef db As AQTDatabase)
        Dim thisdatabase As String = ""
        ' Sends "use <logon_database>" with the name passed through format_col_name. The returned
        ' text and thisdatabase are not used.
        Dim Dbname As String = "use " & format_col_name(db, db.logon_database, False, False)
        Dim r As String = Database.SQLExecD(db, Dbname, False, thisdatabase, False, True, Nothing, 0, Nothing)
    End Sub

    ''' <summary>
    ''' Start writing audit information for this database if the database is being audited
    ''' Returns the trimmed audit information string if required otherwise empty string.
    ''' It is up to the calling procedure to determine if the sql should be allowed to be 
    ''' written before calling this procedure, this is for efficiency as sql should be
    ''' formatted only if required
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="s"></param>
    ''' <param name="write_header"></param>
    Public Function do_audit_start(ByRef db As AQTDatabase, ByRef s As String, ByRef write_header As Boolean) As String
        Return audit.WriteLine(db, s, write_header)
    End Function

    ''' <summary>
    ''' Write the results line for the sql that has just been processed
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="result"></param>
    Public Sub do_audit_end(ByRef db As AQTDatabase, ByRef sql As String, ByRef result As String, ByRef elapsed As String, ByVal numrows As Integer, ByRef write_header As Boolean)

        ' The result line starts with ten dashes, then an optional elapsed time, for example
        ' "----------(1.5 secs) 3 rows". A blank line follows to separate entries.
        Dim s As New String("-"c, 10)

        If Not elapsed = "" Then
            s = s & "(" & elapsed & " secs) "
        End If

        s = s & result

        audit.WriteLine(db, s, write_header)
        audit.WriteLine(db, "", False)

    End Sub

    Public Sub do_audit_results(ByRef db As AQTDatabase, ByRef s As String)

        audit.WriteLine(db, s, False)

    End Sub

    ' Isolate quoting for string values using the datachar as quotes
    Public Function format_literal_string(ByRef db As AQTDatabase, ByRef val_Renamed As String, _
    ByRef valtype As String, Optional ByRef do_todate As Boolean = False, _
    Optional ByRef nulls_only_check_optnull As Boolean = False, _
    Optional ByVal do_not_add_if_already_there As Boolean = False _
    ) As String

        ' Function for formating values returned in recordsets for sample data etc 
        ' val_Renamed is the string being converted and valtype is the value of the ODBCINTERFACE that this value is being inserted
        '   into. Originated in modString, and is being moved here to work well with the ODBCCode module.
        ' **** This function will be phased out as we go forward  .
        ' **** New Functionality being directed to valtype arriving as a long is being dissolved to a string for processing need in the new ODBC interface
        ' **** Concurrently, the module and function is being renamed to format_literal_string and distinguished from ODBCCode module as format_literal

        mod_trace("format_literal_string", val_Renamed)

        ' valtype is a type name, not a code. s holds its first four letters and st its first six.
        Dim res As String, upper_val As String, rhs As String, pos As Short, datechar As String
        Dim doquotes As Boolean, s As String, st As String

        upper_val = UCase(valtype)
        s = Left(upper_val, 4) ' Numeric search element
        st = Left(upper_val, 6) ' Time search element
        ' datechar holds the quoted value, not a delimiter. The interval, date, time and timestamp
        ' branches reuse it.
        datechar = quote_string(db, val_Renamed, do_not_add_if_already_there)

        ' Apply data literal formatting rules first if the string is one of the following: nulls, dates, numbers, string...etc.
        If nulls_only_check_optnull Then
            rhs = opt.null_display.Item(db)
            doquotes = val_Renamed = rhs And rhs <> ""
        Else
            doquotes = isnullstring(val_Renamed)
        End If

        If doquotes Then
            res = AQTNULL
        ElseIf val_Renamed = "(blank)" Then
            res = "''"
        Else
            ' Interval types are checked first, because the "INT" test below would also match
            ' them.
            If st = "INTERV" Then
                'do not need to add quotes if already added
                res = datechar
                If db.aqt_type = "H" Then
                    res = "INTERVAL " & datechar
                    pos = InStr(valtype, " ")
                    ' For "H", the rest of the type name is appended, so type "INTERVAL DAY" gives
                    ' "INTERVAL <quoted value> DAY".
                    If pos > 0 Then
                        res = res & Mid(valtype, pos)
                    End If
                End If
            Else
                'sample data 'characters'
                If InStr(upper_val, "INT") > 0 Or _
                s = "NUMB" Or _
                s = "DOUB" Or _
                s = "NUME" Or s = "CURR" Or s = "DECI" Or s = "COUN" Or s = "MONE" Or _
                s = "REAL" Or s = "FLOA" Or _
                (db.aqt_type <> "O" And upper_val = "LONG") Or _
                s = "LOGI" _
                Then

                    res = val_Renamed
                ElseIf st = "SIGNED" Or st = "UNSIGN" Then
                    res = val_Renamed
                ElseIf upper_val = "BIT" Or s = "BOOL" Then

                    If db.aqt_type <> "Z" Then
                        Select Case UCase(Left(Trim(val_Renamed), 4))
                            Case "TRUE" : res = "1"
                            Case "FALS" : res = "0"
                            Case Else : res = val_Renamed
                        End Select
                    Else
                        res = val_Renamed
                    End If

                    'sample data dates and times
                ElseIf s = AQT_DATE Then
                    'This following section gets tricky application of rules go from here....
                    If do_todate And db.aqt_type = "O" Then
                        res = ODBCCode.format_date_todate(db, val_Renamed, True)
                        'Added DATE, TIME, TIMESTAMP Qualifiers into the action
                    ElseIf db.aqt_type = "H" Then
                        res = "DATE " & datechar

                    Else
                        'if not to/ from ODBC date then convert the date to quoted date for storing as literal

                        res = datechar

                    End If

                ElseIf st = "TIMEST" And db.aqt_type = "H" Then
                    ' ** CONVERTION FOR ODBC QUALIFIER DATE **
                    ' This conversion is intended to be VERY narrow in scope, however if the import fails,
                    ' converting string of 10 characters only 'yyyy-mm-dd' to string 'yyyy-mm-dd 00:00:00', as in the statement below may be a first step to try

                    ' Time needs to be specified when inserting a TIMESTAMP
                    ' in analogy with DATE and TIME. Time stamp need therefore be concatenated as well with ' 00:00:00',
                    ' so 'yyyy-mm-dd hh:nn:ss'.
                    If Len(val_Renamed) = 10 Then
                        ' A value of exactly ten characters gets a midnight time, added inside
                        ' plain single quotes.
                        datechar = "'" & val_Renamed & " 00:00:00'"
                    End If

                    res = "TIMESTAMP " & datechar

                ElseIf s = AQT_TIME And db.aqt_type = "H" Then
                    res = "TIME " & datechar
                Else
                    res = quote_string(db, val_Renamed, do_not_add_if_already_there)
                End If
                'Access QBE date format
                If db.aqt_type = "A" And s = AQT_DATE Then
                    res = "#" & val_Renamed & "#"
                End If

            End If
        End If
        Return res

    End Function

    ''' <summary>
    ''' A type is quoted only when its ODBC_ColTypes entry, matched by name ignoring case, has a
    ''' literal prefix. Unknown types are returned unchanged.
    ''' </summary>
    Public Function format_literal_string_new(ByRef dbg As AQTDBGroup, ByRef db As AQTDatabase, ByRef val_Renamed As String, ByRef valtype As String) As String

        ' Function for formating values returned in recordsets for sample data etc 
        ' val_Renamed is the string being converted and valtype is the value of the ODBCINTERFACE that this value is being inserted
        '   into. Originated in modString, and is being moved here to work well with the ODBCCode module.
        ' **** This function will be phased out as we go forward  .
        ' **** New Functionality being directed to valtype arriving as a long is being dissolved to a string for processing need in the new ODBC interface
        ' **** Concurrently, the module and function is being renamed to format_literal_string and distinguished from ODBCCode module as format_literal

        Dim res As String
        Dim doquotes As Boolean = False

        For Each oc As ODBC_ColType In dbg.ODBC_ColTypes
            If StrComp(oc.Name, valtype, CompareMethod.Text) = 0 Then
                If Len(oc.literal_prefix) > 0 Then
                    doquotes = True
                Else
                    doquotes = False
                End If
                Exit For
            End If
        Next

        res = val_Renamed

        If doquotes Then
            ' A value already in single quotes is left as it is.
            If Left(val_Renamed, 1) = "'" And Right(val_Renamed, 1) = "'" Then
            Else
                res = quote_string(db, val_Renamed, False)
                If db.aqt_type = "A" And InStr(1, valtype, AQT_DATE, CompareMethod.Text) > 0 Then
                    res = "#" & val_Renamed & "#"
                End If

                ' "(blank)" becomes '' only for types that take quotes.
                If val_Renamed = "(blank)" Then
                    res = "''"
                End If
            End If
        Else

        End If

        Return res
    End Function
    Public Function get_viewtext_format(ByRef db As AQTDatabase, ByVal viewdefn As String, _
    ByRef tabname As String, ByRef remove_comm As Boolean, _
    ByRef remove_formatting As Boolean, ByRef add_oracle As Boolean) As String

        ' The CREATE VIEW prefix is added before comments are removed.
        If (db.aqt_type = "O" Or db.aqt_type = "B" Or db.aqt_type = "4") And add_oracle Then
            viewdefn = "Create View " & tabname & " As " & viewdefn
        End If
        If remove_comm Then viewdefn = remove_comments(viewdefn, False)
        If remove_comm Then viewdefn = remove_block_comments(viewdefn)
        If remove_formatting Then
            ' Each character is replaced on its own, so CRLF becomes two spaces.
            viewdefn = Replace(viewdefn, vbCr, " ")
            viewdefn = Replace(viewdefn, vbLf, " ")
            viewdefn = Replace(viewdefn, vbTab, " ")
            viewdefn = Replace(viewdefn, vbNullChar, " ")
        End If
        Return viewdefn

    End Function

End Module
