' Collects shared helpers: declarations and algorithm constants for the Windows CryptoAPI, a table
' of command verbs, recognition of "object already exists" database errors, licence-key text
' handling, pivot-spec persistence and slot building, and environment-variable lookup. For pivots,
' the spec lives in the module-level pivot_options. do_pivot_save_options writes it as a "--aqt
' pivot,key=value,…" line. do_pivot_load_options resets it with do_pivot_set_defaults and then
' parses such a line back into it. do_pivot_slots_xg reads it to build the pivot column headings.
' Other shared state touched here includes words/words_count filled by splitup_line, odbc_parms
' and numparms, and the GetEnvVariables cache.
Option Strict Off
Option Explicit On
Imports System
Imports System.Runtime.InteropServices

Partial Module Module2

    ''' <summary>
    ''' Declare without Unicode or Auto marshals String arguments as ANSI, which suits the "A" entry
    ''' point aliased here; the result is nonzero on success.
    ''' </summary>
    Private Declare Function CryptAcquireContext Lib "advapi32.dll" Alias "CryptAcquireContextA" (ByRef phProv As IntPtr, ByVal pszContainer As String, ByVal pszProvider As String, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptCreateHash Lib "advapi32.dll" (ByVal hProv As IntPtr, ByVal Algid As Integer, ByVal hKey As IntPtr, ByVal dwFlags As Integer, ByRef phHash As IntPtr) As Integer
    Private Declare Function CryptDeriveKey Lib "advapi32.dll" (ByVal hProv As IntPtr, ByVal Algid As Integer, ByVal hBaseData As IntPtr, ByVal dwFlags As Integer, ByRef phKey As IntPtr) As Integer
    Private Declare Function CryptDestroyHash Lib "advapi32.dll" (ByVal hHash As IntPtr) As Integer
    Private Declare Function CryptDestroyKey Lib "advapi32.dll" (ByVal hKey As IntPtr) As Integer
    ''' <summary>
    ''' pbData is passed as a String buffer that is changed in place; pdwDataLen carries the input
    ''' length in and the output length back, and dwBufLen is the buffer capacity.
    ''' </summary>
    Private Declare Function CryptEncrypt Lib "advapi32.dll" (ByVal hKey As IntPtr, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer, ByVal dwBufLen As Integer) As Integer
    Private Declare Function CryptDecrypt Lib "advapi32.dll" (ByVal hKey As IntPtr, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer) As Integer
    Private Declare Function CryptHashData Lib "advapi32.dll" (ByVal hHash As IntPtr, ByVal pbData As String, ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptReleaseContext Lib "advapi32.dll" (ByVal hProv As IntPtr, ByVal dwFlags As Integer) As Integer

    Public Const DT_RIGHT As Short = 2
    Const MS_DEF_PROV As String = "Microsoft Base Cryptographic Provider v1.0"
    Const PROV_RSA_FULL As Short = 1

    Const CRYPT_NEWKEYSET As Short = &H8
    Const PP_CONTAINER As Short = 6

    Const AT_KEYEXCHANGE As Short = 1
    Const AT_SIGNATURE As Short = 2

    Const SIMPLEBLOB As Short = &H1

    ''' <summary>
    ''' Algorithm ids are built by OR-ing a class, a type and a sub-id.
    ''' </summary>
    Const ALG_CLASS_DATA_ENCRYPT As Short = (3 * 8192)
    Const ALG_CLASS_HASH As Integer = (4 * 8192)

    Const ALG_TYPE_ANY As Short = 0
    Const ALG_TYPE_BLOCK As Short = (3 * 512)
    Const ALG_TYPE_STREAM As Short = (4 * 512)

    Const ALG_SID_RC2 As Short = 2
    Const ALG_SID_RC4 As Short = 1

    Const ALG_SID_MD5 As Short = 3

    Const CALG_MD5 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5)
    Const CALG_RC2 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC2)
    ''' <summary>
    ''' CALG_RC4 works out as 24576 Or 2048 Or 1, which is 26625 (&amp;H6801).
    ''' </summary>
    Const CALG_RC4 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4)
    Const CALG_DES As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC4)

    ''' <summary>
    ''' Hex literals with the top bit set still fit in Integer, so these hold negative values.
    ''' </summary>
    Const NTE_NO_KEY As Integer = &H8009000D
    Const NTE_BAD_SIGNATURE As Integer = &H80090006

    ''' <summary>
    ''' "queryparm".ToUpper evaluates to "QUERYPARM", but "Sleep" is kept in mixed case, so a
    ''' case-sensitive lookup must use that exact spelling.
    ''' </summary>
    Public AQTCOMM_VERBS() As String = {"OUTPUT", "CONNECT", "QUERYINFO", "PARMS", "USE", "COMPSCHEMA", "STARTUP", "OPTIONS", _
            "INCLUDE", "queryparm".ToUpper, "SETPARM", "LOAD", "DATACOMP", "EXPORT", "TRAN", "DISCONNECT", "CLOSEXL", _
            "LAYOUT", "RENAMEBUTT", "CLOSEXLFILE", "CHART", "SHOWREG", "OBJCOMP", "LOADMULT", "DELPARM", "Sleep", _
            "DATACOMPMULT", "ACTIVATE", "DEACTIVATE", "GENDDL", "WRITEMSG", "SETENV", "CMD", "CAPTION", "COLFORMAT", "GRIDOPTIONS"}

    Const CFB_BUSY As Short = 0
    Const CFB_READY As Short = 1
    Const CFB_VALID As Short = 2

    ''' <summary>
    ''' A stream algorithm is chosen, which is why the block size below is 1.
    ''' </summary>
    Const ENCRYPT_ALGORITHM As Integer = CALG_RC4
    Const ENCRYPT_BLOCK_SIZE As Short = 1
    Const CRYPT_EXPORTABLE As Short = 1
    Public save_settingerrmsg As Boolean

    ''' <summary>
    ''' Returns True when error_msg looks like a "name already exists" failure, so callers can treat
    ''' that error separately. Only the code for the db's aqt_type is checked, but the word
    ''' "already" matches for every type, including unlisted ones.
    ''' </summary>
    Public Function check_object_exists(ByRef db As AQTDatabase, ByRef error_msg As String) As Boolean

        check_object_exists = False

        Select Case db.aqt_type
            Case "A" '"SQLSERVER"
                If InStr(error_msg, "-1314") > 0 Then
                    check_object_exists = True
                End If

            Case "D" 'DB2
                If InStr(error_msg, "42710") > 0 Then
                    check_object_exists = True
                End If
                If InStr(error_msg, "42723") > 0 Then
                    check_object_exists = True
                End If

            Case "O"                'Oracle
                If InStr(error_msg, "ORA-00955") > 0 Then
                    check_object_exists = True
                End If

            Case "E"
                If InStr(error_msg, "2714") > 0 Then
                    check_object_exists = True
                End If

        End Select

        If InStr(error_msg, "already") > 0 Then
            check_object_exists = True
        End If

    End Function

    ''' <summary>
    ''' Keys starting with "TEMP-" come back unchanged, dashes included. Any other key is mapped
    ''' through Translate with the module-level regkey1/regkey2 and then has every "-" removed.
    ''' </summary>
    Public Function descramble(ByRef rkey As String) As String

        If Left(rkey, 5) = "TEMP-" Then
            descramble = rkey
            Exit Function
        End If
        descramble = Translate(rkey, regkey1, regkey2)

        descramble = Replace(descramble, "-", "")
    End Function

    Public Function do_pivot_save_options() As String

        Dim s As String
        s = "--aqt pivot"
        ' delimited_list joins the first group_cols_num entries starting at index 1, so two
        ' columns a and b give ",group=(a,b)".
        s = s & ",group=(" & delimited_list(pivot_options.group_cols, ",", pivot_options.group_cols_num, 1) & ")"
        s = s & ",pivot=" & pivot_options.pivot_col
        s = s & ",anal=" & pivot_options.analysis_col
        s = s & ",sort=" & set_yn(pivot_options.sort_cols, 0)
        ' Flags are written only when set, except incend, whose default is on. On load, an absent
        ' key falls back to the default from do_pivot_set_defaults.
        If pivot_options.no_anal_col Then s = s & ",noanal=y"
        ' pivot_coltype is always written, while the other flags are written only when set.
        s = s & ",pivot_coltype=" & pivot_options.pivot_col_type
        If pivot_options.tabulation Then s = s & ",tabulation=y"

        ' Slot values are saved only when buckets are in use, so a spec saved without buckets
        ' loads back with use_buckets = 0 from the defaults.
        If pivot_options.use_buckets Then
            s = s & ",slots=(" & delimited_list(pivot_options.bucket_vals, ",", pivot_options.num_buckets, 1) & ")"
            If pivot_options.buckets_inc_null Then s = s & ",incnull=y"
            If pivot_options.buckets_inc_last Then s = s & ",incend=y" Else s = s & ",incend=n"
        End If

        do_pivot_save_options = s
    End Function

    ''' <summary>
    ''' Returns "" on success, an error text when the prefix is missing, or "Unknown parameter: x"
    ''' naming the last unrecognised key; parsing carries on past unknown keys. Because s is ByRef,
    ''' the caller's string loses its prefix.
    ''' </summary>
    Public Function do_pivot_load_options(ByRef s As String) As String

        Dim parm, parmval As String
        Dim Return_Msg As String = ""
        Dim onepos, i As Short
        parm = "" : parmval = ""

        On Error GoTo vbhandler

        If Left(s, 11) = "--aqt pivot" Then
            ' Mid from position 13 skips the 11-character prefix and the comma that follows it.
            s = Mid(s, 13)
        Else
            do_pivot_load_options = "Not an AQT pivot spec"
            Exit Function
        End If

        ' Defaults are set before parsing, so any key absent from the spec keeps its default.
        do_pivot_set_defaults()

        ' splitup_line fills the shared words array and words_count that the loop below reads.
        splitup_line(s, ",", 1, 1)

        For onepos = 1 To words_count

            ' Each word is split at "=" into a key and a value.
            split_two(words(onepos), "=", parm, parmval, 1)

            Select Case parm

                Case "group"                                    'Group columns
                    parmval = removebrak(parmval)
                    pivot_options.group_cols_num = splitup_line_simple(parmval, ",", 10, pivot_options.group_cols, 1, 0, 1, 0, "", 0, 0, 0)
                    For i = 1 To pivot_options.group_cols_num
                        pivot_options.group_cols(i) = removechar(pivot_options.group_cols(i), Chr(34), 0)
                    Next

                Case "pivot"                                    'Pivot column
                    pivot_options.pivot_col = removechar(parmval, Chr(34), 0)

                Case "anal"                                     'Analysis column
                    pivot_options.analysis_col = removechar(parmval, Chr(34), 0)

                Case "sort"                                     'Sort pivot slots
                    ' Any value other than "n", in any case, counts as on; "y", "yes" or an empty
                    ' value all set the flag.
                    pivot_options.sort_cols = Not (LCase(parmval) = "n")

                Case "pivot_coltype"                            'Type of pivot column
                    pivot_options.pivot_col_type = parmval

                Case "noanal"                                   'No analysis
                    pivot_options.no_anal_col = Not (LCase(parmval) = "n")

                Case "incnull"                                  'Include null
                    pivot_options.buckets_inc_null = Not (LCase(parmval) = "n")

                Case "incend"                                   'Include the end
                    pivot_options.buckets_inc_last = Not (LCase(parmval) = "n")

                Case "tabulation"                               'Tabulation
                    pivot_options.tabulation = Not (LCase(parmval) = "n")

                Case "slots"                                    'Slots
                    parmval = removebrak(parmval)
                    ' The array is sized from the comma count, so "(10,20,30)" becomes "10,20,30"
                    ' after removebrak, giving i = 3 and bucket_vals(0..3).
                    i = count_char(parmval, ",") + 1
                    ReDim pivot_options.bucket_vals(i)
                    pivot_options.num_buckets = splitup_line_simple(parmval, ",", i, pivot_options.bucket_vals, 1, 0, 0, 0, "", 0, 0, 0)
                    For i = 1 To pivot_options.num_buckets
                        pivot_options.bucket_vals(i) = removechar(pivot_options.bucket_vals(i), Chr(34), 0)
                    Next
                    ' Giving any slots turns buckets on even when the spec does not say so.
                    pivot_options.use_buckets = 1

                Case Else
                    Return_Msg = "Unknown parameter:  " & parm
            End Select
        Next

        do_pivot_load_options = Return_Msg
        Exit Function

