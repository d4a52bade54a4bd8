' Runs a command-line verb at startup and exits the process with a status code. It also finds
' parameter and verb positions, flags open database forms to refresh their lists, and keeps
' persisted short codes. get_next_sql_stmt reads a collection of script lines one statement at a
' time; the caller holds line_no, inline and nomore between calls so each call resumes where the
' last one stopped. query_save writes SQL, optionally preceded by parameter header lines, either
' to a plain file or to a local copy that is then uploaded to a document repository. The two
' status-bar routines show a column's name, type and description.
Imports System.collections.ObjectModel
Imports System.IO
Imports AQT.AQTUtil

Partial Module Module2

    Function run_startup_command(ByRef c As String) As Boolean
        Dim input As String = Trim(c)
        ' Only input starting with a dash is treated as a verb; anything else returns False so the
        ' caller can handle it another way.
        If Not input.StartsWith("-") Then Return False ' not an AQTComm verb
        ' The dash is replaced by the "--aqt " prefix, so "-export x" becomes "--aqt export x",
        ' the form interpret_aqtcomm parses.
        input = "--aqt " + Mid(input, 2) ' skip the - char
        Dim run_query_msg As String
        Dim db As AQTDatabase = Nothing
        Dim db_other As AQTDatabase = Nothing
        Dim RQIseq As String = ""
        Dim SB As System.Windows.Forms.ToolStripStatusLabel = Nothing
        Dim RunButton As Button = Nothing
        Dim colhead_clipboard As export_options_type = Nothing
        Dim AQTreq As AQTQueryReq = Nothing


        ' No database, status label, button or request object is available here, so empty
        ' references are passed; an empty return string means success.
        run_query_msg = interpret_aqtcomm(input, db, db_other, RQIseq, SB, RunButton, Nothing, colhead_clipboard, AQTreq)
        If run_query_msg = "" Then
            ExitCode = 0
            Console.WriteLine("Command Processed OK")
        Else
            Console.WriteLine(run_query_msg)
            ExitCode = 12
        End If
        ' The process ends here with code 0 or 12, so the Return below is never reached once a
        ' verb has run.
        Environment.Exit(ExitCode)

        Return True
    End Function

    Function find_parm(ByRef parmstring As String, ByRef parm As String) As Short
        Dim fpos, spos As Short
        Dim ans As Short
        Dim temp As String
        Dim clcmd As Collection

        ' Splits the comma-separated list and returns the 1-based position of the first entry
        ' equal to parm, ignoring case, or 0 if there is none; for "a,B,c" and "b" the answer is
        ' 2.
        clcmd = splitup_line_coll(parmstring, ",", True, False, False, "", False, False, False, False, False, False, False, False)
        ans = 0
        spos = 0
        For Each temp In clcmd
            spos = spos + 1
            If StrComp(temp, parm, CompareMethod.Text) = 0 Then
                ans = spos
                Exit For
            End If
        Next
        Return ans
    End Function

    Function find_aqtcomm_cmd_number(ByVal cmd As String) As Short
        Dim v As String
        Dim cmdnum As Short

        ' Returns the 1-based index of cmd in AQTCOMM_VERBS, matched without regard to case, or 0
        ' for Nothing, for no match, or if the scan throws.
        Try
            If cmd Is Nothing Then Return 0
            cmdnum = 0
            For Each v In AQTCOMM_VERBS
                cmdnum = cmdnum + 1
                If v.ToLower = cmd.ToLower Then Return cmdnum
            Next v
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Sub reset_dbslist()
        Dim j As Short
        Dim daq As dbasql
        Dim amon As admmon
        ' Nothing is rebuilt here; each open form named dbasql or admmon only gets its changed
        ' flag set, so each form can react on its own.
        For j = 0 To My.Application.OpenForms.Count - 1
            If My.Application.OpenForms.Item(j).Name = "dbasql" Then
                daq = My.Application.OpenForms.Item(j)
                daq.dbasql_cmbdbs_changed = True
            End If
            If My.Application.OpenForms.Item(j).Name = "admmon" Then
                amon = My.Application.OpenForms.Item(j)
                amon.admmon_dbs_changed = True
            End If
        Next j
    End Sub

    '***********************************
    Function get_usercode(ByRef sys As Boolean) As String
        '***********************************
        If sys Then
            ' The value is cached in syscode after the first lookup, and a new code is made only
            ' when neither the cache nor the saved setting has one.
            If syscode = "" Then
                syscode = Get_Setting("Register", "RegDate", "", True, False)
                If syscode = "" Then
                    ' The new code is the last four digits of the time as HHmmss, that is minutes
                    ' and seconds, so 14:07:35 gives "0735"; it is saved so later runs reuse it.
                    syscode = Microsoft.VisualBasic.Right(Now.ToString("HHmmss"), 4)
                    Save_Registration_Key("RegDate", syscode)
                End If
            End If
            Return (syscode)
        Else
            If usercode = "" Then
                ' The user code follows the same pattern with its own cache, but it is read from
                ' and written to Options/MaxWidth through the non-system setting calls.
                usercode = Get_Setting("Options", "MaxWidth", "", False, False)
                If usercode = "" Then
                    usercode = Microsoft.VisualBasic.Right(Now.ToString("HHmmss"), 4)
                    Save_Setting("Options", "MaxWidth", usercode, False, False, False)
                End If
            End If
            Return usercode
        End If


    End Function

