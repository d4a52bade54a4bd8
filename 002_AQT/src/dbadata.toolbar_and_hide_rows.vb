' Provides the toolbar dispatch and the row, column and highlight handling for a data grid form.
' ts_ItemClicked maps each toolbar button's Name onto the matching menu Click handler or helper,
' so a button and its menu item run the same code. Row hiding works on the rows that gridsel
' reports as selected. UnHideRows restores every data row, clears the hasfilter and FindHighlight
' flags and recomputes the column totals. Columns are hidden through HideColumn, which refuses
' when grid_check_number_nohidden_cols returns False and records each hidden index in hidden_cols;
' HideRowsWhere uses it to hide whole columns whose every cell matches null or user-entered
' values.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms.Application
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Editors
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel

Partial Class dbadata
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Separators are dropped first because they have no action. Each case calls the menu handler
    ''' with its own menu item as sender, so the menu code sees the same arguments as a real menu
    ''' click. Names that match no case only produce a message, and only when philc is set.
    ''' </summary>
    Private Sub ts_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        If TypeOf e.ClickedItem Is ToolStripSeparator Then Exit Sub
        Select Case e.ClickedItem.Name
            Case "security"
                dolock()
            Case "print"
                menprint_Click(menprint, New System.EventArgs())
            Case "copy"
                mencopy_Click(mencopy, New System.EventArgs())
            Case "export"
                menexport_Click(menexport, New System.EventArgs())

            Case "rowdisp"
                _menshowrow_0_Click(_menshowrow_0, New System.EventArgs())
            Case "rowdup"
                _menshowrow_3_Click(_menshowrow_3, New System.EventArgs())
            Case "rowupd"
                _menshowrow_1_Click(_menshowrow_1, New System.EventArgs())
            Case "rownew"
                _menshowrow_4_Click(_menshowrow_4, New System.EventArgs())
            Case "rowdel"
                _menshowrow_2_Click(_menshowrow_2, New System.EventArgs())

            Case "refresh"
                refresh_data(0, False, True, False, False)

            Case "find"
                menfindtext_Click(menfindtext, New System.EventArgs())
            Case "findnext"
                menrefindtext_Click(menrefindtext, New System.EventArgs())
            Case "unfind"
                UnHideRows()
            Case "search"
                menquery_Click(menquery, New System.EventArgs())
            Case "rownum"
                menrownumbers_Click(menrownumbers, New System.EventArgs())
            Case "groupbar"
                mengby_Click(mengby, New System.EventArgs())
            Case "varwidth"
                menrh_Click(menrh, New System.EventArgs())

            Case "sqla"
                mensql_Click(mensql, New System.EventArgs())
            Case "query"
                mengui_Click(mengui, New System.EventArgs())

            ' The first argument is True for the collapse buttons and the second is True for the
            ' "A" variants.
            Case "collapse"
                GroupExpandCollapse(True, False)
            Case "expand"
                GroupExpandCollapse(False, False)
            Case "collapseA"
                GroupExpandCollapse(True, True)
            Case "expandA"
                GroupExpandCollapse(False, True)
            Case "edit"
                menemode_Click(menemode, New System.EventArgs())
            Case "more"
                ' "more" and "formgrid" are split buttons: the action runs only when ButtonPressed
                ' is True, and is skipped otherwise.
                Dim tsb As ToolStripSplitButton = CType(e.ClickedItem, ToolStripSplitButton)
                If tsb.ButtonPressed Then
                    GetMoreRows(True)
                End If

            Case "closequery"
                menqclose_Click(menqclose, New System.EventArgs())

            Case "subtotals"
                mencalc_Click(mencalc, New System.EventArgs())

            Case "link"
                menlinkb_Click(menlinkb, New System.EventArgs())
            Case "help"
                menhelp_Click(menhelp, New System.EventArgs())

            Case "formgrid"
                Dim tsb As ToolStripSplitButton = CType(e.ClickedItem, ToolStripSplitButton)
                If tsb.ButtonPressed Then
                    mendataformat_Click(mendataformat, New System.EventArgs())
                End If
            Case "layout"
                menlaya_Click(menlaya, New System.EventArgs())

            Case "pivot"
                menpiv_Click(menpiv, New System.EventArgs())
            Case "totals"
                show_totals(Not mentotals.Checked, True)

            Case "abort"
                ' The abort flag is set before AbortQuery is called, and the query is identified
                ' by the button's Tag as a string; "pause" uses the same Tag.
                abort = True
                Database.AbortQuery(db, CStr(e.ClickedItem.Tag))

            Case "pause"
                Database.PauseQuery(CStr(e.ClickedItem.Tag))
            Case "chart"
                do_chart()

            Case "colsplit"
                ' Flipping Checked raises CheckedChanged, which menfixedsplit_Click handles to
                ' show or hide the splitter; the next line then syncs the button to the splitter's
                ' resulting visibility.
                menfixedsplit.Checked = Not menfixedsplit.Checked
                butt_setchecked(ts, "colsplit", xgData.FixedColumnSplitter.Visible)

            Case "lays"
                Layout_Load_Save(True)
            Case "layt"
                Layout_Load_Save(False)

            Case Else
                If philc Then
                    MsgBox("No action defined for: " & e.ClickedItem.Name)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Does nothing while DoingGetMoreRows is set. The caption is cut to opt.taskbar_cap_width
    ''' characters, so a width of 10 turns "Customers query" into "Customers ", while the tooltip
    ''' receives ttip unshortened.
    ''' </summary>
    Friend Sub SetButtonCaption(ByVal cap As String, ttip As String)
        If DoingGetMoreRows Then Exit Sub

        sbutt.Text = Strings.Left(cap, opt.taskbar_cap_width.value)
        sbutt.ToolTipText = ttip
    End Sub
    ''' <summary>
    ''' MdiParent must be a dbamdi or the CType throws; that error and any other are reported
    ''' through err_msg_simple and not rethrown.
    ''' </summary>
    Private Sub menshortcut_Click(sender As Object, e As EventArgs) Handles menshortcut.Click
        Try
            Dim sh As New dbaShortcutKeys
            sh.menuname = windowname
            sh.tsCol = CType(MdiParent, dbamdi).MainMenu1.Items
            sh.ShowDialog(MdiParent)

        Catch ex As Exception
            err_msg_simple("dbadata > menshortcut_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the check mark first, then applies the new state to the related grid xgRel; errors
    ''' are reported under the name "show_totals".
    ''' </summary>
    Private Sub mencontot_Click(sender As Object, e As EventArgs) Handles mencontot.Click
        On Error GoTo err_Renamed
        mencontot.Checked = Not mencontot.Checked
        grid_show_totals(xgRel, mencontot.Checked, True)
        Exit Sub
err_Renamed:
        err_msg_simple("show_totals", Err.Description, "")
    End Sub

    Private Sub xgRel_MouseDown(sender As Object, e As MouseEventArgs) Handles xgRel.MouseDown
        If e.Button = MouseButtons.Right Then
            ' The menu opens at the click point, in the grid's own coordinates.
            ConRel.Show(sender, e.Location)
        End If
    End Sub

    Private Sub xgRel_SortedColumnsChanged(sender As Object, e As EventArgs) Handles xgRel.SortedColumnsChanged
        'deselect all cells selected if the user is sorting by a column
        Try
            If gridselRel IsNot Nothing Then gridselRel.ResetSelection()
        Catch
        End Try
    End Sub

    Private Sub menview_DropDownOpening(sender As Object, e As EventArgs) Handles menview.DropDownOpening
        ' Brings the button and menu states up to date each time the View menu is about to open.
        set_buttons()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler. A left click selects the
    ''' current row. A right click swaps in conrow and labels menrowhigh "UnHighlight Row" when the
    ''' current row already has the highlight color, "Highlight Row" otherwise.
    ''' </summary>
    Private Sub Xgdata_RowSelector_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            SelectRow(xgData, gridsel)
        ElseIf e.Button = MouseButtons.Right Then
            xgData.ContextMenuStrip = conrow
            Dim txt As String = ""
            If Not xgData.CurrentRow Is Nothing Then
                If xgData.CurrentRow.BackColor = opt.grid_highlighted_row_color.value Then
                    txt = "Un"
                End If
            End If
            menrowhigh.Text = txt & "Highlight Row"
        End If
    End Sub

    Private Sub menselrow2_Click(sender As Object, e As EventArgs) Handles menselrow2.Click
        SelectRow(xgData, gridsel)
    End Sub

    Private Sub menhiderow_Click(sender As Object, e As EventArgs) Handles menhiderow.Click
        HideRows()
    End Sub

    Private Sub menunhiderow_Click(sender As Object, e As EventArgs) Handles menunhiderow.Click
        UnHideRows()

    End Sub
    ''' <summary>
    ''' Cell back colors are reset only when FindHighlight is set; otherwise cell coloring is left
    ''' alone. Exceptions are swallowed, so a failure partway leaves some rows hidden and the flags,
    ''' totals and status text unchanged.
    ''' </summary>
    Private Sub UnHideRows()
        Try
            For Each drow As Xceed.Grid.DataRow In xgData.DataRows
                drow.Visible = True
                If FindHighlight Then
                    For Each cell As Xceed.Grid.Cell In drow.Cells
                        cell.ResetBackColor()
                    Next
                End If
            Next
            hasfilter = False
            FindHighlight = False
            CalcColumnTotals(xgData)
            ToolStripStatusLabel1.Text = ""
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the cell selection, then toggles the current row. A row counts as highlighted when
    ''' its BackColor equals the option color, so any row given that color by other means is also
    ''' treated as highlighted.
    ''' </summary>
    Private Sub menrowhigh_Click(sender As Object, e As EventArgs) Handles menrowhigh.Click, HighlightCurrentRowToolStripMenuItem.Click
        Try
            gridsel.ResetSelection()
            If Not xgData.CurrentRow Is Nothing Then
                If xgData.CurrentRow.BackColor = opt.grid_highlighted_row_color.value Then
                    xgData.CurrentRow.ResetBackColor()
                Else
                    xgData.CurrentRow.BackColor = opt.grid_highlighted_row_color.value
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Resets every data row's back color, so any other row coloring is removed along with the
    ''' highlights.
    ''' </summary>
    Private Sub menrowunhighA_Click(sender As Object, e As EventArgs) Handles menrowunhighA.Click, UnHighlightAllRowsToolStripMenuItem.Click
        Try
            For Each drow As Xceed.Grid.DataRow In xgData.DataRows
                drow.ResetBackColor()
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' When drag selection is enabled, the MouseMove handler is attached to the cells of
    ''' DataRowTemplate, the template that data rows are built from. Also sets the splitter check
    ''' mark, which drives the splitter through CheckedChanged, and makes conrowopt the grid's
    ''' default context menu.
    ''' </summary>
    Public Sub AfterLoad()
        If opt.enable_drag_select.value Then
            For Each gcell As Xceed.Grid.Cell In xgData.DataRowTemplate.Cells
                AddHandler gcell.MouseMove, AddressOf Cell_MouseMove
            Next
        End If
        menfixedsplit.Checked = opt.grid_show_splitter.value
        xgData.ContextMenuStrip = conrowopt
        group_header_text = opt.group_header_text.value
    End Sub
    Private Sub Cell_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Acts only while the left button is held. The option is tested again here because it may
        ' be turned off after the handlers were attached.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If Not opt.enable_drag_select.value Then Exit Sub
        If Not TypeOf (sender) Is Xceed.Grid.Cell Then Exit Sub
        Dim ok As Boolean

        Dim c As Xceed.Grid.Cell = CType(sender, Xceed.Grid.Cell)
        ' Extends the selection to the cell under the mouse, then refreshes the context menu and
        ' the selection info for the new range.
        gridsel.EndSelection(c)
        SetContextMenu(xgData, gridsel)
        ShowSelectionInfo(xgData, gridsel)
        If gridsel.SingleCellSelected Then
            statinfo2.Visible = False
        Else
            ' The sum label appears only for a multi-cell selection, and only when SumCells
            ' reports success through ok.
            statinfo2.Text = "Sum=" & gridsel.SumCells(ok, xgData).ToString()
            statinfo2.Visible = ok
        End If
    End Sub


    Private Sub menunhiderows_Click(sender As Object, e As EventArgs) Handles menunhiderows.Click, UnHideAllRowsToolStripMenuItem.Click
        UnHideRows()
    End Sub


    ''' <summary>
    ''' Hides the selected columns one by one. It stops at the first column where the check fails,
    ''' so the columns already hidden stay hidden. Unlike menhidec, it does not call
    ''' ColVisibleChanged.
    ''' </summary>
    Private Sub menhidecols_Click(sender As Object, e As EventArgs) Handles menhidecols.Click
        Dim cols As Collection
        Try
            cols = gridsel.GetCols()
            For Each col As Xceed.Grid.Column In cols
                If Not grid_check_number_nohidden_cols(xgData) Then Exit Sub
                col.Visible = False
                hidden_cols.Add(col.Index)
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub menhiderows_Click(sender As Object, e As EventArgs) Handles menhiderows.Click, HideCurrentRowToolStripMenuItem.Click
        HideRows()
    End Sub
    ''' <summary>
    ''' Hides every row that gridsel.GetRows returns. Unlike UnHideRows, it touches neither
    ''' hasfilter nor the totals.
    ''' </summary>
    Public Sub HideRows()
        Dim rows As Collection
        Try
            rows = gridsel.GetRows()
            For Each drow As Xceed.Grid.DataRow In rows
                drow.Visible = False
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies selection colors to the main grid's selection and to the related grid's selection.
    ''' </summary>
    Public Sub SetSelectionColor()
        gridsel.SetSelectionColors(True)
        gridselRel.SetSelectionColors(True)

    End Sub

    Private Sub menhidec_Click(sender As Object, e As EventArgs) Handles menhidec.Click
        ' HideColumn ignores a Nothing column, so this is harmless when there is no current
        ' column; ColVisibleChanged runs either way.
        HideColumn(xgData.CurrentColumn)
        ColVisibleChanged()
    End Sub
    ''' <summary>
    ''' The status text names the column and, if menunhideL has a shortcut, tells the user which key
    ''' reshows it. showmsg False suppresses the message. Any exception is swallowed.
    ''' </summary>
    Private Sub HideColumn(col As Xceed.Grid.Column, Optional showmsg As Boolean = True)
        Try
            If col IsNot Nothing Then
                If Not grid_check_number_nohidden_cols(xgData) Then Return
                col.Visible = False
                hidden_cols.Add(col.Index)
                Dim stuse As String = ShortCutName(menunhideL)
                If stuse <> "" Then stuse = " Use " & stuse & " to reshow it. "

                If showmsg Then ToolStripStatusLabel1.Text = "Column " & Chr(34) & col.Title & Chr(34) & " has been hidden." & stuse
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menhidenull_Click(sender As Object, e As EventArgs) Handles menhidenull.Click
        HideRowsWhere(True)
    End Sub

    Private Sub menhidew_Click(sender As Object, e As EventArgs) Handles menhidew.Click
        HideRowsWhere(False)
    End Sub
    ''' <summary>
    ''' Hides each visible column in which every row matches. In null mode a row matches when CStr
    ''' of its value gives Nothing. In value mode the input is split on ";", "&lt;b&gt;" stands for
    ''' an empty string and "null" for Nothing, so "0;&lt;b&gt;" hides a column whose cells are all
    ''' "0" or empty.
    ''' </summary>
    Private Sub HideRowsWhere(HideWhereNull As Boolean)
        On Error GoTo hell
        Dim r As Short, nhid As Short, i As String = "", msg As String = ""
        ' Returns early on an empty grid; with no rows the row loop would never jump, and every
        ' visible column would be hidden.
        If xgData.DataRows.Count = 0 Then Exit Sub
        Dim c As Collection
        If Not HideWhereNull Then
            ' The last entry is read from settings only once, while HideAllColsWhere is Nothing,
            ' and is saved again after each non-empty entry.
            If HideAllColsWhere Is Nothing Then HideAllColsWhere = Get_Setting("Settings", "HideAllColsWhere", "", False, False)
            i = InputBox("Enter a value. Columns will be hidden if they contain only this value." & vbCrLf & "Enter <b> to represent a blank, null for Null" & vbCrLf & "You can enter multiple values delimited with a semi-colon", "Hide all cols where...", HideAllColsWhere)
            ' A cancelled or empty prompt ends the routine without changes.
            If i = "" Then Exit Sub
            HideAllColsWhere = i
            Save_Setting("Settings", "HideAllColsWhere", HideAllColsWhere, False, False, False)
        End If
        ' In null mode i is still empty here, and c is never read.
        c = splitup_line_coll(i, ";", True, False, False, "", False, False, False, False, False, False, False, False)
        If i = "<b>" Then i = ""
        Cursor.Current = Cursors.WaitCursor
        For r = 1 To xgData.Columns.Count
            ' Hidden columns are skipped, so they are neither tested nor counted.
            If Not xgData.Columns(r - 1).Visible Then Continue For
            For Each drow As Xceed.Grid.DataRow In xgData.DataRows
                Dim cval As String = CStr(drow.Cells(r - 1).Value)
                If HideWhereNull Then
                    ' Any non-null cell jumps to gonext and keeps the column.
                    If cval IsNot Nothing Then GoTo gonext
                Else
                    Dim hidec As Boolean = False
                    For Each eachval As String In c
                        If eachval = "<b>" Then eachval = ""
                        If eachval = "null" Then
                            If cval Is Nothing Then hidec = True
                        Else
                            If eachval = cval Then hidec = True
                        End If
                    Next
                    ' The first row that matches no token keeps the column visible.
                    If Not hidec Then GoTo gonext
                End If

            Next drow
            ' This is reached only after the row loop ends without a jump, which means every row
            ' matched.
            ' HideColumn writes its own status text, which the summary further down replaces.
            HideColumn(xgData.Columns(r - 1))
            ' Visibility is checked again because HideColumn can refuse; a refused column is
            ' neither counted nor listed.
            If Not xgData.Columns(r - 1).Visible Then
                nhid += 1
                ' Titles are joined with ", " to build the list for the summary.
                msg = ModString.concat(msg, xgData.Columns(r - 1).Title, ", ")
            End If

gonext:
        Next r
        ' ColVisibleChanged is called once, after all columns have been processed.
        ColVisibleChanged()
nexta:
        Cursor.Current = Cursors.Default
        If msg <> "" Then msg = " (" & msg & ")"
        ' The summary replaces HideColumn's per-column messages: the count formatted by
        ' format_word, then "hidden" and the titles in parentheses.
        ToolStripStatusLabel1.Text = format_word("column", nhid, False) & " hidden" & msg
        Exit Sub
' On error the message is shown, then control returns to nexta to restore the cursor and write the
' summary, skipping ColVisibleChanged.
hell:
        err_msg_simple("menhide", Err.Description, "")
        GoTo nexta
    End Sub

    Private Sub menlaysave_Click(sender As Object, e As EventArgs) Handles menlaysave.Click
        Layout_Load_Save(True)
    End Sub

    Private Sub menlayload_Click(sender As Object, e As EventArgs) Handles menlayload.Click
        Layout_Load_Save(False)
    End Sub
    ''' <summary>
    ''' Has no Handles clause, so it must be attached to a column event. Fixed columns get the
    ''' grid_fixedcols_back color and unfixed ones go back to the default; a sender that is not a
    ''' Column is ignored.
    ''' </summary>
    Public Sub FixedChanged(sender As Object, e As EventArgs)
        Try
            Dim col As Xceed.Grid.Column = CType(sender, Xceed.Grid.Column)
            If col.Fixed Then
                col.BackColor = opt.grid_fixedcols_back.value
            Else
                col.ResetBackColor()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles CheckedChanged rather than Click, so setting Checked in code, from the toolbar or
    ''' from AfterLoad, also shows or hides the splitter and syncs the toolbar button.
    ''' </summary>
    Private Sub menfixedsplit_Click(sender As Object, e As EventArgs) Handles menfixedsplit.CheckedChanged
        Try
            xgData.FixedColumnSplitter.Visible = menfixedsplit.Checked
            butt_setchecked(ts, "colsplit", xgData.FixedColumnSplitter.Visible)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub menexp2_Click(sender As Object, e As EventArgs) Handles menexp2.Click
        ' Makes the same GroupExpandCollapse(True, True) call as the toolbar's "collapseA" button.
        GroupExpandCollapse(True, True)
    End Sub

End Class
