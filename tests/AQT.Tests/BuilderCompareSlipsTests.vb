''' <summary>
''' On MariaDB: Ctrl+A in Compare Objects' report-file box before any
''' grid was chosen, and the query builder on a table named without schema (key column marked,
''' Related Tables from a second table adds only the new table, the built query runs). Tables of
''' their own: bcs_cust (cust_id), bcs_ord (ord_id, cust_id) and bcs_line (line_id, ord_id).
''' </summary>
Public Class BuilderCompareSlipsTests
    Inherits AdminHost

    Private Shared Sub Tables(ex As AQT.dbatab)
        For Each s In {"DROP TABLE IF EXISTS bcs_line", "DROP TABLE IF EXISTS bcs_ord", "DROP TABLE IF EXISTS bcs_cust",
                       "CREATE TABLE bcs_cust (cust_id INTEGER NOT NULL PRIMARY KEY, name VARCHAR(20))",
                       "CREATE TABLE bcs_ord (ord_id INTEGER NOT NULL PRIMARY KEY, cust_id INTEGER, FOREIGN KEY (cust_id) REFERENCES bcs_cust (cust_id))",
                       "CREATE TABLE bcs_line (line_id INTEGER NOT NULL PRIMARY KEY, ord_id INTEGER, FOREIGN KEY (ord_id) REFERENCES bcs_ord (ord_id))",
                       "INSERT INTO bcs_cust VALUES (1, 'Ann')", "INSERT INTO bcs_ord VALUES (10, 1)", "INSERT INTO bcs_line VALUES (100, 10)"}
            Assert.Equal("", Exec(ex, s))
        Next
    End Sub

    <Fact>
    Public Sub CompareObjects_CtrlA_in_the_report_file_box_leaves_the_program_running()
        Extended("AQTMariaDB", Sub(ex)
                                   Tables(ex)
                                   Choose(ex, SampleDb, "bcs_cust")
                                   AdminClick(ex, "Compare Tables")
                                   Dim f = OnUi(Function() Application.OpenForms.OfType(Of AQT.admcompare)().Last())
                                   ' Ctrl+A pressed in the report-file box on the Options tab, as the keyboard hands it on
                                   OnUi(Sub()
                                            f.fprpt.Checked = True
                                            f.txtfname.Focus()
                                            Dim m = Message.Create(f.txtfname.Handle, &H100, New IntPtr(Keys.A), IntPtr.Zero)
                                            GetType(Control).GetMethod("ProcessCmdKey", Priv).Invoke(f.txtfname, {m, Keys.Control Or Keys.A})
                                        End Sub)
                                   Pump()
                                   Assert.False(OnUi(Function() f.IsDisposed), "the compare window closed")
                                   OnUi(Sub() f.Close())
                               End Sub)
    End Sub

    <Fact>
    Public Sub QueryBuilder_on_a_MariaDB_table_without_schema_marks_its_key_and_adds_each_related_table_once()
        Dim ex = Connect("AQTMariaDB")
        Tables(ex)
        Dim gui = OnUi(Function()
                           ex.GetType().GetMethod("mensql_Click", Priv).Invoke(ex, {ex.mensql, EventArgs.Empty})
                           Dim sw = CType(AQT.My.MyProject.Forms.dbamdi.ActiveMdiChild, AQT.dbasql)
                           sw.ec.Text = "select * from bcs_cust"
                           sw.mengui.PerformClick()
                           Return Application.OpenForms.OfType(Of AQT.dbagui)().Last()
                       End Function)
        Pump()
        Dim qb As AQT.aqtQB = OnUi(Function() gui.GetType().GetField("QB", Priv).GetValue(gui))
        Dim before = OnUi(Function() Messages.Count)
        ' Related Tables from bcs_cust adds bcs_ord, which it selects; Related Tables again adds bcs_line alone; then Keys
        OnUi(Sub()
                 gui.mentabrel_Click(gui.mentabrel, EventArgs.Empty)
                 gui.mentabrel_Click(gui.mentabrel, EventArgs.Empty)
                 gui.GetType().GetMethod("ts_ItemClicked", Priv).Invoke(gui, {gui.ts, New ToolStripItemClickedEventArgs(gui.ts.Items("key"))})
             End Sub)
        Pump()
        Dim tabs = OnUi(Function() qb.QTabs.Cast(Of AQT.QTab).Select(Function(t) t.tname).ToList())
        Dim key = OnUi(Function() qb.QTabs.Cast(Of AQT.QTab).First(Function(t) t.tname = "bcs_cust").Cols.Cast(Of AQT.QTabCol).Any(Function(c) c.colname = "cust_id" And c.pkcol))
        ' Run: the status line reports the rows or the database's error
        Dim ran = OnUi(Function()
                           gui.menrun_Click(gui.menrun, EventArgs.Empty)
                           Return gui.statmsg.Text
                       End Function)
        Pump()
        Dim shown = OnUi(Function() Messages.Skip(before).ToArray())
        OnUi(Sub() gui.Close())
        Assert.True(key, "cust_id is not marked as the key")
        Assert.Equal({"bcs_cust", "bcs_ord", "bcs_line"}, tabs)
        Assert.Empty(shown)
        Assert.StartsWith("1 row displayed", ran)
    End Sub

End Class
