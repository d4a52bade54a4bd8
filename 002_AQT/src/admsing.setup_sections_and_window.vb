' Builds the admsing window for the current mode out of the object's sections and parameters.
' setup_window walks adm.sections and decides whether the tab strip ss is needed. It maps grid,
' text and index sections to tab positions through section_xref and hands index-type sections to
' setup_index_display. adm_setup_section creates a label and an entry control for each displayed
' parameter of one section and stacks them in that section's panel. These routines share form
' fields such as has_ss, simple_window, showupdown and tabind; adm_setup_section reads has_ss, and
' setup_index_display reads showupdown, both of which setup_window sets. Any error is passed to
' admsing_err_msg together with a short routine tag.
Imports Syncfusion.Drawing
Imports System.Drawing.Imaging
Imports Syncfusion.Windows.Forms.Tools
Imports System.Management
Imports Syncfusion.Windows.Forms.Scroll
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms
Imports Xceed.Grid
Imports Xceed.Grid.Interfaces
Imports Xceed.Grid.Persistence
Imports Xceed.Editors
Imports AQTrans

Partial Class admsing
    Inherits System.Windows.Forms.Form

    Private formpict As Panel ' used to determine which picture to scroll on KeyPress event
    Dim view_display As Boolean
    ''' <summary>
    ''' When False, adm_setup_section calls init_ec on the shared editor ec before its first use.
    ''' </summary>
    Dim inited As Boolean
    ''' <summary>
    ''' Holds the editable text box of a displayed parameter whose Special_Type is "n"; if several
    ''' qualify, it ends up holding the last one built.
    ''' </summary>
    Private name_textbox As TextBox
    ''' <summary>
    ''' True only when the object has one "simple" section and no sub-objects; adm_setup_section
    ''' then sizes the whole form to fit section 1.
    ''' </summary>
    Private simple_window As Boolean
    Private help_id As Integer
    ''' <summary>
    ''' Running tab order for editable controls, and nothing here resets it, so numbering continues
    ''' from one adm_setup_section call to the next.
    ''' </summary>
    Private tabind As Short
    Private frame1_visible As Boolean
    ''' <summary>
    ''' True when more than one section is displayed in the current mode, which means panels live on
    ''' tab pages of ss rather than directly on the form.
    ''' </summary>
    Dim has_ss As Boolean
    ''' <summary>
    ''' Set by setup_window only for an "index" section, and used by setup_index_display to show the
    ''' up/down buttons.
    ''' </summary>
    Dim showupdown As Boolean
    Dim statmsgheight As Short
    ''' <summary>
    ''' True when the first section is a grid shown in this mode; an "ed" parameter sets it back to
    ''' False because the editor takes the grid's place.
    ''' </summary>
    Private xg0_visible As Boolean

    ''' <summary>
    ''' Lays out one section: for each displayed parameter it stores the created control in
    ''' admp.control and stacks the rows 25 pixels apart, with labels at x 10 and controls at x 180.
    ''' Passing ignoresections True processes every parameter no matter what its SectionNo is.
    ''' </summary>
    Private Sub adm_setup_section(ByRef adm As admobj, ByRef sectiono As Short, ByRef Mode As String, _
                                  ByRef ignoresections As Boolean, ByRef pict As Panel)
        ' sets the admparm.control variable to the control
        ' ignoresections - don't care about the value in sectiono
        Const adm_column_control_spacing As Integer = 180

        On Error GoTo errhdlr

        Dim ctrltop, i As Short
        Dim readonly_Renamed As Boolean
        Dim admp As admparm
        Dim l As Label : Dim cmb As ComboBox, txt As TextBox, ctrl As Control
        Dim sc As String, t As String, chk As CheckBox

        ' Starting at -15 means the first row's step of 25 puts it at top 10.
        ctrltop = -15 : i = 0

        For Each admp In adm.Parameters
            ' The counter goes up before any skip, so the Tag values set below match the
            ' parameter's position in adm.Parameters even when earlier parameters are hidden.
            i = i + 1 ' i keeps track of the parameter number (index into adm_parms)
            ' find the first parameter for each section
            If Not ignoresections Then
                If admp.SectionNo <> sectiono Then Continue For
            End If

            ' showparm holds one character per mode, read at modeindex; "n" hides the parameter in
            ' this mode, and is_displayed records the outcome for later code.
            If Mid(admp.showparm, modeindex, 1) = "n" Then
                admp.is_displayed = False
                Continue For
            Else
                If admp.showif <> "" Then
                    If Not adm_showif(db, admp.showif, Nothing) Then
                        admp.is_displayed = False
                        Continue For
                    End If
                End If

                admp.is_displayed = True
                ' A field is read-only if the whole window is, if the parameter is, or if the mode
                ' is "alt" and the parameter can't be altered; the two lines below add link-mode
                ' and redefine-mode cases.
                readonly_Renamed = mode_readonly Or admp.ReadOnly_Renamed Or (Mode = "alt" And Not admp.Can_Alter)
                ' sysadmin add
                If link_mode And admp.Special_Type = "p" Then readonly_Renamed = True
                If Mode = "redef" And sectiono = 0 And Not link_mode Then readonly_Renamed = True

                ' show the label
                If admp.ParmType <> "ed" Then
                    ' Only non-"ed" parameters take a row; the editor has its own fixed area and
                    ' doesn't move ctrltop.
                    ctrltop = ctrltop + 25
                    If sectiono > 0 Then
                        l = New Label
                        l.Visible = True
                        l.Left = 10
                        l.Top = ctrltop
                        l.Width = 150
                        l.Text = admp.parmname
                        If admp.mand And (Mode = "new" Or Mode = "redef") Then
                            l.Text = l.Text & "*"
                        End If
                        If sectiono > 0 Then
                            pict.Controls.Add(l)
                            l.Parent = pict
                        Else
                            Me.Controls.Add(l)
                        End If
                    End If
                End If
                ' show the data field
                admp.ParmType = admp.Orig_Type
                ' sysadmin add
                If readonly_Renamed And strLeft(admp.ParmType, 1) = "l" Then
                    admp.ParmType = "t"
                End If
                sc = admp.ParmType
                If readonly_Renamed And strLeft(sc, 1) = "l" Then
                    sc = "t"
                End If

                Select Case sc
                    Case "c" ' visible check box

                        chk = New CheckBox
                        AddHandler chk.CheckStateChanged, AddressOf chk_CheckStateChanged
                        AddHandler chk.Enter, AddressOf control_Enter
                        admp.control = chk
                        chk.BackColor = Color.Transparent
                        chk.Width = 15

                    Case "l", "lx" ' visible combobox

                        cmb = New ComboBox
                        AddHandler cmb.SelectedIndexChanged, AddressOf cmb_SelectedIndexChanged
                        AddHandler cmb.Enter, AddressOf control_Enter
                        AddHandler cmb.TextChanged, AddressOf cmb_TextChanged
                        admp.control = cmb
                        If readonly_Renamed Then
                            cmb.BackColor = Color.LightGray
                        Else
                            cmb.BackColor = Color.White
                        End If

                        ' Only "lx" parameters record their combo in extended_combo; others clear
                        ' it so that a combo from a previous setup doesn't remain.
                        If admp.ParmType = "lx" Then
                            admp.extended_combo = cmb
                        Else
                            admp.extended_combo = Nothing
                        End If

                    Case "ed" ' editor box
                        If Not inited Then init_ec(ec, True, Nothing, False)
                        ec.Visible = True
                        ec.ReadOnly = readonly_Renamed
                        hased = True
                        xg0.Visible = False : xg0_visible = False
                        ' The editor's Tag carries the parameter's position, like the other
                        ' controls, so handlers can find the matching parameter.
                        ec.Tag = i
                        If admp.Desc <> "" Then Me.ToolTip1.SetToolTip(ec, admp.Desc)
                        admp.control = ec
                        lblvt.Text = admp.parmname
                        lblvt.Visible = False

                    Case Else ' text box

                        txt = New TextBox
                        txt.Visible = True
                        AddHandler txt.TextChanged, AddressOf txt_TextChanged
                        AddHandler txt.Click, AddressOf control_Enter
                        AddHandler txt.Enter, AddressOf control_Enter
                        AddHandler txt.DoubleClick, AddressOf txt_DoubleClick
                        admp.control = txt
                        txt.ReadOnly = readonly_Renamed
                        If readonly_Renamed Then
                            txt.BackColor = Color.White
                            txt.ForeColor = Color.Gray
                        Else
                            txt.BackColor = Color.White
                            If admp.Special_Type = "n" Then name_textbox = txt
                            txt.ForeColor = Color.Black
                        End If

                        ' show the browse button when appropriate
                        If (((admp.Special_Type = "p" And Not link_mode) Or admp.Special_Type = "f") And Mode <> "prop" And Mode <> "alt") _
                        Or (Strings.Left(admp.ParmType, 3) = "obj" And Not readonly_Renamed) Then
                            ' A "..." browse button is added for "p" (outside link mode) and "f"
                            ' special types when the mode isn't "prop" or "alt", and for "obj…"
                            ' types that can be edited; the text box is disabled, so the value
                            ' comes through the button.
                            Dim com As New Button
                            com.Visible = True
                            txt.Enabled = False
                            set_commandbutton_left(admp, txt)
                            com.Top = ctrltop
                            com.Text = "..."
                            com.Width = 30
                            pict.Controls.Add(com)
                            com.Parent = pict
                            ' The Tag packs the parameter position and the rest of the type after
                            ' its third character, e.g. parameter 4 of type "objX" gives "4:X",
                            ' which comsel_Click can split on ":".
                            com.Tag = i & ":" & Mid(admp.ParmType, 4)
                            admp.combutton = com
                            AddHandler com.Click, AddressOf comsel_Click
                        End If

                End Select

                If admp.ParmType <> "ed" Then
                    ctrl = admp.control
                    If sectiono > 0 Then
                        pict.Controls.Add(ctrl)
                        ctrl.Parent = pict
                    Else
                        Me.Controls.Add(ctrl)
                    End If

                    ctrl.Visible = True
                    ' Every control shares one column; checkboxes keep their 15-pixel width, and
                    ' all others are widened to 200.
                    ctrl.Left = adm_column_control_spacing
                    ctrl.Top = ctrltop
                    ctrl.Tag = i
                    If admp.ParmType <> "c" Then ctrl.Width = 200
                    If admp.Desc <> "" Then Me.ToolTip1.SetToolTip(ctrl, admp.Desc)

                    If readonly_Renamed Then
                        ' Read-only text boxes stay enabled, with ReadOnly already set, so their
                        ' text can still be selected; other control types are disabled instead.
                        If TypeOf ctrl Is TextBox = False Then ctrl.Enabled = False
                        ctrl.TabStop = False
                    Else
                        tabind = tabind + 1
                        ' Controls are reused when a section is set up again, so Enabled is set
                        ' back explicitly.
                        ctrl.Enabled = True ' necessary if was disabled earlier
                        ctrl.TabIndex = tabind

                    End If

                    If admp.Desc <> "" Then Me.ToolTip1.SetToolTip(ctrl, admp.Desc)

                End If

            End If
        Next admp

        If sectiono > 0 Then
            If ctrltop > 0 Then
                ' Height covers the last row plus margin, e.g. three rows at tops 10, 35 and 60
                ' give 100; if no row was placed ctrltop stays at or below 0 and the panel is
                ' hidden.
                pict.Height = ctrltop + 40
                pict.Visible = True
            Else
                pict.Height = 0
                pict.Visible = False
            End If
            ' Inside a tab page the panel sits near the top; without tabs it goes below the title
            ' label.
            If has_ss Then
                pict.Top = 10
            Else
                pict.Top = lbltitle.Top + lbltitle.Height + 5
            End If
        End If

        ' In a simple window the form height follows section 1's panel, plus frame1 and the title
        ' when they are visible.
        If simple_window And sectiono = 1 Then
            ' size the window accordingly
            Me.Height = pict.Top + pict.Height + 60 + IIf(frame1_visible, frame1.Height + 15, 0) + IIf(lbltitle.Visible, 15, 0)
        End If

        Exit Sub
