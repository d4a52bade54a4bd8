' Builds the grid sections of the admin object dialog from adm.SubObjects and handles the events
' of its parameter controls. setup_subobjects walks the subobjects in order, maps each to a
' section through section_xref, sets that section's caption and binds a grid filled by
' sysadmin.adm_setup_grid_mult_xg. View and summary-table subobjects use the shared xgcols grid,
' index-like subobjects use xgindcol, and all others use getxg. setup_view_display decides whether
' the column grid panel beside the text editor appears. The checkbox and combo handlers read a
' one-based parameter number from the control's Tag, store the value through change_value and
' refresh the description. com_Click lets the user pick a source object, writes it into parameters
' 1 and 2, and repopulates the window while settingup is true.
Option Strict Off
Option Explicit On

Imports AQT
Imports Xceed.Editors

Partial Friend Class admsing
    Inherits System.Windows.Forms.Form
	'Possible Modes:
	    'new       - define new Admin Object -- with defaults
	    'data      - define new Admin Object -- with data
	    'redef     - redefine definition of existing Admin Object
	    'alt       - alter structure of table
	    'prop      - display properties.
	'The caller should set db (db object to use), dbg (db group object - if appropriate)
	'selobj (Admin Object ptr),
	'selobj_subobjects (admsubobjs)
	'schema (nothing if style of selobj is different than db.
	'mode (see above).
    'then call show with true if modal form.
    'NOT using combo_listindex
    Dim dbg As AQTDBGroup


    'dropdown controls for data defns


