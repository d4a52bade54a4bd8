' Builds the admin form for one database object and lays out its tabs and grids. setvars is the
' entry point: it loads the object definition for an action number, applies the passed parameters,
' mode and caption, and then runs, in order, setup_sections, setup_grid_new, setup_subobjects for
' the main object and setup_relobjects. setup_relobjects gives each related object kind its own
' tab and list grid, then calls setup_subobjects in "prop" mode so the detail grids are read-only.
' Form fields such as db, adm, Mode, tabvisible, settingup and gridLoading are shared by all four
' methods, so setvars must assign db, adm and Mode before the others run.
Partial Friend Class admtab
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Walks adm.RelObjects and gives each known kind (pk, index, fk, constraint, view,
    ''' alias/synonyms, synonym, trigger) a slot j from 0 to 6. Each slot has its own panel, list
    ''' grid and split container; the slot marks tab j+3 visible and gets six read-only list
    ''' columns.
    ''' </summary>
    Private Sub setup_relobjects()
        On Error GoTo err

        Dim i, j As Short
        Dim l As Short
        Dim grid As Xceed.Grid.GridControl
        Dim rel_alias As Boolean = False
        Dim gobj As admrelobj
        Dim col As Xceed.Grid.Column
        Dim dtcheck As Boolean
        Dim process As String
        Dim colobj As admobj

        grid = Nothing

        l = 0
        For Each gobj In adm.RelObjects
            l = l + 1
            colobj = gobj.relobj

            ' The Case chosen picks j, and j is reused for tabvisible(j + 3), get_xglist(j) and
            ' get_commod(j), so each name must map to the slot whose panel and split container it
            ' lays out.
            Select Case gobj.obj_name
                Case "pk"
                    j = 0
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_pk, True, False, Nothing, True)
                    ' The detail grid goes 5 pixels below the panel at the height the panel has
                    ' once adm_setup_section has filled it.
                    xgdet0.Top = pnl_pk.Top + pnl_pk.Height + 5
                    If Mode = "prop" Then
                        ' In "prop" mode the list fills its container down to a 10-pixel margin:
                        ' for a container 400 high with the list at top 60, the height becomes
                        ' 330.
                        xglist0.Height = SplitContainer1.Height - xglist0.Top - 10
                    End If
                Case "index"
                    j = 1
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_Indexs, True, False, Nothing, True)
                    xgdet1.Top = pnl_Indexs.Top + pnl_Indexs.Height + 5
                    If Mode = "prop" Then
                        xglist1.Height = SplitContainer2.Height - xglist1.Top - 10
                    End If
                Case "fk"
                    ' The fk tab is skipped when the database cannot report foreign keys and is
                    ' either on the default config or of aqt_type "A". Continue For then also
                    ' skips tabvisible and the grid setup.
                    If (db.db_group.actions.default_cfg Or db.aqt_type = "A") And Not db.supports_SQLForeignKeys Then
                        Continue For
                    End If
                    j = 2
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_fk, True, False, Nothing, True)
                    xgdet2.Top = pnl_fk.Top + pnl_fk.Height + 5
                    If Mode = "prop" Then
                        xglist2.Height = SplitContainer3.Height - xglist2.Top - 10
                    End If
                Case "constraint"
                    j = 3
                    ' Constraint, view and trigger show their text in an editor (ec0, ec1, ec2)
                    ' instead of a detail grid, so the editor is initialised before it is passed
                    ' to adm_setup_section.
                    initec(ec0)
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_const, True, False, ec0, True)
                    ec0.Top = pnl_const.Top + pnl_const.Height + 5
                    If Mode = "prop" Then
                        xglist3.Height = SplitContainer4.Height - xglist3.Top - 10
                    End If
                Case "view"
                    j = 4
                    initec(ec1)
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_Views, True, False, ec1, True)
                    ' For views, SplitContainer8 goes below the panel and takes the rest of
                    ' SplitContainer5 down to a 10-pixel margin.
                    SplitContainer8.Top = pnl_Views.Top + pnl_Views.Height + 5
                    SplitContainer8.Height = SplitContainer5.Height - SplitContainer8.Top - 10
                    If Mode = "prop" Then
                        xglist4.Height = SplitContainer5.Height - xglist4.Top - 10
                    End If
                Case "alias", "synonyms"
                    j = 5
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_alias, True, False, Nothing, True)
                    ' Alias and synonyms share slot 5 with synonym. The flag stops a later
                    ' "synonym" entry from laying out pnl_alias a second time or renaming the tab.
                    rel_alias = True
                    If Mode = "prop" Then
                        xglist5.Height = SplitContainer6.Height - xglist5.Top - 10
                    End If
                Case "synonym"
                    j = 5
                    If Not rel_alias Then
                        ' Tab page 8 is the page for slot 5 (5 + 3), so its labels are changed to
                        ' synonym wording only when no alias entry came first.
                        ss.TabPages.Item(8).Text = "Synonyms"
                        _Label3_3.Text = "Synonyms on Table"
                        _Label4_3.Text = "Details of Synonym"
                        adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_alias, True, False, Nothing, True)
                    End If
                    If Mode = "prop" Then
                        xglist5.Height = SplitContainer6.Height - xglist5.Top - 10
                    End If
                Case "trigger"
                    j = 6
                    initec(ec2)
                    adm_setup_section(colobj, 1, False, "prop", 1, True, pnl_Trig, True, False, ec2, True)
                    ec2.Top = pnl_Trig.Top + pnl_Trig.Height + 5
                    If Mode = "prop" Then
                        xglist6.Height = SplitContainer7.Height - xglist6.Top - 10
                    End If
                Case Else
                    Continue For
            End Select
            ' Tab flags are offset by 3, so pk marks tab 3 and trigger marks tab 9.
            tabvisible(j + 3) = True

            grid = get_xglist(j)
            If Not grid Is Nothing Then
                If Not gobj.xg Is Nothing Then
                    gobj.xg = Nothing
                End If
                ' The related object keeps a reference to its list grid, and the grid's Tag points
                ' back to the object.
                gobj.xg = grid
                Call grid_setup_xg(grid, True, True, "simple")
                With grid
                    If Mode = "alt" Then
                        ' In "alt" mode the control returned by get_commod for this slot is
                        ' hidden.
                        get_commod(j).Visible = False
                    End If
                    .SelectionMode = SelectionMode.None
                    .Tag = gobj
                    .FixedColumnSplitter.Visible = False
                    .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    .RowSelectorPane.Visible = True
                    .Columns.Clear()
                End With
                ' Six columns keyed "1" to "6" are built. A column is shown only when disp_col
                ' gives it a title, so an empty title hides that column.
                For i = 1 To 6
                    col = New Xceed.Grid.Column(i.ToString)
                    With col
                        If gobj.disp_col(i) <> "" Then
                            ' disp_col is used for display title instead of column name.  This is to accomodate case variables generated in API (for SQLServer)
                            .Visible = True
                            .Title = gobj.disp_col(i)
                        Else
                            .Visible = False
                        End If
                        .ReadOnly = True

                    End With
                    grid.Columns.Add(col)
                Next i
                With grid
                    ' Index 0 is the column keyed "1". It is pinned as the fixed column.
                    .Columns(0).Tag = False
                    .Columns(0).Fixed = True
                    .ReadOnly = True
                End With
            End If

            ' Sub-objects of related objects are always set up in "prop" mode, whatever the form's
            ' Mode.
            Call setup_subobjects(colobj, "prop")
            If Mode = "new" Then
                Call GridSetColWidth(grid, 200, False, -1, False, Nothing)
            End If
        Next gobj
        ' do_resize runs once, after every panel has been placed.
        do_resize()

        ' Frames 0 to 6 are shown only when the form is not in "prop" mode.
        dtcheck = (Mode <> "prop")
        For j = 0 To 6
            get_frm(j).Visible = dtcheck
        Next j

        ss.Multiline = True
        ss.SizeMode = TabSizeMode.FillToRight

        Exit Sub

