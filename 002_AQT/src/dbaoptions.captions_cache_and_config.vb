' Handles the options form's caption preview, disk cache maintenance and config grid. The caption
' controls for font name, size, bold, italic and alignment feed SetCaptionSample, which rebuilds
' the font and alignment of the txtcapsamp sample box. The colour and default buttons write to
' that same box, so it previews the chosen values. The cache purge deletes files older than a
' number of days the user enters, taken from opt.disk_cache_dir. Most handlers swallow exceptions
' silently, so bad input leaves the controls as they were and shows no message.
Option Strict Off
Option Explicit On

Imports System.Security.Permissions
Imports System.IO
Imports Microsoft.Win32
Imports Xceed.Grid

Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled only while txtexs holds non-blank text (see txtexs_TextChanged).
    ''' </summary>
    Public WithEvents chksetsqlid As System.Windows.Forms.CheckBox

    Private Sub SetCaptionSample()
        Try
            Dim FontStyle As System.Drawing.FontStyle
            ' FontStyle 1 is Bold and 0 is Regular; Italic (2) is ORed on afterwards, so bold plus
            ' italic gives 3.
            If chkcapB.Checked Then
                FontStyle = 1
            Else
                FontStyle = 0
            End If

            If chkcapI.Checked Then FontStyle = FontStyle Or System.Drawing.FontStyle.Italic

            ' A non-numeric size makes CInt throw, and the catch then skips the alignment step
            ' too, so the sample keeps its previous font and alignment.
            Dim NewFont As New System.Drawing.Font(txtcapfont.Text, CInt(txtcapfonts.Text), FontStyle)
            txtcapsamp.Font = NewFont

            ' Any other index, such as -1 when nothing is selected, leaves the alignment
            ' unchanged.
            Select Case cmbcapalign.SelectedIndex
                Case 0
                    txtcapsamp.TextAlign = HorizontalAlignment.Left
                Case 1
                    txtcapsamp.TextAlign = HorizontalAlignment.Center
                Case 2
                    txtcapsamp.TextAlign = HorizontalAlignment.Right
            End Select
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' One handler serves the bold, italic and alignment controls.
    ''' </summary>
    Private Sub chkcapB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcapB.CheckedChanged, chkcapI.CheckedChanged, cmbcapalign.SelectedIndexChanged
        SetCaptionSample()
    End Sub
    Private Sub btncapfore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncapfore.Click
        Try
            ' The dialog is seeded with the current colour, so closing it without a new choice
            ' reassigns the same colour.
            dlgColor.Color = txtcapsamp.ForeColor
            dlgColor.ShowDialog()
            txtcapsamp.ForeColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub
    Private Sub btncapback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncapback.Click
        Try
            dlgColor.Color = txtcapsamp.BackColor
            dlgColor.ShowDialog()
            txtcapsamp.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Resets only the font fields. SetCaptionSample is called explicitly because assigning the
    ''' text boxes does not trigger it here, while the checkbox assignments trigger it only when
    ''' their value actually changes.
    ''' </summary>
    Private Sub btncapdef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncapdef.Click
        Try
            txtcapfont.Text = opt.caption_fontname.defaultval
            txtcapfonts.Text = opt.caption_fontsize.defaultval
            chkcapB.Checked = CBool(opt.caption_fontbold.defaultval)
            chkcapI.Checked = CBool(opt.caption_fontitalic.defaultval)
            SetCaptionSample()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colours are reset separately from the font, so each button leaves the other group untouched.
    ''' </summary>
    Private Sub btncapcolor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncapcolor.Click
        Try
            txtcapsamp.ForeColor = opt.caption_forecolor.DefaultColor
            txtcapsamp.BackColor = opt.caption_backcolor.DefaultColor
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Has no Handles clause. A sender that is not a ComboBox makes CType throw, and the exception
    ''' is silently caught.
    ''' </summary>
    Private Sub cmbstartsess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim Combo As ComboBox
            Combo = CType(sender, ComboBox)
            SetSessionBoxes(Combo)

        Catch ex As Exception
        End Try
    End Sub



    Private Sub btncachepurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncachepurge.Click

        Try

            Dim s As String
            ' Cancel returns an empty string, which fails IsNumeric and shows the numeric-value
            ' message.
            s = InputBox("Enter Purge Period. Cache Files more than this number of days old will be purged", , "30")
            Dim days As Integer
            If Not IsNumeric(s) Then
                MsgBox("Enter a numeric value")
                Exit Sub
            End If
            ' Val keeps fractions and the Integer assignment rounds them. For example, "4.6"
            ' becomes 5 and passes the minimum of 5.
            days = Val(s)
            If days < 5 Then
                MsgBox("Value less than the minimum of 5")
                Exit Sub
            End If
            Dim i As Integer
            Dim x As DateTime
            Dim f As String
            Dim y As Integer
            Dim failed As Integer
            For Each f In ModFile.GetFilesInDir(opt.disk_cache_dir.value, "*.*")
                x = FileDateTime(f)
                ' Counts day boundaries since the file's date. The test is strictly greater than,
                ' so with 30 a file 30 days old is kept and one 31 days old is purged.
                y = DateDiff(DateInterval.Day, x, Now)
                If y > days Then
                    ' A delete that throws is counted as failed and the remaining files are
                    ' still tried.
                    Try
                        ModFile.DeleteFile(f)
                        i += 1
                    Catch
                        failed += 1
                    End Try
                End If
            Next
            ' An exception outside the inner Try, for example from FileDateTime, ends the whole
            ' loop with no summary message.
            If failed > 0 Then
                MsgBox(format_word("cache file", i, False) & " purged, " & format_word("cache file", failed, False) & " could not be deleted")
            Else
                MsgBox(format_word("cache file", i, False) & " purged")
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btncachegoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncachegoto.Click
        Try
            ModFile.OpenDirectoryInExplorer(opt.disk_cache_dir.value)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtexs_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtexs.TextChanged
        Try
            ' Text that is only whitespace counts as empty.
            chksetsqlid.Enabled = txtexs.Text.Trim <> ""
        Catch ex As Exception

        End Try

    End Sub


    Private Sub btndeleteconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndeleteconfig.Click
        Try
            If xgconfig.CurrentCell Is Nothing Then
                MsgBox("Select an entry")
            Else
                With CType(xgconfig.CurrentRow, Xceed.Grid.DataRow)
                    ' Rows whose first cell is empty are skipped without a message; late binding
                    ' treats a Nothing value as equal to "".
                    If CType(.Cells.Item(0), Xceed.Grid.Cell).Value <> "" Then
                        If MsgBox("Delete entry for " & CType(.Cells.Item(0), Xceed.Grid.Cell).Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            .Remove()
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the value 6 to comallowc_Click.
    ''' </summary>
    Private Sub chklockdisx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comlockdisx.Click
        comallowc_Click(6)
    End Sub

    Private Sub chkdisableexport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdisableexport.CheckedChanged
        ' comlockdisx can be used only while export is disabled.
        comlockdisx.Enabled = chkdisableexport.Checked
    End Sub
End Class
