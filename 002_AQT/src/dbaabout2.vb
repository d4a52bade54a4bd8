''' <summary>
''' Displays the About or licensing screen for the application, its content chosen by the string
''' code in mode and by the showingabout flag. On load the form fills in version, build, file date
''' and architecture labels, loads a logo image, and styles its buttons. It then calls setup_window
''' to show one of six panels and set texts for the current mode, and calls set_timer to decide
''' whether OK is held back for a countdown. In evaluation modes the timer enables OK after ten
''' ticks, and FormClosing refuses to close until then. After the registration dialog, btnreg_Click
''' may replace mode with regmode and rebuild the screen.
''' </summary>
Public Class dbaabout2
    ''' <summary>
    ''' Licence-state code read by setup_window: E, EE, SE, V, VA, VE, X, A and T have their own
    ''' branches and any other value falls to the default branch; btnreg_Click overwrites it with
    ''' regmode unless it is X.
    ''' </summary>
    Public mode As String
    ''' <summary>
    ''' When true, setup_window titles the form About AQT, always shows pnlabout and never turns on
    ''' the countdown.
    ''' </summary>
    Public showingabout As Boolean
    ''' <summary>
    ''' Ticks counted since set_timer last started the timer; tim_Tick enables OK once it passes 9.
    ''' </summary>
    Private numticks As Integer
    ''' <summary>
    ''' Timer interval in milliseconds; Load sets it to 1000, so the ten-tick countdown lasts about
    ''' ten seconds.
    ''' </summary>
    Private countdown As Integer
    ''' <summary>
    ''' Turned on by setup_window only for modes E and SE when showingabout is false, then read by
    ''' set_timer.
    ''' </summary>
    Private showtimer As Boolean

    Private Sub dbaabout2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Any failing step, such as a missing file or null option, is skipped so the form still
        ' opens with whatever labels were already filled.
        On Error Resume Next
        Dim fname As String
        Dim btxt As String
        Call initialise_form(Me, False)
        btxt = AQT_Version(False)
        lblversion.Text = AQT_Version(False)
        lblbuild.Text = text_after_last(My.Application.Info.Version.ToString, ".")
        lblbuild2.Text = AQT_Version(True)

        fname = Application.ExecutablePath
        ' Shows when the running executable was last written, as two-digit day, abbreviated month
        ' and four-digit year.
        lbldate.Text = My.Computer.FileSystem.GetFileInfo(fname).LastWriteTime.ToString("dd MMM yyyy")
        lblarch.Text = get_architecture(False)

        ' The logo is looked for as aqt1.png in the executable's own folder; if absent, pb1 keeps
        ' its designer image.
        fname = file_dir(fname) & "aqt1.png"
        If fileexists(fname, True) = True Then
            If pb1.Image IsNot Nothing Then pb1.Image.Dispose()
            Dim logo As Image = Image.FromFile(fname)
            ' Copying into a new Bitmap and disposing the loaded image releases the file, which
            ' Image.FromFile otherwise keeps locked while the image lives.
            pb1.Image = New Bitmap(logo)
            logo.Dispose()
        End If

        countdown = 1000

        setup_flat_button(btneula, "doc")
        setup_flat_button(btnweb, "internet16")
        setup_flat_button(btnnew, "")
        setup_flat_button(btnupd, "update")
        setup_flat_button(btnpurch, "dollar16")
        setup_flat_button(btnpurch2, "dollar16")
        setup_flat_button(btnpurch3, "dollar16")
        setup_flat_button(btneval, "")
        setup_flat_button(btnevalX, "")
        setup_flat_button(btneval11, "")
        setup_flat_button(btneval3, "")
        setup_flat_button(btnv11trial, "")
        btneval.Image = My.Resources.help
        btnevalX.Image = My.Resources.help
        btneval3.Image = My.Resources.help
        btneval11.Image = My.Resources.help
        btnnew.Image = My.Resources.help
        btnv11trial.Image = My.Resources.help

        Button1.Visible = False
        ' With no options loaded, btnupd keeps its designer visibility.
        If opt IsNot Nothing Then
            btnupd.Visible = opt.EnableCheckForUpdates.value
        End If

        ' Cleared before setup_window so only that method's E or SE branches can turn the
        ' countdown on; set_timer must run after it to see the result.
        showtimer = False
        setup_window()
        set_timer()
    End Sub

    ''' <summary>
    ''' Each run hides all six panels and shows the one chosen for the current mode; it runs on load
    ''' and again after registration, and any exception is swallowed, leaving the screen partly
    ''' updated.
    ''' </summary>
    Private Sub setup_window()
        'I think this could be more effectively done using a panel for each different screen, and then just show the appropriate panel.
        Try
            Dim nowmode As Boolean
            Dim expiredtrial = "Expired trial"
            Dim s1 = "Your license has not been activated"
            Dim s2 = "Registration Details"
            Dim s3 = "Enter Upgrade License"
            Dim dayx As Integer

            Dim pnl As Panel
            If mode = "E" Then
                ' A zero count makes it call get_trial_days(True) before regtdays is read; other
                ' modes take their day number from get_upgrade_days.
                If regtdays = 0 Then get_trial_days(True)
                dayx = regtdays
            Else
                dayx = get_upgrade_days()
            End If
            If showingabout = True Then
                lblusing.Text = "You are using..."
            Else
                lblusing.Text = "Welcome to..."
            End If

            ' True only for the expired modes EE and VE, where the days label and lbltrial2 are
            ' hidden and lbltrial3 is shown.
            nowmode = (mode = "EE" Or mode = "VE")

            Dim s1a As String = "Evaluation Mode"
            Dim s4 As String = aqt_edition(True)

            lbllicmsg.Visible = False
            Me.Text = "AQT Version 11"
            Select Case mode
                Case "E", "EE"
                    'evaluation
                    If mode = "EE" Then
                        lbledition.Text = expiredtrial
                    Else
                        lbllicmsg.Visible = False
                        lbledition.Text = s1a
                        ' Only a running evaluation seen at startup gets the enforced wait; an
                        ' expired one (EE) does not.
                        If showingabout = False Then showtimer = True
                    End If
                    btnreg.Text = "Enter License"
                    lbltrial3.Visible = nowmode
                    lbltrial2.Visible = Not nowmode
                    ' E.g. mode E on trial day 12 shows Day 12 of 30; day 0 hides the label.
                    lbldays.Visible = dayx > 0 And Not nowmode
                    lbldays.Text = "Day " & dayx & " of 30"
                    pnl = pnltrial

                Case "SE"
                    'Extended Edition
                    lbllicmsg.Visible = False
                    lbledition.Text = s1a
                    If showingabout = False Then showtimer = True
                    lbltrial3.Visible = nowmode
                    lbltrial2.Visible = Not nowmode
                    lbldays.Visible = False
                    pnl = pnleval
                    Dim s As String
                    ' The SE panel explains why the program fell back to evaluation: a timeout
                    ' versus an explicit refusal by the license server.
                    If LicenseServerTimeout = True Then
                        s = "could not be contacted"
                    Else
                        s = "has denied your request to run AQT"
                    End If
                    Label15.Text = "The License Server " & s & ". As a result, AQT will run in Evaluation Mode."

                Case "V", "VA"
                    'upgrade QS013
                    lblver3.Visible = False
                    lblver2.Visible = True
                    lbllicmsg.Visible = True
                    Dim s11 As String
                    ' VA means an upgrade licence exists but is not activated, so the button opens
                    ' registration details; V means no upgrade licence, so it asks for one.
                    If mode = "VA" Then
                        lbllicmsg.Text = s1
                        btnreg.Text = s2
                        s11 = "activate your"
                    Else
                        lbllicmsg.Text = "You are not licensed for AQT v11"
                        btnreg.Text = s3
                        s11 = "purchase an"
                    End If
                    lblver1.Text = "You are licensed for an earlier version of AQT. To run AQT v11 you need to " & s11 & " AQT v11 Upgrade license."
                    lbldays.Visible = dayx > 0 And Not nowmode
                    lbldays.Text = "Day " & dayx & " of your AQT v11 trial"
                    lbledition.Text = s4
                    pnl = pnlver

                Case "VE"
                    'trial of upgrade expired
                    lblver3.Visible = True
                    lblver2.Visible = False
                    lbllicmsg.Visible = True
                    lbllicmsg.Text = "You are not licensed for AQT v11"
                    btnreg.Text = s3
                    lbldays.Visible = dayx > 0 And Not nowmode
                    lbledition.Text = "AQT v11 Trial Expired"
                    pnl = pnlver 'problem with upgrading date from QS012 to QS013
                    lblver1.Text = "Your trial of AQT v11 has expired."

                Case "X"
                    Me.Text = "AQT Extended Edition"
                    lbledition.Text = "Extended Edition eval"
                    btnreg.Text = s3
                    lbllicmsg.Visible = True
                    lbldays.Visible = False
                    ' Without regkeyUA the user is told to activate and sent to registration
                    ' details; with it, the edition itself is unlicensed and an upgrade licence is
                    ' asked for.
                    If regkeyUA = False Then
                        lbllicmsg.Text = s1
                        btnreg.Text = s2
                    Else
                        lbllicmsg.Text = "You are not licensed for this edition"
                        btnreg.Text = s3
                    End If
                    pnl = pnlext

                Case "A"
                    lbledition.Text = s1a
                    btnreg.Text = s2
                    lbllicmsg.Visible = True
                    lbllicmsg.Text = s1
                    lbldays.Visible = False
                    pnl = pnlabout

                Case "T"
                    lblver3.Visible = False
                    lblver2.Visible = True
                    lbllicmsg.Visible = True
                    lbllicmsg.Text = "AQT v11 Beta"
                    btnreg.Text = s2
                    lbldays.Visible = True
                    lbldays.Text = "Beta expiring on " & BetaExpiryDate.ToString("yyyy-MM-dd")
                    lbledition.Text = s4
                    pnl = pnlbeta

                ' Any mode without its own branch shows the edition text from aqt_edition on the
                ' plain About panel.
                Case Else
                    'this is normally reserved for Aboutline only mode. It displays the Edition details.
                    If mode = "A" Then
                        'license control off. Always show edition.
                        lbllicmsg.Visible = True
                        lbllicmsg.Text = s1
                    Else
                        lbledition.Text = s4
                    End If
                    lbldays.Visible = False
                    btnreg.Text = s2
                    pnl = pnlabout
            End Select

            ' Applied after the Select so About overrides the mode's panel while keeping the texts
            ' set above.
            If showingabout Then Me.Text = "About AQT" : pnl = pnlabout

            pnlabout.Visible = False
            pnltrial.Visible = False
            pnlver.Visible = False
            pnlext.Visible = False
            pnleval.Visible = False
            pnlbeta.Visible = False

            ' pnlcopy serves as the layout template: the chosen panel takes its top, height and
            ' width, sits 10 pixels from the left and is moved into Panel3.
            With pnl
                .Left = 10
                .Top = pnlcopy.Top
                .Height = pnlcopy.Height
                .Width = pnlcopy.Width
                .Parent = Me.Panel3
                .Visible = True
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub setup_window_old()
    End Sub

    ''' <summary>
    ''' With showtimer on, OK is disabled, numticks reset and the bar set to run 0 to 10; otherwise
    ''' OK is enabled at once and the bar hidden.
    ''' </summary>
    Private Sub set_timer()
        Try
            If showtimer = True Then
                btnok.Enabled = False
                tim.Interval = countdown
                prog.Visible = True
                prog.Value = 0
                prog.Maximum = 10
                numticks = 0
                tim.Start()
            Else
                btnok.Enabled = True
                prog.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnok_Click(sender As System.Object, e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Private Sub btnreg_Click(sender As System.Object, e As System.EventArgs) Handles btnreg.Click
        Try
            dbareg.ShowDialog()
            ' X keeps its mode after registration so the Extended Edition screen stays; every
            ' other mode is refreshed from regmode before the panels are rebuilt.
            If mode <> "X" Then mode = regmode
            setup_window()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The timer is not stopped here, so it keeps ticking after OK is enabled; the check against
    ''' Maximum keeps prog.Value within range as numticks grows past 10.
    ''' </summary>
    Private Sub tim_Tick(sender As System.Object, e As System.EventArgs) Handles tim.Tick
        Try
            numticks = numticks + 1
            ' On tick 10 numticks becomes 10, OK is enabled and the bar is hidden at the same
            ' time.
            btnok.Enabled = (numticks > 9)
            If numticks <= prog.Maximum Then
                prog.Value = numticks
            End If
            prog.Visible = numticks < 10
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btneula_Click(sender As System.Object, e As System.EventArgs) Handles btneula.Click
        Try
            dbalic.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The three purchase buttons on different panels share one handler.
    ''' </summary>
    Private Sub btnpurch_Click(sender As System.Object, e As System.EventArgs) Handles btnpurch.Click, btnpurch2.Click, btnpurch3.Click
        go_home("P")
    End Sub

    Private Sub btnweb_Click(sender As System.Object, e As System.EventArgs) Handles btnweb.Click
        go_home("H")
    End Sub

    Private Sub btnnew_Click(sender As System.Object, e As System.EventArgs) Handles btnnew.Click
        go_home("W")
    End Sub

    Private Sub btnevalX_Click(sender As System.Object, e As System.EventArgs) Handles btnevalX.Click
        show_help(521, Me)
    End Sub

    ''' <summary>
    ''' btneval and btneval3 open the same help topic.
    ''' </summary>
    Private Sub btneval_Click(sender As System.Object, e As System.EventArgs) Handles btneval3.Click, btneval.Click
        show_help(334, Me)
    End Sub

    Private Sub btnupd_Click(sender As System.Object, e As System.EventArgs) Handles btnupd.Click
        Try
            dbaver.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dbaabout2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing during the countdown is cancelled and set_timer restarts it from zero, e.g. a
        ' close at tick 5 starts the ten ticks over.
        If btnok.Enabled = False Then
            e.Cancel = True
            set_timer()
        End If
    End Sub

    Private Sub SetMode_unused()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    End Sub

    Private Sub btnupd_GotFocus(sender As Object, e As EventArgs) Handles btnupd.GotFocus
        ' Focus mimics the hover colour so keyboard users see which button is active; LostFocus
        ' restores a transparent background.
        btnupd.BackColor = btnupd.FlatAppearance.MouseOverBackColor
    End Sub

    Private Sub btnupd_LostFocus(sender As Object, e As EventArgs) Handles btnupd.LostFocus
        btnupd.BackColor = Color.Transparent
    End Sub

    Private Sub btneval11_Click(sender As Object, e As EventArgs) Handles btneval11.Click
        show_help(2457, Me)
    End Sub

    Private Sub UserButton2_Click(sender As Object, e As EventArgs) Handles btnv11trial.Click
        show_help(453, Me)
    End Sub
End Class
