' Runs the main window's window-list toolbar and the child windows it tracks. Each child form is
' tied to a toolbar item whose Tag holds a buttontag pointing back at the form, and lookups in
' both directions go through that tag. The finder routines either reuse a free child window or
' create one, register a button for it and size the button from its caption. Unloading a form
' removes its button, and when one toolbar item remains the program may exit or reopen the connect
' screen. Other routines push font changes to every data window and store display options as one
' packed string.
Imports Syncfusion

Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form
    Public Sub save_dbamdi_options()
        ' Fields are joined without separators in a fixed order, so the "00" format gives the
        ' caption width a fixed two-character field (8 becomes "08").
        Save_Setting("Options", "Main", CStr(oldoptmdialign) & CStr(optmdisize) & set_yn(optmwrap) & set_yn(opt_display_windowlist_icon) & set_yn(optmdishrink) & CStr(optmdicap) & VB6Format(opt.taskbar_cap_width.value, "00") & CStr(optmdialign))
    End Sub
    Public Sub set_windowlist_icon()
        Me.menwin.Checked = opt_display_windowlist_icon
        ' The toolbar item keyed "x" follows the same option as the menu check, and button widths
        ' are recalculated because the set of visible items changed.
        Me.ts.Items("x").Visible = opt_display_windowlist_icon
        set_button_widths()
    End Sub
    ''' <summary>
    ''' Reuses an open dbaoraout window already bound to this database; otherwise a new one is
    ''' created and bound with setvars before it is shown and activated.
    ''' </summary>
    Public Sub show_oracle_dbms(ByRef db As AQTDatabase)
        On Error GoTo L1
        Dim f0 As dbaoraout
        For Each f As Form In My.Application.OpenForms
            If f.Name = "dbaoraout" Then
                f0 = f
                ' A dbaoraout for a different database is skipped, and the code after the loop
                ' replaces f0 with a new form.
                If Equals(f0.db, db) Then
                    GoTo L0
                End If
            End If
        Next
        f0 = New dbaoraout
        f0.setvars(db)
L0:
        f0.Show()
        f0.Activate()
        Exit Sub
