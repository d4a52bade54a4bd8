' Builds, fills and tracks the edit controls for an admin object (admobj) on this form.
' adm_setup_section creates a label and a check box, combo box, text box (with an optional "..."
' button) or a supplied edit control for each displayed parameter, stores the control in the
' parameter and the parameter in the control's Tag. populate_data then writes each parameter value
' into its control through set_grid_value, with loading_data raised so the change handlers ignore
' those writes. The event handlers read the parameter back from Tag and pass the new value to
' change_value, which flags changes, keeps schema, name and caption in step and colours altered
' values in "alt" mode. resize_title lays out the title row, and setwidth supplies control widths
' throughout.
Partial Friend Class admtab
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Shows each parameter's Desc on its control, set in adm_setup_section.
	''' </summary>
	Public ToolTip1 As ToolTip
	
	''' <summary>
	''' Upper width limit passed to setwidth for text and combo boxes; zero or less means no limit.
	''' </summary>
	Dim maxtxtwidth As Integer
	
	''' <summary>
	''' While True, change_value still stores values but neither flags them as changed nor recolours
	''' them.
	''' </summary>
	Public settingup As Boolean
	
	''' <summary>
	''' Holds the last editable text box created for a parameter whose Special_Type is "n".
	''' </summary>
	Dim name_textbox As TextBox
	''' <summary>
	''' Source object for populate_relobjects_copyfrom; while Nothing, that method does nothing.
	''' </summary>
	Dim copy_adm As admobj
	
	''' <summary>
	''' One flag per tab page; setup_sections writes up to index TabPages.Count - 1, so the array
	''' must be at least that long first.
	''' </summary>
	Dim tabvisible() As Boolean
	''' <summary>
	''' True while populate_data writes values into controls, so change_value returns at once and
	''' those writes are not taken as user edits.
	''' </summary>
	Dim loading_data As Boolean

    ''' <summary>
    ''' Only the four named grids get a row template with numbered row selectors; xgcol_0 also gets
    ''' edit and value-change handlers on that template. Other grids are left as they are.
    ''' </summary>
    Private Sub GridNumbers(ByRef xg As Xceed.Grid.GridControl)
        If xg.Name = "xgcol_0" Or xg.Name = "xgdet0" Or xg.Name = "xgdet1" Or xg.Name = "xgdet2" Then
            Dim drt As Xceed.Grid.DataRow
            drt = New Xceed.Grid.DataRow(New NumberedRowSelector)
            xg.DataRowTemplate = drt
            If xg.Name = "xgcol_0" Then
                AddHandler drt.EndingEdit, AddressOf xgcol_EndingEdit
                AddHandler drt.CellValueChanged, AddressOf drt0_CellValueChanged
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only xgcol_0 shows InsertionRow1; any other grid is ignored.
    ''' </summary>
    Private Sub add_insertion_row(ByVal xg As Xceed.Grid.GridControl)
        If xg.Name = "xgcol_0" Then
            InsertionRow1.Visible = True
        End If
    End Sub
	
    ''' <summary>
    ''' Keeps the value a cell had when it was first edited: Tag is filled only while empty, so
    ''' later edits keep the first value.
    ''' </summary>
    Private Sub cell_edit_start(ByVal sender As Object, ByVal e As Xceed.Grid.EnteringEditEventArgs)
        Dim Can As Xceed.Grid.Cell
        Can = CType(sender, Xceed.Grid.Cell)

        If Can.Tag Is Nothing Then
            Can.Tag = Can.Value

        End If

    End Sub
    ''' <summary>
    ''' Only senders that are grid cells are passed on to xgcol_cell_changed; anything else is
    ''' ignored.
    ''' </summary>
    Private Sub cell_value_changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim can As Xceed.Grid.Cell
        If TypeOf sender Is Xceed.Grid.Cell Then
            can = sender
            xgcol_cell_changed(can)
        End If


    End Sub
    ''' <summary>
    ''' Turns a yellow control back to white and leaves any other colour alone; a missing parameter
    ''' or control ends the call early.
    ''' </summary>
    Private Sub reset_colour(ByRef admp As admparm)
        'if this is already on the GUI
        'reset its colour properly
        On Error GoTo Err_

        If admp Is Nothing Then Exit Sub
        If admp.control Is Nothing Then Exit Sub
        With admp.control
            If .BackColor = System.Drawing.Color.Yellow Then
                .BackColor = Drawing.Color.White
            End If
        End With


        Exit Sub
Err_:
        Dim msg As String
        msg = ADM_TAB & "reset_colour"
        err_msg_simple(msg, Err.Description)
    End Sub

    Public Sub reset_relobjlist_loaded()
        'for a form load/refresh do not reload the lists for
        'related objects, because they have already just been read in from the db
        Dim i As Integer
        ' Covers the seven lists 0 to 6 from get_xglist; a list with no columns yet is skipped.
        For i = 0 To 6
            With get_xglist(i)
                If .Columns.Count > 0 Then
                    .Columns(0).Tag = False
                End If
            End With
        Next i
    End Sub
	
	''' <summary>
	''' Walks the parameters in order with p as the 1-based position, compares it with Schema_Parmno
	''' and Name_Parmno, and skips both when do_not_change_name is set so their controls keep their
	''' current text. List parameters outside "prop" mode get their combo items loaded from the
	''' database only while the combo is still empty, then each value is shown through
	''' set_grid_value.
	''' </summary>
	Private Sub populate_data(ByRef admpop As admobj, ByRef Mode As String, ByRef modeindex As Short, Optional ByRef do_not_change_name As Boolean = False)
        'use the admobj given to display in the GUI
        On Error GoTo Err_
        Dim blnProp As Boolean
        Dim p As Short
        Dim val_ As String

        'property box is always populated with the current settings for the object
        blnProp = Mode = "prop"
        tsstatmsg.Text = "Retrieving data"
        ' Raised for the whole loop and lowered again on both the normal and the error exit, so
        ' user edits are not ignored afterwards.
        Me.loading_data = True
        p = 0


        Dim ap As admparm
        Dim ctl As Control
        Dim cmb As System.Windows.Forms.ComboBox
        For Each ap In admpop.Parameters
            ' E.g. the third parameter gives p = 3, which is what Schema_Parmno and Name_Parmno
            ' are compared with.
            p = p + 1
            ctl = ap.control

            val_ = ap.Value
            If p = admpop.Schema_Parmno Or p = admpop.Name_Parmno Then
                If do_not_change_name Then GoTo L1210
            End If
            ' "l" and "lx" both match. adm_setup_section changes a read-only list parameter's
            ' ParmType to "t", so this branch reaches list parameters that were given a ComboBox
            ' there.
            If ModString.strLeft(ap.ParmType, 1) = "l" And Not blnProp And ctl IsNot Nothing Then
                cmb = CType(ctl, ComboBox)

                ' Items are loaded only once; later calls reuse the filled list.
                If cmb.Items.Count = 0 Then
                    sysadmin.admin_load_combo_obj(db, cmb, ap.DataVals, _
                        comabort, tsstatmsg, admpop, ap, ap.parmname)
                End If
            End If
            Call set_grid_value(ap, val_, modeindex, admpop)
