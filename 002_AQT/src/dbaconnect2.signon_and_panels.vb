' Runs a database sign-on dialog. Each source panel (ODBC data sources, recent saved entries, file
' DSNs, direct driver strings and the per-database panels) sets the shared selectiontype code and
' fills the text boxes. btnsignon_Click reads selectiontype, builds either a list of entries for a
' multi-selection or a single connection string, and passes each one to signon. signon calls
' do_connect and sets the shared signedonok flag only on success. The 1-based arrays datasources
' and drivernames, with num_datasources, are filled by save_datasources and read by do_filter and
' get_driver_for_db.
Partial Class dbaconnect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the connection details from the current selection, signs on once or once per selected
    ''' item, and on success saves sign-on settings and closes the form. It is also called directly
    ''' from lvrecent_DoubleClick with Nothing arguments.
    ''' </summary>
    Private Sub btnsignon_Click(sender As Object, e As EventArgs) Handles btnsignon.Click
        Dim myprompt_type As Int16
        Dim j As Int16
        Dim use_pooling As Int16
        Dim dbname, connection_string, st As String
        Dim dblist As Collection
        Dim entrytype As String
        Dim usenew_connection_string, connected, closing As Boolean
        Try
            ' A click while a sign-on is still running returns at once. Setting closing keeps the
            ' Finally block from clearing signing_on, which still belongs to the call in progress.
            If signing_on Then
                closing = True
                Exit Sub
            End If
            signing_on = True

            signon_dbs = txtdbs.Text
            signon_uid = txtuser.Text
            signon_pwd = txtpwd.Text
            dbname = txtdbname.Text
            connection_string = ""
            st = selectiontype
            dblist = Nothing
            entrytype = selectiontype
            ' chkprompt takes precedence over chkprompt2 when both are checked. The value 2, 1 or
            ' 0 is later passed to signon as its prompt_type.
            If chkprompt.Checked Then
                use_pooling = 2
            ElseIf chkprompt2.Checked Then
                use_pooling = 1
            Else
                use_pooling = 0

            End If
            st = lbltype.Text
            Select Case selectiontype
                Case "d"
                    ' Only a multi-selection builds dblist. A single data source leaves dblist
                    ' Nothing and signs on with the text box values further down.
                    If lvwall.SelectedItems.Count > 1 Then
                        dblist = New Microsoft.VisualBasic.Collection
                        Dim entry As DB_list_type
                        For j = 1 To lvwall.SelectedItems.Count
                            entry = New DB_list_type
                            entry.dbs = lvwall.SelectedItems.Item(j - 1).Text
                            ' Every selected source copies its uid, pwd, database and oracle_priv
                            ' from the recent entry matching txtdbs.Text, so all selected sources
                            ' share one set of credentials. If several recent entries match, the
                            ' last one wins.
                            If SetPwd = True Then
                                Dim dbs = txtdbs.Text
                                For Each zentry As DB_list_type In recentdbs
                                    If zentry.dbs = dbs Then
                                        entry.uid = zentry.uid
                                        entry.pwd = zentry.pwd
                                        entry.database = zentry.database
                                        entry.oracle_priv = zentry.oracle_priv
                                    End If
                                Next
                            End If

                            dblist.Add(entry)
                        Next
                    End If

                Case "r" ' recent saved
                    ' Each selected recent item's Tag holds a complete DB_list_type, which is
                    ' added as stored.
                    If lvrecent.SelectedItems.Count > 1 Then
                        dblist = New Microsoft.VisualBasic.Collection
                        Dim entry As DB_list_type
                        For j = 1 To lvrecent.SelectedItems.Count
                            entry = New DB_list_type
                            entry = lvrecent.SelectedItems.Item(j - 1).Tag
                            dblist.Add(entry)
                        Next
                    Else
                        st = lbltype.Text
                        ' For one recent entry, its saved connection string is used. For db2 and
                        ' "o" entries, the user id is also added to that string.
                        If st <> "d" And lvrecent.SelectedItems.Count = 1 Then
                            Dim entry As DB_list_type
                            entry = lvrecent.SelectedItems.Item(0).Tag
                            connection_string = entry.connect_string
                            usenew_connection_string = ((entry.entrytype = "db2") Or (entry.entrytype = "o"))
                            entrytype = entry.entrytype
                        End If
                    End If
                ' The remaining panel types build a fresh connection string from their own fields,
                ' using the pooling choice made above.
                Case "f", "c", "a", "db2", "o", "sql", "mysql"
                    connection_string = GenConnectionString(use_pooling, usenew_connection_string)
            End Select

            ' With chkpass checked, the password is cleared. Otherwise an empty password also
            ' clears the user id, so neither is sent alone.
            If selectiontype = "r" Or selectiontype = "d" Then
                If chkpass.Checked Then
                    signon_pwd = ""
                Else
                    If signon_pwd = "" Then signon_uid = ""
                End If
                ' When the box still shows DISPLAY_PWD and its Tag holds a value, the password
                ' used is do_dec of the Tag rather than the box text.
                If signon_pwd = DISPLAY_PWD And txtpwd.Tag <> "" Then
                    signon_pwd = do_dec(txtpwd.Tag)
                End If
            End If
            Dim newcount As Int32 = 0
            If dblist IsNot Nothing Then
                Dim mymsg As String = ""
                Dim mylabel As ToolStripStatusLabel = Nothing
                ' signedonok is reset before each entry because signon only ever sets it to True.
                ' Stored passwords are decoded before the call.
                For Each entry As DB_list_type In dblist
                    signedonok = False
                    usenew_connection_string = ((entry.entrytype = "db2") Or (entry.entrytype = "o"))
                    signon(entry.dbs, entry.uid, do_dec(entry.pwd), entry.database, entry.prompt_type, entry.connect_string, entry.oracle_priv, entry.entrytype, mylabel, usenew_connection_string)
                    ' After the first success, mylabel is the newest explorer form's status label,
                    ' and its earlier text is put back after each later sign-on.
                    If mylabel IsNot Nothing Then mylabel.Text = mymsg
                    If signedonok Then
                        newcount = newcount + 1
                        connected = True
                        Dim frm As dbatab

                        frm = dbamdi.GetLastDBExplorerForm
                        If frm IsNot Nothing Then
                            mylabel = frm.ToolStripStatusLabel1
                            mymsg = mylabel.Text
                        End If
                    Else
                        If newcount > 0 Then
                            Me.Close()
                        End If
                        Exit Sub
                    End If
                Next
            End If
            ' For a recent entry, the entry's own type is passed rather than "r", so signon and
            ' do_connect see the real database type.
            If dblist Is Nothing Then
                signedonok = False
                If selectiontype = "r" Then st = entrytype
                signon(signon_dbs, signon_uid, signon_pwd, dbname, use_pooling, connection_string, cmboracleuser.Text, st, ToolStripStatusLabel1, usenew_connection_string)
            End If
            If signedonok Then
                connected = True
                dbamdi.logoncount = dbamdi.logoncount + 1
                ' The counter is kept on dbamdi, so it spans every use of this form.
                If Not IsLicensed() And dbamdi.logoncount > 1 And Not version_trial_expired Then
                End If
                Save_Setting("Signon", "Uid", signon_uid, False, False, False)
                Save_Setting("Signon", "Dbs", txtdbs.Text, False, False, False)

                ' After an expired-password sign-on, prompted mode is not saved as the default.
                If have_had_pwd_locked Then chkprompt.CheckState = CheckState.Unchecked
                ' Concatenates each check state (0, 1 or 2), myprompt_type, the advanced-panel
                ' flag and chksetpwd. Only the digit's position tells which box it belongs to. For
                ' example, chkpass checked with everything else off and the panel hidden gives
                ' "1000000".
                sflags = CStr(chkpass.CheckState) & CStr(chkprompt.CheckState) & CStr(chkprompt2.CheckState) & CStr(myprompt_type) & CStr(chkrpass.CheckState) & IIf(pnladv.Visible, 1, 0) & chksetpwd.CheckState
                Save_Setting("Signon", "Flags", sflags, False, False, False)

                If txtdbname.Text <> "" Then
                    Save_Setting("Signon", "sqldbs", Trim(txtdbname.Text), False, False, False)
                Else
                    Save_Setting("Signon", "sqldbs", "", False, False, False)
                End If
                If selectiontype = "a" Then
                    SaveRecentAccessDB(txtacc.Text)
                End If

                dbamdi.Focus()
                Me.Close()
            End If

        Catch ex As Exception
        Finally
            ' signing_on stays True after a successful connect because the form is closing. It is
            ' cleared only for a failed attempt that was not itself a re-entrant click.
            If Not connected And Not closing Then
                signing_on = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Connects one source through do_connect and reports any failure to the user. It sets
    ''' signedonok only when do_connect returns an empty message, so callers must clear that flag
    ''' first.
    ''' </summary>
    Private Sub signon(ByVal dbs As String, ByVal userid As String, ByVal pwd As String, ByVal database As String, ByVal prompt_type As Int32, ByVal conn As String, ByVal oraclepriv As String,
                       ByVal entrytype As String,
                       Optional tsl As ToolStripStatusLabel = Nothing, Optional add_userid_to_connection_string As Boolean = False)

        Dim returnmsg, witherror, myconnect As String
        Dim errpart, error1, error2, myname, dbtype As String
        Dim prompt_if_pwd_locked As Boolean

        On Error GoTo vberror
        myname = dbs
        errpart = userid
        error1 = pwd
        error2 = ""
        dbtype = lbldbtype.Text
        ' Checks the displayed database type case-insensitively. Informix sign-ons without a
        ' password are refused before any connection attempt.
        If InStr(1, dbtype, "informix", CompareMethod.Text) > 0 And pwd = "" Then
            MsgBox("For Informix you must specify a userid and password")
            Exit Sub
        End If
        ' An explicit connection string raises prompt_type 0 to 1 for every type except mysql.
        If conn <> "" Then
            If selectiontype <> "mysql" Then
                If prompt_type = 0 Then prompt_type = 1
            End If

            myname = dbs
            ' With no DSN name, a display name is taken from the braced part of conn with
            ' text_between and text_before. The fallback is "Connection" when nothing remains.
            If myname = "" Then
                myname = text_between(conn, "{", "}")
                myname = text_before(myname, "(")
                If myname = "" Then myname = "Connection"
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        ' do_connect returns an empty string on success and a message otherwise. The user id and
        ' password travel in errpart and error1.
        myconnect = do_connect(conn, myname, errpart, error1, database, prompt_type, Me, ToolStripStatusLabel1, True, chkrpass.CheckState = CheckState.Checked, oraclepriv, have_had_pwd_locked, error2, "", dbtype, Me, entrytype, tsl, add_userid_to_connection_string, Nothing)
        returnmsg = myconnect

        Cursor.Current = Cursors.Default
        If Len(returnmsg) > 0 Then

            ' A "100" result ends quietly, with no error dialog and with signedonok left False.
            If returnmsg = "100" Then
                Exit Sub
            End If


            ' For an Oracle expired password, this opens the advanced panel and turns on prompted
            ' sign-on. It also sets have_had_pwd_locked, which btnsignon_Click later uses to
            ' uncheck chkprompt before saving flags.
            If InStr(returnmsg, "ORA-28001") > 0 Then
                prompt_if_pwd_locked = True
                showform(prompt_if_pwd_locked)
                chkprompt.Checked = True
                witherror = "Signon to " & dbs & " failed as your password has expired" & vbNewLine & vbNewLine
                witherror = witherror & "Please signon again using a Prompted Signon (click on Advanced to see this option). "
                witherror = witherror & "The Oracle ODBC Driver should then show you a dialog in which you can change the password"
                MsgBox(witherror, MsgBoxStyle.Information)
                have_had_pwd_locked = True

                Exit Sub
            End If
        End If


        ' Any other message is shown with help topic 90 from helpfile, and the failure is copied
        ' to the caller's status label.
        If Len(returnmsg) > 0 Then
            witherror = "Signon to " & dbs & " failed"
            MessageBox.Show(witherror & vbNewLine & returnmsg, "Signon Error", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, helpfile, HelpNavigator.TopicId, "90")
            If tsl IsNot Nothing Then tsl.Text = witherror
            Exit Sub
        End If

        signedonok = True

        Exit Sub
