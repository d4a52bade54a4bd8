''' <summary>
''' The main window (dbamdi): arrange, selectively tile or close, switch, rename windows, the
''' window-list bar's layout and the exit decision; and charts (dbachart) made
''' from a table in the explorer and the image export.
''' </summary>
Public Class MainWindowChartTests

    ''' <summary>
    ''' Includes both public and non-public instance members, so the helpers below can reach
    ''' handlers and fields whatever their declared access.
    ''' </summary>
    Private Const Priv = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Mdi As AQT.dbamdi
        Get
            ' Each test goes through this one default instance of the main window; the child
            ' windows and the window-list bar it checks live on it.
            Return AQT.My.MyProject.Forms.dbamdi
        End Get
    End Property

    ''' <summary>Runs a menu handler of a form, as its click does.</summary>
    Private Shared Sub Click(o As Object, handler As String)
        ' The handler gets Nothing as its sender. A name that does not match a method makes
        ' GetMethod return Nothing, so the call fails at once.
        o.GetType().GetMethod(handler, Priv).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Starts work that shows a modal form, waits for that form and answers it.</summary>
    Private Shared Sub Answer(start As Action, formName As String, reply As Action(Of Form))
        ' BeginInvoke only queues the work on the UI thread, so this thread is free to poll while
        ' a modal dialog blocks in its own message loop. A blocking OnUi call here would not
        ' return until the dialog closed.
        MdiForm.BeginInvoke(start)
        Dim f As Form = Nothing
        ' Polls up to 100 times at 100 ms, about ten seconds. It matches the first visible open
        ' form whose type name equals formName.
        For i = 1 To 100
            Threading.Thread.Sleep(100)
            f = OnUi(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType.Name = formName AndAlso x.Visible))
            If f IsNot Nothing Then Exit For
        Next
        Assert.True(f IsNot Nothing, formName & " was not shown")
        ' The reply runs on the UI thread. Pump then lets the dialog close and the queued work
        ' finish before the caller asserts.
        OnUi(Sub() reply(f))
        Pump()
    End Sub

    ''' <summary>A chart window of the program's own, opened as the explorer's Edit > Chart Middle Grid does.</summary>
    Private Shared Function NewChild(ex As AQT.dbatab) As AQT.dbachart
        ' Takes the last dbachart among the MDI children as the window the handler just opened.
        Return OnUi(Function()
                        Click(ex, "menchartm_Click")
                        Return Mdi.MdiChildren.OfType(Of AQT.dbachart).Last()
                    End Function)
    End Function

    <Fact>
    Public Sub Cascade_and_tile_arrange_the_child_windows()
        Dim ex = Connect("AQTMariaDB")
        Dim c = NewChild(ex)
        Try
            Dim bounds = OnUi(Function()
                                  ' Both windows are put in Normal state before arranging, so the
                                  ' Bounds read after each arrangement show where it placed them.
                                  ex.WindowState = FormWindowState.Normal
                                  c.WindowState = FormWindowState.Normal
                                  Dim r As New List(Of Rectangle())
                                  For Each h In {"menth_Click", "mentv_Click", "mencas_Click"}
                                      Click(Mdi, h)
                                      ' DoEvents lets the layout run before Bounds are read. Entry
                                      ' 0 of the result is tile horizontal, entry 1 is tile
                                      ' vertical and entry 2 is cascade; each entry holds the
                                      ' explorer's bounds, then the chart's.
                                      Application.DoEvents()
                                      r.Add({ex.Bounds, c.Bounds})
                                  Next
                                  Return r
                              End Function)
            ' tile horizontal: one above the other; tile vertical: side by side; cascade: offset
            Assert.NotEqual(bounds(0)(0).Top, bounds(0)(1).Top)
            Assert.Equal(bounds(0)(0).Left, bounds(0)(1).Left)
            Assert.NotEqual(bounds(1)(0).Left, bounds(1)(1).Left)
            Assert.Equal(bounds(1)(0).Top, bounds(1)(1).Top)
            Assert.NotEqual(bounds(2)(0).Location, bounds(2)(1).Location)
        Finally
            OnUi(Sub() c.Close())
        End Try
    End Sub

    <Fact>
    Public Sub Selective_tile_tiles_the_ticked_windows_and_minimises_the_others()
        Dim ex = Connect("AQTMariaDB")
        Dim c = NewChild(ex)
        Try
            ' Makes the chart the active child before the Selective Tile dialog opens, since that
            ' dialog ticks the active window at start.
            OnUi(Sub() c.Activate())
            Answer(Sub() Click(Mdi, "menst_Click"), "dbawin",
                   Sub(w)
                       ' The search takes in nested controls. First throws if lstwin is missing.
                       Dim lst As CheckedListBox = w.Controls.Find("lstwin", True).First()
                       ' the active chart window starts ticked; the explorer does not
                       Assert.Equal({c.Text}, lst.CheckedItems.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
                       Click(w, "comok_Click")
                   End Sub)
            ' After OK the unticked explorer is minimised, and the ticked chart stays Normal.
            Assert.Equal(FormWindowState.Minimized, OnUi(Function() ex.WindowState))
            Assert.Equal(FormWindowState.Normal, OnUi(Function() c.WindowState))
        Finally
            ' Restores the explorer and closes the chart even when an assertion above has failed.
            OnUi(Sub()
                     ex.WindowState = FormWindowState.Normal
                     c.Close()
                 End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub Window_list_button_activates_its_window_and_rename_changes_its_caption()
        Dim ex = Connect("AQTMariaDB")
        Dim c = NewChild(ex)
        Try
            Dim button = OnUi(Function()
                                  ' The explorer is activated first. Otherwise the chart could
                                  ' already be active and the check that follows would pass
                                  ' without the dropdown click.
                                  Mdi.Activate()
                                  ex.Activate()
                                  Dim b = Mdi.ts.Items.OfType(Of ToolStripButton).First(Function(x) TypeOf x.Tag Is AQT.buttontag AndAlso CType(x.Tag, AQT.buttontag).f Is c)
                                  ' the window list in the bar's dropdown: open it and click the chart window's entry
                                  Dim dd = Mdi.ts.Items.OfType(Of ToolStripDropDownButton).First(Function(x) x.Name = "x")
                                  ' The opening handler is run directly before the dropdown's
                                  ' items are read. The chart's entry is found by the window
                                  ' stored in its buttontag.
                                  Mdi.GetType().GetMethod("ts_downdropdown_opening", Priv).Invoke(Mdi, {dd, EventArgs.Empty})
                                  Dim item = dd.DropDownItems.Cast(Of ToolStripItem).First(Function(x) TypeOf x.Tag Is AQT.buttontag AndAlso CType(x.Tag, AQT.buttontag).f Is c)
                                  ' Calls the item-clicked handler directly with that entry, as
                                  ' choosing it in the dropdown would.
                                  Mdi.ts_dropdown_item_clicked(dd, New ToolStripItemClickedEventArgs(item))
                                  Application.DoEvents()
                                  Return b
                              End Function)
            ' The dropdown entry has made the chart the active child.
            Assert.Same(c, OnUi(Function() Mdi.ActiveMdiChild))
            ' right-click the button, then Rename in its popup
            OnUi(Sub() Mdi.show_popup_menu(button))
            Answer(Sub() Mdi.menrename_Click(Nothing, EventArgs.Empty), "dbarename",
                   Sub(w)
                       CType(w.Controls.Find("txtnew", True).First(), TextBox).Text = "My chart"
                       Click(w, "comok_Click")
                   End Sub)
            ' Trim takes off any padding around the button's caption before it is compared with
            ' the new name.
            Assert.Equal("My chart", OnUi(Function() button.Text.Trim))
        Finally
            OnUi(Sub() c.Close())
        End Try
    End Sub

    <Fact>
    Public Sub Toolbar_layout_options_move_the_window_list_and_its_text()
        ' Connecting only makes sure the main window is up; the explorer it returns is not used.
        Connect("AQTMariaDB")
        Dim seen = OnUi(Function()
                            Dim r As New List(Of String)
                            Click(Mdi, "menalign2_Click")
                            r.Add(Mdi.ts.Dock.ToString)
                            Click(Mdi, "menalign3_Click")
                            r.Add(Mdi.ts.Dock.ToString)
                            ' The sender passed in picks which option of the alignment group runs.
                            ' _menalign_1 docks the bar at the bottom, as the expected list shows.
                            Mdi.menalign_Click(Mdi._menalign_1, EventArgs.Empty)
                            r.Add(Mdi.ts.Dock.ToString)
                            ' Text Beside, then Text Below
                            Mdi.mentit_Click(Mdi._mentit_1, EventArgs.Empty)
                            ' The first button of the bar stands for all of them when reading the
                            ' text placement.
                            r.Add(Mdi.ts.Items.OfType(Of ToolStripButton).First().TextImageRelation.ToString)
                            Mdi.mentit_Click(Mdi._mentit_0, EventArgs.Empty)
                            r.Add(Mdi.ts.Items.OfType(Of ToolStripButton).First().TextImageRelation.ToString)
                            Return r
                        End Function)
        ' Puts the bar back in its place for later tests. This runs before the assertion, so a
        ' failure does not leave the bar moved.
        OnUi(Sub() Mdi.toolbar_location(0))
        Assert.Equal({"Left", "Right", "Bottom", "ImageBeforeText", "ImageAboveText"}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub Exit_with_save_session_on_close_asks_and_cancel_keeps_AQT_open()
        Connect("AQTMariaDB")
        ' Keeps the user's option value so the Finally block can put it back.
        Dim saved = OnUi(Function() AQT.Module1.opt.SaveSessionOnClose.value)
        ' The test builds the event args itself, so it can read Cancel after the handler has set
        ' it. Cancel starts as False.
        Dim args As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Try
            OnUi(Sub()
                     AQT.Module1.opt.SaveSessionOnClose.value = 1
                     AQT.Module1.SessionOpenClose = True
                 End Sub)
            ' the routine that decides on exit, as closing the main window runs it; Cancel in the
            ' session-save dialog
            Answer(Sub() Mdi.GetType().GetMethod("dbamdi_FormClosing", Priv).Invoke(Mdi, {Mdi, args}), "dbasessionsave",
                   Sub(w) Click(w, "btnnosave_Click"))
            ' Cancel is True, so the close is stopped, and ClosingAQT stays False, so the program
            ' keeps running.
            Assert.True(args.Cancel)
            Assert.False(OnUi(Function() AQT.Module1.ClosingAQT))
        Finally
            OnUi(Sub()
                     AQT.Module1.opt.SaveSessionOnClose.value = saved
                     ' ClosingAQT is reset even on failure, so a later test does not find the
                     ' program marked as closing.
                     AQT.Module1.ClosingAQT = False
                 End Sub)
        End Try
    End Sub

    ''' <summary>The explorer on MariaDB with a new table (label, amount; a 10, b 20, c 35) selected in its middle grid.</summary>
    Private Shared Function TableInExplorer() As Tuple(Of AQT.dbatab, String)
        Dim ex = Connect("AQTMariaDB")
        ' Ten hex characters from a new GUID give each run its own table name.
        Dim table = "mwc_" & Guid.NewGuid.ToString("N").Substring(0, 10)
        OnUi(Sub()
                 Dim db = ex.db.dbobj
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE " & table & " (label VARCHAR(10), amount INTEGER)"))
                 ' Each row goes through a prepared INSERT with two text parameters. The amount
                 ' reaches the server as a string such as "10" in an INTEGER column.
                 For Each row In {({"a", "10"}), ({"b", "20"}), ({"c", "35"})}
                     Dim q = db.CreateQuery(-1)
                     Dim severe As Boolean
                     Assert.Equal(0, q.Prepare("INSERT INTO " & table & " VALUES (?, ?)"))
                     q.AddParm("p", 12, 20, 0, True, 1)
                     q.AddParm("p", 12, 20, 0, True, 1)
                     Assert.Equal(0, CInt(q.SetParms(row)))
                     Assert.True(q.Execute(severe) <= 1, q.GetError)
                     q.CloseQuery("test")
                 Next
                 ' Walks the explorer's tree to the first root's "Tables and Views" node and then
                 ' to a schema node: public, (noschema) or the sample database name. If none of
                 ' these is found, it stays on the type node. The middle grid is then refreshed.
                 Dim types = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Tables and Views")
                 ex.tv.SelectedNode = types
                 Dim schema = types.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "public" Or n.Text = "(noschema)" Or n.Text = SampleDb)
                 ex.tv.SelectedNode = If(schema, types)
                 Click(ex, "menrefm_Click")
             End Sub)
        ' Pump lets the refresh fill the middle grid before the new table's row is looked up.
        Pump()
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = ex.GetType().GetProperty("xgtab", Priv).GetValue(ex)
                 ' A null first cell counts as an empty string. First throws if the new table is
                 ' not listed.
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = table)
             End Sub)
        Pump()
        Return Tuple.Create(ex, table)
    End Function

    <Fact>
    Public Sub Chart_table_from_the_explorer_draws_its_values_saves_and_exports_an_image()
        Dim made = TableInExplorer()
        Dim image = IO.Path.Combine(IO.Path.GetTempPath(), made.Item2 & ".png")
        Dim chart As AQT.dbachart = Nothing
        Try
            ' Table > Chart Table
            chart = OnUi(Function()
                             Click(made.Item1, "menchart_Click")
                             Return Mdi.MdiChildren.OfType(Of AQT.dbachart).Last()
                         End Function)
            Pump()
            Dim drawn = OnUi(Function()
                                 ' design: the amount column as data, label as labels
                                 chart.lstdata.SetItemChecked(chart.lstdata.Items.IndexOf("amount"), True)
                                 chart.lstlabels.SelectedItem = "label"
                                 chart.comchart.PerformClick()
                                 Dim s = chart.xc.Charts(0).Series(0)
                                 ' Each value goes through CDbl and then CStr, so the amounts 10,
                                 ' 20 and 35 read "10,20,35". TypeName gives the series class,
                                 ' here the bar series drawn by default.
                                 Return TypeName(s) & ":" & String.Join(",", s.Values.Cast(Of Object).Select(Function(v) CStr(CDbl(v))))
                             End Function)
            Assert.Equal("BarSeries:10,20,35", drawn)
            ' File > Save Chart, to a path in the program's own (backslash) form
            Dim saved = OnUi(Function()
                                 ' Reads the window's private chart object, so SaveChart can be
                                 ' called without the file dialog.
                                 Dim ch = CType(GetType(AQT.dbachart).GetField("chart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(chart), AQT.AQTChart)
                                 ' The save path is given with backslashes, the program's own
                                 ' form; the file is read back under the forward-slash form of the
                                 ' same path.
                                 ch.saveFileName = "\tmp\" & made.Item2 & ".xcf"
                                 ch.SaveChart(chart.xc)
                                 Return IO.File.ReadAllText("/tmp/" & made.Item2 & ".xcf")
                             End Function)
            IO.File.Delete("/tmp/" & made.Item2 & ".xcf")
            ' 35, the largest amount, must appear in the saved chart file.
            Assert.Contains("35", saved)
            ' Save Chart as Image (the export the image dialog runs)
            OnUi(Sub() chart.xc.ImageExport.SaveToImageFile(image, New Size(400, 300), Imaging.PixelFormat.Format32bppArgb, Imaging.ImageFormat.Png, 100, False))
            ' Using releases the bitmap's hold on the file, so the Delete in Finally can remove
            ' it.
            Using bmp As New Bitmap(image)
                Assert.Equal(New Size(400, 300), bmp.Size)
            End Using
        Finally
            OnUi(Sub()
                     If chart IsNot Nothing Then chart.Close()
                     ' Drops the table even when no chart window was made.
                     made.Item1.db.dbobj.CreateQuery(-1).ExecDirect("DROP TABLE " & made.Item2)
                 End Sub)
            IO.File.Delete(image)
        End Try
    End Sub

End Class
