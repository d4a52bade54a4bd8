' Runs a batch comparison of one database object, or of every object of a kind in a schema,
' between two signed-on databases. It also generates DDL for an object's related objects and
' describes which side a resync will change. adm_compare_objects_batch resolves both databases and
' both admobj definitions, then calls adm_load_compare_options to build the compare list. That
' list must exist before adm_load_compoptions runs, because saved settings are matched to it by
' title. The admobj trees carry the shared state: compare_this flags and compare_to_* positions
' are set here and read later by the compare routines.
Imports System.Data.OleDb
Imports System.IO
Imports System.Collections.ObjectModel
Imports Syncfusion.XlsIO.Implementation
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Module sysadmin

    ''' <summary>
    ''' Returns "" on success, otherwise an error text; every failure exits early through the
    ''' function value instead of throwing, and exceptions are turned into a message by the Catch.
    ''' </summary>
    Public Function adm_compare_objects_batch(ByVal objcomp As aqtobjcomp, _
        ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByVal abortbutton As ToolStripButton) As String
        ' Only slots 0 and 1 of these arrays are used; slot 0 is the first named database and slot
        ' 1 the second.
        Dim db(2) As AQTDatabase
        Dim a(2) As admobj
        Dim b(2) As admobj
        ' cl is filled from slot 1 upward with the objects selected for comparison, and the slot
        ' after the last one is set to Nothing so the compare routines can find the end; slot 0
        ' stays empty.
        Dim cl(20) As admobj
        Dim action_codes(2) As Short
        Dim c As Short
        Dim result As String
        Dim compare_objects As Collection
        Dim each_compare As compare_obj_type
        Dim j As Short

        adm_compare_objects_batch = ""

        If Not abortbutton Is Nothing Then abortbutton.Enabled = True
        Try
            '   check whether mandatory parameters have been entered
            result = objcomp.check_mandatory
            If result <> "" Then
                adm_compare_objects_batch = result
                Exit Function
            End If

            '   check that we are connected to the databases
            For c = 0 To 1
                ' A database counts as connected only if GetDBWithName finds it by name; it is
                ' also stored on objcomp so the later compare steps can reach both sides.
                db(c) = Databases.GetDBWithName(objcomp.dbname(c))
                If db(c) Is Nothing Then
                    adm_compare_objects_batch = "You are not signed onto database " & objcomp.dbname(c)
                    Exit Function
                End If
                objcomp.db(c) = db(c)
            Next c

            For c = 0 To 1
                '   find out whether adding, updating or deleting the object
                action_codes(c) = adm_get_action_for_obj(db(c), db(c).db_group, objcomp.objname)
                If action_codes(c) = 0 Then
                    adm_compare_objects_batch = "AQT admin component cannot find definition of object " & objcomp.objname & _
                        " in database " & db(c).name
                    Exit Function
                End If

                a(c) = New admobj
                ' Loads the parameter, subobject and related-object definitions for each side; the
                ' compare list below is built from these trees.
                If Not a(c).get_parms(db(c).db_group, db(c), action_codes(c), True, False, True, True, 0, True, "") Then
                    adm_compare_objects_batch = ADM_OBJ_NOT_FOUND
                    Exit Function
                End If
            Next c


            '   set compare setup
            compare_objects = adm_load_compare_options(a, db, objcomp.objname)
            ' Applies the saved option string, with ';' between entries and ',' between settings,
            ' on top of the defaults just built; a title mismatch comes back as a non-empty
            ' message and stops the run.
            result = adm_load_compoptions(objcomp.options, a(0), compare_objects, ";", ",", False, "")
            If result <> "" Then
                adm_compare_objects_batch = result
                Exit Function
            End If
            'should we only compare some objects?
            j = 0
            ' Only entries whose Do_Compare is still set after the saved options were applied are
            ' passed on. For example, with three entries of which the first and third are
            ' selected, cl(1) and cl(2) are filled and cl(3) is Nothing.
            For Each each_compare In compare_objects
                If each_compare.Do_Compare Then
                    j = j + 1
                    cl(j) = each_compare.obj
                End If
            Next each_compare
            cl(j + 1) = Nothing
            If j = 0 Then
                adm_compare_objects_batch = "You need to select some objects to compare"
                Exit Function
            End If
            objcomp.do_report = True

            Cursor.Current = Cursors.WaitCursor
            abort = False
            ' If either side has no object name, every object of this kind in the schema is
            ' compared; otherwise just the two named objects.
            If (objcomp.obj(0) = "") Or (objcomp.obj(1) = "") Then
                objcomp.Init_Compare(objcomp.schema(0), "")
                adm_compare_mult_xg(db, action_codes, a, Nothing, ca, stat, cl, objcomp)
            Else
                Dim objid As String
                Dim schema(1) As String
                Dim obj(1) As String
                For c = 0 To 1
                    ' Each name is split into schema and object for its own database, so the two
                    ' sides may use different schemas.
                    split_tabname(db(c), objcomp.obj(c), schema(c), obj(c), False, "", "")
                    '   find part of object name part and adds table name to obj name, if it is not a table already
                    objid = get_tabname(db(c), schema(c), obj(c), True, "", False, False, "")
                    ' Points each admobj at its concrete object before the compare; objid holds
                    ' the table name, which get_tabname adds when the object is not itself a
                    ' table.
                    adm_set_object_parms_obj(a(c), schema(c), obj(c), objid, schema(c), objcomp.objid(c), "", "", "")
                Next c
                objcomp.Init_Compare(schema(0), obj(0))

                adm_compare_xg(db, action_codes, a, stat, ca, _
                objcomp.objname, Nothing, cl, True, True, objcomp, True, objcomp.report_filename_actual)
                If stat IsNot Nothing Then stat.Text = "Compare complete"
                ' The resync statistics are written to the same report file that the compare
                ' produced.
                If objcomp.gen_resync Then
                    save_file(objcomp.report_filename_actual, objcomp.Resync_Stats(), True, True, False, False, False, False)
                End If
                If objcomp.do_report And objcomp.show_report And objcomp.report_filename_actual <> "" Then
                    edit_file(objcomp.report_filename_actual, Nothing)
                End If
            End If
        Catch ex As Exception
            adm_compare_objects_batch = "Error running compare " & ex.Message
            Exit Function
        Finally
            ' Runs on every exit path, including the early Exit Function returns inside the Try,
            ' so the abort button is never left enabled.
            If Not abortbutton Is Nothing Then abortbutton.Enabled = False
        End Try
    End Function
    ''' <summary>
    ''' Builds the list of compare entries for the object and its matched subobjects and related
    ''' objects. As a side effect it records, on each subobject and relobject of adm(0), the 1-based
    ''' position of its counterpart in adm(1), then wires up parameter cross-references. On error
    ''' the message is shown and whatever has been collected so far is returned.
    ''' </summary>
    Public Function adm_load_compare_options(ByVal adm() As admobj, ByVal db() As AQTDatabase, _
    ByVal objname As String) As Collection
        Dim objtitle As String
        Dim col_subobj As admsubobj
        Dim col_relobj As admrelobj
        Dim col_obj As admobj
        Dim col_subobjname As String
        Dim relito As admobj
        Dim each_compare As compare_obj_type
        Dim c As Short
        Dim k As Integer
        Dim db_grp(1) As AQTDBGroup
        Dim c_no As Short
        adm_load_compare_options = New Collection
        Try
            ' c_no is never assigned, so it is 0; only db_grp(0) is filled, and only db_grp(0) is
            ' read below.
            For c = 0 To c_no
                If Not db(c) Is Nothing Then db_grp(c) = db(c).db_group
            Next c

            objtitle = LCase(adm(0).Title)
            ' Lower-cases the title, then restores "SQL" wherever "sql" appears (start 1, count -1
            ' means every occurrence), so that docase does not change that word.
            objtitle = Replace(objtitle, "sql", "SQL", 1, -1, CompareMethod.Text)
            If adm(0) Is Nothing Then Exit Function
            If adm(1) Is Nothing Then Exit Function
            ' The object itself is always the first entry and is selected by default; a saved
            ' option string may clear it later.
            each_compare = New compare_obj_type
            adm_load_compare_options.Add(each_compare)
            each_compare.title = docase(objtitle, 3, False)
            each_compare.type = ADM_OBJ
            each_compare.obj = adm(0)
            each_compare.Do_Compare = True
            'by default we want to compare grid columns, options stuff and permission stuff

            'add subobjects s like cols first
            For Each col_subobj In adm(0).SubObjects
                'skip if not do columns and col is option col
                If col_subobj.compare_this = "n" Then GoTo next_subobj
                col_obj = col_subobj.subobj
                ' The position is cleared before the search, so a subobject with no same-named
                ' counterpart in adm(1) keeps 0 and the cross-reference step pairs it with
                ' nothing.
                col_subobj.compare_to_subobjno = 0
                If col_obj Is Nothing Then GoTo next_subobj
                col_subobjname = col_subobj.obj_name
                ' Counterparts are matched by obj_name, ignoring case, within adm(1)'s 1-based
                ' SubObjects collection; the first match wins.
                For k = 1 To adm(1).SubObjects.Count
                    If StrComp(col_subobjname, adm(1).SubObjects(k).obj_name, CompareMethod.Text) = 0 Then
                        col_subobj.compare_to_subobjno = CShort(k)
                        GoTo have_found
                    End If
                Next k
                GoTo next_subobj
