' Builds authorisation SQL from an authority grid, flattens an admin object's values into
' delimited text, and looks up configured actions, DDL and queries. The grant generator walks the
' grid's sorted rows. It loads each row's non-authority cells into the admobj parameters, then
' compares every authority cell's current Value with the value kept in its Tag. From that it
' queues revoke and grant statements through adm_sqlline into adm_sql_entries. The export routines
' write parameter values and a sub-object grid using control-character delimiters, and blank any
' column whose enable condition fails for that row. adm_get_sql_obj splices stored DDL text into
' SQL wherever a numbered ddl reference appears.
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Grid.Reporting
Imports System.Data
Imports Syncfusion.Windows.Edit
Imports aqtdbinterface.aqtdb

Partial Module sysadmin
#Region " adm_object subs "
    ''' <summary>
    ''' Always returns ""; the output is the entries left in adm_sql_entries. With gen_mode 0 only
    ''' changed cells produce SQL, gen_mode 1 grants every non-N cell with no revoke, and gen_mode 2
    ''' revokes every non-N cell with no grant.
    ''' </summary>
    Function adm_gen_auth_fromgrid_xg(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, ByRef xg As GridControl, ByRef adm As admobj, ByRef gen_mode As Short, ByRef user_mode As Boolean, _
          ByRef objname As String, ByRef user_name As String, ByRef user_type As String, ByRef sqlid As String, _
          ByRef skelsql_grant As String, ByRef skelsql_revoke As String, ByVal stat As ToolStripStatusLabel) As String
        Dim skipped(1) As Boolean
        Dim z As Integer
        Dim newval As String
        Dim oldval As String
        Dim newval2 As String
        Dim oldval2 As String
        Dim line As String
        Dim sqlstr As String
        Dim t_sqls(5) As String
        Dim r_sqls(5) As String
        Dim auth_string As String
        Dim grant_it As Boolean
        Dim value_col As Short
        Dim grant_col As Short
        Dim revokeline As String
        Dim lc, oc As Short
        Dim parm As admparm
        Dim changecount As Short
        Dim dr As Xceed.Grid.DataRow
        Dim sortedrows As Xceed.Grid.Collections.ReadOnlyDataRowList

        adm_gen_auth_fromgrid_xg = ""

        Try
            adm_sql_entries.Clear()
            line = ""

            ' On aqt_type "3" the run is wrapped in set current sqlid statements, with quotes in
            ' sqlid doubled; changecount counts these so they are not reported as changes.
            If sqlid <> "" Then
                Select Case db.aqt_type
                    Case "3"
                        line = "set current sqlid = '" & Replace(UCase(sqlid), "'", "''") & "'"
                        changecount += 1
                    Case Else

                End Select
                If line <> "" Then
                    adm_sqlline(line, "o", 0, 0, 0)
                End If
            End If
            For z = 1 To adm.Parameters.Count
                If adm.Parameters(z).Special_Type = "s" Then value_col = z
                If adm.Parameters(z).Special_Type = "n" Then grant_col = z
            Next z
            ' skipped is indexed by 1-based column number, so its upper bound must equal the
            ' column count.
            If xg.Columns.Count > 0 Then ReDim skipped(xg.Columns.Count)
            ' For each row in the grid
            sortedrows = xg.GetSortedDataRows(True)
            For Each dr In sortedrows
                ' z is the 1-based row number passed to adm_sqlline together with the column.
                z = dr.Index + 1
                ' Unless gen_mode is above 0, only visible rows tagged "alt" are processed.
                If (dr.Tag = "alt" And dr.Visible) Or gen_mode > 0 Then
                    For lc = 1 To xg.Columns.Count
                        If adm.ParmOK(lc) Then
                            parm = CType(adm.Parameters.Item(lc), admparm)
                            ' Name columns are copied into the parameters so adm_gen_sql_obj can
                            ' substitute them; fullname uses whatever Schema holds when the name
                            ' column is read, so the schema column must come first.
                            If parm.Special_Type <> "a" And parm.Special_Type <> "an" Then
                                parm.Value = CType(dr.Cells(lc - 1).Value, String)
                                If parm.Special_Type = "s" Then adm.Schema = parm.Value
                                If parm.Special_Type = "n" Then
                                    adm.Tname = parm.Value
                                    adm.fullname = get_tabname(db, adm.Schema, adm.Tname, True, "", False, False, "")
                                End If
                            End If

                            ' Clears any skip flag left by the previous row.
                            skipped(lc) = False
                        End If
                    Next

                    For lc = 1 To xg.Columns.Count
                        If adm.ParmOK(lc) Then
                            parm = CType(adm.Parameters(lc), admparm)
                            If parm.Special_Type = "a" Then
                                newval = CType(dr.Cells(lc - 1).Value, String)
                                oldval = CType(dr.Cells(lc - 1).Tag, String)
                                ' A blank cell counts as "N", so blank to "N" is not a change.
                                If newval = "" Then newval = "N"
                                If oldval = "" Then oldval = "N"
                                ' This column was already folded into an earlier statement for
                                ' this row.
                                If skipped(lc) Then Goto processnext
                                ' And binds tighter than Or, so changed cells always qualify, and
                                ' with gen_mode above 0 unchanged cells qualify unless they are
                                ' "N".
                                If StrComp(newval, oldval, CompareMethod.Text) <> 0 Or gen_mode > 0 And newval <> "N" Then

                                    auth_string = LCase(adm.Parameters(lc).parmname)
                                    ' Later authority columns with the same old and new values
                                    ' join this statement and are skipped; if select and insert
                                    ' both go from N to Y, one grant of "select, insert" is
                                    ' produced.
                                    For oc = lc + 1 To xg.Columns.Count
                                        If adm.ParmOK(oc) Then
                                            parm = CType(adm.Parameters(lc), admparm)
                                            If adm.Parameters(oc).Special_Type = "a" Then
                                                newval2 = CType(dr.Cells(oc - 1).Value, String)
                                                oldval2 = CType(dr.Cells(oc - 1).Tag, String)
                                                If newval2 = "" Then newval2 = "N"
                                                If oldval2 = "" Then oldval2 = "N"
                                                If newval = newval2 And oldval = oldval2 Then
                                                    skipped(oc) = True
                                                    auth_string = auth_string & ", " & LCase(adm.Parameters(oc).parmname)
                                                End If
                                            End If
                                        End If
                                    Next oc
                                    line = ""
                                    revokeline = skelsql_revoke
                                    revokeline = Replace(revokeline, "<auth>", auth_string)
                                    ' Mode 1 clears oldval so no revoke is made; mode 2 moves the
                                    ' value to oldval and clears newval so only a revoke is made.
                                    If gen_mode = 1 Then oldval = ""
                                    If gen_mode = 2 Then
                                        oldval = newval
                                        newval = ""
                                    End If
                                    ' A revoke is needed when leaving "G", or when leaving "Y" for
                                    ' anything but "G". For example, G to Y revokes and then
                                    ' grants without grant option, while Y to G only grants with
                                    ' grant option.
                                    Select Case oldval
                                        Case "G"
                                        Case "Y"
                                            If newval = "G" Then revokeline = ""
                                        Case Else
                                            revokeline = ""
                                    End Select
                                    If Len(revokeline) > 0 Then
                                        line = adm_gen_sql_obj(db, revokeline, adm, False, False, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                                        If db.aqt_type = "3" Then line = adm_change_390_public(line)
                                        adm_sqlline(line, "r", z, lc, 0)
                                    End If
                                    line = ""
                                    grant_it = False
                                    sqlstr = skelsql_grant
                                    sqlstr = Replace(sqlstr, "<auth>", auth_string)
                                    ' On aqt_type "I" a given sqlid is appended as the grantor.
                                    If db.aqt_type = "I" And sqlid <> "" Then sqlstr = sqlstr & " as " & sqlid
                                    ' Only "G" and "Y" produce a grant; any other value empties
                                    ' sqlstr.
                                    Select Case newval
                                        Case "G"
                                            grant_it = True
                                        Case "Y"
                                        Case Else
                                            sqlstr = ""
                                    End Select
                                    If Len(sqlstr) > 0 Then
                                        If grant_it Then
                                            ' Skeletons with a <grant> placeholder get y or n;
                                            ' skeletons without it get " with grant option"
                                            ' appended only for "G".
                                            If InStr(sqlstr, "<grant>") = 0 Then
                                                sqlstr = sqlstr & " with grant option"
                                            Else
                                                sqlstr = Replace(sqlstr, "<grant>", "y")
                                            End If
                                        Else
                                            sqlstr = Replace(sqlstr, "<grant>", "n")
                                        End If
                                        line = adm_gen_sql_obj(db, sqlstr, adm, False, False, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                                        If db.aqt_type = "3" Then line = adm_change_390_public(line)
                                        adm_sqlline(line, "g", z, lc, 0)
                                    End If
                                End If
                            End If
                        End If

processnext:
                    Next lc
                End If
                ' Every time the entry count is a non-zero multiple of 100, shows progress, lets
                ' the UI process events, and stops the row loop if abort was set.
                If ((adm_sql_entries.Count Mod 100) = 0) And adm_sql_entries.Count > 0 Then
                    stat.Text = adm_sql_entries.Count & " entries generated so far..."
                    DoEvents()
                    If abort Then Exit For
                End If
            Next dr
            ' Restores the sqlid to the user after all rows.
            If sqlid <> "" Then
                line = ""
                Select Case db.aqt_type
                    Case "3"
                        line = "set current sqlid = user"
                        changecount += 1
                End Select
                adm_sqlline(line, "o", 0, 0, 0)
            End If
            ' Only the sqlid lines were generated, so nothing in the grid led to SQL.
            If adm_sql_entries.Count - changecount <= 0 Then MsgBox("Nothing changed")
            stat.Text = format_word("entry", adm_sql_entries.Count, False) & " generated"
        Catch ex As Exception
            ' On error, entries already queued stay in adm_sql_entries.
            err_msg_simple("sysadmin > adm_gen_auth_fromgrid_xg: ", ex.Message, "")
        End Try
    End Function
    ''' <summary>
    ''' Layout is each parameter value, then schema, name and fullname, each ending in Chr(1), then
    ''' Chr(2) and the grid export with Chr(3) between columns and Chr(4) between rows. Returns ""
    ''' when adm is Nothing or no sub-object has a grid.
    ''' </summary>
    Public Function flatten_entry_obj(ByRef adm As admobj, ByVal db As AQTDatabase, ByVal mode As String) As String
        On Error GoTo err_handler
        Dim sc As Short
        Dim str1 As String
        Dim xg As GridControl
        Dim parm As admparm
        flatten_entry_obj = ""
        If adm Is Nothing Then Exit Function
        str1 = ""
        For Each parm In adm.Parameters
            str1 &= parm.Value & Chr(1)
        Next
        str1 &= adm.Schema & Chr(1)
        str1 &= adm.Tname & Chr(1)
        str1 &= adm.fullname & Chr(1)
        ' Each sub-object with a grid overwrites the result, so the last such sub-object is the
        ' one exported.
        For sc = 1 To adm.SubObjects.Count
            xg = adm.SubObjects(sc).xg
            If Not xg Is Nothing Then
                flatten_entry_obj = grid_export_xg(xg, adm, Chr(3), Chr(4), db, mode)
                flatten_entry_obj = str1 & Chr(2) & flatten_entry_obj
            End If
        Next
        Exit Function
