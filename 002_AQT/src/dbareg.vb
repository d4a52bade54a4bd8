' Manages the registration dialog: it lists the license keys held in the registry, accepts new
' keys and upgrade codes, removes keys, and hands activation and deactivation to a separate
' dialog. load_grid_xg builds the grid by calling loadone once for each stored key section ("k"
' main, "u" edition upgrade, "v" version upgrade). It then merges the per-key flags into the
' licensed_for_* fields and the summary labels. comkey_Click checks a typed key by building a
' checksum from the name, feeding it to checkit, and routing on the remainder and the type letter
' of the key hash. Accepted keys are written to the registry through SaveReg and to module-level
' globals. After every change the grid is rebuilt, so the row Tag values ("k", "u", "v", "e",
' "v11UpgCode") that the remove, activate and deactivate handlers read always come from the latest
' rebuild.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Partial Friend Class dbareg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts rejected key entries for the life of this form instance; comkey_Click shuts the
    ''' application down once it passes 5.
    ''' </summary>
    Dim num_attempts As Short
    ''' <summary>
    ''' Checksum of the registration name, shared by comkey_Click and get_key_type and passed to
    ''' checkit as the divisor; comkey_Click resets it to 0 before summing.
    ''' </summary>
    Dim startkey As Double
    ''' <summary>
    ''' Set by load_grid_xg from the merged results of every loaded key section.
    ''' </summary>
    Dim licensed_for_v9 As Boolean
    Dim licensed_for_v10 As Boolean
    Dim licensed_for_v11 As Boolean
    ''' <summary>
    ''' "" when no valid main key was found in the last grid rebuild, "R" for a valid main key, "X"
    ''' when that key is extended; comkey_Click reads it to warn about upgrade keys entered without
    ''' a main key.
    ''' </summary>
    Dim license_state As String

    ''' <summary>
    ''' Enables the load button once the name, with spaces removed, has more than 2 characters and
    ''' the key text has more than 19, or at once for text starting with "hsqy", which comkey_Click
    ''' treats as an upgrade code. For example, the name "A B" becomes "AB" (length 2) and keeps the
    ''' button disabled.
    ''' </summary>
    Private Sub check_enabled()
        Dim regname As String
        regname = Trim(Replace(txtregname.Text, " ", ""))
        comkey.Enabled = (Len(regname) > 2 And Len(txtregkey.Text) > 19) Or txtregkey.Text.StartsWith("hsqy")
    End Sub

    ''' <summary>
    ''' Reduces a 20-digit key to a remainder modulo startkey, and returns the quotients through
    ''' part1 and part2; callers compare the remainder with fixed values (0, 19, 7, 51) to decide
    ''' the key type.
    ''' </summary>
    Private Function checkit(ByRef k As String, ByRef startkey As Double, ByRef part1 As Double, ByRef part2 As Double) As Double

        Dim newval1 As String
        Dim newval2 As String
        Dim a1 As Double
        Dim a2 As Double
        ' 1 is the result for every early exit below, so malformed keys never produce 0, the
        ' remainder that marks a standard key.
        checkit = 1

        Dim k1 As String
        k1 = Replace(k, "-", "")
        Dim key As Double

        Dim expireval As Double
        Dim i As Integer
        ' Builds a constant multiplier from the last digit of every number 1 to 10000; it depends
        ' on nothing passed in, so each call gets the same value.
        For i = 1 To 10000
            expireval = expireval + CDbl(Microsoft.VisualBasic.Right(Str(i), 1)) ^ 2
        Next i

        expireval = expireval / 2.85
        expireval = expireval * expireval

        ' The key must be exactly 20 digits once dashes are removed; anything else leaves the
        ' result at 1.
        If Len(k1) <> 20 Then Exit Function
        If Not IsNumeric(k1) Then Exit Function
        ' Val turns the digit groups into numbers; the String variables take the text form, and
        ' Option Strict Off converts them back to numbers in the arithmetic below.
        newval1 = Val(Microsoft.VisualBasic.Left(k1, 10))
        newval2 = Val(Microsoft.VisualBasic.Mid(k1, 11))

        ' A zero in either half of the key is rejected with the default result of 1.
        If newval1 = 0 Or newval2 = 0 Then Exit Function
        ' Splits the first half into quotient and remainder by startkey; for example, newval1 =
        ' 1000 with startkey = 300 gives part1 = 3 and a1 = 100.
        part1 = Int(newval1 / startkey)
        a1 = newval1 - (startkey * part1)
        ' The first remainder is scaled by the constant and added to the second half, so both
        ' halves affect the final remainder.
        key = a1 * expireval + newval2
        part2 = Int(key / startkey)
        a2 = key - (startkey * part2)

        checkit = a2

    End Function

    ''' <summary>
    ''' Names the type of a key from a registration name and key. When charval is given, its 4th
    ''' character selects the type directly through get_key_name; otherwise the type comes from the
    ''' checkit remainder.
    ''' </summary>
    Private Function get_key_type(ByRef regname As String, regkey As String, ByRef charval As String, ByRef keytag As String) As String

        On Error GoTo get_key_type_err

        Dim part1 As Double
        Dim part2 As Double
        Dim regchars As String
        Dim shifter As Double

        Dim chartype As String
        chartype = "Edition"

        Dim codetoget As String
        codetoget = "Unknown key"

        ' Keys that carry a hash string skip the checksum path entirely; the lower-cased 4th
        ' character of that string is the type tag.
        If charval <> "" Then
            keytag = LCase(Mid(charval, 4, 1))
            get_key_type = get_key_name(keytag, charval)
            Exit Function
        End If
        regkey = Replace(regkey, "-", "")
        regchars = UCase(Trim(Replace(regname, " ", "")))
        ' Names shorter than 5 characters, after spaces are removed, are reported as "Unknown key"
        ' without running checkit.
        If Len(regchars) < 5 Then
            get_key_type = codetoget
            Exit Function
        Else
            regchars = regchars & UCase(charval)
            ' Only the last 20 characters take part in the checksum.
            If Len(regchars) > 20 Then regchars = Microsoft.VisualBasic.Right(regchars, 20)
        End If


        ' Four copies guarantee at least 20 characters for the loop below, because the name has at
        ' least 5; "ABCDE" becomes 20 characters.
        regchars = regchars & regchars & regchars & regchars

        Dim i As Integer
        ' Position-weighted sum of character codes, added to the form-level startkey; the first
        ' two terms for "AB..." are 65*1 + 66*2 = 197.
        For i = 1 To 20
            startkey = startkey + Asc(Mid(regchars, i, 1)) * i
        Next i

        shifter = checkit(regkey, startkey, part1, part2)

        ' A remainder of 0 means a standard key and 19 an extended one; each stores its quotients
        ' in the matching module globals for later use.
        If shifter = 0 Then
            codetoget = "v7 Standard " & chartype
            keytag = "s"
            ModLicense.part1 = part1
            ModLicense.part2 = part2

        ElseIf shifter = 19 Then
            codetoget = "v8 Extended " & chartype
            keytag = "x"
            part1V = part1
            part2V = part2

        Else
            ' Any other remainder is run through checkit again, this time writing the upgrade
            ' quotients part1U and part2U, and 0 there names an edition upgrade.
            shifter = checkit(regkey, startkey, part1U, part2U)
            If shifter = 0 Then
                get_key_type = chartype & " Upgrade"
                Exit Function
            End If
        End If


        get_key_type = codetoget
        Exit Function

