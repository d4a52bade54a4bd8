' Expands skeleton text into generated DDL. adm_do_function is the dispatcher for inline skeleton
' functions: it splits a comma-separated call and returns the text for the named function, such as
' column types, defaults, grantee kinds, lists and multi-value lookups. Sub-object grids are first
' flattened into strings by adm_flatten_subobjects_obj. adm_gen_ddl_subobject_obj then splits each
' flattened string on Chr(4), loads each entry into the sub-object's parameters and runs every
' skeleton against it, so flattening must happen before generation. The remaining routines build
' comment banners, apply letter case to parameter values, and emit a commit statement.
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Management
Imports System.IO
Imports System.Math

Partial Module sysadmin

    '=============================================================================================
    '=============================================================================================
    'Skeleton Processing Routines
    '=============================================================================================
    '=============================================================================================

    Function adm_do_function(ByRef db As AQTDatabase, ByRef s As String) As String

        Dim i As Short, posq2 As Short
        Dim fname As String
        Dim vals(20) As String
        Dim sss As String
        Dim q1 As query_info
        Dim words(20) As String

        On Error GoTo adm_do_function_error

        adm_do_function = ""

        ' The call text is split on commas into at most 20 fields, with the function name in
        ' vals(1) and its arguments from vals(2) on; because the separator is a comma, no argument
        ' can itself contain an unquoted comma.
        splitup_line_simple(s, ",", 20, vals, False, True, False, False, "", False, False, False)

        ' The name is lowercased so function names in skeletons match regardless of case.
        fname = Microsoft.VisualBasic.LCase(vals(1))

        Select Case fname

            Case "coltype"

                'coltype,colname,coltype,collen,inulls,mixed_string

                If vals(2) = "" Then Exit Function

                ' Double quotes are stripped from the type name before it is formatted or
                ' compared.
                vals(2) = removechar(vals(2), """", False)

                'this is meant to accommodate the setting of a initial max number of records
                'to read to avoid 'out of memory' conditions--if the maxnumber is a larger
                'number then it loses precision in Val() and clc s
                'nothing we can do about this right now, but this will make things run
                If Val(vals(3)) > 2147483647 Then vals(3) = 2147483647

                ' Val reads only the leading digits, and a trailing k or m then scales the result:
                ' "64k" gives 64 * 1024 = 65536, and "2m" gives 2097152.
                Dim intm As Integer = Val(vals(3))
                If LCase(Microsoft.VisualBasic.Right(vals(3), 1)) = "k" Then intm = intm * 1024
                If LCase(Microsoft.VisualBasic.Right(vals(3), 1)) = "m" Then intm = intm * 1024 * 1024

                adm_do_function = Module1.format_col_type_new(db, vals(2), intm, Val(vals(4)))

                'Special Processing for timestamps
                If (vals(2).StartsWith("TIMESTAMP") And (db.aqt_type = "D" Or db.aqt_type = "3")) Then
                    ' For TIMESTAMP columns on database types D and 3, the formatted type is
                    ' replaced; a length of 6 or 0 keeps the given text, and any other length,
                    ' such as 3, gives "TIMESTAMP(3)".
                    Dim timestamp_len As Integer = 0
                    timestamp_len = Val(vals(4))
                    If timestamp_len = 6 Or timestamp_len = 0 Then
                        adm_do_function = vals(2)
                    Else
                        adm_do_function = "TIMESTAMP(" & timestamp_len & ")"
                    End If

                    ' For type 3, the text after the first space is appended to the sized type:
                    ' "TIMESTAMP WITH TIME ZONE" with length 3 has its space at 10 and becomes
                    ' "TIMESTAMP(3) WITH TIME ZONE".
                    posq2 = InStr(vals(2), " ")

                    If db.aqt_type = "3" And posq2 > 0 Then
                        Return adm_do_function & Mid(vals(2), posq2)  'put TIMESTAMP function to column
                    End If
                End If


            Case "db2type"

                'db2type,columnname,db2type,bin

                'admgen.db2type
                adm_do_function = vals(2)
                ' The match ignores case, so VARCHAR and CHAR both qualify, and the suffix is
                ' added only when the third argument is "0" or "B"; any other type passes through
                ' unchanged.
                If InStr(1, vals(2), "char", CompareMethod.Text) > 0 Then
                    If vals(3) = "0" Or vals(3) = "B" Then
                        Return vals(2) & " FOR BIT DATA"
                    End If
                End If
                Exit Function


            Case "tabname"

                '| tabname,name,libname,genlib,dbuser,nocase,mixed_string   |

                Return get_tabname(db, vals(2), vals(3), False, "", False, False, "")

            Case "deftype390"

                '| deftype390,vartype,columntype | user function for standard Tools Option defaults |

                adm_do_function = "1"

                Select Case (vals(2))

                    Case "N", "I", "J"
                        Return "0"

                    Case "Y"
                        If vals(3) = "Y" Then Return "0"

                End Select

            Case "def390"

                '| def390,columnname(s),inulls | used by columns tools--looks up the name, adds the default, handles nulls |

                Select Case vals(2)
                    ' For codes N, I, J, Y and B the result is still the empty string set at
                    ' entry, so no default is emitted.
                    Case "N", "I", "J"
                        Return adm_do_function
                    Case "Y"
                        Return adm_do_function
                    Case "B"
                        Return adm_do_function
                    Case "U"
                        Return "USER"
                    Case "S"
                        Return "CURRENT SQLID"
                    ' Code 1 quotes the supplied value as a literal, while unlisted codes return
                    ' the value unquoted.
                    Case "1"
                        Return "'" & vals(3) & "'"

                    Case Else
                        Return vals(3)

                End Select

            Case "beforefrom"

                'for dropping of views, etc..., insert keywords before the keyword from

                q1 = Nothing
                ' The statement is parsed only to find where its FROM keyword starts. If there is
                ' no FROM, the text is returned unchanged; otherwise vals(3) is inserted
                ' immediately before it.
                splitsql_queryinfo(db, vals(2), q1, False, False)
                posq2 = q1.pos_from
                If posq2 > 0 Then
                    Return (Left(vals(2), posq2 - 1) & " " & vals(3) & Mid(vals(2), posq2))
                Else
                    Return vals(2)
                End If

            Case "addquote"

                'addquote,string
                ' this is called to double up on quotations

                If vals(2) <> "" Then
                    ' Quoting is delegated to format_literal_string_new for the database group,
                    ' with vals(3) passed through; an empty string skips the call and yields "".
                    sss = format_literal_string_new(db.db_group, db, vals(2), vals(3))
                    Return sss
                Else
                    Return ""
                End If


            Case "db2user"
                ' A PUBLIC grantee gets no qualifier. Otherwise the first letter of vals(3) picks
                ' user, group or role, and any other letter falls out of the Select, returning "".
                If StrComp(vals(2), "PUBLIC", CompareMethod.Text) = 0 Then

                    Return ""
                Else

                    Select Case Left(vals(3), 1)
                        Case "U"
                            Return "user"
                        Case "G"
                            Return "group"
                        Case "R"
                            Return "role"
                    End Select

                End If


            Case "list"

                'do a list with the format list(item,item2,item3,item4)


                'list,string,separator,... | formats an microsoft list from VB file |

                Dim s3 As String = ""
                ' vals(2) is the prefix, vals(3) the separator, vals(4) the suffix, and items
                ' start at vals(5); empty items are skipped. "list,(,;,),a,,b" gives "(a;b)", and
                ' if every item is empty the result is "".
                For i = 5 To 20
                    If Len(vals(i)) > 0 Then
                        If Len(s3) > 0 Then
                            s3 = s3 & vals(3)
                        End If
                        s3 = s3 & vals(i)
                    End If
                Next

                If Len(s3) > 0 Then
                    Return vals(2) & s3 & vals(4)
                End If


            Case "lookupm"

                'do a multiple lookup from the function

                'lookupm,string,sep,skel,sep,vars,sep,st/fn

                Dim skel3 As String
                Dim rr As String

                ' The skeleton named in vals(5) supplies the lookup text; if it is empty, the
                ' function returns "".
                skel3 = adm_get_sql2(db, vals(5))

                If Len(skel3) = 0 Then
                    Exit Function
                End If


                Dim leftc As String = Left(vals(2), 1)
                ' One leading bracket and the last character are trimmed, so "(a;b)" becomes
                ' "a;b"; the closing character is removed without checking that it matches.
                If leftc = "(" Or leftc = "{" Then
                    vals(2) = Mid(vals(2), 2, Len(vals(2)) - 2)
                End If

                Dim sep1 As String = vals(3)
                Dim sep2 As String = vals(4)

                Dim vm As String = vals(6)
                Dim vnm As String = vals(7)

                ' Each piece is looked up separately through the skeleton with the vars in vals(6)
                ' and vals(7), and the results are joined with sep2 through concat.
                Dim k As Short = splitup_line_simple(vals(2), sep1, 20, words, True, False, False, False, "", False, False, False)

                sss = ""

                For i = 1 To k
                    rr = adm_lookup_value(db, skel3, words(i), vm, vnm)
                    sss = concat(sss, rr, sep2)
                Next

                Return sss


            Case "informixdef"

                Select Case vals(3)
                    Case ""
                        Return ""
                    Case "U"
                        Return "USER"
                    Case "C"
                        Return "CURRENT"
                    Case "N"
                        Return "NULL"
                    Case "T"
                        Return "TODAY"
                    Case "S"
                        Return "DBSERVERNAME"
                    Case "L"

                        'informixdef,vartype,value |

                        i = Val(vals(4))
                        ' Only the low byte of the code counts, so 263 behaves like 7. Codes 0, 7
                        ' and 10 through 16 return the value quoted after a trailing null
                        ' character is removed; other codes return the text after the first space,
                        ' or the whole value if there is no space.
                        i = i Mod 256
                        If i = 0 Or i = 7 Or (i >= 10 And i <= 16) Then
                            vals(2) = remove_last_char(vals(2), vbNullChar)
                            Return "'" & vals(2) & "'"
                        Else
                            posq2 = InStr(vals(2), " ")
                            Return Mid(vals(2), posq2 + 1)
                        End If
                    Case Else
                        Return "NULL"
                End Select

            Case "subobj"

                ' Any subobj argument, including ind, yields an empty result.
                Select Case vals(2)
                    Case "ind"

                        Return "" 'needed for informix to skip indexes for sql to work correctly--may not be needed


                End Select

            Case Else
                ' Unknown function names are not raised as errors; the message becomes part of the
                ' generated text.
                Return "Invalid function " & vals(1)
        End Select

        Exit Function

adm_do_function_error:

        ' The error is reported with the full call text, and the function returns whatever result
        ' had been assigned before the failure.
        Dim temp_msg As String = Err.Description
        err_msg_simple("adm_do_func", temp_msg, s)
        Err.Description = temp_msg


    End Function


    Public Sub adm_flatten_subobjects_obj(ByRef adm As admobj, ByVal db As AQTDatabase, ByVal mode As String)

        'converts all the subobject grid objects into a flat string
        'mode is T for text, D for XML

        On Error GoTo adm_flatten_subobjects_obj_error

        Dim o As Object
        Dim xg1 As Xceed.Grid.GridControl
        Dim s As admsubobj

        ' Each sub-object's grid is exported into flattened_object, and that string is what
        ' adm_gen_ddl_subobject_obj later splits on Chr(4).
        For Each o In adm.SubObjects
            s = CType(o, admsubobj)
            xg1 = s.xg

            ' Entries without a grid are skipped, so their flattened_object keeps its previous
            ' value.
            If xg1 Is Nothing Then Continue For
            s.flattened_object = grid_export_xg(xg1, s.subobj, Chr(3), Chr(4), db, mode)

        Next

        Exit Sub

adm_flatten_subobjects_obj_error:

        Dim temp_msg As String = Err.Description
        err_msg_simple("adm_flat", temp_msg, "")
        Err.Description = temp_msg


    End Sub

    Public Sub adm_gen_ddl_subobject_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByVal dopt As ddl_options)

        Dim i As Short, j As Short
        On Error GoTo adm_gen_ddl_subobject_error
        Dim t1 As Boolean, t2 As Boolean
        Dim q As String
        ' sql collects the generated output per skeleton and sql2 holds the prepared skeleton
        ' text; both are used from index 1.
        Dim sql() As String = New String(10) {}
        Dim sql2(10) As String

100:    Dim proc As String = "adm_gen_ddl_subobject"

        Dim o As Object
        Dim sub_entry As admsubobj
        Dim subobject As admobj
        'this is an adm
102:    For Each o In adm.SubObjects
            ' An entry without a sub-object gets its five genned_sql slots cleared so no stale SQL
            ' remains.
            sub_entry = CType(o, admsubobj)
104:        subobject = sub_entry.subobj

106:        If subobject Is Nothing Then
108:            For i = 1 To 5
110:                sub_entry.genned_sql(i) = ""
112:            Next i
114:            Continue For
            End If

116:        For i = 1 To 4
118:            subobject(i) = adm_gen_sql_obj(db, sub_entry(i), adm, t1, t2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
120:        Next


            ' The output accumulators are reset for every sub-object entry, because results are
            ' appended to them below.
            For i = 1 To 5
                sql(i) = ""
            Next i

122:        For i = 1 To subobject.sql.Count
                'get the raw text from the skeleton

                sql2(i) = ""

                ' A skeleton whose GenIf condition fails under dopt is skipped, leaving its sql2
                ' slot empty.
                If subobject.sql(i).GenIf <> "" Then
                    If adm_showif(db, subobject.sql(i).GenIf, dopt) = False Then
                        GoTo next_skel
                    End If
                End If

                ' The raw skeleton text first has sub-objects inserted and then has its
                ' conditionals resolved against the parent object; per-entry values are filled in
                ' later.
                sql2(i) = subobject.sql(i).sql
126:            sql2(i) = adm_get_sql_obj(db.db_group, sql2(i), subobject)   'insert subobjects

128:            sql2(i) = adm_gen_sql_obj(db, sql2(i), adm, t1, t2, 0, Nothing, Nothing, True, True, 1, Nothing, Nothing, 0, False)   'do ifs
' Skipped and processed skeletons both reach this point with an empty output slot, ready for the
' per-entry pass that joins each entry's result with Chr(1).
next_skel:
                sql(i) = ""
            Next i

132:        words_count = splitup_line_simple(sub_entry.flattened_object, Chr(4), 1000, words, True, False, False, False, "", False, False, False)

            'take each subobject entry and unflatten it, then fill in sql for all skeletons

134:        For i = 1 To words_count

136:            unflatten_entry_to_parms_obj(words(i), subobject)

138:            For j = 1 To subobject.sql.Count
140:                q = adm_gen_sql_obj(db, sql2(j), subobject, t1, t2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
142:                q = adm_do_colpos(q)
144:                If Len(q) > 0 Then
146:                    sql(j) = sql(j) & IIf(Len(sql(j)) > 0, Chr(1), "") & q
                    End If
148:            Next j
150:        Next i

152:        For i = 1 To 5
154:            sub_entry.genned_sql(i) = sql(i)
156:        Next i

158:        If (dbug) Then
160:            mod_trace(proc, "Obj=" & sub_entry.obj_name, "vals=" & Left(sub_entry.flattened_object, 100), "SkelSQL=" & sql2(1), "SQL=" & clean_text(sql(1), 200), "", "", "", "")
            End If

        Next

        Exit Sub

adm_gen_ddl_subobject_error:

        ' Erl() reports the last numeric label passed, which shows which generation step failed.
        MsgBox(Err.Description & vbNewLine & "in AQT.sysadmin.adm_gen_ddl_subobject_obj at line " & Erl())

    End Sub

    ''' <summary>
    ''' docase applies case code c to the parameter values. Under code 5, type s values are simply
    ''' lowercased; when only_change_name is set, only type s and n (name) parameters are changed.
    ''' </summary>
    Public Sub set_entry_case_obj(ByRef adm As admobj, ByRef c As Short, ByRef only_change_name As Boolean)
        Dim p As admparm

        For Each p In adm.Parameters
            If p.Special_Type = "s" And c = 5 Then
                p.Value = LCase(p.Value)
            Else
                If only_change_name = False Or p.Special_Type = "s" Or p.Special_Type = "n" Then p.Value = docase(p.Value, c, False) 'n=index or constraint name
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns "" when the object suppresses comments. Otherwise it builds a 50-dash banner around
    ''' "-- ", the verb, the caption expanded through adm_gen_sql_obj and the optional full name,
    ''' such as "-- Create Table S.T".
    ''' </summary>
    Function adm_gen_title_obj(ByRef db As AQTDatabase, ByRef adm As admobj, Optional ByRef action_verb As String = "Create ", Optional ByRef fullname As String = "") As String

        ' Because errors resume at the next statement, a failing step leaves a partial banner
        ' rather than raising.
        On Error Resume Next

        adm_gen_title_obj = ""

        Dim t1 As Boolean, t2 As Boolean

        If adm.No_Comments Then Exit Function

        adm_gen_title_obj = New String("-"c, 50) & vbNewLine & "-- "

        adm_gen_title_obj = adm_gen_title_obj & action_verb


        adm_gen_title_obj = adm_gen_title_obj & adm_gen_sql_obj(db, adm.Caption, adm, t1, t2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)


        If fullname <> "" Then
            adm_gen_title_obj = adm_gen_title_obj & " " & fullname
        End If

        adm_gen_title_obj = adm_gen_title_obj & vbNewLine
        adm_gen_title_obj = adm_gen_title_obj & New String("-"c, 50)

        Exit Function


    End Function

    '=========================================================================================
    'Generates A Forced Commit
    '=========================================================================================
    Public Function adm_gen_commit() As String

        On Error Resume Next

        Dim s As String

        ' The commit statement is preceded by a dashed banner and ends with ddlopt.delim, so it
        ' uses the same statement delimiter as the rest of the generated DDL.
        s = New String("-"c, 50) & vbNewLine
        s = s & "-- Commit Changes" & vbNewLine
        s = s & New String("-"c, 50) & vbNewLine
        s = s & "Commit" & ddlopt.delim


        adm_gen_commit = s

    End Function

End Module
