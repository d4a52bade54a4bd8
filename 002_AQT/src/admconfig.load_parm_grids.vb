' Fills the admin configuration form's grids from an admin object and from the database group's
' queries and DDL, and writes the edited column grid back into an action's parameter list.
' load_parm_grids rebuilds an info grid of label/value rows through add_xginfo_row, then one grid
' per child collection of the admin object: queries, SQL, sections, sub-objects, related objects
' and monitors. load_queries and load_ddl do the same for the database group, and every grid
' except the info grid and the system-query grid ends with five empty rows for new entries.
' save_changes goes the other way and rebuilds an action's parameter strings from xgcols. Each
' routine reports its own errors through err_msg_simple instead of raising them.
Imports Xceed.Grid
Partial Class admconfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' objentry and dispwindow decide which info rows appear: objentry swaps the obj/mode/parms
    ''' rows for a single object-name row, and dispwindow "auth" or "mult" adds or removes
    ''' window-specific rows.
    ''' </summary>
    Private Sub load_parm_grids(ByRef adm As admobj, ByRef objentry As Boolean, ByRef dispwindow As String)
        Dim i As Int16
        Dim j As Int16
        Dim queryobj As admquery
        Dim sqlobj As admsql
        Dim sectobj As admsection
        Dim subobj As admsubobj
        Dim relobj As admrelobj
        Dim montypeobj As admmonobj
        ' Both arrays have slots 0 to 4, but only 1 to 4 are filled and joined. They are reused
        ' for every object, and each row overwrites all four slots, so no values carry over from
        ' the previous object.
        Dim tarray(4) As String
        Dim iarray(4) As Int16
        ' Any error jumps to err_handler, so every grid after the failing one is left cleared or
        ' partly filled.
        On Error GoTo err_handler

        ' Clearing first lets the routine be called again for another admin object without
        ' stacking rows.
        xginfo.DataRows.Clear()

        add_xginfo_row("Title", adm.title)
        add_xginfo_row("Caption", adm.Caption)
        If objentry Then
            add_xginfo_row("Object Name", adm.objname, "objname")
        Else
            add_xginfo_row("obj", adm.obj, "obj")
            add_xginfo_row("Obj Parms", adm.Obj_Pass_parms, "objparms")
            add_xginfo_row("Pass Query (monitor only)", adm.passquery, "passquery")
            add_xginfo_row("Mode", adm.Mode)
            add_xginfo_row("Parms", adm.ParmsProperty)
            add_xginfo_row("Parms (from right grid)", adm.ParmsR, "parmsR")
        End If
        add_xginfo_row("Desc", adm.Desc)
        add_xginfo_row("Copy From", adm.CopyFrom, "copyfrom")
        ' The Boolean is shown as "y" when true and as an empty cell when false.
        add_xginfo_row("Use Create/Replace", IIf(adm.UseCreateReplace, "y", ""), "crepl")
        ' Auth, alter and drop rows appear only for object entries outside the auth window, which
        ' shows auth buttons and flags further down instead.
        If objentry And dispwindow <> "auth" Then
            add_xginfo_row("Auth", adm.Auth)
            For j = 1 To 4
                tarray(j) = adm.Auth_Parms(j)
            Next
            ' The four auth parameters are joined with ", " into one cell.
            add_xginfo_row("Auth Parms", delimited_list(tarray, ", ", 0, False), "authp")
            add_xginfo_row("Alter SQL", adm.AltSQL, "altsql")
            add_xginfo_row("Drop SQL", adm.DelSQL, "delsql")
        End If
        add_xginfo_row("Add SQL1", adm.AddSQL(1), "addsql")
        If objentry And dispwindow <> "auth" Then
            add_xginfo_row("Add SQL2", adm.AddSQL(2), "addsql")
            add_xginfo_row("List Query", adm.List_Query, "listq")
        End If
        If dispwindow = "mult" Then
            add_xginfo_row("Filter", set_yn(adm.DoFilter, True), "filter")
            add_xginfo_row("Show Selected", set_yn(adm.DoSelected, True), "sel")
            add_xginfo_row("Copy favourite list", set_yn(adm.Fav_CopyList, True), "fav")
        End If
        add_xginfo_row("Message Query", adm.Msg_Query, "mquery")
        If dispwindow = "auth" Then
            add_xginfo_row("Auth Buttons", adm.Auth_buttons, "authb")
            add_xginfo_row("Auth Flag", adm.Auth_Flags, "authf")
        End If
        If objentry Then
            add_xginfo_row("No Comments?", IIf(adm.No_Comments, "y", ""), "nocomm")
        End If


        add_xginfo_row("FileName of saved-parms", adm.SaveParms, "saveparms")
        ' Widths are set only after every row exists, so they can fit the longest content.
        GridSetColWidth(xginfo, opt.maxwidth(db), False, -1, False, Nothing)

        xgqueries.DataRows.Clear()
        i = 0
        For Each queryobj In adm.queries
            Dim drow As DataRow = xgqueries.DataRows.AddNew
            drow.Cells(0).Value = queryobj.Query
            For j = 1 To 4
                tarray(j) = queryobj(j)
            Next
            drow.Cells(1).Value = delimited_list(tarray, ", ", 0, False)
            drow.Cells(2).Value = queryobj.concat
            drow.Cells(3).Value = queryobj.concat_delim
            drow.Cells(4).Value = queryobj.query_flag
            drow.Cells(5).Value = queryobj.runif
            drow.FitHeightToEditors = True
            drow.EndEdit()
        Next queryobj
        ' Five blank rows give the user space to type new queries. This loop also reuses i as its
        ' counter.
        For i = 1 To 5
            xgqueries.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgqueries, opt.maxwidth.value, False, -1, False, Nothing)

        'sql grid
        xgsql.DataRows.Clear()
        For Each sqlobj In adm.sql
            Dim drow As DataRow = xgsql.DataRows.AddNew
            drow.Cells(0).Value = sqlobj.sql
            ' The DDL and redefinition cells stay empty when they equal the base SQL, so only
            ' variants that differ are visible.
            If sqlobj.sql <> sqlobj.sqlddl Then
                drow.Cells(1).Value = sqlobj.sqlddl
            End If
            If sqlobj.sql <> sqlobj.sqlredef Then
                drow.Cells(2).Value = sqlobj.sqlredef
            End If
            drow.Cells(3).Value = sqlobj.GenIf
            drow.FitHeightToEditors = True
            drow.EndEdit()
        Next sqlobj
        For i = 1 To 5
            xgsql.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgsql, opt.maxwidth(db), False, -1, False, Nothing)

        'sectionGrid
        xgsect.DataRows.Clear()
        For Each sectobj In adm.sections
            Dim drow As DataRow = xgsect.DataRows.AddNew
            drow.Cells(0).Value = sectobj.SectionName
            drow.Cells(1).Value = sectobj.style
            drow.Cells(2).Value = sectobj.showsection
            drow.EndEdit()
        Next sectobj
        For i = 1 To 5
            xgsect.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgsect, opt.maxwidth.value, False, -1, False, Nothing)

        'subobj grid
        xgsub.DataRows.Clear()
        For Each subobj In adm.SubObjects
            Dim drow As DataRow = xgsub.DataRows.AddNew
            drow.Cells(0).Value = subobj.obj_name
            For j = 1 To 4
                tarray(j) = subobj(j)
            Next
            drow.Cells(1).Value = delimited_list(tarray, ", ", 0, False)
            drow.Cells(2).Value = subobj.showparm
            ' Unlike the info grid's "y"/empty style, the mandatory flag is shown as "y" or "n".
            drow.Cells(3).Value = IIf(subobj.mand, "y", "n")
            drow.Cells(4).Value = subobj.compare_this
            drow.Cells(5).Value = subobj.showif
            drow.EndEdit()
        Next subobj
        For i = 1 To 5
            xgsub.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgsub, opt.maxwidth.value, False, -1, False, Nothing)

        'relobj grid
        xgrel.DataRows.Clear()
        For Each relobj In adm.RelObjects
            Dim drow As DataRow = xgrel.DataRows.AddNew
            drow.Cells(0).Value = relobj.obj_name
            drow.Cells(1).Value = relobj.get_list_queryno
            For j = 1 To 4
                tarray(j) = relobj.get_list_parm(j)
            Next
            drow.Cells(2).Value = delimited_list(tarray, ", ", 0, False)
            For j = 1 To 4
                tarray(j) = relobj.disp_col(j)
                ' The four integer parts are collected alongside the display columns and joined by
                ' delimited_list_int with an empty delimiter.
                iarray(j) = relobj(j)
            Next
            drow.Cells(3).Value = delimited_list(tarray, ", ", 0, False)
            drow.Cells(4).Value = delimited_list_int(iarray, "")
            drow.Cells(5).Value = relobj.compare_this
            drow.Cells(6).Value = relobj.is_parent
            drow.Cells(7).Value = relobj.remove_dups
            drow.Cells(8).Value = relobj.gen_inline
            drow.EndEdit()
        Next relobj
        For i = 1 To 5
            xgrel.DataRows.AddNew().EndEdit()
        Next
        ' The related-object grid passes 0 as the width argument, where the other grids pass
        ' opt.maxwidth.
        GridSetColWidth(xgrel, 0, False, -1, False, Nothing)

        'monitor grid
        xgmon.DataRows.Clear()
        For Each montypeobj In adm.MonObjs
            i += 1
            Dim drow As DataRow = xgmon.DataRows.AddNew
            drow.Cells(0).Value = montypeobj.montype
            drow.Cells(1).Value = montypeobj.Caption
            drow.Cells(2).Value = montypeobj.objname
            drow.Cells(3).Value = montypeobj.Query
            drow.Cells(4).Value = montypeobj.Parms
            drow.Cells(5).Value = montypeobj.Where
            drow.Cells(6).Value = montypeobj.ShowIf
            drow.Cells(7).Value = montypeobj.QueryPrompt
            drow.Cells(8).Value = montypeobj.RefreshGrid
            drow.Cells(9).Value = montypeobj.ButtsAtTop
            drow.FitHeightToEditors = True

            drow.EndEdit()
        Next montypeobj
        For i = 1 To 5
            xgmon.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgmon, opt.maxwidth(db), False, -1, False, Nothing)

        Exit Sub
err_handler:
        ' The error is reported under this routine's name, and the form keeps whatever was loaded
        ' before the failure.
        err_msg_simple("load_parm_grids", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Adds one label/value row to the info grid and gives it a Tag key. The key is t when
    ''' supplied, or the lowercased label otherwise.
    ''' </summary>
    Private Sub add_xginfo_row(ByVal val1 As String, ByVal val2 As String, Optional ByVal t As String = "")
        Try
            With xginfo.DataRows.AddNew
                .Cells(0).Value = val1
                .Cells(1).Value = val2
                ' Example: add_xginfo_row("Mode", ...) gets Tag "mode". "Add SQL1" and "Add SQL2"
                ' both pass "addsql", so those two rows share a tag.
                If t = "" Then
                    .Tag = val1.ToLower
                Else
                    .Tag = t
                End If
                .FitHeightToEditors = True
                .EndEdit()
            End With
        Catch ex As Exception
            err_msg_simple("admconfig > add_xginfo_row: ", ex.Message, "")
        End Try
    End Sub

    Private Sub load_queries()

        On Error GoTo err_handler

        xgquery.DataRows.Clear()
        Dim qobj As admqueryobj
        For Each qobj In dbg.actions.admqueries
            ' Entries with empty SQL are left out of the grid.
            If qobj.sql <> "" Then
                With xgquery.DataRows.AddNew
                    .Cells(0).Value = qobj.queryno.ToString
                    .Cells(1).Value = qobj.userentry
                    .Cells(2).Value = qobj.sql
                    .EndEdit()
                End With
            End If
        Next qobj
        ' Blank rows for adding queries follow the listed ones.
        For i As Int16 = 1 To 5
            xgquery.DataRows.AddNew().EndEdit()
        Next
        GridSetColWidth(xgquery, opt.maxwidth(db), False, -1, False, Nothing)

        xgsquery.DataRows.Clear()
        ' System queries are listed with no blank rows after them, unlike the other grids.
        For Each sqobj As ExSysQuery In dbg.sysqueries
            With xgsquery.DataRows.AddNew
                .Cells(0).Value = sqobj.querynum.ToString
                .Cells(1).Value = sqobj.text
                .EndEdit()
            End With
        Next sqobj
        GridSetColWidth(xgsquery, opt.maxwidth(db), False, -1, False, Nothing)

        Exit Sub
err_handler:
        err_msg_simple("load_queries", Err.Description, "")
    End Sub
    Private Sub load_ddl()
        'load grid with ddl from dbgroup ddl structure
        Dim dbobj As admddlobj
        Try
            xgddl.DataRows.Clear()
            For Each dbobj In dbg.actions.admddls
                With xgddl.DataRows.AddNew
                    .Cells(0).Value = dbobj.ddlno.ToString
                    .Cells(1).Value = dbobj.sql
                    .EndEdit()
                End With
            Next
            For i As Int16 = 1 To 5
                xgddl.DataRows.AddNew().EndEdit()
            Next
            GridSetColWidth(xgddl, opt.maxwidth(db), False, -1, False, Nothing)
        Catch ex As Exception
            err_msg_simple("admconfig > load_ddl: ", ex.Message, "")
        End Try
    End Sub
    Private Sub showif_message()
        ' Puts an example showif expression in the first status-bar panel.
        statmsg.Items(0).Text = "Example: ne(<numparts>,0)"

    End Sub

    ''' <summary>
    ''' Rebuilds the parameter list of the action numbered id from the rows of xgcols. Each
    ''' non-blank row becomes one code string built by adm_save_parm.
    ''' </summary>
    Private Sub save_changes(ByRef id As Int16)

        On Error GoTo err_handler
        Dim action As String
        Dim xaction As admactionobj = adm_get_action(dbg, id)
        ' An unknown id, or an action with no title, returns without changing anything or setting
        ' the change flags.
        If xaction Is Nothing Then Exit Sub
        If xaction.title Is Nothing Then Exit Sub
        ' Clearing before the rebuild makes the saved list match the grid exactly instead of
        ' adding to earlier entries.
        xaction.ActionParms.Clear()

        save_changes_parms(xaction)

        action = "("

        Dim code As String
        'save parms
        For Each drow As DataRow In xgcols.DataRows
            ' Trim of an empty cell gives "", so the blank entry rows and rows without a column
            ' name are skipped.
            If Trim(drow.Cells(0).Value) <> "" Then
                Dim colname As String = drow.Cells(0).Value
                Dim curprompt As String = drow.Cells(1).Value
                Dim altprompt As String = drow.Cells(2).Value
                ' Cells 3, 8, 14 and 18 hold display choices, which the xref lookups turn back
                ' into stored codes. The other cells are passed on as they are.
                Dim ptype As String = xref_type.GetCode(drow.Cells(3).Value)
                Dim parmno As String = drow.Cells(4).Value
                Dim where As String = drow.Cells(5).Value
                Dim mand As Boolean = drow.Cells(6).Value
                Dim remember As Boolean = drow.Cells(7).Value
                Dim datatype As String = xref_datatype.GetCode(drow.Cells(8).Value)
                Dim minlen As String = drow.Cells(9).Value
                Dim maxlen As String = drow.Cells(10).Value
                Dim defval As String = drow.Cells(11).Value
                Dim listquery As String = drow.Cells(12).Value
                Dim listcols As String = drow.Cells(13).Value
                Dim special As String = xref_special.GetCode(drow.Cells(14).Value)
                Dim jfquery As String = drow.Cells(15).Value
                Dim jfcols As String = drow.Cells(16).Value
                Dim jffind As String = drow.Cells(17).Value
                Dim comp As String = xref_comp.GetCode(drow.Cells(18).Value)
                Dim condval As String = drow.Cells(19).Value
                Dim conddtype As String = drow.Cells(20).Value

                ' All 22 cells of the row go to adm_save_parm in column order. Cell 21 is passed
                ' straight from the grid.
                code = adm_save_parm(colname, curprompt, altprompt, ptype, parmno, where, mand, remember _
                                     , datatype, minlen, maxlen, defval, listquery, listcols, special, jfquery _
                                     , jfcols, jffind, comp, condval, conddtype, drow.Cells(21).Value)
                xaction.ActionParms.Add(code)
            End If
        Next drow
        ' The edits now count as applied to the action but not yet written to file, so
        ' somethingchanged is reset and filechanged is set.
        somethingchanged = False
        filechanged = True
        Exit Sub

err_handler:
        ' On an error the flags are left unchanged, and ActionParms keeps only the rows added
        ' before the failure.
        err_msg_simple("save_changes", Err.Description, "")
    End Sub

End Class
