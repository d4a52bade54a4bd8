' Connects the object-administration window's form lifecycle, menus, toolbar and grids to shared
' helper routines. Load sets colours, button images and the default save path. Activated refocuses
' the editor and calls setmode to match the transaction menu items to the connection's state, and
' FormClosing asks before leaving a transaction that has updated rows. Toolbar, context-menu and
' edit-menu clicks all go through item_clicked, which tries TextBox clipboard actions first, then
' edit_item_clicked, then open, save and abort. Undo steps save_read_pointer back through
' save_entries, wrapping from slot 1 to slot 10.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.EditControl
Imports Xceed.Grid
Imports Xceed.Grid.Editors


Partial Friend Class admsing
	Inherits System.Windows.Forms.Form
	Private Sub admsing_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Errors from focusing or setmode are ignored so that the remaining steps still run.
        On Error Resume Next
        ' The name box gets focus first, and the editor then takes it when visible, so the editor
        ' wins whenever it is shown.
        If name_textbox IsNot Nothing Then name_textbox.Focus()
		setmode()
		If ec.Visible Then ec.Focus()
		' The default status message is shown in every mode except "prop".
		If Mode <> "prop" Then adm_default_msg(db)
	End Sub
	''' <summary>
	''' Resets every per-window state field to empty, zero, False or Nothing; Load later sets the
	''' save pointers to 1.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		Mode = ""
		action_type = ""
		mode_readonly = False
		maxtxtwidth = 0
		objtype = ""
		comcount = 0
		indexmode = False
		indexdisplay = False
		constraint_display = False
		trigger_display = False
		view_display = False
		parentname = ""
		fk_tabname = ""
		link_mode = False
		inited = False
		hased = False
		modeindex = 0
		slotno = 0
		name_textbox = Nothing
		simple_window = False
		somethingchanged = False
		fkname = ""
		help_id = 0
		before_rowno = Nothing
		before_colno = Nothing
		before_val = ""
		tabind = 0
		frame1_visible = False
		save_filename = ""
		linenumbers = False
		default_toollist = ""
		showcaption = 0
		toollist = ""
		toolbar_id = ""
		sggrid_with_focus = 0
		action_no = 0
		ModString.init_array(save_entries)
		save_write_pointer = 0
		save_read_pointer = 0
		has_ss = False
	End Sub
	Private Sub admsing_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim c As Color
		window_setpos_simple(Me, 3, 16, "AdministerObject", True, False, 0, 0, 0, 0, False, False)
		Call initialise_form(Me, False)
		'set the backcolor
		c = opt.backcolor(db)
		Me.BackColor = c
		frame1.BackColor = c
		txtdesc.BackColor = c
		ss.BackColor = c
		chkdrop.BackColor = c
		SetButtonImage(comup, "up", Nothing, False)
		SetButtonImage(comdown, "down", Nothing, False)
		SetButtonImage(comindadd, "right", Nothing, False)
		SetButtonImage(comindrem, "left", Nothing, False)
		' The default file for Open and Save is savesql.sql in the configured query directory.
		save_filename = opt.querydir.value & "\savesql.sql"
		linenumbers = optsql_linenumbers
		' Both pointers start at 1 because undo moves save_read_pointer within slots 1 to 10.
		save_write_pointer = 1
		save_read_pointer = 1
	End Sub
	Private Sub admsing_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Cancel is copied here and written back unchanged at the end, so closing proceeds unless
		' the user answers No.
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim msg As String
        ' With no connection or no database object, the window closes without any prompt.
        If db Is Nothing Then Exit Sub
        If db.dbobj Is Nothing Then Exit Sub
        ' The prompt appears only when a transaction is open and has updated at least one row;
        ' answering No cancels the close and shows the window again.
        If db.dbobj.InTransaction And db.dbobj.NumRowsUpdated > 0 Then
            msg = do_msg(4, db)
            If MsgBox(msg & vbCrLf & "Do you still want to exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No Then
				Cancel = True
				Me.Show()
				eventArgs.Cancel = Cancel
				Exit Sub
			End If
		End If
		eventArgs.Cancel = Cancel
	End Sub
	Private Sub admsing_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        do_resize()
	End Sub
	
	Private Sub admsing_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' The window position is saved first; outside link mode the global adm reference is then
		' cleared.
		window_savepos_simple(Me, 3, 16, simple_window, 0, 0)
		If Not link_mode Then adm = Nothing
        ' Errors from activating the MDI parent are ignored.
        On Error Resume Next
        dbamdi.Activate()
    End Sub
    Sub menalt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menalt.Click
    End Sub
    ''' <summary>
    ''' Replaces the editor selection with its case-converted text; index is passed to docase to
    ''' pick the conversion.
    ''' </summary>
    Sub mencase_Click(ByVal index As Short)
        On Error GoTo Handle_Error

        Dim x As String
        x = docase((ec.SelectedText), index, False)
        ec.SelectedText = x
        Exit Sub
Handle_Error:
        err_msg_simple("mencase_click", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Each case menu item passes its own index (0, 1 or 2) to mencase_Click.
    ''' </summary>
    Private Sub _mencase_0_CheckStateChanged(sender As Object, e As EventArgs) Handles _mencase_0.CheckStateChanged
        mencase_Click(0)
    End Sub
    Private Sub _mencase_1_CheckStateChanged(sender As Object, e As EventArgs) Handles _mencase_1.CheckStateChanged
        mencase_Click(1)
    End Sub
    Private Sub _mencase_2_CheckStateChanged(sender As Object, e As EventArgs) Handles _mencase_2.CheckStateChanged
        mencase_Click(2)
    End Sub
    Sub mencust_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencusttb.Click
        ' The toolbar is rebuilt and the split area relaid out only when the customise dialog
        ' returns True.
        If ModMenuToolBar.show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
            show_toolbar()
            resize_sc()
        End If
    End Sub
    Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Sub mengcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengcopy.Click
        do_copy_new_xg(getcurrentxg, statm, dbamdi, False, Nothing, False, False, False, False, "", Nothing)
    End Sub
    Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        ' A help_id of zero or less falls back to the fixed topic 511.
        If help_id > 0 Then
            show_help(help_id, Me)
        Else
            show_help(511, Me)
        End If
    End Sub
    Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click

        Dim fname As String
        ' The dialog starts from the current save_filename; an empty result means the user
        ' cancelled and nothing changes.
        fname = get_open_file_name(save_filename, "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql", 2, "", Nothing, "")
        If fname <> "" Then
            save_filename = fname
            ' The file replaces the whole editor text, then set_undoredo refreshes the undo/redo
            ' controls.
            ec.Text = read_file(save_filename, 0, False, True, False, True, True, "")
            set_undoredo()
        End If
    End Sub
    Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
        comprev_Click(comprev, New System.EventArgs())
    End Sub
    Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
        comrun_Click(comrun, New System.EventArgs())
    End Sub
    Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Dim res, fname As String
        On Error GoTo Handle_Error
        ' Saving is refused with a message when IsLicensed returns False.
        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If
        fname = get_save_file_name(save_filename, "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql", 2, "", "", True)
        If fname = "" Then Exit Sub
        save_filename = fname
        If fileexists(save_filename, True) Then
            If MsgBox("Overwrite contents of " & save_filename & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ' save_file returns an empty string on success and error text otherwise, which is shown to
        ' the user.
        res = save_file(save_filename, ec.Text, False, True, False, False, False, False)
        If res = "" Then
            MsgBox("SQL saved to file " & save_filename)
        Else
            MsgBox("Error writing to file " & save_filename & vbCrLf & res)
        End If
        Exit Sub
' Any runtime error during saving ends the routine without a message.
Handle_Error:
    End Sub
    Sub mentrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mentrans_0.Click, _mentrans_1.Click, _mentrans_2.Click
        ' The clicked item's Tag, converted by Val, selects the transaction action; setmode then
        ' refreshes which items are enabled.
        do_trans(db, Val(eventSender.tag))
		setmode()
	End Sub
	''' <summary>
	''' Inside a transaction only items 1 and 2 are enabled, otherwise only item 0; without a
	''' connection the menu is left as is.
	''' </summary>
	Public Sub setmode()
		If db Is Nothing Then Exit Sub
		If db.dbobj Is Nothing Then Exit Sub
		If db.dbobj.InTransaction Then
			_mentrans_0.Enabled = False
			_mentrans_1.Enabled = True
			_mentrans_2.Enabled = True
		Else
			_mentrans_0.Enabled = True
			_mentrans_1.Enabled = False
			_mentrans_2.Enabled = False
		End If
	End Sub
	Sub menundoE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menundoE.Click
		' Steps back one slot with wraparound: a read pointer of 1 becomes 0 and then 10.
		save_read_pointer = save_read_pointer - 1
		If save_read_pointer < 1 Then save_read_pointer = 10
		' When the step lands on the write slot nothing is loaded, but the read pointer stays
		' moved.
		If save_read_pointer <> save_write_pointer Then
			populate_window_data(False, False, save_entries(save_read_pointer))
		End If
	End Sub
	Private Sub pictind_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pictind.Resize
        On Error Resume Next
        Dim l As Integer
        Dim w As Integer
        Dim lb As Integer
        Dim cnt As Short
        ' Grid height is the panel height minus 25; below 15 the layout is left unchanged.
        w = pictind.Height - 25
        If w < 15 Then Exit Sub
        xgcols.Height = w
        xgindcol.Height = w
        xgindfk.Height = w
        ' cnt counts the visible grids, and the index-column grid is always counted.
        cnt = 1
        If xgcols.Visible Then cnt = cnt + 1
        If xgindfk.Visible Then cnt = cnt + 1
        lb = comindrem.Width + 5
        ' Each grid gets an equal share of the width left after margins and the button column. For
        ' example, a width of 600 with a 25-pixel button and three visible grids gives (600 - 30 -
        ' 30) / 3 = 180; assigning the quotient to an Integer rounds it.
        lb = (pictind.Width - 30 - lb) / cnt
        If lb < 10 Then Exit Sub
        ' Layout runs left to right from x = 10: the columns grid, a 10-pixel gap, the stacked
        ' move buttons, the index-column grid, a 5-pixel gap, then the foreign-key grid.
        l = 10
        If xgcols.Visible Then
            xgcols.Width = lb
            xgcols.Left = l
            l = l + lb + 10
            comindadd.Left = l
            comindrem.Left = l
            comdown.Left = l
            comup.Left = l
            l = l + comindrem.Width + 5
        End If
        xgindcol.Left = l
        lblindcol.Left = l
        xgindcol.Width = lb
        l = l + lb + 5
        If xgindfk.Visible Then
            xgindfk.Left = l
            lblindfk.Left = l
            xgindfk.Width = lb
        End If
    End Sub
    Private Sub picttext_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picttext.Resize
    End Sub
    Private Sub ss_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ss.SelectedIndexChanged
        Static last_index As Short = ss.SelectedIndex
        last_index = ss.SelectedIndex
        ' The grid editing buttons are shown only when the grid for the selected tab is visible,
        ' then the form is relaid out.
        SetGridButtonsVisible(getcurrentxg.Visible)
        do_resize()
    End Sub
    Private Sub SetGridButtonsVisible(ByVal vis As Boolean)
        Dim buttons As Button()
        Dim loc As Integer

        comaddcol.Visible = vis
        comdelcol.Visible = vis
        comgup.Visible = vis
        comgdown.Visible = vis

        ' With grid buttons, nine buttons are positioned from offset 10; without them, five are
        ' positioned from offset 20.
        If vis Then
            buttons = {comrun, comprev, comref, comabort, comaddcol, comdelcol, comgup, comgdown, comexit}
            loc = 10
        Else
            buttons = {comrun, comprev, comref, comabort, comexit}
            loc = 20
        End If
        SetButtonPositions(buttons, loc)
    End Sub
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statm.Click
        Dim s As String

        ' Clicking the status text opens it in a message box only when it is longer than 30
        ' characters.
        If Len(statm.Text) > 30 Then
            s = statm.Text
            msg_box(s, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub
    Private Sub sv_DocModifiedChange(ByVal Modified As Boolean)
        set_undoredo()
    End Sub
    Private Sub sv_KeyDown(ByRef KeyCode As Short, ByRef Shift As Integer)
    End Sub
	Private Sub sv_MouseDown(ByRef Buttons As Short, ByRef Shift As Short, ByRef x As Integer, ByRef y As Integer)
		If Buttons = 2 Then
		End If
	End Sub
    ''' <summary>
    ''' The parameter index comes from the TextBox Tag; the box is resized with setwidth using
    ''' maxtxtwidth and 120, and the value is stored through change_value.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim index As Short
        Dim txt As TextBox
        txt = eventSender
        index = Val(txt.Tag)
        txt.Width = setwidth(txt.Text, maxtxtwidth, 120)
        change_value(index, txt.Text)
        ' When the index names a valid parameter, that parameter's command button is realigned
        ' next to the resized box.
        If adm.ParmOK(index) Then
            Dim p As admparm
            p = adm.Parameters.Item(index)
            set_commandbutton_left(p, txt)
        End If
    End Sub
    ''' <summary>
    ''' Edits the text in the detail dialog through the shared txtdetail variable and writes the
    ''' result back; read-only boxes are skipped.
    ''' </summary>
    Private Sub txt_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim txt As TextBox = eventSender
        If txt.ReadOnly Then Exit Sub
        txtdetail = txt.Text
        dbatxtdetail.ShowDialog()
        txt.Text = txtdetail
    End Sub
    Private Sub ec_CursorPositionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ec.CursorPositionChanged
        ' The cursor position is written to statline only while the editor is visible.
        If ec.Visible Then CursorPositionChanged(ec, statline, False)
    End Sub
    Private Sub ec_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ec.Enter
        ' The Edit menu is shown only while the editor has focus; ec_Leave hides it again.
        menedit.Visible = True
    End Sub
    Private Sub tsed_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsed.ItemClicked
        item_clicked(e.ClickedItem.Name)
    End Sub
    Public Sub item_clicked(ByVal itemname As String)
        Try
            Dim findnext As Boolean
            Dim sqlobj As dbasql
            Dim abortbut As ToolStripButton = tsed.Items.Item("abort")
            ' When a TextBox has focus, copy, cut and paste act on that box and return at once;
            ' other items continue to the editor handling.
            If TypeOf Me.ActiveControl Is TextBox Then
                Dim txt As TextBox = Me.ActiveControl
                Select Case itemname
                    Case "copy"
                        TxtCutCopy(txt, True, statm)
                        Exit Sub
                    Case "cut"
                        TxtCutCopy(txt, False, statm)
                        Exit Sub
                    Case "paste"
                        txt.Paste()
                        Exit Sub
                    Case Else
                End Select
            End If
            ' edit_item_clicked returns True when it has handled the item; otherwise open, save
            ' and abort are handled here.
            If edit_item_clicked(db, ec, itemname, statm, comabort, abortbut, sqlobj) Then
            Else
                Select Case itemname
                    Case "open"
                        menopen_Click(menopen, New System.EventArgs())
                    Case "save"
                        mensave_Click(mensave, New System.EventArgs())
                    Case "abort"
                        ' Abort only sets the shared abort flag.
                        abort = True
                    Case Else
                        If philc Then MsgBox("Unknown item: " & itemname)
                End Select
            End If
            ' After each handled item, find-next is enabled only when the editor has search text,
            ' and the undo/redo and line-number check states are refreshed.
            findnext = ec.FindControl.SearchText <> ""
            men_setenab(_menedfind_1, findnext)
            butt_setenabled(tsed, "findnext", findnext)
            set_undoredo()
            men_setchecked(menline, ec.ShowLineNumbers)
        Catch ex As Exception
            MsgBox("admsing.item_clicked " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both resizing the split container and moving its splitter relay out the split area.
    ''' </summary>
    Private Sub sctext_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles sctext.Resize
        resize_sc()
    End Sub
    Private Sub sctext_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles sctext.SplitterMoved
        resize_sc()
    End Sub
    Private Sub xgcols_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xgcols.Click
        On Error GoTo Handle_Error

        Dim qu As String
        Dim cl As String
        Dim s As String
        Dim start_p As Integer
        Dim end_p As Integer
        Dim c As String
        ' Column clicks insert text only in constraint or trigger display.
        If constraint_display Or trigger_display Then
            s = ec.CurrentLineText
            ' start_p is the 1-based position of the character before the cursor.
            start_p = ec.CurrentColumn - 1
            qu = ""
            If start_p > 0 Then
                c = Mid(s, start_p, 1)
                ' A space is put before the column name unless the preceding character is a space,
                ' line feed, comma, dot, "(" or "=". For example, with the line "a>" and the
                ' cursor at column 3, ">" is found, so " col" is inserted.
                If c <> " " And c <> vbLf And c <> "," And c <> "." And c <> "(" And c <> "=" Then
                    qu = " "
                End If
            End If
            cl = qu & format_col_name(db, CStr(xgcols.CurrentCell.Value), False, False)
            ec.InsertText(ec.CurrentLine, ec.CurrentColumn, cl)
            ec.Focus()
        End If
        Exit Sub
Handle_Error:
        err_msg_simple("sgcols_cl", Err.Description, "")
    End Sub

    Private Sub xgcols_CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgcols.CurrentRowChanged
        On Error GoTo Handle_Error
        Dim r As Short
        If xgcols.CurrentRow Is Nothing Then Exit Sub
        ' The grid row index starts at 0, so r + 1 is passed to show_col_info2; nothing is shown
        ' in link mode.
        r = CType(xgcols.CurrentRow, Xceed.Grid.DataRow).Index
        If Not link_mode Then show_col_info2(statm, slotno, r + 1)
        Exit Sub
Handle_Error:
        err_msg_simple("sgcols_rc", Err.Description, "")
    End Sub
    Private Sub xgcols_cmr_CellValueChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles xgcols_cmr.CellValueChanged
        On Error GoTo Handle_Error

        Dim index As Short
        If adm Is Nothing Then Exit Sub
        ' In view display, an edited cell marks the parameter whose index is held in the editor's
        ' Tag as changed.
        If view_display Then
            index = Val(ec.Tag)
            If adm.ParmOK(index) Then
                adm.Parameters(index).changed = True
            End If
        End If
        Exit Sub
Handle_Error:
        err_msg_simple("xgcols_ae", Err.Description, "")
    End Sub

    Private Sub xgcols_cmr_DoubleClick(sender As Object, e As EventArgs) Handles xgcols_cmr.DoubleClick
        ' Double-clicking a column adds it to the index only when index display is on and the add
        ' button is visible.
        If indexdisplay And comindadd.Visible Then
            comindadd_Click(comindadd, New System.EventArgs())
        End If
    End Sub

    Private Sub cmed_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles cmed.ItemClicked
        ' The context menu passes the item's Tag, while the toolbar passes the item's Name; both
        ' go through item_clicked.
        item_clicked(e.ClickedItem.Tag)
    End Sub

    Private Sub changecase(ByVal index As Short)
        On Error GoTo Handle_Error

        Dim x As String
        x = docase((ec.SelectedText), index, False)
        ec.SelectedText = x
        Exit Sub
Handle_Error:
        err_msg_simple("changecase", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Sets each menu item's image by name and routes clicks on the mencaset drop-down items to
    ''' item_clicked using their Tag.
    ''' </summary>
    Private Sub init_menu()
        init_menubar(MainMenu1)
        set_menu_image(mensave, "save")
        set_menu_image(menprint, "print")
        set_menu_image(meneditor, "editfile")
        set_menu_image(_mencomm_0, "comment")
        set_menu_image(_mencomm_1, "uncomment")
        set_menu_image(mencommb, "commb")
        set_menu_image(menuncommb, "uncommb")
        set_menu_image(menformat, "format")
        set_menu_image(menunformat, "unformat")
        set_menu_image(_menbrak_0, "brak")
        set_menu_image(_menbrak_1, "braksel")
        set_menu_image(menclear, "cancel")
        set_menu_image(mengcopy, "copy")
        set_menu_image(mencut, "cut")
        set_menu_image(menpaste, "paste")
        set_menu_image(_menedfind_0, "find")
        set_menu_image(_menedfind_1, "findnext")
        set_menu_image(_menedfind_2, "replace")
        set_menu_image(mengoto, "goto")
        set_menu_image(menundo, "undo")
        set_menu_image(menredo, "redo")
        set_menu_image(_mencase_0, "lcase")
        set_menu_image(_mencase_1, "ucase")
        set_menu_image(menhelp, "help")
        set_menu_image(menbook, "book")
        set_menu_image(menbookp, "bookprev")
        set_menu_image(menbookn, "booknext")
        AddHandler mencaset.DropDownItemClicked, AddressOf ed_DropDownItemClicked
    End Sub

    Private Sub ed_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        item_clicked(CType(e.ClickedItem.Tag, String))
    End Sub

    Private Sub menedit_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles menedit.DropDownItemClicked
        item_clicked(CStr(e.ClickedItem.Tag))
    End Sub
    Private Sub ec_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles ec.Leave
        menedit.Visible = False
    End Sub

    Private Sub comup_Click(sender As Object, e As EventArgs) Handles comup.Click
        ' Moves the current entry in the index-column grid up by one position.
        moveupdown(xgindcol, True)
    End Sub
End Class