Function process_batch_file_old(ByRef db As AQTDatabase, ByRef fname As String) As Boolean

    Return False

End Function

Function unused_get_next_sql_stmt_Net(ByRef db As AQTDatabase,
                                            ByRef infile As String,
                                            delim As String,
                                            ByRef spos As Integer,
                                            ByRef remove_comments_from_sql As Boolean,
                                            ByRef nomore As Boolean,
                                            ec As Syncfusion.Windows.Forms.Edit.EditControl,
                                            ecLineLength As Integer,
                                            ByRef inline As String,
                                            ByRef line_no As Integer,
                                            ByRef start_line As Integer,
                                            ByRef startrow As Integer,
                                            ByRef startcol As Integer,
                                            ByRef endrow As Integer,
                                            ByRef endcol As Integer,
                                            ByRef is_aqtcomm As Boolean,
                                            eclines As Collection,
                                            Optional ByRef sb As System.Windows.Forms.ToolStripStatusLabel = Nothing) As String

    Return Nothing


End Function

''' <summary>
''' inlines is read by 1-based index. On entry, inline holds the text left after the previous
''' delimiter, and further lines are pulled until a delimiter or the end of input.
''' </summary>
Function get_next_sql_stmt(ByRef db As AQTDatabase,
                           ByRef inlines As Collection,
                                delim As String,
                                ByRef spos As Integer,
                                ByRef remove_comments_from_sql As Boolean,
                                ByRef nomore As Boolean,
                                ecLineLength As Integer,
                                ByRef inline As String,
                                ByRef line_no As Integer,
                                ByRef stmt_start_line As Integer,
                                ByRef is_aqtcommand As Boolean,
                                Optional ByRef sb As System.Windows.Forms.ToolStripStatusLabel = Nothing) As String

    '***********************************
    ' return the next sql statement (or aqtcomm command) from the 
    ' passed inlines collection.
    ' it removes comments
    ' returns side effect values:
    ' inline. On return in lines with the next input line to work on.
    '***********************************
    Dim sqllines, sqlline As String
    Dim pos As Integer
    Dim delim_pos As Integer
    Dim len1 As Long
    Dim seplen As Short
    Dim new_sql_allowed As Boolean
    Dim in_squote, in_dquote, delim_found As Boolean
    Dim iscomm As Boolean
    Dim stmt_done As Boolean = False
    Try
        sqllines = ""
        pos = 1
        is_aqtcommand = False
        get_next_sql_stmt = ""
        ' The loop ends when a delimiter closes the statement or the global abort flag is set;
        ' each pass handles inline, then loads the next line.
        While Not (stmt_done Or abort)
            ' Blank lines before any statement text are skipped without setting the start line.
            If Len(inline) = 0 And Len(sqllines) = 0 Then
                'leading blank
            Else
                ' While inside a quote, or after a delimiter was seen, comment detection and
                ' stripping are switched off, so text inside a string literal is kept.
                new_sql_allowed = in_squote Or in_dquote Or delim_found
                ' Lines recognised by iscomment are dropped entirely when comments are being
                ' removed and no quote or delimiter is pending.
                If Module1.iscomment(db, inline, iscomm) And Not new_sql_allowed Then
                    ' comment line
                    If remove_comments_from_sql Then
                        GoTo L1
                    End If
                End If
                If remove_comments_from_sql And Not iscomm And Not new_sql_allowed Then
                    inline = remove_comments(inline, False)
                End If
                If stmt_start_line = 0 Then stmt_start_line = line_no
                ' An iscomm line is returned alone as a command with is_aqtcommand True. If
                ' statement text was already gathered (pos > 1), the loop stops instead, so that
                ' text is returned first and the line stays in inline for the next call.
                If iscomm Then
                    'comment line
                    If pos > 1 Then
                        ' oops, something other than a comment was detected
                        delim_pos = 0
                        is_aqtcommand = False
                        Exit While
                    Else
                        get_next_sql_stmt = inline
                        inline = ""
                        stmt_start_line = line_no
                        is_aqtcommand = True
                        GoTo my1
                    End If
                End If
                ' scan_for_delim gives the delimiter's position in inline, or 0 if there is none;
                ' it carries quote state across lines and sets seplen to the delimiter's length.
                delim_pos = scan_for_delim(db, inline, delim, 1, True, in_squote, in_dquote, delim_found, seplen)
                If delim_pos > 0 Then
                    ' Text before the delimiter closes the statement; for "select 1;" with ";",
                    ' delim_pos is 9 and sqlline is "select 1".
                    sqlline = Mid(inline, 1, delim_pos - 1)
                    If Len(Trim(sqlline)) > 0 Then
                        If pos > 1 Then
                            sqlline = vbCrLf & sqlline
                        End If
                        addstring(sqllines, sqlline, pos)
                    End If
                    Exit While
                Else
                    ' The first line of the statement sets stmt_start_line, and later lines are
                    ' joined with CRLF.
                    If pos = 1 Then
                        stmt_start_line = line_no
                    Else
                        inline = vbCrLf & inline
                    End If
                    addstring(sqllines, inline, pos)
                End If
            End If
