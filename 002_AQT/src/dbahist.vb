' Shows a file of past SQL runs in a read-only Xceed grid and lets the user filter, search, copy,
' purge and save it, or send a chosen statement back to a SQL window. history_read_xg parses the
' file into grid rows and collects database names for the database combo. Selecting a row runs
' get_entry_xg, which fills the shared SQLHist object through Set_SQLHist_xg and shows its SQL,
' result and status text. FilterEntries sets row visibility from the text filter, database combo
' and run-from menu ticks. write_history walks grid rows back through SQLHist to rewrite a file.
' setform must supply the calling SQL window before SQL can be returned to it.
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports Xceed.Grid.Reporting
Imports Xceed.Utils.Printing
Imports Xceed.Utils.Drawing


Friend Class dbahist
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL window supplied by setform; RetriveSQL writes the chosen SQL back into it and does
    ''' nothing while this is Nothing.
    ''' </summary>
    Dim dbasql_called As dbasql
    ''' <summary>
    ''' Query name and query time of the selected entry, copied from SQLHist by get_entry_xg and
    ''' passed to setvars when the SQL is reopened.
    ''' </summary>
    Dim queryname As String
    Dim querytime As String
    ''' <summary>
    ''' Upper-cased search text entered in menfind; menrfind compares it in text mode, so case does
    ''' not matter.
    ''' </summary>
    Dim fstring As String
    ''' <summary>
    ''' 1-based position, in sorted order, of the last match; menrfind resumes at the row after it,
    ''' and 0 means start from the top.
    ''' </summary>
    Dim fstart As Integer
    ''' <summary>
    ''' Scratch entry shared by all row-reading code: Set_SQLHist_xg overwrites it from one row, so
    ''' its fields describe only the most recently read row.
    ''' </summary>
    Dim SQLHist As New SQL_History
    Dim gridsel As GridSelection
    Dim history_file As String
    ''' <summary>
    ''' Set after the first delete so the reminder to save is shown once per form.
    ''' </summary>
    Dim savemsg As Boolean
    ''' <summary>
    ''' Set when the grid's sorted columns change; FormClosing then saves the column order.
    ''' </summary>
    Dim have_moved_cols As Boolean
    ''' <summary>
    ''' Empty means no entry is selected; copy, new window and retrieve all exit early then.
    ''' </summary>
    Dim histsql As String 'sql for copy
    ''' <summary>
    ''' "g" for the grid, "s" for txtsql, "r" for txtresult; mencopy_Click uses it to choose what to
    ''' copy.
    ''' </summary>
    Dim control_with_focus As String = ""
    ''' <summary>
    ''' Distinct database names, taken from the rows of the loaded file, that fill the cmbdbs filter
    ''' combo.
    ''' </summary>
    Dim dbcoll As Collection
    ''' <summary>
    ''' True while history_read_xg fills the grid, so get_entry_xg ignores the many row changes a
    ''' load causes.
    ''' </summary>
    Dim loading_grid As Boolean

    Private Sub setup_grid()
        Dim h As String
        Dim w As String
        Try

            grid_setup_xg(xgHist, True, True, "simple")
            ' Column positions are fixed and used by index elsewhere: 0 time, 1 database, 2 SQL
            ' text, 3 elapsed, 4 saved marker, 5 result, 6 query, 7 expl, 8 querytime, 9 full
            ' date-time text, 10 sequence, 11 key, 12 run from, 13 date.
            grid_setcols_xg(xgHist, "Time,Database,SQL Text,Elapsed,Saved,Result,query,expl,querytime,fulltime,seq,key,Run From,Date", "70,100,300,70,70,150,70,70,70,70,70,70,100,100", False, "s,s,s,n,s,s,s,s,s,s,i,s,s", "t,t,t,t,t,t,f,f,f,f,f,f,t", "", True, "", False, "")
            With xgHist
                .ReadOnly = True
                .SingleClickEdit = False
            End With
            'can move all cols if ReadOnly to false
            ColumnManagerRow1.AllowColumnReorder = True

            ' Each column header cell gets cmr_MouseDown, so clicking a header resets the grid
            ' selection helper.
            For Each c As Cell In grid_get_column_manager_row(xgHist).Cells
                AddHandler c.MouseDown, AddressOf cmr_MouseDown
            Next

        Catch ex As Exception
            h = "dbahist > setup_grid: "
            w = ex.Message
            Call err_msg_simple(h, w, "")
        End Try
    End Sub

    Public Sub setform(ByVal f As dbasql)
        dbasql_called = f
    End Sub

    ''' <summary>
    ''' Shows each row whose Run From cell is empty or matches a ticked source menu item and hides
    ''' the others, with the grid hidden during the pass. If no column is titled Run From, column 0
    ''' is compared. Any error jumps to nocols, which still makes the grid visible again.
    ''' </summary>
    Private Sub apply_filter_unused()

        On Error GoTo nocols

        'kept as hidden column with text of which button in toolbar has been used
        Dim disp As Boolean
        Dim cmp As String
        Dim r As DataRow
        Dim c As Integer = 0

        For Each ci As Xceed.Grid.Column In xgHist.Columns
            If ci.Title = "Run From" Then
                c = ci.Index
                Exit For
            End If
        Next

        xgHist.Visible = False
        For Each r In xgHist.DataRows
            cmp = CStr(r.Cells(c).Value)
            disp = False

            If cmp = "" Then disp = True
            If menrfrom(0).Checked And cmp = "SQL" Then disp = True
            If menrfrom(1).Checked And cmp = "Query Builder" Then disp = True
            If menrfrom(2).Checked And cmp = "Inline Edit" Then disp = True
            If menrfrom(3).Checked And cmp = "Row Update" Then disp = True
            If menrfrom(4).Checked And cmp = "Script" Then disp = True
            If menrfrom(5).Checked And cmp = "Search Table" Then disp = True
            If menrfrom(6).Checked And cmp = "Merge Table" Then disp = True

            r.Visible = disp
        Next r
        xgHist.Visible = True

        Exit Sub

