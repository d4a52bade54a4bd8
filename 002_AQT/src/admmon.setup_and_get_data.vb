' Loads and shows monitor data for the admin monitor form: a main grid (xgMon), a right-hand
' detail grid (xgDet) and a bottom grid fed by get_data_sub. show_entry loads one action's
' definition, rebuilds the side lists, buttons and menus through setup_window, then fills the main
' grid through get_data. setup_action_mon builds the toolbar from the configured "mon" actions and
' opens the first one. Selecting a main-grid row feeds its cell values as parameters into the
' sub-queries. The flags xgmon_loading and xgmon_sorting, and dbs_closed through is_connected,
' stop detail loads while the main grid is being rebuilt or no connection exists.
Imports Microsoft.VisualBasic.FileIO
Imports Xceed.Grid
Imports Xceed.Utils.Data
Imports System.ComponentModel
Imports System.Data.Common
Imports Microsoft.Win32
Imports Syncfusion.Windows.Forms.Edit
Imports System.ComponentModel.Design

Partial Friend Class admmon
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the detail grid for the entry selected in lstdet, using the current main-grid row as
    ''' the parameter source. setupgrid asks get_data_sub to rebuild the grid's columns as well as
    ''' its rows.
    ''' </summary>
    Private Sub get_data_det(ByRef setupgrid As Boolean)
        Dim i As Integer
        Dim ls_itm As ListItemObj
        Dim j As Short
        Dim admmonobj As admmonobj

        On Error GoTo getdata_d_err
        If adm Is Nothing Then Exit Sub
        ' Detail loads are skipped while get_data is repopulating xgMon, because the current row
        ' is cleared and reset during that time.
        If xgmon_loading Or xgmon_sorting Then Exit Sub
        If lstdet.SelectedIndex < 0 Then Exit Sub
        If xgMon.DataRows.Count < 1 Then Exit Sub
        If xgMon.CurrentRow Is Nothing Then Exit Sub
        If Not is_connected() Then Exit Sub

        ls_itm = lstdet.SelectedItem
        With conr
            ' Keeps the right-hand context menu in step with the list: only the entry whose index
            ' equals lstdet.SelectedIndex stays checked. This relies on setup_window adding menu
            ' items and list items in the same order.
            For j = 0 To .DropDownItems.Count - 1
                CType(.DropDownItems(j), ToolStripMenuItem).Checked = (j = lstdet.SelectedIndex)
            Next
        End With
        admmonobj = ls_itm.Data
        admdet = admmonobj.monobj
        If admdet Is Nothing Then Exit Sub

        ' No editor control is passed, so get_data_sub sets pop_dyn to False and always shows the
        ' grid again at the end.
        get_data_sub(xgDet, admmonobj, setupgrid, admdet, i, Nothing)

        grid_set_colmgr_mousedown_event(xgDet, AddressOf xgdet_colmgr_MouseDown)
        Exit Sub
getdata_d_err:
        err_msg_simple("admmon_getdata_d", Err.Description)
    End Sub
    ''' <summary>
    ''' Runs one sub-query set into grid xg. Values from the current xgMon row become adm's
    ''' parameters, which are then used to resolve up to four SQL statements. When admsub is
    ''' Nothing, the single query text admm.Query is used instead of a section definition.
    ''' </summary>
    Private Sub get_data_sub(ByRef xg As GridControl, ByVal admm As admmonobj, _
                             ByRef setupgrid As Boolean, ByRef admsub As admobj, _
                             ByRef trow As Integer, _
                             ByRef ec As EditControl)
        Dim [single] As Boolean
        Dim only_exact As Boolean
        Dim is_valid As Boolean
        Dim pop_dyn As Boolean
        Dim sql As String
        Dim p As String
        Dim s(4) As String
        Dim c As Short
        Dim r As Short
        Dim section As admsection
        Dim admparm As admparm
        Dim dr As DataRow

        On Error GoTo get_data_sub_err
        If Not is_connected() Then Exit Sub
        If admsub Is Nothing Then
            [single] = True
            pop_dyn = False
            sql = admm.Query
        Else
            section = admsub.sections(1)
            [single] = (section.style = "sing")
            ' Dynamic population only applies when the section style is "sql" and an editor
            ' control was supplied. In that case results go to ec and the grid stays hidden (see
            ' GetDataSubExit).
            pop_dyn = (section.style = "sql" And Not ec Is Nothing)
            sql = ""
        End If

        ' The detail grid is always single-style. p only names the grid ("right" or "bottom") in
        ' the error message below.
        If xg.Name = "xgDet" Then
            [single] = True
            p = "right"
        Else
            p = "bottom"
        End If

        xg.Visible = False

        ' Columns are rebuilt only on request or when the grid has none yet. Later refreshes reuse
        ' the existing layout.
        If setupgrid Or xg.Columns.Count = 0 Then
            adm_setup_grid_mult_xg(db, xg, admsub, 3, ToolStripStatusLabel1, Nothing, True, [single], abortbutton, False, False)
            If Not ec Is Nothing Then ec.Visible = pop_dyn
            With xg
                .BorderStyle = BorderStyle.None
                .RowSelectorPane.Visible = False
                .ReadOnly = True
            End With
        End If
        dr = xgMon.CurrentRow

        'Get the parms into an array of strings
        For c = 1 To xgMon.Columns.Count
            If adm.ParmOK(c) Then
                admparm = adm.Parameters(c)
                If Not dr.Cells(c - 1).Value Is Nothing Then
                    admparm.Value = dr.Cells(c - 1).Value.ToString
                End If
            End If
        Next c
        ' Splits the comma-separated parameter list of the monitor object into s. Only slots 1 to
        ' 4 are read below.
        splitup_line_simple(admm.Parms, ",", 4, s, True)

        'Now use the parms to resolve the sql statements
        For r = 1 To 4
            ' Each resolved statement replaces admsub's entry r, so the sub-object always carries
            ' SQL built from the current row's values.
            admsub(r) = adm_gen_sql_obj(db, s(r), adm, only_exact, is_valid)
        Next

        ToolStripStatusLabel1.Text = "Populating data"
        Cursor.Current = Cursors.WaitCursor

        If Not ec Is Nothing Then ec.Text = ""
        xg.Visible = False
        adm_populate_grid_mult_xg(db, xg, admsub, Nothing, ToolStripStatusLabel1, Nothing, True, "", sql, [single], True, admm.Where, pop_dyn, ec, False, abortbutton, False)

        'Catch any error
        If Not errmsg = "" Then
            errmsg = errmsg + check_errmsg()
            ToolStripStatusLabel1.Text = errmsg
            MsgBox("Error displaying data for " & p & " grid" & vbCrLf & errmsg)
        End If
