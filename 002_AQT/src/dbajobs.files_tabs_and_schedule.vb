' Runs the lower half of the dbajobs form: it builds the export-files and scheduled-task grids,
' switches tabs, menus and toolbar buttons by display mode, swaps the files and log views in a
' shared panel, opens the export file picked in the files grid, and fills the schedule editor.
' Several fields tie the steps together. gridloading is set while a grid is rebuilt so that
' row-change handlers do nothing until loading ends. displaymode ("j", "h" or "s") drives
' setchecked, which then calls SetTabs and setrunenabled. selected_jh is set by
' xgfiles_CurrentRowChanged and read by every file button.
Imports AQT
Imports Xceed.Grid

Partial Friend Class dbajobs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from nothing (rows, columns, layout), then fills it from the export
    ''' history file, limited to batfilename and jobrunkey. The first Try swallows any failure, so
    ''' the second block always runs and gridloading never stays True.
    ''' </summary>
    Private Sub LoadExportFilesGrid(xg As Xceed.Grid.GridControl, batfilename As String, jobrunkey As String)
        gridloading = True
        Try
            Dim cols As Collection = Nothing
            xg.DataRows.Clear()
            xg.Columns.Clear()
            grid_add_column_manager_row(xg)
            Dim showrowheader As Boolean = True
            Dim showcolheader As Boolean = True
            grid_setup_xg(xg, showrowheader, showcolheader, "simple")
            ' The type list passed below lines up with these names: Append is boolean ("b"), #Rows
            ' is integer ("i"), and the rest are strings.
            Dim coldefs As String = "Date, Job, Database, Descr, File Name,Sheet,Append,#Rows"
            Dim colwidths As String = "150,100,200,100,100"

            showcolheader = False
            grid_setcols_xg(xg, coldefs, colwidths, showcolheader, "s,s,s,s,s,s,b,i,s,", "f,f,f,t,t,t,t,t", "", True, "", False, "")
            DirectCast(xg.RowSelectorPane, Xceed.Grid.RowSelectorPane).Visible = True
            Grid_Add_Numbers(xg)
            ' Rows come from history_filename_export_new. Each row's Tag is later cast to
            ' ModHistory.Export_History by xgfiles_CurrentRowChanged.
            history_read_export(history_filename_export_new, xg, Nothing, batfilename, jobrunkey, True)
            xg.Trimming = StringTrimming.EllipsisCharacter
        Catch ex As Exception
        End Try
        Try
            ' gridloading is cleared before a row is selected, so handlers such as
            ' xgfiles_CurrentRowChanged run for the new current row and refresh the file buttons.
            gridloading = False
            xg.Visible = True
            xg.CurrentRow = Nothing
            grid_set_first_visible_row_current(xg)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lists the tasks returned by ms.GetScheduledTasks, one row per task, with the Sched_Task_Info
    ''' kept in the row Tag. It then reselects the row whose name equals taskname, or the first
    ''' visible row if none matches.
    ''' </summary>
    Private Sub ShowScheduledJobs(xg As Xceed.Grid.GridControl, taskname As String)
        gridloading = True
        Dim selrow As Xceed.Grid.DataRow = Nothing
        Dim ts As Sched_Task_Info
        Try
            Text = "AQT Scheduled Tasks"
            Label2.Text = Text
            Dim cols As Collection = Nothing
            xg.DataRows.Clear()
            xg.Columns.Clear()
            grid_add_column_manager_row(xg)
            Dim showrowheader As Boolean = True
            Dim showcolheader As Boolean = True
            grid_setup_xg(xg, showrowheader, showcolheader, "simple")
            Dim coldefs As String = "Task,Desc,Enabled,Status,Run Freq,Run at,Last Run,Next Run,Last Run Status,"
            Dim colwidths As String = "150,100,200,100,100"
            showcolheader = False
            grid_setcols_xg(xg, coldefs, colwidths, showcolheader, "s,s,b,s,s,s,s,s,s", "", "", True, "", False, "")
            DirectCast(xg.RowSelectorPane, Xceed.Grid.RowSelectorPane).Visible = True
            Grid_Add_Numbers(xg)
            xg.DataRows.Clear()
            For Each ts In ms.GetScheduledTasks()
                Dim dr As Xceed.Grid.DataRow = xg.DataRows.AddNew()
                With dr
                    .Cells(0).Value = ts.taskname
                    .Cells(1).Value = ts.desc
                    .Cells(2).Value = ts.enabled
                    .Cells(3).Value = ts.state
                    .Cells(4).Value = ts.freqD
                    ' Dates are stored as "yyyy-MM-dd HH:mm:ss" text, so sorting the text also
                    ' sorts by time.
                    .Cells(5).Value = ts.starttime.ToString("yyyy-MM-dd HH:mm:ss")
                    .Cells(6).Value = ts.lastrun.ToString("yyyy-MM-dd HH:mm:ss")
                    BatchHighlightRecentTime(.Cells(6), ts.lastrun, False) 'obviously, lastrun cannot be in the future.
                    ' A default DateTime, or the OLE Automation zero date, gives ToOADate = 0 and
                    ' is shown as having no next run.
                    If ts.nextrun.ToOADate = 0 Then
                        .Cells(7).NullText = "Not scheduled"
                        ' The value is set to Nothing so the grid shows NullText ("Not scheduled")
                        ' in place of a date.
                        .Cells(7).Value = Nothing
                    Else
                        .Cells(7).Value = ts.nextrun.ToString("yyyy-MM-dd HH:mm:ss")
                        BatchHighlightRecentTime(.Cells(7), ts.nextrun, True)
                    End If
                    .Cells(8).Value = ts.lastrunstatus
                    BatchHighlightRunning(.Cells(8))
                    ' The row Tag holds the whole task object, so later handlers can get every
                    ' field of the task back from the row.
                    .Tag = ts
                    .EndEdit()
                End With
                ' The match is exact and case-sensitive. If two tasks share the name, the later
                ' row wins because selrow is overwritten.
                If ts.taskname = taskname Then
                    selrow = dr
                End If
            Next
            GridSetColWidth(xg, 500, False, -1, False, Nothing)
        Catch ex As Exception
            ' Rows added before the failure stay in the grid, and the second block below still
            ' finishes setup.
            err_msg_simple("ShowScheduledJobs", ex, "")
        End Try

        Try

            xg.CurrentRow = Nothing

            ' Unblocks row-change handlers before styling, sorting and the final selection.
            gridloading = False
            GridApplyStyle(xg, "", "AQT1")
            GridSetColWidth(xg, 500, False, -1, False, Nothing)
            SetRowSelectorWidth(xg)
            ' Sorts ascending by task name, which is column 0.
            xg.Columns(0).SortDirection = Xceed.Grid.SortDirection.Ascending
            If selrow IsNot Nothing Then
                xg.CurrentRow = selrow
            Else
                grid_set_first_visible_row_current(xg)
            End If

        Catch ex As Exception
        End Try
    End Sub


    Private Sub menrunning_Click_unused(sender As System.Object, e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Stores the panel code in hist_item_selected, which showhelp also reads, then fills the
    ''' bottom panel. "d", "h" and "sch" all call show_job_item. "f" shows the export files for
    ''' current_jh. "log" loads its log into lbllog and txtlog. Any other code, including "", does
    ''' nothing.
    ''' </summary>
    Private Sub ShowBottomPanel(paneltype As String)
        Try
            hist_item_selected = paneltype
            Dim bfilemode As Boolean
            Select Case hist_item_selected
                Case "d"
                    show_job_item()
                    bfilemode = True
                Case "h"
                    show_job_item()
                    bfilemode = False
                Case "f"
                    ShowExportFiles(current_jh)
                Case "sch"
                    show_job_item()
                Case "log"
                    ShowLogFile(current_jh, lbllog, txtlog)
            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkfiles_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkfiles.CheckedChanged
        chkfile_checked()
    End Sub
    Private Sub chklog_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chklog.CheckedChanged
        chklog_checked()
    End Sub

    ''' <summary>
    ''' The files and log checkboxes share sc2.Panel2 and exclude each other. Setting chklog to
    ''' False fires chklog_checked. Its Else branch sees chkfiles still checked, so the panel stays
    ''' open. The panel collapses only when both are unchecked.
    ''' </summary>
    Private Sub chkfile_checked()
        Try
            If chkfiles.Checked Then
                chklog.Checked = False
                sc2.Panel2Collapsed = False
                txtlog2.Visible = False
                ' Moves pnlfiles into the split panel and hides txtlog2, which takes the same
                ' space in log mode.
                pnlfiles.Parent = sc2.Panel2
                ShowExportFiles(current_jh)

            Else
                If chklog.Checked = False Then
                    sc2.Panel2Collapsed = True
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of chkfile_checked. The log goes into txtlog2 with no label control, and unchecking
    ''' chkfiles here keeps the panel open for the same reason.
    ''' </summary>
    Private Sub chklog_checked()
        Try
            If chklog.Checked Then
                chkfiles.Checked = False
                sc2.Panel2Collapsed = False
                txtlog2.Visible = True
                ShowLogFile(current_jh, Nothing, txtlog2)

            Else
                If chkfiles.Checked = False Then
                    sc2.Panel2Collapsed = True
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub


    Private Sub menclose_Click(sender As System.Object, e As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub mendir_Click(sender As System.Object, e As System.EventArgs) Handles mendir.Click
        ' Clears the current job row first. get_directory returns "" on cancel, and the method
        ' then leaves job_directory and the mode unchanged.
        Try
            xgJobs.CurrentRow = Nothing
            Dim dir = get_directory("Select Job Directory", job_directory, False)
            If dir = "" Then
                Exit Sub
            End If
            job_directory = dir
            ' Choosing a directory always switches to job mode, updates menus and tabs through
            ' setchecked, then reloads the job list.
            displaymode = "j"
            setchecked()
            ShowJobs("", False)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub dbajobs_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Saves the window placement and sc1's splitter position. Errors are swallowed so closing
        ' is never blocked.
        Try
            window_savepos_simple(Me, 3, 43, False, sc1.SplitterDistance, 0)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Syncs menu checks, toolbar buttons, the history-only menH item and context menu, the visible
    ''' tabs and the run button with displaymode. Call it after every change to displaymode.
    ''' </summary>
    Private Sub setchecked()
        Try
            menjobs.Checked = (displaymode = "j")
            menhist.Checked = (displaymode = "h")
            menscheduler.Checked = (displaymode = "s")
            menH.Visible = (displaymode = "h")
            If displaymode = "h" Then
                ' The cmhist context menu is attached only in history mode. In every other mode
                ' the grid has no context menu.
                xgJobs.ContextMenuStrip = cmhist
            Else
                xgJobs.ContextMenuStrip = Nothing
            End If

            butt_setchecked(ts, "job", displaymode = "j")
            butt_setchecked(ts, "history", displaymode = "h")
            butt_setchecked(ts, "sched", displaymode = "s")
            SetTabs()
            setrunenabled()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each mode shows its own set of tabs, and an unknown mode leaves the tabs as they are.
    ''' SetTabVisible appends every shown page at the end, so visible pages end up in call order. In
    ''' "h" mode that order is tpl, tpj, tpf.
    ''' </summary>
    Private Sub SetTabs()
        Try

            Select Case displaymode
                Case "j"
                    SetTabVisible(tpj, True)
                    SetTabVisible(tph, True)
                    SetTabVisible(tpf, False)
                    SetTabVisible(tps, True)
                    SetTabVisible(tpl, False)
                Case "h"
                    SetTabVisible(tpl, True)
                    SetTabVisible(tpj, True)
                    SetTabVisible(tph, False)
                    SetTabVisible(tpf, True)
                    SetTabVisible(tps, False)
                Case "s"
                    SetTabVisible(tpj, False)
                    SetTabVisible(tph, False)
                    SetTabVisible(tpf, False)
                    SetTabVisible(tps, True)
                    SetTabVisible(tpl, False)
            End Select

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removing and then re-adding moves a page to the end of the tab strip. A hidden page is only
    ''' removed, not disposed, so it can be shown again later.
    ''' </summary>
    Private Sub SetTabVisible(tp As TabPage, vis As Boolean)
        Try
            Dim b = tc.TabPages.Contains(tp)
            tc.TabPages.Remove(tp)
            If vis Then
                tc.TabPages.Add(tp)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub setrunenabled()
        ' Run is enabled only in job mode and only when a batch job (current_bj) is selected.
        butt_setenabled(ts, "run", ((displaymode = "j") And (Not current_bj Is Nothing)))

    End Sub

    ''' <summary>
    ''' Opens the folder that holds the selected export file. An empty name means no row is
    ''' selected.
    ''' </summary>
    Private Sub btnfiled_Click(sender As System.Object, e As System.EventArgs) Handles btnfiled.Click
        Try

            Dim fn As String = GetFileName()
            If fn = "" Then
                Exit Sub
            End If
            OpenDirectory(file_dir(fn))
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Previews the selected file. .grd files open through grid_show_grid and everything else
    ''' through show_file. A missing file is reported in the status bar, not in a dialog.
    ''' </summary>
    Private Sub btnfilesamp_Click(sender As System.Object, e As System.EventArgs) Handles btnfilesamp.Click
        Try
            Dim fn As String = GetFileName()
            If Not fileexists(fn, True) Then
                FileNotFound()
                Exit Sub
            End If
            If fn = "" Then
                Exit Sub
            End If
            ' The extension is lower-cased, so "GRD" and "grd" are treated the same.
            If file_ext(fn).ToLower = "grd" Then
                grid_show_grid(fn)
            Else
                show_file(fn, Nothing, False)
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Opens the selected file by its extension. Any "xls*" extension (xls, xlsx and so on)
    ''' activates the sheet recorded in the history entry. "grd" shows saved results. "sql" opens in
    ''' a SQL window on the recorded database. Anything else is handed to the shell.
    ''' </summary>
    Private Sub btnfileopen_Click(sender As System.Object, e As System.EventArgs) Handles btnfileopen.Click
        Try

            Dim fn As String = GetFileName()
            If Not fileexists(fn, True) Then
                FileNotFound()
                Exit Sub
            End If
            If fn = "" Then
                Exit Sub
            End If

            Dim ext As String = file_ext(fn).ToLower
            If Not fileexists(fn, True) Then
                MsgBox("File " & fn & " cannot be found")
                Exit Sub
            End If
            If ext.StartsWith("xls") Then
                ActivateExcelFileSheet(fn, selected_jh.sheet)
            ElseIf ext = "grd" Then
                show_saved_results(fn, statmsg, True, False)
                statmsg.Text = "Results displayed"
            ElseIf ext = "sql" Then
                ShowInSQLWindow(selected_jh.dbname, fn)
            Else
                ' The "open" verb starts the application the system links to the file type, with
                ' the MDI parent as owner window.
                ShellExecute(My.Forms.dbamdi.Handle.ToInt32, "open", fn, 1, Nothing, 1)
            End If
        Catch ex As Exception
            ' Failures go only to err_msg_debug, so the user sees no dialog here.
            err_msg_debug("ExportHist>prev", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while a grid is loading. Otherwise it reads the Export_History from the current
    ''' row's Tag, then sets the open button's caption and enables the preview button to match.
    ''' </summary>
    Private Sub xgfiles_CurrentRowChanged(sender As System.Object, e As System.EventArgs) Handles xgfiles.CurrentRowChanged
        Try
            If gridloading Then
                Exit Sub
            End If
            Dim has_file As Boolean = xgfiles.CurrentRow IsNot Nothing
            Dim btnopentext = ""
            btnfiled.Enabled = has_file
            btnfilesamp.Enabled = has_file
            If has_file Then
                selected_jh = DirectCast(xgfiles.CurrentRow.Tag, ModHistory.Export_History)
            Else
                selected_jh = Nothing
            End If
            Dim bsql As Boolean
            Dim bgrd As Boolean
            Dim bsamp As Boolean
            ' Case trace: an Excel entry leaves bsamp False, so the caption is "Open File" and
            ' preview is disabled. "sql" gives "Open in SQL window" with preview enabled. "grd"
            ' gives "Display Grid". With no row, all three flags stay False.
            If Not selected_jh Is Nothing Then
                bsamp = True
                If selected_jh.IsExcelFile Then
                    bsamp = False
                Else
                    Select Case selected_jh.FileExt
                        Case "sql"
                            bsql = True

                        Case "grd"
                            bsamp = True
                            bgrd = True
                    End Select
                End If


            End If
            If bgrd Then
                btnfileopen.Text = "Display Grid"
            ElseIf bsql Then
                btnfileopen.Text = "Open in SQL window"
            Else
                btnfileopen.Text = "Open File"
            End If
            ' The buttons are laid out again after the caption change.
            ModMenuToolBar.SetButtonPositions(New Button() {btnfilesamp, btnfileopen, btnfiled}, 10)
            ' This overrides the enabled state set above, so an Excel file disables preview even
            ' though a row is selected.
            btnfilesamp.Enabled = bsamp
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns "" when no export entry is selected. Callers treat "" as nothing to act on.
    ''' </summary>
    Private Function GetFileName() As String
        Try
            If Not selected_jh Is Nothing Then
                Return selected_jh.filename
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function
    Private Sub FileNotFound()
        statmsg.Text = "File cannot be found"
    End Sub
    ''' <summary>
    ''' Sends toolbar clicks, matched on the lower-cased item Name, to the same handlers as the
    ''' menus. Those handlers get Nothing for both sender and e.
    ''' </summary>
    Private Sub ts_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Try

            If e.ClickedItem Is Nothing Then
                Exit Sub
            End If
            Select Case e.ClickedItem.Name.ToLower
                Case "job"
                    menjobs_Click(Nothing, Nothing)
                Case "history"
                    menhist_Click(Nothing, Nothing)
                Case "sched"
                    menscheduler_Click(Nothing, Nothing)
                Case "help"
                    showhelp()
            End Select

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' The help topic depends on displaymode, and in job mode also on hist_item_selected. The
    ''' starting value stays whenever nothing matches, for example job mode with "f" or "log".
    ''' </summary>
    Private Sub showhelp()
        Dim helpid As Integer = 2418
        Try

            Select Case displaymode
                Case "j"
                    Select Case hist_item_selected
                        Case "d"
                            helpid = 2418
                        Case "h"
                            helpid = 2434
                        Case "sch"
                            helpid = 2437
                    End Select
                Case "h"
                    helpid = 2421
                Case "s"
                    helpid = 2439
            End Select

            show_help(helpid, Me)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnrun_Click(sender As System.Object, e As System.EventArgs) Handles btnrun.Click
        RunJob()
    End Sub


    Private Sub unused_tshist_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)

    End Sub
    Private Sub menscheduler_Click(sender As System.Object, e As System.EventArgs) Handles menscheduler.Click
        ' Switches to scheduler mode with no task to preselect.
        ShowMainGrid("s", "")
    End Sub

    Private Sub btnsched_Click(sender As System.Object, e As System.EventArgs) Handles btnsched.Click
        Try
            tc.SelectedTab = tps
            rb3.Checked = True

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each tab's Tag string is the panel code for ShowBottomPanel. A Tag of Nothing becomes "",
    ''' which matches no case.
    ''' </summary>
    Private Sub tc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tc.SelectedIndexChanged
        Try

            If Not tc.SelectedTab Is Nothing Then
                ShowBottomPanel(CStr(tc.SelectedTab.Tag))
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Owner-draws each tab caption. The selected tab is drawn in bold red, all others in the
    ''' control's font and black.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles tc.DrawItem
        Dim tabctl As TabControl = DirectCast(sender, TabControl)
        Dim g As Graphics = e.Graphics
        Dim tmpFont As Font = tabctl.Font
        Dim OptBrush As New SolidBrush(Color.Black)
        Dim tabBounds As RectangleF = tabctl.GetTabRect(e.Index)

        If tabctl.SelectedIndex = e.Index Then
            tmpFont = New Font(tmpFont, FontStyle.Bold)
            OptBrush.Color = Color.Red
        End If
        g.DrawString(tabctl.TabPages(e.Index).Text, tmpFont, OptBrush, tabBounds)
        OptBrush.Dispose()
        ' Only the bold font made here is disposed. tabctl.Font belongs to the control.
        If tmpFont IsNot tabctl.Font Then tmpFont.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the schedule editor for a new task, from bj when one is given or blank otherwise. The
    ''' start time is one hour from now, in the same format the task grid uses.
    ''' </summary>
    Private Sub SetupNewSchedule(bj As Batch_Job)
        Try

            txttaskname.Enabled = True
            If Not bj Is Nothing Then
                txttaskname.Text = bj.jobname
                txttaskdesc.Text = bj.jobdesc
                txttaskaction.Text = bj.bat_filename
            Else
                txttaskname.Text = ""
                txttaskdesc.Text = ""
                txttaskaction.Text = ""
            End If
            ' Changing SelectedIndex fires cmbsfreq_SelectedIndexChanged. Index 1 hides both the
            ' weekly and the monthly groups.
            cmbtaskfreq.SelectedIndex = 1
            chktaskenabled.Checked = True
            txttaskuserid.Text = ""
            txttasktime.Text = Now.AddHours(1).ToString("yyyy-MM-dd HH:mm:ss")
            chkrunwhenposs.Checked = False
            chksecopt.Checked = False
            SetSchedControlsRO(True)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub btnsdt_Click(sender As Object, e As EventArgs) Handles btntasksel.Click
        ' The dbadate dialog's fields are set before ShowDialog. An empty dbadate_result, as on
        ' cancel, leaves the time text unchanged.
        dbadate.db = Nothing
        dbadate.indate = txttasktime.Text
        dbadate.colprecision = 0
        dbadate.datatype = "s"
        dbadate.ShowDialog()
        If dbadate_result <> "" Then
            txttasktime.Text = dbadate_result
        End If

    End Sub


    Private Sub cmbsfreq_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbtaskfreq.SelectedIndexChanged
        Try

            ' Only one of the weekly and monthly groups can be visible, and the list it needs is
            ' filled on demand.
            Me.gbweek.Visible = (cmbtaskfreq.SelectedIndex = 2)
            Me.gbmonth.Visible = (cmbtaskfreq.SelectedIndex = 3)
            Select Case cmbtaskfreq.SelectedIndex
                Case 2 'weekly
                    LoadDaysOfWeeks()
                Case 3 'monthly
                    LoadMonths()
                    LoadDaysOfMonth()
            End Select

        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkslastday_CheckedChanged(sender As Object, e As EventArgs) Handles chkslastday.CheckedChanged
        ' Days of the month can be edited only when "last day" is unchecked and the schedule is
        ' not read-only.
        Me.lstdaysofm.Enabled = Not chkslastday.Checked And Not sched_readonly
    End Sub
    Private Sub LoadMonths()
        Try

            ' Filled once. The Count check stops repeated frequency changes from adding duplicate
            ' items.
            If lstmons.Items.Count = 0 Then
                For Each s As String In ms.LoadMonths(False)
                    lstmons.Items.Add(s)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub LoadDaysOfWeeks()
        Try
            If lstdays.Items.Count = 0 Then
                For Each s As String In ms.LoadDaysOfWeek()
                    lstdays.Items.Add(s)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub LoadDaysOfMonth()
        Try

            If lstdaysofm.Items.Count = 0 Then
                ' The items are "1" to "31", so a day's list index is day - 1. SetDaysOfMonth
                ' depends on this.
                For i As Integer = 1 To 31
                    lstdaysofm.Items.Add(i.ToString)
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Unchecks every day, then checks each entry of t.daysofmonth at index day - 1 (day 5 is index
    ''' 4). The list must already be filled by LoadDaysOfMonth. An out-of-range day throws, and the
    ''' days after it are skipped.
    ''' </summary>
    Private Sub SetDaysOfMonth(t As Sched_Task_Info)
        Try

            For i As Integer = 0 To lstdaysofm.Items.Count - 1
                lstdaysofm.SetItemChecked(i, False)
            Next
            For Each i As Integer In t.daysofmonth
                lstdaysofm.SetItemChecked(i - 1, True)
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub SetDaysOfWeek(t As Sched_Task_Info)
        SetListboxFromBits(lstdays, t.daysofweek)
    End Sub

    Private Sub SetMonths(t As Sched_Task_Info)
        SetListboxFromBits(lstmons, t.monthsofyear)
    End Sub

    ''' <summary>
    ''' Bit i of hexval drives item i. For example, 5 (binary 101) checks items 0 and 2 and unchecks
    ''' the rest. The power is cast to Long because ^ returns a Double.
    ''' </summary>
    Private Sub SetListboxFromBits(lb As System.Windows.Forms.CheckedListBox, hexval As Integer)
        Try

            For i As Integer = 0 To lb.Items.Count - 1
                lb.SetItemChecked(i, (hexval And CLng(2 ^ i)) > 0)
            Next
        Catch ex As Exception
        End Try

    End Sub
    Private Function GetDaysOfWeek() As Integer
        ' The week-day list and a count of 7 are passed, and the result uses the same bit layout
        ' that SetDaysOfWeek reads back into lstdays.
        Return GetBitsFromListbox(lstdays, 7)
    End Function
    Private Function GetMonths() As Integer
        ' Same as GetDaysOfWeek but for lstmons, with a count of 12, matching SetMonths.
        Return GetBitsFromListbox(lstmons, 12)
    End Function

End Class
