' Runs the connection dialog's menu commands, its recent-connections list and the per-database
' panels for DB2, Oracle, SQL Server, MySQL and the other connection kinds. Clicking a database
' label sets the shared selectiontype code, fills a default port where one is blank, builds the
' display name in txtdbs and shows that type's panel. TextChanged handlers on the host, database
' and alias boxes rerun the same Set*Name routine, so txtdbs follows every edit. The
' Set*Connection routines work the other way: they blank a panel, then fill it from a saved
' connect string split into key=value pairs on ";". selectiontype is also read by showhelp and by
' dbotheritem_click.
Imports aqtdbinterface

Partial Friend Class dbaconnect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The forum and email menu items both go through go_home and differ only in the letter code
    ''' they pass.
    ''' </summary>
    Private Sub menforum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menforum.Click
        Call go_home("F")
    End Sub
    Private Sub menemail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menemail.Click
        Call go_home("E")
    End Sub

    Private Sub menupd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menupd.Click
        dbaver.Show(Me)
    End Sub
    Private Sub menabout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menabout.Click
        ShowAbout()
    End Sub

    ''' <summary>
    ''' The flag is set and the options dialog is told to open on its "gen" tab with no database
    ''' attached before it is shown modally.
    ''' </summary>
    Private Sub tsoptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsoptions.Click
        opt_flag = "Y"
        dbaoptions.start_tab = "gen"
        dbaoptions.db = Nothing
        dbaoptions.ShowDialog()
    End Sub
    Private Sub mendemo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mendemo.Click
        ' The data sources are reloaded after the sample is created so the new database shows up
        ' in the list.
        Call create_sample_database(True)
        load_datasources()
    End Sub

    Private Sub do_caption()
        Dim edition As String
        edition = aqt_edition(True)
        lblver.Text = AQT_Version(False) & get_architecture(True) & " " & edition
    End Sub
    ''' <summary>
    ''' Removes the selected entry from the list, then checks saved slots Access1 through Access20
    ''' for a stored value equal to the removed text. Only the first matching slot is deleted. Any
    ''' error is swallowed, so the list item stays removed even if the setting does not.
    ''' </summary>
    Private Sub lbldelacc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbldelacc.Click

        Dim i As Short
        Dim s As String
        Try
            If lstacc.SelectedIndex < 0 Then Exit Sub
            s = lstacc.SelectedItem
            lstacc.Items.RemoveAt(lstacc.SelectedIndex)
            For i = 1 To 20
                If Get_Setting("Save", "Access" & i, "", False, False) = s Then
                    Delete_Setting("Zalvitra", "Save", "Access" & i, False)
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtpwd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtpwd.GotFocus
        ' While the password box is empty, the show-password picture is enabled only when the
        ' HideShowPassword option is off. Once text is present, its state is left as it was.
        If txtpwd.Text = "" Then pb2.Enabled = (opt.HideShowPassword.value = False)
    End Sub
    Private Sub txtpwd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtpwd.TextChanged
        If txtpwd.Text = "" Then pb2.Enabled = (opt.HideShowPassword.value = False)
    End Sub

    ''' <summary>
    ''' Maps the current selectiontype code to a numeric help id. Codes with no case, "d" among
    ''' them, fall through to 4.
    ''' </summary>
    Public Function showhelp() As Short
        Select Case selectiontype
            Case "f" : Return 1575
            Case "c" : Return 1147
            Case "a" : Return 1577
            Case "db2" : Return 401
            Case "o" : Return 402
            Case "sql" : Return 403
            Case "mysql" : Return 404
        End Select
        Return 4
    End Function

    Private Sub mensortrec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensortrec.Click
        ' The sorter's column and order must be set before Sort runs, because Sort compares items
        ' through that sorter.
        lvrecent_so.SortColumn = 0
        lvrecent_so.Order = SortOrder.Ascending
        lvrecent.Sort()
    End Sub

    Private Sub pbrec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbrec.Click
        ' A panel narrower than 400 is in the collapsed 243 width, so the click expands it. The
        ' 523 width fails the test, so the click collapses it.
        Call setup_recent_display(pnlrec.Width < 400)
    End Sub
    ''' <summary>
    ''' Expanded mode widens the panel to 523 and shows the description column at 250 with clickable
    ''' headers. Collapsed mode hides that column by giving it zero width.
    ''' </summary>
    Private Sub setup_recent_display(ByVal showdesc As Boolean)
        If showdesc Then
            pnlrec.Width = 523
            pbrec.Image = dbamdi.imglAQT.Images("left")
            ToolStripStatusLabel1.Text = "Note: right-click an entry to add a description"
            lvrecent.Columns(1).Width = 250
            lvrecent.HeaderStyle = ColumnHeaderStyle.Clickable
        Else
            pnlrec.Width = 243
            pbrec.Image = dbamdi.imglAQT.Images("right")
            ToolStripStatusLabel1.Text = default_msg
            lvrecent.Columns(1).Width = 0
            lvrecent.HeaderStyle = ColumnHeaderStyle.None
        End If

        ' The sort menu and Panel3 show only in collapsed mode, and the description menus and
        ' filter picture show only in expanded mode.
        Panel3.Visible = Not showdesc
        Label8.Visible = Not showdesc
        mensortrec.Visible = Not showdesc
        mendesc.Visible = showdesc
        mendescr.Visible = showdesc
        pbfiltR.Visible = showdesc
        ' The list is kept 13 narrower than the panel (510 or 230), and the toggle picture sits 10
        ' in from the list's right edge (500 or 220).
        lvrecent.Width = pnlrec.Width - 13
        pbrec.Left = lvrecent.Width - 10
    End Sub
    ''' <summary>
    ''' Serves two menu items told apart by their Tag. Tag "a" opens the rename dialog prefilled
    ''' with the current description and reads the result back from dbarename_file. Any other tag
    ''' clears the description. Either way, the list cell and the entry's Desc are updated and the
    ''' recent list is saved.
    ''' </summary>
    Private Sub mendesc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mendesc.Click, mendescr.Click
        Try
            If lvrecent.IsDisposed Then Exit Sub
            If lvrecent.SelectedItems.Count = 0 Then Exit Sub
            Dim li As ListViewItem
            li = lvrecent.SelectedItems.Item(0)
            Dim dbs As DB_list_type
            dbs = li.Tag
            If (sender.Tag = "a") Then
                dbarename_file = dbs.Desc
                dbarename.Text = "Enter Database description"
                dbarename.ShowDialog()
            Else
                dbarename_file = ""
            End If
            li.SubItems(1).Text = dbarename_file
            dbs.Desc = dbarename_file
            save_recent(False)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtfilterR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilterR.TextChanged, txtfilterRD.TextChanged
        ' Both filter boxes reload the recent list on every keystroke.
        Call load_recent(True)
    End Sub
    ''' <summary>
    ''' Decides whether one string passes one filter term, matched without regard to case. An empty
    ''' filter passes everything. A leading "-" inverts the result, and a following "." requires the
    ''' match at position 1. For example, ".sal" passes "Sales DB" (index 1), while "-test" rejects
    ''' "TestDB". The "-" must come before the "." to be read this way. A term that is only "-" or
    ''' "." passes everything, and any exception also passes.
    ''' </summary>
    Private Function do_filter_one(ByVal instring As String, ByVal filter As String) As Boolean
        Dim retval As Boolean
        Try
            If filter = "" Then Return True
            filter = filter.Trim
            Dim index As Short
            Dim start, incl As Boolean
            If filter.StartsWith("-") Then
                incl = True
                filter = Mid(filter, 2)
            Else
                incl = False
            End If
            If filter.StartsWith(".") Then
                start = True
                filter = Mid(filter, 2)
            Else
                start = False
            End If
            retval = True
            If Len(filter) > 0 Then
                index = InStr(1, instring, filter, CompareMethod.Text)
                retval = ((index = 1 And start) Or (Not start And index > 0))
                If incl Then retval = Not retval
            End If
            Return retval
        Catch ex As Exception
            Return True
        End Try
    End Function
    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        ' Recolors the status label whenever its text changes, including the changes made by
        ' setup_recent_display.
        set_toolstrip_color(ToolStripStatusLabel1)
    End Sub

    Private Sub lbldb2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbldb2.Click
        ' An empty DB2 port is filled with 50000 before the panel is shown.
        If txtdb2port.Text = "" Then txtdb2port.Text = 50000
        selectiontype = "db2"
        lbltype.Text = selectiontype
        SetDb2Name()
        lbldbtype.Text = cmbdb2.Text
        reset_checked(lbldb2)
        MovePanel(pnldb2, True)
    End Sub
    Private Sub txtdb2host_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdb2host.TextChanged
        SetDb2Name()
    End Sub
    ''' <summary>
    ''' A non-empty alias is used as the name. Otherwise the name is host-database: host "srv1" with
    ''' database "SAMPLE" gives "srv1-SAMPLE". A blank host gives an empty name even if a database
    ''' is set.
    ''' </summary>
    Public Sub SetDb2Name()
        If txtdb2alias.Text <> "" Then
            txtdbs.Text = txtdb2alias.Text
        Else
            txtdbs.Text = txtdb2host.Text
            If txtdbs.Text <> "" Then txtdbs.Text = txtdbs.Text & "-" & txtdb2db.Text
        End If
    End Sub
    ''' <summary>
    ''' A TNS name wins when present. Otherwise the host is used, with "-service" added only when
    ''' the service box is not empty.
    ''' </summary>
    Public Sub SetOracleName()
        If txtoratns.Text <> "" Then
            txtdbs.Text = txtoratns.Text
        Else
            txtdbs.Text = txtorahost.Text
            If txtoraserv.Text <> "" Then txtdbs.Text = txtdbs.Text & "-" & txtoraserv.Text
        End If
    End Sub
    ''' <summary>
    ''' The machine name is used, with "-database" added when one is given. A blank machine with
    ''' database "x" gives "-x".
    ''' </summary>
    Public Sub SetSQLName()
        txtdbs.Text = txtsqlmach.Text
        If txtsqldbs.Text <> "" Then txtdbs.Text = txtdbs.Text & "-" & txtsqldbs.Text
    End Sub
    Public Sub SetMySQLName()
        txtdbs.Text = txtmysqlhost.Text
        If txtmysqldbs.Text <> "" Then txtdbs.Text = txtdbs.Text & "-" & txtmysqldbs.Text
    End Sub
    Private Sub txtdb2db_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdb2db.TextChanged
        SetDb2Name()
    End Sub
    ''' <summary>
    ''' When the box is empty, it gets focus and a "Specify &lt;desc&gt;" message is shown. The
    ''' False result lets the caller stop.
    ''' </summary>
    Public Function checkfield(ByVal t As System.Windows.Forms.TextBox, ByVal desc As String) As Boolean

        If t.Text = "" Then
            t.Focus()
            MsgBox("Specify " & desc)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The shared driver list is fetched once and reused. The combo receives every driver whose
    ''' name contains the given text, ignoring case. The preselected entry lacks "Microsoft" in its
    ''' name when such a match exists, and is otherwise the first entry. The result is the number of
    ''' drivers added, or 0 on error.
    ''' </summary>
    Public Function loadDriversForDatabase(ByVal cmb As ComboBox, ByVal driver As String) As Short
        Dim d As aqtdb_Driver
        Dim mydriver As Short = 0
        Try
            cmb.Items.Clear()
            If drivers Is Nothing Then drivers = AQT.Database.GetDrivers
            For Each d In drivers
                If InStr(d.DriverName, driver, CompareMethod.Text) > 0 Then
                    cmb.Items.Add(d.DriverName)
                    If mydriver = 0 And Not d.DriverName.Contains("Microsoft") Then
                        mydriver = cmb.Items.Count - 1
                    End If
                End If
            Next
            If cmb.Items.Count > 0 Then cmb.SelectedIndex = mydriver
            Return cmb.Items.Count
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Sub SetDB2Connection(ByVal recdbs As DB_list_type)
        Try
            Dim vals As twovals
            ' All fields are blanked first, so keys missing from the string leave them empty
            ' rather than holding values from the last entry. Each assignment fires that box's
            ' TextChanged handler, which rebuilds the name.
            txtdb2host.Text = ""
            txtdb2port.Text = ""
            cmbdb2.Text = ""
            txtdb2db.Text = ""
            txtdb2alias.Text = ""
            ' Keys are compared in lower case and unknown keys are ignored. For the driver,
            ' surrounding braces are stripped, so "{X}" becomes "X".
            Dim ss = splitup_parm_pairs(recdbs.connect_string, ";", "=")
            For Each vals In ss
                Select Case vals.s1.ToLower
                    Case "hostname" : txtdb2host.Text = vals.s2
                    Case "port" : txtdb2port.Text = vals.s2
                    Case "driver" : cmbdb2.Text = remove_from_start_end(vals.s2, "{", "}")
                    Case "database" : txtdb2db.Text = vals.s2
                    Case "dbalias" : txtdb2alias.Text = vals.s2
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetOracleConnection(ByVal recdbs As DB_list_type)
        Try
            Dim vals As twovals
            txtoratns.Text = ""
            txtorahost.Text = ""
            cmbora.Text = ""
            txtoraport.Text = ""
            txtoraserv.Text = ""
            Dim ss = splitup_parm_pairs(recdbs.connect_string, ";", "=")
            For Each vals In ss
                Select Case vals.s1.ToLower
                    Case "driver" : cmbora.Text = remove_from_start_end(vals.s2, "{", "}")
                    ' A DBQ or ServerName value with no colon is taken as a TNS name. A value such
                    ' as "dbhost:1521/ORCL" is split at the colon into host and the rest. The port
                    ' is taken from before the slash and the service from after the last slash.
                    Case "dbq", "servername"
                        If InStr(vals.s2, ":") = 0 Then
                            txtoratns.Text = vals.s2
                        Else
                            Dim serverin As String = ""
                            Dim tnsin As String = ""
                            split_two(vals.s2, ":", serverin, tnsin, True)
                            txtorahost.Text = serverin
                            txtoraport.Text = text_before(tnsin, "/")
                            txtoraserv.Text = text_after_last(tnsin, "/")
                        End If
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetSQLServerConnection(ByVal recdbs As DB_list_type)
        Try
            Dim vals As twovals
            txtsqlmach.Text = ""
            txtsqldbs.Text = ""
            cmbsqlserver.Text = ""
            chksqltrust.Checked = False
            Dim ss = splitup_parm_pairs(recdbs.connect_string, ";", "=")
            For Each vals In ss
                Select Case vals.s1.ToLower
                    Case "server" : txtsqlmach.Text = vals.s2
                    Case "driver" : cmbsqlserver.Text = remove_from_start_end(vals.s2, "{", "}")
                    Case "database" : txtsqldbs.Text = vals.s2
                    ' The trust box is checked whenever the key is present, whatever its value, so
                    ' "Trusted_Connection=no" still checks it.
                    Case "trusted_connection" : chksqltrust.Checked = True
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Sub SetMySQLConnection(ByVal recdbs As DB_list_type)
        Try
            Dim vals As twovals
            ' Same clear-then-fill pattern as the other panels, using server, driver, database and
            ' port keys.
            txtmysqlhost.Text = ""
            txtmysqldbs.Text = ""
            cmbmysql.Text = ""
            txtmysqlport.Text = ""
            Dim ss = splitup_parm_pairs(recdbs.connect_string, ";", "=")
            For Each vals In ss
                Select Case vals.s1.ToLower
                    Case "server" : txtmysqlhost.Text = vals.s2
                    Case "driver" : cmbmysql.Text = remove_from_start_end(vals.s2, "{", "}")
                    Case "database" : txtmysqldbs.Text = vals.s2
                    Case "port" : txtmysqlport.Text = vals.s2
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lbloracle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbloracle.Click
        Try
            ' Port 1521 and service "XE" are filled in only when those boxes are empty, so values
            ' that are already present are kept.
            If txtoraport.Text = "" Then txtoraport.Text = 1521
            If txtoraserv.Text = "" Then txtoraserv.Text = "XE"
            selectiontype = "o"
            lbltype.Text = selectiontype
            SetOracleName()
            lbldbtype.Text = cmbora.Text
            reset_checked(lbloracle)
            MovePanel(pnloracle, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Hides the overlay, resets selectiontype to "d" and makes the name box read-only and blank.
    ''' </summary>
    Private Sub btncloseother_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btncloseother.Click
        Try
            pnlother.Visible = False
            pnlother_visible = False
            selectiontype = "d"
            txtdbs.ReadOnly = True
            txtdbs.Text = ""
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Lays pnlother over pnldbs and makes the name box editable. It then restores the type code
    ''' stored in pnlother.Tag and replays that type's click through dbotheritem_click.
    ''' </summary>
    Private Sub lblother_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblother.Click
        Try
            pnlother.Visible = True
            pnlother_visible = True
            pnlother.Left = pnldbs.Left
            pnlother.Top = pnldbs.Top
            txtdbs.ReadOnly = False
            txtdbs.Text = ""
            pnlotherdb.Width = 225
            selectiontype = pnlother.Tag
            dbotheritem_click(selectiontype)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Calls the matching label handler with Nothing arguments, which those handlers do not use.
    ''' Unknown codes do nothing.
    ''' </summary>
    Public Sub dbotheritem_click(ByVal itemtype As String)
        Try
            Select Case itemtype
                Case "a" : lblacc_Click(Nothing, Nothing)
                Case "f" : lbldsn_Click(Nothing, Nothing)
                Case "d" : lblconn_Click(Nothing, Nothing)
                Case "db2" : lbldb2_Click(Nothing, Nothing)
                Case "o" : lbloracle_Click(Nothing, Nothing)
                Case "sql" : lblsqlserver_Click(Nothing, Nothing)
                Case "mysql" : lblmysql_Click(Nothing, Nothing)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtoratns_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtoratns.TextChanged
        Call SetOracleName()
    End Sub
    Private Sub cmbdb2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbdb2.SelectedIndexChanged
        ' Changing the driver selection updates the type label to the driver name.
        lbldbtype.Text = cmbdb2.Text
    End Sub
    Private Sub cmbora_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbora.SelectedIndexChanged
        lbldbtype.Text = cmbora.Text
    End Sub

    Private Sub lblsqlserver_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblsqlserver.Click
        selectiontype = "sql"
        lbltype.Text = selectiontype
        SetSQLName()
        lbldbtype.Text = cmbsqlserver.Text
        reset_checked(lblsqlserver)
        MovePanel(pnlsqlserver, True)
    End Sub

    Private Sub txtsqlmach_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsqlmach.Enter
        ' The SQL Server hint is visible only while the machine box has focus.
        lblsqlhint.Visible = True
    End Sub

    Private Sub txtsqlmach_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsqlmach.Leave
        lblsqlhint.Visible = False
    End Sub

    Private Sub txtsqlmach_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsqlmach.TextChanged
        SetSQLName()
    End Sub

    Private Sub txtsqldbs_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsqldbs.TextChanged
        SetSQLName()
    End Sub


    Private Sub lblmysql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblmysql.Click
        selectiontype = "mysql"
        ' An empty MySQL port is filled with 3306. selectiontype is set first here, but nothing
        ' between those two steps reads it.
        If txtmysqlport.Text = "" Then txtmysqlport.Text = 3306
        lbltype.Text = selectiontype
        SetMySQLName()
        lbldbtype.Text = cmbmysql.Text
        reset_checked(lblmysql)
        MovePanel(pnlmysql, True)
    End Sub
    Private Sub txtmysqlhost_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtmysqlhost.TextChanged
        SetMySQLName()
    End Sub

    Private Sub txtmysqldbs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtmysqldbs.TextChanged
        SetMySQLName()
    End Sub


    Private Sub txtdb2alias_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdb2alias.TextChanged
        SetDb2Name()
    End Sub

End Class
