''' <summary>
''' Dialog that edits the Excel export settings kept in CompExportOptions. Load copies the stored
''' file name, sheet, format and new-file flag into the controls. OK writes them back and sets
''' dialogok True, while Cancel only sets dialogok False. The caller can check dialogok after the
''' form closes to decide whether to use the values.
''' </summary>
Public Class dbadatacompexp

    Private Sub btnsel_Click(sender As System.Object, e As System.EventArgs) Handles btnsel.Click
        Try
            Dim ext = file_extL(txtfname.Text)
            Dim fil As String
            ' When the extension read from the current name equals xlsx, the 2007 filter is listed
            ' first; any other value puts the .xls filter first.
            If ext = "xlsx" Then
                fil = "Excel 2007 Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls|XML Spreadsheet (*.xml)|*.xml"
            Else
                fil = "Excel Files (*.xls)|*.xls|Excel 2007 Files (*.xlsx)|*.xlsx|XML Spreadsheet (*.xml)|*.xml"
            End If
            Dim res = get_save_file_name(txtfname.Text, fil, 1, "Select Excel File", "", True)
            ' An empty result leaves the current file name unchanged.
            If res = "" Then Exit Sub
            txtfname.Text = res
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dbadatacompexp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Clearing first means the list holds exactly these four entries.
            cmbformat.Items.Clear()
            cmbformat.Items.Add("2013")
            cmbformat.Items.Add("2010")
            cmbformat.Items.Add("2007")
            cmbformat.Items.Add("1997")
            txtfname.Text = CompExportOptions.fname
            txtsheet.Text = CompExportOptions.sheet
            cmbformat.Text = CompExportOptions.format
            chknew.Checked = CompExportOptions.newfilemode
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Try
            CompExportOptions.fname = txtfname.Text
            CompExportOptions.sheet = txtsheet.Text
            CompExportOptions.format = cmbformat.Text
            CompExportOptions.newfilemode = chknew.Checked
            CompExportOptions.dialogok = True
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btncan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncan.Click
        ' Cancel leaves the stored settings untouched, so any edits made in the form are
        ' discarded.
        CompExportOptions.dialogok = False
        Me.Close()
    End Sub
End Class
