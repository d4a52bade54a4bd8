''' <summary>
''' The main window's Selective Close, its window-list bar (a click on a button, the right-click
''' popup and Rename) and the explorer's Organize Favorites, with an explorer, a SQL window and a
''' data window open, driven as the user's mouse drives them.
''' </summary>
Public Class WindowListTests

    ''' <summary>
    ''' Tests drive the main window's MDI children by invoking private event handlers through
    ''' reflection, using the Priv flags, and by feeding mouse events straight to the window-list
    ''' strip. ThreeWindows opens an explorer, a SQL window and a data window. Each test then hands
    ''' them to CloseAll in a Finally, which leaves the explorer open. Answer handles handlers that
    ''' show a modal form: it queues the handler, polls for the form by type name, queues the reply,
    ''' and rethrows any exception the reply raised. The favourites test points the explorer at a
    ''' temporary file and puts the old name back afterwards.
    ''' </summary>
    Private Const Priv = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared ReadOnly Property Mdi As AQT.dbamdi
        Get
            Return AQT.My.MyProject.Forms.dbamdi
        End Get
    End Property

    Private Shared Sub Click(o As Object, handler As String)
        ' The handler gets a Nothing sender and empty event args, so Click only suits handlers
        ' that do not read their sender.
        o.GetType().GetMethod(handler, Priv).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Starts work that shows a modal form, waits for that form and answers it (a hang fails).</summary>
    Private Shared Sub Answer(start As Action, formName As String, reply As Action(Of Form))
        ' The handler is queued rather than called, because a modal ShowDialog would not return
        ' until answered; the polling below finds the form while it is up.
        MdiForm.BeginInvoke(start)
        Dim f As Form = Nothing
        ' The loop makes 100 tries 100 ms apart, so a form that has not appeared after about ten
        ' seconds fails the assertion below.
        For i = 1 To 100
            Threading.Thread.Sleep(100)
            ' The first open form whose type name matches, that is visible and for which NotInLoad
            ' holds, is taken.
            f = OnUi(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType.Name = formName AndAlso x.Visible AndAlso NotInLoad()))
            If f IsNot Nothing Then Exit For
        Next
        Assert.True(f IsNot Nothing, formName & " was not shown")
        Dim failure As Exception = Nothing
        ' The reply is queued too, and the wait gives False after 20000 ms if it has not finished,
        ' which reports a hang. An exception inside reply is caught there and rethrown on the test
        ' thread.
        Assert.True(MdiForm.BeginInvoke(Sub()
                                            Try
                                                reply(f)
                                            Catch ex As Exception
                                                failure = ex
                                            End Try
                                        End Sub).AsyncWaitHandle.WaitOne(20000), formName & " hung")
        If failure IsNot Nothing Then Throw failure
        Pump()
    End Sub

    ''' <summary>The explorer, the SQL window its Run SQL opens and the data window a query run there opens.</summary>
    Private Shared Function ThreeWindows() As Form()
        Dim ex = Connect("AQTMariaDB")
        Dim sql = OnUi(Function()
                           ' The new SQL window becomes the MDI's active child, which is why it is
                           ' read back from ActiveMdiChild.
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim w = CType(Mdi.ActiveMdiChild, AQT.dbasql)
                           w.ec.Text = "SELECT 1 AS n"
                           w.menrunquery.PerformClick()
                           Return w
                       End Function)
        Pump()
        ' The data window is the SQL window's dbasql_dbadata, or last_window_created when that is
        ' Nothing. The order explorer, SQL window, data window is the index order every test
        ' relies on.
        Return OnUi(Function() New Form() {ex, sql, If(sql.dbasql_dbadata, AQT.Module1.last_window_created)})
    End Function

    Private Shared Sub CloseAll(w As Form())
        OnUi(Sub()
                 ' The explorer stays open for later tests and is set back to Normal. The
                 ' IsDisposed checks skip windows a test already closed, such as the data window
                 ' after Selective Close.
                 w(0).WindowState = FormWindowState.Normal
                 If Not w(2).IsDisposed Then w(2).Close()
                 If Not w(1).IsDisposed Then w(1).Close()
             End Sub)
        Pump()
    End Sub

    ''' <summary>The window-list button of a window.</summary>
    Private Shared Function ButtonOf(f As Form) As ToolStripButton
        ' Only buttons whose Tag is a buttontag pointing at the form count; First throws when the
        ' window has no button.
        Return Mdi.ts.Items.OfType(Of ToolStripButton).First(Function(x) TypeOf x.Tag Is AQT.buttontag AndAlso CType(x.Tag, AQT.buttontag).f Is f)
    End Function

    ''' <summary>The mouse moved onto a point of the bar and pressed there, as X delivers it to the strip.</summary>
    Private Shared Sub MouseDown(button As MouseButtons, p As Point)
        ' The press carries a click count of 1. The move before it puts the pointer at the same
        ' point, as a real move-then-press would.
        Dim e As New MouseEventArgs(button, 1, p.X, p.Y, 0)
        GetType(ToolStrip).GetMethod("OnMouseMove", Priv).Invoke(Mdi.ts, {New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0)})
        GetType(ToolStrip).GetMethod("OnMouseDown", Priv).Invoke(Mdi.ts, {e})
    End Sub

    <Fact>
    Public Sub Selective_close_closes_the_ticked_window_only()
        Dim w = ThreeWindows()
        Try
            ' Activating the data window is what the reply below expects: only its title is ticked
            ' in lstwin when the dialog opens, so OK closes just that window.
            OnUi(Sub() w(2).Activate())
            Answer(Sub() Mdi.menclose_Click(Nothing, EventArgs.Empty), "dbawin",
                   Sub(d)
                       Dim lst As CheckedListBox = d.Controls.Find("lstwin", True).First()
                       Assert.Equal({w(2).Text}, lst.CheckedItems.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
                       Click(d, "comok_Click")
                   End Sub)
            Dim open = OnUi(Function() Mdi.MdiChildren.ToList())
            Assert.DoesNotContain(w(2), open)
            Assert.Contains(w(0), open)
            Assert.Contains(w(1), open)
        Finally
            CloseAll(w)
        End Try
    End Sub

    <Fact>
    Public Sub Window_list_button_click_brings_its_window_to_the_front_and_closes_none()
        Dim w = ThreeWindows()
        Try
            OnUi(Sub() w(0).Activate())
            Pump()
            Dim active = OnUi(Function()
                                  Dim b = ButtonOf(w(1))
                                  ' a left click on the upper half of the SQL window's button, left of its close box
                                  MouseDown(MouseButtons.Left, New Point(b.Bounds.Left + b.Width \ 3, b.Bounds.Top + 4))
                                  ' ts_ItemClicked is invoked directly with the button as the
                                  ' clicked item, after the press recorded where on the button it
                                  ' landed.
                                  Mdi.GetType().GetMethod("ts_ItemClicked", Priv).Invoke(Mdi, {Mdi.ts, New ToolStripItemClickedEventArgs(b)})
                                  Application.DoEvents()
                                  Return Mdi.ActiveMdiChild
                              End Function)
            Pump()
            Assert.Same(w(1), active)
            ' All three windows must still be undisposed MDI children, so the click closed none.
            Assert.True(OnUi(Function() w.All(Function(f) Not f.IsDisposed AndAlso Mdi.MdiChildren.Contains(f))))
        Finally
            CloseAll(w)
        End Try
    End Sub

    <Fact>
    Public Sub Right_click_on_a_button_shows_rename_and_close_and_rename_renames_its_window()
        Dim w = ThreeWindows()
        Try
            Dim shown = OnUi(Function()
                                 Dim b = ButtonOf(w(1))
                                 ' A right press four pixels above the button's bottom, in its
                                 ' left third.
                                 MouseDown(MouseButtons.Right, New Point(b.Bounds.Left + b.Width \ 3, b.Bounds.Bottom - 4))
                                 Return {Mdi.menrename.Available, Mdi.menbutclose.Available}
                             End Function)
            Assert.Equal({True, True}, shown)
            Answer(Sub() Mdi.menrename_Click(Mdi.menrename, EventArgs.Empty), "dbarename",
                   Sub(r)
                       CType(r.Controls.Find("txtnew", True).First(), TextBox).Text = "Wl query"
                       Click(r, "comok_Click")
                   End Sub)
            ' Trim allows for spaces around the button's caption.
            Assert.Equal("Wl query", OnUi(Function() ButtonOf(w(1)).Text.Trim))
            Assert.Equal("Wl query", OnUi(Function() CType(w(1), AQT.dbasql).window_renamed))
        Finally
            CloseAll(w)
        End Try
    End Sub

    <Fact>
    Public Sub Organize_favorites_moves_up_and_down_and_deletes_a_favourite()
        Dim ex = Connect("AQTMariaDB")
        ' The "N" format gives a GUID without hyphens, so each run uses a file name of its own.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "wlfav_" & Guid.NewGuid.ToString("N") & ".txt")
        Dim saved = ex.db.fav_fname
        Dim seen As New List(Of String)
        Try
            OnUi(Sub()
                     ' The explorer's favourites file is switched before the three names are
                     ' added, and the Finally restores the saved name.
                     ex.db.fav_fname = file
                     For Each n In {"wl_a", "wl_b", "wl_c"}
                         AQT.modFav.favourites_add(file, "", "", n, "T", "", "", n, "")
                     Next
                 End Sub)
            ' the explorer's Favorites > Organize
            Answer(Sub() ex.GetType().GetMethod("menfavp_Click", Priv).Invoke(ex, {ex.menfavp, EventArgs.Empty}), "dbafavorg",
                   Sub(d)
                       Dim tv As TreeView = d.Controls.Find("tv", True).First()
                       Dim order = Function() String.Join(",", tv.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                       seen.Add(order())
                       ' Worked sequence: with wl_b selected, _comup_0 moves it up to give
                       ' wl_b,wl_a,wl_c. _comup_1 moves the still-selected wl_b back down to give
                       ' wl_a,wl_b,wl_c. Deleting node 2, wl_c, leaves wl_a,wl_b.
                       tv.SelectedNode = tv.Nodes(0).Nodes(1)
                       Click(d, "_comup_0_Click")
                       seen.Add(order())
                       Click(d, "_comup_1_Click")
                       seen.Add(order())
                       tv.SelectedNode = tv.Nodes(0).Nodes(2)
                       Click(d, "comdelf_Click")
                       seen.Add(order())
                       ' Cancel closes the modal dialog, which lets the queued menfavp_Click call
                       ' return.
                       Click(d, "comcan_Click")
                   End Sub)
            Assert.Equal({"wl_a,wl_b,wl_c", "wl_b,wl_a,wl_c", "wl_a,wl_b,wl_c", "wl_a,wl_b"}, seen.ToArray())
        Finally
            ex.db.fav_fname = saved
            ' The temporary favourites file is removed even when an assertion failed.
            IO.File.Delete(file)
        End Try
    End Sub

End Class
