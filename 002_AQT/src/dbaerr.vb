' Error dialog that shows a message in lbltext and lets the user close it, copy the text, view it
' with a stack trace, or switch debug mode on. The shared dbug flag decides whether btndbug or
' chkdbug is visible, and dbaerr_Resize lays out the copy and debug buttons between comok and
' comview on load, resize, copy and debug switch-on.
Imports Microsoft.VisualBasic.ControlChars

Public Class dbaerr

    Private Sub comok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comok.Click
        Me.Close()
    End Sub

    Private Sub btncopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncopy.Click
        With lbltext
            clipboard_copy(.Text)
            flash_caption(btncopy)
        End With
        dbaerr_Resize(Nothing, Nothing)
    End Sub

    Private Sub comview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comview.Click
        Dim msg As String

        ' Environment.StackTrace is the stack of this click handler at this moment, not where the
        ' reported error was raised.
        msg = lbltext.Text & NewLine & System.Environment.StackTrace
        msg_box(msg, Me, "Stack Trace", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)

    End Sub

    Private Sub dbaerr_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged

    End Sub

    Private Sub dbaerr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        initialise_form(Me, False)
        btndbug.Visible = dbug
        chkdbug.Visible = Not dbug

        dbaerr_Resize(sender, e)

    End Sub

    Private Sub dbaerr_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            Dim gap As Integer

            btncopy.Top = comok.Top
            If dbug Then
                ' Free width between comok and comview is split into three equal gaps, e.g. comok
                ' at 10 wide 80, comview at 400, both buttons 80 wide: gap 150, then 50, so copy
                ' at 140 and debug at 270; with no free width the buttons stay put.
                gap = comview.Left - comok.Left - comok.Width - btncopy.Width - btndbug.Width
                If gap > 0 Then
                    gap = gap / 3
                    btncopy.Left = comok.Left + comok.Width + gap
                    btndbug.Left = btncopy.Left + btncopy.Width + gap
                End If
            Else
                ' Copy's left edge goes halfway between the left edges of comok and comview.
                btncopy.Left = comok.Left + (comview.Left - comok.Left) / 2
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btndbug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndbug.Click
        show_debug_file()
    End Sub

    Private Sub chkdbug_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdbug.CheckedChanged

        Try

            ' Only switching on is handled; once on, chkdbug is hidden so it cannot be unchecked
            ' here.
            If chkdbug.Checked Then
                dbug = True
                init_dbug()
                ' dbug mode is now on
                dbenv.SetDebug(dbug, dbugfile)
                btndbug.Visible = dbug
                chkdbug.Visible = Not dbug
                dbaerr_Resize(Nothing, Nothing)
            End If

        Catch ex As Exception
            err_msg_simple("Error setting on Debug Mode", ex, "")
        End Try

    End Sub

End Class
