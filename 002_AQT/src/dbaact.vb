''' <summary>
''' Activates or deactivates one licence key of the registration screen (dbareg Activate Key /
''' Deactivate Key): the caller sets the row's name, full key, activation state, the key type
''' (k, u or v) and do_activate. Activation asks the activation service (reg_activate_one), which
''' keeps the code it hands out; a refusal is shown with the service's answer. Deactivation asks
''' the service to drop the activation and, once it confirms, deletes the stored codes.
''' </summary>
Public Class dbaact

    Public actregname As Object
    Public actregkey As String = ""
    Public actcode As Object
    Public do_activate As Boolean
    Public keytype As String = ""

    Private Sub dbaact_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, Nothing)
        lblkey.Text = "Name: " & actregname & vbCrLf & "Key: " & actregkey & vbCrLf & "Activation: " & actcode
        btnok.Text = IIf(do_activate, "Activate", "Deactivate")
        Me.Text = IIf(do_activate, "Activate License", "Deactivate License")
        lblmsg.Text = ""
        btnok.Enabled = (keytype = "k" Or keytype = "u" Or keytype = "v") And actregkey <> ""
    End Sub

    Private Sub btnok_Click(sender As System.Object, e As System.EventArgs) Handles btnok.Click
        Dim user As String = text_after_last(My.User.Name & "", "\")
        Me.Cursor = Cursors.WaitCursor
        Try
            If do_activate Then
                If reg_activate_one(keytype, user, txtcomments.Text, True, True) <> "" Then
                    Me.Close()
                Else
                    lblmsg.Text = "The license has not been activated."
                End If
            Else
                If reg_deactivate_one(actregname & "", "", keytype, actcode & "", user, txtcomments.Text, True, actregkey) Then
                    reg_del_activation_code_all(keytype)
                    Me.Close()
                Else
                    lblmsg.Text = "The license has not been deactivated."
                End If
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btncancel_Click(sender As System.Object, e As System.EventArgs) Handles btncancel.Click
        Me.Close()
    End Sub

End Class
