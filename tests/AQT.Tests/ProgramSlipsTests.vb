''' <summary>
''' Slips seen by use: Show in XML Viewer on a view's text, Run Procedure on a
''' PostgreSQL schema outside the search path and its history, and the recent connections
''' kept over a restart with "Connect to this when AQT starts", and a table's columns read in name
''' order. Objects of their own: MariaDB sl_items, sl_view, sl_colsort; PostgreSQL schema sl_s1 with
''' sl_add (procedure) and sl_mul (function).
''' </summary>
Public Class ProgramSlipsTests
    Inherits AdminHost

    ''' <summary>The texts of the program's error boxes (dbaerr) that are open, each closed then as a user clicks OK.</summary>
    Private Shared Function ErrorBoxes() As String()
        Pump()
        Return OnUi(Function()
                        Dim open = Application.OpenForms.OfType(Of AQT.dbaerr)().Where(Function(x) x.Visible).ToList()
                        Dim texts = open.Select(Function(f) f.lbltext.Text).ToArray()
                        open.ForEach(Sub(f) f.comok.PerformClick())
                        Return texts
                    End Function)
    End Function

    <Fact>
    Public Sub ShowInXmlViewer_opens_on_a_views_text_with_no_error_box()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP VIEW IF EXISTS sl_view", "DROP TABLE IF EXISTS sl_items", "CREATE TABLE sl_items (id INTEGER)", "CREATE VIEW sl_view AS SELECT id FROM sl_items")
        SelectObject(ex, "Views", SampleDb, "sl_view")
        OnUi(Sub() ex.cmbdata.SelectedIndex = ex.cmbdata.FindStringExact("View Text"))
        Pump()
        Dim before = Messages.Count
        OnUi(Sub() ex.BeginInvoke(New Action(Sub() Click(ex, "menxml_Click"))))
        Dim box = WaitForDialog(Of AQT.dbamsgbox)()
        Dim errors = ErrorBoxes()
        Dim shown = OnUi(Function()
                             Dim t = box.txtmsg.Text
                             box.Close()
                             Return t
                         End Function)
        Assert.Empty(errors.Concat(Messages.Skip(before)))
        Assert.Matches("(?is)select.*sl_items", shown)
    End Sub

    ' Hex Viewer of a 40-character text shows two rows of 20, no empty rows after them.
    <Fact>
    Public Sub Hex_viewer_shows_one_row_per_20_characters()
        OnUi(Sub() MdiForm.BeginInvoke(New Action(Sub() AQT.Module1.msg_box(New String("a"c, 40), MdiForm, "Hex"))))
        Dim box = WaitForDialog(Of AQT.dbamsgbox)()
        Dim rows = OnUi(Function()
                            box._menwrap_2.PerformClick()
                            Dim r = GridRows(Grid(box, "xgHex")).Select(Function(x) x.Split("|"c)(0)).ToArray()
                            box.Close()
                            Return r
                        End Function)
        Pump()
        Assert.Equal({"1-20", "21-40"}, rows)
    End Sub

    ''' <summary>Opens Run Procedure on schema.name of the PostgreSQL explorer and runs it once per set of values, giving each run's result rows.</summary>
    Private Shared Function RunProcedure(type As String, name As String, ParamArray runs As String()()) As List(Of String())
        Dim ex = Connect("AQTPostgres")
        Sql(ex, "DROP SCHEMA IF EXISTS sl_s1 CASCADE", "CREATE SCHEMA sl_s1",
            "CREATE PROCEDURE sl_s1.sl_add(IN a INTEGER, IN b INTEGER, INOUT total INTEGER DEFAULT NULL) LANGUAGE plpgsql AS $$ BEGIN total := a + b; END $$",
            "CREATE FUNCTION sl_s1.sl_mul(a INTEGER, b INTEGER) RETURNS INTEGER LANGUAGE sql AS 'SELECT a * b'")
        SelectObject(ex, type, "sl_s1", name)
        Dim f = OpenRunProcedure(ex)
        Dim results As New List(Of String())
        For Each values As String() In runs
            OnUi(Sub()
                     Dim g As Xceed.Grid.GridControl = Member(f, "xgParms")
                     For i = 0 To values.Length - 1
                         g.DataRows(i).Cells(1).Value = values(i)
                     Next
                     Click(f, "comrun_Click")
                 End Sub)
            Pump(1000)
            results.Add(OnUi(Function()
                                 Dim g As Xceed.Grid.GridControl = Member(f, "last_xg")
                                 Return If(g Is Nothing, {CStr(Member(f, "comresult"))}, GridRows(g))
                             End Function))
        Next
        Return results
    End Function

    <Fact>
    Public Sub RunProcedure_runs_a_procedure_and_a_function_of_a_schema_off_the_search_path()
        Connect("AQTPostgres")
        Dim before = Messages.Count
        Dim proc = RunProcedure("Procedures", "sl_add", {"2", "3", "0"}, {"10", "20", "0"})
        Dim func = RunProcedure("Functions", "sl_mul", {"6", "7"}, {"4", "5"})
        Dim errors = ErrorBoxes()
        OnUi(Sub() AQT.My.MyProject.Forms.dbarunproc.Close())
        Assert.Empty(errors.Concat(Messages.Skip(before)))
        Assert.Equal({"5", "30"}, proc.Select(Function(r) String.Join(",", r)).ToArray())
        Assert.Equal({"42", "20"}, func.Select(Function(r) String.Join(",", r)).ToArray())
    End Sub

    <Fact>
    Public Sub RunProcedure_history_lists_the_runs()
        RunProcedure("Procedures", "sl_add", {"8", "9", "0"})
        Dim f = OnUi(Function() AQT.My.MyProject.Forms.dbarunproc)
        OnUi(Sub() f.BeginInvoke(New Action(Sub() Click(f, "menhist_Click"))))
        Dim hist = WaitForDialog(Of AQT.dbaprochist)()
        Dim rows = OnUi(Function()
                            Dim r = GridRows(Member(hist, "xgHist"))
                            hist.Close()
                            f.Close()
                            Return r
                        End Function)
        Assert.Contains(rows, Function(r) r.Contains("|sl_s1.sl_add|8,9,"))
    End Sub

    ''' <summary>A table's column info read with the columns sorted lists them in name order.</summary>
    <Fact>
    Public Sub ColumnInfo_read_sorted_lists_the_columns_in_name_order()
        Dim ex = Connect("AQTMariaDB")
        Sql(ex, "DROP TABLE IF EXISTS sl_colsort", "CREATE TABLE sl_colsort (zeta INTEGER, alpha INTEGER, mid INTEGER)")
        Dim names = OnUi(Function()
                             Dim slot = AQT.Module1.get_colinfo(ex.db, SampleDb & ".sl_colsort", "", "", "", "", "", Nothing, Nothing, True, False, True)
                             Return AQT.Module1.tabinfo(slot).cols.Cast(Of AQT.column_type).Select(Function(c) c.Name).ToArray()
                         End Function)
        Assert.Equal({"alpha", "mid", "zeta"}, names)
    End Sub

    ''' <summary>Closes the explorers (ProgramHost connects them again when a test asks) and disconnects every database, as the disconnect command does.</summary>
    Private Shared Sub DisconnectAll()
        OnUi(Sub()
                 For Each f In Application.OpenForms.OfType(Of AQT.dbatab)().ToList()
                     f.Close()
                 Next
                 For Each db In AQT.Module1.Databases.Databases.Cast(Of AQT.AQTDatabase).ToList()
                     AQT.Module2.interpret_aqtcomm("--aqt disconnect,dbs=" & db.dsn_name, Nothing, Nothing)
                 Next
             End Sub)
        Pump()
    End Sub

    <Fact>
    Public Sub RecentConnections_are_kept_over_a_restart_and_connect_at_start()
        Unlock()
        DisconnectAll()
        Dim mdi = CType(MdiForm, AQT.dbamdi)
        Try
            ' Sign on with Save password, then mark the recent entry "Connect to this when AQT starts".
            OnUi(Sub() mdi.database_connect(Nothing, False, True))
            Dim dlg = WaitForDialog(Of AQT.dbaconnect2)()
            OnUi(Sub()
                     dlg.lvwall.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "AQTMariaDB").Selected = True
                     dlg.txtuser.Text = "aqt"
                     dlg.txtpwd.Text = "aqt"
                     dlg.chkrpass.Checked = True
                     dlg.btnsignon.PerformClick()
                 End Sub)
            Pump()
            OnUi(Sub() mdi.database_connect(Nothing, False, True))
            dlg = WaitForDialog(Of AQT.dbaconnect2)()
            OnUi(Sub()
                     dlg.lvrecent.Items.Cast(Of ListViewItem).First(Function(i) i.Text.Contains("AQTMariaDB")).Selected = True
                     dlg.chkconn.Checked = True
                 End Sub)
            DisconnectAll()
            ' A new start reads the saved list, and its connect-on-start loop connects the marked entry.
            Dim entry = OnUi(Function()
                                 AQT.Module1.read_recentdbs()
                                 Return AQT.Module1.recentdbs.Cast(Of AQT.DB_list_type).First(Function(d) d.dbs = "AQTMariaDB")
                             End Function)
            Assert.True(entry.connect_on_start)
            Assert.Equal("aqt", OnUi(Function() AQT.Module2.do_dec(entry.pwd)))
            Dim ex = OnUi(Function()
                              mdi.newtab = Nothing
                              mdi.database_connect(entry, False, False)
                              Return mdi.newtab
                          End Function)
            Assert.NotNull(ex)
        Finally
            DisconnectAll()
        End Try
    End Sub

End Class
