''' <summary>
''' Presents saved sessions so the caller can restore one, or rename, delete and re-describe them,
''' and reports the choice back through ResponseOK and selected_session. The caller sets openmode
''' and ShowAll before the form loads; Load picks a radio-button filter, whose CheckedChanged
''' handler rebuilds the list through ShowSessions. Each list selection runs SetSessionSelected,
''' which fills the detail pane through ShowSessionDetail when the window is expanded. layout_window
''' switches between a compact message view and the expanded list view, and showingmore records
''' which one is up. OK, Cancel, Start-without-session and the window close all end in FormClosed,
''' which supplies the most recent auto-saved session when OK was not clicked.
''' </summary>
Public Class dbasessions
    Public ResponseOK As Boolean 'Users clicked on one of the Session options as opposed to closing it
    Public selected_session As String    'This is what to load, if user clicks OK
    Public openmode As Integer           '0 = viewing at start of AQT (Auto-saved sessions), 1 = viewing to open a session from database menu, '2 = manage sessions from Options menu, 3 = start without session button
    Public NumSystemSessions As Short    'Number of system sessions (auto-saved, sessions beginning with $
    Public MostRecentSystemSess As String = ""  'Most recent (youngest) system session
    Public ShowAll As Boolean            'Whether to show all sessions
    Private showingmore As Boolean       'False if showing simple message box and not showing sesions
    Private NumSessions As Short         'Total sessions
    Private Sub dbasessions_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            initialise_form(Me, False)
            ' Runs before showingmore is set from openmode, so the first message uses its default
            ' False value.
            domsg()
            showingmore = openmode <> 0
            ' Only openmode 0 starts in the compact view; the other modes open straight into the
            ' list view.
            layout_window(showingmore)
            ' Setting a radio button raises CheckedChanged when the checked state changes, and
            ' that fills lst through ShowSessions before the loop below reads it.
            If ShowAll Then
                rb2.Checked = True
            Else
                rb1.Checked = True
            End If
            ' The list is oldest first, so the last item starting with "$" is the newest
            ' auto-saved one; this value keeps any "(*)" marker, which lets it match the list item
            ' exactly below.
            For Each sess As String In lst.Items
                If sess.StartsWith("$") Then
                    MostRecentSystemSess = sess
                End If
            Next

            DoEvents()
            If openmode = 0 Then
                ' At startup with no auto-saved session, the expanded view is shown so the user
                ' can still pick any session; otherwise the compact view offers the latest one.
                If MostRecentSystemSess = "" Then
                    layout_window(True)
                    domsg()
                Else
                    layout_window(False)
                    lst.SelectedItem = MostRecentSystemSess
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub domsg()
        'Some more processing of what's on the screen
        Try
            Dim startpart As String = " or Cancel to open AQT normally"
            Dim endpart As String = "Select a Session then click OK to restore it"
            Text = "Restore AQT Session"
            Select Case openmode
                Case 0
                    Label1.Text = startpart & endpart
                    ' Once the list is visible or all sessions are shown, only the plain
                    ' instruction applies, e.g. NumSystemSessions = 3 in compact view gives "You
                    ' have 3 Saved Sessions. Click OK to restore the latest one, or Cancel to open
                    ' AQT normally."
                    If showingmore Or ShowAll Then
                        Label1.Text = endpart
                    Else
                        Select Case NumSystemSessions
                            Case 0
                                Label1.Text = "You have no Saved Sessions. Click More to view all Sessions" & startpart & "."
                            Case 1
                                Label1.Text = "You have a Saved Session. Click OK to restore this," & startpart & "."
                            Case Else
                                Label1.Text = "You have " & NumSystemSessions & " Saved Sessions. Click OK to restore the latest one," & startpart & "."
                        End Select
                    End If
                Case 1
                    Label1.Text = endpart
                Case 2
                    Text = "Manage Sessions"
                    Label1.Text = "Select a Session to Rename or Delete"

            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowSessions()
        Try
            Dim sessions As Collection
            Dim sessionidentifier As String
            Dim include_session As Boolean
            Dim is_system_session As Boolean


            ' Rebuilds everything from the stored sessions each time, so the counters and
            ' MostRecentSystemSess are reset first.
            sessions = sess.GetSavedSessions(True, 0, False)
            NumSystemSessions = 0 : NumSessions = 0 : MostRecentSystemSess = ""
            lst.Items.Clear()
            lblopensess.Visible = False
            For Each sessionidentifier In sessions
                is_system_session = sess.IsSystemSession(sessionidentifier)
                ' rb1 shows auto-saved sessions, rb2 all of them, and any other state (rb3) only
                ' sessions that are not auto-saved.
                If rb1.Checked Then
                    'Auto-saved sessions
                    include_session = is_system_session
                ElseIf rb2.Checked Then
                    'All sessions
                    include_session = True
                Else
                    'Permanently saved sessions
                    include_session = Not is_system_session
                End If
                ' Counts every session whatever the filter, so NumSystemSessions in domsg reflects
                ' all auto-saved sessions, not just the listed ones.
                NumSessions = NumSessions + 1
                If is_system_session Then
                    NumSystemSessions = NumSystemSessions + 1
                    ' Set before any "(*)" marker is added, so this value is the bare stored name.
                    MostRecentSystemSess = sessionidentifier
                End If
                If is_system_session Then
                    ' An auto-saved session whose sessended value is not "y" gets "(*)" appended
                    ' to its shown name, and lblopensess is made visible to explain the marker.
                    Dim openxsess As AQT_Session = sess.OpenSavedSession(sessionidentifier)
                    If openxsess.sessended.parmvalue <> "y" Then
                        sessionidentifier = sessionidentifier & "(*)"
                        lblopensess.Visible = True
                    End If
                End If
                If include_session Then lst.Items.Add(sessionidentifier)
            Next
            ' In startup mode the default answer is the newest auto-saved session, even before the
            ' user clicks anything.
            If openmode = 0 Then selected_session = MostRecentSystemSess
            ' Selecting the first item raises SelectedIndexChanged, which updates the buttons and
            ' detail pane.
            If lst.Items.Count > 0 And lst.SelectedIndex = -1 Then lst.SelectedIndex = 0
            Label9.Text = "You have " & format_word("session", lst.Items.Count, True)
            If lst.Items.Count > 0 Then Label9.Text = Label9.Text & ". Oldest sessions are displayed first."
            domsg()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb1.CheckedChanged, rb2.CheckedChanged, rb3.CheckedChanged
        ShowSessions()
    End Sub

    Private Sub btnok_Click(sender As Object, e As System.EventArgs) Handles btnok.Click
        Try
            ResponseOK = True
            ' In the compact view there is no visible list choice, so the newest auto-saved
            ' session is used instead.
            If showingmore Then
                selected_session = lst.SelectedItem
            Else
                selected_session = MostRecentSystemSess
            End If
            ' Strips the "(*)" marker so the caller receives the stored session name.
            selected_session = SessName(selected_session)
            Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lst.SelectedIndexChanged
        SetSessionSelected(lst.SelectedItem)
    End Sub

    Private Sub btncan_Click(sender As Object, e As System.EventArgs) Handles btncan.Click
        Try
            Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnren_Click(sender As Object, e As System.EventArgs) Handles btnren.Click
        Try
            Dim newname As Object = ""
            Dim msg As String = ""
            ' The shown name may carry the "(*)" marker, which must not reach the rename calls.
            Dim oldname As String = SessName(lst.SelectedItem)
            If oldname IsNot Nothing Then
                newname = InputBox("Enter the new name for session " & oldname, "Rename Session")
                ' An empty answer (Cancel on the input box) or an unchanged name does nothing.
                If newname <> "" And newname <> oldname Then
                    ' Names that would make the session an auto-saved one are refused with the
                    ' message sess supplies, as are names already in use.
                    If sess.IsSystemSession(newname) Then
                        MsgBox(sess.sysmsg)
                        Exit Sub
                    End If
                    If sess.SessionExists(newname) Then
                        MsgBox("Session " & newname & " already exists", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    sess.RenameExistingSession(oldname, newname, msg)
                    ' Any non-empty msg after the rename is shown to the user; the list is then
                    ' rebuilt either way.
                    If msg <> "" Then
                        MsgBox(msg)
                    End If
                    ShowSessions()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btndel_Click(sender As Object, e As System.EventArgs) Handles btndel.Click
        Try
            Dim msg As Object = ""
            If lst.SelectedItem IsNot Nothing Then
                Dim withoutflag As String = SessName(lst.SelectedItem)
                ' The session configured as the startup session is protected from deletion.
                If withoutflag = startupsession And withoutflag <> "" Then
                    MsgBox("You cannot delete your Startup Session. See Options > Sessions")
                    Exit Sub
                End If
                If MsgBox("Do you want to delete Session " & withoutflag & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    sess.DeleteSession(withoutflag, True)
                    ShowSessions()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ShowSessionDetail(ByVal sessid As String)
        Try
            ' The id may come straight from the list, so the "(*)" marker is removed before
            ' opening.
            sessid = SessName(sessid)
            Dim opensess As AQT_Session = sess.OpenSavedSession(sessid)
            ' Keeps the opened session on the list's Tag so btnupd can save description edits to
            ' the same object.
            lst.Tag = opensess
            txtstime.Text = opensess.sessdate.parmvalue
            txtdesc.Text = opensess.sessdesc.parmvalue
            txtsessid.Text = sessid
            ' The subdirectory collection is read once and reused for all four window-name lists.
            Dim subdir As Collection = opensess.GetSessionSubDirectories()
            txtdb.Text = opensess.GetDBNames(subdir)
            txtsql.Text = opensess.GetSQLNames(subdir)
            txtqb.Text = opensess.GetQBNames(subdir)
            txtdisp.Text = opensess.GetDataNames(subdir)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnupd_Click(sender As System.Object, e As System.EventArgs) Handles btnupd.Click
        Try
            ' Tag is only set after a session's details were shown, so nothing is saved before a
            ' selection.
            If lst.Tag IsNot Nothing Then
                Dim opensess As AQT_Session = lst.Tag
                opensess.sessdesc.parmvalue = txtdesc.Text
                opensess.SaveSessionFile()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnmore_Click(sender As Object, e As System.EventArgs) Handles btnmore.Click
        ' Toggles on the current visibility of the split container; domsg then rewrites the
        ' message for the new view.
        layout_window(Not sc.Visible)
        domsg()
    End Sub

    Private Sub layout_window(ByVal showbig As Boolean)
        'Shows large or small window on screen
        Try
            If showbig Then
                'Show extra options
                Me.Height = 570 : Me.Width = 580
                ' showingmore must be True before SetSessionSelected runs, or the detail pane
                ' would not be filled.
                sc.Visible = True : showingmore = True
                SetSessionSelected(lst.SelectedItem)
                Label1.Height = 30
                Label1.TextAlign = ContentAlignment.MiddleCenter
                Label1.Dock = DockStyle.Top
                PictureBox1.Visible = False
                sc.IsSplitterFixed = True
                sc.Top = Label1.Top + Label1.Height + 5
            Else
                sc.Visible = False : Me.Height = 170 : Me.Width = 400 : showingmore = False
                Label1.Dock = DockStyle.None
                Label1.Height = 70
                Label1.TextAlign = ContentAlignment.MiddleLeft
                PictureBox1.Visible = True
                PictureBox1.Top = 15

                ' Places Label1 right of the picture; e.g. PictureBox1.Left 10 and Width 50 give
                ' xleft 60, Label1.Left 65 and Width 400 - 120 + 10 = 290.
                Dim xleft As Integer = PictureBox1.Left + PictureBox1.Width
                Label1.Left = xleft + 5
                Label1.Width = Me.Width - (xleft * 2) + 10
            End If
            setcaptions(showbig)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Works from lst.SelectedItem; Rename and Delete appear only in the expanded view, while OK is
    ''' enabled whenever something is selected.
    ''' </summary>
    Private Sub SetSessionSelected(ByVal sessid As String)
        'When user selects new session
        Try
            Dim isselected As Boolean = (Not lst.SelectedItem Is Nothing)
            btnren.Visible = isselected And showingmore
            btndel.Visible = isselected And showingmore
            btnok.Enabled = isselected
            If showingmore Then
                sc.Panel2Collapsed = False
                txtdesc.Enabled = isselected
                btnupd.Enabled = isselected
                If isselected Then ShowSessionDetail(lst.SelectedItem)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Buttons are laid out right to left from Me.Width - 20, each setpos call moving pos further
    ''' left, in the order Help, More, Start-without-session, Cancel, OK.
    ''' </summary>
    Private Sub setcaptions(ByVal showmore As Boolean)
        'Button captions
        Try
            If showmore Then
                btnmore.Text = "&Less..."
            Else
                btnmore.Text = "&More..."
            End If
            btnhelp.Visible = showmore
            ' More is only offered at startup, and the Start-without-session button only in the
            ' expanded view of modes 0 and 3.
            btnmore.Visible = openmode = 0
            btnno.Visible = showmore And (openmode = 0 Or openmode = 3)
            Dim pos As Integer = Me.Width - 20
            If showmore Then setpos(btnhelp, pos)
            If openmode = 0 Then setpos(btnmore, pos)
            If showmore And (openmode = 0 Or openmode = 3) Then setpos(btnno, pos)
            setpos(btncan, pos)
            setpos(btnok, pos)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' pos is ByRef so consecutive calls stack buttons: with pos 380 and two 75-wide buttons, the
    ''' first goes to 295 and the second to 210.
    ''' </summary>
    Private Sub setpos(ByVal btn As Button, ByRef pos As Integer)
        Dim margin As Integer = 10
        pos = pos - btn.Width - margin
        btn.Left = pos
    End Sub

    Private Sub dbasessions_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Any close other than OK (Cancel, window close, Start-without-session) falls back to
            ' the newest auto-saved session.
            If Not ResponseOK Then selected_session = MostRecentSystemSess
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnviewdbs_Click(sender As System.Object, e As System.EventArgs) Handles btnviewdbs.Click
        ' Opens the full databases text from the detail pane in a message box titled Databases;
        ' the next three handlers do the same for SQL, Data Display and Query Builder windows.
        msg_box(txtdb.Text, Me, "Databases", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    Private Sub btnvsql_Click(sender As System.Object, e As System.EventArgs) Handles btnvsql.Click
        msg_box(txtsql.Text, Me, "SQL Windows", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    Private Sub btnvdata_Click(sender As System.Object, e As System.EventArgs) Handles btnvdata.Click
        msg_box(txtdisp.Text, Me, "Data Display Windows", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub


    Private Sub btnvqb_Click(sender As System.Object, e As System.EventArgs) Handles btnvqb.Click
        msg_box(txtqb.Text, Me, "Query Builder Windows", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    Private Sub btnhelp_Click(sender As System.Object, e As System.EventArgs) Handles btnhelp.Click
        show_help(2405, Me)
    End Sub

    Private Function SessName(ByVal sessid As String) As String
        ' Removes a trailing "(*)" so names shown with the marker map back to the stored name,
        ' e.g. "$abc(*)" becomes "$abc".
        SessName = remove_last_char(sessid, "(*)")
    End Function


    Private Sub btnno_Click(sender As System.Object, e As System.EventArgs) Handles btnno.Click
        'Start without Session
        Try
            ' Clears the shared SessionOpenClose flag before closing; FormClosed still sets
            ' selected_session because ResponseOK stays False.
            SessionOpenClose = False
            Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dbasessions_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' F1 routes to the same help topic as the Help button.
            If e.KeyCode = Keys.F1 Then btnhelp_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
End Class