nocols:
        xgHist.Visible = True


    End Sub

    Private Sub set_caption()
        Me.Text = "SQL History (" & history_file & ")"

    End Sub

    ''' <summary>
    ''' Copies one grid row into SQLHist field by field, finding SQL text by column title and the
    ''' rest by fixed index. It returns early when there are no columns, the row is Nothing, the SQL
    ''' cell is missing or has no value, or the row has 9 or fewer cells. After an early return the
    ''' fields not yet set keep values from the previously read row.
    ''' </summary>
    Private Sub Set_SQLHist_xg(ByRef r As DataRow) '22/08/2014 was entire grid
        'pick out entries from grid to set form vars - do it one entry at a time to prevent errors

        On Error GoTo on_err

        If xgHist.Columns.Count = 0 Then Exit Sub
        If r Is Nothing Then Exit Sub

        Dim v As Integer

        v = xgHist.Columns.IndexOf("SQL Text")
        If v < 0 Or v >= r.Cells.Count Then
            Exit Sub
        End If

        If r.Cells(xgHist.Columns.IndexOf("SQL Text")).Value Is Nothing Then
            Exit Sub
        End If
        SQLHist.sqltext = r.Cells(xgHist.Columns.IndexOf("SQL Text")).Value.ToString

        If r.Cells.Count <= 9 Then Exit Sub

        ' Column 9 holds the full date-time text read from the file; when it does not parse as a
        ' date, the current time is used.
        Dim s1 As String = r.Cells(9).Value.ToString
        If IsDate(s1) Then
            SQLHist.time = CDate(s1)
        Else
            SQLHist.time = Now
        End If

        If r.Cells(5).Value Is Nothing Then
            SQLHist.result = ""
        Else
            SQLHist.result = r.Cells(5).Value.ToString
        End If

        If r.Cells(3).Value Is Nothing Then
            ' An empty elapsed cell, which history_read_xg leaves for non-numeric values, is
            ' stored as "0".
            SQLHist.elapsed = CStr(0)
        Else
            SQLHist.elapsed = r.Cells(3).Value.ToString
        End If

        ' The saved-result file name is kept in the Tag of column 4, set by history_read_xg when a
        ' save line matches this row's key; the cell's visible value is blank.
        SQLHist.savedas = CStr(r.Cells(4).Tag)
        SQLHist.query = r.Cells(6).Value.ToString
        SQLHist.querytime = r.Cells(8).Value.ToString
        SQLHist.dbs = r.Cells(1).Value.ToString
        SQLHist.expl = r.Cells(7).Value.ToString
        SQLHist.runfrom = r.Cells(12).Value.ToString
        SQLHist.key = r.Cells(11).Value.ToString

        Exit Sub
