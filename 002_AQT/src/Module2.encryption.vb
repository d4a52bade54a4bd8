Option Explicit On
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Partial Module Module2
    Private Function do_enc_older(ByVal s As String, ByRef ptype As Short) As String
        ' this reinterprets the input as ASCII and expands the output to double the length
        ' ptype 0=public, 1=Customer 2=Registered
        ' 47 msec for a 584 character string
        Dim padlen As Short
        On Error GoTo ErrEncrypt
        Dim sx, sbin As String
        do_enc_older = ""
        sbin = ""
        s = s & Chr(1)

        Dim slen, k As Short, j, p As Short, x As Short
        Dim usercode As String

        Dim pwdarr(6) As String
        Dim pmap As String, pwdpass As Short
        Dim pcode(4) As Short
        slen = Len(s)
        ' make sure slen is at least 10
        If slen < 10 Then padlen = 10 - slen

        s = s & Left("thequickbrownfoxjumps", padlen)
        slen = Len(s)
        pwdarr(1) = "381659247"
        pwdarr(2) = "192837465"
        pwdarr(3) = "214365879"
        pwdarr(4) = "321984756"
        pwdarr(5) = "876213495"
        pwdarr(6) = "635149827"
        For j = 1 To 4
            pcode(j) = 0
        Next j
        ' generate 4 digits from 0-9 to represent the permutations to comb the string
        If ptype > 0 Then
            If ptype = 1 Then
                usercode = get_usercode(True)
                pwdpass = 10
            Else
                usercode = get_usercode(False)
                pwdpass = 0
            End If
            For j = 1 To 4
                x = Val(Mid(usercode, j, 1))
                If x >= 6 Then x = x - 6
                pcode(j) = x + 1 'get remainder digit /6
            Next j
        Else
            pwdpass = Val(Right(Date.Now.ToString("HHmmss"), 1)) + 1 'get seconds as rchs
            If pwdpass > 6 Then pwdpass = pwdpass - 6
            pcode(1) = pwdpass
        End If
        For k = 1 To 4
            sbin = s
            If pcode(k) = 0 Then Exit For
            pmap = pwdarr(pcode(k))
            For j = 1 To slen
                If j < 10 Then
                    p = Val(Mid(pmap, j, 1))
                    Mid(sbin, p, 1) = Mid(s, j, 1)
                End If
            Next j
            s = sbin
        Next k
        ' add the encrypted text back onto the original text
        s = sbin & Mid(s, 10) & Chr(65 + pwdpass)
        slen = Len(s)
        For j = 1 To slen
            ' now separate each byte out to 2 possible alphas
            sx = VB6Format(Asc(Mid(s, j, 1)), "000")

            do_enc_older = do_enc_older & Chr(65 + Mid(sx, 3, 1)) & Chr(97 + Val(Mid(sx, 1, 2)))
        Next j
        'remember do_enc_older starts off as a null sting (zero length)
        Exit Function
ErrEncrypt:
        do_enc_older = Err.Description

    End Function
    ''' <summary>
    ''' decrypts a string that is stored in the ".ini" file in encrypted form
    ''' to prevent casual snooping of passwords stored there. It is not necessary to
    ''' store encrypted form information anywhere else
    ''' </summary>
    ''' <param name="s">encrypted text string to decrypt</param>
    ''' <returns>decrypted string</returns>
    ''' <remarks>Essential to ensure that each update to the testkit changes the password
    ''' encryption algorithm by continuing the sequence specified. if any testkit 
    ''' specific encryption changes are introduced, add this to the code segment</remarks>
    Public Function do_dec(ByVal s As String) As String
        ' ptype=1 customer 0=public 2=Registered
        ' calls get_usercode(ptype) to get numeric digits
        Dim on_error As Boolean = True
        On Error GoTo ErrAlpha
        do_dec = ""
        Dim dPassword, user_sid, decoded As String
        dPassword = ""
        user_sid = ""
        Dim TR_state As Boolean = False
        If s = "" Then Return s
        Select Case Left(s, 1)
            Case "*"
                user_sid = realuser & get_usercode(True)
            Case "#"
                user_sid = get_usercode_new(2)
                on_error = False
            Case "@"
                user_sid = get_usercode_new(1)
                on_error = False
            Case "$"
                user_sid = get_usercode_new(0)
                on_error = False
                'registered code
            Case "&"
                user_sid = get_usercode_new(2, True)
                'Customer code
            Case "+"
                user_sid = get_usercode_new(1, True)
            Case "^"
                user_sid = get_usercode_new(0, True)
            Case Else
                ' old code
                GoTo ErrDecrypt
        End Select

        If s.Length < 2 Then
            s = ""
        Else
            s = Mid(s, 2)
            s = Right(s, 2) & Left(s, s.Length - 2)
        End If
        If Left(s, 1) = "#" Then
            s = Mid(s, 2)
            decoded = HexToStr(s)
        Else
            If CultureGet().Contains("TR") Then
                TR_state = True
                CultureSet()
            End If

            decoded = s
            If TR_state Then CultureReset()
        End If

        If on_error Then
            decoded = Decrypt(decoded, user_sid, dPassword)

        Else  ' old code
            decoded = Base64Decode(decoded)
            decoded = encryptRSA(decoded, user_sid, dPassword, False)
        End If
        If dPassword <> "" Then
            dPassword = "Password decryption failed with " & dPassword
            If Not batchmode Then MsgBox(dPassword)
            err_msg_debug("do_dec", dPassword, "")
            Return ""
        End If
        Return text_before(decoded, vbNullChar)


        ' now we continue with the old code.

