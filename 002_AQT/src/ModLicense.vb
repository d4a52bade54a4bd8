Option Strict Off
Option Explicit On

''' <summary>
''' Licensing state lives in module-level globals. The main key (no suffix), edition upgrade (U) and
''' version upgrade (V) each have name, hash, key, carry, start and activation fields. check_reg
''' reads the names and hashes that check_stuff loads.
''' </summary>
Module ModLicense

	Public regtype As String
	Public regmode As String
    Public LicenseServerFail As Boolean
    Public LicenseServerTimeout As Boolean
    Public LicenseServerLastAttempt As Date
    Public regname As String
    Public regnameU As String
    Public regnameV As String
    Public reghash As String
    Public reghashU As String
    Public reghashV As String
    ' Unique registration key that relates to this user
    Public regkey As String
    Public regkeyU As String
    Public regkeyV As String
    Public regv11upg As String
    Public reg_trial_expiry_date As Date
	Public version_trial_expired As Boolean
	Public regkey_expired As Boolean
	Public regkeyU_expired As Boolean
	Public regkeyV_expired As Boolean
	Public regkeyA As Boolean
	Public regkeyUA As Boolean
	Public regkeyVA As Boolean

    ' Registration key
    Public regkey1 As String = "MhTrDZsaWplOy"
    ' Registration key
    Public regkey2 As String = "0123456789-"

	Public regtdays As Short
	Public regdate As Integer
	Public reg_start_date As String

	' used to determine which part of full key to put in which file (UPG0XXXX)
	Public regstartkeyU As Double
	Public regstartkey As Double
	Public regstartkeyV As Double
	' used to determines security code for splitting key
	Public regcarryU As Double
	Public regcarry As Double
	Public regcarryV As Double

	Public part1V As Double
	Public part1U As Double
	Public part1 As Double
	Public part2 As Double
    Public part2U As Double
    Public part2V As Double

    Friend Sub check_reg()

        Dim regvalues As New Collection 'filenames/sequence

        On Error GoTo err_check_reg

        Dim key As String
        Dim nam As String
        Dim matches As Boolean
        Dim mseq As Integer
        Dim holdexception As String
        Dim WPS As Boolean

        key = ""
        nam = ""
        matches = 0
        mseq = 0
        holdexception = ""
        WPS = False

        ' get encrypted master key from registry
        key = Get_Setting("Register", "Key", "", False, False)
        ' get master registered name
        nam = Get_Setting("Register", "Name", "", False, False)

        ' check to see if key is valid
        If Len(key) > 3 And Len(nam) > 3 Then
            matches = (encrypt_key(key) = gen_key(nam, ""))
            If matches Then regtype = "R"
        Else
            matches = False
            regtype = "F"
        End If

        ' A name/hash mismatch sets a carry value outside the accepted ones (0 or 19 main, 7
        ' edition upgrade, 51 version upgrade), so that key is rejected further down.
        If Not check_user_hash(regname, reghash) Then regcarry = 559
        If Not check_user_hash(regnameU, reghashU) Then regcarryU = 349
        If Not check_user_hash(regnameV, reghashV) Then regcarryV = 9721

        ' An expired main key is replaced by an evaluation key dated 29 days back.
        If regkey_expired Then
            set_trial_days(29, "")
            regkey_expired = False
        End If

        ' if reg key in the mainfile
        If regkey <> "" And Not regkey_expired Then
            regtype = "R"
            GoTo CheckReg_2
        End If


        If regkey = "" Or Len(regkey) < 19 Then
            regtype = "N"
            get_trial_days(False)
        Else
            regtype = "F"
        End If


        opt.maxrows.value = 50
        opt.maxcol.value = 200


CheckReg_2:
        gen_key(regname, "")
        If regtype = "R" Then
            Dim chk As Boolean = False
            ' Standard keys, or keys without a hash, need carry 0 or 19, and Extended keys need
            ' 19. Otherwise the main key is dropped and regtype becomes "F".
            Select Case get_lic_type(reghash)
                Case "s", ""
                    If regcarry = 0 Or regcarry = 19 Then chk = True
                Case "x"
                    If regcarry = 19 Then chk = True
            End Select
            If Not chk Then
                regkey = ""
                regtype = "F"
            End If
        End If
        If regkeyU <> "" Then
            ' user has upgraded
            If regcarryU = 7 Then
                If regtype = "R" Then
                    regtype = "X"
                    WPS = True
                End If
            Else
                regnameU = ""
                reghashU = ""
                regkeyU = ""
            End If
        End If

        If regkeyV <> "" Then
            ' user has upgraded
            If regcarryV = 51 Then
            Else
                regnameV = ""
                reghashV = ""
                regkeyV = ""
            End If
        End If

        If dbug Then mod_trace("CheckReg", "", "", "", "", "", "", "", "")

        holdexception = ""
        regkeyA = reg_check_activation(regname, regkey, reghash, "k", "", "", False, False, False, holdexception, True)
        regkeyUA = reg_check_activation(regnameU, regkeyU, reghashU, "u", "", "", False, False, False, holdexception, True)
        regkeyVA = reg_check_activation(regnameV, regkeyV, reghashV, "v", "", "", False, False, False, holdexception, True)

        ' This first pass makes regtype and regmode current before trial days and sample data. The
        ' state is computed again after the upgrade-code search below.
        Set_Licensed_State(False)

        If regtype = "F" Then get_trial_days(False)

        If regtype = "N" Then
            create_sample_database(False)
            init_newuser()
        Else
            ' check if mainfile already there otherwise create it
            If FirstTimeAQTRun Then
                create_sample_database(False)
                init_newuser()
            End If
        End If

        ' check for a v11 upgrade code
        If (regtype = "R" Or regtype = "X" Or regmode = "VE") And opt.CheckForUpgCode.value Then
            Dim regvalues_u As New Collection
            Dim mainkey As Boolean = False
            Dim islicensedforthisversion As Boolean

            If reghash <> "" Then
                If Is_Licensed_for_this_version(reghash, islicensedforthisversion) Then mainkey = True
                ' Only keys dated for v10, but not for v11, are offered to the upgrade-code
                ' search.
                If islicensedforthisversion Then regvalues_u.Add(reg_full_key(regkey, reghash))
            End If

            If WPS And reghashU <> "" Then
                If Is_Licensed_for_this_version(reghashU, islicensedforthisversion) Then mainkey = True
                If islicensedforthisversion Then regvalues_u.Add(reg_full_key(regkeyU, reghashU))
            End If

            If regnameV <> "" And regcarryV = 51 And Not regkeyV_expired Then
                If Is_Licensed_for_this_version(reghashV, islicensedforthisversion) Then mainkey = True
                If islicensedforthisversion Then regvalues_u.Add(reg_full_key(regkeyV, reghashV))
            End If

            ' The search runs only when no key is licensed for this version and no upgrade code is
            ' stored. Each candidate is tried only while regv11upg is still empty.
            If Not mainkey And regv11upg = "" Then

                regv11upg = ""
                For Each reghash_t As String In regvalues_u
                    If regv11upg = "" Then
                        CheckForUpgradeCode(reghash_t)
                    End If
                Next

            End If



        End If

        Set_Licensed_State(False)
        startupmsg = regmsg()

        ' Whatever the earlier steps set, an unlicensed result always ends at 50 rows with extra
        ' rows disabled.
        If Not IsLicensed() Then
            opt.allow_more_rows.value = False
            opt.maxrows.value = 50
        End If


        Exit Sub
' Errors are only reported. The globals keep the values reached before the failure.
err_check_reg:
        Dim msgstring As String = "Error in check_reg: " & Err.Description
        err_msg(msgstring)
    End Sub

    Friend Sub check_stuff()

        ' read entries in registry
        regname = Get_Registration_Key("Name4", False, False)
        regnameU = Get_Registration_Key("NameU", False, False)
        regnameV = Get_Registration_Key("NameV", False, False)
        regv11upg = Get_Registration_Key("v11UpgCode", False, False)
        reghash = Get_Registration_Key("Keyh", False, False)
        reghashU = Get_Registration_Key("KeyhU", False, False)
        reghashV = Get_Registration_Key("KeyhV", False, False)


        ' determine if key requires activation (also used as a check if valid key)
        Dim kt As String = LCase(Mid$(reghash, 4, 1))
        If kt = "" Then kt = "k"
        check_key_expiry(regname, kt, reghash, reg_trial_expiry_date, True, False)
        check_key_expiry(regnameU, "u", reghashU, #1/1/2007#, True, False)
        check_key_expiry(regnameV, "v", reghashV, #1/1/2007#, True, False)

        Dim keycode As String
        ' calculate regstartkey which determines which part of the key is stored in a_m and which in KeyV
        keycode = Trim(UCase(Replace(regname, " ", "")))
        ' Name plus hash shorter than 5 characters falls back to a fixed string. Longer than 20
        ' keeps the last 20; otherwise the text is repeated four times to reach at least 20. The
        ' sum below is each of the first 20 character codes times its position.
        keycode = keycode & UCase(reghash)
        ' pad key to min 5 chars
        If Len(keycode) < 5 Then
            keycode = "GetData"
        End If
        If Len(keycode) > 20 Then
            keycode = Right(keycode, 20)
        Else
            keycode = keycode & keycode & keycode & keycode
        End If
        ' create starting value for migration check (v8, v9, v10, v11)
        regstartkey = 0
        Dim i As Short
        If Len(keycode) < 20 Then Exit Sub
        For i = 1 To 20
            regstartkey = regstartkey + Asc(Mid$(keycode, i, 1)) * i
        Next i

        ' calculate regstartkey which determines which part of the key is stored in a_m and which in KeyV
        keycode = Trim(UCase(Replace(regnameU, " ", "")))
        keycode = keycode & UCase(reghashU)
        ' pad key to min 5 chars
        If Len(keycode) < 5 Then
            keycode = "Fred"
        End If
        If Len(keycode) > 20 Then
            keycode = Right(keycode, 20)
        Else
            keycode = keycode & keycode & keycode & keycode
        End If
        ' create starting value for migration check (v8, v9, v10, v11)
        regstartkeyU = 0
        If Len(keycode) >= 20 Then
            For i = 1 To 20
                regstartkeyU = regstartkeyU + Asc(Mid$(keycode, i, 1)) * i
            Next i
        End If

        ' calculate regstartkey which determines which part of the key is stored in a_m and which in KeyV
        keycode = Trim(UCase(Replace(regnameV, " ", "")))
        keycode = keycode & UCase(reghashV)
        ' pad key to min 5 chars
        If Len(keycode) < 5 Then
            keycode = "Fred"
        End If
        If Len(keycode) > 20 Then
            keycode = Right(keycode, 20)
        Else
            keycode = keycode & keycode & keycode & keycode
        End If
        ' create starting value for migration check (v8, v9, v10, v11)
        regstartkeyV = 0
        If Len(keycode) < 20 Then Exit Sub
        For i = 1 To 20
            regstartkeyV = regstartkeyV + Asc(Mid$(keycode, i, 1)) * i
        Next i

    End Sub

    ' Check username/reghash combination to verify it is correct.
    ' Hashes that end with 'nnn' are accepted without this check.
    Public Function check_user_hash(ByRef regname As String, ByRef hashval As String) As Boolean

        Dim ca As String
        Dim cu As String
        Dim i, j As Short
        Dim nb As Integer

        ' An empty name or hash, or a hash ending in "nnn", passes without checking.
        check_user_hash = True
        If regname = "" Or hashval = "" Then Exit Function
        If Right(hashval, 3) = "nnn" Then GoTo old_reg

        ' Only the first 20 non-space characters of the lower-cased name count. For example, "ab"
        ' gives 97*1 + 98*2 = 293, and 293 Mod 26 = 7, so the 8th table letter must equal hash
        ' character 8, ignoring case.
        ca = Left(Replace(LCase(regname), " ", ""), 20)
        nb = 0
        For i = 1 To Len(ca)
            nb = nb + Asc(Mid$(ca, i, 1)) * i
        Next i
        nb = nb Mod 26
        cu = Mid$("NTKMLQGUZBORYHFCXASPJEVDIW", nb + 1, 1)

        check_user_hash = (LCase(cu) = LCase(Mid$(hashval, 8, 1)))

old_reg:
    End Function


    ''' <summary>
    ''' Builds five groups of four digits joined by dashes, with characters 17-20 placed before
    ''' 13-16. Returns "" when the name has fewer than 5 non-space characters.
    ''' </summary>
    Public Function gen_key(ByVal uname As String, ByRef rtype As String) As String

        Dim c1 As Short
        Dim c2 As Integer
        Dim rkey As String
        Dim cnt As Integer
        Dim ca As String
        Dim key3, key As String
        Dim cx As String
        Dim cb As String
        Dim i, l As Integer

        gen_key = ""
        uname = Trim(UCase(uname))
        l = Len(uname)
        If l < 5 Then Exit Function

        key = ""
        For i = 1 To l
            If Mid$(uname, i, 1) <> " " Then
                key = key & Mid$(uname, i, 1)
            End If
        Next i
        l = Len(key)
        If Len(key) < 5 Then Exit Function


        ' Names under 20 characters are repeated to fill 20, but c2 uses only the real characters.
        ' For example, "ABCDE" gives c2 = 65*1 + 66*2 + 67*3 + 68*4 + 69*5 = 1015.
        If l < 20 Then
            ca = Left(key + key + key + key, 20)
        Else
            ca = Left(key, 20)
        End If

        c1 = 9525
        cx = "32"

        key3 = ""
        c2 = 0
        For i = 1 To l
            c2 = c2 + Asc(Mid$(key, i, 1)) * i
        Next i

        For i = 1 To 20
            cnt = (Asc(Mid$(ca, i, 1)) + CDbl(cx) + i * i) * c1 - c2

            ' Each round keeps the first of the last three digits of cnt and feeds the last two
            ' into the next round through cx, so every output digit depends on all earlier rounds.
            key = Right$(Str(cnt), 3)

            key3 = key3 + Microsoft.VisualBasic.Left$(key, 1)
            cx = Microsoft.VisualBasic.Right$(key, 2)

        Next i
        ' reformat key as groups of 4 with '-' between
        gen_key = Left(key3, 4) + "-" + Mid$(key3, 5, 4) + "-" + Mid$(key3, 9, 4) + "-" + Mid$(key3, 17, 4) + "-" + Mid$(key3, 13, 4)

    End Function
    ''' <summary>
    ''' Check whether aqtv11 key version and check whether licensed up to v10 only
    ''' </summary>
    ''' <param name="reghash"></param>
    ''' <param name="is_licensed_for_v10"></param>
    ''' <returns></returns>
    Friend Function Is_Licensed_for_this_version(ByRef reghash As String, ByRef is_licensed_for_v10 As Boolean) As Boolean
        ' Order matters. A v11-dated key returns True at once with the v10 flag False. The flag is
        ' set only for older keys, and the upgrade code is checked last.
        is_licensed_for_v10 = False
        If check_v11date(reghash) Then Return True
        If check_v10date(reghash) Then is_licensed_for_v10 = True
        If check_v11_upgrade_code(reghash, regv11upg) Then Return True
        Return False
    End Function

    Friend Function Is_Licensed_for_v10_unused(ByRef reghash As String) As Boolean
        Return (check_v10date(reghash) And Not check_v11date(reghash))
    End Function

    ''' <summary>
    ''' Derives regtype and regmode from the main, edition upgrade and version upgrade keys and
    ''' their activation flags. regmode is "R" when an activated key is licensed for this version.
    ''' It is "V" or "VA" within 30 upgrade-trial days and "A" or "VE" after. It is "E" or "EE" for
    ''' evaluation by trial days, and "SE" when the license server failed.
    ''' </summary>
    Friend Sub Set_Licensed_State(ByVal domsg As Boolean)

        Dim StandardLicensedKey As Boolean
        Dim ExtendedLicensedKey As Boolean

        Dim msg As String = " AQT will run in Evaluation Mode."
        Dim msgfirst As String = " license has not been activated"
        Dim mainLicensed As Boolean = False

        Dim msgstring As String = ""
        Dim userLicensed_for_this_version As Boolean

        Try

            StandardLicensedKey = False
            ExtendedLicensedKey = False
            ' Starts from "E", so the product runs unlicensed unless a branch below sets an
            ' edition. An exception caught below leaves whatever was assigned before it.
            regtype = "E"
            ' license not activated
            If is_eval_license(regname, regkey) Or regkey = "" Then
                regtype = "F"
                If regtdays > 30 Then
                    regmode = "EE"
                Else
                    regmode = "E"
                End If
                Exit Sub
            End If

            If Set_Licensed_State_One("k", regname, reghash, regkeyA, userLicensed_for_this_version) Then
                mainLicensed = True

                ' key has been activated, either by entering full key or entering activation code
                If regkeyA Then
                    If userLicensed_for_this_version Then
                        StandardLicensedKey = True
                    End If
                    If reghash = "" Then
                        Select Case regcarry
                            Case 0
                                regtype = "R"
                            Case 19
                                regtype = "X"
                        End Select
                    Else
                        Select Case get_lic_type(reghash)
                            Case "s"
                                regtype = "R"
                            Case "x"
                                regtype = "X"
                        End Select
                    End If
                Else
                    ' main key has not been activated
                    msgstring = "Your" & msgfirst & "." & msg
                    If userLicensed_for_this_version Then
                        ExtendedLicensedKey = True
                    End If
                End If
            End If

                ' check upgrade key names if main name is registered
                If Set_Licensed_State_One("u", regnameU, reghashU, regkeyUA, userLicensed_for_this_version) Then
                If regkeyUA Then
                    ' upgrade key has been activated, either by entering full key or entering activation code
                    If userLicensed_for_this_version Then
                        StandardLicensedKey = True
                    End If
                    ' An activated edition upgrade on top of Standard gives Extended.
                    If regtype = "R" Then regtype = "X"
                Else
                    ' upgrade key has not been activated
                    msgstring = concat(msgstring, "Your Edition Upgrade" & msgfirst & IIf(regtype = "R", ". AQT will run as Standard Edition", ""), vbCrLf)
                    If userLicensed_for_this_version Then
                        ExtendedLicensedKey = True
                    End If
                End If
            End If

            If Set_Licensed_State_One("v", regnameV, reghashV, regkeyVA, userLicensed_for_this_version) Then
                If regkeyVA Then
                    ' upgrade key has been activated, either by entering full key or entering activation code
                    If userLicensed_for_this_version Then
                        StandardLicensedKey = True
                    End If
                Else
                    ' upgrade key has not been activated
                    msgstring = concat(msgstring, "Your Version Upgrade" & msgfirst, vbCrLf)
                    If userLicensed_for_this_version Then
                        ExtendedLicensedKey = True
                    End If
                End If
            End If

            If regtype = "R" Or regtype = "X" Then
                ' as long as one of the keys is activated the product can be run as licensed
                If StandardLicensedKey Then
                    regmode = "R"
                Else
                    ' No activated key covers this version, so the upgrade trial decides. After 30
                    ' days regtype drops to "E".
                    If get_upgrade_days() > 30 Then
                        ' trial expired
                        regtype = "E"
                        If ExtendedLicensedKey Then
                            regmode = "A"
                            msgstring = concat(msgstring, "As your AQT v11 license has not been activated," & msg, vbCrLf)
                        Else
                            regmode = "VE"
                            msgstring = concat(msgstring, "Your AQT v11 trial period has expired." & msg, vbCrLf)
                        End If
                    Else
                        If ExtendedLicensedKey Then
                            regmode = "VA"
                        Else
                            regmode = "V"
                        End If
                    End If
                End If
            Else
                    ' not registered and no activation key has been activated
                    regtype = "E"
                If mainLicensed And ExtendedLicensedKey Then
                    regmode = "A"
                Else
                    If regtdays > 30 Then
                        regmode = "EE"
                    Else
                        regmode = "E"
                    End If
                End If
            End If


            ' A failed license server check overrides every result above.
            If LicenseServerFail Then
                regtype = "E"
                regmode = "SE"
            End If

            If regtype = "E" Then
                opt.maxrows.value = 50
            End If

            If domsg And Not batchmode And msgstring <> "" Then MsgBox(msgstring, , "AQT Licensing")


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when this key type counts toward the license. Without a hash, only the carry
    ''' value decides (0 or 19, 7, 51). With a hash, the name must be non-empty, the key unexpired
    ''' and not rejected by surrlic, and licensed_for_this_version is then set.
    ''' </summary>
    Private Function Set_Licensed_State_One(ByVal rtype As String, ByVal rname As String, ByVal rhash As String, ByVal rkeyA As Boolean, ByRef licensed_for_this_version As Boolean) As Boolean

        ' Activation occurs for all non-expired keys, including carried over keys for upgrades as well as keys for to the
        ' AQT Community edition
        If rhash = "" Then
            Select Case rtype
                Case "k"
                    If regcarry = 0 Or regcarry = 19 Then Return True
                    Return False
                Case "u"
                    If regcarryU = 7 Then Return True Else Return False
                Case "v"
                    If regcarryV = 51 Then Return True Else Return False
            End Select
            licensed_for_this_version = False
        End If
        If rname <> "" Then
            If check_key_expiry(rname, rtype, rhash, #1/1/2007#, False, False) And Not surrlic(rhash, False) Then     ' is the key that has been purchased is still valid
                ' The literal False receives the v10 flag ByRef, so that flag is discarded.
                licensed_for_this_version = Is_Licensed_for_this_version(rhash, False)
                Return True
            End If
        End If
        Return False


    End Function

    ''' <summary>
    '''   This function checks key name and hash verification and shows a message if the
    ''' period of validity is expired.  Sets key_expired to 'true'
    ''' </summary>
    ''' <param name="uname"></param>
    ''' <param name="keytype"></param>
    ''' <param name="keyhash"></param>
    ''' <param name="trial_expiry_date"> date that this trial key exipry.  Only used for requesting expiry date.  Not reset</param>
    ''' <param name="do_msg"></param>
    ''' <returns> True if valid user name/key combination having checked key validity </returns>
    ''' <remarks></remarks>
    Public Function check_key_expiry(ByRef uname As String, ByRef keytype As String, ByRef keyhash As String, Optional ByRef trial_expiry_date As Date = #1/1/2007#, Optional ByRef do_msg As Boolean = True, Optional ByVal loading_key As Boolean = False) As Boolean

        ' keytype is not required unless it is necessary to deal with upgrade keys

        Dim bk_expired As String
        oem_mode = False
        check_key_expiry = False

        ' key to assign an OEM license fully to 1 user with all read-only privileges
        If StrComp(Left$(uname, 5), "(oem)", CompareMethod.Text) = 0 Then
            oem_mode = True
            opt.readonlymode.value = True
            tablesonly = True
            check_key_expiry = True
            Exit Function
        End If


        ' Check whether v7 trial key is being used
        On Error GoTo exithere

        Dim keycode As String

        Dim dt1 As String = Mid$(uname, 2, 4)
        Dim dt2 As String = Mid$(uname, 7, 2)
        keycode = Mid$(uname, 10, 2)

        ' A name starting "(" with digits at 2-5, 7-8 and 10-11 is rejected as a v7 trial key.
        If Left(uname, 1) = "(" And IsNumeric(dt1) And IsNumeric(dt2) And IsNumeric(keycode) Then
            If do_msg Then MsgBox("AQT v7 trial keys are not valid in AQT v11", vbExclamation)
            GoTo key_expired
        End If

        trial_expiry_date = get_license_date(keyhash, False)
        If trial_expiry_date > #12/30/1899# Then

            ' A key expiring today still passes; only past dates fail.
            If trial_expiry_date < Today Then
                ' a license has already expired before it has even been used.
                If loading_key Then
                    MsgBox("Key has expired - will not be loaded", vbExclamation)
                    Exit Function
                End If

                bk_expired = get_key_name(keytype, keyhash)
                If bk_expired <> "" Then bk_expired = bk_expired & " "
                If do_msg Then MsgBox("Your " & bk_expired & "trial key has expired", vbExclamation)
                GoTo key_expired
            End If
        End If

        check_key_expiry = True
        Exit Function

key_expired:
        ' Sets the expired flag for the key type and falls through to return False. Other types
        ' leave every flag unchanged.
        Select Case keytype
            Case "k", "s", "x", "a", "b"
                regkey_expired = True
            Case "u", "c"
                regkeyU_expired = True
            Case "v", "d"
                regkeyV_expired = True
        End Select

exithere:
        check_key_expiry = False
    End Function

    ''' <summary>
    ''' Gets license date from reghash
    ''' </summary>
    ''' <param name="reghash"></param>
    ''' <param name="date_key_issued">If true, returns date that the key that was issued, determines
    ''' the max version of AQT that is available at the time the key was issued.  If false, returns date that the key is valid until.</param>
    ''' <returns> Returns the expiry date of the license
    ''' before this date, </returns>
    ''' <remarks>In V11 the activation date is the main part of the expiry date.</remarks>
    Friend Function get_license_date(ByRef reghash As String, Optional ByVal date_key_issued As Boolean = False) As Date
        On Error GoTo err_date
        Dim start_date As String
        Dim date_ind As Integer

        get_license_date = #12/30/1899#
        If reghash <> "" Then
            ' if primary expiry date
            If date_key_issued Then
                start_date = UCase(Mid(reghash, 1, 3))
            Else
                start_date = UCase(Mid(reghash, 5, 3))
            End If
            ' A date is decoded only for the issue date, or when hash characters 8-10 are "NNN".
            ' Otherwise the result stays 12/30/1899, the zero date, which callers treat as no
            ' expiry.
            If UCase(Mid(reghash, 8, 3)) = "NNN" Or date_key_issued Then
                ' determine startdate from keyhash
                date_ind = (InStr("NTKMLQGUZBORYHFCXASPJEVDIW", Mid(start_date, 1, 1)) - _
                       1) * 676 + (InStr("NTKMLQGUZBORYHFCXASPJEVDIW", Mid(start_date, 2, 1)) - 1) * 26 + _
                       (InStr("NTKMLQGUZBORYHFCXASPJEVDIW", Mid(start_date, 3, 1)) - 1)
                ' Three letters form a base-26 number from their table positions. For example,
                ' letters at positions 1, 2 and 3 give 0*676 + 1*26 + 2 = 28 days, which is 29
                ' January 2000.
                get_license_date = DateAdd(DateInterval.Day, date_ind, CDate("2000-01-01"))
            End If
        End If

        Exit Function

' Errors leave the zero date.
err_date:

    End Function

    ' from hash code, determine whether key needs activation
    Friend Function key_requires_activation(ByVal reghash As String) As Boolean
        If IsNothing(reghash) Then Return False
        If Len(reghash) < 10 Then Return False

        ' With a license server configured, an empty server key turns activation off for every
        ' key, and a key matching the server's key needs no local activation.
        If opt.LicenseServerAddress.value <> "" Then
            ' if there is a license server running with key from this machine, no need to run licensing check
            Dim lsrk1 As String = ""
            Dim lsrk2 As String = ""
            If opt.LicenseServerRegKey.value = "" Then Return False
            getchars(opt.LicenseServerRegKey.value, lsrk1, lsrk2)
            If lsrk2 = reghash Then Return False
        End If


        ' Type letters h to k always need activation. Other types depend on check_activation_date.
        Select Case Mid$(reghash, 4, 1)
            Case "h", "i", "j", "k"
                ' all will be activated
                Return True
        End Select


        ' check activation dates for keys generated before the consolidated activation keys
        If check_activation_date(reghash) Then Return True
        Return False

    End Function

    Friend Function GetLSRegKey() As String
        ' return the regkey that is requested remotely activated when the license server
        ' connects.

        ' this returns only one key.  This function could be extended to collate the regkeys into
        ' a semicolon delimited string
        If key_requires_licensecheck(reghash) Then Return reg_full_key(regkey, reghash)
        ' Only the first matching key is returned, checked in the order main, version upgrade,
        ' edition upgrade.
        If key_requires_licensecheck(reghashV) Then Return reg_full_key(regkeyV, reghashV)
        If key_requires_licensecheck(reghashU) Then Return reg_full_key(regkeyU, reghashU)
        Return ""
    End Function
    ''' <summary>
    ''' From hash code determine whether license needs to be checked now or on the activation
    ''' date.  Return True if AQT needs to check its license status to determine whether
    ''' it runs in UE=eval mode
    ''' </summary>
    ''' <param name="reghash"></param>
    ''' <returns></returns>
    Friend Function key_requires_licensecheck(ByVal reghash As String) As Boolean
        If IsNothing(reghash) Then Return False
        If Len(reghash) < 10 Then Return False

        ' if not activated with a date key
        Select Case Mid$(reghash, 4, 1)
            Case "h", "i", "j", "k"
                ' These keys will all be activated.  AQT need not check for them but 
                ' can be checked as backup
                Return True
        End Select


        ' check activation dates for keys generated before the consolidated activation keys
        If check_activation_date(reghash) Then Return True
        Return False

    End Function


    Friend Function reg_full_key2(ByVal keytypeentry As String, ByVal keyhashentry As String) As String
        Dim keycode As String
        Dim keyhash As String
        keycode = get_setting("Register", keytypeentry, "", False, False)
        ' The stored key is descrambled before combining, and the result is lower-cased.
        keycode = descramble(keycode)
        keyhash = get_setting("Register", keyhashentry, "", False, False)
        reg_full_key2 = LCase(reg_full_key(keycode, keyhash))

    End Function

    ' reformat main key so it calls correctly into AQTActivate
    Friend Function reg_full_key(ByRef keycode As String, ByRef keyhash As String) As String
        ' Puts two hash characters before each four-character key group. For example, hash
        ' "1234567890" and key "AAAABBBBCCCCDDDDEEEE" give "12AAAA-34BBBB-56CCCC-78DDDD-90EEEE".
        Return Mid$(keyhash, 1, 2) & Mid$(keycode, 1, 4) & "-" & Mid$(keyhash, 3, 2) & Mid$(keycode, 5, 4) & "-" & Mid$(keyhash, 5, 2) & Mid$(keycode, 9, 4) & "-" & Mid$(keyhash, 7, 2) & Mid$(keycode, 13, 4) & "-" & Mid$(keyhash, 9, 2) & Mid$(keycode, 17, 4)
    End Function

    Friend Function reg_get_regkey(ByVal keytype As String, ByVal keyseq As Integer) As String
        Dim regchar As String
        Select Case keytype
            Case "k"
                regchar = "KeyA"
            Case "v"
                regchar = "KeyAV"
            Case "u"
                regchar = "KeyAU"
            Case Else
                Return ""
        End Select
        ' For example, "k" with 1 gives "KeyA", with 2 gives "KeyA2", and with 0 gives "".
        If keyseq > 1 Then regchar = regchar & keyseq
        If keyseq = 0 Then regchar = ""

        reg_get_regkey = regchar
    End Function

    Public Function regmsg() As String
        Try
            regmsg = ""
            If regname = "" Then
                regmsg = "Welcome to AQT!"
            Else
                regmsg = "Product registered to " & regname
            End If

            Dim updtg As Integer

            Select Case regmode
                Case "E"
                    ' regtdays 0 means not yet computed. getonly True reads the stores without
                    ' writing them.
                    If regtdays = 0 Then get_trial_days(True)
                    ' Evaluation and expiry messages replace the "registered to" text; only mode
                    ' "V" appends to it.
                    regmsg = "Day " & CStr(regtdays) & " of your 30-day trial period"
                    If regtdays > 30 Then regmsg = regmsg & ". You must purchase a license or uninstall AQT."
                Case "EE"
                    regmsg = "Expired license"
                Case "V"
                    updtg = get_upgrade_days()
                    regmsg = regmsg & " (day " & CStr(updtg) & " of your v11 trial period)"
                Case "VE"
                    regmsg = "Your trial of AQT v11 has expired."
                Case Else
                    ' Not in evaluation mode
                    If regkey_expired Then
                        regmsg = "Trial key has expired"
                    Else
                        regmsg = "Product registered to " & regname
                        If reg_trial_expiry_date > #12/30/1899# Then regmsg = regmsg & " (trial key expiring on " & CStr(reg_trial_expiry_date) & ")"
                    End If
            End Select

        Catch ex As Exception
            err_msg_simple("regmsg", ex.Message, "")
        End Try
    End Function
    Public Function regmsg_old() As String
        Return ""

    End Function

    ''' <summary>
    ''' Turns the installation into an evaluation by writing the name and key to the registry and
    ''' file and removing the hash and main activation codes. With an empty keyval, a new key dated
    ''' daydiff days ago is generated into the caller's ByRef variable.
    ''' </summary>
    Private Sub set_trial_days(ByRef daydiff As Short, ByRef keyval As String)
        Dim filnam As String
        Dim datediff As Date
        If keyval = "" Then
            datediff = DateAdd(DateInterval.Day, daydiff * -1, Today)
            keyval = gen_key_date(VB6Format(datediff.ToOADate, "000000"), 0)
        End If
        filnam = wintempdir + "prg841.tmp"
        regtdays = daydiff
        Save_Registration_Key("Name4", "Evaluation")
        Save_Registration_Key("Key4", keyval)
        Delete_Registration_Key("Keyh")
        reg_del_activation_code_all("k")
        regname = "Evaluation"
        regkey = keyval
        reghash = ""
        save_file(filnam, keyval, False, True, False, False, False, False)
        SetFileSystem(filnam)
    End Sub
    Friend Sub get_trial_days(ByVal getonly As Boolean)
        Dim mainday As String
        Dim referenceday As String
        Dim windtyp As String
        Dim wdatetrial As String
        Dim keydate As String
        Dim keychange As Boolean
        On Error GoTo exit_trial_days

        windtyp = ""

        mainday = wintempdir + "prg841.tmp"
        referenceday = Get_Registration_Key("Key4", False, False)

        wdatetrial = read_file(mainday, 0, False, True, False, True, True, "")
        ' The trial start is kept in two places: the Key4 registry value and prg841.tmp in the
        ' temp folder. A copy that fails check_trial_key is dropped and flagged as changed.
        If Not Check_Trial_Key(referenceday, 0) Then
            referenceday = ""
            keychange = True
        End If
        If Not Check_Trial_Key(wdatetrial, 0) Then
            wdatetrial = ""
            keychange = True
        End If
        If referenceday <> "" Then windtyp = referenceday

        If wdatetrial <> "" And windtyp = "" Then windtyp = wdatetrial

        If wdatetrial <> "" And referenceday <> "" And wdatetrial <> referenceday Then
            windtyp = min(referenceday, wdatetrial)
            If dbug Then mod_trace("tdays", referenceday, wdatetrial, windtyp, "", "", "", "", "")
        End If
        ' If a copy was rejected and neither copy is usable, go to the error path, which sets day
        ' 80.
        If windtyp = "" And keychange Then GoTo exit_trial_days

        ' windtyp is passed ByRef. When it is empty, set_trial_days fills it with a new key dated
        ' today before the lines below parse it. set_trial_days also rewrites the registry name
        ' and clears Keyh and the main activation codes.
        If referenceday = "" Or wdatetrial = "" Then
            ' if one of the two has been moved or changed then store the lowest day for the wrong one
            ' this catches many change types including duplicating the key file and using it as the new main file.
            ' if they base their change on a more recent date then all applications will still be trial
            ' if they change the main date back then it will remain trial but AQT's own date will be used
            If Not getonly Then set_trial_days(0, windtyp)
        End If

        ' The trial start is spread through the key: characters 12-13, 18-19 and 6-7 together give
        ' a six-digit date serial. The key is accepted only if gen_key_date rebuilds exactly the
        ' same string from that serial.
        keydate = Mid$(windtyp, 12, 2) + Mid$(windtyp, 18, 2) + Mid$(windtyp, 6, 2)
        If windtyp <> gen_key_date(keydate, 0) Then GoTo exit_trial_days
        reg_start_date = keydate
        If CDbl(keydate) < 44787 Then keydate = CStr(44787)
        ' The day count is inclusive. A trial started today gives 1, and one started 29 days ago
        ' gives 30. Serials below 44787 were raised to it above, which caps the count for very old
        ' start dates.
        regtdays = Val(VB6Format(Today.ToOADate(), "000000")) - Val(keydate) + 1
        If regtdays < 1 Then regtdays = 1
        Exit Sub

exit_trial_days:
        ' Any failure, including a rejected store with nothing usable left, restarts the trial as
        ' if it began 80 days ago. That is past the 30-day limit.
        If Not getonly Then set_trial_days(80, "")
    End Sub

    Friend Sub check_date_expired()
        date_expiry_checked = Today
        ' do trial period check
        If regtype = "F" And Not version_trial_expired Then
            get_trial_days(False)
            ' Beyond 90 days, only a message is shown here.
            If regtdays > 90 Then
                MsgBox("AQT has exceeded the trial period and has ceased working. ", vbCritical)
            End If
        End If
        ' do evaluation period check
        If reghash <> "" Then
            ' A main key that fails the expiry check ends the process immediately.
            If Not check_key_expiry(regname, LCase(Mid$(reghash, 4, 1)), reghash, #1/1/2007#, True, False) Then End
        End If

    End Sub


    ''' <summary>
    ''' check trial key holds a valid date that is not in the future.  If not 'false'
    ''' </summary>
    ''' <param name="kval">The date validation key</param>
    ''' <param name="style"> 1= 8mmddyy; 0=mmddyy8</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function check_trial_key(ByRef kval As String, Optional ByRef style As Short = 0) As Boolean
        Dim ct As Double
        Dim kb As String

        ' Empty and "Trial" pass, so the callers do not flag an absent store as changed. They then
        ' see an empty value.
        If kval = "" Or kval = "Trial" Then
            check_trial_key = True
        Else
            check_trial_key = False
            If style = 0 Then
                If Len(kval) < 20 Then
                    Exit Function
                Else
                    ' Style 0 reads characters 12-13, 18-19 and 6-7, and style 1 below reads 8-9,
                    ' 15-16 and 1-2. These must match the positions that get_trial_days and
                    ' get_upgrade_days read.
                    kb = Mid$(kval, 12, 2) & Mid$(kval, 18, 2) & Mid$(kval, 6, 2)
                End If
            Else
                If Len(kval) < 18 Then
                    Exit Function
                Else
                    kb = Mid$(kval, 8, 2) & Mid$(kval, 15, 2) & Mid$(kval, 1, 2)
                End If
            End If
            If Len(kb) <> 6 Or Not IsNumeric(kb) Then Exit Function

            ct = CDbl(kb)
            ' Serials below 44787 skip the future check. Later serials fail if they fall after
            ' today.
            If ct < 44787 Then
                kb = CStr(44787)
            Else
                ' check if within reasonable limits
                If Date.FromOADate(Val(kb)) > Today Then Exit Function
            End If
            check_trial_key = True
        End If
    End Function

    ''' <summary>
    ''' Get basic trial days used to determine trial expiry for upgrades
    ''' </summary>
    ''' <returns>100 if the trial key is not valid, otherwise number of days trialled</returns>
    ''' <remarks></remarks>
    Public Function get_upgrade_days() As Integer
        ' this is a second check on the basic expiry date.  If only one key is valid it uses this key.
        On Error GoTo termout
        Dim windtyp As String
        Dim filnam19 As String
        Dim upgrade As String
        Dim daymain As String
        Dim refmain As String
        Dim withdraw As String
        Dim keychange As Boolean

        withdraw = ""
        windtyp = ""
        filnam19 = wintempdir + "dbz427.tmp"
        daymain = Get_Setting("Register", "masterkey", "", False, False)
        refmain = read_file(filnam19, 0, False, True, False, True, True, "")

        ' A second pair of stores, the masterkey registry value and dbz427.tmp, holds the upgrade
        ' trial start in style 1 layout. It is separate from the evaluation trial.
        If Not Check_Trial_Key(daymain, 1) Then
            daymain = ""
            keychange = True
        End If
        If Not Check_Trial_Key(refmain, 1) Then
            refmain = ""
            keychange = True
        End If
        If daymain <> "" Then windtyp = daymain

        If refmain <> "" And windtyp = "" Then windtyp = refmain

        If windtyp = "" And keychange Then GoTo termout
        ' If neither store held a date and nothing was rejected, the upgrade trial starts today.
        If windtyp = "" Then
            upgrade = VB6Format(Today.ToOADate, "000000")
            windtyp = gen_key_date(upgrade, 1)
        End If

        ' Only the file copy is written back here. This function never creates the masterkey
        ' registry value.
        If refmain = "" Then
            save_file(filnam19, windtyp, False, True, False, False, False, False)
            SetFileSystem(filnam19)
        End If

        withdraw = Mid(windtyp, 8, 2) + Mid(windtyp, 15, 2) + Mid(windtyp, 1, 2)
        If windtyp <> gen_key_date(withdraw, 1) Then GoTo termout
        If CDbl(withdraw) < 44787 Then withdraw = CStr(44787)

        get_upgrade_days = CInt(Val(VB6Format(Today.ToOADate(), "000000")) - Val(withdraw) + 1)
        If get_upgrade_days < 1 Then get_upgrade_days = 1
        Exit Function
termout:
        ' 100 is above the 30-day limit used by Set_Licensed_State, so any failure counts as an
        ' expired upgrade trial.
        get_upgrade_days = 100
    End Function

    ''' <summary>
    ''' Checks that the date of the user's license key is on or after the start of v9 (1 March 2010)
    ''' </summary>
    ''' <param name="reghash"></param>
    ''' <returns></returns>
    Friend Function check_v9date(ByRef reghash As String) As Boolean
        If reghash = "" Then Return False
        Return (get_license_date(reghash, True) >= DateSerial(2010, 3, 1))
    End Function
    Friend Function check_v10date(ByRef reghash As String) As Boolean
        If reghash = "" Then Return False
        Return (get_license_date(reghash, True) >= DateSerial(2014, 7, 1))
    End Function

    ''' <summary>
    ''' Compares the registration date of the key to the start date for v11 (1 June 2022).
    ''' </summary>
    ''' <param name="reghash"></param>
    ''' <returns></returns>
    Friend Function check_v11date(ByRef reghash As String) As Boolean
        'check to see if regdate is up to date
        If reghash = "" Then Return False
        Return (get_license_date(reghash, True) >= DateSerial(2022, 6, 1))
    End Function
    Friend Function within_v11_grace_period(ByRef reghash As String) As Boolean
        'check to see if regdate is up to date
        If reghash = "" Then Return False
        Dim goodtilldate As Date = get_license_date(reghash, True)
        ' The window includes its start date and excludes its end date.
        Return ((goodtilldate >= DateSerial(2022, 6, 1)) And (goodtilldate < DateSerial(2022, 8, 14)))
    End Function

    ''' <summary>
    ''' Lookup a user's existing key to determine what upgrades, if any, there are nad whether they are
    ''' licensed for v11.  If a v10 to v11 Standard or Extended upgrade, the original key has been
    ''' included in the license file.  This doesn't apply to version upgrades.
    ''' These keys will have the v11upgcode as part of the regkey for v10 to v11.  The v11upgcode is only
    ''' used once the old license has expired and then unlocks AQT for Standard to Standard or Extended upgrade.
    ''' in an update, this is reghash for the existing Standard/Extended (or version) upgrade
    ''' for Community Edition upgrade it is the base license
    ''' </summary>
    ''' <param name="KeyHash">Hash key from the original key.  This prevents the key being used to upgrade when the original key has expired.</param>
    ''' <param name="v11upgcode"></param>
    ''' <returns>True if the v11upgcode is valid for the given reghash</returns>
    Friend Function check_v11_upgrade_code(ByVal KeyHash As String, ByVal v11upgcode As String) As Boolean
        Dim sval As Integer = 0

        For i = 1 To Len(KeyHash)
            ' For example, hash "ab" gives 97*1*24 + 98*2*25 = 2328 + 4900 = 7228. The digits of
            ' the sum go through Translate twice and are prefixed with "hsqy".
            sval += Asc(Mid$(KeyHash, i, 1)) * i * (i + 23)
        Next
        Dim vt As String = sval.ToString
        vt = Translate(vt, "0123456789", "bYwePuQt3S") + Translate(vt, "0123456789", "kUd9rSp3wT")
        vt = "hsqy" & vt
        Return (v11upgcode = vt)

    End Function


    ''' <summary>
    ''' a key becomes invalid once its activation date has passed unless an upgrade key has
    ''' been simultaneously purchased
    ''' </summary>
    ''' <returns></returns>
    Friend Function IsLicensed() As Boolean
        ' Only "R" and "X" are licensed; "E", "F" and "N" all run as evaluation.
        Return (regtype = "R" Or regtype = "X")

    End Function

    Friend Function IsLicensedExtended() As Boolean
        Return (regtype = "X")
    End Function

    Private Function get_lic_type(ByVal reghash As String) As String
        get_lic_type = ""

        Try
            If reghash = "" Then Exit Function
            Dim t As String = Microsoft.VisualBasic.Mid$(reghash, 4, 1).ToLower
            ' Three letters map to each type: s/a/h Standard, x/b/i Extended, u/c/j edition
            ' upgrade, v/d/k version upgrade. Anything else gives "".
            Select Case t
                Case "s", "a", "h"
                    get_lic_type = "s"
                Case "x", "b", "i"
                    get_lic_type = "x"
                Case "u", "c", "j"
                    get_lic_type = "u"
                Case "v", "d", "k"
                    get_lic_type = "v"
            End Select
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Get the license type from the reghash.
    ''' </summary>
    ''' <param name="reghash">
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_lic_type2(ByVal reghash As String) As String
        get_lic_type2 = ""

        Try
            Select Case get_lic_type(reghash)
                Case "s"
                    get_lic_type2 = "Standard Edition"
                Case "x"
                    get_lic_type2 = "Extended Edition"
                Case "v"
                    get_lic_type2 = "Version Upgrade"
                Case "u"
                    get_lic_type2 = "Edition Upgrade"
                Case Else
                    get_lic_type2 = ""
            End Select
        Catch ex As Exception

        End Try
    End Function

    Friend Function aqt_edition(ByVal longname As Boolean) As String
        Select Case regtype
            Case "R"
                Return "Standard" & IIf(longname, " Edition", "")
            Case "X"
                Return "Extended" & IIf(longname, " Edition", "")
            Case Else
                Return "Evaluation" & IIf(longname, " Version", "")
        End Select
    End Function

    Friend Function BetaDateOK() As Boolean
        ' The expiry day itself no longer counts as valid.
        If Now.Date < BetaExpiryDate Then Return True Else Return False

    End Function


    Private Sub GetKeyEntries(ByVal keycode As String, ByRef regname_entry As String, ByRef regkey_entry As String, ByRef reghash_entry As String)
        Select Case keycode
            Case "k"
                regname_entry = "Name4"
                regkey_entry = "Key4"
                reghash_entry = "Keyh"
            Case "u"

                regname_entry = "NameU"
                regkey_entry = "KeyU"
                reghash_entry = "KeyhU"
            ' Any code other than "k" or "u" maps to the version upgrade entries.
            Case Else
                regname_entry = "NameV"
                regkey_entry = "KeyV"
                reghash_entry = "KeyhV"
        End Select

    End Sub

    Public Sub RemoveKey()

    End Sub

End Module
