' frmquery -code to create the search filter

Imports VB = Microsoft.VisualBasic
Imports Xceed.Grid
Imports Xceed.Editors
Imports System.ComponentModel
''' <summary>
''' Each grid row stands for one table column. Cell 0 holds the column name, cell 2 holds the
''' default operator, and from cell 3 onward there is one search column for each configured search
''' column. gen_sql turns these cells into a filter string in txtsql, and comok passes that string
''' to the owning data window f through frmquery_showdata. Grid row n always matches
''' tabinfo(slotno).cols(n + 1), because load_cols_xg adds rows in that collection's order.
''' </summary>
Friend Class frmquery
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Besides naming the table whose columns are loaded, this is compared with frmquery_tabname to
    ''' decide whether saved search specs are restored.
    ''' </summary>
    Public Tname As String 'This will be the name of the table

    Public db As AQTDatabase
    ''' <summary>
    ''' Slot in tabinfo returned by get_colinfo. A value of 0 means the column info was not found,
    ''' and the handlers test slotno &gt; 0 before reading tabinfo.
    ''' </summary>
    Private slotno As Short
    ''' <summary>
    ''' Owning data window. It may be Nothing, so every use checks it first, and closing this form
    ''' clears its showing_filter_window flag.
    ''' </summary>
    Public f As dbadata
    Public rowno As Short
    ''' <summary>
    ''' Caller code checked by comall and comok. "E" and "S" make those handlers also set
    ''' frmquery_query, with "*" standing for all rows.
    ''' </summary>
    Public comefrom As String
    ''' <summary>
    ''' A single text box is shared as editor and viewer by every search column. Its child button
    ''' opens the values list.
    ''' </summary>
    Dim wtb As New WinTextBox(EnhancedBorderStyle.None)
    Dim button_is_active As Boolean

    Dim m_previousCurrentCell As Cell

    ''' <summary>
    ''' Settings key under which the show-values preference is stored. chkshowvals_CheckedChanged
    ''' and get_showvals_setting both use it.
    ''' </summary>
    Const searchbuttons = "searchbuttons"

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only clears the owner's showing_filter_window flag. The reference in f itself is left in
    ''' place.
    ''' </summary>
    Sub detach_window()
        ' called from dbadata when it is closed
        ' only gets called when does comclear during showing_filter_window AND
        ' actual form has been closed while mid-way during searchbdy
        ' then will blank out old pointer here
        If f Is Nothing Then
            Exit Sub 'debug case
        End If
        f.showing_filter_window = False
    End Sub

    ''' <summary>
    ''' Each search column is one alternative. Its non-blank cells (one per table column) are joined
    ''' with "and", and the columns are joined with "or". For example, if Search1 has "A*" on name
    ''' and "&gt;3" on age and Search2 has "B" on name, the result has the shape "(name like 'A%'
    ''' and age&gt;3) or name='B'". The result goes into txtsql rather than being returned, and an
    ''' all-blank grid yields an empty filter.
    ''' </summary>
    Private Sub gen_sql()
        ' Creates the SQL filter statement based on parameters entered into the
        ' grid
        On Error GoTo err_label

        Dim orstr As String = ""
        Dim rn, cn As Short
        Dim eachand, eachstr As String

        'For column j = 3 to last column of xg
        For cn = 3 To xg.Columns.Count - 1
            eachstr = ""
            For rn = 0 To xg.DataRows.Count - 1
                ' Blank or whitespace-only cells contribute no condition to the group.
                If Trim(CStr(CType(xg.DataRows(rn), CellRow).Cells(cn).Value)) <> "" Then
                    eachand = gen_sql_one(rn, cn)
                    eachstr = concat(eachstr, eachand, " and ")
                End If
            Next rn

            If eachstr <> "" Then
                ' Parentheses keep an AND group intact inside the OR chain. The test is a text
                ' search for " and ", so a single clause that already contains " and ", such as a
                ' between range, is wrapped as well.
                If InStr(1, eachstr, " and ", CompareMethod.Text) > 0 Then
                    eachstr = "(" + eachstr + ")"
                End If
                orstr = concat(orstr, eachstr, " or ")
            End If

        Next cn

        txtsql.Text = orstr
        Exit Sub

