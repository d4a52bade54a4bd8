' Keeps an admin object's parameter values and this form's controls in step, and manages the
' column, index and foreign-key grids used to edit its sub-objects. Edits flow through
' change_value, which updates the admparm, marks changes, refreshes the full name and caption, and
' in "alt" mode colours the control yellow or back to white via set_colour. populate_grid pushes
' stored values into controls, with settingup meant to suppress change tracking during loads. The
' grids are chosen by getxg or getcurrentxg, validated on save by check_grid_ok, and refilled from
' table metadata by load_column_list and load_fk_collist. The menu helpers mirror every visibility
' or enabled change onto the matching context menu item.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Collections

Partial Friend Class admsing

    Inherits System.Windows.Forms.Form

    Dim db As AQTDatabase

    ''' <summary>
    ''' Form mode string; "alt" turns on change colouring in change_value and "prop" hides the
    ''' editing menus in setup_menu_items.
    ''' </summary>
    Dim Mode As String

    Dim mode_readonly As Boolean
    ''' <summary>
    ''' While True, change_value stores values without flagging them as changed or colouring them,
    ''' so loading does not look like user edits.
    ''' </summary>
    Public settingup As Boolean
    Dim parentname As String
    Dim fk_tabname As String

    Dim hased As Boolean

    ''' <summary>
    ''' One-based character position into each parameter's showparm string; an "n" there hides that
    ''' parameter in populate_grid.
    ''' </summary>
    Dim modeindex As Short
    ''' <summary>
    ''' Slot in tabinfo returned by get_colinfo; 0 means the lookup found nothing.
    ''' </summary>
    Dim slotno As Short
    Dim somethingchanged As Boolean

    Dim fkname As String  ' This is used to load up the fk col name list
    Dim adm As admobj            'admin object being worked on 
    Dim col_dropdown As Xceed.Editors.WinComboBox
    Dim col_dropdown_grid As GridControl

    ''' <summary>
    ''' parmno is the parameter's position in adm.Parameters; numbers that fail ParmOK are ignored.
    ''' </summary>
    Public Sub change_value(ByRef parmno As Short, ByRef v As String)
        '================================================================
        '  Sets the value of an ADMINDB parameter after being changed
        '================================================================

        On Error GoTo L3

        Dim s As String
        Dim f As Boolean


        If Not (adm.ParmOK(parmno)) Then Exit Sub
        Dim x As admparm
        x = CType(adm.Parameters(parmno), admparm)

        ' Only a real difference marks the parameter and the form as changed, so re-entering the
        ' same value leaves both flags untouched.
        If Not settingup Then
            If x.Value <> v Then
                x.changed = True
                somethingchanged = True
            End If
        End If

        x.Value = v

        f = False

        ' Editing the schema or the name parameter rebuilds the object's full name, so the title
        ' and caption follow the new table name.
        If parmno = adm.Schema_Parmno Then
            adm.Schema = x.Value
            f = True
        End If
        If parmno = adm.Name_Parmno Then
            adm.Tname = x.Value
            f = True
        End If
        If f Then
            adm.fullname = get_tabname(db, adm.Schema, adm.Tname, True, "", False, True, "")
            resize_title()

        End If
        ' Parameters flagged in_caption also refresh the caption even when the name did not
        ' change.
        If f Or x.in_caption Then
            Me.Text = adm_set_caption_obj(db, adm, Mode)
        End If

        ' Special type "e" parameters control which other items are enabled, so the enabled state
        ' is recomputed after each change.
        If x.Special_Type = "e" Then
            Call set_items_enabled()
        End If

        Dim cc As String

        If Mode = "alt" And Not settingup Then
            ' Check-box originals may be stored as "", "N" or "Y"; they are normalised to "0"/"1"
            ' so they compare with the check box value. Example: original "Y" and new value "1"
            ' compare equal, so the control returns to white and changed is cleared.
            If x.ParmType = "c" Then
                cc = x.Original_Value
                Select Case cc
                    Case ""
                        x.Original_Value = "0"
                    Case "N"
                        x.Original_Value = "0"
                    Case "Y"
                        x.Original_Value = "1"
                End Select
            End If
            If x.Value = x.Original_Value Then  'Reset to white if changed back
                Dim mycolour As Color = Color.White
                set_colour(x, mycolour)
                x.changed = False
            Else
                Dim mycolour As Color = Color.Yellow
                set_colour(x, mycolour)
            End If
        End If

        Exit Sub

