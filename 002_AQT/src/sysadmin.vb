Imports AQTAdmin

Partial Module sysadmin
    Public Const NUMENTRYSQL As Short = 10
    Public Const NUMOBJXREF As Short = 8

    Public adm_sql_entries As Collection

    'NB - these are saved on the script field so dont change the spelling
    Public Const ADM_MODE_NEW As String = "new"
    Public Const ADM_MODE_PROP As String = "prop"
    Public Const ADM_MODE_ALT As String = "alt"
    Public Const ADM_MODE_REDEF As String = "redef"
    Public Const ADM_MODE_OTHER As String = "oth"
    Public Const ADM_DROP As String = "drop"

    Public Const ADM_STATUS_NEW As String = "new"
    Public Const ADM_STATUS_EXISTING As String = "existing"
    Public Const ADM_STATUS_DELETED As String = "deleted"
    Public Const ADM_STATUS_ERROR As String = "error"
    Public Const ADM_STATUS_ALT As String = "alt"
    Public Const ADM_OBJ As String = "obj"
    Public Const ADM_MON As String = "mon"
    Public adm_link_cols, adm_link_return As String
    Public adm_qno, adm_colno As Short
    Public adm_func As String
    Public Const ADM_OBJ_NOT_FOUND As String = "AQT admin component cannot find the definition of object "
    Public Const nodata As String = "Data not available"
    Public Const UNKNOWN As String = "(unknown)"
    Public abortddl As Boolean


    Public BMnotok As Bitmap    ' This setting in the COMPARE_VALUE column means the value is different between the two objects
    Public BMzero As Bitmap
    Public BMnotcomp As Bitmap
    Public BMnormal As Bitmap

    ''' <summary>
    ''' Add the conditions in a given string to the where clause of the sql, ahead of any order by
    ''' </summary>
    ''' <param name="sql">The sql to be amended, it will be amended by reference!!</param>
    ''' <param name="wclause">The new conditions to be applied to the where clause, starting with and or where</param>
    Public Function adm_amend_where_clause(ByRef sql As String, wclause As String) As String
        Dim i As Integer
        ' On error the return value is the sql as it was passed in.
        adm_amend_where_clause = sql
        On Error GoTo errhand

        'If the sql has no where clause then start the new conditions with where, otherwise with and
        If InStr(1, sql, " where ", CompareMethod.Text) = 0 Then
            ' StartsWith is case-sensitive here, so only lower-case "and"/"where" prefixes are
            ' swapped, unlike the where search above.
            If wclause.StartsWith("and") Then wclause = "where " & wclause.Substring(3)
        Else
            If wclause.StartsWith("where") Then wclause = "and " & wclause.Substring(5)
        End If
        ' The last "order by", found in any case, marks where the conditions go. e.g. "select *
        ' from t order by a" with "and x=1" becomes "select * from t where x=1 order by a".
        i = InStrRev(sql, "order by", -1, CompareMethod.Text)
        If i = 0 Then
            sql = sql & " " & wclause
        Else
            sql = Left(sql, i - 1) & wclause & " " & Mid(sql, i)
        End If

        ' The caller's sql and the return value both hold the amended text.
        Return sql

errhand:
        Return adm_amend_where_clause
    End Function

    ''' <summary>
    ''' Clears values, Schema, Tname and fullname but keeps parameter names and ids.
    ''' </summary>
    Public Sub adm_clear_parms_obj(ByRef adm As admobj)
        'Will set all the parameters to "" but leave the names in place
        Dim adm_parm As admparm
        For Each adm_parm In adm.Parameters
            adm_parm.Value = ""
        Next
        adm.Schema = ""
        adm.Tname = ""
        adm.fullname = ""
    End Sub


    Private Function adm_compare_do_report_one(ByRef compare_detail As String, ByRef report_file As String, ByRef basemsg As String, ByRef onemsg As Boolean _
    , ByRef Name As String, ByRef objtype As String, ByRef subobjname As String, Optional ByRef numparms As Short = 0, Optional ByRef numdiff As Short = 0) As String
        Dim parms() As String
        Dim wordno As Short
        Dim sline, name2 As String
        ReDim parms(5)
        ' Each FIELDSEP item is one compared parameter. Split on ENTRYSEP, part 1 is the name,
        ' parts 2 and 3 are the two values, and part 5 is the status.
        words_count = splitup_line_simple(compare_detail, FIELDSEP, 1000, words, True, False, False, False, "", False, False, False)
        numparms = 0
        numdiff = 0
        name2 = ""
        sline = ""
        For wordno = 1 To words_count
            Call splitup_line_simple(words(wordno), ENTRYSEP, 5, parms, True, True, False, False, "", False, False, False)
            ' Any non-empty status counts as compared; only "notok" counts as a difference.
            If parms(5) <> "" Then numparms = numparms + 1
            If parms(5) = "notok" Then
                parms(2) = "'" & clean_text(parms(2), 100) & "'"
                parms(3) = "'" & clean_text(parms(3), 100) & "'"
                ' With onemsg all differences are gathered into one line. Otherwise there is one
                ' line per difference, joined with new lines.
                If onemsg Then
                    name2 = name2 & " " & parms(1) & _
                        " (val1=" & parms(2) & ",val2=" & parms(3) & ")"
                Else
                    numdiff = numdiff + 1 'say 1 if multiline
                    name2 = basemsg & parms(1) & _
                        " is different. Value1=" & parms(2) & " Value2=" & parms(3)
                    sline = concat(sline, name2, vbNewLine)
                End If
            End If
        Next
        ' In onemsg mode basemsg is prefixed once, and nothing is returned when there are no
        ' differences.
        If onemsg And name2 <> "" Then sline = basemsg & name2
        Return sline
    End Function

    Public Function adm_compare_record_difference(ByRef db As AQTDatabase, ByRef dbnum2 As Short, ByRef Schema As String, ByRef Name As String, ByRef schema2 As String, ByRef name2 As String, ByRef adm As admobj, ByRef adm2 As admobj, ByRef objtype As String, ByRef subobjname As String, ByRef difftype As Short, ByRef val1 As String, ByRef val2 As String) As String
        Return ""
    End Function

    Public Function adm_control_colour(ByRef enab As Boolean) As Color
        If enab = True Then
            Return Color.White
        Else
            Return Color.LightGray
        End If
    End Function

    Public Function adm_change_390_public(ByRef sql As String) As String
        'The title on procedures suggests the AT ALL LOCATIONS clause - fix this
        Return Replace(sql, "PUBLIC*", "PUBLIC AT ALL LOCATIONS", 1, -1, CompareMethod.Text)
    End Function
    Sub init_admin()
        'This initialises various parts of the admin code - should be called once at the start of AQT.
        On Error GoTo errhand
        adm_link_cols = ""
        adm_link_return = ""
        adm_qno = 0
        adm_colno = 0
        adm_func = ""
        adm_sql_entries = New Collection
        Exit Sub