' On error a message is shown and txtsql keeps its previous text.
err_label:
        err_msg_simple("frmquery_gensql", Err.Description)
    End Sub

    ''' <summary>
    ''' Builds the condition for one cell. The cell text is split on commas, each piece becomes one
    ''' condition on the column, and the pieces are joined with "or". rowno addresses both the grid
    ''' row and tabinfo column rowno + 1. Neither ByRef argument is modified.
    ''' </summary>
    Private Function gen_sql_one(ByRef rowno As Short, ByRef colno As Short) As String
        ' much like vdatabase getrecords section, but with edits from frmquery
        ' returns the SQL clause to include in the final frmquery SQL filter

        On Error GoTo err_label

        Dim eachstr, eachphrase, eachword, coltitle As String
        Dim whatfor_lit1, whatfor_lit2, tempword As String
        Dim tempout, negated As String
        Dim operator_, eachoperator As String
        Dim symbols As String
        Dim col_cbase, rown, symno As Short
        Dim orblank, newrange As Boolean

        whatfor_lit1 = ""
        whatfor_lit2 = ""
        eachstr = ""

        ' Column name from cell 0, formatted for this database, prefixes every condition built
        ' below.
        coltitle = format_col_name(db, CStr(CType(xg.DataRows(rowno), CellRow).Cells(0).Value))
        ' The base type code col_cbase drives how literals are unformatted and formatted for this
        ' column.
        With CType(tabinfo(slotno).cols(rowno + 1), column_type)
            col_cbase = col_type_rev(db.db_group, .type)
        End With
        ' Passed ByRef to unformat_literal below. When it comes back set, the "*"-to-LIKE
        ' conversion for character columns is skipped.
        orblank = False

        'which guid row are we after
        tempword = CStr(CType(xg.DataRows(rowno), CellRow).Cells(colno).Value)

        ' have we got multiple comma-delim phrases?
        words_count = splitup_line_simple(tempword, ",", 100, words)

        For rown = 1 To words_count
            newrange = False

            ' Each word is handled independently and contributes one "or" term to eachstr.
            eachword = words(rown)

            'Check for "not"
            If VB.Left(eachword, 3) = "not" And (Len(eachword) = 3 Or InStr(1, " <>=", Mid(eachword, 4, 1)) > 0) Then
                negated = "not "
                eachword = Trim(Mid(eachword, 4))
            Else
                negated = ""
            End If

            'Check for symbols
            symbols = "<>="
            operator_ = ""
            ' Strips up to two leading comparison symbols. ">=5" gives operator ">=" and word "5";
            ' a third symbol would stay in the word.
            For symno = 1 To 2
                If InStr(1, symbols, VB.Left(eachword, 1)) > 0 Then
                    operator_ = operator_ & VB.Left(eachword, 1)
                    eachword = Mid(eachword, 2)
                End If
            Next symno
            eachword = Trim(eachword)
            ' now have our simple condition with no symbol

            Select Case LCase(eachword)
                ' "blank" means comparison with an empty literal. It defaults to "=", and "not
                ' blank" is rewritten as "<>" with the negation dropped.
                Case "blank"
                    eachword = ""
                    If operator_ = "" Then
                        operator_ = "="
                    End If
                    If negated <> "" And operator_ = "=" Then
                        operator_ = "<>"
                        negated = ""
                    End If
                ' "null" skips all literal handling and jumps straight to joining, yielding " is
                ' null" or " is not null".
                Case "null"
                    eachphrase = " is " & negated & "null"
                    GoTo null_or_blank
            End Select

            ' pipe filters are exoptction, use literal as is into SQL
            If LCase(VB.Left(eachword, 4)) = "in (" Then
                eachphrase = " " & eachword
                GoTo null_or_blank
            End If

            ' A range such as "A to D" is split into its two ends, each unformatted separately.
            ' newrange then steers both type branches to a between clause.
            If findstring(eachword, 1, outlen, " to ", True) > 0 Then
                split_two(eachword, " to ", whatfor_lit1, whatfor_lit2)
                whatfor_lit1 = unformat_literal(db, col_cbase, whatfor_lit1)
                whatfor_lit2 = unformat_literal(db, col_cbase, whatfor_lit2)
                newrange = True
            End If

            ' The whole word is unformatted as well, but this value is only used when the word is
            ' not a range.
            eachword = unformat_literal(db, col_cbase, eachword, orblank)

            ' Open Column type in order to replace text that contains expressions such as "now, current, date" with tableinfo values ie "d-m-y etc.
            Select Case LCase(CType(xg.DataRows(rowno), GridElement).Tag)
                Case "c"
                    If newrange Then
                        eachphrase = negated & " between '" & whatfor_lit1 & "' and '" & whatfor_lit2 & "'"
                        GoTo null_or_blank
                    End If

                    ' An explicit operator skips the wildcard and negation rewriting, so ">ABC"
                    ' becomes ">'ABC'".
                    If operator_ <> "" Then
                        GoTo no_special_symbols
                    End If

                    'now we know operator_ is default "="
                    'Char with an asterix has to become LIKE/NOT LIKE
                    If Not orblank And InStr(eachword, "*") > 0 Then
                        eachphrase = negated & "like '" & Replace(eachword, "*", "%") & "'"
                        GoTo null_or_blank
                    End If

                    'but convert = to <> if negating
                    If negated <> "" Then
                        eachphrase = "<>'" & eachword & "'"
                    Else
                        eachphrase = "='" & eachword & "'"
                    End If

                    GoTo null_or_blank

no_special_symbols:
                    ' Reached only through the GoTo above, when the user typed an explicit
                    ' operator.
                    eachphrase = negated & operator_ & "'" & eachword & "'"

                ' Non-character types get their literals from format_literal. A missing operator
                ' defaults to "=", and a negated "=" becomes "<>".
                Case Else
                    If newrange Then
                        eachphrase = negated & " between " & format_literal(db, whatfor_lit1, col_cbase) & " and " & format_literal(db, whatfor_lit2, col_cbase)
                    Else
                        If operator_ = "" Or operator_ = "." Then
                            operator_ = "="
                        End If
                        If negated <> "" And operator_ = "=" Then
                            operator_ = "<>"
                            negated = ""
                        End If
                        eachphrase = format_literal(db, eachword, col_cbase)
                        ' When isnullstring reports the formatted literal as null, " is " replaces
                        ' the comparison operator.
                        If isnullstring(eachphrase) Then
                            operator_ = " is "
                        End If
                        eachphrase = negated & operator_ & eachphrase
                    End If
            End Select

            ' For s, t and d columns, the text "now" and "date" anywhere in the phrase is replaced
            ' by the database's current value formatted as a literal. "now" uses the row's own
            ' type letter, while "date" always uses "d".
            Select Case LCase(CType(xg.DataRows(rowno), GridElement).Tag)
                Case "s", "t", "d"
                    eachphrase = Replace(eachphrase, "now", format_literal(db, get_current_datetime(db, CStr(CType(xg.DataRows(rowno), GridElement).Tag)), col_cbase))
                    eachphrase = Replace(eachphrase, "date", format_literal(db, get_current_datetime(db, "d"), col_cbase))
            End Select

' Every path for a word ends here.
null_or_blank:
                ' Phrases starting with "n" (not ...) or "l" (like ...) need a space after the
                ' column name, giving "name like 'A%'". Phrases starting with an operator or a
                ' space are appended directly, giving "age>3".
                eachoperator = LCase(VB.Left(eachphrase, 1))
                If eachoperator = "n" Or eachoperator = "l" Then
                    tempout = coltitle & " " & eachphrase
                    eachstr = concat(eachstr, tempout, " or ")
                Else
                    eachstr = concat(eachstr, coltitle & eachphrase, " or ")
                End If

        Next rown 'next comma delim word

        'add braces if multiple ands
        If words_count > 1 Then
            gen_sql_one = "(" & eachstr & ")"
        Else
            gen_sql_one = eachstr
        End If
        Exit Function

err_label:
        ' The message is shown and the function exits without assigning a result for this cell.
        err_msg_simple("gen_sql_one", Err.Description)
        Exit Function

    End Function

    ''' <summary>
    ''' Adds one grid row per table column. It must run after setup_grid_xg, since it exits when the
    ''' grid has no columns yet.
    ''' </summary>
    Private Sub load_cols_xg()
        ' Sub to load column headings
        On Error GoTo err_label

        If xg.Columns.Count = 0 Then Exit Sub
        ' Looks up the table's column info and returns its tabinfo slot. The status label and
        ' abort button are passed so the lookup can report progress and be cancelled.
        slotno = get_colinfo(db, Tname, "", "", "", "", "", ToolStripStatusLabel1, comabort)

        ToolStripStatusLabel1.Text = "" ' Means message cleared by default

        If slotno = 0 Then Exit Sub 'can't find it

        'Create a row per column and load accordingly
        Dim cn As Short = 0
        Dim defaultop As String
        For Each ael As column_type In tabinfo(slotno).cols
            cn = cn + 1

            ' Adding the row and ending its edit at once commits an empty row, so it can be
            ' addressed by index straight after.
            With CType(xg.DataRows.AddNew, CellRow)
                .EndEdit()
            End With

            'Copy columns names across to xgrid
            CType(xg.DataRows(cn - 1), CellRow).Cells(0).Value = ael.Name

            'Store column SQL data type in row tag
            CType(xg.DataRows(cn - 1), GridElement).Tag = col_type2(col_type_rev(db.db_group, ael.type))

            ' Character columns default the Op cell to "contains", and all other types default to
            ' "=".
            Select Case CType(xg.DataRows(cn - 1), GridElement).Tag.ToString()
                Case "C"
                    'Char data type
                    defaultop = "contains"
                Case Else
                    defaultop = "="
            End Select
            CType(xg.DataRows(cn - 1), CellRow).Cells(2).Value = defaultop

        Next ael

        ' The slot was found but has no columns, so the last errmsg is shown in the status label.
        If tabinfo(slotno).cols.Count = 0 Then
            ToolStripStatusLabel1.Text = "Unable to find column info for " & Tname & " " & errmsg
        End If
        Exit Sub

err_label:
        err_msg_simple("frmquery_load_cols", Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refills the grid from frmquery_savespecs only when this is the same table that was last
    ''' saved, so rows line up with the same columns. saved index colno is written to cell colno + 2
    ''' for 1 to NumberTabSearchCols. Any exception is swallowed, and the grid is resized only if
    ''' nothing failed before that point.
    ''' </summary>
    Private Sub recall_saved_info()
        'Recalls column info saved in save_info() sub
        Try
            If Tname = frmquery_tabname Then
                Dim rowno, colno As Short
                'Run through each saved row
                For rowno = 0 To xg.DataRows.Count - 1
                    ' Run through each saved column
                    For colno = 1 To opt.NumberTabSearchCols.value
                        CType(xg.DataRows(rowno), CellRow).Cells(colno + 2).Value = frmquery_savespecs(rowno, colno)
                    Next colno
                Next rowno
            End If

            resize_grid_xg(xg)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies cell 2 onward (Op plus the search columns) of every row into frmquery_savespecs, with
    ''' saved index colno taken from cell colno + 2. It runs from comok, when focus is lost and when
    ''' the form closes.
    ''' </summary>
    Private Sub save_info()
        'Stores column info for later re-use
        On Error GoTo err_label

        Dim rowno As Short
        Dim colno As Short
        Dim Columns As Integer

        Columns = opt.NumberTabSearchCols.value

        If xg.DataRows.Count > 0 Then

            ' Recording the table name lets recall_saved_info know the saved rows belong to this
            ' table.
            frmquery_tabname = Tname
            'Run through each saved row
            ReDim frmquery_savespecs(xg.DataRows.Count, Columns)
            For rowno = 0 To xg.DataRows.Count - 1
                For colno = 0 To Columns
                    frmquery_savespecs(rowno, colno) = CStr(CType(xg.DataRows(rowno), CellRow).Cells(colno + 2).Value)
                Next colno
            Next rowno

        Else
            ' With no rows, the saved table name is cleared so nothing is restored next time.
            frmquery_tabname = ""

        End If

        Exit Sub

