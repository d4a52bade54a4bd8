' Event handlers for a monitoring form that shows a main grid (xgMon), a right-hand detail grid
' (xgDet), a bottom grid (xgBot) and an editor (ec), together with a filter box, a toolbar, print
' menus and an auto-refresh timer. Moving to a new row in xgMon reloads the right and bottom
' grids, but only for panes that are expanded and only while no load or sort is under way. Shared
' fields tie the handlers together: gridwithfocus and gridsel_withfocus name the grid and
' selection helper that the shared select-all and copy commands act on, and ec_hasfocus tells
' context actions whether the editor or a grid is the target. Timer1 and the toolbar both run the
' same refresh as the refresh menu item.
Imports Microsoft.Win32.TaskScheduler
Imports Syncfusion.Windows.Forms.Edit
Imports System.Threading
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Core
Imports aqtdbinterface
Imports Syncfusion.Edit
Imports Syncfusion.XlsIO
Imports System.Drawing.Printing
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports Xceed.Grid.Reporting
Imports System.Runtime.InteropServices 'for guidattribute
Imports VB = Microsoft.VisualBasic
Imports Syncfusion.Windows.Forms

Partial Friend Class admmon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles variable row height on all three grids at once. The main grid's current template
    ''' decides the new mode for every grid, and the row-height limits come from the options for the
    ''' current db.
    ''' </summary>
    Private Sub menvarh_Click(eventSender As Object, eventArgs As EventArgs) Handles menvarh.Click

        Try

            Dim dovar As Boolean
            ' A MaxHeight of -1 on xgMon's row template switches variable heights on, and any
            ' other value switches them off. The menu check mark is then set to match the new
            ' mode.
            If xgMon.DataRowTemplate.MaxHeight = -1 Then dovar = True Else dovar = False

            Dim minh As Integer = opt.minheight(db)
            Dim maxh As Integer = opt.maxheight(db)
            grid_set_rowheights_xg(xgMon, dovar, minh, maxh)
            grid_set_rowheights_xg(xgDet, dovar, minh, maxh)
            grid_set_rowheights_xg(xgBot, dovar, minh, maxh)


            menvarh.Checked = dovar
        Catch ex As Exception
            err_msg_simple("admmon > menvarh_Click: ", ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Does nothing without a connection. The current db is handed to dbamonflags before Show, so
    ''' the flags form opens against the database this monitor is using.
    ''' </summary>
    Private Sub monflags_Click(eventSender As Object, eventArgs As EventArgs) Handles monflags.Click

        Try
            If Not is_connected() Then Exit Sub

            dbamonflags.db = db
            dbamonflags.Show()
        Catch ex As Exception
            err_msg_simple("admmon > monflags_Click: ", ex.Message, "")
        End Try

    End Sub


    ''' <summary>
    ''' Close box for the bottom pane. It shows the close message for "Bottom", then reuses the View
    ''' menu handler for that pane.
    ''' </summary>
    Private Sub picbotx_Click(eventSender As Object, eventArgs As EventArgs) Handles picbotx.Click

        Dim tmp As String

        Try
            tmp = "Bottom"
            do_close_msg(tmp)
            menbot_Click(menbot, New System.EventArgs())
        Catch ex As Exception
            err_msg_simple("admmon > picbotx_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Close box for the right pane. It works like picbotx_Click but passes "Right" and reuses the
    ''' right-pane menu handler.
    ''' </summary>
    Private Sub picdetx_Click(eventSender As Object, eventArgs As EventArgs) Handles picdetx.Click

        Dim tmp As String

        Try
            tmp = "Right"
            do_close_msg(tmp)
            menright_Click(menright, New System.EventArgs())
        Catch ex As Exception
            err_msg_simple("admmon > picdetx_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Holding Shift while the current cell moves extends the selection to the new cell through
    ''' EndSelection. Without Shift, StartSel anchors a new selection there. Any exception is
    ''' silently ignored.
    ''' </summary>
    Private Sub xgBot_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles xgBot.CurrentCellChanged

        Try
            If My.Computer.Keyboard.ShiftKeyDown Then
                xgbot_gridsel.EndSelection()
            Else
                xgbot_gridsel.StartSel()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the full text of the double-clicked cell in a message box, which helps with values too
    ''' long for the column. Cells whose text is empty are skipped.
    ''' </summary>
    Private Sub xgBot_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles xgBot.MouseDoubleClick

        Dim tmp As String

        Try
            If xgBot.CurrentCell Is Nothing Then Exit Sub
            If xgBot.CurrentCell.Value.ToString().Length < 1 Then Exit Sub
            tmp = xgBot.CurrentCell.Value.ToString()
            msg_box(tmp, Me, "", True, True, False, True, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch ex As Exception
            err_msg_simple("admmon > xgBot_MouseDoubleClick: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Records this grid and its selection helper as the target for the shared select-all and copy
    ''' handlers (cons1_Click, conc1_Click).
    ''' </summary>
    Private Sub xgBot_Enter(sender As Object, e As System.EventArgs) Handles xgBot.Enter

        gridwithfocus = xgBot
        gridsel_withfocus = xgbot_gridsel

    End Sub
    ''' <summary>
    ''' A right-click clears ec_hasfocus so that context-menu actions go to this grid rather than
    ''' the editor. Only gridwithfocus is updated here; gridsel_withfocus keeps whatever the last
    ''' Enter set.
    ''' </summary>
    Private Sub xgBot_MouseClick(sender As Object, e As MouseEventArgs) Handles xgBot.MouseClick
        Try
            If e.Button = MouseButtons.Right Then
                ec_hasfocus = False
                gridwithfocus = xgBot
            End If
        Catch ex As Exception
            err_msg_simple("admmon > xgBot_MouseClick: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same Shift-extends or new-anchor selection logic as xgBot. It returns early if the selection
    ''' helper has not been created yet.
    ''' </summary>
    Private Sub xgDet_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles xgDet.CurrentCellChanged

        Try
            If xgdet_gridsel Is Nothing Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Then
                xgdet_gridsel.EndSelection()
            Else
                xgdet_gridsel.StartSel()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub xgDet_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles xgDet.MouseDoubleClick

        Dim tmp As String

        Try
            If xgDet.CurrentCell Is Nothing Then Exit Sub
            If xgDet.CurrentCell.Value.ToString().Length < 1 Then Exit Sub
            tmp = xgDet.CurrentCell.Value.ToString()
            msg_box(tmp, Me, "", True, True, False, True, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch ex As Exception
            err_msg_simple("admmon > xgDet_MouseDoubleClick: ", ex.Message, "")
        End Try

    End Sub
    Private Sub xgDet_Enter(sender As Object, e As EventArgs) Handles xgDet.Enter

        gridwithfocus = xgDet
        gridsel_withfocus = xgdet_gridsel

    End Sub
    ''' <summary>
    ''' A right-click makes this grid and its selection helper the context-menu target, and clears
    ''' the editor flag.
    ''' </summary>
    Private Sub xgDet_MouseClick(sender As Object, e As MouseEventArgs) Handles xgDet.MouseClick
        Try
            If e.Button = MouseButtons.Right Then
                ec_hasfocus = False
                gridwithfocus = xgDet
                gridsel_withfocus = xgdet_gridsel
            End If
        Catch ex As Exception
            err_msg_simple("admmon > xgDet_MouseClick: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Shift-aware selection tracking for the main grid, guarded against a selection helper that
    ''' has not been created yet.
    ''' </summary>
    Private Sub xgMon_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles xgMon.CurrentCellChanged
        Try
            If xgmon_gridsel Is Nothing Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Then
                xgmon_gridsel.EndSelection()
            Else
                xgmon_gridsel.StartSel()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xgMon_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles xgMon.MouseDoubleClick

        Dim tmp As String

        Try
            If xgMon.CurrentCell Is Nothing Then Exit Sub
            If xgMon.CurrentCell.Value.ToString().Length < 1 Then Exit Sub
            tmp = xgMon.CurrentCell.Value.ToString()
            msg_box(tmp, Me, "", True, True, False, True, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch ex As Exception
            err_msg_simple("admmon > xgMon_MouseDoubleClick: ", ex.Message, "")
        End Try

    End Sub

    Private Sub xgMon_Enter(sender As Object, e As System.EventArgs) Handles xgMon.Enter

        gridwithfocus = xgMon
        gridsel_withfocus = xgmon_gridsel

    End Sub
    ''' <summary>
    ''' A right-click makes the main grid the context-menu target. det and bot record whether the
    ''' right and bottom panes are expanded, because Panel2 of each splitter holds that pane.
    ''' </summary>
    Private Sub xgMon_MouseClick(sender As Object, e As MouseEventArgs) Handles xgMon.MouseClick
        Try
            Dim det, bot As Boolean
            det = False
            bot = False

            If e.Button = MouseButtons.Right Then
                ec_hasfocus = False
                gridwithfocus = xgMon
                gridsel_withfocus = xgmon_gridsel
                If Not ec_hasfocus Then
                    det = Not SplitContainer1.Panel2Collapsed
                    bot = Not SplitContainer2.Panel2Collapsed
                End If
                mendett.Visible = det
                menitemst.Visible = bot
                mendett.Visible = False
                menitemst.Visible = False

            End If
        Catch ex As Exception
            err_msg_simple("admmon > xgMon_MouseClick: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Reloads the detail panes for the newly current row in the main grid. It skips this while
    ''' xgmon_loading or xgmon_sorting is set, so row changes caused by a reload or a column sort do
    ''' not start extra queries. Collapsed panes are not queried.
    ''' </summary>
    Private Sub xgMon_CurrentRowChanged(sender As Object, e As System.EventArgs) Handles xgMon.CurrentRowChanged
        Try
            If xgMon.CurrentRow Is Nothing Then Exit Sub
            If xgmon_loading Then Exit Sub
            If xgmon_sorting Then Exit Sub

            'draw in the corresponding object details
            Dim no_show_msg As Boolean
            If Not SplitContainer1.Panel2Collapsed Then
                no_show_msg = False
                get_data_det(no_show_msg)
            End If
            If Not SplitContainer2.Panel2Collapsed Then
                no_show_msg = False
                get_data_bot(no_show_msg)
            End If

        Catch ex As Exception
            err_msg_simple("admmon > xgMon_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the "refresh" tag is handled. Buttons with any other tag do nothing here.
    ''' </summary>
    Private Sub toolmon_ButtonClick(Button As System.Windows.Forms.ToolStripButton)

        Select Case Button.Tag
            Case "refresh"
                menref_Click(menref, New System.EventArgs())
        End Select

    End Sub

    ''' <summary>
    ''' Fills the toolbar's "dbslist" combo with the known databases, with db as the current one. It
    ''' exits quietly if the toolbar has no such item. The change handler is attached only after
    ''' LoadComboBox returns, so selections made while filling do not switch the database.
    ''' </summary>
    Private Sub load_dbs_list()

        Dim l As ToolStripComboBox
        Dim c As ComboBox

        Try
            If ts.Items("dbslist") Is Nothing Then Exit Sub
            l = ts.Items("dbslist")
            c = l.ComboBox
            Databases.LoadComboBox(c, db, True)
            AddHandler c.SelectedValueChanged, AddressOf dbs_clicked
            Set_CMB_Width(c)

        Catch ex As Exception
            err_msg_simple("admmon > load_dbs_list: ", ex.Message, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Turns the chosen combo entry into its AQTDatabase through Databases.GetComboItem and
    ''' switches the form to it with set_database.
    ''' </summary>
    Private Sub dbs_clicked(sender As Object, e As EventArgs)
        Dim c As ComboBox
        Dim d As AQTDatabase
        c = sender
        d = Databases.GetComboItem(c)
        set_database(d)
    End Sub

    ''' <summary>
    ''' Clicking the status text opens it in a message box, but only when it is longer than 30
    ''' characters.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(eventSender As Object, eventArgs As EventArgs) Handles ToolStripStatusLabel1.Click
        If VB.Len(ToolStripStatusLabel1.Text) > 30 Then msg_box((ToolStripStatusLabel1.Text), Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub


    ''' <summary>
    ''' ec_hasfocus is true while the editor has focus. Grid right-clicks clear it, and context
    ''' actions read it to choose their target.
    ''' </summary>
    Private Sub ec_Enter(sender As Object, e As System.EventArgs) Handles ec.Enter
        ec_hasfocus = True
    End Sub
    Private Sub ec_Leave(sender As Object, e As EventArgs) Handles ec.Leave

        ec_hasfocus = False
    End Sub
    ''' <summary>
    ''' A right mouse-down on the editor marks it as focused, so a context menu opened from it acts
    ''' on the editor even before Enter fires.
    ''' </summary>
    Private Sub ec_MouseDown(sender As Object, e As MouseEventArgs) Handles ec.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then ec_hasfocus = True

    End Sub

    ''' <summary>
    ''' Runs on every change of the filter text. The detail grids are emptied and the main grid's
    ''' current row is cleared first, so no detail stays on screen for a row the filter may hide.
    ''' do_filter_xg then filters xgMon and reports to the status label.
    ''' </summary>
    Private Sub txtfilter_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtfilter.TextChanged

        Try
            SetFilterColour(txtfilter, "Filter")
            xgBot.DataRows.Clear()
            xgDet.DataRows.Clear()
            xgMon.CurrentRow = Nothing
            do_filter_xg(txtfilter.Text, xgMon, ToolStripStatusLabel1, -1, 0, "object", -1, -1, "")
        Catch ex As Exception
            err_msg_simple("admmon > load_dbs_list: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Double-clicking opens a larger filter editor. The text goes in and out through the shared
    ''' dbatabfilt_value, and the textbox is written back only if the value changed, so the refilter
    ''' in TextChanged runs only on a real edit.
    ''' </summary>
    Private Sub txtfilter_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles txtfilter.DoubleClick

        Try
            dbatabfilt_value = txtfilter.Text
            dbatabfilt.dbatabfilt_title = Label1.Text
            dbatabfilt.ShowDialog()
            If dbatabfilt_value <> txtfilter.Text Then txtfilter.Text = dbatabfilt_value
        Catch ex As Exception
            err_msg_simple("admmon > txtfilter_DoubleClick: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns a hint about missing database authority when errmsg contains either of the two error
    ''' codes checked, and an empty string otherwise. If the check itself throws, the exception
    ''' message is returned in place of the hint.
    ''' </summary>
    Private Function check_errmsg() As String
        Dim tmp As String

        Try
            tmp = ""
            If InStr(errmsg, "SQL1092") > 0 OrElse InStr(errmsg, "ORA-00942") > 0 Then tmp = vbCrLf & "The most probable cause of this error is that you do not have the authority (within your database) to display this information"
            check_errmsg = tmp
        Catch ex As Exception
            err_msg_simple("admmon > check_errmsg: ", ex.Message, "")
            check_errmsg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Every toolbar click is refused with the licence message unless the extended licence is
    ''' present. Otherwise the item Name picks the action.
    ''' </summary>
    Private Sub ts_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Try
            If Not IsLicensedExtended() Then
                licmsg()
                Exit Sub
            End If

            Select Case e.ClickedItem.Name
                Case "refresh"
                    menref_Click(menref, New System.EventArgs())

                Case "abort"
                    ' The abort button's Tag is what is passed to AbortQuery to identify the query
                    ' to stop.
                    Database.AbortQuery(e.ClickedItem.Tag)

                Case "twocolor"
                    mentwo_Click(mentwo, New System.EventArgs())

                Case "varwidth"
                    menvarh_Click(menvarh, New System.EventArgs())
                Case "viewg"
                    menbot_Click(menbot, New System.EventArgs())
                Case "viewl"
                    menright_Click(menright, New System.EventArgs())

                ' Items not matched by name run show_entry when their Tag is numeric, for example
                ' Tag "3" becomes show_entry(3, item, False). Non-numeric tags are ignored, and a
                ' number outside the Short range throws and is reported by the Catch.
                Case Else
                    If IsNumeric(e.ClickedItem.Tag) Then
                        show_entry(CType(e.ClickedItem.Tag, Short), e.ClickedItem, False)
                    End If
            End Select

        Catch ex As Exception
            err_msg_simple("admmon > ts_ItemClicked: ", ex.Message, "")
        End Try


    End Sub

    ''' <summary>
    ''' Re-runs the form layout whenever the status text changes.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(sender As Object, e As EventArgs) Handles ToolStripStatusLabel1.TextChanged
        form_resize()
    End Sub

    ''' <summary>
    ''' The panel paint handlers each draw a 2-pixel black line with draw_panel_line. pnlbutt passes
    ''' True as the last argument, and the other panels pass False.
    ''' </summary>
    Private Sub Panel5_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel5.Paint
        Module2.draw_panel_line(Panel5, Color.Black, 2, False)
    End Sub

    Private Sub Panel4_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint
        Module2.draw_panel_line(Panel4, Color.Black, 2, False)
    End Sub

    Private Sub Panel6_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Panel6.Paint
        Module2.draw_panel_line(Panel6, Color.Black, 2, False)
    End Sub

    Private Sub pnlbutt_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlbutt.Paint
        Module2.draw_panel_line(pnlbutt, Color.Black, 2, True)
    End Sub

    Private Sub xgMon_SortedColumnsChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Refresh icon for the right pane; it reloads the detail for the current main-grid row.
    ''' pictrefB_Click below does the same for the bottom pane.
    ''' </summary>
    Private Sub pictrefr_Click(sender As System.Object, e As System.EventArgs) Handles pictrefr.Click


        'Redraw detail for that row
        Dim no_show_msg As Boolean
        no_show_msg = False
        get_data_det(no_show_msg)
    End Sub

    Private Sub pictrefB_Click(sender As System.Object, e As System.EventArgs) Handles pictrefB.Click


        Dim no_show_msg As Boolean
        no_show_msg = False
        get_data_bot(no_show_msg)

    End Sub

    ''' <summary>
    ''' The toolbar is rebuilt and the form re-laid out only when the customise dialog returns True.
    ''' Errors are ignored.
    ''' </summary>
    Private Sub mentbcust_Click(sender As System.Object, e As System.EventArgs) Handles mentbcust.Click
        Try
            If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
                show_toolbar()
                form_resize()
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Print menu indices map to grids: 0 to the main grid, 1 to the right pane and 2 to the bottom
    ''' pane.
    ''' </summary>
    Private Sub _menprint_0_Click(sender As System.Object, e As System.EventArgs) Handles _menprint_0.Click
        grid_print(xgMon)
    End Sub
    Private Sub _menprint_1_Click(sender As System.Object, e As System.EventArgs) Handles _menprint_1.Click
        grid_print(xgDet)
    End Sub
    Private Sub _menprint_2_Click(sender As System.Object, e As System.EventArgs) Handles _menprint_2.Click

        grid_print(xgBot)
    End Sub
    ''' <summary>
    ''' Periods under 5 seconds are raised to 5. A period of 30 seconds or less is used directly
    ''' with refresh_interval2 set to 0. A longer period is split into refresh_interval2 equal steps
    ''' of at most 30 seconds each; for example, 100 gives Int(100/30)+1 = 4 steps and
    ''' refresh_interval = 100/4 = 25.
    ''' </summary>
    Sub set_autorefresh_period(tim As Long)
        refresh_interval = tim
        If refresh_interval < 5 Then refresh_interval = 5 'min 5 seconds

        If refresh_interval <= 30 Then
            refresh_interval2 = 0
            refresh_interval = refresh_interval
        Else
            refresh_interval2 = Int(refresh_interval / 30) + 1
            refresh_interval = refresh_interval / refresh_interval2
        End If


        ' The timer and both labels use the per-step interval, so a requested 100 shows as 25
        ' secs. The status label is shown with a border only while auto-refresh is on.
        Timer1.Interval = refresh_interval * 1000
        menauto.Text = "Auto Refresh (" & refresh_interval & " secs)"

        If menauto.Checked Then
            statauto.Text = "Auto-refresh (" & refresh_interval & " secs)"
            statauto.BorderSides = ToolStripStatusLabelBorderSides.All
        Else
            statauto.Text = ""
            statauto.BorderSides = ToolStripStatusLabelBorderSides.None
        End If

    End Sub

    ''' <summary>
    ''' Flips auto-refresh on or off, enables Timer1 to match, and re-applies the current interval
    ''' so the menu and status texts reflect the new state.
    ''' </summary>
    Private Sub menauto_Click(sender As Object, e As EventArgs) Handles menauto.Click
        menauto.Checked = Not menauto.Checked

        Timer1.Enabled = menauto.Checked
        set_autorefresh_period(refresh_interval)

    End Sub

    ''' <summary>
    ''' Asks for a new period in seconds. An empty answer, including Cancel, leaves everything
    ''' unchanged, and non-numeric input is rejected with a warning. A valid value is saved under
    ''' Settings/monrefint before it is applied.
    ''' </summary>
    Private Sub menautos_Click(sender As Object, e As EventArgs) Handles menautos.Click
        Dim tmp As String
        On Error GoTo bye
        tmp = InputBox("Set auto-refresh period (in seconds)")
        If tmp = "" Then Exit Sub
        If Not IsNumeric(tmp) Then
            MsgBox("Entered value is not numeric", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Save_Setting("Settings", "monrefint", tmp)

        'set new timer 
        set_autorefresh_period(Val(tmp))

        ' Return keeps a successful run from falling into the error handler at bye.
        Return

bye:
        err_msg_simple("menautos", Err)


    End Sub

    ''' <summary>
    ''' Each tick runs the same refresh as the refresh menu item, with no sender or event arguments.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        menref_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Both select-all commands act on the selection helper of the last grid entered. They do
    ''' nothing if no grid has been entered yet.
    ''' </summary>
    Private Sub cons1_Click(sender As Object, e As EventArgs) Handles cons1.Click, conSelectAll.Click
        Try
            If gridsel_withfocus Is Nothing Then Exit Sub
            gridsel_withfocus.SelectAll()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Both copy commands copy from gridwithfocus using the matching selection helper, and report
    ''' to the status label.
    ''' </summary>
    Private Sub conc1_Click(sender As Object, e As EventArgs) Handles conc1.Click, conCopy.Click

        Try
            If gridsel_withfocus Is Nothing Then Exit Sub
            do_copy_new_xg(gridwithfocus, ToolStripStatusLabel1, dbamdi, False, gridsel_withfocus, False, False, False, False, "", Nothing)
        Catch ex As Exception
            err_msg_simple("admmon > conc1_Click: ", ex.Message, "")
        End Try


    End Sub

    ''' <summary>
    ''' A mouse-down on the main grid's column manager sets xgmon_sorting so row changes during the
    ''' sort do not reload the detail panes; xgMon_Sorted clears it. Any existing selection is reset
    ''' before the rows are reordered.
    ''' </summary>
    Private Sub xgmon_colmgr_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            xgmon_sorting = True
            If xgmon_gridsel IsNot Nothing Then xgmon_gridsel.ResetSelection()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub xgdet_colmgr_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            If xgdet_gridsel IsNot Nothing Then xgdet_gridsel.ResetSelection()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub xgbot_colmgr_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            If xgbot_gridsel IsNot Nothing Then xgbot_gridsel.ResetSelection()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Maps an index to one of the three command buttons. Any index other than 0 or 1 returns
    ''' _combutt_2.
    ''' </summary>
    Private Function combutt(index As Short) As System.Windows.Forms.Button
        Select Case index
            Case 0 : Return _combutt_0
            Case 1 : Return _combutt_1
            Case Else : Return _combutt_2
        End Select
    End Function

    ''' <summary>
    ''' Editor context actions for select-all and copy. The copy reports to the status label, and
    ''' errors are ignored.
    ''' </summary>
    Private Sub menedselall_Click(sender As Object, e As EventArgs) Handles menedselall.Click
        Try
            ec.SelectAll()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menedcopy_Click(sender As Object, e As EventArgs) Handles menedcopy.Click
        Try
            CopySelection(ec, ToolStripStatusLabel1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Leave and Enter pass the same "Filter entries" text to FilterReset and FilterEnter, so the
    ''' two must be changed together.
    ''' </summary>
    Private Sub txtfilter_Leave(sender As Object, e As EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter entries")
    End Sub

    Private Sub txtfilter_Enter(sender As Object, e As EventArgs) Handles txtfilter.Enter
        FilterEnter(txtfilter, "Filter entries")
    End Sub

    ''' <summary>
    ''' Ends the sort window opened in xgmon_colmgr_MouseDown, so the next row change reloads the
    ''' detail panes again.
    ''' </summary>
    Private Sub xgMon_Sorted(sender As Object, e As EventArgs) Handles xgMon.Sorted

        xgmon_sorting = False

    End Sub
End Class