L1210:
        Next ap
        ' Schema or name text may have changed width, so the title row is laid out again.
        Me.resize_title()
        Me.loading_data = False
        tsstatmsg.Text = ""
        Exit Sub

Err_:
        Dim msg As String
        msg = ADM_TAB & "pop_data"
        err_msg_simple(msg, Err.Description, Mode)
        tsstatmsg.Text = "pop_data " & Err.Description
        ' Cleared here as well, or every later change would be ignored by change_value.
        Me.loading_data = False
        Exit Sub
        Resume Next

    End Sub
	
	''' <summary>
	''' Writes one value into the parameter's control. Nothing is written when the showparm
	''' character at modeindex is "n". Check boxes are ticked for "y" in any case or "1", and
	''' unticked for everything else, including "". Combo and text boxes are resized with setwidth,
	''' at least 120 and at most maxtxtwidth.
	''' </summary>
	Private Sub set_grid_value(ByRef admp As admparm, ByRef dataval As String, ByRef modeindex As Short, ByRef adm As admobj)
        'display the dataval on the grid
        On Error GoTo Err_
        Dim txt As TextBox
        Dim cmb As System.Windows.Forms.ComboBox
        Dim chk As CheckBox
        Dim ed As Syncfusion.Windows.Forms.Edit.EditControl
        If admp Is Nothing Then Exit Sub
        If admp.control Is Nothing Then Exit Sub
        With admp.control
            ' Mid is 1-based; when showparm is shorter than modeindex it yields "", so the value
            ' is shown.
            If Mid(admp.showparm, modeindex, 1) = "n" Then
                'not shown
            Else
                Select Case admp.ParmType
                    Case "c"
                        'check box
                        chk = CType(admp.control, CheckBox)
                        ' E.g. "Y" and "1" tick the box, while "0", "N" and "" untick it.
                        If StrComp((dataval), "y", CompareMethod.Text) = 0 Then
                            chk.CheckState = CheckState.Checked
                        Else
                            If dataval = "1" Then
                                chk.CheckState = CheckState.Checked
                            Else
                                chk.CheckState = CheckState.Unchecked
                            End If
                        End If
                        '--------------
                    Case "l", "lx"
                        cmb = CType(admp.control, ComboBox)
                        cmb.Text = dataval
                        ' E.g. 30 characters give 30 * 7 + 10 = 220, limited to maxtxtwidth when
                        ' that is above zero.
                        cmb.Width = Me.setwidth(cmb.Text, Me.maxtxtwidth, 120)
                    Case "ed"
                        'control is a syncfusion:edit
                        ed = CType(admp.control, Syncfusion.Windows.Forms.Edit.EditControl)
                        ed.Text = dataval
                        ' Puts the caret at the start so the top of the text is in view.
                        ed.MoveToBeginning()
                        '--------------
                    Case Else
                        txt = CType(admp.control, TextBox)
                        ' The With block targets the same control as txt, so this sets the text
                        ' box's text.
                        .Text = dataval
                        .Width = Me.setwidth(txt.Text, Me.maxtxtwidth, 120)
                        ' The "..." button sits beside the text box, so it is moved after the
                        ' width changes.
                        set_commandbutton_left(admp, txt)
                End Select
            End If
        End With
        Exit Sub
