Imports AQTAdv
Imports Microsoft.Win32.TaskScheduler

Partial Module sysadmin


''' <summary>
''' Builds a '+'-joined (or ', '-joined) list from one flattened subobject of adm, driven by a spec
''' such as subobj(ind,2): the text from "subobj" up to the first ")" is split at commas, so the
''' second field picks the output style and the third picks the subobject; returns an empty string
''' when the spec has no "subobj" or the subobject number exceeds adm.SubObjects.Count.
''' </summary>
Public Function adm_do_flattened_subobj_obj(ByRef adm As admobj, ByRef sourcespec As String) As String


    Dim len1 As Short

    Dim v() As String

    Dim ref_sql As String

    ReDim v(10)

    adm_do_flattened_subobj_obj = ""





    ' Case-insensitive search, so "SubObj" also matches.
    len1 = InStr(1, sourcespec, "subobj", CompareMethod.Text)
    If len1 = 0 Then Exit Function


    ref_sql = Mid(sourcespec, len1)
    ' When no closing parenthesis follows, the rest of the spec is kept as it is.
    len1 = InStr(ref_sql, ")", CompareMethod.Binary)
    If len1 > 1 Then
        ref_sql = Left(ref_sql, len1 - 1)
    End If

    ' Fills the words array declared outside this function; with subobj(ind,2) the fields are
    ' "subobj(ind", "ind" and "2", so only fields 2 and 3 are used here.
    words_count = splitup_line_simple(ref_sql, ",", 3, words, True, True, False, False, "", False, False, False)

    Dim [ctype] As String
    [ctype] = words(2)

    ' A missing or non-numeric number gives Val = 0 and falls back to the first subobject.
    Dim subobjno As Short = Val(words(3))
    If subobjno = 0 Then subobjno = 1

    If subobjno > adm.SubObjects.Count Then
        Exit Function
    End If

    Dim my_admsubobj As admsubobj

    my_admsubobj = adm.SubObjects(subobjno)

    Dim c2 As Microsoft.VisualBasic.Collection
    ' Entries of the flattened object are separated by Chr(4); each entry's own fields are
    ' separated by Chr(3) and are split into v below.
    c2 = splitup_line_coll(my_admsubobj.flattened_object, Chr(4), True, False, False, "", False, False, False, False, False, False, False, False)

    Dim x As String

    ref_sql = ""

    For Each x In c2
        splitup_line_simple(x, Chr(3), 10, v, True, False, False, False, "", False, False, False)


        ' Each entry contributes its first field (v(1), usually a name) or its second (v(2), an
        ' order or extra value), depending on ctype.
        Select Case [ctype]
            Case "ind" 'indexes
                ' Entries marked include are left out; the rest become +name for asc and -name for
                ' anything else, with no separator, so A asc and B desc give "+A-B".
                If LCase(v(2)) <> "include" Then
                    ref_sql &= IIf(LCase(v(2)) = "asc", "+", "-") & v(1)
                End If
            Case "fk"
                ref_sql &= IIf(ref_sql <> "", "+", "") & v(2)
            Case "list" 'UNIQUE TABLE CONSTRAINTS
                ref_sql &= IIf(ref_sql <> "", ", ", "") & v(1)
            Case "inc" 'register_join_keys
                ' The inverse of "ind": only the include entries are kept, joined by "+".
                If LCase(v(2)) = "include" Then ref_sql &= IIf(ref_sql <> "", "+", "") & v(1)
            Case "rep1"
                ' No separator is put between entries here; commas inside the field itself become
                ' "+", so "a,b" gives "a+b".
                ref_sql &= Replace(v(1), ",", "+")
            Case "rep2"
                ref_sql &= Replace(v(2), ",", "+")
            Case Else
                ref_sql &= IIf(ref_sql <> "", "+", "") & v(1)

        End Select
    Next

    adm_do_flattened_subobj_obj = ref_sql

End Function

