' Runs external commands and decides whether statements may run against a database.
' run_db2_command writes a DB2 script with a connect or attach line plus one statement, runs it
' through db2cmd, can wait and open the output in an editor, and then wipes the script.
' run_command does the same start-and-wait for any command line. set_db_options stores
' per-database permission levels that check_db_options reads before a statement runs. The other
' routines recompute licensing key parts, classify column types as large objects, connect to a
' file given at startup, and test whether a folder exists.
Option Strict Off
Option Explicit On

Partial Module Module1

    Public Sub resize_procparms(ByRef s As Short)
        'this sub re-calculates the partial keys for licensing

        Dim regs As Double
        Dim regm As Double
        Dim regn As Double

        ' Each of the three keys is processed only if it has exactly 20 digits, a nonzero start
        ' key, and has not expired. A key that fails a check is skipped and its part values stay
        ' as they were.
        If Len(regkey) <> 20 Then GoTo two
        If Not IsNumeric(regkey) Then GoTo two
        If regstartkey = 0 Then GoTo two
        If regkey_expired Then GoTo two

        ' Long division of the 20-digit key by the start key, done in two 10-digit halves. part1
        ' is the quotient of the high half, and its remainder is carried in front of the low half
        ' to give part2 and the final remainder. For example, a high half of 25 with start key 7
        ' gives part1 = 3 and carry = 4, so regn is 4·10^10 plus the low half.
        regs = Val(Left(regkey, 10))
        regm = Val(Mid(regkey, 11))
        part1 = Int(regs / regstartkey)
        regcarry = regs - regstartkey * part1
        regn = regcarry * 10 ^ 10 + regm
        part2 = Int(regn / regstartkey)
        regcarry = regn - regstartkey * part2

two:
        If Len(regkeyU) <> 20 Then GoTo three
        If Not IsNumeric(regkeyU) Then GoTo three
        If regstartkeyU = 0 Then GoTo three
        If regkeyU_expired Then GoTo three

        ' Same division for the U key, with results in the U variables.
        regs = Val(Left(regkeyU, 10))
        regm = Val(Mid(regkeyU, 11))
        part1U = Int(regs / regstartkeyU)
        regcarryU = regs - regstartkeyU * part1U
        regn = regcarryU * 10 ^ 10 + regm
        part2U = Int(regn / regstartkeyU)
        regcarryU = regn - regstartkeyU * part2U