#Region " Subroutines and Functions "
    '------------------------------------------------------------------
    Private Sub setup_subobjects()
        ' Any runtime error jumps to set_subobj_err, which reports it through admsing_err_msg and
        ' ends the sub, so the remaining subobjects are left unconfigured.
        On Error GoTo set_subobj_err

        Dim section As Short
        Dim section_caption As String
        Dim sectionstyle
        Dim sect As Short
        Dim adm_subobj As admsubobj
        Dim subobj As admobj

        'section is maped to the followngincluding additional sg inserted.
        '1=constraint,2=Index,3=Unique,4=FK,5=Trigger (DB2),6=Cmments,7=View Def,8=Views, 9=Constraints 10=Triggers
        '11=Proc 12=Views 13=Tables
        'that is, section xref tells section to display for each subobject
        '(Note that sections is a collection of sgs and all sgs -- except active sg --
        'will be invisible)

        If adm.sections.Count = 0 Then Exit Sub
        ' sect counts subobjects from 1 in iteration order and indexes section_xref, so the
        ' cross-reference must follow the same order as adm.SubObjects.
        sect = 0

        For Each adm_subobj In adm.SubObjects
            sect = sect + 1
            subobj = adm_subobj.subobj
            ' A Nothing subobj ends the whole loop rather than skipping one entry, so later
            ' subobjects get no section at all.
            If subobj Is Nothing Then Exit Sub

            'get corresponding section
            section = section_xref(sect)
            ' An out-of-range mapping falls back to section 1; with 3 sections, an xref value of 0
            ' or 5 becomes 1, and that subobject then writes over section 1's caption.
            If section < 1 Or section > adm.sections.Count Then section = 1

            section_caption = ""
            ' In every mode except new, a subobject with no queries gets the "(data not
            ' available)" suffix on its caption.
            If subobj.queries.Count = 0 And Mode <> "new" Then
                section_caption = " (data not available)"
            End If


            'assign captions
            Dim i As Short = section - 1
            ' lblsg is zero-based while sections are one-based, so section 2 writes to lblsg(1).
            lblsg(i).Text = subobj.Caption & section_caption

            'determine style of subobj
            sectionstyle = adm.sections(section).style


            'depending on subobjes, reassign grids and copy appropriate data.
            If Not (sectionstyle = "index" OrElse sectionstyle = "fk" OrElse sectionstyle = "pk" OrElse sectionstyle = "unique") Then
                ' View and summary-table subobjects all share the single xgcols grid, so the last
                ' such subobject processed is the one bound to it.
                If sectionstyle = "view" OrElse sectionstyle = "sumtab" Then
                    'setup views section
                    If Mid(adm_subobj.showparm, modeindex, 1) = "n" Then GoTo no_display
                    ' Reached only when showparm's character at position modeindex is not "n";
                    ' showparm holds one character per mode, and "n" jumps to no_display before
                    ' any grid is bound.
                    sysadmin.adm_setup_grid_mult_xg(db, xgcols, subobj, modeindex, statm, comabort, True, False, Nothing, False, False)
                    adm_subobj.xg = xgcols
                    With xgcols
                        .ReadOnly = (Mode = "prop")
                        .Columns(0).ReadOnly = (Mode = "prop")
                    End With
                    With xgcols_cmr
                        .AllowColumnResize = True
                        .AllowSort = False
                    End With

                Else
                    'all other sections
                    If Mid(adm_subobj.showparm, modeindex, 1) = "n" Then GoTo no_display
                    ' Ordinary sections use the zero-based grid section - 1; the admsubobj set in
                    ' Tag here is replaced further down by the admobj itself.
                    Dim xg As Xceed.Grid.GridControl = getxg(section - 1)
                    sysadmin.adm_setup_grid_mult_xg(db, xg, subobj, modeindex, statm, comabort, True, False, Nothing, False, False)
                    setup_grid(xg)
                    adm_subobj.xg = xg
                    xg.Tag = adm_subobj

                    With xg
                        ' Prop disables all four buttons, and new and redef enable them all; other
                        ' modes allow Add only when AddSQL(1) is non-empty, allow Delete when
                        ' either SQL is non-empty, and never allow reordering. The buttons are
                        ' shared, so the last ordinary section processed decides their state.
                        Select Case Mode
                            Case "prop"
                                .ReadOnly = True
                                comdelcol.Enabled = False
                                comaddcol.Enabled = False
                                comgup.Enabled = False
                                comgdown.Enabled = False
                            Case Is = "new", "redef"
                                .ReadOnly = False
                                comaddcol.Enabled = True
                                comdelcol.Enabled = True
                                comgup.Enabled = True
                                comgdown.Enabled = True
                            Case Else
                                .ReadOnly = False
                                comaddcol.Enabled = (Len(subobj.AddSQL(1)) > 0)
                                comdelcol.Enabled = (Len(subobj.DelSQL) > 0 Or Len(subobj.AddSQL(1)) > 0)
                                comgup.Enabled = False
                                comgdown.Enabled = False
                        End Select
                    End With


                End If
            Else
                'setup index section
                '(admsubobj has already been created in admin_getinfo.)
                '(also done by button click.)

                'setup_index_grids is used when new index is created and user toggles (need original grid parms)
                sysadmin.adm_setup_grid_mult_xg(db, xgindcol, subobj, modeindex, statm, comabort, True, False, Nothing, False, False)
                ' Index, fk, pk and unique sections all share xgindcol, which is filled, shown and
                ' passed through setup_index_grids before the showparm check; a hidden one
                ' therefore still fills the grid but leaves adm_subobj.xg unset.
                xgindcol.Visible = True
                setup_index_grids()
                If Mid(adm_subobj.showparm, modeindex, 1) = "n" Then GoTo no_display
                adm_subobj.xg = xgindcol
                ModGrid.GridSetDropDownColWidthHeight(xgindcol)
            End If

            If Not adm_subobj.xg Is Nothing Then
                With adm_subobj.xg
                    ' The grid's Tag ends up holding the admobj, overwriting the admsubobj tag
                    ' given to ordinary sections.
                    .Tag = subobj
                    'add combobox for colnames
                    'if new table or index then setup col_dropdown for ColName.
                    If Mode = "new" Or Mode = "redef" Then
                        Dim col As Xceed.Grid.Column
                        Dim param As admparm
                        For Each col In adm_subobj.xg.Columns
                            ' Grid columns are zero-based and parameters one-based, so column 0 is
                            ' checked against parameter 1; only parameters whose DataVals is
                            ' "<colname>" get a column-name dropdown.
                            If subobj.ParmOK(col.Index + 1) Then
                                param = DirectCast(subobj.Parameters(col.Index + 1), admparm)
                                If param.DataVals = "<colname>" Then
                                    Dim combo As WinComboBox
                                    combo = ModGrid.Grid_Create_Dropdown(col, False)
                                    ' col_dropdown and col_dropdown_grid hold a single reference,
                                    ' so when several columns or grids qualify only the last
                                    ' dropdown created stays referenced. The list is loaded for
                                    ' the parent object's full name, which is empty when adm has
                                    ' no ParentObj.
                                    col_dropdown = combo
                                    col_dropdown_grid = adm_subobj.xg
                                    Dim obname As String = ""
                                    If Not adm.ParentObj Is Nothing Then obname = adm.ParentObj.fullname
                                    load_colname_dropdown(obname, adm_subobj.xg, combo)
                                End If
                            End If
                        Next col
                    End If

                    'insert dropdown lists on each grid for appropriate columns.
                    ModGrid.GridSetDropDownColWidthHeight(adm_subobj.xg)
                End With
            End If
