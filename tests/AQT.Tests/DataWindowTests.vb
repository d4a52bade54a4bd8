''' <summary>
''' The data window (dbadata) on MariaDB, opened the way the explorer's Display Table opens it,
''' over a table of its own with the rows (1,'one',1.50), (2,'two',2.00), (3,'three',3.00).
''' </summary>
Public Class DataWindowTests

    ''' <summary>
    ''' Instance members of any visibility, so the tests can reach the program's private handlers
    ''' and fields by reflection.
    ''' </summary>
    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Texts of every error dialog closed by the timer. It is shared by all the tests and emptied
    ''' each time a table is displayed, so a test that asserts it is empty sees only errors raised
    ''' after its own table opened.
    ''' </summary>
    Private Shared ReadOnly errors As New List(Of String)
    Private Shared errorAnswer As Timer

    ''' <summary>Closes the program's error dialog (dbaerr) as a user clicks OK on it, keeping its text in errors.</summary>
    Private Shared Sub AnswerErrors()
        ' The timer is made once and keeps running for the rest of the run, so later calls return
        ' at once.
        If errorAnswer IsNot Nothing Then Return
        OnUi(Sub()
                 errorAnswer = New Timer With {.Interval = 250}
                 AddHandler errorAnswer.Tick, Sub()
                                                  ' The visible dialogs are copied into a list before
                                                  ' any is answered, because clicking OK can close a
                                                  ' form and change Application.OpenForms while it is
                                                  ' being enumerated.
                                                  For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                                                      errors.Add(f.lbltext.Text)
                                                      f.comok.PerformClick()
                                                  Next
                                              End Sub
                 errorAnswer.Start()
             End Sub)
    End Sub

    ''' <summary>Makes the test table again and opens it with the explorer's Display Table.</summary>
    Private Shared Function DisplayTable(ByVal table As String) As AQT.dbadata
        Dim explorer = Connect("AQTMariaDB")
        AnswerErrors()
        ' Errors left over from an earlier test are dropped here, after the timer exists, so this
        ' table's checks start from nothing.
        errors.Clear()
        Dim w = OnUi(Function()
                         Dim db = explorer.db.dbobj
                         ' The table is dropped and made again, so each display starts from the
                         ' same three rows whatever an earlier run changed.
                         db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS " & table)
                         Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (id INTEGER PRIMARY KEY, name VARCHAR(20), amount DECIMAL(10,2))"))
                         ' Each row is a string array; its three values fill the three
                         ' placeholders through one AddParm per value and then SetParms.
                         For Each row In {({"1", "one", "1.50"}), ({"2", "two", "2.00"}), ({"3", "three", "3.00"})}
                             Dim q = db.CreateQuery(-1)
                             Dim severe As Boolean
                             Assert.Equal(0, q.Prepare("INSERT INTO " & table & " (id, name, amount) VALUES (?, ?, ?)"))
                             For Each v In row
                                 q.AddParm("p", 12, 20, 0, True, 1)
                             Next
                             Assert.Equal(0, CInt(q.SetParms(row)))
                             ' An Execute result of 0 or 1 counts as success; anything higher
                             ' fails the test with the query's error text.
                             Assert.True(q.Execute(severe) <= 1, q.GetError)
                             q.CloseQuery("test")
                         Next
                         ' The explorer is shared with the other tests: its chosen object is put back afterwards.
                         Dim objtype = GetType(AQT.dbatab).GetField("xgtab_objtype", Flags)
                         ' The explorer's current object is kept in a fixed order (Tname,
                         ' tname_id, creator, creator_id, object type), and the restore below
                         ' reads it back by the same indexes.
                         Dim saved = {explorer.Tname, explorer.tname_id, explorer.creator, explorer.creator_id, CStr(objtype.GetValue(explorer))}
                         explorer.Tname = table : explorer.tname_id = table
                         explorer.creator = SampleDb : explorer.creator_id = SampleDb
                         objtype.SetValue(explorer, "T")
                         ' Cleared so that the value returned below can only be a window created
                         ' or chosen by this click; if the click makes none, Assert.NotNull fails.
                         AQT.Module1.last_window_created = Nothing
                         ' The private Display Table handler is called directly with its menu item
                         ' as sender, as a menu click would call it.
                         GetType(AQT.dbatab).GetMethod("mendisp_Click", Flags).Invoke(explorer, {explorer.mendisp, EventArgs.Empty})
                         explorer.Tname = saved(0) : explorer.tname_id = saved(1)
                         explorer.creator = saved(2) : explorer.creator_id = saved(3)
                         objtype.SetValue(explorer, saved(4))
                         Return AQT.Module1.last_window_created
                     End Function)
        Pump()
        Assert.NotNull(w)
        Return w
    End Function

    ''' <summary>The grid's visible column titles and its rows, values joined by "|".</summary>
    Private Shared Function Shown(ByVal w As AQT.dbadata) As String()
        Return OnUi(Function()
                        Dim xg = w.GetXG()
                        ' Only visible columns are used, so a hidden column drops out of both the
                        ' title line and every row.
                        Dim cols = xg.Columns.Cast(Of Xceed.Grid.Column).Where(Function(c) c.Visible).ToList()
                        Dim r As New List(Of String) From {String.Join("|", cols.Select(Function(c) c.Title))}
                        For Each row As Xceed.Grid.DataRow In xg.DataRows
                            ' Each cell is read by its column's own Index, not by its place among
                            ' the visible columns, so hiding a middle column does not shift the
                            ' values.
                            r.Add(String.Join("|", cols.Select(Function(c) CStr(row.Cells(c.Index).Value))))
                        Next
                        Return r.ToArray()
                    End Function)
    End Function

    ''' <summary>Clicks a button of the window's toolbar: its ItemClicked handler acts on the button's name.</summary>
    Private Shared Sub Toolbar(ByVal w As AQT.dbadata, ByVal button As String)
        ' The event arguments carry the toolbar item found by name in ts.Items, which is the name
        ' the handler branches on.
        OnUi(Sub() GetType(AQT.dbadata).GetMethod("ts_ItemClicked", Flags).Invoke(w, {w.ts, New ToolStripItemClickedEventArgs(w.ts.Items(button))}))
        Pump()
    End Sub

    ''' <summary>The table's rows in key order, values joined by "|".</summary>
    Private Shared Function DbRows(ByVal table As String) As String()
        Dim explorer = Connect("AQTMariaDB")
        Return OnUi(Function()
                        Dim q = explorer.db.dbobj.CreateQuery(-1)
                        Dim severe As Boolean
                        Assert.Equal(0, q.Prepare("SELECT id, name, amount FROM " & table & " ORDER BY id"))
                        Assert.True(q.Execute(severe) <= 1, q.GetError)
                        Dim r As New List(Of String)
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1).Select(Function(v) If(v Is Nothing, "NULL", v))))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    Private Shared Sub Exec(ByVal sql As String)
        Dim explorer = Connect("AQTMariaDB")
        OnUi(Sub() Assert.Equal(0, explorer.db.dbobj.CreateQuery(-1).ExecDirect(sql)))
    End Sub

    <Fact>
    Public Sub DisplayTable_shows_the_table_rows()
        Dim w = DisplayTable("jdata_rows")
        Assert.Equal({"id|name|amount", "1|one|1.50", "2|two|2.00", "3|three|3.00"}, Shown(w))
    End Sub

    <Fact>
    Public Sub EditMode_a_changed_cell_updates_the_row_in_the_database()
        Dim w = DisplayTable("jdata_edit")
        OnUi(Sub()
                 w.menemode.PerformClick()
                 ' DataRows(1) is the second row (id 2) and Cells(1) its name column, so after
                 ' EndEdit the database row 2 should read zwei.
                 Dim row = CType(w.GetXG().DataRows(1), Xceed.Grid.DataRow)
                 row.BeginEdit()
                 row.Cells(1).Value = "zwei"
                 row.EndEdit()
             End Sub)
        Pump()
        Assert.Equal({"1|one|1.50", "2|zwei|2.00", "3|three|3.00"}, DbRows("jdata_edit"))
    End Sub

    <Fact>
    Public Sub SaveResults_then_OpenSavedResults_shows_the_same_rows()
        Dim w = DisplayTable("jdata_save")
        ' A file name made unique by a Guid in "N" form, so runs never read each other's results.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "jdata_" & Guid.NewGuid.ToString("N") & ".grd")
        WithFileDialog(True, file, Sub() w.mensave.PerformClick())
        Assert.True(IO.File.Exists(file), "no results file written")
        ' The source table is emptied and a second table is emptied and refreshed to show only its
        ' titles, so the rows seen after Open Saved Results can only come from the file.
        Exec("DELETE FROM jdata_save")
        Dim other = DisplayTable("jdata_save2")
        Exec("DELETE FROM jdata_save2")
        Toolbar(other, "refresh")
        Assert.Equal({"id|name|amount"}, Shown(other))
        WithFileDialog(False, file, Sub() other.menretrieve.PerformClick())
        Assert.Equal({"id|name|amount", "1|one|1.50", "2|two|2.00", "3|three|3.00"}, Shown(other))
    End Sub

    <Fact>
    Public Sub Refresh_shows_rows_changed_in_the_database()
        Dim w = DisplayTable("jdata_refresh")
        ' The change is made in the database after the window opened, so only a new read by
        ' Refresh can show drei.
        Exec("UPDATE jdata_refresh SET name = 'drei' WHERE id = 3")
        Toolbar(w, "refresh")
        Pump()
        Assert.Equal({"id|name|amount", "1|one|1.50", "2|two|2.00", "3|drei|3.00"}, Shown(w))
    End Sub

    <Fact>
    Public Sub Totals_shows_the_column_sums_in_a_footer_row()
        Dim w = DisplayTable("jdata_totals")
        Dim total = OnUi(Function()
                             w.mentotals.PerformClick()
                             ' Single also checks that Totals adds exactly one value row to the
                             ' fixed footer; Cells(2) is amount, and 1.50 + 2.00 + 3.00 = 6.50.
                             Dim vr = w.GetXG().FixedFooterRows.OfType(Of Xceed.Grid.ValueRow).Single()
                             Return CDec(vr.Cells(2).Value)
                         End Function)
        Assert.Equal(6.5D, total)
    End Sub

    <Fact>
    Public Sub LockDisplay_decides_whether_the_next_table_reuses_the_window()
        ' a results window comes locked (option "new data window"): the next table opens a window of its own
        Dim w = DisplayTable("jdata_lock")
        ' Both windows come up locked, so the second table may not reuse the first window.
        Dim other = DisplayTable("jdata_lock2")
        Assert.NotSame(w, other)
        Assert.Equal({"id|name|amount", "1|one|1.50", "2|two|2.00", "3|three|3.00"}, Shown(w))
        ' Lock Display switched off: the next table reuses the window
        Toolbar(w, "security")
        Toolbar(other, "security")
        Dim reused = DisplayTable("jdata_lock3")
        Assert.True(reused Is w OrElse reused Is other)
    End Sub

    <Fact>
    Public Sub EditSql_opens_the_sql_window_with_the_query()
        Dim w = DisplayTable("jdata_sql")
        Dim text = OnUi(Function()
                            w.mensql.PerformClick()
                            ' The cast fails the test if the active MDI child after the click is
                            ' not the SQL window.
                            Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql).ec.Text
                        End Function)
        Assert.Contains("jdata_sql", text)
    End Sub

    <Fact>
    Public Sub OnlyShowRowsWithThisValue_keeps_the_matching_rows()
        Dim w = DisplayTable("jdata_filter")
        OnUi(Sub()
                 Dim xg = w.GetXG()
                 ' The current cell is row 2's name (value two), so the filter keeps only the row
                 ' whose name is two.
                 xg.CurrentRow = xg.DataRows(1)
                 xg.CurrentColumn = xg.Columns(1)
                 w._menshowval_0.PerformClick()
             End Sub)
        Pump()
        Assert.Empty(errors)
        Assert.Equal({"id|name|amount", "2|two|2.00"}, Shown(w))
    End Sub

    ''' <summary>The filter window (Tools > Query) takes a search value beginning with "not" as the value, and "not blank" as not empty.</summary>
    <Fact>
    Public Sub FilterWindow_takes_notes_as_a_value_and_not_blank_as_not_empty()
        Dim w = DisplayTable("filtnot_data")
        Dim filters = OnUi(Function()
                               w.menquery.PerformClick()
                               Dim q = AQT.My.MyProject.Forms.frmquery
                               Dim rows = q.xg.DataRows.Cast(Of Xceed.Grid.DataRow).ToList()
                               ' The search value (column 3) of every row is emptied first, so
                               ' only the value set on the name row below goes into the generated
                               ' SQL.
                               rows.ForEach(Sub(r) r.Cells(3).Value = "")
                               Dim name = rows.First(Function(r) CStr(r.Cells(0).Value).Trim = "name")
                               Dim r1 As New List(Of String)
                               For Each v In {"notes", "not blank"}
                                   name.Cells(3).Value = v
                                   ' gen_sql is run directly after each value so txtsql holds the
                                   ' condition for that value alone: notes gives name='notes', not
                                   ' blank gives name<>''.
                                   GetType(AQT.frmquery).GetMethod("gen_sql", Flags).Invoke(q, Nothing)
                                   r1.Add(q.txtsql.Text)
                               Next
                               q.Close()
                               w.Close()
                               Return r1.ToArray()
                           End Function)
        Assert.Empty(errors)
        Assert.Equal({"name='notes'", "name<>''"}, filters)
    End Sub

    <Fact>
    Public Sub HideColumn_takes_the_current_column_off_the_grid()
        Dim w = DisplayTable("jdata_hide")
        OnUi(Sub()
                 ' Columns(2) is amount, so hiding it leaves id and name.
                 w.GetXG().CurrentColumn = w.GetXG().Columns(2)
                 w.menhidecol.PerformClick()
             End Sub)
        Assert.Equal({"id|name", "1|one", "2|two", "3|three"}, Shown(w))
    End Sub

    <Fact>
    Public Sub DataFormat_hidden_column_comes_back_with_UnhideLast()
        Dim w = DisplayTable("unhide_data")
        ' BeginInvoke queues the click and returns at once, so the test thread is not held while
        ' the Data Format dialog is open and can go on to wait for it.
        MdiForm.BeginInvoke(Sub() w.mendataformat.PerformClick())
        Dim f = AdminHost.WaitForDialog(Of AQT.dbadataformat)()
        OnUi(Sub()
                 ' The dialog's grid lists one row per grid column; the amount row is marked
                 ' Hidden before OK.
                 Dim amount = AdminHost.Grid(f, "xg").DataRows.Cast(Of Xceed.Grid.DataRow).Single(Function(r) CStr(r.Cells("Column").Value) = "amount")
                 amount.Cells("Hidden").Value = True
                 f.comok.PerformClick()
             End Sub)
        Pump()
        Assert.Equal({"id|name", "1|one", "2|two", "3|three"}, Shown(w))
        ' Unhide Last brings back the most recently hidden column, here amount, in its old place.
        OnUi(Sub() w.menunhideL.PerformClick())
        Assert.Equal({"id|name|amount", "1|one|1.50", "2|two|2.00", "3|three|3.00"}, Shown(w))
    End Sub

    <Fact>
    Public Sub ViewValue_shows_the_current_cell_in_the_value_viewer()
        Dim w = DisplayTable("jdata_value")
        OnUi(Sub()
                 Dim xg = w.GetXG()
                 ' Row 3's name column, so the viewer should show three.
                 xg.CurrentRow = xg.DataRows(2)
                 xg.CurrentColumn = xg.Columns(1)
             End Sub)
        MdiForm.BeginInvoke(Sub() w.menval.PerformClick())
        Dim shown As String = Nothing
        ' Polls up to 50 times, 200 ms apart (about 10 seconds), for a visible message box; the
        ' box is closed as soon as its text is read.
        For i = 1 To 50
            Threading.Thread.Sleep(200)
            shown = OnUi(Function()
                             Dim box = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(f) f.Visible)
                             If box Is Nothing Then Return Nothing
                             Dim t = box.txtmsg.Text
                             box.Close()
                             Return t
                         End Function)
            If shown IsNot Nothing Then Exit For
        Next
        Assert.Equal("three", shown)
    End Sub

    <Fact>
    Public Sub RowForm_update_writes_the_changed_value_to_the_row()
        Dim w = DisplayTable("jdata_rowform")
        OnUi(Sub()
                 Dim xg = w.GetXG()
                 xg.CurrentRow = xg.DataRows(1)
                 xg.CurrentColumn = xg.Columns(0)
                 w._menshowrow_1.PerformClick()
                 ' Last takes the most recently opened row form, in case an earlier one is still
                 ' open.
                 Dim form = Application.OpenForms.OfType(Of AQT.dbarownew)().Last()
                 ' xg is read through GetProperty because the form's grid field is exposed as a
                 ' property.
                 Dim rows = CType(GetType(AQT.dbarownew).GetProperty("xg", Flags).GetValue(form), Xceed.Grid.GridControl)
                 ' The form lists one row per column; the row whose first cell is name gets the
                 ' new value in its fifth cell and True in its third, and then Update is clicked.
                 Dim nameRow = rows.DataRows.Cast(Of Xceed.Grid.DataRow).Single(Function(r) CStr(r.Cells(0).Value) = "name")
                 nameRow.Cells(4).Value = "deux"
                 nameRow.Cells(2).Value = True
                 form.comupd.PerformClick()
                 form.Close()
             End Sub)
        Pump()
        Assert.Equal({"1|one|1.50", "2|deux|2.00", "3|three|3.00"}, DbRows("jdata_rowform"))
    End Sub

    ' --- the data font that the options give the grid ---

    ''' <summary>A font size with a character set (script) set comes out the same size as without one.</summary>
    <Fact>
    Public Sub GetFont_with_a_script_gives_the_same_size_as_without()
        Dim sizes = OnUi(Function()
                             Dim name = SystemFonts.DefaultFont.Name
                             ' Both fonts are disposed by Using after their sizes are read.
                             Using plain = AQT.Module1.GetFont(name, "10", "", False), withScript = AQT.Module1.GetFont(name, "10", "1", False)
                                 Return {plain.SizeInPoints, withScript.SizeInPoints}
                             End Using
                         End Function)
        ' Sizes are compared to two decimal places, so small rounding in SizeInPoints does not
        ' fail the test.
        Assert.Equal(10.0, sizes(0), 2)
        Assert.Equal(sizes(0), sizes(1), 2)
    End Sub

End Class