three:
        If Len(regkeyV) <> 20 Then Exit Sub
        If Not IsNumeric(regkeyV) Then Exit Sub
        If regstartkeyV = 0 Then Exit Sub
        If regkeyV_expired Then Exit Sub

        ' Same division for the V key; since this is the last key, a failed check exits instead of
        ' jumping.
        regs = Val(Left(regkeyV, 10))
        regm = Val(Mid(regkeyV, 11))
        part1V = Int(regs / regstartkeyV)
        regcarryV = regs - regstartkeyV * part1V
        regn = regcarryV * 10 ^ 10 + regm
        part2V = Int(regn / regstartkeyV)
        regcarryV = regn - regstartkeyV * part2V

    End Sub

    ''' <summary>
    ''' k records the last step reached, so the message at err1 can say where processing stopped; it
    ''' also decides whether cleanup may touch the script.
    ''' </summary>
    Public Sub run_db2_command(ByRef db As AQTDatabase, ByVal sqlline As String, ByRef stat As ToolStripStatusLabel, Optional ByRef syncmode As Boolean = True, Optional ByRef instancename As String = "", Optional ByVal batmode As Boolean = False)

        ' runs a db2 command

        Dim x As Integer, s As String, whatline As String
        Dim tmpfile As String, tmpfile_out As String
        Dim fn As Short
        Dim idb2 As Integer, tempi2 As Integer

        ' Resume Next lets leftovers from an earlier run that cannot be deleted pass without
        ' stopping the command; real error handling starts after the deletes.
        On Error Resume Next
        Dim k As Short = 0

        'the following clause checks that the shell can be run on this machine

        If db.uid <> "" Then
            ' When the disable-save-password option is set, any command that would write a user id
            ' into the temporary script is refused.
            If opt.disable_save_pwd.value Then
                MsgBox(SECMSG)
                Exit Sub
            End If
        End If

        tmpfile = wintempdir & "aqtdb2.in"
        tmpfile_out = wintempdir & "aqtdb2.out"

        If fileexists(tmpfile, True) Then DeleteFile(tmpfile)
        If fileexists(tmpfile_out, True) Then DeleteFile(tmpfile_out)

        On Error GoTo err1

        k = 1
        ' The db2 -t flag used below makes the semicolon the statement terminator, so one is
        ' appended if missing, e.g. "select 1 from t" becomes "select 1 from t;".
        If Right(Trim(sqlline), 1) <> ";" Then sqlline = sqlline & ";"

        fn = FreeFile()

        FileOpen(fn, tmpfile, OpenMode.Output)

        ' With an instance name the script attaches to that instance; otherwise it connects to the
        ' database alias. The password is wrapped in double quotes in either case.
        If instancename <> "" Then
            whatline = "attach to " & instancename
            If db.uid <> "" Then
                whatline = whatline & " user " & db.uid
                If db.pwd <> "" Then whatline = whatline & " using """ & db.pwd & """"
            End If
            whatline = whatline & ";"
            PrintLine(fn, whatline)
        Else
            whatline = "connect to " & get_db2_alias(db)
            If db.uid <> "" Then
                whatline = whatline & " user " & db.uid
                If db.pwd <> "" Then whatline = whatline & " using """ & db.pwd & """"
            End If
            whatline = whatline & ";"
            PrintLine(fn, whatline)
        End If

        PrintLine(fn, sqlline)

        FileClose(fn)

        k = 2
        If stat IsNot Nothing Then stat.Text = "Running DB2 command"

        ' -f reads the script written above and -z sends the output to the out file read back
        ' below; -c is added only in batch mode.
        s = "db2cmd -w -i"
        If batmode Then s = s & " -c"
        s = s & " db2 -tvf """ & tmpfile & """ -z """ & tmpfile_out & """"

        k = 3
        x = Shell(s, AppWinStyle.NormalFocus)

        ' Shell returns a process id; a handle with SYNCHRONIZE access is enough to wait on it.
        ' The -1 timeout waits with no limit, and the handle is closed in both modes.
        idb2 = OpenProcess(SYNCHRONIZE, False, x)

        If syncmode Then tempi2 = WaitForSingleObject(idb2, -1)
        CloseHandle(idb2)

        If stat IsNot Nothing Then stat.Text = ""

        k = 4
        ' In async mode the command may still be running, so the output file is neither checked
        ' nor opened in the editor.
        If syncmode Then

            'once we have run our command, we edit the output file so we can see the contents

            If Not fileexists(tmpfile_out, True) Then
                MsgBox("Error running DB2 Command - no output to display")
                Exit Sub
            End If

            s = Get_EditFile_Command(tmpfile_out)
            If dbug Then mod_trace("run_db2_command", s, "", "", "", "", "", "", "")

            x = Shell(s, AppWinStyle.NormalFocus)

        End If

        ' The output is read into the shared errmsg in both modes.
        errmsg = read_file(tmpfile_out, 0, False, True, False, True, True, "")

out:
        ' Unless an async shell may still be reading it, the script is overwritten with an empty
        ' line before it is deleted, so the credentials
        ' are cleared even if the delete fails. The error path also comes here.
        If syncmode OrElse k < 3 Then
            k = 5
            FileOpen(fn, tmpfile, OpenMode.Output)
            PrintLine(fn, "")
            FileClose(fn)
            DeleteFile(tmpfile)
        End If

        Exit Sub

' Any failure after the initial deletes comes here; the file is closed and the step number
' reported before the cleanup at out runs.
err1:
        FileClose(fn)
        MsgBox("Error during processing " & tmpfile & "at " & CStr(k) & vbCrLf & CStr(Err.Description))
        GoTo out

    End Sub

    ''' <summary>
    ''' x stays 0 when not waiting, so an async call returns "0". A sync call returns the wait
    ''' result as text. A failure in Shell returns the exception message instead, so callers must
    ''' tell numbers from text.
    ''' </summary>
    Public Function run_command(ByVal oscmd As String, ByVal syncmode As Boolean, ByRef stat As ToolStripStatusLabel) As String

        'runs a command line, either synchronously or asynchronously
        'returns the error message if an error occurs
        'if no error, returns the wait result if synchronous or 0 if asynchronous

        Dim pid As Integer, x As Integer, idss As Integer

        Try
            If stat IsNot Nothing Then stat.Text = "Running command"
            pid = Shell(oscmd, AppWinStyle.NormalFocus)

            idss = OpenProcess(SYNCHRONIZE, False, pid)

            If syncmode Then x = WaitForSingleObject(idss, -1)
            CloseHandle(idss)

            If stat IsNot Nothing Then stat.Text = ""
            run_command = CStr(x)
        Catch ex As Exception
            run_command = ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Read-only databases get 2 for both levels, which check_db_options refuses; all others get 0,
    ''' which runs without a prompt.
    ''' </summary>
    Public Sub set_db_options(ByRef db As AQTDatabase)
        If opt.readonlymode(db) Then
            db.allow_update = 2
            db.allow_other = 2
        Else
            db.allow_update = 0
            db.allow_other = 0
        End If
    End Sub

    Public Function check_db_options(ByRef db As AQTDatabase, ByRef stype As String) As String

        'checks whether the statement type may be run against this database
        'returns an empty string if it may be run

        Dim msg As String = ""
        Dim allow As Short

        ' SEL returns before the read-only test, so selects run even on read-only databases. UPD
        ' and MRG use allow_update, and every other type uses allow_other.
        Select Case stype
            Case "SEL"
                Return msg
            Case "UPD", "MRG"
                allow = db.allow_update
            Case Else
                allow = db.allow_other
        End Select

        ' 2 refuses the statement; 1 asks for confirmation and returns "Statement not run" on No;
        ' 0 or any other value passes. In batch mode the refusal is silent, but the confirmation
        ' box still appears.
        If opt.readonlymode(db) OrElse allow = 2 Then
            msg = "You are not authorized to run this statement"
            If Not batchmode Then MsgBox(msg)
        ElseIf allow = 1 Then
            If MsgBox("Warning: you are about to run an UPDATE statement. Do you wish this to proceed?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No Then msg = "Statement not run"
        End If

        Return msg

    End Function

    ''' <summary>
    ''' Only codes -4 and -98 count here; islobtype accepts these plus -1.
    ''' </summary>
    Public Function isblobtype(ByRef ct As Short) As Boolean
        Return ct = -4 Or ct = -98
    End Function

    Public Function islobtype(ByRef ct As Short) As Boolean
        Return ct = -4 Or ct = -98 Or ct = -1
    End Function

    ''' <summary>
    ''' The type name is matched case-insensitively by substring, so any name containing "lob"
    ''' counts.
    ''' </summary>
    Public Function islobtype(ByRef db As AQTDatabase, ByRef t As String, ByVal collen As Integer) As Boolean
        Try
            If InStr(1, t, "lob", CompareMethod.Text) > 0 Then Return True
            If InStr(1, t, "long var", CompareMethod.Text) > 0 Then Return True
            If InStr(1, t, "longvar", CompareMethod.Text) > 0 Then Return True
            If InStr(1, t, "image", CompareMethod.Text) > 0 Then Return True
            If InStr(1, t, "long varb", CompareMethod.Text) > 0 Then Return True
            ' varbinary-style names count only when the column is long enough: collen 500 gives
            ' False, 4000 gives True.
            If InStr(1, t, "varb", CompareMethod.Text) > 0 And collen >= 1000 Then Return True
            If InStr(1, t, "long raw", CompareMethod.Text) > 0 Then Return True
            ' These database-specific tests run only when a database is given, and they need an
            ' exact name match rather than a substring.
            If db IsNot Nothing Then
                If db.aqt_type = "O" And StrComp(t, "long", CompareMethod.Text) = 0 Then Return True
                If db.sqltype And StrComp(t, "text", CompareMethod.Text) = 0 Then Return True
            End If
            If InStr(1, t, AQT_XML, CompareMethod.Text) > 0 Then Return True
        Catch ex As Exception
        End Try
        ' Reached when no test matched, or when an exception was swallowed by the empty Catch.
        Return False
    End Function

    ''' <summary>
    ''' Picks an installed ODBC driver by file extension, builds a connection string and passes it
    ''' to do_connect. Returns False only on a connect error or a missing driver, so an unknown
    ''' extension, or an AQT_CONN argument with no br, returns True without connecting.
    ''' </summary>
    Public Function do_connect_startup(ByRef D As String, ByVal br As Batch_Run_Info) As Boolean

        'connects to a file based database given on startup

        Dim ok As Boolean = True
        Dim drivername As String, connstr As String, ext As String, dirname As String
        Dim errtext As String = ""
        Dim fname As String
        Dim drivers As Collection

        ext = file_ext(D)
        dirname = remove_last_char(file_dir(D), "\")
        fname = file_fname(D)
        connstr = ""
        drivers = Database.GetDrivers()

        ' Access and Excel connect to the file itself and use the file name as the connection
        ' name; Excel also adds ReadOnly=0.
        If ext = "mdb" Or ext = "accdb" Then
            drivername = Get_Driver_Name_for_File("*." & ext, drivers)
            If drivername = "" Then GoTo nodriver
            connstr = "Driver={" & drivername & "};Dbq=" & D
            errtext = do_connect(connstr, fname, "", "", "", 0, My.Forms.dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
        ElseIf Left(ext, 3) = "xls" Then
            drivername = Get_Driver_Name_for_File("*." & ext, drivers)
            If drivername = "" Then GoTo nodriver
            connstr = "Driver={" & drivername & "};Dbq=" & D & ";ReadOnly=0;"
            errtext = do_connect(connstr, fname, "", "", "", 0, My.Forms.dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
        ElseIf ext = "csv" Then
            drivername = Get_Driver_Name_for_File("*.csv", drivers)
            If drivername = "" Then GoTo nodriver
            connstr = "Driver={" & drivername & "};DefaultDir=" & dirname & ";"
            errtext = do_connect(connstr, "CSV", "", "", "", 0, My.Forms.dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
        ElseIf ext = "dbf" Then
            drivername = Get_Driver_Name_for_File("*.dbf", drivers)
            If drivername = "" Then GoTo nodriver
            connstr = "Driver={" & drivername & "};DefaultDir=" & dirname & ";"
            errtext = do_connect(connstr, "Dbase", "", "", "", 0, My.Forms.dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
        ElseIf D.StartsWith(AQT_CONN, StringComparison.OrdinalIgnoreCase) Then
            If br IsNot Nothing Then
                Dim dbname As String = ""
                errtext = ""
                ' The connection string comes from br.conn. br.dbname overrides the returned name,
                ' and "DB" is the fallback. If decoding reports an error, no connect is tried and
                ' that error is shown below.
                connstr = EncConnectionString(br.conn, False, dbname, errtext)
                If br.dbname <> "" Then dbname = br.dbname
                If dbname = "" Then dbname = "DB"
                If errtext = "" Then
                    errtext = do_connect(connstr, dbname, "", "", "", 0, My.Forms.dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
                End If
            End If
        End If

        If errtext <> "" Then
            MsgBox("Error connecting to database: " & errtext)
            ok = False
        End If
        ' This Return keeps the normal path from falling through into nodriver.
        Return ok

' Reached only by GoTo when no driver matches the extension.
nodriver:
        MsgBox("Cannot find an ODBC driver for file type """ & ext & """", MsgBoxStyle.Critical)
        Return False

    End Function

    Public Function direxists(ByVal dname As String) As Boolean
        On Error Resume Next
        If dname = "" Then Return False
        ' A name accepted by IsDLFile counts as existing before any formatting or disk check.
        If IsDLFile(dname) Then Return True
        dname = format_filename(dname)
        ' Presetting False means an error under Resume Next in the check below still returns
        ' False.
        direxists = False
        direxists = My.Computer.FileSystem.DirectoryExists(dname)
    End Function

End Module