''' <summary>
''' Lowercases and pluralizes a title: "alias" gives "aliases", "Box" gives "boxes", "table" gives
''' "tables", and a word already ending in "s" such as "class" is returned unchanged.
''' </summary>
Public Function adm_get_object_title_plural(ByVal s As String) As String
    'checkup on title caption generation - objects may have singlename assigned instead
    On Error Resume Next

    s = LCase(s)

    If s = "alias" Then
        s = s & "es"
    Else
        If Right(s, 1) = "x" Then
            s = s & "es"
        Else
            If Right(s, 1) <> "s" Then
                s = s & "s"
            End If
        End If
    End If
    Return s
End Function


''' <summary>
''' Returns the 1-based position of the parameter whose id equals pname (case-insensitive), or 0
''' when none matches; trythis is checked first as a likely position so the usual case avoids a full
''' scan.
''' </summary>
Public Function adm_get_parm_from_name_obj(ByRef adm As admobj, ByRef pname As String, ByRef trythis As Short) As Short
    Dim n As Short

    Dim p As admparm

    adm_get_parm_from_name_obj = 0
    If adm.ParmOK(trythis) = True Then
        p = adm.Parameters(trythis)
        If StrComp(p.id, pname, CompareMethod.Text) = 0 Then
            adm_get_parm_from_name_obj = trythis
            Exit Function
        End If
    End If
    ' The fallback counts positions from 1 in enumeration order and returns the first match.
    n = 0
    For Each p In adm.Parameters
        n = n + 1
        If StrComp(pname, p.id, CompareMethod.Text) = 0 Then
            adm_get_parm_from_name_obj = n
            Exit Function
        End If
    Next

End Function

''' <summary>
''' Matches on parmname rather than id, case-insensitively, and returns Nothing when no parameter
''' has that name.
''' </summary>
Public Function adm_get_parm_from_name(ByRef adm As admobj, ByRef pname As String) As admparm
    Dim p As admparm
    For Each p In adm.Parameters
        If StrComp(pname, p.parmname, CompareMethod.Text) = 0 Then
            adm_get_parm_from_name = p
            Exit Function
        End If
    Next p
    adm_get_parm_from_name = Nothing
End Function

''' <summary>
''' Runs a lookup query and returns the first column of its first row, or "" when it returns no
''' rows.
''' </summary>
Public Function adm_lookup_value(ByRef db As AQTDatabase, ByRef sql As String, ByRef dataval As String, ByRef parm1 As String, ByRef parm2 As String) As String
    Dim sql_parms As Short
    Dim ret_val As String

    ret_val = ""

    sql_parms = 0

    ' The module-level sql_parms_value array is filled from index 1 with only the non-empty extra
    ' parameters, so dataval always lands in the last used slot: with parm1 empty and parm2 "x",
    ' "x" goes to slot 1 and dataval to slot 2.
    If parm1 <> "" Then
        sql_parms = sql_parms + 1
        sql_parms_value(sql_parms) = parm1
    End If
    If parm2 <> "" Then
        sql_parms = sql_parms + 1
        sql_parms_value(sql_parms) = parm2
    End If
    sql_parms = sql_parms + 1
    sql_parms_value(sql_parms) = dataval
    ' The query results are read back from the shared query_results_basic array and its row count.
    disp_colinfo_array_basic(db, sql, Nothing, Nothing, False)
    If query_results_rows_basic > 0 Then ret_val = query_results_basic(1, 1)

    adm_lookup_value = ret_val
End Function

''' <summary>
''' Finds the action whose actionno equals entryno in the group's action list; returns Nothing for a
''' missing group or no match, and on an error reports it and also returns Nothing.
''' </summary>
Public Function adm_get_action(dbg As AQTDBGroup, entryno As Short) As admactionobj
    On Error GoTo rtn_error
    Dim admact As admactionobj


    adm_get_action = Nothing


    If dbg Is Nothing Then
        Exit Function
    End If

    For Each admact In dbg.actions.admactions
        If admact.actionno = entryno Then
            adm_get_action = admact
            Exit Function
        End If
    Next

    Exit Function
rtn_error:
    err_msg_simple("adm_get_action", Err.Description, "")


End Function


''' <summary>
''' Next action number is one more than the highest in use, so an empty list gives 1 and gaps left
''' by removed numbers are not reused.
''' </summary>
Public Function adm_get_new_action_no(dbg As AQTDBGroup) As Short
    Dim admact As admactionobj
    Dim max_action_no As Short

    max_action_no = 0
    For Each admact In dbg.actions.admactions
        If admact.actionno > max_action_no Then max_action_no = admact.actionno
    Next
    adm_get_new_action_no = max_action_no + 1
End Function

''' <summary>
''' Resolves an action's image name by its number; returns Nothing when no action has that number.
''' </summary>
Public Function admin_get_image(ByRef dbg As AQTDBGroup, ByRef entryno As Short) As String

    Dim image As String

    admin_get_image = Nothing


    Dim admact As admactionobj
    admact = adm_get_action(dbg, entryno)


    If admact Is Nothing Then Exit Function


    image = admact.image
    If image <> "" Then
        admin_get_image = image
        Exit Function
    End If

    'v1.2 fixup missing images - first check for new - use same image as obj
    If admact.menu_group = "new" Then
        admin_get_image = adm_get_one_parm_obj(admact, ADM_OBJ)
    Else
        admin_get_image = LCase(admact.title)
    End If

    ' Primary-key titles share the generic key image.
    If admin_get_image = "primary key" Or admin_get_image = "pk" Then
        admin_get_image = "key"
    End If