Err_:
        Dim msg As String
        msg = "set_grid_val"
        err_msg_simple(msg, Err.Description)
        Exit Sub
        Resume Next
    End Sub
	
	''' <summary>
	''' Tab 0 is always visible. The other tabs are hidden first, then tab 1 is turned on when the
	''' object has a section named "adv".
	''' </summary>
	Private Sub setup_sections()
		' for each admsection object
		' make related SSTab visible
        On Error GoTo Err_

		tabvisible(0) = True 'general info always visible
		Dim i As Short
		Dim section As admsection
		For i = 1 To Me.ss.TabPages.Count - 1
			Me.tabvisible(i) = False
		Next i
		
		For Each section In Me.adm.sections
			Select Case section.SectionName
                ' "adv" is the only section name handled; any other name leaves its tab hidden.
                Case "adv": Me.tabvisible(1) = True
			End Select
		Next section

        Dim relobj As admrelobj

        For Each relobj In Me.adm.RelObjects
            Select Case relobj.obj_name


            End Select
        Next relobj

        Exit Sub
Err_:
        Dim msg As String
        msg = ADM_TAB & "setup_sections"
        err_msg_simple(msg, Err.Description)
    End Sub
	
	
	''' <summary>
	''' Width is 7 pixels per character plus a 10 pixel margin, raised to minw and then limited to
	''' maxw when maxw is above zero. E.g. "ABC" gives 31, raised to 120; 40 characters give 290,
	''' cut to 250 when maxw is 250. resize_title passes 0 and 0 for no limits.
	''' </summary>
	Private Function setwidth(ByRef s As String, ByRef maxw As Integer, Optional ByVal minw As Short = 120) As Integer
        '' pass the maximum width that we want to allow for
        'this field and also the minimum width
        On Error Resume Next
        Dim wid As Integer
        Const end_marg As Short = 10
        ' Len of Nothing is 0, so an empty value gives just the margin before minw applies.
        wid = Len(s) * 7 + end_marg
        If wid < minw Then wid = minw
        If maxw > 0 Then
            If wid > maxw Then
                wid = maxw
            End If
        End If
        setwidth = wid
    End Function
	
	''' <summary>
	''' Places the title label, then the schema control, the name control, the command button and
	''' lblselt from left to right on one line, 5 pixels apart. A missing parameter or control is
	''' skipped and the next item closes the gap. E.g. title at left 10 with width 100 puts schema
	''' at 115; a schema width of 120 puts the name at 240.
	''' </summary>
	Private Sub resize_title()
        'move the command buttons and title as necessary to refelct
        'a change in size of the title
        On Error GoTo Err_
        Dim next_left As Integer
        Dim schema_param As admparm
        Dim tname_param As admparm
        Dim schema_ctl As Control
        Dim tname_ctl As Control
        ' No minimum or maximum here, so "Table" gives 5 * 7 + 10 = 45.
        lbltitle.Width = Me.setwidth(lbltitle.Text, 0, 0)

        next_left = lbltitle.Left + lbltitle.Width + 5
        If Me.adm.ParmOK(Me.adm.Schema_Parmno) Then
            schema_param = adm.Parameters(adm.Schema_Parmno)
            schema_ctl = schema_param.control
            If schema_ctl IsNot Nothing Then
                schema_ctl.Left = next_left
                schema_ctl.Top = lbltitle.Top
                next_left = next_left + schema_ctl.Width + 5
            End If
        End If
        If Me.adm.ParmOK(Me.adm.Name_Parmno) Then
            tname_param = adm.Parameters(adm.Name_Parmno)
            tname_ctl = tname_param.control
            If tname_ctl IsNot Nothing Then
                tname_ctl.Left = next_left
                tname_ctl.Top = lbltitle.Top
                next_left = next_left + tname_ctl.Width + 5
            End If
        End If
        ' The command button goes after whichever of the two controls were placed.
        com.Left = next_left
        lblselt.Left = com.Left + com.Width + 5

        Exit Sub

Err_:

        Dim msg As String
        msg = ADM_TAB & "resize_title"
        err_msg_simple(msg, Err.Description)


    End Sub
    ''' <summary>
    ''' Fills each related object's grid through populate_relobject_list, using the linked object's
    ''' title or "" when there is none, and passes Nothing where the copy-from variant passes
    ''' matching data.
    ''' </summary>
    Private Sub populate_relobjects(ByRef get_all_data As Boolean)
        On Error GoTo Err_
        Dim relob As admobj
        Dim relobj As admrelobj
        Dim title As String
        For Each relobj In adm.RelObjects
            relob = relobj.relobj
            If relob IsNot Nothing Then
                title = relob.title
            Else
                title = ""
            End If
            populate_relobject_list(relobj.xg, title, get_all_data, Nothing)
        Next relobj


        Exit Sub