get_key_type_err:
        ' Errors are reported, and the function returns its default empty string.
        err_msg_simple("get_key_type", Err.Description, "")


    End Function

    ''' <summary>
    ''' Reads one stored key section ("k", "u" or "v") from the registry, classifies it, and appends
    ''' a grid row describing it. The ByRef flags tell load_grid_xg whether the key is valid, new
    ''' format, extended, evaluation, which version it covers, whether it needs activation, whether
    ''' it holds a valid upgrade code, and whether it is in a grace period.
    ''' </summary>
    Private Sub loadone(ByRef regsection As String, ByRef keyregkey As String, ByRef keyhash As String, _
                        ByRef keyisvalid As Boolean, Optional ByRef isnewformatkey As Boolean = False, _
                        Optional ByRef isextendedkey As Boolean = False, _
                        Optional ByRef isevalkey As Boolean = False, _
                        Optional ByRef isv9key As Boolean = False, Optional ByRef NeedsActivation As Boolean = False, _
                        Optional ByRef isv10key As Boolean = False, Optional ByRef isv11key As Boolean = False, Optional ByRef has_valid_upgradecode As Boolean = False, _
                        Optional ByRef is_within_grace_period As Boolean = False)

        On Error GoTo loadone_err

        Dim regnamekey As String
        Dim regkeykey As String
        Dim reghashkey As String
        Dim disp_key As String
        Dim disp_hash As String
        Dim k_ind As String
        Dim keytypespecific As String
        Dim activationvalue As String
        Dim lic_start_date As Date
        Dim saveregsec As String
        Dim expired As Boolean
        Dim version_text As String
        Dim isactivated As Boolean
        Dim regname As String
        Dim shortercode As String
        Dim isinvalidlicense As Boolean

        Dim lic_expiry_date As Date
        Dim this_suffix As String

        ' Resets the outputs so that an early exit (no stored name) reports an invalid key with no
        ' version.
        isactivated = False
        regnamekey = ""
        regkeykey = ""
        reghashkey = ""

        isv9key = False
        isv10key = False
        isv11key = False
        isnewformatkey = False
        isextendedkey = False
        keyisvalid = False
        activationvalue = ""
        NeedsActivation = False
        expired = False
        has_valid_upgradecode = False

        ' Maps the section letter to its three registry value names; any other letter leaves them
        ' empty.
        Select Case regsection
            Case "k"
                reghashkey = "Keyh"
                regnamekey = "Name4"
                regkeykey = "Key4"
            Case "u"
                reghashkey = "KeyhU"
                regnamekey = "NameU"
                regkeykey = "KeyU"
            Case "v"
                reghashkey = "KeyhV"
                regnamekey = "NameV"
                regkeykey = "KeyV"
        End Select

        ' A missing name means nothing is stored for this section, so no row is added.
        regname = Get_Registration_Key(regnamekey, False, False)
        If regname = "" Then
            Exit Sub
        End If

        disp_key = Get_Registration_Key(regkeykey, False, False)

        ' The stored key is kept in scrambled form and is descrambled before display and checks.
        disp_key = descramble(disp_key)

        disp_hash = Get_Registration_Key(reghashkey, False, False)

        keyregkey = disp_key

        keyhash = Get_Registration_Key(reghashkey, False, False)

        isactivated = reg_has_activation_code(regsection)
        keyisvalid = True
        keytypespecific = "Unknown"
        ' The lower-cased 4th character of the hash encodes the edition or upgrade kind used in
        ' the Select below.
        k_ind = Mid(disp_hash, 4, 1).ToLower

        ' Keeps the real section for the row Tag, because regsection is switched to "e" for
        ' evaluation keys.
        saveregsec = regsection

        If is_eval_license(regname, disp_key) Then
            regsection = "e"
        End If

        ' Holds the result of surrlic so that an invalid license can later clear the validity
        ' flags and add "(invalid)".
        isinvalidlicense = surrlic(keyhash, True)

        ' The three version checks run in order, so a hash that passes several of them sets
        ' several flags.
        If check_v9date(keyhash) Then
            version_text = "v9 "
            isv9key = True
        End If
        If check_v10date(keyhash) Then
            version_text = "v10 "
            isv10key = True
        End If
        If check_v11date(keyhash) Then
            version_text = "v11 "
            isv11key = True
        End If

        is_within_grace_period = False

        ' Grace-period status is only looked up for v11 keys; for other keys it stays False.
        If isv11key Then
            is_within_grace_period = within_v11_grace_period(keyhash)
        End If

        'Check that v10 key has an upgrade code, if required (if license was purchased in grace period then will have one)
        If isv10key And Not isv11key Then


            ' Only a v10 key that is not v11 can report a valid upgrade code, checked against the
            ' stored code regv11upg.
            If check_v11_upgrade_code(keyhash, regv11upg) Then has_valid_upgradecode = True

        End If

        ' Replaces the text built above with keyver's single label, in which v11 outranks v10, v10
        ' outranks v9, and v8 is the fallback.
        version_text = keyver(keyhash)

        Select Case regsection
            Case "k" ' original code
                Select Case k_ind
                    Case "s", "b", "h", "m"
                        keytypespecific = version_text & "Standard Edition"
                        isnewformatkey = True
                    Case "x", "i", "n"
                        keytypespecific = version_text & "Extended Edition"
                        isextendedkey = True
                        isnewformatkey = True
                    ' Old-format keys have no recognised type letter, so the global checksum
                    ' remainder regcarry picks the v7 label: 0 is standard and 19 extended.
                    Case Else
                        If regcarry = 0 Then ' v7 standard 
                            keytypespecific = "v7 Standard Edition"

                        ElseIf regcarry = 19 Then 'v7 extended
                            keytypespecific = "v7 Extended Edition"
                            isextendedkey = True
                        End If
                End Select

            Case "u" ' edition upgrade
                Select Case k_ind
                    Case "u", "c", "j", "q"
                        keytypespecific = "Edition Upgrade to " & version_text
                        isnewformatkey = True
                    ' An upgrade hash with no type letter is treated as a v7 edition upgrade.
                    Case ""
                        keytypespecific = "v7 Edition Upgrade"
                End Select
            Case "v" 'version upgrade
                Select Case k_ind
                    Case "v", "d", "k", "p"
                        isnewformatkey = True
                End Select
                ' The highest version flag wins the label, so a key flagged v9 and v11 shows
                ' "Version 11 Upgrade".
                If isv9key Then
                    shortercode = "9"
                Else
                    shortercode = "8"
                End If
                If isv10key Then shortercode = "10"
                If isv11key Then shortercode = "11"
                keytypespecific = "Version " & shortercode & " Upgrade"
            Case "e"
                Dim iDate As String
                ' Evaluation keys hold a start-date serial in three 2-digit pieces at positions
                ' 12, 18 and 6; the pieces are joined in that order and read as an OLE Automation
                ' date number.
                iDate = (Mid(disp_key, 12, 2) & Mid(disp_key, 18, 2) & Mid(disp_key, 6, 2))
                ' Serials below the fixed floor are raised to it before conversion.
                If CDbl(iDate) < 44787 Then iDate = 44787
                If IsNumeric(iDate) Then
                    lic_start_date = Date.FromOADate(Val(iDate))
                    lic_expiry_date = lic_start_date.AddDays(30)
                    ' The label reads "expired on" once 30 days after the start have passed and
                    ' "expires on" before then, by appending "d" or "s" to "expire".
                    If lic_expiry_date < Now Then
                        this_suffix = "d"
                    Else
                        this_suffix = "s"
                    End If
                    keytypespecific = "Evaluation (expire" & this_suffix & " on " & lic_expiry_date.ToString("yyyy-MM-dd") & ")"
                Else
                    keytypespecific = ""
                End If
                saveregsec = "e"
                isevalkey = True
                ' Evaluation rows show neither key nor hash.
                disp_key = ""
                disp_hash = ""
        End Select

        ' An asterisk marks grace-period keys in the type column.
        If is_within_grace_period And keytypespecific <> "" Then keytypespecific &= "*"

        'See if key REQUIRES activation
        If key_requires_activation(keyhash) And Not is_eval_license(regname, keyregkey) Then
            If isactivated Then
                activationvalue = "Activated"
            Else
                activationvalue = "Not activated"
                NeedsActivation = True
            End If
        Else
            activationvalue = "n/a"
        End If

        lic_start_date = get_license_date(keyhash, False)

        ' The main key's license date is published globally as the trial expiry date.
        If regsection = "k" Then reg_trial_expiry_date = lic_start_date

        ' A date of 0 means the key has no expiry date; evaluation keys already carry their own
        ' expiry text.
        If lic_start_date > Date.FromOADate(0) And regsection <> "e" Then
            ' A negative day difference means the date is already past.
            If DateDiff("d", Now, lic_start_date) < 0 Then
                keytypespecific &= " (expired on " & lic_start_date.ToString("yyyy-MM-dd") & ")"
                expired = True

            Else
                keytypespecific &= " (expires " & lic_start_date.ToString("yyyy-MM-dd") & ")"
            End If
        End If

        ' An invalid or expired key keeps its row but loses validity and every version flag, so
        ' load_grid_xg gives it no entitlement.
        If isinvalidlicense Or expired Then
            keyisvalid = False
            isextendedkey = False
            isv11key = False
            isv10key = False
            isv9key = False

        End If

        If isinvalidlicense Then
            keytypespecific = keytypespecific & " (invalid)"
        End If

        ' Shows a masked key mixed with pieces of the hash instead of the full key.
        disp_key = putchars(disp_key, disp_hash)
        If disp_key.StartsWith("...") Then disp_key = ""

        ' Version flags only count for new-format keys.
        If isnewformatkey = False Then isv11key = False : isv10key = False : isv9key = False

        Dim gRow As DataRow

        gRow = xg.DataRows.AddNew()

        gRow.Cells(0).Value = regname
        gRow.Cells(1).Value = disp_key
        gRow.Cells(2).Value = keytypespecific
        gRow.Cells(3).Value = activationvalue
        ' Column 4 holds the global reghash rather than this section's hash; the grid setup hides
        ' that column.
        gRow.Cells(4).Value = reghash
        ' The Tag drives comrem_Click, Act_Deact_Key and btnshowuse_Click, which map it back to
        ' the registry section.
        gRow.Tag = saveregsec

        gRow.EndEdit()

        gRow = Nothing

        If activationvalue <> "" Then xg.Columns(3).Visible = True


        Exit Sub
