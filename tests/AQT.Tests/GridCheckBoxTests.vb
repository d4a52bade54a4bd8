''' <summary>
''' The grid stand-in's check box cells, summary cells and insertion row as the program's forms use
''' them: the data window's Group Calculations ticked with the mouse and with Space, and shown
''' as text rows, on MariaDB; a grantee typed into Authorities' new row and ended by Enter or
''' by a click on another row, on PostgreSQL. Tables: gcb_*, gcbt_*, gcb_*.
''' </summary>
Public Class GridCheckBoxTests
    Inherits AdminHost

    ''' <summary>Sends each key to the control of form that has the focus, as the keyboard does: key down (Space also key up, which goes to the control that has the focus by then).</summary>
    Private Shared Sub Press(form As Form, ParamArray ks() As Keys)
        For Each k In ks
            For Each msg In If(k = Windows.Forms.Keys.Space, {&H100, &H101}, {&H100})
                OnUi(Sub()
                         Dim ctl = Focused(form)
                         Dim m = Message.Create(ctl.Handle, msg, New IntPtr(k), IntPtr.Zero)
                         If msg = &H100 AndAlso ctl.PreProcessMessage(m) Then Return
                         GetType(Control).GetMethod("WndProc", Priv).Invoke(ctl, {m})
                     End Sub)
                Pump()
            Next
        Next
    End Sub

    ''' <summary>A MariaDB table of two groups in a data window grouped by grp, as dropping its title on the group-by row does, and Tools > Group Calculations opened on it; Before counts the messages shown until then.</summary>
    Private Shared Function GroupCalculations(table As String) As (Data As AQT.dbadata, Dialog As AQT.dbadatatot, Before As Integer)
        Dim ex = Connect("AQTMariaDB")
        Exec(ex, "drop table if exists " & table)
        Assert.Equal("", Exec(ex, "create table " & table & " (id int primary key, grp varchar(10), amount decimal(10,2))"))
        Assert.Equal("", Exec(ex, "insert into " & table & " values (1,'a',1.50),(2,'a',2.00),(3,'b',3.00),(4,'b',4.25),(5,'b',1.00)"))
        Choose(ex, SampleDb, table)
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 ex.GetType().GetMethod("mendisp_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump(1000)
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        OnUi(Sub()
                 w.GetXG().GroupTemplates.Add(New Xceed.Grid.Group("grp"))
                 w.GetXG().UpdateGrouping()
             End Sub)
        Pump()
        Dim before = Messages.Count
        MdiForm.BeginInvoke(Sub() Click(w, "mencalc_Click"))
        Pump(1000)
        Return (w, OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadatatot)().Single()), before)
    End Function

    ''' <summary>Each statistic's row of the Group Calculations grid by its column name.</summary>
    Private Shared Function RowOf(g As Xceed.Grid.GridControl) As List(Of String)
        Return OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToList())
    End Function

    <Fact>
    Public Sub GroupCalculations_boxes_ticked_by_click_and_Space_give_each_group_its_footer()
        Dim calc = GroupCalculations("gcb_calc")
        Dim w = calc.Data, f = calc.Dialog
        Dim g = OnUi(Function() Grid(f, "xg"))
        Dim rows = RowOf(g)
        ' Sum of amount and Max of id by clicks; Enter, Down to grp's row and Space ticks Max of grp
        ClickCell(g, rows.IndexOf("amount"), 1)
        ClickCell(g, rows.IndexOf("id"), 3)
        Press(f, Windows.Forms.Keys.Enter, Windows.Forms.Keys.Down, Windows.Forms.Keys.Space)
        Dim footer = OnUi(Function() f.txtfooter.Text)
        Assert.Equal(rows.IndexOf("grp"), OnUi(Function() g.DataRows.IndexOf(g.CurrentRow)))
        OnUi(Sub() Click(f, "comok_Click"))
        Pump()
        Dim footers = OnUi(Function() w.GetXG().Groups.Cast(Of Xceed.Grid.Group).Select(Function(gr)
                                                                                      Dim s = gr.FooterRows.OfType(Of Xceed.Grid.SummaryRow).Single()
                                                                                      Return String.Join("|", {"id", "grp", "amount"}.Select(Function(c) Convert.ToString(s.Cells(c).Value)))
                                                                                  End Function).ToArray())
        OnUi(Sub() w.Close())
        Assert.Empty(Messages.Skip(calc.Before))
        Assert.Equal("Max of id is GroupCalc(1)  Max of grp is GroupCalc(2)  Sum of amount is GroupCalc(3) ", footer)
        Assert.Equal({"2|a|3.5", "5|b|8.25"}, footers)
    End Sub

    ''' <summary>Group Calculations with "Show as text row": each group's text row reads that group's values.</summary>
    <Fact>
    Public Sub GroupCalculations_as_text_rows_show_each_groups_values()
        Dim calc = GroupCalculations("gcbt_calc")
        Dim w = calc.Data, f = calc.Dialog
        Dim g = OnUi(Function() Grid(f, "xg"))
        Dim rows = RowOf(g)
        ' Min of id, Count of grp, Sum and Avg of amount, "Show as text row", OK
        ClickCell(g, rows.IndexOf("id"), 4)
        ClickCell(g, rows.IndexOf("grp"), 5)
        ClickCell(g, rows.IndexOf("amount"), 1)
        ClickCell(g, rows.IndexOf("amount"), 2)
        OnUi(Sub()
                 f.ckbTextRow.Checked = True
                 Click(f, "comok_Click")
             End Sub)
        Pump()
        Dim texts = OnUi(Function() w.GetXG().Groups.Cast(Of Xceed.Grid.Group).Select(Function(gr) gr.FooterRows.OfType(Of Xceed.Grid.TextRow).Single().Text).ToArray())
        OnUi(Sub() w.Close())
        Assert.Empty(Messages.Skip(calc.Before))
        Assert.Equal({"Min of id is 1  Count of grp is 2  Sum of amount is 3.5  Average of amount is 1.75 ",
                      "Min of id is 3  Count of grp is 3  Sum of amount is 8.25  Average of amount is 2.75 "}, texts)
    End Sub

    ''' <summary>PostgreSQL Authorities of a new table of its own.</summary>
    Private Shared Function Authorities(ex As AQT.dbatab, table As String) As AQT.admauth
        Exec(ex, "drop table if exists public." & table)
        Assert.Equal("", Exec(ex, "create table public." & table & " (id int)"))
        Choose(ex, "public", table)
        AQT.sysadmin.adm_sql_entries.Clear()
        AdminClick(ex, "Table Privileges")
        Return OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
    End Function

    ''' <summary>Preview shows the grant of Select on table to postgres, Run grants it.</summary>
    Private Shared Sub PreviewAndRunGrant(ex As AQT.dbatab, f As AQT.admauth, table As String)
        Dim shown = ShownText(f, "comprev_Click")
        Dim ran = OnUi(Function()
                           Click(f, "comrun_Click")
                           Dim r = String.Join("; ", AQT.sysadmin.adm_sql_entries.Cast(Of AQT.sysadmin.AQT_adm_sql).Select(Function(e) e.sql & " => " & e.result))
                           f.Close()
                           Return r
                       End Function)
        Assert.Contains("grant select on public." & table & " to postgres", shown)
        Assert.Equal("grant select on public." & table & " to postgres => OK", ran)
        Assert.Equal({"postgres|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = 'public' and table_name = '" & table & "' and grantee = 'postgres'"))
    End Sub

    <Fact>
    Public Sub Authorities_grantee_typed_into_the_new_row_is_granted_by_one_Preview_and_Run()
        Extended("AQTPostgres", Sub(ex)
                                    Dim f = Authorities(ex, "gcb_auth")
                                    ' the grantee and Select = Y typed into the new row, which Enter ends
                                    OnUi(Sub()
                                             Dim ins As Xceed.Grid.InsertionRow = f.GetType().GetProperty("InsertionRow1", Priv).GetValue(f)
                                             For Each c In {ins.Cells(0), ins.Cells(1)}
                                                 c.EnterEdit()
                                                 c.CellEditorControl.Text = If(c Is ins.Cells(0), "postgres", "Y")
                                                 c.LeaveEdit(True)
                                             Next
                                             ins.EndEdit()
                                         End Sub)
                                    PreviewAndRunGrant(ex, f, "gcb_auth")
                                End Sub)
    End Sub

    ''' <summary>The grantee and Select = Y typed into the new row, then a click on another row commits it as Enter does.</summary>
    <Fact>
    Public Sub Authorities_new_row_left_by_a_click_on_another_row_is_granted_by_Preview_and_Run()
        Extended("AQTPostgres", Sub(ex)
                                    Dim f = Authorities(ex, "gcb_leave")
                                    Dim g = OnUi(Function() Grid(f, "xg"))
                                    ' the new row is the last row the grid draws, below the owner's row
                                    Dim ins = OnUi(Function() View(g).RowCount - 1)
                                    ClickCell(g, ins, 0)
                                    TypeKeys(f, "postgres")
                                    ClickCell(g, ins, 1)
                                    TypeKeys(f, "Y")
                                    ClickCell(g, 0, 0)
                                    PreviewAndRunGrant(ex, f, "gcb_leave")
                                End Sub)
    End Sub

End Class
