Module sysadmin
    Public Function adm_compare_relobj_obj(ByRef db() As AQTDatabase, ByRef adm() As admobj, ByRef objname As String, ByRef relobj As admrelobj, ByRef relobj2 As admrelobj, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef ignore_case As Boolean, ByVal objcomp As aqtobjcomp) As String
        'compare two sets of objects based on their related objects
        Dim msg As String = ""
        Dim rownum As Short, colnum As Short, value As Short
        Dim objresults, compresults, compresults2 As String
        Dim aobj(1) As admobj
        Dim aobjcnt(1) As Short
        Dim relobjs1(,) As String
        Dim numrelobj1 As Integer, numcols1 As Integer
        Dim relobjs2(,) As String
        Dim numrelobj2 As Integer
        Dim numcols2 As Integer
        Dim mtchval(5) As Short
        Dim mtchval2(5) As Short
        Dim mtags As Short, mtags2 As Short, cnt As Short
        Dim mtch As Boolean
        Dim totmtch As Boolean
        Dim summary As String
        Dim nxtobjname, action, status, comp, comp2 As String
        Dim parmval As String
        Dim nxtobjdetail(4) As String
        Dim parm(4) As String
        Dim objparms(,) As String
        Dim subobj(1) As Collection
        Dim parmnames() As String
        Dim numparm1, numparm2 As Short
        Dim mtchd() As Boolean
        Dim method As String
        Dim use As Boolean
        Dim details As String = ""
        Dim summary2 As String = ""
        Dim objname2 As String
        Dim routine As String = "adm_compare_relobj_obj"
        Dim sessparm As admparm
        Dim maxrelobj As Short
        adm_compare_relobj_obj = ""
        ReDim relobjs1(1, 1)
        ReDim relobjs2(1, 1)
        ReDim parmnames(1)
        ReDim mtchd(1)
        ReDim objparms(1, 1)
        ReDim subobj(1)
        On Error GoTo oops
        summary = ""
        comp = ""
        aobj(0) = relobj.relobj 'get relevent object definition first db
        aobj(1) = relobj2.relobj 'second db
        'get the number of parms
        numparm1 = aobj(0).Parameters.Count
        numparm2 = aobj(1).Parameters.Count
        objname2 = "Comparing " + adm(0).fullname + ". "
        'build an array of related objects of the type specified. 
        If dbug Then mod_trace(routine, "---------->Getting list of related objects (" + objname + ")") 'trace if debug = true
        adm_get_relobject_list_obj(db(0), adm(0), relobj, stat, comabort) 'in routine
        'retrieve arrays of objects
        numrelobj1 = query_results_rows
        numcols1 = query_results_cols
        If numrelobj1 > 0 And numcols1 > 0 Then
            ReDim relobjs1(query_results_rows, query_results_cols)
            For rownum = 1 To query_results_rows
                For colnum = 1 To query_results_cols
                    relobjs1(rownum, colnum) = query_results(rownum, colnum)
                Next colnum
            Next rownum
        End If
        '
        adm_get_relobject_list_obj(db(1), adm(1), relobj2, stat, comabort) 'in routine
        'retrieve arrays of objects
        numrelobj2 = query_results_rows
        numcols2 = query_results_cols
        If numrelobj2 > 0 And numcols2 > 0 Then
            ReDim relobjs2(query_results_rows, query_results_cols)
            For rownum = 1 To query_results_rows
                For colnum = 1 To query_results_cols
                    relobjs2(rownum, colnum) = query_results(rownum, colnum)
                Next colnum
            Next rownum
        End If
        'mark matching just-in-case genresync is being called inside this routine
        If query_results_rows > 0 Then
            ReDim mtchd(query_results_rows) 'redimension and clear all pointers to matched objects
            ReDim objparms(query_results_rows, numparm2) 'and the saved parms
            ReDim parmnames(query_results_rows) 'and the objnames
            ReDim subobj(query_results_rows) 'clear all pointers to sub objects
        End If
        If dbug Then mod_trace(routine, "Number of " + adm_get_object_title_plural(objname) + " found is: db1=" + CStr(numrelobj1) + " db2=" + CStr(numrelobj2))
        maxrelobj = maxl(numrelobj1, numrelobj2)
        For rownum = 1 To numrelobj2
            'for each row in relobjs2
            For colnum = 1 To 4 'get parms - rel table only has 4 parms
                ' relobj2 maps each of the four parm slots to a result column; a zero or
                ' out-of-range column leaves that parm empty.
                value = relobj2(colnum)
                If value > 0 And value <= numcols2 Then aobj(1)(colnum) = relobjs2(rownum, value) Else aobj(1)(colnum) = ""
            Next colnum
            If dbug Then mod_trace(routine, "---------->Getting " + objname + " details for second database", CStr(rownum), aobj(1)(1), aobj(1)(2), aobj(1)(3), aobj(1)(4))
            adm_get_object_values_obj(db(1), aobj(1), stat, comabort, True, False, True, objname2, False, False)
            ' aobj(1) is reused for every row, so each db2 row's name, parm values and flattened
            ' sub objects are cached here and restored when that row is matched or reported.
            parmnames(rownum) = aobj(1).fullname 'save the objfullname (something more real than tname!)  'mod1.7
            For cnt = 1 To numparm2
                sessparm = CType(aobj(1).Parameters(cnt), admparm)
                objparms(rownum, cnt) = sessparm.Value
            Next
            subobj(rownum) = New Collection
            For Each sobj As admsubobj In aobj(1).SubObjects
                subobj(rownum).Add(sobj.flattened_object)
            Next
        Next rownum
        'first db
        parm(3) = ""
        mtags = 0
        For cnt = 1 To numparm1
            sessparm = CType(aobj(0).Parameters(cnt), admparm)
            comp = sessparm.Do_Compare
            ' Only parms marked "c" are match keys, and schema-type parms are dropped from the
            ' keys when schema names are ignored.
            If comp = "c" Then
                If Not (sessparm.Special_Type = "s" And objcomp.ignore_schema_names = True) Then
                    'this is a matching key
                    mtags = mtags + 1
                    ' mtchval is declared 0 to 5 and filled from 1, so at most five key parms fit.
                    mtchval(mtags) = cnt 'array points to parms that are being used as match-keys
                    parm(3) = parm(3) + sessparm.parmname + ","
                End If
            End If
        Next
        If dbug Then mod_trace(routine, "Matching on - db1: " + format_word("parm", mtags) + " parms=" + parm(3))
        '2nd db
        mtags2 = 0
        parm(3) = ""
        For cnt = 1 To numparm2
            sessparm = CType(aobj(1).Parameters(cnt), admparm)
            comp2 = sessparm.Do_Compare
            If comp2 = "c" Then
                If Not (sessparm.Special_Type = "s" And objcomp.ignore_schema_names = True) Then
                    'this is a matching key
                    mtags2 = mtags2 + 1
                    mtchval2(mtags2) = cnt 'array points to parms that are being used as match-keys
                    parm(3) = parm(3) + sessparm.parmname + ","
                End If
            End If
        Next
        If dbug Then mod_trace(routine, "Matching on - db2: " + format_word("parm", mtags2) + " parms=" + parm(3))
        'loop through all the objects on db1, trying not to repeat a comaprison
        details = ""
        totmtch = True 'value of this 'summary', used for cdb this_ok
        'let's process comparisions
        If dbug Then mod_trace(routine, "---------->Main processing loop. Numobj=" + CStr(numrelobj2))
        For rownum = 1 To numrelobj1 'db1
            ' Abort is checked once per db1 row and jumps straight to finished, skipping the
            ' db2-only pass, so the summary then holds only the rows done so far.
            If abort Or abort2 Then GoTo finished 'finished
            details = "" 'clear flag
            action = "ok"
            compresults = ""
            status = ""
            use = True
            For colnum = 1 To 4 'get parms - rel table only has 4 parms
                value = relobj(colnum)
                If value > 0 And value <= numcols1 Then aobj(0)(colnum) = relobjs1(rownum, value) Else aobj(0)(colnum) = ""
            Next colnum
            If dbug Then mod_trace(routine, "---------->Getting " + objname + " details for first database", CStr(rownum), aobj(0)(1), aobj(0)(2), aobj(0)(3), aobj(0)(4))
            adm_get_object_values_obj(db(0), aobj(0), stat, comabort, True, False, True, objname2, False, False)
            nxtobjname = aobj(0).fullname ' mod1.7
            If nxtobjname = "" Then nxtobjname = "(noname)"
            'look for a matching object in db2.
            value = 0 'no match
            comp = ""
            comp2 = ""
            For cnt = 1 To numrelobj2
                'loop through the target db trying to find the best match
                If mtchd(cnt) = False Then 'if this entry has no match
                    mtch = True 'assume a match
                    ' The nth key of db1 is checked against the nth key of db2, so both sides must
                    ' list their key parms in the same order.
                    For colnum = 1 To mtags 'for all fields being used for the compare
                        'load up the comparison to use
                        'the first is used for the check for a match, if they match then the second is used for the compare.
                        'normally both will be the same, but they can be munged using ObjectParmsExistDB2 mod 2.1
                        If aobj(0).ParmOK(mtchval(colnum)) Then
                            sessparm = CType(aobj(0).Parameters(mtchval(colnum)), admparm)
                            parmval = sessparm.Value 'this may not be what doubledash() needs!
                            comp2 = objparms(cnt, mtchval2(colnum))
                            ' Schema-type parms are never used to decide a match.
                            If sessparm.Special_Type <> "s" Then
                                comp = concat(comp, parmval, "*")
                                ' String.Compare returns nonzero when the strings differ, which
                                ' counts as True here.
                                If String.Compare(parmval, comp2, ignore_case) Then
                                    'no match 
                                    mtch = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next colnum
                    ' With no key parms the loop body never runs and mtch stays True, so rows pair
                    ' up purely by position.
                    If mtch Then
                        value = cnt
                        mtchd(cnt) = True 'mark a match
                        Exit For 'a suitable candidate was found!
                    End If
                End If
            Next cnt
            If value > 0 Then
                'load db2 details into the array incase we need to insert it
                For colnum = 1 To numparm2
                    sessparm = CType(aobj(1).Parameters(colnum), admparm)
                    sessparm.Value = objparms(value, colnum)
                Next colnum
                ' The saved db2 name replaces whatever the last db2 row in the caching loop left
                ' in aobj(1).
                aobj(1).fullname = parmnames(value) 'ver mod 1.7  mod1.9
                colnum = 0
                For Each sobj As admsubobj In aobj(1).SubObjects
                    colnum = colnum + 1
                    sobj.flattened_object = subobj(value).Item(colnum)
                Next
            Else
                'empty this target parms collection
                adm_clear_parms_obj(aobj(1))
            End If
            ' When nothing matched, cnt has run past the end, so the trace shows numrelobj2 + 1.
            If dbug Then mod_trace(routine, "Id=" + aobj(0).fullname, "Comp=" + comp, "Matched entry=" + CStr(cnt))
            adm_compare_one_obj(aobj, True, value > 0, ignore_case, objcomp, db) 'compare all parms
            objresults = aobj(0).Compare_Result
            split_two(objresults, Chr(01), method, details, True)
            If value = 0 Then
                method = "Not in " + objname + "2"
                use = False
                ' With resync_schema1 the db1-only entry is dropped from db1; otherwise it is
                ' copied into db2 under the db2 parent's schema and created there.
                If objcomp.gen_resync Then
                    If objcomp.resync_schema1 Then
                        adm_compare_generate_resync("d", db(0), aobj(0), objcomp, Nothing, "", "", Nothing, True, True) 'generate SQl for this
                    Else
                        adm_copy_entry_obj(db(0), db(1), aobj(0), aobj(1), "")
                        adm_replace_schemaname_in_parms(aobj(1), aobj(0).Schema, aobj(1).ParentObj.Schema)
                        aobj(1).Set_Schema_Name(db(1), aobj(1).ParentObj.Schema, aobj(0).Tname)
                        adm_compare_generate_resync("c", db(1), aobj(1), objcomp, Nothing, "", "", db(0), True, True) 'generate SQl for this errdec2.3
                    End If
                End If
            End If
            ' The ok/notok flag always comes from Compare_OK, replacing the earlier value.
            use = aobj(0).Compare_OK
            If Not use Then totmtch = False 'identical
            'note list must be in order id, item1match, item2match, itemadded, checksum(0 if not checked)
            'if match is true then method is null, if we didn't look for a match then method is false
            'if a column is added or removed, this must be reflected in wksdisplayd2_all.doubleclick
            'load up the 2nd object to put in the report later
            compresults2 = aobj(1).fullname
            If value > 0 And compresults2 = "" Then compresults2 = "(noname)"
            ' Record layout is flag, method, db1 name, db2 name and details, each followed by
            ' Chr(02); every record ends with Chr(01).
            compresults = IIf(use, "ok", "notok") & Chr(02) & method & Chr(02) & nxtobjname & Chr(02) & compresults2 & Chr(02) & details & Chr(02)
            summary2 = summary2 + compresults + Chr(01)
        Next rownum
        'now any left over in the targetdb are extra!
        adm_clear_parms_obj(aobj(0))
        For rownum = 1 To numrelobj2
            If mtchd(rownum) = False Then
                'this object needs to be added
                totmtch = False 'not identical
                For colnum = 1 To numparm2
                    sessparm = CType(aobj(1).Parameters(colnum), admparm)
                    sessparm.Value = objparms(rownum, colnum)   'load target object
                Next colnum
                ' Sub objects are restored by position, so SubObjects must come back in the same
                ' order as when they were saved.
                colnum = 0
                For Each sobj As admsubobj In aobj(1).SubObjects
                    colnum = colnum + 1
                    sobj.flattened_object = subobj(rownum).Item(colnum)
                Next
                aobj(1).fullname = parmnames(rownum) 'put it back to what it really was
                'ver1.60 give the new object a real name so we can use it in compare
                If Not aobj(1).Name_Parm Is Nothing Then   'ver2.33
                    aobj(1).Tname = aobj(1).Name_Parm.Value
                End If
                adm_compare_one_obj(aobj, False, True, ignore_case, objcomp, db)
                objresults = aobj(0).Compare_Result
                split_two(objresults, Chr(01), method, details, True)
                use = IIf(aobj(0).Compare_OK, 1, 0)
                If Not use Then totmtch = False 'not identical
                status = ""
                compresults2 = aobj(1).fullname
                If compresults2 = "" Then compresults2 = "(noname)"
                method = "Not in " + objname + "1"
                ' The db1 name field is left empty because this entry exists only in db2.
                compresults = "notok" + Chr(02) + method + Chr(02) + status + Chr(02) + compresults2 + Chr(02) + details + Chr(02)
                summary2 = summary2 + compresults + Chr(01)
                If objcomp.gen_resync Then
                    If objcomp.resync_schema1 Then
                        adm_copy_entry_obj(db(1), db(0), aobj(1), aobj(0), "")
                        adm_replace_schemaname_in_parms(aobj(0), aobj(1).Schema, aobj(0).ParentObj.Schema)
                        aobj(0).Set_Schema_Name(db(0), aobj(0).ParentObj.Schema, aobj(1).Tname)
                        adm_compare_generate_resync("c", db(0), aobj(0), objcomp, Nothing, "", "", db(1), True, True) 'generate SQl for this
                    Else
                        adm_compare_generate_resync("d", db(1), aobj(1), objcomp, Nothing, "", "", Nothing, True, True)
                    End If
                End If
            End If
        Next rownum
finished:
        ' Compare_OK is 2 when neither database has any entries, 1 when every entry matched and 0
        ' otherwise.
        If maxrelobj = 0 Then
            aobj(0).Compare_OK = 2
        Else
            aobj(0).Compare_OK = IIf(totmtch, 1, 0) 'change to ternery for vb6 compat.
        End If
        ' summary is still empty here, so Compare_Result is Chr(01) followed by summary2.
        aobj(0).Compare_Result = summary + Chr(01) + summary2
        adm_compare_relobj_obj = summary2
        Exit Function
' On error the message is reported and the function returns the empty string set at the start;
' Compare_OK and Compare_Result are not updated.
oops:
        msg = Err.Description
        err_msg_simple(routine, msg)
        Err.Description = msg
    End Function
End Module