have_found:
                each_compare = New compare_obj_type
                adm_load_compare_options.Add(each_compare)
                each_compare.title = col_obj.title
                each_compare.type = "sub"
                each_compare.obj = col_obj
                ' A subobject entry starts selected only if its object allows comparison and its
                ' own flag is exactly "y"; any other value besides "n" adds the entry but leaves
                ' it unselected.
                each_compare.Do_Compare = col_obj.compare_this And col_subobj.compare_this = "y"
next_subobj:
            Next col_subobj

            'add relobjects  like views, xtd props, set up the same as col_relobj list
            For Each col_relobj In adm(0).RelObjects
                'skip if relobj must not be compared
                If Not col_relobj.compare_this Then GoTo next_relobj
                ' Related objects without a name, or with no same-named counterpart in adm(1), are
                ' not added to the list.
                col_relobj.compare_to_relno = 0
                If col_relobj.obj_name <> "" Then
                    '   find whether we are also comparing this relobj in the fromdb
                    For k = 1 To adm(1).RelObjects.Count
                        If StrComp(col_relobj.obj_name, adm(1).RelObjects(k).obj_name, CompareMethod.Text) = 0 Then
                            col_relobj.compare_to_relno = CShort(k)
                            GoTo have_found_relobj
                        End If
                    Next k
                    GoTo next_relobj
