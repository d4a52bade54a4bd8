' Restores the saved sign-on settings into the connect form, fills the data-source and
' recent-connection lists, and stacks the connection-type and ODBC-admin link labels vertically,
' leaving out any that are disabled by options or have no drivers. GetDataSources fills a list
' view from the environment's data sources, and load_datasources wraps it with saving and
' filtering. load_recent rebuilds the recent list from the shared recentdbs collection, with
' optional filters. When SetPwd is on, choosing a data source looks up a matching recent entry and
' passes it to set_recent. set_recent copies the entry into the sign-on fields, sends
' connection-string entries to per-database setup methods, and uses a gonext flag to tell showform
' whether to expand. Holding the mouse down on pb2 shows the password in plain text.
Imports aqtdbinterface

Partial Friend Class dbaconnect2
    Inherits System.Windows.Forms.Form

    Private Sub dbaconnect2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error jumps to the handler, which reports n. n is a step counter raised after each
        ' stage, so its value points at the stage that failed; keep the increments when reordering
        ' steps.
        On Error GoTo err
        Dim driver, filterstring As String
        Dim n As Short
        Dim i As Integer
        Dim lastitem As userlabel
        Dim show_recent As Boolean

        initialise_form(Me, False)
        n = 0
        If dbamdi_subform = False Then
            window_setpos_simple(Me, 3, 37, "Connect", True, False, 0, 0, 0, 0, False, False)
        End If
        haveshownpanelmsg = False
        last_signon = System.DateTime.Now
        signing_on = False
        n = n + 1
        n = n + 1
        do_caption()

        lvwall.SmallImageList = dbamdi.imagedbs
        lvrecent.SmallImageList = dbamdi.imagedbs
        lvdbs_so = New ListViewColumnSorter
        lvrecent_so = New ListViewColumnSorter
        lvwall.ListViewItemSorter = lvdbs_so
        lvrecent.ListViewItemSorter = lvrecent_so
        lvrecent.Columns(1).Width = 0
        lvrecent.HeaderStyle = ColumnHeaderStyle.None
        n = n + 1
        pbrec.Image = dbamdi.imglAQT.Images("right")
        default_msg = regmsg()
        ToolStripStatusLabel1.Text = default_msg
        ts.Renderer = New toolstrip_noborder_renderer

        n = n + 1
        driver = Get_Setting("Signon", "Driver", "", False, False)
        ' sflags is read by position: characters 1, 2 and 3 become the states of chkpass,
        ' chkprompt and chkprompt2, character 5 becomes chkrpass, and character 7 equal to "1"
        ' sets SetPwd. The default "0000101" leaves the first three unchecked, checks chkrpass and
        ' turns SetPwd on. A shorter string makes Mid return "", CShort fails, and the error
        ' handler runs.
        Me.sflags = Get_Setting("Signon", "Flags", "0000101", False, False)
        Me.sqldbs = Get_Setting("Signon", "sqldbs", "", False, False)
        filterstring = Get_Setting("Signon", "Filter", "", False, False)

        n = n + 1
        ' Runs before the saved filter strings are put into txtfilter and txtfilterD, so the
        ' filtering inside load_datasources uses whatever those boxes hold at this point.
        Me.load_datasources()

        n = n + 1
        n = n + 1
        Me.txtfilter.Text = filterstring
        Me.txtfilterD.Text = driver
        n = n + 1
        ' Uses the default fullmode False, so the recent filter boxes are ignored and every entry
        ' with a database name is listed.
        load_recent()
        n = n + 1
        AQT.Database.load_drivers(Me.lstdrivers, Me.drivers)

        Me.cmboracleuser.Items.Clear()
        Me.cmboracleuser.Items.Add("")
        Me.cmboracleuser.Items.Add("sysdba")
        Me.cmboracleuser.Items.Add("sysoper")
        n = n + 1

        Me.txtdbname.Text = Me.sqldbs
        If Me.sqldbs <> "" Then
            showform(True)
        End If
        chkpass.CheckState = CShort(Mid(sflags, 1, 1))
        chkprompt.CheckState = CShort(Mid(sflags, 2, 1))
        chkprompt2.CheckState = CShort(Mid(sflags, 3, 1))
        n = n + 1
        chkrpass.CheckState = CInt(Mid(sflags, 5, 1))
        SetPwd = (Mid(sflags, 7, 1) = "1")
        chksetpwd.Checked = SetPwd
        showform(False)

        chkrpass.Visible = Not opt.disable_save_pwd.value
        txtrecent.Text = CStr(opt_num_recent_databases)
        pb2.Visible = Not opt.HideShowPassword.value
        'put the >> first item in place
        lastitem = Nothing
        ' i starts at -15 so the first visible label lands at 15; each later visible label goes 30
        ' below the one before, and hidden labels take no space. lastitem keeps the first visible
        ' label. Example: with no DB2 drivers but Oracle and SQL Server drivers present, lbloracle
        ' sits at 15, lblsqlserver at 45, and lastitem is lbloracle.
        i = -15
        ' A zero result from loadDriversForDatabase hides the label, and the label gets no
        ' position.
        If loadDriversForDatabase(Me.cmbdb2, "db2") = 0 Then
            lbldb2.Visible = False
        Else
            i = i + 30
            lbldb2.Top = i
            If lastitem Is Nothing Then lastitem = lbldb2
        End If
        If loadDriversForDatabase(Me.cmbora, "oracle") = 0 Then
            lbloracle.Visible = False
        Else
            i = i + 30
            lbloracle.Top = i
            If lastitem Is Nothing Then lastitem = lbloracle
        End If
        If loadDriversForDatabase(Me.cmbsqlserver, "sql server") = 0 Then
            lblsqlserver.Visible = False
        Else
            i = i + 30
            lblsqlserver.Top = i
            If lastitem Is Nothing Then lastitem = lblsqlserver
        End If
        If loadDriversForDatabase(Me.cmbmysql, "mysql") = 0 Then
            lblmysql.Visible = False
        Else
            i = i + 30
            lblmysql.Top = i
            If lastitem Is Nothing Then lastitem = lblmysql
        End If
        If opt.DisableFileDSN.value = True Then
            Me.lbldsn.Visible = False
        Else
            i = i + 30
            Me.lbldsn.Top = i
            If lastitem Is Nothing Then lastitem = Me.lbldsn
        End If
        If opt.DisableAccessConnect.value = True Then
            Me.lblacc.Visible = False
        Else
            i = i + 30
            Me.lblacc.Top = i
            If lastitem Is Nothing Then lastitem = Me.lblacc
        End If
        If opt.DisableDirectConnect.value = True Then
            Me.lblconn.Visible = False
        Else
            i = i + 30
            Me.lblconn.Top = i
            If lastitem Is Nothing Then lastitem = Me.lblconn
        End If
        ' The button sits one step below the last placed label; if every label is hidden, i is
        ' still -15 and the button goes to 15.
        btnshowconn.Top = i + 30
        lblother.Visible = Not lastitem Is Nothing
        ' The topmost visible option is selected by passing its Tag to dbotheritem_click and
        ' marking it checked; if none is visible, lblother is hidden as well.
        If Not lastitem Is Nothing Then
            dbotheritem_click(CStr(lastitem.Tag))
            lastitem.Checked = True
        End If
        btncloseother.Image = dbamdi.imglAQT.Images("left")
        lbldb2.Image = dbamdi.imagedbs.Images("db2")
        lbloracle.Image = dbamdi.imagedbs.Images("oracle")
        lblsqlserver.Image = dbamdi.imagedbs.Images("sqlserver")
        lblmysql.Image = dbamdi.imagedbs.Images("mysql")


        lblother.SetTextPosition()
        lblnew.SetTextPosition()
        lblconfig.SetTextPosition()
        lbldeldb.SetTextPosition()
        lblodbcmgr.SetTextPosition()
        lblrecdel.SetTextPosition()
        lblpurge.SetTextPosition()
        lbldb2.SetTextPosition()
        lbloracle.SetTextPosition()
        lblsqlserver.SetTextPosition()
        lblmysql.SetTextPosition()
        lbldsn.SetTextPosition()
        lblacc.SetTextPosition()
        lblconn.SetTextPosition()
        lbldelacc.SetTextPosition()
        lblpurgeacc.SetTextPosition()


        ' Second column: a visible lblother takes top 2, so the stack starts at 32. Example with
        ' ODBC admin enabled: lblnew 32, lblconfig 62, lbldeldb 92, lblodbcmgr 122, lblrecdel 152,
        ' lblpurge 182. With admin disabled, lblrecdel moves up to 32.
        If Not lastitem Is Nothing Then
            lblother.Top = 2
            i = 32
        Else
            i = 2
        End If
        If opt.disable_odbc_admin.value = True Then
            lblnew.Visible = False
            lblconfig.Visible = False
            lbldeldb.Visible = False
            lblodbcmgr.Visible = False
        Else
            lblnew.Top = i
            i = i + 30
            lblconfig.Top = i
            i = i + 30
            lbldeldb.Top = i
            i = i + 30
            lblodbcmgr.Top = i
            i = i + 30
        End If
        lblrecdel.Top = i
        i = i + 30
        lblpurge.Top = i
        i = i + 30

        ' As an MDI subform the cancel button is hidden and the sign-on button lines up with the
        ' password box.
        btncan.Visible = Not dbamdi_subform
        If dbamdi_subform = True Then
            btnsignon.Left = txtpwd.Left
        Else
            btnsignon.Left = 22
        End If

        menupd.Visible = opt.EnableCheckForUpdates.value

        Me.ResetPanels()

        ' Reads the panel width after ResetPanels, so ResetPanels must stay ahead of this line; a
        ' width over 500 turns on the recent display.
        show_recent = Me.pnlrec.Width > 500
        setup_recent_display(show_recent)
        ' The first recent entry is preferred, then the first data source. Selecting an lvwall
        ' item raises lvwall_ItemSelectionChanged, which fills the sign-on fields.
        If Me.lvrecent.Items.Count > 0 Then
            Me.lvrecent.Items(0).Selected = True
        Else
            If Me.lvwall.Items.Count > 0 Then
                Me.lvwall.Items(0).Selected = True
            End If
        End If

        Exit Sub
