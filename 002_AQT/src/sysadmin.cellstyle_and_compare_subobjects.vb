Partial Module sysadmin
    ''' <summary>
    ''' Returns True when the cell value satisfies any of up to five comma-separated rules in spec;
    ''' empty value, empty spec or a runtime error all give False.
    ''' </summary>
    Public Function adm_set_cellstyle(ByRef dataval As String, ByRef spec As String) As Boolean
        Dim reschk As Boolean
        Dim operator1, operator2, setval, setval2 As String
        Dim i, ns As Short
        Dim s(5) As String
        reschk = False
        Dim reserr As Boolean = False
        On Error GoTo adm_set_cellstyle_error

        If dataval = "" Or spec = "" Then Return reschk
        If InStr(spec, ",") > 0 Then
            ns = splitup_line_simple(spec, ",", 5, s, True, False, False, False, "", False, False, False)
        Else
            ns = 1
            s(1) = spec
        End If
        For i = 1 To ns
            operator1 = Left(s(i), 1)
            setval = Trim(Mid(s(i), 2))
            operator2 = Left(s(i), 2)
            setval2 = Trim(Mid(s(i), 3))
            If operator1 = "=" Then
                If StrComp(dataval, setval, CompareMethod.Text) = 0 Then
                    reserr = True
                End If
            Else
                ' Two-character operators are tested before ">" and "<", otherwise ">=5" would be
                ' read as ">" with the value "=5".
                If operator2 = ">=" Then
                    ' Val parses only the leading number, so "12abc" counts as 12 and a
                    ' non-numeric value counts as 0.
                    If CDbl(Val(dataval)) >= CDbl(Val(setval2)) Then
                        reserr = True
                    End If
                ElseIf operator2 = "<=" Then
                    If CDbl(Val(dataval)) <= CDbl(Val(setval2)) Then
                        reserr = True
                    End If
                ElseIf operator2 = "<>" Then
                    If StrComp(dataval, setval2, CompareMethod.Text) <> 0 Then
                        reserr = True
                    End If
                ElseIf operator1 = ">" Then
                    If CDbl(Val(dataval)) > CDbl(Val(setval)) Then
                        reserr = True
                    End If
                ElseIf operator1 = "<" Then
                    If CDbl(Val(dataval)) < CDbl(Val(setval)) Then
                        reserr = True
                    End If
                ElseIf operator1 = "*" Then
                    ' "*" is a case-insensitive substring test, for example "*err" matches "Error
                    ' 42".
                    If InStr(1, dataval, setval, CompareMethod.Text) > 0 Then
                        reserr = True
                    End If
                Else
                    ' A rule with no operator must equal the whole value, ignoring case.
                    If StrComp(dataval, s(i), CompareMethod.Text) = 0 Then
                        reserr = True
                    End If
                End If
            End If
            'next conditions should imply an OR conditional processing
        Next
        Return reserr
