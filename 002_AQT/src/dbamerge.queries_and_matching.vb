' Lets the user define a merge from a source table or query into a target table, and keeps a merge
' object (mrg) and its generated SQL in step with the screen. Each edit ends in SomethingChanged,
' which copies every control into mrg through set_aqtmerge_from_screen and asks mrg.GenSQL for the
' statement and a status message. The four mapping grids (xgM, xgN, xg1, xg2) share one row
' layout: cell 0 is a selected flag, cell 1 the left value, and cell 2 the source column or
' expression, edited through a per-row combo. The loading_grid and SettingText flags stop
' code-driven grid and text box writes from being handled again as user edits.
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Drawing
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Syncfusion.Diagram
Imports Syncfusion.Edit
Imports Xceed.Editors

Partial Class dbamerge
    Inherits System.Windows.Forms.Form

#Region "Helper functions"
    ''' <summary>
    ''' Resets every data row by clearing its selected flag and its source cell, then rebuilds the
    ''' row's combo from cols, so any earlier mappings are lost. Grids with fewer than two columns
    ''' are left alone, and errors are silently ignored.
    ''' </summary>
    Private Sub Load_combo(ByVal xg As GridControl, ByVal cols As Collection)
        Try
            If xg.Columns.Count < 2 Then Exit Sub
            Dim row As DataRow
            For Each row In xg.DataRows
                row.Cells(0).Value = False
                row.Cells(2).Value = Nothing
                load_grid_combo(xg, row, cols)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each row gets its own new combo, filled with the names in coll after format_col_name has
    ''' formatted them for the current db. If coll is Nothing, the row keeps whatever editor it
    ''' already had.
    ''' </summary>
    Private Sub load_grid_combo(ByVal xg As GridControl, ByVal dr As DataRow, ByVal coll As Collection)

        Try
            If coll Is Nothing Then Exit Sub
            Dim cb As New WinComboBox
            cb.Items.Clear()
            Dim c1 As String
            dr.FitHeightToEditors = True
            For Each c1 In coll
                c1 = format_col_name(db, c1, True, False)
                cb.Items.Add(c1)
            Next
            ' The combo is attached only to cell 2, the source side of the mapping, so it is the
            ' only cell whose values come from the list.
            dr.Cells(2).CellEditorManager = New ComboBoxEditor(cb)
        Catch ex As Exception
            err_msg("load_grid_combo", ex.Message)
        End Try
    End Sub