' On a runtime error the message goes to err_msg_simple and the function returns without a result
' string.
vbhandler:

        err_msg_simple("pivot_load_options", Err.Description, "")
    End Function

    ''' <summary>
    ''' Resets the pivot flags and counts to their load-time defaults; incend defaults to on and the
    ''' pivot column type to "C".
    ''' </summary>
    Public Sub do_pivot_set_defaults()
        pivot_options.sort_cols = True
        pivot_options.analysis_col = ""
        pivot_options.group_cols_num = 0
        pivot_options.use_buckets = 0
        pivot_options.group_cols_num = 0
        pivot_options.no_anal_col = 0
        pivot_options.pivot_col_type = "C"
        pivot_options.buckets_inc_last = 1
        pivot_options.buckets_inc_null = 0
        pivot_options.tabulation = 0
    End Sub

    ''' <summary>
    ''' Fills pivot_slots (1-based) with the headings for the pivot column. Typed columns with
    ''' buckets get one range label per bucket. Otherwise headings are the distinct values found in
    ''' the grid's visible rows. Returns -1 (True) when the distinct-value limit is hit, after
    ''' showing a message.
    ''' </summary>
    Public Function do_pivot_slots_xg(ByVal db As AQTDatabase, ByRef from_xg As Xceed.Grid.GridControl, ByRef numrows_to_read As Integer, ByRef pivot_colno As Short, ByRef pivot_slots_count As Short, ByRef pivot_slots() As String, ByRef setgrid As Boolean) As Boolean

        '*************************************
        '  Calcult Pivot Column Values for the Transform Window - From Excel Grid
        '*************************************

        Dim s As String
        Dim one_pivot_slot As Integer
        Dim onerow As Xceed.Grid.DataRow
        Dim max_slots As Short = 2000

        ' Errors are skipped silently, so a bad cell or an unparsable bucket leaves that slot
        ' unset rather than aborting.
        On Error Resume Next

        do_pivot_slots_xg = 0
        If (pivot_options.pivot_col_type = "N" Or pivot_options.pivot_col_type = "D" Or pivot_options.pivot_col_type = "S" Or pivot_options.pivot_col_type = "T") And pivot_options.use_buckets Then

            ' Slot count is the bucket count plus one for each of incend and incnull. With buckets
            ' 10,20,30 and both flags set, that gives 5.
            pivot_slots_count = pivot_options.num_buckets
            If pivot_options.buckets_inc_last Then pivot_slots_count = pivot_slots_count + 1
            If pivot_options.buckets_inc_null Then pivot_slots_count = pivot_slots_count + 1
            ReDim pivot_slots(pivot_slots_count)

            'First slot
            pivot_slots(1) = "<=" & pivot_options.bucket_vals(1)

            'Next slots
            For one_pivot_slot = 2 To pivot_options.num_buckets   'Number of values is equal to the number of buckets + 1
                ' For "N" with buckets 10,20,30 this yields "<=10", ">10 to 20" and ">20 to 30".
                Select Case pivot_options.pivot_col_type
                    Case "N"
                        pivot_slots(one_pivot_slot) = ">" & pivot_options.bucket_vals(one_pivot_slot - 1) & " to " & pivot_options.bucket_vals(one_pivot_slot)

                    Case "D"                                    'Date
                        If IsDate(pivot_options.bucket_vals(one_pivot_slot - 1)) Then
                            ' A date range starts one day after the previous bound, formatted
                            ' yyyy-MM-dd, so ranges do not overlap at the boundary.
                            pivot_slots(one_pivot_slot) = Format(DateTime.FromOADate(CDate(pivot_options.bucket_vals(one_pivot_slot - 1)).ToOADate + 1), "yyyy-MM-dd") & " to " & pivot_options.bucket_vals(one_pivot_slot)
                        End If

                    Case "S", "T"
                        If IsDate(pivot_options.bucket_vals(one_pivot_slot - 1)) Then
                            ' Time-like types keep the previous bound as typed; if it does not
                            ' parse as a date, that slot stays empty.
                            pivot_slots(one_pivot_slot) = pivot_options.bucket_vals(one_pivot_slot - 1) & " to " & pivot_options.bucket_vals(one_pivot_slot)
                        End If
                End Select
            Next

            If pivot_options.buckets_inc_last Then
                Dim icounter As Short
                icounter = pivot_options.num_buckets + 1
                ' After the For loop one_pivot_slot is num_buckets + 1, so this refers to the last
                ' bucket value, giving ">30" in the example.
                pivot_slots(icounter) = ">" & pivot_options.bucket_vals(one_pivot_slot - 1)
            End If

            If pivot_options.buckets_inc_null Then
                ' Null takes the final slot, which is num_buckets + 1 when incend is off.
                pivot_slots(pivot_slots_count) = "Null"
            End If

        Else

            ReDim pivot_slots(max_slots)
            pivot_slots_count = 0
            Dim rowcount As Integer
            rowcount = 0

            ' Rows are read in the grid's sorted order, so slots appear in first-seen order under
            ' that sort.
            For Each onerow In from_xg.GetSortedDataRows(0)
                If onerow.Visible Then
                    s = onerow.Cells(pivot_colno).Value
                    If s Is Nothing Then
                        ' Empty cells are matched under the user's null display text, so they
                        ' group as one slot.
                        s = opt.null_display(db)
                    End If

                    ' A linear search finds the existing slot; on a hit, one_pivot_slot already
                    ' holds its index for the tag below.
                    For one_pivot_slot = 1 To pivot_slots_count
                        If pivot_slots(one_pivot_slot) = s Then
                            GoTo found_one
                        End If
                    Next

                    If pivot_slots_count = max_slots Then
                        MsgBox("Pivot column " & pivot_options.pivot_col & " takes more than " & CStr(max_slots) & " values " & vbCrLf & " - use a different Pivot column", MsgBoxStyle.Exclamation)
                        do_pivot_slots_xg = -1
                        Exit Function
                    End If

                    pivot_slots_count = pivot_slots_count + 1
                    one_pivot_slot = pivot_slots_count
                    pivot_slots(pivot_slots_count) = s

