' Serves the SQL window's menus and grids: context menu choice by selection, wrapping of long SQL
' lines, explain parameters, grid refresh, rename, clear and totals, editor display toggles and
' small cursor helpers. Wrapping runs from menwrap60_Click, which splits the editor text into
' lines, passes each to wrapline and writes the rejoined result back around the text outside the
' part it took. For explain, do_expl_parm builds one parameter per numbered entry of
' dbg.explain_sql_parms, filling placeholders through do_expl_replace, and get_expl_rc later reads
' return code and error text from the same collection by the same numbers. Most grid actions work
' on the shared current_xg and current_grdSel, whose Tag holds the aqtsqlgridinfo with the grid's
' SQL and database.
Imports Xceed.Grid
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports aqtdbinterface
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the grid's context menu from the selection: ConGrid for a single cell, conselMultRel
    ''' for anything else; a Nothing selection leaves the menu as it is.
    ''' </summary>
    Private Sub ShowSelectionInfo(xg As GridControl, grdSel As GridSelection)
        Try
            If Not grdSel Is Nothing Then
                If grdSel.SingleCellSelected Then
                    Dim c As Cell = xg.CurrentCell
                    xg.ContextMenuStrip = ConGrid
                Else
                    xg.ContextMenuStrip = conselMultRel
                End If
            End If
        Catch ex As Exception
            ' Errors are reported to the user and not raised further.
            err_msg_simple("dbasql_new > ShowSelectionInfo: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        'Select Sum to show the sum of the selected cells
        ColSumCells(current_xg, current_grdSel)
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        ' Copy visible col names to SQL statement
        CopyColNamesToSQL()
    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        CopyCellValuesToSQL()
    End Sub

    ''' <summary>
    ''' Breaks one line into pieces of about wraplimit characters, each ending at the last space or
    ''' just after the last comma that lies outside '...' and "..." quotes and DBMS name delimiters.
    ''' Example with wraplimit 10 and "SELECT a, b FROM t": the space at 7, the comma at 9 (break
    ''' 10) and the space at 10 leave last_break 10, giving "SELECT a, " and then "b FROM t", which
    ''' fits and ends the loop.
    ''' </summary>
    Private Function wrapline(ByVal inline As String, ByVal wraplimit As Integer) As String
        'wrap a single line into several lines with, ie wraplimit of 60 chars
        On Error GoTo L0
        Const commentpref As String = "--"
        Dim exit_while As Boolean = False
        Dim s As String, i As Integer, ch As String, in_quotes As Boolean = False, in_quotes_double As Boolean = False
        Dim in_dbms_chars As Boolean = False
        Dim last_break As Long, newline As String = ""
        Dim addcomment As Boolean
        ' Decided once from the input line, so every continuation piece of a "--" comment line
        ' also gets the prefix.
        addcomment = Strings.Left(inline, 2) = commentpref
        While exit_while = False
            If Len(inline) <= wraplimit Then
                If addcomment Then If Strings.Left(inline, 2) <> commentpref Then inline = commentpref & inline
                newline = newline & inline & vbCrLf
                Exit While
            End If
            ' Quote state starts fresh for each piece, since the scan restarts at the beginning of
            ' the remaining text.
            in_quotes = False : in_quotes_double = False : in_dbms_chars = False
            last_break = 0

            ' Only the first wraplimit characters are scanned; a comma at position wraplimit gives
            ' a break of wraplimit+1, so a piece can run one character over the limit.
            For i = 1 To wraplimit
                ch = Mid(inline, i, 1)
                Select Case ch
                    Case "'"
                        in_quotes = Not in_quotes
                    Case """"
                        in_quotes_double = Not in_quotes_double
                    Case " "
                        If Not in_quotes And Not in_quotes_double And Not in_dbms_chars Then last_break = i
                    Case ","
                        ' The break goes after the comma, so the comma ends the current piece.
                        If Not in_quotes And Not in_quotes_double And Not in_dbms_chars Then last_break = i + 1
                    Case db.dbms_char_left
                        ' Identical left and right delimiters open and close the quoted name in turn.
                        in_dbms_chars = Not in_dbms_chars Or db.dbms_char_left <> db.dbms_char_right
                    ' Select Case takes the first matching branch, so this one runs only when the
                    ' right delimiter differs from the left.
                    Case db.dbms_char_right
                        in_dbms_chars = False
                End Select
            Next


            ' With no break point the rest of the line is written whole, even when longer than the
            ' limit, and the loop ends.
            If last_break = 0 Then
                s = inline : exit_while = True
            Else
                s = Strings.Left(inline, last_break)
                ' The remainder starts right after the break, so a space at the break stays at the
                ' end of the previous piece.
                inline = Mid(inline, last_break + 1)
            End If
            If addcomment Then If Strings.Left(s, 2) <> commentpref Then s = commentpref & s
            newline = newline & s & vbCrLf
        End While
        ' The closing line break is dropped so the caller decides whether the wrapped line ends
        ' with one.
        If Strings.Right(newline, 2) = vbCrLf Then
            Return Strings.Left(newline, Len(newline) - 2)
        Else
            Return newline
        End If
        Exit Function
' On an error the pieces built so far are returned.
L0:
        err_msg_simple("wrapline", Err(), "")
        Return newline
    End Function
    Private Sub menwrap60_Click(sender As Object, e As EventArgs) Handles menwrap60.Click

        Dim sqltext As String = "", newsql As String = "", wrapsize As Integer = 0
        Dim sqlparts() As String, sqllines As Long, linesget As Integer = 0
        Dim oneline As String, wrappos As Long, i As Integer
        Dim txtbefore As String = "", txtafter As String = "", stat As String = ""
        statsql.Text = "Parsing SQL - please wait"
        abort = False

        ' The wrap width comes from the saved options, default 60; anything below 20 or above 1000
        ' falls back to 60.
        wrapsize = Val(Get_Setting("Zalvitra", "Options", "wrapsize", "60", False))
        If wrapsize < 20 Or wrapsize > 1000 Then wrapsize = 60
        ' The menu caption shows the width actually used.
        menwrap60.Text = "Wrap to " & wrapsize & " chars"
        'Get the SQL 

        sqltext = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        ' Text before and after the part being wrapped is kept and put back unchanged around the
        ' result.
        GetTextBeforeAfter_Net(ec, txtbefore, txtafter)
        ' Split the SQL into an array of lines
        sqllines = count_char_long(sqltext, vbLf) + 1

        If sqllines > 32760 Then
            MsgBox("SQL text too large for this function") : Exit Sub
        End If
        ' The array is filled from index 1, matching the loop below.
        ReDim sqlparts(sqllines)
        linesget = splitup_line_simple(sqltext, vbCrLf, sqllines, sqlparts, False, False, False, False, "", False, False, False)

        ' Nothing was split, so the editor is left untouched.
        If 0% = linesget Then Exit Sub ' Nothing to do
        comabort.Enabled = True
        statsql.Text = "Wrapping SQL - please wait"
        newsql = ""
        ' Since the result is cut to wrappos-1 characters afterwards, wrappos marks one past the
        ' end of the text added so far.
        wrappos = 1
        ' The last line keeps its line break only where one follows it in the editor: the selection
        ' ends with a break, or ends at the end of a line that further lines follow.
        Dim breakafter As Boolean = sqltext.EndsWith(vbLf)
        If txtafter <> "" Then breakafter = breakafter Or ec.GetLineText(ec.Selection.Bottom.VirtualLine).Length < ec.Selection.Bottom.VirtualColumn
        For i = 1 To linesget
            ' Trailing blanks are removed so they don't count toward the width.
            sqlparts(i) = RTrim(sqlparts(i))
            oneline = wrapline(sqlparts(i), wrapsize)
            ' Lines are joined with CRLF; the last one gets it only when breakafter is set.
            If i < linesget Or breakafter Then oneline = oneline & vbCrLf
            addstring(newsql, oneline, wrappos)
            ' The abort flag is checked after each line, and DoEvents lets a click on the abort
            ' button be handled; on abort the editor keeps its old text.
            If abort Then statsql.Text = "Wrap aborted" : GoTo L0
            DoEvents()
        Next
        If wrappos > 1 Then
            newsql = Strings.Left(newsql, wrappos - 1)
        Else
            newsql = "" ' Ensure empty string
        End If
        ' The whole editor text is replaced and the caret goes to the start.
        ec.Text = txtbefore & newsql & txtafter
        ec.MoveToBeginning()
        If stat <> "" Then
            statsql.Text = stat
        Else
            statsql.Text = "SQL Wrapped"
        End If
' Reached on both normal end and abort, so the abort button is always disabled again.
L0:     comabort.Enabled = False
        Exit Sub

    End Sub
    ''' <summary>
    ''' Reads entry parmno as "direction,type,value". An empty entry adds nothing; "out" gives
    ''' parmptype 4 and marks sql_gotparms, "inout" gives 2, anything else 1.
    ''' </summary>
    Private Sub do_expl_parm(dbg As AQTDBGroup, ByVal parmno As Integer, ByVal sql As String, ByVal explainid As String, ByVal explain_tab As String, _
           ByVal queryparms As Collection)
        Dim p_explain() As String
        Dim p_str As String
        ReDim p_explain(3)
        p_str = dbg.explain_sql_parms(parmno)

        If p_str = "" Then Exit Sub
        Dim qp As aqtparminfo

        splitup_line_simple(p_str, ",", 3, p_explain, True, True, True, False, "", False, False, False)
        qp = New aqtparminfo
        Select Case LCase(p_explain(1))
            Case "out" ' output parm
                qp.parmptype = 4
                sql_gotparms(parmno) = -1
            Case "inout" ' input and output parm
                qp.parmptype = 2
            Case Else '"in" ' input only
                qp.parmptype = 1
        End Select
        ' The type text is turned into the parameter's type, precision and scale.
        col_type_full_rev(dbg, p_explain(2), qp.parmtype, qp.parmprec, qp.parmscale)
        qp.parmvalue = do_expl_replace(p_explain(3), sql, explainid, explain_tab)
        ' Parameters are appended in call order, so calling this for 1, 2, 3... keeps collection
        ' position equal to entry number, which get_expl_rc depends on.
        queryparms.Add(qp) ' Add parm as array
    End Sub
    ''' <summary>
    ''' Scans at most 20 entries, stopping at the first empty one; a fourth field of "&lt;rc&gt;" or
    ''' "&lt;errtext&gt;" (any case) names the parameter whose value is the return code or the error
    ''' text.
    ''' </summary>
    Private Sub get_expl_rc(ByVal dbg As AQTDBGroup, ByRef rc As Integer, ByRef sqlerr As String, ByVal queryparms As Collection)
        Dim p_explain() As String, i As Short
        Dim p_str As String
        ReDim p_explain(4)
        ' Both outputs start cleared, so entries without those tags give 0 and "".
        rc = 0 : sqlerr = ""
        For i = 1 To 20
            p_str = dbg.explain_sql_parms(i)
            If p_str = "" Then Exit Sub
            Dim qp As aqtparminfo
            'check if any of the output parms are an RC value or an error text value
            splitup_line_simple(p_str, ",", 4, p_explain, True, True, True, False, "", False, False, False)
            qp = queryparms.Item(i)
            Select Case LCase(p_explain(4))
                Case "<rc>"
                    ' Val turns a non-numeric value into 0.
                    rc = Val(qp.parmvalue)
                Case "<errtext>"
                    sqlerr = qp.parmvalue
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Fills placeholders in an explain statement: &lt;id&gt; and &lt;queryno&gt; both get the
    ''' explain id, &lt;user&gt; the DBMS user and &lt;schema&gt; the explain schema from the
    ''' options.
    ''' </summary>
    Private Function do_expl_replace(ByVal explainsql As String, ByVal sql As String, ByVal explainid As String, ByVal explain_tab As String) As String
        Dim tempsql As String
        tempsql = explainsql
        tempsql = Replace(tempsql, "<sql>", sql)
        tempsql = Replace(tempsql, "<id>", explainid)
        tempsql = Replace(tempsql, "<plantab>", explain_tab)
        ' for Oracle PLAN_TABLE
        tempsql = Replace(tempsql, "<queryno>", explainid)
        'db2 for 400 network or uow
        tempsql = Replace(tempsql, "<user>", db.dbms_user)
        tempsql = Replace(tempsql, "<schema>", get_db2390_explain_schema(db, opt.db2explain_schema(db)))
        Return tempsql
    End Function
    ''' <summary>
    ''' True only for aqt_type "D" or "3"; with no database the function ends without Return and so
    ''' yields False.
    ''' </summary>
    Private Function db2_button_visible() As Boolean

        If Not db Is Nothing Then
            Return db.aqt_type = "D" Or db.aqt_type = "3"
        End If
    End Function

    Private Sub menshowhex_Click(sender As Object, e As EventArgs) Handles menshowhex.Click
        show_hex_value = menshowhex.Checked
        If show_hex_value Then
            MsgBox("This will show the ascii value of the current character in the status-box at the bottom right", MsgBoxStyle.Information)
        End If
        ' Refreshes the status box at once so the new setting shows without moving the caret.
        ModEdit.CursorPositionChanged(ec, statcol4, show_hex_value)
    End Sub

    Private Sub RenameTab_Click(sender As Object, e As EventArgs) Handles menrename.Click
        'rename the current tab
        Try
            If tcgrid.SelectedTab Is Nothing Then
                Exit Sub
            End If
            ' The current caption goes to the rename dialog through dbarename_file, and the edited
            ' value is read back from it after the dialog closes.
            dbarename_file = GetCurrentTabCaption()
            dbarename.Text = "Rename Tab"

            dbarename.ShowDialog()
            tcgrid.SelectedTab.Text = set_tabcontrol_button_name(dbarename_file)
        Catch ex As Exception
            err_msg_simple("dbasql > RenameTab: ", ex.Message, "")
        End Try
    End Sub
    Private Sub ColVisibleIndexChanged(sender As Object, e As EventArgs)
        'Resets the selection in the grid
        If Not current_grdSel Is Nothing Then
            ' Any selection is cleared when a column moves.
            current_grdSel.ResetSelection()
        End If
    End Sub
    Private Sub DisplayMultipeGridsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisplayMultipeGridsToolStripMenuItem.Click
        ' Switch on/off show SQL as multiple grid formats 
        Try
            showMultipleGrids = Not showMultipleGrids
            DisplayMultipeGridsToolStripMenuItem.Checked = showMultipleGrids
            ' The toggle is saved right away under RunSQLMultGrids; any error is ignored.
            Save_Setting("Options", "RunSQLMultGrids", set_yn(showMultipleGrids, False), False, False, False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Puts the SQL stored with the current grid back into the editor, then selects that grid's
    ''' database in the dbslist box if it is still listed.
    ''' </summary>
    Private Sub RevertToThisSQL_Click(sender As Object, e As EventArgs) Handles menrevert.Click
        Dim aqtsqli As aqtsqlgridinfo
        Dim db_in_list As Boolean = False
        Try
            If current_xg Is Nothing Then
                Exit Sub
            End If
            aqtsqli = current_xg.Tag
            ec.Text = aqtsqli.grid_sql
            If ts.Items("dbslist") IsNot Nothing And aqtsqli.grid_queryinfo.db.name IsNot Nothing Then

                ' An empty database name counts as disconnected; the editor text has already been
                ' replaced by this point.
                If aqtsqli.grid_queryinfo.db.name = "" Then
                    MsgBox("You are no longer connected to this DB") : Exit Sub
                End If
                For Each item1 As ListItemObj In CType(ts.Items("dbslist"), ToolStripComboBox).Items
                    If item1.Value = aqtsqli.grid_queryinfo.db.name Then
                        db_in_list = True : Exit For
                    End If
                Next
                If db_in_list Then
                    If Not ts.Items("dbslist") Is Nothing Then ts.Items("dbslist").Text = aqtsqli.grid_queryinfo.db.name
                Else
                    MsgBox("You are no longer connected to this DB")
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbasql > RevertToThisSQL: ", ex.Message, "")
        End Try
    End Sub

    Private Sub menfilter_Click(sender As Object, e As EventArgs) Handles menfilter.Click
        filter_table()
    End Sub
    ''' <summary>
    ''' Every tab is cleared first and collected in a list, because TabPages.Clear removes them from
    ''' tcgrid; they are disposed only after removal.
    ''' </summary>
    Private Sub menClearGrids(sender As Object, e As EventArgs) Handles ClearAllGridsToolStripMenuItem.Click
        Try
            Dim tp As TabPage
            last_xg = Nothing
            Dim pages As New System.Collections.Generic.List(Of TabPage)
            For Each tp In tcgrid.TabPages
                ClearOneTab(tp)
                pages.Add(tp)
            Next
            tcgrid.SelectedTab = Nothing : last_tab_created = Nothing : tcgrid.TabPages.Clear()
            For Each tp In pages
                tp.Dispose()
            Next
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when the tab's Tag is a grid: clears it, detaches it from the tab, removes it from
    ''' the session when one exists, and disposes it last.
    ''' </summary>
    Private Sub ClearOneTab(tp As TabPage)
        Try

            If TypeOf tp.Tag Is GridControl Then
                Dim xg As GridControl = CType(tp.Tag, GridControl)
                xg.Clear()
                tp.Tag = Nothing : tp.Controls.Remove(xg)
                If Not sqlsess Is Nothing Then
                    SessionDeleteGrid(xg)
                End If
                xg.Dispose()
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub menSpecial_Click(sender As Object, e As EventArgs) Handles menSpecial.Click

        'Switches on/off the special attributes
        Try
            ' One flag drives all whitespace indicators and the menu tick together.
            specialCharacter = Not specialCharacter
            ec.ShowWhitespaces = specialCharacter
            ec.WhiteSpaceIndicators.ShowSpaces = specialCharacter
            ec.WhiteSpaceIndicators.ShowTabs = specialCharacter
            ec.WhiteSpaceIndicators.ShowNewLines = specialCharacter
            menSpecial.Checked = specialCharacter
        Catch ex As Exception
        End Try

    End Sub
    Private Sub menref_Click(sender As Object, e As EventArgs) Handles menref.Click
        RefreshGrid()
    End Sub
    ''' <summary>
    ''' Runs the grid's stored SQL again into the same grid, against the database found by its
    ''' stored name, reusing the query's qc and skipping the parameter dialog. Nothing happens while
    ''' a query runs, with no current grid, or when showdata is off.
    ''' </summary>
    Private Sub RefreshGrid()
        Try
            If runningquery Or current_xg Is Nothing Or showdata = False Then
                Exit Sub
            End If
            Dim aqtsqli As aqtsqlgridinfo, refresh_db As AQTDatabase
            Dim db_in_list As Boolean = False
            aqtsqli = current_xg.Tag
            refresh_db = get_db(aqtsqli.grid_dbname)
            If refresh_db Is Nothing Then
                MsgBox("You are no longer connected to " & aqtsqli.grid_dbname) : Exit Sub
            End If
            Dim Queryreq1 As New AQTQueryReq
            Queryreq1.qc = aqtsqli.grid_queryinfo.qc
            Queryreq1.show_parms_dialog = False
            Queryreq1.run_setparms = False
            do_sql(aqtsqli.grid_sql, "S", aqtsqli.grid_queryname, aqtsqli.grid_querytime, True, True, "", current_xg, refresh_db, False, Queryreq1)

            ' Totals are rebuilt after the rerun when the totals option is ticked.
            If mentotals.Checked Then
                grid_show_totals(current_xg, True, True)
            End If
        Catch ex As Exception
            err_msg_simple("dbasql.menref", ex.Message, "")
        End Try
    End Sub
    Private Sub menrefg_Click(sender As Object, e As EventArgs) Handles menrefg.Click
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Builds a message of each first-level submenu entry that has shortcut display text, one "text
    ''' shortcut" line per entry; deeper levels are not scanned.
    ''' </summary>
    Private Sub menuItems(ByVal collection As ToolStripItemCollection)
        Dim itemName, itemText As String
        Dim i As Integer
        Dim comItem As ToolStripMenuItem
        Dim strString As String = ""
        Dim tsKey1 As String
        For Each _item As ToolStripMenuItem In collection
            itemName = _item.Name
            itemText = _item.Text
            For i = 0 To _item.DropDownItems.Count - 1
                If TypeOf _item.DropDownItems(i) Is ToolStripMenuItem Then
                    comItem = _item.DropDownItems(i)
                    itemName = comItem.Name
                    itemText = comItem.Text
                    If itemText = "shortcut" Then itemText = itemText
                    tsKey1 = New KeysConverter().ConvertToString(comItem.ShortcutKeys)
                    Dim itemShortcuts As String = comItem.ShortcutKeyDisplayString
                    If itemShortcuts <> "" Then
                        strString = strString & comItem.Text & " " & itemShortcuts & vbCrLf
                    End If
                End If
            Next
        Next
        MsgBox(strString)

    End Sub
    Private Sub mencolg_Click(sender As Object, e As EventArgs) Handles mencolg.Click
        ' show column guide lines
        Try
            ' Guides need saved positions; without them the tick is left unchanged.
            If opt.SQL_ColumnGuides.value = "" Then
                MsgBox("You must first set the positions of the Column Guides with Options > Syntax Highlighting", MsgBoxStyle.Information) : Exit Sub
            End If
            mencolg.Checked = Not mencolg.Checked
            If mencolg.Checked Then
                ec_apply_column_guides(ec)
                ' The measuring font becomes a fresh copy of the editor font; the previous one is
                ' disposed unless it is the editor font itself.
                Dim oldFont As System.Drawing.Font = ec.ColumnGuidesMeasuringFont
                ec.ColumnGuidesMeasuringFont = New System.Drawing.Font(ec.Font.Name, ec.Font.Size, ec.Font.Style)
                If oldFont IsNot Nothing AndAlso oldFont IsNot ec.Font Then oldFont.Dispose()
            Else
                ec.ShowColumnGuides = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the shortcut dialog with the MDI parent's main menu and this window's name; Using
    ''' disposes the dialog afterwards.
    ''' </summary>
    Private Sub Shortcut(sender As Object, e As EventArgs) Handles menshortcut.Click
        'Shows the shortcuts menu 
        Try
            Using frm As New dbaShortcutKeys
                With frm
                    .menuname = windowname
                    .tsCol = DirectCast(MdiParent, dbamdi).MainMenu1.Items
                    .ShowDialog(MdiParent)
                End With
            End Using
        Catch ex As Exception
            err_msg_simple("dbasql > Shortcut: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' False when there is no database; the message is held back while a session is being opened.
    ''' </summary>
    Public Function check_database() As Boolean
        If db Is Nothing Then
            If OpeningSession = False Then
                MsgBox("No database connection", MsgBoxStyle.Exclamation) : Return False
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' False, with a hint, when no table has been found in the query.
    ''' </summary>
    Public Function check_dbasql_tab() As Boolean
        If dbasql_tab Is Nothing Then
            MsgBox("Could not find a table in your query. Hit F2 to scan your SQL for this.", MsgBoxStyle.Information) : Return False
        End If
        Return True
    End Function
    Private Sub mentotals_Click(sender As Object, e As EventArgs) Handles mentotals.Click
        Try
            mentotals.Checked = Not mentotals.Checked
            ' The tick decides whether totals are shown on the current grid.
            grid_show_totals(current_xg, mentotals.Checked, True)
        Catch
        End Try
    End Sub
    Private Sub mensqlmp_Click(sender As Object, e As EventArgs) Handles mensqlmp.Click
        Dim sqltext As String = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        ' Runs the editor's SQL with mode "MP" and no target grid or database.
        do_sql(sqltext, "MP", "", "", False, True, "", Nothing, Nothing, False, Nothing)
    End Sub
    ''' <summary>
    ''' Returns "" at column 0; Mid is 1-based and raises for a start below 1, which the Catch also
    ''' turns into "".
    ''' </summary>
    Private Function get_previous_char() As String
        Try
            Dim xtext As String = ec.GetLineText(ec.CurrentLine)
            If ec.CurrentColumn = 0 Then Return ""

            Return Mid(xtext, ec.CurrentColumn - 1, 1)
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the character at the position findnb gives, or "" when that is not positive, at
    ''' column 0 or on any error.
    ''' </summary>
    Private Function get_previous_nonblank_char() As String
        Dim xtext As String, xpos As Integer
        Try
            xtext = ec.GetLineText(ec.CurrentLine)
            If ec.CurrentColumn = 0 Then Return ""
            xpos = findnb(xtext, ec.CurrentColumn - 1, -1, False)
            If xpos > 0 Then Return Mid(xtext, xpos, 1)
            Return ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Empty text adds nothing; a missing image name uses a "blank" image registered first, and any
    ''' failure adds the text without an image.
    ''' </summary>
    Public Sub add_context_item(ByVal controller As IContextChoiceController, ByVal itemtext As String, ByVal imagename As String)
        ' Add an item of form text to the context menu, with the image given

        Try
            If itemtext = "" Then Exit Sub
            If imagename = "" Then
                imagename = "blank"
                AddContextImage(imagename)
            End If
            controller.Items.Add(itemtext, controller.Images(imagename))
        Catch
            controller.Items.Add(itemtext)
        End Try

    End Sub

    ''' <summary>
    ''' Drag selection runs only with the left button down, the option on and a cell as sender; the
    ''' current selection then extends to that cell and the context menu is picked again.
    ''' </summary>
    Private Sub xg_Cell_MouseMove(sender As Object, e As MouseEventArgs)

        Try
            'If the user is making an selection, holding down the left button, extend the selection
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If opt.enable_drag_select.value Then
                    If TypeOf sender Is Cell Then
                        Dim c As Cell = CType(sender, Cell)
                        Dim xg As GridControl = c.GridControl
                        If Not current_grdSel Is Nothing Then
                            current_grdSel.EndSelection(c)
                            ShowSelectionInfo(xg, current_grdSel)
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies selection colours to the selection object kept in each grid's info; an error stops
    ''' the loop for the tabs after it.
    ''' </summary>
    Public Sub SetSelectionColor()
        Dim tp As TabPage, xg As GridControl, xgi As aqtsqlgridinfo, grdsel As GridSelection
        Try
            For Each tp In tcgrid.TabPages
                If tp.Tag Is Nothing Then Continue For
                If TypeOf tp.Tag Is GridControl Then
                    xg = CType(tp.Tag, GridControl)
                    xgi = CType(xg.Tag, aqtsqlgridinfo)
                    grdsel = xgi.grdsel
                    grdsel.SetSelectionColors(True)
                End If
            Next
        Catch
        End Try

    End Sub
End Class