errhdlr:
        ' The description is saved before admsing_err_msg runs and written back afterward, so
        ' Err.Description still holds the original text when the routine returns.
        t = Err.Description
        admsing_err_msg("setup_section", t, "")
        Err.Description = t
    End Sub

    Sub setup_index_display()
        'assumes there is only one admsection for index displays (two for fk)
        On Error GoTo errhdlr

        Dim label_title As String = ""
        Dim getit As Boolean

        ' Columns can be added, removed or reordered only while creating or redefining.
        getit = (Mode = "new" Or Mode = "redef")

        comindadd.Visible = getit
        comindrem.Visible = getit
        ' The up/down buttons also need showupdown, which setup_window sets only for an "index"
        ' section.
        comup.Visible = getit And showupdown
        comdown.Visible = getit And showupdown

        'ss is not visible at this point -- must do math!
        lblind.Visible = getit
        xgcols.Visible = getit
        xgindcol.Top = 18
        xgcols.Top = 18
        grid_setup_xg(xgcols, True, True, "simple")
        grid_setup_xg(xgindcol, True, True, "simple")
        grid_setup_xg(xgindfk, True, True, "simple")

        ' With no sections the grids are still set up, but the title and help id stay unchanged.
        If adm.sections.Count < 1 Then Exit Sub
        ' Only the first section's style is read; it picks the title text, whether the foreign-key
        ' grid is shown, and help id 602 or 603.
        Select Case DirectCast(adm.sections.Item(1), admsection).style
            Case "index"
                xgindfk.Visible = False : lblindfk.Visible = False : label_title = "Index"
                help_id = 602
            Case "pk"
                xgindfk.Visible = False : lblindfk.Visible = False : label_title = "Primary Key"
                help_id = 602
            Case "unique"
                xgindfk.Visible = False : lblindfk.Visible = False : label_title = "Unique Constraint"
                help_id = 602
            Case "fk"
                xgindfk.Visible = True : lblindfk.Visible = True : label_title = "Foreign Key"
                help_id = 603
        End Select
        lblindcol.Text = "Columns in " & label_title
        Exit Sub
