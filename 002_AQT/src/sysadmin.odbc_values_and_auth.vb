' Turns object metadata into parameter values, grid rows, grant statements or query text for the
' administration screens. Parameter values are unpacked from a line separated by Chr(3). Catalog
' data fetched through ODBC is copied into the shared Module1.query_results table, with its
' headings in Module1.query_colnames. Query text is chosen by number or by condition, then
' adjusted for some database types. Grants are handled in one of two ways from the same
' authorization flags: the rows of an Xceed grid are filled, or GRANT statements are built and
' joined into one string with each ending in Chr(1). adm_gen_sql_obj substitutes values into
' several templates, and adm_gen_object_auth_obj reaches the text path by passing
' adm_populate_grid_auth_xg Nothing for the grid and reading back outgrants.
Option Strict Off
Option Explicit On
Imports System.Web
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Persistence
Imports Syncfusion.Windows.Tools.Controls
Imports Xceed.Chart
Imports Syncfusion.Edit

Partial Module sysadmin

    ''' <summary>
    ''' Values are matched to parameters by position: the first field separated by Chr(3) goes to
    ''' the first parameter, and so on. The array has numparms+1 slots, so indexes 1 to numparms are
    ''' used and slot 0 stays empty. With no parameters, nothing is split.
    ''' </summary>
    Public Sub unflatten_entry_to_parms_obj(ByRef flatline As String, ByRef admsub As admobj)
        Dim parmno As Short
        Dim numparms As Short = admsub.Parameters.Count
        If numparms = 0 Then Exit Sub
        Dim values(numparms) As String
        Dim parm As admparm
        Module1.splitup_line_simple(flatline, Chr(3), numparms, values, True, False, False, False, "", False, False, False)
        parmno = 0
        For Each parm In admsub.Parameters
            parmno += 1
            ' parmno is incremented before use, so it follows the 1-based layout of values.
            parm.Value = values(parmno)
        Next
    End Sub

    Public Sub adm_default_msg(ByRef db As AQTDatabase)
        On Error Resume Next
        ' Clearing msgflag(5) before the box appears keeps later calls from repeating the warning.
        If db.db_group.actions.default_cfg And Module1.msgflag(5) Then
            Module1.msgflag(5) = False
            MsgBox("Warning: the Admin component of AQT has not been configured for your database (" & db.dbms_name & ")" & vbCrLf & "AQT will assume your database conforms to default SQL syntax; some functions may not work successfully.", MsgBoxStyle.OkOnly)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when adm has no authorization object; otherwise returns the grant
    ''' statements collected in outgrants.
    ''' </summary>
    Public Function adm_gen_object_auth_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef comabort As System.Windows.Forms.Button) As String
        Dim result As String
        Dim outgrants As String = ""
        result = ""
        Dim parmno As Short
        Dim authobj As admobj = adm.Auth_ObjId
        Dim gen_flag1, gen_flag2 As Boolean
        If authobj Is Nothing Then
        Else
            ' Slots 1 to 4 of the authorization object receive Auth_Parms 1 to 4 after
            ' substitution against adm, so they carry the current object's values before grants
            ' are read.
            For parmno = 1 To 4
                authobj(parmno) = adm_gen_sql_obj(db, adm.Auth_Parms(parmno), adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            Next
            ' With Nothing for the grid and an empty outgrants, the results come back as text in
            ' outgrants rather than as grid rows.
            adm_populate_grid_auth_xg(db, Nothing, outgrants, authobj, stat, comabort, False, "")
            result = outgrants
        End If
        Return result
    End Function

    ''' <summary>
    ''' Chooses what to fetch by Mid(sql, 2), so the first character is ignored: "xFC" selects FC.
    ''' Results start at row 1, column 1 of Module1.query_results, and their headings go into
    ''' query_colnames. parm1 and parm2 are reported as schema and table, and parm3 names a single
    ''' key or index. An unmatched code returns zero rows.
    ''' </summary>
    Public Sub adm_get_object_values_odbc(ByRef db As AQTDatabase, ByRef sql As String, ByRef parm1 As String, ByRef parm2 As String, ByRef parm3 As String, ByRef parm4 As String, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button)
        ' Resetting the count first makes an unmatched code or an early exit report zero rows.
        Module1.query_results_rows = 0
        On Error GoTo errhandler
        ' Ensures at least 500 rows by 30 columns before any case writes; the ReDim discards the
        ' earlier contents.
        If Module1.query_results_col_limit < 30 Then
            Module1.query_results_row_limit = 500
            Module1.query_results_col_limit = 30
            ReDim Module1.query_results(Module1.query_results_row_limit, Module1.query_results_col_limit)
        End If
        Dim rowno, colno, tabno As Short
        Dim include_it, all_items As Boolean
        Dim fk As fkobj
        Dim fkcol As fkcolobj
        Dim numcols As Short
        Dim col As column_type
        Dim ix As IndexType
        Dim ixcol As IndexCol
        Select Case Mid(sql, 2)
            Case "F", "FD"
                ' F lists every foreign key. FD keeps only the key named parm3 and passes Not
                ' all_items on to getODBCForeignKeys.
                all_items = Mid(sql, 2) = "F"
                Module1.getODBCForeignKeys(db, stat, 3, parm1, parm2, "F", Not all_items)
                Module1.query_results_rows = CShort(Module1.f_keys.Count)
                ' These provisional counts are overwritten after the loop with the number of rows
                ' kept and 9 columns.
                Module1.query_results_cols = 5
                Module1.query_colnames(1) = "schema"
                Module1.query_colnames(2) = "tab"
                Module1.query_colnames(3) = "cons"
                Module1.query_colnames(4) = "tabname"
                Module1.query_colnames(5) = "fkschema"
                Module1.query_colnames(6) = "fktab"
                Module1.query_colnames(7) = "fktabname"
                Module1.query_colnames(8) = "delrule"
                Module1.query_colnames(9) = "updrule"
                rowno = 0
                colno = 0
                For Each fk In Module1.f_keys
                    colno += 1
                    ' colno counts every key, kept or not, so an unnamed key gets the same
                    ' generated name (fk1, fk2, ...) here and in the FC case. A name that F lists
                    ' can therefore be looked up by FC.
                    If fk.f_kname = "" Then
                        fk.f_kname = "fk" & colno.ToString()
                    End If
                    If all_items Then
                        include_it = True
                    Else
                        include_it = fk.f_kname = parm3
                    End If
                    If include_it Then
                        rowno += 1
                        Module1.query_results(rowno, 1) = fk.fk_schema
                        Module1.query_results(rowno, 2) = fk.fk_tabname
                        Module1.query_results(rowno, 3) = fk.f_kname
                        Module1.query_results(rowno, 4) = fk.fk_fullname
                        Module1.query_results(rowno, 5) = fk.pk_schema
                        Module1.query_results(rowno, 6) = fk.pk_tabname
                        Module1.query_results(rowno, 7) = fk.pk_fullname
                        Module1.query_results(rowno, 8) = fk.del_rule
                        Module1.query_results(rowno, 9) = fk.upd_rule
                    End If
                Next
                Module1.query_results_rows = rowno
                Module1.query_results_cols = 9
            Case "FC"
                ' The narrowing flag is always passed here, and the key is then matched by name
                ' below.
                Module1.getODBCForeignKeys(db, stat, 3, parm1, parm2, "F", True)
                Module1.query_colnames(1) = "col"
                Module1.query_colnames(2) = "fkcol"
                Module1.query_results_rows = 0
                Module1.query_results_cols = 2
                rowno = 0
                colno = 0
                For Each fk In Module1.f_keys
                    colno += 1
                    If fk.f_kname = "" Then
                        fk.f_kname = "fk" & colno.ToString()
                    End If
                    ' Output comes only from the first key named parm3; if none matches, the row
                    ' count stays 0.
                    If fk.f_kname = parm3 Then
                        For Each fkcol In fk.cols
                            rowno += 1
                            Module1.query_results(rowno, 1) = fkcol.fk_colname
                            Module1.query_results(rowno, 2) = fkcol.pk_colname
                        Next
                        Module1.query_results_rows = CShort(fk.cols.Count)
                        Exit For
                    End If
                Next
            Case "C"
                ' tabno indexes Module1.tabinfo; 0 means no column information was found, and the
                ' case returns zero rows.
                tabno = Module1.get_colinfo(db, "", parm1, parm2, "", "", "", stat, ca, True, False, False, "", Nothing, False, "T", True, "", False)
                Module1.query_results_cols = 7
                Module1.query_colnames(1) = "colname"
                Module1.query_colnames(2) = "type"
                Module1.query_colnames(3) = "length"
                Module1.query_colnames(4) = "scale"
                Module1.query_colnames(5) = "nulls"
                Module1.query_colnames(6) = "default"
                Module1.query_colnames(7) = "remarks"
                If tabno = 0 Then
                    Module1.query_results_rows = 0
                    Exit Sub
                End If
                Module1.query_results_rows = CShort(Module1.tabinfo(tabno).cols.Count)
                colno = 0
                numcols = CShort(Module1.tabinfo(tabno).cols.Count)
                ' A table with more columns than the current row limit grows the result array,
                ' since each column becomes one row.
                If numcols > Module1.query_results_row_limit Then
                    Module1.query_results_row_limit = numcols
                    Module1.query_results_col_limit = 30
                    ReDim Module1.query_results(Module1.query_results_row_limit, Module1.query_results_col_limit)
                End If
                For Each col In Module1.tabinfo(tabno).cols
                    colno += 1
                    Module1.query_results(colno, 1) = col.Name
                    Module1.query_results(colno, 2) = col.type
                    Module1.query_results(colno, 3) = col.len_Renamed.ToString()
                    Module1.query_results(colno, 4) = col.dscale.ToString()
                    Module1.query_results(colno, 5) = col.nulls
                    Module1.query_results(colno, 6) = col.default_Renamed
                    Module1.query_results(colno, 7) = col.Desc
                Next
            Case "P", "PD"
                ' Slot 3 of pkname, indnum and indname holds this lookup's results; the PC case
                ' reads the same slot.
                Module1.pkname(3) = ""
                ' Drivers without SQLPrimaryKey fall back to the primary index, and its name is
                ' recorded as UNKNOWN rather than left blank.
                If db.supports_SQLPrimaryKey Then
                    Module1.getODBCprimarykey(db, 3, parm1, parm2, "", False)
                Else
                    Module1.getODBCprimaryindex(db, 3, parm1, parm2, "", False)
                    Module1.pkname(3) = UNKNOWN
                End If
                ' A key with no name is called pk_ followed by the table, e.g. pk_ORDERS for parm2
                ' ORDERS.
                If Module1.pkname(3) = "" Then
                    Module1.pkname(3) = "pk_" & parm2
                End If
                Module1.query_colnames(1) = "schema"
                Module1.query_colnames(2) = "tab"
                Module1.query_colnames(3) = "name"
                Module1.query_results_cols = 3
                ' indnum(3) is the number of key columns found, and a table with none yields no
                ' row.
                If Module1.indnum(3) > 0 Then
                    Module1.query_results(1, 1) = parm1
                    Module1.query_results(1, 2) = parm2
                    Module1.query_results(1, 3) = Module1.pkname(3)
                    Module1.query_results_rows = 1
                Else
                    Module1.query_results_rows = 0
                End If
            Case "PC"
                ' Column names always come from the primary index lookup, whether or not
                ' SQLPrimaryKey is supported.
                Module1.getODBCprimaryindex(db, 3, parm1, parm2, "", False)
                Module1.query_colnames(1) = "colname"
                Module1.query_results_cols = 1
                Module1.query_results_rows = Module1.indnum(3)
                For colno = 1 To Module1.query_results_rows
                    Module1.query_results(colno, 1) = Module1.indname(3, colno)
                Next
            Case "I", "ID"
                all_items = Mid(sql, 2) = "I"
                Module1.getODBCIndexes(db, parm1, parm2, Not all_items)
                Module1.query_colnames(1) = "schema"
                Module1.query_colnames(2) = "tab"
                Module1.query_colnames(3) = "ixschema"
                Module1.query_colnames(4) = "ixname"
                Module1.query_colnames(5) = "unique"
                rowno = 0
                For Each ix In Module1.ix_list
                    If all_items Then
                        include_it = True
                    Else
                        include_it = ix.Name = parm3
                    End If
                    ' For databases of type Y, an index named PRIMARY is always left out, even
                    ' when it was asked for by name.
                    If db.aqt_type = "Y" And ix.Name = "PRIMARY" Then
                        include_it = False
                    End If
                    If include_it Then
                        rowno += 1
                        ' Schema and table come from the module-level values set by
                        ' getODBCIndexes, so they are the same on every row.
                        Module1.query_results(rowno, 1) = Module1.ix_schema
                        Module1.query_results(rowno, 2) = Module1.ix_tabname
                        Module1.query_results(rowno, 3) = ix.Schema
                        Module1.query_results(rowno, 4) = ix.Name
                        Module1.query_results(rowno, 5) = IIf(ix.Unique, "Unique", "Non Unique")
                    End If
                Next
                Module1.query_results_rows = rowno
                Module1.query_results_cols = 5
            Case "IC"
                Module1.getODBCIndexes(db, parm1, parm2, True)
                Module1.query_colnames(1) = "colname"
                Module1.query_colnames(2) = "asc_desc"
                Module1.query_results_cols = 2
                For Each ix In Module1.ix_list
                    ' Output comes from the first index named parm3; with no match, the row count
                    ' stays at the 0 set at the top.
                    If ix.Name = parm3 Then
                        rowno = 0
                        For Each ixcol In ix.Columns
                            rowno += 1
                            Module1.query_results(rowno, 1) = ixcol.ColName
                            Module1.query_results(rowno, 2) = IIf(ixcol.Asc, "Y", "N")
                        Next
                        Module1.query_results_rows = CShort(ix.Columns.Count)
                        Exit For
                    End If
                Next
            Case "V"
                ' A view gives one cell holding its definition text.
                Module1.query_results(1, 1) = Module1.get_access_viewdefn(db, parm2)
                Module1.query_results_cols = 1
                Module1.query_results_rows = 1
        End Select
        Exit Sub
errhandler:
        Module1.err_msg_simple("adm_get_objvalodbc", Err.Description, sql)
    End Sub

    Public Function adm_get_sql2(ByRef db As AQTDatabase, ByRef querystring As String) As String
        Dim qs As String
        Dim parts(3) As String
        On Error GoTo errhandler
        adm_get_sql2 = ""
        Dim queryno As Integer
        ' The bracketed form [condition,first,second] selects between two query references, and
        ' adm_showif decides: [cond,S12,40] gives S12 when cond holds and 40 otherwise.
        If Left(querystring, 1) = "[" Then
            ' Drops the first and last characters, which are taken to be the brackets.
            qs = Mid(querystring, 2, Len(querystring) - 2)
            queryno = Module1.splitup_line_simple(qs, ",", 3, parts, True, True, True, True, "", False, False, False)
            If adm_showif(db, parts(1), Nothing) Then
                qs = parts(2)
            Else
                qs = parts(3)
            End If
        Else
            qs = querystring
        End If
        ' An S prefix in either case marks a system query number. Val reads the leading digits, so
        ' S12 gives 12.
        If StrComp(Left(qs, 1), "S", CompareMethod.Text) = 0 Then
            queryno = CInt(Val(Mid(qs, 2)))
            adm_get_sql2 = Module1.Get_System_Query_Text(db, CShort(queryno))
        Else
            queryno = CInt(Val(qs))
            ' The lookup is tried with True first and falls back to False when that yields an
            ' empty string.
            adm_get_sql2 = adm_get_query_text(db.db_group, CShort(queryno), True)
            If adm_get_sql2 = "" Then
                adm_get_sql2 = adm_get_query_text(db.db_group, CShort(queryno), False)
            End If
        End If
        If db.aqt_type = "4" Then
            ' Type 4 text is rewritten only when the as400_sys_naming_convention option is on for
            ' this database.
            If Module1.opt.as400_sys_naming_convention(db) Then
                adm_get_sql2 = Module1.amend_db2400_system_query(adm_get_sql2)
            End If
        End If
        If db.aqt_type = "O" Then
            ' Type O text always passes through amend_oracle_system_query, which supplies the
            ' return value.
            Return Module1.amend_oracle_system_query(db, adm_get_sql2)
        End If
        Exit Function
errhandler:
        Module1.err_msg_simple("adm_get_sql2", Err.Description, querystring)
    End Function

    ''' <summary>
    ''' PUBLIC, in any letter case, gives an empty string, as does any type other than U or G.
    ''' </summary>
    Public Function adm_get_user_type(ByRef user_name As String, ByRef user_type As String) As String
        Dim result As String = ""
        If StrComp(user_name, "PUBLIC", CompareMethod.Text) = 0 Then
        Else
            Select Case user_type
                Case "U"
                    result = "user"
                Case "G"
                    result = "group"
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Works in one of two ways. With a grid, one row is filled from Parms and user_auths. Without
    ''' a grid, user_auths flags decide which names in auths go into GRANT statements, which are
    ''' appended to outgrants.
    ''' </summary>
    Public Sub adm_populate_grid_auth_outone_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef adm As admobj, ByRef filter_Renamed As String, ByRef gridrowno As Integer, ByRef user_auths() As String, ByRef auths() As String, ByRef Parms() As String, ByRef outgrants As String, ByRef skelgrant As String, ByRef check_existing_data As Boolean, ByRef sqldata() As String, ByRef query_colnames() As String, ByRef numcols As Integer)
        Dim gen_flag1, gen_flag2 As Boolean
        On Error GoTo errhandler
        Dim authno As Short = 0
        Dim colno, parmno As Short
        Dim authlist, grant_sql, cellval, authflag As String
        Dim rowno As Integer
        Dim parm As admparm
        ' user_auths and auths are read from index 1 to the upper bound of user_auths, one entry
        ' per authorization.
        Dim maxauth As Integer = UBound(user_auths, 1)
        If xg IsNot Nothing Then
            ' Looks for an existing row whose non-authorization cells equal Parms in order; a
            ' match is refilled instead of adding a duplicate row.
            If check_existing_data Then
                For rowno = 1 To gridrowno
                    parmno = 0
                    colno = 0
                    For Each parm In adm.Parameters
                        colno += 1
                        ' Parameters of special type a or an are authorization columns and are not
                        ' compared; the others map in order onto Parms(1), Parms(2), and so on.
                        If parm.Special_Type <> "a" And parm.Special_Type <> "an" Then
                            parmno += 1
                            cellval = Parms(parmno)
                            If xg.DataRows(rowno - 1).Cells(colno - 1).Value <> Parms(parmno) Then
                                GoTo next_row
                            End If
                        End If
                    Next
                    ' Every compared cell matched, so rowno points at the row to refill.
                    GoTo fill_row
next_row:
                Next
            End If
            ' No row matched, so a new row is appended and gridrowno advances to it.
            xg.DataRows.AddNew().EndEdit()
            gridrowno += 1
            rowno = gridrowno
fill_row:
            xg.DataRows(rowno - 1).Tag = ""
            parmno = 0
            authno = 0
            colno = 0
            For Each parm In adm.Parameters
                colno += 1
                ' Columns of type an are left untouched. Type a columns take the next
                ' authorization flag, which is also kept in the cell Tag. Other columns take the
                ' next Parms value and become read-only.
                If parm.Special_Type <> "an" Then
                    If parm.Special_Type = "a" Then
                        authno += 1
                        cellval = user_auths(authno)
                        xg.DataRows(rowno - 1).Cells(colno - 1).Tag = cellval
                    Else
                        parmno += 1
                        cellval = Parms(parmno)
                        xg.DataRows(rowno - 1).Cells(colno - 1).ReadOnly = True
                    End If
                    xg.DataRows(rowno - 1).Cells(colno - 1).Value = cellval
                End If
            Next
        Else
            ' Pass 1 collects authorizations flagged Y, and pass 2 collects those flagged G, whose
            ' statement gets with grant option.
            For parmno = 1 To 2
                If parmno = 1 Then
                    authflag = "Y"
                Else
                    authflag = "G"
                End If
                authlist = ""
                For colno = 1 To maxauth
                    If user_auths(colno) = authflag Then
                        ' For example, flags Y,G,Y against SELECT,INSERT,UPDATE give SELECT,UPDATE
                        ' on pass 1 and INSERT on pass 2.
                        authlist = ModString.concat(authlist, auths(colno), ",")
                    End If
                Next
                If Len(authlist) > 0 Then
                    ' Every <auth> placeholder in the template, in any letter case, is replaced by
                    ' the comma-separated list before substitution.
                    cellval = Replace(skelgrant, "<auth>", authlist, 1, -1, CompareMethod.Text)
                    grant_sql = adm_gen_sql_obj(db, cellval, adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, sqldata, query_colnames, numcols, False)
                    If parmno = 2 Then
                        grant_sql &= " with grant option"
                    End If
                    If db.aqt_type = "3" Then
                        ' For type 3, the statement passes through adm_change_390_public before
                        ' being kept.
                        grant_sql = adm_change_390_public(grant_sql)
                    End If
                    If Len(grant_sql) > 0 Then
                        ' Each statement ends with Chr(1), so outgrants can be split on that
                        ' character.
                        outgrants = outgrants & grant_sql & Chr(1)
                    End If
                End If
            Next
        End If
        Exit Sub
errhandler:
        Module1.err_msg_simple("load_pop_auth_outone", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Joins the database name, a dash, a prefix for the mode and the substituted caption. For
    ''' example, mode new with a caption expanding to Table ORDERS on database PROD gives PROD -
    ''' Create Table ORDERS. Other modes add no prefix.
    ''' </summary>
    Public Function adm_set_caption_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef Mode As String) As String
        Dim gen_flag1, gen_flag2 As Boolean
        On Error Resume Next
        Select Case Mode
            Case "new"
                adm_set_caption_obj = "Create "
            Case "alt"
                adm_set_caption_obj = "Alter "
            Case ADM_MODE_REDEF
                adm_set_caption_obj = "Redefine "
            Case ADM_MODE_PROP
                adm_set_caption_obj = "Properties of "
            Case Else
                adm_set_caption_obj = ""
        End Select
        adm_set_caption_obj = db.name & " - " & adm_set_caption_obj & adm_gen_sql_obj(db, adm.Caption, adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
    End Function

    ''' <summary>
    ''' Replaces each $@(n) marker with spaces so that the text after it starts at character
    ''' position n of the whole string.
    ''' </summary>
    Public Function adm_do_colpos(ByRef sql As String) As String
        On Error GoTo errhandler
        Dim endpos, startpos, colpos As Short
        Dim padding As String
        startpos = InStr(sql, "$@(")
        Do While startpos > 0
            endpos = InStr(startpos, sql, ")")
            ' A marker without a closing parenthesis ends processing, leaving that marker and any
            ' later ones in place.
            If endpos = 0 Then Exit Do
            colpos = CShort(Val(Mid(sql, startpos + 3, endpos - startpos - 3)))
            ' In ab$@(10)X the marker starts at 3, so 7 spaces are inserted and X lands at
            ' position 10. When the marker already sits at or past the target, one space is used.
            If startpos < colpos Then
                padding = Space(colpos - startpos)
            Else
                padding = " "
            End If
            sql = Left(sql, startpos - 1) & padding & Mid(sql, endpos + 1)
            ' The search restarts from the beginning because the replacement has shifted the later
            ' text.
            startpos = InStr(sql, "$@(")
        Loop
        Return sql
errhandler:
        Module1.err_msg_simple("adm_do_colpos", Err.Description, sql)
    End Function
End Module