' Errors are ignored and nothing is saved.
err_label:

    End Sub

    ''' <summary>
    ''' Public entry point used to pre-fill a condition. It writes s into the first search cell of
    ''' the row whose trimmed name equals colname, then regenerates the SQL. When txtsql already has
    ''' text, nothing changes.
    ''' </summary>
    Sub set_condition(ByRef colname As String, ByRef s As String)
        ' sets condition for whatever the currently selected value in the guid

        On Error GoTo err_label
        Dim tempr As Short

        If txtsql.Text = "" Then
            For tempr = 0 To xg.DataRows.Count - 1
                If CType(xg.DataRows(tempr), CellRow).Cells(0).Value.ToString.Trim = colname Then


                    CType(xg.DataRows(tempr), CellRow).Cells(3).Value = s
                    CType(xg.DataRows(tempr), CellRow).Cells(3).EnterEdit()
                    Exit For
                End If
            Next
            resize_grid_xg(xg)
            gen_sql()

        Else

        End If
        Exit Sub

err_label:
        err_msg_simple("frmquery_setcond", Err.Description)
    End Sub

    Private Sub setup_grid_xg()
        Dim button1 As Button
        Try
            ' The three fixed columns (Column, Not and Op) come first. That is why search cells
            ' always start at index 3 elsewhere.
            grid_setup_xg(xg, True, True, "simple")
            grid_setcols_xg(xg, "Column,Not,Op", "120,50,50",
                             False, "s,s,s", "t,f,f", "t,f,f")

            Me.xg.Columns("Column").BackColor = Color.FromArgb(214, 219, 231)
            Me.ColumnManagerRow1.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False)
            Me.xg.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False)
            xg.ScrollBars = GridScrollBars.None  'no scrollbars


            Me.dataRowTemplate1.MinHeight = 20

            wtb.Name = "wtb1"
            wtb.Width = 60

            ' The "..." button becomes a child of wtb. The activation handlers fetch it as
            ' wtb.Controls(1), so it must stay at that index.
            button1 = New Windows.Forms.Button
            button1.Visible = False
            button1.Text = "..."
            button1.Width = 20
            button1.BackColor = Color.LightGray
            button1.Visible = False

            wtb.Controls.Add(button1)


            Dim c As Integer
            For c = 1 To opt.NumberTabSearchCols.value

                ' Search columns are named Search1, Search2 and so on. frmquery_Load relies on the
                ' name "Search1".
                Dim searchcol As Column = New Xceed.Grid.Column("Search" + c.ToString(), GetType(String))
                Me.xg.Columns.Add(searchcol)
                With searchcol

                    .ReadOnly = False
                    .Width = 80
                    .MinWidth = 80


                    ' Setting the editor object.
                    .CellEditorManager = New Xceed.Grid.Editors.TextEditor(wtb)
                    .CellViewerManager = New Xceed.Grid.Viewers.TextViewer(wtb)

                    AddHandler .CellEditorManager.ActivatingControl, AddressOf Me.CellEditorManager_ActivatingControl
                    AddHandler .CellEditorManager.DeactivatingControl, AddressOf Me.CellEditorManager_DeactivatingControl

                End With

            Next c

        Catch ex As Exception
            err_msg_simple("frmquery > setup_grid_xg: ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' On entering edit, the handler hooks text changes so the SQL is rebuilt on every keystroke.
    ''' The values button is shown and hooked only when chkshowvals is ticked.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)

        Dim button1 As Button = CType(CType(e.Control, WinTextBox).Controls(1), Button)
        Dim w As Xceed.Editors.WinTextBoxBase = CType(e.Control, WinTextBox)
        AddHandler w.TextBoxArea.TextChanged, AddressOf editor_TextChanged

        If chkshowvals.Checked = False Then
            button1.Visible = False
        Else
            button1.Visible = True
            AddHandler button1.Click, AddressOf Me.CellButtonClick
        End If


    End Sub

    ''' <summary>
    ''' Each keystroke is written into the current cell before gen_sql runs, because gen_sql reads
    ''' cell values rather than the editor text.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As Object, e As EventArgs)
        Dim temps = CType(sender, Xceed.Editors.TextBoxArea).Text
        xg.CurrentCell.Value = temps
        gen_sql()
    End Sub

    ''' <summary>
    ''' Undoes what the activating handler added, so repeated edits do not stack up handlers.
    ''' RemoveHandler on a handler that was never added does nothing.
    ''' </summary>
    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Dim button1 As Button = CType(CType(e.Control, WinTextBox).Controls(1), Button)
        button1.Visible = False
        RemoveHandler button1.Click, AddressOf Me.CellButtonClick

        Dim w As Xceed.Editors.WinTextBoxBase = CType(e.Control, WinTextBox)
        RemoveHandler w.TextBoxArea.TextChanged, AddressOf editor_TextChanged

    End Sub


    ''' <summary>
    ''' Must be called after Tname, db and f are set. The order matters: grid columns are built
    ''' first, rows are loaded into them, saved specs are restored onto those rows, and only then is
    ''' the SQL generated.
    ''' </summary>
    Public Sub setvars()
        On Error GoTo err_label
        ' Dictates what happens when form is opened

        'Turn List box off at startup and show the examples
        lstval.Visible = False
        txtexample.Visible = True

        ' The checkbox reflects the stored preference, which defaults to yes.
        chkshowvals.Checked = get_showvals_setting()

        setup_grid_xg()

        xg.BorderStyle = BorderStyle.None
        xg.SingleClickEdit = True

        load_cols_xg()

        ' resize columns
        recall_saved_info()

        gen_sql()

        'Set checkbox to saved value
        ckbCloseWindow.Checked = frmquery_CloseOnSearch

        Me.Text = "Search table " & Tname

        set_col_widths()

        Exit Sub

