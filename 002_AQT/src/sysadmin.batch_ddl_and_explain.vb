' Generates DDL in batch for every object a list query returns from one database, and runs a DB2
' package explain section by section. adm_gen_ddl_batch resolves the admin definition, builds and
' filters the object list, then calls adm_gen_ddl_obj for each object. For each object it writes
' parent DDL first and its own definition next, and it writes child DDL once after the loop, all
' through admddl_write_one into a screen buffer, one file, or one file per object. State is shared
' through the ddl_options object (genned_ddl, appendmode, donefilewrite) and the module-level
' abortddl flag, which is polled between objects so a run can stop early.
Imports AQTDBINTERFACE

Partial Module sysadmin

    ''' <summary>
    ''' Pairs a title and type with an admobj and a flag that says whether to compare; the
    ''' constructor sets every field so none starts undefined.
    ''' </summary>
    Public Class compare_obj_type
        Public title As String
        Public type As String
        Public obj As admobj
        Public Do_Compare As Boolean

        Sub New()
            title = ""
            type = ""
            obj = Nothing
            Do_Compare = False

        End Sub

    End Class


#Region "aqt DDL generation"
    ''' <summary>
    ''' Returns error text only for failures found before the loop starts; otherwise it returns ""
    ''' and puts the completion message in result. Write errors and runtime errors also end with "".
    ''' ts1 shows progress, and comabort stays enabled while objects are processed.
    ''' </summary>
    Friend Function adm_gen_ddl_batch(ByVal ddlopt As ddl_options, ByVal comabort As Button, _
        ByVal ts1 As ToolStripLabel, ByRef result As String) As String

        ' ts1 = progress indicator on main form
        Dim dbname, statement, definition, tablename As String
        Dim down As Integer = 0
        Dim i, objcount, numtabs As Integer
        Dim j As Short
        Dim coll As Collection
        Dim p, outs As String
        Dim paramslist(4), pvals(4) As String
        Dim gensql As String
        Dim rc As Short
        Dim ret As Boolean
        Dim db As AQTDatabase
        Dim admo As admobj
        Dim admr As admrelobj
        Dim v As String
        Dim listcomplete As Boolean
        Dim target_v_db As AQTDatabase
        Dim progstring As String
        Dim gen_ddl_auth As Boolean

        ' Any runtime error jumps to gcerr, which shows the error, disables the abort button and
        ' returns "".
        On Error GoTo gcerr

        down = 0
        j = 0
        definition = ""
        objcount = 0
        dbname = ""
        tablename = ""
        rc = 0
        outs = ""
        listcomplete = False
        progstring = ""

        init_array(paramslist)
        init_array(pvals)

        numtabs = 0
        ret = False
        v = ""
        ' Cleared here so an abort from an earlier run does not stop this one at the first object.
        abortddl = False
        result = ""

        db = Databases.GetDBWithName(ddlopt.dbname)
        If db Is Nothing Then
            Return "You are not signed onto database " & ddlopt.dbname
        End If

        ' A different signed-on database named in generate_ddl_for becomes the target passed to
        ' adm_gen_ddl_obj and to the message; otherwise the source database is the target.
        If ddlopt.generate_ddl_for <> "" And ddlopt.generate_ddl_for <> ddlopt.dbname Then
            target_v_db = Databases.GetDBWithName(ddlopt.generate_ddl_for)
            If target_v_db Is Nothing Then
                Return "You are not signed onto database " & ddlopt.generate_ddl_for
            End If
        Else
            target_v_db = db
        End If

        ' Admin definitions are loaded once per database group, base ini file first and then the
        ' user ini file.
        If db.db_group.actions.loaded_cfg = False Then
            load_admin_info(db.db_group, db.adm_inifile, db, False)
            load_admin_info(db.db_group, db.adm_inifile_usr, db, True)
        End If
        ' i is the action index used by get_parms and adm_gen_ddl_obj; 0 means no definition
        ' exists.
        i = adm_get_action_for_obj(db, db.db_group, ddlopt.objname)

        If i = 0 Then
            Return "AQT admin component cannot find definition of object " & ddlopt.objname & " in database " & db.name
        End If


        admo = New admobj
        With admo
            ret = .get_parms(db.db_group, db, i, True)
        End With

        If ret = False Then
            Return ADM_OBJ_NOT_FOUND
        End If


        dbname = LCase(admo.objname)
        If dbname = "" Then dbname = "object"
        ' Output type 0 (screen) is turned into 1 (single file) here, so this path never fills the
        ' screen buffer.
        If ddlopt.output_type = 0 Then ddlopt.output_type = 1

        ddlopt.genned_ddl = ""
        ddlopt.donefilewrite = False
        ' The lowercased type name is stored before GetActualFileName runs, and it is also the
        ' object label in the final message.
        ddlopt.objname = dbname

        ddlopt.GetActualFileName()

        ' In single-file mode without append, the old file is deleted; admddl_write_one then turns
        ' appendmode on after its first successful write.
        If ddlopt.output_type = 1 And ddlopt.appendmode = False Then
            DeleteFile(ddlopt.actual_filename)
        End If

        If ddlopt.output_type = 2 Then
            Create_Dir_If_Doesnt_Exist(ddlopt.fdir, True)
        End If


        ' Get list of objects
        gensql = adm_get_sql2(db, admo.List_Query)

        If gensql = "" Then
            Return "No list-query defined for " & db.name
        End If

        ' The schema goes into the first entry of the shared sql_parms_value array before the list
        ' query runs.
        sql_parms_value(1) = ddlopt.schema

        If db.useodbc = True Or Left(gensql, 1) = "O" Or gensql = "" Then
            coll = GetODBCTables_coll(db, "TABLE", ddlopt.schema, ret)
        Else
            coll = get_data_into_collection(db, gensql, DLIM, ts1, comabort, ret, False)
        End If

        If ret = False Then
            Return errmsg
        End If

        ' Keeps only the names that match the filter; an empty filter keeps the whole list.
        If ddlopt.filter <> "" Then
            Dim c2 As New Collection

            For Each v In coll
                If matches_filter(ddlopt.filter, v) Then
                    c2.Add(v)
                End If
            Next
            coll = c2
        End If

        ' params for table
        p = admo.ParmsProperty
        If p = "" Then p = "<schema>,1"
        p = removebrak(p)
        splitup_line_simple(p, ",", 4, paramslist)
        admo.Auth_Gen_DDL = False

        Dim ad As admrelobj

        ' get which objects we're generating ddl for:
        rc = 0
        ' An empty checked list means the main object is generated. rc counts the main object,
        ' each checked related object and "auth"; if the count stays 0 there is nothing to
        ' generate.
        gen_ddl_auth = collection_contains_value(ddlopt.ddl_checked_items, admo.objname)
        If ddlopt.ddl_checked_items.Count = 0 Then gen_ddl_auth = True
        If gen_ddl_auth Then rc = rc + 1
        ' objects that are children of this one:
        For Each ad In admo.RelObjects
            If ad.obj_name <> "" Then
                ad.gen_ddl_for_this = collection_contains_value(ddlopt.ddl_checked_items, ad.obj_name)
                If ad.gen_ddl_for_this Then rc = rc + 1
                ' gen_at_end decides whether admddl_get_child_ddl includes this object's own SQL
                ' in the end-of-run output.
                ad.gen_at_end = collection_contains_value(ddlopt.ddl_genatend_items, ad.obj_name)
            End If
        Next
        admo.Auth_Gen_DDL = collection_contains_value(ddlopt.ddl_checked_items, "auth")
        If admo.Auth_Gen_DDL Then rc = rc + 1

        If rc = 0 Then
            Return "No objects specified"
        End If


        If comabort IsNot Nothing Then
            comabort.Enabled = True
        End If


        numtabs = coll.Count
        ' An abort is checked before each object and jumps to falldown, so the child DDL for the
        ' objects already processed is still written.
        For Each tablename In coll

            If abortddl Then
                GoTo falldown
            End If

            progstring = get_tabname(db, ddlopt.schema, tablename, False)
            down = down + 1

            v = "Generating DDL for " & progstring & " (" & down & "/" & numtabs & ")"
            If ts1 IsNot Nothing Then
                ts1.Text = v
            End If

            If dbug Then
                mod_trace("adm_gen_ddl", "---------->", v)
            End If

            ' Empty tokens stay empty. Any token other than "<schema>" or "1" ends the whole batch
            ' and returns an error.
            For j = 1 To 4
                pvals(j) = paramslist(j)

                If pvals(j) = "" Then
                    Continue For
                End If

                Select Case pvals(j)
                    Case "<schema>"
                        pvals(j) = ddlopt.schema
                    Case "1"
                        pvals(j) = tablename
                    Case Else
                        ' error - invalid parameter
                        v = "Error: invalid col spec " & pvals(j) & "."
                        If dbug Then
                            mod_trace("adm_gen_ddl", v)
                        End If
                        If comabort IsNot Nothing Then
                            comabort.Enabled = False
                        End If
                        Return v
                End Select
            Next

            ' The return value is the object's own definition; related-object DDL is read
            ' afterwards from each RelObjects entry's genned_sql.
            definition = adm_gen_ddl_obj(db, db.db_group, dbname, i, admo, "dbs", ddlopt, True, _
                                    admo.Auth_Gen_DDL, pvals(1), pvals(2), pvals(3), pvals(4), ts1, comabort, _
                                    gen_ddl_auth, objcount, v & ". ", target_v_db, True, False, True)

            If ts1 IsNot Nothing Then
                ts1.Text = v & ". " & "Completed"
            End If

            definition = adm_unreplace_ctl_chars(definition)

            ' delete last \r\n's 
            For j = 1 To 2
                If strRight(definition, 2) = vbCrLf Then
                    definition = strLeft(definition, Len(definition) - 2)
                End If
            Next

            ' Get any must-gen-before objects:
            For Each admr In admo.RelObjects
                If admr.is_parent Then
                    statement = admddl_get_parent_ddl(admr)
                    statement = adm_unreplace_ctl_chars(statement)

                    If statement <> "" Then
                        If Not admddl_write_one(ddlopt, statement, admr.obj_name) Then
                            GoTo writeerr
                        Else
                            admr.genned_sql = ""
                        End If

                    End If
                End If
            Next


            ' generate rest of the DDL for the object
            If Len(definition) > 0 Then
                If Not admddl_write_one(ddlopt, definition, tablename) Then
                    GoTo writeerr
                End If
            End If


            ' Re-enabling the button and pumping messages lets an abort click be handled before
            ' the next object.
            If comabort IsNot Nothing Then
                comabort.Enabled = True
            End If
            Application.DoEvents()

        Next

' Reached after the last object or after an abort.
falldown:


        ' make sure any must-be-at-end objects are there:
        For Each admr In admo.RelObjects

            ' Child DDL for related objects that are checked or marked must_gen is written once
            ' here, after all objects.
            If (admr.gen_ddl_for_this Or admr.must_gen) And admr.is_parent = False Then
                statement = admddl_get_child_ddl(admr)
                statement = adm_unreplace_ctl_chars(statement)

                If statement <> "" Then
                    If Not admddl_write_one(ddlopt, statement, admr.obj_name) Then
                        GoTo writeerr
                    End If
                End If
            End If
        Next

        ' remove any null characters in the generated DDL
        ddlopt.genned_ddl = Replace(ddlopt.genned_ddl, Chr(0), "")

        ' down counts the objects started, so it is 0 when the list is empty or the run was
        ' aborted before the first object.
        If down = 0 Then
            result = "No objects were selected"
            If ts1 IsNot Nothing Then
                ts1.Text = result
            End If
        Else
            result = adm_gen_ddl_message(dbname, ts1, dbamdi, down, ddlopt, target_v_db)
        End If

gcout:

        If comabort IsNot Nothing Then
            comabort.Enabled = False
        End If

        Return ""

gcerr:
        err_msg_simple("comgen_click", Err.Description)
        GoTo gcout
' Shows the module-level errmsg, skips the remaining output and still returns "".
writeerr:
        MsgBox(errmsg & vbCrLf & "DDL Generation aborted", MsgBoxStyle.Information)
        GoTo gcout
    End Function


    ''' <summary>
    ''' Builds the completion or abort text and puts it in ts1. Outside batch mode it then shows the
    ''' screen buffer, or offers to open the file or the directory. The text is returned.
    ''' </summary>
    Friend Function adm_gen_ddl_message(ByVal objname As String, _
                                        ByVal ts1 As ToolStripLabel, _
                                        ByVal f As Form, _
                                        ByVal numgen As Integer, _
                                        ByVal ddlopt As ddl_options, _
                                        ByVal target_db As AQTDatabase) As String

        Dim v As String

        ' An abort replaces the whole message, including the destination.
        If abortddl Then
            v = "Gen DDL was aborted and may not be complete"
        Else
            v = "Completed generating DDL for " & format_word(objname, numgen, False)

            Select Case ddlopt.output_type
                Case 1
                    v = v & " to file " & ddlopt.actual_filename
                Case 2
                    v = v & " to directory " & ddlopt.fdir
            End Select

        End If

        If ts1 IsNot Nothing Then
            ts1.Text = v
        End If
        If batchmode = False Then
            Select Case ddlopt.output_type
                Case 0
                    ' Screen output is shown in the message viewer along with the target database.
                    msg_box(ddlopt.genned_ddl, f, "DDL", False, True, False, False, Nothing, True, target_db, True, 0, regtype <> "X")
                Case 1
                    If MsgBox("DDL generated to file " & ddlopt.actual_filename & _
                        "." & vbCrLf & "Do you wish to view a sample of the file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        show_file(ddlopt.actual_filename, f, False)
                    End If
                Case 2
                    If MsgBox("DDL saved to files in directory " & ddlopt.fdir & _
                        "." & vbCrLf & "Do you wish to view the directory?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        OpenDirectory(ddlopt.fdir)
                    End If
            End Select
        End If

        Return v

    End Function


    ''' <summary>
    ''' Works depth first: parents of parents come before this entry's own genned_sql, and a blank
    ''' line separates each chunk. On error the function returns Nothing, which VB string
    ''' comparisons treat as "".
    ''' </summary>
    Friend Function admddl_get_parent_ddl(ByVal admr As admrelobj) As String
        ' Build DDL for list of objects, recursing to get DDL from
        ' those objects children first

        Dim out, v As String
        Dim ar As admrelobj

        On Error GoTo gaderr

        out = ""
        For Each ar In admr.relobj.RelObjects
            If ar.is_parent Then
                v = admddl_get_parent_ddl(ar)
                If v <> "" Then
                    out = concat(out, v, vbCrLf & vbCrLf)
                End If
            End If
        Next

        If admr.genned_sql <> "" Then
            out = concat(out, admr.genned_sql, vbCrLf & vbCrLf)
        End If

        Return out

