' Generates alter statements from edited admin grids. The top-level routine first builds a base
' alter statement for the object. It then emits one statement per changed parameter, then walks
' each sub-object grid and each related-object grid. Every statement goes to adm_sqlline with a
' target letter ("p", "s" or "r") and row and column positions. Row tags decide whether add,
' alter, delete or no SQL is produced. Before a related-object row's SQL is built,
' unflatten_entry_obj restores that object's parameters and sub-object grids from the delimited
' string stored on the row.
Imports Syncfusion.Edit.Windows
Imports Syncfusion.Windows.Forms.Tools
Imports System.Management
Imports Xceed.Grid


Partial Module sysadmin

    ''' <summary>
    ''' Works in a fixed order: changed parameters, then sub-object grids, then related objects. An
    ''' error anywhere skips every later step and is reported with objname.
    ''' </summary>
    Public Sub adm_gen_ddl_fromgrid_alter_obj(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, ByRef objname As String, ByRef adm As admobj, ByRef include_title As Boolean, ByRef check_relobj_parent As Boolean, ByRef statmsg As ToolStripStatusLabel, ByRef comabort As Button)        'INSPECTED
        On Error GoTo err_handler

        Dim icolstart, subobjno As Short
        Dim altsql, new_altsql, default_parmsql As String
        Dim admr As admrelobj
        Dim admlk As admobj
        Dim tmpadm As admsubobj
        Dim parm_altsql As admparm
        Dim xg As GridControl
        Dim haveaccess, parentaccess As Boolean

        ' Cleared before any statement is generated, so the whole run starts from an empty list.
        adm_sql_entries.Clear()
        ' The base alter text is generated once here and substituted for the "<altsql>"
        ' placeholder in each changed parameter's Alter_SQL template.
        altsql = adm_gen_sql_obj(db, adm.AltSQL, adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)

        For subobjno = 1 To adm.Parameters.Count

            parm_altsql = adm.Parameters(subobjno)
            If parm_altsql.changed Then
                default_parmsql = parm_altsql.Alter_SQL
                default_parmsql = adm_get_sql_obj(dbg, default_parmsql, adm)
                default_parmsql = Replace(default_parmsql, "<altsql>", altsql)
                new_altsql = adm_gen_sql_obj(db, default_parmsql, adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, True)
                new_altsql = adm_unreplace_ctl_chars(new_altsql)
                ' Parameter statements use target "p", with the 1-based parameter index as the row
                ' and zeros for line and column.
                Call adm_sqlline(new_altsql, "p", subobjno, 0, 0)
            End If

        Next subobjno

        ' Sub-objects with no linked object or no grid are skipped and produce no SQL.
        For icolstart = 1 To adm.SubObjects.Count

            tmpadm = adm.SubObjects.Item(icolstart)
            admlk = tmpadm.subobj
            If admlk IsNot Nothing Then
                xg = tmpadm.xg
                If xg IsNot Nothing Then
                    Call adm_gen_ddl_subobject_alt_obj(db, xg, admlk, icolstart)
                End If
            End If

        Next icolstart

        ' Related objects are numbered from 1 in collection order, and that number becomes the row
        ' position of their statements.
        subobjno = 0
        For Each admr In adm.RelObjects

            subobjno += 1
            ' Called with an empty Mode and check_mandatory False, so the returned string is
            ' always "" and is ignored.
            Call adm_gen_ddl_relobject_obj(db, dbg, admr, include_title, check_relobj_parent, statmsg, comabort, "", subobjno, False)

        Next admr

        Exit Sub