found_one:

                    If setgrid Then
                        ' The row's Tag records its slot index, so later code can place the row's
                        ' value without searching again.
                        onerow.Tag = one_pivot_slot
                    End If
                    rowcount = rowcount + 1
                    ' Only visible rows count, and the row that pushes rowcount past
                    ' numrows_to_read is still processed, so up to numrows_to_read + 1 rows are
                    ' read.
                    If rowcount > numrows_to_read Then Exit For
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Maps the transaction capability number to a label; unknown values come back as digits, so 7
    ''' gives "7".
    ''' </summary>
    Public Function format_txn_capable(ByRef txn_capable As Short) As String

        Select Case txn_capable
            Case 0
                format_txn_capable = "None"
            Case 1
                format_txn_capable = "DML"
            Case 2
                format_txn_capable = "ALL"
            Case 3
                format_txn_capable = "DDL_Commit"
            Case 4
                format_txn_capable = "DDL_Ignore"
            Case Else
                format_txn_capable = CStr(txn_capable)
        End Select

    End Function

    ''' <summary>
    ''' Lets callers read the type without a null check, with "" for no database.
    ''' </summary>
    Function get_aqt_type(ByRef db As AQTDatabase) As String

        If db Is Nothing Then
            Return ""
        End If
        Return db.aqt_type

    End Function

    ''' <summary>
    ''' The version label is chosen in order: "9 " or "8 ", then overridden by "10 ", then by "11 ".
    ''' The upgrade-code check runs only when the v10 test matched and the v11 test did not. The key
    ''' code letter, in any case, then picks the edition text; "S" gives "Standard Edition" whatever
    ''' the version.
    ''' </summary>
    Public Function get_key_name(ByRef KeyCode As String, ByVal KeyHash As String) As String
        Dim keyname As String
        Dim is1011 As Boolean = False

        If check_v9date(KeyHash) Then
            keyname = "9 "
        Else
            keyname = "8 "
        End If

        If check_v10date(KeyHash) Then
            keyname = "10 "
            is1011 = True
        End If

        If check_v11date(KeyHash) Then
            keyname = "11 "
            is1011 = False
        End If

        If is1011 Then
            If check_v11_upgrade_code(KeyHash, regv11upg) Then
                keyname = "v11 "
            End If
        End If

        ' Upgrade texts include keyname with its trailing space; unknown letters give "".
        Select Case LCase(KeyCode)
            Case "x", "b", "i", "n"
                get_key_name = "Extended Edition"

            Case "s", "r", "a", "h", "m"
                get_key_name = "Standard Edition"

            Case "u", "q"
                get_key_name = "Edition Upgrade to v" & keyname

            Case "v"
                get_key_name = "Version " & keyname & " Upgrade"

            Case "c", "j"
                get_key_name = "Edition Upgrade to v" & keyname

            Case "d", "k", "p"
                get_key_name = "Version " & keyname & " Upgrade"

            Case Else
                get_key_name = ""
        End Select

    End Function

    ''' <summary>
    ''' Type matching ignores case. The loop does not stop at a hit, so if several entries match,
    ''' the last one's description is used.
    ''' </summary>
    Public Function get_objname_from_type(ByRef dbg As AQTDBGroup, ByRef objtype As String, ByRef doplural As Boolean) As String

        get_objname_from_type = ""

        Dim e As AQTCfgObjectTypes
        For Each e In dbg.object_types
            If StrComp(e.type, objtype, CompareMethod.Text) = 0 Then
                get_objname_from_type = e.Desc
                If doplural Then get_objname_from_type = sysadmin.adm_get_object_title_plural(get_objname_from_type)
            End If
        Next e

    End Function

    Public Function get_query_text(ByRef fname As String, ByRef errm As String, Optional ByVal maxbytes As Integer = 0) As String

        errm = ""
        ' The file text goes to get_query_parms, which returns the query and fills odbc_parms;
        ' numparms then mirrors its count.
        get_query_text = modunicode.get_query_parms(read_file(fname, maxbytes, False, True, False, True, True, ""), _
                                                     odbc_parms)
        numparms = odbc_parms.Count

        ' An empty result, whether from a missing file or an empty one, is reported as "can not be
        ' found".
        If get_query_text = "" Then
            errm = "Query " & fname & " can not be found"
        End If

    End Function

    Public function GetEnvVariable(ByRef varname as String) as String
        On Error Resume Next
        ' GetEnvironmentVariable returns Nothing when the variable is not set.
        Return System.Environment.GetEnvironmentVariable(varname)
    End Function

    ''' <summary>
    ''' Looks a variable up in a process-wide cache, ignoring case, before reading the environment.
    ''' Every result, including Nothing for an unset variable, is stored on first use. Later changes
    ''' to the environment are therefore not seen. Any exception, such as a Nothing name hitting
    ''' ToLower, returns "".
    ''' </summary>
    Public Function GetEnvVariableCached(ByRef varname As String) As String
        Try
            If GetEnvVariables Is Nothing Then
                GetEnvVariables = New Collection
            End If
            Dim twov As twovals
            For Each twov In GetEnvVariables
                If twov.s1.ToLower = varname.ToLower Then
                    Return twov.s2
                End If
            Next
            Dim value as String = GetEnvVariable(varname)
            GetEnvVariables.Add(New twovals(varname, value))
            Return value
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
