''' <summary>
''' Helpers shared by the tests that drive the program's forms (the administration component's,
''' Run Procedure's and others'): SQL on the explorer's connection, the Extended edition's check
''' passed as tests begin behind licence checks, the explorer's table or routine chosen, the admin
''' toolbar clicked, a form's members, grid, handlers and dialogs, cells clicked and keys typed as
''' the mouse and keyboard do. Those classes inherit it.
''' </summary>
Public MustInherit Class AdminHost

    Friend Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Friend Shared Function Schema(dsn As String) As String
        Return If(dsn = "AQTPostgres", "public", SampleDb)
    End Function

    ''' <summary>Runs sql on the explorer's connection; errors are given back.</summary>
    Friend Shared Function Exec(ex As AQT.dbatab, sql As String) As String
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim rc = q.ExecDirect(sql)
                        Dim e = If(rc = 0 Or rc = 1, "", q.GetError)
                        q.CloseQuery("test")
                        If ex.db.dbobj.InTransaction Then ex.db.dbobj.Commit()
                        Return e
                    End Function)
    End Function

    Friend Shared Function Values(ex As AQT.dbatab, sql As String) As List(Of String)
        Return OnUi(Function()
                        Dim q As aqtdbinterface.aqtquery = ex.db.dbobj.CreateQuery(-1)
                        Dim r As New List(Of String)
                        Assert.Equal(0, q.ExecDirect(sql))
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r
                    End Function)
    End Function

    ''' <summary>Signs on to dsn with the Extended edition's check passed, runs the test, and gives the check back.</summary>
    Friend Shared Sub Extended(dsn As String, test As Action(Of AQT.dbatab))
        Dim ex = Connect(dsn)
        Dim saved = OnUi(Function() AQT.ModLicense.regtype)
        OnUi(Sub() AQT.ModLicense.regtype = "X")
        Try
            test(ex)
        Finally
            OnUi(Sub() AQT.ModLicense.regtype = saved)
        End Try
    End Sub

    ''' <summary>The explorer with its schema chosen in the tree and table as the current row of the tables list.</summary>
    Friend Shared Sub Choose(ex As AQT.dbatab, sch As String, table As String, Optional list As String = "Tables")
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = list)
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = list)
                 Dim node = top_nodes(top.Nodes).FirstOrDefault(Function(n) n.Text.Trim = sch)
                 Assert.True(node IsNot Nothing, "no tree node " & sch & ": " & ex.ToolStripStatusLabel1.Text)
                 ex.tv.SelectedNode = Nothing
                 ex.tv.SelectedNode = node
             End Sub)
        Pump()
        OnUi(Sub() ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        OnUi(Sub()
                 Dim grid = ex.getxgtab
                 Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value).Trim = table)
                 Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & ex.ToolStripStatusLabel1.Text)
                 grid.CurrentRow = Nothing
                 grid.CurrentRow = row
             End Sub)
        Pump()
    End Sub

    Friend Shared Function top_nodes(ns As TreeNodeCollection) As List(Of TreeNode)
        Dim all As New List(Of TreeNode)
        For Each n As TreeNode In ns
            all.Add(n) : all.AddRange(top_nodes(n.Nodes))
        Next
        Return all
    End Function

    ''' <summary>Makes table in sch again with the given columns, chooses it in the explorer and opens Alter Table on it.</summary>
    Friend Shared Sub AlterTable(ex As AQT.dbatab, sch As String, table As String, columns As String)
        Exec(ex, "drop table if exists " & sch & "." & table)
        Assert.Equal("", Exec(ex, "create table " & sch & "." & table & " (" & columns & ")"))
        Choose(ex, sch, table)
        AdminClick(ex, "Alter Table")
    End Sub

    ''' <summary>Clicks the admin toolbar entry titled title (a drop-down item, or a button that runs one action), as a user does.</summary>
    Friend Shared Sub AdminClick(ex As AQT.dbatab, title As String)
        OnUi(Sub()
                 Dim ts As ToolStrip = ex.GetType().GetProperty("tsadmin", Priv).GetValue(ex)
                 For Each it As ToolStripItem In ts.Items
                     Dim dd = TryCast(it, ToolStripDropDownButton)
                     If dd IsNot Nothing And it.Available Then
                         For Each sub1 As ToolStripItem In dd.DropDownItems
                             If sub1.Text = title Then sub1.PerformClick() : Return
                         Next
                     End If
                     If it.Available And Val(CStr(it.Tag)) > 0 AndAlso AQT.sysadmin.adm_get_action(ex.db.db_group, CShort(Val(CStr(it.Tag)))).title = title Then
                         ex.GetType().GetMethod("tsadmin_ItemClicked", Priv).Invoke(ex, {ts, New ToolStripItemClickedEventArgs(it)})
                         Return
                     End If
                 Next
                 Assert.True(False, "no admin entry " & title)
             End Sub)
        Pump()
    End Sub

    Friend Shared Function Grid(f As Form, name As String) As Xceed.Grid.GridControl
        Dim p = f.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(f)
        Return f.GetType().GetField(name, Priv).GetValue(f)
    End Function

    Friend Shared Sub Click(f As Form, handler As String)
        f.GetType().GetMethod(handler, Priv).Invoke(f, {Nothing, EventArgs.Empty})
    End Sub

    Friend Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    Friend Shared Function GridRows(g As Xceed.Grid.GridControl) As String()
        Return g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(If(c.Value, "")).Trim).ToArray)).ToArray()
    End Function

    Friend Shared Sub Sql(ex As AQT.dbatab, ParamArray stmts As String())
        OnUi(Sub()
                 For Each s In stmts
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Dim rc = q.ExecDirect(s)
                     Assert.True(rc = 0 Or rc = 1, s & ": " & q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
    End Sub

    Friend Shared Function WaitForDialog(Of T As Form)() As T
        For i = 1 To 50
            Pump(200)
            Dim d = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso NotInLoad()))
            If d IsNot Nothing Then Return d
        Next
        Throw New Xunit.Sdk.XunitException("no " & GetType(T).Name & " dialog: " & String.Join(" / ", Messages))
    End Function

    ''' <summary>Shows the objects of type (Procedures, Functions, Views) in schema in the middle grid and makes name current. A schema made after the tree was read needs the tree read again; a single schema is selected by the program itself.</summary>
    Friend Shared Sub SelectObject(ex As AQT.dbatab, type As String, schema As String, name As String)
        For attempt = 1 To 3
            OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = type))
            Pump()
            Dim found = OnUi(Function()
                                 Dim node = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = type).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = schema)
                                 If node Is Nothing Then ex.RefreshExplorer() : Return False
                                 ex.tv.SelectedNode = node
                                 Click(ex, "menrefm_Click")
                                 Return True
                             End Function)
            Pump()
            If found Then Exit For
        Next
        OnUi(Sub()
                 Dim g As Xceed.Grid.GridControl = Member(ex, "xgtab")
                 g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(If(r.Cells(0).Value, "")).Trim = name)
             End Sub)
        Pump()
    End Sub

    ''' <summary>The view that the grid draws its rows in.</summary>
    Friend Shared Function View(g As Xceed.Grid.GridControl) As DataGridView
        Return g.Controls.OfType(Of DataGridView)().First()
    End Function

    ''' <summary>Clicks the middle of a cell with the left button, as the mouse does.</summary>
    Friend Shared Sub ClickCell(g As Xceed.Grid.GridControl, row As Integer, col As Integer)
        OnUi(Sub()
                 Dim v = View(g)
                 Dim r = v.GetCellDisplayRectangle(col, row, False)
                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
                 GetType(Control).GetMethod("OnMouseDown", Priv).Invoke(v, {e})
                 GetType(Control).GetMethod("OnMouseUp", Priv).Invoke(v, {e})
                 GetType(Control).GetMethod("OnMouseClick", Priv).Invoke(v, {e})
             End Sub)
        Pump()
    End Sub

    ''' <summary>The control of c that has the keyboard focus.</summary>
    Friend Shared Function Focused(c As Control) As Control
        If c.Focused Then Return c
        For Each child As Control In c.Controls
            Dim f = Focused(child)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Types text into the control of form that has the focus, key by key as the keyboard sends it (key down, character, key up), then presses last; a key that a control on the way takes (Enter) goes no further.</summary>
    Friend Shared Sub TypeKeys(form As Form, text As String, Optional last As Keys = Keys.None)
        OnUi(Sub()
                 Dim wndProc = GetType(Control).GetMethod("WndProc", Priv)
                 Dim send = Sub(msg As Integer, w As Integer)
                                Dim ctl = Focused(form)
                                Assert.True(ctl IsNot Nothing, "no control has the focus")
                                Dim m = Message.Create(ctl.Handle, msg, New IntPtr(w), IntPtr.Zero)
                                If msg = &H100 AndAlso ctl.PreProcessMessage(m) Then Return
                                wndProc.Invoke(ctl, {m})
                            End Sub
                 For Each ch In text
                     send(&H100, AscW(Char.ToUpper(ch)))
                     send(&H102, AscW(ch))
                     send(&H101, AscW(Char.ToUpper(ch)))
                 Next
                 If last <> Keys.None Then send(&H100, last)
             End Sub)
        Pump()
    End Sub

    ''' <summary>Run Procedure on the explorer's current routine, as its menu opens it.</summary>
    Friend Shared Function OpenRunProcedure(ex As AQT.dbatab) As AQT.dbarunproc
        Dim f = OnUi(Function()
                         Click(ex, "menrunproc_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        Return f
    End Function

    ''' <summary>Runs the form's handler as a click does and gives back the text of the modal text window it opens, closed as a user closes it ("" when none shows within tries fifths of a second).</summary>
    Friend Shared Function ShownText(f As Form, handler As String, Optional tries As Integer = 100) As String
        MdiForm.BeginInvoke(Sub() Click(f, handler))
        For i = 1 To tries
            Pump(200)
            Dim shown = OnUi(Function()
                                 Dim m = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(x) x.Visible)
                                 If m Is Nothing Then Return Nothing
                                 Dim t = m.txtmsg.Text
                                 m.Close()
                                 Return t
                             End Function)
            If shown IsNot Nothing Then Return shown
        Next
        Return ""
    End Function

    ''' <summary>Runs work and gives back the texts of the program's error dialogs (dbaerr) it showed, each closed with OK.</summary>
    Friend Shared Function ErrorsOf(work As Action) As List(Of String)
        Dim errors As New List(Of String)
        Dim answer As Timer = Nothing
        OnUi(Sub()
                 answer = New Timer With {.Interval = 250}
                 AddHandler answer.Tick, Sub()
                                             For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                                                 errors.Add(f.lbltext.Text)
                                                 f.comok.PerformClick()
                                             Next
                                         End Sub
                 answer.Start()
             End Sub)
        work()
        OnUi(Sub() answer.Stop())
        Return errors
    End Function

    ''' <summary>Tools > Data Loader on table, as the explorer opens it: File as the source, the file, its heading line and quoted strings, setup's own choices if given, then Load; the Load window's status.</summary>
    Friend Shared Function LoadFile(ex As AQT.dbatab, sch As String, table As String, file As String, Optional setup As Action(Of AQT.dbaload) = Nothing) As String
        Return OnUi(Function()
                        GetType(AQT.dbatab).GetMethod("load_data", Priv, Nothing, {GetType(String), GetType(String), GetType(String)}, Nothing).Invoke(ex, {"T", sch, table})
                        Dim f = AQT.My.MyProject.Forms.dbaload
                        Application.DoEvents()
                        f.tvsource.SelectedNode = f.tvsource.Nodes.Find("F", True)(0)
                        f._cmbfile_0.Text = file
                        f.chkrowflag.Checked = True
                        f.txtsdelim.Text = """"
                        f._chkmode_0.Checked = True
                        If setup IsNot Nothing Then setup(f)
                        f._comload_0.PerformClick()
                        Dim s = f.ToolStripStatusLabel1.Text
                        f.Close()
                        Return s
                    End Function)
    End Function

    ''' <summary>Load > Load all Tables in Schema from the explorer on table, once its grid lists table (a prompt for a source schema is closed): files from dir with no heading line, the rows matching filter ticked.</summary>
    Friend Shared Function OpenLoadAll(ex As AQT.dbatab, sch As String, table As String, dir As String, filter As String) As AQT.dbaloadM
        Choose(ex, sch, table)
        MdiForm.BeginInvoke(Sub() Click(ex, "menloadM_Click"))
        Dim f = OnUi(Function() AQT.My.MyProject.Forms.dbaloadM)
        For i = 1 To 50
            Pump(200)
            ' A window whose last source was tables asks for the source schema first: Close.
            Dim prompt = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbanewtab).FirstOrDefault(Function(x) x.Visible))
            If prompt IsNot Nothing Then
                OnUi(Sub() prompt.comcancel.PerformClick())
            ElseIf OnUi(Function() GridRows(Grid(f, "xg")).Any(Function(r) r.Contains("|" & table & "|"))) Then
                Exit For
            End If
        Next
        OnUi(Sub()
                 f.tv.SelectedNode = f.tv.Nodes.Find("F", True)(0)
                 f.txtdir.Text = dir & "/"
                 f.chknames1.Checked = False
                 f.txtfilter.Text = filter
                 For Each r In Grid(f, "xg").DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(x) x.Visible)
                     r.Cells(0).Value = True
                 Next
             End Sub)
        Pump()
        Return f
    End Function

    ''' <summary>The Value cell of the Load all Tables options grid's row captioned caption.</summary>
    Friend Shared Function OptionCell(f As AQT.dbaloadM, caption As String) As Xceed.Grid.Cell
        Return Grid(f, "xgopts").DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(x) CStr(x.Cells(0).Value) = caption).Cells(1)
    End Function

    ''' <summary>The message boxes shown since the count was before, joined.</summary>
    Friend Shared Function NewMessages(before As Integer) As String
        SyncLock Messages
            Return String.Join(" / ", Messages.Skip(before))
        End SyncLock
    End Function

End Class