' Hidden subobjects land here but have still used up a sect number, which keeps later xref
' positions aligned.
no_display:
        Next adm_subobj
        Exit Sub
set_subobj_err:
        Dim pstationname As String = "set_subobj"
        Dim errmsg As String = Err.Description
        Dim err_continue_info As String = ""
        admsing_err_msg(pstationname, errmsg, err_continue_info)
        Err.Description = errmsg

    End Sub
    '------------------------------------------------------------------

    '------------------------------------------------------------------
    Private Sub setup_view_display(ByRef disptype As String)
        'disptype is type of section to display for this type of adminobj
        On Error GoTo set_view_error
        ' Defaults to showing the column panel, so sumtab and any disptype not listed below keep
        ' it visible.
        Dim do_section_display As Boolean = True 'true to section all views (some views not defined)
        Dim grid_lines As Boolean = False
        Select Case disptype
            Case "view"
                If adm.SubObjects.Count > 0 Then
                    ' A view shows the panel only when the first subobject's showparm character
                    ' for this mode is exactly "y"; with no subobjects the default true is kept.
                    do_section_display = (Mid(CStr(adm.SubObjects.Item(1).showparm), modeindex, 1) = "y")
                End If
                grid_lines = do_section_display
                lblvcols.Text = "View Columns"
                view_display = True
                help_id = 601
            Case "cons"
                constraint_display = True
                ' Constraint and trigger column lists are shown only when defining a new object.
                do_section_display = (Mode = "new")
            Case "trig"
                trigger_display = True
                do_section_display = (Mode = "new")
                help_id = 604
            Case "sumtab"
                lblvcols.Text = "Summary Table Columns"
                grid_lines = True
                help_id = 601
            Case "sql"
                grid_lines = False
                do_section_display = False
                help_id = 604

        End Select
        ' These are form-level flags, so the label follows whatever value they hold at this point,
        ' not only this call's disptype.
        If constraint_display Or trigger_display Then
            lblvcols.Text = "Double-click to add column to text"
        End If


        'add view columns
        If do_section_display Then
            With xgcols
                ' The grid is moved into the left panel of sctext, aligned with the top of the
                ' editor ec and sized from picttext's height.
                .Parent = sctext.Panel1
                .Visible = True
                .Top = ec.Top
                .Left = 10
                .Height = picttext.Height - 10
                If constraint_display Or trigger_display Then
                    ' For constraints and triggers the grid is rebuilt as a single read-only
                    ' "Column" column, and the grid buttons are hidden because the user only picks
                    ' names from it.
                    ModGrid.grid_setup_xg(xgcols, True, True, "simple")
                    ModGrid.grid_setcols_xg(xgcols, "Column", CStr(3000), False, "", "", "", True, "", False, "")
                    With xgcols
                        .ReadOnly = True
                        .Columns(0).ReadOnly = True
                    End With

                    With xgcols_cmr
                        .AllowColumnResize = True
                        .AllowSort = False
                    End With
                    SetGridButtonsVisible(False)
                    If Mode <> "prop" Then
                        ' The double-click handler is attached only outside prop mode, where the
                        ' text can be edited.
                        AddHandler xgcols.MouseDoubleClick, AddressOf xgcols_Click
                    End If
                End If

            End With
        End If

        ' The text panel is always shown; the column panel collapses whenever the section display
        ' is off.
        sctext.Panel1Collapsed = Not do_section_display
        sctext.Panel2Collapsed = False

        ' The refresh-columns button shows only when grid_lines is set (a shown view or a summary
        ' table) and the mode allows editing: new, redef or alt.
        comcolref.Visible = (grid_lines And (Mode = "new" Or Mode = "redef" Or Mode = "alt"))
        lblvcols.Visible = do_section_display

        Exit Sub
