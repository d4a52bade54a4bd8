Partial Module Module2

    Sub query_read(ByRef fname As String, ByRef trunc32 As Boolean, ByRef retrieved_text As String, ByRef retrieve_status As Boolean, Optional ByRef checklargefile As Boolean = False, Optional ByVal DLinfo As DLdata = Nothing)
        Dim result As MsgBoxResult
        Dim filesize As Integer

        'read a file from disk - save history, add parms
        On Error GoTo derr
        If checklargefile And Not IsDLFile(fname) Then
            filesize = ModFile.FileSize(fname)
            If filesize > 100000 Then
                result = MsgBox("This is a very large file (" & filesize & " bytes). Do you wish to use Run from File instead?", MsgBoxStyle.YesNo)
                If result = MsgBoxResult.Yes Then
                    retrieved_text = "<file> " & fname & " <startline>1"
                    GoTo dorunfromfile
                End If
            ElseIf filesize = 0 Then
                ' A size of 0 may mean the file is missing. An existing empty file is read as
                ' normal.
                If Not fileexists(fname) Then
                    retrieve_status = False
                    MsgBox("File " & fname & " does not exist", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
        End If
        retrieved_text = ModFile.read_file(fname)
        If IsQryFile(fname) Then
            retrieved_text = read_qry_file(retrieved_text)
        End If
        retrieved_text = get_query_parms(retrieved_text, odbc_parms)
        numparms = odbc_parms.Count
dorunfromfile:
        retrieve_status = True
        query_history(fname)

        Exit Sub
derr:
        ' retrieve_status is left as the caller passed it.
        MsgBox("Error reading file " & fname & vbCrLf & Err.Description)
        Cursor.Current = Cursors.Default

    End Sub
    Sub query_read_mult(ByVal filenames As Collection, ByRef dorunfromfile As Boolean, ByRef db As AQTDatabase, ByRef retrieved_text As String, ByRef retrieve_status As Boolean)

        'read in a query from disk (used for both odbc, audit, ivews, express
        'used within both ODBC and report
        Dim q As String
        Dim cdelim As String
        Dim semi_delim As String
        Dim c As String
        Dim filesize As Integer
        Dim result As MsgBoxResult

        On Error GoTo err
        retrieved_text = ""

        If dorunfromfile Then
            GoTo dorunfromfile
        End If
        semi_delim = put_semidelim(db)
        For Each c In filenames
            filesize = ModFile.FileSize(c)
            If filesize > 100000 Then
                result = MsgBox("File " & file_fname(c) & " is very large (" & filesize & " bytes). Do you wish to use Run from File instead?", MsgBoxStyle.YesNo)
                If result = MsgBoxResult.Yes Then
                    ' Choosing Yes for any file discards the text already read and turns every
                    ' file in the list into a run-from-file entry.
                    GoTo dorunfromfile
                End If
            End If
            q = ModFile.read_file(c)
            q = get_query_parms(q, odbc_parms)
            ' Reassigned for each file, so it holds the count from the last file read.
            numparms = odbc_parms.Count
            ' Each file is ended with the statement delimiter so concatenated files stay separate
            ' statements. With ";" the text "select 1" becomes "select 1;", while "select 1;" is
            ' left as it is.
            If Len(semi_delim) > 0 Then
                cdelim = Right(clean_text_end(q), Len(semi_delim))
                If cdelim <> semi_delim Then
                    q = q + semi_delim
                End If
            End If
            retrieved_text = concat(retrieved_text, q)
        Next
        retrieve_status = True
        Exit Sub

dorunfromfile:
        retrieved_text = ""
        For Each c In filenames
            retrieved_text = concat(retrieved_text, "<file> " & c & " <startline>1")
        Next
        retrieve_status = True
        Exit Sub

err:
        err_msg_simple("query_read_mult", Err.Description)

    End Sub

    Function replace_colon(ByVal cfunc As String, ByRef cname As String) As String
        Dim i As Integer
        Dim start As Short

        'if there is a colon in the function (like 0:2), the takes the column name to the right of the colon as
        ' a parameter and places it to the left (like dataval(cname,0,2)), rather than FUNC0:2(cname)
        If Len(cfunc) > 0 Then
            ' Up to five colons are replaced, one per pass. "SUBSTR(:,1,3)" with cname "T.C" gives
            ' "SUBSTR(T.C,1,3)".
            For i = 1 To 5
                start = findstring(cfunc, 1, outlen, ":", False, "", False, "", False, False, False, False, True)
                If start > 0 Then
                    cfunc = Left(cfunc, start - 1) & cname & Mid(cfunc, start + 1)
                End If
            Next
            replace_colon = cfunc
        Else
            ' An empty cfunc yields the column name unchanged.
            replace_colon = cname
        End If

    End Function


    Function Save_Setting_reg(ByRef sys2 As String, ByRef key As String, ByRef v As String) As Short
        'this writes to HKEY_LOCAL_MACHINE SOFTWARE
        Dim section As String

        section = "Software\Zalvitra\AQT\" & sys2

        Try
            Dim strPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Zalvitra\AQT\" & sys2
            My.Computer.Registry.SetValue(strPath, key, v)
            Return 0
        Catch
            ' The failure is traced only once per session, and only when dbug is set. Every failed
            ' call still returns -1.
            If Not save_settingerrmsg Then
                If dbug Then
                    mod_trace("Unable to save reg keys to HKEY_LOCAL_MACHINE\" + section + ". key=" + key, "", "", "", "", "", "", "", "")
                End If
                save_settingerrmsg = True
            End If
            Return -1
        End Try

    End Function

    Public Sub Save_Registration_Key(ByVal KeyName As String, ByVal KeyValue As String)
        Dim x As String
        'see if there is a parameter in the reg windows reg- we don't want to set both in CURRENT_USER and LOCAL_MACH
        'we do not want two different settings

        x = Get_Setting_reg("Register", KeyName)
        ' A non-empty machine value always wins over the user value in Get_Registration_Key, so it
        ' is blanked first; otherwise the new user setting would be hidden by the old machine one.
        If x <> "" And x IsNot Nothing Then
            Call Delete_Setting_reg("Register", KeyName)
        End If
        Call Save_Setting("Register", KeyName, KeyValue, False, False, False)
    End Sub

    Public Sub Delete_Registration_Key(ByVal KeyName As String)
        'this deletes from CURRENT_USER
        Try
            Call Delete_Setting("Zalvitra", "Register", KeyName, False)
        Catch ex As Exception

        End Try
    End Sub

    Public Function Get_Registration_Key(ByVal KeyName As String, Optional local_only As Boolean = False, Optional write_diag_info As Boolean = False) As String
        Dim settingVal As String
        Dim regval As String
        Dim saveval As String
        Const module_name As String = "Get_Reg_key"

        On Error GoTo err

        Get_Registration_Key = ""
        ' Lookup order is the licence file collection, then the machine key, then the user key. A
        ' licence entry matches by name ignoring case and is returned without looking at the
        ' registry.
        If aqtlic_coll IsNot Nothing Then
            For Each p In aqtlic_coll
                If StrComp(p.parmname, KeyName, CompareMethod.Text) = 0 Then
                    If write_diag_info And dbug Then
                        mod_trace(module_name, KeyName & "=" & p.parmval, "Found in License File")
                    End If
                    Return p.parmval
                End If
            Next
        End If

        'access registry keys for this computer
        saveval = Get_Setting("Register", KeyName, "", False)

        If local_only Then
            regval = ""
        Else
            regval = Get_Setting_reg("Register", KeyName)
            If regval Is Nothing Then
                regval = ""
            End If
        End If
        If saveval <> "" And regval <> "" And saveval <> regval Then
            If dbug Then
                mod_trace(module_name, KeyName, "user=" + saveval, "mach=" + regval)
            End If
        End If

        ' Evaluation and TEMP- machine values give way to a non-empty user value. A blank machine
        ' value never takes this path; it falls through to the user value below.
        If (regval = "Evaluation" Or regval.StartsWith("TEMP-")) And saveval <> "" Then
            'we are running in eval mode(regval may also be "" in which eval could have been selected from the menu dlg)
            If write_diag_info And dbug Then
                mod_trace(module_name, KeyName & "=" & saveval, "Eval")
            End If
            Return saveval 'use current CURRENT_USER settings for eval information
        ElseIf regval <> "" Then
            'this is an OS reg key- it overrides the HKEY_CURRENT_USER settings
            If write_diag_info And dbug Then
                mod_trace(module_name, KeyName & "=" & regval, "HKLM")
            End If
            Return regval
        End If

        'if this is not and OS key, then look in HKEY_CURRENT_USER
        If write_diag_info And dbug Then
            mod_trace(module_name, KeyName & "=" & saveval, "HKCU")
        End If
        Return saveval

err:
        ' On error the function returns the empty string set at the start.
        err_msg_simple("Get_Reg_Key", Err.Description)
    End Function

    Function Save_Setting(ByRef sys As String, ByRef key As String, ByRef v As String, Optional ByRef machine_key As Boolean = False, Optional ByRef machine_key_only As Boolean = False, Optional ByRef deleted_syskey As Boolean = False) As Short
        'save both in HKEY_ CURRENT_USER  and (if machine_key is true set) in HKEY_LOCAL_MACHINE and deal with Windows 7 exceptions
        On Error GoTo derr

        If machine_key Then
            Save_Setting = Save_Setting_reg(sys, key, v)
            ' This is a comparison, not an assignment, so deleted_syskey becomes True only when
            ' the machine write returned 0.
            deleted_syskey = Save_Setting = 0
            ' With machine_key_only the result is the machine write's 0 or -1 and the user key is
            ' not written. Otherwise a machine failure is replaced by 0 once the user write
            ' succeeds.
            If machine_key_only Then
                Exit Function
            End If
        End If
        If v Is Nothing Then
            v = ""
        End If

        ' This is the path VB SaveSetting and GetSetting use, so values written here can be read
        ' and deleted with those calls.
        Dim strPath As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\Zalvitra\" & sys
        My.Computer.Registry.SetValue(strPath, key, v)

        Save_Setting = 0
        Exit Function

derr:
        If dbug Then
            mod_trace("Save_Setting", sys, key, v, Err.Description)
        End If
        Save_Setting = 1
    End Function

    Sub Delete_Setting(ByRef sys As String, ByRef sys2 As String, ByRef key As String, Optional ByRef machine_key As Boolean = False)
        'delete from HKEY_CURRENT_USER

        On Error GoTo derr

        ' Writing "" first is needed on Windows 7 before the protected key can be deleted. Any
        ' error, such as a missing key, is ignored.
        SaveSetting(sys, sys2, key, "") 'this step is to remove the protected key in Windows 7 before we can delete it below

        DeleteSetting(sys, sys2, key)
        Exit Sub
derr:
        Exit Sub
    End Sub

    Sub Delete_Setting_reg(ByRef sys As String, ByRef key As String)
        'clear the value in HKEY_LOCAL_MACHINE

        Try
            Dim strPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Zalvitra\AQT\" & sys
            ' The value is set to "" rather than removed. Get_Registration_Key treats "" the same
            ' as no machine value.
            My.Computer.Registry.SetValue(strPath, key, "")
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub


    Sub load_ops_list(ByRef cmbop As System.Windows.Forms.ComboBox, Optional ByRef flag1 As Boolean = True)

        cmbop.Items.Clear()
        cmbop.Items.Add("=")
        ' When flag1 is False, LIKE, BETWEEN and IN are left out of the list.
        If flag1 Then
            cmbop.Items.Add("LIKE")
            cmbop.Items.Add("BETWEEN")
            cmbop.Items.Add("IN")
        End If
        cmbop.Items.Add(">")
        cmbop.Items.Add("<")
        cmbop.Items.Add(">=")
        cmbop.Items.Add("<=")
        cmbop.Items.Add("<>")
        cmbop.Items.Add("!=") '2/18/02: Added to support SQLBase != operator
    End Sub

    Function sql_format_colname_simple(ByRef db As AQTDatabase, ByRef cname As String, ByRef corr As String, ByRef cfunc As String, ByRef Tname As String, ByRef tabs_count As Short, Optional ByRef optsql_colnames As Short = 0) As String
        Dim colstr As String
        Dim talias As String

        'call the registry option desired for this database to change the case of the table name
        colstr = docase(format_col_name(db, cname, False, False), optsql_colnames, False)
        ' A table name is used as an alias only when there is no correlation name and more than
        ' one table.
        If Len(corr) = 0 And tabs_count > 1 Then
            'if the table is specified without a correlation name, use the table name as alias when we have more
            'than one table involved
            talias = Tname
            If db.aqt_type = "O" Then
                'strip past the @ sign (otherwise this results in ORA-00923 oracle ID ... when taken to datawin)
                Dim pos As Short
                pos = InStr(Tname, "@")
                ' With Tname "EMP@LINK" and column NAME, the result is "EMP.NAME@LINK".
                If pos > 0 Then
                    colstr = colstr + Mid(Tname, pos)
                    talias = Left(Tname, pos - 1)
                End If
            End If
        Else
            talias = format_col_name(db, corr, True, False)
        End If

        If Len(talias) > 0 Then
            colstr = talias & "." & colstr
        End If
        ' The function wraps the column after the alias has been added, so the qualified name is
        ' what gets substituted.
        If Len(cfunc) > 0 Then
            colstr = replace_colon(cfunc, colstr)
        End If
        Return colstr

    End Function

    Sub table_history_unused(ByRef t As String)

        'the current table will be put into the history collection at the first position.
        'the most recent table will be 1, the least recent will be 10.
        'this code is no longer used as of v5.2.2

        If t <> "" Then
            savetabs.Add(t, , 1)
            If savetabs.Count > 10 Then
                savetabs.Remove(savetabs.Count)
            End If
        End If
    End Sub
    Sub database_history(ByRef connect_info As DB_list_type)

        Dim dbconnect_info As DB_list_type
        Dim j, k As Short
        Dim connect_desc As String
        Dim connect_on_start As Boolean

        'keep track of the last databases that were opened
        'the current database will be put into the history collection at the first position.
        'the most recent database will be 1, the least recent will be 10.
        'if the database is already in the list, take it out from the list, then push it down on teh stack.

        On Error GoTo derr

        If Len(connect_info.dbs) = 0 Then
            Exit Sub
        End If
        'search for databse name (not DSN nane) and see if it's in the collection already (need all info including uid to find it)

        k = opt_num_recent_databases
        connect_desc = ""
        connect_on_start = False
        For j = 1 To recentdbs.Count
            dbconnect_info = recentdbs(j)
            ' Entries with an empty dbs are never matched and stay in the list.
            If dbconnect_info.dbs = "" Then
                'weird entry - skip it
            Else
                ' Without a connect string, entries match on dbs, uid, database and oracle_priv.
                ' With one, they match on dbs and the connect string only.
                If (dbconnect_info.dbs = connect_info.dbs And dbconnect_info.uid = connect_info.uid And dbconnect_info.database = connect_info.database And dbconnect_info.oracle_priv = connect_info.oracle_priv And connect_info.connect_string = "") Or (dbconnect_info.dbs = connect_info.dbs And dbconnect_info.connect_string = connect_info.connect_string And connect_info.connect_string <> "") Then
                    'this database is already in the collection....remove it and reinstate it with most recent connect time
                    k = j
                    connect_desc = dbconnect_info.Desc
                    connect_on_start = dbconnect_info.connect_on_start
                    recentdbs.Remove(dbconnect_info.key)
                    Exit For
                End If
            End If
        Next

        ' The description and connect-on-start flag carry over from a matched entry. A new
        ' connection gets "" and False.
        connect_info.Desc = connect_desc
        connect_info.connect_on_start = connect_on_start

        ' A fresh key every time keeps Add from failing on the key of the entry just removed.
        connect_info.key = GetUniqueId()
        recentdbs.Add(connect_info, connect_info.key, 1)

        'if there are more databases in the collection than the menu holds, remove the last ones.

        For j = recentdbs.Count To opt_num_recent_databases + 1 Step -1
            recentdbs.Remove(j)
        Next
        dbaconnect2.save_recent(False)
        Exit Sub
derr:
        err_msg_simple("database_history", Err.Description)
    End Sub

    Function unformat_col_name(ByRef db As AQTDatabase, ByRef t As String) As String
        Dim dbms_char_left As String
        Dim dbms_char_right As String

        ' Names shorter than two characters cannot hold a delimiter pair and are returned as is.
        If Len(t) < 2 Then
            Return t
        End If

        If db Is Nothing Then
            dbms_char_left = """"
            dbms_char_right = dbms_char_left
        Else
            dbms_char_left = db.dbms_char_left
            dbms_char_right = db.dbms_char_right
        End If
        ' A double quote is accepted on either side as well as the database's own delimiters. With
        ' [ and ], "[Order]" becomes "Order".
        If (Left(t, 1) = dbms_char_left Or Left(t, 1) = """") And (Right(t, 1) = dbms_char_right Or Right(t, 1) = """") Then
            Return Mid(t, 2, Len(t) - 2) 'take two off
        Else
            Return t
        End If
    End Function

    Function format_file_date(ByRef D As DateTime) As String
        ' Compares day, month and year only, so any time today shows as "HH:mm (Today)".
        If D.ToString("yyMMdd") = Now.ToString("yyMMdd") Then
            'file is from today. dispplay "Today x:xx
            Return D.ToString("HH:mm") & " (Today)"
        Else
            Return D.ToString("HH:mm (dd MMM yy)")
        End If

    End Function

    Sub split_tabname(ByRef db As AQTDatabase, ByRef tabname As String, ByRef c As String, ByRef t As String, Optional ByRef retaincase As Boolean = False, Optional ByRef D As String = "", Optional ByRef servername As String = "")
        'takes a two/three part tabname and returns the parts: datadictionary, owner and tabname
        'database is typically db.dbms_owner.  If there is none specified, use tabname only
        Dim i As Integer

        If db Is Nothing Then Exit Sub
        If db.dbms_owner = "" Then
            'only table name-ignore expected database (passed as D)
            c = ""
            t = tabname
            i = InStr(tabname, ".")
            ' With no owner, the first dot splits database from table except for type T. c is
            ' always "" here.
            If i > 0 And db.aqt_type <> "T" Then
                D = Left(tabname, i - 1)
                t = Mid(tabname, i + 1)
            End If

            If (Left(t, 1) = """" And Right(t, 1) = """") Or (Left(t, 1) = db.dbms_char_left And Right(t, 1) = db.dbms_char_right) Then
                t = Mid(t, 2, Len(t) - 2) 'take two off if it's there (Excel type table names on Access will sometimes look like '[tablname$]')
            End If
            Exit Sub
        End If

        i = 0
        ' For a delimited first part, the separator search starts after the closing delimiter so a
        ' dot inside it is not split. With [ and ], "[a.b].T" gives c="[a.b]" and t="T" before
        ' remove_delim.
        If Left(tabname, 1) = db.dbms_char_left Then
            i = InStr(2, tabname, db.dbms_char_right)
        End If
        If db.aqt_type = "4" And opt.as400_sys_naming_convention(db) Then
            i = InStr(i + 1, tabname, "/") ' This is a slash (/), not a period (.)
        Else
            'oracle, db2
            i = InStr(i + 1, tabname, ".")
        End If

        If i = 0 Then
            c = ""
            t = tabname
        Else
            c = Left(tabname, i - 1)
            t = Mid(tabname, i + 1)
        End If

        If db.aqt_type = "I" Then
            'Informix can have a db name before the owner
            i = InStr(c, ":")
            If i > 0 Then
                D = Left(c, i - 1)
                c = Mid(c, i + 1)
            End If
        Else
            'others (Oracle) format <servername>@db - hence instr_name vs. Instr(".")
            i = instr_name(db, t) 'in a db link to SQL server, <servermame>@<instance> (formatted differently)
            ' Each further separator shifts the parts left: the owner becomes the database, and on
            ' a second split the database becomes servername.
            If i > 0 Then
                'found a database
                D = c
                c = Left(t, i - 1)
                t = Mid(t, i + 1)
                'look for server
                i = instr_name(db, t)
                If i > 0 Then
                    'found a server
                    servername = D
                    D = c
                    c = Left(t, i - 1)
                    t = Mid(t, i + 1)
                End If
            End If
        End If
        If retaincase Or db Is Nothing Then
            'do not change the case of the instance or database
        Else
            'take out quotes for Oracle and DB2 (oracle uses a ""if an identifier has a special char in it
            'if an owner name is not specified, use the user_id
            If c = "" Then
                ' SQL Server types default a missing owner to dbo.
                If db.sqltype Then
                    c = "dbo"
                End If
            End If
            ' Oracle and DB2 keep the case of quoted names and drop the quotes. Unquoted names are
            ' uppercased, the case these catalogs store them in.
            If db.aqt_type = "O" Or db.db2type Then
                If Left(c, 1) = """" Then
                    c = Trim(Replace(c, """", ""))
                Else
                    c = UCase(c)
                End If

                If Left(t, 1) = """" Then
                    t = Trim(Replace(t, """", ""))
                Else
                    t = UCase(t)
                End If
            ElseIf db.aqt_type = "I" Then
                'Informix-
                t = LCase(t)
                c = LCase(c)
                c = Trim(Replace(c, """", ""))
            End If
        End If
        c = remove_delim(db, c)
        t = remove_delim(db, t)

    End Sub

    Function do_func(ByRef db As AQTDatabase, ByRef dataval As String, ByRef fmt As String) As String
        'handles the ifbit( and fmt80 formats; all other formats go to adm_format_value_obj

        Dim k, i As Short
        Dim cc, dparms(20) As String
        Dim bit_constant, bit_mask As Short
        Dim ret As String


        cc = LCase(fmt)
        ret = dataval

        If Left(cc, 6) = "ifbit(" Then
            'takes three parms (bit constant, value if the bit is set, value if it is not set)
            cc = Mid(fmt, 6)
            cc = removebrak(cc)
            k = splitup_line_simple(cc, ",", 3, dparms, True, False, False, False, "", False, False, False)
            ' All bits of the constant must be set in the value. With "ifbit(4,Yes,No)", value 6
            ' gives Yes (6 And 4 = 4) and value 3 gives No.
            bit_constant = Val(dparms(1))
            ' A non-numeric value raises an error to the caller, since there is no handler here.
            bit_mask = Int(dataval)
            i = bit_constant And bit_mask
            If i = bit_constant Then
                ret = dparms(2)
            Else
                ret = dparms(3)
            End If

        ElseIf Left(cc, 5) = "fmt80" Then
            'break it up into 80 char lines separated by cr lf
            For k = 1 To Len(dataval) Step 80
                ret = concat(ret, Mid(dataval, k, 80), vbCrLf)
            Next
        Else
            'call the rest of codes in adm_format_value_obj
            ret = sysadmin.adm_format_value_obj(db, dataval, fmt, Nothing)

        End If
        Return ret
    End Function


End Module