errhand:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Function adm_combine_subobject_parts(ByRef numparts As Short, ByRef parts() As String, ByRef numcols As Short, ByRef numrows As Integer) As String
        'Given some sub object data from the editor - combine into one large string for storage against the flattened subobject value
        Dim i, j, reali, k As Short
        Dim allpts(,) As String
        Dim fields() As String
        Dim s, retstr As String

        Try
            retstr = ""
            ' Zero rows or zero columns returns "" without reading parts.
            If numrows = 0 Or numcols = 0 Then Return retstr

            ReDim allpts(numrows, numcols)
            ReDim fields(numcols)

            ' Parts are layered in order. Part 1 fills every cell, and later parts overwrite only
            ' cells where they hold a value. e.g. part 1 row "a","b" and part 2 row "","c" give
            ' "a","c".
            For j = 1 To numparts
                words_count = splitup_line_simple(parts(j), ENTRYSEP, CShort(numrows), words, True, True, False, False, "", False, False, False)

                For i = 1 To numrows
                    Call splitup_line_simple(words(i), FIELDSEP, 20, fields, True, False, False, False, "", False, False, False)
                    If j = 1 Then
                        reali = i
                    Else
                        reali = i
                    End If
                    For k = 1 To numcols
                        If j = 1 Then 'first parts so always add to the array
                            allpts(reali, k) = fields(k)
                        Else ' After the first part - only add information if it is not null
                            If fields(k) <> "" Then allpts(reali, k) = fields(k)
                        End If
                    Next
                Next
            Next

            s = ""
            For i = 1 To numrows
                For k = 1 To numcols
                    s = s & allpts(i, k)
                    If k < numcols Then s = s & FIELDSEP
                Next
                ' Fields in a row are joined by FIELDSEP with none trailing, and every row,
                ' including the last, ends with ENTRYSEP.
                s = s & ENTRYSEP
            Next
            retstr = s

        Catch ex As Exception
            If dbug Then Call mod_trace("adm_comb_subobj_parts", ex.Message, "", "", "", "", "", "", "")
            ' Any failure returns "" rather than a partly merged string.
            retstr = ""
        End Try
        Return retstr

    End Function

    ''' <summary>
    ''' Copies every field except that the two lists are copied item by item into the target's own
    ''' lists.
    ''' </summary>
    Public Sub adm_copy_action_obj(ByRef admact_from As admactionobj, ByRef admact_to As admactionobj)
        Dim s As String
        ' Lists are cleared first so the copy replaces rather than appends.
        admact_to.objtypes.Clear()
        For Each s In admact_from.objtypes
            admact_to.objtypes.Add(s)
        Next
        admact_to.title = admact_from.title
        admact_to.actiontype = admact_from.actiontype
        admact_to.menu_group = admact_from.menu_group
        admact_to.ShowIf = admact_from.ShowIf
        admact_to.image = admact_from.image
        admact_to.user_entry = admact_from.user_entry
        admact_to.system_entry = admact_from.system_entry
        admact_to.ActionParms.Clear()
        For Each s In admact_from.ActionParms
            admact_to.ActionParms.Add(s)
        Next
    End Sub
    Public Function adm_compare_action_obj(ByRef admobj1 As admactionobj, admobj2 As admactionobj, ByRef compare_all_parms As Boolean) As Boolean
        Dim i As Short
        Dim parm1, parm2 As String
        adm_compare_action_obj = False
        ' Either object missing means not equal.
        If admobj1 Is Nothing Or admobj2 Is Nothing Then Exit Function

        ' objtypes must match in count and in order, position by position.
        If admobj1.num_objtypes <> admobj2.num_objtypes Then Exit Function
        For i = 1 To admobj1.num_objtypes
            parm1 = admobj1.objtypes(i)
            parm2 = admobj2.objtypes(i)
            If parm1 = parm2 Then
            Else
                Exit Function
            End If
        Next
        If admobj1.title <> admobj2.title Then Exit Function
        If admobj1.actiontype <> admobj2.actiontype Then Exit Function
        If admobj1.menu_group <> admobj2.menu_group Then Exit Function
        If admobj1.ShowIf <> admobj2.ShowIf Then Exit Function
        If admobj1.image <> admobj2.image Then Exit Function
        If admobj1.ActionParm_Count <> admobj2.ActionParm_Count Then Exit Function
        For i = 1 To admobj1.ActionParm_Count

            parm1 = admobj1.ActionParms(i)
            parm2 = admobj2.ActionParms(i)
            ' Unless compare_all_parms is set, only parameters starting with "(" must match, and
            ' the others may differ.
            If compare_all_parms Or Left(parm1, 1) = "(" Then
                If parm1 = parm2 Then
                Else
                    Exit Function
                End If
            End If
        Next
        adm_compare_action_obj = True

    End Function

    Public Sub adm_copy_entry_obj(ByRef db_from As AQTDatabase, ByRef db_to As AQTDatabase, ByRef adm_from As admobj, ByRef adm_to As admobj, Optional ByVal type_mapping As String = "")
        'Given two admin objects of the same type copy the entries from one to the other
        'This is done when loading objects from aqt_config/system tables or loading from a file so do it in a separate pass
        Dim parmn, parmnsource As Short
        Dim adm_parm_to As admparm
        Dim adm_parm_from As admparm
        Dim subobj_to, subobj_from As admsubobj
        Dim itstr As String
        Dim methodname As String = "adm_copy_entry"
        Dim adm_subobj As admobj
        Dim adm_subobj_from As admobj
        Dim subobj_name As String
        Dim flat_obj_from As String


        On Error GoTo errhand
        If adm_from Is Nothing Or adm_to Is Nothing Then
            Exit Sub
        End If
        If dbug Then
            Call mod_trace(methodname, "Obj=" & adm_from.objname, "Name=" & adm_from.fullname, "", "", "", "", "", "")
        End If
        parmn = 0
        For Each adm_parm_to In adm_to.Parameters
            parmn = parmn + 1
            parmnsource = adm_get_parm_from_name_obj(adm_from, adm_parm_to.id, parmn)
            ' A target parameter with no matching id in the source is cleared, not left as it was.
            If parmnsource = 0 Then
                adm_parm_to.Value = ""
            Else
                adm_parm_from = adm_from.Parameters.Item(parmnsource)
                adm_parm_to.Value = adm_parm_from.Value
            End If

            Select Case adm_parm_to.Special_Type
                Case "s"
                    adm_to.Schema = adm_parm_to.Value
                Case "n"
                    adm_to.Tname = adm_parm_to.Value
                Case "p"
                    ' A parent-type parameter takes the parent's fullname in the target, not the
                    ' copied value, whenever a parent exists.
                    If Not adm_to.ParentObj Is Nothing Then adm_parm_to.Value = adm_to.ParentObj.fullname
            End Select

        Next
        ' fullname is rebuilt for the target database only after the loop, once Schema and Tname
        ' have been set from the "s" and "n" parameters.
        adm_to.fullname = get_tabname(db_to, adm_to.Schema, adm_to.Tname, True, "", False, True, "")

        'now do the subobjects
        For Each subobj_to In adm_to.SubObjects
            adm_subobj = subobj_to.subobj
            subobj_name = subobj_to.obj_name
            adm_subobj_from = Nothing
            flat_obj_from = ""
            For Each subobj_from In adm_from.SubObjects
                ' Sub-objects are paired by name, ignoring case, and the first match wins. With no
                ' match the source stays Nothing, the copy below returns "", and the target's
                ' flattened data is cleared.
                If StrComp(subobj_name, subobj_from.obj_name, CompareMethod.Text) = 0 Then
                    adm_subobj_from = subobj_from.subobj
                    flat_obj_from = subobj_from.flattened_object
                    Exit For
                End If
            Next

            'Copy the subobj from schema, replacing with the value in tosch
            If Not adm_subobj Is Nothing And Not adm_subobj Is Nothing Then
                subobj_to.flattened_object = adm_copy_entry_subobj_obj(adm_subobj_from, adm_subobj, flat_obj_from, db_from, db_to, type_mapping)
            End If
        Next
        adm_subobj = Nothing
        adm_subobj_from = Nothing
        Exit Sub