err_label:
        err_msg_simple("frmquery_setvars", Err.Description)
    End Sub

    ''' <summary>
    ''' Sets the shared abort flag and asks the database layer to stop the query identified by the
    ''' button's Tag.
    ''' </summary>
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        'quit wait/search

        abort = True
        AbortQuery(db, comabort.Tag)
    End Sub

    ''' <summary>
    ''' Runs an empty filter on the owner, which stands for all rows, then closes the form if
    ''' close-on-search is ticked.
    ''' </summary>
    Private Sub comall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comall.Click
        Try
            If comefrom = "E" Or comefrom = "S" Then
                'Entry screen searching, or saving options
                ' blank filters defaults to all
                frmquery_query = "*"
            End If

            If Not (f Is Nothing) Then
                ToolStripStatusLabel1.Text = "Displaying all rows...."
                'Run filter that equates to "ALL" clicked
                f.frmquery_showdata("")
                ToolStripStatusLabel1.Text = ""
            End If

            If ckbCloseWindow.Checked = True Then Me.Close()

        Catch ex As Exception
            'catch any general errors
            err_msg_simple("frmquery > comall_Click: ", ex.Message)
        End Try
    End Sub

    Private Sub comclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclear.Click
        'Destroy all current searches
        Try
            Dim rown, colno As Short

            ' Clears only one search column: the current one, or the first search column when the
            ' cursor is on Column, Not or Op.
            If xg.CurrentColumn Is Nothing OrElse xg.CurrentColumn.Index < 3 Then
                colno = 3
            Else
                colno = xg.CurrentColumn.Index
            End If

            ' Any active edit is ended first, so the open editor does not hold on to the text
            ' being cleared.
            If xg.CurrentCell IsNot Nothing AndAlso xg.CurrentCell.IsBeingEdited Then
                xg.CurrentCell.LeaveEdit(False)
            End If

            If colno < 3 Or colno > xg.Columns.Count - 1 Then Exit Sub
            For rown = 0 To xg.DataRows.Count - 1
                CType(xg.DataRows(rown), CellRow).Cells(colno).Value = ""
            Next

            set_col_widths()
            gen_sql()

        Catch ex As Exception
            err_msg_simple("frmquery > comclear_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the date picker for the current row's column. A chosen date is written into the
    ''' current cell as "=" plus the formatted literal.
    ''' </summary>
    Private Sub comdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdate.Click
        'Displays a calendar to populate a date field of the guid into your search
        On Error GoTo err_label

        Dim rowno As Integer
        ' rowno here is 0-based, so the column info is read at rowno + 1.
        rowno = xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow))
        dbadate.db = db

        Dim ael As column_type = tabinfo(slotno).cols.Item(rowno + 1)
        dbadate.colprecision = ael.len_Renamed
        dbadate.datatype = CStr(CType(xg.DataRows(rowno), GridElement).Tag)
        dbadate.indate = ""
        dbadate.ShowDialog()


        ' dbadate_result is filled by the dialog. An empty result means no date was picked, and
        ' the cell is left as it was.
        If dbadate_result <> "" Then
            xg.CurrentCell.Value = "=" & format_literal(db, dbadate_result, col_type_rev(db.db_group, ael.type), 0, True)
            resize_grid_xg(xg)
            gen_sql()
        End If
        'if no date selected, return blank



        Exit Sub

