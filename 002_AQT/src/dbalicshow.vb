''' <summary>
''' Shows who uses a licence. With ShowActivationData the activation service lists the activations
''' of the key show_regkey (registration screen, Show Use of License); otherwise the License Server
''' lists the users it has let run AQT (explorer, Tools > Show License Server users). One user a
''' line; when the service cannot be reached or refuses, its answer is shown instead.
''' </summary>
Public Class dbalicshow

    Public ShowActivationData As Boolean
    Public show_regkey As String = ""

    Private Sub dbalicshow_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, Nothing)
        show_users()
    End Sub

    Private Sub show_users()
        Dim answer As String
        txtusers.Text = ""
        Try
            Me.Cursor = Cursors.WaitCursor
            If ShowActivationData Then
                Me.Text = "License Activations"
                lblmsg.Text = "Activations of license " & show_regkey
                Dim svc As aqtservice.aqtserv = new_activation_service()
                answer = svc.GetUsers(show_regkey) & ""
            Else
                Me.Text = "License Server Users"
                lblmsg.Text = "Users of the License Server " & opt.LicenseServerAddress.value
                Dim lskey As String = opt.LicenseServerRegKey.value
                If lskey = "" Then lskey = GetLSRegKey()
                Dim svc As New LicenseServer.LicenseServer
                svc.Url = GetActivationURL(False, True, False)
                svc.Timeout = opt.LicenseServerTimeout.value
                answer = svc.ShowUsers(lskey) & ""
            End If
            answer = Replace(Replace(Replace(answer, vbCrLf, vbLf), vbLf, vbCrLf), vbTab, "    ")
            If answer = "" Then answer = "(no users)"
            txtusers.Text = answer
        Catch ex As Exception
            txtusers.Text = IIf(ShowActivationData, "The activation server", "The License Server") & " could not be contacted." & vbCrLf & ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnrefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnrefresh.Click
        show_users()
    End Sub

    Private Sub btnok_Click(sender As System.Object, e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

End Class