gaderr:
        err_msg_simple("getpar", Err.Description)

    End Function

    ''' <summary>
    ''' Unlike the parent walk, this entry's own SQL is included only when gen_at_end is set.
    ''' Non-parent children are then appended recursively.
    ''' </summary>
    Friend Function admddl_get_child_ddl(ByVal admr As admrelobj) As String
        ' Build DDL for an object, followed by the DDL of
        ' its child objects, recursing into their children

        Dim out, v As String
        Dim ar As admrelobj

        On Error GoTo gaderr

        out = ""
        If admr.genned_sql <> "" And admr.gen_at_end = True Then
            out = admr.genned_sql
        End If

        For Each ar In admr.relobj.RelObjects
            If ar.is_parent = False Then
                v = admddl_get_child_ddl(ar)
                If v <> "" Then
                    out = concat(out, v, vbCrLf & vbCrLf)
                End If
            End If
        Next

        Return out

gaderr:
        err_msg_simple("getchild", Err.Description)
    End Function

    ''' <summary>
    ''' Returns False when save_to_file reports failure; a True result from save_to_file is treated
    ''' as an error.
    ''' </summary>
    Friend Function admddl_write_one(ByVal dopt As ddl_options, ByVal outone As String, ByVal objname As String) As Boolean
        ' Write a chunk of sql to destination file

        Dim v As String
        Dim ret As Boolean

        ret = True

        Select Case dopt.output_type
            Case 0 ' Screen
                ' Screen chunks are joined with a blank line between them, and none is added
                ' before the first.
                If Len(dopt.genned_ddl) > 0 Then
                    dopt.genned_ddl = dopt.genned_ddl & vbCrLf & vbCrLf
                End If
                dopt.genned_ddl = dopt.genned_ddl & outone
            Case 1 ' File
                ' After the first file write, each chunk starts with a CRLF and appendmode is
                ' forced on, so later chunks append to the same file.
                If dopt.donefilewrite Then
                    outone = vbCrLf & outone
                End If
                If save_to_file(dopt.actual_filename, outone, , , dopt.appendmode) Then
                    GoTo writeerr
                Else
                    dopt.appendmode = True
                    dopt.donefilewrite = True
                End If
            Case 2
                ' build file name.  Replace any <obj> tokens in the mask with the $objname
                v = LCase(dopt.fdir & Replace(dopt.mask, "<obj>", objname))
                If save_to_file(v, outone) Then
                    GoTo writeerr
                End If
        End Select

        GoTo wout