#End Region

    Private Sub txtquery_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtquery.Leave
        Try
            ' querytext holds the text as it was at the last leave, so the source columns are
            ' fetched again only when the query really changed and not on every focus loss.
            If txtquery.Text <> querytext Then
                ' Get columns if query changes
                changed_table(1, True)
            End If
            ' Stored after the comparison so that the next leave compares against this value,
            ' while SomethingChanged still runs even when nothing changed.
            querytext = txtquery.Text
            SomethingChanged()
        Catch ex As Exception
            err_msg("txtql", ex.Message)
        End Try
    End Sub
    Private Sub txtquery_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtquery.DoubleClick
        EditQuery()
    End Sub
    ''' <summary>
    ''' Passes the text to the dbatxtdetail dialog through the shared txtdetail variable and reads
    ''' it back after the modal dialog closes. The columns are not fetched again here; that waits
    ''' for txtquery's Leave handler.
    ''' </summary>
    Private Sub EditQuery()
        Try
            txtdetail = txtquery.Text
            dbatxtdetail.ShowDialog()
            txtquery.Text = txtdetail
        Catch ex As Exception
            err_msg("txtqDC", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Makes pnl12 the active panel and widens it to 400 while narrowing pnl1o to 360. Panel2_Paint
    ''' does the reverse.
    ''' </summary>
    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            pnl12.Enabled = True
            pnl1o.Enabled = False
            pnl12.Width = 400
            pnl1o.Width = 360

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try

            pnl1o.Enabled = True
            pnl12.Enabled = False
            pnl1o.Width = 400
            pnl12.Width = 360

        Catch ex As Exception

        End Try

    End Sub

    Private Sub dbamerge_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Keeps btnsql centred on the form after each resize.
            SetButtonPositionMiddle(Me, btnsql)

        Catch ex As Exception

        End Try
    End Sub
#Region "Screen values"
    ''' <summary>
    ''' Copies the whole screen into mrg, which GenSQL reads afterwards. Any exception is swallowed,
    ''' so mrg can be left only partly updated.
    ''' </summary>
    Private Sub set_aqtmerge_from_screen()
        Try

            With mrg

                .tabname = txtinto.Text
                .tabid = txtid1.Text
                .tabmatchcols = txtcols1.Text

                .fromtab = txtfrom.Text
                .fromtabid = txtid2.Text
                .fromquery = txtquery.Text
                .fromisquery = rb2.Checked
                .frommatchcols = txtcols2.Text
                .fromcolnames = txtcolnames.Text
                .fromtab_numcols = cols2.Count

                ' TOP and OUTPUT are reset before the SQL Server checks so that values from a
                ' different database type or an unchecked box do not carry over; Val gives 0 for
                ' non-numeric text.
                .sqlserver_top = 0
                .sqlserver_output = ""
                If is_sqlserver Then
                    If chktop.Checked Then
                        .sqlserver_top = Val(txttop.Text)
                        .sqlserver_percent = chktopP.Checked
                    End If
                    If chkoutput.Checked Then
                        .sqlserver_output = txtoutput.Text
                    End If
                End If
                If is_oracle Then
                    If chkreject.Checked Then
                        ' A reject limit of 0 is written whenever the box is unchecked.
                        .oracle_reject_limit = Val(txtreject.Text)
                    Else
                        .oracle_reject_limit = 0
                    End If
                    .oracle_log_errors = chkerrors.Checked
                    If chkerrors.Checked Then
                        .oracle_error_table = txterrtab.Text
                        .oracle_error_reason = txterrreason.Text
                    End If
                End If
                ' The match list is rebuilt on every call, in the order matched, not matched,
                ' branch 1, branch 2. A section adds no entry when its "none" radio button is
                ' checked, so the list holds zero to four entries.
                With .matches
                    .Clear()
                    If Not rbMN.Checked Then
                        Dim mt As New aqtmergematch
                        With mt
                            .matchtype = "m"
                            If rbMU.Checked Then
                                .matchaction = "u"
                            Else
                                .matchaction = "d"
                            End If
                            .matchcond = txtandM.Text
                            ' Only rows that are checked and have both sides filled become action
                            ' columns; see SaveActionCols.
                            SaveActionCols(xgM, .matchactioncols)
                            If is_oracle Then
                                .oracle_delonmatch = chkoradel.Checked
                                .oracle_delcond = txtorawhere.Text
                            Else
                                .oracle_delonmatch = False
                            End If
                        End With
                        .Add(mt)
                    End If
                    If Not rbNN.Checked Then
                        Dim mt As New aqtmergematch
                        With mt
                            .matchtype = "n"
                            .matchaction = "i"
                            .matchcond = txtandN.Text
                            SaveActionCols(xgN, .matchactioncols)
                        End With
                        .Add(mt)
                    End If
                    If Not rb1N.Checked Then
                        Dim mt As New aqtmergematch
                        With mt
                            ' Combo index 0 gives "m" and 1 gives "n". Any other index, including
                            ' -1 when nothing is selected, falls through to "s".
                            Select Case cmb1.SelectedIndex
                                Case 0
                                    .matchtype = "m"
                                Case 1
                                    .matchtype = "n"
                                Case Else
                                    .matchtype = "s"
                            End Select
                            ' Update takes precedence, then delete, and insert is the fallback.
                            ' The Oracle delete-on-match options are read only for update.
                            If rb1U.Checked Then
                                .matchaction = "u"
                                If is_oracle Then
                                    .oracle_delonmatch = rb1del.Checked
                                    .oracle_delcond = txt1del.Text
                                End If
                            Else
                                If rb1D.Checked Then
                                    .matchaction = "d"

                                Else
                                    .matchaction = "i"

                                End If
                            End If
                            .matchcond = txtwhere1.Text
                            SaveActionCols(xg1, .matchactioncols)
                        End With
                        .Add(mt)
                    End If
                    If Not rb2n.Checked Then
                        Dim mt As New aqtmergematch
                        With mt
                            Select Case cmb2.SelectedIndex
                                Case 0
                                    .matchtype = "m"
                                Case 1
                                    .matchtype = "n"
                                Case Else
                                    .matchtype = "s"
                            End Select

                            If rb2u.Checked Then
                                .matchaction = "u"
                                If is_oracle Then
                                    .oracle_delonmatch = rb2del.Checked
                                    .oracle_delcond = txt2del.Text
                                End If
                            Else
                                If rb2d.Checked Then
                                    .matchaction = "d"

                                Else
                                    .matchaction = "i"

                                End If

                            End If
                            .matchcond = txtwhere2.Text
                            SaveActionCols(xg2, .matchactioncols)
                        End With
                        .Add(mt)
                    End If
                End With

                ' Reverse match cols if colnames are specified
                ' if colnames are specified the matchcols are in terms of colnames

                .frommatchcols2 = ""
                ' When source column names are given, the match columns are expressed in those
                ' names, so each source column in cols2 is looked up (quotes removed) among
                ' frommatchcols, and the name at the same position in fromcolnames is appended.
                ' Example: frommatchcols "a,b" and fromcolnames "x,y" with cols2 containing b
                ' gives a position of 2, so "y" is appended, wrapped by enquote.
                If .fromcolnames <> "" Then
                    Dim fromcols As Collection = splitup_line_coll(.frommatchcols, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                    Dim fromcolnames As Collection = splitup_line_coll(.fromcolnames, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                    Dim s1 As String
                    For Each s1 In cols2
                        Dim i_s1 As Integer = collection_find_value(fromcols, removechar(s1, """", False), True)
                        ' The position is 1-based and must fall within fromcolnames, so shorter
                        ' name lists simply drop the extra matches.
                        If i_s1 > 0 And i_s1 <= fromcolnames.Count Then
                            If .frommatchcols2 <> "" Then
                                .frommatchcols2 = .frommatchcols2 & ","
                            End If
                            .frommatchcols2 = .frommatchcols2 & enquote(CStr(fromcolnames(i_s1)), """", """", """")
                        End If
                    Next
                End If
            End With
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' The collection is cleared before the Try, so it ends up empty rather than stale if reading
    ''' the grid fails.
    ''' </summary>
    Private Sub SaveActionCols(ByVal xg As GridControl, ByVal actioncols As Collection)
        actioncols.Clear()
        Try

            Dim row As DataRow
            For Each row In xg.DataRows
                If CBool(row.Cells(0).Value) Then
                    'If no match columns left to right is not valid
                    Dim s_left As String = row.Cells(1).Value
                    Dim s_right As String = row.Cells(2).Value
                    ' Empty or Nothing cells compare equal to "" in VB, so half-filled rows are
                    ' skipped even when checked.
                    If s_left <> "" And s_right <> "" Then
                        Dim tv As New twovals(s_left, s_right)
                        actioncols.Add(tv)
                    End If
                End If
            Next
        Catch

        End Try
    End Sub

#End Region
#Region "Has something changed"
    ''' <summary>
    ''' One handler serves nine condition and key text boxes; any change to them regenerates the
    ''' SQL.
    ''' </summary>
    Private Sub txtid1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtid1.TextChanged, txtid2.TextChanged, txtandM.TextChanged, txtandN.TextChanged, txtorawhere.TextChanged, txt1del.TextChanged, txtwhere1.TextChanged, txt2del.TextChanged, txtwhere2.TextChanged
        SomethingChanged()
    End Sub
    ''' <summary>
    ''' Skipped while the form is being set up or before mrg exists.
    ''' </summary>
    Private Sub SomethingChanged()
        Try
            Dim sql As String = ""
            If setting_up Or (mrg Is Nothing) Then Exit Sub
            set_aqtmerge_from_screen()
            Dim missingcolstring As Boolean
            ' The variable named sql actually receives GenSQL's message; the generated statement
            ' is the return value, shown in ec. OK and Show SQL are enabled only when there is no
            ' message.
            ec.Text = mrg.GenSQL(sql, missingcolstring)
            btnok.Enabled = sql = ""
            btnsql.Enabled = sql = ""
            If sql <> "" Then
                statmsg.Text = sql
                ' The matched and not-matched groups are toggled only when there is a message;
                ' with no message they keep their previous enabled state.
                gbM.Enabled = Not missingcolstring
                gbN.Enabled = Not missingcolstring
            Else
                statmsg.Text = ""
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Automatching"
    Private Sub btnautoM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnautoM.Click
        DoAutoMatch(xgM, Not chkshowM.Checked, True)

    End Sub
    Private Sub btnautoN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnautoN.Click
        DoAutoMatch(xgN, Not chkshowN.Checked, False)
    End Sub
    ''' <summary>
    ''' Fills cell 2 of each row with the source column whose name equals the row's Tag, ignoring
    ''' case. Source names come from txtcolnames when it has text, otherwise from cols2. If two
    ''' names differ only in case, the last one wins and both add to the count.
    ''' </summary>
    Private Sub DoAutoMatch(ByVal xg As GridControl, ByVal showall As Boolean, ByVal DoNotSelectMatchCols As Boolean)
        Try
            ' Match on column names
            Dim matched As Short = 0
            ' Load matching columns row at a time
            loading_grid = True
            Dim tocols As Collection = splitup_line_coll(txtcols1.Text, ",", True, True, False, "", False, False, False, False, False, False, False, False)
            Dim fromcols As Collection
            If txtcolnames.Text <> "" Then
                fromcols = splitup_line_coll(txtcolnames.Text, ",", True, True, False, "", False, False, False, False, False, False, False, False)
            Else
                fromcols = cols2
            End If
            Dim row As DataRow
            For Each row In xg.DataRows
                Dim s_to As String = CStr(row.Tag)
                Dim s_from As String = ""
                Dim s_fromx As String
                For Each s_fromx In fromcols
                    If s_fromx.ToLower = s_to.ToLower Then
                        s_from = s_fromx
                        matched += 1
                    End If
                Next

                row.Cells(2).Value = s_from
                ' When DoNotSelectMatchCols is set, target columns that are also key columns in
                ' txtcols1 are left unselected even if a source was found. The matched and
                ' branch-1 update callers use this, so key columns are not offered for update.
                If collection_contains_value(tocols, s_to, False) And DoNotSelectMatchCols Then
                    row.Cells(0).Value = False
                Else
                    row.Cells(0).Value = (s_from <> "")
                End If
            Next
            loading_grid = False
            statmsg.Text = format_word("column", matched, False) & " matched"
            ' After regenerating the SQL, unselected rows are hidden unless showall is True.
            SomethingChanged()
            ShowSelectedCols(xg, showall)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Splits the tab page into two equal group-box columns with a 5 px margin. For example, a
    ''' width of 830 gives gbwid 400, with the left boxes at 5 and the right ones at 410. Heights
    ''' follow tp0 whichever page was resized.
    ''' </summary>
    Private Sub tp0_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tp0.Resize, tp1.Resize
        Try
            Dim tpg As System.Windows.Forms.TabPage = CType(sender, TabPage)
            Dim gbwid As Integer = (tpg.Width - 30) / 2
            gbM.Left = 5
            gb1.Left = 5
            gbN.Left = gbwid + 10
            gb2.Left = gbwid + 10
            For Each gb As GroupBox In {gbM, gbN, gb1, gb2}
                With gb
                    .Width = gbwid
                    .Height = tp0.Height - 15
                End With
            Next
            SetColumnWidths()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reserves 100 px per grid for the flag column and chrome, and splits the rest evenly between
    ''' columns 1 and 2. For example, a width of 500 gives 200 each; grids 160 px wide or narrower
    ''' keep their widths.
    ''' </summary>
    Private Sub SetColumnWidths()
        Try
            Dim coldiff As Integer
            For Each xg As GridControl In {xgM, xgN, xg1, xg2}
                coldiff = xg.Width - 100
                If coldiff > 60 Then
                    With xg
                        .Columns(1).Width = coldiff / 2
                        .Columns(2).Width = coldiff / 2
                    End With
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Grids"

    ''' <summary>
    ''' SettingText marks the echo into txtM as code-driven, so txtM_TextChanged does not write it
    ''' back to the grid and regenerate the SQL. The flag is cleared after the Try so that a failure
    ''' cannot leave it set.
    ''' </summary>
    Private Sub xgM_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgM.CurrentRowChanged
        Try
            Dim dr As DataRow = xgM.CurrentRow
            If dr IsNot Nothing Then
                SettingText = True
                txtM.Text = dr.Cells(2).Value
            End If
        Catch ex As Exception

        End Try
        SettingText = False

    End Sub
    ''' <summary>
    ''' Writes the text box back into the current row's source cell, so longer expressions can be
    ''' typed outside the grid.
    ''' </summary>
    Private Sub txtM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtM.TextChanged
        Try
            Dim dr As DataRow = xgM.CurrentRow
            If dr IsNot Nothing And Not SettingText Then
                dr.Cells(2).Value = txtM.Text
                SomethingChanged()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same echo as for xgM, guarded by SettingText.
    ''' </summary>
    Private Sub xgN_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgN.CurrentRowChanged
        Try
            Dim dr As DataRow = xgN.CurrentRow
            If dr IsNot Nothing Then
                SettingText = True
                txtN.Text = dr.Cells(2).Value
            End If
        Catch ex As Exception

        End Try
        SettingText = False
    End Sub
    ''' <summary>
    ''' Same write-back as txtM_TextChanged, for the not-matched grid.
    ''' </summary>
    Private Sub txtn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtN.TextChanged
        Try
            Dim dr As DataRow = xgN.CurrentRow
            If dr IsNot Nothing And Not SettingText Then
                dr.Cells(2).Value = txtN.Text
                SomethingChanged()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same echo as for xgM, for branch 1.
    ''' </summary>
    Private Sub xg1_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg1.CurrentRowChanged
        Try
            Dim dr As DataRow = xg1.CurrentRow
            If dr IsNot Nothing Then
                SettingText = True
                txt1.Text = dr.Cells(2).Value
            End If
        Catch ex As Exception

        End Try
        SettingText = False
    End Sub
    ''' <summary>
    ''' Same write-back as txtM_TextChanged, for branch 1.
    ''' </summary>
    Private Sub txt1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt1.TextChanged
        Try
            Dim dr As DataRow = xg1.CurrentRow
            If dr IsNot Nothing And Not SettingText Then
                dr.Cells(2).Value = txt1.Text
                SomethingChanged()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnsql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsql.Click
        Try
            ' This local shadows the status control of the same name, which is why the control is
            ' reached through Me.
            Dim statmsg As String = ""
            set_aqtmerge_from_screen()
            ' Here the return value is the SQL and statmsg receives any message; the SQL window
            ' opens only when there is no message.
            Dim sql As String = mrg.GenSQL(statmsg, True)
            If statmsg <> "" Then
                Me.statmsg.Text = statmsg
            Else
                ' Reuses the existing SQL window unless it has been disposed, in which case a new
                ' one is requested from dbamdi.
                If dbasql_form IsNot Nothing Then
                    If dbasql_form.IsDisposed Then dbasql_form = Nothing
                End If
                If dbasql_form Is Nothing Then
                    dbasql_form = dbamdi.getsqlform(False, True)
                End If
                With dbasql_form
                    .setvars(sql, db, mrg.tabname, "", "", "", "", False, True, True, 0, False, True)

                    .query_read_only = False
                    .ed_goto_endline()
                    .Show()
                    .Activate()
                End With

            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Select rows"
    ''' <summary>
    ''' Shared grid cell handler. An edit to column 2 sets the row's selected flag to whether the
    ''' source value is non-empty, then the SQL is regenerated. It does nothing while loading_grid
    ''' is set.
    ''' </summary>
    Private Sub xg_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If loading_grid Then Exit Sub
            Dim xr As DataRow = CType(sender, DataRow)
            If xr IsNot Nothing Then
                Dim xc As Xceed.Grid.Cell = xr.GridControl.CurrentCell
                If xc IsNot Nothing Then
                    If xc.ParentColumn.Index = 2 Then
                        xr.Cells(0).Value = (xc.Value <> "")
                    End If
                End If
            End If
            SomethingChanged()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkshowM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkshowM.CheckedChanged
        ShowSelectedCols(xgM, Not chkshowM.Checked)
    End Sub
    Private Sub chkshowN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkshowN.CheckedChanged
        ShowSelectedCols(xgN, Not chkshowN.Checked)
    End Sub
    ''' <summary>
    ''' Checked rows always stay visible; unchecked rows follow showall.
    ''' </summary>
    Private Sub ShowSelectedCols(ByVal xg As GridControl, ByVal showall As Boolean)
        Try

            For Each xr As DataRow In xg.DataRows
                If CBool(xr.Cells(0).Value) Then
                    xr.Visible = True
                Else
                    xr.Visible = showall
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Options"
    ''' <summary>
    ''' Uses the same txtdetail round trip as EditQuery, and is reached from the button or by
    ''' double-clicking the box.
    ''' </summary>
    Private Sub btncolnames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncolnames.Click, txtcolnames.MouseDoubleClick
        Try
            txtdetail = txtcolnames.Text
            dbatxtdetail.ShowDialog()
            txtcolnames.Text = txtdetail
        Catch ex As Exception

        End Try
    End Sub
    Private Sub statmsg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        ' Recolours the status strip whenever its message changes.
        set_toolstrip_color(statmsg)
    End Sub
    Private Sub txtcolnames_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcolnames.Leave
        Try
            ' mrg.fromcolnames holds the value from the last screen copy, so the grids are rebuilt
            ' only when the names really changed.
            If txtcolnames.Text <> mrg.fromcolnames Then
                'if there are none specified, use cols2 column names.
                If txtcolnames.Text.Trim = "" Then
                    ' A blank or unparseable list leaves cols3 as Nothing, and the combos then
                    ' fall back to cols2.
                    cols3 = Nothing
                Else
                    Me.cols3 = splitup_line_coll(txtcolnames.Text, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                    If cols3.Count = 0 Then cols3 = Nothing
                End If
                'combos use cols2 unless column names are given
                Dim collx As Collection
                If cols3 IsNot Nothing Then
                    collx = cols3
                Else
                    collx = cols2
                End If
                ' Reloading clears every selection and source cell in all four grids, because
                ' Load_combo resets each row.
                For Each xg As GridControl In {xgM, xgN, xg1, xg2}
                    Load_combo(xg, collx)
                Next
                SomethingChanged()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub dbamerge_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Saves the window position together with the splitter distance when the form closes.
            window_savepos_simple(Me, 3, 47, False, sc.SplitterDistance, 0)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub bntnauto1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntnauto1.Click
        ' Branch 1 leaves key columns unselected only when its action is update.
        DoAutoMatch(xg1, Not chk1.Checked, (rb1U.Checked))
    End Sub
End Class
