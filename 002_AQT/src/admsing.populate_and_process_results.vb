' Fills the object-definition form's controls and grids from the current parameter values, then
' sets enabling, column visibility and title layout, and after a save marks the changes that were
' applied successfully. populate_window_data picks one source for the values (a flattened entry
' string, defaults, link-return data or the stored definition), then hands them to populate_grid
' and adm_populate_subobjects_obj. It then resets each parameter's baseline and runs
' set_items_enabled and, in "alt" mode, set_readonly on each visible grid. process_results exits
' unless Mode is "alt"; otherwise it walks adm_sql_entries and turns back to white the parameters,
' rows and cells whose statement returned "OK". The Mode string, somethingchanged and the
' xg_loading flag are shared state, and each routine reports trapped errors through
' admsing_err_msg with its own tag.
Partial Friend Class admsing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to setwidth, together with 120, when set_grid_value sizes text boxes and combo boxes.
    ''' </summary>
    Private maxtxtwidth As Integer
    ''' <summary>
    ''' If this or either of the next two flags is True in "new" or "redef" mode,
    ''' populate_window_data loads the candidate column list.
    ''' </summary>
    Private indexdisplay As Boolean
    Private constraint_display As Boolean
    Private trigger_display As Boolean
    ''' <summary>
    ''' When True, values come from adm_link_return, the column list comes from
    ''' load_linked_column_list, and "p" parameters take the parent object's name.
    ''' </summary>
    Private link_mode As Boolean
    ''' <summary>
    ''' Indexed by section number in process_results; the stored value minus one is the grid number
    ''' passed to getxg.
    ''' </summary>
    Private section_xref() As Short
    ''' <summary>
    ''' True only while populate_window_data is filling controls; both its normal exit and its error
    ''' path set it back to False.
    ''' </summary>
    Private xg_loading As Boolean

    Public Sub populate_window_data _
    (Optional ByRef do_not_change_name As Boolean = False, Optional ByRef copy_data As Boolean = False, Optional ByRef entrydata As String = "")
        'populates form controls with current parameter data
        'part 1 puts values from parameters in controls
        On Error GoTo err_popul
        ' Set before any control is filled; any new exit path must also clear it, as both present
        ' exits do.
        xg_loading = True
        Dim j As Short
        Dim workcolname As String
        Dim admp As admparm
        Dim workadm As admobj
        Dim parms_ok As Boolean 'display (r) if an redef/alt obj has parms
        If dbug Then mod_trace("admsing", "Function=" & adm.Caption, "Parms=" & adm(1) & ":" & _
            adm(2) & ":" & adm(3) & ":", "", "", "", "", "", "" _
        )
        'fudge initial object value - for all except
        'redefinitions & alterations, default values are used
        If entrydata <> "" Then
            ' A non-empty entry string takes precedence over Mode, so neither defaults nor the
            ' stored definition are read.
            unflatten_entry_obj(adm, entrydata, False)
        Else
            ' Defaults apply only to a fresh object that is not a copy, or to "oth" mode with no
            ' queries; for example Mode "new" with copy_data True falls through to link or stored
            ' values.
            If (Mode = "new" And Not copy_data) _
            Or (Mode = "oth" And adm.queries.Count = 0) Then
                admin_get_object_defaults_obj(db, adm, True, False)
            Else
                'reset input from refer back defs
                If link_mode Then
                    unflatten_entry_obj(adm, adm_link_return, False)
                Else
                    'pickup parms from existing definition...
                    If dbug Then mod_trace("adm_display", "---------->", Me.Text, "", "", "", "", "", "")
                    ' comref stays disabled while the stored values are fetched; the error handler
                    ' re-enables it, so a failure inside the fetch does not leave it off.
                    comref.Enabled = False
                    adm_get_object_values_obj(db, adm, statm, comabort, True, True, False, "", False, True)
                    comref.Enabled = True
                End If
            End If
        End If
        ' When values came from link data or an entry string, each "p" parameter is set to the
        ' parent object's full name; it is left as is when there is no parent.
        If link_mode Or entrydata <> "" Then
            For Each admp In adm.Parameters
                If admp.Special_Type = "p" Then
                    workadm = adm.ParentObj
                    If workadm IsNot Nothing Then
                        admp.Value = workadm.fullname
                    End If
                End If
            Next
        End If
        ' A saved parameter file is read only for "redef" or "alt" with a non-empty SaveParms, and
        ' the save/open menu items are enabled only in that case.
        parms_ok = False
        If Mode = "redef" Or Mode = "alt" Then
            If adm.SaveParms <> "" Then
                GetSavedParms(GetSaveFileName(), False)
                parms_ok = True
            End If
        End If
        mensaveparm.Enabled = parms_ok
        menopenparm.Enabled = parms_ok
        'part 2 populates all of the grids from parameter values
        populate_grid(adm, Mode, do_not_change_name)
        ' Subobjects are read for every mode except a plain "new" object that is not a copy.
        If Mode <> "new" Or copy_data Then
            adm_populate_subobjects_obj(db, adm, Mode)
        End If
        ' Each loaded value becomes the parameter's baseline: the changed flag is cleared,
        ' Original_Value is set to the current value and the colour is reset.
        For Each admp In adm.Parameters
            admp.changed = False
            admp.Original_Value = admp.Value
            reset_colour(admp)
        Next
        ' Runs only after the values above are loaded, because set_items_enabled builds its
        ' conditions from adm.
        If adm.Has_Enabler Then
            set_items_enabled()
        End If
        ' The candidate column list for index, constraint and trigger tabs is loaded only in "new"
        ' or "redef" mode.
        If (indexdisplay Or constraint_display Or trigger_display) _
        And (Mode = "new" Or Mode = "redef") Then
            If link_mode Then
                load_linked_column_list()
            Else
                load_column_list(parentname, "", "")
            End If
        End If
        If indexdisplay And Mode = "redef" And fk_tabname <> "" Then
            load_fk_collist(fk_tabname)
        End If
        'disable already used columns for indexes and foreign keys
        Dim dr As Xceed.Grid.DataRow
        ' Hides from xgcols each column already listed in xgindcol, matching on the first cell;
        ' Exit For hides only the first match, so if a name appears twice in xgcols the second row
        ' stays visible.
        Dim candr As Xceed.Grid.DataRow
        For Each dr In xgindcol.DataRows
            workcolname = CType(dr.Cells(0).Value, String)
            For Each candr In xgcols.DataRows
                If candr.Cells(0).Value = workcolname Then
                    candr.Visible = False
                    Exit For
                End If
            Next
        Next
        ' In "alt" mode grids 0 to 2 are made read-only, but only those currently visible.
        If Mode = "alt" Then
            For j = 0 To 2
                If getxg(j).Visible Then set_readonly(j)
            Next
        End If
        ' Cleared last, so filling the controls does not itself count as a user change.
        somethingchanged = False
        xg_loading = False
        statm.Text = ""
        Exit Sub
err_popul:
        xg_loading = False
        comref.Enabled = True
        admsing_err_msg("pop_win_data", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Each "p" or "s" entry with result "OK" is reset to unchanged and painted white; a failed
    ''' entry keeps its colour and leaves somethingchanged True.
    ''' </summary>
    Public Sub process_results()
        'run after saving changes - for alterd objects
        'paints affected cells green
        On Error GoTo err_proc_resu
        If Mode <> "alt" Then Exit Sub
        Dim i As Short
        Dim wcolno As Short
        Dim wrowno As Short
        Dim wsectno As Short
        Dim workadmobj As admobj
        Dim workgrid As Xceed.Grid.GridControl
        ' Reset first and set again by any entry whose result is not "OK", so the form stays
        ' marked as changed while any statement has failed.
        somethingchanged = False
        Dim currentsql As AQT_adm_sql
        Dim itemok As Boolean
        For Each currentsql In adm_sql_entries
            itemok = currentsql.result = "OK"
            If Not itemok Then somethingchanged = True
            Select Case currentsql.source_type
                ' source_num1 is the parameter index and is checked with ParmOK before use; on
                ' success the baseline is reset and the control painted white.
                Case "p"
                    If itemok Then
                        i = currentsql.source_num1
                        If adm.ParmOK(i) Then
                            Dim admp As admparm = CType(adm.Parameters(i), admparm)
                            admp.changed = False
                            admp.Original_Value = admp.Value
                            set_colour(admp, Color.White)
                        End If
                    End If
                Case "s"
                    If itemok Then
                        wsectno = currentsql.source_num1
                        ' For example, section 2 with section_xref(2) = 1 gives grid 0.
                        wcolno = section_xref(wsectno) - 1
                        wrowno = currentsql.source_num2
                        Dim wcellno As Short = currentsql.source_num3
                        workgrid = getxg(wcolno)
                        ' source_num2 is the 0-based row index and source_num3 the 1-based column
                        ' number (0 for the whole row), as sysadmin.10 records them.
                        If wrowno >= 0 And wrowno < workgrid.DataRows.Count Then
                            Dim wrow As Xceed.Grid.DataRow = _
                                CType(workgrid.DataRows(wrowno), Xceed.Grid.DataRow)
                            ' A "new" row becomes "existing" with the grid's admobj read-only
                            ' rules applied, and a "deleted" row is hidden. Otherwise only the one
                            ' cell is painted, so source_num3 = 3 paints Cells(2), and 0 paints
                            ' nothing. Row numbers out of range are ignored.
                            If wrow.Tag = "new" Then
                                wrow.BackColor = Color.White
                                wrow.Tag = "existing"
                                workadmobj = CType(workgrid.Tag, admobj)
                                If workadmobj IsNot Nothing Then
                                    adm_set_readonly_onerow_xg(db, Mode, wrow, workadmobj)
                                End If
                            ElseIf wrow.Tag = "deleted" Then
                                wrow.Visible = False
                            ElseIf wcellno > 0 Then
                                CType(wrow.Cells(wcellno - 1), _
                                      Xceed.Grid.GridElement).BackColor = Color.White
                                CType(wrow.Cells(wcellno - 1), _
                                    Xceed.Grid.GridElement).Tag = "existing"
                            End If
                        End If
                    End If
            End Select
        Next
        Exit Sub
err_proc_resu:
        admsing_err_msg("proc_resu", Err.Description, "")
    End Sub

    Public Sub set_readonly(ByRef gridno As Short)
        'display as read only if altered object
        On Error GoTo err_setro
        ' Records how far the routine got, for the error message.
        Dim workstep As String = "0"
        Dim workobj As admobj 'alteration object
        ' The grid's Tag holds either the admobj itself or a value that Val turns into a subobject
        ' number.
        Dim obj As Object = CType(getxg(gridno).Tag, Object)
        If TypeOf (obj) Is admobj Then
            workobj = CType(obj, admobj)
        Else
            workobj = adm.GetSubObject(Val(obj))
        End If
        ' With no object found, the grid is left editable.
        If workobj Is Nothing Then Exit Sub
        'make entire grid readonly if altered object exists on tab
        workstep = "1"
        Dim dr As Xceed.Grid.DataRow
        For Each dr In getxg(gridno).DataRows
            adm_set_readonly_onerow_xg(db, Mode, dr, workobj)
        Next
        workstep = "2"
        Exit Sub
err_setro:
        admsing_err_msg("setro", Err.Description, workstep)
    End Sub

    Public Sub resize_title()
        On Error GoTo err_resize_tit
        ' The title label is sized to its text. The schema control, the name control and com then
        ' follow it left to right with 5-pixel gaps; for example, a label at Left 10 with width
        ' 100 puts the next control at 115.
        lbltitle.Width = setwidth(lbltitle.Text, 0, 0)
        Dim left_pos As Integer = lbltitle.Left + lbltitle.Width + 5
        Dim admp As admparm
        Dim workcontrol As System.Windows.Forms.Control
        ' Each control is placed only if its parameter number passes ParmOK and it has a control;
        ' otherwise the next item moves left into its place.
        If adm.ParmOK(adm.Schema_Parmno) Then
            admp = CType(adm.Parameters(adm.Schema_Parmno), admparm)
            workcontrol = admp.control
            If workcontrol IsNot Nothing Then
                workcontrol.Left = left_pos
                workcontrol.Top = lbltitle.Top
                left_pos = left_pos + workcontrol.Width + 5
            End If
        End If
        If adm.ParmOK(adm.Name_Parmno) Then
            admp = CType(adm.Parameters(adm.Name_Parmno), admparm)
            workcontrol = admp.control
            If workcontrol IsNot Nothing Then
                workcontrol.Left = left_pos
                workcontrol.Top = lbltitle.Top
                left_pos = left_pos + workcontrol.Width + 5
            End If
        End If

        com.Left = left_pos
        lblselt.Left = com.Left + com.Width + 5
        ' chkdrop sits 30 pixels after lblselt and is unchecked on every call.
        chkdrop.Left = lblselt.Left + lblselt.Width + 30
        chkdrop.Top = com.Top + 2
        chkdrop.CheckState = CheckState.Unchecked
        Exit Sub
err_resize_tit:
        admsing_err_msg("resize_tit", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Keeps a parameter's companion button 5 pixels right of its text box; it must run after the
    ''' box's width changes, as set_grid_value does.
    ''' </summary>
    Public Sub set_commandbutton_left _
    (ByRef admp As admparm, ByRef tx As System.Windows.Forms.TextBox)
        On Error GoTo err_set_comm
        If admp Is Nothing Then Exit Sub
        Dim wcom As Button = admp.combutton
        If wcom IsNot Nothing Then
            wcom.Left = tx.Left + tx.Width + 5
        End If
        Exit Sub
err_set_comm:
        admsing_err_msg("set_comm", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Main-object parameters set the Enabled state and colour of their controls; subobject
    ''' parameters instead set the visibility of the matching grid column.
    ''' </summary>
    Public Sub set_items_enabled()
        'work out for each item if it should be enabled
        On Error GoTo err_set_enabled
        Dim colno As Short = 0
        Dim sect As admsubobj
        Dim worksql As String = ""
        Dim parent_dbset As Boolean = False
        Dim db_changes As Boolean = False
        Dim workflag As Boolean = False
        Dim item_ok As Boolean = False
        Dim workobj As admobj
        Dim workcontrol As System.Windows.Forms.Control
        'main object first
        Dim admp As admparm
        For Each admp In adm.Parameters
            item_ok = False
            workflag = False
            ' In "prop" mode no condition is evaluated, no control is touched, and Is_Enabled ends
            ' False.
            If Mode = "prop" Then
                'during propagate, as usual
            Else
                ' The Enabled condition is turned into SQL and tested; in "alt" mode an
                ' Alt_Enabled condition is evaluated after it, so its result wins.
                If admp.Enabled <> "" Then
                    worksql = adm_gen_sql_obj _
                        (db, admp.Enabled, adm, parent_dbset, db_changes, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    'if condition is false - disabled
                    workflag = adm_check_condition(worksql, True)
                    item_ok = True
                End If
                If Mode = "alt" Then
                    If admp.Alt_Enabled <> "" Then
                        worksql = adm_gen_sql_obj _
                            (db, admp.Alt_Enabled, adm, parent_dbset, db_changes, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                        'for altered objects - if condtion is false - thats bad
                        workflag = adm_check_condition(worksql, True)
                        item_ok = True
                    End If
                End If
                ' A parameter with no condition skips the update below, so its control and
                ' Is_Enabled keep their earlier state.
                If Not item_ok Then Continue For
                workcontrol = admp.control
                If workcontrol IsNot Nothing Then
                    workcontrol.Enabled = workflag
                    Select Case admp.ParmType
                        ' List types only change colour; other types also enable or disable their
                        ' companion button.
                        Case "l", "lx"
                            workcontrol.BackColor = adm_control_colour(workflag)
                        Case Else
                            Dim workinglabel As Button = admp.combutton
                            If workinglabel IsNot Nothing Then
                                workinglabel.Enabled = workflag
                            End If
                            workcontrol.BackColor = adm_control_colour(workflag)
                    End Select
                End If
            End If
            admp.Is_Enabled = workflag
        Next
        'section parms now
        'First for grid1..grid3
        For Each sect In adm.SubObjects
            workobj = sect.subobj
            If workobj IsNot Nothing Then
                If sect.xg IsNot Nothing Then
                    Dim j As Short = 0
                    For Each admp In workobj.Parameters
                        j = j + 1
                        workflag = True
                        If admp.Enabled <> "" Then
                            worksql = adm_gen_sql_obj _
                                (db, admp.Enabled, workobj, parent_dbset, db_changes, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                            'if condition is false - disabled
                            workflag = adm_check_condition(worksql, True)
                        End If
                        If Mode = "alt" Then
                            If admp.Alt_Enabled <> "" Then
                                worksql = adm_gen_sql_obj _
                                    (db, admp.Alt_Enabled, workobj, parent_dbset, db_changes, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                                'for altered objects - if condtion is false - thats bad
                                workflag = adm_check_condition(worksql, True)
                            End If
                        End If
                        sect.xg.Columns(j - 1).Visible = workflag
                    Next
                End If
            End If
        Next
        Exit Sub
err_set_enabled:
        admsing_err_msg("set_enabled", Err.Description, "")
    End Sub

    Public Sub set_grid_value(ByRef admp As admparm, ByRef dataval As String)
        Try
            'format for appropriate control
            Dim workcontrol As System.Windows.Forms.Control = admp.control
            If workcontrol Is Nothing Then Exit Sub
            ' A showparm character of "n" at modeindex means the parameter is not shown in this
            ' mode, so nothing is written.
            If Mid(admp.showparm, modeindex, 1) = "n" Then Exit Sub
            Dim wctncombo As System.Windows.Forms.ComboBox
            Dim wctncheck As System.Windows.Forms.CheckBox
            Select Case admp.ParmType
                Case "c"
                    'checkbox control
                    wctncheck = CType(workcontrol, System.Windows.Forms.CheckBox)
                    ' Checked for "y" in either case or "1"; any other text, "yes" for example,
                    ' unchecks it.
                    If StrComp(dataval, "y", CompareMethod.Text) = 0 Then
                        wctncheck.CheckState = CheckState.Checked
                    ElseIf dataval = "1" Then
                        wctncheck.CheckState = CheckState.Checked
                    Else
                        wctncheck.CheckState = CheckState.Unchecked
                    End If
                Case "l", "lx"
                    wctncombo = CType(workcontrol, System.Windows.Forms.ComboBox)
                    wctncombo.Text = dataval
                    ' The combo box gets 50 pixels more than setwidth returns.
                    wctncombo.Width = setwidth(wctncombo.Text, maxtxtwidth, 120) + 50
                    wctncombo.SelectionLength = 0
                Case "ed"
                    ' Writes to the form's ec editor, not admp.control, although admp.control must
                    ' still be set to reach this point.
                    ec.Text = dataval
                    ec.MoveToBeginning()
                Case Else
                    'text control
                    Dim wctntext As System.Windows.Forms.TextBox = CType(workcontrol, System.Windows.Forms.TextBox)
                    wctntext.Text = dataval
                    wctntext.Width = setwidth(wctntext.Text, maxtxtwidth, 120)
                    set_commandbutton_left(admp, wctntext)
            End Select
        Catch exc As Exception
            admsing_err_msg("set_gridval", exc.Message, "")
            Return
        End Try
    End Sub

    ''' <summary>
    ''' The add, delete, up and down column buttons are form-level controls, so showing them for one
    ''' grid shows them for all grids.
    ''' </summary>
    Public Sub setup_grid(ByRef xg As Xceed.Grid.GridControl)
        With xg
            .ReadOnly = False
            comaddcol.Visible = True
            comdelcol.Visible = True
            comgup.Visible = True
            comgdown.Visible = True
            .Visible = True
            .SingleClickEdit = True
        End With
    End Sub

    Private Sub setup_grid_new()
        'set enabled/prompt sections for all columns
        On Error GoTo err_set_grd
        ' Section 0 is set up with no picture, and sections 1 to Count use pict(i - 1).
        adm_setup_section(adm, 0, Mode, False, Nothing)
        For i As Short = 1 To adm.sections.Count
            adm_setup_section(adm, i, Mode, False, pict(i - 1))
        Next
        'resize title to width of lbltitle.text
        resize_title()
        Exit Sub
err_set_grd:
        admsing_err_msg("set_grd", Err.Description, "")
    End Sub
End Class