err_label:
        err_msg_simple("comdate_Click", Err.Description)
    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        On Error GoTo err_label

        Me.Close()


        Exit Sub

err_label:
        err_msg_simple("comexit_Click", Err.Description)
    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        show_help(58, Me)
    End Sub

    ''' <summary>
    ''' Publishes the current filter in the shared sqlfilter, saves the grid for reuse, and runs the
    ''' filter on the owner if one is attached.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        'save generated SQL so calling routine can run it

        On Error GoTo err_label

        sqlfilter = txtsql.Text

        save_info()

        If comefrom = "E" Or comefrom = "S" Then
            'from entry book (by data entry person), OR save seach (by admin)
            frmquery_query = sqlfilter
            ' For "E" and "S" callers, an empty filter is stored as "*" so it still means all
            ' rows.
            If frmquery_query = "" Then
                'If the current query returns no result then show all data instead.  This will unclutter the screen
                frmquery_query = "*"
            End If
        End If

        If Not (f Is Nothing) Then
            ToolStripStatusLabel1.Text = "Searching...."
            'Run filter based on guid entries
            f.frmquery_showdata(sqlfilter)
            ToolStripStatusLabel1.Text = ""
        End If

        If ckbCloseWindow.Checked = True Then
            Me.Close()
        End If

        Exit Sub

err_label:
        err_msg_simple("frmquery_comok", Err.Description)
    End Sub

    Private Sub frmquery_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        'What happens when the window loads
        Try
            ' Initialisation things common to every form
            MainMenuStrip = MainMenu1
            initialise_form(Me)

            init_menubar(MainMenu1)

            'What to do with the form each time it opens
            window_setpos_simple(Me, 3, 26, "SearchTable")

            ' Cleared on each load, so a window closed without OK or All leaves no stored query.
            frmquery_query = ""
            ckbCloseWindow.Checked = True


            ' Focus moves to the first search cell only when the grid already has a current cell.
            If Not xg Is Nothing Then
                If Not xg.CurrentCell Is Nothing Then
                    xg.CurrentCell = CType(xg.DataRows(0), CellRow).Cells("Search1")
                End If
            End If

        Catch ex As Exception
            'catch any general errors
            err_msg_simple("frmquery > frmquery_Load: ", ex.Message)
        End Try
    End Sub

    Private Sub frmquery_LostFocus(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        'Save information as leave form
        save_info()
    End Sub

    ''' <summary>
    ''' Saves the window position and grid specs, then tells the owner the filter window is gone and
    ''' brings the owner forward. Errors from Activate are ignored because of Resume Next.
    ''' </summary>
    Private Sub frmquery_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Store info when form is closed
        window_savepos_simple(Me, 3, 26)
        save_info()
        If Not (f Is Nothing) Then
            f.showing_filter_window = False
            On Error Resume Next
            f.Activate()
        End If

    End Sub

    ''' <summary>
    ''' Turns the list selection into the current cell's text. Each item is formatted as a literal
    ''' using the type code that CellButtonClick put in lstval.Tag. No selection gives an empty
    ''' cell, one selection gives the plain literal, and several give "in (a,b,...)", which
    ''' gen_sql_one copies verbatim.
    ''' </summary>
    Private Sub lstval_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstval.SelectedIndexChanged
        'When lstval value is selected put in guid and generate SQL
        Try

            Dim eachstr As String = ""
            Dim eachsel As String = ""
            Dim pointset As Short = 0
            Dim setstring As String = ""
            Dim c As Short = 0

            'If 1 value is selected insert it
            'If 0 leave blank
            'If more than 1 insert into "in ()" statement
            For Each k As Object In lstval.SelectedItems
                eachstr = format_literal(db, CStr(k), CType(lstval.Tag, Short), 0, True)
                eachsel = ","
                setstring = concat(setstring, eachstr, eachsel)
                c = c + 1
            Next k

            Select Case c
                Case 0
                    eachstr = ""
                Case 1
                    eachstr = setstring
                Case Else
                    eachstr = "in (" & setstring & ")"
            End Select

            xg.CurrentCell.Value = eachstr
            gen_sql()

        Catch ex As Exception
            err_msg_simple("frmquery > lstval_SelectedIndexChanged: ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A double-click applies the selection and then runs the OK path, so the filter is applied
    ''' straight away.
    ''' </summary>
    Private Sub lstval_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstval.DoubleClick
        'Populate and generate sql based on previous event
        lstval_SelectedIndexChanged(lstval, New System.EventArgs())
        comok_Click(comok, New System.EventArgs()) ' Generate sql
    End Sub


    ''' <summary>
    ''' Handles clicks on both clear menu items alongside their own handlers. It only resets widths
    ''' and regenerates the SQL; the clearing itself happens in those handlers.
    ''' </summary>
    Public Sub menclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menclear_0.Click, _menclear_1.Click
        'Respond to the clear menu option depending on guid selection
        set_col_widths()
        gen_sql()
    End Sub

    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        'Close the window
        Me.Close()
    End Sub

    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click

        show_help(58, Me)
    End Sub

    ''' <summary>
    ''' Shows the current column's name, formatted type and description in the status panels, and
    ''' chooses example text by the row's type letter. The date button is visible only for s, d and
    ''' t columns.
    ''' </summary>
    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        On Error GoTo err_label

        If xg.CurrentRow Is Nothing Then Exit Sub

        Dim coletc As String
        Dim ael As column_type

        If slotno > 0 And xg.DataRows.Count > 0 Then
            ' The 0-based grid row index plus one gives the tabinfo column.
            ael = tabinfo(slotno).cols(xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow)) + 1)
            statbarPanel1.Text = ael.Name
            statbarPanel2.Text = format_col_type(ael.type, ael.len_Renamed, ael.dscale)
            statbarPanel3.Text = ael.Desc
        End If

        ToolStripStatusLabel1.Text = ""

        'If dropdown box is open allow for multiple selection
        ' if default show text box
        lstval.Visible = False
        txtexample.Visible = True

        coletc = LCase(xg.CurrentRow.Tag)
        Select Case coletc
            Case "c"
                txtexample.Text = "Examples:" & vbCrLf &
                "ABC     - exactly ABC" & vbCrLf &
                "*ABC*   - contains ABC" & vbCrLf &
                "ABC*    - starts with ABC" & vbCrLf &
                "ABC,DEF - equals ABC or DEF" & vbCrLf &
                "ABC,*D  - ABC or starts with D" & vbCrLf &
                "A to D  - between A and D" & vbCrLf &
                "not ABC - does not contain ABC" & vbCrLf &
                "null    - is null" & vbCrLf &
                "blank   - is blank "

            Case "s", "d", "t"
                'Datetime
                txtexample.Text = "Examples:" & vbCrLf &
                                  "2004-06-20  - equal to date" & vbCrLf &
                                  ">2004-06-20 - more recent than" & vbCrLf &
                                  "now         - current datetime" & vbCrLf &
                                  "date        - current date" & vbCrLf &
                                  "xxx to yyy  - between dates" & vbCrLf &
                                  "or click on Select Date"
                'calendar select button is fully for date filters.

            Case Else
                'Integer
                txtexample.Text = "Examples:" & vbCrLf &
                                  "0       - equal zero" & vbCrLf &
                                  ">0      - greater than 0" & vbCrLf &
                                  "<=0     - less than or equal to 0" & vbCrLf &
                                  "0 to 6  - between 0 and 6" & vbCrLf &
                                  "=6,>20  - =6 or greater than 20" & vbCrLf &
                                  "not 7   - not 7" & vbCrLf &
                                  "null    - column is null"

        End Select

        comdate.Visible = coletc = "s" Or coletc = "d" Or coletc = "t"
        txtexample.Text = txtexample.Text & vbCrLf & "See Help (F1) for more info"

        Exit Sub