ErrDecrypt:
        Dim se, pmap As String

        Dim iout, slen, pi, k As Short, j As Short, x As Short, xn As Short, ns As Short
        Dim usercode As String

        Dim pwdarr(6) As String
        Dim pcode(4) As Short
        usercode = ""
        ' enable tag error detection for old code
        On Error GoTo ErrAlpha
        ' use this if you are reversing the do_enc() algorithm

        slen = Len(s)

        pwdarr(1) = "371854926"
        pwdarr(2) = "135798642"
        pwdarr(3) = "214365879"
        pwdarr(4) = "321689754"
        pwdarr(5) = "546793218"
        pwdarr(6) = "482531976"

        ' reconstitute the string into separate ascii values
        se = ""

        For j = 1 To CInt(slen / 2)
            x = Asc(Mid(s, j * 2 - 1, 1))
            xn = Asc(Mid(s, j * 2, 1))
            ns = CShort(VB6Format(xn - 97, "00") & VB6Format(x - 65, "0"))
            se = se & Chr(Val(ns))
        Next j
        s = se
        For j = 1 To 4
            pcode(j) = 0
        Next j
        ' calculate the password version from the last digit of the re-combined string before expansion
        k = Asc(Right(s, 1)) - 65
        If k > 10 Then
            Return ""
        End If
        ' if the last character is A or K we use the current usercode
        If (k = 0) Or (k = 10) Then ' returns 2 for public version
            If k = 0 Then usercode = get_usercode(False) 'else 1 for customer version
            If k = 10 Then usercode = get_usercode(True)

            For j = 1 To 4
                xn = Val(Mid(usercode, j, 1))
                If xn >= 6 Then xn = xn - 6
                pcode(j) = xn + 1 'get remainder digit /6
            Next j

        Else ' otherwise it is an encrypted string created in a historic location where the user id was stored as a single digit between 1 and 4
            pcode(1) = k ' retrieve the specific password encoding algorithm used 
        End If

        ' use the combination of input digits to decide which encodings to unwind from the string
        pi = 4
        Do While pi >= 1 'work backwards to unwrap the layers
            If pcode(pi) > 0 Then
                pmap = pwdarr(pcode(pi))
                se = s
                For j = 1 To 9
                    iout = Val(Mid(pmap, j, 1))
                    Mid(se, iout, 1) = Mid(s, j, 1)
                Next j
                s = se
            End If
            pi += -1

        Loop

        se = se & Mid(s, 10)


        j = InStr(se, Chr(1))
        If j > 0 Then se = Left(se, j - 1)
        Return se
