Imports System.Drawing.Printing
Imports System.Windows.Forms.ToolStripMenuItem
Imports System.ComponentModel
Imports System.Data.SqlClient

Imports Syncfusion.XlsIO
Imports Xceed.Grid
Imports Xceed.Grid.Printing

Imports Xceed.Utils.Data
Imports Xceed.Grid.Persistence
Imports Xceed.Grid.Serialization
Imports Xceed.Chart
Imports RowEventArgs = Xceed.Grid.RowEventArgs
Imports Xceed.Chart.Core

Partial Friend Class dbadata
  Inherits System.Windows.Forms.Form

  Private Sub dbadata_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    ' Any failure in the load reports through errhand and skips every later step of the setup.
    On Error GoTo errhand

    Dim rc As String

    initialise_form(Me)
    Me.Panel1.BackColor = Color.FromArgb(244, 244, 244)
    init_ts(ts)

    ' Passed to get_toolbar_info in show_toolbar as the default list, so it and toolbar_id must be
    ' set before show_toolbar runs.
    default_toollist = "security,,print,export:d:0,copy,find,findnext:d:0,unfind:d:0,edit,link,,rownum,groupbar,varwidth,colsplit:d:0,,totals,,collapse,collapseA:d:0,expand,expandA:d:0,subtotals,,formgrid:r,layout,,rowdisp,rowupd,rowdel,rowdup,rownew,,refresh,search,sqla,query,chart,pivot,more:r,closequery,pause,abort,,help"
    toolbar_id = "data9"
    show_toolbar()

    Me.statinfo.Items.Item(1).Visible = False
    Me.lblmsg.Visible = True
    init_ts_simple(tsparms)
    init_ts_simple(tsfindc)

    rc = "close"
    setup_toolbar_ts(tsparms, "tsparms", rc, 0)
    setup_toolbar_ts(tsfindc, "tsparms", rc, 0)

    init_ts_simple(tsfind)
    rc = "left,right,find:l"
    setup_toolbar_ts(tsfind, "tsfind", rc, 0)

    tsfind.Items("left").Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
    tsfind.Items("right").Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
    tsfind.Items("find").Text = "..."

    menfindp.Visible = philc

    ' The setting is read only while the style is negative, so a value that is already set is
    ' kept. Val gives 0 for a non-numeric setting.
    If Not datasearch_style >= 0 Then
      datasearch_style = Val(Get_Setting("Options", "searchstyle", "0", False, False))
    End If
    window_setpos_simple(Me, 2, 4, windowname, False, False)

    formload = False
    upd_mode = False

    reapply_colwidths_on_refresh = True
    build_sendto()

    If session_autosave Then
      Timer1.Enabled = True
      ' Interval is in milliseconds and the period in seconds, so 60 becomes 60000. A period of 0
      ' or less makes Interval throw, which jumps to errhand.
      Timer1.Interval = opt.AutoSaveSessionPeriod.value * 1000
    Else
      Timer1.Enabled = False
    End If

    set_menu_image(menretrieve, "grd")
    set_menu_image(mensave, "save")
    set_menu_image(menexport, "export")
    set_menu_image(mensql, "sqla")
    set_menu_image(mengui, "query")
    set_menu_image(menlock, "security")
    set_menu_image(menprint, "print")
    set_menu_image(menunhiderows, "unfind")


    set_menu_image(mencopy, "copy")
    set_menu_image(menfindtext, "find")
    set_menu_image(menrefindtext, "findnext")
    set_menu_image(menemode, "edit")
    set_menu_image(menpaste, "paste")
    set_menu_image(menepk, "key")

    set_menu_image(menrownumbers, "rownum")
    set_menu_image(mengby, "groupbar")
    set_menu_image(menrh, "varwidth")

    set_menu_image(menexp0, "collapse")
    set_menu_image(menexp1, "expand")
    set_menu_image(menexp2, "collapseA")
    set_menu_image(menexp3, "expandA")
    set_menu_image(menref0, "refresh")
    set_menu_image(mengetmore, "next")
    set_menu_image(menqclose, "cancel")

    ' JIRA-618
    set_menu_image(_menshowrow_0, "rowdisp")
    set_menu_image(_menshowrow_1, "rowupd")
    set_menu_image(_menshowrow_2, "rowdel")
    set_menu_image(_menshowrow_3, "rowdup")
    set_menu_image(_menshowrow_4, "rownew")

    set_menu_image(menrelshow, "rowdisp")
    set_menu_image(ToolStripMenuItem2, "rowupd")
    set_menu_image(ToolStripMenuItem3, "rowdel")
    set_menu_image(ToolStripMenuItem4, "rowdup")
    set_menu_image(menrelnew, "rownew")

    set_menu_image(conXgRelCell, "copy") ' JIRA-1250
    set_menu_image(ToolStripMenuItem8, "copy")

    set_menu_image(menquery, "search")
    set_menu_image(_menrowu_0, "rowdisp")
    set_menu_image(_menrowu_1, "rowupd")
    set_menu_image(_menrowu_2, "rowdel")
    set_menu_image(_menrowu_3, "rowdup")
    set_menu_image(_menrowu_4, "rownew")
    set_menu_image(menc3, "copy")
    set_menu_image(mencop2, "copy")
    set_menu_image(menecopy, "copy")
    set_menu_image(menfilt, "search")
    set_menu_image(mencellsum, "sum")
    set_menu_image(menhelp, "help")

    set_menu_image(menpaste2, "paste")

    set_menu_image(mencalc, "subtotals")

    set_menu_image(mendataformat, "formgrid")
    set_menu_image(menlaya, "layout")
    set_menu_image(menpiv, "pivot")

    set_menu_image(menfixedsplit, "colsplit")

    set_menu_image(mencellhigh, "cellhigh")


    rc = Get_Setting("Menu", windowname, "")
    If rc <> "" Then
      ' DirectCast fails unless the parent is a dbamdi. The same saved shortcut string is applied
      ' to the parent's menu and to this form's menu.
      ApplyMenuShortCutKeys(DirectCast(MdiParent, AQT.dbamdi).MainMenu1.Items, rc)
      ApplyMenuShortCutKeys(MainMenu1.Items, rc, True)
    End If

    gridsel.StartSel()
    AddHandler xgData.DataRowTemplate.RowSelector.MouseDown, AddressOf Xgdata_RowSelector_MouseDown
    Exit Sub