GetDataSubExit:
        ' A runtime error jumps here too, so visibility and the cursor are restored on both the
        ' normal and the error path.
        If Not pop_dyn Then xg.Visible = True
        Cursor.Current = Cursors.Default
        Exit Sub
get_data_sub_err:
        err_msg_simple("admmon_getdata_sub", Err.Description)
        Resume GetDataSubExit
        Resume Next
    End Sub

    Private Sub licmsg()
        MsgBox("As you are not licensed for the Extended Edition of AQT, your use of this window is limited", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Switches the form to pass_db. Within the same database group, only the data is refreshed. A
    ''' different group also brings a new background colour, flags visibility and action toolbar.
    ''' The status label is updated even when pass_db is already the current database.
    ''' </summary>
    Private Sub set_database(Optional ByRef pass_db As AQTDatabase = Nothing)
        Try
            If pass_db Is Nothing Then Exit Sub

            statdb.Text = pass_db.name
            If Object.Equals(pass_db, db) Then Exit Sub

            dbs_closed = False
            If Not db Is Nothing Then
                ' Same group means the same action definitions, so the toolbar is kept and only
                ' get_data re-runs the current query against the new database.
                If Object.Equals(db.db_group, pass_db.db_group) Then
                    db = pass_db
                    get_data(True)
                    Dim tit As String
                    If Not adm Is Nothing Then tit = adm.title : do_caption(tit)
                    Exit Sub
                End If
            End If

            db = pass_db
            dbg = db.db_group

            Me.BackColor = opt.backcolor(db)
            ' The monitor flags control and the switch note are shown only for databases whose
            ' aqt_type is "D".
            monflags.Visible = (db.aqt_type = "D")
            setup_action_mon()
            If db.aqt_type = "D" Then
                ToolStripStatusLabel1.Text = "Note: to see full information you will need to switch on a number of DB2 Monitor Switches"
            End If

        Catch ex As Exception
            err_msg_simple("admmon > set_database: ", ex.Message)
        End Try

    End Sub

    Private Sub set_con_visible()
        ' A context dropdown is shown only when it has entries and its panel is not collapsed.
        conr.Visible = CBool(conr.DropDownItems.Count > 0 And Not SplitContainer1.Panel2Collapsed)
        conb.Visible = CBool(conb.DropDownItems.Count > 0 And Not SplitContainer2.Panel2Collapsed)
    End Sub

    ''' <summary>
    ''' Returns False and warns the user when dbs_closed is set. Every data-loading routine checks
    ''' this before querying.
    ''' </summary>
    Private Function is_connected() As Boolean
        is_connected = Not dbs_closed
        If dbs_closed Then MsgBox("No database connection", MsgBoxStyle.Exclamation)
    End Function

    Private Sub setup_grid_xg(ByRef xg As GridControl)
        grid_setup_xg(xg, True, True, "simple")
        set_font_xg(xg, opt.db_fontname(db), opt.db_fontsize(db), , True)
    End Sub

    ''' <summary>
    ''' Rebuilds the detail list, bottom list, their context menus and the command buttons from
    ''' adm.MonObjs. Objects whose ShowIf condition fails for the current database are skipped. A
    ''' panel with no entries is collapsed and its menus disabled.
    ''' </summary>
    Private Sub setup_window(ByRef adm As admobj)

        On Error GoTo setup_window_err
        setting_up_window = True
        lstdet.Items.Clear()
        lstbot.Items.Clear()
        Dim nbutt As Short = 0
        Dim i As Short

        For i = 0 To 2
            combutt(i).Visible = False
        Next
        conr.DropDownItems.Clear()
        conb.DropDownItems.Clear()
        Dim admmonobj As admmonobj
        ' Each object's montype decides where it goes: "item" to the bottom list, "det" to the
        ' detail list, "butt" to a command button. Any other value is ignored.
        For Each admmonobj In adm.MonObjs
            'Check if this monitor object should be displayed
            If Not admmonobj.ShowIf = "" Then
                If Not adm_showif(db, admmonobj.ShowIf) Then GoTo nextmenitem
            End If

            'Create the menu caption
            Dim menitem As String = admmonobj.Caption
            If menitem = "" And Not admmonobj.monobj Is Nothing Then
                menitem = admmonobj.monobj.title
            End If

            'What sort of mon object is it?
            Select Case admmonobj.montype
                Case "item"
                    'This item goes into the bottom grid
                    Dim li As New ListItemObj(menitem, admmonobj)
                    lstbot.Items.Add(li)

                    Dim tsi As New ToolStripMenuItem
                    Me.conb.DropDownItems.Add(tsi)
                    ' Bottom menu items show the list index after the caption. For example, the
                    ' third bottom entry "Locks" becomes "Locks 2", and its Tag holds 2.
                    tsi.Text = menitem & " " & (lstbot.Items.Count - 1)
                    tsi.Tag = lstbot.Items.Count - 1

                Case "det"
                    'It's a det object - goes in the top listbox
                    Dim li As New ListItemObj(menitem, admmonobj)
                    lstdet.Items.Add(li)

                    Dim tsi As New ToolStripMenuItem
                    Me.conr.DropDownItems.Add(tsi)
                    tsi.Text = menitem
                    tsi.Tag = lstdet.Items.Count - 1

                Case "butt"
                    'It's a button
                    nbutt = nbutt + 1
                    ' Buttons are placed left to right with 10-pixel gaps. If the first button is
                    ' at Left 10 and 80 wide, the second goes at 100. The first button's
                    ' ButtsAtTop setting docks the whole panel at top or bottom.
                    combutt(nbutt - 1).Text = menitem
                    combutt(nbutt - 1).Tag = admmonobj
                    combutt(nbutt - 1).Visible = True
                    combutt(nbutt - 1).AutoSizeMode = (Windows.Forms.AutoSizeMode.GrowOnly)
                    combutt(nbutt - 1).AutoSize = True
                    If admmonobj.ButtsAtTop Then combutt(nbutt - 1).Top = 5
                    If nbutt = 1 Then
                        If admmonobj.ButtsAtTop Then
                            pnlbutt.Dock = DockStyle.Top
                        Else
                            pnlbutt.Dock = DockStyle.Bottom
                        End If
                        combutt(nbutt - 1).Left = 10
                    Else
                        combutt(nbutt - 1).Left = combutt(nbutt - 2).Left + combutt(nbutt - 2).Width + 10
                    End If

            End Select
nextmenitem:
        Next

        Dim licenced As Boolean = conr.DropDownItems.Count > 0
        SplitContainer1.Panel2Collapsed = Not licenced
        menright.Enabled = licenced
        If licenced Then menright.Checked = True
        _mencust_1.Enabled = licenced

        licenced = conb.DropDownItems.Count > 0
        SplitContainer2.Panel2Collapsed = Not licenced
        menbot.Enabled = licenced
        If licenced Then menbot.Checked = True
        _mencust_2.Enabled = licenced

        pnlbutt.Visible = (nbutt > 0)
        ' Selecting index 0 here happens while setting_up_window is True.
        If lstdet.Items.Count > 0 Then lstdet.SelectedIndex = 0
        If lstbot.Items.Count > 0 Then lstbot.SelectedIndex = 0

        set_con_visible()
        setting_up_window = False
        Exit Sub
setup_window_err:
        err_msg_simple("setup_window", Err.Description)
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Public set-up entry point: prepares the form and main grid, applies the current database and
    ''' action toolbar, and starts auto-refresh.
    ''' </summary>
    Public Sub setvars()
        Dim d As String
        Try
            Call SetUpForm()

            Call grid_setup_xg(xgMon, True, True, "simple")

            ' db is passed as itself, so set_database only updates the status label here.
            ' setup_action_mon is therefore called explicitly on the next line.
            set_database(db)
            Call setup_action_mon()

            ' The refresh interval comes from the saved setting, with "30" as the default. Val
            ' turns non-numeric text into 0.
            d = Get_Setting("Settings", "monrefint", "30")
            set_autorefresh_period(CLng(Val(d)))
            Me.BackColor = opt.backcolor(db)
        Catch ex As Exception
            err_msg_simple("admmon > setvars: ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the toolbar dropdown buttons whose names start with "mon" from the actions
    ''' configured for "mon", then opens the first action found.
    ''' </summary>
    Private Sub setup_action_mon()
        Dim sectionname As String
        Dim imgname As String
        Dim tsi0 As System.Windows.Forms.ToolStripMenuItem = Nothing
        Dim tsdrop As System.Windows.Forms.ToolStripDropDownButton = Nothing
        Dim firstaction As Short
        Dim acc As Microsoft.VisualBasic.Collection
        Dim ac As admactionobj
        Dim tsi As System.Windows.Forms.ToolStripItem

        On Error GoTo setup_act_err
        If ts.Items.Count = 0 Then Exit Sub

        firstaction = 0

        ' The admin configuration is loaded on demand: first the group's main ini file, then the
        ' user's ini file (last argument True).
        If Not dbg.actions.loaded_cfg Then
            load_admin_info(db.db_group, db.adm_inifile, db, False)
            load_admin_info(db.db_group, db.adm_inifile_usr, db, True)
        End If
        For Each tsi In ts.Items
            If strLeft(tsi.Name, 3) = "mon" Then
                tsi.Text = ""
                CType(tsi, System.Windows.Forms.ToolStripDropDownButton).DropDownItems.Clear()
            End If
        Next

        acc = New Microsoft.VisualBasic.Collection
        get_actions_for_obj(db, "mon", acc)
        For Each ac In acc
            sectionname = ac.title
            imgname = admin_get_image(ac)
            If firstaction = 0 Then
                firstaction = ac.actionno
            End If
            ' Each action goes to the "mon" button whose text already matches its menu group
            ' (case-insensitive), or else claims the first blank button for that group.
            For Each tsi In ts.Items
                If strLeft(tsi.Name, 3) = "mon" Then
                    If StrComp(tsi.Text, ac.menu_group, CompareMethod.Text) = 0 Then
                        tsdrop = tsi
                        Exit For
                    ElseIf tsi.Text = "" Then
                        tsi.Text = docase(ac.menu_group, 3)
                        menu_set_image(tsi, imgname)
                        tsdrop = tsi
                        Exit For
                    End If
                End If
            Next
            sectionname = docase(ac.title, 3)
            imgname = ac.image
            tsi = add_toolbar_dropdownitem(tsdrop, sectionname, imgname, imgname, False)
            ' The Tag holds the action number, which is what show_entry later receives.
            tsi.Tag = ac.actionno
            If tsi0 Is Nothing Then
                tsi0 = tsi
            End If
        Next

        'Make all groups on the menubar with no options invisible, and those with one
        'option, no submenu
        For Each tsi In ts.Items
            If strLeft(tsi.Name, 3) = "mon" Then
                If Not tsi.Text = "" Then
                    tsdrop = tsi
                    tsdrop.Visible = True
                    ' A group with one action becomes a plain button. Its Tag takes that action's
                    ' number and its dropdown is emptied. Groups with several actions get an empty
                    ' Tag.
                    If tsdrop.DropDownItems.Count = 1 Then
                        tsdrop.ShowDropDownArrow = False
                        tsdrop.Tag = tsdrop.DropDownItems(0).Tag
                        tsdrop.DropDownItems.Clear()
                    Else
                        tsdrop.ShowDropDownArrow = True
                        tsdrop.Tag = ""
                    End If
                Else
                    tsi.Visible = False
                End If
            End If
        Next

        ' firstaction stays 0 only when no "mon" actions exist, which triggers the not-configured
        ' message.
        If firstaction > 0 Then
            Call show_entry(firstaction, tsi0)

        Else
            MsgBox("The System Monitor has not been configured for your database")
        End If
        Exit Sub
setup_act_err:
        err_msg_simple("setup_action_mon", Err.Description)
    End Sub

    ''' <summary>
    ''' Re-runs the main query into xgMon and then tries to keep the user's place. The first-cell
    ''' value of the current row is remembered and looked for again afterwards. filter_text is
    ''' passed through to the populate routine.
    ''' </summary>
    Private Sub get_data(ByRef doresize As Boolean, Optional ByVal filter_text As String = "")
        Dim dr As DataRow
        Dim s As String
        Dim [single] As Boolean
        Dim section As admsection

        Try
            If adm Is Nothing Then Exit Sub
            If Not is_connected() Then Exit Sub

            If adm.queries.Count > 0 Then

                'Keep the current row selected
                If xgMon.DataRows.Count > 0 And xgMon.Columns.Count > 0 And Not xgMon.CurrentRow Is Nothing Then
                    dr = xgMon.CurrentRow
                    ' If the current row's first cell held "1234", the row with "1234" in its
                    ' first cell is made current again after the reload.
                    s = dr.Cells(0).Value
                Else
                    s = ""
                End If

                ToolStripStatusLabel1.Text = "Populating data"
                Cursor.Current = Cursors.WaitCursor

                section = adm.sections(1)
                [single] = (section.style = "sing")

                ' xgmon_loading blocks get_data_det while rows are replaced. The current row is
                ' cleared before and after population so that no stale row is used.
                xgmon_loading = True
                xgMon.Visible = False
                Dim setnow As Boolean = True
                xgMon.CurrentRow = Nothing
                adm_populate_grid_mult_xg(db, xgMon, adm, Nothing, ToolStripStatusLabel1, Nothing, setnow, filter_text, , [single], doresize, , , , False, abortbutton, True)

                'Catch any error
                If Not errmsg = "" Then
                    errmsg = errmsg + check_errmsg()
                    ToolStripStatusLabel1.Text = errmsg
                    MsgBox("Error displaying Monitor data" & vbCrLf & errmsg)
                End If


                If doresize Then
                    ' Row heights are recalculated only on resize requests, between the database's
                    ' minimum and maximum height options.
                    grid_set_rowheights_xg(xgMon, Not xgMon.DataRowTemplate.MaxHeight = -1, opt.minheight(db), opt.maxheight(db))
                End If

                xgMon.CurrentRow = Nothing

                xgmon_loading = False
                xgmon_sorting = False

                xgMon.Visible = True

                stattime.Text = Now.ToString("HH:mm:ss")

                'If There was a current row, select it again
                If Not s = "" Then
                    For Each dr In xgMon.DataRows
                        If dr.Cells(0).Value = s Then
                            xgMon.CurrentRow = dr
                            Exit For
                        End If
                    Next dr
                End If


                ' When no matching row was found, the first visible row becomes current, so the
                ' detail grids still have a parameter source.
                If xgMon.CurrentRow Is Nothing And xgMon.DataRows.Count > 0 Then
                    xgMon.CurrentRow = get_first_visible_row(xgMon)
                End If

                grid_set_colmgr_mousedown_event(xgMon, AddressOf xgmon_colmgr_MouseDown)
                ' Handlers are attached to each newly populated row on every reload.
                For Each dr In xgMon.DataRows
                    AddHandler dr.MouseEnter, AddressOf xgMon_MouseClick
                Next
                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            err_msg_simple("admmon_getdata", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opens action actno: loads its definition, rebuilds the window and grids, and loads the main
    ''' data. Asking again for the action already shown does nothing unless do_refresh is True.
    ''' </summary>
    Private Sub show_entry(ByRef actno As Short, ByRef Item As System.Windows.Forms.ToolStripItem, Optional ByRef do_refresh As Boolean = False)

        On Error GoTo show_entry_err
        If actno_being_displayed = actno And Not do_refresh Then Exit Sub
        actno_being_displayed = actno

        ' Only ToolStripMenuItem entries can be checked. A plain toolbar button is still recorded
        ' as previtem.
        If Not previtem Is Nothing Then
            If TypeOf previtem Is ToolStripMenuItem Then CType(previtem, ToolStripMenuItem).Checked = False
        End If
        If Not Item Is Nothing Then
            If TypeOf Item Is ToolStripMenuItem Then
                CType(Item, ToolStripMenuItem).Checked = True
            End If
            previtem = Item
        End If

        ' The detail and bottom objects belong to the previous action, so all three are dropped
        ' before the new definition loads.
        adm = Nothing
        admdet = Nothing
        admbot = Nothing

        'Get the definition of this object
        adm = New admobj
        ' If get_parms fails, adm is left as Nothing. Routines such as get_data and get_data_det
        ' then exit at once.
        If Not adm.get_parms(dbg, db, actno) Then
            adm = Nothing
            MsgBox("AQT admin component cannot find the definition of object ")
            Exit Sub
        End If
        Me.do_caption(adm.title)

        lbldesc.Left = Label1.Left + Label1.Width + 35
        lbldesc.Text = adm.Desc
        lbldesc.Visible = Len(adm.Desc) > 0

        ToolStripStatusLabel1.Text = "Setup window"
        setup_window(adm)

        ' All three grids lose both their rows and their columns, so get_data_sub rebuilds the
        ' detail and bottom layouts for the new action.
        xgMon.DataRows.Clear()
        xgMon.Columns.Clear()
        xgDet.DataRows.Clear()
        xgDet.Columns.Clear()
        xgBot.DataRows.Clear()
        xgBot.Columns.Clear()

        ec.ReadOnly = False
        ec.Text = ""

        ToolStripStatusLabel1.Text = "Setup grids"

        Dim section As admsection = adm.sections(1)
        ' The main grid is built without scrollbars and with word-wrapped columns. Its single
        ' style follows the first section's "sing" style.
        adm_setup_grid_mult_xg(db, xgMon, adm, 3, ToolStripStatusLabel1, Nothing, True, section.style = "sing", abortbutton, False, True)
        xgMon.BorderStyle = BorderStyle.None
        xgMon.ScrollBars = ScrollBars.None
        For Each cm As Column In xgMon.Columns
            cm.WordWrap = True
        Next

        ToolStripStatusLabel1.Text = "Getting data"
        grid_setup_xg(xgDet, True, True, "simple")
        get_data(True)
        Exit Sub
show_entry_err:
        err_msg_simple("show_entry", Err.Description)
        Exit Sub
        Resume Next
    End Sub


End Class
