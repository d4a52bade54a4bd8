''' <summary>
''' The column object of mariadb_adm.cfg and postgresql_adm.cfg: its Nulls is the Y/N flag
''' the table form sets (Y = nulls allowed), a column keeps its precision, scale and default, a length
''' only where its type takes one, and the table and column objects have drop and alter SQL.
''' Create Table after a refused row with the form's own Nulls values, Alter adding a column
''' with the row's own Nulls value and changing an existing one, Delete Column striking its row out
''' and dropping it, Generate DDL with its drop, run under another name. With the Extended
''' edition's check passed as tests begin behind licence checks (regtype "X" after sign-on, given back
''' afterwards). Tables of their own: acol_*, acolchg_*, acoldel_*.
''' </summary>
Public Class AdminColumnTests
    Inherits AdminHost

    ''' <summary>The columns of table as information_schema.columns tells them: name, nullable, type, length, precision, scale, default.</summary>
    Private Shared Function Columns(ex As AQT.dbatab, sch As String, table As String) As List(Of String)
        Return Values(ex, "select column_name, is_nullable, data_type, character_maximum_length, numeric_precision, numeric_scale, column_default from information_schema.columns where table_schema = '" & sch & "' and table_name = '" & table & "' order by ordinal_position")
    End Function

    ''' <summary>Types values into the table form's Schema and Name fields, as a user does.</summary>
    Private Shared Sub Fill(f As Control, values As Dictionary(Of String, String))
        For Each c As Control In f.Controls
            Dim p = TryCast(c.Tag, AQT.admparm)
            If TypeOf c Is TextBox AndAlso p IsNot Nothing AndAlso values.ContainsKey(p.parmname) Then c.Text = values(p.parmname)
            Fill(c, values)
        Next
    End Sub

    ''' <summary>Types a column's values (by column title) into the columns grid's insertion row, each through its editor and left as Tab does, then ends the row as Enter does.</summary>
    Private Shared Sub EnterColumn(t As AQT.admtab, values As Dictionary(Of String, String))
        Dim ins As Xceed.Grid.InsertionRow = Member(t, "InsertionRow1")
        For Each c As Xceed.Grid.Column In CType(Member(t, "xgcol_0"), Xceed.Grid.GridControl).Columns
            If Not values.ContainsKey(c.Title) Then Continue For
            ins.Cells(c.Index).EnterEdit()
            ins.Cells(c.Index).CellEditorControl.Text = values(c.Title)
            ins.Cells(c.Index).LeaveEdit(True)
        Next
        ins.EndEdit()
    End Sub

    ''' <summary>Create Table with three columns typed into the insertion row, the first refused for its empty Type, the Nulls left as the form sets them: Run makes the table.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub CreateTable_after_a_refused_row_with_the_forms_own_Nulls_runs(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Exec(ex, "drop table if exists " & sch & ".acol_new")
                          Exec(ex, "drop table if exists " & sch & ".acol_base")
                          Assert.Equal("", Exec(ex, "create table " & sch & ".acol_base (id int)"))
                          Choose(ex, sch, "acol_base")
                          Dim before = Messages.Count
                          AdminClick(ex, "Create Table")
                          Dim refused = OnUi(Function()
                                                 Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                 Fill(t, New Dictionary(Of String, String) From {{"Schema", sch}, {"Name", "acol_new"}})
                                                 EnterColumn(t, New Dictionary(Of String, String) From {{"Name", "id"}, {"Key", "Y"}})
                                                 Dim shown = CType(Member(t, "tsstatmsg"), ToolStripItem).Text
                                                 EnterColumn(t, New Dictionary(Of String, String) From {{"Type", "int"}})
                                                 EnterColumn(t, New Dictionary(Of String, String) From {{"Name", "label"}, {"Type", "varchar"}, {"Length", "20"}, {"Key", ""}})
                                                 EnterColumn(t, New Dictionary(Of String, String) From {{"Name", "amount"}, {"Type", "decimal"}, {"Length", "9"}, {"Scale", "2"}, {"Default", "0.00"}, {"Key", ""}})
                                                 Click(t, "comrun_Click")
                                                 t.Close()
                                                 Return shown
                                             End Function)
                          Assert.Equal("Warning: you must supply a value for the following parameters: Type", refused)
                          Assert.Equal("", NewMessages(before))
                          Assert.Equal({"id|NO", "label|YES", "amount|NO|9|2|0.00"}, Values(ex, "select column_name, is_nullable, numeric_precision, numeric_scale, column_default from information_schema.columns where table_schema = '" & sch & "' and table_name = 'acol_new' order by ordinal_position").Select(Function(v) If(v.StartsWith("amount"), v, String.Join("|", v.Split("|"c).Take(2)))))
                          Assert.Equal({"id"}, Values(ex, "select k.column_name from information_schema.table_constraints c join information_schema.key_column_usage k on k.constraint_name = c.constraint_name and k.table_schema = c.table_schema and k.table_name = c.table_name where c.constraint_type = 'PRIMARY KEY' and c.table_schema = '" & sch & "' and c.table_name = 'acol_new'"))
                      End Sub)
    End Sub

    ''' <summary>Alter Table shows a column's precision, scale and default, and adds a column typed into the insertion row with the Nulls value the form gives it.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Alter_adds_a_column_with_the_rows_own_Nulls_value(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Dim before = Messages.Count
                          AlterTable(ex, sch, "acol_alt", "id int not null primary key, amount decimal(9,2) default 0.00")
                          Dim shown = OnUi(Function()
                                               Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                               Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                               Dim amount = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "amount")
                                               Dim cells = String.Join("|", g.Columns.Cast(Of Xceed.Grid.Column).Where(Function(c) {"Length", "Scale", "Nulls", "Default"}.Contains(c.Title)).Select(Function(c) c.Title & "=" & CStr(amount.Cells(c.Index).Value)))
                                               EnterColumn(t, New Dictionary(Of String, String) From {{"Name", "note"}, {"Type", "varchar"}, {"Length", "30"}, {"Default", ""}})
                                               Click(t, "comrun_Click")
                                               t.Close()
                                               Return cells
                                           End Function)
                          Assert.Equal("Length=9|Scale=2|Nulls=Y|Default=0.00", shown)
                          Assert.Equal("", NewMessages(before))
                          Assert.StartsWith("note|YES|" & If(dsn = "AQTPostgres", "character varying", "varchar") & "|30|", Columns(ex, sch, "acol_alt").Last())
                      End Sub)
    End Sub

    ''' <summary>Alter Table: an int column added below decimal(9,2) rows (the new row copies one of them, and the type picked clears its length and scale), and an existing column's Nulls and type changed, all run.</summary>
    <Theory>
    <InlineData("AQTMariaDB", "int", "char", "label|NO|char|20|", "qty|YES|int||10|0|")>
    <InlineData("AQTPostgres", "INT4", "CHAR", "label|NO|character|20|", "qty|YES|integer||32|0|")>
    Public Sub Alter_adds_an_int_below_a_decimal_and_changes_a_columns_nulls_and_type(dsn As String, inttype As String, chartype As String, label As String, qty As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Dim before = Messages.Count
                          AlterTable(ex, sch, "acolchg_alt", "id int not null primary key, label varchar(20), amount decimal(9,2), price decimal(9,2)")
                          Dim shown = OnUi(Function()
                                               Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                               Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                               Dim cell = Function(r As Xceed.Grid.CellRow, title As String) r.Cells(g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = title).Index)
                                               Dim type = Sub(c As Xceed.Grid.Cell, text As String)
                                                              c.EnterEdit()
                                                              c.CellEditorControl.Text = text
                                                              c.LeaveEdit(True)
                                                          End Sub
                                               Dim row = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "label")
                                               type(cell(row, "Nulls"), "N")
                                               type(cell(row, "Type"), chartype)
                                               row.EndEdit()
                                               Dim ins As Xceed.Grid.InsertionRow = Member(t, "InsertionRow1")
                                               Dim lenscale = Function() CStr(cell(ins, "Length").Value) & "," & CStr(cell(ins, "Scale").Value)
                                               type(cell(ins, "Name"), "qty")
                                               Dim copied = lenscale()
                                               type(cell(ins, "Type"), inttype)
                                               copied &= "|" & lenscale()
                                               ins.EndEdit()
                                               Click(t, "comrun_Click")
                                               Return copied
                                           End Function)
                          For i = 1 To 50
                              If Columns(ex, sch, "acolchg_alt").Count = 5 AndAlso Columns(ex, sch, "acolchg_alt")(1).StartsWith(label) Then Exit For
                              Pump(200)
                          Next
                          OnUi(Sub()
                                   For Each l In Application.OpenForms.OfType(Of AQT.dbalog)().ToList() : l.Close() : Next
                                   Application.OpenForms.OfType(Of AQT.admtab)().Last().Close()
                               End Sub)
                          Assert.Equal("9,2|,", shown)
                          Assert.Equal("", NewMessages(before))
                          Dim cols = Columns(ex, sch, "acolchg_alt")
                          Assert.StartsWith(label, cols(1))
                          Assert.StartsWith(qty, cols(4))
                      End Sub)
    End Sub

    ''' <summary>Alter Table, a column's row current, Delete Column: the row is struck out, the button reads Undelete, and Run drops the column.</summary>
    <Theory>
    <InlineData("AQTMariaDB")>
    <InlineData("AQTPostgres")>
    Public Sub Alter_Delete_Column_strikes_the_row_out_and_Run_drops_it(dsn As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Dim before = Messages.Count
                          AlterTable(ex, sch, "acoldel_del", "id int not null primary key, note varchar(20)")
                          Dim shown = ""
                          Dim errors = ErrorsOf(Sub() shown = OnUi(Function()
                                                                       Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                                       Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                                                       g.CurrentRow = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "note")
                                                                       Click(t, "comdelcol_Click")
                                                                       Return CType(Member(t, "comdelcol"), Control).Text & "|" & CType(g.CurrentRow, Xceed.Grid.DataRow).Font?.Strikeout
                                                                   End Function))
                          OnUi(Sub() Click(Application.OpenForms.OfType(Of AQT.admtab)().Last(), "comrun_Click"))
                          For i = 1 To 50
                              If Values(ex, "select column_name from information_schema.columns where table_schema = '" & sch & "' and table_name = 'acoldel_del'").Count = 1 Then Exit For
                              Pump(200)
                          Next
                          OnUi(Sub()
                                   For Each l In Application.OpenForms.OfType(Of AQT.dbalog)().ToList() : l.Close() : Next
                                   Application.OpenForms.OfType(Of AQT.admtab)().Last().Close()
                               End Sub)
                          Assert.Empty(errors)
                          Assert.Equal("", NewMessages(before))
                          Assert.Equal("Undelete|True", shown)
                          Assert.Equal({"id"}, Values(ex, "select column_name from information_schema.columns where table_schema = '" & sch & "' and table_name = 'acoldel_del'"))
                      End Sub)
    End Sub

    ''' <summary>Generate DDL, its drop option ticked as it opens, of a table with a decimal(9,2) column with a default, text and date columns writes that type and default and the commented-out drop; run under another name it makes the same columns.</summary>
    <Theory>
    <InlineData("AQTMariaDB", "amount decimal(9,2) not null default 0.00")>
    <InlineData("AQTPostgres", "amount NUMERIC(9,2) not null default 0.00")>
    Public Sub DDL_keeps_precision_scale_and_default(dsn As String, amount As String)
        Extended(dsn, Sub(ex)
                          Dim sch = Schema(dsn)
                          Exec(ex, "drop table if exists " & sch & ".acol_ddl")
                          Exec(ex, "drop table if exists " & sch & ".acol_copy")
                          Assert.Equal("", Exec(ex, "create table " & sch & ".acol_ddl (id int not null primary key, label varchar(20), amount decimal(9,2) not null default 0.00, code varchar(5) default 'x', note text, day date)"))
                          Choose(ex, sch, "acol_ddl")
                          AdminClick(ex, "Generate DDL")
                          Dim f = OnUi(Function()
                                           Dim d = Application.OpenForms.OfType(Of AQT.admddl)().Last()
                                           CType(Member(d, "_optsend_0"), RadioButton).Checked = True
                                           For Each r As Xceed.Grid.DataRow In CType(Member(d, "xg"), Xceed.Grid.GridControl).DataRows
                                               r.Cells(0).Value = CStr(r.Cells(1).Value) = "acol_ddl"
                                           Next
                                           Return d
                                       End Function)
                          Assert.True(OnUi(Function() f.chkdrop.Checked))
                          Dim text = ShownText(f, "comgen_Click")
                          OnUi(Sub() f.Close())
                          Assert.Contains("--drop table " & sch & ".acol_ddl", text)
                          Assert.Contains(", " & amount & ", ", text)
                          Dim start = text.IndexOf("create table " & sch & ".acol_ddl (")
                          Assert.True(start >= 0, text)
                          Dim ddl = text.Substring(start, text.IndexOf(");", start) + 1 - start)
                          Assert.Equal("", Exec(ex, ddl.Replace(".acol_ddl (", ".acol_copy (")))
                          Assert.Equal(Columns(ex, sch, "acol_ddl"), Columns(ex, sch, "acol_copy"))
                      End Sub)
    End Sub

End Class