errhand:
    err_msg_simple("data_load", Err.Description)
    Exit Sub

  End Sub

  ' return true if setup actually setup the panel otherwise return false
  Private Function SetupParmsPanel(ByVal queryparms As Collection) As Boolean

    Dim i As Integer

    Try

      ' Returns False for no collection, an empty one or one with no parameters. An exception also
      ' returns False, so a caller cannot tell a failure from having no parameters.
      If queryparms Is Nothing Then Return False
      If queryparms.Count = 0 Then Return False
      If NumQueryParms(queryparms) = 0 Then Return False

      panelparms.BackColor = SystemColors.Control
      aqtp = New AQTParms
      With aqtp
        .db = db
        .tsl = ToolStripStatusLabel1 ' not required
        .leftposD = 15
        .leftposV = 150
        .leftposT = 150
        .f = Me
        .btngo = btngo
      End With

      aqtp.LoadParmsIntoPanel(queryparms, panelparms, False, btngo, tsparms, True, False, False, 350, False)

      '' reset width of panel + button in case loaded 
      aqtp.set_widths2(panelparms, btngo)

      '' make the buttons on tsparameter - so they can be seen in the <<
      For i = 0 To tsparms.Items.Count - 1
        tsparms.Items(i).Margin = New Padding(0, 0, 0, 0)
      Next

      Return True

    Catch ex As Exception
      Return False
    End Try

  End Function

  Private Sub menparms_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles menparms.CheckedChanged
    ' The View menu's check shows or hides the parameters panel.
    panelparms.Visible = menparms.Checked
    doresize()
  End Sub

  Private Sub btngo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btngo.Click
    ' The values typed in the panel go into the query parameters before the query runs again.
    If Not aqtp Is Nothing Then aqtp.SaveParms(panelparms)
    RunChangedParms()
  End Sub

  Private Sub tsparms_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsparms.ItemClicked
    ' "close" clears the menu check, and menparms_CheckedChanged hides the panel.
    If e.ClickedItem.Name = "close" Then menparms.Checked = False
  End Sub

  Private Sub txtvalue_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    ' The sender is converted to TextBox, so only TextBox controls may use this handler.
    Dim tb As TextBox = eventSender

    ' JIRA 1363 add double click option to display
    'might need to add similar code in DoSearchInWindow or at least in the result set form.
    txtdetail = tb.Text
    dbatxtdetail.ShowDialog()
    tb.Text = txtdetail

  End Sub

  Private Sub set_run_buttons()
    butt_setenabled(ts, "run", False)
    butt_setenabled(ts, "stop", False)
    butt_setenabled(ts, "abort", False)
  End Sub