ErrAlpha:
        err_msg_debug("do_dec", Err.Description, "")
        do_dec = ""
        If TR_state Then CultureReset()

    End Function
    Public Function get_usercode_new(ByRef password_type As Short, Optional ByVal newcode As Boolean = False) As String
        ' 0001 to 9999
        ' 0                        public
        ' 1    Original              customer
        ' 2    modified by user id   Registered

        Dim rv As Double, rs, newhn, test_hostname As String, ichr As String
        Dim ihn As Short, ichn As Short
        get_usercode_new = ""
        Try
            Select Case password_type
                Case 0 ' Public
                    get_usercode_new = "8150"
                Case 1 ' this is the Customer Version
                    If newcode Then
                        rv = 0
                        If hostname = "" Then hostname = get_host_name()
                        newhn = text_before(hostname, ".").ToLower & "fyrht"
                        newhn = Left(newhn & newhn & newhn & newhn & newhn, 20)
                        ihn = Len(newhn)
                        For ichn = 1 To ihn
                            rv += Asc(Mid(newhn, ichn, 1)) * ichn
                        Next ichn
                        rs = rv.ToString
                        ichr = "1234567890."
                        test_hostname = "mpWq6I9rTw2"
                        rs = Translate(rs, ichr, test_hostname)
                        get_usercode_new = rs
                    Else
                        If syscode = "" Then
                            syscode = Get_Setting("Register", "RegDate", "", True, True)
                            If syscode = "" Then
                                syscode = Right(Date.Now.ToString("HHmmss"), 4)
                                Save_Setting("Register", "RegDate", syscode, True, True, False)
                            End If
                            syscode = Get_Setting("Register", "RegDate", "", True, True)
                            If syscode = "" Then
                                Dim emsg As String = "Unable to store encryption key in the registry. You may need admin rights on you machine to run this function"
                                If Not batchmode Then MsgBox(emsg)
                                err_msg_debug("get_usercode", emsg, "")
                                Exit Function
                            End If
                        End If


                        get_usercode_new = syscode


                    End If
                Case 2 ' Registered


                    If newcode Then
                        get_usercode_new = reg_get_user_uniqueid_current()

                        ichr = "1234567890."
                        test_hostname = "mpWq6I9rTw2"
                        get_usercode_new = Translate(get_usercode_new, ichr, test_hostname)

                    Else
                        If usercode = "" Then
                            usercode = Get_Setting("Options", "MaxWidth", "", False, False)
                            If usercode = "" Then
                                usercode = Right(Date.Now.ToString("HHmmss"), 4)
                                Save_Setting("Options", "MaxWidth", usercode, False, False, False)
                            End If
                        End If
                        get_usercode_new = usercode
                    End If

            End Select
        Catch ex As Exception
            ' should not get an error, but if it does, default to a known value
            get_usercode_new = "0000"
        End Try
    End Function
    ''' <summary>
    ''' encrypts a string so that it is stored in the ".dat" registry file
    ''' to prevent casual snooping of passwords stored there. It is not necessary to
    ''' store encrypted form information anywhere else
    ''' </summary>
    ''' <param name="s">text string to encrypt</param>
    ''' <returns>encrypted string</returns>
    ''' <remarks>Essential to ensure that each update to the testkit changes the password
    ''' encryption algorithm by continuing the sequence specified. if any testkit 
    ''' specific encryption changes are introduced, add this to the code segment</remarks>
    Friend Function do_enc(ByVal s As String, ByRef ptype As Short) As String


        ' ptype=1 customer 0=public 2= registered
        ' calls get_usercode_new(ptype) to get numeric digits
        On Error GoTo ErrEncrypt
        do_enc = ""
        Dim esecr, emsg, user_sid, reverse As String
        emsg = ""
        Dim prefix As String = ""
        If s = "" Then Return s
        user_sid = get_usercode_new(ptype, True)
        Select Case ptype
            Case 0
                prefix = "^"
            Case 1
                prefix = "+"
            Case 2
                prefix = "&"
        End Select

        reverse = DateAndTime.Timer.ToString
        Dim pi As Integer
        pi = InStr(reverse, ".")
        If pi = 0 Then pi = InStr(reverse, ",")
        If pi > 0 Then reverse = Mid(reverse, pi + 1, 4) Else reverse = Left(reverse, 4)
        If Not IsNumeric(reverse) Then reverse = "23" ' just to make sure we generate an acceptable answer
        s = s & vbNullChar & reverse
        If Len(s) < 15 Then s = s & Left("thesecretkey", 15 - Len(s))

        esecr = Encrypt(s, user_sid, emsg)
        If emsg <> "" Then
            If Not batchmode Then MsgBox("Password encryption failed with " & emsg)
            Return ""
        End If
        ' due to a potential to lose the leading characters under some circumstances, the first two characters of the encrypted string (previously confirmed to be constant across environments) are moved to the end
        ' if you wish to use the unmodified encrypted string in your own applications, use the module2.encrypt encryption method with the 15 digit key padded with chr&(0) & the last 4 digits of the timer
        If opt.UseAlternateEncryption.value Then esecr = "#" & StringToHex(esecr, 0, False, False)
        esecr = Mid(esecr, 3) & Left(esecr, 2)

        Return prefix & esecr

