Friend Class AQTParms
    ' This class displays the parameters of a query in a panel and saves the values the user enters.
    ' Putting this code in one class reduces duplicate code
    Private textboxes As Collection
    Private parmdescboxes As Collection
    ''' <summary>
    ''' Stored in each picker button's Tag so that comparm_Click knows which text box, dialog kind
    ''' and parm the button serves.
    ''' </summary>
    Private Class cominfo
        Public txt As TextBox
        Public commandtype As String
        Public filedir As String
        Public filetype As String
        Public p As aqt_query_parm
    End Class
    Public db As AQTDatabase
    Public tsl As ToolStripStatusLabel          'To supply text to dbawin status bar
    Public leftposD As Integer                  'should be called leftdesc but older version of parms windows used these names for upper left column position and upper right column position
    Public leftposV As Integer                  'should be called leftval so this name is backwards
    Public leftposT As Integer                  'should be called lefttype
    Private queryparms As Collection            'needed to set IsIDParm attribute
    Public f As dbadata                         'needed to see if we are called from dosql (f = nothing) or dbaparms
    Public btngo As Button                      'needed to set focus on btngo if 4 or less parms
    ''' <summary>
    ''' HasButtons returns True if any picker or load-from-file button was made visible. set_widths
    ''' uses it to reserve button width.
    ''' </summary>
    Friend Sub LoadParmsIntoPanel(ByVal query_parms As Collection, ByVal panel1 As Panel,
                                           ByVal called_from_dosql As Boolean,
                                           ByVal btngo As Button, ByVal ts As ToolStrip,
                                           ByVal use_existing_parm_values As Boolean,
                                           ByVal odbc_parms As Boolean,
                                           ByVal called_from_parms_window As Boolean,
                                           ByVal mindescwidth As Integer,
                                           ByRef HasButtons As Boolean)
        ' This sub puts the parameters of the query into the panel
        ' It also handles setting the components to the proper value
        ' Controls have names of Xn where n is the parm number. Xn is one of the following:
        ' Dn: for description textbox
        ' Cn: for parm value textbox or combo box
        ' Tn: for type label
        ' Pn: for parm button
        Try
            Dim type As String = "", txt As TextBox = Nothing, cmb As ComboBox = Nothing
            Dim firstline As Control = Nothing
            Dim showbutton As Boolean = False
            Dim maxpos As Integer = 0
            Dim code As String = ""
            Dim line As Control
            Dim hasdropdown, first_time, isfile As Boolean
            Dim parmrow, i As Integer
            HasButtons = False
            'Make sure that ts and btngo are not hidden behind the panel we want them placed in
            If btngo IsNot Nothing Then btngo.Parent = Nothing
            If ts IsNot Nothing Then ts.Parent = Nothing
            'Clear the panel window
            panel1.Controls.Clear()
            'Make sure that ts and btngo are not hidden behind the panel we want them placed in
            If ts IsNot Nothing Then ts.Parent = panel1
            ' Save the collections that are part of this class so they can be accessed by other subs
            Me.queryparms = query_parms
            Me.textboxes = New Collection
            Me.parmdescboxes = New Collection
            parmrow = 10     'Keeps track of which row we are displaying
            maxpos = mindescwidth     'Keeps track of the rightmost position of any parm description text box
            i = 0
            ' Only displayed parms advance i, so control names C1, C2 and so on are contiguous and
            ' do not follow parmno.
            For Each p As aqt_query_parm In Me.queryparms
                If p.IsQueryParm And Not p.IsIDParm Then
                    p.cmb = Nothing
                    ' When called from dosql, drop-down definitions are ignored and every parm
                    ' gets a text field.
                    hasdropdown = If(p.dropdown = "" Or called_from_dosql, False, True)
                    i = i + 1
                    Dim txtdesc As TextBox = New TextBox
                    ' Create buttons for date, time, timestamp, file and long text parms
                    Dim btn As Button = New Button
                    Dim ci As New cominfo
                    btn.Name = "P" & i
                    ci.commandtype = ""
                    ci.p = p
                    btn.Tag = ci
                    btn.Text = "..."
                    btn.AutoSize = True
                    AddHandler btn.Click, AddressOf comparm_Click
                    If hasdropdown Then
                        type = UCase(p.dropdown)
                        showbutton = True
                        Select Case type
                            Case "DATE"
                                btn.Text = "Select Date"
                                code = "d"
                            Case "TIME"
                                btn.Text = "Select Time"
                                code = "t"
                            Case "TIMESTAMP"
                                btn.Text = "Select Timestamp"
                                code = "s"
                            Case "FILEOPEN", "FILESAVE"
                                btn.Text = "Select File"
                                code = type
                                ci.filedir = p.filedir
                                ci.filetype = p.filetype
                            Case Else
                                p.cmb = cmb
                                showbutton = False
                        End Select
                        btn.Width = 110
                        ci.commandtype = code
                        ' Date, time, timestamp and file drop-downs are shown as a text field plus
                        ' a picker button, not as a combo box.
                        If showbutton Then
                            hasdropdown = False
                            HasButtons = True
                        End If
                    End If
                    '  If there are more than 2 parms, the focus code does not put focus on btngo for all parms
                    If i > 2 Or Not hasdropdown Or p.AllowFreeText Then first_time = True
                    ' Create the correct type of control, depending on whether or not we are displaying
                    ' drop down lists or text fields
                    If hasdropdown Then
                        cmb = New ComboBox
                        line = cmb
                        p.cmb = cmb
                        If p.AllowFreeText Then
                            cmb.DropDownStyle = ComboBoxStyle.DropDown
                        Else
                            cmb.DropDownStyle = ComboBoxStyle.DropDownList
                        End If
                    Else
                        txt = New TextBox
                        line = txt
                        p.txt = txt
                        If p.pwd Then
                            showbutton = False
                            txt.PasswordChar = "*"c
                        End If
                    End If

                    ' Code to build the parm description label and put it on the panel

                    With txtdesc
                        .Tag = p
                        .Name = "D" & i
                        .BackColor = panel1.BackColor
                        .BorderStyle = BorderStyle.None
                        .TabStop = False
                        .Parent = panel1
                        ' Descriptions can be edited only for ODBC parms. The TextChanged handler
                        ' below writes the edits back to p.Desc.
                        .ReadOnly = Not odbc_parms
                        ' The +3 offset lines up the description text with the text inside the
                        ' taller value control.
                        .Top = parmrow + 3
                        .Left = Me.leftposD
                        .Width = 130
                        .Text = clean_text(Trim(p.Desc), 200)
                    End With
                    parmdescboxes.Add(txtdesc)

                    If odbc_parms Then AddHandler txtdesc.TextChanged, AddressOf txtdesc_TextChanged

                    ' Code to build the parm value control and put it on the panel

                    With line
                        .Name = "C" & i
                        .Parent = panel1
                        .Tag = p
                        .Top = parmrow
                        .Left = Me.leftposV
                        line.Width = Me.leftposV
                    End With
                    textboxes.Add(line)
                    If firstline Is Nothing Then firstline = line
                    ' Code to build the parm type label and put it on the panel

                    Dim lbl As New Label
                    With lbl
                        .Name = "T" & i
                        .Parent = panel1
                        .BackColor = Color.Transparent
                        .AutoSize = True
                        .Top = parmrow + 3
                        .Left = Me.leftposV
                        .Width = 100
                        ' In dosql, the type label is hidden when the driver cannot describe
                        ' parameters.
                        If db IsNot Nothing And called_from_dosql Then
                            .Visible = db.supports_SQLDescribeParam
                        End If
                    End With

                    ' Code to build a button for date/time/timestamp/file parameter and long character parms
                    With btn
                        .Visible = showbutton
                        ' The button is 4 px taller than the value control and starts 2 px above
                        ' it, so it overhangs by 2 px on each side.
                        .Height = line.Height + 4
                        .Parent = panel1
                        .TabStop = False
                        .Top = parmrow - 2
                        .Left = Me.leftposV + 205
                    End With

                    If txt IsNot Nothing Then ci.txt = txt
                    If btngo IsNot Nothing And i = 1 Then
                        btngo.Parent = panel1
                        btngo.Top = parmrow - 2
                    End If

                    ' Get values for the drop down lists that have been created
                    If hasdropdown Then
                        p.GetDropdownValues(Me.db, Me.queryparms, False, Me.tsl)
                    End If
                    ' For example, a 20 px value control starting at row 10 puts the next row at
                    ' 35.
                    parmrow = parmrow + line.Height + 5

                    ' Find parms that must be refreshed when another parm is changed
                    For Each p1 As aqt_query_parm In Me.queryparms
                        ' Only parms with a higher parmno can depend on this one. That is why
                        ' RedoDropDowns reloads only later parms.
                        If p1.parmno > p.parmno Then
                            ' Contains is a substring test. A parm name that is the start of
                            ' another name, such as "reg" and "region", also marks the longer one
                            ' as dependent.
                            Dim all_name As String = opt.ParmCharacter.value & p.Name.ToLower
                            If p1.dropdown.ToLower.Contains(all_name) Then p1.dropdown_depends_on_another_parm = True
                            If p1.queryparms_value IsNot Nothing Then
                                If p1.queryparms_value.ToLower.Contains(all_name) Then p1.value_depends_on_another_parm = True
                            End If
                        End If
                    Next

                    ' If we are using DescribeParm, put information about parameters into label
                    If opt.useparms(Me.db) Then
                        lbl.Text = p.parm_type
                        ' Here parm_type is compared in upper case. The Select in txtvalue_Enter
                        ' compares it as stored, so a lower-case type only gets the
                        ' character-parameter hint there.
                        If p.parm_type.ToUpper = "DATE" Or p.parm_type.ToUpper = "TIME" Or p.parm_type.ToUpper = "TIMESTAMP" Then
                            ' If parm is a date, time, or timestamp, display a button to open a dbadate pop window
                            Select Case p.parm_type.ToString.ToUpper
                                Case "DATE"
                                    btn.Text = "Select Date"
                                    code = "d"
                                Case "TIME"
                                    btn.Text = "Select Time"
                                    code = "t"
                                Case "TIMESTAMP"
                                    btn.Text = "Select Timestamp"
                                    code = "s"
                                Case "FILEOPEN", "FILESAVE"
                                    btn.Text = "Select File"
                                    isfile = True
                                    code = type
                                    ci.filedir = p.filedir
                                    ci.filetype = p.filetype
                            End Select
                            btn.Visible = True
                            HasButtons = True
                            btn.Width = 110
                            ci.commandtype = code
                        End If

                        If called_from_dosql Then
                            ' A LOB type or a length of 1000 or more turns the button into a
                            ' load-from-file button. This replaces any date or time code set just
                            ' above.
                            If islobtype(Me.db, p.parm_type, p.parm_len) Or p.parm_len >= 1000 Then
                                btn.Visible = True
                                btn.Text = "Load from File"
                                btn.Width = 110
                                btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                                HasButtons = True
                                ci.commandtype = "f"
                            End If
                        End If
                    End If

                    ' Runs after the dependency flags for later parms are set in the loop above.
                    p.GetValue(Me.db, False, Me.queryparms, Me.tsl, True, use_existing_parm_values)

                End If
            Next
            ' Show btngo
            If btngo IsNot Nothing Then btngo.Visible = first_time
            '  Set the event handlers for each parameter added to the panel

            For Each p As aqt_query_parm In Me.queryparms
                If p.cmb IsNot Nothing Then
                    AddHandler p.cmb.LostFocus, AddressOf cmbvalue_LostFocus
                    AddHandler p.cmb.Enter, AddressOf cmbvalue_Enter
                    If first_time Then
                        AddHandler p.cmb.SelectedIndexChanged, AddressOf cmbvalue_SelectedIndexChanged
                    Else
                        AddHandler p.cmb.SelectedIndexChanged, AddressOf cmbvalue_SelectedIndexChanged2
                    End If
                ElseIf p.txt IsNot Nothing Then
                    ' Only the parms window gets the status-bar format hint and the accept-button
                    ' switch. Other callers only reload dependent values on entry.
                    If called_from_parms_window Then AddHandler p.txt.Enter, AddressOf txtvalue_Enter Else AddHandler p.txt.Enter, AddressOf txtvalue_Enter2
                    AddHandler p.txt.LostFocus, AddressOf txtvalue_LostFocus
                    AddHandler p.txt.DoubleClick, AddressOf txtvalue_DoubleClick
                End If
            Next

            ' Sets focus to first parm, if there is a first parm
            If firstline IsNot Nothing Then firstline.Focus()
            ' The 5 px adds a bottom margin below the last row.
            panel1.Height = parmrow + 5
        Catch ex As Exception
            ' An error here leaves the panel with the rows built so far.
            err_msg_simple("LoadParmsIntoPanel", ex.Message, "")
        End Try
    End Sub
    Private Sub txtvalue_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Dim txt As TextBox = CType(eventSender, TextBox)
            txtdetail = txt.Text
            dbatxtdetail.ShowDialog()
            txt.Text = txtdetail
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtvalue_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' When someone goes from the description textbox to the value textbox, we display the value format
        ' in the status bar, then call txtvalue_Enter2 for processing that is shared by parms window and dosqlwin
        Try
            Dim txt As TextBox = CType(eventSender, TextBox)
            Dim p As aqt_query_parm = CType(txt.Tag, aqt_query_parm)

            Select Case p.parm_type
                Case "TIME"
                    tsl.Text = "Note: format of a Time literal is " & db.tformat
                Case "DATE"
                    tsl.Text = "Note: format of a Date literal is " & db.dformat
                Case "TIMESTAMP"
                    tsl.Text = "Note: format of a Timestamp literal is " & db.dformat & db.tsdelim & db.tformat
                Case Else
                    tsl.Text = "Quotes are not needed when entering character parameters."
            End Select
            txtvalue_Enter2(eventSender, eventArgs)
            ' AcceptButton is set on entering a value field and cleared on leaving it. Enter
            ' triggers btngo only while the focus is in a parm value.
            If f IsNot Nothing And btngo IsNot Nothing Then f.AcceptButton = btngo
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub txtvalue_Enter2(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            ' See if other values that we depend on have changed and if so, reload our values.
            ' This is needed for both parms window and dosqlwin
            Dim txt As TextBox = CType(eventSender, TextBox)
            Dim p As aqt_query_parm = CType(txt.Tag, aqt_query_parm)
            If p.value_depends_on_another_parm Then
                tsl.Text = "Getting value....."
                ' The old text is cleared before reloading, so a failed GetValue leaves the field
                ' empty.
                txt.Text = ""
                p.GetValue(db, True, queryparms, tsl, False, False)
                tsl.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtvalue_LostFocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' When we leave the text box, this updates the value of the parm
        ' and turns off the accept button of the parms window
        Try
            tsl.Text = ""
            Dim txt As TextBox = CType(eventSender, TextBox)
            Dim p As aqt_query_parm = CType(txt.Tag, aqt_query_parm)
            p.Value = txt.Text
            If f IsNot Nothing Then f.AcceptButton = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmbvalue_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
    End Sub
    Private Sub cmbvalue_LostFocus(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Dim cmb As ComboBox = CType(eventSender, ComboBox)
            Dim p As aqt_query_parm = CType(cmb.Tag, aqt_query_parm)

            p.Value = cmb.Text
            SetIdParmValue(p, cmb)
            If f IsNot Nothing Then f.AcceptButton = Nothing
            Exit Sub
        Catch ex As Exception
            err_msg_simple("cmbfocus", ex.Message, "")
        End Try
    End Sub
    Private Sub cmbvalue_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Dim cmb As ComboBox = CType(eventSender, ComboBox)
            Dim p As aqt_query_parm = CType(cmb.Tag, aqt_query_parm)
            ' Drop-down values are reloaded each time the combo is entered, so they reflect any
            ' earlier parm changed since.
            p.GetDropdownValues(Me.db, queryparms, True, Me.tsl)
            If f IsNot Nothing And btngo IsNot Nothing Then f.AcceptButton = btngo
            Exit Sub
        Catch ex As Exception
            err_msg_simple("cmbfocus", ex.Message, "")
        End Try
    End Sub
    Private Sub cmbvalue_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' The combo box changed event is when the user has done something that should cause the next controls
        ' to be reloaded, so we must check if one of our controls is a dependent on value and if so, reload it
        Try
            Dim cmb As ComboBox = CType(eventSender, ComboBox)
            Dim p As aqt_query_parm = CType(cmb.Tag, aqt_query_parm)
            p.Value = cmb.Text
            SetIdParmValue(p, cmb)
            RedoDropDowns(p)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmbvalue_SelectedIndexChanged2(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Dim cmb As ComboBox = CType(eventSender, ComboBox)
            Dim p As aqt_query_parm = CType(cmb.Tag, aqt_query_parm)
            p.Value = cmb.Text
            SetIdParmValue(p, cmb)
            ' This handler leaves dependent reloading to the parms window through RunChangedParms.
            ' The other handler reloads through RedoDropDowns.
            If f IsNot Nothing Then f.RunChangedParms()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtvalue_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
    End Sub
    Private Sub txtdesc_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Dim txt As TextBox = CType(eventSender, TextBox)
            Dim p As aqt_query_parm = CType(txt.Tag, aqt_query_parm)
            p.Desc = txt.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub comparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim p As aqt_query_parm
        Dim txt As TextBox
        Dim filedir, filetype As String
        Dim commandtype As String
        Dim cancelled As Boolean
        Dim btn As Button = CType(eventSender, Button)
        Dim result As String
        Dim ci As cominfo = CType(btn.Tag, cominfo)
        txt = ci.txt
        commandtype = ci.commandtype
        If isaqtfile(txt.Text) Then
            ' Any text that already holds an aqtfile reference goes to the load-from-file dialog,
            ' whatever the button's own commandtype is.
            commandtype = "f"
            ' The "<aqtfile>" prefix is 9 characters, so Mid from position 10 returns only the
            ' path. For example, "<aqtfile>C:\a.txt" gives "C:\a.txt", and that path is offered as
            ' the starting file in the dialog.
            result = Mid(txt.Text, 10)
        Else
            result = ""
        End If
        Select Case commandtype.ToUpper
            Case "F"
                filetype = "All Files (*.*)|*.*"
                result = get_open_file_name(result, filetype, 1, "Select File", Nothing, "")
                If result <> "" Then
                    txt.Text = "<aqtfile>" & result
                    cancelled = True
                End If
            Case "FILEOPEN"                    'open, not save, for getfile
                result = txt.Text
                ' The default folder is used only when the field is empty. Otherwise the dialog
                ' starts from the existing path.
                filedir = If(result = "", ci.filedir, "")
                result = get_open_file_name(result, ci.filetype, 1, "Select File", Nothing, filedir)
                If result <> "" Then
                    txt.Text = result
                    cancelled = True
                End If
            Case "FILESAVE"
                result = txt.Text
                filedir = If(result = "", ci.filedir, "")
                result = get_save_file_name(result, ci.filetype, 1, "Select File", filedir, True)
                If result <> "" Then
                    txt.Text = result
                    cancelled = True
                End If
            ' An empty commandtype opens the long-text editor on the field's text.
            Case ""
                txtdetail = txt.Text
                dbatxtdetail.ShowDialog()
                txt.Text = txtdetail
                cancelled = True
            Case Else
                dbadate.db = Me.db
                dbadate.colprecision = 26
                dbadate.datatype = ci.commandtype
                dbadate.indate = txt.Text
                dbadate.ShowDialog()
                ' An empty result from the date window leaves the text box and parm value
                ' unchanged.
                If dbadate_result = "" Then
                    Exit Sub
                Else
                    txt.Text = dbadate_result
                    cancelled = True
                End If
        End Select
        ' cancelled is set True only when a new value was placed in the text box. Only then is the
        ' parm value stored and the later parms reloaded.
        If cancelled Then
            p = ci.p
            If p IsNot Nothing Then
                p.Value = txt.Text
                RedoDropDowns(p)
            End If
        End If
    End Sub
    Private Sub RedoDropDowns(ByVal changed_parm As aqt_query_parm)
        Try
            For Each p As aqt_query_parm In queryparms
                If p.parmno > changed_parm.parmno Then
                    ' Query-driven drop-downs get a new list. Other later parms get their value
                    ' recomputed.
                    If p.DropDownIsQuery() Then
                        p.GetDropdownValues(Me.db, queryparms, True, tsl)
                    Else
                        p.GetValue(Me.db, True, queryparms, Me.tsl, False, False)
                    End If
                End If
            Next
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SetIdParmValue(ByVal p As aqt_query_parm, ByVal cmb As ComboBox)
        ' Sets the identifier (ID) value in cases in which there is a code value associated with parm value
        Try
            If p.idparm <> "" Then
                ' The ID value comes only from a twovals item. Typed free text that matches no
                ' item leaves the ID parm unchanged.
                If TypeOf cmb.SelectedItem Is twovals Then
                    p.idparmvalue = CType(cmb.SelectedItem, twovals).s2
                    ' Find the Id parameter in our collection of query parameters and update its value
                    Dim p1 As aqt_query_parm = GetQueryParm(p.idparm, Me.queryparms, True)
                    p1.Value = p.idparmvalue
                    ' Marking it as an ID parm keeps it out of the panel the next time
                    ' LoadParmsIntoPanel runs.
                    p1.IsIDParm = True
                End If
            End If
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub set_widths(ByVal panel1 As Panel, ByVal leftpos As Integer, ByVal maxwidth As Integer, ByVal HasParmType As Boolean, ByVal HasButtons As Boolean)
        Try
            Dim paneltext, parmvaluewidth, maxbtnwidth, leftBtn As Integer
            Dim lbllefttype As Integer
            paneltext = panel1.Width                'Gets width of panel
            ' This leaves 100 px for the type label plus a 20 px gap. For example, a 600 px panel
            ' puts the type labels at 480.
            lbllefttype = paneltext - 120                'Parm type label should be 100 px wide + leave one blank character between PT column and PV column

            ' Get max width of parm buttons

            maxbtnwidth = 10
            For Each c As Control In panel1.Controls
                ' Without HasButtons, buttons are ignored and 10 px is reserved for them.
                If TypeOf c Is Button And HasButtons Then
                    maxbtnwidth = Module1.maxI(maxbtnwidth, c.Width)
                End If
            Next
            If HasParmType Then
                ' Width available for parm value = position of the parm type column minus the location of the parm value column
                ' minus width needed for buttons minus 15 px needed for scroll bar

                parmvaluewidth = lbllefttype - leftpos - maxbtnwidth - 15
            Else
                parmvaluewidth = panel1.Width - leftpos - maxbtnwidth - 15
            End If

            ' If less than 20 px is left, the layout is left as it is.
            If parmvaluewidth < 20 Then Exit Sub
            leftBtn = 150 + parmvaluewidth + 10
            ' Now go fix the length of each control

            For Each c As Control In panel1.Controls
                ' Only controls whose Left is exactly 150 are resized, whatever leftpos is passed.
                If c.Left = 150 Then c.Width = parmvaluewidth 'Modifies length of text/value texbox controls
                If TypeOf c Is Label Then c.Left = lbllefttype 'Modifies left position of associated parm type labels
                If TypeOf c Is Button And HasButtons Then 'Modifies left spacing of associated buttons
                    ' The Go button is placed after the last other button met before it in the
                    ' Controls order. If it comes first, it lines up with the parm buttons.
                    If c.Text = "Go" Then
                        c.Left = leftBtn
                    Else
                        c.Left = 150 + parmvaluewidth + 10
                        leftBtn = c.Left + c.Width + 10
                    End If
                End If
            Next
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub set_widths2(ByVal panel1 As Panel, ByVal btngo As Button)
        ' This is a simplified version of set_widths which lines up the description and value controls
        Try
            Dim maxdesc As Integer = 20
            Dim maxvalue As Integer = 0
            Dim length As Integer
            Dim maxright As Integer
            ' Get the max width of the parm description column in maxdesc
            For Each c As Control In panel1.Controls
                ' The name test picks only description boxes, which are named D1, D2 and so on.
                If TypeOf c Is TextBox And c.Name.StartsWith("D") Then
                    length = TextRenderer.MeasureText(c.Text, c.Font).Width
                    c.Width = length
                    If length > maxdesc Then maxdesc = length
                    c.Left = 15
                End If
            Next

            ' Line up the value column next to the description columns and put the buttons just after the value column

            For Each c As Control In panel1.Controls
                If c.Name.StartsWith("C") Then
                    ' For example, a widest description of 120 px puts values at 140 and picker
                    ' buttons at 140 + 250 + 5 = 395.
                    c.Left = maxdesc + 20
                    c.Width = 250
                    If c.Width > maxvalue Then maxvalue = c.Width
                    If c.Left + c.Width > maxright Then maxright = c.Left + c.Width
                End If
            Next

            For Each c As Control In panel1.Controls
                If c.Name.StartsWith("P") And c.Visible Then
                    c.Left = maxdesc + 20 + maxvalue + 5
                    If c.Left + c.Width > maxright Then maxright = c.Left + c.Width
                End If
            Next
            ' A Nothing btngo raises an exception that the Catch swallows, after the other columns
            ' are already placed.
            btngo.Left = maxright + 10
            Exit Sub


        Catch ex As Exception
        End Try
    End Sub
    Friend Sub SaveParms(ByVal panel1 As Panel)
        ' Puts values that user has entered in the panel into the query parms
        Try
            Dim cmb As ComboBox
            Dim p As aqt_query_parm
            For Each line As Control In panel1.Controls
                ' Description boxes also carry the parm in Tag, so they are skipped to avoid
                ' overwriting the value with the description.
                If TypeOf line.Tag Is aqt_query_parm And Not line.Name.StartsWith("D") Then
                    p = CType(line.Tag, aqt_query_parm)
                    If TypeOf line Is TextBox Then
                        p.Value = CType(line, TextBox).Text
                    ElseIf TypeOf line Is ComboBox Then
                        cmb = CType(line, ComboBox)
                        p.Value = cmb.Text
                        SetIdParmValue(p, cmb)
                    End If
                End If
            Next
            For Each p In Me.queryparms
            Next
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub SaveParmsToGlobal(ByVal domsg As Boolean)
        Try
            Dim p1 As aqt_global_parm
            ' All query parms are copied, including ID parms and parms not shown in the panel.
            For Each p As aqt_query_parm In Me.queryparms
                p1 = GetGlobalParm(p.Name, True)
                p1.Value = p.Value
                p1.pwd = p.pwd
                If domsg Then p1.ParmMessage()
            Next
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

End Class
