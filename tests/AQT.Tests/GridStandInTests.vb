''' <summary>
''' The grid, spreadsheet and chart stand-ins as the program's windows use them, on MariaDB: the
''' explorer's list drawn and picked by a click, the parameters dialog, a native Excel export loaded
''' back, a cancelled cell update, the filter row, a pivot and a batch script's chart image.
''' </summary>
Public Class GridStandInTests

    ''' <summary>
    ''' Flags covers public and non-public instance members, which lets the tests reach private
    ''' controls, handlers and the protected mouse methods of Control.
    ''' </summary>
    Private Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>A member of a form (WithEvents fields are properties).</summary>
    Private Shared Function Member(o As Object, name As String) As Object
        ' A property is tried before a field. If the name matches neither, GetValue is called on
        ' Nothing and the test fails there.
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    ''' <summary>Runs a menu handler of a form, as its click does.</summary>
    Private Shared Sub Click(o As Object, handler As String)
        ' The handler is found by name and given a Nothing sender, as the forms' menu clicks are.
        ' GetMethod returns Nothing for a wrong name, and the Invoke call then throws.
        o.GetType().GetMethod(handler, Flags).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>The view that the grid draws its rows in.</summary>
    Private Shared Function View(g As Xceed.Grid.GridControl) As DataGridView
        ' First throws if the grid holds no DataGridView child.
        Return g.Controls.OfType(Of DataGridView)().First()
    End Function

    ''' <summary>Clicks the middle of a row's first cell, as the mouse does.</summary>
    Private Shared Sub ClickRow(g As Xceed.Grid.GridControl, row As Integer)
        OnUi(Sub()
                 Dim v = View(g)
                 ' Gets the full rectangle of column 0 in that row; False means it is not cut to
                 ' the visible part. For example, a rectangle at (0, 24) sized 100 by 22 gives a
                 ' click point of (50, 35).
                 Dim r = v.GetCellDisplayRectangle(0, row, False)
                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
                 ' OnMouseDown and OnMouseUp are protected on Control, so they are invoked through
                 ' reflection. Invoking the virtual method runs the view's own override and its
                 ' handlers, as a real click would.
                 GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(v, {e})
                 GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(v, {e})
             End Sub)
        Pump()
    End Sub

    ''' <summary>The explorer on MariaDB, its schema's objects listed again in the middle grid (View > Refresh > Middle Grid).</summary>
    Private Shared Function Explorer() As AQT.dbatab
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 ' A normal window of a fixed size gives the list room to draw and lay out its
                 ' rows for the click and pixel checks.
                 ex.WindowState = FormWindowState.Normal ' another test may have minimised or shrunk it
                 ex.Size = New Size(1000, 700)
                 ' Selects "Tables and Views", then its schema child ("(noschema)" or SampleDb) if
                 ' one exists. If neither exists, the node stays selected, and Refresh then lists
                 ' the node's objects.
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables and Views")
                 ex.tv.SelectedNode = types
                 ex.tv.SelectedNode = If(types.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "(noschema)" Or n.Text = SampleDb), types)
                 Click(ex, "menrefm_Click")
             End Sub)
        Pump()
        Return ex
    End Function

    ''' <summary>Runs sql on the explorer's connection.</summary>
    Private Shared Sub Exec(sql As String)
        Dim ex = Connect("AQTMariaDB")
        ' Any ExecDirect result other than 0 fails the test before the UI steps.
        OnUi(Sub() Assert.Equal(0, ex.db.dbobj.CreateQuery(-1).ExecDirect(sql)))
    End Sub

    <Fact>
    Public Sub Explorer_list_draws_the_text_of_its_rows()
        ' IF NOT EXISTS guarantees at least one table, so the list has a first row to draw.
        Exec("CREATE TABLE IF NOT EXISTS gst_pick (id INTEGER PRIMARY KEY, label VARCHAR(20))")
        Dim ex = Explorer()
        Dim dark = OnUi(Function()
                            Dim v = View(Member(ex, "xgtab"))
                            Dim r = v.GetRowDisplayRectangle(0, False)
                            ' The view is drawn into a bitmap of its own size. Pixels in the first
                            ' row, right of the row headers, whose R+G+B is below 250 are counted
                            ' as dark. A black text pixel (0, 0, 0) counts; a white one (765) does
                            ' not. CInt widens the first byte so the sum is done as Integer.
                            Using bmp As New Bitmap(v.Width, v.Height)
                                v.DrawToBitmap(bmp, New Rectangle(0, 0, v.Width, v.Height))
                                Dim n = 0
                                ' Math.Min keeps x inside the bitmap when the row is wider than
                                ' the view.
                                For x = r.Left + v.RowHeadersWidth To Math.Min(r.Right, v.Width) - 1
                                    For y = r.Top To r.Bottom - 1
                                        Dim p = bmp.GetPixel(x, y)
                                        If CInt(p.R) + p.G + p.B < 250 Then n += 1
                                    Next
                                Next
                                Return n
                            End Using
                        End Function)
        Assert.True(dark > 20, "the first row shows no text")
    End Sub

    <Fact>
    Public Sub Click_on_the_first_row_shows_its_columns_in_the_right_grid()
        Exec("DROP TABLE IF EXISTS gst_pick")
        Exec("CREATE TABLE gst_pick (id INTEGER PRIMARY KEY, label VARCHAR(20))")
        Dim ex = Explorer()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(ex, "xgtab"))
        OnUi(Sub()
                 ' With "Columns" chosen, clicking an object lists its columns in xgdata. The
                 ' filter narrows the list so that row 0 is the one to click.
                 ex.cmbdata.SelectedIndex = ex.cmbdata.FindStringExact("Columns")
                 ex.txtfilter.Text = "gst_pick"
             End Sub)
        Pump()
        ' Finally clears the filter even when an assertion fails, so later tests that call
        ' Explorer see the full list.
        Try
            ClickRow(g, 0)
            ' The first cell of each column row is trimmed. The order must be id then label.
            Dim cols = OnUi(Function() CType(Member(ex, "xgdata"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToArray)
            Assert.Equal({"id", "label"}, cols)
        Finally
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
    End Sub

    <Fact>
    Public Sub View_Edit_Parameters_opens_with_no_question()
        Dim ex = Connect("AQTMariaDB")
        Dim before = Messages.Count
        Dim w = OnUi(Function()
                         ' The SQL window opened by mensql_Click is taken as the active MDI child.
                         Click(ex, "mensql_Click")
                         Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                     End Function)
        ' The handler is queued with BeginInvoke so this code can poll for the parameters dialog
        ' meanwhile. The dialog gets up to 25 polls.
        MdiForm.BeginInvoke(New Action(Sub() Click(w, "menparms_Click")))
        Dim dlg As AQT.dbaparameters = Nothing
        For i = 1 To 25
            Pump(200)
            dlg = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbaparameters)().FirstOrDefault(Function(f) f.Visible))
            If dlg IsNot Nothing Then Exit For
        Next
        Assert.NotNull(dlg)
        OnUi(Sub()
                 ' Cancel closes the dialog without changes; then the SQL window is closed.
                 dlg.comcan.PerformClick()
                 w.Close()
             End Sub)
        ' Any recorded message since before, such as a question shown first, fails the test.
        Assert.Empty(Messages.Skip(before))
    End Sub

    ''' <summary>Runs a script's statements with the program's script runner, as the SQL window runs them.</summary>
    Private Shared Sub RunScript(ParamArray statements() As String)
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 ' The statements go into a Visual Basic Collection in the order given, which is
                 ' how the script runner takes them.
                 Dim stmts As New Collection
                 For Each s In statements
                     stmts.Add(s)
                 Next
                 Dim result = "", ok As Boolean
                 ' Only ok and result are inspected afterwards. result is the message shown when
                 ' ok is False.
                 AQT.Module1.do_sql_mult(ex.db, stmts, result, ok, "", True, False, False, "", True, 1, False, "", New AQT.AQTQueryReq, Nothing, Nothing, "S")
                 Assert.True(ok, result)
             End Sub)
    End Sub

    ''' <summary>A query's rows, values joined by "|".</summary>
    Private Shared Function Rows(sql As String) As String()
        Dim ex = Connect("AQTMariaDB")
        Return OnUi(Function()
                        Dim q = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Dim vals() As String = Nothing
                        Assert.Equal(0, q.ExecDirect(sql))
                        ' Loops while FetchOne returns 0. Element 0 of vals is skipped and the
                        ' rest is joined with "|", so three columns give one string such as
                        ' "1|a|b".
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    <Fact>
    Public Sub Native_Excel_export_of_numbers_and_dates_loads_back_every_row()
        Exec("DROP TABLE IF EXISTS gst_xl")
        Exec("DROP TABLE IF EXISTS gst_xl_copy")
        Exec("CREATE TABLE gst_xl (id INTEGER, amount DECIMAL(10,2), born DATE)")
        Exec("CREATE TABLE gst_xl_copy (id INTEGER, amount DECIMAL(10,2), born DATE)")
        Dim ex = Connect("AQTMariaDB")
        ' One row is inserted per array, every value passed as a string parameter.
        Insert("gst_xl", {"1", "5000.50", "2020-01-31"}, {"2", "12.25", "1999-12-01"})
        Dim file = OnUi(Function() AQT.Module1.opt.DefaultExportDirectory & "\gst_xl.xlsx")
        ' Backslashes are turned into slashes before deleting. File.Delete does not throw for a
        ' missing file, and deleting a file left by an earlier run keeps it from standing in for
        ' this export.
        IO.File.Delete(file.Replace("\", "/"))
        ' The first statement is the export command; the second is the query whose rows it writes
        ' to the Rows sheet of an xlsx file.
        RunScript("--aqt export,file=gst_xl.xlsx,type=excel,xlnative=yes,xlfiletype=xlsx,sheet=Rows,header=yes,prompt=no",
                  "SELECT id, amount, born FROM gst_xl ORDER BY id")
        ' loaded into the copy through the Data Loader's own steps
        OnUi(Sub()
                 ' Fresh load options, so no setting from an earlier load carries over. FromString
                 ' returns "" when it accepts the command, and db is then set to the explorer's
                 ' connection.
                 AQT.ModLoad.load_options = New AQT.AQTLoadOptions(False)
                 Assert.Equal("", AQT.ModLoad.load_options.FromString("--aqt load,dbs=" & ex.db.name & ",tab=gst_xl_copy,source=excel,filename=" & file & ",sheet=Rows,fileheader=y,xl_native=y,imode=y"))
                 AQT.ModLoad.load_options.db = ex.db
                 Dim engine As New Syncfusion.XlsIO.ExcelEngine
                 Dim wb As Syncfusion.XlsIO.IWorkbook = Nothing
                 Dim errmsg = ""
                 ' The workbook is opened the way the loader opens it. On failure wb stays Nothing
                 ' and errmsg becomes the assertion message.
                 wb = AQT.ModLoad.excel_open_workbook(file, engine.Excel, wb, errmsg, Nothing, Nothing, True)
                 Assert.True(wb IsNot Nothing, errmsg)
                 Dim worked As Boolean, rc As Object = Nothing
                 Dim msg = AQT.ModLoad.load_data(Nothing, Nothing, False, {""}, {""}, worked, rc, Nothing, Nothing, Nothing, 0, "", engine, wb, Nothing, Nothing, Nothing)
                 wb.Close()
                 Assert.True(worked And CInt(rc) = 0, msg)
             End Sub)
        ' Both tables are read with the same query and compared as joined strings. Every amount
        ' and date must come back with the same text as the source rows.
        Assert.Equal(Rows("SELECT id, amount, born FROM gst_xl ORDER BY id"), Rows("SELECT id, amount, born FROM gst_xl_copy ORDER BY id"))
        IO.File.Delete(file.Replace("\", "/"))
    End Sub

    ''' <summary>Puts rows into a table, values as parameters.</summary>
    Private Shared Sub Insert(table As String, ParamArray rows()() As String)
        Dim ex = Connect("AQTMariaDB")
        OnUi(Sub()
                 For Each row In rows
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Dim severe As Boolean
                     ' One placeholder per value: three values give "VALUES (?,?,?)".
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " VALUES (" & String.Join(",", row.Select(Function(v) "?")) & ")"))
                     For Each v In row
                         ' Every value gets a parameter with the same arguments, in the order of
                         ' row.
                         q.AddParm("p", 12, 20, 0, True, 1)
                     Next
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     Assert.True(q.Execute(severe) <= 1, q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
    End Sub

    ''' <summary>Makes the table gst_data (id, name, amount) again and opens it with the explorer's Display Table.</summary>
    Private Shared Function DisplayTable() As AQT.dbadata
        ' The table is dropped and made again with three rows, two of them named "one" (ids 1 and
        ' 3). The filter and pivot tests rely on this data.
        Exec("DROP TABLE IF EXISTS gst_data")
        Exec("CREATE TABLE gst_data (id INTEGER PRIMARY KEY, name VARCHAR(20), amount DECIMAL(10,2))")
        Insert("gst_data", {"1", "one", "1.50"}, {"2", "two", "2.00"}, {"3", "one", "3.00"})
        Dim ex = Explorer()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(ex, "xgtab"))
        OnUi(Sub() ex.txtfilter.Text = "gst_data")
        Pump()
        Try
            ClickRow(g, 0)
            OnUi(Sub()
                     AQT.Module1.last_window_created = Nothing
                     Click(ex, "mendisp_Click")
                 End Sub)
            Pump(1000)
        Finally
            ' The filter is cleared in Finally so later tests see the full list.
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
        Return OnUi(Function() AQT.Module1.last_window_created)
    End Function

    <Fact>
    Public Sub Cancelled_bad_cell_update_shows_the_old_value_again()
        Dim w = DisplayTable()
        Dim before = Messages.Count
        Dim shown = OnUi(Function()
                             ' menemode puts the data window into editing, so cell changes are
                             ' written back to the table.
                             w.menemode.PerformClick()
                             ' DataRows(1) is the row with id 2, whose amount is 2.00 and name
                             ' "two".
                             Dim row = CType(w.GetXG().DataRows(1), Xceed.Grid.DataRow)
                             w.GetXG().CurrentRow = row
                             row.BeginEdit()
                             ' "abc" in the DECIMAL column makes the update fail. The window must
                             ' report "Error updating row" and show 2.00 again.
                             row.Cells(2).Value = "abc"
                             row.EndEdit()
                             Dim afterUpdate = CStr(row.Cells(2).Value)
                             row.BeginEdit()
                             ' The second edit is abandoned through meneby before it is ended, so
                             ' the name must read "two", not "zwei". Together this gives
                             ' "2.00|two".
                             row.Cells(1).Value = "zwei"
                             w.meneby.PerformClick()
                             Return afterUpdate & "|" & CStr(row.Cells(1).Value)
                         End Function)
        Assert.Contains(Messages.Skip(before), Function(m) m.Contains("Error updating row"))
        Assert.Equal("2.00|two", shown)
        OnUi(Sub() w.Close())
    End Sub

    <Fact>
    Public Sub Filter_row_offers_the_column_values_and_filters_by_one()
        Dim w = DisplayTable()
        Dim before = Messages.Count
        Dim r = OnUi(Function()
                         w.menfilterrow.PerformClick()
                         Dim xg = w.GetXG()
                         Dim fr As Xceed.Grid.CellRow = xg.FixedHeaderRows.Cast(Of Xceed.Grid.Row).OfType(Of Xceed.Grid.CellRow).First(Function(x) x.GetType.Name = "FilterRow")
                         Dim fc As Xceed.Grid.Cell = fr.Cells("name")
                         ' Entering edit creates the cell's editor. The cast throws if the editor
                         ' is not a WinComboBox.
                         fc.EnterEdit()
                         Dim cb = CType(fc.CellEditorControl, Xceed.Editors.WinComboBox)
                         Dim offered = Enumerable.Range(0, cb.Items.Count).Select(Function(i) cb.Items(i).ToString).ToArray
                         ' IndexOf returns -1 if "one" is not offered, which leaves the combo with
                         ' no selection. The assertions on offered then fail.
                         cb.SelectedIndex = Array.IndexOf(offered, "one")
                         fc.LeaveEdit(True)
                         ' Only ids 1 and 3 have name "one", so those must be the visible rows, in
                         ' that order.
                         Dim shown = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(x) x.Visible).Select(Function(x) CStr(x.Cells(0).Value)).ToArray
                         w.Close()
                         Return New With {offered, shown}
                     End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Contains("one", r.offered)
        Assert.Contains("two", r.offered)
        Assert.Equal({"1", "3"}, r.shown)
    End Sub

    <Fact>
    Public Sub Pivot_finishes_with_no_error_box()
        Dim w = DisplayTable()
        Dim before = Messages.Count
        Dim errors As New List(Of String)
        Dim asked = 0
        ' The pivot menu is queued with BeginInvoke, which lets the loop below answer its dialogs
        ' while it runs.
        MdiForm.BeginInvoke(New Action(Sub() w.menpiv.PerformClick()))
        ' the user groups by id, pivots on name and sums amount; error dialogs are answered with OK
        For i = 1 To 40
            Pump(200)
            ' Every visible error box is recorded and answered with OK. The pivot dialog is filled
            ' only once: asked keeps the pass number. The loop then runs 8 more passes, up to 40
            ' in all, so the result window and any late error can appear.
            OnUi(Sub()
                     For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                         errors.Add(f.lbltext.Text)
                         f.comok.PerformClick()
                     Next
                     Dim d = Application.OpenForms.OfType(Of AQT.dbapiv)().FirstOrDefault(Function(x) x.Visible)
                     If d Is Nothing OrElse asked > 0 Then Return
                     asked = i
                     ' The group list allows setting one item selected by index.
                     d.lstgroup.SetSelected(d.lstgroup.Items.IndexOf("id"), True)
                     d.lstpiv.SelectedItem = "name"
                     d.lstanal.SelectedItem = "amount"
                     d.comok.PerformClick()
                 End Sub)
            If asked > 0 AndAlso i > asked + 8 Then Exit For
        Next
        ' The active MDI child is taken to be the pivot result window.
        Dim pivot = OnUi(Function() CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbadata))
        Dim cols = OnUi(Function() pivot.GetXG().Columns.Cast(Of Xceed.Grid.Column).Select(Function(c) c.Title).ToArray)
        OnUi(Sub()
                 pivot.Close()
                 w.Close()
             End Sub)
        Assert.True(asked > 0, "no pivot dialog came up")
        Assert.Empty(errors)
        Assert.Empty(Messages.Skip(before))
        ' Pivoting on name turns the names into columns, so "one" must be one of the column
        ' titles.
        Assert.Contains("one", cols)
    End Sub

    <Fact>
    Public Sub Chart_command_of_a_batch_script_writes_its_image_at_the_path_given()
        Exec("DROP TABLE IF EXISTS gst_chart")
        Exec("CREATE TABLE gst_chart (label VARCHAR(10), amount INTEGER)")
        Insert("gst_chart", {"a", "10"}, {"b", "20"})
        ' A fresh directory per run, with a charts subfolder, so the image can only come from this
        ' run.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "gst_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "charts"))
        ' The script and startup command are written with backslash paths.
        Dim winDir = dir.Replace("/", "\")
        Dim dbname = OnUi(Function() Connect("AQTMariaDB").db.name)
        ' Doubled quotes in the Visual Basic string give one pair of quotes around the sql value.
        ' The export path sits in parentheses after exportfile.
        IO.File.WriteAllText(IO.Path.Combine(dir, "chart.sql"),
            "--aqt chart,dbs=" & dbname & ",sql=""SELECT label, amount FROM gst_chart ORDER BY label"",series=(col=amount),labelcol=label,exportfile=(" & winDir & "\charts\sales.png)" & vbLf)
        Dim code = OnUi(Function()
                            ' The count is kept so that Finally can remove any batch parameters
                            ' this run adds.
                            Dim parms = AQT.Module1.batch_parms.Count
                            Try
                                ' The startup command is parsed first. process_batch_file then
                                ' runs the file named in Module1.batchfile. The test expects
                                ' run.log next to chart.sql.
                                AQT.Modbatch.check_startup_command("sqlfile=" & winDir & "\chart.sql,logfile=run.log")
                                ' ExitCode is reset so a value left by an earlier run cannot
                                ' decide this test.
                                AQT.Module1.ExitCode = 0
                                AQT.Modbatch.process_batch_file(Nothing, AQT.Module1.batchfile, ";", 1, New AQT.ModExport.export_options_type(False), True, Nothing)
                                Return AQT.Module1.ExitCode
                            Finally
                                ' Batch mode, file, log and job history are reset even on failure,
                                ' so tests after this one do not run in batch mode.
                                AQT.Module1.batchmode = False
                                AQT.Module1.batchfile = ""
                                AQT.Module1.batchlog = ""
                                AQT.ModHistory.JobHistory = Nothing
                                While AQT.Module1.batch_parms.Count > parms
                                    ' Remove(Count) drops the last entry on each pass until the
                                    ' count is back to where it started.
                                    AQT.Module1.batch_parms.Remove(AQT.Module1.batch_parms.Count)
                                End While
                            End Try
                        End Function)
        ' On failure, the run's log is the assertion message.
        Assert.True(code = 0, IO.File.ReadAllText(IO.Path.Combine(dir, "run.log")))
        ' FromFile throws if the image is missing or unreadable; a width above 1 shows a real
        ' picture was written.
        Using img = Image.FromFile(IO.Path.Combine(dir, "charts", "sales.png"))
            Assert.True(img.Width > 1)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    ' ---- a pivot that sums the grid's first column ----

    ''' <summary>A pivot whose analysis column is the grid's first column sums it: pivsum_data (id, name, amount) grouped by amount, pivoted on name, summing id.</summary>
    <Fact>
    Public Sub Pivot_sums_the_first_column_when_it_is_the_analysis_column()
        ' Three rows with distinct amounts: grouping by amount gives one row per amount, each with
        ' a single id.
        Exec("DROP TABLE IF EXISTS pivsum_data")
        Exec("CREATE TABLE pivsum_data (id INTEGER PRIMARY KEY, name VARCHAR(20), amount DECIMAL(10,2))")
        Insert("pivsum_data", {"1", "one", "1.50"}, {"2", "two", "2.00"}, {"3", "one", "3.00"})
        Dim ex = Explorer()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(ex, "xgtab"))
        OnUi(Sub() ex.txtfilter.Text = "pivsum_data")
        Pump()
        Try
            ClickRow(g, 0)
            OnUi(Sub()
                     AQT.Module1.last_window_created = Nothing
                     Click(ex, "mendisp_Click")
                 End Sub)
            Pump(1000)
        Finally
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
        ' The same steps as DisplayTable open the data window on pivsum_data.
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        Dim asked = 0
        MdiForm.BeginInvoke(New Action(Sub() w.menpiv.PerformClick()))
        ' the user groups by amount, pivots on name and sums id, the first column; error dialogs are answered with OK
        For i = 1 To 40
            Pump(200)
            OnUi(Sub()
                     For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                         f.comok.PerformClick()
                     Next
                     Dim d = Application.OpenForms.OfType(Of AQT.dbapiv)().FirstOrDefault(Function(x) x.Visible)
                     If d Is Nothing OrElse asked > 0 Then Return
                     asked = i
                     ' the dialog keeps the group column an earlier pivot chose, so it is cleared first
                     d.lstgroup.ClearSelected()
                     ' Groups 1.50, 2.00 and 3.00 each hold one id (1, 2 and 3), so each total
                     ' must equal that id.
                     d.lstgroup.SetSelected(d.lstgroup.Items.IndexOf("amount"), True)
                     d.lstpiv.SelectedItem = "name"
                     d.lstanal.SelectedItem = "id"
                     d.comok.PerformClick()
                 End Sub)
            If asked > 0 AndAlso i > asked + 8 Then Exit For
        Next
        Dim pivot = OnUi(Function() CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbadata))
        ' The Total cells go through CDbl before CStr, so a total stored as 1 or 1.00 is compared
        ' as "1".
        Dim totals = OnUi(Function() pivot.GetXG().DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(CDbl(r.Cells("Total").Value))).ToArray)
        OnUi(Sub()
                 pivot.Close()
                 w.Close()
             End Sub)
        ' The table is dropped before the assertions run.
        Exec("DROP TABLE IF EXISTS pivsum_data")
        Assert.True(asked > 0, "no pivot dialog came up")
        Assert.Equal({"1", "2", "3"}, totals)
    End Sub

    ''' <summary>OK refused by the pivot dialog (analysis column = group column), then Cancel: no pivot runs. Table pivref_data (id, name, amount).</summary>
    <Fact>
    Public Sub Pivot_cancelled_after_a_refused_OK_opens_no_result_window()
        Exec("DROP TABLE IF EXISTS pivref_data")
        Exec("CREATE TABLE pivref_data (id INTEGER PRIMARY KEY, name VARCHAR(20), amount DECIMAL(10,2))")
        Insert("pivref_data", {"1", "one", "1.50"}, {"2", "two", "2.00"})
        Dim ex = Explorer()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(ex, "xgtab"))
        OnUi(Sub() ex.txtfilter.Text = "pivref_data")
        Pump()
        Try
            ClickRow(g, 0)
            OnUi(Sub()
                     AQT.Module1.last_window_created = Nothing
                     Click(ex, "mendisp_Click")
                 End Sub)
            Pump(1000)
        Finally
            OnUi(Sub() ex.txtfilter.Text = "")
        End Try
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        Dim before = Messages.Count
        Dim windows = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadata)().ToList())
        Dim asked = 0
        MdiForm.BeginInvoke(New Action(Sub() w.menpiv.PerformClick()))
        For i = 1 To 40
            Pump(200)
            OnUi(Sub()
                     Dim d = Application.OpenForms.OfType(Of AQT.dbapiv)().FirstOrDefault(Function(x) x.Visible)
                     If d Is Nothing OrElse asked > 0 Then Return
                     asked = i
                     d.chktab.Checked = False
                     d.chkanal.Checked = False
                     d.lstgroup.ClearSelected()
                     d.lstgroup.SetSelected(d.lstgroup.Items.IndexOf("id"), True)
                     d.lstpiv.SelectedItem = "name"
                     d.lstanal.SelectedItem = "id"
                     d.comok.PerformClick()
                     d.comcan.PerformClick()
                 End Sub)
            If asked > 0 AndAlso i > asked + 8 Then Exit For
        Next
        ' Except leaves only data windows that were not open before. The test expects none, since
        ' no pivot should run.
        Dim added = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadata)().Except(windows).ToList())
        OnUi(Sub()
                 For Each f In added
                     f.Close()
                 Next
                 w.Close()
             End Sub)
        Exec("DROP TABLE IF EXISTS pivref_data")
        Assert.True(asked > 0, "no pivot dialog came up")
        Assert.Contains(Messages.Skip(before), Function(m) m.Contains("Analysis column cannot be the same as a Group column"))
        Assert.Empty(added)
    End Sub

End Class