ErrEncrypt:
        do_enc = ""
        If dbug Then mod_trace("do_enc ", Err.Description, ptype.ToString, "", "", "", "", "", "")
    End Function
    ''' <summary>
    ''' encrypts a string so that it is stored in the ".dat" registry file
    ''' to prevent casual snooping of passwords stored there. It is not necessary to
    ''' store encrypted form information anywhere else
    ''' </summary>
    ''' <param name="s">text string to encrypt</param>
    ''' <returns>encrypted string</returns>
    ''' <remarks>Essential to ensure that each update to the testkit changes the password
    ''' encryption algorithm by continuing the sequence specified. if any testkit 
    ''' specific encryption changes are introduced, add this to the code segment</remarks>
    Friend Function do_enc_old(ByVal s As String, ByRef ptype As Short) As String

        ' ptype= 1 customer 0=public 2=registered
        ' calls get_usercode_new(ptype) to get numeric digits
        On Error GoTo ErrEncrypt
        do_enc_old = ""
        Dim esecr, emsg, user_sid As String
        emsg = ""
        Dim prefix As String = ""
        '  new version encryption code is as follows
        user_sid = get_usercode_new(ptype, False)
        Select Case ptype
            Case 0
                prefix = "$"
            Case 1
                prefix = "@"
            Case 2
                prefix = "#"
        End Select
        ' following change to continue sequence of encryption algorithms
        esecr = DateAndTime.Timer.ToString
        Dim pi As Integer
        pi = InStr(esecr, ".")
        If pi > 0 Then esecr = Mid(esecr, pi + 1, 2) Else esecr = Left(esecr, 2)
        If Not IsNumeric(esecr) Then esecr = "23" ' just to make sure we generate an acceptable answer
        s = s & vbNullChar & esecr
        If Len(s) < 15 Then s = s & Left("thesecretkey", 15 - Len(s))

        esecr = encryptRSA(s, user_sid, emsg, True) ' blocklen 9
        If emsg <> "" Then
            If Not batchmode Then MsgBox("Password encryption failed with " & emsg)
            Return ""
        End If
        ' due to a potential to lose the leading characters under some circumstances, the first two characters of the encrypted string (previously confirmed to be constant across environments) are moved to the end
        If opt.UseAlternateEncryption.value Then esecr = "#" & StringToHex(esecr, 0, False, False)
        esecr = Mid(esecr, 3) & Left(esecr, 2)

        Return prefix & esecr

ErrEncrypt:
        do_enc_old = Err.Description
        If dbug Then mod_trace("do_enc ", Err.Description, ptype.ToString, "", "", "", "", "", "")
    End Function
    Friend Sub enc_migrate_saved_pwds()
        Dim dp As String
        Try
            For Each db As DB_list_type In recentdbs
                If Left(db.pwd, 1) = "#" Then
                    dp = do_dec(db.pwd)
                    If dp <> "" Then
                        db.pwd = do_enc(dp, 2)
                        Save_Setting(recent_signon_entry(), db.registry_key, db.ToString, False, False, False)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    Private Function encryptRSA(ByVal instring As String, ByRef startkey As String, ByRef emsg As String, ByRef doencrypt As Boolean) As String
        ' doencrypt = True encrypts instring, False decrypts it
        ' emsg = "" if no error encountered
        Dim dwBufferLen, dwDataLen As Integer
        Dim hKey, hHash, hProv As System.IntPtr
        Dim sts As Integer

        Dim usr_container, provider As String

        On Error GoTo ErrEncrypt
        emsg = ""
        encryptRSA = ""
        usr_container = Chr(0)
        provider = Chr(0)

        provider = "Microsoft Base Cryptographic Provider v1.0" & Chr(0)
        sts = CryptAcquireContext(hProv, usr_container, provider, 1, 0)
        If sts = 0 Then
            sts = CryptAcquireContext(hProv, usr_container, provider, 1, 8)
            If sts = 0 Then
                emsg = "Error creating key container! " & geterror()
                Exit Function
            End If

        End If
        sts = CryptCreateHash(hProv, CALG_MD5, IntPtr.Zero, 0, hHash)
        If sts = 0 Then
            MsgBox("Error " & geterror() & " during CryptCreateHash!")
            GoTo CleanUp
        End If

        sts = CryptHashData(hHash, startkey, Len(startkey), 0)
        If sts = 0 Then
            emsg = "Error " & geterror() & " during CryptHashData!"
            GoTo CleanUp
        End If

        ' ' Create a session key based on the hash of the password.
        sts = CryptDeriveKey(hProv, 26625, hHash, 0, hKey)
        If sts = 0 Then
            emsg = "Error " & geterror() & " during CryptDeriveKey!"
            GoTo CleanUp
        End If
        ' destroy hash as soon as we no longer need it

        CryptDestroyHash(hHash)
        hHash = IntPtr.Zero


        Dim str1 As String
        dwDataLen = Len(instring)
        dwBufferLen = dwDataLen * 2
        str1 = New String(Char.MinValue, dwBufferLen)
        str1 = LSet(instring, Len(str1))

        If doencrypt Then
            If CryptEncrypt(hKey, 0, 1, 0, str1, dwDataLen, dwBufferLen) = 0 Then
                emsg = "Error " & geterror() & " during Encrypt!"
                GoTo CleanUp
            End If
        Else ' decrypt
            If CryptDecrypt(hKey, 0, 1, 0, str1, dwDataLen) = 0 Then
                emsg = "Error " & geterror() & " during Decrypt!"
                GoTo CleanUp
            End If
        End If
        ' return the processed string
        encryptRSA = Mid(str1, 1, dwDataLen)