Err_:

        Dim msg As String
        msg = ADM_TAB & "pop_relobj"
        err_msg_simple(msg, Err.Description)


    End Sub
    ''' <summary>
    ''' For each related object on this form, finds the first related object in copy_adm with the
    ''' same obj_name (case-insensitive, e.g. "Indexes" matches "INDEXES") and fills the grid from
    ''' it. Grids with no match are left untouched.
    ''' </summary>
    Private Sub populate_relobjects_copyfrom(ByRef get_all_data As Boolean)
        On Error GoTo Err_
        If copy_adm Is Nothing Then Exit Sub
        Dim relobj As admrelobj
        Dim relobj_data As admrelobj
        Dim relobj_d As admrelobj
        Dim title As String
        Dim obj_name As String
        For Each relobj In adm.RelObjects
            If relobj.relobj IsNot Nothing Then
                title = relobj.relobj.title
            Else
                title = ""
            End If
            obj_name = relobj.obj_name

            ' Reset for each grid so an unmatched name cannot reuse the previous match.
            relobj_data = Nothing
            For Each relobj_d In copy_adm.RelObjects
                If StrComp(obj_name, relobj_d.obj_name, CompareMethod.Text) = 0 Then
                    relobj_data = relobj_d
                    Exit For
                End If
            Next relobj_d
            If relobj_data IsNot Nothing Then populate_relobject_list(relobj.xg, title, get_all_data, relobj_data)
        Next relobj


        Exit Sub
Err_:

        Dim msg As String
        msg = ADM_TAB & "pop_relobj"
        err_msg_simple(msg, Err.Description)


    End Sub
    ''' <summary>
    ''' Main path for every value a control reports. It returns at once while loading_data is set,
    ''' and flags a change only outside setup when the value differs. A schema or name change
    ''' rebuilds fullname, the title row and the caption. Special type "e" refreshes which items are
    ''' enabled. In "alt" mode the control turns yellow when the value differs from Original_Value
    ''' and white, with changed cleared, when it matches again.
    ''' </summary>
    Private Sub change_value(ByRef admp As admparm, ByRef v As String)
        On Error GoTo Err_
        Dim sameadm As Boolean
        Dim tabname As String
        If Me.loading_data Then Exit Sub
        If admp Is Nothing Then Exit Sub
        If Not Me.settingup Then
            ' A plain string comparison, so "1" against "0" counts as a change, but the same text
            ' does not.
            If admp.Value <> v Then
                admp.changed = True
                somethingchanged = True
            End If
        End If
        ' Stored even during setup, so the parameter always holds what the control shows.
        admp.Value = v

        sameadm = False
        If admp Is adm.Schema_Parm Then
            adm.Schema = admp.Value
            sameadm = True
        End If
        If admp Is adm.Name_Parm Then
            adm.Tname = admp.Value
            sameadm = True
        End If
        If sameadm Then
            ' The full name is built from both schema and table name, each formatted with
            ' format_col_name, so changing either one refreshes it.
            adm.fullname = get_tabname(db, format_col_name(db, adm.Schema, True, False), format_col_name(db, adm.Tname, True, False), False, "", False, False, "")
            Me.resize_title()
        End If

        If sameadm Or admp.in_caption Then
            Me.Text = sysadmin.adm_set_caption_obj(db, adm, Mode)
        End If

        If admp.Special_Type = "e" Then
            Me.set_items_enabled()
        End If

        ' Mode here is the form's own mode, not an argument of this method.
        If Mode = "alt" And Not Me.settingup Then
            Select Case admp.ParmType
                Case "c"
                    'change 25/3/7 so that a check mark
                    'is only considered yellow if the value
                    'is different in this instance than in the
                    'admin table.
                    'Example: checkcount N with description checkcount
                    'was yellow when checkcount is renamed to description

                    Select Case admp.Original_Value
                        Case ""
                            admp.Original_Value = "0"
                        Case "N"
                            admp.Original_Value = "0"
                        Case "Y"
                            admp.Original_Value = "1"
                    End Select
            End Select
            ' E.g. an original of "abc" changed to "abd" turns yellow; changing it back to "abc"
            ' turns it white again.
            If admp.Value = admp.Original_Value Then
                'colour back to white if this was originally
                'different, has been changed, but has now
                'been changed back

                set_colour(admp, System.Drawing.Color.White)
                admp.changed = False
            Else
                set_colour(admp, System.Drawing.Color.Yellow)
            End If
        End If


        Exit Sub