L1:

            ' At end of input, the gathered text is returned without a delimiter after findnb
            ' trims its trailing blanks.
            If nomore Then
                len1 = findnb(sqllines, Len(sqllines), -1, True)
                sqllines = Left(sqllines, len1)
                get_next_sql_stmt = sqllines
                inline = ""
                GoTo my1
            End If

            ' line_no advances only while it is below the count, so past the last line inline
            ' becomes "".
            If line_no < inlines.Count Then
                line_no += 1
                inline = inlines.Item(line_no)
            Else
                inline = ""
            End If
            ' nomore is set as soon as the last line is loaded; that line is still processed on
            ' the next pass before the end-of-input check returns.
            If Not line_no < inlines.Count Then
                ' no more lines to read
                nomore = True
            End If
            ' Every 100 lines the label shows progress, and DoEvents lets the UI run, including an
            ' Abort click.
            If line_no Mod 100 = 0 Then
                If sb IsNot Nothing Then
                    sb.Text = "Reading SQL statements. " & line_no & " lines read so far. Click on Abort to stop."
                End If
                DoEvents()
            End If
        End While


        ' sqllines is cut to its first pos - 1 characters, since pos is advanced by addstring as
        ' text is added.
        If pos > 1 Then
            sqllines = Left(sqllines, pos - 1)
        Else
            sqllines = ""
        End If
        len1 = findnb(sqllines, Len(sqllines), -1, True)
        sqllines = Left(sqllines, len1)
        get_next_sql_stmt = Trim(sqllines)
        If seplen = 0 Then seplen = 1
        ' The remainder after the delimiter stays in inline for the next call; "select 1; select
        ' 2" with seplen 1 leaves "select 2". When delim_pos is 0, the whole line is kept.
        inline = Trim(Mid(inline, delim_pos + seplen))

    Catch ex As Exception
        ' Any error ends the input: nomore is set and an empty statement is returned.
        err_msg_simple("get_next_sql_stmt_Net", ex, "")
        nomore = True
        get_next_sql_stmt = ""
    End Try
my1:
End Function

