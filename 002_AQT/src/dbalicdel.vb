''' <summary>
''' Deletes users from the License Server (explorer, Tools > Delete User from License Server): the
''' list comes from ShowUsers (one user a line, the user id first, fields tab-separated); Delete
''' User removes the selected one (RemoveUser), Delete All Users every one (PurgeUsers). The
''' server's answer is shown under the list.
''' </summary>
Public Class dbalicdel

    Private Function license_server() As LicenseServer.LicenseServer
        Dim svc As New LicenseServer.LicenseServer
        svc.Url = GetActivationURL(False, True, False)
        svc.Timeout = opt.LicenseServerTimeout.value
        Return svc
    End Function

    Private Function license_server_key() As String
        Dim lskey As String = opt.LicenseServerRegKey.value
        If lskey = "" Then lskey = GetLSRegKey()
        Return lskey
    End Function

    Private Sub dbalicdel_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, Nothing)
        load_users()
    End Sub

    ''' <summary>
    ''' The list is cleared before the call, so if the server cannot be contacted the list stays
    ''' empty and the checks at the end leave both delete buttons disabled.
    ''' </summary>
    Private Sub load_users()
        lstusers.Items.Clear()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Concatenating an empty string turns a Nothing answer into an empty one, so the split
            ' below yields no users instead of failing.
            Dim answer As String = license_server().ShowUsers(license_server_key()) & ""
            Dim ln As String
            ' Carriage returns are removed first so both CRLF and LF answers split into lines at
            ' LF. Blank lines are skipped, and only the text before the first tab is kept; for
            ' example "u1" & vbTab & "PC1" adds "u1".
            For Each ln In Split(Replace(answer, vbCr, ""), vbLf)
                If Trim(ln) <> "" Then lstusers.Items.Add(Split(ln, vbTab)(0))
            Next
            lblmsg.Text = "Select the user to delete from the License Server " & opt.LicenseServerAddress.value
        Catch ex As Exception
            lblmsg.Text = "The License Server could not be contacted. " & ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
        btndel.Enabled = lstusers.Items.Count > 0
        btnpurge.Enabled = lstusers.Items.Count > 0
    End Sub

    Private Sub btndel_Click(sender As System.Object, e As System.EventArgs) Handles btndel.Click
        ' With no user selected, the click does nothing.
        If lstusers.SelectedItem Is Nothing Then Exit Sub
        Dim user As String = lstusers.SelectedItem.ToString
        If MsgBox("Delete user " & user & " from the License Server?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "AQT License Server") <> MsgBoxResult.Yes Then Exit Sub
        Try
            Dim answer As String = license_server().RemoveUser(license_server_key(), user) & ""
            ' The list is reloaded before the answer is shown, because load_users overwrites
            ' lblmsg. Setting the label afterwards keeps the server's reply visible.
            load_users()
            lblmsg.Text = answer
        Catch ex As Exception
            lblmsg.Text = "The License Server could not be contacted. " & ex.Message
        End Try
    End Sub

    Private Sub btnpurge_Click(sender As System.Object, e As System.EventArgs) Handles btnpurge.Click
        If MsgBox("Delete every user from the License Server?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "AQT License Server") <> MsgBoxResult.Yes Then Exit Sub
        Try
            Dim answer As String = license_server().PurgeUsers(license_server_key()) & ""
            ' As in btndel_Click, the reload comes first so the server's answer is not replaced by
            ' load_users' prompt.
            load_users()
            lblmsg.Text = answer
        Catch ex As Exception
            lblmsg.Text = "The License Server could not be contacted. " & ex.Message
        End Try
    End Sub

    Private Sub btnclose_Click(sender As System.Object, e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

End Class
