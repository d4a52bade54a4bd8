' Drives a find-text window that searches table and view rows for up to four strings and can write
' replace statements to a script file. setvars must run first: it copies the objects listed in a
' dbatab grid into xgtables, fills the search-type lists and loads options from the shared
' datafindopt. SearchTables walks the rows returned by GridGetSelected, calls SearchTable for each
' and records each row's state in cells and tags, while GenSearchSQL builds the where clause from
' column-type templates. Result grids sit on tabs of tc, and SetGrid keeps current_xg and
' current_grdSel in step with the selected tab for the context-menu commands.
Imports Xceed.Grid

Partial Friend Class dbafind
    ''' <summary>
    ''' The dbatab form whose object grid seeds xgtables in setup_grid; GenSearchSQL declares a
    ''' local string also named f that hides this field.
    ''' </summary>
    Private f As dbatab
    Public db As AQTDatabase
    ''' <summary>
    ''' check_dbs refuses to run any query while this is False; setvars sets it True.
    ''' </summary>
    Public dbsactive As Boolean             'true when dbs are not closed
    ''' <summary>
    ''' When True, xgtables names are already qualified and SearchTables splits them with
    ''' split_tabname; otherwise tab_creator supplies the schema.
    ''' </summary>
    Private displaying_favorites As Boolean
    Private tab_creator As String

    Private lastxg As GridControl
    ''' <summary>
    ''' Guard that stops txtfilter_TextChanged from filtering while setvars puts the initial filter
    ''' text in the box.
    ''' </summary>
    Private DoNotFilter As Boolean
    ''' <summary>
    ''' Captions saved by get_display_grid and read by add_tab when the grid is later placed on a
    ''' tab.
    ''' </summary>
    Private last_query_caption As String
    Private last_button_caption As String
    Private current_xg As GridControl           'the currently-selected grid
    Private current_grdSel As GridSelection     'grid_selection for above grid
    ''' <summary>
    ''' Data window that CopyToDataDisplayWindow reuses while it is not locked; it is kept only when
    ''' opt.linkdatawindow is set for the database.
    ''' </summary>
    Private dbafind_dbadata As dbadata
    Public dbarow_Window As dbarownew

    ''' <summary>
    ''' True between mouse-down and mouse-up on a column header cell, so that xg_CurrentCellChanged
    ''' does not start or extend a selection because of a header click.
    ''' </summary>
    Private colClick As Boolean = False         ' column click = true
    ''' <summary>
    ''' Session case settings read before the first change, indexed from 1 to match datafind_caseq
    ''' and datafind_changecase, so indices 1 to 5 are usable; FormClosed restores each non-empty
    ''' entry.
    ''' </summary>
    Private original_case(5) As String           'set current case search for search types
    ''' <summary>
    ''' Set by the Pause button and tested at the start of each table in SearchTables, so a pause
    ''' takes effect between tables and never inside one.
    ''' </summary>
    Private pause As Boolean
    Private tcfont As Font
    ''' <summary>
    ''' Cleared by RemoveTab when this page is removed, so it never refers to a removed tab.
    ''' </summary>
    Private last_tab_created As TabPage

    'variables for do_replace
    Private dbafind_do_replace As Boolean
    ''' <summary>
    ''' Statement template for replace; SearchTables empties it at the start of each run, and
    ''' GenReplaceSQL fills its &lt;colname&gt;, &lt;oldval&gt;, &lt;newval&gt; and numbered key
    ''' placeholders.
    ''' </summary>
    Private dbafind_replace_sql As String
    Private dbafind_replace_filename As String
    Private dbafind_replace_string As String
    ''' <summary>
    ''' Key column names in order; the nth name fills the &lt;n&gt; placeholder. When empty,
    ''' HighlightRows writes nothing for the table unless mass replace is checked.
    ''' </summary>
    Private dbafind_pkcols As Collection
    ''' <summary>
    ''' Count of statements built by GenReplaceSQL, reset by each SearchTables run and reported in
    ''' the status line.
    ''' </summary>
    Private dbafind_num_repl As Integer
    ''' <summary>
    ''' Once set, HighlightRows no longer shows the missing-key message, so the message box appears
    ''' at most once while the flag stays set.
    ''' </summary>
    Private dbafind_pk_msg As Boolean

    ''' <summary>
    ''' Puts the database session back to the case setting it had before chkcase changed it, then
    ''' saves the window position; any error is swallowed so closing always completes.
    ''' </summary>
    Private Sub dbafind_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim i As Short
            ' When the group defines no case-change statements, nothing was changed and there is
            ' nothing to restore.
            If db.db_group.datafind_changecase IsNot Nothing Then
                For i = 1 To db.db_group.datafind_changecase.Count
                    ' Only entries captured by chkcase_CheckedChanged are non-empty, so a session
                    ' whose case was never toggled gets no reset statement.
                    If original_case(i) <> "" Then
                        set_session_case(db.db_group.datafind_changecase.Item(i), original_case(i))  'reset to original case
                    End If
                Next
            End If

            ' Slot numbers 3 and 34 must match those used by window_setpos_simple in dbafind_Load
            ' so the saved position is read back.
            window_savepos_simple(Me, 3, 34, False, 0, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dbafind_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            window_setpos_simple(Me, 3, 34, "FindData", False, True, 0, 0, 0, 0, False, False)
            ' Default replace-script path in the user's default directory; the user can change it
            ' with btnsel.
            txtreplacefile.Text = opt.defdir.value & "\" & "find_text.sql"
            txtsearch.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds xgtables from the objects in f's grid, keeping the source order, visibility and
    ''' current row, with the columns Select, Name, Type, Cols Searched, Rows Found and Result
    ''' (cells 0 to 5).
    ''' </summary>
    Private Sub setup_grid()
        Try
            Dim last_col As Short = f.getxgtab.Columns.Count - 1
            Dim num_cols As Integer = last_col + 1
            If num_cols > 1 Then
                If Not CBool(f.getxgtab.Columns(num_cols - 1).Visible) Then num_cols = num_cols - 1
            End If

            grid_setup_xg(xgtables, True, True, "simple")
            ' Only the Select column (cell 0) is editable; the other five are filled by the search
            ' and shown read-only.
            grid_setcols_xg(xgtables, "Select,Name,Type,Cols Searched,Rows Found,Result", _
                            "40,200,60,100,100,200", False, "b,s,s,s,n,s", "t,t,t,t,t,t", "f,t,t,t,t,t", True, "", False, "")
            xgtables.RowSelectorPane.Visible = True
            Text = "Find text " & IIf(tab_creator <> "", " in schema " & tab_creator, "") & " - " & db.name

            Dim do_current As Integer = -1
            Dim t As String
            Dim val As String
            Dim filter As Boolean = opt.DoNotUseFilter.value
            Dim setfilter As Boolean = True
            Dim r As DataRow
            ' Sorted rows are read so xgtables lists objects in the order the source grid shows
            ' them.
            For Each r In f.getxgtab.GetSortedDataRows(True)
                t = r.Tag
                ' With the DoNotUseFilter option on, rows hidden in the source grid are left out
                ' and the filter box is disabled, since filtering would act on an incomplete list.
                If filter And Not r.Visible Then
                    setfilter = False
                Else

                    ' Maps the source row tag to a type label: T and V become TABLE and VIEW, Z
                    ' takes its label from the row's second cell, and other tags are looked up
                    ' with is_tabletype and get_objname, falling back to the tag itself.
                    Select Case t
                        Case "T"
                            val = "TABLE"
                        Case "V"
                            val = "VIEW"
                        Case "Z"
                            val = r.Cells(1).Value
                        Case Else
                            val = ""
                            If is_tabletype(t) Then
                                val = get_objname(db.db_group, t)
                                If val = "" Then val = t
                            End If

                    End Select
                    ' Rows whose tag yields no label are not searchable objects and are not added.
                    If val <> "" Then
                        With xgtables.DataRows.AddNew
                            .Cells(1).Value = r.Cells(0).Value.ToString.Trim
                            .Cells(2).Value = val
                            ' The object that was current in the source grid is pre-checked and
                            ' becomes the current row, so opening the window from one table
                            ' searches just that table by default.
                            If r.IsCurrent Then
                                .Cells(0).Value = True
                                do_current = .Index
                            Else
                                .Cells(0).Value = False
                            End If
                            .Visible = r.Visible
                            ' EndEdit commits the new row to xgtables; without it the row stays in
                            ' edit state.
                            .EndEdit()
                        End With
                    End If

                End If
            Next
            xgtables.SingleClickEdit = True
            If do_current <> -1 Then
                xgtables.CurrentRow = xgtables.DataRows.Item(do_current)
                ' BringIntoView is skipped for hidden rows, which cannot be scrolled to.
                If xgtables.CurrentRow.Visible Then xgtables.CurrentRow.BringIntoView()
            End If
            txtfilter.Enabled = setfilter
        Catch ex As Exception
            err_msg_simple("setup_grid", ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Entry point that must run before the window is used; f, db and tab_creator are assigned
    ''' first because setup_grid reads all three.
    ''' </summary>
    Public Sub setvars(ByVal frm As dbatab, ByVal indb As AQTDatabase, ByVal disp_fav As Boolean, ByVal creator As String, ByVal filter As String)
        Dim found As Boolean
        Dim s As String

        f = frm
        db = indb
        displaying_favorites = disp_fav
        tab_creator = creator
        setup_grid()

        finddata_filename = opt.defdir.value & "\" & "findtext.txt"
        ' DoNotFilter is raised around the assignment so the TextChanged handler does not run
        ' do_filter_xg while the form is still being set up.
        DoNotFilter = True
        txtfilter.Text = filter
        DoNotFilter = False
        FilterReset(txtfilter, "Filter objects")

        dbsactive = True
        Panel1.Height = 50

        ' Collects the distinct search types in first-seen order with a case-insensitive compare;
        ' for example types "Text", "text" and "Number" give the list "Text", "Number".
        Dim search_types As New Collection
        For Each dt As AQTDBGroup.datafind_column_type In db.db_group.datafind_types
            found = False
            For Each s In search_types
                If StrComp(s, dt.searchtype, CompareMethod.Text) = 0 Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then  'add new search_type
                search_types.Add(dt.searchtype)
            End If
        Next
        comsearchtype.Items.Clear()
        For Each s In search_types
            comsearchtype.Items.Add(s)
        Next
        ' Selecting the first type raises comsearchtype_SelectedIndexChanged, which fills lsttypes
        ' with that type's column types, all checked.
        comsearchtype.SelectedIndex = 0
        ' datafindopt is created only once and shared, so the last search strings and settings
        ' carry over to the next find window.
        If datafindopt Is Nothing Then datafindopt = New datafindoptions()
        set_windowvalues_from_options()
        ' The extra search boxes are shown expanded whenever any of them was restored with text,
        ' so saved strings are not hidden.
        ShowMore(CBool(txts1.Text <> "") Or CBool(txts2.Text <> "") Or CBool(txts3.Text <> ""))
        ClearResults()
        btnpause.Text = "Pause"
        txtsearch.Focus()
    End Sub

    ''' <summary>
    ''' Fills lsttypes with every column type of the group, checking only those whose display name
    ''' starts with "char" in any case.
    ''' </summary>
    Private Sub Load_SearchTypes()
        Dim chk As Boolean
        Try
            lsttypes.Items.Clear()
            For Each dt As AQTDBGroup.datafind_column_type In db.db_group.datafind_types

                chk = dt.displayname.ToLower.StartsWith("char")

                lsttypes.Items.Add(dt, chk)
            Next
        Catch e As Exception

        End Try
    End Sub

    Private Sub comsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsearch.Click
        SearchTables(False)
    End Sub

    ''' <summary>
    ''' Runs the search over the selected tables; do_resume True continues after a pause without
    ''' clearing results or resetting the searched flags.
    ''' </summary>
    Private Sub SearchTables(ByVal do_resume As Boolean)
        Dim row As DataRow = Nothing
        Try
            Dim numsearch As Integer
            Dim num_retrieved As Integer
            Dim numcolssearched As Short
            Dim numselected As Integer
            Dim tid As Integer
            Dim msg As String
            Dim numcols As Short
            Dim cols_searched As Collection
            Dim comments As String
            Dim creator As String
            Dim tname As String
            Dim fullname As String
            Dim result As String

            ' Stops before touching any row when the connection has been marked closed.
            If Not check_dbs() Then Return
            ' A resumed run never clears results, even when the clear option is checked.
            If chkclear.Checked And Not do_resume Then ClearResults()

            numsearch = 0
            tid = 0
            ' Options are copied from the controls once, so edits made during the run do not
            ' affect tables still to be searched.
            set_options_from_windowvalues()

            pause = False
            abort = False
            numselected = 0
            btnpause.Enabled = True
            msg = "completed"
            cols_searched = Nothing
            btnpause.Text = "Pause"
            ' The searched flag in Cells(1).Tag is reset to False only for a fresh run; a resume
            ' keeps the flags set by the paused run.
            If Not do_resume Then  'reset all matched/searched if not do_resume
                For Each row In xgtables.DataRows
                    'Reset found indicator
                    row.Cells(1).Tag = False
                Next
            End If

            Dim selrows As Collection = GridGetSelected(xgtables, do_resume)
            dbafind_do_replace = chkrepl.Checked
            dbafind_replace_filename = txtreplacefile.Text
            dbafind_replace_string = txtreplace.Text
            dbafind_replace_sql = ""

            ' The old script is deleted at the start, so after the run the file holds only this
            ' run's replace statements.
            If dbafind_do_replace Then DeleteFile(dbafind_replace_filename)
            dbafind_num_repl = 0

            For Each row In selrows           'indexing starts from 1

                ' Pause is tested before abort, so if both are set the status reads "paused".
                If pause Then
                    msg = "paused"
                    Exit For
                Else
                    If abort Then
                        msg = "aborted"
                        Exit For
                    End If
                End If

                numsearch = numsearch + 1

                ' reset_row also clears row.Tag, which drops the link to any result tab from an
                ' earlier search of this table.
                reset_row(row)
                flag1 = False
                creator = ""
                tname = row.Cells(1).Value
                If displaying_favorites Then
                    fullname = tname
                    split_tabname(db, fullname, creator, tname, False, "", "")
                Else
                    creator = tab_creator
                    ' With no dbms_owner the name is built without the schema; otherwise
                    ' tab_creator qualifies it.
                    If db.dbms_owner = "" Then
                        fullname = get_tabname(db, "", tname, True, "", False, True, "")
                    Else
                        fullname = get_tabname(db, creator, tname, True, "", False, True, "")
                    End If

                End If
                statmain.Text = "Searching (" & numsearch & " of " & selrows.Count & ")" & " " & fullname
                comments = ""
                row.Cells(5).Value = "Searching...."
                row.Cells(5).BackColor = Color.LightGreen
                row.BringIntoView()
                ' DoEvents repaints the row and lets clicks on Pause and Abort run, which is the
                ' only way pause and abort get set during the loop.
                DoEvents()

                ' SearchTable returns the text shown in the Result cell and fills the row count,
                ' numcols, the columns searched and the comments through its ByRef arguments.
                result = SearchTable(creator, tname, fullname, datafindopt, row, num_retrieved, numcols, numcolssearched, cols_searched, comments)

                ' Shows the count as "searched of total", for example "3 of 8" when three of eight
                ' recorded columns got a condition.
                row.Cells(3).Value = numcolssearched.ToString & " of " & cols_searched.Count.ToString
                row.Cells(3).Tag = cols_searched
                ' The comments string kept here enables the mencols and mensql menus and is what
                ' showsql displays as the search SQL.
                row.Cells(4).Tag = comments
                ' Stored as Decimal to match the numeric type given to the Rows Found column, so
                ' it sorts as a number.
                row.Cells(4).Value = CDec(num_retrieved)
                If num_retrieved > 0 Then
                    row.Cells(4).BackColor = Color.LightGreen
                    numselected = numselected + 1
                End If
                ' numcols selects the Result cell colour: 0 clears it, 1 gives yellow and 2 light
                ' pink; other values leave the green set above.
                Select Case numcols
                    Case 0
                        row.Cells(5).ResetBackColor()
                    Case 1
                        row.Cells(5).BackColor = Color.Yellow
                    Case 2
                        row.Cells(5).BackColor = Color.LightPink
                End Select
                ' Line breaks are replaced by spaces so a multi-line result fits one grid line;
                ' double-clicking the cell shows the full text.
                row.Cells(5).Value = Replace(result, vbCrLf, " ") 'show searched line on single line of grid
                tid = tid + 1
                ' Set only after the table finished, so an exception leaves the flag False for
                ' that row.
                row.Cells(1).Tag = True 'show that this has been searched
                row.BringIntoView()
                DoEvents()
            Next row
            set_menu_enabled(xgtables.CurrentRow)
            ' numsearch counts tables begun, so zero means no rows were returned by
            ' GridGetSelected or the first check stopped the loop.
            If numsearch = 0 Then
                statmain.Text = "Note: no tables were selected"
            Else
                statmain.Text = "Search " & msg & ". " & format_word("table", tid, False) & " searched. " & _
                     "Rows were found in " & format_word("table", numselected, False).ToLower
                If dbafind_do_replace Then
                    statmain.Text = statmain.Text & ". " & format_word("change", dbafind_num_repl, False).ToLower & " written to the Replace Script"
                End If
            End If

            statmsg.Text = ""
            If pause Then
                btnpause.Text = "Resume"
            Else
                btnpause.Text = "Pause"
            End If
        Catch ex As Exception
            ' An exception ends the whole run, and its message goes into the Result cell of the
            ' row being searched.
            If row IsNot Nothing Then
                row.Cells(5).Value = ex.Message
            End If
        End Try
        ' The Pause button stays enabled only when the run was paused, so it can act as Resume.
        If Not pause Then btnpause.Enabled = False

    End Sub

    ''' <summary>
    ''' Builds a select with a where clause matching any searchable column against each search
    ''' string, or returns Nothing when the table has no columns, no searchable column, or, with
    ''' AND, a string that no column can take.
    ''' </summary>
    Private Function GenSearchSQL(ByVal creator As String, ByVal tname As String, ByVal fullname As String, _
                                  ByVal fopt As datafindoptions, ByRef numcolssearched As Short, ByRef casewarning As String, _
                                  ByRef cols_searched As Collection) As String
        Dim tabid As Short
        Dim s As String
        Dim col_condition As String
        Dim full_where As String
        Dim val As String
        Dim col_name As String
        Dim searchneeded As Boolean
        Dim f As String
        Dim found As Boolean
        Dim dfc As AQTDBGroup.datafind_column_type
        Dim cols_searched_elem As AQTDBGroup.datafind_columns_searched

        Try
            Dim temp_comments As String = ""
            Dim msg As String = ""
            Dim colinfo_msg As String = ""
            Dim stat_label As ToolStripStatusLabel = Nothing
            Dim sql_button2 As Button = Nothing
            Dim abortv1 As Boolean = False
            Dim abortv2 As Boolean = False
            Dim abortv3 As Boolean = False
            Dim creator2 As String = ""
            ' get_colinfo loads the table's columns into tabinfo and returns their index; 0 means
            ' the table could not be described.
            tabid = get_colinfo(db, "", creator, tname, temp_comments, msg, colinfo_msg, _
                                stat_label, sql_button2, abortv1, abortv2, abortv3, creator2, Nothing, False, "T", True, "", False)
            If tabid = 0 Then Return Nothing
            If tabinfo(tabid).cols.Count = 0 Then Return Nothing
            full_where = ""
            searchneeded = CBool(IsNumeric(fopt.SearchString))
            numcolssearched = 0
            casewarning = ""
            ' A new collection is made on each call, so columns from an earlier table never carry
            ' over.
            cols_searched = New Collection
            ' The outer loop is per search string and the inner loop per column, so each string
            ' gets its own parenthesised group of column conditions.
            For Each searchstring As String In fopt.SearchString
                col_condition = ""
                For Each col As column_type In tabinfo(tabid).cols
                    s = ""
                    ' Single quotes are doubled to keep the value a valid SQL literal, for example
                    ' O'Neil becomes O''Neil.
                    val = Replace(searchstring, "'", "''")
                    ' f here is the local string holding the lowercased column type, not the
                    ' form's dbatab field.
                    f = col.type.ToLower
                    dfc = Nothing
                    ' The first checked column type with a matching pattern wins, so when types
                    ' overlap the order in lsttypes decides which template is used.
                    For Each dt As AQTDBGroup.datafind_column_type In datafindopt.ColTypes
                        For Each cf As String In dt.coltypes
                            ' A pattern starting with * matches anywhere in the type, so "*char"
                            ' matches "varchar" and "nchar"; other patterns must equal the whole
                            ' lowercased type.
                            If cf.StartsWith("*") Then
                                cf = Mid(cf, 2)
                                found = CBool(InStr(f, cf) > 0)
                            Else
                                found = CBool(cf.ToLower = f)
                            End If
                            If found Then
                                dfc = dt
                                Exit For
                            End If
                        Next
                        If dfc IsNot Nothing Then Exit For
                    Next

                    If dfc Is Nothing Then 'Column is not of search type
                        'skip column
                        GoTo skipcol
                    Else
                        ' Numeric column types are searched only with numeric values; for example
                        ' "12" gets a condition on an int column but "abc" skips it.
                        If Not dfc.NumericType Or IsNumeric(val) Then
                            col_name = format_col_name(db, col.Name, False, False)
                            ' Case folding applies only when datafind_lower is set: the column is
                            ' wrapped in that template and the value is lowercased. val is
                            ' lowercased for this column only.
                            If fopt.CaseInsensitive And Not IsNumeric(val) Then
                                If dfc.CanDoCaseIndependentSearch Then
                                    If db.db_group.datafind_lower <> "" Then
                                        col_name = Replace(db.db_group.datafind_lower, "<colname>", col_name)
                                        val = val.ToLower
                                    End If
                                Else
                                    'Case cannot be changed, so the search is case sensitive
                                    casewarning = concat(casewarning, col_name, ",")
                                End If
                            End If
                            ' The type's template is filled in; for a column VAL of length 10,
                            ' <colname> becomes the formatted VAL, <collen> becomes 12 and <value>
                            ' the escaped string.
                            s = dfc.searchstring
                            s = Replace(s, "<colname>", col_name)
                            If InStr(s, "<collen>") > 0 Then
                                s = Replace(s, "<collen>", (col.len_Renamed + 2).ToString)
                            End If
                            s = Replace(s, "<colscale>", col.dscale)
                            s = Replace(s, "<value>", val)
                            ' Conditions for one string across columns are joined with OR, since a
                            ' match in any column is enough.
                            If col_condition <> "" Then col_condition = col_condition & " or "
                            col_condition = col_condition & s
                            numcolssearched = numcolssearched + 1 'number of columns included in searchs in this row
                        End If
                    End If
skipcol:

                    ' Every column is recorded for every search string, with searched True only
                    ' when a condition was built; two strings over three columns give six entries.
                    cols_searched_elem = New AQTDBGroup.datafind_columns_searched
                    cols_searched_elem.colname = col.Name
                    cols_searched_elem.coltype = col.type
                    cols_searched_elem.searched = CBool(s <> "")
                    ' The entry stores the case warning text accumulated so far for the current
                    ' call.
                    cols_searched_elem.comments = casewarning
                    cols_searched.Add(cols_searched_elem)

                Next col
                If col_condition <> "" Then
                    ' Groups are joined with OR or AND from fopt.ORSearch; strings "abc" and "xyz"
                    ' over columns A and B give (A abc or B abc) and (A xyz or B xyz).
                    If full_where <> "" Then full_where = full_where & IIf(fopt.ORSearch, " or ", " and ")
                    full_where = full_where & "(" & col_condition & ")"
                ElseIf Not fopt.ORSearch Then
                    ' With AND a string that no column can hold matches no row of this table.
                    Return Nothing
                End If

            Next searchstring
            ' The table's base select from tabinfo gets the combined clause after " where ".
            If full_where <> "" Then Return (tabinfo(tabid).sql & " where " & full_where)
            Return Nothing

        Catch e As Exception
            err_msg_simple("GenSearchSQL", e, "")
            Return Nothing
        End Try

    End Function

    Private Sub txtsearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsearch.TextChanged
        ' Searching is allowed only when the main search box has non-blank text.
        comsearch.Enabled = CBool(txtsearch.Text.Trim <> "")
    End Sub

    ''' <summary>
    ''' Returns a new result grid that is not yet on any tab and saves the captions that add_tab
    ''' later uses for the tab text and tooltip.
    ''' </summary>
    Public Function get_display_grid(ByVal getnew As Boolean, ByVal query_caption As String, ByVal button_caption As String, _
                                     ByRef fdata As dbadata, ByVal qr As AQTQueryReq) As GridControl
        'create a gridcontrol for the query result and return it
        Dim xg As New GridControl

        setup_new_grid(xg)
        lastxg = xg

        last_query_caption = query_caption
        last_button_caption = button_caption
        Grid_Add_Numbers(xg)
        xg.RowSelectorPane.Visible = False
        Return xg
    End Function

    ''' <summary>
    ''' Creates a tab page holding a new result grid, selects it and records it as the last tab
    ''' created; fdata is always returned as Nothing.
    ''' </summary>
    Public Function get_display_grid_old(ByVal getnew As Boolean, ByVal query_caption As String, ByVal button_caption As String, _
                                     ByRef fdata As dbadata, ByVal qr As AQTQueryReq) As GridControl
        'create a gridcontrol on the tab, set it to the query result, and
        'return the gcontrol

        fdata = Nothing
        Dim xg As GridControl

        Dim t As TabPage

        t = New TabPage
        t.Text = set_tabcontrol_button_name(button_caption)
        tc.TabPages.Add(t)
        xg = New GridControl
        t.Controls.Add(xg)
        t.Tag = xg
        t.ToolTipText = query_caption
        t.BorderStyle = BorderStyle.FixedSingle

        setup_new_grid(xg)

        tc.SelectedTab = t
        get_display_grid_old = xg
        lastxg = xg
        last_tab_created = t
        Grid_Add_Numbers(xg)
        xg.RowSelectorPane.Visible = False
    End Function

    ''' <summary>
    ''' Puts a grid on a new tab using the captions stored by the last get_display_grid call,
    ''' selects the tab and records it as the last tab created.
    ''' </summary>
    Private Function add_tab(ByVal xg As GridControl) As TabPage
        Dim t As New TabPage
        t.Text = set_tabcontrol_button_name(last_button_caption)
        tc.TabPages.Add(t)
        t.Controls.Add(xg)
        t.Tag = xg
        t.ToolTipText = last_query_caption
        t.BorderStyle = BorderStyle.FixedSingle
        tc.SelectedTab = t
        last_tab_created = t
        Return t
    End Function
    ''' <summary>
    ''' Prepares a result grid: a column header row, the shared context menu, a GridSelection stored
    ''' with aqtsqlgridinfo in the grid's Tag, and the handlers for sorting, cell changes and
    ''' double-click.
    ''' </summary>
    Private Sub setup_new_grid(ByVal xg As GridControl)
        Dim cr As New ColumnManagerRow
        Dim grdsel As GridSelection
        Dim xginfo As aqtsqlgridinfo

        grid_setup_xg(xg, True, True, "simple")
        With xg
            .ContextMenuStrip = congrid
            .Dock = DockStyle.Fill
            .BorderStyle = BorderStyle.None
            ' This header row becomes FixedHeaderRows item 0, which RunQuery reads to hook header
            ' mouse events.
            .FixedHeaderRows.Add(cr)
            .ScrollBars = GridScrollBars.None
        End With

        grdsel = New GridSelection(False)
        xginfo = New aqtsqlgridinfo
        grdsel.SetGrid(xg)
        xginfo.grdsel = grdsel
        ' SetGrid, CopyToDataDisplayWindow, RefreshGrid and statmsg_Click all expect the grid Tag
        ' to hold this aqtsqlgridinfo.
        xg.Tag = xginfo

        'add grid selection handlers
        AddHandler xg.SortedColumnsChanged, AddressOf xg_SortedColumnsChanged
        AddHandler xg.CurrentCellChanged, AddressOf xg_CurrentCellChanged
        AddHandler xg.MouseDoubleClick, AddressOf xg_MouseDoubleClick
    End Sub

    ''' <summary>
    ''' Sets the Select checkbox of every row, hidden rows included, to sel.
    ''' </summary>
    Private Sub SelAllNone(ByVal sel As Boolean)
        Try
            Dim dr As DataRow
            For Each dr In xgtables.DataRows
                dr.Cells(0).Value = sel
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menselA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselA.Click
        SelAllNone(True)
    End Sub

    Private Sub menselN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselN.Click
        SelAllNone(False)
    End Sub

    Private Sub txtfilter_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.DoubleClick
        FilterDoubleClick(txtfilter, "", "Filter objects")
    End Sub

    Private Sub txtfilter_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.Enter
        FilterEnter(txtfilter, "Filter objects")
    End Sub

    Private Sub txtfilter_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter objects")
    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        SetFilterColour(txtfilter, "Filter")
        If DoNotFilter Then Return
        ' Filters xgtables on the object name column; the call is skipped while DoNotFilter is
        ' raised.
        do_filter_xg(txtfilter.Text, xgtables, statmsg, 1, 0, "object", -1, -1, "")
    End Sub

    ''' <summary>
    ''' Colours every cell holding the search string yellow and, in replace mode, has GenReplaceSQL
    ''' write a statement for it; returns "" unless GenReplaceSQL returns text or an exception
    ''' occurs, whose message is then returned.
    ''' </summary>
    Private Function HighlightRows(ByVal xgData As GridControl, _
                               ByVal searchstring As String, _
                               ByVal fullname As String, _
                               ByRef fw As System.IO.StreamWriter) As String
        'find search string in grid, highlight cell and return first value of matched text
        Dim gdr As DataRow
        Dim gc As Cell
        Dim spos As Integer
        Dim gv As String

        HighlightRows = ""
        Try

            For Each gdr In xgData.DataRows
                For Each gc In gdr.Cells
                    gv = gc.Value

                    ' InStr with text compare matches the string anywhere in the cell value
                    ' regardless of case.
                    spos = InStr(1, gv, searchstring, CompareMethod.Text)
                    If spos > 0 Then
                        gc.BackColor = Color.Yellow
                        If dbafind_do_replace Then
                            ' Without key columns a single row cannot be targeted, so statements
                            ' are built only if mass replace is checked; otherwise the table is
                            ' skipped with one message.
                            If dbafind_pkcols.Count = 0 And Not chkreplmass.Checked Then
                                If Not dbafind_pk_msg Then
                                    MsgBox("Cannot find primary/unique key for table " & fullname & ". Replace will not be done for this table.")
                                End If
                                dbafind_pk_msg = True
                            Else
                                Dim rep As String = GenReplaceSQL(gc, searchstring, dbafind_replace_sql, fw)
                                ' GenReplaceSQL returns "" on success, so non-empty text is an
                                ' error message, and scanning stops at the first one.
                                If rep <> "" Then
                                    HighlightRows = rep
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Catch e As Exception
            HighlightRows = e.Message
        End Try

    End Function

    ''' <summary>
    ''' Builds one statement from the template for cell c, appends it to the replace script through
    ''' fw, and returns "" on success or an error message.
    ''' </summary>
    Private Function GenReplaceSQL(ByVal c As Cell, ByVal searchstring As String, ByVal replacesql As String, ByRef fw As System.IO.StreamWriter) As String
        Dim col As aqtdbinterface.aqtcolinfo
        Dim col_name As String
        Dim pkcol_name As Object
        Dim sql As String
        Dim oldval As String
        Dim newval As String
        Dim pr As DataRow
        Dim pc As DataCell
        Dim pcol As aqtdbinterface.aqtcolinfo
        Dim value As String

        GenReplaceSQL = ""
        Try
            ' An empty cell produces no statement and counts as success.
            If c Is Nothing Then Return "" 'no cell
            If c.Value Is Nothing Then Return "" 'no data
            ' The column Tag holds the column's aqtcolinfo, which gives the name and type used to
            ' format literals.
            col = CType(c.ParentColumn.Tag, aqtdbinterface.aqtcolinfo)
            oldval = c.Value
            ' With the replace-text option the whole value is replaced; otherwise each occurrence
            ' is replaced regardless of case, so "Foo foo" with "foo" to "bar" becomes "bar bar".
            If chkrepltext.Checked Then
                newval = dbafind_replace_string
            Else
                newval = Replace(oldval, searchstring, dbafind_replace_string, 1, -1, CompareMethod.Text)
            End If
            oldval = format_literal(db, oldval, col.coltype, 0, False, False, False, "", False)
            ' A null-string result becomes the bare keyword NULL rather than a quoted literal.
            If isnullstring(newval) Then
                newval = "NULL"
            Else
                newval = format_literal(db, newval, col.coltype, 0, False, False, False, "", False)
            End If
            sql = replacesql
            col_name = format_col_name(db, col.colname, False, False)

            sql = Replace(sql, "<colname>", col_name)
            sql = Replace(sql, "<oldval>", oldval)
            sql = Replace(sql, "<newval>", newval)

            pr = c.ParentRow

            ' Each key column is located in the same row by name and its formatted value fills the
            ' matching numbered placeholder, so <1> takes the first key column's value.
            For i As Short = 1 To dbafind_pkcols.Count
                pkcol_name = dbafind_pkcols.Item(i)
                For Each pc In pr.Cells
                    pcol = CType(pc.ParentColumn.Tag, aqtdbinterface.aqtcolinfo)
                    If pcol.colname = pkcol_name Then
                        If pc.Value Is Nothing Then
                            value = "NULL"
                        Else
                            value = format_literal(db, pc.Value.ToString, pcol.coltype, 0, False, False, False, "", False)
                        End If
                        sql = Replace(sql, "<" & i & ">", value)
                    End If
                Next

            Next
            ' The statement terminator configured for this database is appended so the script can
            ' be run as a whole.
            sql = sql & opt.semidelim(db)

            ' The script file is opened on the first statement and fw is ByRef, so the caller
            ' keeps the same writer for later cells.
            If fw Is Nothing Then
                Dim open_error As String = file_open(fw, dbafind_replace_filename, True, True)
                If open_error <> "" Then
                    Return open_error
                End If
            End If
            If fw IsNot Nothing Then file_write(fw, sql)
            ' Counted once the statement has been built, and reported in the status line at the
            ' end of the run.
            dbafind_num_repl += 1

        Catch e As Exception
            Return e.Message
        End Try

    End Function

    ''' <summary>
    ''' When a table row has a result tab linked through its Tag, that tab is brought forward and
    ''' the menus are updated for the row.
    ''' </summary>
    Private Sub xgtables_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgtables.CurrentRowChanged
        Try
            Dim dr As DataRow
            dr = CType(sender, GridControl).CurrentRow
            If dr Is Nothing Then Return
            If dr.Tag Is Nothing Then Return
            Dim t As TabPage = dr.Tag
            ' A tab removed elsewhere can leave a disposed page, and selecting it would fail.
            If t.IsDisposed Then Return
            tc.SelectedTab = t
            set_menu_enabled(dr)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The columns and SQL menus are enabled only for rows whose Rows Found cell carries the
    ''' comments stored by a search.
    ''' </summary>
    Private Sub set_menu_enabled(ByVal dr As DataRow)
        Dim b As Boolean = False
        Try
            If dr IsNot Nothing Then
                b = CBool(dr.Cells(4).Tag IsNot Nothing)
                mencols.Enabled = b
                mensql.Enabled = b
            End If
        Catch e As Exception

        End Try
    End Sub

    Private Sub tc_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tc.DrawItem
        TabControl_DrawButton(tc, e, tcfont)
    End Sub

    ''' <summary>
    ''' Middle-click closes the selected tab; a left click within 20 pixels of the selected tab's
    ''' right edge closes it too.
    ''' </summary>
    Private Sub tc_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tc.MouseClick
        Dim tcx As TabControl = CType(sender, TabControl)
        Dim mpos As Point = e.Location
        Dim x As Short  'x coord of mouse from right of button to left of button
        Dim b_close As Point = New Point(13, 2)
        Dim b_dt As Point = New Point(15, 5)

        Try
            If e.Button = Windows.Forms.MouseButtons.Middle Then
                RemoveTab(tcx.SelectedIndex)
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            'get mouse pos from right of button for left and then decide what button was clicked
            'Position of x (remember that x increases from left to right).
            Dim tabRect As Rectangle = tcx.GetTabRect(tcx.SelectedIndex)
            ' x is measured from the tab's right edge; for a tab ending at 300 a click at 290
            ' gives x = 10, which closes it.
            x = tabRect.Left + tabRect.Width - e.X

            If x < 20 Then
                RemoveTab(tcx.SelectedIndex)
            ElseIf x < 40 Then
            End If
        Catch e1 As Exception
            err_msg_simple("tcmc", e1.Message, "")
        End Try
    End Sub

    Private Sub tc_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tc.MouseMove
        TabControl_MouseMove(tc, ToolTip1)
    End Sub

    ''' <summary>
    ''' Tabs are removed from the last index down so the indexes still to be removed stay valid,
    ''' then every table row is reset.
    ''' </summary>
    Public Sub ClearResults()
        Dim i As Short
        Try
            For i = tc.TabPages.Count To 1 Step -1
                RemoveTab(i - 1)
            Next

            Dim r As DataRow
            For Each r In xgtables.DataRows
                reset_row(r)
            Next
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes a result tab, emptying its grid and clearing any table row that still links to it,
    ''' then selects a neighbouring tab.
    ''' </summary>
    Public Sub RemoveTab(ByVal tabindex As Short)
        Dim t As TabPage = tc.TabPages.Item(tabindex)
        Dim xg As GridControl
        ' Clearing rows and columns releases the result data before the page is dropped.
        If TypeOf t.Tag Is GridControl Then
            xg = t.Tag
            xg.DataRows.Clear()
            xg.Columns.Clear()
        End If
        Dim dr As DataRow
        ' Table rows pointing at this page are unlinked so xgtables_CurrentRowChanged cannot
        ' select a removed tab.
        For Each dr In xgtables.DataRows
            If dr.Tag Is t Then
                dr.Tag = Nothing
            End If
        Next
        tc.TabPages.Remove(t)
        If t Is last_tab_created Then last_tab_created = Nothing
        If tc.TabCount > 0 Then
            ' When the removed tab was last, the previous one is selected; with three tabs,
            ' removing index 2 leaves two and selects index 1.
            If tabindex = tc.TabCount Then
                tc.SelectedIndex = tabindex - 1
            Else
                tc.SelectedIndex = tabindex
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-click on Result shows the full text, and on Cols Searched shows the columns dialog
    ''' when a search stored a collection there.
    ''' </summary>
    Private Sub xgtables_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgtables.MouseDoubleClick
        Try
            Dim cell As Cell = xgtables.CurrentCell
            If cell Is Nothing Then Return
            If cell.ParentColumn.Index = 5 Then 'complete error message
                MsgBox(cell.Value)
            End If
            If cell.ParentColumn.Index = 3 Then 'show columns that were search in the last SearchTables 
                If TypeOf cell.Tag Is Collection Then
                    showcols(cell.ParentRow)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub congrid_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles congrid.ItemClicked
        ' SetGrid runs first so the command acts on the grid of the tab that is now selected.
        SetGrid(tc.SelectedIndex)
        If e.ClickedItem.Tag IsNot Nothing Then item_selected(e.ClickedItem.Tag.ToString)
    End Sub

    ''' <summary>
    ''' Dispatches a context-menu command by the key in the menu item's Tag; the row keys pass modes
    ''' 0 to 4 to OpenDbarowWindow.
    ''' </summary>
    Public Sub item_selected(ByVal itemkey As String)
        Try
            Select Case itemkey
                Case "copyg"
                    CopyToDataDisplayWindow()
                Case "rows"
                    open_dbarow(0)
                Case "rowu"
                    open_dbarow(1)
                Case "rowd"
                    open_dbarow(2)
                Case "rowdup"
                    open_dbarow(3)
                Case "rowi"
                    open_dbarow(4)
                Case "sel"      'select all
                    If current_grdSel IsNot Nothing Then current_grdSel.SelectAll()
                Case "selc"
                    If current_xg.CurrentColumn IsNot Nothing Then
                        current_grdSel.SelectColumn(current_xg.CurrentColumn)
                    End If
                Case "selr"
                    If current_xg.CurrentRow IsNot Nothing Then current_grdSel.SelectRow(current_xg.CurrentRow)

                Case "view"
                    ViewCell()

                Case "copyc"
                    do_copy_new_xg(current_xg, statmsg, dbamdi, False, current_grdSel, False, False, False, False, "", Nothing)

                Case "num"
                    Try
                        If current_xg IsNot Nothing Then
                            mennum.Checked = Not mennum.Checked
                            current_xg.RowSelectorPane.Visible = mennum.Checked
                        End If
                    Catch
                    End Try

                Case "tot"
                    Try
                        If current_xg IsNot Nothing Then
                            mentot.Checked = Not mentot.Checked
                            grid_show_totals(current_xg, mentot.Checked, True)
                        End If
                    Catch
                    End Try
                Case "ref"
                    RefreshGrid()

                Case "ren"
                    If tc.SelectedTab Is Nothing Then Return
                    ' The current tab text, passed through remove_last_char with "x" and trimmed,
                    ' is offered as the name to edit.
                    dbarename_file = remove_last_char(tc.SelectedTab.Text, "x").Trim
                    dbarename.Text = "Rename Tab"
                    dbarename.ShowDialog()
                    tc.SelectedTab.Text = set_tabcontrol_button_name(dbarename_file)

                Case "prt"
                    Grid_Print(current_xg)

                Case Else     'unknown text
                    ' Unknown keys are reported only when ralmevel is set.
                    If ralmevel Then MsgBox("Unknown item: " & itemkey)
            End Select
        Catch e As Exception

        End Try
    End Sub

    Private Sub open_dbarow(ByRef upmoden As Short)
        OpenDbarowWindow(upmoden, db, current_xg, dbarow_Window, Me, "", False, False)
    End Sub

    ''' <summary>
    ''' Copies the current result grid into a data window, reusing the linked one while unlocked,
    ''' and passes on the SQL, columns and timing from the grid's aqtsqlgridinfo.
    ''' </summary>
    Private Sub CopyToDataDisplayWindow()
        On Error GoTo err_handler
        Dim fdata As dbadata = Nothing
        Dim caption As String = ""
        Dim serr As String = ""
        If current_xg Is Nothing Then Return

        Dim xginfo As aqtsqlgridinfo = CType(current_xg.Tag, aqtsqlgridinfo)
        Dim qi As query_info = xginfo.grid_queryinfo

        ' A saved query name gives the caption; otherwise it is built from the query info.
        If Len(xginfo.grid_queryname) > 0 Then
            caption = get_short_queryname(xginfo.grid_queryname)
        Else
            caption = get_query_caption(db, qi, 1, serr, "")
        End If

        If dbug Then mod_trace("CopyToDataDisplayWindow", caption, "", "", "", "", "", "", "")
        If dbafind_dbadata IsNot Nothing Then
            If Not dbafind_dbadata.dbadata_locked Then fdata = dbafind_dbadata
        End If
        ' A new window is requested only when no reusable linked window exists; a Nothing result
        ' ends the copy.
        If fdata Is Nothing Then fdata = dbamdi.getform(False, caption, xginfo.grid_sql, caption, "")
        If fdata Is Nothing Then Return

        fdata.grid_copy_xg(current_xg, xginfo.q)
        fdata.set_gridinfo(xginfo)
        ' The new window is locked when the option asks for new data windows, so the next copy
        ' will not reuse it.
        fdata.dbadata_locked = opt.newdatawindow.value
        fdata.num_parms = odbc_numparms

        fdata.dbadata_dbasql = Nothing
        fdata.dbadata_dbagui = Nothing
        If opt.linkdatawindow(db) Then
            dbafind_dbadata = fdata
        End If
        fdata.more_rows = False
        fdata.set_qinfo()

        fdata.setcols(xginfo.q.Columns)
        fdata.aqtq = Nothing
        fdata.startrow = 1 'for scrolling
        fdata.sqlsave_entry = xginfo.grid_history_key

        fdata.setvars(xginfo.q, db, xginfo.grid_elap, caption, False, "", False, Nothing, False, grid_get_caption(current_xg), Nothing, False, "")

        ' Errors while showing and activating the window are ignored so the copy is not reported
        ' as failed.
        On Error Resume Next
        fdata.Show()
        fdata.Activate()
        Me.SendToBack()
        Return

err_handler:
        err_msg_simple("CopyToDataDisplayWindow", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Re-runs the stored SQL of the current grid into the same grid and restores the totals row if
    ''' it was shown.
    ''' </summary>
    Private Sub RefreshGrid()
        Try
            Dim xginfo As aqtsqlgridinfo
            Dim redo_options As Boolean = False

            If current_xg Is Nothing Then Return
            xginfo = CType(current_xg.Tag, aqtsqlgridinfo)
            RunQuery(xginfo.grid_sql, current_xg)

            If mentot.Checked Then grid_show_totals(current_xg, True, True)

        Catch ex As Exception
            err_msg_simple("dbasql.menref", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs sqlline through do_sql_new with the result going into DisplayGrid, then shows the
    ''' caption and elapsed time in the status bar.
    ''' </summary>
    Private Sub RunQuery(ByVal sqlline As String, ByVal DisplayGrid As GridControl)
        Dim num_rows_ret As Integer
        Dim serr As String = "find>RunQuery"
        On Error GoTo err_handler
        Dim abortit As Boolean = False
        Dim elap As String = ""
        Dim caption As String = ""

        If Not check_dbs() Then Return
        SQLHistory.runfrom = "Find Data"
        Dim qr As New AQTQueryReq
        ' The request carries this window and the target grid so the results are written into
        ' DisplayGrid.
        qr.find_window = Me
        qr.DisplayGrid = DisplayGrid
        qr.FullSQL = sqlline

        do_sql_new(db, sqlline, serr, opt.maxrows(db), opt.maxcol(db), Nothing, "S", abortit, caption, num_rows_ret, False, _
                   statmsg, comabort, Nothing, False, False, True, False, True, Nothing, Nothing, False, False, 1, False, 1, opt.hist_inc_find(db), _
                   False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, qr, "", Nothing, True)

        ' Header cells get mouse-down and mouse-up handlers that drive colClick, so header clicks
        ' do not alter the cell selection.
        If current_xg IsNot Nothing Then
            Dim c As Cell
            For Each c In CType(current_xg.FixedHeaderRows.Item(0), ColumnManagerRow).Cells
                AddHandler CType(c, Xceed.Grid.VisualGridElement).MouseDown, AddressOf ColumnManagerRow1_MouseDown
                AddHandler CType(c, Xceed.Grid.VisualGridElement).MouseUp, AddressOf ColumnManagerRow1_MouseUp
            Next

        End If

        ' Elapsed seconds are shown to two decimals, for example 1.234 becomes "1.23"; when it is
        ' zero only the caption is shown.
        elap = qr.elap.ToString("F2")
        If qr.elap = 0 Then
            statmsg.Text = caption
        Else
            statmsg.Text = caption & " (" & elap & " secs)"
        End If
        Return

err_handler:
        err_msg_simple(serr, Err.Description, "")
    End Sub

    Public Function check_dbs() As Boolean
        If dbsactive = False Then
            MsgBox("Cannot run the query as the database connection has been closed")
            Return False
        End If
        Return True
    End Function

    Private Sub tc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.SelectedIndexChanged
        Try
            SetGrid(tc.SelectedIndex)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes the grid on the given tab the target of menu commands and syncs the totals and numbers
    ''' menu checks with that grid.
    ''' </summary>
    Public Sub SetGrid(ByVal tabindex As Integer)
        Dim tab_page As TabPage = tc.TabPages.Item(tabindex)
        Dim xginfo As aqtsqlgridinfo

        If tab_page Is Nothing Then
            current_xg = Nothing
            current_grdSel = Nothing
        Else
            ' The page Tag holds the grid itself, and the grid's own Tag holds the aqtsqlgridinfo
            ' with its selection.
            current_xg = CType(tab_page.Tag, GridControl)
            If tab_page.Tag Is Nothing Then
                current_grdSel = Nothing
            Else

                xginfo = CType(current_xg.Tag, aqtsqlgridinfo)
                current_grdSel = xginfo.grdsel
                ' The status bar shows at most 200 characters of the grid's SQL; clicking it shows
                ' the full text.
                statmsg.Text = clean_text(xginfo.grid_sql, 200)

            End If
            mentot.Checked = CBool(grid_get_total_row(current_xg) IsNot Nothing)
            mennum.Checked = current_xg.RowSelectorPane.Visible
        End If
    End Sub

    Private Sub statmsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.Click
        If current_xg IsNot Nothing Then
            Dim xginfo As aqtsqlgridinfo = CType(current_xg.Tag, aqtsqlgridinfo)
            ' A status starting with "select" is the shortened SQL, so the full SQL of the current
            ' grid is shown instead.
            If statmsg.Text.ToLower.StartsWith("select") Then
                msg_box(xginfo.grid_sql, Me, "SQL Text", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
                Exit Sub
            End If
        End If
        ' Other status text is shown in a box only when longer than 30 characters, since shorter
        ' text fits the bar.
        If Len(statmsg.Text) > 30 Then
            msg_box(statmsg.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub

    Private Sub statmsg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(statmsg)
    End Sub

    Private Sub ViewCell()
        If current_xg IsNot Nothing Then
            If current_xg.CurrentCell IsNot Nothing Then msg_box(current_xg.CurrentCell.Value, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub

    Private Sub xg_SortedColumnsChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Sorting reorders rows, so the current selection is reset rather than left on moved
            ' rows.
            If current_grdSel IsNot Nothing Then current_grdSel.ResetSelection()
        Catch
        End Try
    End Sub


    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If colClick Then Return
            Dim xg As GridControl = CType(sender, GridControl)
            If xg.CurrentCell Is Nothing Then Return
            If current_grdSel IsNot Nothing Then
                ' With Shift held the selection extends to the new cell; otherwise a new selection
                ' starts there.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    current_grdSel.EndSelection()
                Else
                    current_grdSel.StartSel()
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbafind > xg_CurrentCellChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ColumnManagerRow1_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
        colClick = True
    End Sub

    Private Sub ColumnManagerRow1_MouseUp(ByVal sender As Object, ByVal e As EventArgs)
        colClick = False
    End Sub
    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        ViewCell()
    End Sub

    Private Sub commore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles commore.Click
        ' The panel is collapsed at height 50 and expanded at 218, so any height under 80 means it
        ' is collapsed.
        ShowMore(CBool(Panel1.Height < 80))
    End Sub

    Public Sub ShowMore(ByVal showmore As Boolean)
        If showmore Then
            commore.Text = "<<<"
            Panel1.Height = 218
        Else
            commore.Text = ">>>"
            Panel1.Height = 50
        End If
    End Sub

    ''' <summary>
    ''' Switches the database session between case-independent and case-dependent search for each
    ''' statement the group defines, first reading the current setting so FormClosed can restore it.
    ''' </summary>
    Private Sub chkcase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkcase.CheckedChanged
        Dim q As String
        Dim adodata As Boolean
        Try
            Dim temp As Collection
            Dim casestring As String = ""
            Dim casemsg As String = ""

            If db.db_group.datafind_changecase Is Nothing Then Return
            For i As Short = 1 To db.db_group.datafind_caseq.Count
                q = db.db_group.datafind_caseq.Item(i)
                If q <> "" Then
                    ' The original value is read only while it is still empty, so later toggles
                    ' never overwrite the setting from before the first change.
                    If original_case(i) = "" And db.db_group.datafind_caseq.Item(i) <> "" Then
                        'get original case for next time
                        temp = get_data_into_collection(db, db.db_group.datafind_caseq.Item(i), 10, Nothing, Nothing, adodata, False)
                        ' The first value is kept only when adodata is set and rows were returned;
                        ' otherwise the read is tried again on the next toggle.
                        If adodata Then
                            If temp.Count > 0 Then original_case(i) = temp.Item(1)
                        End If
                    End If
                End If
                If chkcase.Checked Then
                    casestring = db.db_group.datafind_caseon(i)
                    casemsg = "-independent"
                Else
                    casestring = db.db_group.datafind_caseoff(i)
                    casemsg = "-dependent"
                End If
                ' The on or off value replaces <case> in the matching change statement, which runs
                ' on the session.
                set_session_case(db.db_group.datafind_changecase(i), casestring)
            Next
            statmsg.Text = "Note: database session has been changed to use case" & casemsg & " search (" & casestring & ")"
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs the statement with &lt;case&gt; replaced by c; an empty statement does nothing and
    ''' errors are ignored.
    ''' </summary>
    Private Sub set_session_case(ByVal sql As String, ByVal c As String)
        'set database session case
        Try
            Dim rows As String
            If sql <> "" Then
                If dbug Then
                    mod_trace("dbafind>set session case", sql, c, "", "", "", "", "", "")
                End If
                rows = ""
                sql = Replace(sql, "<case>", c)
                SQLExecD(db, sql, True, rows, True, True, Nothing, 0, Nothing)
            End If
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Spreads up to four saved strings over the main box and the three extra boxes in order,
    ''' blanking boxes with no saved string.
    ''' </summary>
    Private Sub set_windowvalues_from_options()
        If datafindopt.SearchString.Count > 0 Then txtsearch.Text = datafindopt.SearchString.Item(1) Else txtsearch.Text = ""
        If datafindopt.SearchString.Count > 1 Then txts1.Text = datafindopt.SearchString.Item(2) Else txts1.Text = ""
        If datafindopt.SearchString.Count > 2 Then txts2.Text = datafindopt.SearchString.Item(3) Else txts2.Text = ""
        If datafindopt.SearchString.Count > 3 Then txts3.Text = datafindopt.SearchString.Item(4) Else txts3.Text = ""
        chkclear.Checked = datafindopt.ClearResults
        chkcase.Checked = datafindopt.CaseInsensitive
        comsearchtype.Text = datafindopt.SearchType
        rbor.Checked = datafindopt.ORSearch

    End Sub

    ''' <summary>
    ''' Blank boxes are skipped, so the strings close up: "a" in the main box and "b" in the second
    ''' extra box save as ("a","b") and later restore into the main and first extra box.
    ''' </summary>
    Private Sub set_options_from_windowvalues()
        Dim s As AQTDBGroup.datafind_column_type

        Try
            datafindopt.SearchString.Clear()
            If txtsearch.Text <> "" Then datafindopt.SearchString.Add(txtsearch.Text)
            If txts1.Text <> "" Then datafindopt.SearchString.Add(txts1.Text)
            If txts2.Text <> "" Then datafindopt.SearchString.Add(txts2.Text)
            If txts3.Text <> "" Then datafindopt.SearchString.Add(txts3.Text)

            datafindopt.ClearResults = chkclear.Checked
            datafindopt.CaseInsensitive = chkcase.Checked
            datafindopt.SearchType = comsearchtype.Text
            datafindopt.ORSearch = rbor.Checked

            ' Only column types checked in lsttypes are kept, and GenSearchSQL searches only
            ' columns matching one of them.
            datafindopt.ColTypes.Clear()
            For Each s In lsttypes.CheckedItems
                datafindopt.ColTypes.Add(s)
            Next

        Catch e As Exception

        End Try

    End Sub

    Private Sub menclose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menclose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Shows only tables where the last search found at least one row, hiding unsearched tables
    ''' too.
    ''' </summary>
    Private Sub menshow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menshow.Click
        Dim dr As DataRow
        Dim selected As Boolean
        Try
            For Each dr In xgtables.DataRows
                selected = False
                If dr.Cells(4).Value IsNot Nothing Then selected = CBool(dr.Cells(4).Value > 0)
                dr.Visible = selected
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub menshowa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menshowa.Click
        Dim dr As DataRow
        Try
            For Each dr In xgtables.DataRows
                dr.Visible = True
            Next
        Catch
        End Try

    End Sub

    Private Sub comabort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comabort.Click
        ' Sets the shared abort flag tested between tables and asks the database to cancel the
        ' running query.
        abort = True
        AbortQuery(db, comabort.Tag)
    End Sub

    Private Sub btnpause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnpause.Click
        ' The button text decides the action: "Resume" continues the search, otherwise it requests
        ' a pause.
        If btnpause.Text = "Resume" Then
            SearchTables(True)
        Else
            pause = True
        End If
    End Sub

    Private Sub menshowsel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menshowsel.Click
        Dim dr As DataRow
        Try
            For Each dr In xgtables.DataRows
                ' Shows only rows whose Select box is checked.
                dr.Visible = dr.Cells(0).Value
            Next
        Catch
        End Try
    End Sub
    Private Sub menshowsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menshowsearch.Click
        Dim dr As DataRow
        Try
            For Each dr In xgtables.DataRows
                ' Shows only tables that were searched, since a search always stores a row count.
                dr.Visible = CBool(dr.Cells(4).Value IsNot Nothing)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the names of the selected tables, one per line, to a file the user chooses and
    ''' remembers the path.
    ''' </summary>
    Private Sub mensavelist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensavelist.Click
        Dim selrows As Collection
        Dim tablelist As String
        Dim fn As String
        Dim dr As DataRow
        Try
            selrows = GridGetSelected(xgtables, False)
            tablelist = ""
            For Each dr In selrows
                tablelist = tablelist & dr.Cells(1).Value & vbCrLf
            Next
            'get filename
            fn = get_save_file_name(finddata_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Save Table List", "", True)
            If fn <> "" Then
                finddata_filename = fn
                save_file(fn, tablelist, False, True, False, False, False, False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks every table named in the chosen file, compared without case, unchecks all others,
    ''' then shows only the checked tables.
    ''' </summary>
    Private Sub menopenlist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menopenlist.Click
        Dim selrows As Collection
        Dim fn As String
        Dim r As DataRow
        Dim found As Boolean
        Try
            fn = get_open_file_name(finddata_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Open Table List", Nothing, "")
            If fn <> "" Then
                finddata_filename = fn
                selrows = read_file_lines(fn, "", 0)

                For Each r In xgtables.DataRows
                    found = False
                    For Each s As String In selrows
                        If StrComp(r.Cells(1).Value, s, CompareMethod.Text) = 0 Then
                            found = True
                            Exit For
                        End If
                    Next
                    r.Cells(0).Value = found
                Next
                'show only selected
                menshowsel_Click(Nothing, Nothing)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the column type list with the types of the chosen search type, all checked.
    ''' </summary>
    Private Sub comsearchtype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comsearchtype.SelectedIndexChanged
        Dim s As AQTDBGroup.datafind_column_type
        Dim sel As String = comsearchtype.SelectedItem
        lsttypes.Items.Clear()
        For Each s In db.db_group.datafind_types
            If StrComp(sel, s.searchtype, CompareMethod.Text) = 0 Then
                lsttypes.Items.Add(s, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a table row to its unsearched state: no result tab, no searched flag, empty counts,
    ''' result and colours.
    ''' </summary>
    Public Sub reset_row(ByVal dr As DataRow)
        dr.Tag = Nothing
        dr.Cells(1).Tag = Nothing  'clear searched indicator for row
        dr.Cells(3).Value = Nothing 'clear columns searched in cell 3
        dr.Cells(3).Tag = Nothing  'clear columns searched in cell 3
        dr.Cells(4).ResetBackColor() 'set background colour back to white
        dr.Cells(4).Value = Nothing  'clear rows found
        dr.Cells(5).Value = Nothing  'clear error message
        dr.Cells(5).ResetBackColor() 'set background colour back to white

    End Sub

    Private Sub mensql_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensql.Click
        If TypeOf xgtables.CurrentRow Is DataRow Then
            showsql(CType(xgtables.CurrentRow, DataRow))
        End If
    End Sub

    ''' <summary>
    ''' Shows the text stored in the Rows Found cell Tag as the table's search SQL; rows without it
    ''' show nothing.
    ''' </summary>
    Public Sub showsql(ByVal dr As DataRow)

        Try
            If dr Is Nothing Then Return
            Dim s As String = CStr(dr.Cells(4).Tag)
            If s IsNot Nothing Then
                Call msg_box(s, Me, "Search SQL for table " & dr.Cells(1).Value, True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            End If
        Catch e As Exception

        End Try

    End Sub

    Private Sub mencols_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mencols.Click
        If TypeOf xgtables.CurrentRow Is DataRow Then
            showcols(CType(xgtables.CurrentRow, DataRow))
        End If
    End Sub

    ''' <summary>
    ''' Lists the columns recorded for a table's last search in the detail dialog, with each
    ''' column's type, whether it was searched and any case warning.
    ''' </summary>
    Public Sub showcols(ByVal dr As DataRow)
        Dim search_types_used As Collection
        Dim gridcol As GridControl
        Dim row As DataRow
        Dim search_type As AQTDBGroup.datafind_columns_searched

        Try

            search_types_used = dr.Cells(3).Tag
            dbadetail.f = Nothing


            gridcol = dbadetail.xgDetail

            grid_setup_xg(gridcol, True, True, "simple")
            grid_setcols_xg(gridcol, "Column,Type,Searched?,Comments", _
                            "200,100,20,200", False, "s,s,b,s", "t,t,t,t", "", True, "", False, "")
            For Each search_type In search_types_used
                row = gridcol.DataRows.AddNew
                row.Cells(0).Value = search_type.colname
                row.Cells(1).Value = search_type.coltype
                row.Cells(2).Value = search_type.searched
                row.Cells(3).Value = search_type.comments
                row.EndEdit()
            Next
            dbadetail.ToolStripStatusLabel1.Text = ""
            dbadetail.Text = "Columns Searched in "
            dbadetail.xgDetail.Visible = True
            dbadetail.ec.Visible = False
            dbadetail.ShowDialog()
        Catch e1 As Exception
        End Try
    End Sub

    Private Sub menhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menhelp.Click
        show_help(1565, Me)
    End Sub

    Private Sub btnview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnview.Click
        Dim filename As String = txtreplacefile.Text
        ' The replace script is shown only if the file exists; otherwise the missing path is
        ' reported.
        If fileexists(filename, True) Then
            show_file(filename, Nothing, False)
        Else
            MsgBox("File """ & filename & """ does not exist")
        End If
    End Sub

    Private Sub btnsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel.Click
        Dim fn As String
        fn = get_save_file_name(txtreplacefile.Text, "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql", 2, "", "", True)
        If fn <> "" Then
            txtreplacefile.Text = fn
        End If
    End Sub

    Private Sub btnrun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrun.Click
        ' Runs the replace script file against this database.
        compare_run_resync_script(db, txtreplacefile.Text, Me)
    End Sub

    Private Sub chkrepl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkrepl.CheckedChanged
        ' The replace text and options can be edited only while replace is checked.
        txtreplace.Enabled = chkrepl.Checked
        pnlrepl.Enabled = chkrepl.Checked
    End Sub

    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Close()
    End Sub

End Class
