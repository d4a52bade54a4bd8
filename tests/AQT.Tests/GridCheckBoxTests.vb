''' <summary>
''' The grid stand-in's check box cells and insertion row as the program's forms use them: the data
''' window's Group Calculations (D15) ticked with the mouse and with Space on MariaDB, and a grantee
''' typed into Authorities' new row (A4) on PostgreSQL. Tables: g39_*.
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

    <Fact>
    Public Sub GroupCalculations_boxes_ticked_by_click_and_Space_give_each_group_its_footer()
        Dim ex = Connect("AQTMariaDB")
        Exec(ex, "drop table if exists g39_calc")
        Assert.Equal("", Exec(ex, "create table g39_calc (id int primary key, grp varchar(10), amount decimal(10,2))"))
        Assert.Equal("", Exec(ex, "insert into g39_calc values (1,'a',1.50),(2,'a',2.00),(3,'b',3.00),(4,'b',4.25),(5,'b',1.00)"))
        Choose(ex, SampleDb, "g39_calc")
        OnUi(Sub()
                 AQT.Module1.last_window_created = Nothing
                 ex.GetType().GetMethod("mendisp_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty})
             End Sub)
        Pump(1000)
        Dim w As AQT.dbadata = OnUi(Function() AQT.Module1.last_window_created)
        ' grouped by grp, as dropping its title on the group-by row does; then Tools > Group Calculations
        OnUi(Sub()
                 w.GetXG().GroupTemplates.Add(New Xceed.Grid.Group("grp"))
                 w.GetXG().UpdateGrouping()
             End Sub)
        Pump()
        Dim before = Messages.Count
        MdiForm.BeginInvoke(Sub() Click(w, "mencalc_Click"))
        Pump(1000)
        Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.dbadatatot)().Single())
        Dim g = OnUi(Function() Grid(f, "xg"))
        Dim rowOf = OnUi(Function() g.DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(r) CStr(r.Cells(0).Value).Trim).ToList())
        ' Sum of amount and Max of id by clicks; Enter, Down to grp's row and Space ticks Max of grp
        ClickCell(g, rowOf.IndexOf("amount"), 1)
        ClickCell(g, rowOf.IndexOf("id"), 3)
        Press(f, Windows.Forms.Keys.Enter, Windows.Forms.Keys.Down, Windows.Forms.Keys.Space)
        Dim footer = OnUi(Function() f.txtfooter.Text)
        Assert.Equal(rowOf.IndexOf("grp"), OnUi(Function() g.DataRows.IndexOf(g.CurrentRow)))
        OnUi(Sub() Click(f, "comok_Click"))
        Pump()
        Dim footers = OnUi(Function() w.GetXG().Groups.Cast(Of Xceed.Grid.Group).Select(Function(gr)
                                                                                      Dim s = gr.FooterRows.OfType(Of Xceed.Grid.SummaryRow).Single()
                                                                                      Return String.Join("|", {"id", "grp", "amount"}.Select(Function(c) Convert.ToString(s.Cells(c).Value)))
                                                                                  End Function).ToArray())
        OnUi(Sub() w.Close())
        Assert.Empty(Messages.Skip(before))
        Assert.Equal("Max of id is GroupCalc(1)  Max of grp is GroupCalc(2)  Sum of amount is GroupCalc(3) ", footer)
        Assert.Equal({"2|a|3.5", "5|b|8.25"}, footers)
    End Sub

    <Fact>
    Public Sub Authorities_grantee_typed_into_the_new_row_is_granted_by_one_Preview_and_Run()
        Extended("AQTPostgres", Sub(ex)
                                    Exec(ex, "drop table if exists public.g39_auth")
                                    Assert.Equal("", Exec(ex, "create table public.g39_auth (id int)"))
                                    Choose(ex, "public", "g39_auth")
                                    AdminClick(ex, "Table Privileges")
                                    Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admauth)().Last())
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
                                    MdiForm.BeginInvoke(Sub() Click(f, "comprev_Click"))
                                    Dim shown As String = Nothing
                                    For i = 1 To 25
                                        Pump(200)
                                        shown = OnUi(Function()
                                                         Dim m = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(x) x.Visible)
                                                         If m Is Nothing Then Return Nothing
                                                         Dim t = m.txtmsg.Text
                                                         m.Close()
                                                         Return t
                                                     End Function)
                                        If shown IsNot Nothing Then Exit For
                                    Next
                                    Dim ran = OnUi(Function()
                                                       Click(f, "comrun_Click")
                                                       Dim r = String.Join("; ", AQT.sysadmin.adm_sql_entries.Cast(Of AQT.sysadmin.AQT_adm_sql).Select(Function(e) e.sql & " => " & e.result))
                                                       f.Close()
                                                       Return r
                                                   End Function)
                                    Assert.Contains("grant select on public.g39_auth to postgres", shown)
                                    Assert.Equal("grant select on public.g39_auth to postgres => OK", ran)
                                    Assert.Equal({"postgres|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = 'public' and table_name = 'g39_auth' and grantee = 'postgres'"))
                                End Sub)
    End Sub

End Class
