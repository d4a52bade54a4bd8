' Toggles sorting on the xg grid and steps its font size from menu items, and maps small indexes
' to separately declared button and menu item fields. A sorting change reaches every grid column
' and the column manager row, then is stored as a setting. Font changes all pass through
' ChangeFontSize, which resizes the grid font, then the first column, then the form.
Imports Xceed.Grid.Collections
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Chart.Core


Imports System
Imports System.Windows.Forms
Partial Class dbarownew
    Inherits System.Windows.Forms.Form

    Private Sub mensort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensort.CheckedChanged
        Dim ben As Boolean
        Dim col As Xceed.Grid.Column
        Try
            ' The checked state drives both the column-level and row-level sort flags, so the two
            ' stay matched.
            ben = mensort.Checked
            For Each col In Me.xg.Columns
                col.CanBeSorted = ben
            Next

            ColumnManagerRow1.AllowSort = ben

            ' Stored as "y" or "n" under Settings/EnableSorting.
            Save_Setting("Settings", "EnableSorting", IIf(ben, "y", "n"), False, False, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mensort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensort.Click

    End Sub

    Private Function comex(ByVal index As Short) As System.Windows.Forms.Button
        ' Indexes 0 to 4 pick their own field; any other value, negatives included, falls to
        ' _comex_5.
        Select Case index
            Case 0 : Return _comex_0
            Case 1 : Return _comex_1
            Case 2 : Return _comex_2
            Case 3 : Return _comex_3
            Case 4 : Return _comex_4
            Case Else : Return _comex_5
        End Select
    End Function
    Private Sub menfonti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menfonti.Click
        ChangeFontSize(1)
    End Sub

    Private Sub menfond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menfond.Click
        ChangeFontSize(-1)
    End Sub

    Private Sub ChangeFontSize(ByVal inc_amount As Integer)
        grid_increase_fontsize(Me.xg, inc_amount, True, False)
        ' Run after the font change so the width is fitted to text at the new size.
        Me.SetFirstColumnWidth()
        resize_form()
    End Sub

    Private Function menmode(ByVal index As Short) As System.Windows.Forms.ToolStripMenuItem
        Select Case index
            Case 0 : Return Me._menmode_0
            Case 1 : Return Me._menmode_1
            Case 2 : Return Me._menmode_2
            Case 3 : Return Me._menmode_3
            ' As with comex, any index other than 0 to 3 returns the last item.
            Case Else : Return Me._menmode_4
        End Select
    End Function
    Private Function menvals(ByVal index As Short) As System.Windows.Forms.ToolStripMenuItem
        Select Case index
            Case 0 : Return Me._menvals_0
            Case 1 : Return Me._menvals_1
            Case Else : Return Me._menvals_2
        End Select
    End Function
    Private Function meninc(ByVal index As Short) As System.Windows.Forms.ToolStripMenuItem
        Select Case index
            Case 0 : Return Me._meninc_0
            Case Else : Return Me._meninc_1
        End Select
    End Function
    Public Sub SetFirstColumnWidth()
        Dim wid As Integer
        ' Adds 10 pixels to the fitted width and keeps a 50-pixel minimum: fitted 30 gives 40,
        ' raised to 50; fitted 80 gives 90.
        wid = Me.xg.Columns.Item(0).GetFittedWidth() + 10
        If wid < 50 Then wid = 50
        Me.xg.Columns.Item(0).Width = wid
    End Sub

End Class