writeerr:
        ret = False
wout:

        Return ret


    End Function

#End Region


#Region "explain package"
    ''' <summary>
    ''' Gets the package's section list from a system query, then runs each "@"-separated statement
    ''' of the explain-package query once per section. Returns "" on success, or error text.
    ''' </summary>
    Public Function adm_explain_db2_package(ByVal db As AQTDatabase, ByVal coll As String, _
    ByVal pack As String, ByVal ver As String) As String
        ' explain a db2 package

        Dim sql_section_query, gensql As String
        Dim coll_rows As Collection
        Dim v As String = ""
        Dim gen_collect As New Collection
        Dim ok As Boolean
        Dim ret As Integer
        Dim clist2 As Collection
        Dim sch, v2 As String
        Dim rownum As Integer = 0
        ' This local string shadows the module's trace routine name; here it is only the label for
        ' error reporting.
        Dim mod_trace As String = "sysadmin>adm_explain_db2_package"
        Dim result As String = ""

        Try

            ' First, get a list of all the package sections
            sql_section_query = Get_System_Query_Text(db, db.db_group.pkgsections)

            If sql_section_query = "" Then
                GoTo getout
            End If

            ' Each Replace changes only the first remaining "?", so the placeholders are filled in
            ' order: collection, package, version. Single quotes are doubled inside each value.
            sql_section_query = Replace(sql_section_query, "?", "'" & Replace(coll, "'", "''") & "'", 1, 1)
            sql_section_query = Replace(sql_section_query, "?", "'" & Replace(pack, "'", "''") & "'", 1, 1)
            sql_section_query = Replace(sql_section_query, "?", "'" & Replace(ver, "'", "''") & "'", 1, 1)

            coll_rows = disp_colinfo_collection(db, sql_section_query, Nothing, Nothing, rownum, ret, ok, True)

            If ok = False Then
                result = "Unable to get information on the package " & errmsg
                GoTo getout
            End If

            If coll_rows.Count = 0 Then
                result = "Package has no sections"
                GoTo getout
            End If

            gensql = Get_System_Query_Text(db, db.db_group.explainpackage)

            clist2 = splitup_line_coll(gensql, "@")

            ' An empty explain-schema option is inserted as the bare word Null in place of
            ' <schema>.
            sch = opt.db2explain_schema.value
            If sch = "" Then
                sch = "Null"
            End If

            For Each colprof As Collection In coll_rows
                ' The first column of each row is the section number, and it is inserted without
                ' quotes.
                v2 = colprof(1)
                For Each gensql In clist2
                    gensql = gensql.Replace("<coll>", Replace(coll, "'", "''"))
                    gensql = gensql.Replace("<pkg>", Replace(pack, "'", "''"))
                    gensql = gensql.Replace("<version>", Replace(ver, "'", "''"))
                    gensql = gensql.Replace("<section>", v2)
                    gensql = gensql.Replace("<schema>", sch)

                    do_sql_new(db, gensql, mod_trace, 0, opt.maxcol(db), Nothing, "N", ok, v, ret, False, Nothing, Nothing)

                    ' A message containing SQL20503N is counted as success, so explaining
                    ' continues.
                    If v.Contains("SQL20503N") Then
                        ok = True
                    End If

                    If Not ok Then
                        result = v
                        GoTo getout
                    End If
                Next
            Next


        Catch ex As Exception
            err_msg_simple(mod_trace, ex.Message)
            Return "Error processing explain " & ex.Message
        End Try