L3:

        ' Every handler in this file works the same way: the error text is passed to
        ' admsing_err_msg and then written back into Err.Description, so any change that routine
        ' makes to the text stays visible.
        Dim er As ErrObject = Err
        Dim etitle = "chg_val"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Toggles a grid row's deleted state, using dr.Tag as its status: "new" and "error" rows are
    ''' removed outright, "deleted" rows are restored, and any other row is marked deleted. The
    ''' button caption switches between "Del Row" and "UnDel" to match.
    ''' </summary>
    Private Sub delete_col(ByRef xg As GridControl, ByRef dr As DataRow)

        On Error GoTo L0

        Dim t As String
        Dim stln As String
        Dim f As Font
        Dim frr As Font
        stln = ""
        If dr Is Nothing Then Exit Sub
        t = dr.Tag
        Dim adm As admobj
        ' The grid's Tag carries the admin object it edits; without it the row is left alone.
        adm = xg.Tag
        If adm Is Nothing Then Exit Sub
        If t = Nothing Then t = "new"   ' This should not be necessary, but I lost the tag somehow


        If t = "new" Or t = "error" Then   ' If it is new or error, just remove it completely
            dr.Remove()
        Else
            If t = "deleted" Then
                dr.Tag = "existing"
                stln = "Del Row"
                dr.BackColor = Color.White
                ' For some reason, setting the backcolour also sets the font, so need to reset that
                ' to normal, turn it back to normal
                f = dr.Font
                frr = New Font(f, FontStyle.Regular)
                dr.Font = frr
                ' Restores the row's read-only settings for the current mode before per-cell
                ' colours are reapplied.
                sysadmin.adm_set_readonly_onerow_xg(db, Mode, dr, adm)


                ' Cells tagged "alt" hold edited values, so they stay yellow and mark the whole
                ' row "alt"; other cells drop back to the default colour.
                For Each cl As Xceed.Grid.Cell In dr.Cells
                    If cl.Tag = "alt" Then
                        dr.Tag = "alt"
                        cl.BackColor = Color.Yellow
                    Else
                        cl.ResetBackColor()
                    End If
                Next

            Else
                dr.Tag = "deleted"
                stln = "UnDel"
                f = dr.Font
                frr = New Font(f, FontStyle.Strikeout)

                dr.BackColor = Color.Yellow ' This will highlight the line
                dr.Font = frr
                ' For some reason, setting the backcolour also sets the font, so need to reset that
                ' to strikethrough, turn it back to normal
                For Each cl As Xceed.Grid.Cell In dr.Cells
                    ' Each cell is tagged "alt" as well as coloured, so the highlight is reapplied
                    ' by the loop above when the row is restored.
                    cl.Tag = "alt"
                    cl.BackColor = Color.Yellow
                Next

            End If
        End If

        If stln <> "" Then comdelcol.Text = stln


        ' With no rows left there is nothing to delete, so the button is disabled.
        comdelcol.Enabled = xg.DataRows.Count > 0

        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "delcol"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Index 0 gives xg0 and 1 gives xg1; every other index, including 3, gives xg2.
    ''' </summary>
    Private Function getxg(ByVal index As Integer) As GridControl
        ' 0 - Columns
        ' 1 - keys (index) underlying
        ' 2 - fk columns
        ' 3 - pk columns
        Select Case index
            Case 0
                getxg = xg0
            Case 1
                getxg = xg1
            Case Else
                getxg = xg2
        End Select
    End Function

    ''' <summary>
    ''' When the tab strip ss is hidden, xg0 is returned whatever tab was selected last.
    ''' </summary>
    Private Function getcurrentxg() As GridControl
        ' Returns the current grid component.  Note that for an index grid, the one returned is the one for the underlying
        ' fields, not the key columns

        Dim xg As GridControl
        xg = xg0
        If ss.Visible Then
            Select Case ss.SelectedIndex
                Case 1
                    xg = xg1
                Case 2
                    xg = xg2
            End Select
        End If

        getcurrentxg = xg
    End Function

    Sub form_resize_old()


    End Sub

    Public Sub set_colour(ByRef admp As admparm, ByRef colour As Color)
        '================================================================
        'Set background colour for a control according to parameter
        'admparm
        '================================================================

        On Error GoTo L3

        Dim c As Control
        If admp Is Nothing Then Exit Sub
        c = admp.control
        If c Is Nothing Then Exit Sub

        ' Check boxes show LightGray instead of White for the unchanged state, and "ed" parameters
        ' are never recoloured.
        Select Case admp.ParmType
            Case "c"
                If colour = Color.White Then
                    c.BackColor = Color.LightGray
                Else
                    c.BackColor = colour
                End If
            Case "ed"
                Exit Sub

            Case Else
                c.BackColor = colour

        End Select
        Exit Sub


L3:

        Dim er As ErrObject = Err
        Dim etitle = "set_col"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Only clears the yellow change highlight; controls in any other colour keep it.
    ''' </summary>
    Public Sub reset_colour(ByRef admp As admparm)
        '================================================================
        'Set background colour for a control according to parameter
        'admparm
        '================================================================

        On Error GoTo L0

        Dim c As Control
        If admp Is Nothing Then Exit Sub
        c = admp.control
        If c Is Nothing Then Exit Sub


        If c.BackColor = Color.Yellow Then c.BackColor = Color.White

        Exit Sub


