Imports Syncfusion.Windows.Forms.Diagram
Imports Xceed.Grid
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms.Tools
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Environment
Imports Xceed.Chart.Standard
Imports Microsoft.Win32.TaskScheduler
Imports Syncfusion.Windows.Forms.Edit
Imports System.IO.Pipes
Imports Xceed.Grid.Reporting
Imports Syncfusion.Windows.Forms
Imports Xceed.Editors
Imports System.Net.Mail
Imports Syncfusion.Windows.Forms.Tools.DocumentBarItem
Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Xceed.Utils.Math
Imports System.Data.SqlClient
Imports System.Security
Imports Xceed.Utils.Data

Partial Module sysadmin
    ''' <summary>
    ''' Writes either the system entries (write_user_entry False) or the user entries (True) of act
    ''' to fname, overwriting it. User mode deletes the file again when nothing was written, while
    ''' system mode confirms the save and clears changeadmconfig.
    ''' </summary>
    Public Sub write_admin_info(ByRef act As AQTCfgActions, ByRef fname As String, ByRef write_user_entry As Boolean, Optional ByVal write_parms As Boolean = True, Optional ByVal write_sql As Boolean = True)
        'write files containing admin parms, queries, and dialog queries
        On Error GoTo error_handler
        Dim buf As String, objtype As String
        Dim cnt As Short, i As Integer
        Dim bq As admqueryobj, admo As admactionobj
        ' Nothing is opened or written when IsLicensed fails, so the file is left untouched.
        If IsLicensed() = False Then
            MsgBox(unreg)
            Exit Sub
        End If
        cnt = 0
        x = FreeFile()
        FileOpen(x, fname, OpenMode.Output)

        For Each admo In act.admactions
            ' Untitled actions are skipped, and so are actions whose user_entry flag differs from
            ' the requested set.
            If admo.title = "" Then Continue For
            If admo.user_entry <> write_user_entry Then Continue For
            If admo.user_entry Then
                ' A user entry is not written when adm_compare_action_obj returns True for it
                ' against its system_entry.
                If adm_compare_action_obj(admo, admo.system_entry, False) Then
                    Continue For
                End If
            End If
            objtype = delimited_list_obj(admo.objtypes, ",")
            ' An action with objtypes "table,view" and title "Drop" gives a line starting
            ' "action;table,view;Drop;", followed by actiontype, menu_group and ShowIf. An
            ' "image=...;" field is added only when an image is set.
            buf = "action;" & objtype & ";" & admo.title & ";" & admo.actiontype & ";" & admo.menu_group & ";" & admo.ShowIf & ";"
            If admo.image <> "" Then buf = buf & "image=" & admo.image & ";"
            PrintLine(x, buf)
            cnt += 1
            ' Each non-blank parameter goes on its own tab-indented line directly under its action
            ' line.
            For Each aparm As String In admo.ActionParms
                If aparm <> "" Then
                    buf = vbTab & aparm & ";"
                    PrintLine(x, buf)
                    ' cnt counts action, parameter, ddl and query lines.
                    cnt += 1
                End If
            Next aparm
        Next admo
        ' This blank separator is always written and is not counted, so a user file holding only
        ' it is still deleted.
        buf = ""
        PrintLine(x, buf)
        ' ddl lines are written only to the system file.
        If write_user_entry = False Then
            buf = ""
            For Each addl As admddlobj In act.admddls
                If addl.sql <> "" Then
                    buf = "ddl;" & addl.ddlno & ";" & addl.sql & ";"
                    PrintLine(x, buf)
                    cnt += 1
                End If
            Next addl
        End If
        For Each bq In act.admqueries
            If bq.userentry <> write_user_entry Then Continue For
            buf = "query;" & bq.queryno & ";" & bq.sql & ";"
            PrintLine(x, buf)
            cnt += 1
        Next bq
        FileClose(x)
        ' cnt only matters in user mode: zero counted lines means the file holds nothing but the
        ' separator.
        If write_user_entry = False Then
            MsgBox("Admin config file saved to file " & fname)
            changeadmconfig = False
        Else
            If cnt = 0 Then DeleteFile(fname)
        End If
        Exit Sub
' The file is closed here too, so a failed write does not leave the file number open.
error_handler:
        FileClose(x)
        MsgBox("Error writing file " & fname & vbCrLf & Err.Description)
    End Sub
    ''' <summary>
    ''' Generates one object-level resync statement for mode "d", "c" or "a" and appends it to
    ''' objcomp.resync_file_actual. Unresolvable changes are written as a "--Note" comment and
    ''' counted in genned_failed. needs_redef is ByRef and tells the caller that the alter must be
    ''' done by redefinition instead.
    ''' </summary>
    Private Sub adm_compare_generate_resync(ByVal mode As String, ByVal db As AQTDatabase, ByVal adm As admobj,
                                            ByVal objcomp As aqtobjcomp,
                                            Optional ByVal admp As admparm = Nothing, Optional ByVal oldval As String = "", Optional ByVal newval As String = "",
                       Optional ByVal copyfromdb As AQTDatabase = Nothing, Optional ByVal inc_title As Boolean = True, Optional ByRef needs_redef As Boolean = True)
        Const subname As String = "gen_resync"
        Dim out As String = ""
        Dim s As String = ""
        Dim prevsql As String = ""
        Dim parentname As String = ""
        Dim title As String, tempsql As String
        Dim actiontype As String
        Dim delblanks As Boolean = False
        Dim delcomments As Boolean = False
        Dim ocbuf As String
        Try
            ' Reset first so the caller sees True only from the "<redef>" exit below.
            needs_redef = False
            If adm.ParentObj IsNot Nothing Then
                parentname = adm.ParentObj.fullname
            End If
            actiontype = mode
            Select Case actiontype
                Case "d"
                    ' With no DelSQL there is nothing to generate, so a note naming the object is
                    ' written in place of the drop.
                    If adm.DelSQL <> "" Then
                        If inc_title Then
                            title = "Drop "
                            out = adm_gen_title_obj(db, adm, title, "") & vbCrLf
                        End If
                        out &= adm_gen_sql_obj(db, adm.DelSQL, adm, delblanks, delcomments, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False) & objcomp.resync_delim
                        objcomp.genned_drops += 1
                    Else
                        out = "--Note: AQT is unable to generate the SQL for the following change" &
                         vbCrLf & "--Drop " & adm.Caption & " " & adm.fullname
                        objcomp.genned_failed += 1
                    End If
                Case "c"
                    ' Puts the resync delimiter into the DDL options so the generated DDL
                    ' statements end with it.
                    objcomp.resync_ddl_opt.delim = objcomp.resync_delim
                    ' DDL is built from the object as it exists in copyfromdb, which must be given
                    ' for mode "c". The note text passed in is used for parts the DDL generator
                    ' cannot produce.
                    ocbuf = adm_gen_ddl_obj(copyfromdb, copyfromdb.db_group, adm.objname, adm.ActionNo, adm, "dbs", objcomp.resync_ddl_opt, False,
                                        adm.Auth_Gen_DDL, adm.Schema, adm.Tname, "", "", Nothing, Nothing, True, 0,
                                        "--Note: AQT is unable to generate the SQL for the following change. ", db, False, False, inc_title)
                    out &= ocbuf
                    ' out is still empty before this point, so the test is effectively on ocbuf
                    ' being empty.
                    If out = "" Then
                        out = "--Note: AQT is unable to generate the SQL for the following change" & vbCrLf & "--Create " & adm.title & " " & adm.fullname & " against " & db.name
                        objcomp.genned_failed += 1
                    Else
                        out = ocbuf
                        objcomp.genned_created += 1
                    End If
                Case "a"
                    ' The parameter takes the new value before any SQL is generated, so the
                    ' templates below see it.
                    admp.Value = newval
                    ' "<redef>" is matched case-insensitively. When redefinition is allowed the
                    ' sub returns without writing anything, including the header. When it is not
                    ' allowed, control falls to the note branch below.
                    If admp.Alter_SQL.ToLower = "<redef>" Then
                        If objcomp.allow_redefine Then
                            needs_redef = True
                            Exit Sub
                        End If
                    End If
                    If admp.Alter_SQL <> "" And admp.Alter_SQL.ToLower <> "<redef>" Then
                        tempsql = adm_gen_sql_obj(db, adm.AltSQL, adm, delblanks, delcomments, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                        s = admp.Alter_SQL
                        s = adm_get_sql_obj(db.db_group, s, adm)
                        ' "<altsql>" in the parameter's Alter_SQL is replaced by the object's
                        ' generated AltSQL, and the combined text is then generated once more
                        ' against the object.
                        s = Replace(s, "<altsql>", tempsql)
                        s = adm_gen_sql_obj(db, s, adm, delblanks, delcomments, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                        If s <> prevsql Then
                            out &= s & objcomp.resync_delim
                            objcomp.genned_alters += 1
                        End If
                        prevsql = s
                    Else
                        out = "--Note: AQT is unable to generate the SQL for the following change" &
                         vbCrLf & "--Change " & adm.title & " " & adm.fullname & IIf(parentname <> "", " in " & parentname, "") &
                         " value of " & admp.parmname & " from " & """" & oldval & """" & " to " & """" & newval & """"
                        objcomp.genned_failed += 1
                    End If
                    ' The header is written only on the alter path, before this call's text is
                    ' saved, so it precedes the first alter in the file.
                    adm_write_resync_header(objcomp)
            End Select
            out &= vbCrLf
            ' A mode other than "d", "c" or "a" still appends a bare line break here.
            save_file(objcomp.resync_file_actual, out, True, True, False, False, False, False)
        Catch ex As Exception
            err_msg_simple(subname, ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the "Resync ... to ..." banner once per comparison, using the resync_header_written
    ''' flag on objcomp.
    ''' </summary>
    Private Sub adm_write_resync_header(objcomp As aqtobjcomp)
        If objcomp.resync_header_written Then
            Exit Sub
        End If
        objcomp.resync_header_written = True
        Dim src_indx As Short, dst_indx As Short
        ' resync_schema1 True makes index 0 the source and index 1 the destination of the banner.
        ' False swaps them.
        If objcomp.resync_schema1 Then
            src_indx = 0
            dst_indx = 1
        Else
            src_indx = 1
            dst_indx = 0
        End If
        Dim s1 As String = StrDup(50, "-")
        ' The banner is a line of 50 dashes, "-- Resync <src object> in <src db>", "--     to <dst
        ' object> in <dst db>" and another line of 50 dashes.
        Dim s2 As String = s1 & vbCrLf &
        "-- Resync " & objcomp.adm(src_indx).fullname & " in " & objcomp.db(src_indx).name & vbCrLf &
        "--     to " & objcomp.adm(dst_indx).fullname & " in " & objcomp.db(dst_indx).name & vbCrLf & s1
        save_file(objcomp.resync_file_actual, s2, True, True, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Sub-object version of the resync generator for objects that have a ParentObj, with messages
    ''' naming the parent. prevsql is ByRef, so an identical alter statement produced by successive
    ''' calls is written only once. Errors are swallowed silently.
    ''' </summary>
    Private Sub adm_compare_generate_subobj_resync(objcomp As aqtobjcomp, ByVal mode As String, ByVal db As AQTDatabase, ByVal adm As admobj, ByVal resyncfile As String, ByRef prevsql As String,
            Optional ByVal admp As admparm = Nothing, Optional ByVal oldval As String = "", Optional ByVal newval As String = "")
        Dim buf As String = "", out As String = "", ss As String
        Dim parent As admobj, parentname As String

        Try
            buf = adm.title
            ' coltype is the title run through remove_last_char with "s" and lowercased, and is
            ' used only in the note texts.
            Dim coltype As String = remove_last_char(buf, "s").ToLower
            Dim colname As String
            parent = adm.ParentObj
            ' The first parameter's value is used as the sub-object's name in the notes.
            colname = CType(adm.Parameters(1), admparm).Value

            ' Objects without a parent produce nothing.
            If parent Is Nothing Then
                Exit Sub
            End If
            parentname = parent.fullname
            out = ""
            ss = ""
            Select Case mode
                Case "d"
                    ' The delimiter is added only to non-empty SQL, yet genned_drops counts the
                    ' drop either way.
                    If adm.DelSQL <> "" Then
                        ss = adm_get_sql_obj(db.db_group, adm.DelSQL, adm)
                        ss = adm_gen_sql_obj(db, ss, adm, False, False)
                        If ss <> "" Then
                            ss &= objcomp.resync_delim
                        End If
                        objcomp.genned_drops += 1
                    Else
                        out = "--Note: AQT is unable to generate the SQL for the following change" & vbCrLf & "--Drop " & coltype & " " & colname &
                         " from " & parentname
                        objcomp.genned_failed += 1
                    End If
                    out &= ss
                Case "c"
                    Dim out2 As String = ""
                    For i As Short = 1 To 2
                        ' Both AddSQL templates are tried in order, and each non-empty result
                        ' becomes a separate statement counted in genned_created.
                        If adm.AddSQL(i) <> "" Then
                            ' For column objects, adm_resync_check_null may switch the column to
                            ' allow nulls. Its note is then prepended to the add statements.
                            If adm.title.ToLower.StartsWith("col") Then
                                'AQTSCRIBE-20551 check ifnullable or null, and check if not nullable and default value entered
                                'if not entered, no adding the column
                                out2 &= adm_resync_check_null(adm)
                            End If
                            ss = adm_get_sql_obj(db.db_group, adm.AddSQL(i), adm)

                            ss = adm_gen_sql_obj(db, ss, adm, False, False)
                            If ss <> "" Then
                                If out2 <> "" Then
                                    out2 &= vbCrLf
                                End If
                                ' The statement goes through adm_do_colpos and is trimmed before
                                ' the delimiter is appended.
                                out2 &= adm_do_colpos(ss).Trim & objcomp.resync_delim
                                objcomp.genned_created += 1
                            End If
                        End If
                    Next i
                    ' No add statement at all, even when a null-check note exists, makes out2
                    ' empty only if the note was also empty. Otherwise the note and statements are
                    ' written.
                    If out2 <> "" Then
                        out &= out2
                    Else
                        out = "--Note: AQT is unable to generate the SQL for the following change" & vbCrLf & "--Add " & coltype & " " & colname &
                         " to " & parentname
                        objcomp.genned_failed += 1
                    End If
                Case "a"
                    If admp.Alter_SQL <> "" Then
                        Dim tempsql As String = adm_gen_sql_obj(db, adm.AltSQL, adm, False, False)
                        buf = admp.Alter_SQL
                        buf = adm_get_sql_obj(db.db_group, buf, adm)
                        buf = Replace(buf, "<altsql>", tempsql)
                        buf = adm_gen_sql_obj(db, buf, adm, False, False)
                        If buf <> "" Then
                            ' A repeated statement is skipped, but prevsql is still updated so the
                            ' next call compares against it.
                            If buf <> prevsql Then
                                out = out & buf & objcomp.resync_delim
                                objcomp.genned_alters += 1
                            End If
                            prevsql = buf
                        End If
                    Else
                        ' When the changed parameter is the name itself, the current value already
                        ' equals newval, so the note names the sub-object by oldval.
                        If colname = newval Then
                            'cascading, change name in message to oldval
                            colname = oldval
                        End If
                        out = "--Note: AQT is unable to generate the SQL for the following change" &
                             vbCrLf & "--Change " & coltype & " " & colname & " in " & parentname & " value of " & admp.parmname & " from " & """" & oldval & """" & " to " & """" & newval & """"
                        objcomp.genned_failed += 1
                    End If
            End Select
            ' The header and file are touched only when there is text, so an empty drop result
            ' writes nothing.
            If out <> "" Then
                out &= vbCrLf
                adm_write_resync_header(objcomp)
                save_file(resyncfile, out, True, True, False, False, False, False)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh admobj with default parameters for adm_base's action from db_base, then
    ''' copies adm_data's entry values into it through adm_copy_entry_obj.
    ''' </summary>
    Private Function adm_resync_copy(db_base As AQTDatabase, adm_base As admobj, db_data As AQTDatabase, adm_data As admobj) As admobj
        'this is a bit wasteful, resetting the obj when you really just want a copy
        Dim newobj As New admobj
        newobj.get_parms(db_base.db_group, db_base, adm_base.ActionNo, True, False, True, True, 0, True, "")
        adm_copy_entry_obj(db_base, db_base, adm_data, newobj, "")

        Return newobj
    End Function

    Private Sub adm_replace_schemaname_in_parms(adm As admobj, from_schema As String, to_schema As String)
        'If from_schema is recognized in one of the parms, replace it with new schema name.
        'This routine is called when the objects are not identical in the schema except for the name of the schema,
        'and we are writing out the alter commands required to make the destination identical
        Try
            ' Blank or identical schema names mean there is nothing to replace.
            If from_schema = "" Or to_schema = "" Or from_schema = to_schema Then
                Exit Sub
            End If
            For Each ap As admparm In adm.Parameters
                ap.Value = adm_replace_schemaname_in_parm(ap.Value, ap, from_schema, to_schema)
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Function adm_replace_schemaname_in_parm(inval As String, admp As admparm, from_schema As String, to_schema As String) As String
        Dim out As String
        Try
            If from_schema = "" Or to_schema = "" Or from_schema = to_schema Or inval = "" Then
                Return inval
            End If
            ' A value that is exactly the old schema name, compared case-insensitively, becomes
            ' the new name.
            If StrComp(inval, from_schema, CompareMethod.Text) = 0 Then
                Return to_schema
            End If
            ' Otherwise a case-insensitive regex replaces "from_schema." wherever it is not
            ' preceded by a word character, "$", "#" or "@". With from "DEV" and to "PROD",
            ' "dev.t1, xdev.t2" becomes "PROD.t1, xdev.t2".
            out = System.Text.RegularExpressions.Regex.Replace(inval, "(?<![\w$#@])" & System.Text.RegularExpressions.Regex.Escape(from_schema) & "\.", Function(m) to_schema & ".", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return out
        Catch ex As Exception
            Return inval
        End Try
    End Function

    ''' <summary>
    ''' Returns "" with no changes when a default flag is set. Otherwise it sets every "null"
    ''' parameter that is not yes to "y" and returns a note saying so, or returns "" if no such
    ''' parameter exists.
    ''' </summary>
    Public Function adm_resync_check_null(adm As admobj) As String
        'AQTSCRIBE-20551 - Ability to add a new column for some case where destination table is empty or values are acceptable to be nulls.
        Dim buf As String = ""
        ' A parameter whose name contains "default" but not "val", with a yes or "1" value, means
        ' a default is given, so the column is left as it is.
        For Each admp As admparm In adm.Parameters
            Dim parmn As String = admp.parmname.ToLower
            If parmn.Contains("default") Then
                If is_yes(admp.Value) Or admp.Value = "1" Then
                    If Not parmn.Contains("val") Then
                        buf = ""
                        GoTo exit_adm_resync_check_null
                    End If
                End If
            End If
        Next
        ' For example, a parameter "Nullable" with value "n" is set to "y" and the note is
        ' returned.
        For Each admp As admparm In adm.Parameters
            Dim hasnull As Boolean = admp.parmname.ToLower.Contains("null")
            Dim val As Boolean = is_yes(admp.Value)
            If hasnull And val = False Then
                admp.Value = "y"
                buf = "--Note: a new column cannot be added as NOT NULL. Changed to Nulls Allowed"
            End If
        Next
exit_adm_resync_check_null:
        Return buf
    End Function
End Module