getout:

        Return result

    End Function


#End Region


    ''' <summary>
    ''' Holds one SQL text together with source fields; ToString returns the SQL, so list displays
    ''' show the statement.
    ''' </summary>
    Public Class AQT_adm_sql

        Public sql As String
        Public source_type As String
        Public source_num1 As Integer
        Public source_num2, source_num3 As Short
        Public result As String

        Sub New()
            sql = ""
            source_type = ""
            source_num1 = 0
            source_num2 = 0
            source_num3 = 0
            result = ""
        End Sub

        Public Overrides Function ToString() As String
            Return sql
        End Function

    End Class

End Module

''' <summary>
''' Holds table naming fields and a column collection. The constructor sets every string and creates
''' cols, so callers can add to it right away.
''' </summary>
Friend Class table_info
    Public dbname As String
    Public database As String
    Public tname As String
    Public sql As String
    Public tname_quoted As String
    Public c As String
    Public t As String
    Public cols As Collection
    Public servername As String
    Public include_hidden_cols_in_sql As Boolean

    Sub New()
        dbname = ""
        database = ""
        tname = ""
        sql = ""
        tname_quoted = ""
        c = ""
        t = ""
        servername = ""
        include_hidden_cols_in_sql = False
        cols = New Collection
    End Sub
End Class
