''' <summary>
''' Filling the dialog from opt (load_options, the counterpart of save_options), the folder checks
''' that save_options makes before anything is stored (check_dir) and the driver list
''' (load_drivers).
''' </summary>
Partial Friend Class dbaoptions

    ''' <summary>
    ''' Shows the values held in opt. The tagged controls are filled by set_control_value, the
    ''' others here, each the reverse of what save_options reads from it. formload is held True so
    ''' that the change handlers do not treat these settings as the user's edits.
    ''' </summary>
    Private Sub load_options()
        Dim ctl As System.Windows.Forms.Control
        formload = True

        'loop through all controls on this form & show the values from opt
        For Each ctl In Me.Controls
            Call set_control_value(ctl)
        Next

        If opt.maxrows.value = 0 Then
            cmbrows.Text = "No Limit"
        Else
            cmbrows.Text = opt.maxrows.valueS
        End If

        opt_num(1).Checked = opt.numjust.value
        opt_num(0).Checked = Not opt.numjust.value
        optcat(1).Checked = opt.use_odbc_functions.value
        optcat(0).Checked = Not opt.use_odbc_functions.value
        optenline(0).Checked = opt.edit_newline_top.value
        optenline(1).Checked = Not opt.edit_newline_top.value
        optsafeo(1).Checked = opt.enforce_safemode.value
        optsafeo(0).Checked = Not opt.enforce_safemode.value
        optbuttcap(1).Checked = opt.mdicap.value
        optbuttcap(0).Checked = Not opt.mdicap.value
        ' binary_display and asyncmode: 0 and 1 are the first two buttons, anything else the third.
        opt_bin(0).Checked = (opt.binary_display.value = 0)
        opt_bin(1).Checked = (opt.binary_display.value = 1)
        opt_bin(2).Checked = (opt.binary_display.value <> 0 And opt.binary_display.value <> 1)
        optcan(0).Checked = (opt.asyncmode.value = 0)
        optcan(1).Checked = (opt.asyncmode.value = 1)
        optcan(2).Checked = (opt.asyncmode.value <> 0 And opt.asyncmode.value <> 1)

        ' The two fixed background colours have their own buttons; any other colour is the custom
        ' one.
        newbackcolor = opt.backcolor.value
        opt_back(0).Checked = (newbackcolor.ToArgb = -2031617)
        opt_back(1).Checked = (newbackcolor.ToArgb = -1250856)
        opt_back(2).Checked = Not (opt_back(0).Checked Or opt_back(1).Checked)
        If opt.backcolor.locked Then
            opt_back(0).Enabled = False
            opt_back(1).Enabled = False
            opt_back(2).Enabled = False
        End If

        txtheader.BackColor = opt.dbexplorer_header_backcolor.value
        txtheader.ForeColor = opt.dbexplorer_header_forecolor.value
        txtsel.ForeColor = opt.grid_selection_fore.value
        txtsel.BackColor = opt.grid_selection_back.value
        txtcolorh.BackColor = opt.grid_highlighted_row_color.value
        txtcolorf.BackColor = opt.grid_fixedcols_back.value
        txtfont.Text = opt.dbadata_fontname.value
        txtfontS.Text = opt.dbadata_fontsize.valueS
        txtfontscript.Text = opt.dbadata_fontscript.valueS

        txtcapfont.Text = opt.caption_fontname.value
        txtcapfonts.Text = opt.caption_fontsize.valueS
        chkcapB.Checked = opt.caption_fontbold.value
        chkcapI.Checked = opt.caption_fontitalic.value
        txtcapsamp.ForeColor = opt.caption_forecolor.value
        txtcapsamp.BackColor = opt.caption_backcolor.value
        set_index(cmbcapalign, opt.caption_fontalign.value)
        SetCaptionSample()

        Select Case opt.null_display.value
            Case "(null)" : lstnull.SelectedIndex = 0
            Case "" : lstnull.SelectedIndex = 1
            Case "NULL" : lstnull.SelectedIndex = 2
        End Select

        ' The stored delimiter is shown under the name save_options reads back.
        Select Case opt.semidelim.value
            Case ";" : cmbdelim.Text = "Semicolon"
            Case "go" : cmbdelim.Text = "GO"
            Case " " : cmbdelim.Text = "None"
            Case Else : cmbdelim.Text = opt.semidelim.value
        End Select

        ' The driver list is shown with the stored drivers checked before chkdrivers is set, so
        ' its handler (which reloads the list from the checked items) keeps them.
        If opt.driverlist.value <> "" Then load_drivers(False, opt.driverlist.value)
        chkdrivers.Checked = (opt.driverlist.value <> "")
        If opt.driverlist.locked Then chkdrivers.Enabled = False
        fpdriver.Visible = chkdrivers.Checked

        chkdebug.Checked = dbug
        chksynti.Checked = (opt.SQL_AutoIndent.value = 1)

        txtbcolor.BackColor = opt.SQL_BackColor.value
        txthimod.BackColor = opt.SQL_ChangedLineIndicatorColor.value
        txthicolor.BackColor = opt.SQL_Highlight_CurrentLine_Colour.value

        set_index(cmbrecon, opt.AutoReconnect.value)
        set_index(cmbsharedqueries, opt.AllowChangeSharedQueries.value)
        set_index(cmbbitoption, opt.BitDisplayOption.value)
        set_index(cmboradba, opt.UseOracleDBATablesNew.value)
        If opt.AllowChangeSharedQueries.locked Then cmbsharedqueries.Enabled = False

        rbsess0.Checked = (opt.SaveSessionOnClose.value = 0)
        rbsess1.Checked = (opt.SaveSessionOnClose.value = 1)
        rbsess2.Checked = (opt.SaveSessionOnClose.value = 2)
        rbsess3.Checked = (opt.SaveSessionOnClose.value = 3)
        rbsessO0.Checked = (opt.OpenSessionOnStart.value = 0)
        rbsessO1.Checked = (opt.OpenSessionOnStart.value = 1)
        rbsessO2.Checked = (opt.OpenSessionOnStart.value = 2)
        ' The start-up session text has just been set, so the session boxes are enabled again
        ' from it.
        If is_64bit_mode() Then SetSessionBoxes(cmbstartsess64) Else SetSessionBoxes(cmbstartsess32)

        set_audit_enabled()

        ' A lock button is usable only while its setting is on and not yet locked.
        comallowc(0).Enabled = chkallows.Checked And chkallows.Enabled
        comallowc(1).Enabled = chkdrivers.Checked And chkdrivers.Enabled
        comallowc(2).Enabled = chkadmin.Checked And chkadmin.Enabled
        comallowc(3).Enabled = chksavepw.Checked And chksavepw.Enabled
        comallowc(4).Enabled = chkodbc.Checked And chkodbc.Enabled
        comallowc(5).Enabled = chkmon.Checked And chkmon.Enabled
        comlockdisx.Enabled = chkdisableexport.Checked And chkdisableexport.Enabled
        btnlockdissched.Enabled = chkdisablesched.Checked And chkdisablesched.Enabled
        comlockshowpwd.Enabled = chkshowpwd.Checked And chkshowpwd.Enabled
        comlockshared.Enabled = cmbsharedqueries.SelectedIndex >= 2 And cmbsharedqueries.Enabled

        ' The configuration grid is read from the stored entries once; reloading the options
        ' (defaults, import) leaves the rows being edited alone.
        If xgconfig.DataRows.Count = 0 Then load_config()

        formload = False
    End Sub

    ''' <summary>
    ''' Selects a list entry by its stored number; a number outside the list selects nothing.
    ''' </summary>
    Private Sub set_index(ByVal cmb As System.Windows.Forms.ComboBox, ByVal index As Integer)
        If index >= 0 And index < cmb.Items.Count Then
            cmb.SelectedIndex = index
        Else
            cmb.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Checks one of the folder boxes (index as for GetDirTextBox: 0 default, 1 config, 2 saved
    ''' queries, 3 history) and returns the folder it names, without a trailing "\". A blank box
    ''' stands for basedir when one is given (the history folder then follows the default
    ''' directory) and is an error otherwise. A folder that does not exist may be created
    ''' (ModFile.check_dir asks). On any failure errored is set and the folder's page is shown.
    ''' A disabled (locked) box is returned as it is.
    ''' </summary>
    Private Function check_dir(ByVal index As Short, ByRef errored As Boolean, ByVal basedir As String) As String
        Dim txt As System.Windows.Forms.TextBox = GetDirTextBox(index)
        Dim fdir As String = Trim(txt.Text)
        errored = False
        check_dir = fdir
        If Not txt.Enabled Then Exit Function

        If fdir = "" Then
            If basedir <> "" Then
                check_dir = basedir
                Exit Function
            End If
            Dim title As String
            Select Case index
                Case 0 : title = Label7.Text
                Case 1 : title = Label1.Text
                Case 2 : title = lblqdir.Text
                Case Else : title = lblhistdir.Text
            End Select
            MsgBox(Trim(title) & " must not be blank", MsgBoxStyle.Exclamation)
            errored = True
        Else
            fdir = remove_last_char(fdir, "\")
            If fdir = "" Then fdir = "\"
            txt.Text = fdir
            check_dir = fdir
            If Not ModFile.check_dir(fdir) Then errored = True
        End If

        If errored Then
            ' Show the page holding the box, so the user sees which folder to correct.
            Dim p As System.Windows.Forms.Control = txt.Parent
            Do While p IsNot Nothing
                If TypeOf p Is System.Windows.Forms.Panel AndAlso p.Tag IsNot Nothing AndAlso CStr(p.Tag) <> "" Then
                    Dim found() As System.Windows.Forms.TreeNode = tvopt.Nodes.Find(CStr(p.Tag), True)
                    If found.Length > 0 Then tvopt.SelectedNode = found(0)
                    Exit Do
                End If
                p = p.Parent
            Loop
            txt.Focus()
        End If
    End Function

    ''' <summary>
    ''' Fills the driver list with the installed ODBC drivers and checks those named in
    ''' driverlist ("A;B;", as get_driverlist builds it). With checkall and an empty driverlist
    ''' every driver is checked, which is where a new restriction starts.
    ''' </summary>
    Private Sub load_drivers(ByVal checkall As Boolean, ByVal driverlist As String)
        Dim lst As System.Windows.Forms.ListBox = lstdriver
        Database.load_drivers(lst, Nothing)
        Dim drivername As String
        For i As Integer = 0 To lstdriver.Items.Count - 1
            drivername = VB6GetItemString(lstdriver, i)
            If checkall And driverlist = "" Then
                lstdriver.SetItemChecked(i, True)
            Else
                lstdriver.SetItemChecked(i, InStr(1, ";" & driverlist, ";" & drivername & ";", CompareMethod.Text) > 0)
            End If
        Next
    End Sub

End Class
