''' <summary>
''' Shows the details of the connection held in db, read from its dbobj properties and its own
''' fields, as labels and a text box, and closes at once if check_db_active rejects db. The caller
''' must assign db before the form loads. Load also rewrites db.dbinfo in place, so the change
''' outlives the form. The exit menu item closes it.
''' </summary>
Friend Class dbadbs
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Must be set before Load; every label is filled from it.
    ''' </summary>
    Public db As AQTDatabase

    Private Sub dbadbs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors are skipped, so a failing property read leaves that control unchanged and loading
        ' continues.
        On Error Resume Next

        Dim ufound As String
        Dim return_code As Short
        Dim buflen As Integer
        Dim col_cnt As Integer
        Dim field_type As Short
        Dim keyword As String
        Dim value As String
        Dim driver As String
        Dim sindex As Integer
        Dim buffer As String
        Dim buffer_length As Integer
        Dim search As String
        Dim cnt As Integer
        Dim pos As Integer
        Dim new_driver As String
        Dim field_length As Integer
        Dim pbDriverCompletion As Short
        Dim rest As Object
        Dim sval As String
        ufound = ""
        return_code = 0
        buflen = 0
        col_cnt = 0
        field_type = 0
        keyword = ""
        value = ""
        driver = ""
        sindex = 0
        buffer = ""
        buffer_length = 0
        search = ""
        cnt = 0
        pos = 0
        new_driver = ""
        field_length = 0
        pbDriverCompletion = 0
        rest = ""
        sval = ""

        Dim i As Integer
        Dim aqtdb As aqtdbinterface.aqtdb

        initialise_form(Me, False)

        If Not check_db_active(db, True) Then Me.Close() : Exit Sub

        aqtdb = db.dbobj

        lbltype.Text = aqtdb.Properties.Name
        set_backcolor(Me, db)

        lblaqttype.Text = db.aqt_type
        lblver.Text = aqtdb.Properties.Version
        lblinstance.Text = aqtdb.Properties.Sqlserver_dbname
        lbldbs.Text = aqtdb.Properties.Name

        init_menubar(Me.MainMenu1)

        ' For aqt_type "Y" the data source label is left blank.
        If db.aqt_type <> "Y" Then

            lbldsn.Text = aqtdb.Properties.Datasource

        Else
            lbldsn.Text = ""
        End If
        lbldriver.Text = aqtdb.Properties.Driver_name
        lbldriverver.Text = aqtdb.Properties.Driver_version
        lblodbcver.Text = aqtdb.Properties.Odbc_version
        lblasync.Text = CStr(IIf(aqtdb.Properties.Supports_async, "Y", "N"))
        lbluser.Text = aqtdb.Properties.User
        lblowner.Text = aqtdb.Properties.Owner
        lbldelim.Text = aqtdb.Properties.Char_left

        ' Keeps only the file name: for "C:\cfg\aqt.ini" InStrRev gives 7, so Mid(s, 8, 14 - 7)
        ' gives "aqt.ini"; with no backslash i is 0 and the whole string is shown.
        i = InStrRev(db.inifile, "\")
        lblconfig.Text = Mid(db.inifile, i + 1, Len(db.inifile) - i)

        i = InStrRev(db.adm_inifile, "\")
        lbladmcfg.Text = Mid(db.adm_inifile, i + 1, Len(db.adm_inifile) - i)

        ' The result is stored back into db.dbinfo, so other code sees the rewritten string, not
        ' just this text box.
        db.dbinfo = ModString.replace_pwd_string(db.dbinfo, ";")
        txtconn.Text = Replace(db.dbinfo, ";", vbCrLf)
        ' Puts the caret at the start with nothing selected.
        txtconn.Select(0, 0)

        lblprof.Text = GetProfileName(db)
        ' The Oracle panel is usable only for Oracle connections, and its checkbox is set only
        ' then.
        pnlora.Enabled = db.is_oracle
        If db.is_oracle Then chkora.Checked = db.OracleUseDBATables
        On Error Resume Next
        Exit Sub

LoadErr:
        err_msg_simple("dbadbs_load", Err.Description, "")
    End Sub
    Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()

    End Sub

End Class
