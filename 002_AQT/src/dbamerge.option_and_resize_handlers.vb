Partial Class dbamerge
    Inherits System.Windows.Forms.Form

    'the changed events for update/insert are in here
    Private Sub rb1N_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1N.CheckedChanged, rb1D.CheckedChanged, rb1U.CheckedChanged, rb1I.CheckedChanged
        Try
            Try
                Dim changeto As Object
                changeto = rb1U.Checked Or rb1I.Checked
                pnl1.Enabled = changeto
                pnl12.Enabled = changeto
                ' The o panel needs both U mode and an Oracle connection.
                pnl1o.Enabled = rb1U.Checked And is_oracle
                ChangeGridColText(xg1, rb1I.Checked)
                SomethingChanged()

                ' The grid is enabled last, after its titles are set and SomethingChanged has run.
                GridSetEnabled(xg1, changeto)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the side 1 handler, driving pnl2, pnl22, pnl2o and xg2.
    ''' </summary>
    Private Sub rb2N_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb2i.CheckedChanged, rb2n.CheckedChanged, rb2d.CheckedChanged, rb2u.CheckedChanged
        Try
            Try
                Dim changeto As Object
                changeto = rb2u.Checked Or rb2i.Checked
                pnl2.Enabled = changeto
                pnl22.Enabled = changeto
                pnl2o.Enabled = rb2u.Checked And is_oracle
                ChangeGridColText(xg2, rb2i.Checked)
                SomethingChanged()

                GridSetEnabled(xg2, changeto)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets column 0 and column 2 titles to insert or update wording, then refits column 0. With
    ''' fewer than three columns the error is swallowed after column 0's title is set, and the width
    ''' is left unchanged.
    ''' </summary>
    Sub ChangeGridColText(ByVal xg As Xceed.Grid.GridControl, ByVal do_insert As Boolean)
        Try
            If do_insert Then
                xg.Columns(0).Title = "Insert?"
                xg.Columns(2).Title = "Insert From"
            Else
                xg.Columns(0).Title = "Upd?"
                xg.Columns(2).Title = "Update From"
            End If
            Dim cmr As Xceed.Grid.ColumnManagerRow
            cmr = ModGrid.grid_get_column_manager_row(xg)
            ' Without a column manager row there is no header cell to measure, so the old width
            ' stays.
            If Not cmr Is Nothing Then
                ' The width tracks the new header text ("Insert?" is longer than "Upd?") plus 2
                ' pixels of margin.
                xg.Columns(0).Width = cmr.Cells(0).GetFittedWidth + 2
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gb1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gb1.Resize
        ResizeBox(gb1, pnl1, pnl12)
    End Sub

    Private Sub gb2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gb2.Resize
        ResizeBox(gb2, pnl2, pnl22)
    End Sub

    Private Sub gbM_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbM.Resize
        Try
            ResizeBox(gbM, pnlM, pnlM2)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnauto2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnauto2.Click
        ' Passes the inverse of chk2, the show-selected-columns option, and whether side 2 is in U
        ' mode.
        DoAutoMatch(xg2, Not chk2.Checked, rb2u.Checked)
    End Sub

    Private Sub chk1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged
        'chk1_checked: only show selected columns
        'chk1_unchecked: show all columns
        ShowSelectedCols(xg1, Not chk1.Checked)
    End Sub

    Private Sub chk2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2.CheckedChanged
        'chk2_checked: only show selected columns
        'chk2_unchecked: show all columns
        ShowSelectedCols(xg2, Not chk2.Checked)
    End Sub

    Private Sub cmb1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb1.SelectedIndexChanged
        Try
            Dim which As Boolean
            ' Indices 0 and 2 allow U and D and disable I; any other index allows only I.
            which = (cmb1.SelectedIndex = 0 Or cmb1.SelectedIndex = 2)
            rb1U.Enabled = which
            rb1D.Enabled = which
            rb1I.Enabled = Not which
            ' Resetting to N clears a choice that may now be disabled. If N was not already
            ' checked, this fires the radio handler, which disables the side's panels and grid.
            rb1N.Checked = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmb2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb2.SelectedIndexChanged
        Try
            Dim which As Boolean
            which = (cmb2.SelectedIndex = 0 Or cmb2.SelectedIndex = 2)
            rb2u.Enabled = which
            rb2d.Enabled = which
            rb2i.Enabled = Not which
            rb2n.Checked = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub rb1del_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1del.CheckedChanged, rb2del.CheckedChanged, chkoradel.CheckedChanged
        SomethingChanged()
    End Sub

    Private Sub btncolnames_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btncolnames.Click, txtcolnames.MouseDoubleClick

    End Sub

    Private Sub btnselerr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnselerr.Click
        comsel_Click(2)
    End Sub

    ''' <summary>
    ''' Shared by the output, top, error and reject controls. The reject controls are enabled only
    ''' while chkerrors is checked, whatever control raised the event.
    ''' </summary>
    Private Sub aSomethingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtoutput.TextChanged, chkoutput.CheckedChanged, txttop.TextChanged, chktop.CheckedChanged, chkerrors.CheckedChanged, txtreject.TextChanged, chkreject.CheckStateChanged, txterrreason.TextChanged, chktopP.CheckStateChanged
        Dim something As Boolean
        something = chkerrors.Checked
        chkreject.Enabled = something
        txtreject.Enabled = something

        SomethingChanged()
    End Sub

    Private Sub gbN_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbN.Resize
        Try
            ResizeBox(gbN, pnlN, pnlN2)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menhelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menhelp.Click
        show_help(2596, Me)
    End Sub

    Private Sub menexit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub


    'Resize the boxes
    Private Sub ResizeBox(ByVal gb As GroupBox, ByVal pnl As Panel, ByVal pnl2 As Panel)
        Try
            ' The panel ends 5 pixels above the lower panel. With pnl.Top 20 and pnl2.Top 200, the
            ' height becomes 175; with a 300-wide box, the width becomes 290.
            pnl.Height = pnl2.Top - pnl.Top - 5
            pnl.Width = gb.Width - 10
        Catch ex As Exception
        End Try
    End Sub


End Class
