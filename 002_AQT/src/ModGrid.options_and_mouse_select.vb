' Provides grid helpers: loading a file into the modal detail grid, keeping a cell's explicit
' colours, applying user options to a grid, and wiring drag and Shift selection. The selection
' state is a GridSelection kept in the grid's Tag. GridEnableMouseOverSelect stores it there and
' attaches the handlers. The handlers later read it back from the Tag: dragging with the left
' button extends the selection, moving the current cell starts or extends it, and a column sort or
' reorder resets it.
Imports System.IO
Imports System.Reflection
Imports Xceed.Editors
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Utils
Imports System.Runtime.InteropServices
Imports Syncfusion.XlsIO
Imports Syncfusion.Shared
Imports Syncfusion.XlsIO.Parser
Imports Xceed.Grid.Reporting

Partial Module ModGrid

    Friend Sub grid_show_grid(filename As String)
        Try
            Dim xg As GridControl = dbadetail.xgDetail
            With xg
                ' Setup runs before the import so the grid is configured when the rows arrive.
                Const addgroupbyrows As Boolean = True
                Const headerrow As Boolean = True
                grid_setup_xg(xg, addgroupbyrows, headerrow, "simple")
                grid_remove_headerrow(xg)
                Grid_Add_Numbers(xg)
                .RowSelectorPane.Visible = True
                SetRowSelectorWidth(xg)
                grid_import_from_file(xg, filename, Nothing, Nothing, Nothing, 1000, Nothing, False)
                Const maxcount As Integer = 1000
                Dim info As String = ""
                ' If the row count equals 1000, which is the limit passed to the import above, the
                ' title marks the view as partial. A file with exactly 1000 rows is labelled the
                ' same way.
                If .DataRows.Count = maxcount Then info = " (first " & maxcount & " rows)"
                dbadetail.ToolStripStatusLabel1.Text = ""
                dbadetail.Text = "File " & filename & info
                dbadetail.xgDetail.Visible = True
                dbadetail.ec.Visible = False
                dbadetail.db = Nothing
                GridSetHotStyle(xg)
                ' The dialog is modal, so this sub returns only after the user closes it.
                dbadetail.ShowDialog()
            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Sub GridSaveCellColour(c As Cell)
        Try
            ' An existing Tag is kept, so colours saved earlier are not overwritten by a later
            ' call.
            If c.Tag Is Nothing Then
                ' Colours are saved if either the fore or the back colour was set on the cell
                ' itself rather than inherited.
                If c.IsForeColorAmbient = False Or c.IsBackColorAmbient = False Then
                    c.Tag = New CellColour(c)
                End If
            Else
                x = x
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Pairs a data row with two string values supplied by the caller.
    ''' </summary>
    Friend Class rowclass
        Public dr As Xceed.Grid.DataRow
        Public s1 As String
        Public s2 As String
        Public Sub New(row As Xceed.Grid.DataRow, value1 As String, value2 As String)
            dr = row
            s1 = value1
            s2 = value2
        End Sub
    End Class

    ''' <summary>
    ''' Records a cell's colours and whether each one was set explicitly, so they can be put back
    ''' later.
    ''' </summary>
    Friend Class CellColour
        Private cell_selected_fore As Color
        Private cell_selected_back As Color
        Private cell_selected_hasfore As Boolean
        Private cell_selected_hasback As Boolean
        Public Sub New(c As Cell)
            cell_selected_fore = c.ForeColor
            cell_selected_back = c.BackColor
            cell_selected_hasfore = c.IsForeColorAmbient = False
            cell_selected_hasback = c.IsBackColorAmbient = False
        End Sub
        ''' <summary>
        ''' Only colours that were explicit when captured are restored; inherited ones are left
        ''' alone.
        ''' </summary>
        Public Sub resetcolour(c As Cell)
            If cell_selected_hasfore Then c.ForeColor = cell_selected_fore
            If cell_selected_hasback Then c.BackColor = cell_selected_back
        End Sub
    End Class


    Enum GridHeaderFooterRows
        GridHeading = 1
        GridTotal = 2
        GridCal = 3
    End Enum

    ''' <summary>
    ''' Settings come from the global opt values. Column widths and the group-by row are changed
    ''' only when the caller asks for it.
    ''' </summary>
    Friend Sub GridSetOptions(xg As GridControl, setcolwidths As Boolean, showgroupby As Boolean)
        Try
            If setcolwidths Then GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
            grid_set_rowheights_xg(xg, opt.showrowvar.value, opt.minheight.value, opt.maxheight.value)
            SetRowSelectorWidth(xg)
            GridApplyStyle(xg, "", "AQT1")
            xg.RowSelectorPane.Visible = opt.showrownum.value
            If showgroupby Then grid_set_groupby_Visible(xg, opt.showgby.value, False)
        Catch
        End Try
    End Sub

    Friend Sub GridEnableMouseOverSelect(xg As GridControl, xgsel As GridSelection)
        Try
            If opt.enable_drag_select.value And xg IsNot Nothing Then
                ' A GridSelection already in the Tag is kept, and the one passed in is ignored.
                If xg.Tag Is Nothing Then xg.Tag = xgsel
                ' If the Tag holds some other object, the grid gets no selection handlers at all.
                If TypeOf (xg.Tag) IsNot GridSelection Then Exit Sub
                For Each xc As Xceed.Grid.Cell In DirectCast(xg.DataRowTemplate, Xceed.Grid.CellRow).Cells
                    AddHandler xc.MouseMove, AddressOf xg_Cell_MouseMove
                Next
                For Each xc As Xceed.Grid.Column In xg.Columns
                    ' Sorting or moving a column shifts which cells lie in the selected block, so
                    ' the selection is cleared.
                    AddHandler xc.SortDirectionChanged, AddressOf ResetSelection
                    AddHandler xc.VisibleIndexChanged, AddressOf ResetSelection
                Next
            End If
            ' This handler is attached whether or not drag select is enabled. It acts only when
            ' the Tag holds a GridSelection.
            AddHandler xg.CurrentCellChanged, AddressOf CurrentCellChanged
        Catch
        End Try
    End Sub

    Private Sub xg_Cell_MouseMove(sender As Object, e As MouseEventArgs)
        Try
            ' Movement with the left button held counts as a drag, and the selection is extended
            ' to the cell under the pointer.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If TypeOf (sender) Is Xceed.Grid.Cell Then
                    Dim c As Xceed.Grid.Cell = sender
                    Dim xg = c.GridControl
                    If TypeOf (xg.Tag) Is GridSelection Then
                        Dim xgsel As GridSelection = xg.Tag
                        xgsel.EndSelection(c)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ResetSelection(sender As Object, e As EventArgs)
        Try
            If TypeOf (sender) Is Xceed.Grid.Column Then
                Dim c As Xceed.Grid.Column = sender
                Dim xg = c.GridControl
                If TypeOf (xg.Tag) Is GridSelection Then
                    Dim xgsel As GridSelection = xg.Tag
                    xgsel.ResetSelection()
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub CurrentCellChanged(sender As Object, e As EventArgs)
        Try
            Dim xg As Xceed.Grid.GridControl = sender
            If TypeOf (xg.Tag) Is GridSelection Then
                Dim xgsel As GridSelection = xg.Tag
                ' With Shift held, moving the current cell extends the selection to it. Otherwise
                ' a new selection starts at that cell.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    xgsel.EndSelection()
                Else
                    xgsel.StartSel()
                End If
            End If
        Catch
        End Try
    End Sub

End Module
