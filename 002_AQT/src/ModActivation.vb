''' <summary>
''' Activation and License Server routines. Keys of the types "k" (main), "u" (edition upgrade) and
''' "v" (version upgrade) that need activation are activated by the aqtservice web service; the
''' activation codes it hands out are kept in the registry entries named by reg_get_regkey (KeyA,
''' KeyA2 ... KeyA20, KeyAU..., KeyAV...). A site License Server (LicenseServerAddress) decides
''' whether this user may run AQT at all. A stored code only counts once the service confirms it for
''' this machine: a service that refuses or cannot be reached means not activated, and a License
''' Server that refuses or cannot be reached means LicenseServerFail (Evaluation Mode).
''' </summary>
Module ModActivation

    ' Message of the administrator for a License Server that cannot be contacted (option
    ' LicenseServerMessage1, set by init_AQT). Empty means the program's own message.
    Public NOCONTACT2 As String = ""

    ' Activation codes are kept in up to this many registry entries per key type.
    Private Const MAX_ACTIVATION_CODES As Short = 20

    ' The service answers "OK " followed by the activation code when it activates a key; any other
    ' answer is its refusal.
    Private Const ACT_OK As String = "OK"

    ''' <summary>
    ''' Address of the web services. The activation service (aqtservice) comes from My.Settings; with
    ''' web_page the folder of the service is returned, which is what the browser is sent to. With
    ''' license_server the site License Server is returned: LicenseServerAddress (or
    ''' LicenseServerAddress2 when second_server), either a full URL or host[:port], or the
    ''' My.Settings address when none is set.
    ''' </summary>
    Public Function GetActivationURL(ByVal web_page As Boolean, ByVal license_server As Boolean, ByVal second_server As Boolean) As String
        Dim url As String
        Try
            If license_server Then
                Dim addr As String
                Dim usetls As Boolean
                If second_server Then
                    addr = opt.LicenseServerAddress2.value
                    usetls = opt.LicenseServer2UseTLS12.value
                Else
                    addr = opt.LicenseServerAddress.value
                    usetls = opt.LicenseServerUseTLS12.value
                End If
                addr = Trim(addr & "")
                If addr = "" Then Return My.Settings.aqtv11_LicenseServer_LicenseServer
                If InStr(addr, "://") > 0 Then Return addr
                Return IIf(usetls, "https://", "http://") & addr & "/LicenseServer/LicenseServer.asmx"
            End If

            url = My.Settings.Advanced_Query_Tool_v9_aqtservice_aqtserv
            If web_page Then
                url = Left(url, InStrRev(url, "/"))
            End If
            Return url
        Catch ex As Exception
            err_msg_simple("GetActivationURL", ex.Message, "")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Sets the proxy of the options (ActivationProxy, ActivationProxyCredentials as
    ''' "user;password;domain") on a web-service client, the way the update check does.
    ''' </summary>
    Friend Sub set_activation_proxy(ByVal svc As System.Web.Services.Protocols.SoapHttpClientProtocol)
        If opt.activation_proxy.value = "" Then Exit Sub
        Dim myproxy As New System.Net.WebProxy(opt.activation_proxy.value, False)
        If opt.activation_proxy_credentials.value <> "" Then
            Dim vv As Collection
            Dim uid As String = ""
            Dim pwd As String = ""
            Dim dom As String = ""
            vv = splitup_line_coll(opt.activation_proxy_credentials.value, ";", True, False, False, "", False, False, False, False, False, False, False, False)
            If vv.Count > 0 Then uid = vv(1)
            If vv.Count > 1 Then
                pwd = vv(2)
                If Left(pwd, 1) = "*" Or Left(pwd, 1) = "@" Or Left(pwd, 1) = "$" Or Left(pwd, 1) = "#" Then pwd = do_dec(vv(2))
            End If
            If vv.Count > 2 Then dom = vv(3)
            myproxy.Credentials = New System.Net.NetworkCredential(uid, pwd, dom)
        End If
        svc.Proxy = myproxy
    End Sub

    ''' <summary>
    ''' A client of the activation service, set to the address of GetActivationURL, the proxy of the
    ''' options and a 10 second timeout.
    ''' </summary>
    Friend Function new_activation_service() As aqtservice.aqtserv
        Dim svc As New aqtservice.aqtserv
        svc.Url = GetActivationURL(False, False, False)
        svc.Timeout = 10000
        set_activation_proxy(svc)
        Return svc
    End Function

    ''' <summary>
    ''' The registered name, key and hash held for a key type ("k", "u" or "v").
    ''' </summary>
    Private Sub get_key_parts(ByVal keytype As String, ByRef rname As String, ByRef rkey As String, ByRef rhash As String)
        Select Case LCase(keytype)
            Case "u"
                rname = regnameU
                rkey = regkeyU
                rhash = reghashU
            Case "v"
                rname = regnameV
                rkey = regkeyV
                rhash = reghashV
            Case Else
                rname = regname
                rkey = regkey
                rhash = reghash
        End Select
        rname = rname & ""
        rkey = rkey & ""
        rhash = rhash & ""
    End Sub

    ''' <summary>
    ''' True when the key was issued on or after the start of activation (v9, 1 March 2010), so that
    ''' it needs activation although its type letter is not one of the activation types.
    ''' </summary>
    Public Function check_activation_date(ByVal reghash As String) As Boolean
        If reghash = "" Then Return False
        Return check_v9date(reghash)
    End Function

    ''' <summary>
    ''' The activation code stored in entry keyseq (1 to 20) of a key type, or "".
    ''' </summary>
    Public Function reg_get_activation_code(ByVal keytype As String, ByVal keyseq As Short) As String
        Dim entry As String = reg_get_regkey(keytype, keyseq)
        If entry = "" Then Return ""
        Return Get_Registration_Key(entry, False, False) & ""
    End Function

    ''' <summary>
    ''' True when an activation code is stored for the key type on this machine.
    ''' </summary>
    Public Function reg_has_activation_code(ByVal keytype As String) As Boolean
        Dim i As Short
        For i = 1 To MAX_ACTIVATION_CODES
            If reg_get_activation_code(keytype, i) <> "" Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Deletes every activation code stored for the key type.
    ''' </summary>
    Public Sub reg_del_activation_code_all(ByVal keytype As String)
        Dim i As Short
        Dim entry As String
        For i = 1 To MAX_ACTIVATION_CODES
            entry = reg_get_regkey(keytype, i)
            If entry <> "" Then
                If Get_Registration_Key(entry, True, False) <> "" Then Delete_Registration_Key(entry)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps an activation code in the first free entry of the key type.
    ''' </summary>
    Private Sub reg_save_activation_code(ByVal keytype As String, ByVal actcode As String)
        Dim i As Short
        For i = 1 To MAX_ACTIVATION_CODES
            If reg_get_activation_code(keytype, i) = "" Then
                Save_Registration_Key(reg_get_regkey(keytype, i), actcode)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The number part of the Windows SID of the user, with dots for the dashes ("" when there is
    ''' none).
    ''' </summary>
    Public Function reg_get_user_uniqueid_sid() As String
        Dim sid As String = Get_User_SID() & ""
        If sid = "" Then Return ""
        If UCase(Left(sid, 2)) = "S-" Then sid = Mid(sid, 3)
        Return Replace(sid, "-", ".")
    End Function

    ''' <summary>
    ''' The id that the services know this user on this machine by: the SID based id, or machine and
    ''' user name where there is no SID.
    ''' </summary>
    Public Function reg_get_user_uniqueid_current() As String
        Dim id As String = reg_get_user_uniqueid_sid()
        If id <> "" Then Return id
        Return LCase(get_host_name() & "\" & text_after_last(My.User.Name & "", "\"))
    End Function

    ''' <summary>
    ''' Every id this user can be known by (SID based, then machine and user name).
    ''' </summary>
    Public Function reg_get_user_uniqueids(ByVal include_all As Boolean) As Collection
        Dim ids As New Collection
        Dim sidid As String = reg_get_user_uniqueid_sid()
        If sidid <> "" Then ids.Add(sidid)
        If include_all Or sidid = "" Then
            ids.Add(LCase(get_host_name() & "\" & text_after_last(My.User.Name & "", "\")))
        End If
        Return ids
    End Function

    ''' <summary>
    ''' The hash part of a full key (two characters at the start of each of the five groups, see
    ''' reg_full_key).
    ''' </summary>
    Private Function hash_of_full_key(ByVal fullkey As String) As String
        Dim h As String = ""
        Dim g As String
        For Each g In Split(fullkey & "", "-")
            h &= Left(g, 2)
        Next
        Return h
    End Function

    ''' <summary>
    ''' Asks the activation service whether it holds the activation of this key for this user and
    ''' machine under the code given (or the first stored code). act_flag tells whether the service
    ''' answered. A refusal, an unknown code or no answer give False.
    ''' </summary>
    Public Function reg_is_activation_key_ok(ByVal rkey As String, ByVal rhash As String, ByVal keytype As String, ByRef act_flag As Boolean, ByVal actcode As String) As Boolean
        act_flag = False
        Try
            If rkey & "" = "" Or rhash & "" = "" Then Return False
            If actcode & "" = "" Then actcode = reg_get_activation_code(keytype, 1)
            If actcode = "" Then Return False

            Dim userid As String = reg_get_user_uniqueid_current()
            Dim svc As aqtservice.aqtserv = new_activation_service()
            Dim answer As String = svc.GetActivations(reg_full_key(rkey, rhash), userid) & ""
            act_flag = True
            ' One activation a line: user id, machine and activation code, tab-separated.
            Dim ln As String
            For Each ln In Split(Replace(answer, vbCr, ""), vbLf)
                Dim f() As String = Split(ln, vbTab)
                If UBound(f) >= 2 Then
                    If f(0) = userid And f(2) = actcode Then Return True
                End If
            Next
        Catch ex As Exception
            If dbug Then mod_trace("reg_is_activation_key_ok", ex.Message, "", "", "", "", "", "", "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when the key is activated on this machine: it is not an evaluation key, an activation
    ''' code is stored for it and the activation service confirms that code. The service's error,
    ''' if any, is left in exceptionmsg.
    ''' </summary>
    Public Function reg_check_activation(ByVal rname As String, ByVal rkey As String, ByVal rhash As String, ByVal keytype As String, ByVal uname As String, ByVal comments As String, ByVal do_activate As Boolean, ByVal showmsg As Boolean, ByVal showerr As Boolean, ByRef exceptionmsg As String, ByVal quiet As Boolean) As Boolean
        Try
            rname = rname & ""
            rkey = rkey & ""
            rhash = rhash & ""
            If rname = "" Or rkey = "" Or rhash = "" Then Return False
            If is_eval_license(rname, rkey) Then Return False

            If Not reg_has_activation_code(keytype) Then
                If Not do_activate Then Return False
                If reg_activate_one(keytype, uname, comments, showmsg, showerr) = "" Then Return False
            End If

            Dim answered As Boolean
            Return reg_is_activation_key_ok(rkey, rhash, keytype, answered, "")
        Catch ex As Exception
            exceptionmsg = ex.Message
            If Not quiet Then err_msg_simple("reg_check_activation", ex.Message, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks the activation service to activate the key of one type for this user. Returns the
    ''' activation code it hands out (then also stored), or "" when it refuses or cannot be reached;
    ''' the refusal is shown when showerr is set.
    ''' </summary>
    Public Function reg_activate_one(ByVal keytype As String, ByVal uname As String, ByVal comments As String, ByVal showmsg As Boolean, ByVal showerr As Boolean) As String
        Dim rname As String = ""
        Dim rkey As String = ""
        Dim rhash As String = ""
        Dim answer As String = ""
        Dim why As String = ""

        get_key_parts(keytype, rname, rkey, rhash)
        If rname = "" Or rkey = "" Or rhash = "" Then Return ""
        If is_eval_license(rname, rkey) Then Return ""

        Try
            Dim svc As aqtservice.aqtserv = new_activation_service()
            answer = svc.Activate(reg_full_key(rkey, rhash), rname, reg_get_user_uniqueid_current(), get_host_name(), concat(uname, comments, " "), AQT_Version(True)) & ""
            If Left(answer, Len(ACT_OK) + 1) = ACT_OK & " " Then
                Dim actcode As String = Trim(Mid(answer, Len(ACT_OK) + 2))
                If actcode <> "" Then
                    reg_save_activation_code(keytype, actcode)
                    If showmsg And Not batchmode Then MsgBox("Your " & get_lic_type2(rhash) & " license has been activated.", MsgBoxStyle.Information, "AQT Licensing")
                    Return actcode
                End If
            End If
            why = answer
        Catch ex As Exception
            why = "The activation server could not be contacted (" & ex.Message & ")"
        End Try

        If dbug Then mod_trace("Activate", keytype, why, "", "", "", "", "", "")
        If showerr Then
            Dim msg As String = "Your " & get_lic_type2(rhash) & " license could not be activated." & vbCrLf & why
            If batchmode Then
                batch_message(msg, "")
            Else
                MsgBox(msg, MsgBoxStyle.Exclamation, "AQT Licensing")
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Activates every key of this user that needs activation and has none stored. Keys that need
    ''' a licence check go into ncollreg (full key, user id) for the usage report of the start-up;
    ''' ncollreg is created when Nothing. actpass is the License Server key: a key that the License
    ''' Server manages is not activated here.
    ''' </summary>
    Public Sub reg_activation_licenses_if_required(ByVal uname As String, ByVal comments As String, ByVal silent As Boolean, ByVal showmsg As Boolean, ByVal showerr As Boolean, ByRef ncollreg As Collection, ByVal actpass As String)
        Dim keytype As String
        Dim rname As String = ""
        Dim rkey As String = ""
        Dim rhash As String = ""
        Dim lsk1 As String = ""
        Dim lsk2 As String = ""

        Try
            If actpass <> "" Then getchars(actpass, lsk1, lsk2)
            For Each keytype In New String() {"k", "u", "v"}
                get_key_parts(keytype, rname, rkey, rhash)
                If rname = "" Or rkey = "" Or rhash = "" Then Continue For
                If is_eval_license(rname, rkey) Then Continue For

                If key_requires_licensecheck(rhash) Then
                    If ncollreg Is Nothing Then ncollreg = New Collection
                    ncollreg.Add(New twovals(reg_full_key(rkey, rhash), reg_get_user_uniqueid_current()))
                End If

                If lsk2 <> "" And lsk2 = rhash Then Continue For
                If Not key_requires_activation(rhash) Then Continue For
                If reg_has_activation_code(keytype) Then Continue For

                reg_activate_one(keytype, uname, comments, showmsg And Not silent, showerr)
            Next
        Catch ex As Exception
            err_msg_simple("reg_activation_licenses_if_required", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the activation service to drop the activation of one key (fullkey, of type keytype) for
    ''' this user. Shows the answer when showmsg is set; True when the service confirms. The stored
    ''' codes are left to the caller.
    ''' </summary>
    Public Function reg_deactivate_one(ByVal rname As String, ByVal uname As String, ByVal keytype As String, ByVal actcode As String, ByVal username As String, ByVal comments As String, ByVal showmsg As Boolean, ByVal fullkey As String) As Boolean
        Dim answer As String
        Dim done As Boolean = False
        Try
            If fullkey = "" Then
                Dim rn As String = ""
                Dim rk As String = ""
                Dim rh As String = ""
                get_key_parts(keytype, rn, rk, rh)
                If rk = "" Or rh = "" Then Return False
                fullkey = reg_full_key(rk, rh)
            End If
            Dim svc As aqtservice.aqtserv = new_activation_service()
            answer = svc.DeActivate(fullkey, reg_get_user_uniqueid_current(), get_host_name(), concat(concat(username, uname, " "), comments, " ")) & ""
            If answer = "" Or answer = ACT_OK Or Left(answer, Len(ACT_OK) + 1) = ACT_OK & " " Then
                answer = "The license has been deactivated."
                done = True
            End If
        Catch ex As Exception
            answer = "The activation server could not be contacted (" & ex.Message & ")"
        End Try
        If dbug Then mod_trace("DeActivate", keytype, answer, "", "", "", "", "", "")
        If showmsg Then
            If batchmode Then
                batch_message(answer, "")
            Else
                MsgBox(answer, IIf(done, MsgBoxStyle.Information, MsgBoxStyle.Exclamation), "AQT Licensing")
            End If
        End If
        Return done
    End Function

    ''' <summary>
    ''' Deactivates every key with a stored activation code, or only those of keytype when it is
    ''' "k", "u" or "v".
    ''' </summary>
    Public Sub reg_deactivate_all(ByVal uname As String, ByVal comments As String, ByVal showmsg As Boolean, ByVal keytype As String)
        Dim kt As String
        Dim rname As String = ""
        Dim rkey As String = ""
        Dim rhash As String = ""
        Dim only As String = LCase(keytype & "")
        If only <> "k" And only <> "u" And only <> "v" Then only = ""
        For Each kt In New String() {"k", "u", "v"}
            If only <> "" And kt <> only Then Continue For
            If Not reg_has_activation_code(kt) Then Continue For
            get_key_parts(kt, rname, rkey, rhash)
            If rkey = "" Or rhash = "" Then Continue For
            reg_deactivate_one(rname, uname, kt, reg_get_activation_code(kt, 1), "", comments, showmsg, reg_full_key(rkey, rhash))
        Next
    End Sub

    ''' <summary>
    ''' For a key licensed up to v10, asks the activation service for the v11 upgrade code of the
    ''' key (fullkey as reg_full_key gives it). A code is kept (v11UpgCode) only when it is the one
    ''' for the key's hash (check_v11_upgrade_code).
    ''' </summary>
    Public Sub CheckForUpgradeCode(ByVal fullkey As String)
        Try
            If fullkey = "" Then Exit Sub
            Dim svc As aqtservice.aqtserv = new_activation_service()
            Dim upgcode As String = Trim(svc.GetUpgradeCode(fullkey) & "")
            If upgcode = "" Then Exit Sub
            If check_v11_upgrade_code(hash_of_full_key(fullkey), upgcode) Then
                regv11upg = upgcode
                Save_Registration_Key("v11UpgCode", upgcode)
            End If
        Catch ex As Exception
            If dbug Then mod_trace("CheckForUpgradeCode", ex.Message, "", "", "", "", "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Reports the use of a key (fullkey, userid) to the activation service on a background thread.
    ''' A successful contact is kept as Register/LastContact, which the start-up reads to space the
    ''' reports ContactPeriod days apart.
    ''' </summary>
    Public Sub DoAQTUseRunThread(ByVal aservice As aqtservice.aqtserv, ByVal fullkey As String, ByVal userid As String)
        Try
            Dim t As New System.Threading.Thread(Sub() DoAQTUse(aservice, fullkey, userid))
            t.IsBackground = True
            t.Start()
        Catch ex As Exception
            err_msg_simple("DoAQTUseRunThread", ex.Message, "")
        End Try
    End Sub

    Private Sub DoAQTUse(ByVal aservice As aqtservice.aqtserv, ByVal fullkey As String, ByVal userid As String)
        Try
            aservice.Url = GetActivationURL(False, False, False)
            aservice.Timeout = 10000
            set_activation_proxy(aservice)
            aservice.aqtuse(fullkey, userid, AQT_Version(True))
            Save_Setting("Register", "LastContact", Format(Now, "yyyy-MM-dd HH:mm:ss"), False, False, False)
        Catch ex As Exception
            If dbug Then mod_trace("AQTUse", ex.Message, "", "", "", "", "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The License Server check. With no LicenseServerAddress nothing is checked. Otherwise the
    ''' License Server (then LicenseServerAddress2) is asked whether this user may run AQT; unless it
    ''' answers "OK", LicenseServerFail is set (LicenseServerTimeout too when it could not be
    ''' reached) and the licensed state is recomputed, which runs AQT in Evaluation Mode. At
    ''' start-up the evaluation screen tells the user; later checks show the message here.
    ''' </summary>
    Public Sub CheckLicenseServerAll(ByVal showmsg As Boolean, ByVal startup As Boolean, ByVal retry As Boolean)
        Dim answer As String = ""
        Dim granted As Boolean = False
        Dim contacted As Boolean = False
        Dim wasfail As Boolean = LicenseServerFail

        Try
            If opt.LicenseServerAddress.value = "" Then
                LicenseServerFail = False
                LicenseServerTimeout = False
                Exit Sub
            End If

            Dim lskey As String = opt.LicenseServerRegKey.value
            If lskey = "" Then lskey = GetLSRegKey()
            LicenseServerLastAttempt = Now

            Dim second As Boolean
            For Each second In New Boolean() {False, True}
                If second And opt.LicenseServerAddress2.value = "" Then Exit For
                Try
                    Dim svc As New LicenseServer.LicenseServer
                    svc.Url = GetActivationURL(False, True, second)
                    svc.Timeout = opt.LicenseServerTimeout.value
                    answer = svc.LicenseUseRequest(lskey, reg_get_user_uniqueid_current(), get_host_name(), AQT_Version(True)) & ""
                    contacted = True
                    granted = (Trim(answer) = ACT_OK)
                    Exit For
                Catch wex As System.Net.WebException
                    answer = wex.Message
                Catch ex As Exception
                    answer = ex.Message
                    contacted = True
                    Exit For
                End Try
            Next
        Catch ex As Exception
            answer = ex.Message
        End Try

        LicenseServerTimeout = Not contacted
        LicenseServerFail = Not granted
        If dbug Then mod_trace("CheckLicenseServer", IIf(granted, "granted", "refused"), answer, "", "", "", "", "", "")
        If LicenseServerFail <> wasfail Or LicenseServerFail Then Set_Licensed_State(False)

        If LicenseServerFail And showmsg And Not startup And Not batchmode Then
            Dim msg As String
            If LicenseServerTimeout And NOCONTACT2 <> "" Then
                msg = NOCONTACT2
            Else
                msg = "The License Server " & IIf(LicenseServerTimeout, "could not be contacted", "has denied your request to run AQT") & ". As a result, AQT will run in Evaluation Mode."
            End If
            MsgBox(msg, MsgBoxStyle.Exclamation, "AQT License Server")
        End If
    End Sub

End Module
