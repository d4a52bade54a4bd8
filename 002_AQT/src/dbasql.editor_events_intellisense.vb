' Sizes the SQL form's list panels, routes toolbar, menu and context-menu clicks to shared
' handlers, keeps focus and modified state in step with the Syncfusion editor `ec`, and opens
' dropped files in new SQL forms. It also fills the editor's context-choice popup with keywords,
' column names, correlation names or a column's function list. The source is the table collection
' `QB.QTabs`, and the word before the cursor decides which list is shown. These handlers share
' form-level state: `object_with_focus`, `is_modified` and `sess_sql_changed` for the editor, and
' `EnquoteName`, `ColumnName` and `DisplayFunction` for the popup, where `EnquoteName` ends up
' True for column lists and False for keywords, correlation names and functions.
Option Strict Off
Option Explicit On
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports Syncfusion.Windows.Forms.Edit.Structure
Imports Syncfusion.Windows.Forms.Edit.Implementation
Imports Syncfusion.Windows.Forms.Tools
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form
#Region "dbasql.frm"

	''' <summary>
	''' Lays out four panels side by side inside Picture1. Heights and tops are set only when
	''' `listboxpos` is 0 and at least 20 px are free. For example, Picture1.Height 400 and
	''' Picture2.Height 100 leave i = 295. Widths are recalculated on every call.
	''' </summary>
	Private Sub resize_picture1()
		Dim i As Integer

		' Any failing property assignment falls through to `Resume Next`, so the rest of the
		' layout still runs.
		On Error GoTo err_

        ' Nothing is laid out while the form is still loading.
        If loading_form Then Exit Sub

		i = Picture1.Height - Picture2.Height - 5
		If i >= 20 Then
			If listboxpos = 0 Then
				pansql.Height = i
				pancol.Height = i
				panops.Height = i
                panvals.Height = i

				lsttab.Top = 0

				Dim ltabsh, lboxto As Integer
				' The list height leaves room for `lsttab` above and the `pictvals` strip below,
				' plus 16 px of margin. With i = 295, pictvals 30 and lsttab 21, this gives 228.
				ltabsh = i - pictvals.Height - lsttab.Height - 16
				' All four lists start 3 px below the table selector, so their tops line up.
				lboxto = lsttab.Top + lsttab.Height + 3
				lstsql.Top = lboxto
				lstcol.Top = lboxto
				lstop.Top = lboxto
				lstval.Top = lboxto
				lstsql.Height = ltabsh
				lstcol.Height = ltabsh
				lstop.Height = ltabsh
				lstval.Height = ltabsh
				' The column and value button strips sit 5 px under the bottom of the lists.
				pictcols.Top = lboxto + ltabsh + 5
				pictvals.Top = lboxto + ltabsh + 5

				pictcols.Left = 5
			End If
		End If

		Dim lsqlwd, lcolwd, lopwd, lvalwd, lsqlto, lopto As Integer
		lsqlwd = 150
		lopwd = 120
		' The SQL list is fixed at 150 px and the operator list at 120 px, with 25 px of gaps. The
		' rest is split equally between the column and value panels. Picture1.Width 800 gives
		' (800-150-120-25)/2 = 252.5, which the Integer assignment rounds to 252.
		lcolwd = (Picture1.Width - lsqlwd - lopwd - 25) / 2
		lvalwd = lcolwd
		' Both widths are clamped to at least 10 px, so a very narrow form never gets zero or
		' negative widths.
		If lcolwd < 10 Then lcolwd = 10
		If lvalwd < 10 Then lvalwd = 10

		pansql.Width = lsqlwd
		lstsql.Width = (pansql.Width - 8)
		lsqlto = 5

		' Panels are chained left to right, each starting 5 px after the previous one ends.
		pancol.Left = lsqlto + pansql.Width + 5
		pancol.Width = lcolwd
		lstcol.Width = lcolwd - 10
		lsttab.Width = lcolwd - 10

		panops.Left = pancol.Left + pancol.Width + 5
		' The operator panel keeps its current width, and its list is sized from that width.
		' `lopto` equals `panops.Left`.
		lstop.Width = (panops.Width - 10)
		lopto = pancol.Left + pancol.Width + 5

        panvals.Left = lopto + panops.Width + 5
        panvals.Width = lcolwd
        lstval.Width = (panvals.Width - 10)

		Exit Sub
err_:
		' Continues with the statement after the one that raised the error.
		Resume Next
	End Sub

	'UPGRADE_WARNING: Event ss.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub ss_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ss.SelectedIndexChanged
		Static lst_tab As Short = ss.SelectedIndex
		' Tab index 1 shows the table selector. If the table list was rebuilt (`changed_tablist`),
		' the first table is selected and focus returns to the editor. The flag is cleared even
		' when the list is empty.
		If ss.SelectedIndex = 1 Then
			If changed_tablist Then
				If lsttab.Items.Count > 0 Then
					lsttab.SelectedIndex = 0
                    ec.Focus()
                End If
				changed_tablist = False
			End If
		End If
        ' On every tab change, parameters are checked and the chosen tab is recorded in
        ' `optsql_tab`, with `optsql_changed` set.
        CheckRedoParms()
		optsql_changed = True
		optsql_tab = ss.SelectedIndex
		lst_tab = ss.SelectedIndex
	End Sub

    Private Sub statsql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statsql.Click
        ' When a data grid is current and data is shown, a status text starting with "(dbname) "
        ' opens that grid's full SQL instead of the status message.
        If current_xg IsNot Nothing And showdata Then
            With CType(current_xg.Tag, aqtsqlgridinfo)
                If statsql.Text.StartsWith("(" + .grid_dbname + ") ") Then
                    msg_box(.grid_sql, Me, "SQL Text", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
                    Exit Sub
                End If
            End With
        End If
        ' Otherwise only messages longer than 30 characters open a detail box. Chr(1) separators
        ' in the text become line breaks.
        If Len(statsql.Text) > 30 Then
            Dim message As String = statsql.Text
            message = Replace(message, Chr(1), vbCrLf, , , CompareMethod.Binary)
            msg_box(message, Me, "Message detail", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If

    End Sub

	Private Sub unused_sv_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub

	Private Sub sv_KeyDown(ByRef KeyCode As Short, ByRef Shift As Integer)
	End Sub

	Private Sub sv_MouseDown(ByRef Buttons As Short, ByRef Shift As Short, ByRef x As Integer, ByRef y As Integer)
		If Buttons = 2 Then
		End If
	End Sub

	Private Sub timlink_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timlink.Tick
		' The timer keeps polling while `batchfilein` is set. Once `get_linked_sql` returns True,
		' it enables `comret` and stops itself.
		If batchfilein <> "" Then
			If get_linked_sql() Then
                comret.Enabled = True
                timlink.Enabled = False
            End If
        End If

    End Sub

    Private Sub txttabid_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttabid.DoubleClick
        ' The text is passed to the detail dialog through the shared `txtdetail` variable and
        ' copied back after the modal dialog closes.
        txtdetail = txttabid.Text
        dbatxtdetail.ShowDialog()
        txttabid.Text = txtdetail
    End Sub

    Private Sub txttabid_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Label2.Text = "Enter table-id, or hit F2 to do this automatically."
    End Sub

    ''' <summary>
    ''' All three list-box menu items forward to `menlistbox_Click` with their index.
    ''' </summary>
    Private Sub _menlistbox_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menlistbox_0.Click
        menlistbox_Click(0)
    End Sub
    Private Sub _menlistbox_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menlistbox_1.Click
        menlistbox_Click(1)
    End Sub
    Private Sub _menlistbox_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menlistbox_2.Click
        menlistbox_Click(2)
    End Sub

    Private Sub Picture2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture2.Resize
        'DO ALL POSSIBLE STUFF IN OTHER RESIZE PROC
    End Sub

    Private Sub cm_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' Context-menu items use their Tag as the action key for `item_clicked`.
        item_clicked(e.ClickedItem.Tag, "")
    End Sub

    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        ' Separators carry no action. Main toolbar buttons pass their Name as the key and their
        ' Tag as the second argument.
        If TypeOf (e.ClickedItem) Is ToolStripSeparator Then Exit Sub
        item_clicked(e.ClickedItem.Name, e.ClickedItem.Tag)
    End Sub

    Private Sub tsed_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsed.ItemClicked
        ' Edit toolbar buttons pass only their Name, with an empty second argument.
        If TypeOf (e.ClickedItem) Is ToolStripSeparator Then Exit Sub
        item_clicked(e.ClickedItem.Name, "")
    End Sub

    Private Sub mentoolcuste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mentoolcuste.Click, _mentbcust_1.Click
        ' Customises the edit toolbar (settings ending in `_edit`, mode 0). The toolbars are
        ' rebuilt only when the dialog returns True.
        If show_toolbar_customise(toollist_edit, showcaption_edit, default_toollist_edit, toolbar_id_edit, 0) Then
            show_toolbar()
        End If
    End Sub

    Private Sub mentoolcustm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mentoolcustm.Click, _mentbcust_0.Click
        ' Customises the main toolbar with its own settings and mode 1. It rebuilds only on True,
        ' like the edit version.
        If show_toolbar_customise(toollist, showcaption, default_toollist, toolbar_id, 1) Then
            show_toolbar()
        End If
    End Sub

    Private Sub ss_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ss.Resize
        resize_ss()
    End Sub

    Private Sub Picture1_Resize1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picture1.Resize
        resize_picture1()
    End Sub

    Private Sub cm_FillMenu(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Rebuilds the editor's context menu from `menedit` each time it fills. Separators are
        ' copied, items with blank text are dropped, and the `mencaset` submenu is flattened into
        ' its child items. Every entry is handled by ContextMenuClick.
        Dim cm As ContextMenuManager = CType(sender, ContextMenuManager)
        cm.ClearMenu()
        For i As Integer = 0 To menedit.DropDownItems.Count - 1
            If TypeOf menedit.DropDownItems(i) Is ToolStripSeparator Then
                cm.AddSeparator()
            ElseIf Not menedit.DropDownItems(i).Text = "" Then
                If menedit.DropDownItems(i).Name = "mencaset" Then
                    For j As Integer = 0 To CType(menedit.DropDownItems(i), ToolStripMenuItem).DropDownItems.Count - 1
                        cm.AddMenuItem(CType(menedit.DropDownItems(i), ToolStripMenuItem).DropDownItems(j).Text, AddressOf ContextMenuClick)
                    Next
                Else
                    cm.AddMenuItem(menedit.DropDownItems(i).Text, AddressOf ContextMenuClick)
                End If
            End If
        Next
    End Sub

    Private Sub ContextMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo err_

        ' Matches the clicked item back to a menu item by its text, and the first match wins. Only
        ' top-level `menedit` items are searched, and the match's Tag goes to `item_clicked`.
        Dim menu_txt As String = CType(sender, ToolStripMenuItem).Text
        For i As Short = 0 To menedit.DropDownItems.Count - 1
            If Not TypeOf menedit.DropDownItems(i) Is System.Windows.Forms.ToolStripSeparator Then
                If menu_txt = menedit.DropDownItems(i).Text Then
                    item_clicked(menedit.DropDownItems(i).Tag, "")
                    Exit Sub
                End If
            End If
        Next i
        Exit Sub
err_:
        err_msg_simple("ContextMenuClick", Err.Description, "")
    End Sub

    Private Sub menSplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSplit.Click
        ' One flag drives the editor's horizontal splitters and the menu check mark, so the two
        ' stay in step.
        Splitter = Not (Splitter)
        ec.ShowHorizontalSplitters = Splitter
        menSplit.Checked = Splitter
    End Sub

    Private Sub tsCol_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsCol.ItemClicked
        On Error GoTo err_
        ' Each column-toolbar button runs the handler of the matching menu item, passing that menu
        ' item as the sender.
        Select Case e.ClickedItem.Name
            Case "refresh"
                ' After a refresh rebuilds the table list, the first table is selected and focus
                ' goes back to the editor.
                build_table_list(True, False, False, True, True)
                If lsttab.Items.Count > 0 Then
                    lsttab.SelectedIndex = 0
                    ec.Focus()
                End If
            Case "sum"
                menrows_Click(menrows, New System.EventArgs())
            Case "distinct"
                mendistinct_Click(mendistinct, New System.EventArgs())
            Case "analcol"
                menanal_Click(menanal, New System.EventArgs())
            Case "dupcol"
                mendup_Click(mendup, New System.EventArgs())
            Case "table"
                ' The extra parentheses pass the evaluated text by value rather than a reference
                ' to the property.
                display_tab((lsttab.Text))
            Case "sort"
                mencolsort_Click(mencolsort, New System.EventArgs())
        End Select
        Exit Sub
err_:
        err_msg_simple("tsCol_ItemClicked", Err.Description, "")
    End Sub

    Private Sub ec_CursorPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.CursorPositionChanged
        ' Updates status column 4 from the cursor position, using the hex-display option.
        ModEdit.CursorPositionChanged(ec, statcol4, show_hex_value)
    End Sub

    Private Sub CursorPositionChanged_unused()
    End Sub

    Private Sub ec_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ec.DragDrop

        Dim s As String
        Dim fil As String
        Dim sqlform As dbasql
        Try
            Dim filelist() As String = Nothing
            ' Only file drops are handled; other data yields Nothing and the method returns.
            filelist = e.Data.GetData(DataFormats.FileDrop)
            If filelist Is Nothing Then Exit Sub
            ' Each dropped file opens in its own SQL form with its text, path and file timestamp.
            ' This editor is not loaded with the file.
            For Each fil In filelist
                s = ec.Text
                ec.Close()
                s = get_file_text(fil, errmsg)
                ' A read error is shown, but the form is still opened with whatever text came
                ' back.
                If errmsg <> "" Then MsgBox(errmsg)
                sqlform = dbamdi.getsqlform(True, True)
                sqlform.setvars(s, db, "", "", "", fil, FileDateTimeS(fil), False, True, True, 0, False, True)
                sqlform.Show()
                sqlform.Activate()
            Next fil
            ' Afterwards this editor is reset to `text_prior_to_drop` and marked unmodified. SQL
            ' highlighting is re-applied. Exceptions during the drop are swallowed.
            ec.Text = text_prior_to_drop
            is_modified = False
            ec.ApplyConfiguration(KnownLanguages.SQL)
        Catch oerr As Exception

        End Try
    End Sub

    Private Sub ec_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ec.DragEnter
        Try
        Catch oerr As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub ec_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.DragLeave
        ' Clears the status text when a drag leaves the editor.
        statsql.Text = ""
    End Sub

    Private Sub ec_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ec.DragOver
        Try
        Catch oerr As Exception
        End Try
    End Sub

    Private Sub ec_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.Enter
        Try
            ' `object_with_focus` is set on Enter, GotFocus, MouseDown and SelectionChanged, so
            ' every route into the editor records it.
            object_with_focus = ec
        Catch oerr As Exception
        End Try
    End Sub

    Private Sub ec_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.GotFocus
        Try
            object_with_focus = ec
        Catch oerr As Exception
        End Try
    End Sub

    Private Sub ec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ec.KeyDown
        Try
            ' When Ctrl+S is pressed, the editor's own Ctrl+S binding is removed, so the editor
            ' itself no longer handles that key.
            If My.Computer.Keyboard.CtrlKeyDown Then 'control-key is down
                If e.KeyCode = Keys.S Then
                    ec.KeyBinder.RemoveBinding(Keys.S Or Keys.Control)
                End If
            End If

            ' Delete and Backspace refresh the caption's modified state.
            If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then set_caption(False)
        Catch oerr As Exception
        End Try
    End Sub

    Private Sub ec_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.Leave
        Try
        Catch oerr As Exception
            err_msg_simple("ec_Leave", oerr.Message, "")
        End Try
    End Sub

    Private Sub ec_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ec.MouseDown
        object_with_focus = ec
    End Sub

    Private Sub ec_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.SelectionChanged
        Try
            object_with_focus = ec
            ModEdit.CursorPositionChanged(ec, statcol4, show_hex_value)
        Catch oerr As Exception
            err_msg_simple("dbasql_new > ec_SelectionChanged: ", oerr.Message, "")
        End Try
    End Sub

    Private Sub ec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ec.TextChanged
        Try
            ' Ignored until the toolbar is populated. The caption is refreshed only when the
            ' editor's modified state differs from `is_modified`, but `sess_sql_changed` is set on
            ' every change.
            If ts.Items.Count < 1 Then Exit Sub
            If ec.IsModified <> is_modified Then
                set_caption(False)
            End If
            sess_sql_changed = True
        Catch oerr As Exception
            err_msg_simple("dbasql_new > ec_TextChanged: ", oerr.Message, "")
        End Try
    End Sub
#End Region

#Region "Intellisense"
    Private Sub ShowContextKeyword(ByVal controller As Interfaces.IContextChoiceController)
        Try
            ' The keyword list is read from the keyword file on first use and cached in
            ' `keywordlistIntell` for later popups.
            If keywordlistIntell Is Nothing Then
                keywordlistIntell = New Collection()
                keywordlistIntell = read_file_lines(sql_keywords_Intell_file, "", 0)
            End If
            controller.Items.Clear()
            Dim _imagename As String = ""
            ' Each keyword gets the "blank" image. `EnquoteName` is False, so keywords are offered
            ' without quoting.
            For Each c As String In keywordlistIntell
                _imagename = "blank"
                AddContextImage(_imagename)
                controller.Items.Add(c, ec.ContextChoiceController.Images(_imagename))
            Next
            EnquoteName = False
        Catch oerr As Exception
            err_msg_debug("ShowContextKeyword", oerr.Message, "")
        End Try
    End Sub

    Private Sub ShowContextColumn(ByVal controller As Interfaces.IContextChoiceController)
        On Error GoTo err_

        ' No tables means no popup items. The list is also skipped when column display is off and
        ' `ContextUserList` is empty.
        If QB Is Nothing Then Exit Sub
        If QB.QTabs Is Nothing Then Exit Sub
        If QB.QTabs.Count < 1 Then Exit Sub

        If opt.Intellisense_ShowColumns.value = False And ContextUserList = "" Then Exit Sub

        controller.Items.Clear()
        Dim _imagename As String = "blank"
        AddContextImage(_imagename)
        ' With one table, up to `Intellisense_MaxItems` of its columns are listed and marked for
        ' quoting.
        If QB.QTabs.Count = 1 Then
            Dim t As QTab = CType(QB.QTabs.Item(1), QTab)
            Dim c As QTabCol
            Dim _listcols As Collection = GetColumnList(t, cols_sorted)

            Dim i As Integer = 0
            For Each c In _listcols
                ' The counter stops the list at the configured maximum. A maximum of 0 adds
                ' nothing.
                If Not i < opt.Intellisense_MaxItems.value Then Exit For
                controller.Items.Add(c.Colname, ec.ContextChoiceController.Images(_imagename))
                i += 1
            Next

            EnquoteName = True
        End If
        ' With several tables, a table with a correlation name adds only that name. One without
        ' adds up to the maximum number of its columns. `EnquoteName` reflects the last table
        ' processed. For example, table a (alias "x") plus unaliased b with 300 columns and max
        ' 100 gives "x" plus b's first 100 columns, and `EnquoteName` True.
        If QB.QTabs.Count > 1 Then
            Dim t As QTab
            Dim c As QTabCol
            For Each t In QB.QTabs
                If t.Correl <> "" Then
                    controller.Items.Add(t.Correl, ec.ContextChoiceController.Images(_imagename))
                    EnquoteName = False
                Else
                    Dim _listcols As Collection = GetColumnList(t, cols_sorted)

                    Dim i As Integer = 0
                    For Each c In _listcols
                        If Not i < opt.Intellisense_MaxItems.value Then Exit For
                        controller.Items.Add(c.Colname, ec.ContextChoiceController.Images(_imagename))
                        i += 1
                    Next

                    EnquoteName = True
                End If
            Next
        End If
        Exit Sub
err_:
        err_msg_debug("ShowContextColumn", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Runs after a "." to choose between a table's column list and a column's function list.
    ''' </summary>
    Private Sub ShowAliascolumnFunctionlist(ByVal controller As Interfaces.IContextChoiceController)
        On Error GoTo err_

        If opt.Intellisense_ShowColumns.Value(db) = False And ContextUserList = "" Then Exit Sub

        Dim ok_to_exclude_from_functionlist As Boolean = False
        '---- clea up string to get everything relevant to the left of the '.' character-----
        Dim left_string As String = ec.GetLineText(ec.CurrentLine)
        ' Takes the word before the cursor on the current line and strips its trailing ".".
        Dim left_start As Integer = ec.CurrentColumn - 1
        Dim leftword = prevword(left_string, left_start, 0, True).Trim
        leftword = remove_last_char(leftword, ".")
        Dim aliasorcorrel As String
        Dim colpart As String
        If QB.QTabs.Count > 0 Then
            ' With a single table that has no correlation name, the whole word is treated as a
            ' column.
            If QB.QTabs.Count = 1 And CType(QB.QTabs(1), QTab).Correl = "" Then
                aliasorcorrel = ""
                colpart = leftword
            Else
                ' Otherwise the word is split at its last ".". For example, "e.salary" gives alias
                ' "e" and column "salary", while plain "e" gives alias "e" and an empty column
                ' part.
                Dim found_stop As Integer = findstring_rev(leftword, Len(leftword), ".")
                If found_stop = 0 Then
                    aliasorcorrel = leftword
                    colpart = ""
                Else
                    aliasorcorrel = strLeft(leftword, found_stop - 1)
                    colpart = Mid(leftword, found_stop + 1)
                End If
            End If
        Else
            Dim found_stop As Integer = findstring_rev(leftword, Len(leftword), ".")
            If found_stop = 0 Then
                aliasorcorrel = leftword
                colpart = ""
            Else
                aliasorcorrel = strLeft(leftword, found_stop - 1)
                colpart = Mid(leftword, found_stop + 1)
            End If
        End If
        ' The column part goes through `remove_delim` for the current db before it is compared
        ' with column names.
        colpart = remove_delim(db, colpart, ok_to_exclude_from_functionlist)

        Dim MAIN_match, ALIAS_match As Boolean
        Dim image_name As String
        If QB Is Nothing Then Exit Sub
        If QB.QTabs Is Nothing Then Exit Sub
        If QB.QTabs.Count > 0 Then
            If QB.QTabs.Count > 1 Or CType(QB.QTabs(1), QTab).Correl <> "" Then
                For Each t As QTab In QB.QTabs
                    ' A table qualifies when its correlation name equals the alias part, or its
                    ' table name equals the whole word.
                    MAIN_match = (StrComp(t.Correl, aliasorcorrel, CompareMethod.Text) = 0)
                    ALIAS_match = (StrComp(t.tname, leftword, CompareMethod.Text) = 0)
                    If MAIN_match Or ALIAS_match Then
                        Dim LeftAlias As String = t.Correl_formatted
                        ' "e." or a matching table name lists all of that table's columns. It then
                        ' exits, so later tables are not checked.
                        If colpart = "" Or ALIAS_match Then
                            For Each c As QTabCol In GetColumnList(t, cols_sorted)
                                image_name = "blank"
                                AddContextImage(image_name)
                                controller.Items.Add(c.Colname, ec.ContextChoiceController.Images(image_name))
                            Next
                            EnquoteName = True
                            Exit Sub
                        End If
                        ' "e.salary." finds salary in e's columns and shows functions for its
                        ' column type. The loop goes on, so a later matching column can call
                        ' `ShowFunctionList` again.
                        For Each c As QTabCol In t.Cols
                            If StrComp(colpart, c.Colname, CompareMethod.Text) = 0 Then
                                ShowFunctionList(controller, c.coltype, t.db)
                                ' `ColumnName` keeps the full left word. `DisplayFunction` is set,
                                ' and `EnquoteName` is False, as for keywords.
                                ColumnName = leftword
                                DisplayFunction = True
                                EnquoteName = False
                            End If
                        Next
                    Else
                        Dim leftword_no_alias As String = ""
                        ' When the alias matches no correlation name, the alias part (stripped of
                        ' delimiters) is compared with this table's column names. A match shows
                        ' that column's function list.
                        If aliasorcorrel <> "" Then
                            leftword_no_alias = remove_delim(db, aliasorcorrel, ok_to_exclude_from_functionlist)
                            For Each c As QTabCol In t.Cols
                                If StrComp(c.Colname, leftword_no_alias, CompareMethod.Text) = 0 Then
                                    ShowFunctionList(controller, c.coltype, t.db)
                                    ColumnName = leftword
                                    DisplayFunction = True
                                    EnquoteName = False
                                End If
                            Next
                        End If
                    End If
                Next
            ElseIf QB.QTabs.Count = 1 Then
                ' With a single table without a correlation name, the whole word is compared with
                ' its columns. A match shows that column's function list.
                Dim t As QTab = CType(QB.QTabs(1), QTab)
                For Each c As QTabCol In t.Cols
                    If StrComp(c.Colname, colpart, CompareMethod.Text) = 0 Then
                        ShowFunctionList(controller, c.coltype, t.db)
                        ColumnName = leftword
                        DisplayFunction = True
                        EnquoteName = False
                    End If
                Next
            End If


        End If

        Exit Sub
err_:
        err_msg_simple("ShowAliascolumnFunctionlist", Err.Description, "")
    End Sub


#End Region

End Class
