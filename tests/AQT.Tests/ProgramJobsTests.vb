''' <summary>
''' Jobs that ended wrong in the program's own code: a script run from the SQL window, the row
''' form opened from a result grid, a query builder parameter and Customize Shortcut keys.
''' MariaDB tables of their own: pj_script, pj_rows (1,'one'), (2,'two').
''' </summary>
Public Class ProgramJobsTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
    Private Shared window As AQT.dbasql
    Private Shared ReadOnly errors As New List(Of String)
    Private Shared errorAnswer As Timer

    ''' <summary>Closes the program's error dialog (dbaerr) as a user clicks OK on it, keeping its text in errors.</summary>
    Private Shared Sub AnswerErrors()
        If errorAnswer IsNot Nothing Then Return
        OnUi(Sub()
                 errorAnswer = New Timer With {.Interval = 250}
                 AddHandler errorAnswer.Tick, Sub()
                                                  For Each f In Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                                                      errors.Add(f.lbltext.Text)
                                                      f.comok.PerformClick()
                                                  Next
                                              End Sub
                 errorAnswer.Start()
             End Sub)
    End Sub

    ''' <summary>The SQL window that the MariaDB explorer's Run SQL menu opens, over pj_rows made again once per run.</summary>
    Private Shared Function SqlWindow() As AQT.dbasql
        If window IsNot Nothing Then Return window
        Dim explorer = Connect("AQTMariaDB")
        AnswerErrors()
        window = OnUi(Function()
                          Dim db = explorer.db.dbobj
                          db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS pj_rows")
                          Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE pj_rows (id INTEGER PRIMARY KEY, name VARCHAR(20))"))
                          Assert.Equal(0, db.CreateQuery(-1).ExecDirect("INSERT INTO pj_rows VALUES (1, 'one'), (2, 'two')"))
                          explorer.GetType().GetMethod("mensql_Click", Flags).Invoke(explorer, {explorer.mensql, EventArgs.Empty})
                          Return CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                      End Function)
        Pump()
        Assert.NotNull(window)
        Return window
    End Function

    ''' <summary>A form's private field or control.</summary>
    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Flags).GetValue(o)
    End Function

    ''' <summary>The rows of a query on MariaDB, values joined by "|".</summary>
    Private Shared Function DbRows(sql As String) As String()
        Dim explorer = Connect("AQTMariaDB")
        Return OnUi(Function()
                        Dim q = explorer.db.dbobj.CreateQuery(-1)
                        Dim severe As Boolean
                        Assert.Equal(0, q.Prepare(sql))
                        Assert.True(q.Execute(severe) <= 1, q.GetError)
                        Dim r As New List(Of String)
                        Dim vals() As String = Nothing
                        Do While q.FetchOne(vals, 0) = 0
                            r.Add(String.Join("|", vals.Skip(1)))
                        Loop
                        q.CloseQuery("test")
                        Return r.ToArray()
                    End Function)
    End Function

    <Fact>
    Public Sub RunSql_on_a_script_runs_each_statement_in_the_log_window()
        Dim w = SqlWindow()
        Dim log = OnUi(Function()
                           w.ec.Text = "DROP TABLE IF EXISTS pj_script;" & vbCrLf & "CREATE TABLE pj_script (id INTEGER);" & vbCrLf & "INSERT INTO pj_script VALUES (7);" & vbCrLf
                           w.menrunquery.PerformClick()
                           Dim f = Application.OpenForms.OfType(Of AQT.dbalog)().Last()
                           CType(Member(f, "comrun"), Button).PerformClick()
                           Dim dg = CType(Member(f, "dg"), DataGridView)
                           Dim rows = dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).ToArray()
                           f.Close()
                           Return rows
                       End Function)
        Assert.Equal({"DROP TABLE IF EXISTS pj_script", "CREATE TABLE pj_script (id INTEGER)", "INSERT INTO pj_script VALUES (7)"}, log.Select(Function(r) r.Split("|"c)(0).TrimEnd(";"c)).ToArray())
        Assert.All(log, Sub(r) Assert.StartsWith("SQL executed OK", r.Split("|"c)(1)))
        Assert.Equal({"7"}, DbRows("SELECT id FROM pj_script"))
    End Sub

    ''' <summary>A statement run through the SQL window's do_sql, as a script run online does, gives back that it failed and why.</summary>
    <Fact>
    Public Sub DoSql_gives_back_whether_the_statement_ran_and_its_message()
        Dim w = SqlWindow()
        Dim result = OnUi(Function()
                              Dim ok = True, msg = ""
                              w.ec.Text = "SELECT id FROM pj_no_such_table"
                              w.do_sql(w.ec.Text, "S", "", "", False, ok, msg)
                              Return New With {ok, msg}
                          End Function)
        Assert.False(result.ok, result.msg)
        Assert.Contains("pj_no_such_table", result.msg)
    End Sub

    <Fact>
    Public Sub UpdateRow_from_a_result_grid_updates_the_row_without_an_error()
        Dim w = SqlWindow()
        errors.Clear()
        OnUi(Sub()
                 w.ec.Text = "SELECT id, name FROM pj_rows ORDER BY id"
                 w.menrunquery.PerformClick()
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim data = If(w.dbasql_dbadata, AQT.Module1.last_window_created)
                 Dim xg = data.GetXG()
                 xg.CurrentRow = xg.DataRows(1)
                 xg.CurrentColumn = xg.Columns(0)
                 data._menshowrow_1.PerformClick()
                 Dim form = Application.OpenForms.OfType(Of AQT.dbarownew)().Last()
                 Dim rows = CType(GetType(AQT.dbarownew).GetProperty("xg", Flags).GetValue(form), Xceed.Grid.GridControl)
                 Dim nameRow = rows.DataRows.Cast(Of Xceed.Grid.DataRow).Single(Function(r) CStr(r.Cells(0).Value) = "name")
                 rows.CurrentRow = nameRow
                 nameRow.Cells(4).Value = "deux"
                 nameRow.Cells(2).Value = True
                 form.comupd.PerformClick()
                 form.Close()
             End Sub)
        Pump()
        Assert.Empty(errors)
        Assert.Equal({"1|one", "2|deux"}, DbRows("SELECT id, name FROM pj_rows ORDER BY id"))
    End Sub

    ''' <summary>Starts a form's handler that shows a modal dialog, and gives the dialog once it shows.</summary>
    Private Shared Function Dialog(Of T As Form)(f As Form, handlerName As String) As T
        OnUi(Sub() f.BeginInvoke(New Action(Sub() f.GetType().GetMethod(handlerName, Flags).Invoke(f, {Nothing, EventArgs.Empty}))))
        For i = 1 To 50
            Pump(200)
            Dim d = OnUi(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible))
            If d IsNot Nothing Then Return d
        Next
        Throw New Xunit.Sdk.XunitException("no " & GetType(T).Name & " dialog")
    End Function

    ''' <summary>
    ''' Switches parameters on or off, as OK on the SQL window's Parameters > View/Edit Parameters
    ''' sets them (that dialog does not open here: its grid fails to create its handle).
    ''' </summary>
    Private Shared Sub EnableParameters(enable As Boolean)
        OnUi(Sub() AQT.Module1.opt_enable_parms = enable)
    End Sub

    <Fact>
    Public Sub QueryBuilder_runs_and_sends_a_query_with_the_value_of_its_parameter()
        Dim w = SqlWindow()
        EnableParameters(True)
        OnUi(Sub()
                 Dim db = Connect("AQTMariaDB").db.dbobj
                 db.CreateQuery(-1).ExecDirect("DROP TABLE IF EXISTS pj_city")
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("CREATE TABLE pj_city (id INTEGER, city VARCHAR(20))"))
                 Assert.Equal(0, db.CreateQuery(-1).ExecDirect("INSERT INTO pj_city VALUES (1, 'Oslo'), (2, 'Bergen')"))
                 w.ec.Text = "SELECT id, city FROM pj_city WHERE city = '$pcity'"
                 w.mengui.PerformClick()
             End Sub)
        Pump()
        Dim gui = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbagui)().Last())
        ' Other tab > Add Parameter: a query parameter pcity with the value Oslo
        Dim add = Dialog(Of AQT.dbaaddparm)(gui, "btnaddparm_Click")
        OnUi(Sub()
                 add.rbtype2.Checked = True
                 add.txtparmname.Text = "pcity"
                 add.txtvalue.Text = "Oslo"
                 add.btnsave.PerformClick()
             End Sub)
        Pump()
        ' Run: the parameters dialog asks for the value, OK takes it
        Dim ask = Dialog(Of AQT.dbaparms)(gui, "menrun_Click")
        OnUi(Sub() ask.comok.PerformClick())
        Pump(500)
        EnableParameters(False)
        Dim rows = OnUi(Function()
                            Dim xg As Xceed.Grid.GridControl = gui.GetType().GetField("current_xg", Flags).GetValue(gui)
                            Return xg.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray()
                        End Function)
        Assert.Equal({"1|Oslo"}, rows)
        ' SQL > Send to SQL window: the statement goes with its parameter
        Dim sent = OnUi(Function()
                            gui.mensql_Click(gui.mensql, EventArgs.Empty)
                            Dim text = Application.OpenForms.OfType(Of AQT.dbasql)().Last().ec.Text
                            gui.Close()
                            Return text
                        End Function)
        Assert.Matches("(?im)^--aqt queryparm,parm=pcity\b.*value=Oslo", sent)
    End Sub

    ''' <summary>The rows of the Customize Shortcut keys dialog as Description|Ctrl|Alt|Shift|Key|Name.</summary>
    Private Shared Function ShortcutRows(keys As AQT.dbaShortcutKeys) As String()
        Return OnUi(Function() CType(Member(keys, "xg"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of Xceed.Grid.Cell).Select(Function(c) CStr(c.Value)))).ToArray())
    End Function

    <Fact>
    Public Sub CustomizeShortcutKeys_lists_the_menu_items_and_keeps_a_changed_key()
        Dim explorer = Connect("AQTMariaDB")
        AnswerErrors()
        errors.Clear()
        ' The main window's menu holds the explorer's menus while the explorer is the active window.
        OnUi(Sub() explorer.Activate())
        Dim dlg = Dialog(Of AQT.dbaShortcutKeys)(explorer, "menshortcut_Click")
        Dim listed = ShortcutRows(dlg)
        If Not listed.Contains("View > Show Menu Map|False|False|False||menmap") Then OnUi(Sub() dlg.btnCancel.PerformClick())
        Assert.Contains("View > Show Menu Map|False|False|False||menmap", listed)
        Assert.Contains("Help > About|False|False|False||menab", listed)
        OnUi(Sub()
                 Dim row = CType(Member(dlg, "xg"), Xceed.Grid.GridControl).DataRows.Cast(Of Xceed.Grid.DataRow).Single(Function(r) CStr(r.Cells("Name").Value) = "menmap")
                 row.Cells("Ctrl").Value = True
                 row.Cells("Alt").Value = True
                 row.Cells("Key").Value = "M"
                 dlg.btnOK.PerformClick()
             End Sub)
        Pump()
        Assert.Empty(errors)
        Assert.Equal(Keys.Control Or Keys.Alt Or Keys.M, OnUi(Function() explorer.menmap.ShortcutKeys))
        dlg = Dialog(Of AQT.dbaShortcutKeys)(explorer, "menshortcut_Click")
        Assert.Contains("View > Show Menu Map|True|True|False|M|menmap", ShortcutRows(dlg))
        OnUi(Sub() dlg.btnCancel.PerformClick())
    End Sub

End Class
