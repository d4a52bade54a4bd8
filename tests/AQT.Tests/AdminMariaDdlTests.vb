''' <summary>
''' mariadb_adm.cfg's table and column objects (issue 37): a column's Length only where its type
''' takes one in DDL, the drop SQL of the table and the alter SQL of the column parameters.
''' Generate DDL with its commented-out drop, run under another name (A6); Alter changing an
''' existing column's Nulls and type and adding an int column below decimal(9,2) rows (A1). With
''' the Extended edition's check passed as tests begin behind licence checks. Tables: m37_*.
''' </summary>
Public Class AdminMariaDdlTests
    Inherits AdminHost

    Private Shared Function Member(o As Object, name As String) As Object
        Dim p = o.GetType().GetProperty(name, Priv)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, Priv).GetValue(o)
    End Function

    ''' <summary>The columns of table as information_schema.columns tells them.</summary>
    Private Shared Function Columns(ex As AQT.dbatab, table As String) As List(Of String)
        Return Values(ex, "select column_name, data_type, character_maximum_length, numeric_precision, numeric_scale, is_nullable, column_default from information_schema.columns where table_schema = '" & SampleDb & "' and table_name = '" & table & "' order by ordinal_position")
    End Function

    ''' <summary>Types text into a grid cell through its editor and leaves it, as Tab does.</summary>
    Private Shared Sub Type(cell As Xceed.Grid.Cell, text As String)
        cell.EnterEdit()
        cell.CellEditorControl.Text = text
        cell.LeaveEdit(True)
    End Sub

    ''' <summary>Generate DDL of a table with int key, varchar, decimal with default, text and date columns: it holds the commented-out drop, and run under another name it makes the same columns.</summary>
    <Fact>
    Public Sub DDL_with_drop_makes_the_same_columns()
        Extended("AQTMariaDB", Sub(ex)
                                   Dim sch = SampleDb
                                   Exec(ex, "drop table if exists " & sch & ".m37_copy")
                                   Exec(ex, "drop table if exists " & sch & ".m37_ddl")
                                   Assert.Equal("", Exec(ex, "create table " & sch & ".m37_ddl (id int primary key, label varchar(20) not null, amount decimal(9,2) default 0, note text, day date)"))
                                   Choose(ex, sch, "m37_ddl")
                                   AdminClick(ex, "Generate DDL")
                                   Dim f = OnUi(Function()
                                                    Dim d = Application.OpenForms.OfType(Of AQT.admddl)().Last()
                                                    CType(Member(d, "_optsend_0"), RadioButton).Checked = True
                                                    For Each r As Xceed.Grid.DataRow In CType(Member(d, "xg"), Xceed.Grid.GridControl).DataRows
                                                        r.Cells(0).Value = CStr(r.Cells(1).Value) = "m37_ddl"
                                                    Next
                                                    Return d
                                                End Function)
                                   Assert.True(OnUi(Function() f.chkdrop.Checked))
                                   MdiForm.BeginInvoke(Sub() Click(f, "comgen_Click"))
                                   Dim text = ""
                                   For i = 1 To 100
                                       Pump(200)
                                       text = OnUi(Function()
                                                       Dim m = Application.OpenForms.OfType(Of AQT.dbamsgbox)().FirstOrDefault(Function(x) x.Visible)
                                                       If m Is Nothing Then Return ""
                                                       Dim s = m.txtmsg.Text
                                                       m.Close()
                                                       Return s
                                                   End Function)
                                       If text <> "" Then Exit For
                                   Next
                                   OnUi(Sub() f.Close())
                                   Assert.Contains("--drop table " & sch & ".m37_ddl;", text)
                                   Dim start = text.IndexOf("create table " & sch & ".m37_ddl (")
                                   Assert.True(start >= 0, text)
                                   Dim ddl = text.Substring(start, text.IndexOf(");", start) + 1 - start)
                                   Assert.Equal("", Exec(ex, ddl.Replace(".m37_ddl (", ".m37_copy (")))
                                   Assert.Equal(Columns(ex, "m37_ddl"), Columns(ex, "m37_copy"))
                               End Sub)
    End Sub

    ''' <summary>Alter Table: an existing column's Nulls and type changed, and an int column added below decimal(9,2) rows (the new row copies one of them), all run.</summary>
    <Fact>
    Public Sub Alter_changes_nulls_and_type_and_adds_an_int_below_a_decimal()
        Extended("AQTMariaDB", Sub(ex)
                                   Dim sch = SampleDb
                                   Exec(ex, "drop table if exists " & sch & ".m37_alt")
                                   Assert.Equal("", Exec(ex, "create table " & sch & ".m37_alt (id int not null primary key, label varchar(20), amount decimal(9,2) default 0, price decimal(9,2))"))
                                   Choose(ex, sch, "m37_alt")
                                   Dim before = Messages.Count
                                   AdminClick(ex, "Alter Table")
                                   Dim shown = OnUi(Function()
                                                        Dim t = Application.OpenForms.OfType(Of AQT.admtab)().Last()
                                                        Dim g As Xceed.Grid.GridControl = Member(t, "xgcol_0")
                                                        Dim col = Function(title As String) g.Columns.Cast(Of Xceed.Grid.Column).First(Function(c) c.Title = title).Index
                                                        Dim label = g.DataRows.Cast(Of Xceed.Grid.DataRow).First(Function(r) CStr(r.Cells(0).Value) = "label")
                                                        Type(label.Cells(col("Nulls")), "N")
                                                        Type(label.Cells(col("Type")), "char")
                                                        label.EndEdit()
                                                        Dim ins As Xceed.Grid.InsertionRow = Member(t, "InsertionRow1")
                                                        Dim lenscale = Function() CStr(ins.Cells(col("Length")).Value) & "," & CStr(ins.Cells(col("Scale")).Value)
                                                        Type(ins.Cells(col("Name")), "qty")
                                                        Dim copied = lenscale()
                                                        Type(ins.Cells(col("Type")), "int")
                                                        copied &= "|" & lenscale()
                                                        ins.EndEdit()
                                                        Click(t, "comrun_Click")
                                                        t.Close()
                                                        Return copied
                                                    End Function)
                                   Assert.Equal("9,2|,", shown)
                                   Assert.Equal("", String.Join(" / ", Messages.Skip(before)))
                                   Assert.Equal({"id|int||10|0|NO|", "label|char|20|||NO|", "amount|decimal||9|2|YES|0.00", "price|decimal||9|2|YES|NULL", "qty|int||10|0|YES|0"}, Columns(ex, "m37_alt"))
                               End Sub)
    End Sub

End Class