' Runtime errors land here. The cursor is reset because the error may occur after the wait cursor
' was set.
vberror:
        err_msg_simple("signon", Err.Description, "")
        If tsl IsNot Nothing Then
            tsl.Text = errmsg
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The argument is only read, so callers' variables are unchanged.
    ''' </summary>
    Private Sub showform(ByRef bigmode As Boolean)
        pnladv.Visible = bigmode
        lbladv.Checked = bigmode
    End Sub

    Private Sub HoverStart(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbl = DirectCast(sender, Label)
        ' Only White and LightBlue are swapped, so labels already given another colour keep it
        ' while hovered.
        If lbl.BackColor = Color.White Then
            lbl.BackColor = Color.LightBlue
        End If
    End Sub

    Private Sub HoverEnd(ByVal sender As Object, ByVal e As EventArgs)
        Dim lbl = DirectCast(sender, Label)
        If lbl.BackColor = Color.LightBlue Then
            lbl.BackColor = Color.White
        End If
    End Sub

    Private Sub lbladv_Click(sender As Object, e As EventArgs) Handles lbladv.Click
        pnladv.Visible = Not pnladv.Visible
    End Sub

    ''' <summary>
    ''' Rebuilds lvwall from the saved datasources arrays. A leading "-" inverts the match, and then
    ''' a leading "." means "starts with". For example, "-.prod" hides names beginning with "prod"
    ''' in any case. The "-" must come first: ".-x" looks for the prefix "-x".
    ''' </summary>
    Public Sub do_filter(ByRef filtername As String, ByRef filterdriver As String)
        On Error GoTo vberror

        filtername = filtername.Trim
        lvwall.Items.Clear()
        Dim j, k As Int16
        Dim show_item, prefix_only, not_contains As Boolean
        If filtername.StartsWith("-") Then
            not_contains = True
            filtername = Mid(filtername, 2)
        Else
            not_contains = False
        End If
        If filtername.StartsWith(".") Then
            prefix_only = True
            filtername = Mid(filtername, 2)
        Else
            prefix_only = False
        End If
        For j = 1 To num_datasources
            show_item = True
            If Len(filtername) > 0 Then
                ' InStr with CompareMethod.Text matches case-insensitively. A result of 1 means
                ' the filter sits at the very start of the name.
                k = InStr(1, datasources(j), filtername, CompareMethod.Text)
                show_item = ((k = 1 And prefix_only) Or (Not prefix_only And k > 0))
                If not_contains Then show_item = Not show_item
            End If
            If show_item Then
                ' The driver filter is a case-insensitive substring test and applies only to items
                ' that passed the name filter.
                If filterdriver <> "" Then
                    show_item = drivernames(j).ToLower.Contains(filterdriver.ToLower)
                End If
            End If
            If show_item Then
                With lvwall.Items.Add(datasources(j))
                    .Tag = drivernames(j)
                    .ImageKey = get_image_for_driver((drivernames(j)))
                    .ToolTipText = drivernames(j)
                End With
            End If
        Next

        Exit Sub