errhand:
        itstr = "adm_copy_entry"
        Call err_msg_simple(itstr, Err.Description, "")
        Exit Sub
        Resume Next
    End Sub

    Public Function adm_copy_entry_subobj_obj(ByRef adm_from As admobj, ByRef adm_to As admobj, ByRef flattenedobj As String, ByRef db_from As AQTDatabase, ByRef db_to As AQTDatabase, type_mapping As String) As String
        Dim parmn As Short
        Dim parmname As String
        Dim adm_parm_to As admparm
        Dim adm_parm_from As admparm
        Const methodname As String = "adm_copy_entry_subobj"
        Dim parmno() As Short
        Dim fromparm, toparm, this_entry, allentries As String
        Dim cw As Collection
        Dim len1, scale1 As String

        adm_copy_entry_subobj_obj = ""

        On Error GoTo errhand
        If adm_from Is Nothing Or adm_to Is Nothing Then
            Exit Function
        End If
        ' A target with no parameters gives "".
        If adm_to.Parameters.Count = 0 Then Exit Function

        'First - work out the position of the equivalent parameter in the from definition
        ReDim parmno(adm_to.Parameters.Count)
        For parmn = 1 To adm_to.Parameters.Count
            parmno(parmn) = adm_get_parm_from_name_obj(adm_from, adm_to.Parameters.Item(parmn).id, parmn)
        Next


        'NOW GO THROUGH ALL THE LINES IN THE FLATTENED OBJECT -each line is an entry row.
        allentries = ""
        cw = splitup_line_coll(flattenedobj, ENTRYSEP, True, False, False, "", False, False, False, False, False, False, False, False)
        For Each this_entry In cw

            ' This overwrites the parameter values of adm_from with this row's values, so adm_from
            ' is left holding the last row after the loop.
            unflatten_entry_to_parms_obj(this_entry, adm_from)

            'Now assign values as required
            toparm = ""
            len1 = ""
            scale1 = ""
            For parmn = 1 To adm_to.Parameters.Count
                If Not adm_from.ParmOK(parmno(parmn)) Then
                    fromparm = ""
                Else
                    adm_parm_from = adm_from.Parameters.Item(parmno(parmn))
                    fromparm = adm_parm_from.Value
                End If
                adm_parm_to = adm_to.Parameters.Item(parmn)
                parmname = adm_parm_to.parmname.ToLower()

                'Some parms which should not be handled the "default" way
                Select Case parmname
                    Case "name"
                        'dont copy the entry for generated columns
                        If fromparm.StartsWith("DB2_GENERATED") Then GoTo next_entry
                    Case "type"
                        'If copying from db2 390 and 400 types differ then use the converted type
                        Dim newtype, fromtype As String
                        newtype = "" : fromtype = fromparm
                        If type_mapping <> "" Then
                            'The child database group has a type mapping file - use this to convert the fromtype
                            newtype = convert_coltype_from_mapping(fromparm, type_mapping)
                        End If
                        If newtype = "" Then
                            fromparm = convert_coltype(db_from.db_group, db_to.db_group, fromparm)
                        Else
                            fromparm = newtype
                        End If
                        If db_from.db_group.typeconvs IsNot Nothing Then
                            ' Every matching typeconv is applied with no early exit, so the last
                            ' entry matching this target type and the original source type wins.
                            ' It overrides both the mapping file and the convert_coltype result.
                            For Each tc As AQTDBGroup.typeconv In db_from.db_group.typeconvs
                                If tc.to_db_type = db_to.aqt_type And tc.from_type = fromtype Then
                                    fromparm = tc.to_type
                                    len1 = tc.to_len
                                    scale1 = tc.to_dec
                                End If
                            Next
                        End If
                End Select
                ' len and scale only pick up the typeconv values when the type parameter comes
                ' earlier in the same row, because len1 and scale1 are set while handling "type"
                ' and are reset at the start of each row.
                If parmname.StartsWith("len") Then
                    If len1 <> "" Then
                        fromparm = len1
                    End If
                End If
                If parmname = "scale" Then
                    If scale1 <> "" Then
                        fromparm = scale1
                    End If
                End If

                toparm = toparm & fromparm & FIELDSEP
                adm_parm_to.Value = fromparm
            Next
            ' The trailing FIELDSEP is dropped, and every row, including the last, ends with
            ' ENTRYSEP.
            allentries = allentries & remove_last_char(toparm, FIELDSEP) & ENTRYSEP