err:
        MsgBox("Error in dbasign_load: " & Err.Description & " at " & CStr(n))
        Exit Sub
        Resume Next
    End Sub



    Private Sub pb2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb2.MouseDown
        ' When the option hides show-password, pressing does nothing, while releasing always
        ' restores the "*" mask.
        If opt.HideShowPassword.value = True Then Exit Sub
        Me.txtpwd.PasswordChar = ""
    End Sub

    Private Sub pb2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb2.MouseUp
        Me.txtpwd.PasswordChar = "*"
    End Sub

    ''' <summary>
    ''' Each data source, sorted by collection_sort2, becomes an item with its name as text and its
    ''' description as Tag and tooltip, and its image is chosen from the description.
    ''' </summary>
    Public Sub GetDataSources(ByRef lvw As ListView)
        On Error GoTo err
        Dim name As String = ""
        Dim desc As String = ""
        Dim whichtype As Short = 0
        Dim acnt As Short = 0
        Dim tag As String = ""
        Dim id As String = ""
        Dim ldrivers As String
        Dim dsns As Collection
        Dim dsn As aqtdb_DataSource
        Dim firsttime As Boolean
        Dim lvitem As ListViewItem

        ldrivers = Get_Setting("Settings", "DriverList", "", True, True)
        If lvw IsNot Nothing Then
            lvw.Items.Clear()
        End If
        dsns = dbenv.GetDataSources()
        dsns = collection_sort2(dsns, True)
        firsttime = True
        For Each dsn In dsns
            whichtype = whichtype + 1

            name = dsn.DataSourceName
            desc = dsn.DataSourceDesc
            ' Compares without regard to case, so "AQTDEMO" also counts as the demo source.
            If StrComp(name, "aqtdemo", CompareMethod.Text) = 0 Then
                firsttime = False
            End If

            lvitem = lvw.Items.Add(name)
            lvitem.Tag = desc
            lvitem.ImageKey = get_image_for_driver(desc)
            lvitem.ToolTipText = desc
            lvitem = Nothing
        Next
        ' The demo menus appear only when no data source named aqtdemo was found.
        Me.mendemo.Visible = firsttime
        Me.mendemos.Visible = firsttime
        Exit Sub