L1:
        err_msg_simple("show_oracle_dbms", Err().Description)
    End Sub
    ''' <summary>
    ''' Joins the captions of open forms whose names start with "adm", one per line through concat,
    ''' and returns an empty string when none are open.
    ''' </summary>
    Public Function get_admin_windows() As String
        On Error Resume Next
        get_admin_windows = ""
        For Each f As Form In My.Application.OpenForms
            If strLeft(f.Name, 3) = "adm" Then
                get_admin_windows = concat(get_admin_windows, f.Text, vbCrLf)
            End If
        Next
    End Function
    ''' <summary>
    ''' With no saved entry, shows the connect form, either embedded in this window (ShowInPanel) or
    ''' as a modal dialog. With an entry, it connects directly through do_connect.
    ''' </summary>
    Public Overloads Sub database_connect(Optional ByRef recdbs As DB_list_type = Nothing, Optional ByVal newconnect As Boolean = False, Optional ByVal ShowInPanel As Boolean = False)
        Try
            Dim msg As String = ""
            If dbug Then mod_trace("Timing - about to connect")
            ' newtab is cleared before every connect attempt, whichever branch runs.
            newtab = Nothing
            If recdbs Is Nothing Then
                If ShowInPanel Then
                    dbaconnect2.dbamdi_subform = True
                    dbaconnect2.TopLevel = False
                    dbaconnect2.Width = 800
                    dbaconnect2.Height = 600
                    ' TopLevel is set to false before Parent is assigned, because WinForms rejects
                    ' a top-level form as a child control. The 800x600 size is set before
                    ' Signon_Size adjusts it.
                    dbaconnect2.Parent = Me
                    dbaconnect2.FormBorderStyle = FormBorderStyle.None
                    Signon_Size(dbaconnect2)
                    dbaconnect2.Show()
                Else
                    dbaconnect2.dbamdi_subform = False
                    ' Parent is cleared and TopLevel restored before ShowDialog, which requires a
                    ' top-level form.
                    dbaconnect2.Parent = Nothing
                    dbaconnect2.TopLevel = True
                    dbaconnect2.FormBorderStyle = FormBorderStyle.Sizable
                    dbaconnect2.ShowDialog()
                End If
            Else
                ' An entry with no connect string passes server, user, decoded password and
                ' database separately. Otherwise the connect string and the database field carry
                ' the connection.
                If recdbs.connect_string = "" Then
                    msg = do_connect("", recdbs.dbs, recdbs.uid, do_dec(recdbs.pwd), recdbs.database, recdbs.prompt_type, Me, , , , recdbs.oracle_priv)
                Else
                    msg = do_connect(recdbs.connect_string, recdbs.database, "", "", "", recdbs.prompt_type, Me)
                End If
                ' do_connect returns an empty string on success; any other text is its error,
                ' shown together with the server name.
                If msg <> "" Then MsgBox("Error connecting to " & recdbs.dbs & vbCrLf & msg)
            End If
        Catch ex As Exception
            err_msg_simple("database_connect", ex)
        End Try
    End Sub
    Public Overloads Sub do_unload(ByRef f As Form)
        Try
            Dim tsitem As ToolStripItem = GetButtonFromForm(f)
            If tsitem IsNot Nothing Then
                Me.ts.Items.Remove(tsitem)
                check_toolbar_size_ts()
            End If
            ' DoEvents lets queued window messages run before the remaining item count is checked.
            Application.DoEvents()
            ' A single remaining toolbar item is treated as no child windows open. With this
            ' option on, positions are saved and End stops the process at once.
            If opt.close_when_all_windows_closed.value And ts.Items.Count = 1 Then
                window_save_positions()
                End
            End If
            set_caption()
            ' Otherwise, unless the program is closing or a session is being opened, the connect
            ' screen is reopened inside the main window.
            If ts.Items.Count = 1 And ClosingAQT = False And OpeningSession = False Then
                database_connect(Nothing, False, True)
            End If
        Catch ex As Exception
            'do nothing - error could be thrown if button is being closes at the same time as closing the adm window (e.g. when using a mouse macro)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Normal when the button's tag does not lead to a form.
    ''' </summary>
    Public Function get_window_state(ByRef button As ToolStripButton) As System.Windows.Forms.FormWindowState
        Dim frm As Form = GetFormFromButton(button)
        If frm IsNot Nothing Then
            Return frm.WindowState
        Else
            Return FormWindowState.Normal
        End If
    End Function
    ''' <summary>
    ''' With getnew false, an existing dbadata window can be reused if it is not locked, not in
    ''' update mode and has no row window open. When linkdatawindow is on, it must also have no sql
    ''' or gui window linked.
    ''' </summary>
    Public Function getform(ByRef getnew As Boolean, ByRef shortname As String, ByRef longname As String, ByRef button_caption As String, parent_button_id As String) As dbadata
        On Error GoTo L1
        'set getnew to true to make sure always get a new data entry window. If getnew is false then we reuse a data window that exists but
        'which has no queries, sql or gui windows linked to it.
        Dim ok As Boolean
        Dim f1 As dbadata, frm As Form
        Dim tbutt As ToolStripButton
        If getnew = False Then
            For Each frm In MdiChildren
                If frm.Name = "dbadata" Then
                    f1 = frm
                    If opt.linkdatawindow.value Then
                        ok = (f1.dbadata_dbasql Is Nothing And f1.dbadata_dbagui Is Nothing)
                    Else
                        ok = True
                    End If
                    If Not f1.dbadata_locked And Not f1.upd_mode And Not f1.dbarow_window_open And ok Then
                        getform = frm
                        Dim tsitem As ToolStripItem = GetButtonFromForm(f1)
                        If tsitem IsNot Nothing Then
                            tbutt = tsitem
                        Else
                            ' A reusable window that has no toolbar button is returned without any
                            ' change to its caption or tooltip.
                            Return getform
                        End If
                        GoTo L0
                    End If
                End If
            Next
        End If
        getform = New dbadata
        ' dbadata_seq grows with each new data window and is passed to add_button, which also
        ' fills getform.sbutt.
        dbadata_seq = dbadata_seq + 1
        getform.button_id = add_button(getform, "table", button_caption, "G", dbadata_seq, getform.sbutt, parent_button_id)
        tbutt = getform.sbutt