set_view_error:
        Dim pstationname As String = "set_view"
        Dim errmsg As String = Err.Description
        Dim err_continue_info As String = ""
        admsing_err_msg(pstationname, errmsg, err_continue_info)
        Err.Description = errmsg
    End Sub
    '------------------------------------------------------------------


    '------------------------------------------------------------------
    Public Function setwidth(ByRef s As String, ByRef maxw As Integer, Optional ByVal minw As Short = 120) As Integer
        On Error Resume Next
        ' Estimates 7 pixels per character plus 10, then clamps it: "abc" gives 31 and is raised
        ' to minw 120, 40 characters give 290, and a maxw of 0 or less means there is no upper
        ' limit.
        Dim wid As Integer = (Len(s) * 7) + 10
        If wid < minw Then wid = minw
        If maxw > 0 Then
            If wid > maxw Then wid = maxw
        End If
        setwidth = wid
    End Function
    '-------------------------------------------------------------------

    Private Sub chk_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim chk As System.Windows.Forms.CheckBox = eventSender
        ' The Tag carries the parameter number as text, and the check state is stored as its
        ' numeric text, so Checked becomes "1".
        Dim param_no As Short = CShort(Val(chk.Tag))

        If Not adm.ParmOK(param_no) Then Exit Sub
        change_value(param_no, CStr(chk.CheckState))
        set_description(adm, chk.Tag)
    End Sub
    Private Sub control_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim ctlb As System.Windows.Forms.Control = eventSender
        ' Entering any tagged control shows the description of the parameter that control edits.
        set_description(adm, ctlb.Tag)
    End Sub

    Private Sub cmb_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo cmb_Change_Error

        Dim cmbStr As System.Windows.Forms.ComboBox = eventSender
        Dim param_no As Short = CShort(Val(cmbStr.Tag))
        ' SelectedIndex is kept as a string and later tested with CDbl; -1 means the text was
        ' typed rather than chosen from the list.
        Dim temp_val As String = cmbStr.SelectedIndex
        If Not adm.ParmOK(param_no) Then Exit Sub
        Dim param As admparm = DirectCast(adm.Parameters(param_no), admparm)

        Dim value As String = ""
        Dim sel As ListItemObj
        ' Typed text is stored as it is; otherwise extended combos store the selected
        ' ListItemObj's Data, combos backed by a data-value list store the pass value at
        ' SelectedIndex + 1 (list entry 0 maps to array entry 1), and all others store the
        ' displayed text.
        If CDbl(temp_val) < 0 Then
            value = cmbStr.Text
        Else
            If param.extended_combo_id > 0 Then
                If cmbStr.SelectedIndex < 0 Then
                    value = ""
                Else
                    sel = DirectCast(cmbStr.SelectedItem, ListItemObj)
                    value = CStr(sel.Data)
                End If

            ElseIf param.num_datavals > 0 Then
                value = param.dataval_array_passval(CShort(CDbl(temp_val) + 1))
            Else
                value = cmbStr.Text
            End If
        End If

        change_value(param_no, value)
        ' The combo is widened to fit its text plus 50; since setwidth returns at least 120, the
        ' combo is never narrower than 170.
        cmbStr.Width = setwidth(cmbStr.Text, maxtxtwidth) + 50


        'maxtxtwidth should have been setup in setxg
        If param_no = adm.Schema_Parmno Or param_no = adm.Name_Parmno Then resize_title()

        ' Setting SelectionStart to 0 and then to the text length leaves the caret after the last
        ' character.
        cmbStr.SelectionStart = 0 'point cursord
        cmbStr.SelectionStart = Len(cmbStr.Text)
        Exit Sub
