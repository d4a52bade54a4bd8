' Event handlers for the comparison form's buttons, menus and status bar. Most of them hand the
' grid xg, its selection xgsel and the label statmsg to shared helpers that mark rows, report the
' selection or copy data. The log path box keeps a <tname> placeholder, which is swapped for plain
' tname while the save dialog is open. The handler for statmsg text changes stores the label's
' last height in statmsgheight so that the panel sc is resized only when the label's height
' changes.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Xceed.Grid

Partial Friend Class dbadatacompM
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Opens the folder part of the script path typed in txtscript.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenDirectoryInExplorer(file_dir(txtscript.Text))
    End Sub

    Private Sub chktabs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktabs.CheckedChanged
        Try
            ' During load form_loaded is still false, so nothing reloads. After that, the schema
            ' collection is refreshed first, then the tables grid is rebuilt, then the source
            ' tables are checked.
            If Not form_loaded Then Exit Sub
            get_schema1_coll(False)
            LoadTablesGrid()
            CheckSourceTablesExist(False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub menlast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menlast.Click
        SetCheckedItems(xg)
        GridSelectedMsg(statmsg, xg)
    End Sub

    Private Sub txtscript_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtscript.LostFocus
        Try
            ' The script file is renamed only when the text differs from the first generated file
            ' name. Any error is swallowed, so leaving the box never shows a message.
            If txtscript.Text <> base_compopt.gen_filename(0) Then
                Change_Scipt_FileName(txtscript.Text)
            End If
        Catch
        End Try
    End Sub

    Private Sub mengselall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub mengcopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        do_copy_new_xg(xg, statmsg, Me, True, xgsel, False, False, False, False, "", Nothing)
    End Sub

    Private Sub cmbrunscript_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbrunscript.SelectedIndexChanged
        Try
            ' Index 0 disables the stop option and the resync panel, and so does -1 when nothing
            ' is selected. Any later index enables them.
            Dim scriptorsql As Boolean = cmbrunscript.SelectedIndex > 0
            chkscriptstop.Enabled = scriptorsql
            pnlresync.Enabled = scriptorsql
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnsellog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsellog.Click
        Dim ut As String = txtlog.Text
        ' Windows file names cannot contain < or >, so the placeholder is shown as plain tname
        ' while the dialog is open.
        ut = Replace(ut, "<tname>", "tname")
        ut = get_save_file_name(ut, "All Files (*.*)|*.*|txt Files (*.txt)|*.txt", 2, "Select Log File", "", True)
        If ut <> "" Then
            ' Every occurrence of tname in the chosen path that is not part of a longer word
            ' becomes <tname>, not just the one changed above.
            ut = Regex.Replace(ut, "(?<![A-Za-z])tname(?![A-Za-z])", "<tname>")
            ' For example, C:\logs\tname_run.txt becomes C:\logs\<tname>_run.txt, because an
            ' underscore is not a letter.
            txtlog.Text = ut
        End If
    End Sub

    Private Sub btnlogview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnlogview.Click
        showfile(txtlog.Text, False)
    End Sub

    Private Sub menbatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menbatch.Click
        Try
            ' Stops when no grid rows are checked. Otherwise set_options fills
            ' datacomp_options_mult before it is turned into a string for the batch entry.
            If Not GridCheckSelected(xg) Then Exit Sub
            set_options()
            Dim myopt As String = datacomp_options_mult.ToString
            ShowBatchAdd(datacomp_options_mult.dbs1, datacomp_options_mult.dbs2, myopt, "")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub menmarksel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menmarksel.Click,
        menselmarked.Click
        GridSelectItems(xg, xgsel, True, True)
    End Sub
    Private Sub menmarkunsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menmarkunsel.Click,
        menunsel.Click
        GridSelectItems(xg, xgsel, False, False)
    End Sub
    Private Sub cm_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cm.Opening
        Try
            ' Hides the separator and the mark items when only a single cell is selected.
            Dim v As Boolean = Not xgsel.SingleCellSelected()
            menselsep.Visible = v
            menmarksel.Visible = v
            menmarkunsel.Visible = v
        Catch ex As Exception
        End Try
    End Sub

    Private Sub statmsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.Click
        Try
            ' Only messages longer than 30 characters open the detail box. Chr(1) separators in
            ' the text become line breaks.
            If Len(statmsg.Text) > 30 Then
                Dim y As String = Replace(statmsg.Text, Chr(1), vbCrLf)
                msg_box(y, Me, "Message detail", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub statmsg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        Try
            set_toolstrip_color(statmsg)
            ' The layout changes only when the height changes. For example, with pnlbot.Top 600
            ' and sc.Top 40, sc becomes 555 high and ends 5 pixels above pnlbot.
            If statmsgheight <> statmsg.Height Then
                statmsgheight = statmsg.Height
                sc.Height = pnlbot.Top - sc.Top - 5
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
