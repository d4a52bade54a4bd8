' Provides the SQL form's editor helpers. They fill the editor's context-choice popup with column
' values, keywords or starter statements, and register table, schema, correlation and column names
' as extra highlighted lexems. They also handle menu clicks for grid columns, partial runs, recent
' queries and the SQL builder dialogs. The value popup works back from the caret over an equals
' sign to a column name, resolves that column's table through the parsed QB.QTabs, then loads the
' fetched values into the controller. Highlighting runs in two phases: names are queued in
' keywords_to_add without duplicates, then added to ec.Language.Lexems and tracked in
' addedkeywords, so the next clear removes exactly those objects.
Imports Xceed.Grid
Imports Xceed.Grid.Funcs
Imports Xceed.Grid.Sorts
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit.Implementation
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports Xceed.Grid.Reporting

Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the value list for a comparison such as "where name = " or "qty &gt;= ", using the
    ''' column name left of the operator. For example, "e.salary =" resolves alias e to its table
    ''' and lists salary values. The list is capped at Intellisense_MaxItems. Every popup builder
    ''' here sets EnquoteName on success, and the shared code comments tie that flag to whether
    ''' inserted text gets enquoted.
    ''' </summary>
    Private Sub ShowContextVals(controller As IContextChoiceController)
        Dim sql_full_text As String, prev_word As String, utilsql_key As String
        Dim prev_char As String, prev_char_position As Short, qtabname As String
        Dim prev_colname As String
        Dim detailcol As Collection, key As String, qtabnamequoted As String
        Dim timer As aqttimer, i As Integer, prev_str As String, first_word As Short
        Dim quit_early As Boolean, prev_col_xref As Integer, coldef As String
        qtabname = "" : utilsql_key = "" : qtabnamequoted = ""

        Try
            'show contextual list and timing -------------------------------
            If Not opt.Intellisense_ShowVals.value And ContextUserList = "" Then Return
            'find out the preceeding word...
            sql_full_text = ec.GetLineText(ec.CurrentLine)
            ' i is one less than the caret column, so the backward scan starts at the character
            ' just left of the caret.
            i = ec.CurrentColumn - 1
            first_word = -1 : quit_early = False
            'first non-blank char
            prev_char_position = findnb(sql_full_text, i, first_word, quit_early)
            ' A zero position means nothing but blanks precede the caret.
            If prev_char_position = 0 Then Return
            If Mid(sql_full_text, prev_char_position, 1) <> "=" Then Return
            'we have an equals sign- ok so far. now find whats before it
            If prev_char_position > 1 Then
                prev_char = Mid(sql_full_text, prev_char_position - 1, 1)
                ' Rescanning from the < or > moves prev_char_position back onto it, so the
                ' column-name search below begins left of the whole two-character operator.
                If prev_char = ">" Or prev_char = "<" Then
                    i = prev_char_position - 1
                    first_word = -1 : quit_early = False
                    prev_char_position = findnb(sql_full_text, i, first_word, quit_early)
                End If
            End If
            i = prev_char_position - 1
            prev_col_xref = 0
            ' An empty result means no word precedes the operator, so there is no column to list
            ' values for.
            prev_colname = prevword(sql_full_text, i, prev_col_xref, True).Trim
            If prev_colname = "" Then Return

            ' An unqualified name is taken as a column of the table already tracked in dbasql_tab.
            If InStr(prev_colname, ".") = 0 Then
                'assume its the prev column name from the same table as the one we are typing the = into
                utilsql_key = prev_colname
                'get correlation name of the table we are typing in, if correlation not used then use tablename
                If dbasql_tab Is Nothing Then
                    'this would be the usual case, the first time we intellisensed context vals. (if we have already, then it should nbot be nothing)
                    parse_sql(ec.Lines.Length, "")
                    ' QTabs is a 1-based Collection; the first parsed table is kept in dbasql_tab
                    ' and reused by later calls without reparsing.
                    If QB.QTabs.Count > 0 Then dbasql_tab = QB.QTabs(1)
                End If
                ' If parsing found no tables, there is nothing to query and no popup is shown.
                If dbasql_tab Is Nothing Then Return
                'we need to find the actual table name.
                qtabnamequoted = dbasql_tab.tabname_quoted
            Else
                ' A qualified name reparses on every call, so correlation names match the current
                ' editor text.
                parse_sql(ec.Lines.Length, "")
                'if the table.column (or correlation.column) entered, then use that
                quit_early = True
                ' Splits at the dot, e.g. "e.salary" gives qtabname "e" and utilsql_key "salary".
                Call split_two(prev_colname, ".", qtabname, utilsql_key, quit_early)
                'this shouldnt happen
                If utilsql_key = "" Then
                    qtabname = ""
                    utilsql_key = prev_colname
                End If
                If qtabname <> "" Then
                    For Each qtab As QTab In QB.QTabs
                        ' A table's correlation name is preferred over its quoted name, and the
                        ' comparison ignores case, so "E.salary" matches a table aliased "e". If
                        ' no table matches, qtabnamequoted stays empty.
                        prev_str = qtab.Correl_formatted
                        If prev_str = "" Then prev_str = qtab.tabname_quoted
                        If StrComp(prev_str, qtabname, CompareMethod.Text) = 0 Then
                            qtabnamequoted = qtab.formatted_name()
                            Exit For
                        End If
                    Next
                Else
                    'no qtabname, just use column name and as the correct qtabname, just use the first table
                    If QB.QTabs.Count > 0 Then
                        qtabnamequoted = QB.QTabs(1).formatted_name()
                    End If
                End If
            End If
            ' The timer is read only for the debug trace after the fetch.
            timer = New aqttimer(1)
            ec.Cursor = Cursors.WaitCursor
            ' The green tag on the status control marks the fetch as running; the second Try block
            ' clears it even after an error.
            statsql.Tag = Color.LightGreen
            ' Passes the column, its resolved table name, the Intellisense_MaxItems cap and the
            ' abort controls; the returned collection of strings becomes the popup items.
            detailcol = get_vals_coll(db, utilsql_key, statsql, comabort, qtabnamequoted, "", opt.Intellisense_MaxItems.value, "", contextvals_coltype, True, abortbutton, contextvals_collen, False, "")
            If dbug Then mod_trace("ShowContextVals_GetVals", timer.GetElapsed(), "", "", "", "", "", "", "")
            controller.Items.Clear()
            Dim formatname As String = "blank"
            ' Blank values are shown as "(blank)" so they stay selectable. Each add has its own
            ' Try, so one failing item does not stop the rest.
            For Each str As String In detailcol
                If str.Trim = "" Then str = "(blank)"
                Try
                    add_context_item(controller, str, formatname)
                Catch
                End Try
            Next
            EnquoteName = True
        Catch ex As Exception
            err_msg_debug("ShowContextVals", ex.Message, "")
        End Try
        ' The cleanup runs whether or not the fetch succeeded: it restores the cursor and clears
        ' the status text and tag.
        Try
            statsql.Tag = Nothing
            ec.Cursor = Cursors.Default
            statsql.Text = ""
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Offers the single item "FROM", under the same enable check as the value list, with enquoting
    ''' turned off.
    ''' </summary>
    Private Sub ShowContextFrom(controller As IContextChoiceController)
        Try
            If Not opt.Intellisense_ShowVals.value And ContextUserList = "" Then Return
            controller.Items.Clear()
            add_context_item(controller, "FROM", "blank")
            EnquoteName = False
        Catch ex As Exception
            err_msg_simple("ShowContextFrom", ex.Message, "")
        End Try
        Try
            statsql.Tag = Nothing
            ec.Cursor = Cursors.Default
            statsql.Text = ""
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Splits the comma-separated list into items, e.g. "asc,desc" gives two entries. Each entry is
    ''' recased by docase to follow the case pattern getcase read from ContextPrevWord.
    ''' </summary>
    Private Sub ShowContextKeywords(controller As IContextChoiceController, keywords As String)
        'controller.Items is a collection of ConfigLexem
        Dim keywd() As String
        Dim waskeyword As Object
        Dim cm As String, key As String
        Try
            keywd = keywords.Split(","c)
            waskeyword = getcase(ContextPrevWord)
            controller.Items.Clear()
            For Each cm In keywd
                Call add_context_item(controller, docase(cm, waskeyword, False), "blank")
            Next
            'important this line, otherwise blanks you insert will be enquoted!
            EnquoteName = False
        Catch ex As Exception
            err_msg_simple("ShowContextOrderGroup", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Offers starter statements; unlike the other builders it does no enable check, so it always
    ''' fills the list.
    ''' </summary>
    Private Sub ShowContextBlankSQL(controller As IContextChoiceController)
        Try
            controller.Items.Clear()
            Dim formatname As String = "blank"
            add_context_item(controller, "Select", formatname)
            add_context_item(controller, "Select * from", formatname)
            add_context_item(controller, "Update", formatname)
            add_context_item(controller, "Delete from", formatname)
            EnquoteName = False
        Catch ex As Exception
            err_msg_simple("ShowContextBlankSQL", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Manual value popup: setting ContextUserList makes ShowContextVals run even when value
    ''' intellisense is off. ContextUserList is reset to empty on every exit path, so the override
    ''' lasts for this one popup only.
    ''' </summary>
    Private Sub menintvals_Click(sender As Object, e As EventArgs) Handles _
        menintvals.Click
        ContextUserList = "val"
        ContextType = ShowContextType.Vals
        Dim sql_full_text As String
        Dim i As Integer
        Dim first_word As Short, prev_char_position As Integer, quit_early As Boolean
        sql_full_text = ec.GetLineText(ec.CurrentLine)
        i = ec.CurrentColumn - 1
        first_word = -1 : quit_early = False
        'first non-blank char
        prev_char_position = findnb(sql_full_text, i, first_word, quit_early)
        If prev_char_position = 0 Then
            ContextUserList = ""
            Return
        End If
        ' Same equals-sign test as ShowContextVals, but here the user is told why nothing opens.
        If Mid(sql_full_text, prev_char_position, 1) <> "=" Then
            statsql.Text = "Note: you need to be positioned at an equals sign to use this"
            ContextUserList = ""
            Return
        End If
        ' doing_manual_context_open is True only while ShowContextChoice runs, marking the popup
        ' as user-requested.
        doing_manual_context_open = True
        ec.ShowContextChoice()
        doing_manual_context_open = False
        ContextUserList = ""
    End Sub

    ''' <summary>
    ''' Only captures the sender; the selected item is inserted unchanged.
    ''' </summary>
    Public Sub ec_ContextChoiceSelectedItemSelected(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController, ByVal e As Syncfusion.Windows.Forms.Edit.ContextChoiceItemSelectedEventArgs) Handles ec.ContextChoiceItemSelected
        'you can intercept what happens with the selected item here if you want
        Dim conf As IContextChoiceController
        conf = sender
    End Sub
    ''' <summary>
    ''' Returns True for the Ctrl+Shift+ShiftKey combination, marking it handled; any other key goes
    ''' to the base form's handling.
    ''' </summary>
    Public Function ProcessCmdKey_unused(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If keyData = (Keys.Control Or Keys.Shift Or Keys.ShiftKey) Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Toggles the row selector pane of the active result grid; does nothing when no grid is
    ''' active.
    ''' </summary>
    Private Sub menrownum_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menrownum.Click
        Try
            If current_xg IsNot Nothing Then
                current_xg.RowSelectorPane.Visible = Not current_xg.RowSelectorPane.Visible
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Drawing and tooltips for the grid tabs are delegated to shared tab-control helpers.
    ''' </summary>
    Private Sub tcgrid_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles tcgrid.DrawItem
        TabControl_DrawButton(tcgrid, e, tcfont)
    End Sub
    Private Sub tp_MouseMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tcgrid.MouseMove
        TabControl_MouseMove(tcgrid, ToolTip1)
    End Sub
    ''' <summary>
    ''' Returns at once, so calls to it have no effect.
    ''' </summary>
    Public Sub set_tab_captions(tc As TabControl)
        'dummy now for SQL tabcontrol.
        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes each lexem this form added earlier and empties both collections, creating them on
    ''' first use. Removal works by object reference, which is why the added lexem objects are kept
    ''' in addedkeywords.
    ''' </summary>
    Private Sub syntax_clear_table_column_keywords()
        Dim keyword As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
        Try
            If addedkeywords Is Nothing Then addedkeywords = New Collection
            If keywords_to_add Is Nothing Then keywords_to_add = New Collection
            For Each keyword In addedkeywords
                ec.Language.Lexems.Remove(keyword)
            Next
            addedkeywords.Clear()
            keywords_to_add.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Depends on syntax_clear_table_column_keywords having created keywords_to_add. ResetCaches
    ''' and Refresh make the editor re-lex its text with the new words. An exception stops the loop
    ''' and skips the refresh.
    ''' </summary>
    Private Sub syntax_add_table_column_keywords()
        Dim i As Integer
        Dim kw As AddKeywords
        Try
            For i = 1 To keywords_to_add.Count
                kw = keywords_to_add(i)
                Call Me.syntax_add_one_keyword(kw.keyword, kw.format)
            Next
            ec.Language.ResetCaches()
            ec.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Names containing a space are skipped. Duplicates are matched exactly and case-sensitively,
    ''' so "Orders" is queued once but "orders" would be queued as well.
    ''' </summary>
    Private Sub syntax_add_keyword(keyword As String, formatname As String)
        If (InStr(keyword, " ") <= 0) Then
            For Each kaddkey As AddKeywords In keywords_to_add
                If kaddkey.keyword = keyword Then Return
            Next
            keywords_to_add.Add(New AddKeywords(keyword, formatname))
        End If
    End Sub
    Private Sub syntax_add_one_keyword(keyword As String, formatname As String)
        Dim l As Integer
        Try
            Dim lexem As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem
            ' Builds the lexem from the keyword with an empty end text and the given format
            ' ("Table" or "Column"). It is recorded in addedkeywords so the next clear can remove
            ' it. A failure skips that word silently.
            lexem = New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem(keyword, "", CType(21, FormatType), False)
            lexem.FormatName = formatname
            l = ec.Language.Lexems.Add(lexem)
            addedkeywords.Add(lexem)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tables, schemas and correlation names are queued before any columns. Because duplicates are
    ''' skipped, a name that is both a table and a column keeps the "Table" format. Pass parseSQL
    ''' False to reuse the tables from an earlier parse.
    ''' </summary>
    Public Sub HighlightTableCols(parseSQL As Boolean)
        Dim qtab As QTab, utilsql_key As String, col As QTabCol, q As Short
        syntax_clear_table_column_keywords()
        If parseSQL Then
            parse_sql(ec.Lines.Length, "")
        End If
        For Each qtab In QB.QTabs
            If Not qtab.IsExpression Then
                syntax_add_keyword(qtab.tname, "Table")
                If qtab.Schema <> "" Then
                    syntax_add_keyword(qtab.Schema, "Table")
                End If
            End If
            If qtab.Correl <> "" Then
                syntax_add_keyword(qtab.Correl, "Table")
            End If
        Next
        For Each qtab In QB.QTabs
            ' Populates qtab.Cols before its columns are read.
            qtab.GetColsForTable(False, False, False)
            For Each col In qtab.Cols
                syntax_add_keyword(col.Colname, "Column")
            Next
        Next
        syntax_add_table_column_keywords()
    End Sub

    ''' <summary>
    ''' Clears the added names and forces the editor to re-lex, so only the base language
    ''' highlighting remains.
    ''' </summary>
    Public Sub UnHighlightTableCols()
        syntax_clear_table_column_keywords()
        ec.Language.ResetCaches()
        ec.Refresh()
    End Sub
    Private Sub menlr_Click(sender As Object, e As EventArgs) Handles menlr.Click
        ' Toggles the flag read elsewhere for Ctrl+Shift handling.
        opt_enable_rlmode_on_Ctrl_Shift = Not opt_enable_rlmode_on_Ctrl_Shift
    End Sub
    ''' <summary>
    ''' Hides the current column only if grid_check_number_nohidden_cols allows it. The column is
    ''' recorded in the grid's aqtsqlgridinfo Tag so menunhidecol can restore it.
    ''' </summary>
    Private Sub menhidecol_Click(sender As Object, e As EventArgs) Handles menhidecol.Click
        Try
            If current_xg.CurrentColumn Is Nothing Then Exit Sub
            If grid_check_number_nohidden_cols(current_xg) = False Then Exit Sub
            Dim gi As aqtsqlgridinfo
            gi = current_xg.Tag
            If gi.hidden_cols Is Nothing Then gi.hidden_cols = New Collection
            gi.hidden_cols.Add(current_xg.CurrentColumn)
            current_xg.CurrentColumn.Visible = False
        Catch ex As Exception
            err_msg_debug("menhidecol", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Makes every recorded hidden column visible again and empties the record; does nothing if no
    ''' column was ever hidden.
    ''' </summary>
    Private Sub menunhidecol_Click(sender As Object, e As EventArgs) Handles menunhidecol.Click
        Try
            Dim gi As aqtsqlgridinfo
            Dim hidden_cols As Collection
            Dim col As Xceed.Grid.Column
            gi = current_xg.Tag
            hidden_cols = gi.hidden_cols
            If hidden_cols Is Nothing Then Exit Sub
            For Each col In hidden_cols
                col.Visible = True
            Next
            hidden_cols.Clear()
        Catch ex As Exception
            err_msg_debug("menunhidecol", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' The check runs before each hide, so hiding stops partway through the selection once it
    ''' fails. Columns hidden before that stay hidden and recorded. Errors are ignored.
    ''' </summary>
    Private Sub menhidecolsm_Click(sender As Object, e As EventArgs) Handles menhidecolsm.Click
        Try
            Dim col As Xceed.Grid.Column
            Dim selcols As Collection
            Dim gi As aqtsqlgridinfo
            gi = current_xg.Tag
            selcols = current_grdSel.GetCols
            If gi.hidden_cols Is Nothing Then gi.hidden_cols = New Collection
            For Each col In selcols
                If grid_check_number_nohidden_cols(current_xg) = False Then Exit For
                col.Visible = False
                gi.hidden_cols.Add(col)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Escape aborts only while a query runs; any other key is left unhandled for normal
    ''' processing.
    ''' </summary>
    Private Sub dbasql_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape And runningquery = True Then
            AbortQuery(db, comabort.Tag)
        Else
            e.Handled = False
        End If
    End Sub
    Public Sub ResetChanges()
    End Sub
    Public Sub save_msg(fname As String)
        statsql.Text = "Note: query saved to " & fname
    End Sub
    Private Sub menruncur_Click(sender As Object, e As EventArgs) Handles menruncur.Click
        Try
            Dim sql As String, s As String, c As Short, code As String
            Dim tmps As String
            s = ""
            Dim str As String
            For Each str In Me.ec.Lines
                c = c + 1
                If c < Me.ec.CurrentLine Then
                    s = concat(s, str, vbCrLf)
                ElseIf c = Me.ec.CurrentLine Then
                    tmps = Strings.Left(str, Me.ec.CurrentColumn - 1)
                    s = concat(s, tmps, vbCrLf)
                Else
                    Exit For
                End If
            Next
            code = "S"
            Call do_sql(s, code, Me.queryname, Me.querytime, True, True, "", Nothing, Nothing, False, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Item names starting with "q" carry a 1-based index, e.g. "q3" opens recent query 3. Val
    ''' gives 0 for a non-numeric suffix, which ShowRecentQuery rejects.
    ''' </summary>
    Private Sub menfilt_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles menfilt.DropDownItemClicked
        Dim item As ToolStripMenuItem, i As Short
        If Not TypeOf (e.ClickedItem) Is ToolStripMenuItem Then Exit Sub
        item = e.ClickedItem
        If item.Text = "Close" Then Me.Close()
        If item.Name.StartsWith("q") Then
            i = Val(Mid(item.Name, 2))
            Call ShowRecentQuery(i)
        End If
    End Sub
    ''' <summary>
    ''' Rejects indexes outside the 1-based savequerys range, and stops when check_file_save returns
    ''' True. The status text is shown as "Retrieving" and then restored.
    ''' </summary>
    Private Sub ShowRecentQuery(index As Integer)
        Dim s As String, sav_statustext As String
        If index < 1 Or index > savequerys.Count Then Exit Sub
        If Me.check_file_save Then Exit Sub
        s = savequerys(index)
        sav_statustext = Me.statsql.Text
        Me.statsql.Text = "Retrieving query...."
        Call query_read(s, False, retrieved_text, retrieve_status, True, Nothing)
        Me.statsql.Text = sav_statustext
        If retrieve_status = True Then
            ' For text that runs from a file, the name is cleared before the query is opened.
            If IsRunFromFile(retrieved_text) Then s = ""
            Call Me.open_query(s, retrieved_text, True)
            If opt.sql_parse_on_open_query(db) Then
                Call Me.build_table_list(True, False, False, False, False)
            End If
            If Me.lsttab.Items.Count > 0 Then
                Me.lsttab.SelectedIndex = 0
                Me.ec.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mode 0 returns the columns unsorted, 1 calls ColsSorted(True, True), and any other value
    ''' calls ColsSorted(True, False). A Nothing table gives Nothing.
    ''' </summary>
    Private Function GetColumnList(tab As QTab, cols_sorted As Short) As Collection

        If tab Is Nothing Then Return Nothing
        Select Case cols_sorted
            Case 0
                Return tab.Cols
            Case 1
                Return tab.ColsSorted(True, True)
            Case Else
                Return tab.ColsSorted(True, False)
        End Select
    End Function
    Private Sub mengby_Click(sender As Object, e As EventArgs) Handles mengby.Click
        Try
            If current_xg Is Nothing Then Exit Sub
            Call grid_set_groupby_Visible(current_xg, False, True)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menrunbrak_Click(sender As Object, e As EventArgs) Handles menrunbrak.Click
        Try
            ' Selects the bracketed text around the caret and runs it only if a non-empty
            ' selection resulted.
            HighlightWithinBrackets(ec, statsql)
            If ec.SelectedText <> "" Then RunSQL()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reformats the SQL by interpreting it into a query builder and regenerating it with selast
    ''' turned off. Only the selection is replaced if there is one, otherwise the whole text. An
    ''' error leaves the text untouched, because assignment is the last step.
    ''' </summary>
    Private Sub menexpand_Click(sender As Object, e As EventArgs) Handles menexpand.Click
        Try
            Dim t As String
            Dim expandqb As New aqtQB, only_selected As Boolean = False
            If ec.SelectedText <> "" Then
                t = ec.SelectedText
                only_selected = True
            Else
                t = ec.Text
            End If
            expandqb.InterpretSQL(db, t, False)
            expandqb.Qopt.LoadOptions(db)
            expandqb.Qopt.selast = False
            t = expandqb.GenSQL(db, "")
            If only_selected Then
                ec.SelectedText = t
            Else
                ec.Text = t
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ts_Paint(sender As Object, e As PaintEventArgs) Handles ts.Paint
        DrawComboBorder(ts, e)
    End Sub
    ''' <summary>
    ''' Starts from opt.maxrows. A positive numeric toolbar value overrides it, and "No limit" gives
    ''' 0. Unlicensed use caps the result at 50: "No limit" becomes 50, "200" becomes 50 and "20"
    ''' stays 20. The normalized value is written back to the toolbar. Without an "mrows" item, the
    ''' option value is returned as is.
    ''' </summary>
    Private Function GetMaxRows(db As AQTDatabase) As Integer
        Dim mrows As Integer
        mrows = opt.maxrows(db)
        Try
            If ts.Items("mrows") IsNot Nothing Then
                Select Case ts.Items("mrows").Text
                    Case "No limit"
                        mrows = 0
                    Case Else
                        If IsNumeric(ts.Items("mrows").Text) Then
                            If CInt(ts.Items("mrows").Text) > 0 Then
                                mrows = CInt(ts.Items("mrows").Text)
                            End If
                        End If
                End Select
                If Not IsLicensed() Then
                    If mrows = 0 Or mrows > 50 Then mrows = 50
                End If
                If mrows = 0 Then
                    ts.Items("mrows").Text = "No limit"
                Else
                    ts.Items("mrows").Text = mrows
                End If
            End If
        Catch ex As Exception

        End Try
        Return mrows
    End Function
    Private Sub menbatch_Click(sender As Object, e As EventArgs) Handles menbatch.Click
        Call ShowBatchAdd(db, Nothing, ec.Text, queryname)
    End Sub
    ''' <summary>
    ''' Reparses so the dialog sees the current query. The dialog's result text is inserted at the
    ''' caret only when it reports pass_rc = 1.
    ''' </summary>
    Private Sub mensubs_Click(sender As Object, e As EventArgs) Handles mensubs.Click
        If Not check_database() Then Exit Sub
        Try
            parse_sql(ec.Lines.Length, "")
            If QB Is Nothing Then
                MsgBox("Cannot find a query in your SQL", vbInformation)
                Exit Sub
            End If
            dbawheresub.pass_sql = ""
            dbawheresub.pass_rc = 0
            dbawheresub.qb = QB
            dbawheresub.db = db
            dbawheresub.IsWhereClause = False
            dbawheresub.ShowDialog()
            If dbawheresub.pass_rc = 1 Then
                Me.ec.InsertText(Me.ec.CurrentLine, ec.CurrentColumn, dbawheresub.pass_sql)
            End If
        Catch ex As Exception
            err_msg_simple("mensubs", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as mensubs_Click, using the CASE statement dialog.
    ''' </summary>
    Private Sub mencasestmt_Click(sender As Object, e As EventArgs) Handles mencasestmt.Click
        If Not check_database() Then Exit Sub
        Try
            parse_sql(ec.Lines.Length, "")
            If QB Is Nothing Then
                MsgBox("Cannot find a query in your SQL", vbInformation)
                Exit Sub
            End If
            dbasqlcase.pass_sql = ""
            dbasqlcase.pass_rc = 0
            dbasqlcase.qb = QB
            dbasqlcase.db = db
            dbasqlcase.ShowDialog()
            If dbasqlcase.pass_rc = 1 Then
                Me.ec.InsertText(Me.ec.CurrentLine, ec.CurrentColumn, dbasqlcase.pass_sql)
            End If
        Catch ex As Exception
            err_msg_simple("mensubs", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Both menu items route to menrcols_Click with their index.
    ''' </summary>
    Private Sub _menrcols_0_Click(sender As Object, e As EventArgs) Handles _menrcols_0.Click
        Call menrcols_Click(0)
    End Sub
    Private Sub _menrcols_1_Click(sender As Object, e As EventArgs) Handles _menrcols_1.Click
        Call menrcols_Click(1)
    End Sub
End Class