next_entry:
        Next

        adm_copy_entry_subobj_obj = allentries
        Return adm_copy_entry_subobj_obj

' The return value is only assigned after the loop, so an error part way through returns "" rather
' than a partial result.
errhand:
        Call err_msg_simple(methodname, Err.Description, "")
        Return adm_copy_entry_subobj_obj
        Resume Next
        Return adm_copy_entry_subobj_obj
    End Function

    Public Function adm_compare_xg(ByRef db() As AQTDatabase, ByRef action_number() As Short, ByRef adm() As admobj _
    , ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef objname As String, ByRef xg As Xceed.Grid.GridControl _
    , ByRef compare_obj() As admobj, ByRef use_fullname As Boolean, ByRef do_report_title As Boolean, objcomp As aqtobjcomp _
    , single_compare As Boolean, report_file As String) As Boolean
        'Can be called in one of two ways:
        '1. From sysadmin_list - comparing data between two objects in the environment
        '2. From batch - comparing two objects
        'Code in here deals with differences in getting the objects for:
        '-using different schemas or names for each object
        '-whether to show selection lines or not
        '-whether filters to be applied or not
        '-i.e. keeping common code together.

        'What this does is to compare two objs and also to instruct admin to put the compare results into compare_obj()
        'Before this starts, xg must already been set up to have the rows in it that need to be filled in
        'Therefore, this code must be matched to allow for how the objects are ordered when this grid is set up.
        'e.g. when comparing sets of assoc objects - the user is warned that the xg grid might not work if the number
        ' of assocs is different in each case.
        'if not use_fullname then schema and object name are used separately.

        Dim subobjno, accno As Short
        Dim report_time As Double
        Dim sql As String
        Dim subobj As admsubobj
        Dim relobj, relobj2 As admrelobj
        Dim adm_subobj As admobj
        Dim compare_cols_by_name As Boolean
        Dim compare_ignorecase As Boolean
        Dim flat, flat2 As String
        Dim methodname As String = "adm_compare"
        Dim prefix As String
        On Error GoTo errhand
        ' Stays False if any step errors out.
        adm_compare_xg = False
        compare_cols_by_name = objcomp.compcols_by_name
        compare_ignorecase = objcomp.ignorecase

        'Replace report fields with values
        If report_file = "" Then report_file = export_replace_parms(objcomp.report_filename, adm(0).Schema, objname, "", False)
        abort2 = False

        ' Both objects and databases are stored on objcomp before any values are fetched or
        ' compared.
        For accno = 0 To 1
            objcomp.adm(accno) = adm(accno)
            objcomp.db(accno) = db(accno)
        Next
        If dbug Then Call mod_trace(methodname, "----------> Objname=" & adm(0).objname, "Parms1=" & adm(0)(1) & "," & adm(0)(2), "Parms2=" & adm(1)(1) & "," & adm(1)(2), "", "", "", "", "")

        prefix = "Comparing " & adm(0).fullname & ". "
        report_time = DateAndTime.Timer
        For accno = 0 To 1
            If dbug Then Call mod_trace(methodname, "----------> Get object values." & accno, "db=" & db(accno).name, "", "", "", "", "", "")
            ' Values for both objects are loaded before any comparison starts.
            Call adm_get_object_values_obj(db(accno), adm(accno), stat, comabort, True, False, True, prefix, True, False)

        Next accno
        report_time = DateAndTime.Timer - report_time

        'Write the report header
        If objcomp.do_report = True And report_file <> "" And do_report_title Then
            Call adm_compare_do_report_title_obj(report_file, compare_obj, "", objname, adm(0).fullname, adm(1).fullname _
            , db(0).name, db(1).name, False, objcomp, Not single_compare)
        End If

        'Compare main object parameters only (not sub objects)
        sql = adm_compare_one_obj(adm, True, True, compare_ignorecase, objcomp, db)

        'Compare all the sub objects (if both in agreement)
        For Each subobj In adm(0).SubObjects

            ' The abort flags are checked once per sub-object, so a cancel takes effect between
            ' sub-objects.
            If abort Or abort2 Then Exit For
            adm_subobj = subobj.subobj
            If adm_subobj Is Nothing Then Continue For
            If adm_subobj.compare_this = False Then Continue For
            subobjno = subobj.compare_to_subobjno

            'if the subobj has been removed, subobjno will be 0.
            If subobjno < 1 Or subobjno > adm(1).SubObjects.Count Then
                adm_subobj.Compare_OK = CStr(0)
                adm_subobj.Compare_Result = ""
                Continue For
            End If

            flat = subobj.flattened_object
            flat2 = adm(1).SubObjects.Item(subobjno).flattened_object
            adm_compare_subobj_obj(db(0), db(1), adm_subobj, adm(1).SubObjects.Item(subobjno).subobj, flat, flat2, objname _
                , compare_cols_by_name, compare_ignorecase, objcomp)
        Next

        'now do rel objects
        For Each relobj In adm(0).RelObjects
            If abort Or abort2 Then Exit For
            adm_subobj = relobj.relobj
            If adm_subobj Is Nothing Then Continue For
            If adm_subobj.compare_this = False Then Continue For
            subobjno = relobj.compare_to_relno

            'if the subobj has been removed, subobjno will be 0.
            If subobjno < 1 Or subobjno > adm(1).RelObjects.Count Then
                adm_subobj.Compare_OK = CStr(0)
                adm_subobj.Compare_Result = ""
                Continue For
            End If

            relobj2 = adm(1).RelObjects.Item(subobjno)
            adm_compare_relobj_obj(db, adm, objname, relobj, relobj2, stat, comabort, compare_ignorecase, objcomp)
        Next


        'We should have now completely tested objects- so get the comparison results from the returned string and put into the xg
        If use_fullname Then
            adm_compare_xg = adm_compare_set_result_xg(adm(0).fullname, adm(1).fullname, xg, compare_obj)
        Else
            adm_compare_xg = adm_compare_set_result_xg(adm(0).Tname, adm(1).Tname, xg, compare_obj)
        End If
        If objcomp.do_report = True And report_file <> "" Then
            Call adm_compare_do_report_obj(adm(0), adm(0).fullname, adm(1).fullname, compare_obj, report_file, objcomp)
        End If
        ' Only a single compare offers the resync file.
        If single_compare Then Call adm_show_resync_file(objcomp)

        Exit Function
errhand:
        Call err_msg_simple("adm_compare", Err.Description, "")
        Exit Function
        Resume Next
        Return adm_compare_xg
    End Function

    Public Sub adm_show_resync_file(objcomp As aqtobjcomp)
        Dim showfile As Boolean
        ' Nothing is shown in batch mode, when resync is off, or when the file size is not above
        ' zero.
        If batchmode = True Then Exit Sub
        If objcomp.gen_resync = False Then Exit Sub
        If FileSize(objcomp.resync_file) <= 0 Then Exit Sub
        ' 0 never, 1 ask, 2 always; any other value shows nothing.
        Select Case objcomp.resync_show_file
            Case 0 'Never
                showfile = False
            Case 1 'ask
                showfile = (MsgBox("Do you wish to view the Resync File?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
            Case 2 'Always
                showfile = True
        End Select
        If showfile = True Then edit_file(objcomp.resync_file, Nothing)

    End Sub

End Module