err:
        ' Errors are reported with the form prefix and the method name, and the method then exits.
        process = ADM_TAB & "setup_relobj"

        err_msg_simple(process, Err.Description, "")
        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' Lays out section 0 of the main object in the current mode. Section 1 goes into pict_adv only
    ''' when tab flag 1 is already set, which is why setvars runs setup_sections first.
    ''' </summary>
    Private Sub setup_grid_new()
        Dim parmo As admparm
        Dim estr As String
        On Error GoTo err

        Call adm_setup_section(adm, 0, True, Mode, modeindex, False, Nothing, False, True, Nothing, True)
        If tabvisible(1) Then
            Call adm_setup_section(adm, 1, True, Mode, modeindex, False, pict_adv, False, True, Nothing, False)
        End If

        Call resize_title()

        ' extended_combo_count ends at the id of the last parameter in collection order whose id
        ' is positive, not the largest one: ids 3, 0, 2 leave it at 2.
        For Each parmo In adm.Parameters
            If parmo.extended_combo_id > 0 Then
                extended_combo_count = parmo.extended_combo_id
            End If
        Next parmo
        Exit Sub

err:
        estr = ADM_TAB & "setup_grid_new"
        err_msg_simple(estr, Err.Description, "")

    End Sub
    ''' <summary>
    ''' Entry point that prepares and shows the form for one action on database dbn. It returns
    ''' early, without showing the form, if the object definition cannot be loaded.
    ''' </summary>
    Public Sub setvars(ByRef dbn As AQTDatabase, ByRef action_number As Short, ByRef pass_parms() As String, ByRef passed_mode As String, ByRef otype As String, ByVal right_grid As String)
        Dim modify_descr As String
        Dim process As String


        On Error GoTo err
        ' The prefix is set here because every error handler in these methods builds its message
        ' from ADM_TAB.
        ADM_TAB = "admtab: "
        ' settingup stays True for the whole setup and is cleared only after every step has
        ' finished.
        settingup = True

        db = dbn
        dbg = db.db_group
        adm = New admobj
        ' A new admobj is loaded from the definition for action_number. If that fails, only a
        ' message box is shown.
        If Not adm.get_parms(db.db_group, db, action_number, True, False, True, True, 0, True, "") Then
            MsgBox("AQT admin component cannot find the definition of object ", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Passed parameters are applied before the caption and sections are built, since those
        ' read adm.
        Call adm_get_passparms(adm, pass_parms, right_grid)

        objtype = otype
        Mode = passed_mode
        copy_from_db = db
        copy_from_diff_entry = False

        Me.Text = adm_set_caption_obj(db, adm, Mode)

        ' pass_parms(2) is appended to the caption, so the array needs at least three elements.
        If pass_parms(2) <> "" Then
            Me.Text = Me.Text & pass_parms(2)
        End If

        lbltitle.Text = adm.Title
        ' The label width assumes 8 pixels per character: a 20-character title gives 160, and
        ' titlepos becomes Left + 165.
        lbltitle.Width = Len(lbltitle.Text) * 8
        titlepos = lbltitle.Left + lbltitle.Width + 5

        modeindex = adm_get_modeindex(Mode)

        If Mode = "redef" Then
            MsgBox("Warning: Redefining a table will destroy the contents of the table." + vbCrLf _
                   + "If you wish to retain the data you must save this prior to running this function", MsgBoxStyle.Exclamation, Nothing)
        End If

        ' In "prop" (read-only) mode the edit frame, its menus and comref are hidden or disabled.
        frame1_visible = (Mode <> "prop")

        frame1.Visible = frame1_visible
        mens.Visible = frame1_visible
        ment.Visible = frame1_visible
        comref.Enabled = frame1_visible

        ' The order matters: sections must exist before grids are set up, and the main object's
        ' sub-objects must use the passed mode before related objects reuse setup_subobjects in
        ' "prop" mode.
        Call setup_sections()

        Call setup_grid_new()

        Call setup_subobjects(adm, Mode)

        Call setup_relobjects()
        lblselt.Text = "Select"

        Select Case Mode
            Case "new"
                lblselt.Text = "Copy from"
        End Select

        ' Case changing is enabled only when the object is being created or redefined.
        mencasec.Enabled = (Mode = "new" Or Mode = "redef")

        modify_descr = adm.Desc

        If Len(modify_descr) > 0 Then
            txtdesc.Text = modify_descr
            txtdesc.Visible = True
        Else
            txtdesc.Visible = False
            ' With no description, the tab strip moves up to take the description box's place.
            ss.Top = txtdesc.Top
        End If

        ' The copy-from combo and its label appear only when CopyFrom is non-empty and does not
        ' start with "*".
        com.Visible = (Len(adm.CopyFrom) > 0 And Strings.Left(adm.CopyFrom, 1) <> "*")
        lblselt.Visible = (Len(adm.CopyFrom) > 0 And Strings.Left(adm.CopyFrom, 1) <> "*")

        ' The form is shown before its data is filled in by populate_window_data.
        Me.Show()

        Call populate_window_data(False, False, True)

        If adm.ParmOK(adm.Schema_Parmno) Then
            ' The starting schema value is kept only when the schema parameter number is valid.
            init_schema = adm.Parameters.Item(adm.Schema_Parmno).value
        End If

        ' The resize handler is called directly so the layout matches the populated form.
        Call admtab_Resize(Me, New System.EventArgs)

        settingup = False

        Exit Sub
err:
        process = ADM_TAB & "setvars"

        err_msg_simple(process, Err.Description, "")
    End Sub
    ''' <summary>
    ''' Binds each sub-object of admsetup to its fixed grid (column, auth, detail or partition
    ''' grids), sets it up in subobj_mode and applies the read-only rules of that mode. For the
    ''' "col" sub-object it also records which grid columns hold type, length, scale, nulls, name,
    ''' desc and default.
    ''' </summary>
    Private Sub setup_subobjects(ByRef admsetup As admobj, ByRef subobj_mode As String)
        Dim subpos As Short
        Dim so As admsubobj
        Dim obj As admobj
        Dim grid As Xceed.Grid.GridControl
        Dim lock_up_mult, lock_down_mult, local_mult As Boolean
        Dim col As Xceed.Grid.Column
        Dim i As Short
        Dim data_row As Xceed.Grid.DataRow
        Dim ins_cell As Xceed.Grid.InsertionCell
        Dim estr_num As String
        On Error GoTo err

        If admsetup Is Nothing Then
            Exit Sub
        End If

        subpos = 0
        For Each so In admsetup.SubObjects
            subpos = subpos + 1
            obj = so.subobj

            lock_up_mult = False
            grid = Nothing

            ' gridLoading stays True until every sub-object has been processed.
            gridLoading = True

            ' By default a grid is locked even in "new"/"redef" mode. Only "col" is left editable
            ' there, and only "col" controls the delete, up and down buttons.
            lock_down_mult = True
            Select Case so.obj_name
                Case "col"
                    grid = xgcol_0
                    ' colobj(0) to colobj(2) keep the column, partition-column and partition-value
                    ' sub-objects.
                    colobj(0) = so.subobj

                    lock_down_mult = False
                    lock_up_mult = True
                Case "tabauth"
                    grid = xgauth
                Case "pkcol"
                    grid = xgdet0
                Case "indexcol"
                    grid = xgdet1
                Case "fkcol"
                    grid = xgdet2
                Case "viewcol"
                    grid = xgdet3
                Case "partcol"
                    grid = xgcol1
                    ' Partition sub-objects make tab 2 visible.
                    tabvisible(2) = True
                    colobj(1) = so.subobj
                Case "partval"
                    grid = xgcol2
                    tabvisible(2) = True
                    colobj(2) = so.subobj
                Case Else
            End Select

            If Not grid Is Nothing Then
                ' The grid is set up using the mode index of subobj_mode, not of the form's Mode.
                Call adm_setup_grid_mult_xg(db, grid, so.subobj, adm_get_modeindex(subobj_mode), tsstatmsg, comabort, True, False, Nothing, False, False)

                If Not so.xg Is Nothing Then
                    so.xg = Nothing
                End If
                so.xg = grid
                grid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                grid.Tag = so.subobj
                grid.Visible = True
                GridNumbers(grid)
                grid.SingleClickEdit = True
            End If


            If Not grid Is Nothing Then
                With grid
                    If .Columns.Count > 0 Then
                        .Columns(0).Fixed = True
                    End If

                    local_mult = True
                    ' "prop" locks every grid. In "alt" mode a grid is editable only when alter or
                    ' add SQL exists and it is the "col" grid, and an insertion row is added
                    ' whenever AddSQL(1) is non-empty. For example, "col" with empty AltSQL and
                    ' non-empty AddSQL(1) gets an insertion row, stays editable and shows
                    ' comdelcol.
                    Select Case subobj_mode
                        Case "new", "redef"
                            If lock_up_mult Then
                                comdelcol.Visible = True
                            End If
                            .ReadOnly = lock_down_mult
                        Case "prop"
                            .ReadOnly = True
                        Case "alt"
                            If obj IsNot Nothing Then
                                If Len(obj.AddSQL(1)) > 0 Then
                                    Call add_insertion_row(grid)
                                End If
                                .ReadOnly = (Len(obj.AltSQL) = 0 And Len(obj.AddSQL(1)) = 0)
                                If lock_down_mult Then
                                    .ReadOnly = True
                                End If
                                If lock_up_mult Then
                                    comdelcol.Visible = (Len(obj.DelSQL) > 0 Or Len(obj.AddSQL(1)) > 0)
                                End If
                            End If
                            ' Moving columns up or down is allowed only outside "alt" mode.
                            local_mult = False
                    End Select
                    If lock_up_mult Then
                        comup.Visible = local_mult
                        comdown.Visible = local_mult
                    End If
                End With
            End If

            ' Columns are found by a case-insensitive match on their title. type_col, len_col and
            ' scale_col are reset to 0 first, but the other positions keep any earlier value when
            ' their title is absent.
            If so.obj_name = "col" Then
                type_col = 0
                len_col = 0
                scale_col = 0

                For i = 0 To grid.Columns.Count - 1
                    If StrComp(grid.Columns(i).Title, "type", vbTextCompare) = 0 Then
                        type_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "length", vbTextCompare) = 0 Then
                        len_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "scale", vbTextCompare) = 0 Then
                        scale_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "nulls", vbTextCompare) = 0 Then
                        null_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "name", vbTextCompare) = 0 Then
                        name_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "desc", vbTextCompare) = 0 Then
                        comm_col = i
                    End If
                    If StrComp(grid.Columns(i).Title, "default", vbTextCompare) = 0 Then
                        default_col = i
                    End If
                Next i

                With grid
                    .Columns(0).Fixed = True
                    .RowSelectorPane.Visible = True
                    .RowSelectorPane.Width = 20
                    .Columns(type_col).Width = 200

                    ' The type dropdown is filled only when a "type" column was found after column
                    ' 0 and the mode allows editing.
                    If type_col > 0 And subobj_mode <> "prop" Then
                        Call adm_setup_typelist_xg(db.db_group, .Columns(type_col))
                    End If
                End With

                If grid.RowSelectorPane.Visible Then
                    SetRowSelectorWidth(grid)
                End If
                ' The insertion row is set up only for the main column grid. In "prop" mode it is
                ' hidden and every column is locked.
                If grid.Name = "xgcol_0" And grid.Columns.Count > 0 Then
                    If Mode = "prop" Then
                        InsertionRow1.Visible = False
                        For Each temp_column As Xceed.Grid.Column In grid.Columns
                            temp_column.ReadOnly = True
                        Next temp_column
                    Else
                        InsertionRow1.Visible = True
                    End If

                    grid.Columns(0).Fixed = True
                    cmr1.AllowSort = False
                    Call grid_setcols_xg(grid, "index", "", False, "i", "f", "", True, "", True, "")
                    For Each ins_cell In InsertionRow1.Cells
                        AddHandler ins_cell.LeavingEdit, AddressOf insertionCell_LeavingEdit
                    Next ins_cell
                    AddHandler InsertionRow1.EditCanceled, AddressOf InsertionRow1_EditCanceled
                    ' A fresh values dictionary is created for the insertion row each time this
                    ' block runs.
                    values = New Dictionary(Of String, Object)(0)
                    InsertionRow1.FitHeightToEditors = True
                    For Each data_row In xgcol_0.DataRows
                        data_row.FitHeightToEditors = True
                    Next data_row
                End If
            Else
                If grid IsNot Nothing Then
                    ' For every sub-object other than "col", all columns are read-only, whatever
                    ' the grid-level ReadOnly set above.
                    For Each col In grid.Columns
                        col.ReadOnly = True
                    Next
                End If

            End If
            If grid IsNot Nothing Then
                Call GridSetDropDownColWidthHeight(grid)
            End If
        Next so

        ' The loading flag is cleared only after the whole loop has completed.
        gridLoading = False
        Exit Sub
err:
        estr_num = ADM_TAB & "setup_subobj"
        err_msg_simple(estr_num, Err.Description, "")
        Exit Sub
        Resume Next

    End Sub

End Class