err_handler:
        err_msg_simple("flatten_entry", Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Returns all rows joined together, despite the onerow name. Two rows of three columns with
    ''' "," and ";" give "a,b,c;d,e,f".
    ''' </summary>
    Public Function grid_export_xg(ByRef xg As GridControl, ByRef adm As admobj, ByRef coldelim As String, ByRef rowdelim As String, ByVal db As AQTDatabase, ByVal mode As String) As String
        On Error GoTo err_handler
        Dim lc As Integer
        Dim value As String
        Dim colcount As Short
        Dim cc As Short
        Dim onerow As String

        grid_export_xg = ""
        onerow = ""

        If adm Is Nothing Then Exit Function

        ' Only as many columns as there are both grid columns and parameters are written.
        colcount = IIf(xg.Columns.Count > adm.Parameters.Count, adm.Parameters.Count, xg.Columns.Count)
        Dim dr As Xceed.Grid.DataRow
        Dim dc As Short
        Dim parm As admparm
        Dim cond As String
        Dim objcond As String
        Dim shw As Boolean
        ' Every cell of the row is loaded into the parameters first, so enable conditions can
        ' refer to any column of the same row.
        For Each dr In xg.GetSortedDataRows(True)
            For dc = 1 To colcount
                parm = CType(adm.Parameters(dc), admparm)
                If TypeOf dr.Cells(dc - 1).Value Is Boolean Then
                    parm.Value = IIf(CType(dr.Cells(dc - 1).Value, Boolean), "Y", "N")
                Else
                    parm.Value = CType(dr.Cells(dc - 1).Value, String)
                End If
            Next
            ' Mode "alt" tests Alt_Enabled, and any other mode tests Enabled. An empty condition
            ' means the column is shown; a failed condition writes an empty value but keeps the
            ' delimiter.
            For cc = 1 To colcount
                parm = CType(adm.Parameters(cc), admparm)
                If mode = "alt" Then
                    cond = parm.Alt_Enabled
                Else
                    cond = parm.Enabled
                End If
                If cond <> "" Then
                    objcond = adm_gen_sql_obj(db, cond, adm, False, False)
                    shw = adm_check_condition(objcond)
                Else
                    shw = True
                End If
                If shw = False Then
                    value = ""
                Else
                    ' Boolean cells are written as Y or N.
                    If TypeOf dr.Cells(cc - 1).Value Is Boolean Then
                        value = IIf(CType(dr.Cells(cc - 1).Value, Boolean), "Y", "N")
                    Else
                        value = CType(dr.Cells(cc - 1).Value, String)
                    End If
                End If
                onerow &= value
                If cc < colcount Then
                    onerow &= coldelim
                End If
            Next
            onerow = onerow
            lc += 1
            ' The row delimiter goes between rows only, based on the count of rows written against
            ' xg.DataRows.Count.
            If lc < xg.DataRows.Count Then
                onerow &= rowdelim
            End If
        Next dr
        grid_export_xg = onerow
        Exit Function
err_handler:
        err_msg_simple("grid_export", Err.Description)
        Exit Function
    End Function
    Public Function adm_get_action_for_obj(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, ByRef o As String) As Short
        'returns action for object o
        'returns 0 if no action
        On Error GoTo err_handler
        Dim lc As Short
        lc = 0
        Dim ao As admactionobj
        Dim sys_entry As admactionobj = Nothing
        ' Scans the actions of db.db_group and takes the last matching entry, so a later match
        ' overrides an earlier one.
        For Each ao In db.db_group.actions.admactions
            '.title field should contain a valid object
            If ao.objtypes.Count > 0 Then
                ' Only actions whose first object type is ADM_OBJ and whose title or title2 equals
                ' o, ignoring case, are considered.
                If ao.objtypes(1) = ADM_OBJ And (AQTStrComp(ao.title, o, CompareMethod.Text) = 0 Or AQTStrComp(ao.title2, o, CompareMethod.Text) = 0) Then
                    If Len(ao.ShowIf) > 0 Then
                        If Not adm_showif(db, ao.ShowIf) Then Continue For
                    End If

                    ' A user entry is linked to the most recent non-user match before it, or to
                    ' Nothing if there is none.
                    If ao.user_entry Then
                        ao.system_entry = sys_entry
                    Else
                        sys_entry = ao
                    End If
                    lc = ao.actionno
                End If

            End If
        Next
        If dbug Then _
            mod_trace("adm_get_action_for_obj", "object=" & o, "entry=" & CType(lc, String))
        Return (lc)
err_handler:
        err_msg_simple("adm_get_act_for_obj", Err.Description, o)
        Exit Function
    End Function
    Function adm_get_sql_obj(ByRef dbg As AQTDBGroup, sql As String, ByRef adm As admobj) As String
        'Get a line of sql text with all the placeholders replace with the object (adm) being used.
        'Don't resolve database versioning
        On Error GoTo err_handler
        Dim n, c As Short
        Dim ddlno As Short
        Dim lc As Integer
        Dim check390 As Boolean
        ' Returns sql unchanged when adm is Nothing or the text has no "ddl".
        adm_get_sql_obj = sql
        If adm Is Nothing Then Exit Function
        c = InStr(1, sql, "ddl", CompareMethod.Text)
        If c = 0 Then Exit Function
        ' Placeholders are resolved first, without a database, because they may hide or produce
        ' the ddl reference.
        If InStr(sql, "<") > 0 Then
            sql = adm_gen_sql_obj(Nothing, sql, adm, False, False)
            c = InStr(1, sql, "ddl", CompareMethod.Text)
            If c = 0 Then Exit Function
        End If
        ' Finds the first "ddl" that has a digit within the next three characters and that is at
        ' the start or follows a character accepted by IsSpecialChar; n is the last such digit.
        Do
            n = 0
            For lc = 3 To 5
                If IsNumeric(Mid(sql, c + lc, 1)) Then n = c + lc
            Next
            If c > 1 Then
                check390 = IsSpecialChar(Mid(sql, c - 1, 1))
            Else
                check390 = True
            End If
            If n = 0 Or check390 = False Then
                c = InStr(c + 1, sql, "ddl", CompareMethod.Text)
                If c = 0 Then
                    Exit Function
                End If
            Else
                Exit Do
            End If
        Loop
        If n > 0 Then
            ' For "ddl12 x", c=1 and the digits sit at 4 and 5, so n=5, Mid takes 2 characters and
            ' ddlno=12.
            ddlno = CType(Val(Mid(sql, c + 3, n - c - 2)), Short)
        Else
            ddlno = 0
        End If
        If ddlno > 0 Then
            ' Only this first reference is replaced; the text after its digits is appended. An
            ' unknown number inserts an empty string.
            adm_get_sql_obj = Left(sql, c - 1) & adm_get_ddl_text(dbg, ddlno)
            If n > 0 Then
                Return (adm_get_sql_obj & Mid(sql, n + 1))
            Else
                Exit Function
            End If
        Else
            ' A reference numbered 0 returns the placeholder-resolved sql with no DDL inserted.
            Return (sql)
        End If
        Exit Function
err_handler:
        err_msg_simple("adm_get_sql_obj", Err.Description, sql)
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the first DDL entry with this number, or Nothing.
    ''' </summary>
    Function adm_get_ddl(dbg As AQTDBGroup, ByVal ddlno As Short) As admddlobj
        Dim ddl As admddlobj
        adm_get_ddl = Nothing
        For Each ddl In dbg.actions.admddls
            If ddl.ddlno = ddlno Then
                adm_get_ddl = ddl
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Both the number and the userentry flag must match; returns Nothing if no query matches.
    ''' </summary>
    Function adm_get_query(dbg As AQTDBGroup, ByVal queryno As Short, ByVal userentry As Boolean) As admqueryobj
        Dim Q As admqueryobj
        adm_get_query = Nothing
        For Each Q In dbg.actions.admqueries
            If Q.queryno = queryno And Q.userentry = userentry Then
                adm_get_query = Q
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns "" when no matching query exists.
    ''' </summary>
    Function adm_get_query_text(dbg As AQTDBGroup, ByVal queryno As Short, ByVal userentry As Boolean) As String
        Dim Q As admqueryobj
        adm_get_query_text = ""
        Q = adm_get_query(dbg, queryno, userentry)
        If Not Q Is Nothing Then
            adm_get_query_text = Q.sql
        End If
    End Function
    ''' <summary>
    ''' Returns "" when no DDL entry has this number.
    ''' </summary>
    Function adm_get_ddl_text(dbg As AQTDBGroup, ByVal ddlno As Short) As String
        Dim ddl As admddlobj
        adm_get_ddl_text = ""
        ddl = adm_get_ddl(dbg, ddlno)
        If Not ddl Is Nothing Then
            adm_get_ddl_text = ddl.sql
        End If
    End Function
    ''' <summary>
    ''' Clears the changed flag on every parameter; does nothing when adm is Nothing.
    ''' </summary>
    Sub adm_reset_changed_obj(ByRef adm As admobj)
        Dim parm As admparm
        If adm Is Nothing Then Exit Sub
        For Each parm In adm.Parameters
            parm.changed = False
        Next
    End Sub
#End Region
End Module