on_err:
        ' Fields assigned before the failing cell keep their new values in SQLHist.
        Call err_msg_simple("set_sqlhist", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Rewrites fname with the last numentries rows in grid storage order, not the sorted view: one
    ''' SQLHist.To_String line per row, followed by a save line when that row has a saved result.
    ''' Example: 250 rows and numentries 100 give st = 151, so rows 151 to 250 are written;
    ''' numentries 0 gives st = 251 and an empty file.
    ''' </summary>
    Private Sub write_history(ByRef fname As String, ByRef numentries As Integer)

        'from file menu save or save as, or purge history
        'fname = filename - if blank - use dbasql.history_file
        On Error GoTo write_history_err

        Dim i As Integer
        Dim s As String
        Dim hw As System.IO.StreamWriter
        Dim num As Integer
        Dim n As Integer
        Dim st As Integer
        Dim tt As String

        Cursor.Current = Cursors.WaitCursor

        num = numentries
        ' num is only used in the confirmation message, capped at the row count.
        If numentries > xgHist.DataRows.Count Then num = xgHist.DataRows.Count

        tt = Space(1000)
        n = 1

        ' False overwrites rather than appends, and the text is written as UTF-16 Unicode.
        hw = My.Computer.FileSystem.OpenTextFileWriter(fname, False, System.Text.Encoding.Unicode)
        st = xgHist.DataRows.Count - numentries + 1
        If st < 1 Then st = 1
        For i = st To xgHist.DataRows.Count
            Dim r As DataRow = xgHist.DataRows.Item(i - 1)
            Call Set_SQLHist_xg(r)
            s = SQLHist.To_String(opt.hist_sql_length.value)
            hw.WriteLine(s)
            ' The save line is written straight after its entry, which history_read_xg needs,
            ' since a save line only marks rows already read.
            If SQLHist.savedas <> "" Then
                s = history_savedas_tostring(SQLHist.key, SQLHist.savedas)
                hw.WriteLine(s)
            End If
        Next

        tt = Trim(tt)

        Cursor.Current = Cursors.Default
        hw.Close()
        MsgBox(num & " entries written to " & fname, MsgBoxStyle.Information)
        ' Clears the detail boxes when the grid has no rows.
        If xgHist.DataRows.Count < 1 Then
            txtresult.Text = ""
            txtsql.Text = ""
        End If

        Exit Sub

write_history_err:
        Call err_msg_simple("write_history", Err.Description, "")
    End Sub

    Private Sub comcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcopy.Click
        Call do_copy(histsql, ToolStripStatusLabel1)

    End Sub

    ''' <summary>
    ''' Opens a new SQL window holding the selected SQL and the database named in the current row,
    ''' then closes history. If no connected database has that name, the user is told and db is
    ''' passed as Nothing.
    ''' </summary>
    Private Sub comnew_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles comnew.Click

        On Error GoTo hist_new_err
        Dim newchild As dbasql
        Dim s As String
        Dim db As AQTDatabase

        If Len(histsql) = 0 Then Exit Sub

        newchild = dbamdi.getsqlform(True, True)
        ' getsqlform may return no window, in which case nothing is opened and history stays open.
        If newchild Is Nothing Then Exit Sub

        With xgHist
            Call Set_SQLHist_xg(.CurrentRow)
        End With

        s = SQLHist.dbs
        db = Databases.GetDBWithName(s)
        If db Is Nothing Then
            MsgBox("Note: cannot set database to " & s & " as you are not connected to this database")
        End If

        newchild.setvars(histsql, db, "", "", "", queryname, querytime, False, True, True, 0, False, opt.sql_parse_on_open_query(db))
        If newchild.lsttab.Items.Count > 0 Then newchild.lsttab.SelectedIndex = 0
        Me.Close()

        Exit Sub

hist_new_err:
        Call err_msg_simple("hist_new", Err.Description, "")
    End Sub

    Private Sub comret_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comret.Click
        Call RetriveSQL()
    End Sub

    ''' <summary>
    ''' Sends the selected SQL back into the calling SQL window with that window's current database,
    ''' sets the global dbahist_return flag and closes. Nothing happens when no SQL is selected, no
    ''' caller was set by setform, or check_file_save returns True.
    ''' </summary>
    Private Sub RetriveSQL()

        Try
            If Len(histsql) = 0 Then Exit Sub
            If dbasql_called Is Nothing Then Exit Sub
            '25/01/2017 5.5.2.2 check if there are unsaved changes to sql window - and prompt if so
            If dbasql_called.check_file_save() Then Exit Sub
            dbasql_called.setvars(histsql, dbasql_called.db, "", "", "", queryname, querytime, False, False, True, 0, False, opt.sql_parse_on_open_query(dbasql_called.db))
            dbahist_return = True
            Me.Close()
        Catch ex As Exception
            Call err_msg_simple("dbahist > comret_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the saved result file recorded for the entry last read into SQLHist and closes the
    ''' form. With no saved file it does nothing and the form stays open.
    ''' </summary>
    Private Sub RetrieveHistory()
        'must be called from show history button or from open Saved Result menu option


        If SQLHist.savedas <> "" Then
            Call show_saved_results(SQLHist.savedas, ToolStripStatusLabel1, False, False)
            Me.Close()
        End If

    End Sub


    Private Sub comx_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comx.Click
        Me.Close()
    End Sub

    Private Sub dbahist_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Column order is only saved when sorting changed during this session.
        If have_moved_cols Then history_save_column_order(xgHist)
    End Sub

    ''' <summary>
    ''' Restores window and splitter positions, builds the columns, applies the saved column order
    ''' and reads the default history file. It then ticks the run-from menu items from
    ''' hist_show_sql, filters if any are unticked, and creates the selection helper last. Any error
    ''' jumps to the handler and skips the remaining steps.
    ''' </summary>
    Private Sub dbahist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo dbahist_Load_err

        Dim w As Short

        Call initialise_form(Me, False)

        Call window_setpos_simple(Me, 3, 28, "History", True, False, 0, 0, 0, 0, False, False)

        Dim section As String = "Screen Positions v11"
        Dim setting As String = "HistoryDiv"
        ' Stored as "splitter2,splitter1" by dbahist_FormClosed; text that CInt cannot convert
        ' jumps to the error handler and the rest of the load is skipped.
        Dim ss As String = Get_Setting(section, setting, "", False, False)
        If ss <> "" Then
            Dim ah As String = ""
            Dim sh As String = ""
            split_two(ss, ",", ah, sh, True)
            SplitContainer2.SplitterDistance = CInt(ah)
            SplitContainer1.SplitterDistance = CInt(sh)
        End If

        histsql = ""
        history_file = history_filename_new
        Call set_caption()
        savemsg = False

        If dbug Then Call mod_trace("hist_load1", "", "", "", "", "", "", "", "")
        ' Columns and rows are emptied before setup_grid defines the columns.
        xgHist.Columns.Clear()
        xgHist.DataRows.Clear()
        Call setup_grid()
        Call history_set_column_order(xgHist)
        txtfilter.Text = "Filter entries"
        dbahist_return = False

        If dbug Then Call mod_trace("hist_load2", "", "", "", "", "", "", "", "")
        Call init_menubar(MainMenu1)

        Call set_menu_image(menopen, "open")
        Call set_menu_image(mensave, "save")
        Call set_menu_image(menprintscreen, "print")
        Call set_menu_image(menfind, "find")
        Call set_menu_image(menhelp, "help")
        If dbug Then Call mod_trace("hist_load3", "", "", "", "", "", "", "", "")
        ' SQLHistory is a shared object, created here if nothing has made it yet.
        If SQLHistory Is Nothing Then SQLHistory = New SQL_History()
        Call history_read_xg(history_file, xgHist, ToolStripStatusLabel1)
        If dbug Then Call mod_trace("hist_load4", "", "", "", "", "", "", "", "")

        ' hist_show_sql holds one '1' or '0' per run-from menu item by tag index; empty is treated
        ' as all shown. For example "101111" unticks item 1, Query Builder, and so triggers
        ' filtering. Only the first six are read here, so menmerge keeps its designer state.
        If hist_show_sql = "" Then hist_show_sql = "111111"
        For w = 0 To 5 '16/09/2015 can only set 1st 6
            menrfrom(w).Checked = Mid(hist_show_sql, w + 1, 1) = "1"
        Next
        If hist_show_sql <> "111111" Then Call FilterEntries()

        If Not IsLicensed() Then comnew.Enabled = False
        getsavedquery = ""
        ' gridsel is created last, so xgHist_CurrentCellChanged and cmr_MouseDown, which check for
        ' Nothing, do nothing during the earlier load steps.
        gridsel = New GridSelection(False)
        gridsel.SetGrid(xgHist)
        gridsel.StartSel()
        Exit Sub
dbahist_Load_err:
        Call err_msg_simple("hist_load", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Reads the row into SQLHist and shows its SQL, result and a status line with time, database,
    ''' short query name and saved file. It is skipped while loading_grid is set.
    ''' </summary>
    Private Sub get_entry_xg(ByVal r As DataRow)
        On Error GoTo gete
        If loading_grid Then Exit Sub
        Call Set_SQLHist_xg(r)

        histsql = SQLHist.sqltext
        ' SQL with no CRLF at all has each bare LF turned into CRLF so the text box shows line
        ' breaks; for example "a LF b" becomes "a CRLF b". Text that already contains a CRLF is
        ' shown unchanged.
        If InStr(histsql, vbCrLf) = 0 Then
            txtsql.Text = Replace(SQLHist.sqltext, Chr(10), vbCrLf)
        Else
            txtsql.Text = SQLHist.sqltext
        End If
        txtresult.Text = SQLHist.result
        queryname = SQLHist.query
        querytime = SQLHist.querytime
        ToolStripStatusLabel1.Text = "Query run on " & SQLHist.time.ToString("HH:mm (dd MMM)") & " against database " & SQLHist.dbs
        If SQLHist.query <> "" Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & ". Query: " & get_short_queryname(SQLHist.query)
        If SQLHist.savedas <> "" Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & ".  (Note: query results saved to " & SQLHist.savedas & ")"

        Exit Sub
gete:
        Call err_msg_simple("get_entry_xg", Err.Description, "")

    End Sub

   
    ''' <summary>
    ''' Saves the window position and splitter distances only while the form is taller than 100
    ''' pixels.
    ''' </summary>
    Private Sub dbahist_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If Me.Height > 100 Then 'fails to record when app has been closed.
                Call window_savepos_simple(Me, 3, 28, False, 0, 0)

                Dim s As String = CStr(txtsql.Height) & "," & CStr(txtresult.Height)
                ' Saved as "SplitContainer2,SplitContainer1" distances, the order dbahist_Load
                ' reads them back.
                s = CStr(SplitContainer2.SplitterDistance) & "," & CStr(SplitContainer1.SplitterDistance)
                Save_Setting("Screen Positions v11", "HistoryDiv", s, False, False, False)
            End If
        Catch ex As Exception
            Call err_msg_simple("dbahist > FormClosed: ", ex.Message, "")
        End Try

    End Sub

    Public Sub menclose_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes the current row from the grid only; the file is unchanged until File &gt; Save,
    ''' which this enables. Errors are ignored by Resume Next.
    ''' </summary>
    Public Sub mendel_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mendel.Click

        On Error Resume Next
        If xgHist.CurrentRow Is Nothing Then Exit Sub
        Dim r As DataRow = xgHist.CurrentRow
        xgHist.DataRows.Remove(r)

        If savemsg = False Then
            MsgBox("Note: to save your changes, hit File > Save")
            savemsg = True
        End If
        '26/12/2016 was savehist.enabled=true but missing
        mensav.Enabled = True
    End Sub

    Public Sub menfind_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles menfind.Click
        Try
            ' Clearing or cancelling the input leaves find-next disabled; a non-empty string
            ' restarts the search from the top of the sorted order.
            fstring = UCase(InputBox("Enter text to find."))
            If Len(fstring) > 0 Then
                fstart = 0
                menrfind.Enabled = True
                Call menrfind_Click(menrfind, New System.EventArgs())
            Else
                menrfind.Enabled = False
            End If
        Catch ex As Exception
            Call err_msg_simple("dbahist > menfind_Click: ", ex.Message, "")
        End Try
    End Sub

    Public Sub menoptoins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menoptoins.Click
        Try
            ' Opens the options dialog on its history tab with no database selected.
            opt_flag = "N"
            dbaoptions.start_tab = "hist"
            dbaoptions.db = Nothing
            dbaoptions.ShowDialog()
        Catch ex As Exception
            Call err_msg_simple("dbahist > menoptoins_Click: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Toggles the menu item named by the sender's tag, rebuilds hist_show_sql from items 0 to 6
    ''' and refilters. Example: with all seven ticked, clicking the item tagged 1 gives "1011111".
    ''' Val of a missing or non-numeric tag gives 0, which toggles the SQL item.
    ''' </summary>
    Public Sub menrfrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles _menrfrom_0.Click, _menrfrom_1.Click, _menrfrom_2.Click, _menrfrom_3.Click, _menrfrom_4.Click, _menrfrom_5.Click, menmerge.Click

        On Error GoTo bad_menrfrom
        Dim Index As Short
        '17/08/2006
        'now one list of sources with time range saying which sources to retrieve

        Index = CShort(Val(eventSender.tag))
        menrfrom(Index).Checked = Not menrfrom(Index).Checked
        hist_show_sql = ""
        '16/09/2015 can only set 1st 6
        For c As Integer = 0 To 6
            ' IIf gives 1 or 0, which is appended as the character "1" or "0".
            hist_show_sql = hist_show_sql & IIf(menrfrom(CShort(c)).Checked, 1, 0)
        Next

        FilterEntries()

        Exit Sub
bad_menrfrom:
        Call err_msg_simple("hist_menfrom", Err.Description, "")
    End Sub

    Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Dim h As Integer = 66
        Call show_help(h, Me)
    End Sub

    ''' <summary>
    ''' Lets the user pick a history file; IsDLFile names are first fetched through
    ''' DLGetFileFromRepository, and any error text stops the open. The grid is rebuilt and
    ''' reloaded, and Save is disabled because the grid now matches the file.
    ''' </summary>
    Public Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click

        On Error GoTo menopen_Click_err

        Dim fname As String
        fname = get_open_file_name(history_filename_new, "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", 1, "Select History File", Nothing, "")

        If fname = "" Then Exit Sub
        If IsDLFile(fname) Then
            fname = DLGetFileFromRepository(fname, errmsg, False)
            If errmsg <> "" Then
                MsgBox(errmsg)
                Exit Sub
            End If
        End If
        history_file = fname
        Call set_caption()
        Call setup_grid()
        Call history_set_column_order(xgHist)

        Call history_read_xg(history_file, xgHist, ToolStripStatusLabel1)
        mensav.Enabled = False
        If xgHist.DataRows.Count < 1 Then
            txtresult.Text = ""
            txtsql.Text = ""
            histsql = ""
        End If
        Exit Sub

menopen_Click_err:
        Call err_msg_simple("menopen", Err.Description, "")
    End Sub

	''' <summary>
	''' Replaces the grid contents with entries parsed from fname. Lines starting with an apostrophe
	''' and blank lines are skipped, and each other line is split on Chr(3) into f(0) to f(11). A
	''' line whose second field is "save" marks earlier rows with a matching key as having saved
	''' results. Any other line with non-blank SQL in f(5) becomes a row. Afterwards the rows are
	''' sorted by sequence, the last row is made current and shown, and the database combo is
	''' refilled.
	''' </summary>
	Private Sub history_read_xg(ByRef fname As String, ByRef xg As GridControl, ByRef stat As ToolStripStatusLabel)

		Dim c As String 'one line read from file
		Dim a As Integer 'count of rows displayed
		Dim d As Date
		Dim b As Integer
        Dim e, f() As String
        Dim coll As Collection
        ReDim f(11)
        Dim timstr As String
        Dim datstr As String

        Try
            loading_grid = True
            'users only have option to display by history file - so no need to test
            'fill grid with existing contents of SQLHistory.n()
            'If filtered, then set display to false from this
            If dbcoll Is Nothing Then dbcoll = New Collection
            ' dbcoll is cleared so the combo lists only databases found in this file.
            dbcoll.Clear()
            xg.DataRows.Clear()

            a = 0
            d = Date.FromOADate(0)
            b = 0
            c = ""
            Call init_array(f)
            If dbug Then Call mod_trace("hist_read_start", fname, "", "", "", "", "", "", "")

            coll = read_file_lines(fname, "", 0)

            a = 0

            xg.Visible = False
            For Each c In coll
                If Mid(c, 1, 1) <> "'" Then
                    If Trim(c) = "" Then Continue For

                    ' Entry fields: f(1) date-time, f(2) elapsed, f(3) result, f(5) SQL, f(6)
                    ' database, f(7) query, f(8) expl, f(9) querytime, f(10) key, f(11) run from.
                    ' On a save line, f(2) is the key and f(3) the saved file.
                    splitup_line_simple(c, Chr(3), 11, f, True, True, False, False, "", False, False, False)

                    'first version had 9 cols - second part of date time, status, user
                    If f(1) = "save" Then
                        'id is empty often with dups
                        If f(2) <> "" And InStr(f(2), " ") = 0 Then
                            For Each r As DataRow In xg.DataRows
                                If r.Cells(11).Value = f(2) Then
                                    ' The image from dbamdi.imagetab marks the cell, the Tag
                                    ' carries the saved file name for Set_SQLHist_xg, and the
                                    ' value is blanked.
                                    r.Cells(4).BackgroundImage = dbamdi.imagetab.Images("grd")
                                    r.Cells(4).BackgroundImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
                                    r.Cells(4).Tag = f(3)
                                    r.Cells(4).Value = ""
                                End If
                            Next
                        End If
                    Else
                        ' Entries with blank SQL get no row and no sequence number.
                        If Trim(f(5)) = "" Then Continue For
                        ' changed datetime format to be yyyy-mm-dd hh:mm 25/06/2014 - but watch out with existing history

                        If Not IsDate(f(1)) Then
                            ' Times written with "a.m." or "p.m." are rewritten to AM or PM so
                            ' IsDate can parse them.
                            f(1) = Replace(f(1), "a.m.", "AM")
                            f(1) = Replace(f(1), "p.m.", "PM")
                        End If
                        If IsDate(f(1)) Then
                            d = CDate(f(1))
                            timstr = d.ToString("HH:mm")
                            datstr = d.ToString("yyyy-MM-dd")
                        Else
                            datstr = ""
                            timstr = ""
                            split_two(f(1), " ", datstr, timstr, True)
                            If IsDate(datstr) Then datstr = CDate(datstr).ToString("yyyy-MM-dd")
                            If IsDate(timstr) Then timstr = CDate(timstr).ToString("HH:mm")
                        End If

                        ' a counts only rows added, so it is the 1-based row index used for the
                        ' Tag, column 10 sequence and DataRows.Item(a - 1).
                        a = a + 1

                        Dim drow As DataRow = xg.DataRows.AddNew()
                        With drow
                            .Cells(0).Value = timstr
                            .Cells(1).Value = f(6)
                            Dim ss As String = f(5)
                            ' Chr(1) and Chr(2) in the file stand for CR and LF, so multiline SQL
                            ' and results fit on one line; they are restored here.
                            ss = Replace(ss, Chr(1), vbCr)
                            ss = Replace(ss, Chr(2), vbLf)
                            .Cells(2).Value = ss
                            ' Non-numeric elapsed text leaves column 3 empty, which Set_SQLHist_xg
                            ' reads back as "0".
                            If IsNumeric(f(2)) Then
                                .Cells(3).Value = CDec(f(2))
                            Else
                                .Cells(3).Value = Nothing
                            End If
                            Dim s As String = f(3)
                            s = Replace(s, Chr(1), vbCr)
                            s = Replace(s, Chr(2), vbLf)

                            .Cells(5).Value = s
                            .Tag = a.ToString
                            .Cells(6).Value = f(7)
                            .Cells(7).Value = f(8)
                            .Cells(8).Value = f(9)
                            .Cells(9).Value = f(1)
                            .Cells(10).Value = a
                            .Cells(11).Value = f(10)
                            .Cells(12).Value = f(11)
                            ' date alone for sort column - date time string gives 11, time string gives 01, 02 etc, time alone sorts as numbers
                            .Cells(13).Value = datstr

                            'code to set db collection to set the filter option
                            Dim sDB As String = text_before(f(6), "(").Trim
                            .EndEdit()

                            If sDB <> "" Then If Not collection_contains_value(dbcoll, sDB, False) Then dbcoll.Add(sDB)
                            ' Each cell of the new row gets the double-click handler, which
                            ' returns SQL or opens saved results depending on the column.
                            For Each cel As Cell In xgHist.DataRows.Item(a - 1).Cells
                                AddHandler cel.DoubleClick, AddressOf xgHist_MouseDoubleClick
                            Next
                        End With


                        ' Every 100 rows the status text shows the count, and DoEvents lets the
                        ' window repaint during long loads.
                        If a Mod 100 = 0 Then
                            'soon too slow - just show number of entries loaded
                            ToolStripStatusLabel1.Text = CStr(a) & " entries loaded...."
                            DoEvents()
                        End If
                    End If

                End If
            Next
            xg.Visible = True


            If dbug Then Call mod_trace("hist_read_end", "lines=" & a, "", "", "", "", "", "", "")
            ' Sorting on column 10 puts rows back in file order, whatever sort the user had
            ' before.
            Call sort_history()

            ' loading_grid is cleared before get_entry_xg, which would otherwise return at once
            ' without showing the last row.
            loading_grid = False
            xg_set_last_row(xg)
            get_entry_xg(xg.CurrentRow)
            Load_cmbdbs()

        Catch ex As Exception
            Call err_msg_simple("history_read", Err.Description, "")
            ' The grid was hidden during the pass, so it is shown again after a failure.
            xg.Visible = True
        End Try
        loading_grid = False

    End Sub

	''' <summary>
	''' Asks how many of the newest entries to keep, writes that many to the current history file
	''' and reloads it. Non-numeric input is refused and a negative count becomes 0, which empties
	''' the file. Errors jump to the label and exit without a message.
	''' </summary>
	Public Sub menpurge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpurge.Click

		On Error GoTo menpurge_Click_err

		Dim ss As String
		Dim ns As Integer

		ss = InputBox("Enter the number of entries you wish to retain in the History file (" & history_file & ")." & vbCrLf & "Note: this currently contains " & xgHist.DataRows.Count & " entries")
		If ss = "" Then Exit Sub
		If Not IsNumeric(ss) Then
			MsgBox("You must enter a numeric value")
			Exit Sub
		End If
		ns = CInt(Val(ss))
		If ns < 0 Then ns = 0
        write_history(history_file, ns)

		'reload from file
        If history_file <> "" Then history_read_xg(history_file, xgHist, ToolStripStatusLabel1)

		Exit Sub

menpurge_Click_err:
	End Sub

	''' <summary>
	''' Searches SQL text in sorted order starting after fstart. A match selects the row, scrolls to
	''' it and stores its position, so the next call continues from there. Example: with fstart 0
	''' and a match in sorted row 3, fstart becomes 3 and the next search starts at row 4. The
	''' status shows the 1-based character position and the sorted row number. When nothing more is
	''' found, fstart is left unchanged.
	''' </summary>
	Public Sub menrfind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrfind.Click
		Try
			If Len(fstring) = 0 Then Exit Sub
			Dim i As Integer
			Dim s As Integer

            Dim sorted As Xceed.Grid.Collections.ReadOnlyDataRowList = xgHist.GetSortedDataRows(True)
            For s = fstart + 1 To xgHist.DataRows.Count
                i = InStr(1, CStr(xgHist.DataRows.Item(sorted(s - 1).Index).Cells(xgHist.Columns.IndexOf("SQL Text")).Value), fstring, CompareMethod.Text)
                If i > 0 Then
                    fstart = s
                    ' The sorted list gives the row's Index, which is used to fetch the same row
                    ' from DataRows.
                    xgHist.CurrentRow = xgHist.DataRows.Item(sorted(s - 1).Index)
                    xgHist.SelectedRows.Clear()
                    xgHist.SelectedRows.Add(xgHist.CurrentRow)
                    xgHist.FirstVisibleRow = xgHist.CurrentRow
                    Me.ToolStripStatusLabel1.Text = "String found at byte " & i.ToString & " in line " & s
                    Exit Sub
                End If
            Next
            Me.ToolStripStatusLabel1.Text = "Search string not found"

		Catch ex As Exception
			Call err_msg_simple("dbahist > menrfind_Click: ", ex.Message, "")
		End Try
	End Sub

	Public Sub mensav_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensav.Click
		Try
			' Writes every row to the current history file and disables Save until the next
			' change.
			write_history(history_file, xgHist.DataRows.Count)
			mensav.Enabled = False
		Catch ex As Exception
			Call err_msg_simple("dbahist > mensav_Click: ", ex.Message, "")
		End Try
	End Sub

	''' <summary>
	''' Writes every row to a chosen file; history_file is not changed, so the caption and later
	''' Save still use the old file. Errors exit without a message.
	''' </summary>
	Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click

		On Error GoTo savehist_err

		Dim fname As String
		fname = get_save_file_name(history_file, "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", 1, "Save History File", "", True)
		If fname = "" Then Exit Sub

        write_history(fname, xgHist.DataRows.Count)

		Exit Sub
savehist_err:

	End Sub

	Private Sub statmsg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statmsg.Click
		' Status text over 30 characters is shown in full in a message box when clicked.
		If Len(statmsg.Text) > 30 Then msg_box(statmsg.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
	End Sub

	Private Sub ToolStripStatusLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
		If Len(ToolStripStatusLabel1.Text) > 30 Then msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
	End Sub

    Private Sub menprintscreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menprintscreen.Click
        Call Grid_Print(xgHist)
    End Sub

    ''' <summary>
    ''' With Shift held, the selection is extended to the new cell; otherwise a new selection starts
    ''' from it.
    ''' </summary>
    Private Sub xgHist_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgHist.CurrentCellChanged
        Try
            If gridsel Is Nothing Then Exit Sub
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel.EndSelection()
            Else
                gridsel.StartSel()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the details for the new row, and the show-saved button appears only when that
    ''' entry has a saved result file.
    ''' </summary>
    Private Sub xgHist_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgHist.CurrentRowChanged
        'set display above
        '2+ because run from is a hidden column
        Try
            If xgHist.Columns.Count < 2 Then Exit Sub
            If xgHist.CurrentRow Is Nothing Then Exit Sub
            Call get_entry_xg(xgHist.CurrentRow)
            btnshows.Visible = (SQLHist.savedas <> "")
        Catch ex As Exception
            Call err_msg_simple("dbahist > xgHist_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Attached per cell by history_read_xg, so sender is the clicked cell. Column 4, the saved
    ''' marker, opens the saved results; any other column returns the SQL to the calling window.
    ''' </summary>
    Private Sub xgHist_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        If xgHist.CurrentRow Is Nothing Then Exit Sub
        Dim c As Xceed.Grid.Cell


        c = sender
        If c.ParentColumn.Index = 4 Then
            RetrieveHistory()
        Else
            RetriveSQL()
        End If
    End Sub

    Private Sub xgHist_GotFocus(sender As Object, e As EventArgs) Handles xgHist.GotFocus
        control_with_focus = "g"
    End Sub

    Private Sub xgHist_Sorted(sender As Object, e As EventArgs) Handles xgHist.Sorted

    End Sub

    Private Sub xgHist_SortedColumnsChanged(sender As Object, e As EventArgs) Handles xgHist.SortedColumnsChanged
        have_moved_cols = True
    End Sub

    Private Sub btnshows_Click(sender As Object, e As EventArgs) Handles btnshows.Click
        RetrieveHistory()
    End Sub

    ''' <summary>
    ''' Clears any user sort and sorts by the sequence column 10, which holds the order rows were
    ''' read from the file.
    ''' </summary>
    Private Sub sort_history()
        xgHist.SortedColumns.Clear()
        xgHist.SortedColumns.Add(xgHist.Columns.Item(10), False)
    End Sub

    Private Sub menselall_Click(sender As Object, e As EventArgs) Handles menselall2.Click, menselall.Click
        Try
            Call gridsel.SelectAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies from whichever control last had focus; the grid is the default, including before any
    ''' control has had focus.
    ''' </summary>
    Private Sub mencopy_Click(sender As Object, e As EventArgs) Handles mencopy2.Click, mencopy.Click
        Try
            Select Case control_with_focus
                Case "s"
                    Call CopyTextBox(txtsql)
                Case "r"
                    Call CopyTextBox(txtresult)
                Case Else
                    Call do_copy_new_xg(xgHist, ToolStripStatusLabel1, dbamdi, False, gridsel, False, False, False, True, "", Nothing)
            End Select

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Copies the selected text, or the whole text when nothing is selected.
    ''' </summary>
    Public Sub CopyTextBox(t As TextBox)
        'copy the selection
        'if nothing selected - copy all
        If t.SelectedText = "" Then
            Call do_copy(t.Text, ToolStripStatusLabel1)
        Else
            Call do_copy(t.SelectedText, ToolStripStatusLabel1)
        End If
    End Sub

    Private Sub cmr_MouseDown(sender As Object, e As MouseEventArgs)
        Try
            If gridsel Is Nothing Then Exit Sub
            Call gridsel.ResetSelection()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a tag index to its run-from menu item. Indexes 0 to 5 match SQL, Query Builder, Inline
    ''' Edit, Row Update, Script and Search Table in FilterEntries; 6 and any other value give
    ''' menmerge, Merge Table.
    ''' </summary>
    Private Function menrfrom(index As Short) As ToolStripMenuItem
        'index is tag property - different to order in list!
        Select Case index
            Case 0
                Return _menrfrom_0
            Case 1
                Return _menrfrom_1
            Case 2
                Return _menrfrom_2
            Case 3
                Return _menrfrom_3
            Case 4
                Return _menrfrom_4
            Case 5
                Return _menrfrom_5
            Case Else
                Return menmerge
        End Select
    End Function

    Private Sub txtsql_GotFocus(sender As Object, e As EventArgs) Handles txtsql.GotFocus
        control_with_focus = "s"
    End Sub

    Private Sub txtresult_GotFocus(sender As Object, e As EventArgs) Handles txtresult.GotFocus
        control_with_focus = "r"
    End Sub

    Private Sub btnfiltgo_Click(sender As Object, e As EventArgs) Handles btnfiltgo.Click
        Try
            ' SetFilterColour runs on txtfilter before the rows are filtered.
            SetFilterColour(txtfilter, "Filter")
            FilterEntries()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub cmbdbs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbdbs.SelectedIndexChanged
        Try
            'db filter changed

            FilterEntries()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtfilter_GotFocus(sender As Object, e As EventArgs) Handles txtfilter.GotFocus
        ' "Filter entries" is placeholder text, cleared on focus and restored on leave when empty;
        ' FilterEntries treats it as no filter.
        If txtfilter.Text = "Filter entries" Then txtfilter.Text = ""
    End Sub

    Private Sub txtfilter_Leave(sender As Object, e As EventArgs) Handles txtfilter.Leave
        Try
            If txtfilter.Text = "" Then txtfilter.Text = "Filter entries"
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtfilter_TextChanged(sender As Object, e As EventArgs) Handles txtfilter.TextChanged
        Try
            If txtfilter.Text = "Filter entries" Then
                ' The placeholder is shown grey and real filter text black.
                txtfilter.ForeColor = Color.DarkGray
            Else
                txtfilter.ForeColor = Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills cmbdbs with "All databases" at index 0 and then the sorted names. Items.Clear leaves
    ''' no selection, so setting SelectedIndex to 0 raises SelectedIndexChanged, which runs
    ''' FilterEntries.
    ''' </summary>
    Private Sub Load_cmbdbs()
        Try
            cmbdbs.Items.Clear()

            cmbdbs.Items.Add("All databases")
            dbcoll = collection_sort(dbcoll, True)
            Dim s As String
            For Each s In dbcoll
                cmbdbs.Items.Add(s)
            Next

            cmbdbs.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SplitContainer2_Panel1_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer2.Panel1.Paint

    End Sub

    ''' <summary>
    ''' Sets each row's Visible flag from three tests applied in turn: the database combo, the text
    ''' filter on SQL or result, and the run-from menu ticks. The status line then reports the total
    ''' and shown counts. Leading filter characters are removed in a fixed order: "-" negates, "."
    ''' sets beg, "*" sets preg and "+" sets freg. For example "-.sel" sets neg and beg and filters
    ''' on "sel", while "*-x" sets only preg and filters on "-x".
    ''' </summary>
    Private Sub FilterEntries()
        Dim row As DataRow
        Dim col As Integer
        Dim w As Integer
        Dim j As Long
        Dim displayed As Boolean
        Dim numdisplayed As Long
        Dim entries As Long

        Dim db As String
        Dim f As String
        Dim f_entered As String
        Dim neg As Boolean 'filter negated
        Dim beg As Boolean
        Dim preg As Boolean
        Dim freg As Boolean
        Dim remcol As Collection = Nothing
        Dim incchecked As Boolean = False
        Dim lastfiltrow As Boolean = True
        Dim cellvalue As String
        Dim rowcount As Integer
        Dim justdb As Boolean = False 'no main filtering except for dbs

        Try
            neg = False
            beg = False
            preg = False
            freg = False
            numdisplayed = 0
            col = 1
            '//col0 time, coll database, col 2 sqel, col 4 query name , col 3 result
            entries = 0
            incchecked = True

            ' Index 0 is "All databases", meaning no database filter.
            If cmbdbs.SelectedIndex = 0 Then
                db = ""
            Else
                db = cmbdbs.SelectedItem
            End If
            f = txtfilter.Text

            Select Case f
                Case "Filter objects", "Filter entries"
                    f = "" 'using default filter text
            End Select


            remcol = New Collection
            f_entered = f
            If Microsoft.VisualBasic.Left(f, 1) = "-" Then
                neg = True
                f = Mid(f, 2)
            End If
            If Microsoft.VisualBasic.Left(f, 1) = "." Then '06/09/2016 changed from ! which didn't work for beginning of word search? doesn;t work on single letter, need start of colname!
                f = Mid(f, 2)
                beg = True
            End If
            If f.StartsWith("*") Then
                preg = True
                f = Mid(f, 2)
            End If
            If f.StartsWith("+") Then
                freg = True
                f = Mid(f, 2)
            End If

            'no frigging DoEvents which means app.Idle not gettig called
            ToolStripStatusLabel1.Text = "Applying filter..."
            ToolStripStatusLabel1.BackColor = Color.LightGreen
            'don't need to refesh listview backcolour as visibility set False before filtering starts.
            DoEvents()
            Cursor.Current = Cursors.WaitCursor
            j = 0 'used for counting rows
            For Each row In xgHist.DataRows
                j = j + 1

                displayed = True
                ' Same before-"(" rule as history_read_xg, so "sales (srv1)" matches a combo item
                ' "sales".
                If db <> "" Then displayed = text_before(row.Cells(1).Value, "(").Trim = db
                If f_entered <> "" And displayed Then
                    ' A row matches if either the SQL text in column 2 or the result in column 5
                    ' matches. A negated term must be absent from both.
                    displayed = do_filter_xg_one(row.Cells(2).Value, f, beg, neg, freg, preg, incchecked)
                    ' Without negation, a miss on the SQL leaves displayed False, equal to neg, so
                    ' the result column is tried.
                    If displayed = neg Then displayed = do_filter_xg_one(row.Cells(5).Value, f, beg, neg, freg, preg, incchecked)
                End If 'filter

                'cos deleting run from column, must now filter out using menu options 16/09/2015 5.5.1.9
                If displayed Then 'filter out any run_from options swicthed off
                    ' Rows from unticked sources are hidden; empty or unknown run-from values stay
                    ' shown.
                    cellvalue = row.Cells(12).Value
                    If Not menrfrom(0).Checked And cellvalue = "SQL" Then displayed = False
                    If Not menrfrom(1).Checked And cellvalue = "Query Builder" Then displayed = False
                    If Not menrfrom(2).Checked And cellvalue = "Inline Edit" Then displayed = False
                    If Not menrfrom(3).Checked And cellvalue = "Row Update" Then displayed = False
                    If Not menrfrom(4).Checked And cellvalue = "Script" Then displayed = False
                    If Not menrfrom(5).Checked And cellvalue = "Search Table" Then displayed = False
                    If Not menrfrom(6).Checked And cellvalue = "Merge Table" Then displayed = False
                End If

                If displayed Then
                    numdisplayed = numdisplayed + 1
                End If
                ' Every 1000th row that would be hidden is left visible during the loop and
                ' collected in remcol; the second Try hides those rows afterwards.
                If j Mod 1000 = 0 And displayed = False Then
                    displayed = True
                    remcol.Add(row)
                End If


                row.Visible = displayed
            Next

        Catch ex As Exception
            Call err_msg_simple("FilterEntries", ex, "")

        End Try

        Try

            For Each row In remcol
                row.Visible = False
            Next

            xgHist.Visible = True
            Cursor.Current = Cursors.Default

            ' The status shows the total, and when some rows are hidden, the shown count in
            ' brackets too.
            rowcount = xgHist.DataRows.Count
            ToolStripStatusLabel1.Text = format_word("entry", rowcount, False) & " displayed"
            If rowcount <> numdisplayed Then ToolStripStatusLabel1.Text = format_word("entry", rowcount, False) & " (" & CStr(numdisplayed) & " displayed)"
            ToolStripStatusLabel1.BackColor = SystemColors.Control
            ' When nothing is shown, the detail boxes are cleared so they do not show a hidden
            ' entry.
            If numdisplayed = 0 Then
                txtsql.Text = ""
                txtresult.Text = ""
            End If

        Catch ex As Exception
        End Try

    End Sub

End Class