Err_:

        tabname = ADM_TAB & "chg_value"
        err_msg_simple(tabname, Err.Description, admp.parmname)

    End Sub
    ''' <summary>
    ''' Works out the value to store from the combo. With no selected item, the typed text is used.
    ''' For an extended combo, the selected ListItemObj's Data is used. For parameters with data
    ''' values, the value at SelectedIndex + 1 is used. Otherwise the shown text is used. The value
    ''' then goes through change_value, and the combo is resized.
    ''' </summary>
    Private Sub cmb_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error GoTo Err_
        Dim cmb As ComboBox
        cmb = eventSender
        Dim admp As admparm
        admp = cmb.Tag
        ' The index is kept as text and converted back to a number for the comparison and for
        ' CShort.
        Dim itemindex As String
        Dim e As String
        itemindex = cmb.SelectedIndex
        If itemindex < 0 Then
            'cmb.Text has been changed
            e = cmb.Text
        Else
            If admp.extended_combo_id > 0 Then
                If cmb.SelectedIndex < 0 Then
                    e = ""
                Else
                    Dim lio As ListItemObj
                    lio = cmb.SelectedItem
                    e = lio.Data
                End If
            Else
                If admp.num_datavals > 0 Then
                    ' The data value array is 1-based: selected index 2 reads entry 3.
                    e = admp.dataval_array_passval(CShort(itemindex + 1))
                Else
                    e = cmb.Text
                End If
            End If
        End If

        Call change_value(admp, e)
        'the width that it was initially set to
        cmb.Width = Me.setwidth(cmb.Text, Me.maxtxtwidth, 120)

        ' A changed schema or name width can move the rest of the title row.
        If admp Is adm.Schema_Parm Or admp Is adm.Name_Parm Then
            resize_title()
        End If
        cmb.SelectionStart = 0
        ' Leaves the caret after the last character.
        cmb.SelectionStart = Len(cmb.Text)
        Exit Sub