adm_set_cellstyle_error:
        Return reschk
    End Function
    ''' <summary>
    ''' Fills all five slots of adm; with no ParmsProperty template they get the schema and the name
    ''' followed by three empty values.
    ''' </summary>
    Public Sub adm_set_object_parms_obj(ByRef adm As admobj, ByRef creator As String, ByRef Tname As String, ByRef fullname As String, Optional ByRef creator_id As String = "", Optional ByRef tname_id As String = "", Optional ByRef sql As String = "", Optional ByRef switchdb As String = "", Optional ByRef tname_id2 As String = "")
        Dim i As Short
        Dim s(5) As String
        Dim tstr As String
        If adm Is Nothing Then Exit Sub
        tstr = adm.ParmsProperty
        If tstr = "" Then
            s(1) = creator
            s(2) = Tname
            s(3) = ""
            s(4) = ""
            s(5) = ""
        Else
            tstr = removebrak(tstr)
            '-----------------------------------------------------
            'change in RH #6879 11.0.3 behaviour here is that any quotes are removed
            'ok for object functions
            '-----------------------------------------------------
            'altered in #522 11.0.7
            splitup_line_simple(tstr, ",", 5, s, True, True, False, False, "", False, False, False)
            ' Replacements run in this order over text that already holds earlier substitutions,
            ' so an inserted value that itself contains a later placeholder is replaced as well.
            For i = 1 To 5
                s(i) = Replace(s(i), "<schema>", creator)
                s(i) = Replace(s(i), "<name>", Tname)
                s(i) = Replace(s(i), "<schema_id>", creator_id)
                s(i) = Replace(s(i), "<name_id>", tname_id)
                s(i) = Replace(s(i), "<fullname>", fullname)
                s(i) = Replace(s(i), "<sql>", sql)
                s(i) = Replace(s(i), "<dbs>", switchdb)
                s(i) = Replace(s(i), "<name_id2>", tname_id2)
            Next
        End If
        For i = 1 To 5
            adm(i) = s(i)
        Next
    End Sub
    Public Function adm_compare_subobj_obj(ByRef db0 As AQTDatabase, ByRef db1 As AQTDatabase, ByRef admsub As admobj, ByRef admsub2 As admobj, ByRef objval As String, ByRef objval2 As String, _
    ByRef objname As String, ByRef compare_by_name As Boolean, ByRef ignore_case As Boolean, ByVal objcomp As aqtobjcomp) As String

        Dim compar1, compar2 As String
        Dim result, parmresult, vcolstr, resval, rstr, diffvals, pname As String
        Dim ok As Boolean
        Dim i0, i, j, k, l As Short
        Dim rowstr, rstr0, resmat2val, resmatvals As String
        Dim vals As Collection '2.3
        Dim vals2 As Collection
        Dim parmcnt, parmcnt2, numvals, numvals2 As Short
        Dim s(30) As String
        Dim parmarr(,) As String
        Dim s0, s1, s2 As String
        Dim coltype1, coltype2 As Boolean 'to see if comparing column types
        Dim equalval As Boolean   'indicates a match
        Dim typecompval As Boolean
        Dim compare_to_type As Boolean
        Dim comp_by_name_pos(5) As Short
        Dim comp_by_name_pos2(5) As Short
        Dim comp_by_name_cnt As Short
        Dim comp_by_name_cnt2 As Short
        Dim comp_by_name As Boolean
        Dim numvals_max As Short
        Dim cmp_matched() As Boolean
        Dim use_compare_by_name As Boolean  '526/512/509/ v 11.0.7
        Dim admp2 As admparm
        Dim admp3 As admparm  '11.0.8
        'v1031
        Dim resync_err As String
        resync_err = ""

        On Error GoTo adm_compare_subobj_error

        compar1 = ""
        resval = ""
        ReDim parmarr(1, 1)
        ReDim cmp_matched(1)
        parmcnt = admsub.Parameters.Count
        parmcnt2 = admsub2.Parameters.Count
        '11.0.2 #199
        '11.0.7 same decision in adm_compare_objects
        rstr0 = LCase(Left(admsub.title, 3))
        ' Only objects whose title starts with "col" or "vie" (any case) honour compare_by_name;
        ' every other object is always matched by its key parameters, never by position.
        use_compare_by_name = (rstr0 = "col" Or rstr0 = "vie")  'that's all for now for #526, #512
        'inserted at v 11.0.7
        comp_by_name = True
        If use_compare_by_name And Not compare_by_name Then
            'just column and view objects may be compared by name
            'other objects should be compared by line number
            comp_by_name = False
        End If
        comp_by_name_cnt = 0 'number of parameters to compare by name  v1031
        For i = 1 To parmcnt
            admp2 = admsub.Parameters.Item(i)
            'determines if setting parameters 11.0.2
            If admp2.Do_Compare = "c" Then
                comp_by_name_cnt = comp_by_name_cnt + 1
                ' At most five key parameters fit in comp_by_name_pos; a sixth raises an error and
                ' ends in the error handler with an empty result.
                comp_by_name_pos(comp_by_name_cnt) = i
            End If
        Next
        comp_by_name_cnt2 = 0 'number of parameters to compare by name  v1031
        For i = 1 To parmcnt2
            admp2 = admsub2.Parameters.Item(i)
            'determines if setting parameters 11.0.2
            If admp2.Do_Compare = "c" Then
                comp_by_name_cnt2 = comp_by_name_cnt2 + 1
                comp_by_name_pos2(comp_by_name_cnt2) = i
            End If
        Next
        ' With no parameter flagged "c", the first parameter becomes the key on both sides, and
        ' admsub's first parameter is marked "c" so its value is collected into the key lists
        ' below.
        If comp_by_name_cnt = 0 Then
            comp_by_name_cnt = 1
            comp_by_name_pos(1) = 1
            admp2 = admsub.Parameters.Item(1)
            admp2.Do_Compare = "c"
        End If
        If comp_by_name_cnt2 = 0 Then
            comp_by_name_cnt2 = 1
            comp_by_name_pos2(1) = 1
        End If
        'changed code here v1031
        'objval is the big row with res/val pairs for each object on rows
        'rowstr is each row with res/val pairs for each object
        vals = splitup_line_coll(objval, ChrW(4), True, False, False, "", False, False, False, False, False, False, False, False)   'get a list of resval lines
        vals2 = splitup_line_coll(objval2, ChrW(4), True, False, False, "", False, False, False, False, False, False, False, False)
        'get formats for both splitup tables
        numvals = vals.Count
        numvals2 = vals2.Count
        numvals_max = maxI(numvals, numvals2)
        'assign cmp_matched size to number of row... until anything assigned there is no compar for cmp_matched  11.0.7/508
        If vals2.Count > 0 Then ReDim cmp_matched(vals2.Count)
        'we have coll of resval lines assign in memory table the fields that may be used
        If parmcnt2 > 0 Then ReDim parmarr(vals2.Count, parmcnt2)
        '11.0.7/528 not in v 11.0.3
        For i = 1 To vals2.Count
            s2 = CStr(vals2(i))
            splitup_line_simple(s2, ChrW(3), parmcnt2, s, True, True, False, False, "", False, False, False)
            'retrieve res/val from splitup table
            For j = 1 To parmcnt2
                parmarr(i, j) = s(j)
            Next
        Next
        'initialize by values that indicate ok or not ok
        ok = True
        rstr = ""
        diffvals = ""
        For i = 1 To vals.Count
            'initialize for each object
            rowstr = ""
            result = "ok"
            rstr0 = ""
            resmat2val = ""
            resmatvals = ""
            'retrieve res/val for all parameters in current object here
            s1 = CStr(vals(i))
            splitup_line_simple(s1, ChrW(3), parmcnt, s, True, True, False, False, "", False, False, False)
            'retrieve params list for object
            i0 = 0
            ' The search always starts at row 1 and does not skip rows already matched, so several
            ' side-1 rows with the same key all pair with the first matching side-2 row.
            If comp_by_name Then
                For j = 1 To vals2.Count
                    equalval = True
                    'criteria is that comp_by_name_cnt parameter values match between records, else not!
                    For k = 1 To comp_by_name_cnt
                        'altered to comp_by_name_pos(k) for v1031
                        If StrComp(s(comp_by_name_pos(k)), parmarr(j, comp_by_name_pos2(k)), CompareMethod.Text) <> 0 Then
                            equalval = False  'no match means find another j
                            Exit For
                        End If
                    Next
                    If equalval Then
                        i0 = j
                        cmp_matched(j) = True
                        Exit For
                    End If
                Next
            Else
                i0 = i
                If Not i > vals2.Count Then cmp_matched(i) = True
            End If
            ' Only matters for positional matching: side-1 rows beyond the last side-2 row get i0
            ' = 0 and are reported as missing from the second object.
            If i0 > vals2.Count Then i0 = 0
            If objcomp.gen_resync Then
                ' Loads the side-1 row values into admsub before any resync statements are
                ' generated from it.
                admsub.SetParmValues(s)
                'resync parameters
                If i0 = 0 Then
                    'old position, not found in v.2
                    If objcomp.resync_schema1 Then
                        'resync v.1 to database 2
                        adm_compare_generate_subobj_resync(objcomp, "d", db0, admsub, objcomp.resync_file_actual, _
                             resync_err, Nothing, "", "")
                    Else
                        'resync v.2 to database 2
                        'resync_file_actual... the file name set in context form, else all files in common
                        For Each admp2 In admsub.Parameters
                            j = admp2.compare_to_parmno
                            admp3 = admsub2.GetParm(j)
                            If Not admp3 Is Nothing Then admp3.Value = admp2.Value
                            'added to force type to matching versions for complex types v1041
                            'similar code to #1602
                            If admp2.IsTypeParm Then
                                admp2.Value = convert_coltype(db0.db_group, db1.db_group, admp2.Value)
                                If Not admp3 Is Nothing Then admp3.Value = convert_coltype(db0.db_group, db1.db_group, admp3.Value)
                            End If
                        Next
                        adm_compare_generate_subobj_resync(objcomp, "c", db1, admsub2, objcomp.resync_file_actual, _
                             resync_err, Nothing, "", "")
                    End If
                Else
                    'existed in both, we may have to resync differences...
                    '1521-1526, contents must be ruled through generating either ALTER or CREATE DROP
                    If objcomp.resync_schema1 Then
                        For Each admp2 In admsub.Parameters
                            j = admp2.compare_to_parmno
                            admp3 = admsub2.GetParm(j)
                            If Not admp3 Is Nothing Then admp2.Value = parmarr(i0, j)
                        Next
                    Else
                        For Each admp2 In admsub.Parameters
                            j = admp2.compare_to_parmno
                            admp3 = admsub2.GetParm(j)
                            If Not admp3 Is Nothing Then admp3.Value = admp2.Value
                        Next
                    End If
                End If
            End If
            ' Both flags are reset for every row, so a "type" parameter can only affect "length"
            ' and "scale" when it comes before them in the parameter order.
            coltype1 = True
            coltype2 = True
            k = 0
            For Each admp2 In admsub.Parameters
                admp3 = admsub2.GetParm(admp2.compare_to_parmno)
                ' k is advanced before the skip checks below, so s(k) stays aligned with the
                ' parameter's position in the collection even when a parameter is skipped; the
                ' side-1 row fields must therefore arrive in admsub.Parameters order, while side-2
                ' fields are indexed by compare_to_parmno.
                k = k + 1
                pname = admp2.parmname
                j = admp2.compare_to_parmno
                If j = 0 Then Continue For 'Neither the parm name is defined nor the content is compared so neglect this parm
                If admp2.Do_Compare = "h" Then Continue For  '527/510 hide column, indicates that we have for instance comment in qset
                compar1 = s(k)
                If i0 > 0 Then
                    compar2 = parmarr(i0, j)
                Else
                    compar2 = ""  'empty because not found
                End If
                ' A parameter is compared when flagged "y", or when flagged "c" on a column or
                ' view object; everything else is listed but marked "Not compared".
                If Not (admp2.Do_Compare = "y" Or _
                (admp2.Do_Compare = "c" And use_compare_by_name)) Then
                    parmresult = ""
                    vcolstr = "Not compared"
                Else
                    If i0 = 0 Then
                        parmresult = "notok"
                        result = "notok"
                        vcolstr = "Not in " & objname & "2"
                        rstr0 = vcolstr
                    Else
                        compare_to_type = False
                        If use_compare_by_name Then
                            typecompval = True
                            'class compare of column properties for instance TYPE (since column has complex type VARCHAR 250 for instance)
                            Select Case LCase(pname)
                                'unable to compare if a type can not be detected (system types for instance)
                                'inserted as a result of proposal #342 - some column profiles were not accepted
                                Case "type"
                                    ' coltype1 and coltype2 are passed to compare_column_type
                                    ' here; length below is compared only while coltype1 is true
                                    ' and scale only while coltype2 is true, otherwise they show
                                    ' as "Not compared".
                                    typecompval = compare_column_type(db0, db1, db0.db_group, db1.db_group, compar1, compar2, coltype1, coltype2)
                                    If objcomp.gen_resync Then
                                        If objcomp.resync_schema1 Then
                                            admp2.Value = convert_coltype(db1.db_group, db0.db_group, compar2)
                                        Else
                                            If Not admp3 Is Nothing Then admp3.Value = convert_coltype(db0.db_group, db1.db_group, compar1)
                                        End If
                                    End If
                                Case "length", "len"
                                    If coltype1 Then
                                        typecompval = StrComp(compar1, compar2, CompareMethod.Text) = 0
                                    Else
                                        compare_to_type = True
                                    End If
                                Case "scale"
                                    If coltype2 Then
                                        ' A scale of "0" counts as empty, so "0" against "" is a
                                        ' match.
                                        typecompval = StrComp(IIf(compar1 = "0", "", compar1), IIf(compar2 = "0", "", compar2), CompareMethod.Text) = 0
                                    Else
                                        compare_to_type = True
                                    End If
                                ' For columns and views only name and def follow ignore_case;
                                ' every other property is always compared without regard to case.
                                Case "name", "def"
                                    'if ignore case parm in compare_column is set, the case has to be determined here
                                    If ignore_case Then
                                        typecompval = StrComp(compar1, compar2, CompareMethod.Text) = 0
                                    Else
                                        typecompval = compar1 = compar2
                                    End If
                                Case Else
                                    typecompval = StrComp(compar1, compar2, CompareMethod.Text) = 0
                            End Select
                        Else
                            'this is the standard which should work in general
                            If ignore_case Then
                                typecompval = StrComp(compar1, compar2, CompareMethod.Text) = 0
                            Else
                                typecompval = compar1 = compar2
                            End If
                        End If
                        'if compare_to_type is false here then the data is truly a match
                        If typecompval Then
                            'note: even if compared content matches, the contents may not be equal due to possible hidden properies
                            If compare_to_type Then
                                parmresult = ""  'empty for non-Compared
                                vcolstr = "Not compared"
                            Else
                                parmresult = "ok"
                                vcolstr = "Matching entry"
                            End If
                        Else
                            parmresult = "notok"
                            vcolstr = "Different entry"
                            result = "notok"  'parameter info is not the same
                            ' Collects the names of the differing parameters for this row, for
                            ' example "type, length".
                            rstr0 = rstr0 & IIf(rstr0 = "", "", ", ") & admp2.parmname
                            If objcomp.gen_resync And i0 > 0 Then
                                If objcomp.resync_schema1 Then
                                    adm_compare_generate_subobj_resync(objcomp, "a", db0, admsub, objcomp.resync_file_actual, _
                                         resync_err, admp2, compar1, compar2)
                                Else
                                    If Not admp3 Is Nothing Then
                                        adm_compare_generate_subobj_resync(objcomp, "a", db1, admsub2, objcomp.resync_file_actual, _
                                             resync_err, admp3, compar2, compar1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Each parameter adds five ChrW(4)-terminated fields (name, value 1, value 2,
                ' status text, result) and then one ChrW(3).
                rowstr = rowstr & pname & ChrW(4) & compar1 & ChrW(4) & compar2 & _
                    ChrW(4) & vcolstr & ChrW(4) & parmresult & ChrW(4) & ChrW(3)
                If admp2.Do_Compare = "c" Then
                    resmat2val = concat(resmat2val, compar1, ",")
                    resmatvals = concat(resmatvals, compar2, ",")
                End If
            Next
            ' Row layout: result, differing names or missing text, side-1 keys, side-2 keys and
            ' parameter fields, separated by ChrW(2); rows are ended by ChrW(1).
            s0 = result & ChrW(2) & rstr0 & ChrW(2) & resmat2val & ChrW(2) & resmatvals & ChrW(2) & rowstr
            resval = resval & s0 & ChrW(1)
            '#93 insert the rows that were found in source but not in target here
            If result <> "ok" Then
                ' diffvals holds the comma-joined key values of every row that differs, each
                ' followed by a comma, for example "7,ORDERS," for a row keyed on two parameters.
                diffvals = diffvals & resmat2val & ","
                ok = False
            End If
        Next i
        resmat2val = ""
        ' Side-2 rows left unmatched have no side-1 counterpart, so the first value and the side-1
        ' key list stay empty for them.
        compar1 = ""
        For i = 1 To vals2.Count
            result = "ok"
            rstr0 = ""
            resmatvals = ""
            rowstr = ""
            If Not cmp_matched(i) Then
                ok = False

                'the i row was not found in the first row so insert results in second table
                For j = 1 To parmcnt
                    admp2 = admsub.Parameters.Item(j)
                    pname = admp2.parmname
                    k = admp2.compare_to_parmno
                    If k = 0 Then Continue For 'compare_to_parmno or parmno may be considered - one works on the first object in admobj, one on the other
                    If admp2.Do_Compare = "h" Then Continue For  '527/510 hide column, indicates that we have for instance comment in qset
                    compar2 = parmarr(i, k)
                    ' Unlike the matched pass, only "y" parameters count as compared here; "c"
                    ' keys are listed but marked "Not compared".
                    If admp2.Do_Compare <> "y" Then
                        parmresult = ""
                        vcolstr = "Not compared"
                    Else
                        parmresult = "notok"
                        result = "notok"
                        vcolstr = "Not in " & objname & "1"
                        rstr0 = vcolstr
                    End If
                    rowstr = rowstr & pname & ChrW(4) & compar1 & ChrW(4) & compar2 & ChrW(4) & vcolstr & ChrW(4) & parmresult & ChrW(4) & ChrW(3)
                    If admp2.Do_Compare = "c" Then
                        resmatvals = concat(resmatvals, compar2, ",")
                    End If
                Next
                If objcomp.gen_resync Then
                    'resync parameters
                    k = 0
                    For Each admp2 In admsub.Parameters
                        k = k + 1
                        l = admp2.compare_to_parmno
                        admp3 = admsub2.GetParm(l)
                        'set values of objects to fit the other object here
                        If objcomp.resync_schema1 Then
                            admp2.Value = parmarr(i, l)
                            If admp2.IsTypeParm Then admp2.Value = convert_coltype(db1.db_group, db0.db_group, admp2.Value)
                        Else
                            If Not admp3 Is Nothing Then
                                admp3.Value = parmarr(i, l)
                            End If
                            'added to force type to matching versions for complex types v1041
                            'similar code to #1602
                            If admp2.IsTypeParm Then
                                admp2.Value = convert_coltype(db0.db_group, db1.db_group, admp2.Value)
                                If objcomp.resync_schema1 Then
                                    admp2.Value = convert_coltype(db1.db_group, db0.db_group, admp2.Value)
                                Else
                                    If Not admp3 Is Nothing Then admp3.Value = convert_coltype(db0.db_group, db1.db_group, admp3.Value)
                                End If
                            End If
                        End If

                    Next
                    If objcomp.resync_schema1 Then
                        adm_compare_generate_subobj_resync(objcomp, "c", db0, admsub, objcomp.resync_file_actual, _
                             resync_err, Nothing, "", "")
                    Else
                        adm_compare_generate_subobj_resync(objcomp, "d", db1, admsub2, objcomp.resync_file_actual, _
                             resync_err, Nothing, "", "")
                    End If
                End If
                s0 = result & ChrW(2) & rstr0 & ChrW(2) & resmat2val & ChrW(2) & resmatvals & ChrW(2) & rowstr
                resval = resval & s0 & ChrW(1)
                diffvals = diffvals & resmatvals & ","
            End If
        Next i
        ' The header row carries the overall ok or notok, then an empty second field, before the
        ' per-row results.
        resval = IIf(ok, "ok", "notok") & ChrW(2) & rstr & ChrW(2) & ChrW(1) & resval
        ' Compare_OK is 2 when neither side has any rows, 1 when every row matched and 0
        ' otherwise.
        If numvals_max = 0 Then
            admsub.Compare_OK = 2
        Else
            admsub.Compare_OK = IIf(ok, 1, 0)
        End If
        ' Compare_Result prefixes the returned text with the list of differing keys and a ChrW(1)
        ' separator.
        admsub.Compare_Result = diffvals & ChrW(1) & resval
        Return resval

' On any error the function logs it and returns an empty string, leaving Compare_OK and
' Compare_Result unchanged.
adm_compare_subobj_error:
        err_msg_simple("adm_compare_subobj", Err.Description, "")
        Return ""
    End Function
    Public Function adm_compare_subobj_obj_old(ByRef db0 As AQTDatabase, ByRef db1 As AQTDatabase, ByRef admsub As admobj, ByRef admsub2 As admobj, ByRef objval As String, ByRef objval2 As String, _
            ByRef objname As String, ByRef compare_by_name As Boolean, ByRef ignore_case As Boolean, ByVal objcomp As aqtobjcomp) As String
        'constructon started 20090802
    End Function
End Module