loadone_err:
        err_msg_simple("loadone", Err.Description, "")

    End Sub

    Public Sub unused_load_grid()
    End Sub

    ''' <summary>
    ''' Rebuilds the key grid and the status labels from the stored keys, and recomputes
    ''' licensed_for_v9/v10/v11 and license_state. Sections load in the order main, edition upgrade,
    ''' version upgrade; found_expired carries across them, so a main key needing activation also
    ''' blocks v10 entitlement from the later sections. license_changed makes it also refresh the
    ''' application's licensed state through Set_Licensed_State.
    ''' </summary>
    Private Sub load_grid_xg(ByVal license_changed As Boolean)

        On Error GoTo load_grid_xg_err

        Dim license_description As String
        Dim extra_info As String
        license_description = ""
        extra_info = ""

        Dim lic_interim As Boolean
        Dim k_validkeyoption As Boolean
        Dim u_validkeyoption As Boolean
        Dim v_validkeyoption As Boolean
        Dim k_newformatkey As Boolean
        Dim k_evalkey As Boolean
        Dim key_v9 As Boolean
        Dim key_v10 As Boolean
        Dim key_v11 As Boolean
        Dim needs_activation As Boolean
        Dim key_has_upgcode As Boolean
        Dim key_in_grace As Boolean

        lic_interim = False
        k_newformatkey = False
        k_evalkey = False
        licensed_for_v9 = False
        licensed_for_v10 = False
        licensed_for_v11 = False

        Dim found_expired As Boolean
        Dim main_lic_is_expired As Boolean
        Dim has_valid_upgcode As Boolean
        Dim within_grace_period As Boolean
        Dim licvx As String

        main_lic_is_expired = False
        license_state = ""
        found_expired = False
        licvx = ""
        has_valid_upgcode = False
        within_grace_period = False
        ' Row-dependent buttons start disabled or hidden; xg_CurrentRowChanged sets them again
        ' when a row is selected.
        comrem.Enabled = False
        btnact.Visible = False
        btninact.Visible = False

        grid_setup_xg(xg, True, True, "simple")

        ' Five columns: name, masked key, type, activation, and a hash column marked hidden.
        grid_setcols_xg(xg, "Name, Key (only first part shown), Key Type, Activation,Hash", "50,150,50,100,10", _
        False, "", "t,t,t,t,f", "t,t,t,t,t", True, "", False, "")

        xg.RowSelectorPane.Visible = True
        xg.RowSelectorPane.Width = 20


        If regname <> "" Or regtype = "F" Then 'regtype set to F if license is an OEM-supplied license file - lic file key treated as v9 for compatibility w future
            ' The main key also loads when regtype is "F" (license-file license) even without a
            ' stored name; lic_interim receives the extended-key flag.
            loadone("k", regkey, reghash, k_validkeyoption, _
            k_newformatkey, lic_interim, k_evalkey, key_v9, needs_activation, _
            key_v10, key_v11, key_has_upgcode, key_in_grace)
            If needs_activation Then
                found_expired = True
            End If

            ' An evaluation main key is not reported as needing activation.
            If is_eval_license(regname, regkey) Then
                found_expired = False
            End If

            If k_validkeyoption Then
                If key_v9 Then licensed_for_v9 = True
                ' v10 entitlement needs the key to be activated, whereas v11 entitlement needing
                ' activation instead marks the main license as expired for the message below.
                If key_v10 AndAlso Not found_expired Then licensed_for_v10 = True
                If key_v11 Then
                    If needs_activation Then
                        main_lic_is_expired = True
                    Else
                        licensed_for_v11 = True
                    End If
                End If
                If key_has_upgcode Then has_valid_upgcode = True
                If key_in_grace Then within_grace_period = True
            End If

            If k_validkeyoption Then license_state = "R"
            ' An extended main key overrides "R" with "X".
            If lic_interim Then license_state = "X"
        End If

        If regnameU <> "" Then
            ' Literal False arguments go to the ByRef parameters as temporary copies, so the
            ' new-format, extended and evaluation results of the upgrade sections are discarded.
            loadone("u", regkeyU, reghashU, u_validkeyoption, False, False, False, key_v9, _
            needs_activation, key_v10, key_v11, key_has_upgcode, key_in_grace)
            If needs_activation Then
                found_expired = True
            End If
            If u_validkeyoption Then
                If key_v9 Then licensed_for_v9 = True
                If key_v10 AndAlso Not found_expired Then licensed_for_v10 = True
                If key_v11 Then
                    If needs_activation Then
                        main_lic_is_expired = True
                    Else
                        licensed_for_v11 = True
                    End If
                End If
                If key_has_upgcode Then has_valid_upgcode = True
                If key_in_grace Then within_grace_period = True
            End If
        End If

        If regnameV <> "" Then
            loadone("v", regkeyV, reghashV, v_validkeyoption, False, False, False, key_v9, _
            needs_activation, key_v10, key_v11, key_has_upgcode, key_in_grace)
            If needs_activation Then
                found_expired = True
            End If


            ' licvx tracks the highest version of the version-upgrade key, starting at 8.
            licvx = "8"
            If v_validkeyoption Then
                If key_v9 Then
                    licensed_for_v9 = True
                    licvx = "9"
                End If
                If key_v10 Then
                    licvx = "10"
                    If Not found_expired Then licensed_for_v10 = True
                End If
                If key_v11 Then
                    licvx = "11"
                    If needs_activation Then
                        main_lic_is_expired = True
                    Else
                        licensed_for_v11 = True
                    End If
                End If
                If key_has_upgcode Then has_valid_upgcode = True
                If key_in_grace Then within_grace_period = True
            End If
        End If

        ' A stored upgrade code that matches a v10 key grants v11 and gets its own row, tagged so
        ' that remove can delete it even when shown in the activation column.
        If has_valid_upgcode And regv11upg <> "" Then

            'Add special row to get the v11 upgrade code
            licensed_for_v11 = True

            Dim gRow As DataRow
            gRow = xg.DataRows.AddNew()
            gRow.Cells(0).Value = "Upgrade Code"
            gRow.Cells(1).Value = regv11upg
            gRow.Cells(2).Value = "Upgrade to AQT v11"
            gRow.Cells(3).Value = "n/a"
            gRow.Cells(4).Value = ""
            gRow.Tag = "v11UpgCode"
            gRow.EndEdit()
            gRow = Nothing


        End If
        'Check that there is at least one activation

        Dim has_activations As Boolean
        has_activations = False
        ' Shows the activation column only if some row has activation text; the upgrade-code row's
        ' "n/a" counts.
        For Each i_cell_row As DataRow In xg.DataRows
            If i_cell_row.Cells(3).Value <> "" Then has_activations = True
        Next

        xg.Columns(3).Visible = has_activations

        If license_changed Then Set_Licensed_State(False)

        Dim tmpr1 As String
        ' Each ":" is a placeholder: the first Replace, limited to one match, fills the first slot
        ' and the second fills the rest, e.g. "You have an Edition Upgrade license only - you need
        ' to enter a Standard Edition license".
        tmpr1 = "You have : Upgrade license only - you need to enter a : Edition license"
        Dim tmpr As String
        tmpr = ""

        If u_validkeyoption Then 'U license
            tmpr = Replace(tmpr1, ":", "an Edition", , 1)
            tmpr = Replace(tmpr, ":", "Standard")
        ElseIf v_validkeyoption Then 'V license
            tmpr = Replace(tmpr1, ":", "a Version", , 1)
            tmpr = Replace(tmpr, ":", "Standard or Extended")
        End If
        Dim not_yet_v11 As Boolean


        not_yet_v11 = True
        Dim version_txt As String

        ' With an evaluation main key, any upgrade-only warning takes the place of the purchase
        ' hint.
        If k_evalkey Then 'E license
            license_description = "You are in Evaluation mode of AQT"
            If tmpr <> "" Then
                extra_info = tmpr
            Else
                extra_info = "Click on ""Purchase a License"" for details on how to purchase a license"
            End If
        Else
            If k_validkeyoption Then
                license_description = "You are licensed for the "
                ' An extended main key or any valid edition upgrade makes the license Extended.
                If lic_interim Or u_validkeyoption Then
                    license_description &= "Extended"
                Else
                    license_description &= "Standard"
                End If

                license_description &= " Edition of AQT "
                If licensed_for_v11 Then
                    license_description &= "v11"
                    not_yet_v11 = False
                Else
                    If licensed_for_v10 Then
                        license_description &= "v10"
                        not_yet_v11 = False
                    Else
                        ' v7 is reported only when neither the main key is new format nor any
                        ' valid upgrade key exists.
                        If k_newformatkey Or v_validkeyoption Or u_validkeyoption Then
                            If licensed_for_v9 Then
                                version_txt = "v9"
                            Else
                                version_txt = "v8"
                            End If
                        Else
                            version_txt = "v7 (or earlier)"
                        End If
                        license_description &= version_txt
                    End If
                End If
                ' Below v11, the hint asks for activation if a v11 key is waiting for it, and
                ' otherwise for a version upgrade purchase.
                If Not licensed_for_v11 Then 'update message to suggest go to v11
                    extra_info = "In order to run AQT v11 you need to "
                    If main_lic_is_expired Then
                        extra_info &= "activate your license"
                    Else
                        extra_info &= "purchase an AQT Version 11 Upgrade license"
                    End If
                End If

            Else
                license_description = "You are not licensed to run AQT"
                If tmpr <> "" Then
                    extra_info = tmpr
                End If
            End If
        End If

        If xg.DataRows.Count > 0 Then
            resize_grid_xg(xg, 1.4)
        End If

        ' The activation warning goes into the second label if it is empty, and otherwise replaces
        ' the main description.
        If found_expired Then
            Dim lic_error As String
            lic_error = "Your License Key needs to be Activated"
            If extra_info = "" Then
                extra_info = lic_error
            Else
                license_description = lic_error
            End If
        End If
        ' A license server refusal overrides every description worked out above.
        If LicenseServerFail Then
            license_description = "You are in Evaluation Mode. The License Server has denied your request to run AQT. "
        End If
        lblreg.Text = license_description
        lblreg2.Text = extra_info
        lblreg2.Visible = extra_info <> ""

        ' Moves the grace-period note up when the second label is empty, so no blank gap appears.
        If extra_info = "" Then
            lblreg3.Top = lblreg2.Top
        Else
            lblreg3.Top = lblreg2.Top + 100
        End If

        lblreg3.Visible = within_grace_period

        Exit Sub


load_grid_xg_err:
        err_msg_simple("load_grid", Err.Description, "")

    End Sub


    ''' <summary>
    ''' Masks a key by taking 2 hash characters before each of the first three 4-character key
    ''' groups and 2 more before each dotted tail. For s = "ABCDEFGHIJKL" and chars = "1234567890"
    ''' the result is "12ABCD-34EFGH-56IJKL-78....90....". An empty key is returned unchanged.
    ''' </summary>
    Private Function putchars(ByRef s As String, ByRef chars As String) As String

        Dim cs As String

        cs = s

        If s = "" Then
            putchars = s
            Exit Function
        Else
            cs = Mid(chars, 1, 2) & Mid(cs, 1, 4) & "-" & _
            Mid(chars, 3, 2) & Mid(cs, 5, 4) & "-" & _
            Mid(chars, 5, 2) & Mid(cs, 9, 4) & "-" & _
            Mid(chars, 7, 2) & "...." & Mid(chars, 9, 2) & "...."

        End If

        putchars = cs

    End Function


    ''' <summary>
    ''' When the row limit is still 50, raises it to 1000 and saves it under "Options"; comrem_Click
    ''' sets it back to 50 when the main key is removed.
    ''' </summary>
    Private Sub set_options()
        If opt.maxrows.value = 50 Then
            opt.maxrows.value = 1000
            opt.maxrows.SaveValue("Options")
        End If
    End Sub

    Private Sub comcontact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcontact.Click
        go_home("E")
    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        show_help(99, Me)
    End Sub

    ''' <summary>
    ''' Checks and stores a newly typed key. The key is split by getchars into the 20-digit part
    ''' (regchars) and a hash (codeident), and a checksum is built from the name plus the hash. The
    ''' hash's type letter routes the key to the main, edition-upgrade or version-upgrade test, and
    ''' the checkit remainder must match that test. Accepted keys are saved and verified through
    ''' SaveReg; regtypeval stays 0 for a rejected key, and SaveReg_ok reports the result from it.
    ''' </summary>
    Private Sub comkey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comkey.Click
        On Error GoTo comkey_Click_err

        Dim t_or_f As Double
        Dim regname As String
        Dim regkey As String
        Dim regtypeval As Short
        Dim regchars As String
        Dim codeident As String
        Dim part1 As Double
        Dim part2 As Double
        Dim shifterU As Double
        Dim shifter As Double
        Dim shifted_to_f As Double
        Dim shifted_to_e As Double
        Dim shifted_to_w As Double
        Dim i As Integer
        Dim codetoget As String
        Dim routine As String

        routine = "dbareg>comkey"

        Dim is_upg_key As Boolean
        Dim ack_md_update As Boolean

        codeident = ""
        shifted_to_f = 0
        shifted_to_e = 0
        regchars = ""
        startkey = 8293
        ' Every input here is zero, so t_or_f, shifted_to_w and shifted_to_e all come out 0; after
        ' startkey is set to 0, shifter and shifterU are 0 as well.
        t_or_f = Int(shifted_to_f / startkey)
        shifted_to_w = shifted_to_f - (startkey * t_or_f)
        shifted_to_e = shifted_to_w * (10 ^ 10) + Val(shifted_to_e)
        t_or_f = Int(shifted_to_e / startkey)
        ' Resetting startkey here makes the checksum below start from 0.
        startkey = 0
        shifter = shifted_to_e - (startkey * t_or_f)
        shifterU = shifter

        ack_md_update = True
        If txtregkey.Text = "" Then Exit Sub

        regkey = Trim(txtregkey.Text)

        'remove space from regname here
        regname = Trim(UCase(Replace(txtregname.Text, " ", "")))

        ' Text beginning "hsqy" is an upgrade code rather than a key; it is accepted only if it
        ' matches a stored v10 hash, and is then saved and shown as its own grid row.
        If regkey.StartsWith("hsqy") Then
            'Add a v11 upgrade code 
            If Check_upgrade_code_ok(regkey) Then
                regv11upg = regkey
                Save_Setting("Register", "v11UpgCode", regv11upg, False, False, False)
                load_grid_xg(True)
            Else
                MsgBox("Upgrade Code is invalid")
            End If

            Exit Sub
        End If

        If Len(regname) < 3 Then Exit Sub

        regkey = Replace(regkey, " ", "")

        ' getchars fills regchars with the part given to checkit and codeident with the hash that
        ' carries the type letter.
        getchars(regkey, regchars, codeident)

        'appended code comes second
        regname = regname & UCase(codeident)
        If Len(regname) > 20 Then regname = Microsoft.VisualBasic.Right(regname, 20)

        ' Repeated so the checksum loop can read 20 characters, as in get_key_type.
        regname = regname & regname & regname & regname

        For i = 1 To 20
            startkey = startkey + Asc(Mid(regname, i, 1)) * i
        Next i
        regtypeval = 0

        ' A hash that does not match the name jumps straight to the result with regtypeval 0,
        ' which reports the key as incorrect.
        If check_user_hash(txtregname.Text, codeident) = False Then GoTo SaveReg_ok

        Dim xtyp As String

        xtyp = LCase(Mid(codeident, 4, 1))

        ' Licenses flagged by surrlic, or failing the expiry check on the next line, leave
        ' silently; those routines report any message themselves.
        If Module1.surrlic(codeident, True) Then Exit Sub

        If check_key_expiry(txtregname.Text, "", codeident, #1/1/2007#, True, True) = False Then Exit Sub

        ' Type letters s, x, a, b, h and i, or any unlisted letter, fall through to the main-key
        ' test; upgrade letters jump to their own tests.
        Select Case xtyp
            Case "s", "x", "a", "b", "h", "i"
            Case "u", "c", "j"
                GoTo regupg_key_test
            Case "v", "d", "k"
                GoTo regver_key_test
        End Select

        ' A v11 key replacing a stored v10-only key is allowed even when the old key is activated;
        ' the old activations are then removed through DeactLicense.
        is_upg_key = check_v10date(reghash) And Not check_v11date(reghash) And check_v11date(codeident)

        If reg_has_activation_code("k") And Not is_upg_key Then
            ' license already has activation code
            codetoget = "Standard/Extended"
            GoTo already_activated
        End If

        shifter = checkit(regchars, startkey, part1, part2)

        ' A remainder of 0 with a standard letter (or none) gives a standard license, and 19 with
        ' an extended letter (or none) an extended one; a letterless key could match either.
        If shifter = 0 And (xtyp = "s" Or xtyp = "" Or xtyp = "a" Or xtyp = "h") Then
            regtype = "R"
            regtypeval = 1
        End If

        If shifter = 19 And (xtyp = "x" Or xtyp = "" Or xtyp = "b" Or xtyp = "i") Then
            regtype = "X"
            regtypeval = 2
            load_options.numrows = 0
        End If

        If regtypeval > 0 Then
            If is_upg_key Then
                DeactLicense("k", codeident)
            End If
            regcarry = shifter
            ModLicense.regname = txtregname.Text
            ModLicense.regkey = regchars
            reghash = codeident

            ModLicense.part1 = part1
            ModLicense.part2 = part2

            ' The key is stored translated with regkey2 and regkey1, and SaveReg reads every value
            ' back; a failed read-back jumps on with ack_md_update False.
            regchars = Translate(ModLicense.regkey, regkey2, regkey1)
            ack_md_update = SaveReg("Name4", "Key4", "Keyh", ModLicense.regname, regchars, reghash)
            If Not ack_md_update Then GoTo SaveReg_ok
            set_options()
        Else
            ' A key with no hash that matched neither main remainder is retried as an edition
            ' upgrade.
            If codeident = "" Then GoTo regupg_key_test
        End If

        GoTo SaveReg_ok

regupg_key_test:

        is_upg_key = check_v10date(reghashU) And Not check_v11date(reghashU) And check_v11date(codeident)

        If reg_has_activation_code("u") And Not is_upg_key Then
            ' license already has activation code
            codetoget = "Edition Upgrade"
            GoTo already_activated
        End If


        shifterU = checkit(regchars, startkey, part1, part2)
        ' Edition upgrades must leave remainder 7; they raise a standard registration to extended
        ' at once.
        If shifterU = 7 Then
            If is_upg_key Then
                DeactLicense("u", codeident)
            End If
            regtypeval = 2
            regcarryU = shifterU

            regnameU = txtregname.Text
            regkeyU = regchars
            reghashU = codeident

            part1U = part1
            part2U = part2

            If regtype = "R" Then
                regtype = "X"
                load_options.numrows = 0
            End If

            ' license_state comes from the last grid rebuild, so the warning appears when no valid
            ' main key was shown.
            If license_state = "" Then
                MsgBox("Warning: you have entered an Edition Upgrade key, yet you do not have a Standard Edition key", MsgBoxStyle.Exclamation)
            End If

            regchars = Translate(regkeyU, regkey2, regkey1)
            ack_md_update = SaveReg("NameU", "KeyU", "KeyhU", regnameU, regchars, reghashU)
            If Not ack_md_update Then GoTo SaveReg_ok

        End If
        GoTo SaveReg_ok

regver_key_test:

        is_upg_key = check_v10date(reghashV) And Not check_v11date(reghashV) And check_v11date(codeident)


        If reg_has_activation_code("v") And Not is_upg_key Then
            ' license already has activation code
            codetoget = "Version Upgrade"
            GoTo already_activated
        End If

        shifter = checkit(regchars, startkey, part1, part2)

        ' Version upgrades must leave remainder 51; the warning is skipped when
        ' version_trial_expired is set.
        If shifter = 51 Then
            If is_upg_key Then
                DeactLicense("v", codeident)
            End If

            regnameV = txtregname.Text
            regkeyV = regchars
            reghashV = codeident

            part1V = part1
            part2V = part2
            If license_state = "" And Not version_trial_expired Then
                MsgBox("Warning: you have entered a Version Upgrade key, but you do not have a Standard or Extended Edition key", MsgBoxStyle.Exclamation)
            End If
            regtypeval = 3
            regchars = Translate(regkeyV, regkey2, regkey1)
            ack_md_update = SaveReg("NameV", "KeyV", "KeyhV", regnameV, regchars, reghashV)
        End If

SaveReg_ok:


        ' The 6th rejection closes this form and the main window and ends the process; earlier
        ' ones pause one second.
        If regtypeval = 0 Then

            num_attempts = num_attempts + 1

            MsgBox("Registration key incorrect" & vbCrLf & "Click Help for information on how to enter your key", MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxHelp)

            If num_attempts > 5 Then
                On Error Resume Next
                Me.Close()
                Application.DoEvents()
                dbamdi.Close()
                End
            End If
            Sleep(1000)
            Exit Sub
        Else

            ' A saved key is reported as loaded only if SaveReg could read back all three values.
            If ack_md_update Then
                MsgBox("License Key loaded OK", MsgBoxStyle.Information)
            Else
                MsgBox("Unable to load the License Key into the Registry. " & vbCrLf &
                       "This can happen if there are some entries in the LOCAL_MACHINE part of the registry which AQT is unable to remove. Contact Zalvitra Associates for more information on how to resolve this.", MsgBoxStyle.Exclamation)
            End If

        End If
        ' Refreshes activation for the stored licenses before the grid is rebuilt with the new
        ' key.
        reg_activation_licenses_if_required("", "", False, True, False, Nothing, "")

        load_grid_xg(True)

        Exit Sub

already_activated:
        MsgBox("You cannot enter a " & codetoget & " key as one already exists. You must first Deactivate your existing " & codetoget & " key before loading this key.", MsgBoxStyle.Exclamation)
        Exit Sub


comkey_Click_err:
        err_msg_simple(routine, Err.Description, "")

    End Sub

    ''' <summary>
    ''' Removes every activation of one key section and deletes its stored activation codes, tracing
    ''' the new hash when debugging is on; comkey_Click calls it before a v11 key replaces a v10
    ''' key.
    ''' </summary>
    Public Sub DeactLicense(ByVal keytype As String, ByVal hashval As String)

        Dim routine As String
        Dim m As String
        If dbug Then
            routine = "dbareg>comreg"
            m = "Deactivating existing AQT v10"
            mod_trace(routine, m, reghash, hashval, "", "", "", "", "")
        End If

        reg_deactivate_all("", "(auto deact). New license=" & hashval, False, keytype)

        reg_del_activation_code_all(keytype)

    End Sub

    ''' <summary>
    ''' Writes name, key and hash to the registry and confirms each by reading it back; it returns
    ''' True only when all three match. On the first mismatch it calls Get_Registration_Key again
    ''' with its third argument True and returns False.
    ''' </summary>
    Private Function SaveReg(ByVal NameKey As String, ByVal KeyKey As String, ByVal HashKey As String, ByVal NameVal As String, ByVal KeyVal As String, ByVal HashVal As String) As Boolean
        Dim ack_val As String

        SaveReg = False

        Save_Registration_Key(NameKey, NameVal)
        Save_Registration_Key(KeyKey, KeyVal)
        Save_Registration_Key(HashKey, HashVal)

        ack_val = Get_Registration_Key(NameKey, False, False)
        If ack_val <> NameVal Then
            Get_Registration_Key(NameKey, False, True)
            Exit Function
        End If
        ack_val = Get_Registration_Key(KeyKey, False, False)
        If ack_val <> KeyVal Then
            Get_Registration_Key(KeyKey, False, True)
            Exit Function
        End If
        ack_val = Get_Registration_Key(HashKey, False, False)
        If ack_val <> HashVal Then
            Get_Registration_Key(HashKey, False, True)
            Exit Function
        End If
        Return True

    End Function


    Private Sub comlic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comlic.Click
        dbalic.ShowDialog()
    End Sub
	
	Private Sub compayonline_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles compayonline.Click
		go_home("P")
	End Sub
	
	Private Sub comreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comreg.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Deletes the selected key after several checks: evaluation rows and activated keys (except
	''' the upgrade-code row) are refused, and keys supplied by a license file cannot be deleted.
	''' Success is judged by re-reading the registry name afterwards, since deleting may not take
	''' effect.
	''' </summary>
	Private Sub comrem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrem.Click
        On Error GoTo comrem_Click_err

        Dim display_txt As String
        Dim check As String
        Dim zero_it As Boolean

        If xg.DataRows.Count <= 0 Then Exit Sub
        If xg.CurrentRow Is Nothing Then Exit Sub
        If TypeOf xg.CurrentRow Is DataRow = False Then Exit Sub
        Dim curr_row As DataRow
        curr_row = xg.CurrentRow

        If curr_row.Cells(0).Value = "Evaluation" Then
            Exit Sub
        End If

        'If row is activated then must be de-activated first
        If curr_row.Cells(3).Value = "Activated" And curr_row.Tag <> "v11UpgCode" Then
            MsgBox("You must DeActivate this key before you can delete it")
            Exit Sub
        End If

        display_txt = curr_row.Cells(2).Value

        ' Drops the "(expires ...)" or "(expired on ...)" suffix for the confirmation text.
        display_txt = text_before(display_txt, "(expire")

        Select Case curr_row.Tag
            Case "k"
                check = "Name4"
            Case "u"
                check = "NameU"
            Case "v"
                check = "NameV"
            Case Else
                ' Any other tag (only the upgrade-code row in practice) maps to the upgrade code's
                ' setting name.
                check = "v11UpgCode"
        End Select

        If Not aqtlic_coll Is Nothing Then
            For Each aqtlic_sel As aqtlic_parm In aqtlic_coll
                ' Names match case-insensitively, so a license-file parameter with the same
                ' registry name blocks the removal.
                If StrComp(aqtlic_sel.parmname, check, CompareMethod.Text) = 0 Then
                    MsgBox("This license is delivered in a License File, so cannot be deleted", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Next
        End If


        If MsgBox("Do you really want to remove your """ & display_txt & """ key?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


            Select Case curr_row.Tag
                Case "k" ' original code

                    Delete_Registration_Key("Key4")
                    Delete_Registration_Key("Name4")
                    Delete_Registration_Key("Keyh")
                    reg_del_activation_code_all("k")

                    ' Globals are cleared only once the name is gone from the registry; the main
                    ' key falls back to regtype "F" and the 50-row limit.
                    If Get_Registration_Key("Name4", False, False) = "" Then
                        regname = ""
                        reghash = ""
                        regkey = ""
                        regtype = "F"
                        opt.maxrows.value = 50
                        zero_it = True
                    End If

                Case "u"    ' edition upgrade code

                    Delete_Registration_Key("KeyU")
                    Delete_Registration_Key("NameU")
                    Delete_Registration_Key("KeyhU")
                    reg_del_activation_code_all("u")
                    If Get_Registration_Key("NameU", False, False) = "" Then
                        regnameU = ""
                        reghashU = ""
                        regkeyU = ""
                        ' Removing the edition upgrade turns an extended registration back into
                        ' standard.
                        If regtype = "X" Then regtype = "R"
                        zero_it = True
                    End If

                Case "v"  ' version upgrade code

                    Delete_Registration_Key("KeyV")
                    Delete_Registration_Key("NameV")
                    Delete_Registration_Key("KeyhV")
                    reg_del_activation_code_all("v")
                    If Get_Registration_Key("NameV", False, False) = "" Then
                        regnameV = ""
                        reghashV = ""
                        regkeyV = ""
                        zero_it = True
                    End If

                Case "v11UpgCode"

                    Delete_Setting("Zalvitra", "Register", "v11UpgCode", False)
                    If Get_Registration_Key("v11UpgCode", False, False) = "" Then
                        regv11upg = ""
                        zero_it = True
                    End If

            End Select
            ' zero_it stays False when the registry value survived the delete, so the message
            ' reports missing permission.
            If Not zero_it Then
                MsgBox("You do not have authority to remove this key", MsgBoxStyle.Exclamation)
            Else
                MsgBox("Registration key removed", MsgBoxStyle.Information)

            End If
        End If
        ' The grid is rebuilt even when the user answered No.
        load_grid_xg(True)

        Exit Sub

comrem_Click_err:
        err_msg_simple("comrem_Click", Err.Description, "")
    End Sub

    Private Sub comvisit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comvisit.Click
        go_home("H")
    End Sub

    Private Sub dbareg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)

        If oem_mode Then
            Label4.Text = "You are licensed for a limited-feature OEM version of AQT." & vbCrLf &
            "To upgrade to a Full Version of AQT will cost $180 USD." & vbCrLf &
            "Please contact Zalvitra Associates at registration@vendor.example if you wish to do this."
            compayonline.Enabled = False
        Else
            If IsIBMLic() Then
                Label4.Text = "This edition of AQT is licensed to IBM Corporation."
                Label4.TextAlign = ContentAlignment.MiddleCenter
                compayonline.Enabled = False
            Else
                Label4.Text = "To fully activate all the features of AQT you must purchase a license. " & vbCrLf &
                            "Do this by clicking on ""Purchase a License"". This will take you to our web page that describes the purchase procedure, and has a link to our online retailer." & vbCrLf & vbCrLf &
                            "Once your payment has been processed you will be emailed a registration key." & vbCrLf &
                            "Enter the registration Name and Key into the Enter New Key box."

            End If
        End If
        txtregname.Text = ""
        txtregkey.Text = ""
        ' Builds the grid without refreshing the licensed state, since nothing has changed yet.
        load_grid_xg(False) 'being used
        set_backcolor(Me, Nothing)
        check_enabled()
        Me.Text = "Product Registration - " & AQT_Version(True)
        licensed_for_v10 = False
    End Sub

    Private Sub txtregkey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtregkey.TextChanged
        check_enabled()
    End Sub

    Private Sub txtregname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtregname.TextChanged
        check_enabled()
    End Sub

    ''' <summary>
    ''' Returns the version label for a hash with a trailing space: "v8 " by default, "v9 " if the
    ''' v9 check passes, then overridden by v10 and finally v11, so a hash passing both v10 and v11
    ''' checks gives "v11 ".
    ''' </summary>
    Function keyver(ByRef reghash As String) As String
        Dim lictyp As String
        Dim isv10 As Boolean
        isv10 = False
        If check_v9date(reghash) Then
            lictyp = "v9 "

        Else
            lictyp = "v8 "

        End If

        If check_v10date(reghash) Then
            lictyp = "v10 "
            isv10 = True
        End If

        If check_v11date(reghash) Then
            lictyp = "v11 "
            isv10 = False
        End If

        Return lictyp

    End Function


    ''' <summary>
    ''' Matches the buttons to the selected row's activation cell: deactivate only for "Activated",
    ''' activate only for "Not activated", remove for unactivated rows or the upgrade-code row, and
    ''' usage display for either activation state when the option is on.
    ''' </summary>
    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xg.CurrentRowChanged
        Dim actcode As String

        Try
            If xg.CurrentRow Is Nothing Then Exit Sub
            If TypeOf xg.CurrentRow Is DataRow = False Then Exit Sub
            Dim curr_row As DataRow
            curr_row = xg.CurrentRow

            actcode = curr_row.Cells(3).Value

            btninact.Visible = (actcode = "Activated")
            comrem.Enabled = (actcode = "" Or actcode = "n/a" Or actcode = "Not activated" Or (curr_row.Tag = "v11UpgCode"))
            btnact.Visible = (actcode = "Not activated")
            btnshowuse.Visible = ((actcode = "Activated" Or actcode = "Not activated") And opt.ActivationShowUsage.value)

        Catch ex As Exception
            Exit Sub
        End Try


    End Sub

    Function eval_license_unused(ByVal rname As String, ByVal kval As String) As Boolean 'Replaced by is_eval_license()
        ' True for a trimmed name of exactly "Evaluation" or a key starting "TEMP-".
        eval_license_unused = Trim(rname) = "Evaluation" Or Microsoft.VisualBasic.Left(kval, 5) = "TEMP-"

    End Function

    ''' <summary>
    ''' Deactivates the selected key through the activation dialog and rebuilds the grid.
    ''' </summary>
    Private Sub btninact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btninact.Click
        Dim tag_txt As String 'k u or v to indicate type of key
        Dim regfullkey As String
        regfullkey = ""
        If xg.CurrentRow Is Nothing Then Exit Sub
        tag_txt = xg.CurrentRow.Tag
        'Deactivate (from licensing server)
        Act_Deact_Key(False, tag_txt, regfullkey)
        load_grid_xg(True)
    End Sub

    ''' <summary>
    ''' Fills the activation dialog with the selected row's name, full key and activation state,
    ''' shows it modally, then rebuilds the grid. The full key comes from the stored key and hash of
    ''' the row's section; other tags leave it empty. Exceptions end the call quietly.
    ''' </summary>
    Private Sub Act_Deact_Key(ByVal ActKey As Boolean, ByVal keytype As String, ByRef regfullkey As String)

        Try
            If xg.CurrentRow Is Nothing Then Exit Sub
            If TypeOf xg.CurrentRow Is DataRow = False Then Exit Sub
            Dim curr_row As DataRow
            curr_row = xg.CurrentRow

            regfullkey = ""
            Select Case curr_row.Tag
                Case "k"
                    regfullkey = reg_full_key(regkey, reghash)

                Case "u"
                    regfullkey = reg_full_key(regkeyU, reghashU)

                Case "v"
                    regfullkey = reg_full_key(regkeyV, reghashV)

            End Select
            'Do the activation/deactivation
            dbaact.actregname = curr_row.Cells(0).Value
            dbaact.actregkey = regfullkey
            dbaact.actcode = curr_row.Cells(3).Value

            dbaact.do_activate = ActKey
            dbaact.keytype = keytype

            dbaact.ShowDialog()
            load_grid_xg(True)

        Catch ex As Exception
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Runs activation for the selected key; if the main key then passes the activation check,
    ''' regtype is set from the hash type letter and the row limit is raised through set_options.
    ''' </summary>
    Private Sub btnact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnact.Click
        'can only appear if supressions > 0 and indicates that computer was activated but has not yet been deactivated

        Dim act_flag As Boolean
        Dim tag_txt As String 'k u or v to indicate type of key
        Dim regfullkey As String
        regfullkey = "" 'not used on actkey
        Try
            If xg.CurrentRow Is Nothing Then Exit Sub
            tag_txt = xg.CurrentRow.Tag

            'Show the key activation dialog box and activate the license
            Act_Deact_Key(True, tag_txt, regfullkey)
            Select Case tag_txt
                Case "k"
                    If reg_is_activation_key_ok(regkey, reghash, tag_txt, act_flag, "") Then
                        ' Mid is not lower-cased here, so only lower-case type letters change
                        ' regtype.
                        Select Case Mid(reghash, 4, 1)
                            Case "s", "a", "h"
                                regtype = "R"
                                set_options()
                            Case "x", "b", "i"
                                regtype = "X"
                                set_options()
                        End Select
                    End If

                Case "u"
                    If reg_is_activation_key_ok(regkeyU, reghashU, tag_txt, act_flag, "") Then
                    End If
                Case "v"
                    If reg_is_activation_key_ok(regkeyV, reghashV, tag_txt, act_flag, "") Then
                    End If

            End Select
        Catch ex As Exception
            Exit Sub

        End Try


    End Sub

    ''' <summary>
    ''' Accepts an upgrade code that matches any of the three stored hashes after trimming; an empty
    ''' code is rejected before trimming, so a code of spaces only still reaches the checks.
    ''' </summary>
    Private Function Check_upgrade_code_ok(ByVal upgcode As String) As Boolean
        If upgcode = "" Then Return False
        upgcode = upgcode.Trim
        If Check_one_upgrade_code(reghash, upgcode) Then Return True
        If Check_one_upgrade_code(reghashU, upgcode) Then Return True
        If Check_one_upgrade_code(reghashV, upgcode) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Only a v10 hash can validate an upgrade code; empty or non-v10 hashes return False.
    ''' </summary>
    Private Function Check_one_upgrade_code(ByVal hashcode As String, ByVal upgcode As String) As Boolean
        If hashcode = "" Then Return False
        If check_v10date(hashcode) Then 'If key is v10 then look for the first part of the upgrade code in the hash
            Return check_v11_upgrade_code(hashcode, upgcode)

        Else
            Return False
        End If

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Shows activation usage for the selected key; rows other than k, u or v give an empty key and
    ''' no dialog, and a missing current row raises an exception that is swallowed.
    ''' </summary>
    Private Sub btnshowuse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnshowuse.Click

        Try
            Dim tag_txt As String 'k u or v to indicate type of key
            tag_txt = xg.CurrentRow.Tag
            Dim regfullkey As String
            Select Case tag_txt
                Case "k"
                    regfullkey = ModLicense.reg_full_key(regkey, reghash)

                Case "u"
                    regfullkey = ModLicense.reg_full_key(regkeyU, reghashU)

                Case "v"
                    regfullkey = ModLicense.reg_full_key(regkeyV, reghashV)

                Case Else
                    regfullkey = ""
            End Select


            If regfullkey <> "" Then
                dbalicshow.ShowActivationData = True
                dbalicshow.show_regkey = regfullkey
                dbalicshow.ShowDialog()
            End If

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

End Class