err_label:
        err_msg_simple("sg_RowColChange", Err.Description)
        Exit Sub

    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click

        If Len(ToolStripStatusLabel1.Text) > 30 Then
            msg_box(CStr(ToolStripStatusLabel1.Text), dbamdi)
        End If


    End Sub
    ''' <summary>
    ''' Mirrors xg_CurrentRowChanged but shows typefull as the type. It also shows the values button
    ''' only from column index 2 (Op and the search columns) onward, and hides the date button on
    ''' the first two columns.
    ''' </summary>
    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
        If xg.CurrentCell Is Nothing Then Exit Sub

        Dim coletc As String
        Dim ael As column_type

        If slotno > 0 And xg.DataRows.Count > 0 Then
            ael = tabinfo(slotno).cols(xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow)) + 1)
            statbarPanel1.Text = ael.Name
            statbarPanel2.Text = ael.typefull
            statbarPanel3.Text = ael.Desc
        End If

        ToolStripStatusLabel1.Text = ""


        'If dropdown box is open allow for multiple selection
        ' if default show text box
        lstval.Visible = False
        txtexample.Visible = True

        coletc = LCase(xg.CurrentRow.Tag)
        Select Case coletc
            Case "c"
                txtexample.Text = "Examples:" & vbCrLf &
                "ABC     - exactly ABC" & vbCrLf &
                "*ABC*   - contains ABC" & vbCrLf &
                "ABC*    - starts with ABC" & vbCrLf &
                "ABC,DEF - equals ABC or DEF" & vbCrLf &
                "ABC,*D  - ABC or starts with D" & vbCrLf &
                "A to D  - between A and D" & vbCrLf &
                "not ABC - does not contain ABC" & vbCrLf &
                "null    - is null" & vbCrLf &
                "blank   - is blank "

            Case "s", "d", "t"
                'Datetime
                txtexample.Text = "Examples:" & vbCrLf &
                                  "2004-06-20  - equal to date" & vbCrLf &
                                  ">2004-06-20 - more recent than" & vbCrLf &
                                  "now         - current datetime" & vbCrLf &
                                  "date        - current date" & vbCrLf &
                                  "xxx to yyy  - between dates" & vbCrLf &
                                  "or click on Select Date"
                'calendar select button is fully for date filters.

            Case Else
                'Integer
                txtexample.Text = "Examples:" & vbCrLf &
                                  "0       - equal zero" & vbCrLf &
                                  ">0      - greater than 0" & vbCrLf &
                                  "<=0     - less than or equal to 0" & vbCrLf &
                                  "0 to 6  - between 0 and 6" & vbCrLf &
                                  "=6,>20  - =6 or greater than 20" & vbCrLf &
                                  "not 7   - not 7" & vbCrLf &
                                  "null    - column is null"

        End Select

        comdate.Visible = coletc = "s" Or coletc = "d" Or coletc = "t"
        txtexample.Text = txtexample.Text & vbCrLf & "See Help (F1) for more info"

        ' For columns 2 and up, comdate keeps the visibility set just above from the type letter.
        If xg.CurrentColumn.Index >= 2 Then
            comGetValues.Visible = True
        Else
            comGetValues.Visible = False
            comdate.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' Loads distinct values of the current row's column into lstval, replacing the example text.
    ''' rowno here is already 1-based, so it indexes tabinfo directly.
    ''' </summary>
    Private Sub CellButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            'Get values clicked
            'make lstval appear and get values list

            If xg.Columns.Count < 3 Then Exit Sub
            If xg.DataRows.Count < 1 Then Exit Sub

            Dim rowno As Integer
            rowno = xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow)) + 1

            Dim colno As Short
            colno = xg.Columns.IndexOf(xg.CurrentColumn) + 1

            Dim ael As column_type = tabinfo(slotno).cols.Item(rowno)
            'get list of values in lstval and pipe into the cell editor

            'save col type so can unpipe in lstval_selectedindexchanged
            lstval.Visible = True
            ' The column's base type code is kept in lstval.Tag, so lstval_SelectedIndexChanged
            ' can format the picked values.
            lstval.Tag = col_type_rev(db.db_group, ael.type)

            txtexample.Visible = False

            'Show the abort button
            comabort.Visible = True
            comabort.Enabled = True
            get_vals(db, ael.Name, lstval, ToolStripStatusLabel1, comabort, Tname, "", 500, ael.type)
            'Hide the abort button once the values are loaded
            comabort.Visible = False

        Catch ex As Exception
            err_msg_simple("frmquery > CellButtonClick: ", ex.Message)

            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' The toolbar button shares the cell button's logic.
    ''' </summary>
    Private Sub comGetValues_Click(sender As Object, e As EventArgs) Handles comGetValues.Click
        CellButtonClick(sender, e)
    End Sub

    ''' <summary>
    ''' This menu item clears only the current search column, through comclear_Click.
    ''' </summary>
    Private Sub _menclear_1_Click(sender As Object, e As EventArgs) Handles _menclear_1.Click
        comclear_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Clears every search cell in every row, while leaving names and Op cells intact.
    ''' </summary>
    Private Sub _menclear_0_Click(sender As Object, e As EventArgs) Handles _menclear_0.Click
        'Clear all searches
        Try
            Dim coletc, rowno As Integer
            If xg.CurrentCell.IsBeingEdited Then
                xg.CurrentCell.LeaveEdit(False)
            End If

            For rowno = 0 To xg.DataRows.Count - 1
                For coletc = 3 To xg.Columns.Count - 1
                    CType(xg.DataRows(rowno), CellRow).Cells(coletc).Value = ""
                Next coletc
            Next

            resize_grid_xg(xg)
            gen_sql()

        Catch ex As Exception
            err_msg_simple("frmquery > _menclear_0_Click: ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears just the current cell and rebuilds the SQL.
    ''' </summary>
    Private Sub CurrentCellToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CurrentCellToolStripMenuItem.Click
        'Clear the current cell

        If xg.CurrentCell Is Nothing Then Exit Sub

        If xg.CurrentCell.IsBeingEdited Then
            xg.CurrentCell.LeaveEdit(False)
        End If

        xg.CurrentCell.Value = ""
        gen_sql()

    End Sub

    ''' <summary>
    ''' Stored in a shared variable, so setvars can restore it the next time the form opens.
    ''' </summary>
    Private Sub ckbCloseWindow_CheckedChanged(sender As Object, e As EventArgs) Handles ckbCloseWindow.CheckedChanged
        'Set the global variable so that it can be separately stored
        frmquery_CloseOnSearch = ckbCloseWindow.Checked()

    End Sub

    Private Sub set_col_widths()
        'Called from setvars, comclear and the clear menu
        Dim newcol_width As Long
        Dim ael As Xceed.Grid.Column
        Try
            ' Width is split six ways, and all columns are resized only when each share exceeds
            ' 100. For example, a 730-wide grid gives (730 - 10) / 6 = 120, so every column
            ' becomes 120 wide, while a 610-wide grid gives 100 and leaves widths unchanged.
            newcol_width = (xg.Width - 10) / 6 'For six columns

            If newcol_width > 100 Then
                'set new width for all columns
                For Each ael In xg.Columns
                    ael.Width = newcol_width
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the setting only when the checkbox differs from what is stored. Ticking deletes the
    ''' key so the default "y" applies again, and unticking stores "n".
    ''' </summary>
    Private Sub chkshowvals_CheckedChanged(sender As Object, e As EventArgs) Handles chkshowvals.CheckedChanged
        If get_showvals_setting() = chkshowvals.Checked Then
            'no need to change
            Exit Sub
        End If

        If chkshowvals.Checked Then
            Delete_Setting("Zalvitra", "Settings", searchbuttons, False)
        Else
            Save_Setting("Settings", searchbuttons, "n", False) 'store WITHOUT encoding only option so far is yes
        End If

    End Sub
    ''' <summary>
    ''' Reads the show-values preference, treating a missing key as "y".
    ''' </summary>
    Function get_showvals_setting() As Boolean
        Return is_yes(Get_Setting("Settings", searchbuttons, "y", False))
    End Function

End Class
