Imports AQT.AQTDBInterface
Imports Xceed.Grid
Imports System.Windows.Forms

Partial Friend Class admtab
    Inherits Form
    Dim db As AQTDatabase
    Dim Mode As String
    Dim adm As admobj
    Dim len_col As Short
    Dim type_col As Short
    Dim scale_col As Short
    Dim modeindex As Short
    Dim somethingchanged As Boolean 'flag so we don't update when nothing has changed
    Dim ADM_TAB As String

    Dim copy_from_db As AQTDatabase 'a second database for copying rows in mode=new/sub
    'when copying from a different schema/database
    Dim copy_from_diff_entry As Boolean
    Dim AddingNewRow As Boolean

    'called from sysadmin > proc_commands; (is similar to code below)
    Sub process_results()
        'this proc. should be called when command(s) have been processed.
        'it sets the display values and colour for each cell/grid to show if the command
        ' succeeded and what changes were made..
        On Error GoTo pr_err
        ' Row and cell states are updated only in alt mode, and other modes return without
        ' touching anything.
        If Mode <> "alt" Then
            Exit Sub
        Else
            ' In alt mode the flag is cleared here and set again by any entry whose result is not
            ' "OK", so only failed commands keep the screen marked as changed.
            somethingchanged = False 'different for alt!!!
        End If
        Dim i As Short
        Dim c As Short
        Dim j As Short
        Dim k As Short
        Dim admp As admparm
        Dim xg As GridControl
        Dim dr As DataRow

        For Each entry As AQT_adm_sql In adm_sql_entries
            Dim OK As Boolean = entry.result = "OK"
            If Not OK Then somethingchanged = True

            Select Case entry.source_type
                Case "p" 'parameter
                    '  the params are stored here..
                    If OK Then
                        'REV 1.0.1.0: 200610: Added: if OK set Original_Value and Changed false, else it remains true..
                        ' used in admobj.SameAs and admin...database menustrip click.
                        'check added 210208 -- must be a dim param. and less than relobj counts
                        c = entry.source_num1
                        ' c is a 1-based parameter number, so it is checked with ParmOK before
                        ' Parameters(c - 1) is read.
                        If adm.ParmOK(c) Then
                            admp = adm.Parameters(c - 1)
                            admp.changed = False
                            admp.Original_Value = admp.Value
                            set_colour(admp, Color.White)
                        End If
                    End If

                Case "s" 'columns in xg_col or in a specific grid.
                    'this value are stored differently if adding rows..
                    If OK Then
                        'items have been updated OR added..
                        j = entry.source_num1 - 1
                        i = entry.source_num2
                        k = entry.source_num3

                        'get table to be processed ..
                        xg = get_xgcol(j)
                        'rows are added to the same column for subobjects, not a grid column ,
                        ' so only one row, not 1 col multiple rows
                        If xg Is Nothing Then Exit Sub '04
                        If xg.IsDisposed Then Exit Sub '04

                        If i >= 0 And i < xg.DataRows.Count Then

                            dr = xg.DataRows(i)
                            ' A row added by a successful command becomes an existing row, and its
                            ' read-only cells are set again for that state.
                            If dr.Tag = "new" Then
                                'new rows -> existing - just set back..  added 210208
                                dr.ResetBackColor()
                                dr.Tag = "existing"
                                adm_set_readonly_onerow_xg(db, Mode, dr, colobj(j))
                            Else
                                If dr.Tag = "deleted" Then
                                    dr.Visible = False
                                Else
                                    ' k is a 1-based cell number, and 0 means the whole row. The
                                    ' cell's Tag becomes its new value so that value is the saved
                                    ' baseline for later change checks.
                                    If k > 0 Then
                                        dr.Cells(k - 1).ResetBackColor()
                                        dr.Cells(k - 1).Tag = dr.Cells(k - 1).Value
                                    End If
                                End If
                            End If
                        End If
                        ' Once a column command has succeeded, the column delete button is hidden.
                        comdelcol.Visible = False
                    End If

                Case "r" 'relobject_list.
                    'relobjects_list grid,
                    If OK Then
                        'it added?  row in list - set the tag to existing
                        j = entry.source_num1
                        i = entry.source_num2
                        ' RelObjects is indexed from 1 here, so 0 or a number past Count gives no
                        ' grid.
                        If j > 0 And j <= adm.RelObjects.Count Then
                            xg = adm.RelObjects(j).xg
                        Else
                            xg = Nothing
                        End If
                        If Not xg Is Nothing Then
                            If i >= 0 And i < xg.DataRows.Count Then

                                dr = xg.DataRows(i)
                                ' A removed sub-object row is hidden rather than deleted, and its
                                ' object data is cleared. A row that was added or changed becomes
                                ' "existing".
                                If dr.Tag = "deleted" Then
                                    clear_relobject_one(xg, False, 0) 'resets the grid/object. -- also clear active relobject?
                                    dr.Visible = False
                                Else
                                    dr.Tag = "existing"
                                End If
                                dr.ResetBackColor()
                            End If
                        End If

                    End If
            End Select
        Next
        Exit Sub
