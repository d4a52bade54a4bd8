''' <summary>
''' Tests an activation code (explorer, Tools > Test activation code): the code given, or the one
''' stored for the chosen key, is checked with the activation service for this user and machine
''' (reg_is_activation_key_ok). Only the service can confirm a code; no answer means not confirmed.
''' </summary>
Public Class dbaacttest

    Private Sub dbaacttest_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, Nothing)
        cbotype.Items.Clear()
        cbotype.Items.Add(New twovals("Main license (" & regname & ")", "k"))
        cbotype.Items.Add(New twovals("Edition Upgrade (" & regnameU & ")", "u"))
        cbotype.Items.Add(New twovals("Version Upgrade (" & regnameV & ")", "v"))
        ' Setting the index fires cbotype_SelectedIndexChanged, which fills txtcode with the
        ' stored code for the main license before the result label is cleared.
        cbotype.SelectedIndex = 0
        lblresult.Text = ""
    End Sub

    Private Sub cbotype_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbotype.SelectedIndexChanged
        If cbotype.SelectedItem Is Nothing Then Exit Sub
        ' The box is refilled with the stored code on every type change, so a typed code is
        ' replaced and the old result is cleared.
        txtcode.Text = reg_get_activation_code(CType(cbotype.SelectedItem, twovals).s2, 1)
        lblresult.Text = ""
    End Sub

    Private Sub btntest_Click(sender As System.Object, e As System.EventArgs) Handles btntest.Click
        If cbotype.SelectedItem Is Nothing Then Exit Sub
        Dim keytype As String = CType(cbotype.SelectedItem, twovals).s2
        Dim rkey, rhash As String
        Select Case keytype
            Case "u"
                rkey = regkeyU
                rhash = reghashU
            Case "v"
                rkey = regkeyV
                rhash = reghashV
            ' Any type letter other than u or v falls back to the main license key and hash.
            Case Else
                rkey = regkey
                rhash = reghash
        End Select
        ' Appending "" turns Nothing into an empty string; a missing key or a missing hash both
        ' stop the test.
        If rkey & "" = "" Or rhash & "" = "" Then
            lblresult.Text = "There is no license key of this type."
            Exit Sub
        End If
        ' Spaces alone count as no code; the trimmed text is what gets tested.
        If Trim(txtcode.Text) = "" Then
            lblresult.Text = "Enter the activation code to test."
            Exit Sub
        End If

        Dim answered As Boolean
        Me.Cursor = Cursors.WaitCursor
        Dim ok As Boolean = reg_is_activation_key_ok(rkey, rhash, keytype, answered, Trim(txtcode.Text))
        Me.Cursor = Cursors.Default
        ' When ok is False, answered separates a refusal by the service from no reply at all.
        If ok Then
            lblresult.Text = "The activation code is valid for this license on this machine."
        ElseIf answered Then
            lblresult.Text = "The activation code is not valid for this license on this machine."
        Else
            lblresult.Text = "The activation server could not be contacted, so the activation code could not be checked."
        End If
    End Sub

    Private Sub btnclose_Click(sender As System.Object, e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

End Class