Err_:

        Dim msg As String
        msg = "cmb_change"
        err_msg_simple(msg, Err.Description, admp.parmname)

    End Sub
    ''' <summary>
    ''' Creates the controls for the parameters of one section, or for all of them when
    ''' ignoresections is set. A parameter gets no control when its showparm character is "n", when
    ''' it has no source in "alt" or "prop" mode, or when its showif test fails. The first three
    ''' cases also mark it not displayed. Rows are 25 pixels apart, with labels at left 10 and
    ''' controls at left 180, 200 wide. Section 0 controls go on the form itself with no label;
    ''' others go on pict.
    ''' </summary>
    Private Sub adm_setup_section(ByRef adm As admobj _
                                  , ByRef sectiono As Short _
                                  , ByRef settags As Boolean _
                                  , ByRef Mode As String _
                                  , ByRef modeindex As Short _
                                  , ByRef ignoresections As Boolean _
                                  , ByRef pict As Panel _
                                  , Optional ByRef noparent As Boolean = False _
                                  , Optional ByVal have_events As Boolean = False _
                                  , Optional ByVal ec As Syncfusion.Windows.Forms.Edit.EditControl = Nothing _
                                  , Optional ByVal SetHeight As Boolean = True)


        On Error GoTo Err_
        Dim readonly_ As Boolean

        Dim p As Short
        Dim lblTop As Short
        ' The first row adds 25, so it sits at top 10.
        lblTop = -15
        Dim tag As String
        Dim blnProp As Boolean
        Dim tab_index As Short
        tab_index = 0
        Dim control_tab_index As Short
        ' Starts at -1 so the first editable control gets tab index 0.
        control_tab_index = -1
        If adm Is Nothing Then Exit Sub
        blnProp = (Mode = "prop")

        p = 0
        Dim ap As admparm, lbl As Label, cmb As ComboBox, txt As TextBox, ctl As Control, _
            chk As CheckBox, cmd As Button, ST As String, t1 As String

        For Each ap In adm.Parameters
            p = p + 1
            If Not ignoresections Then
                If ap.SectionNo <> sectiono Then GoTo L1000
            End If
            ap.control_index = -1

            If Mid(ap.showparm, modeindex, 1) = "n" Then
                ap.is_displayed = False
                GoTo L1000
            End If
            ' In "alt" and "prop" mode a parameter with no source is not shown.
            If (Mode = "alt" Or Mode = "prop") AndAlso ap.source = "" Then
                ap.is_displayed = False
                GoTo L1000
            End If
            If Not ap.showif = "" Then
                If Not sysadmin.adm_showif(db, ap.showif, Nothing) Then
                    ap.is_displayed = False
                    GoTo L1000
                End If
            End If
            If noparent = True And ap.Special_Type = "p" Then
                'change 22/8 this parameter has special type p so
                'for an object with a parent object (e.g. column or
                'index) this parameter represents the table name so
                'will certainly hve access- no exclude it, as the
                'table name will already have been displayed
                'if this is for alt as it should be first in
                'the type-tag list
                GoTo L1000
            End If
            ap.is_displayed = True

            ' In "prop" mode everything is read-only; in "alt" mode only parameters with Can_Alter
            ' stay editable.
            readonly_ = blnProp Or ap.ReadOnly_Renamed Or (Mode = "alt" And Not ap.Can_Alter)
            If Mode = "redef" And sectiono = 0 Then
                'real hack allow redefrecords, etc to appear
                readonly_ = True
            End If
            If settags Then
                tag = Val(CStr(p))
            Else
                tag = 0
            End If
            ' Restored from Orig_Type on each call, so a read-only downgrade to "t" in an earlier
            ' call does not carry over.
            ap.ParmType = ap.Orig_Type
            If readonly_ And ModString.strLeft(ap.ParmType, 1) = "l" Then
                ap.ParmType = "t"
            End If
            ' Edit-control parameters take no row and no label.
            If Not ap.ParmType = "ed" Then
                lblTop = lblTop + 25
                If sectiono > 0 Then
                    lbl = New Label
                    lbl.Visible = True

                    lbl.Left = 10
                    lbl.Top = lblTop
                    lbl.Width = 150
                    lbl.Text = ap.parmname
                    ' Mandatory parameters get an asterisk only when creating or redefining.
                    If ap.mand And (Mode = "new" Or Mode = "redef") Then
                        lbl.Text = lbl.Text & "*"
                    End If
                    If sectiono > 0 Then
                        Call pict.Controls.Add(lbl)
                    Else
                        Call Me.Controls.Add(lbl)
                    End If
                End If
            End If
            t1 = ap.ParmType
            If readonly_ And ModString.strLeft(t1, 1) = "l" Then
                t1 = "t"
            End If
            Select Case t1
                Case "c"
                    'check box

                    chk = New CheckBox
                    ' Without have_events, only Enter is wired, so the description still shows but
                    ' value changes are not recorded.
                    If have_events Then AddHandler chk.CheckStateChanged, AddressOf Me.chk_CheckStateChanged
                    AddHandler chk.Enter, AddressOf Me.control_Enter
                    ap.control = chk
                    chk.BackColor = Color.Transparent
                    chk.Width = 15
                Case "l", "lx"

                    cmb = New ComboBox
                    If have_events Then
                        AddHandler cmb.SelectedIndexChanged, AddressOf cmb_SelectedIndexChanged
                        AddHandler cmb.TextChanged, AddressOf cmb_TextChanged
                    End If
                    AddHandler cmb.Enter, AddressOf Me.control_Enter
                    ap.control = cmb
                    cmb.Width = 200
                    If readonly_ Then
                        cmb.BackColor = Color.LightGray
                    Else
                        cmb.BackColor = Color.White
                    End If
                    ' extended_combo is set only for "lx" and cleared otherwise, so a stale combo
                    ' from an earlier setup is not kept.
                    If ap.ParmType = "lx" Then
                        ap.extended_combo = cmb
                    Else
                        ap.extended_combo = Nothing
                    End If
                Case "ed"

                    ' The supplied edit control is used as it is; it is not added to a panel or
                    ' positioned here.
                    ap.control = ec

                Case Else


                    txt = New TextBox
                    txt.Visible = True
                    txt.Width = 200
                    If have_events Then
                        AddHandler txt.TextChanged, AddressOf Me.txt_TextChanged
                        AddHandler txt.Click, AddressOf Me.control_Enter
                        AddHandler txt.DoubleClick, AddressOf txt_DoubleClick
                    End If
                    AddHandler txt.Enter, AddressOf Me.control_Enter
                    ap.control = txt
                    txt.ReadOnly = readonly_

                    If readonly_ Then
                        txt.BackColor = Color.White
                    Else
                        txt.BackColor = Color.White
                        If ap.Special_Type = "n" Then
                            name_textbox = txt
                        End If
                    End If
                    ' Editable "obj..." types outside "prop" get a "..." button and a disabled
                    ' text box, so the value is picked through the button. The button Tag is
                    ' position and type suffix, e.g. "objtab" at position 4 gives "4:tab".
                    If Not Mode = "prop" And (ModString.strLeft(ap.ParmType, 3) = "obj" And Not readonly_) Then
                        'create a combutton
                        cmd = New Button
                        cmd.Visible = True
                        txt.Enabled = False
                        Call set_commandbutton_left(ap, txt)
                        cmd.Top = lblTop
                        cmd.Text = "..."
                        cmd.Width = 30
                        pict.Controls.Add(cmd)
                        cmd.Parent = pict

                        cmd.Tag = CStr(p) & ":" & Mid(ap.ParmType, 4)
                        ap.combutton = cmd

                        AddHandler cmd.Click, AddressOf comsel_Click
                    End If
            End Select
            If Not ap.ParmType = "ed" Then
                ctl = ap.control
                If sectiono > 0 Then
                    pict.Controls.Add(ctl)
                    ctl.Parent = pict
                Else
                    Call Me.Controls.Add(ctl)
                End If
                ctl.Visible = True
                ctl.Left = 180
                ctl.Top = lblTop
                ' The event handlers read the parameter back from this Tag.
                ctl.Tag = ap
                If Not ap.ParmType = "c" Then
                    ctl.Width = 200
                End If
                If ap.Desc <> "" Then
                    Me.ToolTip1.SetToolTip((ctl), ap.Desc)
                End If

                ' Read-only controls are disabled and left out of the tab order; editable ones are
                ' numbered 0, 1, 2 in order.
                If readonly_ Then
                    ctl.Enabled = False
                    ctl.TabStop = False
                Else
                    control_tab_index = control_tab_index + 1
                    ctl.Enabled = True

                    ctl.TabIndex = control_tab_index
                End If
                If ap.Desc <> "" Then
                    Me.ToolTip1.SetToolTip((ctl), ap.Desc)

                End If
            End If