pr_err:
        err_msg_simple(ADM_TAB & "proc_results", Err.Description, "")
    End Sub
    Private Sub set_colour(ByRef admp As admparm, ByRef colour As System.Drawing.Color)
        Try
            If admp Is Nothing Then Exit Sub
            Dim c As Control = admp.control
            If c Is Nothing Then Exit Sub
            Select Case admp.ParmType
                Case "c" 'admin_object.
                    ' Object-type parameters show LightGray instead of White when marked as saved,
                    ' and any other colour is applied as given.
                    If colour = Color.White Then
                        c.BackColor = Color.LightGray
                    Else
                        c.BackColor = colour
                    End If
                Case "ed" 'editor color
                    'no colour, - read only button disabled? - txts?
                Case Else
                    c.BackColor = colour
            End Select
        Catch ex As Exception
            err_msg_simple("admtab > set_colour: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_entry_case(ByRef ad As admobj, ByRef c As Short)
        'convert the current string values to the correct case
        '(c and=string handling method; 1=lower, 2=upper, 3=title, 0=none specified or no change)
        Dim admp As admparm, s As String
        Try
            For Each admp In ad.Parameters
                ' Only "s" and "n" parameters get the case change. c is 1 for lower, 2 for upper,
                ' 3 for title, and 0 for no change.
                If admp.Special_Type = "s" Or admp.Special_Type = "n" Then
                    'set-string (+ name?) so doing a case change on this + field populate - like longname/shortname..
                    s = docase(admp.Value, c, False)
                    set_grid_value(admp, s, modeindex, ad)
                End If
            Next
        Catch ex As Exception
            err_msg_simple("admtab > set_entry_case: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_relobj_buttons(ByVal xg As GridControl, ByRef index As Short)
        '  ** renamed from set_object_tabs_buttons

        'only show the object modify button for new objects (0)? any but system (1+ -10), or all (11 - 13)
        On Error GoTo set_relobj_buttons_err
        Dim ts As String
        If xg Is Nothing Then
            get_comdel(index).Visible = False
            get_commod(index).Visible = False
            Exit Sub
        Else
            ' Both buttons are hidden when there is no grid, no rows or no current row, so none
            ' can act on a missing row.
            If xg.DataRows.Count < 1 Then
                get_comdel(index).Visible = False
                get_commod(index).Visible = False
                Exit Sub
            End If
            Dim dr As DataRow = xg.CurrentRow
            If dr Is Nothing Then
                get_comdel(index).Visible = False
                get_commod(index).Visible = False
                Exit Sub
            End If
            ts = dr.Tag
        End If
        'don't make modify visible for subobjects? or many (eg parameters)?
        ' just modify entrytype and relobject separately?
        If ts = "new" Or ts = "error" Then
            get_commod(index).Visible = True
        Else
            get_commod(index).Visible = False
        End If

        ' Delete toggles to Undelete for rows already marked as deleted.
        If ts = "deleted" Then
            get_comdel(index).Text = "Undelete"
        Else
            get_comdel(index).Text = "Delete"
        End If
        get_comdel(index).Visible = True
        Exit Sub
set_relobj_buttons_err:
        err_msg_simple("set_relobj_buttons", Err.Description, "")
        Exit Sub
        Resume Next
    End Sub

    Private Sub set_type_na(ByVal dr As CellRow, ByRef Mode As String)
        '  ** renamed from set_coltypes_cellrowna
        ' - only do if we have a type and length/scale positions set..
        Dim t As String
        Dim colt As ODBC_ColType
        Dim cell As Cell
        Try
            ' 0 means the position was never set, so the type, length and scale cells cannot be at
            ' column 0.
            If type_col = 0 Or len_col = 0 Or scale_col = 0 Then Exit Sub
            cell = dr.Cells(type_col)
            t = cell.Value
            colt = get_column_typeno(db.db_group, t)
            'REV: 1.0.2.1: 210205: set back the type in case upper/lower case incorrect
            cell.Value = t
            ' A type that is not recognised leaves both length and scale editable.
            If IsNothing(colt) Then
                dr.Cells(len_col).ReadOnly = False
                dr.Cells(scale_col).ReadOnly = False
                dr.Cells(len_col).CanBeCurrent = True
                dr.Cells(scale_col).CanBeCurrent = True
            Else
                ' If the type has no length, the value is cleared, the cell is locked and skipped
                ' in navigation, and it shows "n/a".
                If Not colt.has_length Then
                    dr.Cells(len_col).Value = Nothing
                    dr.Cells(len_col).ReadOnly = True
                    dr.Cells(len_col).CanBeCurrent = False
                    dr.Cells(len_col).NullText = "n/a"
                Else
                    dr.Cells(len_col).ReadOnly = False
                    dr.Cells(len_col).CanBeCurrent = True
                    dr.Cells(len_col).NullText = Nothing
                End If
                If Not colt.has_scale Then
                    dr.Cells(scale_col).Value = Nothing
                    dr.Cells(scale_col).ReadOnly = True
                    dr.Cells(scale_col).CanBeCurrent = False
                    dr.Cells(scale_col).NullText = "n/a"
                Else
                    dr.Cells(scale_col).ReadOnly = False
                    ' An empty scale is set to 0 as a string or a number to match the column's
                    ' data type. The type is read from xgcol_0's columns, whatever grid dr belongs
                    ' to.
                    If dr.Cells(scale_col).Value = Nothing Then
                        If grid_get_coltype(xgcol_0.Columns(scale_col)) = "s" Then
                            dr.Cells(scale_col).Value = "0"
                        Else
                            dr.Cells(scale_col).Value = 0
                        End If
                    End If
                    dr.Cells(scale_col).CanBeCurrent = True
                    dr.Cells(scale_col).NullText = Nothing
                End If
            End If
        Catch ex As Exception
            err_msg_simple("admtab > set_type_na: ", ex.Message, "")
        End Try
    End Sub
    Private Sub setup_auth()


    End Sub
    Private Sub get_relobject_data(ByRef xg As GridControl, ByRef dr As DataRow, ByRef copy_data As Boolean, Optional ByRef relobj_from As admrelobj = Nothing)
        ' or ? copy_data - always does...
        ' relobj_from can be overriden by options...
        On Error GoTo get_relobject_data_err
        If dr Is Nothing Then Exit Sub
        Dim relobj As admobj
        Dim arel As admrelobj = xg.Tag
        relobj = arel.relobj
        Dim objaction As Short = arel.obj_action_number
        If relobj Is Nothing Then
            Exit Sub
        End If
        'if we are modifying (load), or copying then get the underlying data values
        ' (set the values for the subobjects...)

        'only get one for add new,clone..., once we have done it - when we come back ?
        If Mode = "prop" Or Mode = "alt" Or copy_data Then
            ' Cell 0's Tag holds the flattened sub-object for this row; while it is empty the
            ' details have not been fetched yet, so each row is loaded only once and later calls
            ' reuse the stored copy.
            If dr.Cells(0).Tag = "" Then
                'its empty, so get the values...
                tsstatmsg.Text = "Getting details of " & LCase(relobj.objname)
                Dim rng As Short
                'REV 1.0.5.7: 210802: use list rather than colobj because might be different object
                ' (PK-name, expression, condition, ect.)
                rng = minI(4, xg.Columns.Count)
                For i As Short = 1 To rng
                    'try to set (at least) parent_id
                    Dim coln As Short = arel(i) 'gives the column in grid 1=2, ect as they changed by 1..
                    'and map to the admobj parameter(s) or property..
                    If coln > 0 Then
                        relobj(i) = dr.Cells(coln - 1).Value
                        ' A Nothing cell value is stored as "" so later string handling of the key
                        ' sees a string.
                        If relobj(i) Is Nothing Then relobj(i) = ""
                    End If

                Next
                If relobj.queries.Count > 0 Then
                    Dim q As admquery = relobj.queries(1)
                    If dbug Then mod_trace("adm_get_relobject_data", "---------->", ss.TabPages(ss.SelectedIndex).Text, q(1) & " " & q(2) & " " & q(3) & " " & q(4), "", "", "", "", "")
                End If

                Cursor.Current = Cursors.WaitCursor
                Dim got_copy_obj As Boolean = True
                ' When copying from another schema or database, the key values are read from this
                ' row into the source object, fetched from copy_from_db and copied into relobj,
                ' and the direct fetch below is skipped.
                If copy_from_diff_entry And Not relobj_from Is Nothing Then
                    'copy from an object not in the current db or not current selected item -> if copying from a different schema/database..
                    'then get all the values for the copy object...
                    Dim copyfrom As admobj = relobj_from.relobj
                    If Not copyfrom Is Nothing Then
                        'note: xg in copy_relobj is from a list in the current object/schema
                        ' -> get the values from there to copy from other db...
                        For i As Short = 1 To 4
                            'try to set (at least) parent_id
                            Dim colno As Short = relobj_from(i) 'gives the column in grid 1=2, ect as they changed by 1..
                            Dim startval As String
                            'and map to the admobj parameter(s) or property..
                            If colno > 0 Then
                                startval = dr.Cells(colno - 1).Value
                            Else
                                startval = ""
                            End If
                            If startval Is Nothing Then startval = ""
                            copyfrom(i) = startval
                        Next
                        adm_get_object_values_obj(copy_from_db, copyfrom, tsstatmsg, comabort, True, False, True, "", False, False)
                        'copy from one obj to the other..
                        'what about cleared then, only leave copy_from(?)
                        adm_copy_entry_obj(copy_from_db, db, copyfrom, relobj, "")
                        got_copy_obj = False
                    End If
                End If
                If got_copy_obj Then
                    adm_get_object_values_obj(copy_from_db, relobj, tsstatmsg, comabort, True, False, True, "", False, False)
                End If
                adm_populate_subobjects_obj(db, relobj, "prop")     'now get the subobjects with the objectid=?, returns table= (object_id, name, value, code, text, column_no)
                Cursor.Current = Cursors.Default
                tsstatmsg.Text = ""
                ' Store the loaded object on the row so the check above skips the fetch next time.
                dr.Cells(0).Tag = flatten_entry_obj(relobj, db, Mode)
            End If
            'read the column values back in case we need to save the object
        End If
        ' This runs even when nothing was fetched above, so relobj always reflects the values
        ' stored on this row rather than whatever another row left in it.
        unflatten_entry_obj(relobj, dr.Cells(0).Tag, True) 'always

        'set the values (set_...=True  - in case the object they selected was marked to copy from or values overwritten
        ' with objaction == 4 or 12.
        populate_data(relobj, "prop", 1, False)
        Exit Sub
get_relobject_data_err:
        err_msg_simple(ADM_TAB & "get_relobj_data", Err.Description, "")
        Exit Sub
        Resume Next
    End Sub

    Private Sub set_grid_defaults(ByRef xg As GridControl, ByRef ad As admobj)
        'when adding new rows set defaults for parameters..
        On Error GoTo set_grid_defaults_err
        Dim dr As DataRow = xg.CurrentRow
        If dr Is Nothing Then Exit Sub
        Dim i As Short
        Dim colno As Short
        For i = 1 To xg.Columns.Count
            ' Each column's Tag holds a parameter number. Val gives 0 for an empty or non-numeric
            ' Tag, so ParmOK decides whether the column gets a default.
            colno = Val(xg.Columns(i - 1).Tag)
            If ad.ParmOK(colno) Then
                ' Only non-empty defaults overwrite the cell, so a parameter without a default
                ' leaves the new row's value as it is.
                If ad.Parameters(colno).DefaultVal <> "" Then
                    dr.Cells(i - 1).Value = ad.Parameters(colno).DefaultVal
                End If
            End If
        Next
        Exit Sub
set_grid_defaults_err:
        err_msg_simple(ADM_TAB & "set_grid_defaults", Err.Description, "")
    End Sub

    Private Sub show_relobject(ByRef xg As GridControl, ByRef passmode As String)
        'show the object data/defaults in a new form, if selected....
        Dim i As Short
        Dim colname As String
        Dim admp As admparm
        Dim parmarray(10) As String
        Dim dr As DataRow
        On Error GoTo show_relobj_err
        If xg Is Nothing Then Exit Sub
        init_array(parmarray)
        Dim arel As admrelobj = xg.Tag
        Dim relobj As admobj = arel.relobj
        Dim objaction As Short = arel.obj_action_number
        If relobj Is Nothing Then
            Exit Sub
        End If
        'for subobjects like columns, values..
        ' mode and relobj in object structure passed both to relationships (from) and to.crtmod_obj

        adm_link_cols = ""
        ' Passes the first-column value of every row in xgcol_0 as one string, each value followed
        ' by Chr(2).
        For Each linkrow As DataRow In xgcol_0.DataRows
            adm_link_cols = adm_link_cols & linkrow.Cells(0).Value & Chr(2)
        Next

        Call adm_set_passparms(parmarray, adm.Schema, adm.Tname, adm.fullname, "", "", "", "", "")
        'to make sure we always default on the current row - same as mode of this form, but do not want
        ' it clicked as we don't know what was clicked first, podda (curr_row), or whether the
        ' table is in edit mode -- so we may override it and get the wrong row. --
        If passmode = "redef" And Not xg.CurrentRow Is Nothing Then
            dr = xg.CurrentRow
            adm_link_return = dr.Cells(0).Tag
        End If
        admin_show_object(db.db_group, db, parmarray, objaction, passmode, "object", Nothing, True, Nothing, False)
        'kind of back link stops the default newly entered values for relobj from overriding 
        ' the values of the parent??? ... only problem...
        If adm_link_return <> "" Then
            'do the mode=copy/nothing like mode=new/init: set up default, and current/new...
            'set data in current/new row...
            'set in prop table...-- clear first? or remove ones which don't exist any more (dont clear whole table)
            ' -- but need more w parent_id... no have to delete all...
            ' note this will delete+re-create all for edit...
            'also note, this will be better if we remove the deleted/marked rows
            ' maybe compare the existing ones and see which one has updated values.....
            ' or leave it to adm_save..
            'dont need for add new.. ( handling as seperate case) only mode= new and clear
            If passmode = "new" Then
                ' AddingNewRow is True only while the row is being added and committed.
                AddingNewRow = True
                dr = xg.DataRows.AddNew
                dr.EndEdit()
                AddingNewRow = False
            Else
                dr = xg.CurrentRow
                If dr Is Nothing Then Exit Sub
            End If
            dr.Cells(0).Tag = adm_link_return
            dr.Tag = "new"
            ' The current row is cleared and set again so the row becomes current afresh even if
            ' it already was.
            xg.CurrentRow = Nothing
            xg.CurrentRow = dr
            'get data from the new entry...
            get_relobject_data(xg, dr, False)

            ' Display column i is written to cell i - 1, and column names are matched to
            ' parameters without regard to case.
            For i = 1 To xg.Columns.Count
                colname = arel.disp_col(i)
                If colname <> "" Then
                    For Each admp In relobj.Parameters
                        If StrComp(admp.parmname, colname, CompareMethod.Text) = 0 Then
                            dr.Cells(i - 1).Value = admp.Value
                            Exit For
                        End If
                    Next
                End If
            Next

            If Mode = "alt" Then dr.BackColor = Color.Yellow
            GridSetColWidth(xg, opt.maxwidthSys.value, False, -1, False, Nothing)

        End If
        Exit Sub
show_relobj_err:
        err_msg_simple(ADM_TAB & "show_relobj", Err.Description, xg.Name)
    End Sub


End Class