err_handler:
        Call err_msg_simple("adm_gen_ddl_fg_alt", Err.Description, objname)
    End Sub

    ''' <summary>
    ''' Walks the visible rows of a related-object grid. For each row it restores relobj from the
    ''' row's stored entry, then generates delete SQL or full creation SQL depending on the row tag.
    ''' It returns the concatenated output of "new" rows only when check_mandatory is True, and ""
    ''' otherwise.
    ''' </summary>
    Public Function adm_gen_ddl_relobject_obj(ByRef db As AQTDatabase, ByRef dbg As AQTDBGroup, ByRef admrel As admrelobj, ByRef include_title As Boolean, ByRef check_relobj_parent As Boolean, ByRef statmsg As ToolStripStatusLabel, ByRef comabort As Button, ByRef Mode As String, ByRef relobjno As Short, Optional ByRef check_mandatory As Boolean = False) As String       'INSPECTED
        Const fnm = "adm_gen_ddl_relobject"

        Dim sql As String
        Dim xg As GridControl
        Dim relobj, parentobj As admobj
        Dim strSql, tgt As String
        Dim irow As Integer
        Dim line As Short
        Dim countgenned As Short
        Dim parm As admparm
        Dim haveaccess, parentaccess As Boolean
        Dim geterror As String = ""

        On Error GoTo err_handler

        adm_gen_ddl_relobject_obj = ""
        ' A missing related object or grid returns "" without generating anything.
        If admrel Is Nothing Then Exit Function

        xg = admrel.xg
        If xg Is Nothing Then Exit Function

        relobj = admrel.relobj

        For Each drow As DataRow In xg.DataRows
            If Not drow.Visible Then Continue For
            tgt = "r"
            irow = relobjno
            line = drow.Index
            ' The first cell's Tag holds the flattened entry. relobj is shared by all rows, so
            ' each row overwrites the values loaded for the previous one.
            unflatten_entry_obj(relobj, CType(drow, CellRow).Cells(0).Tag, True)
            ' Parameters whose Special_Type is "p" receive the parent's fullname. They keep their
            ' unflattened value when there is no ParentObj.
            If check_relobj_parent Then
                For Each parm In relobj.Parameters
                    If parm.Special_Type = "p" Then
                        parentobj = relobj.ParentObj
                        If parentobj IsNot Nothing Then
                            parm.Value = parentobj.fullname
                        End If
                    End If
                Next
            End If

            strSql = ""
            ' Rows with any other tag, such as existing ones, produce no SQL.
            Select Case CType(drow, GridElement).Tag
                Case ADM_STATUS_DELETED
                    If relobj.DelSQL = "" Then
                        MsgBox("delete-sql not defined for " & relobj.objname)
                    End If
                    strSql = adm_gen_sql_obj(db, relobj.DelSQL, relobj, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    ' Delete statements use target "r", the related-object number as the row, and
                    ' the grid row index as the line.
                    Call adm_sqlline(strSql, tgt, irow, line, 0)
                    countgenned = countgenned + 1

                Case "new"
                    ' New rows get full generation, with tgt, irow and line passed on so the
                    ' called routine files its own lines. Under check_mandatory its non-empty
                    ' result is collected as error text.
                    strSql = adm_gen_ddl_fromgrid_obj(db, "", relobj, include_title, False, check_relobj_parent, Mode, statmsg, comabort, tgt, irow, line, 0, check_mandatory, False)
                    countgenned = countgenned + 1
                    ' For example, two new rows returning "a;" and "b;" leave geterror as "a;b;".
                    If check_mandatory And Len(strSql) > 0 Then geterror = geterror & strSql
            End Select

            strSql = RTrim(strSql)

        Next

' Also reached from the error handler, so tracing and the return value still happen after a
' failure.
trace_exit:
        If dbug Then

            If xg.DataRows.Count > 0 Then

                Call mod_trace(fnm, "List has=" & CStr(xg.DataRows.Count), "Genned=" & CStr(countgenned), "", "", "", "", "", "")
            End If
        End If

        If check_mandatory Then
            Return geterror
        Else
            Return ""
        End If

err_handler:
        MsgBox("Error processing: " & sql & vbNewLine & errmsg)
        Call err_msg_simple(fnm, Err.Description, "")
        GoTo trace_exit

    End Function


    ''' <summary>
    ''' instring is split on ChrW(2) into up to five sections. Section 1 is split on ChrW(1) into
    ''' the module-level words buffer as the parameter values, then Schema, Tname and fullname. Each
    ''' later section is the flattened content of one sub-object.
    ''' </summary>
    Public Sub unflatten_entry_obj(ByRef adm As admobj, ByRef instring As String, Optional ByRef populategrid As Boolean = True)       'INSPECTED

        Const fnm = "unflatten_entry"
        Dim i As Short
        Dim wordscount As Short
        Dim nparms As Short
        Dim xg As GridControl
        Dim entries(5) As String

        On Error GoTo err_handler

        If adm Is Nothing Then Exit Sub

        wordscount = splitup_line_simple(instring, ChrW(2), 5, entries, True, True, False, False, "", False, False, False)
        nparms = adm.Parameters.Count
        ' For example, with 2 parameters, words(1) and words(2) become their values, words(3) the
        ' Schema, words(4) the Tname and words(5) the fullname.
        words_count = splitup_line_simple(entries(1), ChrW(1), nparms + 3, words, False, True, False, False, "", False, False, False)

        With adm
            For i = 1 To nparms
                CType(.Parameters(i), admparm).Value = words(i)
            Next
            .Schema = words(nparms + 1)
            .Tname = words(nparms + 2)
            .fullname = words(nparms + 3)

            ' Sub-object i reads section 1 + i of the entry.
            For i = 1 To .SubObjects.Count
                If populategrid Then
                    xg = CType(.SubObjects.Item(i), admsubobj).xg
                    If xg IsNot Nothing Then
                        ' Clearing first keeps rows from accumulating when the same object is
                        ' unflattened again for another row.
                        xg.DataRows.Clear()
                        ' Only the first four sub-object grids are filled from the entry. Later
                        ' grids are just cleared.
                        If i < 5 Then
                            Call grid_import(xg, Nothing, entries(1 + i), ChrW(3), ChrW(4), False)
                        End If
                        GridSetColWidth(xg, opt.maxwidthSys.value, False, -1, False, Nothing)
                        For Each drow As DataRow In xg.DataRows
                            ' Every imported row is tagged "new", so later generation treats its
                            ' contents as additions.
                            CType(drow, GridElement).Tag = "new"
                        Next drow
                    Else
                        ' Without a grid, or when populategrid is False, the raw section is kept
                        ' on the sub-object instead.
                        CType(.SubObjects.Item(i), admsubobj).flattened_object = entries(1 + i)
                    End If
                Else
                    CType(.SubObjects.Item(i), admsubobj).flattened_object = entries(1 + i)
                End If
            Next i
        End With
        Exit Sub

err_handler:
        Call err_msg_simple(fnm, Err.Description, instring)
    End Sub

    ''' <summary>
    ''' Handles each visible row that is not tagged existing. It copies the row's cells into the
    ''' object's parameters, builds the base alter text from them, and then emits add, delete or
    ''' per-column alter statements with target "s".
    ''' </summary>
    Public Sub adm_gen_ddl_subobject_alt_obj(ByRef db As AQTDatabase, ByRef xg As GridControl, ByRef adm As admobj, ByRef subobjno As Short)               'INSPECTED
        Dim default_parmsql, altsql As String
        Dim default_altsql(5) As String
        Dim new_field As Object
        Dim vf As String
        Dim stgval As String
        Dim ir As Short
        Dim icolstart, ncols As Short
        Dim haveaccess, parentaccess As Boolean

        Const fnm As String = "adm_gen_ddl_subobject_alt_obj"

        On Error GoTo err_handler

        'generate the sql from each changed row of the grid
        vf = ""

        For ir = 1 To adm.sql.Count
            default_altsql(ir) = adm_get_sql_obj(db.db_group, CType(adm.sql(ir), admsql).sql, adm)
            default_altsql(ir) = adm_gen_sql_obj(db, default_altsql(ir), adm, haveaccess, parentaccess, 0, Nothing, Nothing, True, False, 1, Nothing, Nothing, 0, False)
        Next ir


        For Each drow As DataRow In xg.DataRows

            If CType(drow, GridElement).Tag = ADM_STATUS_EXISTING Then Continue For
            If Not CType(drow, GridElement).Visible Then Continue For

            ncols = xg.Columns.Count
            For icolstart = 1 To ncols

                ' Column icolstart maps to cell icolstart - 1 and to parameter icolstart. For
                ' example, a ticked checkbox in column 3 sets parameter 3 to "Y", but only if
                ' ParmOK(3) holds.
                new_field = CType(drow, CellRow).Cells(icolstart - 1).Value
                If TypeOf new_field Is Boolean Then
                    If new_field Then
                        new_field = "Y"
                    Else
                        new_field = "N"
                    End If
                End If
                If adm.ParmOK(icolstart) Then
                    CType(adm.Parameters(icolstart), admparm).Value = CStr(new_field)
                End If

            Next icolstart

            ' Built per row, after the parameters are loaded, so the base alter text reflects this
            ' row's values.
            altsql = adm_gen_sql_obj(db, adm.AltSQL, adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            altsql = adm_get_sql_obj(db.db_group, altsql, adm)
            Select Case CType(drow, GridElement).Tag
                Case "new"
                    ' Both AddSQL templates are tried, and empty ones are skipped. Only add
                    ' statements pass through adm_do_colpos.
                    For ir = 1 To 2
                        new_field = adm_get_sql_obj(db.db_group, adm.AddSQL(ir), adm)
                        If Len(new_field) > 0 Then
                            vf = adm_gen_sql_obj(db, CStr(new_field), adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                            vf = adm_do_colpos(vf)
                            Call adm_sqlline(vf, "s", subobjno, drow.Index, 0)
                        End If
                    Next ir

                Case ADM_STATUS_DELETED
                    vf = adm_gen_sql_obj(db, adm.DelSQL, adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    Call adm_sqlline(vf, "s", subobjno, drow.Index, 0)

                Case "alt"

                    'for each parm whose value has changed
                    ncols = xg.Columns.Count
                    For icolstart = 1 To ncols
                        stgval = get_obj_value(CType(drow, CellRow).Cells(icolstart - 1).Value)
                        ' The cell Tag is compared with the current value. Only columns that
                        ' differ and pass ParmOK emit a statement, and the column index is passed
                        ' on as its position.
                        If get_obj_value(CType(drow, CellRow).Cells(icolstart - 1).Tag) <> stgval And adm.ParmOK(icolstart) Then

                            'replace the <altsql> with the sql relevant to this object
                            default_parmsql = CType(adm.Parameters(icolstart), admparm).Alter_SQL
                            default_parmsql = adm_get_sql_obj(db.db_group, default_parmsql, adm)
                            default_parmsql = Replace(default_parmsql, "<altsql>", altsql)

                            vf = adm_gen_sql_obj(db, default_parmsql, adm, haveaccess, parentaccess, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                            Call adm_sqlline(vf, "s", subobjno, drow.Index, icolstart)

                        End If

                    Next icolstart

            End Select

        Next drow

        Exit Sub

' Any error stops processing of the remaining rows of this grid.
err_handler:
        Call err_msg_simple(fnm, Err.Description, "")
        Exit Sub
        Resume Next

    End Sub

End Module
