' Connects the query builder form's option controls, session persistence and query parameters to
' the query model. Option handlers store a setting in Qopt or QB and call gensql(db) to regenerate
' the SQL. Indexed radio-button groups are reached through small index-to-control maps, and their
' per-button events forward to shared handlers. A session is saved through SessSaveSession, which
' first copies window state with SessSetSessionFromWindow and then writes parameters, SQL and
' result grids (SessionSaveGrid). It is restored through SessSetWindowFromSession and
' SessionImportGrid. The SavingSession flag, sess_sql_changed and the gridno counter are shared
' between these paths and the autosave timer.
Imports AQT
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Syncfusion.XlsIO
Imports Xceed.Grid
Imports System.Runtime.InteropServices

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The option is stored before gensql runs so the regenerated SQL picks up the new casing
    ''' setting.
    ''' </summary>
    Private Sub chkformcase_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkformcase.CheckedChanged
        Qopt.format_case = chkformcase.Checked
        gensql(db)
    End Sub

    ''' <summary>
    ''' Maps an index to one of three radio buttons. Any index other than 0 or 1, including
    ''' negatives or 7, returns _optordname_2 rather than failing.
    ''' </summary>
    Private Function optordname(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optordname_0
            Case 1
                Return _optordname_1
            Case Else
                Return _optordname_2
        End Select
    End Function


    ''' <summary>
    ''' Each button of the group forwards itself and its index to the shared
    ''' optordname_CheckedChanged routine, so the whole group is handled in one place.
    ''' </summary>
    Private Sub _optordname_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optordname_0.CheckedChanged
        optordname_CheckedChanged(_optordname_0, 0)
    End Sub


    Private Sub _optordname_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optordname_1.CheckedChanged
        optordname_CheckedChanged(_optordname_1, 1)
    End Sub


    Private Sub _optordname_2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optordname_2.CheckedChanged
        optordname_CheckedChanged(_optordname_2, 2)
    End Sub

    ''' <summary>
    ''' Two-button map: index 0 gives the first button, and every other value gives the second.
    ''' </summary>
    Private Function optouterjoin(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optouterjoin_0
            Case Else
                Return _optouterjoin_1
        End Select
    End Function


    ''' <summary>
    ''' Forwards to the shared outer-join handler with this button's index.
    ''' </summary>
    Private Sub _optouterjoin_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optouterjoin_0.CheckedChanged
        optouterjoin_CheckedChanged(_optouterjoin_0, 0)
    End Sub


    Private Sub _optouterjoin_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optouterjoin_1.CheckedChanged
        optouterjoin_CheckedChanged(_optouterjoin_1, 1)
    End Sub

    ''' <summary>
    ''' Unlike the neighbouring maps this one is Friend, so other classes in the assembly can reach
    ''' it. Any non-zero index returns _opthaving_1.
    ''' </summary>
    Friend Function opthaving(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _opthaving_0
            Case Else
                Return _opthaving_1
        End Select
    End Function


    ''' <summary>
    ''' Forwards to the shared HAVING handler with index 0. The sibling handler passes 1.
    ''' </summary>
    Private Sub _opthaving_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _opthaving_0.CheckedChanged
        opthaving_CheckedChanged(_opthaving_0, 0)
    End Sub


    Private Sub _opthaving_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _opthaving_1.CheckedChanged
        opthaving_CheckedChanged(_opthaving_1, 1)
    End Sub

    ''' <summary>
    ''' Two-button map: 0 selects the first button, and anything else selects the second.
    ''' </summary>
    Private Function optinnerjoin(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optinnerjoin_0
            Case Else
                Return _optinnerjoin_1
        End Select
    End Function


    ''' <summary>
    ''' Forwards to the shared inner-join handler with this button's index.
    ''' </summary>
    Private Sub _optinnerjoin_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optinnerjoin_0.CheckedChanged
        optinnerjoin_CheckedChanged(_optinnerjoin_0, 0)
    End Sub


    Private Sub _optinnerjoin_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optinnerjoin_1.CheckedChanged
        optinnerjoin_CheckedChanged(_optinnerjoin_1, 1)
    End Sub

    ''' <summary>
    ''' Three-button map: indexes 0 and 1 are explicit, and all other values fall to _optkeycase_2.
    ''' </summary>
    Private Function optkeycase(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optkeycase_0
            Case 1
                Return _optkeycase_1
            Case Else
                Return _optkeycase_2
        End Select
    End Function


    ''' <summary>
    ''' Forwards to the shared key-case handler with its index.
    ''' </summary>
    Private Sub _optkeycase_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optkeycase_0.CheckedChanged
        optkeycase_CheckedChanged(_optkeycase_0, 0)
    End Sub


    Private Sub _optkeycase_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optkeycase_1.CheckedChanged
        optkeycase_CheckedChanged(_optkeycase_1, 1)
    End Sub


    Private Sub _optkeycase_2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optkeycase_2.CheckedChanged
        optkeycase_CheckedChanged(_optkeycase_2, 2)
    End Sub

    ''' <summary>
    ''' Four-button map. Indexes 0 to 2 are explicit, and any other value, negative ones included,
    ''' returns _opttabcase_3.
    ''' </summary>
    Private Function opttabcase(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _opttabcase_0
            Case 1
                Return _opttabcase_1
            Case 2
                Return _opttabcase_2
            Case Else
                Return _opttabcase_3
        End Select
    End Function

    ''' <summary>
    ''' Five-button map. Values outside 0 to 3 return _opttabid_4.
    ''' </summary>
    Private Function opttabid(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _opttabid_0
            Case 1
                Return _opttabid_1
            Case 2
                Return _opttabid_2
            Case 3
                Return _opttabid_3
            Case Else
                Return _opttabid_4
        End Select
    End Function

    ''' <summary>
    ''' Three-button map. Values other than 0 or 1 return _optbcol_2.
    ''' </summary>
    Private Function optbcol(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optbcol_0
            Case 1
                Return _optbcol_1
            Case Else
                Return _optbcol_2
        End Select
    End Function

    ''' <summary>
    ''' Four-button map. Values outside 0 to 2 return _optcolcase_3.
    ''' </summary>
    Private Function optcolcase(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optcolcase_0
            Case 1
                Return _optcolcase_1
            Case 2
                Return _optcolcase_2
            Case Else
                Return _optcolcase_3
        End Select
    End Function

    ''' <summary>
    ''' Three-button map. Values other than 0 or 1 return _optgroupname_2.
    ''' </summary>
    Private Function optgroupname(ByVal Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return _optgroupname_0
            Case 1
                Return _optgroupname_1
            Case Else
                Return _optgroupname_2
        End Select
    End Function
    ''' <summary>
    ''' Maps an index to one of four menu items rather than radio buttons. Values outside 0 to 2
    ''' return _menjt_3.
    ''' </summary>
    Private Function menjt(ByVal Index As Short) As System.Windows.Forms.ToolStripMenuItem
        Select Case Index
            Case 0
                Return _menjt_0
            Case 1
                Return _menjt_1
            Case 2
                Return _menjt_2
            Case Else
                Return _menjt_3
        End Select
    End Function

    ''' <summary>
    ''' Exits quietly while Qopt is not yet assigned. This option rebuilds the column grid through
    ''' build_guicols instead of regenerating SQL, and any exception is swallowed.
    ''' </summary>
    Private Sub chkshowcorrelfirst_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkshowcorrelfirst.CheckedChanged
        Try
            If Qopt Is Nothing Then Exit Sub
            Qopt.show_correl_first = chkshowcorrelfirst.Checked
            build_guicols()
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the first tab to ask gets the tooltip. While ToolTipForm is set, later calls do nothing
    ''' until HideToolTip clears it.
    ''' </summary>
    Public Sub SetToolTip(ByVal tab As dbaguitab)
        Try
            If ToolTipForm Is Nothing Then
                ToolTipForm = tab
                ShowToolTip(tab)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub ShowToolTip(ByVal tab As dbaguitab)
        Try
            If Not ToolTipForm Is Nothing Then
                ' Uses the stored ToolTipForm rather than the tab argument. It shows that tab's
                ' text 20 pixels above its top-left corner for 5000 milliseconds.
                ToolTip1.Show(ToolTipForm.Text, ToolTipForm, New Point(0, -20), 5000)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Hides the tooltip and clears ToolTipForm, which lets SetToolTip accept the next tab.
    ''' </summary>
    Public Sub HideToolTip()
        Try
            If Not ToolTipForm Is Nothing Then
                ToolTip1.Hide(ToolTipForm)
                ToolTipForm = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the comma placement option before regenerating, so the new SQL lists columns with
    ''' commas placed as chosen.
    ''' </summary>
    Private Sub chkcommacols_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkcommacols.CheckedChanged
        Qopt.comma_before_colname = chkcommacols.Checked
        gensql(db)
    End Sub


    ''' <summary>
    ''' Accessors let code outside the form reach the columns grid and the WHERE grid.
    ''' </summary>
    Friend Function getXGCols() As GridControl
        Return xgcols
    End Function

    Friend Function getXGWhere() As GridControl
        Return xgwhere
    End Function

    ''' <summary>
    ''' The same "Filter" text is passed to FilterEnter, FilterReset and SetFilterColour, so all
    ''' three must keep using the same text.
    ''' </summary>
    Private Sub txtcolfilter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtcolfilter.Enter
        FilterEnter(txtcolfilter, "Filter")
    End Sub

    Private Sub txtcolfilter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtcolfilter.Leave
        FilterReset(txtcolfilter, "Filter")
    End Sub


    ''' <summary>
    ''' With On Error GoTo L0, any failure in the steps below jumps to err_msg_simple. It exits when
    ''' no table row is current or when the query is not a WITH query.
    ''' </summary>
    Private Sub btneditwith_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btneditwith.Click
        On Error GoTo L0
        Dim drow As Xceed.Grid.DataRow
        Dim qt As QTab
        drow = xgtabs.CurrentRow
        If drow Is Nothing Then Exit Sub
        qt = drow.Tag
        If Not QB.IsWith Then Exit Sub
        ' The shared txtdetail variable carries the list into the dbatxtdetail dialog and carries
        ' the edited text back after the modal ShowDialog returns.
        txtdetail = qt.WithColList
        dbatxtdetail.Text = "Edit WITH column list (use double-quotes if name contains space or special char)"
        dbatxtdetail.ShowDialog()
        ' Compares against the old list, so closing the dialog without an edit leaves the table
        ' and the SQL untouched.
        If qt.WithColList <> txtdetail Then
            qt.WithColList = txtdetail
            ' The new list is stored before ApplyWithAliases runs, so the aliases are derived from
            ' the edited text.
            qt.ApplyWithAliases()
            ' Cell 2 of the tables grid row mirrors the WITH column list, so it is updated
            ' alongside the QTab.
            CType(drow, CellRow).Cells(2).Value = txtdetail
            gensql(db)
        End If
        Exit Sub
L0:
        err_msg_simple("btneditwith", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Rebuilds the WITH column list from the table's own columns in their stored order. Each name
    ''' passes through format_col_name, and the list replaces both the grid cell and the QTab value.
    ''' </summary>
    Private Sub btnresetwith_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnresetwith.Click
        Dim drow As Xceed.Grid.DataRow
        Dim qt As QTab
        Dim colnames As String
        Try
            drow = xgtabs.CurrentRow
            If drow Is Nothing Then Exit Sub
            qt = drow.Tag
            If qt Is Nothing Then Exit Sub
            If Not QB.IsWith Then Exit Sub
            colnames = ""
            For Each col As QTabCol In qt.Cols
                ' The separator goes before every name except the first, so three columns A, B and
                ' C give "A, B, C". A table with no columns gives an empty list.
                If colnames <> "" Then colnames += ", "
                colnames += format_col_name(db, col.Colname, False, False)
            Next
            CType(drow, CellRow).Cells(2).Value = colnames
            qt.WithColList = colnames
            qt.ApplyWithAliases()
            gensql(db)
        Catch ex As Exception
            err_msg_simple("btnresetwith", Err.Description, "")
        End Try
    End Sub

    ''' <summary>
    ''' ALL and DISTINCT exclude each other: checking one disables the other. The Enabled toggle
    ''' runs before the xgcols_loading check, so the pair stays consistent during loading while QB
    ''' is left unchanged.
    ''' </summary>
    Private Sub chkallclause_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkallclause.CheckedChanged
        Try

            chkdistinct.Enabled = Not Me.chkallclause.Checked
            If xgcols_loading Then Exit Sub
            QB.HasAllClause = chkallclause.Checked
            ' After regeneration the editor ec is given sql_newsql, the same text SessSaveSession
            ' saves as the current SQL.
            gensql(db)
            Me.ec.Text = sql_newsql
        Catch ex As Exception
            err_msg_simple("chkall", Err.Description, "")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the ALL handler: while DISTINCT is checked the ALL box is disabled, and QB is
    ''' updated only when the columns grid is not loading.
    ''' </summary>
    Private Sub chkdistinct_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdistinct.CheckedChanged
        Try
            chkallclause.Enabled = Not Me.chkdistinct.Checked
            If xgcols_loading Then Exit Sub
            QB.HasDistinctClause = chkdistinct.Checked
            gensql(db)
            Me.ec.Text = sql_newsql
        Catch ex As Exception
            err_msg_simple("chkdistinct", Err.Description, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the tab at index 1 of sstab has its tables list resized when the splitter moves.
    ''' </summary>
    Private Sub sc_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sc.SplitterMoved
        'resize grid of tables within db
        If Me.sstab.SelectedIndex = 1 Then resize_tablist()  'resize tables list for selected table
    End Sub

    ''' <summary>
    ''' Does nothing when cmbtabs has no selection. Otherwise it rebuilds the selected table's
    ''' column list filtered by the typed text and recolours the box, and any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub txtcolfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtcolfilter.TextChanged
        Try
            If Me.cmbtabs.SelectedIndex < 0 Then Exit Sub
            Dim li As ListItemObj
            li = cmbtabs.SelectedItem
            Dim qt As QTab
            qt = li.Data
            build_tabcols_list(qt, txtcolfilter.Text)
            SetFilterColour(txtcolfilter, "Filter")
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Autosave: it is skipped when no session is open or when a save or an exit save is already
    ''' running. Otherwise it saves only changed parts and checks that the session exists first.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If Not qbsess Is Nothing And SavingSession = False And SavingSessionOnExit = False Then
            SessSaveSession(qbsess, True, True)
        End If
    End Sub
    ''' <summary>
    ''' Saves the window into qb_session in a fixed order: copy window values into the parameters,
    ''' save changed parameters, save the SQL, then, on full saves only, export the result grids.
    ''' The Finally block clears SavingSession even after an error, so the timer is not blocked for
    ''' good.
    ''' </summary>
    Sub SessSaveSession(ByVal qb_session As qbsession, OnlySaveChanges As Boolean, check_session_exists As Boolean)
        'save query builder
        'if OnlySaveChanges then only save if session modified
        Dim parms_changed, sql_changed As Boolean
        Dim sql As String
        Try
            ' Set first so that a Timer1 tick arriving during the save skips instead of starting a
            ' second save.
            SavingSession = True
            ' Must run before ParmsChanged so the comparison sees the current window values rather
            ' than stale ones.
            SessSetSessionFromWindow(qb_session)
            If check_session_exists Then
                parms_changed = ParmsChanged(qb_session.sessionparms)
            Else
                ' Without the existence check the parameters are treated as changed and are always
                ' written.
                parms_changed = True
            End If
            ' The session is checked for existence only on change-only saves that have something
            ' to write.
            If OnlySaveChanges And parms_changed Then
                AQTSession.CheckSessionExists(statmsg) 'check session exists
            End If
            If parms_changed Then
                qb_session.SaveSessionParms()
                ResetParmsChanged(qb_session.sessionparms)
            End If
            ' A full save writes the SQL whether or not sess_sql_changed is set.
            If OnlySaveChanges Then
                sql_changed = sess_sql_changed
            Else
                sql_changed = True
            End If
            If sql_changed Then
                ' For a union with the full SQL view off, the SQL is regenerated from QBall for
                ' expression QBAll_current instead of being taken from sql_newsql.
                If QB.IsUnion And union_show_full_sql = False Then
                    sql = QBall.GenSQL(db, Qopt, QBAll_current, 0, 0)
                Else
                    sql = sql_newsql
                End If
                ' The get_tabpos(True) text is prefixed, so the stored SQL always begins with it.
                sql = get_tabpos(True) + sql
                qb_session.SaveSQL(sql)
                ' Cleared so the next autosave skips the SQL until it changes again.
                sess_sql_changed = False
            End If
            'save datagrids for opening QB
            If OnlySaveChanges = False Then
                ' Grids are exported only when results show in this window. Only tabs whose Tag is
                ' a GridControl are saved, and the session directory is not rechecked for each
                ' grid.
                If DisplayQueryResultsOnThisWindow Then
                    'save grids for viewing results
                    'and export results grid
                    For Each tp As TabPage In Me.tc.TabPages
                        If TypeOf tp.Tag Is GridControl Then
                            SessionSaveGrid(tp, qb_session, False)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            err_msg_debug("Unable to save QB session ", ex.Message, "")
        Finally
            SavingSession = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies window state into the session parameters. With no db, dbname becomes "". The parent
    ''' and union fields are written only when they apply, so otherwise their earlier values remain.
    ''' The inner Catch reports errors, and the outer one swallows anything else.
    ''' </summary>
    Friend Sub SessSetSessionFromWindow(qb_session As qbsession)
        'Set session parms from window controls
        Try
            Try
                If db Is Nothing Then
                    qb_session.dbname.parmvalue = ""
                Else
                    qb_session.dbname.parmvalue = db.basename
                End If
                With qb_session
                    .rundb.parmvalue = rundb.basename
                    .showgrid.parmvalue = set_yn(DisplayQueryResultsOnThisWindow, False)
                    .queryname.parmvalue = queryname
                    .querytime.parmvalue = querytime
                    .currenttab.parmvalue = tc.SelectedIndex.ToString
                    ' GetMaxRows also normalises the toolbar's row-limit text, so saving can
                    ' rewrite that box.
                    .maxrows.parmvalue = GetMaxRows(db).ToString
                    .caption.parmvalue = caption
                    .buttoncaption.parmvalue = sbutt.Text
                    .buttonid.parmvalue = sbutt.Name
                    .sessnum.parmvalue = qbsessnum
                    ' The parent is stored as its session number, which SessSetWindowFromSession
                    ' later matches against each open form's opened_sessnum.
                    If parent_window IsNot Nothing Then .parentwindow.parmvalue = parent_window.qbsessnum
                    If parent_QTab IsNot Nothing Then .parentexpr.parmvalue = parent_QTab.Correl
                    If QB.IsUnion Then
                        .union_showall.parmvalue = union_show_full_sql
                        .union_exprno.parmvalue = QBAll_current
                    End If
                End With
            Catch ex As Exception
                err_msg_debug("SetQBSession", ex.Message, "")
            End Try


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reverse of SessSetSessionFromWindow. It restores captions and the parent links, then the
    ''' union and grid-view settings, then imports the exported grids, and finally reselects the
    ''' saved tab. An exception at any step skips all the steps after it.
    ''' </summary>
    Sub SessSetWindowFromSession(open_qbsess As qbsession)
        Dim fname As String
        Dim currentTab As Integer
        Try
            With open_qbsess
                caption = .caption.parmvalue
                ' Empty saved captions and ids leave the button as it is.
                If .buttoncaption.parmvalue <> "" Then sbutt.Text = .buttoncaption.parmvalue
                If .buttonid.parmvalue <> "" Then button_id = .buttonid.parmvalue : sbutt.Name = button_id
                ' CInt throws on a non-numeric session number. The Catch then skips the rest of
                ' the restore, grid imports included.
                opened_sessnum = CInt(.sessnum.parmvalue)
                If ts.Items("mrows") IsNot Nothing Then ts.Items("mrows").Text = .maxrows.parmvalue
                If .parentwindow.parmvalue <> "" Then
                    ' The first open form whose opened_sessnum matches becomes the parent. Within
                    ' it, the first QTab whose Correl matches becomes parent_QTab.
                    For Each qbf As dbagui In dbamdi.GetQBForms
                        If qbf.opened_sessnum = .parentwindow.parmvalue Then
                            parent_window = qbf
                            If .parentexpr.parmvalue <> "" Then
                                For Each qt As QTab In qbf.QB.QTabs
                                    If qt.Correl = .parentexpr.parmvalue Then
                                        parent_QTab = qt
                                        Exit For
                                    End If
                                Next
                            End If
                            Exit For
                        End If
                    Next
                End If
                QBAll_current = .union_exprno.parmvalue
                union_show_full_sql = is_yes(.union_showall.parmvalue)
                butt_setchecked(ts, "union", union_show_full_sql)
                DisplayQueryResultsOnThisWindow = is_yes(.showgrid.parmvalue)
                set_viewgrid_checked(DisplayQueryResultsOnThisWindow)
            End With
            ' Imports each exported grid with the layout file that the session derives from its
            ' name. Each import creates a tab.
            For Each fname In open_qbsess.GetExportedGridFiles
                SessionImportGrid(open_qbsess, fname, open_qbsess.GetQBGridLayoutFileName(fname))
            Next
            'select previously selected tab
            currentTab = 0
            ' Tab selection runs after the imports, so the saved index can point at an imported
            ' grid tab. A value out of range, such as 5 with 3 tabs, is ignored.
            If IsNumeric(open_qbsess.currenttab.parmvalue) Then
                currentTab = CInt(open_qbsess.currenttab.parmvalue)
                If currentTab >= 0 And currentTab < tc.TabCount Then tc.SelectedIndex = currentTab
            End If
        Catch ex As Exception
            err_msg_debug("SessSetWindowFromSession", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The tab's Tag holds the grid, and the grid's Tag holds its aqtsqlgridinfo, which carries the
    ''' caption, the SQL details and the session grid number.
    ''' </summary>
    Private Sub SessionSaveGrid(tp As TabPage, qb_session As qbsession, check_sessiondir_exists As Boolean)
        'save tab SQL and grid contents for session
        Dim funcname As String = "SessionSaveGrid"
        Dim fname, fname_fmt As String
        Dim returncode As String
        Dim xg As Xceed.Grid.GridControl
        Dim gridsel As Integer
        Dim FreezeFormulas As Boolean
        Dim sqlinfo As aqtsqlgridinfo

        Try
            'get grid associated with tab
            'save grid SQL and session_gridno
            'export grid
            xg = tp.Tag
            sqlinfo = xg.Tag
            ' The caption is the tab text trimmed, passed to remove_last_char with "x", then
            ' trimmed again.
            sqlinfo.button_caption = remove_last_char(tp.Text.Trim, "x").Trim
            current_grdSel = sqlinfo.grdsel
            If check_sessiondir_exists Then AQTSession.CheckSessionExists(statmsg) 'check session dir exists and is opened 
            ' A grid gets its number the first time it is saved, from the form's gridno counter:
            ' with gridno at 2, a new grid becomes 3. It keeps that number, and so the same file
            ' names, on later saves.
            If sqlinfo.session_gridno = 0 Then
                gridno += 1
                sqlinfo.session_gridno = gridno
            End If
            fname = qb_session.GetQBGridFileName(sqlinfo.session_gridno)
            fname_fmt = qb_session.GetQBGridLayoutFileName(sqlinfo.session_gridno)
            Dim stylesheet As String = opt.stylesheet_name(db)
            ' Writes the grid data to fname and its layout to fname_fmt. FreezeFormulas is read
            ' after the call as the outcome.
            returncode = ModGrid.grid_export_to_file(sqlinfo.grid_dbname, xg, 0, fname, fname_fmt, stylesheet, statmsg, Nothing, False, sqlinfo.grid_queryinfo, sqlinfo.grid_querytime, gridsel, FreezeFormulas, sqlinfo.button_caption, sqlinfo.search1, sqlinfo.search2, False, "0.00", True, Nothing)
            ' Marking the grid as exported is what lets SessionDeleteGrid remove its files later.
            ' On failure the return code is only logged.
            If FreezeFormulas Then
                sqlinfo.session_have_exported_grid = True
            Else
                err_msg_debug(funcname, returncode, "")
            End If
        Catch ex As Exception
            err_msg_debug(funcname, ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Restores one saved grid into a new display grid. It exits when the file is missing or no
    ''' grid could be obtained. The caption and layout are applied only when the import returns an
    ''' empty code.
    ''' </summary>
    Private Sub SessionImportGrid(open_qbsess As qbsession, fname As String, fname_layout As String)
        Dim returncode As String
        Dim xg As Xceed.Grid.GridControl
        Dim params As Collection
        Dim sql_grid_info As aqtsqlgridinfo
        Dim qb_data As dbadata
        Try
            If Not fileexists(fname, True) Then Exit Sub 'if grid info file does not exist then don't open
            returncode = ""
            qb_data = Nothing
            xg = get_display_grid(True, "", "", qb_data, Nothing)
            If xg Is Nothing Then Exit Sub
            sql_grid_info = Nothing
            params = Nothing
            returncode = ModGrid.grid_import_from_file(xg, fname, Nothing, sql_grid_info, params, 0, Nothing, False)
            ' FullSQL is seeded from the saved grid SQL, and the info is then shared through the
            ' grid's Tag.
            sql_grid_info.FullSQL = sql_grid_info.grid_sql
            xg.Tag = sql_grid_info
            'the queryname, sql and dbbame are assigned to each tab
            'when a new query is run with no results display (just export grid)
            'we need to save the grid window SQL etc
            'thus, we share the class by tab and window
            If returncode = "" Then
                ' Renames last_tab_created with the saved button caption after passing it through
                ' set_tabcontrol_button_name.
                last_tab_created.Text = set_tabcontrol_button_name(sql_grid_info.button_caption)
                grid_apply_layout_simple(xg, fname_layout)
            End If
        Catch ex As Exception
            err_msg_debug("SessionImportGrid", ex.Message, "")
        End Try

    End Sub
    
    ''' <summary>
    ''' Deletes a grid's session files only if it was exported and a session is open. The names come
    ''' from session_gridno, so they match those SessionSaveGrid wrote.
    ''' </summary>
    Private Sub SessionDeleteGrid(xg As Xceed.Grid.GridControl)
        Try
            Dim sql_grid_info As aqtsqlgridinfo
            Dim gridno As Short
            Dim fname, fname_fmt As String
            sql_grid_info = xg.Tag
            If sql_grid_info.session_have_exported_grid = True And Not qbsess Is Nothing Then
                gridno = sql_grid_info.session_gridno
                fname = qbsess.GetQBGridFileName(gridno)
                fname_fmt = qbsess.GetQBGridLayoutFileName(gridno)
                DeleteFile(fname)
                DeleteFile(fname_fmt)
            End If
        Catch ex As Exception
            err_msg_debug("SessionDeleteGrid", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Starts from opt.maxrows(rundb). If the toolbar box exists, "No limit" gives 0 and a positive
    ''' number overrides the default, while zero, negative or non-numeric text keeps the default.
    ''' </summary>
    Private Function GetMaxRows(ByVal db As AQTDatabase) As Integer
        Dim tbmaxrows As String
        GetMaxRows = opt.maxrows(rundb)
        Try
            If ts.Items("mrows") IsNot Nothing Then
                tbmaxrows = ts.Items("mrows").Text
                If tbmaxrows = "No limit" Then
                    GetMaxRows = 0
                Else
                    If IsNumeric(tbmaxrows) Then
                        If CInt(tbmaxrows) > 0 Then GetMaxRows = CInt(tbmaxrows)
                    End If
                End If
                ' Unlicensed use is capped at 50, and "No limit" also becomes 50. With "No limit"
                ' unlicensed the result is 50, and the box then shows 50.
                If Not IsLicensed() Then
                    If GetMaxRows = 0 Or GetMaxRows > 50 Then GetMaxRows = 50
                End If
                ' Writes the final value back, so the box always shows either "No limit" or a
                ' number.
                If GetMaxRows = 0 Then
                    ts.Items("mrows").Text = "No limit"
                Else
                    ts.Items("mrows").Text = GetMaxRows
                End If
            End If
        Catch exp As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' The shared dialog's qp is reset to Nothing before showing, so an object left from earlier
    ''' use is not re-added. A non-Nothing qp afterwards is taken as a new parameter.
    ''' </summary>
    Private Sub btnaddparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnaddparm.Click
        Try
            With dbaaddparm
                .db = db
                .modify_mode = False
                .qp = Nothing
                .ShowDialog()
                If Not .qp Is Nothing Then
                    ' The parameter collection is created on first use.
                    If QB.qc.queryparms Is Nothing Then QB.qc.queryparms = New Collection
                    QB.qc.queryparms.Add(.qp)
                    build_parmsgrid()
                    gensql(db)
                End If
            End With
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The dialog is handed the current row's parameter object in modify mode. The grid and SQL are
    ''' rebuilt after it closes, whatever the outcome.
    ''' </summary>
    Private Sub btnmodparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnmodparm.Click
        Dim qp As aqt_query_parm
        Try
            If xgparms.CurrentRow Is Nothing Then Exit Sub
            qp = xgparms.CurrentRow.Tag
            With dbaaddparm
                .db = db
                .modify_mode = True
                .qp = qp
                .ShowDialog()
                build_parmsgrid()
                gensql(db)
            End With
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btndelparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btndelparm.Click
        Dim qp As aqt_query_parm
        Dim i, pos As Short
        Try
            If xgparms.CurrentRow IsNot Nothing Then
                qp = xgparms.CurrentRow.Tag
                ' Searches the 1-based Collection for the same parameter by Equals and removes it
                ' at that position before rebuilding.
                For i = 1 To QB.qc.queryparms.Count
                    If Equals(QB.qc.queryparms(i), qp) Then pos = i : Exit For
                Next
                If pos >= 0 Then
                    QB.qc.queryparms.Remove(pos)
                    build_parmsgrid()
                    gensql(db)
                End If
            End If
            Exit Sub
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clears and refills the parameters grid. With no parameter collection the grid is left empty.
    ''' </summary>
    Sub build_parmsgrid()
        Dim qp As aqt_query_parm
        Dim xrow As Xceed.Grid.DataRow
        Try
            CType(xgparms.DataRowTemplate, CellRow).FitHeightToEditors = True
            xgparms.DataRows.Clear()
            If QB.qc.queryparms Is Nothing Then Exit Sub
            For Each qp In QB.qc.queryparms
                xrow = xgparms.DataRows.AddNew
                ' Each row's Tag holds its parameter, which is how the modify and delete buttons
                ' map a row back to the object.
                xrow.Tag = qp
                ' Column 0 shows the inverse of IsSetParm, and the dropdown text passes through
                ' removebrak before display.
                CType(xrow, CellRow).Cells(0).Value = Not qp.IsSetParm
                CType(xrow, CellRow).Cells(1).Value = qp.Name
                CType(xrow, CellRow).Cells(2).Value = qp.Desc
                CType(xrow, CellRow).Cells(3).Value = qp.queryparms_value
                CType(xrow, CellRow).Cells(4).Value = removebrak(qp.dropdown)
                ' Each row is committed with EndEdit before the next row is added.
                CType(xrow, CellRow).EndEdit()
                xrow = Nothing
            Next
            GridSetColWidth(xgparms, 0, False, -1, False, Nothing)

        Catch ex As Exception
            err_msg_simple("build_xgparms", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The query's parameters as "--aqt queryparm" lines, as the SQL window puts its own before its
    ''' SQL, so a run and the SQL window take them with the statement.
    ''' </summary>
    Function parms_sql() As String
        ' Starts empty, so with no parameter collection the result is "". Each parameter adds its
        ' To_String(False, True) text and a CRLF, so two parameters give two lines, each ending in
        ' a line break.
        parms_sql = ""
        If QB.qc.queryparms Is Nothing Then Exit Function
        For Each qp As aqt_query_parm In QB.qc.queryparms
            parms_sql &= qp.To_String(False, True) & vbCrLf
        Next
    End Function

    ''' <summary>
    ''' The editor's line numbers follow the menu item's checked state.
    ''' </summary>
    Private Sub menline_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menline.Click
        ec.ShowLineNumbers = menline.Checked
    End Sub

End Class