L0:

        Dim er As ErrObject = Err
        Dim etitle = "reset_col"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Returns "" when every mandatory grid holds data, or the first message found. Sub-objects are
    ''' paired with sections by their one-based position, and any sub-object beyond the section
    ''' count is skipped.
    ''' </summary>
    Public Function check_grid_ok() As String
        '================================================================
        'Carry out checking when saving that all the compulsory fields that
        'require more than one record are set up
        '================================================================

        On Error GoTo L0
        Dim i As Short
        Dim adms As admsubobj
        Dim xg As GridControl
        Dim sot As Object
        check_grid_ok = ""
        i = 0
        For Each adms In adm.SubObjects
            i = i + 1
            If i <= adm.sections.Count Then

                sot = adm.sections(i).style
                If sot = "grid" Then
                    ' Section i uses grid i-1, so the first section maps to xg0.
                    xg = getxg(i - 1)
                    check_grid_ok = check_grid_one(xg, adms)

                ElseIf sot = "index" OrElse sot = "fk" OrElse sot = "pk" OrElse sot = "unique" Then
                    xg = xgindcol
                    check_grid_ok = check_grid_one(xg, adms)
                    xgindcol = xg
                    ' xgindfk is visible only when referenced PK columns are shown; then the two
                    ' grids must have equal row counts. Example: three key columns against two PK
                    ' columns produce the mismatch message.
                    If xgindfk.Visible Then  ' PK only
                        If check_grid_ok = "" Then  ' If no error
                            If xgindcol.DataRows.Count <> xgindfk.DataRows.Count Then
                                check_grid_ok = "You must have the same number of Key columns and PK columns"
                            End If
                        End If
                    End If

                End If
                If check_grid_ok <> "" Then Exit For
            End If
        Next

        Exit Function
L0:

        Dim er As ErrObject = Err
        Dim etitle = "chk_grid_ok"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Function

    ''' <summary>
    ''' A grid fails only if it is visible, its sub-object is mandatory, it has no rows and the
    ''' sub-object is set, so a hidden grid always passes.
    ''' </summary>
    Function check_grid_one(ByRef xg As GridControl, ByRef adms As admsubobj) As String
        '================================================================
        ' Check a grid to ensure that values have been entered
        '================================================================

        Dim s As String
        Dim adm1 As admobj
        s = ""

        adm1 = adms.subobj

        If xg.Visible And adms.mand Then
            If xg.DataRows.Count = 0 And adm1 IsNot Nothing Then
                s = "You need to enter some data for " & adm1.Caption
            End If
        End If

        check_grid_one = s

    End Function

    ''' <summary>
    ''' Copies PK column names from xgindfk row by row into column 1 of the matching xgindcol row; p
    ''' starts at 0 and pairs rows by position. Extra key rows get "". Example: with three key rows
    ''' and two PK rows, row 3 is blanked.
    ''' </summary>
    Sub fk_redo_grid()
        '================================================================
        '  This repopulates the FK names in the other GRID if it
        ' has changed in the index grid
        '================================================================

        Dim p As Integer

        On Error GoTo L0


        For Each dr As DataRow In xgindcol.DataRows
            If p >= xgindfk.DataRows.Count Then
                dr.Cells(1).Value = ""
            Else
                dr.Cells(1).Value = CType(xgindfk.DataRows(p), CellRow).Cells(0).Value
            End If
            p = p + 1
        Next


        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "fk_redo"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub


    Public Sub load_column_list(ByRef fullname As String, ByRef Schema As String, ByRef Tname As String)
        '================================================================
        'When the table changes, need to reload the column arrays (reset slotno)
        'and also the grid containing the column names
        '================================================================

        On Error GoTo L0

        'Need to reload all the columns
        Dim tinfo As column_type

        Dim dr As DataRow


        ' Called before the grid's columns exist, there is nothing to fill yet.
        If xgcols.Columns.Count = 0 Then Exit Sub  ' Not defined yet
        ' Loads or refreshes the table's column metadata and returns its tabinfo slot, which the
        ' loop below reads.
        slotno = get_colinfo(db, fullname, Schema, Tname, "", "", "", statm, comabort, True, False, False, "", Nothing, False, "T", True, "", False)
        If slotno = 0 Then Exit Sub   ' Else fails if slotno does not exist
        xgcols.DataRows.Clear()
        For Each tinfo In tabinfo(slotno).cols
            dr = xgcols.DataRows.AddNew()
            dr.Cells(0).Value = tinfo.Name
            dr.EndEdit()
            dr = Nothing
        Next

        ' Column widths are recalculated after refilling, capped by the system maximum width
        ' option.
        ModGrid.GridSetColWidth(xgcols, opt.maxwidthSys(db), False, -1, False, Nothing)

        ' The column-name drop-down is refilled only if it has been created.
        If Not col_dropdown Is Nothing Then
            load_colname_dropdown(fullname, col_dropdown_grid, col_dropdown)
        End If

        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "load_collist"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Tname may include a schema; it is split before looking up the primary key of the referenced
    ''' table.
    ''' </summary>
    Public Sub load_fk_collist(ByRef Tname As String)
        '================================================================
        'When the table changes, need to reload the column arrays (reset slotno)
        'and also the grid containing the column names
        '================================================================

        On Error GoTo L0
        Dim Schema As String
        Dim sname As String
        sname = ""
        Schema = ""
        Dim r As Short
        Dim dr As DataRow

        fkname = Tname
        split_tabname(db, Tname, Schema, sname, False, "", "")
        ' Slot 3 of the index arrays is used for the referenced primary key; indnum(3) gives the
        ' column count and indname(3, r) the one-based names read below.
        get_primary_key(db, 3, Schema, sname, "", statm, comabort, False, "", Nothing)

        xgindfk.DataRows.Clear()

        If indnum(3) > 0 Then

            Dim num As Short
            num = indnum(3)
            r = 1
            While r <= num

                dr = xgindfk.DataRows.AddNew()
                dr.Cells(0).Value = indname(3, r)
                dr.EndEdit()
                dr = Nothing
                r = r + 1
            End While
            ModGrid.GridSetColWidth(xgindfk, opt.maxwidthSys.value, False, -1, False, Nothing)
        Else
            ' The grid stays empty here, and fk_redo_grid then blanks every PK column cell in the
            ' key grid.
            MsgBox("Cannot find Primary Key for " & Tname & ". Click on Specify Key to select the key columns.")

        End If
        ' Realigns the key grid with the refreshed PK list in both branches.
        fk_redo_grid()
        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "load_fk_col"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    Private Sub load_linked_column_list()
        '================================================================
        'When the columns links are modified, need to reload the column
        'details for those columns that are entered (used when editing indices
        'or foreign keys
        '================================================================
        On Error GoTo L0


        ' Rebuilds the column grid from the adm_link_cols text, using Chr(1) and Chr(2) as
        ' separators.
        grid_import(xgcols, Nothing, adm_link_cols, Chr(1), Chr(2), False)


        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "load_linked"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    ''' <summary>
    ''' Parameter positions are counted from 1 in the same order as Schema_Parmno and Name_Parmno,
    ''' so i must rise for skipped parameters too, which is why it is incremented first.
    ''' </summary>
    Public Sub populate_grid(ByRef ad As admobj, ByRef Mode As String, Optional ByRef do_not_change_name As Boolean = False)
        '================================================================
        ' Loops through the parameter grid and populates with
        ' values of an admin object
        '================================================================

        On Error GoTo L0

        Dim s As String
        Dim i As Short
        Dim p As admparm
        Dim cb As ComboBox

        parentname = ""
        i = 0
        For Each p In ad.Parameters
            i = i + 1
            If p.control Is Nothing Then Continue For  ' Skip if hidden

            s = p.Value
            ' Stored values hold escaped control characters, which are turned back into real text
            ' before display.
            s = adm_unreplace_ctl_chars(s)


            If Mid(p.showparm, modeindex, 1) = "n" Then Continue For

            If i = ad.Schema_Parmno Then
                ' With do_not_change_name set, the schema and name parameters are skipped
                ' entirely, so their controls keep what the user typed.
                If do_not_change_name Then Continue For
                ad.Schema = s
            End If
            If i = ad.Name_Parmno Then
                If do_not_change_name Then Continue For
                ad.Tname = s
            End If
            If p.Special_Type = "p" Then
                parentname = s
            End If
            If p.Special_Type = "f" Then
                fk_tabname = s
            End If
            ' List parameters get their combo items loaded once, only when the combo is empty and
            ' the form is editable.
            If strLeft(p.ParmType, 1) = "l" And Not mode_readonly Then
                cb = p.control
                If cb.Items.Count = 0 Then
                    admin_load_combo_obj(db, cb, p.DataVals, comabort, statm, ad, p, p.parmname)
                End If
            End If

            set_grid_value(p, s)

        Next
        ' The full name and title are refreshed once after all values are placed, rather than per
        ' parameter.
        ad.fullname = get_tabname(db, ad.Schema, ad.Tname, True, "", False, True, "")
        resize_title()
        comabort.Enabled = False

        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "pop_grid"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage

    End Sub

    ''' <summary>
    ''' s holds the parameter number as text and is parsed with Val; non-numeric text gives 0.
    ''' </summary>
    Public Sub set_description(ByRef in_adm As admobj, ByRef s As String)

        Dim p As Short
        p = Val(s)
        If in_adm Is Nothing Then Return
        ' second parameter has address number - get it and find the parameter to set the description
        If Not (adm.ParmOK(p)) Then Exit Sub
        Dim x As admparm

        x = CType(in_adm.Parameters(p), admparm)

        Me.statm.Text = x.Desc
        ' Schema drop-downs get a fixed hint in place of the stored description.
        If x.Special_Type = "s" And x.ParmType = "l" Then Me.statm.Text = "Select a schema from the drop-down box, or enter a new one"

    End Sub


    ''' <summary>
    ''' Pushes the editor's text into its parameter only when the editor exists and reports a
    ''' modification; ec.Tag carries the parameter number.
    ''' </summary>
    Public Sub set_ed_value()
        On Error GoTo L0
        Dim t As Short
        Dim s As String

        If hased Then

            If ec.IsModified Then
                t = Val(ec.Tag)
                s = ec.Text
                change_value(t, s)


            End If
        End If
        Exit Sub
L0:

        Dim er As ErrObject = Err
        Dim etitle = "set_edval"
        Dim emessage As String = er.Description
        Dim eline As String = ""
        admsing_err_msg(etitle, emessage, eline)
        er.Description = emessage


    End Sub

    Private Sub setup_menu_items()

        Dim b As Boolean
        ' Every editing command is shown unless the form is in "prop" mode.
        b = Mode <> "prop"

        men_setvis(menopen, b)
        men_setvis(mencut, b)
        men_setvis(menpaste, b)
        men_setvis(_menedfind_2, b)
        men_setvis(meneditor, b)
        men_setvis(menundo, b)
        men_setvis(menredo, b)
        men_setvis(menclear, b)
        men_setvis(_mencomm_0, b)  ' Comment current selection
        men_setvis(_mencomm_1, b)
        men_setvis(mencommb, b)    '   Make this visible
        men_setvis(menuncommb, b)
        men_setvis(menformat, b)
        men_setvis(menunformat, b)
        men_setvis(mencaset, b)
        mensep_setvis(x1, b)
        mensep_setvis(x2, b)
        mensep_setvis(sep3, b)
        mensep_setvis(sep4, b)
        mensep_setvis(sep5, b)
        mensep_setvis(xx, b)
        ' Errors are ignored from here on, so toolbar buttons that may not exist do not stop the
        ' remaining settings.
        On Error Resume Next
        butt_setvis(tsed, "open", b)
        butt_setvis(tsed, "cut", b)
        butt_setvis(tsed, "paste", b)
        butt_setvis(tsed, "replace", b)
        butt_setvis(tsed, "editfile", b)
        butt_setvis(tsed, "undo", b)
        butt_setvis(tsed, "redo", b)
        butt_setvis(tsed, "cancel", b)
        butt_setvis(tsed, "comment", b)
        butt_setvis(tsed, "uncomment", b)
        butt_setvis(tsed, "commb", b)
        butt_setvis(tsed, "uncommb", b)
        butt_setvis(tsed, "format", b)
        butt_setvis(tsed, "unformat", b)
        ' Abort and find-next always start disabled whatever the mode.
        butt_setenabled(tsed, "abort", False)
        men_setenab(_menedfind_1, False)
        butt_setenabled(tsed, "findnext", False)


    End Sub
    ''' <summary>
    ''' The context menu item is found by the menu item's name, so both menus must use the same
    ''' Name.
    ''' </summary>
    Public Sub men_setvis(ByVal mn As ToolStripMenuItem, ByVal vis As Boolean)
        mn.Visible = vis
        cm_setvis(Me.cmed, mn.Name, vis)
    End Sub
    Public Sub men_setenab(ByVal mn As ToolStripMenuItem, ByVal enab As Boolean)
        mn.Enabled = enab
        cm_setenab(Me.cmed, mn.Name, enab)
    End Sub
    Public Sub men_setchecked(ByVal mn As ToolStripMenuItem, ByVal chked As Boolean)
        mn.Checked = chked
        cm_setchecked(Me.cmed, mn.Name, chked)
    End Sub
    ''' <summary>
    ''' Same mirroring for separators, so the context menu keeps the same grouping as the main menu.
    ''' </summary>
    Public Sub mensep_setvis(ByVal mn As ToolStripSeparator, ByVal b As Boolean)
        mn.Visible = b

        cm_setvis(Me.cmed, mn.Name, b)
    End Sub

End Class