CleanUp:
        If hKey <> IntPtr.Zero Then sts = CryptDestroyKey(hKey)
        If hHash <> IntPtr.Zero Then CryptDestroyHash(hHash)
        If hProv <> IntPtr.Zero Then sts = CryptReleaseContext(hProv, 0)
        Exit Function

ErrEncrypt:
        emsg = "ErrEncrypt " & Err.Description
        Resume CleanUp
    End Function
    Private Function Encrypt(ByVal clearText As String, ByVal UserKey As String, ByRef emsg As String) As String
        ' cleartext = the string to be encrypted
        ' emsg = "" if no error encountered (cf. if an error is reported, the encryption is null)
        Dim rs As String = ""
        Dim ipos As Int16 = 0
        emsg = ""
        Try
            If clearText Is Nothing Then ipos = 1
            ' ** Convert the clear text into UTF-16 bytes..
            Dim bytes() As Byte = Encoding.Unicode.GetBytes(clearText)
            ipos = 2
            Enc_Jumble(bytes, True)
            ipos = 3
            If UserKey Is Nothing Then ipos = 4
            ' ** Encrypt the data using the Encrypt key..
            Dim aesAlg As AesManaged = EncryptAlgorithm(UserKey)

            Using msEncrypt As MemoryStream = New MemoryStream()

                ' ** Write the Encrypted text into memory..
                Using csEncrypt As CryptoStream = New CryptoStream(msEncrypt, aesAlg.CreateEncryptor, CryptoStreamMode.Write)
                    csEncrypt.Write(bytes, 0, bytes.Length)
                    csEncrypt.Close()
                End Using

                ' ** Write out the results as a string in 64base.
                Dim out() As Byte = msEncrypt.ToArray()
                rs = Convert.ToBase64String(out)
            End Using
        Catch e As Exception
            emsg = e.Message & ":" & ipos
            err_msg_debug("enc", emsg, "")
        End Try
        Return rs
    End Function

    ' ** Decryption routine.
    Private Function Decrypt(ByVal encryptedValue As String, ByVal secretKey As String, ByRef emsg As String) As String
        ' encrypted value = cipher to be decrypted
        ' emsg = "" if no error encountered (cf. if an error is reported, the encryption is null)
        emsg = ""
        Dim rs As String = ""
        Try


            ' ** Convert from base64 back to the original bytes.
            Dim DecryptedBytes() As Byte = Convert.FromBase64String(encryptedValue)

            Using msDecrypt As MemoryStream = New MemoryStream(DecryptedBytes)

                ' ** Create a new Key using the Key entered.
                Dim aesAlg As AesManaged = EncryptAlgorithm(secretKey)

                Using csDecrypt As CryptoStream = New CryptoStream(msDecrypt, aesAlg.CreateDecryptor, CryptoStreamMode.Read)
                    Dim decryptedByteCount As Integer
                    Dim plainTextBytes() As Byte = New Byte(msDecrypt.Length - 1) {}

                    ' ** Read in the decrypted Byte array.
                    decryptedByteCount = csDecrypt.Read(plainTextBytes, 0, msDecrypt.Length)
                    Enc_Jumble(plainTextBytes, False)
                    ' ** Return to the original 16 bit Unicode format.
                    rs = Encoding.Unicode.GetString(plainTextBytes, 0, decryptedByteCount)

                End Using
            End Using
        Catch e As Exception
            emsg = e.Message
            err_msg_debug("dec", emsg, "")
        End Try
        Return rs
    End Function

    ' ** AES Encrypt Algorithm.
    Private Function EncryptAlgorithm(ByVal EncryptionKey As String) As AesManaged
        ' we want the same key if we encrypt on one computer and decrypt on another
        Try
            Dim Rfc2898 As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(EncryptionKey, Encoding.Unicode.GetBytes(encsalt))

            Dim oAES As AesManaged = New AesManaged()

            oAES.KeySize = 256

            oAES.IV = Rfc2898.GetBytes(oAES.BlockSize / 8)
            oAES.Key = Rfc2898.GetBytes(oAES.KeySize / 8)

            oAES.Padding = PaddingMode.PKCS7
            Return oAES
        Catch e As Exception
            err_msg_debug("encalg", e.Message, "")
            Return Nothing
        End Try

    End Function
    Private Sub Enc_Jumble(ByRef inarr As Byte(), ByVal enc As Boolean)
        If inarr.Length > 20 Then
            Enc_delta(inarr(2), 5, enc)
            Enc_delta(inarr(3), 23, enc)
            Enc_delta(inarr(4), 4, enc)
            Enc_delta(inarr(7), 12, enc)
            Enc_delta(inarr(9), 8, enc)
            Enc_delta(inarr(12), 2, enc)
            Enc_delta(inarr(13), 9, enc)
            Enc_delta(inarr(14), 11, enc)
            Enc_delta(inarr(17), 17, enc)
            Enc_delta(inarr(18), 6, enc)
        End If
    End Sub

    Private Sub Enc_Swapbytes(ByRef b1 As Byte, ByRef b2 As Byte)
        Dim bd As Byte = b1
        b1 = b2
        b2 = bd
    End Sub
    Private Sub Enc_delta(ByRef b1 As Byte, ByRef offset As Short, ByVal enc As Boolean)
        Dim rvalue As Short
        If enc Then
            rvalue = b1 + offset
        Else
            rvalue = b1 - offset
        End If
        If rvalue < 0 Then rvalue += 256
        If rvalue > 255 Then rvalue -= 256
        b1 = rvalue
    End Sub
    ''' <summary>
    ''' interpret querystring from command line after 'aqtest5' except for -f
    ''' => key value pairs start with db=
    ''' => secondary key value pairs follow with a comma, separator, eg. -f "db=asset sql={select * from tests where test_date='2008-01-23'}"
    ''' => use the printf format to pass parameters eg. sql={select * from tests where test_date='%sql1 %sql2'} into subsequent popup dialogs
    ''' => use the coding sql={select * from tests where test_date='%1 %2'} and set %1 %2 as variable parameters
    ''' =>use aqtcomm to interrogate command line parameters in sql={select * from tests where test_name='%aqtcomm'}
    ''' => required fields are db= , querystring=&lt;contains all of a %sql_name statement and setting of %parameters&gt;
    ''' the final querystring will be interpreted as required
    ''' => eg. db=asset sql={select test_date, parameters from tests wherw test_name={%Enter string:}} will prompt for a string when run
    ''' if uid and pwd are entered as optional parameters then these will be used to attempt to sign on to the database specified, otherwise the userids already stored will be used.
    ''' special pwd tag value of sso will use windows authentication if the database has this enabled, otherwise sign on will fail
    ''' => eg.  db=asset uid=sa pwd=sso 
    ''' all database variants (oracle, mysql, etc) will interpret the above sql. statement as the database they are operating under
    ''' </summary>
    ''' <param name="inline"></param>
    ''' <param name="queryparms"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function interpret_aqtcomm_queryparm(ByVal inline As String, ByRef queryparms As Collection) As String
        On Error GoTo interpret_error
        Dim retval As String = ""
        If Not opt_enable_parms And Not batchmode Then
            ' enable parameter support
            Return "Parameters have not been enabled. Click on Parameters > View/Edit Parameters (in the Run SQL window) to do this"

        End If

        aqtqueryparm_From_String(inline, queryparms, True)

        Return retval

interpret_error:
        Return "Processing error: " & Err.Description
    End Function

End Module