''' <summary>
''' Returns True only after the write succeeds; on success qtime gets the file's timestamp and the
''' save is added to history.
''' </summary>
Function query_save(ByRef fname As String,
                    ByRef qtime As String,
                    ByRef sql As String,
                    Optional ByRef writeparms As Boolean = True,
                    Optional ByRef prompt_overwrite As Boolean = True,
                    Optional ByRef save_msg As Boolean = True,
                    Optional ByRef HasBeenUpLoadedToRepository As Boolean = False) As Boolean
    ' return code: TRUE = success
    Dim fl As Short
    Dim fnum As Short
    Dim directory As String = ""
    Dim rc As String
    Dim s, fn_just As String
    Dim parm_line As String
    Dim p As aqt_query_parm
    Dim p1, p2, p3 As Short
    Dim localFile As String
    Dim inc_path As Boolean
    Dim nodate As Boolean
    Dim HasSubDirectory As Boolean
    Dim HasExtention As Boolean
    Dim CheckDefault As Boolean
    Dim l As Short

    ' Runtime errors jump to Qs_Done, which adds directory advice when rc contains "denied" and
    ' then shows rc.
    On Error GoTo Qs_Done

    query_save = False
    qtime = ""
    fnum = 0
    fn_just = ""
    HasBeenUpLoadedToRepository = False

    ' An unlicensed run or a blank name returns False after a message only.
    If Not ModLicense.IsLicensed() Then
        MsgBox(unreg)
        Exit Function
    End If

    If Trim(fname) = "" Then
        MsgBox("Enter a file name ")
        Exit Function
    End If

    'Check to see if this file is a DL file
    Dim fIsDocLocFile As Boolean = ModDocLoc.IsDLFile(fname)

    ' The overwrite prompt and the read-only check apply only to plain files; repository files
    ' skip both.
    If fIsDocLocFile = False Then 'a standard OS file
        split_filename(fname, directory, fn_just)

        If prompt_overwrite = True Then
            If fileexists(fname, True) = True Then
                If MsgBox("Overwrite contents of " & fname & "?", MsgBoxStyle.YesNo Or
                      MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If
        If FileReadOnly(fname) Then
            MsgBox("Cannot save a Read Only file", MsgBoxStyle.Exclamation)
            rc = "Cannot save a Read Only file"
            GoTo done
        End If
    End If
    parm_line = ""
    ' Each parameter up to numparms that has a description or value adds two header lines: "--#"
    ' plus the description cut to 200 by clean_text, and "--@" plus the value.
    If writeparms Then
        For l = 1 To numparms
            If l <= odbc_parms.Count Then
                p = odbc_parms(l)
                If p.Desc <> "" Or p.Value <> "" Then
                    parm_line = parm_line & ("--#" & clean_text(p.Desc, 200)) & vbCrLf
                    parm_line = parm_line & ("--@" & p.Value) & vbCrLf
                End If
            End If
        Next
    End If
    parm_line = parm_line & sql
    If fIsDocLocFile = True Then
        'For a DL file, do a local save and then upload to DL repository
        localFile = ModDocLoc.DLGetLocalFile(fname)

        ' A repository file is first saved locally. The upload runs only if that save left rc
        ' empty, and HasBeenUpLoadedToRepository is set only if the upload also leaves rc empty.
        rc = save_file(localFile, parm_line, False, True, False, False, False, False)
        If rc = "" Then
            ModDocLoc.DLSaveFileToRepository(localFile, "default", opt.DLProfileName.value, fname, "", "", "", rc, Nothing, Nothing)

            If rc = "" Then
                HasBeenUpLoadedToRepository = True
            End If
        End If
    Else
        rc = save_file(fname, parm_line, False, True, False, False, False, False)
    End If

    If Not rc = "" Then GoTo done
    If save_msg Then
        MsgBox("Query saved to file " & fname)
    End If
    query_save = True
    ' qtime comes from FileDateTimeS of fname, and history gets the bare file name split out
    ' earlier.
    qtime = FileDateTimeS(fname)
    Call set_save_history(fn_just, fname)
    Exit Function

Qs_Done:

    If InStr(rc, "denied") > 0 Then
        rc = rc & "You must save your query into a different directory. You can change the directory queries are saved in with Options > File Locations"
    End If

done:
    MsgBox(rc, MsgBoxStyle.Exclamation)
    Exit Function

End Function

Sub show_col_info(ByRef sb As StatusStrip, ByRef slotno As Short, ByRef cnum As Short, tcol As QTabCol)
    ' With fewer than three status items there is nowhere to show the fields.
    If sb.Items.Count < 3 Then
        Exit Sub
    End If
    Dim ld As column_type
    Dim forf As Short
    ' With no column object, the column comes from tabinfo(slotno).cols at cnum, and nothing is
    ' shown if either index is 0; otherwise the passed column's fields are used.
    If tcol Is Nothing Then

        If slotno = 0 Or cnum = 0 Then Exit Sub

        ld = tabinfo(slotno).cols.Item(cnum)

        sb.Items.Item(1).Text = ld.Name
        sb.Items.Item(2).Text = ld.typefull
        sb.Items.Item(3).Text = clean_text(ld.Desc, 200)
    Else
        sb.Items.Item(0).Text = tcol.Colname
        sb.Items.Item(1).Text = tcol.coltypefull
        sb.Items.Item(2).Text = clean_text(tcol.coldesc, 200)
    End If

End Sub

Sub show_col_info2(ByRef sb As System.Windows.Forms.ToolStripStatusLabel, ByRef slotno As Short, ByRef cnum As Short)
    Dim ld As column_type
    Dim forf As Short
    Dim s As String


    ' The name, full type and description are joined with spaces into one label; a slot or column
    ' of 0 leaves the label unchanged.
    If slotno = 0 Or cnum = 0 Then Exit Sub
    ld = tabinfo(slotno).cols.Item(cnum)
    s = ld.Name
    s = s & " " & ld.typefull
    s = s & " " & ld.Desc
    sb.Text = s

End Sub

End Module