L0:
        ' Both reused and new windows reach this point: the caption is truncated, the tooltip is
        ' set to shortname and the bar is resized.
        set_button_caption(tbutt, button_caption, False)
        tbutt.ToolTipText = shortname
        check_toolbar_size_ts()
        Exit Function
L1:
        ' After the error is reported, the function returns whatever getform held, possibly
        ' Nothing.
        err_msg_simple("getform", Err().Description)
    End Function
    ''' <summary>
    ''' Unless ignoremaxwidth is set, the text is cut to taskbar_cap_width characters. The width is
    ''' 20 pixels plus the measured text, plus 20 more when the close-button option is on. For
    ''' example, text measuring 60 px gives 80, or 100 with the close button, at a fixed height of
    ''' 20.
    ''' </summary>
    Public Sub set_button_caption(ByVal sbutt As System.Windows.Forms.ToolStripItem, ByVal caption As String, Optional ByVal ignoremaxwidth As Boolean = False)
        If ignoremaxwidth Then
            sbutt.Text = caption
        Else
            sbutt.Text = Strings.Left(caption, opt.taskbar_cap_width.value)
        End If
        ' Only items tagged with a buttontag are resized; other items just get the new text.
        If TypeOf (sbutt.Tag) Is buttontag Then
            Dim btag As buttontag = sbutt.Tag
            Dim sz As Size = TextRenderer.MeasureText(sbutt.Text, ts.Font)
            btag.textsize = sz.Width
            btag.originalsize = 20 + btag.textsize
            If opt.WindowListBarCloseButton.value Then btag.originalsize += 20
            sbutt.Size = New System.Drawing.Size(btag.originalsize, 20)
            set_button_widths()
        End If
    End Sub
    ''' <summary>
    ''' Returns the first open form with that exact name, or Nothing when no form matches.
    ''' </summary>
    Public Function getform_with_name(ByRef form_name As String) As Form
        On Error Resume Next
        Dim frm As Form = Nothing
        For Each f As Form In My.Application.OpenForms
            If f.Name = form_name Then
                frm = f
                Return frm
            End If
        Next
        Return frm
    End Function
    ''' <summary>
    ''' Unless getnew or the newsqlwindow option is set, returns the first dbasql window, or the
    ''' first one with no data window when linking is on. Otherwise it creates a window numbered one
    ''' above the highest existing number.
    ''' </summary>
    Public Function getsqlform(Optional ByRef getnew As Boolean = False, Optional ByRef cancreatenew As Boolean = True) As dbasql
        getsqlform = Nothing
        Dim seq As Short, maxseq As Short
        Dim f As Form, sql As dbasql
        If getnew = False And opt.newsqlwindow.value = False Then
            'try to find a sql form with no data form link
            For Each f In MdiChildren
                If f.Name = "dbasql" Then
                    getsqlform = f
                    ' Exit Function leaves this form as the result; a linked form falls through
                    ' and the search continues.
                    If opt.linkdatawindow.value = False Or getsqlform.dbasql_dbadata Is Nothing Then Exit Function
                End If
            Next
        End If
        ' The loop can leave a linked form in getsqlform, so the result is reset before creating a
        ' new one.
        getsqlform = Nothing
        ' With cancreatenew false, Nothing is returned when no window could be reused.
        If cancreatenew = False Then Exit Function
        getsqlform = New dbasql
        'now get the max seq number
        maxseq = 0
        ' Windows numbered 1 and 3 give the new one 4, and with none open it gets 1, so gaps are
        ' not refilled.
        For Each f In MdiChildren
            If f.Name = "dbasql" Then
                sql = f
                seq = sql.dbasql_num
                If seq > maxseq Then maxseq = seq
            End If
        Next
        getsqlform.dbasql_num = maxseq + 1
    End Function
    ''' <summary>
    ''' Applies the same reuse rule as getsqlform to dbagui windows, checking the dbadata_form link,
    ''' and gives new windows no number.
    ''' </summary>
    Public Function getguiform(Optional ByRef getnew As Boolean = False, Optional ByRef cancreatenew As Boolean = True) As dbagui
        getguiform = Nothing
        If getnew = False And opt.newguiwindow.value = False Then
            Dim f As Form
            'try to find a gui form with no data form link
            For Each f In MdiChildren
                If f.Name = "dbagui" Then
                    getguiform = f
                    If opt.linkdatawindow.value = False Or getguiform.dbadata_form Is Nothing Then Exit Function
                End If
            Next
        End If
        If cancreatenew Then getguiform = New dbagui Else getguiform = Nothing
    End Function
    ''' <summary>
    ''' Clears dbasql_form on every gui window that points at this sql window, so none of them keeps
    ''' a reference to it.
    ''' </summary>
    Public Sub CloseSQLLinkToGuiWindow(ByVal fsql As dbasql)
        Dim fg As dbagui
        Dim f As Form
        For Each f In MdiChildren
            If f.Name = "dbagui" Then
                fg = f
                If Equals(fg.dbasql_form, fsql) Then
                    fg.dbasql_form = Nothing
                    fg = Nothing
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does the same for data windows' dbadata_dbasql links, and any exception is swallowed.
    ''' </summary>
    Public Sub CloseSQLLinkToDataWindow(ByVal fsql As dbasql)
        Try
            Dim fd As dbadata, fo As Form
            For Each fo In GetDataForms()
                fd = fo
                If Equals(fd.dbadata_dbasql, fsql) Then
                    fd.dbadata_dbasql = Nothing
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The buttontag stored in the button's Tag carries the owning form in its f field.
    ''' </summary>
    Public Function GetFormFromButton(ByVal tb As System.Windows.Forms.ToolStripButton) As Form
        If (TypeOf tb.Tag Is buttontag) Then
            Return (CType(tb.Tag, buttontag)).f
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Scans the toolbar in order and returns the first item whose buttontag refers to f, or
    ''' Nothing.
    ''' </summary>
    Public Function GetButtonFromForm(ByVal f As Form) As ToolStripItem
        For Each tsi As ToolStripItem In ts.Items
            If tsi.Tag IsNot Nothing Then
                If (TypeOf tsi.Tag Is buttontag) Then
                    Dim btag As buttontag = tsi.Tag
                    If Equals(btag.f, f) Then
                        Return tsi
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function
    Public Sub unused_closefindform()
    End Sub
    ''' <summary>
    ''' A form counts as active for as long as it still has a button on the bar.
    ''' </summary>
    Public Function is_form_active(ByRef f As Form) As Boolean
        Dim tsitem As ToolStripItem = GetButtonFromForm(f)
        Return (tsitem IsNot Nothing)
    End Function
    Public Sub unused_register_sg20()
    End Sub
    Public Sub resize_buttons()

    End Sub
    ''' <summary>
    ''' Checks only the button whose tag refers to f and unchecks all others. With system colours
    ''' on, the checked one uses highlight text. keypress_Renamed stays True for the length of the
    ''' update.
    ''' </summary>
    Private Sub set_button_checked_ts(ByRef f As Form)
        keypress_Renamed = True
        For Each tsi As ToolStripItem In ts.Items
            If (TypeOf tsi.Tag Is buttontag) Then
                If (TypeOf tsi Is ToolStripButton) Then
                    Dim tsb As ToolStripButton = tsi
                    Dim btag As buttontag = tsi.Tag
                    tsb.Checked = Equals(btag.f, f)
                    If opt IsNot Nothing Then
                        If opt.UseSystemColors.value Then
                            If tsb.Checked Then
                                tsb.ForeColor = SystemColors.HighlightText
                            Else
                                tsb.ForeColor = SystemColors.WindowText
                            End If
                        End If
                    End If
                End If
            End If
        Next
        keypress_Renamed = False
    End Sub
    ''' <summary>
    ''' With an empty toolbar, the caption shows the welcome text and version; otherwise it shows
    ''' the database name, or a default when db is missing or its name is empty. menopt is visible
    ''' only with exactly one item and menconnect only with more than one, so neither shows on an
    ''' empty bar.
    ''' </summary>
    Public Overloads Sub set_caption(Optional ByRef db As AQTDatabase = Nothing)
        Try
            Dim msg As String
            If ts.Items.Count = 0 Then
                msg = "Welcome to " & AQT_Version(True)
            Else
                If db Is Nothing Then
                    msg = "AQT"
                Else
                    msg = db.name
                    If db.name = "" Then msg = "AQT"
                End If
            End If
            Me.Text = msg
            menopt.Visible = (ts.Items.Count = 1)
            menconnect.Visible = (ts.Items.Count > 1)
        Catch ex As Exception
            err_msg_simple("dbamdi > set_caption: ", ex.Message)
        End Try
    End Sub
    Public Sub set_dbadata_caption(ByRef f As dbadata, ByRef shortname As String, ByRef button_caption As String)
        f.SetButtonCaption(button_caption, shortname)
    End Sub
    ''' <summary>
    ''' Calls setfont on each dbatab child window.
    ''' </summary>
    Public Sub set_dbexplorer_font()
        'this is for the data entry list screen
        On Error Resume Next
        Dim f As Form, f0 As dbatab
        For Each f In MdiChildren
            If f.Name = "dbatab" Then
                f0 = f
                f0.setfont()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the option values for font name, size and script to each form from GetDataForms.
    ''' </summary>
    Public Sub set_dbadata_font()
        'set the font for all data form objects
        Dim f As dbadata
        For Each f In GetDataForms()
            f.change_font(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value)
        Next
    End Sub
    Public Sub set_dbadata_captionfont()
        'set the font for all data form objects
        Dim f As dbadata
        For Each f In GetDataForms()
            f.set_caption_font()
        Next
    End Sub
    ''' <summary>
    ''' Sets reapply_colwidths_on_refresh to False on each data window; errors are ignored.
    ''' </summary>
    Public Sub reset_dbadata_colwidths()
        'reset all the column widths so that the data form column widths are
        'adjusted to fit the new font
        On Error Resume Next
        Dim f As dbadata
        For Each f In GetDataForms()
            f.reapply_colwidths_on_refresh = False
        Next
    End Sub
    Public Sub set_style()

    End Sub
    ''' <summary>
    ''' Activating a window only updates which toolbar button is checked.
    ''' </summary>
    Public Sub setactive(ByVal f As System.Windows.Forms.Form)
        set_button_checked_ts(f)
    End Sub
    ''' <summary>
    ''' Close raises the closing events first; End then terminates the process whatever they did.
    ''' </summary>
    Public Sub unloadall()
        Me.Close()
        End
    End Sub
    ''' <summary>
    ''' Resets the keypress flag, toolbar style and display mode to zero.
    ''' </summary>
    Private Sub MDIForm_Initialize_Renamed()
        keypress_Renamed = False
        tbstyle = 0
        displaymode = 0
    End Sub
End Class
