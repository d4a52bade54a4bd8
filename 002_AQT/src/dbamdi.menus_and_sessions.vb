' Runs the main MDI window's menus, its window-list toolbar and its shutdown. Menu handlers act on
' ActiveMdiChild or on the form held by button_selected. Shared dialogs (dbawin, dbaoptions,
' dbarename) are set up through their fields and then opened with ShowDialog. button_selected is
' set by show_popup_menu or by a click in a button's close zone in ts_MouseDown, and menbutclose,
' menrename and menstate read it afterwards. Toolbar dock and button layout are kept in
' optmdialign and optmdisize and written by save_dbamdi_options. The lookup helpers at the end
' scan MdiChildren by form type.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The steps run in order: save window positions, close the other forms, close the environment
    ''' handle, write parameters, then upload the history files. Any exception ends the handler
    ''' and is reported, so every step after a failing one is skipped.
    ''' </summary>
    Private Sub dbamdi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not batchmode Then window_save_positions()

            ' The other forms are first copied into a separate collection and then closed. Closing
            ' a form removes it from OpenForms, which would break an enumeration still running
            ' over that collection.
            Dim col As New Collection
            Dim f As Form
            For Each f In My.Application.OpenForms
                ' Forms are matched by Name, not by reference. The main form is skipped because it
                ' is the one already closing.
                If f.Name <> Me.Name Then
                    col.Add(f)
                End If
            Next

            For Each f In col
                CloseForm(f)
            Next

            ' The environment handle is closed only after every other form has been asked to
            ' close.
            dbenv.CloseHandle()

            ' Global parameters are written only when they changed and the program is not in batch
            ' mode. A batch run never writes them here.
            If (batch_parms_changed) Then
                If (Not batchmode) Then
                    parms_write_global(batch_parms_filename)
                End If
            End If

            ' An empty repository name skips the upload. Otherwise the new local history file is
            ' stored as a new version under the configured profile. Any error text lands in
            ' errmsg, which this handler does not read.
            If history_filename_DL <> "" Then
                DLSaveFileToRepository(history_filename_new, "createversion", opt.DLProfileName.value, history_filename_DL, "", "", "", errmsg, Nothing, Nothing)
            End If

            If history_filename_proc_DL <> "" Then
                DLSaveFileToRepository(history_filename_proc_new, "createversion", opt.DLProfileName.value, history_filename_proc_DL, "", "", "", errmsg, Nothing, Nothing)
            End If

            ' Lets messages queued by the closes above be processed before the handler returns.
            Application.DoEvents()
        Catch e As Exception
            err_msg_simple("dbamdi > FormClosed: ", e.Message, "")
        End Try
    End Sub
    Public Sub menab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menab.Click
        ShowAbout()
    End Sub
    Public Sub menalign_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menalign_0.Click, _menalign_1.Click
        ' The menu item's Tag carries its index as text. Val turns non-numeric text into 0, so
        ' such an item acts like index 0.
        Dim Index As Short = CShort(Val(eventSender.tag))
        toolbar_location(Index)
    End Sub
    ''' <summary>
    ''' Maps index 0 to 3 onto the strip's dock: Top, Bottom, Left or Right. Tooltips are turned off
    ''' only when the strip is docked at the bottom. Any other index is still stored in optmdialign
    ''' but leaves the dock as it was. Pass savesettings False to apply a value without writing the
    ''' options back.
    ''' </summary>
    Sub toolbar_location(ByVal index As Short, Optional ByVal savesettings As Boolean = True)
        Try

            optmdialign = index
            Select Case optmdialign
                Case 0
                    ts.Dock = DockStyle.Top
                    ts.ShowItemToolTips = True
                Case 1
                    ts.Dock = DockStyle.Bottom
                    ts.ShowItemToolTips = False
                Case 2
                    ts.Dock = DockStyle.Left
                    ts.ShowItemToolTips = True
                Case 3
                    ts.Dock = DockStyle.Right
                    ts.ShowItemToolTips = True
            End Select
            ' Button widths are recomputed after every dock change, before the setting is saved.
            set_button_widths()
            If savesettings Then save_dbamdi_options()
        Catch e As Exception
            err_msg_simple("dbamdi > toolbar_location: ", e.Message, "")
        End Try
    End Sub
    Public Sub menalignn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menalignn_0.Click, _menalignn_1.Click
        Dim Index As Short = CShort(Val(eventSender.tag))
        ' The index is cast straight to MdiLayout, so 0 gives Cascade and 1 gives TileHorizontal.
        Dim d As System.Windows.Forms.MdiLayout = Index
        LayoutMdi(d)
    End Sub
    Public Sub menbutclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbutclose.Click
        ' With Resume Next, a failure in GetFormFromButton leaves f as Nothing, and nothing is
        ' closed.
        On Error Resume Next
        Dim f As Form
        f = GetFormFromButton(button_selected)
        If Not f Is Nothing Then
            ' The window is restored from minimized first. After that, only a dbadata form can
            ' refuse the close, through IsOKToClose. Every other form type is closed without a
            ' check.
            If (f.WindowState = FormWindowState.Minimized) Then
                f.WindowState = FormWindowState.Normal
            End If
            If TypeOf f Is dbadata Then
                If Not CType(f, dbadata).IsOKToClose() Then Exit Sub
            End If
            CloseForm(f)
        End If
    End Sub
    Private Sub menbutrestore_Click()
    End Sub
    'UPGRADE_WARNING: Event menclose.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        ' The dbawin dialog in "close" mode fills closeforms. Each listed form is closed after the
        ' dialog returns, and the list is cleared so the next use starts empty.
        On Error Resume Next
        If Me.ActiveMdiChild Is Nothing Then Exit Sub
        dbawin.f = ActiveMdiChild
        ' The maximized state is remembered before the closes. It is then reapplied to whichever
        ' child becomes active afterwards.
        Dim wasmaximized As Boolean = False
        If ActiveMdiChild.WindowState = FormWindowState.Maximized Then
            wasmaximized = True
        End If
        dbawin.Mode = "close"
        dbawin.ShowDialog()
        For Each c As Form In dbawin.closeforms
            c.Close()
        Next
        dbawin.closeforms.Clear()
        If ActiveMdiChild Is Nothing Then
            ' When the closes leave no active child, only the first remaining child in MdiChildren
            ' is activated.
            For Each f As Form In Me.MdiChildren
                f.Activate()
                Exit For
            Next
        End If
        If wasmaximized Then
            If Not ActiveMdiChild Is Nothing Then
                ActiveMdiChild.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub
    ''' <summary>
    ''' When called from another thread, the call is marshalled to the form's own thread through
    ''' Invoke. On that thread it re-enters itself, InvokeRequired is false, and the Else branch
    ''' runs. Pending messages are processed just before Close.
    ''' </summary>
    Sub CloseForm(ByVal f As Form)
        If f.InvokeRequired Then
            Dim d As New dlgCloseForm(AddressOf CloseForm)
            f.Invoke(d, New Object() {f})
        Else
            Application.DoEvents()
            f.Close()
        End If
    End Sub
    'UPGRADE_WARNING: Event menconnect.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menconnect.Click
        ' The last argument is True only when no child windows are open.
        database_connect(Nothing, False, Me.MdiChildren.Length = 0)
    End Sub
    'UPGRADE_WARNING: Event menexitaqt.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menexitaqt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexitaqt.Click
        ' doexit is set before Close, so it is already True while the FormClosed handler runs.
        ' unloadall runs only after Close returns.
        doexit = True
        Me.Close()
        Call unloadall()
    End Sub
    'UPGRADE_WARNING: Event menhelp.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Try
            Dim index As Integer
            Dim f As Form
            f = Me.ActiveMdiChild
            ' The help topic is chosen by the type of the active child. A dbagui form adds its
            ' selected tab to 201, so tab 2 gives 203. When no child is active, every TypeOf test
            ' is False and index stays 1.
            If TypeOf f Is dbatab Then
                index = 5
            ElseIf TypeOf f Is dbasql Then
                index = 6
            ElseIf TypeOf f Is dbadata Then
                index = 15
            ElseIf TypeOf f Is dbagui Then
                Dim q As dbagui
                q = DirectCast(f, dbagui)
                index = 201 + q.sstab.SelectedIndex
            ElseIf TypeOf f Is dbachart Then
                index = 1401
            ElseIf TypeOf f Is admmon Then
                index = 700
            ElseIf TypeOf f Is dbaoraout Then
                index = 65
            Else
                index = 1
            End If
            ' With no child windows open, the topic comes from dbaconnect2.showhelp and replaces
            ' the one chosen above.
            If Me.MdiChildren.Length = 0 Then
                index = dbaconnect2.showhelp()
            End If
            show_help(index, Me)
        Catch e As Exception

        End Try
    End Sub
    'UPGRADE_WARNING: Event menmoreopt.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menmoreopt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menmoreopt.Click
        ' Both options menus open the same dialog. They differ only in start_tab, and db is
        ' cleared so the dialog is not bound to a database.
        opt_flag = "N"
        dbaoptions.start_tab = "winlist"
        dbaoptions.db = Nothing
        dbaoptions.ShowDialog()
    End Sub
    'UPGRADE_WARNING: Event menopt.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menopt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopt.Click
        opt_flag = "N"
        dbaoptions.start_tab = "gen"
        dbaoptions.db = Nothing
        dbaoptions.ShowDialog()
    End Sub
    'UPGRADE_WARNING: Event menrename.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menrename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrename.Click
        ' dbarename_file is both the dialog's input and its result. The rename applies only when
        ' the result is non-empty and differs from the old caption. With Resume Next, a failing
        ' step is skipped and the steps after it still run.
        On Error Resume Next
        If button_selected Is Nothing Then Exit Sub
        Dim s As String
        s = button_selected.Text

        dbarename_file = s
        dbarename.Text = "Rename Tab"
        dbarename._Label1_0.Text = "Old name"
        dbarename._Label1_1.Text = "New name"
        dbarename.ShowDialog()
        If dbarename_file <> s And dbarename_file <> "" Then
            set_button_caption(button_selected, dbarename_file)
            Dim b As buttontag
            ' The button's Tag is taken as a buttontag holding the form the button stands for.
            b = button_selected.Tag
            Dim f As Form
            f = b.f
            If TypeOf f Is dbatab Then
                Dim db As AQTDatabase
                db = CType(f, dbatab).db
                ' For a database explorer, the database object is renamed as well, and the window
                ' caption is rebuilt from it.
                db.name = dbarename_file
                f.Text = get_window_caption(db, CType(f, dbatab).ObjTree.query, "", "")

                'Refresh SQL Windows
                Dim c As Collection
                c = GetSQLForms()
                ' Every SQL window is flagged, not only those using the renamed database.
                For Each q As dbasql In c
                    q.dbasql_cmbdbs_changed = True
                Next
            End If
            If TypeOf f Is dbasql Then
                CType(f, dbasql).window_renamed = dbarename_file
            End If
        End If
    End Sub
    Public Sub menshrink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    'UPGRADE_WARNING: Event menstate.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menstate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menstate_0.Click, _menstate_1.Click, _menstate_2.Click
        ' The tag index 0, 1 or 2 is compared against Normal, Minimized and Maximized. These match
        ' the FormWindowState values that show_popup_menu uses to index menstate.
        Dim Index As Short = CShort(Val(eventSender.tag))
        On Error Resume Next
        If button_selected Is Nothing Then Exit Sub
        Dim b As Form
        b = GetFormFromButton(button_selected)
        If Not b Is Nothing Then
            Select Case Index
                Case 0
                    b.WindowState = FormWindowState.Normal
                Case 1
                    b.WindowState = FormWindowState.Minimized
                Case 2
                    b.WindowState = FormWindowState.Maximized
            End Select
        End If
    End Sub
    'UPGRADE_WARNING: Event mentiles.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub mentiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentiles.Click
        ' Opens the tile dialog for selected_form. menst_Click opens the same dialog for
        ' ActiveMdiChild instead.
        dbawin.f = selected_form
        dbawin.Mode = "tile"
        dbawin.ShowDialog()
    End Sub
    'UPGRADE_WARNING: Event mentit.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub mentit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mentit_0.Click, _mentit_1.Click
        Dim Index As Short = CShort(Val(eventSender.tag))
        ' 0 puts each button's image above its text. Any other value puts the image beside the
        ' text. Only ToolStripButton items change, so the dropdown button is left as it is.
        optmdisize = Index
        save_dbamdi_options()

        Dim tsb As ToolStripItem
        For Each tsb In ts.Items
            If TypeOf tsb Is ToolStripButton Then
                Dim tb As ToolStripButton
                tb = CType(tsb, ToolStripButton)

                If optmdisize = 0 Then
                    tb.TextImageRelation = TextImageRelation.ImageAboveText
                Else
                    tb.TextImageRelation = TextImageRelation.ImageBeforeText
                End If

            End If
        Next
        set_button_widths()
    End Sub
    'UPGRADE_WARNING: Event menwin.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub menwin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menwin.Click
        ' Toggles the window-list icon, applies the change, then saves it.
        opt_display_windowlist_icon = Not opt_display_windowlist_icon
        set_windowlist_icon()
        save_dbamdi_options()
    End Sub
    'UPGRADE_WARNING: Event mnereg.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Public Sub mnereg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnereg.Click
        dbareg.ShowDialog()
    End Sub
    Private Sub dbamdi_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate

    End Sub
    Private Sub ts_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Const mod_name As String = "ts_item_clicked"
        Dim b As ToolStripButton
        ' Any error jumps to errhand and is reported under mod_name.
        On Error GoTo errhand
        Dim step_name As String = "start"
        If TypeOf (e.ClickedItem) Is ToolStripButton Then
            b = e.ClickedItem
            Dim bname As String = b.Name
            If strLeft(bname, 1) = "x" Then bname = Mid(bname, 2)
            ' The clicked button is checked and its form activated only when IsActiveForm is true
            ' and the button's Tag is a buttontag.
            If IsActiveForm() Then

                'set check
                Dim f As Form
                ' Only a Tag holding a buttontag names a form. The dropdown added in
                ' init_windowlist_toolbar is not a ToolStripButton, so it never reaches this
                ' point.
                If TypeOf (b.Tag) Is buttontag Then
                    f = CType(b.Tag, buttontag).f
                    set_button_checked_ts(f)
                    f.Activate()
                End If
            End If
        End If
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub
errhand:
        err_msg_simple(mod_name, Err.Description, "")
    End Sub

    Private Sub ts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ts.MouseDown
        Try
            ' A right click shows the popup for the button clicked, or with Nothing when the
            ' strip's empty area is clicked. A middle click closes the form in the sender's
            ' buttontag directly, without the IsOKToClose check used by menbutclose_Click.
            Select Case e.Button
                Case MouseButtons.Right
                    If TypeOf (sender) Is ToolStripButton Then
                        show_popup_menu(CType(sender, ToolStripButton))
                    ElseIf ts.GetItemAt(e.Location) Is Nothing Then
                        ' Mono raises the strip's MouseDown after the button's too; .NET only off the buttons.
                        show_popup_menu(Nothing)
                    End If
                Case MouseButtons.Middle
                    If TypeOf sender.tag Is buttontag Then
                        Dim ff As Form
                        ff = CType(sender.tag, buttontag).f
                        ff.Close()
                    End If
            End Select

            ' This test runs after the Select for any mouse button. Example: a button with Right
            ' 200 and Top 0, clicked at X 190 and Y 5, gives 10 < 16 and 5 < 16. That sets the
            ' button as selected and closes its form.
            If opt.WindowListBarCloseButton.value Then
                If TypeOf sender Is ToolStripButton Then
                    Dim b As ToolStripButton = CType(sender, ToolStripButton)
                    ' The close zone is the top-right 16x16 pixels of a button. Mono gives e in the
                    ' strip's coordinates, so it is measured from the button's bounds. It must match
                    ' the zone used in tb_MouseMove.
                    If (b.Bounds.Right - e.X) < 16 And (e.Y - b.Bounds.Top < 16) Then
                        button_selected = b
                        menbutclose_Click(Nothing, Nothing)
                    End If
                End If
            End If
        Catch e1 As Exception
            err_msg_simple("ts_mousedown", e1, "")
        End Try

    End Sub
    ''' <summary>
    ''' Tracks whether the pointer is in a button's close zone. While it is, the tooltip becomes
    ''' "Close" and the original text is kept in the buttontag. Example: with Right 200 and Top 0,
    ''' the point (195, 3) is inside the zone and (150, 3) is not.
    ''' </summary>
    Private Sub tb_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If TypeOf sender Is ToolStripButton Then
                Dim b As ToolStripButton = CType(sender, ToolStripButton)
                If Not TypeOf b.Tag Is buttontag Then Exit Sub
                Dim t As buttontag = CType(b.Tag, buttontag)
                Dim ImageHideButton As Boolean = (b.Bounds.Right - e.X) < 16 And (e.Y - b.Bounds.Top < 16)

                ' State changes only when the pointer crosses the zone edge. Invalidate then
                ' repaints the button once per crossing, not on every move.
                If ImageHideButton <> t.MouseIsOver Then
                    t.MouseIsOver = ImageHideButton
                    If t.MouseIsOver Then
                        t.SaveToolTip = b.ToolTipText
                        b.ToolTipText = "Close"
                    Else
                        b.ToolTipText = t.SaveToolTip
                    End If
                    b.Invalidate()
                End If
            End If
        Catch e1 As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When the pointer leaves a button while it is still in the close zone, the saved tooltip is
    ''' put back. Otherwise "Close" would stay as the button's tooltip.
    ''' </summary>
    Private Sub tb_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is ToolStripButton Then
                Dim b As ToolStripButton = CType(sender, ToolStripButton)
                If Not TypeOf b.Tag Is buttontag Then Exit Sub
                Dim t As buttontag = CType(b.Tag, buttontag)
                If t.MouseIsOver Then
                    b.ToolTipText = t.SaveToolTip
                    t.MouseIsOver = False
                    b.Invalidate()
                End If
            End If
        Catch e1 As Exception
        End Try
    End Sub
    ''' <summary>
    ''' This also handles ts.MouseDown, so one right click off the buttons runs both this handler and
    ''' ts_MouseDown, and both call show_popup_menu. This one always passes Nothing.
    ''' </summary>
    Private Sub tsb_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ts.MouseDown
        ' Or evaluates both sides. The handler goes on only for a right click that hits no item.
        ' Both branches below pass Nothing.
        If e.Button <> Windows.Forms.MouseButtons.Right Or ts.GetItemAt(e.Location) IsNot Nothing Then Exit Sub
        If TypeOf sender Is ToolStripButton Then
            show_popup_menu(Nothing)
        Else
            show_popup_menu(Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Nothing means the strip's background was clicked, so every per-button item is hidden. Each
    ''' window-state item is enabled unless it matches the window's current state. Example: for a
    ''' minimized window, Minimized is disabled and Normal and Maximized stay enabled.
    ''' </summary>
    Sub show_popup_menu(ByVal popup_button As ToolStripButton)
        Dim b_bt_selected As Boolean
        button_selected = popup_button
        b_bt_selected = Not button_selected Is Nothing
        If b_bt_selected Then

            Dim ws As FormWindowState
            ws = get_window_state(button_selected)
            'UPGRADE_WARNING: Couldn't resolve default property of object menstate(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            menstate(FormWindowState.Normal).Enabled = (ws <> FormWindowState.Normal)
            'UPGRADE_WARNING: Couldn't resolve default property of object menstate(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            menstate(FormWindowState.Minimized).Enabled = (ws <> FormWindowState.Minimized)
            'UPGRADE_WARNING: Couldn't resolve default property of object menstate(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            menstate(FormWindowState.Maximized).Enabled = (ws <> FormWindowState.Maximized)
        End If
        menxbc.Visible = b_bt_selected
        mensbc.Visible = b_bt_selected
        menbutclose.Visible = b_bt_selected
        menrename.Visible = b_bt_selected
        menrt.Visible = b_bt_selected
        Dim q As Short
        ' Runs over FormWindowState values 0 to 2, the same indexes menstate_Click reads from the
        ' tags.
        For q = FormWindowState.Normal To FormWindowState.Maximized
            'UPGRADE_WARNING: Couldn't resolve default property of object menstate(q).Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            menstate(q).Visible = b_bt_selected
        Next q
        'setup
        _menalign_0.Checked = (ts.Dock = DockStyle.Top)
        _menalign_1.Checked = (ts.Dock = DockStyle.Bottom)
        menalign2.Checked = ts.Dock = DockStyle.Left
        menalign3.Checked = ts.Dock = DockStyle.Right

        'UPGRADE_WARNING: Couldn't resolve default property of object mentit(optmdisize).Checked. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        mentit(optmdisize).Checked = True
        'UPGRADE_WARNING: Couldn't resolve default property of object mentit(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        mentit(1 - optmdisize).Checked = False
    End Sub
    Private Sub mencas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mencas.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub
    Private Sub mentv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mentv.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub
    Private Sub menth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menth.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub
    Private Sub menrepos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrepos.Click
        ' Forgets every saved window position, so each window opens where a first start puts it,
        ' and puts the active explorer back in its first-start place, size and dividers.
        Try
            ' A failure here is ignored, for example when no positions have been saved yet.
            DeleteSetting(ZALVITRA, SCREENPOS)
        Catch ex As Exception
        End Try
        For Each wi As AQTWindowInfo In window_info
            ' Only entries with a tabkey are reset. Nothing entries are skipped.
            If Not wi Is Nothing AndAlso wi.tabkey <> "" Then wi.init()
        Next
        If TypeOf ActiveMdiChild Is dbatab Then
            Dim f As dbatab = CType(ActiveMdiChild, dbatab)
            window_setpos_simple(f, 2, 5, "DatabaseExplorer")
            ' The first splitter is placed at a quarter of its width and the second at 40%. For
            ' example, 800 pixels gives 200, and 1000 pixels gives 400. The new positions are then
            ' saved.
            f.sc1.SplitterDistance = f.sc1.Width / 4
            f.sc2.SplitterDistance = f.sc2.Width * 0.4
            f.save_splitter_positions()
        End If
    End Sub
    Private Sub menst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menst.Click
        dbawin.f = ActiveMdiChild
        dbawin.Mode = "tile"
        dbawin.ShowDialog()
    End Sub
    Public Sub init_menu()
        Try
            ' Any failure stops the remaining image assignments and is reported.
            init_menubar(Me.MainMenu1)
            set_menu_image(menconnect, "conn")

            set_menu_image(mencas, "cascade")
            set_menu_image(menth, "tileh")
            set_menu_image(mentv, "tilev")

            set_menu_image(menab, "info")
            set_menu_image(menhelp, "help")

            'Help Menu
            set_menu_image(menhelp, "help")
            set_menu_image(menforum, "group")
            set_menu_image(menup, "update")
        Catch e As Exception
            err_msg_simple("dbamdi > init_menu: ", e.Message, "")
        End Try
    End Sub

    Private Sub menqs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menqs.Click
        show_help(1, Me)
    End Sub

    Private Sub menwn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menwn.Click
        show_help(1396, Me)
    End Sub

    Private Sub mengotow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mengotow.Click
        go_home("H")
    End Sub

    Private Sub menforum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menforum.Click
        go_home("F")
    End Sub

    Private Sub menemail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menemail.Click
        go_home("E")
    End Sub

    Private Sub menup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menup.Click
        Try
            dbaver.ShowDialog(Me)
        Catch e1 As Exception
        End Try
    End Sub
    Private Sub menalign2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menalign2.Click
        toolbar_location(2)
    End Sub
    Private Sub menalign3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menalign3.Click
        toolbar_location(3)
    End Sub
    Private Sub SaveSession_unused(Optional ByVal def As Boolean = False)
    End Sub
    Private Sub OpenSession_unused(Optional ByVal def As Boolean = False)

    End Sub
    Friend Sub OpenSession(ByVal sb As ToolStrip, ByVal statmsg As ToolStripStatusLabel, ByVal HideConnect As Boolean)

        Try
            ' OpeningSession stays True for the whole load. Finally clears it and hides Panel1
            ' whether the dialog was cancelled, the load succeeded or it threw.
            OpeningSession = True
            Dim f As String = sess.OpenSessionDialog
            ' An empty path from the dialog means no file was chosen, and nothing is loaded.
            If f <> "" Then

                If HideConnect Then dbaconnect2.Hide()
                Panel1.Visible = True
                sess.OpenSavedSession(f, sb, statsess2, False)
            End If
        Catch e As Exception
            err_msg_simple("dbamdi > OpenSession: ", e.Message, "")

        Finally
            Panel1.Visible = False
            OpeningSession = False
        End Try
    End Sub
    Friend Sub OpenSession_unused()

    End Sub
    Private Sub SaveSessionToFiles_unused(ByVal fileName As String, ByVal sessdir As String)

    End Sub
    Private Sub SaveSessionDB_unused(ByVal f As dbatab, ByVal TVfilename As String, ByVal DBGridFileName As String)

    End Sub
    Private Sub SaveSessionSQL_unused(ByVal f As dbasql, ByVal SQLtxtFileName As String, ByVal SqlGridFilePath As String, ByVal SQLGridName As String)


    End Sub
    Private Sub SaveSessionQB_unused(ByVal f As Form, ByVal QBtxtFileName As String)


    End Sub
    Private Sub OpenSessionData_unused(ByVal sessvalues() As String, ByVal userSessDir As String)

    End Sub
    Private Sub OpenSessionDB_unused(ByVal sessvalues() As String)

    End Sub
    Private Sub OpenSessionSQL_unused(ByVal sessvalues() As String, ByVal userSessDir As String)

    End Sub
    Private Sub OpenSessionQB_unused(ByVal sessvalues() As String)
    End Sub
    Private Sub mensess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensess.Click
        ' The third argument True hides the connect dialog once a session file has been chosen.
        OpenSession(Me.stat, Me.statmsg, True)
    End Sub
    Private Sub menwint_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menwint.DropDownOpening
        Try
            Dim f As Form
            f = Me.ActiveMdiChild
            Dim btn_present As Boolean = False
            ' Reposition is offered only for a database explorer. Go-to is offered only for a data
            ' window, whose mengoto_visible decides its visibility and whose t gives its text.
            If TypeOf f Is dbatab Then
                menrepos.Visible = True
                btn_present = True
            Else
                menrepos.Visible = False
            End If
            If TypeOf f Is dbadata Then
                Dim t As String = ""
                mengoto.Visible = CType(f, dbadata).mengoto_visible(t)
                mengoto.Text = t
                btn_present = True
            Else
                mengoto.Visible = False
            End If
            ' The separator shows whenever the active child is a database explorer or a data
            ' window, even if mengoto_visible returned False.
            tss3.Visible = btn_present

        Catch e1 As Exception
        End Try
    End Sub

    Private Sub mengoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mengoto.Click
        Try
            ' Does nothing unless the active child is a data window.
            If TypeOf Me.ActiveMdiChild Is dbadata Then
                Dim g As dbadata
                g = CType(Me.ActiveMdiChild, dbadata)
                g.mengotosql_click()
            End If
        Catch e1 As Exception
        End Try
    End Sub
    Function AreChildrenMaximized() As Boolean
        Exit Function
    End Function
    Sub Unused_SetChildWindowState(ByVal f As Form)
    End Sub
    Public Sub init_windowlist_toolbar()
        ' The XP toolbar style is read from settings under the Toolbars section before the strip
        ' is initialised.
        Dim s As String = "Toolbars", t As String = "XPStyle", u As String = "x"
        opt_use_xp_toolbar = Get_Setting(s, t, u, False, False)
        init_ts_simple(Me.ts)
        ' This local ts hides the form's ts field, which is why the strip is named through Me.ts.
        ' The dropdown is image-only, 30 pixels wide, named "x" and hidden.
        Dim ts As ToolStripDropDownButton = add_toolbar_dropdown(Me.ts, "", "aqt", "", True, 0, "aqt", False)
        ts.Name = "x"
        ts.Width = 30
        ts.AutoSize = False
        ts.ShowDropDownArrow = True
        ts.ImageAlign = ContentAlignment.MiddleLeft
        ts.Alignment = ToolStripItemAlignment.Left
        ts.TextAlign = ContentAlignment.MiddleLeft
        ts.DisplayStyle = ToolStripItemDisplayStyle.Image
        ts.Visible = False
        ' Its buttontag holds no form. textsize 0 and originalsize 30 match the fixed width set
        ' above.
        Dim b As New buttontag(Nothing)
        ts.Tag = b
        b.textsize = 0
        b.originalsize = 30
        AddHandler ts.DropDownItemClicked, AddressOf ts_dropdown_item_clicked
        AddHandler ts.DropDownOpening, AddressOf ts_downdropdown_opening

        ' set_windowlist_icon runs last, after the dropdown and its handlers exist.
        Me.set_windowlist_icon()
    End Sub
    Public Sub LoadContactLicenseServerRunThread_unused()
    End Sub
    Public Sub ContactLicenseServer()
    End Sub
    ''' <summary>
    ''' GetDataForms, GetSQLForms, GetQBForms and GetDBExplorerForms each return a new Collection in
    ''' MdiChildren order. It is empty when no child of that type is open, and VB Collections are
    ''' indexed from 1.
    ''' </summary>
    Function GetDataForms() As Collection
        Dim c As New Collection
        Dim f As Form
        For Each f In Me.MdiChildren
            If TypeOf f Is dbadata Then
                Dim a As dbadata
                a = CType(f, dbadata)
                c.Add(a)
            End If
        Next
        Return c
    End Function
    Function GetSQLForms() As Collection
        Dim c As New Collection
        Dim f As Form
        For Each f In Me.MdiChildren
            If TypeOf f Is dbasql Then
                Dim a As dbasql
                a = CType(f, dbasql)
                c.Add(a)
            End If
        Next
        Return c
    End Function
    Function GetQBForms() As Collection
        Dim c As New Collection
        Dim f As Form
        For Each f In Me.MdiChildren
            If TypeOf f Is dbagui Then
                Dim a As dbagui
                a = CType(f, dbagui)
                c.Add(a)
            End If
        Next
        Return c
    End Function
    Function GetDBExplorerForms() As Collection
        Dim c As New Collection
        Dim f As Form
        For Each f In Me.MdiChildren
            If TypeOf f Is dbatab Then
                c.Add(f)
            End If
        Next
        Return c
    End Function
    ''' <summary>
    ''' Keeps overwriting its result while it scans, so it returns the last database explorer in
    ''' MdiChildren order, or Nothing when none is open.
    ''' </summary>
    Public Function GetLastDBExplorerForm() As dbatab
        Dim DBExplorer As dbatab = Nothing
        Dim f As Form
        For Each f In Me.MdiChildren
            If TypeOf f Is dbatab Then
                DBExplorer = CType(f, dbatab)
            End If
        Next
        Return DBExplorer
    End Function
    Public Function GetFormsForDatabase(ByVal db As AQTDatabase) As Collection
        Dim c As New Collection
        Return c
    End Function
    Private Sub menselclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselclose.Click
        ' Does the same as the Close menu, acting on the active child.
        menclose_Click(Nothing, Nothing)
    End Sub

End Class
