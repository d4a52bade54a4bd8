''' <summary>
''' Dialog that adds a new ODBC data source: the driver, the data source name and the driver's
''' other attributes (one "key=value" a line), written as a user data source through
''' SQLConfigDataSource (ODBC_ADD_DSN).
''' </summary>
Friend Class dbadbsnew
    Inherits Form

    Private WithEvents cmbdriver As New ComboBox
    Private WithEvents txtdsn As New TextBox
    Private WithEvents txtattr As New TextBox
    Private WithEvents comok As New Button
    Private WithEvents comcancel As New Button
    Private lblmsg As New Label

    Public Sub New()
        MyBase.New()
        Text = "New ODBC Data Source"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 300)
        Dim l1 As New Label With {.Text = "Driver:"}
        l1.SetBounds(12, 15, 110, 20)
        cmbdriver.DropDownStyle = ComboBoxStyle.DropDownList
        cmbdriver.SetBounds(130, 12, 275, 22)
        Dim l2 As New Label With {.Text = "Data source name:"}
        l2.SetBounds(12, 45, 115, 20)
        txtdsn.SetBounds(130, 42, 275, 22)
        Dim l3 As New Label With {.Text = "Attributes (key=value, one a line):"}
        l3.SetBounds(12, 75, 390, 20)
        txtattr.Multiline = True
        txtattr.ScrollBars = ScrollBars.Vertical
        txtattr.SetBounds(12, 97, 393, 130)
        lblmsg.SetBounds(12, 233, 393, 20)
        comok.Text = "Add"
        comok.SetBounds(230, 262, 85, 25)
        comcancel.Text = "Cancel"
        comcancel.DialogResult = DialogResult.Cancel
        comcancel.SetBounds(320, 262, 85, 25)
        Controls.AddRange(New Control() {l1, cmbdriver, l2, txtdsn, l3, txtattr, lblmsg, comok, comcancel})
        AcceptButton = comok
        CancelButton = comcancel
    End Sub

    ''' <summary>
    ''' Clears every field on each load, so a reused instance opens empty. If GetDrivers returns
    ''' Nothing, the list stays empty and Add then asks for a driver.
    ''' </summary>
    Private Sub dbadbsnew_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        cmbdriver.Items.Clear()
        txtdsn.Text = ""
        txtattr.Text = ""
        lblmsg.Text = ""
        Dim drivers As Collection = Database.GetDrivers()
        If drivers Is Nothing Then Exit Sub
        For Each d As aqtdbinterface.aqtdb_Driver In drivers
            cmbdriver.Items.Add(d.DriverName)
        Next
        ' Preselects the first driver, so a driver is chosen whenever any are installed.
        If cmbdriver.Items.Count > 0 Then cmbdriver.SelectedIndex = 0
    End Sub

    Private Sub comok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comok.Click
        If cmbdriver.Text = "" Or Trim(txtdsn.Text) = "" Then
            lblmsg.Text = "Choose a driver and give the data source a name"
            Exit Sub
        End If
        ' Builds the NUL-separated attribute list, with a second NUL at the end. For example, name
        ' "Sales" and the line "Database=x" give "DSN=Sales" NUL "Database=x" NUL NUL.
        Dim attrs As String = "DSN=" & Trim(txtdsn.Text) & Chr(0)
        ' Removing CR first lets both CRLF and LF line endings split into lines. Blank or
        ' space-only lines are skipped.
        For Each l As String In Split(Replace(txtattr.Text, vbCr, ""), vbLf)
            If Trim(l) <> "" Then attrs &= Trim(l) & Chr(0)
        Next
        attrs &= Chr(0)
        Dim ret As Integer = 0
        Try
            ' Request 1 is the add request. With no parent window handle, the driver shows no
            ' setup dialog of its own.
            ret = ODBC.SQLConfigDataSource(IntPtr.Zero, 1, cmbdriver.Text, attrs)
        Catch ex As Exception
            lblmsg.Text = "Unable to add the data source: " & ex.Message
            Exit Sub
        End Try
        ' SQLConfigDataSource returns zero when it fails, and the dialog stays open so the input
        ' can be corrected.
        If ret = 0 Then
            lblmsg.Text = "The driver did not add the data source"
            Exit Sub
        End If
        ' Closing with OK happens only after the driver reports success. A caller can rely on this
        ' to refresh its data source list.
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