#Region "Toolbar"
  'Summary:  corresponds to private sub populate_toolbar in Fox
  Private Sub show_toolbar()

    ''' has to be given as show_toolbar it is in AQTInclude (formname has to be same as the filename of the form)

    toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)

    ' a few bits of mess

    toollist = Replace(toollist, "more,", "more:a,")

    setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)

    butt_setenabled(ts, "findnext", datasearch_style = 0)
    butt_setenabled(ts, "pause", False)
    ' A missing item gives Nothing here, but an item that is not a ToolStripButton makes
    ' DirectCast throw.
    abortbutton = DirectCast(ts.Items("abort"), System.Windows.Forms.ToolStripButton)
    pausebutton = DirectCast(ts.Items("pause"), System.Windows.Forms.ToolStripButton)

    ''' not doing layout just yet
    butt_setvis(ts, "layout", False)

    Dim sb As ToolStripSplitButton
    ' The item is absent when the user's toolbar list leaves it out.
    If Not ts.Items("formgrid") Is Nothing Then
      sb = DirectCast(ts.Items("formgrid"), ToolStripSplitButton)
      ' Clearing first stops repeated calls from stacking items. Handlers go only on the new
      ' items, so each click is handled once.
      sb.DropDownItems.Clear()
      add_toolbar_dropdownitem(sb, "Save Layout", "save", "save", False)
      add_toolbar_dropdownitem(sb, "Load Layout", "open", "open", False)
      add_toolbar_dropdownitem(sb, "Highlight Cells", "cellhigh", "cellhigh", False)

      ' try moving this into here so dont have to duplicate for each menu item
      For Each menu_item As ToolStripMenuItem In sb.DropDownItems
        AddHandler menu_item.Click, AddressOf MenuItemClicked
      Next menu_item


    End If

    Dim dd As ToolStripDropDownItem
    ' JIRA 1560 add Get More Rows as dropdown
    If Not ts.Items("more") Is Nothing Then
      dd = DirectCast(ts.Items("more"), ToolStripDropDownItem)
      dd.DropDownItems.Clear()
      add_toolbar_dropdownitem(dd, "Get More Rows (adding rows to grid)", "moreA", "moreA", False)
      add_toolbar_dropdownitem(dd, "Get More Rows (starting with an empty grid)", "moreR", "moreR", False)
      For Each menu_item As ToolStripMenuItem In dd.DropDownItems
        AddHandler menu_item.Click, AddressOf MenuItemClicked
      Next menu_item
    End If

    butt_setvis(ts, "export", Not opt.DisableExport(db))
    menexport.Visible = Not opt.DisableExport(db)

    set_buttons()
    set_checked()
    show_expand_buttons()
    set_run_buttons()

  End Sub

  Private Sub MenuItemClicked(ByVal sender As Object, ByVal e As EventArgs)
    Try
      Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

      ' Dispatch is by item Name, so the names given to add_toolbar_dropdownitem must match these
      ' Case labels exactly.
      Select Case item.Name
        Case "save"
          Layout_Load_Save(True)
        Case "open"
          Layout_Load_Save(False)
        Case "cellhigh"
          mencellhigh_Click(Nothing, Nothing)
        Case "moreA"
          Me.GetMoreRows(True)
        Case "moreR"
          Me.GetMoreRows(False)
      End Select
    Catch ex As Exception
      err_msg_simple("MenuItemClicked", ex)
    End Try
  End Sub
