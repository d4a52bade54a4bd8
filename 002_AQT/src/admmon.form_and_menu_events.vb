Imports Xceed.Grid
Imports AQTAdv
Imports AQTDatabase
Imports Syncfusion.Windows.Forms.Edit
Imports System.Management
Imports Xceed.Utils
Imports Xceed.Grid.Collections
Imports Microsoft.Win32.TaskScheduler
Imports System.Threading
Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports Syncfusion
Imports System.Data.SqlClient

Partial Friend Class admmon
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub combutt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _combutt_2.Click, _combutt_0.Click, _combutt_1.Click
        Dim buttonclicked As Button
        Dim sql, scr_msg, msg, x As String
        Dim I As Short
        Dim ok As Boolean
        Dim scr_parm As Integer
        Dim flag1, flag2 As Boolean

        Try
            buttonclicked = eventSender

            If xgMon.DataRows.Count = 0 Then Exit Sub
            If xgMon.CurrentRow Is Nothing Then Exit Sub
            If Not (is_connected()) Then Exit Sub

            scr_msg = ""

            Dim x1 As admmonobj = buttonclicked.Tag
            sql = x1.Query
            x = x1.QueryPrompt

            ' Placeholder <I> takes the value of cell I-1 in the current row, and only where
            ' adm.ParmOK(I) holds. For example, the query "cancel <1>" on a row whose first cell
            ' is 42 becomes "cancel 42". The same value is also substituted into the prompt text.
            For I = 1 To xgMon.Columns.Count
                If adm.ParmOK(I) Then

                    Dim p As admparm = adm.Parameters(I)
                    p.Value = xgMon.DataRows(xgMon.DataRows.IndexOf(xgMon.CurrentRow)).Cells(I - 1).Value

                    msg = "<" & I & ">"
                    x = Replace(x, msg, p.Value)
                    sql = Replace(sql, msg, p.Value)

                End If
            Next I

            ' The braces are swapped for Chr(0) and Chr(1) so that adm_gen_sql_obj never sees a
            ' brace in the query text. They are put back once it returns, so braces reach the
            ' server unchanged.
            sql = Replace(sql, "{", Chr(0))
            sql = Replace(sql, "}", Chr(1))

            sql = adm_gen_sql_obj(db, sql, adm, flag1, flag2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            x = adm_gen_sql_obj(db, x, adm, flag1, flag2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)

            sql = Replace(sql, Chr(0), "{")
            sql = Replace(sql, Chr(1), "}")

            ' An empty QueryPrompt asks a yes/no question naming the first parameter's value. A
            ' prompt of "." runs the command without asking. Any other text is shown as an input
            ' prompt.
            If (x1.QueryPrompt = "") Then            ' no prompt defined
                Dim p As admparm = adm.Parameters(1) ' If no qpmpt defined then use first parameter value only
                x = "Do you really want to " & LCase(buttonclicked.Text) & " " & p.Value & "?"
                If MsgBox(x, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Exit Sub
                End If
            ElseIf x1.QueryPrompt = "." Then     ' Not defined so do not prompt, just use parameters
                ' all ok,continue on
            Else                                 ' A prompt defined
                x = InputBox(x)
                If x = "" Then Exit Sub
                ' The reply replaces <0> only after adm_gen_sql_obj has run, so the typed text
                ' goes into the command without being processed by it. An empty reply or Cancel
                ' exits before anything runs.
                sql = Replace(sql, "<0>", x)
            End If

            ' Is DB2 command?
            If Strings.Left(sql, 4) = "db2 " Then

                ' This drops the four-character "db2 " prefix. For example, "db2 force application
                ' (7)" becomes "force application (7)". ok is set without checking the outcome, so
                ' a configured refresh still follows.
                sql = Mid(sql, 5)
                run_db2_command(db, sql, ToolStripStatusLabel1, True, "", False)
                ok = True

            Else
                ' Regular run server command

                do_sql_new(db, sql, "mon>b2", opt.maxrows(db), opt.maxcol(db), Nothing, "N", ok, scr_msg, scr_parm, False, ToolStripStatusLabel1, Nothing, Nothing, False, False, True, False, False,
                       Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, abortbutton, Nothing, "", Nothing, True)

                If ok Then
                    If scr_msg = "" Then
                        scr_msg = "Command run OK"
                    End If
                End If
                ToolStripStatusLabel1.Text = scr_msg
            End If

            ' The grid is reloaded only when the command reported success and the button's
            ' definition asks for a refresh.
            If ok And x1.RefreshGrid Then
                get_data(False, "")
            End If

            xgMon.Focus()
            Exit Sub

        Catch ex As Exception
            err_msg_simple("admmon > combutt_Click: ", ex.Message, "")
        End Try
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub admmon_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Try

            If Not sbutt Is Nothing Then
                dbamdi.setactive(Me)
            End If
            dbamdi.set_caption(db)

            ' The database list is only reloaded when admmon_dbs_changed has been set.
            If (admmon_dbs_changed) Then
                load_dbs_list()
            End If

        Catch ex As Exception
            err_msg_simple("dbatnew > dbatab_Activated: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub Form_Initialize_Renamed()

        admmon_dbs_changed = False
        dbs_closed = False
    End Sub
    Private Sub form_resize()

        Dim dy As Integer

        On Error Resume Next

        ' A toolbar with captions needs more height, so the split area starts 45 pixels below the
        ' toolbar instead of 25. For example, with ts.Top 0, no captions, Height 600 and statmsg
        ' 22, the area gets Top 25 and Height 508.
        If showcaption = 1 Then
            dy = 45
        Else
            dy = 25
        End If

        SplitContainer2.Top = ts.Top + dy
        SplitContainer2.Height = Me.Height - SplitContainer2.Top - statmsg.Height - 45
        SplitContainer2.Left = 5
        SplitContainer2.Width = Me.Width - 30

    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub admmon_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        initialise_form(Me, False)
        window_setpos_simple(Me, 2, 33, "Monitor", False, False, 0, 0, 0, 0, False, False)

        form_resize()

        ' Setup datagrids

        xgmon_gridsel = New GridSelection(False)
        xgmon_gridsel.SetGrid(Me.xgMon)

        xgdet_gridsel = New GridSelection(False)
        xgdet_gridsel.SetGrid(Me.xgDet)

        xgbot_gridsel = New GridSelection(False)
        xgbot_gridsel.SetGrid(Me.xgBot)

        txtfilter.Text = "Filter entries"

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    Public Sub SetUpForm()

        Dim tbc As ToolStripDropDownButton

        Dim pt As String

        Dim I As Short

        Try

            pt = "System Monitor"

            ' The sequence number goes up once per window before being passed to add_button.
            dbamon_seq = dbamon_seq + 1

            button_id = dbamdi.add_button(Me, "sysmon", pt, "E", dbamon_seq, sbutt, "")

            setup_grid_xg(xgMon)
            setup_grid_xg(xgDet)
            setup_grid_xg(xgBot)

            xgBot.BorderStyle = BorderStyle.None
            xgBot.RowSelectorPane.Visible = False

            Call init_ec(ec, False, Nothing, False)

            ec.ShowHorizontalSplitters = False
            ec_hasfocus = False

            Call init_ts(ts)

            ' Setup menubar

            default_toollist = "refresh,abort,,"
            ' The default list holds refresh and abort, then twenty dropdowns "mon1:a:1:1" to
            ' "mon20:a:1:1", then "dbslist:c:2". Their names match the lookups made below.
            For I = 1 To 20
                default_toollist = default_toollist & "mon" & I & ":a:1:1,"
            Next I
            default_toollist = default_toollist & ",dbslist:c:2"

            toolbar_id = "mon"
            showcaption = 2
            toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
            show_toolbar()

            load_dbs_list()

            ' abort is looked up only after show_toolbar has passed the tool list to
            ' setup_toolbar_ts. It starts disabled, and the same item is handed to do_sql_new.
            abortbutton = ts.Items("abort")
            abortbutton.Enabled = False

            ' Each of mon1 to mon20 must exist on the toolstrip. A missing one leaves tbc as
            ' Nothing, and the resulting exception skips the rest of SetUpForm.
            For I = 1 To 20
                tbc = ts.Items("mon" & I.ToString)
                AddHandler tbc.DropDownItemClicked, AddressOf dropdown_item_clicked
            Next I

            Call init_menubar(MainMenu1)
            Call set_menu_image(mennew, "sysmon")
            Call set_menu_image(menp, "print")
            Call set_menu_image(mencopy, "copy")
            Call set_menu_image(menref, "refresh")
            Call set_menu_image(menvarh, "varwidth")
            Call set_menu_image(mentwo, "twocolor")

            pt = pt & " - " & db.name

            sbutt.ToolTipText = pt

            Me.Text = pt

            ' Without the extended licence, refresh is disabled and the refresh pictures are
            ' hidden.
            If Not IsLicensedExtended() Then
                Me.menref.Enabled = False
                Me.pictrefr.Visible = False
                Me.pictrefB.Visible = False
            End If

            AddHandler conr.DropDownItemClicked, AddressOf conr_item_clicked
            AddHandler conb.DropDownItemClicked, AddressOf conb_item_clicked

        Catch ex As Exception
            err_msg_simple("admmon > SetUpForm: ", ex.Message, "")
        End Try

    End Sub

    Private Sub show_toolbar()

        On Error Resume Next

        toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)

        setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)

        form_resize()

    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub admmon_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        ' The layout is only recalculated while this form is the active MDI child.
        If dbamdi.ActiveMdiChild Is Me Then
            form_resize()
        End If

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub admmon_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            Call window_savepos_simple(Me, 2, 33, False, 0, 0)

            dbamdi.do_unload(Me)

        Catch ex As Exception
            err_msg_simple("admmon > admmon_FormClosed: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub lstbot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstbot.TextChanged

    End Sub
    Private Sub dropdown_item_clicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Dim j As Short
        ' Only numeric tags are treated as entry numbers, and any other item is ignored. The tag
        ' must fit in a Short.
        If IsNumeric(e.ClickedItem.Tag) Then
            j = e.ClickedItem.Tag
            show_entry(j, e.ClickedItem, False)
        End If

    End Sub
    Private Sub conr_item_clicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Dim j As Short
        Try
            ' A numeric tag is taken as the index to select in the detail list.
            If IsNumeric(e.ClickedItem.Tag) Then
                j = e.ClickedItem.Tag
                Me.lstdet.SelectedIndex = j
            End If
        Catch ex As Exception
            err_msg_simple("admmon > conr_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub conb_item_clicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Dim j As Short
        Try
            ' A numeric tag is taken as the index to select in the lower list.
            If IsNumeric(e.ClickedItem.Tag) Then
                j = e.ClickedItem.Tag
                Me.lstbot.SelectedIndex = j
            End If
        Catch ex As Exception
            err_msg_simple("admmon > conb_Click: ", ex.Message, "")
        End Try
    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub lstbot_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstbot.SelectedIndexChanged

        Try

            ' The guard stops the lower grid from loading while the window is still being set up.
            If setting_up_window = False Then
                get_data_bot(True)
            End If

        Catch ex As Exception
            err_msg_simple("admmon > lstbot_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub lstdet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstdet.TextChanged
        Try

            ' The guard stops the detail grid from loading while the window is still being set up.
            If setting_up_window = False Then
                get_data_det(True)
            End If
        Catch ex As Exception
            err_msg_simple("admmon > lstdet_TextChanged: ", ex.Message, "")
        End Try
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub lstdet_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstdet.SelectedIndexChanged
        Try

            If setting_up_window = False Then
                get_data_det(True)
            End If
        Catch ex As Exception
            err_msg_simple("admmon > lstdet_SelectedIndexChanged: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menbot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbot.Click
        Try
            ' Data is fetched only when the pane becomes visible. Customising the pane is only
            ' enabled while it is shown.
            SplitContainer2.Panel2Collapsed = Not SplitContainer2.Panel2Collapsed

            menbot.Checked = Not SplitContainer2.Panel2Collapsed

            If SplitContainer2.Panel2Collapsed = False Then
                get_data_bot(True)
            End If

            _mencust_2.Enabled = Not SplitContainer2.Panel2Collapsed

            set_con_visible()

        Catch ex As Exception
            err_msg_simple("admmon > menbot_Click: ", ex.Message, "")
        End Try


    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try

            ' The editor takes priority when it has focus. A focused grid with no rows copies
            ' nothing.
            If ec_hasfocus Then
                ec.Copy()
                do_copy_msg(ToolStripStatusLabel1)
            Else
                If Not gridwithfocus Is Nothing Then
                    If gridwithfocus.DataRows.Count > 0 Then

                        do_copy_new_xg(gridwithfocus, ToolStripStatusLabel1, dbamdi, False, Nothing, False, False, False, False, "", Nothing)
                    End If
                End If
            End If

        Catch ex As Exception
            err_msg_simple("admmon > mencopy_Click: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub mencust_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mencust_1.Click, _mencust_2.Click, _mencust_0.Click
        Dim bidx As Short

        Try

            ' The menu tag picks which definition is customised: 0 for the main grid, 1 for the
            ' detail pane and 2 for the lower pane. Panes with no definition loaded are skipped.
            bidx = Val(eventSender.tag)

            Select Case bidx
                Case 0
                    admmoncust.adm = adm
                Case 1
                    If IsNothing(admdet) Then Exit Sub
                    admmoncust.adm = admdet
                Case 2
                    If IsNothing(admbot) Then Exit Sub
                    admmoncust.adm = admbot
            End Select

            ' changed is cleared before the dialog opens, so only edits made in this dialog cause
            ' the entry to be shown again.
            admmoncust.changed = False
            admmoncust.db = db
            admmoncust.dbg = dbg
            admmoncust.ShowDialog()


            If admmoncust.changed Then
                show_entry(actno_being_displayed, Nothing, True)
            End If

        Catch ex As Exception
            err_msg_simple("admmon > mencust_Click: ", ex.Message, "")
        End Try
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        show_help(700, Me)
    End Sub
    Private Sub mennew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennew.Click
        Try
            ' The new window shares this window's db and dbg, and setvars runs before it is shown.
            Dim frm As New admmon

            frm.db = db
            frm.dbg = dbg

            frm.setvars()

            frm.Show()
        Catch ex As Exception
            err_msg_simple("admmon > mennew_Click: ", ex.Message, "")
        End Try
    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menopt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopt.Click
        Try

            opt_flag = "N"

            dbaoptions.start_tab = "disp"
            dbaoptions.db = db
            dbaoptions.ShowDialog()

        Catch ex As Exception
            err_msg_simple("admmon > menopt_Click: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menref.Click

        On Error GoTo errexit

        Dim lastlist(1) As String

        Dim I As Integer
        Dim j As Integer

        Dim d As DataRow

        Dim n As Integer = xgMon.DataRows.Count

        If n > 0 Then

            ' lastlist is 1-based, so slot 0 stays unused. It holds column 0 of each row from
            ' before the refresh.
            ReDim lastlist(n)
            For I = 1 To n
                lastlist(I) = xgMon.DataRows(I - 1).Cells(0).Value
            Next I
        End If


        get_data(False, txtfilter.Text)

        ' Rows whose first cell matches a value taken before the refresh return to the default
        ' colour, and the rest turn blue. For example, keys 10,11 before and 11,12 after mark only
        ' 12. If the grid was empty beforehand, every new row is blue.
        For Each d In xgMon.DataRows
            For I = 1 To n
                If d.Cells(0).Value = lastlist(I) Then
                    d.ResetForeColor()
                    GoTo donext
                End If
            Next I
            d.ForeColor = Color.Blue
donext:

        Next d

        Exit Sub

errexit:
        err_msg_simple("menref", Err.Description, "")

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub menright_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menright.Click
        Try
            ' Data is fetched only when the pane becomes visible. Customising the pane is only
            ' enabled while it is shown.
            SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed

            menright.Checked = Not SplitContainer1.Panel2Collapsed

            If SplitContainer1.Panel2Collapsed = False Then
                get_data_det(True)
            End If

            _mencust_1.Enabled = Not SplitContainer1.Panel2Collapsed

            set_con_visible()

        Catch ex As Exception
            err_msg_simple("admmon > menright_Click: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub mensellall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensellall.Click
        Try
            ' The editor takes priority when it has focus. Otherwise only the grid selection that
            ' last had focus is used.
            If ec_hasfocus Then
                ec.SelectAll()
            Else
                If gridsel_withfocus IsNot Nothing Then
                    gridsel_withfocus.SelectAll()
                End If
            End If

        Catch ex As Exception
            err_msg_simple("admmon > mensellall_Click: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub mentb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try
            ' The toolbar is rebuilt only when the customise dialog reports a change.
            If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
                show_toolbar()
            End If

        Catch ex As Exception
            err_msg_simple("admmon > mentb_Click: ", ex.Message, "")
        End Try

    End Sub
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Private Sub mentwo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mentwo.Click
        Try

            Dim c As Boolean

            c = mentwo.Checked

            ' The same checked state is applied to all three grids.
            grid_two_color_net(xgMon, c)
            grid_two_color_net(xgDet, c)
            grid_two_color_net(xgBot, c)

            mentwo.Checked = c

        Catch ex As Exception
            err_msg_simple("admmon > mentwo_Click: ", ex.Message, "")
        End Try

    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
