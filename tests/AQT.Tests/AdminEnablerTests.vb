''' <summary>
''' An admin object of a user's configuration file whose object parameter (a text box with its "..."
''' selector button) is enabled by a check box parameter: ticking the box enables both, unticking
''' it disables both. On MariaDB; the user file is read the way the explorer reads one, and the
''' catalogue file alone is read again afterwards.
''' </summary>
Public Class AdminEnablerTests
    Inherits AdminHost

    <Fact>
    Public Sub The_enabler_check_box_enables_the_object_parameter_and_its_selector_button()
        Extended("AQTMariaDB", Sub(ex)
                                   Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "admenab_" & Guid.NewGuid.ToString("N") & ".cfg")
                                   IO.File.WriteAllLines(file, {
                                       "action;obj;admenab_obj;tab;;;image=table;title=admenab_obj;OBJNAME=admenab_obj;SECTION=(adv);(n=Schema,id=schema,stype=s,m=y);(n=Name,id=name,stype=n,m=y);(n=Use Source,id=usesrc,t=c,stype=e);(n=Source Table,id=srctab,t=objtab,en=<usesrc>=1);SQL=select 1",
                                       "action;T;admenab New;tab;new;;image=table;obj=admenab_obj;mode=new;parms=(<schema>,)"})
                                   Try
                                       Dim f = OnUi(Function()
                                                        AQT.sysadmin.load_admin_info(ex.db.db_group, file, ex.db, True)
                                                        ex.GetType().GetMethod("adm_do_action", Priv).Invoke(ex, {CShort(ex.db.db_group.actions.admactions.Count), "T", Nothing, True, False})
                                                        Return Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                    End Function)
                                       Pump()
                                       Dim state = OnUi(Function()
                                                            Dim parms = CType(Member(f, "adm"), AQT.admobj).Parameters.Cast(Of AQT.admparm)()
                                                            Dim chk = CType(parms.First(Function(p) p.id = "usesrc").control, CheckBox)
                                                            Dim src = parms.First(Function(p) p.id = "srctab")
                                                            Dim s As New List(Of String)
                                                            ' ticked, then unticked, each with a click as the mouse gives it
                                                            For i = 1 To 2
                                                                GetType(Control).GetMethod("OnClick", Priv).Invoke(chk, {EventArgs.Empty})
                                                                s.Add(chk.Checked & ":" & src.control.Enabled & "|" & src.combutton.Enabled)
                                                            Next
                                                            f.Close()
                                                            Return s
                                                        End Function)
                                       Assert.Equal({"True:True|True", "False:False|False"}, state)
                                   Finally
                                       OnUi(Sub() AQT.sysadmin.load_admin_info(ex.db.db_group, ex.db.adm_inifile, ex.db, False))
                                       IO.File.Delete(file)
                                   End Try
                               End Sub)
    End Sub

End Class