vberror:
        err_msg_simple("do_filter", Err.Description, "")

    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged, txtfilterD.TextChanged
        SetFilterColour(txtfilter, "Filter")
        SetFilterColour(txtfilterD, "Filter")
        ' The parentheses pass copies, so trimming and stripping prefixes inside do_filter never
        ' rewrites the text boxes.
        do_filter((txtfilter.Text), (txtfilterD.Text))
    End Sub

    ''' <summary>
    ''' Snapshots lvwall into 1-based arrays, with element 0 unused, so do_filter can rebuild the
    ''' list later. An empty list returns early, setting the count to 0 but keeping the old arrays.
    ''' </summary>
    Public Sub save_datasources()
        num_datasources = lvwall.Items.Count
        If num_datasources = 0 Then Exit Sub
        ReDim datasources(num_datasources)
        ReDim drivernames(num_datasources)
        For j As Int16 = 1 To num_datasources
            datasources(j) = lvwall.Items(j - 1).Text
            drivernames(j) = lvwall.Items(j - 1).Tag
        Next
    End Sub

    ''' <summary>
    ''' Uses an exact, case-sensitive name match against the saved arrays and returns "" when
    ''' nothing matches.
    ''' </summary>
    Public Function get_driver_for_db(ByVal dbname As String) As String
        Dim j As Integer
        For j = 1 To num_datasources
            If dbname = datasources(j) Then Return drivernames(j)
        Next
        Return ""
    End Function

    Private Sub lvrecent_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvrecent.ColumnClick
        ' lvrecent_so holds the sort state that lv_sort uses between clicks.
        lv_sort(lvrecent, e.Column, lvrecent_so)
    End Sub

    Private Sub lvrecent_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvrecent.DoubleClick
        Try
            btnsignon_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen recent entry into the fields. lbltype mirrors selectiontype because
    ''' btnsignon_Click reads lbltype to tell the recent and data-source paths apart.
    ''' </summary>
    Private Sub lvrecent_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvrecent.ItemSelectionChanged
        If lvrecent.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim entry As DB_list_type = lvrecent.SelectedItems(0).Tag
        set_recent(entry)
        If Not pnlother_visible Then selectiontype = "r"
        lbltype.Text = selectiontype
        set_items_enabled(selectiontype, entry)

    End Sub

    Private Sub Label14_Click(sender As Object, e As EventArgs)
        MovePanel(pnldirect, True)
    End Sub


    ''' <summary>
    ''' Shows one source panel and hides the others. The shown panel's Tag becomes selectiontype,
    ''' and the panel moves into pnlother just right of pnlotherdb. Child panels line up with
    ''' pnlotherdb, and labels line up with Label47 at left 7.
    ''' </summary>
    Private Sub MovePanel(pnl As Panel, bigmove As Boolean)
        If pnl IsNot pnldsn Then pnldsn.Visible = False
        If pnl IsNot pnldirect Then pnldirect.Visible = False
        If pnl IsNot pnlacc Then pnlacc.Visible = False
        If pnl IsNot pnldb2 Then pnldb2.Visible = False
        If pnl IsNot pnloracle Then pnloracle.Visible = False
        If pnl IsNot pnlsqlserver Then pnlsqlserver.Visible = False
        If pnl IsNot pnlmysql Then pnlmysql.Visible = False
        pnl.Visible = True
        selectiontype = pnl.Tag
        pnlother.Tag = pnl.Tag
        pnl.Parent = pnlother
        pnl.Top = 0
        pnl.Left = pnlotherdb.Left + pnlotherdb.Width
        For Each ctrl As Control In pnl.Controls
            If TypeOf ctrl Is Panel Then ctrl.Top = pnlotherdb.Top
            If TypeOf ctrl Is Label Then ctrl.Top = Label47.Top : ctrl.Left = 7
        Next
    End Sub

    ''' <summary>
    ''' Acts only while pnldbs is at or left of 0. Among pnlacc, pnldirect and pnldsn with Left
    ''' below 20, the last one checked (pnldsn) wins.
    ''' </summary>
    Private Sub ResetPanels()
        Dim mypanel As Panel = Nothing
        Try
            If pnldbs.Left > 0 Then Exit Sub
            If pnlacc.Left < 20 Then mypanel = pnlacc
            If pnldirect.Left < 20 Then mypanel = pnldirect
            If pnldsn.Left < 20 Then mypanel = pnldsn
            If mypanel IsNot Nothing Then
                reset_checked(Nothing)
                MovePanel(mypanel, True)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Slides a panel together with pnldbs and pnlrec, one step every 5 ms. Moving left stops once
    ''' the panel reaches the limit (10 or 280) and shows it once its Left drops below 200. Moving
    ''' right stops when pnldbs reaches 10 and hides the panel once it passes 200.
    ''' </summary>
    Private Sub MoveOne(panel_moving As Panel, increment As Int32, bigmove As Boolean)
        Dim limit As Int32
        If bigmove Then limit = 10 Else limit = 280

        Do While True
            If increment < 0 Then
                If panel_moving.Left <= limit Then
                    Exit Do
                End If
                If panel_moving.Left < 10 * 10 * 2 Then
                    panel_moving.Visible = True
                End If
            Else
                If pnldbs.Left >= 10 Then Exit Do
                If panel_moving.Left > 10 * 10 * 2 Then panel_moving.Visible = False
            End If
            panel_moving.Left += increment
            pnldbs.Left += increment
            pnlrec.Left += increment
            Sleep(5)
        Loop
        ' pnl_moving remembers the panel slid in and is cleared when sliding back out.
        If increment < 0 Then pnl_moving = panel_moving Else pnl_moving = Nothing
    End Sub

    Private Sub lstdrivers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstdrivers.SelectedIndexChanged
        Dim drivername As String = lstdrivers.Text
        ' Setting txtconn fires txtconn_TextChanged, which switches selectiontype to "c" and
        ' clears the credentials.
        txtconn.Text = set_connection_string(drivername, "", "")
        filetype = ""
        ' Later matches override earlier ones, so a driver listing both *.mdb and *.accdb gets
        ' "A7". "T" (csv) expects a directory rather than a file.
        If InStr(drivername, "*.mdb") > 0 Then filetype = "A"
        If InStr(drivername, "*.accdb") > 0 Then filetype = "A7"
        If InStr(drivername, "*.xls") > 0 Then filetype = "X"
        If InStr(drivername, "*.dbf") > 0 Then filetype = "D"
        If InStr(drivername, "*.csv") > 0 Then filetype = "T"
        If InStr(drivername, "sqlite", CompareMethod.Text) > 0 Then filetype = "L"
        If filetype = "T" Then Label24.Text = "Directory Name" Else Label24.Text = "File Name"
        txtfname.Enabled = filetype <> ""
        comsel.Enabled = filetype <> ""
        Label24.Enabled = filetype <> ""
        txtfname.Text = ""
        txtdbs.Text = "DirectConnect"

    End Sub

    ''' <summary>
    ''' For example, driver X, fname "data.mdb" and type "A" give "Driver={X};DBQ=data.mdb;". An
    ''' empty fname or an unknown type gives only the driver part.
    ''' </summary>
    Public Function set_connection_string(ByRef driver As String, ByRef fname As String, ByRef filetype As String) As String
        Dim extra_param As String = ""
        If fname <> "" Then
            Select Case filetype
                Case "A", "X", "A7", "D", "T"
                    extra_param = "DBQ=" & fname & ";"
                Case "L"
                    extra_param = "Database=" & fname & ";"
            End Select
        End If
        Return "Driver={" & driver & "};" & extra_param

    End Function

    Private Sub comdsnsel_Click(sender As Object, e As EventArgs) Handles comdsnsel.Click
        Try
            Dim mydir As String = get_directory("Select File DSN directory", txtdsndir.Text, True)
            If mydir = "" Then Exit Sub
            txtdsndir.Text = mydir
            ' Setting txtdsndir fires load_filedsn, and the folder is remembered under
            ' Settings/FileDSNDir.
            Save_Setting("Settings", "FileDSNDir", mydir, False, False, False)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtdsndir_TextChanged(sender As Object, e As EventArgs) Handles txtdsndir.TextChanged
        load_filedsn()

    End Sub

    ''' <summary>
    ''' Lists the .dsn files in the chosen folder after passing each through file_fname and
    ''' file_name. lstdsn_SelectedIndexChanged adds ".dsn" back to the chosen name. Errors are
    ''' swallowed, so the list may stay cleared.
    ''' </summary>
    Private Sub load_filedsn()
        If txtdsndir.Text = "" Then Exit Sub
        Dim mylist As Microsoft.VisualBasic.Collection
        Dim fname, lname As String
        Try
            mylist = GetFilesInDir(txtdsndir.Text, "*.dsn")
            lstdsn.Items.Clear()
            For Each fname In mylist
                lname = file_fname(fname)
                lname = file_name(lname)
                lstdsn.Items.Add(lname)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Choosing a file DSN makes the selection type "f" and clears the credentials. The status bar
    ''' shows the full file path.
    ''' </summary>
    Private Sub lstdsn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstdsn.SelectedIndexChanged
        If lstdsn.SelectedIndex < 0 Then Exit Sub
        txtdbs.Text = lstdsn.SelectedItem & ".dsn"
        txtuser.Text = ""
        txtpwd.Text = ""
        lbldbtype.Text = "File DSN"
        ToolStripStatusLabel1.Text = txtdsndir.Text & "\" & lstdsn.SelectedItem & ".dsn"
        selectiontype = "f"
        lbltype.Text = selectiontype
        set_items_enabled(selectiontype, Nothing)
        txtdbname.Text = lstdsn.SelectedItem
    End Sub

    ''' <summary>
    ''' Any edit to the connection string switches to direct connect ("c") and clears the DSN name
    ''' and credentials.
    ''' </summary>
    Private Sub txtconn_TextChanged(sender As Object, e As EventArgs) Handles txtconn.TextChanged
        selectiontype = "c"
        lbltype.Text = selectiontype
        txtdbs.Text = ""
        txtuser.Text = ""
        txtpwd.Text = ""
        lbldbtype.Text = "Direct Connect"
        set_items_enabled(selectiontype, Nothing)
    End Sub

End Class
