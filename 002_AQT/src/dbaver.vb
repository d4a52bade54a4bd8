''' <summary>
''' Form that checks for a newer application version without blocking the UI, and reports the
''' result. The Load handler prepares the controls, starts Timer1 and launches checkver on a
''' background thread. The worker fills dataout and vercheckmsg. Timer1_Tick animates the progress
''' bar, polls the thread and reads that shared state once the thread is no longer alive.
''' check_version then decides whether the installed build is current, and EndCheck closes out the
''' wait on every finishing path, including cancel.
''' </summary>
Public Class dbaver

    Dim aqtserv As New aqtservice.aqtserv

    Private objThreadQuery As System.Threading.Thread
    ''' <summary>
    ''' Result written by the worker thread. Nothing means the call failed or has not yet returned,
    ''' and the tick handler reports that as a contact failure.
    ''' </summary>
    Dim dataout As aqtservice.versionout = Nothing
    ''' <summary>
    ''' Exception text captured by the worker and appended to the contact-failure message.
    ''' </summary>
    Private vercheckmsg As String

    Private Sub dbaver_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            set_backcolor(Me, Nothing)

            pg.Style = ProgressBarStyle.Blocks
            vercheckmsg = ""
            btnok.Enabled = False
            btncan.Visible = True
            ' The installed version is shown from Major, Minor and Build only; the revision part
            ' is ignored, as it is in check_version.
            txtver.Text = "AQT v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
            txtcurr.Text = ""

            lblmsg.Text = "AQT is checking to see if a newer version is available - please wait"

            setup_flat_button(btnnew, "quest24")
            setup_flat_button(btndown, "download")

            pg.Maximum = 100
            pg.Visible = True
            Me.Show()
            Timer1.Interval = 100
            Timer1.Start()
            CheckVerRunThread()
        Catch webEx As Net.WebException
            lblmsg.Text = "Unable to contact the Zalvitra website. Please try later."
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the installed version is equal to or newer than latest_version, and False
    ''' when latest is higher. Parts are compared in order, and the first difference decides. For
    ''' example, installed 3.2.5 against "3.3.0" gives minor 3 &gt; 2, so False. Input with fewer
    ''' than three dot-separated parts also returns False, which the caller shows as a newer version
    ''' being available.
    ''' </summary>
    Public Function check_version(latest_version As String) As Boolean
        Dim v As String
        Dim vv As Collection
        Dim vmajor, vminor, vbuild As Integer
        v = latest_version
        vv = splitup_line_coll(v, ".", True, False, False, "", False, False, False, False, False, False, False, False)

        If vv.Count < 3 Then
            Return False
        End If

        ' The collection is 1-based. Val turns a non-numeric part into 0.
        vmajor = CInt(Val(vv(1)))
        vminor = CInt(Val(vv(2)))
        vbuild = CInt(Val(vv(3)))

        If vmajor > My.Application.Info.Version.Major Then
            Return False
        ElseIf vmajor < My.Application.Info.Version.Major Then
            Return True
        End If

        If vminor > My.Application.Info.Version.Minor Then
            Return False
        ElseIf vminor < My.Application.Info.Version.Minor Then
            Return True
        End If

        If vbuild > My.Application.Info.Version.Build Then
            Return False
        ElseIf vbuild < My.Application.Info.Version.Build Then
            Return True
        End If

        Return True

    End Function

    Private Sub btnok_Click(sender As System.Object, e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub

    Public Sub ProcessResponse(ByVal sender As Object, ByVal completed As aqtservice.checkCurrentVersionCompletedEventArgs)
    End Sub

    Private Sub btncan_Click(sender As System.Object, e As System.EventArgs) Handles btncan.Click
        Try
            If Not objThreadQuery Is Nothing Then
                objThreadQuery.Abort()
                lblmsg.Text = "Request cancelled"
                EndCheck()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shared by the cancel, normal-completion and error paths. It stops polling, removes the wait
    ''' controls and lets the user close the form.
    ''' </summary>
    Public Sub EndCheck()
        Timer1.Stop()
        pg.Visible = False
        btncan.Visible = False
        btnok.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            DoEvents()
            ' At 100 ms per tick and a maximum of 100, the bar wraps back to its minimum about
            ' every ten seconds, so it loops for as long as the check takes.
            If pg.Value = pg.Maximum Then pg.Value = pg.Minimum

            pg.Value = pg.Value + 1

            If Not objThreadQuery Is Nothing Then
                ' dataout is read only after the worker has finished, so the tick never looks at a
                ' result that is still being written.
                If Not objThreadQuery.IsAlive Then
                    pg.Visible = False
                    If dataout Is Nothing Then
                        lblmsg.Text = "Unable to contact the Zalvitra website. " & vercheckmsg & vbCrLf & "Please try later."
                    Else
                        ' Success requires an empty response_text and a non-empty currentversion.
                        ' Any other combination is treated as a server-side error, and
                        ' response_text is traced only in debug mode.
                        If dataout.response_text = "" And dataout.currentversion <> "" Then
                            txtcurr.Text = "AQT v" & dataout.currentversion
                            If check_version(dataout.currentversion) Then
                                lblmsg.Text = "Your version of AQT is up to date"
                            Else
                                lblmsg.Text = "A newer version of AQT is available. Click on What's New to see what is new in this release, or Download to go our Download page."
                                btnnew.Visible = True
                                btndown.Visible = True
                            End If
                        Else
                            lblmsg.Text = "Processing error. Please try later."
                            If dbug Then
                                mod_trace("VersionCheck", dataout.response_text, "", "", "", "", "", "", "")
                            End If
                        End If
                    End If
                    EndCheck()
                End If
            End If
        Catch ex As Exception
            lblmsg.Text = "Processing error. Please try later."
            If dbug Then
                mod_trace("Timer1_Tick", ex.Message, "", "", "", "", "", "", "")
            End If
            EndCheck()
        End Try
    End Sub

    Private Sub CheckVerRunThread()
        Try
            objThreadQuery = New System.Threading.Thread(AddressOf checkver)
            ' A background thread does not keep the process alive if the application exits while
            ' the request is pending.
            objThreadQuery.IsBackground = True
            objThreadQuery.Start()

        Catch ex As Exception
            err_msg_simple("CheckVerRunThread", Err.Description, "")
            Exit Sub
        End Try

    End Sub
    Public Sub checkver()
        Dim myproxy As System.Net.WebProxy
        Dim ck As New aqtservice.versionin

        Try
            ' Runs on the worker thread. Controls are not touched here; the outcome is left in
            ' dataout and vercheckmsg for Timer1_Tick.
            vercheckmsg = ""

            ck.userkey = reg_get_user_uniqueid_current()
            ck.regname = regname
            ck.regkey = reghash
            ck.machinename = get_host_name()
            ck.aqtversion = AQT_Version(True)

            ' The web service call times out after 10000 ms, that is ten seconds.
            aqtserv.Timeout = 10000
            ' Cleared before the call so that a failure cannot leave an earlier result in place.
            dataout = Nothing
            If opt.activation_proxy.value <> "" Then
                myproxy = New System.Net.WebProxy(opt.activation_proxy.value, False)

                If opt.activation_proxy_credentials.value <> "" Then
                    Dim vv As Collection
                    Dim uid As String = ""
                    Dim pwd As String = ""
                    Dim disp As String = ""
                    ' The credentials option is split on semicolons into user;password;domain.
                    ' Missing trailing fields stay empty strings.
                    vv = splitup_line_coll(opt.activation_proxy_credentials.value, ";", True, False, False, "", False, False, False, False, False, False, False, False)
                    If vv.Count > 0 Then uid = vv(1)
                    If vv.Count > 1 Then
                        pwd = vv(2)
                        ' A password beginning with *, @, $ or # is passed through do_dec before
                        ' use. Any other password is used as typed.
                        If Microsoft.VisualBasic.Left(pwd, 1) = "*" Or Microsoft.VisualBasic.Left(pwd, 1) = "@" Or Microsoft.VisualBasic.Left(pwd, 1) = "$" Or Microsoft.VisualBasic.Left(pwd, 1) = "#" Then pwd = do_dec(vv(2))
                    End If
                    If vv.Count > 2 Then disp = vv(3)
                    ' The third field becomes the credential's domain.
                    myproxy.Credentials = New System.Net.NetworkCredential(uid, pwd, disp)
                End If
                aqtserv.Proxy = myproxy
            End If

            ' The endpoint URL is set on every run, just before the call.
            aqtserv.Url = GetActivationURL(False, False, False)
            dataout = aqtserv.checkCurrentVersion(ck)
        Catch ex As Exception
            dataout = Nothing
            vercheckmsg = ex.Message
        End Try

    End Sub

    Private Sub btnnew_Click(sender As System.Object, e As System.EventArgs) Handles btnnew.Click
        go_home("W")
    End Sub

    Private Sub btndown_Click(sender As System.Object, e As System.EventArgs) Handles btndown.Click
        go_home("D")
    End Sub

End Class