have_found_relobj:
                    '   skip if we cannot created a fk in the compare db
                    If db_grp(0).actions.default_cfg Then
                        ' With the default configuration, foreign keys and indexes are left out
                        ' when the first database does not report the matching catalog support;
                        ' compare_to_relno has already been set at this point.
                        If col_relobj.obj_name = "fk" And Not db(0).supports_SQLForeignKeys Then GoTo next_relobj
                        '   skip if we cannot created a index in the compare db
                        If db_grp(0).actions.default_cfg Then
                            If col_relobj.obj_name = "index" And Not db(0).supports_SQLStatistics Then GoTo next_relobj
                        End If
                    End If

                    '   add to collection
                    relito = col_relobj.relobj
                    If Not relito Is Nothing Then
                        each_compare = New compare_obj_type
                        adm_load_compare_options.Add(each_compare)
                        ' Related-object entries use objname as their title, and this is the text
                        ' that a saved option string must match.
                        each_compare.title = relito.objname
                        each_compare.type = "rel"
                        each_compare.obj = relito
                        each_compare.Do_Compare = relito.compare_this
                    End If
                End If
next_relobj:
            Next col_relobj
            If adm(0) Is Nothing Then Exit Function
           ' Runs after both loops so that every compare_to position is set before parameters are
           ' cross-referenced.
           adm_set_compare_xref(adm(0), adm(1))
        Catch ex As Exception
           err_msg_simple("sysadmin > load_compare_options: ", ex.Message, "")
        End Try
    End Function
    ''' <summary>
    ''' Walks the object, each subobject and each relobject, and hands each one, together with its
    ''' counterpart in admob_to, to adm_set_compare_xref_one. Any position outside 1..Count,
    ''' including 0, pairs the item with Nothing, which clears its parameter links.
    ''' </summary>
    Private Sub adm_set_compare_xref(ByRef admob As admobj, ByRef admob_to As admobj)
        'this sorts out the compare info in the compare_to setup variables
        'for this object and all its child objects
        'currently the compare_to value on parms, subobjects and relobjects chez obj and obj.to
        'is the objno in its collection, this sets the appropriate
        'relobj to, etc values to point to the parm/subobj/relobj from the obj to
        Dim compareto As Short
        Dim subject As admsubobj
        Dim relject As admrelobj
        Dim offer As admobj
        Dim branch As admobj
        Try
            If admob Is Nothing Or admob_to Is Nothing Then Exit Sub
            'first process the parms and other stuff for this object
            adm_set_compare_xref_one(admob, admob_to)

            'now process subobjects
            For Each subject In admob.SubObjects
                compareto = subject.compare_to_subobjno
                If compareto >= 1 And compareto <= admob_to.SubObjects.Count Then
                    offer = admob_to.SubObjects(compareto).subobj
                Else
                    offer = Nothing
                End If
                'now process the parms and other stuff for this subcomponent/object
                adm_set_compare_xref_one(subject.subobj, offer)
            Next subject

            'now process relobjects
            For Each relject In admob.RelObjects
                compareto = relject.compare_to_relno
                If compareto >= 1 And compareto <= admob_to.RelObjects.Count Then
                    branch = admob_to.RelObjects(compareto).relobj
                Else
                    branch = Nothing
                End If
                'now process the parms and other stuff for this subcomponent/object
                adm_set_compare_xref_one(relject.relobj, branch)
            Next relject
        Catch ex As Exception
            err_msg_simple("sysadmin > adm_set_compare_xref: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Sets each parameter's compare_to_parmno to the matching parameter of admob_xref, found by
    ''' id. The parameter's own 1-based position is passed along with the id; with no counterpart
    ''' object every link is 0.
    ''' </summary>
    Private Sub adm_set_compare_xref_one(ByRef admob As admobj, ByRef admob_xref As admobj)
        'this sorts out the parmnos and subobjnos for variables compare_to_parmno and compare_to_subobjno
        'so it has a set of variables compare_to_objno_this and compare_to_parmno_this, etc and
        'compare_to_objno_that, etc
        Dim p_item As admparm
        Dim parmno As Short
        Try
            If admob Is Nothing Then Exit Sub
            parmno = 0
            For Each p_item In admob.Parameters
                parmno = parmno + 1
                If admob_xref Is Nothing Then
                    p_item.compare_to_parmno = 0
                Else
                    p_item.compare_to_parmno = adm_get_parm_from_name_obj(admob_xref, p_item.id, parmno)
                End If
            Next p_item
        Catch ex As Exception
           err_msg_simple("admcompare > set_compare_xref_one: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Applies a saved compare spec to the entries built by adm_load_compare_options and returns ""
    ''' or an error text. Entry 1 must equal adm.Title. Each later entry has the form
    ''' "title=flag,&lt;ignored&gt;,parm=value,...". For example, "Table;Columns=Y,x,Nullable=N"
    ''' checks "Table", sets the Columns entry from is_yes("Y"), skips "x", and gives "N" to the
    ''' parameter named Nullable.
    ''' </summary>
    Public Function adm_load_compoptions(ByVal inoptions As String, ByVal adm As admobj, ByVal compare_objects_list As Collection, _
        ByVal entrydelim As String, ByVal parmdelim As String, ByVal hasoptionline As Boolean, ByVal compoptions As String) As String
        Dim l As Short
        Dim objsettings As Collection
        Dim entryno As Short
        Dim onechange As String
        Dim settingno As Short
        Dim compare_obj As compare_obj_type
        Dim each_compare As compare_obj_type
        Dim item As admobj
        Dim part1, part2 As String
        part1 = "" : part2 = ""
        Try
            ' If the split yields no entries the loop does nothing and the defaults stay as built.
            Dim lines As Collection = splitup_line_coll(inoptions, entrydelim, True, False, False, "", False, False, False, False, False, False, False, False)
            l = lines.Count
            For entryno = 1 To l
                onechange = CStr(lines.Item(entryno))
                If entryno = 1 Then
                    ' The title check guards against applying a spec saved for a different kind of
                    ' object.
                    If adm.Title <> onechange Then adm_load_compoptions = "Incompatible Compare Spec. This spec was saved for a '" & onechange & "' object yet you are opening this against a '" & adm.Title & "' object" : Exit Function
                Else
                    ' When hasoptionline is set, entry 2 holds general options and is not treated
                    ' as an object setting.
                    If hasoptionline And entryno = 2 Then
                        compoptions = onechange
                    Else
                        'get settings for each object
                        objsettings = splitup_line_coll(onechange, parmdelim, True, False, False, "", False, False, False, False, False, False, False, False)
                        If objsettings.Count < 1 Then GoTo next_object
                        ' The first setting names the compare entry and gives its on/off flag;
                        ' titles are compared with '=', so an unknown title skips the whole entry.
                        Call split_two(objsettings.Item(1).ToString, "=", part1, part2, True)
                        'get parm setting
                        compare_obj = Nothing
                        For Each each_compare In compare_objects_list
                            If each_compare.title = part1 Then
                                compare_obj = each_compare
                                ' The flag is copied to the object's compare_this as well, so the
                                ' compare routines see the same choice as the list.
                                compare_obj.Do_Compare = is_yes(part2)
                                If Not compare_obj.obj Is Nothing Then compare_obj.obj.compare_this = compare_obj.Do_Compare
                                Exit For
                            End If
                        Next each_compare
                        If compare_obj Is Nothing Then GoTo next_object
                        item = compare_obj.obj
                        ' Parameter settings start at the third item; the second item is never
                        ' read.
                        For settingno = 3 To objsettings.Count
                            Call split_two(objsettings.Item(settingno).ToString, "=", part1, part2, True)
                            '   get parm setting
                            Dim parmobj As admparm = adm_get_parm_from_name(item, part1)
                            ' Settings for parameter names that the object does not have are
                            ' ignored.
                            If Not parmobj Is Nothing Then parmobj.Do_Compare = part2
                        Next settingno
                    End If
                End If
next_object:
            Next entryno
            adm_load_compoptions = ""
        Catch ex As Exception
            adm_load_compoptions = "Error at load_compare_options " & ex.Message : Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Generates DDL for every existing instance of one related object and joins it into one
    ''' string; "" means nothing was generated. The gen mode passed on is 2 for a parent and 1
    ''' otherwise when how_to_gen_related_objects is False, -1 when it is True, and 0 when
    ''' generation is forced by must_gen.
    ''' </summary>
    Public Function adm_gen_ddl_related(ByVal adm As admobj, ByVal admr As admrelobj, _
        ByVal db As AQTDatabase, ByVal comabort As Button, ByVal stat As ToolStripStatusLabel, _
        ByVal basemsg As String, ByVal how_to_gen_related_objects As Boolean, datasource As String, _
        ByVal target_db As AQTDatabase, ByRef dopt As ddl_options) As String
        Dim retrieved_obj_list As Collection
        Dim no_of_objects As Integer
        Dim obj_no As Integer
        Dim ob As String
        Dim objects(4) As String
        Dim msg As String
        Dim m As String
        Dim numcols As Short
        Dim namefound As Short
        Dim rec_no As Short
        Dim gen_mode As Integer
        Dim auth_gen As Boolean
        Dim object_ddl As String
        Dim override_indexes_paras As Boolean
        ' Converting True to Integer gives -1 in VB, so -1 is the gen mode whenever
        ' how_to_gen_related_objects is True and must_gen does not apply.
        gen_mode = CType(how_to_gen_related_objects, Integer)
        Select Case how_to_gen_related_objects
            Case False
                auth_gen = admr.gen_ddl_for_this
                If admr.is_parent Then
                    gen_mode = 2
                Else
                    gen_mode = 1
                End If
            Case True
                ' When related objects are generated this way, parent relobjects are never
                ' authorised here, only by must_gen below.
                auth_gen = Not admr.is_parent And admr.gen_ddl_for_this
        End Select

        override_indexes_paras = True

        If auth_gen = False Then
            ' must_gen forces generation even when the flags above say no, and then turns off the
            ' override of index parameters.
            If admr.must_gen Then auth_gen = True : gen_mode = 0 : override_indexes_paras = False
        End If
        If Not auth_gen Then
            adm_gen_ddl_related = "" : Exit Function
        End If

        '   if we cannot create a fk in the target db then exit
        If db.db_group.actions.default_cfg Then
            If admr.obj_name = "fk" And Not db.supports_SQLForeignKeys Then adm_gen_ddl_related = "" : Exit Function
        End If
        If Not stat Is Nothing Then
            If Not admr.relobj Is Nothing Then
                stat.Text = basemsg & "Getting list of " & _
                    adm_get_object_title_plural(admr.relobj.Title)
            End If
        End If
        adm_gen_ddl_related = ""

        '   now loop thru the list of objects that exist for this subobject and add them
        retrieved_obj_list = adm_get_relobject_list2_obj(db, adm, admr, no_of_objects, numcols, stat, comabort)
        obj_no = 0
        ' Each row is one existing related object, and no_of_objects, returned by the list call,
        ' is used for the progress text.
        For Each retrieved_row As Collection In retrieved_obj_list
            obj_no = obj_no + 1
            For namefound = 1 To 4
                ' admr(n) gives the column in the row that holds identifier n; a position of 0 or
                ' beyond the row leaves that identifier empty, and objects(0) is never used.
                rec_no = admr(namefound)
                If rec_no > 0 And rec_no <= retrieved_row.Count Then
                    objects(namefound) = CStr(retrieved_row.Item(rec_no))
                Else
                    objects(namefound) = ""
                End If
            Next namefound
            'now objects() has the object identifiers
            If admr.is_parent Or admr.remove_dups Then
                '   we need to generate ddl for these parent objects that are not pk/uk/index obj
                '   when the child object is an parent to pk/uk/ind or purely for other relobjects
                ob = delimited_list(objects, "+", 4, False)
                ' Identifiers are joined with "+" into one key; because genned_object_list lives
                ' on admr, a duplicate is skipped across calls too, not just within this list.
                For Each m In admr.genned_object_list
                    If m = ob Then GoTo next_relobject
                Next m
                admr.genned_object_list.Add(ob)
            End If

            '   gen other relobjects
            If basemsg <> "" And admr.relobj IsNot Nothing Then
                ' The progress text reads like "Processing indexes (3/10). " after basemsg.
                msg = basemsg & "Processing " & LCase(admr.relobj.Title) & _
                " (" & CStr(obj_no) & "/" & CStr(no_of_objects) & "). "
            Else
                msg = basemsg
            End If

            object_ddl = adm_gen_ddl_obj(db, db.db_group, admr.obj_name, admr.obj_action_number, admr.relobj, _
                datasource, dopt, False, If(admr.relobj Is Nothing, False, admr.relobj.Auth_Gen_DDL), objects(1), objects(2), objects(3), _
                objects(4), stat, comabort, override_indexes_paras, gen_mode, msg, target_db, True, admr.gen_inline, True)
            '   in this special instance one results always remain in one file regardless of whether all_scripts_in_one_file is true
            If Len(object_ddl) > 0 Then
                ' Inline DDL is appended directly; other DDL is joined with a blank line between
                ' blocks.
                If admr.gen_inline Then
                    adm_gen_ddl_related = adm_gen_ddl_related & object_ddl
                Else
                    adm_gen_ddl_related = concat(adm_gen_ddl_related, object_ddl, vbCrLf & vbCrLf)
                End If
            End If

            ' Counts every row processed, including rows that produced no DDL, but not the skipped
            ' duplicates.
            admr.num_genned = admr.num_genned + 1
            ' Lets the UI handle an abort click; abortddl is then checked so the loop stops after
            ' the current object.
            DoEvents()
            If Not comabort Is Nothing Then admddl.refresh_counts()
            If abortddl Then Exit For
next_relobject:
        Next retrieved_row
        If Not comabort Is Nothing Then comabort.Enabled = True
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' Describes which side a resync will change: gen_flag 1 names the first side, 2 the second,
    ''' and 0 or any other value gives "". For a single-object compare the object name is used;
    ''' otherwise the schema is used. For example, gen_flag 2 with an empty schema2 and dbname2
    ''' "DEV" gives "Changes will be applied to DEV".
    ''' </summary>
    Friend Function adm_CompareResyncDesc(ByVal compareone As Boolean, ByVal gen_flag As Short, ByVal obj1 As String, _
    ByVal obj2 As String, ByVal schema1 As String, ByVal schema2 As String, _
    ByVal dbname1 As String, ByVal dbname2 As String) As String
        Dim onemsg As String = ""
        Try
            Dim beginmsg As String = "Changes will be applied to "
            If compareone Then
                Select Case gen_flag
                    Case 0
                        onemsg = ""
                    Case 2
                        onemsg = beginmsg & obj2 & " in " & dbname2
                    Case 1
                        onemsg = beginmsg & obj1 & " in " & dbname1
                End Select
            Else
                Select Case gen_flag
                    Case 0
                        onemsg = ""
                    Case 2
                        onemsg = beginmsg & IIf(schema2 <> "", schema2 & " in ", "") & dbname2
                    Case 1
                        onemsg = beginmsg & IIf(schema1 <> "", schema1 & " in ", "") & dbname1
                End Select
            End If
        Catch ex As Exception
        End Try
        ' An exception is swallowed, so the caller gets whatever text was built before it, at
        ' worst "".
        Return onemsg
    End Function

End Module