cmb_Change_Error:
        Dim pstationname As String = "cmb_Change"
        Dim errmsg As String = Err.Description
        Dim err_continue_info As String = ""
        err_msg_simple(pstationname, errmsg, err_continue_info)
        Err.Description = errmsg
    End Sub

    Private Sub cmb_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim cmbStr As System.Windows.Forms.ComboBox = eventSender
        set_description(adm, cmbStr.Tag)
        ' A selection change runs through the same path as a text change, so both store the value
        ' in the same way.
        cmb_TextChanged(cmbStr, New System.EventArgs())
    End Sub

    Private Sub com_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles com.Click
        Dim ownername, objname, displayname, targettype As String
        ownername = "" : objname = "" : displayname = ""

        'retrieve selection from user - limit choice to same type as source 
        targettype = adm.CopyFrom

        'case - source type is tab, table or synonym, make sure target table is same owner and same db
        'case - source type is table func, make sure target is same db
        'else make sure target types are same.

        Dim same_owner As Boolean = False
        ' CopyFrom can end in flag characters: "*" for same owner, then "@" for same database.
        ' "T@*" yields "T" with both flags set, but "T*@" keeps the "*" because that check runs
        ' first.
        If Strings.Right(targettype, 1) = "*" Then
            targettype = Strings.Left(targettype, Len(targettype) - 1)
            same_owner = True
        End If

        Dim same_db As Boolean = False
        If Strings.Right(targettype, 1) = "@" Then
            targettype = Strings.Left(targettype, Len(targettype) - 1)
            same_db = True
        End If


        ' The picker is configured through module-level variables and form properties before the
        ' modal ShowDialog, and its result comes back in the dbanewtab_* variables.
        dbanewtab_tabonly = True : dbanewtab_schemaonly = False : dbanewtab_comfrom = "S"
        dbanewtab.db = db
        dbanewtab.dbg = dbg
        dbanewtab.title = "Select object"
        dbanewtab.set_table_list("")
        dbanewtab.showdblist = True
        dbanewtab.allow_diffdb = False
        dbanewtab.showcopy = False

        dbanewtab_type = targettype
        dbanewtab.ShowDialog()
        ' An empty tabname means nothing was selected, so adm is left unchanged.
        If Len(dbanewtab_tabname) = 0 Then Exit Sub

        Dim tabname As String = ""
        Dim aschema_id As String = ""
        ' For a "DB" source the raw selection is used as the name; otherwise split_tabname
        ' separates it into name and schema parts.
        If adm.CopyFrom = "DB" Then
            tabname = dbanewtab_tabname
            aschema_id = ""
        Else
            split_tabname(db, dbanewtab_tabname, tabname, aschema_id, False, "", "")
        End If

        ' Both flags replace the split values with ids from the picker; same_db is applied last,
        ' so when both flags are set its name wins and the schema is cleared.
        If same_owner Then
            tabname = dbanewtab_schema_id : aschema_id = dbanewtab_tabname_id
        End If
        If same_db Then
            tabname = dbanewtab_tabname_id : aschema_id = ""
        End If

        ' The chosen source goes into parameters 1 and 2 of adm before the window is repopulated
        ' from it.
        adm(1) = tabname
        adm(2) = aschema_id

        ' In new mode the owner and name the user entered are saved first, because repopulating
        ' from the source would replace them; they are restored afterwards.
        If Mode = "new" Then
            With adm
                If .ParmOK(adm.Schema_Parmno) Then ownername = DirectCast((adm.Parameters(adm.Schema_Parmno)), admparm).Value
                If .ParmOK(adm.Name_Parmno) Then displayname = DirectCast((adm.Parameters(adm.Name_Parmno)), admparm).Value
            End With
        End If

        ' settingup stays true only across the repopulation and the optional reformat.
        settingup = True
        populate_window_data((Mode = "new"), True, "")

        ' Only for aqt_type "O" with CopyFrom "B" is the copied text reformatted with the
        ' "oraproc2" format.
        If db.aqt_type = "O" And adm.CopyFrom = "B" Then
            objname = DirectCast(ec.Text, String)
            objname = adm_format_value_obj(db, objname, "oraproc2", Nothing)
            ec.Text = objname
        End If

        settingup = False

        If Mode = "new" Then
            If adm.Schema_Parmno > 0 Then change_value(adm.Schema_Parmno, ownername)
            If adm.Name_Parmno > 0 Then change_value(adm.Name_Parmno, displayname)
        End If
        admsing_Resize(Me, New System.EventArgs()) 'must resize textbox (add ext-dropdown)
    End Sub

    Private Sub comcolref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcolref.Click
        On Error GoTo view_cols_err
        ' A refresh needs both an existing column in the grid and non-blank view text.
        If xgcols.Columns.Count = 0 Then Exit Sub
        Dim sql As String = Trim(ec.Text)
        If Len(sql) = 0 Then

            MsgBox("Your View Text is blank")
            Exit Sub
        End If
        'get column info
        Module1.errmsg = ""
        Dim tabinfo_index As Short
        Dim col_str_inc, col_str_ordered, col_str_exlc As String
        col_str_inc = "" : col_str_ordered = "" : col_str_exlc = ""

        ' The view text is wrapped in parentheses and described as a derived table. Module1.errmsg
        ' was cleared beforehand, so any text in it means the SQL failed. The rows are cleared
        ' before that check, so invalid SQL leaves the grid empty.
        tabinfo_index = get_colinfo(db, "(" & sql & ")", "", "", col_str_inc, col_str_ordered, col_str_exlc, statm, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
        xgcols.DataRows.Clear()
        statm.Text = Module1.errmsg
        If Module1.errmsg <> "" Then
            MsgBox("Your View SQL is invalid" & vbNewLine & Module1.errmsg)
            Exit Sub
        End If
        Dim col As column_type
        Dim grrow As Xceed.Grid.DataRow
        ' Each column of the described result adds one row with its name in cell 0, and EndEdit
        ' commits the row.
        For Each col In tabinfo(tabinfo_index).cols
            grrow = xgcols.DataRows.AddNew
            grrow.Cells(0).Value = col.Name
            grrow.EndEdit()
        Next col
        Dim xg As Xceed.Grid.GridControl = xgcols
        ' Column widths are then fitted to the content, capped by this database's opt.maxwidthSys
        ' setting.
        GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
        xgcols = xg
        Exit Sub

view_cols_err:
        Dim pstationname As String = "admsing.ref.click"
        Dim errmsg As String = Err.Description
        Dim err_continue_info As String = ""
        err_msg_simple(pstationname, errmsg, err_continue_info)
        Err.Description = errmsg
    End Sub
    Private Sub comdelcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelcol.Click
        'can be called by grid (from menu) or ToolItemClick (from toolbar)
        Try
            ' Acts on whichever grid getcurrentxg reports as current; it does nothing when none is
            ' active, and any error is shown rather than raised.
            Dim xg As Xceed.Grid.GridControl = getcurrentxg()
            If xg Is Nothing Then Exit Sub
            Dim row As Xceed.Grid.DataRow = xg.CurrentRow
            delete_col(xg, row)
        Catch ex As Exception
            err_msg_simple("admsing > comdelcol_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        Me.Close()
    End Sub

#End Region
End Class