L1000:
        Next ap

        ' A panel with rows gets the last row's top plus 40, e.g. three rows end at 60, giving
        ' 100. A section with no rows is collapsed and hidden.
        If lblTop > 0 And sectiono > 0 Then
            If SetHeight Then
                pict.Height = lblTop + 40
            End If
            pict.Visible = True
        Else
            If sectiono > 0 Then
                pict.Height = 0
                pict.Visible = False
            End If
        End If


        Exit Sub
Err_:
        ST = ADM_TAB & "setup_sec"
        err_msg_simple(ST, Err.Description, Str(sectiono))
    End Sub

    ''' <summary>
    ''' CheckState converts to its number as text, so a ticked box gives "1" and an unticked one
    ''' gives "0", matching the normalised Original_Value in change_value.
    ''' </summary>
    Private Sub chk_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim chk As CheckBox
        Dim admp As admparm
        chk = eventSender
        admp = chk.Tag
        Call change_value(admp, chk.CheckState)
        set_description(admp)

    End Sub

    ''' <summary>
    ''' Shared by every control type; the Tag holds the admparm set in adm_setup_section.
    ''' </summary>
    Private Sub control_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim ctl As Control
        Dim admp As admparm
        ctl = eventSender
        admp = ctl.Tag
        set_description(admp)
    End Sub

    ''' <summary>
    ''' Shows the description, then reuses the text-change logic to store the value for the new
    ''' selection.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            Dim cmb As ComboBox

            cmb = eventSender
            Dim admp As admparm
            admp = cmb.Tag
            set_description(admp)
            cmb_TextChanged(cmb, New System.EventArgs)

        Catch ex As Exception
            err_msg_simple("admtab > cmb_SelectedIndexChanged: ", ex.Message)
        End Try

    End Sub
    Private Sub cmb_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)

    End Sub
End Class