errhdlr:
        admsing_err_msg("set_ind_disp", Err.Description, "")
    End Sub

    Private Sub setup_index_grids()
        'assumes there is only one admsection for index displays (two for fk)
        Dim t As String
        On Error GoTo errhdlr

        ' xgcols and xgindfk each get a single "Column" column; xgcols is read-only in every mode.
        grid_setcols_xg(xgcols, "Column", "2000", False, "", "", "", True, "", False, "")
        grid_setcols_xg(xgindfk, "Column", "2000", False, "", "", "", True, "", False, "")
        With xgcols
            .ReadOnly = True
        End With
        With xgcols_cmr
            .AllowColumnResize = True
            .AllowSort = False
        End With
        With xgindcol
            ' In "new" and "redef" the index column grid can be edited with a single click, but
            ' its first column stays read-only; in other modes the whole grid is read-only.
            Select Case Mode
                Case "new", "redef"
                    .ReadOnly = False
                    .Columns(0).ReadOnly = True
                    .SingleClickEdit = True
                Case Else
                    .ReadOnly = True
                    .Columns(0).ReadOnly = True
            End Select
        End With
        Exit Sub
errhdlr:
        t = Err.Description
        admsing_err_msg("set_ind_grid", t, "")
        Err.Description = t
    End Sub

    Sub setup_window()
        'does the work from the initializing sequence appropriate to the mode set when
        '  the object is opened (mode)
        'makes the adm window (form) visible and initializes object data

        ' since sections could repeat
        '   e.g. referenced, detailed
        ' the number of tab pages may not equal the number of sections
        ' num_sections may be greater than the count
        ' the global variable section_xref is an array of numbers to show the sections converted from
        '   numbers to the tab pages.

        On Error GoTo errhdlr

        Dim i, j As Short, showval As String
        Dim sec As admsection
        Dim st As String

        indexdisplay = False
        constraint_display = False
        trigger_display = False
        view_display = False
        pictind.Visible = False
        picttext.Visible = False
        simple_window = False
        Dim num As Short ' number of section tabs skipping zero or blank ones
        Dim numsections As Short

        formpict = Nothing
        showupdown = False
        comup.Enabled = False
        comdown.Enabled = False

        ' The status bar height is captured before layout changes anything.
        statmsgheight = statm.Height

        numsections = 0
        ' Only sections whose showsection character at modeindex isn't "n" count toward deciding
        ' whether tabs are needed.
        For Each sec In adm.sections
            ' only requires pictures for sections that are displayed
            If Mid(sec.showsection, modeindex, 1) <> "n" Then numsections = numsections + 1
        Next
        has_ss = (numsections > 1)

        ss.Visible = has_ss
        com.Top = lbltitle.Top
        chkdrop.Top = lbltitle.Top
        ' Without tabs the first panel and the description box are moved onto the form itself,
        ' below the title.
        If Not has_ss Then
            pict(0).Parent = Me
            txtdesc.Parent = Me
            pict(0).Left = 10
            pict(0).Top = lbltitle.Top + lbltitle.Height + 10
        End If

        i = 0 : xg0_visible = False

        For Each sec In adm.sections
            ' Hidden sections are skipped after i is incremented, so pict, pictsg and tab page
            ' indexes always follow the section's position in the collection.
            i = i + 1 ' i is always the index into the sections collection
            ' the section_xref system permits multiple sections of the same type
            '  in one object (e.g. referenced fields, detailed fields)

            If Mid(sec.showsection, modeindex, 1) = "n" Then Continue For

            pictsg(i - 1).Visible = False ' hide all grids by default
            pict(i - 1).Visible = True
            If i = 1 Then pictind.Visible = False
            If has_ss Then
                ss.TabPages(i - 1).Text = sec.SectionName
                ss.TabPages(i - 1).Visible = True
                pict(i - 1).Top = 10
                pict(i - 1).Left = 10
            End If

            Select Case sec.style
                Case "simple" ' simple section - only one page of fields none repeated and no grid - the whole window
                    ' This needs exactly one section and no sub-objects; otherwise a "simple"
                    ' section is laid out like any other panel.
                    If adm.sections.Count = 1 And (adm.SubObjects.Count = 0) Then simple_window = True
                Case "grid"
                    num = num + 1 ' used to count number of management repeated reference or detail field pages
                    section_xref(num) = i
                    ' The grid's visibility comes from the sub-object with the same count, e.g.
                    ' the second grid section at position 3 gives num 2, section_xref(2) = 3, and
                    ' reads SubObjects item 2; a grid section with no matching sub-object is
                    ' shown.
                    If num > 0 And num <= adm.SubObjects.Count Then
                        showval = Mid(adm.SubObjects.Item(num).showparm, modeindex, 1)
                    Else
                        showval = "y"
                    End If
                    If showval = "y" Then
                        pictsg(i - 1).Visible = True
                        pictsg(i - 1).Left = 10
                        If i = 1 Then formpict = pictsg(0)
                        If Not has_ss Then pictsg(0).Parent = Me
                        If i = 1 Then xg0_visible = True
                    Else
                        pictsg(i - 1).Visible = False
                    End If
                Case "view", "cons", "trig", "sumtab" ' constraint, trigger
                    num = num + 1 ' used to count number of management repeated reference or detail field pages
                    section_xref(num) = i
                    ' formpict is overwritten by each later text or index section, so the last
                    ' such section decides which panel scrolls on key presses.
                    formpict = picttext
                    If Not has_ss Then
                        picttext.Parent = Me
                        xgcols.Parent = sctext.Panel1
                    End If
                    picttext.Visible = True

                    st = sec.style
                    setup_view_display(st)
                ' "sql" sections use the text panel but don't increment num or get an entry in
                ' section_xref.
                Case "sql"
                    formpict = picttext
                    If Not has_ss Then
                        picttext.Parent = Me
                    End If
                    picttext.Visible = True
                    st = sec.style
                    setup_view_display(st)
                Case "index", "fk", "pk", "unique" ' index
                    ' Up/down ordering is offered only for plain indexes, and the flag must be set
                    ' before setup_index_display reads it.
                    showupdown = (sec.style = "index")
                    num = num + 1 ' used to count number of management repeated reference or detail field pages
                    section_xref(num) = i

                    If Not has_ss Then
                        pictind.Parent = Me
                    Else
                        pictind.Parent = ss.TabPages.Item(i - 1)
                    End If
                    formpict = pictind
                    pictind.Visible = True
                    indexdisplay = True
                    setup_index_display()
            End Select

        Next
        ' set the number of tabs equal to the number of tab pages which are shown (num)
        Dim num_tabsD As Short, num_tabsA As Short
        ' Tab pages past the number of sections are removed from the end, e.g. 8 pages and 3
        ' sections gives num_tabsA 4, which removes pages 8 down to 4 and leaves 3; pages of
        ' hidden sections within that count remain.
        If has_ss Then
            num_tabsD = ss.TabPages.Count
            num_tabsA = adm.sections.Count + 1
            j = num_tabsD
            Do While j >= num_tabsA ' starting with the last
                ss.TabPages.RemoveAt(j - 1)
                j = j - 1
            Loop
        End If

        Exit Sub
errhdlr:
        st = "set_win"
        admsing_err_msg(st, Err.Description, "")
    End Sub

End Class