#End Region

  Private Sub dbadata_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' when you press Control-F4 the formclosing hasnt had a chance to run, so cancel shouldnt hit,
    ' in the formclosing event cancel is always false, so to make it get called and possibly cancel
    ' intercept WM_QUERYENDSESSION in the main form

    Dim reason As CloseReason

    Try

      reason = eventArgs.CloseReason
      ' At machine shutdown there is no prompt. A fetch is flagged to stop and the open query is
      ' closed, and pending rows are not saved.
      If reason = CloseReason.WindowsShutDown Then
        If dbug Then mod_trace("dbadata detected machine shut down", Str(fetching_data), Str(more_rows))
        If fetching_data Then abort = True
        If more_rows Then close_query()
      Else
        ' Any other close reason can be cancelled. IsOKToClose returning False keeps the window
        ' open.
        eventArgs.Cancel = Not IsOKToClose()
      End If

    Catch ex As Exception
      err_msg_simple("dabdata > FromClosing: ", ex.Message)
    End Try

  End Sub

  Public Function IsOKToClose() As Boolean

    Try

      If has_pending_changes Then
        ' OkCancel (1) plus AbortRetryIgnore (2) gives style 3, which is the YesNoCancel set of
        ' buttons, so the Yes, No and Cancel cases below are the only ones that can come back.
        Select Case MsgBox("You have new rows pending. Do you want to save these changes?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question)
          Case MsgBoxResult.Yes
            ' Yes saves the rows but still returns False, so the window stays open and the user
            ' has to close it again.
            menapply_Click(menapply, New EventArgs())
            Return False
          Case MsgBoxResult.No
            ' carry on and close
          Case MsgBoxResult.Cancel
            Return False
        End Select
      End If

      If dbarow_window_open Then
        Dim s As String = "Cannot close the window as the row-detail window is still open"
        IsOKToClose = False ' JIRA-4108
        MsgBox(s)
        If Not dbarow_window Is Nothing Then
          dbarow_window.Activate()
          dbarow_window.BringToFront()
          If dbarow_window.WindowState = FormWindowState.Minimized Then
            dbarow_window.WindowState = FormWindowState.Normal
          End If
        End If
        Return False
      End If

      If fetching_data Then
        MsgBox("Cannot close the window while still fetching data")
        Return False
      End If

      ' Runs only after every check has passed, so an open query is closed only when the window
      ' really will close.
      If more_rows Then close_query()

      Return True

    Catch ex As Exception
      ' Any error keeps the window open rather than risking the loss of pending rows.
      Return False
    End Try

  End Function

  Private Sub dbadata_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
    ' side effect - when switching between mdi windows this gets fired
    On Error Resume Next
    ' Errors are ignored, and only the active MDI child resizes its controls.
    If Not dbamdi.ActiveMdiChild Is Me Then Exit Sub

    doresize()

  End Sub

  Private Sub dbadata_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    Try

      If showing_filter_window Then
        frmquery.Close()
      End If

      ' The links held by the SQL and query-builder forms are cleared so they no longer reach this
      ' closed form.
      m_filterRow = Nothing
      If Not dbadata_dbasql Is Nothing Then dbadata_dbasql.dbasql_dbadata = Nothing
      If Not dbadata_dbagui Is Nothing Then dbadata_dbagui.dbadata_form = Nothing
      CloseForm = True

      ' An edit is ended before the rows are cleared underneath it.
      If Not xgData.CurrentCell Is Nothing Then
        If xgData.CurrentCell.IsBeingEdited Then
          xgData.CurrentCell.LeaveEdit(False)
        End If
      End If

      xgData.GroupTemplates.Clear()
      xgData.DataRows.Clear()
      xgRel.DataRows.Clear()

      window_savepos_simple(Me, 2, 4)
      cleanup_lobfiles()
      dbamdi.do_unload(Me)
      GC.Collect() ' remove anything from memory so if you have a lot of big forms open this will release the resources
    Catch ex As Exception
      err_msg_simple("dbadata > FormClosed: ", ex.Message)
    End Try

  End Sub

  Private Sub dbadata_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
    ' A closed window leaves the session, as the other windows do, unless the session is being
    ' saved on exit. The autosave timer stops with the window.
    Timer1.Enabled = False
    If Not datasess Is Nothing And Not SavingSessionOnExit Then
      datasess.Remove()
      datasess = Nothing
    End If
  End Sub

  Private Sub menapply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menapply.Click

    Dim status As String
    Dim rc As Short
    Dim sql, errmsg As String
    Dim maxrows As Integer
    Dim count As Integer

    Try
      abort = False

      sql = ""
      errmsg = ""
      maxrows = GetNumberOfApplyRows()

      InsertPasteRows = True

      ''' this should not be done by a do loop as this continues round if make a change to
      ''' the ranking , so sorted descending, will get many more rows to apply

      butt_setenabled(ts, "abort", True)

      Dim row As Xceed.Grid.DataRow
      For Each row In xgData.DataRows
        If obj_value(row.Tag) = "*" Then

          count += 1
          ' The status text and DoEvents run every 5th row (5, 10, 15 ...). DoEvents lets a click
          ' on Abort reach the loop between inserts.
          If count > 0 And count Mod 5 = 0 Then
            ToolStripStatusLabel1.Text = "Inserting row " & count & " of " & maxrows & ". Click Abort to stop."
            DoEvents()
          End If

          If abort Then count -= 1 : Exit For
          sql = gen_changes_xg(row, "insert", errmsg)
          rc = apply_changes(sql, "insert", opt.edit_prompt_insert.value, False, errmsg, False, False)
          ' A failed insert leaves at once: has_pending_changes stays True, later rows keep their
          ' "*" tag and the Finally block still disables Abort.
          If rc <> 0 Then
            Exit Sub
          Else
            ' do nothing
          End If
          ' Clearing the tag takes the row out of the pending set, so a later apply does not
          ' insert it again.
          row.Tag = ""
          row.ResetBackColor()
          Try
            If row.Visible Then row.BringIntoView()
          Catch ex As Exception
          End Try

        End If
      Next row

      ' Aborted only counts if rows are left over. count holds only the rows actually inserted,
      ' so an abort at the last pending row still reads Aborted.
      Dim aborted As Boolean = abort And count < maxrows

      If aborted Then status = "Aborted" Else status = "Completed"

      ToolStripStatusLabel1.Text = status & " after inserting " & format_word("row", count)

      ' After an abort the pending flag and InsertPasteRows are left set, because untagged "*"
      ' rows still wait to be inserted.
      If aborted Then Exit Sub

      has_pending_changes = False
      set_buttons()
      ' dont want old rows to be searchable while you expect the grid to contain just new rows
      ModGrid.GridApplyStyle(xgData, , )
      set_pk_cols_xg()
      InsertPasteRows = False

    Catch ex As Exception
      err_msg_simple("menapply_Click", ex.Message)
    Finally
      butt_setenabled(ts, "abort", False)
    End Try


  End Sub

  ''' <summary>
  ''' Rows tagged "*" are the new rows still to be inserted. This count gives the total shown in the
  ''' progress text.
  ''' </summary>
  Private Function GetNumberOfApplyRows() As Integer

    Dim maxrows As Integer = 0
    For Each row As Xceed.Grid.DataRow In xgData.DataRows
      If obj_value(row.Tag) = "*" Then maxrows += 1
    Next

    Return maxrows

  End Function

  'UPGRADE_WARNING: Event menapply.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub menapply2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menapply2.Click
    menapply_Click(menapply, New System.EventArgs())
  End Sub


  'UPGRADE_WARNING: Event menc3.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub menc3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menc3.Click

    do_copy_new_xg(xgData, ToolStripStatusLabel1, dbamdi, False, gridsel)
    Exit Sub

  End Sub

#Region "Subtotals Button"

  'UPGRADE_WARNING: Event mencalc.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub mencalc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencalc.Click

    Dim msg As String

    ' Subtotals work on groups, so ungrouped data is refused before the dialog opens.
    If xgData.Groups.Count = 0 Then
      msg = "This function can only be used when the data has been grouped"
      MsgBox(msg, MsgBoxStyle.Information)
      Exit Sub
    End If

    dbadatatot.f = Me
    dbadatatot.ShowDialog()

  End Sub
#End Region

#Region "Menu Functions"

  'UPGRADE_WARNING: Event menu.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub mencellsum_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencellsum.Click
    AQT.ModGrid.ColSumCells(xgData, gridsel)
  End Sub

  'UPGRADE_WARNING: Event menCols.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub mencols_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencols.Click

    ' Column info needs the live query text and the connection, and a retrieved query has neither.
    If dbadata_retrieved Then
      MsgBox("Column Info not available for a Retrieved Query")
      Exit Sub
    End If

    ' this all seems messy but leave it alone as now works
    If db Is Nothing Then
      MsgBox("Function not available.There is no connection to the database")
      Exit Sub
    End If

    ' The SQL is split only once, and later calls reuse the result.
    If Not sql_done_split Then splitup_sql()

    dbacols_load_xg(dbacols.xgCols)

    dbacols.ShowDialog()

  End Sub
#End Region

#Region "Compare Function"

  'UPGRADE_WARNING: Event menCompa.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
  Private Sub mencompa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencompa.Click

    ' The compare matches rows one to one, and grouped data is refused.
    If xgData.Groups.Count > 0 Then
      MsgBox("Cannot do the compare when your data is grouped", MsgBoxStyle.Information)
      Exit Sub
    End If

    dbacompform_f = Me ' vital as dbacompform uses this to find its parent form with the grid that it is going to compare to - ie this one
    ' otherwise it doesnt know the parent_form to use
    ' eg could be dbadata which is a mdichild window but the compare is a modal window
    dbacompform.ShowDialog()

    If dbacompform_f Is Nothing Then Exit Sub ' cancel was clicked

    dbacompr.xg = xgData
    dbacompr.f = ""
    dbacompr.showmsg = True
    ' After the dialog, dbacompform_f holds the form whose grid is compared with this one.
    dbacompr.xg2 = dbacompform_f.xgData
    dbacompr.setup_window()
    dbacompr.do_compare_xg()

    dbacompr.Show()

  End Sub

#End Region

End Class
