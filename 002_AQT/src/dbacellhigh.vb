' Edits the cell-highlight rules of the dbadata window held in f. Each rule pairs a column title,
' a comparison operator and a value with a foreground and background color. On load the grid is
' built and filled from f.cellhighlights, and three blank rows are added for new rules. Apply and
' OK turn the filled rows into aqtcellhigh objects through SaveData, pass them to f.SetCellHigh
' and then call f.ApplyCellHigh. Both Load and setup_grid read from f, so it must be assigned
' before the form is shown.
Option Explicit On
Imports Xceed.Grid

Friend Class dbacellhigh
    ''' <summary>
    ''' Owning data window; it supplies the column titles for the dropdown and the existing rules,
    ''' and it receives the edited rules.
    ''' </summary>
    Public f As dbadata
    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

    Private Sub dbacellhigh_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False) 'must be first
        'read the data rows and column widths
        setup_grid()

        load_grid(f.cellhighlights)

    End Sub
    Private Sub setup_grid()
        Try
            grid_setup_xg(xg, True, True, "simple")
            ' Defines four columns, which the rest of the form reads by index: 0 is the column
            ' title, 1 the operator, 2 the value and 3 the color sample.
            grid_setcols_xg(xg, "Column,Operator,Value,Color", "150,80,100,80", False, "s,s,s,s", "t,t,t,t", "f,f,f,t", True, "", False, "")
            xg.SingleClickEdit = True
            Grid_Add_Numbers(xg)
            Dim so As New Xceed.Grid.Editors.ComboBoxEditor
            ' The column dropdown lists the titles of f's grid columns as they are when the form
            ' loads, so each rule names an existing column.
            For Each col As Column In f.GetXG.Columns
                Dim str As String = col.Title
                so.Items.Add(New Object() {str})
            Next
            xg.Columns.Item(0).CellEditorManager = so
            CType(so.TemplateControl, Xceed.Editors.WinTextBox).DropDownSize = New Size(150, 250)
            xg.Columns(0).ReadOnly = False

            ' Operator dropdown; the chosen text is stored in the rule as it stands.
            Dim so2 As New Xceed.Grid.Editors.ComboBoxEditor
            so2.Items.Add(New Object() {"Contains"})
            so2.Items.Add(New Object() {"StartsWith"})
            so2.Items.Add(New Object() {"="})
            so2.Items.Add(New Object() {">"})
            so2.Items.Add(New Object() {"<"})
            so2.Items.Add(New Object() {"<>"})
            so2.Items.Add(New Object() {"<="})
            so2.Items.Add(New Object() {">="})
            xg.Columns.Item(1).CellEditorManager = so2
            CType(so2.TemplateControl, Xceed.Editors.WinTextBox).DropDownSize = New Size(80, 150)

            xg.Columns.Item(1).CellEditorDisplayConditions = CType(16, Xceed.Grid.CellEditorDisplayConditions)

            xg.Columns(1).ReadOnly = False

            xg.RowSelectorPane.Visible = True
            InsertionRow1.Visible = False

            GridSetHotStyle(xg)

        Catch ex As Exception
            err_msg_simple("dbacellhigh > Setup_grid: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the given rules, one row per rule, and then appends three blank rows.
    ''' A Nothing collection yields only the three blank rows. Errors are swallowed, so a failure
    ''' leaves a partly filled grid.
    ''' </summary>
    Sub load_grid(ByVal cellhigh As Collection)
        Try
            xg.DataRows.Clear()
            If IsNothing(cellhigh) = False Then
                For Each ch As aqtcellhigh In cellhigh
                    Dim r As DataRow = xg.DataRows.AddNew

                    r.Tag = ch

                    r.Cells(0).Value = ch.colname
                    r.Cells(1).Value = ch.colop
                    r.Cells(2).Value = ch.colvalue
                    ' The color pair is kept on column 3's cell style, not in its value, and
                    ' SaveData reads it back from the same place.
                    r.Cells(3).BackColor = ch.highlight_color_back
                    r.Cells(3).ForeColor = ch.highlight_color_fore
                    r.MinHeight = 20
                    r.EndEdit()
                    r = Nothing
                Next
            End If
            AddNewRows()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called at load and by Button2, so each press adds three more empty rows.
    ''' </summary>
    Private Sub AddNewRows()
        For n As Int16 = 1 To 3
            AddNewRow()
        Next
    End Sub
    Private Sub AddNewRow()
        Try

            Dim r As DataRow = xg.DataRows.AddNew

            r.Cells(0).Value = ""
            r.Cells(1).Value = ""
            r.Cells(2).Value = ""
            r.MinHeight = 20
            r.EndEdit()
            r = Nothing

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Collects a rule for every row whose column and operator are both non-blank after trimming;
    ''' the value may be blank. For example, ("Name","Contains","") is kept, but ("","=","5") and
    ''' ("Name","","5") are dropped. If an exception occurs, the rules gathered so far are still
    ''' returned.
    ''' </summary>
    Function SaveData() As Collection
        Dim ch As New Collection
        Dim colname As String
        Dim colop As String
        Try
            For Each r As DataRow In xg.DataRows
                colname = CStr(r.Cells(0).Value)
                colop = CStr(r.Cells(1).Value)


                ' CStr of an empty cell can give Nothing, so the Nothing checks come before Trim.
                If colname IsNot Nothing And colop IsNot Nothing Then
                    If colname.Trim <> "" And colop.Trim <> "" Then
                        Dim qec As New aqtcellhigh
                        qec.colname = r.Cells(0).Value
                        qec.colop = r.Cells(1).Value
                        qec.colvalue = r.Cells(2).Value
                        qec.highlight_color_fore = r.Cells(3).ForeColor
                        qec.highlight_color_back = r.Cells(3).BackColor

                        ch.Add(qec)
                    End If
                End If
            Next
            SaveData = ch
        Catch ex As Exception
            SaveData = ch
        End Try
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ApplyHigh()
        Me.Close()
    End Sub

    Private Sub btnapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnapply.Click
        ApplyHigh()
    End Sub
    ''' <summary>
    ''' Wired to cells 1 to 3 of every row in xg_AddingDataRow, but only column 3 acts. A left click
    ''' edits the background color and any other button edits the foreground color. cd.Color is
    ''' preset to the current color, so cancelling the dialog leaves the cell unchanged.
    ''' </summary>
    Private Sub CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim c As Xceed.Grid.Cell = sender
            Dim r As DataRow = CType(c.ParentRow, DataRow)
            Select Case CShort(c.ParentColumn.Index)
                Case 3 ' we are changing color
                    statmsg.Text = "Note: left-click for background color, right-click for foreground color"
                    If e.Button = System.Windows.Forms.MouseButtons.Left Then
                        cd.Color = c.BackColor
                        cd.ShowDialog()
                        c.BackColor = cd.Color
                    Else
                        cd.Color = c.ForeColor
                        cd.ShowDialog()
                        c.ForeColor = cd.Color
                    End If
                Case Else
                    statmsg.Text = ""
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The rules must be handed to f before ApplyCellHigh runs, because that call applies whatever
    ''' rules f holds and returns the count shown in the status line.
    ''' </summary>
    Private Sub ApplyHigh()
        f.SetCellHigh(SaveData, chkshow.Checked)
        statmsg.Text = "Applying....."
        Dim recs As Long = f.ApplyCellHigh
        statmsg.Text = format_word("cell", recs, False) & " highlighted"

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        AddNewRows()
    End Sub

    ''' <summary>
    ''' Removes the current row and adds a blank one, so the number of editable rows stays the same.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            If IsNothing(xg.CurrentRow) = False Then
                xg.CurrentRow.Remove()
                AddNewRow()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnup.Click
        MoveDownUp(True)
    End Sub
    ''' <summary>
    ''' Swaps the text and both colors of all four cells between the current row and its neighbor,
    ''' instead of moving row objects. The selection is then moved to the neighbor so that it
    ''' follows the content. For example, with five rows, moving index 2 down swaps it with index 3.
    ''' Moving index 0 up, or the last row down, finds no neighbor and does nothing.
    ''' </summary>
    Private Sub MoveDownUp(ByVal moveup As Boolean)
        Try
            Dim datarow1 As DataRow = xg.CurrentRow
            Dim datarow2 As DataRow = Nothing
            If IsNothing(datarow1) Then Exit Sub
            If moveup Then
                If datarow1.Index > 0 Then
                    datarow2 = xg.DataRows(datarow1.Index - 1)
                End If
            Else
                If datarow1.Index < xg.DataRows.Count - 1 Then
                    datarow2 = xg.DataRows(datarow1.Index + 1)
                End If
            End If

            If IsNothing(datarow2) Then Exit Sub

            Dim n As Int16
            For n = 0 To 3
                ' Row1's text and colors are saved before they are overwritten, so they can be
                ' written into row2 afterwards.
                Dim t As String = CStr(datarow1.Cells(n).Value)
                Dim cf As Color = CType(datarow1.Cells(n), GridElement).ForeColor
                Dim cb As Color = CType(datarow1.Cells(n), GridElement).BackColor

                datarow1.Cells(n).Value = datarow2.Cells(CInt(n)).Value
                CType(datarow1.Cells(n), GridElement).ForeColor =
                      CType(datarow2.Cells(CInt(n)), GridElement).ForeColor
                CType(datarow1.Cells(n), GridElement).BackColor =
                        CType(datarow2.Cells(CInt(n)), GridElement).BackColor

                datarow2.Cells(n).Value = t
                CType(datarow2.Cells(n), GridElement).ForeColor = cf
                CType(datarow2.Cells(n), GridElement).BackColor = cb

            Next
            xg.CurrentRow = datarow2
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btndown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndown.Click
        MoveDownUp(False)
    End Sub

    ''' <summary>
    ''' Runs for each new row, including the blank ones. It gives an empty color cell the "Sample"
    ''' text on yellow and black, and hooks CellMouseDown to that row's cells, since handlers belong
    ''' to individual cells rather than to the column.
    ''' </summary>
    Private Sub xg_AddingDataRow(ByVal sender As Object, ByVal e As Xceed.Grid.AddingDataRowEventArgs) Handles xg.AddingDataRow
        Dim r As DataRow = e.DataRow

        If r.Cells(3).Value = "" Then
            r.Cells(3).Value = "Sample"
            r.Cells(3).BackColor = Color.Yellow
            r.Cells(3).ForeColor = Color.Black
        End If

        AddHandler CType(r.Cells(1), VisualGridElement).MouseDown, AddressOf CellMouseDown
        AddHandler CType(r.Cells(2), VisualGridElement).MouseDown, AddressOf CellMouseDown
        AddHandler CType(r.Cells(3), VisualGridElement).MouseDown, AddressOf CellMouseDown

    End Sub

    Private Sub btnhelp_Click(sender As Object, e As EventArgs) Handles btnhelp.Click
        show_help(1593, Me)
    End Sub
End Class