err:
        Dim r As String = ""
        err_msg_simple("GetDataSources", Err.Description, r)
    End Sub

    ''' <summary>
    ''' Fills the list, saves it, and then reapplies the name and driver filters from the two text
    ''' boxes to the refreshed items.
    ''' </summary>
    Public Sub load_datasources()
        GetDataSources(Me.lvwall)
        save_datasources()
        do_filter((Me.txtfilter.Text), (Me.txtfilterD.Text))
    End Sub
    ''' <summary>
    ''' With fullmode True, txtfilterR is matched against each entry's display name and txtfilterRD
    ''' against its description, and an entry is listed only if both match. Empty filters match
    ''' everything. Entries whose dbs is empty are never listed.
    ''' </summary>
    Public Sub load_recent(Optional ByVal fullmode As Boolean = False)
        On Error GoTo err
        Dim matcharray() As String
        Dim lvitem As ListViewItem
        Dim ora_show As Boolean = False
        Dim name As Boolean = False
        Dim direct As Boolean = False
        Dim connect_on_start As Boolean = False
        Dim imageextra As String
        Dim dblist As DB_list_type
        Dim matches1, matches2 As Boolean
        Dim filter1, filter2 As String

        If fullmode = True Then
            filter1 = Me.txtfilterR.Text
            filter2 = Me.txtfilterRD.Text
        Else
            filter1 = ""
            filter2 = ""
        End If
        Me.lvrecent.Items.Clear()

        For Each dblist In recentdbs
            If dblist.dbs <> "" Then
                matches1 = True
                matches2 = True
                If filter1 <> "" Then
                    matches1 = do_filter_one(dblist.DisplayDb, filter1)
                End If
                If filter2 <> "" Then
                    matches2 = do_filter_one(dblist.Desc, filter2)
                End If
                'find a match
                If (matches1 And matches2) = True Then
                    lvitem = Me.lvrecent.Items.Add(dblist.DisplayDb)
                    ' Tag holds the recent entry itself, so handlers can reach every saved field
                    ' of the chosen item.
                    lvitem.Tag = dblist
                    If dblist.connect_on_start Then
                        ' Blue text marks entries set to connect on start.
                        lvitem.ForeColor = Color.Blue
                    End If
                    ' Clears the driver for direct-connect entries so the image lookup goes
                    ' through the entry-type mapping below.
                    If dblist.entrytype = "c" Then
                        dblist.driver = ""
                    End If
                    imageextra = get_image_for_driver(dblist.driver)
                    ' Only when the driver maps to "other" does the entry type pick the image: a
                    ' access, c direct, f filedsn, x excel, db2 db2, o oracle. Any other type
                    ' keeps "other".
                    If imageextra = "other" Then
                        'file or access database
                        Select Case dblist.entrytype
                            Case "a"
                                imageextra = "access"
                            Case "c"
                                imageextra = "direct"
                            Case "f"
                                imageextra = "filedsn"
                            Case "x"
                                imageextra = "excel"
                            Case "db2"
                                imageextra = "db2"
                            Case "o"
                                imageextra = "oracle"
                        End Select
                    End If
                    lvitem.ImageKey = imageextra
                    ' The description goes in column 1, which is set to zero width at load, so it
                    ' is kept but not seen.
                    lvitem.SubItems.Add(dblist.Desc)
                    If dblist.oracle_priv <> "" Then
                        ora_show = True
                    End If
                    If dblist.database <> "" Then
                        name = True
                    End If
                    If dblist.connect_string <> "" Then
                        direct = True
                    End If
                    If dblist.connect_on_start Then
                        connect_on_start = True
                    End If
                End If 'find a match
            End If
        Next
        Exit Sub
err:
        Dim r As String = ""
        err_msg_simple("load_recent", Err.Description, r)
    End Sub

    Private Sub btncan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncan.Click
        Me.Close()
    End Sub


    Private Sub lvwall_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwall.DoubleClick
        btnsignon_Click(Nothing, Nothing)
    End Sub


    Private Sub lvwall_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwall.ItemSelectionChanged
        Dim dblist As DB_list_type
        Dim whichdb As String
        System.Diagnostics.Debug.Print("lvwall_ItemSelectionChanged")
        ' A deselection also raises this event; it has no selected item and exits here.
        If Me.lvwall.SelectedItems.Count = 0 Then Exit Sub
        Me.txtdbs.Text = Me.lvwall.SelectedItems(0).Text
        Me.lbldbtype.Text = CStr(Me.lvwall.SelectedItems(0).Tag)
        ToolStripStatusLabel1.Text = default_msg
        ' "d" marks a plain data-source choice, unlike the entry-type codes that set_recent puts
        ' into lbltype.
        Me.selectiontype = "d"
        Me.lbltype.Text = Me.selectiontype
        set_items_enabled(Me.selectiontype, Nothing)
        Me.txtdbname.Text = ""
        ' With SetPwd on, the first recent entry with the same data source name fills the fields
        ' through set_recent. If there is none, the credential fields are blanked. With SetPwd
        ' off, only txtdbname is cleared.
        If Me.SetPwd = True Then
            whichdb = Me.txtdbs.Text
            For Each dblist In recentdbs
                If dblist.dbs = whichdb Then
                    set_recent(dblist)
                    Exit Sub
                End If
            Next
            Me.txtuser.Text = ""
            Me.txtpwd.Text = ""
            ' 1 And True gives 1 and 1 And False gives 0, so the button is enabled exactly when
            ' show-password is not hidden.
            Me.pb2.Enabled = 1 And (Not opt.HideShowPassword.value)
            Me.txtdbname.Text = ""
            Me.cmboracleuser.Text = ""
        End If

    End Sub

    Private Sub chksetpwd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksetpwd.CheckedChanged
        Me.SetPwd = Me.chksetpwd.Checked
    End Sub

    ''' <summary>
    ''' gonext becomes True when the entry has a database name, an Oracle privilege, a user without
    ''' a usable saved password, or prompt type 1 or 2. Any connection-string entry forces it back
    ''' to False before the final showform call.
    ''' </summary>
    Public Sub set_recent(ByRef recdbs As DB_list_type)
        Dim pwd1 As String
        Dim pwd2 As String
        Dim pt As Short
        Dim gonext As Boolean = False
        If recdbs Is Nothing Then Exit Sub

        Me.pb2.Enabled = False
        Me.txtconn.Text = ""
        Me.txtdbs.Text = recdbs.dbs
        Me.txtuser.Text = recdbs.uid
        Me.txtdbname.Text = recdbs.database
        Me.lbldbtype.Text = recdbs.driver
        If recdbs.database <> "" Then gonext = True
        Me.chkconn.Checked = recdbs.connect_on_start
        Me.cmboracleuser.Text = recdbs.oracle_priv
        If recdbs.oracle_priv <> "" Then gonext = True
        If recdbs.uid <> "" Then
            pwd1 = recdbs.pwd
            ' Saved passwords are ignored entirely when saving them is disabled by option.
            If opt.disable_save_pwd.value Then
                pwd1 = ""
            End If
            Me.txtpwd.Tag = ""
            ' Decoding only checks that the stored value is usable: the box shows DISPLAY_PWD
            ' while the encoded value stays in Tag. A decode result of "Type mismatch" counts as
            ' failure.
            If pwd1 <> "" Then
                pwd2 = do_dec(pwd1)
                If pwd2 = "Type mismatch" Then pwd2 = ""
                If pwd2 = "" Then
                    Me.txtpwd.Text = ""
                Else
                    Me.txtpwd.Text = DISPLAY_PWD
                    Me.txtpwd.Tag = pwd1
                End If
                ' A user with no usable password ticks chkpass and asks for the expanded form.
                If recdbs.uid <> "" And pwd2 = "" Then
                    Me.chkpass.Checked = 1
                    gonext = True
                Else
                    Me.chkpass.Checked = 0
                End If
            Else
                Me.txtpwd.Text = ""
            End If
        Else
            Me.txtpwd.Text = ""
        End If
        ' Both prompt boxes are reset first. Type 2 then ticks chkprompt, type 1 ticks chkprompt2,
        ' and 0 or any other value leaves both clear.
        pt = Val(CStr(recdbs.prompt_type))
        Me.chkprompt.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkprompt2.CheckState = System.Windows.Forms.CheckState.Unchecked
        Select Case pt
            Case (2)
                Me.chkprompt.CheckState = System.Windows.Forms.CheckState.Checked
                gonext = True
            Case (1)
                Me.chkprompt2.CheckState = System.Windows.Forms.CheckState.Checked
                gonext = True
            Case (0)
        End Select
        Me.ToolStripStatusLabel1.Text = default_msg
        ' Entries with a connection string show their type code in lbltype and a label chosen by
        ' type. File DSN entries show the filedsn= value in the status bar, Access and Excel show
        ' the dbq= value, the four server types hand off to their setup methods, and anything else
        ' puts the raw string in txtconn.
        If recdbs.connect_string <> "" Then
            Me.lbltype.Text = recdbs.entrytype
            Select Case recdbs.entrytype
                Case "f" 'dir,file dsn
                    Me.lbldbtype.Text = "File DSN"
                    Me.ToolStripStatusLabel1.Text = get_parm_from_conn(recdbs.connect_string, "f")
                Case "a" 'access database
                    Me.lbldbtype.Text = "Access file"
                    Me.ToolStripStatusLabel1.Text = get_parm_from_conn(recdbs.connect_string, "a")
                Case "x" 'excel file
                    Me.lbldbtype.Text = "Excel file"
                    Me.ToolStripStatusLabel1.Text = get_parm_from_conn(recdbs.connect_string, "a")
                Case "db2"
                    Me.lbldbtype.Text = "DB2 Connection"
                    SetDB2Connection(recdbs)
                Case "o"
                    Me.lbldbtype.Text = "Oracle Connection"
                    SetOracleConnection(recdbs)
                Case "sql"
                    Me.lbldbtype.Text = "SQL Server Connection"
                    SetSQLServerConnection(recdbs)
                Case "mysql"
                    Me.lbldbtype.Text = "MySQL Connection"
                    SetMySQLConnection(recdbs)
                Case Else
                    Me.lbldbtype.Text = "Direct Connect"
                    Me.txtconn.Text = recdbs.connect_string
            End Select
            gonext = False
        End If
        ' Set again after the setup calls above so the box ends up holding the entry's data source
        ' name.
        Me.txtdbs.Text = recdbs.dbs
        showform(gonext)
    End Sub
    ''' <summary>
    ''' Gives text_between the connection string with a start tag and ";" as the end tag: "filedsn="
    ''' for f and "dbq=" for a. Any other parmtype returns "".
    ''' </summary>
    Private Function get_parm_from_conn(ByVal conn As String, ByVal parmtype As String) As String
        Dim tag1 As String
        Dim tag2 As String
        Select Case parmtype
            Case "f"
                tag1 = "filedsn="
                tag2 = ";"
                Return text_between(conn, tag1, tag2)
            Case "a"
                tag1 = "dbq="
                tag2 = ";"
                Return text_between(conn, tag1, tag2)
        End Select
        Return ""
    End Function

End Class