End Function

''' <summary>
''' Same resolution as the overload above, but for an action already in hand, which is dereferenced
''' without a Nothing check; here groups starting with "ddl" also take the ADM_OBJ parameter value,
''' not only "new".
''' </summary>
Public Function admin_get_image(ByRef admact As admactionobj) As String

    Dim image As String


    image = admact.image
    If image <> "" Then
        admin_get_image = image
        Exit Function
    End If

    'v1.2 fixup missing images - first check for new - use same image as obj
    If admact.menu_group = "new" Or admact.menu_group.StartsWith("ddl") Then
        admin_get_image = adm_get_one_parm_obj(admact, ADM_OBJ)
    Else
        admin_get_image = LCase(admact.title)
    End If

    If admin_get_image = "primary key" Or admin_get_image = "pk" Then
        admin_get_image = "key"
    End If

    Exit Function
End Function


''' <summary>
''' Rebuilds actions with every titled action that lists objtype among its object types and whose
''' ShowIf condition, if any, holds.
''' </summary>
Public Sub get_actions_for_obj(ByRef db As AQTDatabase, ByRef objtype As String, ByRef actions As Microsoft.VisualBasic.Collection)
    Dim admact As admactionobj

    Dim objs As String

    If db Is Nothing Then Exit Sub

    ' Cleared before the admactions check, so a group without actions leaves the caller an empty
    ' collection; a missing db leaves it untouched.
    actions.Clear()

    If db.db_group.actions.admactions Is Nothing Then Exit Sub


    For Each admact In db.db_group.actions.admactions

        For Each objs In admact.objtypes
            If objs = objtype And admact.title <> "" Then


                'v1.2 add condition object
                If admact.ShowIf <> "" Then
                    If adm_showif(db, admact.ShowIf, Nothing) = False Then
                        GoTo next_action
                    End If
                End If

                ' A user entry whose title matches a system entry already collected is not added;
                ' it is linked to that system entry instead, so only system entries that come
                ' earlier in the list can absorb a user entry.
                If admact.user_entry = True Then
                    Dim system_action As admactionobj
                    For Each system_action In actions
                        If system_action.user_entry = False Then
                            If admact.title = system_action.title Then
                                admact.system_entry = system_action
                                ' Jumps past the inner loop straight to the next action.
                                GoTo next_action
                            End If
                        End If
                    Next
                End If
                actions.Add(admact)
            End If

        Next
next_action:
    Next

End Sub

''' <summary>
''' Rebuilds actions with the "new" menu-group actions, skipping those with no object type or whose
''' first object type is ADM_OBJ.
''' </summary>
Public Sub get_actions_new(ByRef db As AQTDatabase, actions As Microsoft.VisualBasic.Collection)
    Dim admact As admactionobj

    actions.Clear()


    For Each admact In db.db_group.actions.admactions

        If admact.menu_group = "new" Then

            If admact.objtypes.Count = 0 Then Continue For
            If admact.objtypes(1) = ADM_OBJ Then Continue For

            'v1.2 add condition object
            If admact.ShowIf <> "" Then
                If adm_showif(db, admact.ShowIf, Nothing) = False Then
                    GoTo next_action
                End If
            End If

            ' A user entry with the same title as a system entry already collected is dropped
            ' here, without being linked as in get_actions_for_obj.
            If admact.user_entry = True Then
                Dim system_action As admactionobj
                For Each system_action In actions
                    If Not (system_action Is Nothing) And (system_action.user_entry = False) Then
                        If admact.title = system_action.title Then
                            GoTo next_action
                        End If
                    End If
                Next
            End If
            actions.Add(admact)

        End If
next_action:
    Next

End Sub
''' <summary>
''' Same filtering as get_actions_new, but for the "ddl_all" menu group, returned as a fresh
''' collection.
''' </summary>
Public Function get_actions_ddl_all(ByRef db As AQTDatabase) As Microsoft.VisualBasic.Collection
    Dim admact As admactionobj

    get_actions_ddl_all = New Microsoft.VisualBasic.Collection

    For Each admact In db.db_group.actions.admactions

        If admact.menu_group = "ddl_all" Then

            If admact.objtypes.Count = 0 Then Continue For
            If admact.objtypes(1) = ADM_OBJ Then Continue For

            'v1.2 add condition object
            If admact.ShowIf <> "" Then
                If adm_showif(db, admact.ShowIf, Nothing) = False Then
                    GoTo next_action
                End If
            End If

            If admact.user_entry = True Then
                Dim system_action As admactionobj
                For Each system_action In get_actions_ddl_all
                    If Not (system_action Is Nothing) And (system_action.user_entry = False) Then
                        If admact.title = system_action.title Then
                            GoTo next_action
                        End If
                    End If
                Next

            End If
            get_actions_ddl_all.Add(admact)

        End If
next_action:
    Next

End Function


''' <summary>
''' Tells whether two column type names denote the same type, possibly across different DBMSs, and
''' reports through has_len and has_scale whether coltype1 takes a length and scale in dbg1 (both
''' stay True when the type is unknown there).
''' </summary>
Public Function compare_column_type(ByRef db1 As AQTDatabase, ByRef db2 As AQTDatabase, dbg1 As AQTDBGroup, dbg2 As AQTDBGroup, ByRef coltype1 As String, ByRef coltype2 As String, ByRef has_len As Boolean, ByRef has_scale As Boolean) As Boolean
    Dim xcoltype1 As String
    Dim xcoltype2 As String

    xcoltype1 = ""
    has_len = True
    has_scale = True


    Dim coltcb As ODBC_ColType
    coltcb = get_column_typeno(dbg1, coltype1)
    If Not (coltcb Is Nothing) Then
        has_len = coltcb.has_length
        has_scale = coltcb.has_scale
    End If


    ' Within one group or one DBMS, a plain case-insensitive name comparison decides.
    If Object.Equals(dbg1, dbg2) Or db1.dbms_name = db2.dbms_name Then
        compare_column_type = StrComp(coltype1, coltype2, CompareMethod.Text) = 0
    Else
        ' Across DBMSs the checks go from cheap to broad: exact name, coltype2 mapped into dbg1's
        ' types, coltype1 mapped into dbg2's types, and finally the two mapped names compared; the
        ' first match wins.
        compare_column_type = StrComp(coltype1, coltype2, CompareMethod.Text) = 0
        If compare_column_type = False Then
            xcoltype2 = convert_coltype(dbg2, dbg1, coltype2)
            compare_column_type = StrComp(adm_fiddle_coltype(coltype1), adm_fiddle_coltype(xcoltype2), CompareMethod.Text) = 0
        End If
        If compare_column_type = False Then
            xcoltype1 = convert_coltype(dbg1, dbg2, coltype1)
            compare_column_type = StrComp(adm_fiddle_coltype(xcoltype1), adm_fiddle_coltype(coltype2), CompareMethod.Text) = 0
        End If
        If compare_column_type = False Then
            ' Both mapped names are set by this point, because the two checks above ran before it.
            compare_column_type = StrComp(xcoltype1, xcoltype2, CompareMethod.Text) = 0

        End If

    End If

End Function

''' <summary>
''' Returns the name from_coltype should have in to_db: unchanged within one group or DBMS,
''' otherwise mapped through its data type number; coltype2, has_len and has_scale are not used.
''' </summary>
Public Function convert_column_type(ByRef from_db As AQTDatabase, ByRef to_db As AQTDatabase, ByRef from_coltype As String, ByRef coltype2 As String, ByRef has_len As Boolean, ByRef has_scale As Boolean) As String
    If Object.Equals(from_db.db_group, to_db.db_group) Or from_db.dbms_name = to_db.dbms_name Then
        convert_column_type = from_coltype
    Else
        ' The lookup result is used without a Nothing check, so from_coltype is expected to be
        ' known to the source group.
        Dim coltcb As ODBC_ColType = get_column_typeno(from_db.db_group, from_coltype)
        convert_column_type = col_type(to_db.db_group, coltcb.dtype, False)
    End If

End Function

''' <summary>
''' Replaces the action's object types with up to five comma-separated values from val_Renamed,
''' skipping empty ones; "tab,view" gives the types tab and view.
''' </summary>
Public Sub set_admin_action_objtype(act As AQTCfgActions, admact As admactionobj, ByRef val_Renamed As String)
    Dim n As Short
    Dim i As Short
    Dim words(10) As String

    If admact Is Nothing Then Exit Sub

    admact.objtypes.Clear()
    n = splitup_line_simple(val_Renamed, ",", 5, words, True, True, False, False, "", False, False, False)
    For i = 1 To n
        If words(i) <> "" Then admact.objtypes.Add(words(i))
        ' Listing ADM_MON marks the whole action set as having a monitor; this only ever sets the
        ' flag, never clears it.
        If words(i) = ADM_MON Then act.has_monitor = True
    Next


End Sub

''' <summary>
''' Stores the object's identifying values in slots 1 to 8 of pass_parms (slot 0 is unused), so the
''' array must reach index 8; adm_get_passparms later reads them by these positions.
''' </summary>
Public Sub adm_set_passparms(ByRef pass_parms() As String, ByRef creator As String, ByRef Tname As String, ByRef fullname As String, Optional ByRef creator_id As String = "", Optional ByRef tname_id As String = "", Optional ByRef sql As String = "", Optional ByRef switchdb As String = "", Optional ByRef tname_id2 As String = "")
    pass_parms(1) = creator
    pass_parms(2) = Tname
    pass_parms(3) = fullname
    pass_parms(4) = creator_id
    pass_parms(5) = tname_id
    pass_parms(6) = sql
    pass_parms(7) = switchdb
    pass_parms(8) = tname_id2

    ' The debug trace lists only the non-empty values.
    If dbug = True Then
        Dim trace_txt As String

        trace_txt = ""
        If creator <> "" Then trace_txt = trace_txt & "creator=" & creator & ";"
        If Tname <> "" Then trace_txt = trace_txt & "tname=" & Tname & ";"
        If fullname <> "" Then trace_txt = trace_txt & "fullname=" & fullname & ";"
        If creator_id <> "" Then trace_txt = trace_txt & "creator_id=" & creator_id & ";"
        If tname_id <> "" Then trace_txt = trace_txt & "tname_id=" & tname_id & ";"
        If sql <> "" Then trace_txt = trace_txt & "sql=" & sql & ";"
        If switchdb <> "" Then trace_txt = trace_txt & "switchdb=" & switchdb & ";"
        If tname_id2 <> "" Then trace_txt = trace_txt & "tname_id2=" & tname_id2 & ";"

        mod_trace("adm_set_pass_parms", trace_txt, "", "", "", "", "", "", "")
    End If

End Sub

''' <summary>
''' Copies the saved pass_parms into the five parameters of adm, either directly or through the
''' object's parameter template.
''' </summary>
Public Sub adm_get_passparms(ByRef adm As admobj, ByRef pass_parms() As String, ByVal right_grid As String)
    Dim pt As String
    Dim s1 As String
    Dim s2 As String

    Dim i As Short

    Dim thisone(5) As String

    If adm Is Nothing Then Exit Sub

    pt = adm.ParmsProperty
    ' The right-grid template ParmsR is used only when right_grid converts to True and ParmsR is
    ' set; right_grid must be text CBool accepts, such as "True", "False" or a number.
    If CBool(right_grid) And adm.ParmsR <> "" Then
        pt = adm.ParmsR
    End If

    ' Without a template, the first five saved values go straight into parameters 1 to 5, in
    ' order.
    If pt = "" Then
        For i = 1 To 5
            thisone(i) = ""
            adm(i) = pass_parms(i)
        Next
    Else
        pt = removebrak(pt)

        splitup_line_simple(pt, ",", 5, thisone, True, True, False, False, "", False, False, False)
        For i = 1 To 5
            ' Each template field may combine placeholders: with schema dbo and name orders,
            ' "<schema>.<name>" becomes "dbo.orders"; a field without placeholders passes through
            ' as literal text.
            s1 = Replace(thisone(i), "<schema>", pass_parms(1))
            s1 = Replace(s1, "<name>", pass_parms(2))
            s1 = Replace(s1, "<fullname>", pass_parms(3))
            s1 = Replace(s1, "<schema_id>", pass_parms(4))
            s1 = Replace(s1, "<name_id>", pass_parms(5))
            s1 = Replace(s1, "<sql>", pass_parms(6))
            s1 = Replace(s1, "<dbs>", pass_parms(7))
            s1 = Replace(s1, "<name_id2>", pass_parms(8))
            adm(i) = s1
        Next i
    End If


    If dbug = True Then
        s2 = ""
        For i = 1 To 5
            If thisone(i) <> "" Or adm(i) <> "" Then
                s2 = s2 & "parm" & i & "=" & IIf(thisone(i) <> "", thisone(i) & "=", "") & adm(i) & ";"
            End If
        Next i
        mod_trace("adm_pass_parms", adm.Caption, adm.ParmsProperty, s2, pt, "", "", "", "")
    End If


End Sub


''' <summary>
''' Sets the five parameters of adm directly from the given values, using only ParmsProperty as the
''' template (never ParmsR).
''' </summary>
Public Sub adm_set_passobject_parms_obj(ByRef adm As admobj, ByRef creator As String, ByRef Tname As String, ByRef fullname As String, Optional ByRef creator_id As String = "", Optional ByRef tname_id As String = "", Optional ByRef sql As String = "", Optional ByRef switchdb As String = "", Optional ByRef tname_id2 As String = "")
    Dim pt As String
    Dim thisone(5) As String
    Dim n As Short

    If adm Is Nothing Then Exit Sub


    pt = adm.ParmsProperty
    ' Without a template only the schema and name are passed, as parameters 1 and 2, and
    ' parameters 3 to 5 are cleared; adm_get_passparms instead copies the full name and ids too.
    If pt = "" Then
        thisone(1) = creator
        thisone(2) = Tname
        thisone(3) = ""
        thisone(4) = ""
        thisone(5) = ""
    Else
        pt = removebrak(pt)

        splitup_line_simple(pt, ",", 5, thisone, True, True, False, False, "", False, False, False)
        For n = 1 To 5
            thisone(n) = Replace(thisone(n), "<schema>", creator)
            thisone(n) = Replace(thisone(n), "<name>", Tname)
            thisone(n) = Replace(thisone(n), "<schema_id>", creator_id)
            thisone(n) = Replace(thisone(n), "<name_id>", tname_id)
            thisone(n) = Replace(thisone(n), "<fullname>", fullname)
            thisone(n) = Replace(thisone(n), "<sql>", sql)
            thisone(n) = Replace(thisone(n), "<dbs>", switchdb)
            thisone(n) = Replace(thisone(n), "<name_id2>", tname_id2)
        Next
    End If
    ' All five parameters are overwritten, so values left from an earlier object do not carry
    ' over.
    For n = 1 To 5
        adm(n) = thisone(n)
    Next
End Sub

End Module
