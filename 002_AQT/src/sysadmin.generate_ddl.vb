' Builds DDL scripts for administered database objects in two ways. adm_gen_ddl_obj returns the
' script as flat text and can copy an object definition from a source database group to a target
' one. adm_gen_ddl_fromgrid_obj instead appends titled lines to the shared adm_sql_entries list
' through adm_sqlline. Both follow the same order: load or reuse the admobj, emit an optional drop
' and a title, expand sub-objects, handle inline related objects, generate each SQL series, add
' authorities, and then add the remaining related objects. Both report errors through
' err_msg_simple and return whatever text has been built up to that point.
Imports AQTDBInterface

Partial Module sysadmin

#Region " Objects "

#End Region 'Variables

#Region " Definitions and Delegates "

    ''' <summary>
    ''' Returns the DDL for one object as text. Several ByRef arguments are written back to the
    ''' caller: adm when it is loaded here, action_number when it is looked up, target_db when it
    ''' defaults to db, and dopt.delim when it is empty. Related objects flagged gen_at_end or
    ''' is_parent are not added to the returned text; their DDL is left in each rel_obj.genned_sql
    ''' for the caller to place.
    ''' </summary>
    Public Function adm_gen_ddl_obj(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, ByRef objname As String, ByRef action_number As Short,
                                    ByRef adm As admobj, ByRef datasource As String,
                                    ByRef dopt As ddl_options, ByVal top_level_object As Boolean, ByRef gen_auths As Boolean,
                                    ByRef parm1 As String, ByRef parm2 As String, ByRef parm3 As String, ByRef parm4 As String,
                                    ByRef stat As ToolStripStatusLabel, ByRef comabort As Button,
                                    ByRef incmain As Boolean, ByRef how_to_gen_related_objects As Integer, ByRef basemsg As String,
                                    ByRef target_db as AQTDatabase, Optional ByRef get_object_values As Boolean = True,
                                    Optional inline_object as boolean = false, Optional inc_title as boolean = true) As String
        'dim adm as admobj  passed in if top-level calling this; else nothing
        'target_db could be nothing 

        On Error GoTo Error_
        Const sub_name As String = "adm_gen_ddl"
        Dim list_gened As Boolean = False
        Dim sql, title, act_title As String
        Dim sgSqlSeriesOnly As String
        Dim SQLParms(4) As String
        Dim stime, rel_obj_start_time, rel_obj_list_start_time, subobj_start_time As Single
        Dim target_adm As admobj
        Dim sqlseries As admsql
        Dim rel_obj As admrelobj
        Dim objaction As admactionobj
        Dim chk_exists As Boolean = False
        Dim act_num As Short
        Dim require_drop_sql As Boolean = False
        Dim str1 As String = ""

        ' The function value stays empty until the final assignment, so an abort, a lookup failure
        ' or an error before that point all return the empty string.
        adm_gen_ddl_obj = ""
        title = ""
        stime = DateAndTime.Timer
        If abortddl Then Return adm_gen_ddl_obj

        ' The drop statement is written commented out, so its terminator is commented too. With
        ' delim "go", str1 is "--go" and the drop line reads "--<drop sql>--go". str1 is taken
        ' from the delimiter as passed in, before the ";" default below is applied.
        If StrComp(dopt.delim, "go", CompareMethod.Text) = 0 Then
            str1 = "--" & dopt.delim
        Else
            str1 = dopt.delim
        End If
        'get action title
        objaction = adm_get_action(db.db_group, action_number)
        If objaction IsNot Nothing Then
            act_title = objaction.title
        Else
            act_title = ""
        End If
        
        If dopt.delim = "" Then
            dopt.delim = ";"
        End If

        ' With no admobj supplied, the action is resolved from the object name when action_number
        ' is 0. The full definition is then loaded; either lookup failing shows a message and
        ' returns empty text.
        If adm Is Nothing Then
            If action_number = 0 Then
                action_number = adm_get_action_for_obj(db, dbg, objname)
                If action_number = 0 Then
                    MsgBox(ADM_OBJ_NOT_FOUND & objname)
                    Return adm_gen_ddl_obj
                End If
            End If
            adm = New admobj()
            'note the top-level sub object may not be 
            'needed; this logic might be better placed after we check the source and target 
            'and gen full details only if copying

            If Not adm.get_parms(db.db_group, db, action_number, True, False, True, True, 0, True, "") Then
                MsgBox(ADM_OBJ_NOT_FOUND & objname)
                Return adm_gen_ddl_obj
            End If
        End If

        'make sure we are using the passed-in relevant parameter values
        adm_setup_parms_obj(adm, parm1, parm2, parm3, parm4, "", "")
        If target_db Is Nothing Then
            target_db = db
        End If


        ' In the same database group the source definition serves as the target, and list_gened
        ' marks that no copy is needed. A different group loads the target's own action
        ' definition, which adm_copy_entry_obj later fills from the source using dopt.typemapping.
        If Object.Equals(db.db_group, target_db.db_group) Then
            'when copying frm one object to another in same dbs adm will already be a copy of the source from the get_parms
            'otherwise, we have to request the full object info for the target
            list_gened = True
            target_adm = adm

        Else
            act_num = adm_get_action_for_obj(target_db, target_db.db_group, objname)
            If act_num = 0 Then
                MsgBox(ADM_OBJ_NOT_FOUND & objname & " in database " & target_db.name)
                Return adm_gen_ddl_obj
            End If

            target_adm = New admobj()
            'note the top-level sub object may not be 
            'needed; this logic might be better placed after we check the source and target 
            'and gen full details only if copying
            If Not target_adm.get_parms(target_db.db_group, target_db, act_num, True, False, True, True, 0, True, "") Then
                MsgBox(ADM_OBJ_NOT_FOUND & objname & " in database " & target_db.name)
                Return adm_gen_ddl_obj
            End If
        End If

        If Module1.dbug Then
            mod_trace(sub_name, "", "", "", "", "", "", "", "")
            mod_trace(sub_name, "ObjName=" & adm.objname, "Name=" & adm.fullname, "Parms=" & parm1 & " " & parm2 & " " & parm3, "", "", "", "", "")
        End If

        'set the name title seq Parms
        subobj_start_time = DateAndTime.Timer
        ' Reads the object's current values from the source database into adm before anything is
        ' generated; callers that have already loaded them pass get_object_values False.
        If get_object_values Then
            adm_get_object_values_obj(db, adm, stat, comabort, True, False, True, _
                                   basemsg, False, True)
        End If

        subobj_start_time = DateAndTime.Timer - subobj_start_time


        If Not list_gened Then 'when list_gened is true target_adm = adm and no need to force to command target

            'when copying object mode does not filter keyatts by isdisplayable or isparameter
            adm_copy_entry_obj(db, target_db, adm, target_adm, dopt.typemapping)
        End If

        Dim rel_obj_time, rel_obj_stamp, gen_start_time As Single
        ' incmain controls only the object's own DDL: the title, the commented drop, the SQL
        ' series and the inline related objects. Authorities and non-inline related objects below
        ' are still generated when it is False.
        If incmain Then

            If Not inline_object And inc_title Then
                title = adm_gen_title_obj(db, target_adm, "Create ", "")

                ' gen72 wraps every emitted block at 70 characters via split_to_len.
                If dopt.gen72 Then
                    title = split_to_len(title, 70)
                End If
                If Len(title) > 0 Then
                    title &= vbCrLf
                End If

            End If

            If dopt.gendropddl Then
                sgSqlSeriesOnly = target_adm.DelSQL
                sql = adm_gen_sql_obj(target_db, sgSqlSeriesOnly, target_adm, chk_exists, require_drop_sql, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                If Len(sql) > 0 Then
                    title &= "--" & sql & str1 & vbCrLf
                End If
            End If


            'Related objects
            rel_obj_start_time = DateAndTime.Timer
            ' Related objects marked gen_inline are generated first and stored on the rel_obj
            ' rather than in the returned text, so their flattened DDL can be placed ahead of the
            ' object's own SQL.
            adm_gen_ddl_subobject_obj(target_db, target_adm, dopt)
            rel_obj_start_time = DateAndTime.Timer - rel_obj_start_time

            rel_obj_stamp = DateAndTime.Timer
            For Each rel_obj In adm.RelObjects
                If rel_obj.gen_inline Then
                    'we have to create the object here as this function returns flat text
                    'becaue the data is flattened and appended to the start of views
                    rel_obj.genned_sql = adm_gen_ddl_related(adm, rel_obj, db, comabort, stat, basemsg, how_to_gen_related_objects, datasource, target_db, dopt)
                End If
            Next
            rel_obj_time = DateAndTime.Timer - rel_obj_stamp

            gen_start_time = DateAndTime.Timer
            ' Leaves a SQL comment in the output instead of silently producing nothing when the
            ' action defines no series.
            If target_adm.sql.Count = 0 Then
                sql = "--No DDL defined for this action"
                title &= sql & vbCrLf
            End If
            For Each sqlseries In target_adm.sql
                ' A series with a GenIf condition is skipped entirely when adm_showif rejects it
                ' under the current options.
                If sqlseries.GenIf <> "" Then
                    If Not adm_showif(db, sqlseries.GenIf, dopt) Then
                        GoTo next_eq
                    End If
                End If
                'possibly have #IF/#IFEND instruct us not to generate it if some adm condition not met
                sgSqlSeriesOnly = adm_get_sql_obj(target_db.db_group, sqlseries.sqlddl, target_adm)
                sql = adm_gen_sql_obj(target_db, sgSqlSeriesOnly, target_adm, chk_exists, require_drop_sql, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                'These comes from the database so need to generate correctly for the database
                sql = Replace(sql, Chr(4), dopt.delim & vbCrLf)
                If Len(sql) > 0 Then
                    ' View text is reformatted only with its control characters restored to normal
                    ' text, and they are swapped back afterwards so the rest of the pipeline sees
                    ' the same encoding.
                    If dopt.format_view_defn And (adm.objname.ToLower = "view") Then
                        sql = adm_unreplace_ctl_chars(sql)
                        sql = format_sql_view(target_db, sql)
                        sql = adm_replace_ctl_chars(sql)
                    End If

                    If dopt.gen72 Then
                        sql = split_to_len(sql, 70)
                    End If
                    title &= sql
                    ' Inline objects are embedded inside another statement, so no delimiter is
                    ' written after their series.
                    If Not inline_object Then
                        title &= dopt.delim & vbCrLf
                    End If
                End If
next_eq:
            Next
            gen_start_time = DateAndTime.Timer - gen_start_time
            ' Drops the trailing line break left by the last delimiter so callers control the
            ' spacing between blocks.
            If Right$(title, 2) = vbCrLf Then title = Left$(title, Len(title) - 2)
        End If

        Dim subobj_ddl As String
        ' Authorities are read from the source adm, not the target. Their statements are joined
        ' with Chr(1), which is replaced by the delimiter plus a new line.
        If Not target_adm.Auth_ObjId Is Nothing And gen_auths Then
            If Not stat Is Nothing Then
                stat.Text = basemsg & "Getting authorities for the " & LCase(adm.title)
            End If
            subobj_ddl = adm_gen_object_auth_obj(db, adm, stat, comabort)

            If Len(subobj_ddl) > 0 Then
                If dopt.gen72 Then
                    subobj_ddl = split_to_len(subobj_ddl, 70)
                End If

                title &= vbCrLf & vbCrLf & adm_gen_title_obj(db, adm.Auth_ObjId, "", adm.fullname) & vbCrLf
                'do all sql identical for sorting issues
                title &= Replace(subobj_ddl, Chr(1), dopt.delim & vbCrLf)
            End If
        End If

        'Create related artifacts after the full DDL for table is created, and the first part of 
        'the Views for source based views
        rel_obj_stamp = DateAndTime.Timer
        ' Inline related objects were emitted earlier, so their stored text is cleared here. Every
        ' other related object is generated now, after the main DDL and authorities.
        For Each rel_obj In adm.RelObjects
            If rel_obj.gen_inline Then
                rel_obj.genned_sql = ""
                GoTo next_rel_obj
            End If

            subobj_ddl = adm_gen_ddl_related(adm, rel_obj, db, comabort, stat, basemsg, how_to_gen_related_objects, datasource, target_db, dopt)
            If Len(subobj_ddl) > 0 Then
                ' Parent or at-end related DDL is accumulated on the rel_obj, with a blank line
                ' between pieces and an optional commit, rather than going into this object's
                ' text. All other related DDL is appended to the returned text.
                If rel_obj.gen_at_end Or rel_obj.is_parent Then
                    If Len(rel_obj.genned_sql) > 0 Then
                        rel_obj.genned_sql &= vbCrLf & vbCrLf
                    End If
                    rel_obj.genned_sql &= subobj_ddl
                    If rel_obj.genned_sql <> "" And (ddlopt.include_commit) Then
                        rel_obj.genned_sql &= vbCrLf & vbCrLf & adm_gen_commit()
                    End If
                Else
                    If Len(title) > 0 Then
                        title &= vbCrLf & vbCrLf
                    End If
                    title &= subobj_ddl
                End If
            End If
next_rel_obj:
        Next
        rel_obj_time = rel_obj_time + (DateAndTime.Timer - rel_obj_stamp)

        ' Only the outermost call adds a commit, so nested calls for related objects do not each
        ' commit.
        If dopt.include_commit And top_level_object Then title &= vbCrLf & vbCrLf & adm_gen_commit()

        If Module1.dbug Then
            mod_trace(sub_name, "Tot for " & adm.objname & "=" & DateAndTime.Timer - stime, "Get=" & subobj_start_time, _
                "Subobj=" & rel_obj_start_time, "Gen=" & gen_start_time, "Rel=" & rel_obj_time, "Rel_list=" _
                & rel_obj_list_start_time, "", "")
        End If

        adm_gen_ddl_obj = title
        ' When the target definition was a separate copy, the local reference is released before
        ' returning. In both branches the same text is returned.
        If Not list_gened Then
            target_adm = Nothing
            Return adm_gen_ddl_obj
        End If

        Exit Function
Error_:
        err_msg_simple("sysadmin.adm_gen_ddl_obj", Err, "line " & Erl())

    End Function

    ''' <summary>
    ''' Adds the object's script to adm_sql_entries instead of returning it, in the order drop,
    ''' title, SQL series, authorities, then non-inline related objects. Returns the list of missing
    ''' mandatory parameters when check_mandatory is True, and otherwise returns empty text.
    ''' </summary>
    Public Function adm_gen_ddl_fromgrid_obj(ByRef db As AQTDatabase, ByRef objname As String, ByRef adm As admobj,
                                            ByRef include_title As Boolean,
                                     ByRef include_drop As Boolean, ByRef check_relobj_parent As Boolean,
                                     ByRef Mode As String, ByRef stat As ToolStripStatusLabel,
                                     ByRef comabort As Button, _
                                     Optional ByRef source_type As String = "p",
                                     Optional ByRef source_num1 As Integer = 0, Optional ByRef source_num2 As Short = 0,
                                     Optional ByRef source_num3 As Short = 0, _
                                     Optional ByRef check_mandatory As Boolean = False, Optional ByRef always_do_create_replace As Boolean = False) As String
        Const sub_name As String = "adm_gen_ddl_fromgrid"
        On Error GoTo Error_

        Dim str, sql As String
        Dim n, j, seq As Short
        Dim entries_before As Integer
        ' sglst is indexed from 1 by each series' position in adm.sql, using indexes 1 to 10.
        Dim sglst(10) As String 'Gen sql list to save processing above system level
        Dim mand_missing_list As String = ""
        Dim chk_exists, require_drop_sql As Boolean

        Dim parm As admparm
        Dim rel_obj As admrelobj

        adm_gen_ddl_fromgrid_obj = ""
        If adm Is Nothing Then Exit Function

        'for top level adm is the object
        For n = 1 To adm.sql.Count
            ' Redefinition mode takes each series' sqlredef text instead of its sql text.
            ' Parameter substitution happens once here, before the drop and sub-object steps.
            If Mode = ADM_MODE_REDEF Then
                'choose whether to gen redef or real sql
                sglst(n) = CType(adm.sql(n), admsql).sqlredef
            Else
                sglst(n) = CType(adm.sql(n), admsql).sql
            End If

            sglst(n) = adm_get_sql_obj(db.db_group, sglst(n), adm)
        Next

        'Only do the drop for top level objects if not ADM_MODE_Other
        Dim use_cr As Boolean = adm.UseCreateReplace And Not StrComp(adm.objname, "Table") = 0
        If include_drop And Not use_cr And adm.DelSQL <> "" Then
            'don't want to put a drop for a constraint in question if we are doing a drop and re-create
            'constraints
            Dim drop_alt As Boolean = ((sglst(1)).StartsWith("alt", System.StringComparison.CurrentCultureIgnoreCase))
            If drop_alt And adm.DelSQL.StartsWith("alt", System.StringComparison.CurrentCultureIgnoreCase) Then
                drop_alt = False
            End If
            If Not drop_alt Then
                If include_title Then
                    str = adm_gen_title_obj(db, adm, "Drop ", "")
                    ' Entries are tagged by kind: "c" for titles, "d" for drop statements, "g" for
                    ' authorities, and the caller's source_type for the main series.
                    adm_sqlline(str, "c", 0, 0, 0)
                End If
                str = adm_get_sql_obj(db.db_group, adm.DelSQL, adm)
                sql = adm_gen_sql_obj(db, str, adm, chk_exists, require_drop_sql, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                adm_sqlline(sql, "d", 0, 0, 0)
            End If
        End If

        'in script gen we do the following
        adm_flatten_subobjects_obj(adm, db, Mode)

        If include_title And Mode <> ADM_MODE_OTHER Then
            str = adm_gen_title_obj(db, adm, "Create ", "")
            adm_sqlline(str, "c", 0, 0, 0)
        End If
        adm_gen_ddl_subobject_obj(db, adm, Nothing)

        seq = 0
        For Each rel_obj In adm.RelObjects
            seq = seq + 1
            ' Each inline related object writes its entries into the shared list. The entries
            ' tagged "r" are gathered into rel_obj.genned_sql, and then every entry added since
            ' entries_before is removed. Removal runs from the end backwards so the indexes still
            ' to be removed do not shift.
            entries_before = adm_sql_entries.Count
            If rel_obj.gen_inline Then
                'For views and parent_adms, call generation of child adm
                'This is the sub approach
                str = adm_gen_ddl_relobject_obj(db, db.db_group, rel_obj, include_title, check_relobj_parent, _
                                                stat, comabort, "", seq, check_mandatory)
                ' The related-object call returns its own missing-mandatory text, which is merged
                ' into this object's list.
                If check_mandatory And str <> "" Then
                    mand_missing_list &= str
                End If
                rel_obj.genned_sql = ""
                For j = entries_before + 1 To adm_sql_entries.Count
                    If adm_sql_entries(j).source_type = "r" Then
                        rel_obj.genned_sql &= adm_sql_entries(j).sql
                    End If
                Next
                If adm_sql_entries.Count > entries_before Then
                    If philc Then MsgBox("adm_gen_ddl_fromgrid_obj: What to do here...")
                    For j = adm_sql_entries.Count To entries_before + 1 Step -1
                        adm_sql_entries.Remove(j)
                    Next
                End If
            End If
        Next

        For n = 1 To adm.sql.Count

            ' The final True argument is passed here, unlike in adm_gen_ddl_obj. Control
            ' characters are restored to plain text before the line is stored.
            str = adm_gen_sql_obj(db, sglst(n), adm, chk_exists, require_drop_sql, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, True)
            str = adm_unreplace_ctl_chars(str)
            ' And binds tighter than Or, so the rewrite happens for redefinition with
            ' create-or-replace, or whenever always_do_create_replace is set. Only the first
            ' "Create" is changed, case-insensitively: "CREATE VIEW v" becomes "Create or Replace
            ' VIEW v".
            If Mode = ADM_MODE_REDEF And use_cr Or always_do_create_replace Then
                str = Replace(str, "Create", "Create or Replace", 1, 1, CompareMethod.Text)
            End If

            adm_sqlline(str, source_type, source_num1, source_num2, source_num3)
        Next

        ' Authorities are re-added only when the object is being redefined by drop and re-create,
        ' since create-or-replace keeps existing grants. Their Chr(1) separators are kept as
        ' Chr(4) statement breaks in the entry.
        If Mode = ADM_MODE_REDEF And Not use_cr Then
            If Not (adm.Auth_ObjId Is Nothing) Then
                str = adm_gen_object_auth_obj(db, adm, stat, comabort)
                If Len(str) > 0 Then
                    If include_title Then
                        sql = adm_gen_title_obj(db, adm.Auth_ObjId, "", "")
                        adm_sqlline(sql, "c", 0, 0, 0)
                    End If
                    str = Replace(str, Chr(1), Chr(4))
                    adm_sqlline(str, "g", 0, 0, 0)
                End If
            End If
        End If

        If check_mandatory Then
            For Each parm In adm.Parameters
                ' A parameter is reported only when it is mandatory, empty and displayed in the
                ' grid. Each one adds a line such as "Table T1: name".
                If parm.mand And (parm.Value = "") And parm.is_displayed Then
                    mand_missing_list &= adm.title & " " & adm.fullname & ": " & parm.parmname & vbCrLf
                End If
            Next
        End If

        seq = 0
        ' Non-inline related objects are generated last, after the main object's entries. They
        ' write straight into adm_sql_entries with no removal.
        For Each rel_obj In adm.RelObjects
            seq = seq + 1
            entries_before = adm_sql_entries.Count
            If Not rel_obj.gen_inline Then
                str = adm_gen_ddl_relobject_obj(db, db.db_group, rel_obj, include_title, check_relobj_parent, _
                                                stat, comabort, "", seq, check_mandatory)
                If Mode = ADM_MODE_REDEF And use_cr Then
                    str = Replace(str, "Create", "Create or Replace", 1, 1, CompareMethod.Text)
                End If

                If check_mandatory And str <> "" Then
                    mand_missing_list &= str
                End If
            End If
        Next
        If dbug Then
            mod_trace(sub_name, "", "", "", "", "", "", "", "")
            mod_trace(sub_name, adm.Caption, "Obj=" & adm.objname, "NumRel=" & CStr(adm.RelObjects.Count), "", "", "", _
                      "", "")
        End If
        If check_mandatory Then Return mand_missing_list

        Exit Function

Error_:
        ' Unlike adm_gen_ddl_obj, this handler reports only the error description, and the
        ' function returns empty text.
        err_msg_simple(sub_name, Err.Description, "")
        Exit Function
    End Function

#End Region 'DDL

End Module
