''' <summary>
''' The admin component on the catalogue files mariadb_adm.cfg and postgresql_adm.cfg: create a
''' table with two columns and a primary key, add an index, drop tables, grant a
''' privilege, the System Monitor's sessions and the object compare of two schemas.
''' Tables of their own: acat_*.
''' </summary>
Public Class AdminCatalogueTests
    Inherits AdminHost

    ''' <summary>The explorer on dsn with its schema chosen in the tree and table (if given) as the current row of the tables list.</summary>
    Private Shared Function ExplorerOn(dsn As String, table As String) As AQT.dbatab
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        OnUi(Sub()
                 ' The tables node is searched among the first root node's children by trimmed
                 ' text.
                 Dim top = ex.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text.Trim = "Tables")
                 ' With no children loaded yet, the selection is cleared and set again so a
                 ' selection change is raised; setting the node already selected raises none.
                 If top.Nodes.Count = 0 Then ex.tv.SelectedNode = Nothing : ex.tv.SelectedNode = top
             End Sub)
        Pump()
        OnUi(Sub()
                 Dim all As New List(Of TreeNode)
                 ' Collects every node depth-first; the first whose trimmed text equals the schema
                 ' name is chosen.
                 Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                                 For Each n As TreeNode In ns
                                                                     all.Add(n) : walk(n.Nodes)
                                                                 Next
                                                             End Sub
                 walk(ex.tv.Nodes)
                 Dim node = all.FirstOrDefault(Function(n) n.Text.Trim = sch)
                 Assert.True(node IsNot Nothing, "no tree node " & sch & ": " & ex.ToolStripStatusLabel1.Text)
                 ' Cleared first so choosing the node raises a selection change even if it was
                 ' already selected.
                 ex.tv.SelectedNode = Nothing
                 ex.tv.SelectedNode = node
             End Sub)
        Pump()
        OnUi(Sub() ex.GetType().GetMethod("menrefm_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump()
        ' An empty table name leaves the list without a current row, as the System Monitor test
        ' needs.
        If table <> "" Then
            OnUi(Sub()
                     Dim grid = ex.getxgtab
                     Dim row = grid.DataRows.Cast(Of Xceed.Grid.DataRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value).Trim = table)
                     Assert.True(row IsNot Nothing, "the explorer does not list " & table & ": " & ex.ToolStripStatusLabel1.Text)
                     ' The same clear-then-set step makes the change of current row take effect
                     ' even when the row was already current.
                     grid.CurrentRow = Nothing
                     grid.CurrentRow = row
                 End Sub)
            Pump()
        End If
        Return ex
    End Function

    ''' <summary>Clicks the admin toolbar entry titled title, as a user does.</summary>
    Private Shared Sub AdminClick(ex As AQT.dbatab, title As String)
        OnUi(Sub()
                 Dim ts As ToolStrip = ex.GetType().GetProperty("tsadmin", Priv).GetValue(ex)
                 For Each it As ToolStripItem In ts.Items
                     Dim dd = TryCast(it, ToolStripDropDownButton)
                     If dd IsNot Nothing Then
                         ' Drop-down submenus are searched first; a match is clicked and the
                         ' search stops.
                         For Each sub1 As ToolStripItem In dd.DropDownItems
                             If sub1.Text = title Then sub1.PerformClick() : Return
                         Next
                     End If
                     ' Other entries need to be available and carry a positive numeric tag; only
                     ' then is their action's title looked up for the data source's group.
                     If it.Available And Val(CStr(it.Tag)) > 0 AndAlso AQT.sysadmin.adm_get_action(ex.db.db_group, CShort(Val(CStr(it.Tag)))).title = title Then
                         ' Top-level entries are routed through the toolbar's ItemClicked handler,
                         ' so that handler is invoked with this entry.
                         ex.GetType().GetMethod("tsadmin_ItemClicked", Priv).Invoke(ex, {ts, New ToolStripItemClickedEventArgs(it)})
                         Return
                     End If
                 Next
                 ' Reached only if no entry matched; the message names the explorer's current
                 ' object type.
                 Assert.True(False, "no admin entry " & title & " for object type " & CStr(ex.GetType().GetField("xgtab_objtype", Priv).GetValue(ex)))
             End Sub)
        ' Lets the opened form finish loading before the caller uses it.
        Pump()
    End Sub


    ''' <summary>Types values into the form's parameter fields (each tagged with its parameter or after the label with its name), as a user does.</summary>
    Private Shared Sub Fill(f As Form, values As Dictionary(Of String, String))
        ' Declared first so the lambda can call itself for nested containers.
        Dim walk As Action(Of Control) = Nothing
        walk = Sub(c)
                   Dim label = ""
                   For Each cc As Control In c.Controls
                       ' The most recent label among the siblings names the following fields;
                       ' trailing "*" and ":" are dropped, so "Index Name*:" becomes "Index Name".
                       If TypeOf cc Is Label Then label = cc.Text.Trim().TrimEnd("*"c, ":"c).Trim()
                       ' Only unnamed text and combo boxes are filled; a field tagged with a
                       ' parameter is keyed by its parameter name, otherwise by the label before
                       ' it.
                       If (TypeOf cc Is TextBox Or TypeOf cc Is ComboBox) And cc.Name = "" Then
                           Dim key = If(TypeOf cc.Tag Is AQT.admparm, CType(cc.Tag, AQT.admparm).parmname, label)
                           If values.ContainsKey(key) Then cc.Text = values(key)
                       End If
                       ' Every child is searched in turn, so fields inside panels or group boxes
                       ' are reached.
                       walk(cc)
                   Next
               End Sub
        walk(f)
    End Sub

    ''' <summary>The form's Run button.</summary>
    Private Shared Sub Run(f As Form)
        f.GetType().GetMethod("comrun_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub CreateTable_with_two_columns_and_a_primary_key(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        ' acat_new is dropped so the form's create does not meet an existing table.
        Exec(ex, "drop table if exists " & sch & ".acat_new")
        Exec(ex, "drop table if exists " & sch & ".acat_base")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_base (id int not null primary key)"))
        ex = ExplorerOn(dsn, "acat_base")
        AdminClick(ex, "Create Table")
        OnUi(Sub()
                 Dim f = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                 Fill(f, New Dictionary(Of String, String) From {{"Schema", sch}, {"Name", "acat_new"}})
                 Dim g = Grid(f, "xgcol_0")
                 ' Each array lists Name, Type, Length, Nulls and Key; cells are matched by column
                 ' title, so the grid's column order does not matter, and the blank Key leaves
                 ' label out of the key.
                 For Each col In {({"id", "integer", "", "N", "Y"}), ({"label", "varchar", "20", "Y", ""})}
                     Dim r = g.DataRows.AddNew()
                     For Each c As Xceed.Grid.Column In g.Columns
                         Dim i = Array.IndexOf({"Name", "Type", "Length", "Nulls", "Key"}, c.Title)
                         If i >= 0 Then r.Cells(c.Index).Value = col(i)
                     Next
                     ' EndEdit commits each new row to the grid before the next is added.
                     r.EndEdit()
                 Next
                 Run(f)
                 f.Close()
             End Sub)
        ' Y means the column is in key_column_usage, here through the primary key, so id is Y and
        ' label N.
        Assert.Equal({"id|Y", "label|N"}, Values(ex, "select column_name, case when exists (select 1 from information_schema.key_column_usage k where k.table_schema = c.table_schema and k.table_name = c.table_name and k.column_name = c.column_name) then 'Y' else 'N' end from information_schema.columns c where c.table_schema = '" & sch & "' and c.table_name = 'acat_new' order by ordinal_position"))
    End Sub


    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub CreateIndex_on_a_table(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Exec(ex, "drop table if exists " & sch & ".acat_ix")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_ix (id int not null primary key, code varchar(10))"))
        ex = ExplorerOn(dsn, "acat_ix")
        AdminClick(ex, "Create Index")
        OnUi(Sub()
                 Dim f = Application.OpenForms.OfType(Of AQT.admsing)().Last()
                 ' The keys are the labels beside the parameter fields, since Fill matches them
                 ' that way.
                 Fill(f, New Dictionary(Of String, String) From {{"Index Name", "acat_ix_code"}, {"Columns", "code"}, {"Unique", "Yes"}})
                 Run(f)
                 f.Close()
             End Sub)
        ' On PostgreSQL the primary key index is excluded and only unique definitions count; on
        ' MariaDB PRIMARY is excluded, non_unique = 0 keeps unique ones, and distinct folds the
        ' one-row-per-column entries of statistics.
        Assert.Equal({"acat_ix_code"}, Values(ex, If(dsn = "AQTPostgres", "select indexname from pg_catalog.pg_indexes where schemaname = 'public' and tablename = 'acat_ix' and indexdef like 'CREATE UNIQUE%' and indexname <> 'acat_ix_pkey'", "select distinct index_name from information_schema.statistics where table_schema = '" & sch & "' and table_name = 'acat_ix' and index_name <> 'PRIMARY' and non_unique = 0")))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub DropTables_drops_the_ticked_table(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Exec(ex, "drop table if exists " & sch & ".acat_drop")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_drop (id int)"))
        ex = ExplorerOn(dsn, "acat_drop")
        AdminClick(ex, "Drop Tables")
        OnUi(Sub()
                 Dim f = Application.OpenForms.OfType(Of AQT.admmult)().Last()
                 Dim g = Grid(f, "xg")
                 For Each r As Xceed.Grid.DataRow In g.DataRows
                     ' The third cell holds the table name and the first the tick; only acat_drop
                     ' is ticked.
                     If CStr(r.Cells(2).Value).Trim = "acat_drop" Then r.Cells(0).Value = True
                 Next
                 Run(f)
                 f.Close()
             End Sub)
        ' Lets the drop's UI work finish before the catalogue is queried.
        Pump()
        Assert.Empty(Values(ex, "select table_name from information_schema.tables where table_schema = '" & sch & "' and table_name = 'acat_drop'"))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Grant_select_on_a_table(dsn As String)
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Exec(ex, "drop table if exists " & sch & ".acat_auth")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_auth (id int)"))
        ex = ExplorerOn(dsn, "acat_auth")
        AdminClick(ex, "Table Privileges")
        Dim ran = ""
        OnUi(Sub()
                 Dim f = Application.OpenForms.OfType(Of AQT.admauth)().Last()
                 Dim g = Grid(f, "xg")
                 ' The new grid row adds PUBLIC as a grantee; the current cell is then moved to
                 ' Select, as a user's click does, before the value is set.
                 Dim row = g.DataRows.AddNew()
                 row.Cells(0).Value = "PUBLIC"
                 row.EndEdit()
                 g.CurrentRow = row
                 g.CurrentColumn = g.Columns(1)
                 row.Cells(1).Value = "Y"
                 Run(f)
                 ' The second logged statement is taken as the grant, with its result text after "
                 ' => ".
                 ran = AQT.sysadmin.adm_sql_entries(1).sql & " => " & AQT.sysadmin.adm_sql_entries(1).result
                 f.Close()
             End Sub)
        ' Only the part up to and including "=> " is compared, since the result text differs by
        ' server.
        Assert.Equal("grant select on " & sch & ".acat_auth to PUBLIC => ", ran.Substring(0, ran.IndexOf("=>") + 3))
        ' The sample database's user aqt holds no GRANT OPTION on MariaDB, so the server refuses the grant there.
        If dsn = "AQTMariaDB" Then Assert.Contains("GRANT command denied", ran) : Return
        Assert.Equal({"PUBLIC|SELECT"}, Values(ex, "select grantee, privilege_type from information_schema.table_privileges where table_schema = '" & sch & "' and table_name = 'acat_auth' and grantee = 'PUBLIC'"))
    End Sub

    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub SystemMonitor_lists_the_sessions(dsn As String)
        Dim ex = ExplorerOn(dsn, "")
        ' The monitor is opened from its menu handler, and Pump(1000) allows it a second to list
        ' the sessions.
        OnUi(Sub() ex.GetType().GetMethod("menmon_Click", Priv).Invoke(ex, {Nothing, EventArgs.Empty}))
        Pump(1000)
        Dim sessions = OnUi(Function()
                                Dim f = Application.OpenForms.OfType(Of AQT.admmon)().Last()
                                ' The second cell is read as the user and the fourth as the
                                ' database.
                                Dim r = Grid(f, "xgMon").DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(x) CStr(x.Cells(1).Value) & "|" & CStr(x.Cells(3).Value)).ToList()
                                f.Close()
                                Return r
                            End Function)
        ' The monitor's own session, of user aqt on the sample database, is among them.
        Assert.Contains("aqt|" & SampleDb, sessions)
    End Sub

    ''' <summary>
    ''' Compares all tables of the data source's schema with the PostgreSQL schema acat_cmp (on MariaDB
    ''' the user aqt can reach no second database, so the second schema is taken from the other open
    ''' connection, as the compare window's database list offers).
    ''' </summary>
    <Theory>
    <InlineData("AQTPostgres")>
    <InlineData("AQTMariaDB")>
    Public Sub CompareTables_lists_the_differences_of_two_schemas(dsn As String)
        Dim pg = Connect("AQTPostgres")
        Exec(pg, "drop schema if exists acat_cmp cascade")
        Assert.Equal("", Exec(pg, "create schema acat_cmp"))
        ' acat_c1 here has a longer label and an extra column, so it differs from the source's
        ' acat_c1; no acat_c2 exists here.
        Assert.Equal("", Exec(pg, "create table acat_cmp.acat_c1 (id int, label varchar(20), note varchar(5))"))
        Dim ex = Connect(dsn)
        Dim sch = Schema(dsn)
        Exec(ex, "drop table if exists " & sch & ".acat_c1")
        Exec(ex, "drop table if exists " & sch & ".acat_c2")
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_c1 (id int, label varchar(10))"))
        ' acat_c2 exists only in the source schema, so it has no counterpart to compare.
        Assert.Equal("", Exec(ex, "create table " & sch & ".acat_c2 (id int)"))
        ex = ExplorerOn(dsn, "acat_c1")
        AdminClick(ex, "Compare Tables")
        Dim rows = OnUi(Function()
                            Dim f = Application.OpenForms.OfType(Of AQT.admcompare)().Last()
                            ' Chooses the second compare option through the form's private
                            ' property.
                            CType(f.GetType().GetProperty("_optcomp_1", Priv).GetValue(f), RadioButton).Checked = True
                            Dim dbs As ComboBox = f.GetType().GetProperty("cmbdbs", Priv).GetValue(f)
                            ' Picks the first connection whose text starts with AQTPostgres; First
                            ' throws if there is none.
                            dbs.SelectedIndex = Enumerable.Range(0, dbs.Items.Count).First(Function(i) dbs.GetItemText(dbs.Items(i)).StartsWith("AQTPostgres"))
                            ' The schemas as the Select buttons' schema dialog hands them back.
                            Dim creator As String() = f.GetType().GetField("creator", Priv).GetValue(f)
                            ' Index 0 holds the source schema and index 1 the target, matching the
                            ' two text boxes set next.
                            creator(0) = sch : creator(1) = "acat_cmp"
                            CType(f.GetType().GetProperty("_txtschema_0", Priv).GetValue(f), TextBox).Text = sch
                            CType(f.GetType().GetProperty("_txtschema_1", Priv).GetValue(f), TextBox).Text = "acat_cmp"
                            f.GetType().GetMethod("comcomp_Click", Priv).Invoke(f, {Nothing, EventArgs.Empty})
                            ' Each cell after the two names holds a bitmap whose Tag carries its
                            ' status text; ?. yields Nothing for any other value.
                            Dim r = Grid(f, "xgresults").DataRows.Cast(Of Xceed.Grid.DataRow).Select(Function(x) x.Cells(0).Value & "|" & x.Cells(1).Value & "|" & String.Join(",", x.Cells.Cast(Of Xceed.Grid.Cell).Skip(2).Select(Function(c) CStr(TryCast(c.Value, Drawing.Bitmap)?.Tag)))).ToList()
                            f.Close()
                            Return r
                        End Function)
        ' Present in both schemas: one check reports OK and the other Difference.
        Assert.Contains("acat_c1|acat_c1|OK,Difference", rows)
        ' acat_c2 has no match, so the second name is empty and both checks read Not Compared.
        Assert.Contains("acat_c2||Not Compared,Not Compared", rows)
    End Sub

End Class
