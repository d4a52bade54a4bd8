' Handles menu, timer and filter events for a SQL window form and moves the window's state to and
' from a sqlsession object. SessSaveSession first copies window state into the session through
' SessSetSessionFromWindow. It then writes parameters and SQL text, or only the changed ones on a
' timer save, and on a full save exports every result grid tab through SessionSaveGrid.
' SessSetWindowFromSession does the reverse and re-creates saved grids with SessionImportGrid. The
' SavingSession and OpeningSession flags bracket these operations, and Timer1 skips its autosave
' while a save is running. Other handlers adjust ec's zoom, line spacing, bookmarks and block
' selection, and maintain the xgparms grid, whose rows carry aqt_global_parm objects.
Imports System.IO
Imports System.Xml
Imports AQTAdv.MenuStripEx
Imports AQTAdv.Grid.Printing
Imports System.Drawing.Printing
Imports System.Management
Imports Microsoft.Win32.TaskScheduler
Imports Syncfusion.Windows.Forms.Edit

Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Maps 1 through 9 to _ment_1 through _ment_9. Any other index, including 0, negatives and 10
    ''' or more, falls to Case Else and returns _ment_10.
    ''' </summary>
    Private Function ment(ByVal index As Short) As ToolStripMenuItem
        Select Case index
            Case 1 'autocommit
                Return _ment_1
            Case 2 'list
                Return _ment_2
            Case 3
                Return _ment_3
            Case 4
                Return _ment_4
            Case 5
                Return _ment_5
            Case 6
                Return _ment_6
            Case 7
                Return _ment_7
            Case 8
                Return _ment_8
            Case 9
                Return _ment_9
            Case Else
                Return _ment_10
        End Select
    End Function

    ''' <summary>
    ''' The clicked item's Tag picks the action. "c" runs menddl_Click, and any other tag is
    ''' converted with Val, so "3" becomes action 3 and non-numeric text becomes 0. Val returns a
    ''' Double, so a number outside the Int16 range throws when it is assigned to i.
    ''' </summary>
    Private Sub mencret_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mencret.DropDownItemClicked
        Dim s As String
        s = e.ClickedItem.Tag
        If s = "c" Then
            Call menddl_Click(Nothing, Nothing)
        Else
            Dim i As Int16
            i = Val(s)
            Call adm_do_action(i)
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if it is wired with AddHandler. It rebuilds
    ''' the column list from collist_tab using the box text, then recolours the box. Any exception,
    ''' including a sender that is not a ToolStripTextBox, is swallowed.
    ''' </summary>
    Private Sub txtcolfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim t As ToolStripTextBox = sender
            loadcollist(collist_tab, t.Text)
            SetFilterColour(t)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Autosaves only when a session exists and neither a normal save nor an exit save is in
    ''' progress. OnlySaveChanges=True means only changed parameters or SQL are written and grids
    ''' are not exported, which keeps each tick cheap.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Not (sqlsess Is Nothing) And SavingSession = False And SavingSessionOnExit = False Then
            SessSaveSession(sqlsess, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Passes the same "Filter" text that the Leave handler passes to FilterReset, so the two calls
    ''' agree on the box's placeholder.
    ''' </summary>
    Private Sub txtcolfilter_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim t As ToolStripTextBox
            t = sender
            FilterEnter(t, "Filter")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtcolfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim t As ToolStripTextBox
            t = sender
            FilterReset(t, "Filter")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub menexplain2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexplain2.Click
        do_sql(GetSQLText_Net(ec, get_sql_text_partial, 5, 0), "X", "", "", False, True, "", Nothing, Nothing, True, Nothing)
    End Sub

    ''' <summary>
    ''' Returns "" when the lookup throws. Otherwise it returns "Query Cost is " followed by the
    ''' result, so callers can test for an empty string to detect failure.
    ''' </summary>
    Private Function GetExplainCost(ByVal explainid As String, ByVal stmtno As Integer) As String
        Dim cost As String = ""
        Try
            Dim result = modvx.get_explain_cost(db, explainid, stmtno, "", statsql)
            cost = "Query Cost is " & result
        Catch ex As Exception

        End Try
        Return cost
    End Function

    ''' <summary>
    ''' Copies the window's current state into the session's parameters, turning yes/no flags into
    ''' text with set_yn. The inner Catch reports the error, and the outer one swallows anything the
    ''' report itself throws. When dbasql_tab is Nothing, tablename keeps its previous value.
    ''' </summary>
    Friend Sub SessSetSessionFromWindow(ByVal sql_session As sqlsession)
        Try
            Try
                ' A window without a database stores an empty dbname rather than failing.
                If db Is Nothing Then
                    sql_session.dbname.parmvalue = ""
                Else
                    sql_session.dbname.parmvalue = db.basename
                End If
                With sql_session
                    .listboxpos.parmvalue = listboxpos
                    .showgrid.parmvalue = set_yn(showdata, False)
                    .showmultgrids.parmvalue = set_yn(showMultipleGrids, False)
                    .linenumbers.parmvalue = set_yn(menline.Checked, False)
                    .linewrap.parmvalue = set_yn(menwrap.Checked, False)
                    If dbasql_tab IsNot Nothing Then
                        .tablename.parmvalue = dbasql_tab.tabname_quoted
                    End If
                    .queryname.parmvalue = queryname
                    .querytime.parmvalue = querytime
                    ' The tab index is stored as text. SelectedIndex is -1 when no tab is
                    ' selected, and SessSetWindowFromSession ignores that value on restore.
                    .currenttab.parmvalue = tcgrid.SelectedIndex.ToString
                    .maxrows.parmvalue = GetMaxRows(db).ToString
                    .caption.parmvalue = caption
                    .buttoncaption.parmvalue = sbutt.Text
                    .buttonid.parmvalue = sbutt.Name
                    .IsModified.parmvalue = is_modified
                End With
            Catch ex As Exception
                err_msg_debug("SetDBSession", ex.Message, "")
            End Try
        Catch ex As Exception
        End Try
    End Sub


    Private Sub menindent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menindent.Click
        Try
            If menindent.Checked Then
                ec.AutoIndentMode = Enums.AutoIndentMode.Block
            Else
                ec.AutoIndentMode = Enums.AutoIndentMode.None
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub menblocksel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menblocksel.Click
        blocksel()
    End Sub

    ''' <summary>
    ''' Toggles UseBlocksel instead of reading the menu's Checked state, so two calls return to the
    ''' starting mode. The toolbar button and the menu check are both set from the flag so they stay
    ''' in step whichever one triggered the change.
    ''' </summary>
    Private Sub blocksel()
        Try
            UseBlocksel = Not UseBlocksel
            If UseBlocksel = True Then
                ec.SelectionMode = Syncfusion.Windows.Forms.Edit.Enums.SelectionModes.Block
            Else
                ec.SelectionMode = Syncfusion.Windows.Forms.Edit.Enums.SelectionModes.Normal
            End If
            butt_setchecked(tsed, "blocksel", UseBlocksel)
            menblocksel.Checked = UseBlocksel
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores window state from a saved session. OpeningSession stays True for the whole load and
    ''' is cleared in Finally, so it resets even when a step throws.
    ''' </summary>
    Public Sub SessSetWindowFromSession(ByVal open_sqlsess As sqlsession)
        Dim t_exp As String
        Dim pos As Integer
        Dim sql_session As sqlsession
        Try
            OpeningSession = True

            sql_session = open_sqlsess
            sql_session.showmultgrids.parmvalue = set_yn(showMultipleGrids, False)
            menline.Checked = sql_session.linenumbers.IsTrue
            menwrap.Checked = sql_session.linewrap.IsTrue

            If Not dbasql_tab Is Nothing Then
                sql_session.tablename.parmvalue = dbasql_tab.tabname_quoted
            End If

            ' The max-rows toolbar item is updated only if it exists on ts.
            If Not ts.Items("mrows") Is Nothing Then
                ts.Items("mrows").Text = sql_session.maxrows.parmvalue
            End If

            is_modified = sql_session.IsModified.parmvalue
            caption = sql_session.caption.parmvalue
            ' A blank saved caption or button id leaves the window's current values in place.
            If sql_session.buttoncaption.parmvalue <> "" Then
                sbutt.Text = sql_session.buttoncaption.parmvalue
                window_renamed = sql_session.buttoncaption.parmvalue
            End If
            If Not sql_session.buttonid.parmvalue = "" Then
                button_id = sql_session.buttonid.parmvalue
                sbutt.Name = button_id
            End If
            sql_session = Nothing

            ' Each exported grid file is re-imported as a new result tab, with its layout file
            ' name derived from the same key.
            For Each t_exp In open_sqlsess.GetExportedGridFiles
                SessionImportGrid(open_sqlsess, t_exp, open_sqlsess.GetSQLGridLayoutFileName(t_exp))
            Next

            'set to current tab
            pos = 0
            ' This runs after the grids are imported, because the tabs exist only then. A value of
            ' "2" with three tabs selects the third tab. "5", "-1" or non-numeric text leaves the
            ' selection unchanged.
            If IsNumeric(open_sqlsess.currenttab.parmvalue) Then
                pos = open_sqlsess.currenttab.parmvalue
                If pos >= 0 And pos < tcgrid.TabCount Then
                    tcgrid.SelectedIndex = pos
                End If
            End If

            If opt.sql_parse_on_open_query.item(db) = True Then
                build_table_list(True, False, False, False, False)
            End If

        Catch ex As Exception
            err_msg_debug("SessSetWindowFromSession", ex.Message, "")
        Finally
            OpeningSession = False
        End Try
    End Sub

    ''' <summary>
    ''' Exports one result tab. tp.Tag holds the grid, and the grid's Tag holds its aqtsqlgridinfo.
    ''' The tab caption with a trailing "x" removed is saved as the grid's button caption.
    ''' </summary>
    Private Sub SessionSaveGrid(ByVal tp As TabPage, ByVal sql_session As sqlsession, ByVal check_sessiondir_exists As Boolean)
        Dim ffunc, fmsg, fname_layout As String
        Dim xg As Xceed.Grid.GridControl
        Dim numtoexport As Integer
        Dim exported As Boolean
        Dim fname As String
        Dim aqtd As dbadata = Nothing
        ffunc = "SessionSaveGrid"

        Try
            'get name of export file and export the grid...
            xg = tp.Tag
            Dim grid_sqlinfo As aqtsqlgridinfo = xg.Tag
            With grid_sqlinfo
                .button_caption = remove_last_char(tp.Text.Trim, "x").Trim
            End With

            current_grdSel = grid_sqlinfo.grdsel

            If check_sessiondir_exists Then AQTSession.CheckSessionExists(statsql)
            ' A grid number is assigned on first save only. If the counter is at 2, a new grid
            ' gets 3, and later saves reuse 3, so the same pair of files is overwritten.
            If grid_sqlinfo.session_gridno = 0 Then
                gridno = gridno + 1
                grid_sqlinfo.session_gridno = gridno
            End If
            fname = sql_session.GetSQLGridFileName(grid_sqlinfo.session_gridno)
            fname_layout = sql_session.GetSQLGridLayoutFileName(grid_sqlinfo.session_gridno)

            fmsg = ModGrid.grid_export_to_file(grid_sqlinfo.grid_dbname, xg, 0, fname, fname_layout, grid_sqlinfo.stylesheet, statsql, Nothing, False, grid_sqlinfo.grid_queryinfo, grid_sqlinfo.grid_querytime, numtoexport, exported, grid_sqlinfo.button_caption, grid_sqlinfo.search1, grid_sqlinfo.search2, False, "0.00", True, Nothing)

            ' The exported flag is what SessionDeleteGrid checks before removing this grid's
            ' files.
            If exported Then
                grid_sqlinfo.session_have_exported_grid = True
            Else
                err_msg_debug(ffunc, fmsg, "")
            End If
        Catch ex As Exception
            err_msg_debug(ffunc, ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Recreates one saved grid as a new tab. A missing file does nothing, and a grid that cannot
    ''' be created ends the import quietly.
    ''' </summary>
    Private Sub SessionImportGrid(ByVal open_sqlsess As sqlsession, ByVal fname As String, ByVal fname_layout As String)
        Dim f_open As Boolean
        Dim xg As Xceed.Grid.GridControl
        Dim err_msg As String
        Dim err_cnt As Microsoft.VisualBasic.Collection
        Dim sqlgridinfo As aqtsqlgridinfo
        Dim aqtd As dbadata = Nothing

        Try
            f_open = fileexists(fname, False)
            If f_open = True Then
                'open a display grid
                xg = get_display_grid(True, "", "", aqtd, Nothing, True)
                If xg Is Nothing Then
                    Exit Sub
                End If
                sqlgridinfo = xg.Tag
                'import the grid file
                err_cnt = Nothing

                err_msg = grid_import_from_file(xg, fname, Nothing, sqlgridinfo, err_cnt, 0, Nothing, False)
                ' The tab is renamed and the layout applied only when the import returns no error
                ' text. SetCellEvents runs either way.
                If err_msg = "" Then
                    'set tab page name
                    last_tab_created.Text = set_tabcontrol_button_name(sqlgridinfo.button_caption)
                    'import the layout file
                    Call grid_apply_layout_simple(xg, fname_layout)
                End If
                SetCellEvents(xg)
            End If

        Catch ex As Exception
            err_msg_debug("SessionImportGrid", ex.Message, "")
        End Try


    End Sub

    Private Sub menchglines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menchglines.Click
        SetChangedLineMarkers(menchglines.Checked)
    End Sub


    ''' <summary>
    ''' Opens the add-parameter dialog with qp cleared, so qp is still Nothing afterwards unless the
    ''' dialog produced a parameter.
    ''' </summary>
    Private Sub menaddparm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menaddparm.Click
        Try
            With dbaaddparm
                .db = db
                .modify_mode = False
                .qp = Nothing
                .ShowDialog()

                If Not .qp Is Nothing Then
                    Dim i As Integer
                    Dim L As Integer
                    Dim prevlines As Integer = 1
                    L = ec.Lines.Length
                    For i = 0 To L - 1

                        Select Case UCase(get_aqtcomm_command(ec.Lines(i)))
                            Case "SETPARM"
                            Case "QUERYPARM"

                            Case Else
                                prevlines = i + 1
                                Exit For
                        End Select
                    Next

                    ec.InsertText(prevlines, 1, .qp.To_String(False, True) & vbLf)
                End If

            End With
        Catch ex As Exception

        End Try
    End Sub


    Private Sub SessionDeleteGrid_unused(ByVal tp As TabPage)
        Dim xg As Xceed.Grid.GridControl
        Dim fname, fname_layout As String
        Dim gridno As Int16
        Try
            xg = tp.Tag
            Dim grid_sqlinfo As aqtsqlgridinfo = xg.Tag
            With grid_sqlinfo
                If .session_have_exported_grid And Not sqlsess Is Nothing Then
                    gridno = grid_sqlinfo.session_gridno
                    fname = sqlsess.GetSQLGridFileName(gridno)
                    fname_layout = sqlsess.GetSQLGridLayoutFileName(gridno)
                    DeleteFile(fname)
                    DeleteFile(fname_layout)
                End If
            End With
        Catch ex As Exception
            err_msg_debug("SessionDeleteGrid", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the grid's data and layout files, but only if the grid was exported earlier and a
    ''' session is open. Otherwise there are no files to delete.
    ''' </summary>
    Private Sub SessionDeleteGrid(xg As Xceed.Grid.GridControl)
        Dim fname, fname_layout As String
        Dim gridno As Int16
        Try
            Dim grid_sqlinfo As aqtsqlgridinfo = xg.Tag
            With grid_sqlinfo
                If .session_have_exported_grid And Not sqlsess Is Nothing Then
                    gridno = grid_sqlinfo.session_gridno
                    fname = sqlsess.GetSQLGridFileName(gridno)
                    fname_layout = sqlsess.GetSQLGridLayoutFileName(gridno)
                    DeleteFile(fname)
                    DeleteFile(fname_layout)
                End If
            End With
        Catch ex As Exception
            err_msg_debug("SessionDeleteGrid", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Saves in three stages: window state into session parameters, then parameters and SQL text,
    ''' then grids on a full save only. SavingSession blocks Timer1 from starting an overlapping
    ''' save and is cleared in Finally.
    ''' </summary>
    Public Sub SessSaveSession(sql_session As sqlsession, OnlySaveChanges As Boolean, check_session_exists As Boolean)
        Dim tp As TabPage
        Dim save_session As Boolean
        Try
            SavingSession = True
            SessSetSessionFromWindow(sql_session)

            If OnlySaveChanges Then
                ' With OnlySaveChanges, parameters are written only if something changed.
                ' ResetParmsChanged afterwards stops the next timer tick from writing them again.
                save_session = ParmsChanged(sql_session.sessionparms)
            Else
                save_session = True
            End If

            ' The session directory check runs only when asked for and when something is about to
            ' be written.
            If check_session_exists = True And save_session = True Then AQTSession.CheckSessionExists(statsql)
            If save_session Then
                'save the actual parms in the sessionparams
                sql_session.SaveSessionParms()
                ResetParmsChanged(sql_session.sessionparms)
            End If

            ' SQL text uses its own change flag, so a timer save can write parameters without the
            ' SQL, or the reverse.
            If OnlySaveChanges Then
                save_session = sess_sql_changed
            Else
                save_session = True
            End If
            If save_session Then
                sql_session.SaveSQL(ec.Text)
                sess_sql_changed = False
            End If

            ' Grids are exported only on a full save. The directory check has already run above
            ' when requested, so each grid export skips it.
            If Not OnlySaveChanges Then
                For Each tp In tcgrid.TabPages
                    SessionSaveGrid(tp, sql_session, False)
                Next
            End If

        Catch ex As Exception
            err_msg_debug("Unable to save SQL session ", ex.Message, "")
        Finally
            SavingSession = False
        End Try
    End Sub

    Private Sub menzout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menzout.Click
        ZoomInOut(False)
    End Sub


    Private Sub menbookn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menbookn.Click
        Try
            If ec.Bookmarks.Count > 0 Then
                ec.BookmarkNext()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menbookp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menbookp.Click
        Try
            If ec.Bookmarks.Count > 0 Then
                ec.BookmarkPrevious()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menzin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menzin.Click
        ZoomInOut(True)
    End Sub

    ''' <summary>
    ''' Multiplies ZoomFactor by 1.1 or 0.9 and line spacing by 1.3 or 0.7. A zoom in followed by a
    ''' zoom out does not return exactly to the start: 1.0 becomes 1.1 and then 0.99.
    ''' </summary>
    Private Sub ZoomInOut(zoomin As Boolean)
        Try
            Dim Factorup, FactorLead As Single
            ec.AllowZoom = True

            If zoomin Then
                Factorup = 1.1
                FactorLead = 1.3
            Else
                Factorup = 0.9
                FactorLead = 0.7
            End If
            'The factor to zoom with.
            ec.ZoomFactor = ec.ZoomFactor * Factorup
            ec.SpaceBetweenLines = ec.SpaceBetweenLines * FactorLead

        Catch ex As Exception

        End Try
    End Sub

    Private Sub menrowsi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrowsi.Click
        ec.SpaceBetweenLines = ec.SpaceBetweenLines + 1
    End Sub

    Private Sub menrowsd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menrowsd.Click
        ' Line spacing is never reduced below 1.
        If ec.SpaceBetweenLines > 1 Then
            ec.SpaceBetweenLines = ec.SpaceBetweenLines - 1
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection so that menrunc_Click starts afresh. The SQL runs only if a selection
    ''' exists after that call.
    ''' </summary>
    Private Sub menruncurr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menruncurr.Click
        Try
            ec.ResetSelection()
            menrunc_Click(Nothing, Nothing)
            If ec.SelectedText <> "" Then
                RunSQL()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Interprets the selected text, or the whole text when nothing is selected, and exits if no
    ''' tables are found.
    ''' </summary>
    Private Sub menvw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menvw.Click
        Try
            Dim qbt As New aqtQB
            Dim sql_to_interpret As String
            Dim selected_only As Boolean = False
            If ec.SelectedText <> "" Then
                sql_to_interpret = ec.SelectedText
                selected_only = True
            Else
                sql_to_interpret = ec.Text
            End If

            qbt.InterpretSQL(db, sql_to_interpret, False)
            sql_to_interpret = qbt.GenSQL(db, "")
            If qbt.QTabs.Count = 0 Then
                Exit Sub
            End If


            ' The dialog title is the window caption unless exactly one table was found. In that
            ' case it is that table's quoted name, read from QTabs index 1.
            Dim tname As String = caption
            If qbt.QTabs.Count = 1 Then
                tname = CType(qbt.QTabs.Item(1), QTab).tabname_quoted
            End If

            Dim wherevis As New dbaviswhere
            Dim wheresql As String = qbt.GenWhereText(db, False, 0, "", False)

            wherevis.dbag = Nothing
            wherevis.whereSQL = wheresql
            wherevis.DrawVisWhere(qbt.QWheres, wheresql, tname)
            wherevis.ShowDialog()


        Catch ex As Exception
        End Try
    End Sub

    Private Sub ResetChangedLineIndicators()
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RunMult()
    End Sub

    Private Sub menlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menlog.Click
        Call show_file(mult_logfile, Me, False)
    End Sub

    ''' <summary>
    ''' Sets the changed-line colour from the options for the current db each time markers are
    ''' toggled.
    ''' </summary>
    Private Sub SetChangedLineMarkers(ByVal showmarker As Boolean)
        ec.MarkChangedLines = showmarker
        ec.ChangedLinesMarkingLineColor = opt.SQL_ChangedLineIndicatorColor(db)
    End Sub

    Private Function GetCurrentTabCaption() As String
        'fix a bug where if you changed the a.b to a.b (23) then got looks like it might be related to formatting the name the first time
        'but caused a div by zero by blanking out the caption when we set the caption back into the tab
        Dim t As TabPage = tcgrid.SelectedTab
        Dim s As String
        s = remove_last_char(t.Text, "x")
        Return s.Trim
    End Function

    Private Sub CheckRedoParms()
        If ss.SelectedIndex = 4 Then
            Load_xgparms()
        End If
    End Sub

    ''' <summary>
    ''' Creates the grid columns only on first use, then rebuilds every row from batch_parms. Each
    ''' row's Tag keeps its parameter so EndRowEdit can write edits back.
    ''' </summary>
    Private Sub Load_xgparms()
        Try
            If xgparms.Columns.Count = 0 Then
                setup_xgparms()
            End If
            xgparms.DataRows.Clear()

            Dim rw As Xceed.Grid.DataRow

            For Each par As aqt_global_parm In batch_parms
                rw = xgparms.DataRows.AddNew
                With rw
                    .Cells(0).Value = par.Name
                    .Cells(0).ReadOnly = True
                    .Cells(1).Value = par.GetValue
                    .Tag = par
                    .EndEdit()
                End With
                ' Rows are cleared on every reload, so each new row gets exactly one EndingEdit
                ' handler.
                AddHandler rw.EndingEdit, AddressOf EndRowEdit
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets up two columns, Name 80 wide and Value 150 wide, without headers, and hides the
    ''' insertion row. Any failure is reported through err_msg_simple.
    ''' </summary>
    Private Sub setup_xgparms()
        On Error GoTo err_setup_xgparms
        Dim strcols As String
        Dim strwidth As String
        Dim showcolhdrs As Boolean

        Call grid_setup_xg(xgparms, True, True, "simple")
        strcols = "Name,Value"
        strwidth = "80,150"
        showcolhdrs = False
        Call grid_setcols_xg(xgparms, strcols, strwidth, showcolhdrs, "", "", "", True, "", False, "")
        Call set_font_xg(xgparms, opt.dbadata_fontname.defaultval, opt.dbadata_fontsize.defaultval, True, True, opt.dbadata_fontscript.value)

        xgparms.RowSelectorPane.Visible = True
        Me.InsertionRow1.Visible = False
        With xgparms
            .ReadOnly = False
            .SingleClickEdit = True
        End With
        Exit Sub
err_setup_xgparms:
        err_msg_simple("setup_grid", Err.Description, "")
    End Sub

    ''' <summary>
    ''' For an insertion row with no name, cancels the edit and moves focus to the name cell.
    ''' Otherwise it gets or creates the global parameter by name and sets its value.
    ''' </summary>
    Private Sub EndRowEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim t As aqt_global_parm

            If TypeOf sender Is Xceed.Grid.InsertionRow Then
                Dim add As Xceed.Grid.InsertionRow = sender
                If add.Cells(0).Value Is Nothing Then
                    e.Cancel = True
                    xgparms.CurrentCell = add.Cells(0)
                Else
                    t = Module2.GetGlobalParm(add.Cells(0).Value, True)
                    t.SetValue(add.Cells(1).Value)
                End If
            End If

            ' For an existing row, writes the Value cell back to the parameter stored in the row's
            ' Tag. Rows without a Tag are ignored.
            If TypeOf sender Is Xceed.Grid.DataRow Then
                Dim r As Xceed.Grid.DataRow
                r = sender
                If r Is Nothing Then
                    Exit Sub
                End If
                If r.Tag Is Nothing Then
                    Exit Sub
                End If
                t = r.Tag
                t.Value = r.Cells(1).Value
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ec_CanUndoRedoChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.CanUndoRedoChanged
        set_undoredo()
    End Sub

    ''' <summary>
    ''' Inserts the parameter character followed by the row's name at the caret. With ":" and a row
    ''' named dept, it inserts ":dept".
    ''' </summary>
    Private Sub xgparms_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgparms.MouseDoubleClick
        Try
            Dim currrow As Xceed.Grid.DataRow
            Dim parm As String

            currrow = xgparms.CurrentRow

            If Not currrow Is Nothing Then
                parm = opt.ParmCharacter.value & currrow.Cells(0).Value
                ec.InsertText(ec.CurrentLine, ec.CurrentColumn, parm)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when db is Nothing or when any step throws.
    ''' </summary>
    Private Function IsTableName(ByVal s As String) As Boolean
        IsTableName = False
        Try
            If db Is Nothing Then
                GoTo IsTableName_Done
            End If
            ' When dbms_owner is set, only the part before "." is checked, case-insensitively,
            ' against the schema names. "Sales.Orders" is True whenever a schema "sales" exists,
            ' whatever the table part is. A name that leaves the schema part empty gives False.
            If db.dbms_owner <> "" Then
                Dim schemaname As String = ""
                Dim tabname_noschema As String = ""

                split_two(s, ".", schemaname, tabname_noschema, True)

                If schemaname Is Nothing Or schemaname = "" Then
                    'no schema name
                Else
                    Dim sch As schemaobj
                    For Each sch In db.schemalist
                        If sch.schemaname.ToLower = schemaname.ToLower Then
                            IsTableName = True
                            Exit Function
                        End If
                    Next
                End If
            Else

                ' Without an owner, the whole string must match one table name, ignoring case.
                Dim tbl As schematab
                For Each tbl In db.tablist
                    If tbl.tabname.ToLower = s.ToLower Then
                        IsTableName = True
                        Exit Function
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
IsTableName_Done:
    End Function


End Class
