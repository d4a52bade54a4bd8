''' <summary>
''' Run Procedure (E20): parameter values typed into the parameter grid with the mouse and keyboard,
''' and on MariaDB an INOUT parameter's value read back into its cell (an OUT parameter is read back
''' by the program's select of its session variable, in a result grid).
''' Objects: PostgreSQL schema e34_sch with procedure e34_calc; MariaDB procedures e34_calc and o35_calc.
''' </summary>
Public Class RunProcEditTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    Private Shared Sub Click(o As Object, handler As String)
        o.GetType().GetMethod(handler, Flags).Invoke(o, {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Sub Sql(ex As AQT.dbatab, ParamArray stmts As String())
        OnUi(Sub()
                 For Each s In stmts
                     Dim q = ex.db.dbobj.CreateQuery(-1)
                     Dim rc = q.ExecDirect(s)
                     Assert.True(rc = 0 Or rc = 1, s & ": " & q.GetError)
                     q.CloseQuery("test")
                 Next
             End Sub)
    End Sub

    ''' <summary>Shows the procedures of schema in the middle grid and makes name current. A schema made after the tree was read needs the tree read again; a single schema is selected by the program itself.</summary>
    Private Shared Sub SelectObject(ex As AQT.dbatab, schema As String, name As String)
        For attempt = 1 To 3
            OnUi(Sub() ex.tv.SelectedNode = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Procedures"))
            Pump()
            Dim found = OnUi(Function()
                                 Dim node = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Procedures").Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = schema)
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
    Private Shared Function View(g As Xceed.Grid.GridControl) As DataGridView
        Return g.Controls.OfType(Of DataGridView)().First()
    End Function

    ''' <summary>Clicks the middle of a cell with the left button, as the mouse does.</summary>
    Private Shared Sub ClickCell(g As Xceed.Grid.GridControl, row As Integer, col As Integer)
        OnUi(Sub()
                 Dim v = View(g)
                 Dim r = v.GetCellDisplayRectangle(col, row, False)
                 Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
                 GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(v, {e})
                 GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(v, {e})
                 GetType(Control).GetMethod("OnMouseClick", Flags).Invoke(v, {e})
             End Sub)
        Pump()
    End Sub

    ''' <summary>The control of c that has the keyboard focus.</summary>
    Private Shared Function Focused(c As Control) As Control
        If c.Focused Then Return c
        For Each child As Control In c.Controls
            Dim f = Focused(child)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Types text into the control of form that has the focus, key by key as the keyboard sends it (key down, character, key up), then presses last; a key that a control on the way takes (Enter) goes no further.</summary>
    Private Shared Sub TypeKeys(form As Form, text As String, Optional last As Keys = Keys.None)
        OnUi(Sub()
                 Dim wndProc = GetType(Control).GetMethod("WndProc", Flags)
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

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Parameters_typed_into_the_grid_are_the_runs_values(dsn As String)
        Dim ex = Connect(dsn)
        Dim schema = If(dsn = "AQTPostgres", "e34_sch", SampleDb)
        If dsn = "AQTPostgres" Then
            Sql(ex, "DROP SCHEMA IF EXISTS e34_sch CASCADE", "CREATE SCHEMA e34_sch",
                "CREATE PROCEDURE e34_sch.e34_calc(IN a INTEGER, INOUT b INTEGER, OUT c INTEGER) LANGUAGE plpgsql AS $$ BEGIN c := a * b; b := a + b; END $$")
        Else
            Sql(ex, "DROP PROCEDURE IF EXISTS e34_calc",
                "CREATE PROCEDURE e34_calc(IN a INTEGER, IN b INTEGER, OUT c INTEGER) SET c = a * b")
        End If
        SelectObject(ex, schema, "e34_calc")
        Dim before = Messages.Count
        Dim f = OnUi(Function()
                         Click(ex, "menrunproc_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        ' a: click, type, Enter. b: click, type, then a click on c's cell leaves it; c (OUT) starts no editor.
        ClickCell(g, 0, 1)
        TypeKeys(f, "21", Keys.Enter)
        ClickCell(g, 1, 1)
        TypeKeys(f, "2")
        ClickCell(g, 2, 1)
        Assert.False(OnUi(Function() g.DataRows(2).Cells(1).IsBeingEdited), "the OUT parameter's cell took an edit")
        Assert.Equal({"21", "2", ""}, OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()))
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        ' The run's result grid: PostgreSQL gives b and c back as a row, MariaDB its OUT parameter c.
        Dim result = OnUi(Function()
                              Dim r As Xceed.Grid.GridControl = Member(f, "last_xg")
                              Dim rows = r.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(d) String.Join("|", d.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
                              f.Close()
                              Return rows
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal({If(dsn = "AQTPostgres", "23|42", "42")}, result)
    End Sub

    ''' <summary>The values are typed into the cells; the cell's text is compared whole (a NUL in it is not passed over). A procedure that also returns rows gets its out values only after them.</summary>
    <Theory>
    <InlineData("o35_calc", "")>
    <InlineData("o38_rows", " SELECT a AS x;")>
    Public Sub MariaDB_inout_value_comes_back_into_its_cell(proc As String, rows As String)
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP PROCEDURE IF EXISTS " & proc,
            "CREATE PROCEDURE " & proc & "(IN a INTEGER, INOUT b INTEGER, OUT c INTEGER) BEGIN SET c = a * b; SET b = a + b;" & rows & " END")
        SelectObject(ex, SampleDb, proc)
        Dim before = Messages.Count
        Dim f = OnUi(Function()
                         Click(ex, "menrunproc_Click")
                         Return AQT.My.MyProject.Forms.dbarunproc
                     End Function)
        Pump()
        Dim g As Xceed.Grid.GridControl = OnUi(Function() Member(f, "xgParms"))
        ClickCell(g, 0, 1)
        TypeKeys(f, "21", Keys.Enter)
        ClickCell(g, 1, 1)
        TypeKeys(f, "2")
        OnUi(Sub() Click(f, "comrun_Click"))
        Pump(1000)
        Dim values = OnUi(Function()
                              Dim v = g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                              f.Close()
                              Return v
                          End Function)
        Assert.Empty(Messages.Skip(before))
        Assert.Equal("21|23", String.Join("|", values.Take(2)))
    End Sub

End Class
