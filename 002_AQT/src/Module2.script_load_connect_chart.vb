Imports System.IO
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Serialization
Imports Xceed.Chart.Standard
Imports Xceed.Grid
Imports System.Management
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports System.Reflection

Imports Syncfusion.Windows.Forms.Tools

Partial Module Module2

    ''' <summary>
    ''' Turns the INCLUDE statement's parameter pairs into settings on qr, where parmnum(i) picks
    ''' the setting for parmvalue(i): 1 is the file name, 2 is the prompt flag and 3 is the
    ''' delimiter. It returns "" when the statement can go ahead, or else the error text.
    ''' </summary>
    Public Function interpret_aqtcomm_include(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByVal qr As AQTQueryReq) As String
        Dim doprompt As Boolean
        On Error GoTo localerr
        interpret_aqtcomm_include = ""
        ' The delimiter is cleared first so that one from an earlier INCLUDE on the same request
        ' is not reused when parameter 3 is left out.
        qr.include_delim = Nothing

        Dim i As Short

        ' The loop runs from 0 to numentries inclusive, so both arrays must hold numentries + 1
        ' entries.
        For i = 0 To numentries
            Select Case parmnum(i)
                Case 1
                    qr.include_fname = parmvalue(i)
                Case 2
                    doprompt = is_yes(parmvalue(i))
                Case 3
                    qr.include_delim = batch_delim_decode(parmvalue(i))
            End Select
            If interpret_aqtcomm_include <> "" Then Exit Function
        Next

        ' Outside batch the user only sees a warning, and the statement is still processed.
        If batchfile = "" Then
            'Check we are running in batch
            MsgBox("INCLUDE statement ignored unless you are running in batch")
        End If

        ' A name with no directory part is joined straight onto batch_fdir, so a file named in a
        ' script is found next to that script.
        If file_dir(qr.include_fname) = "" Then qr.include_fname = batch_fdir & qr.include_fname


        ' A missing file is an error only when the prompt flag is yes, and then the message is
        ' returned to the caller. Otherwise a note goes to the batch log and the statement
        ' succeeds.
        If Not fileexists(qr.include_fname, True) Then
            Dim res As String
            If doprompt Then
                res = "file " & qr.include_fname & " does not exist"
            Else
                res = "No rows read from " & qr.include_fname
            End If

            If doprompt Then
                interpret_aqtcomm_include = res
            Else
                batch_message(res, "")
            End If

            ' An empty include_fname tells later processing that there is no file to read.
            qr.include_fname = ""

        End If


        Exit Function
' Runtime errors come back as "Processing error: " text rather than being raised.
localerr:
        interpret_aqtcomm_include = "Processing error: " & Err.Description
    End Function
    ''' <summary>
    ''' Builds the column type and null-handling arrays from the global load_options, runs load_data
    ''' and reports failure through res and load_rc. Both arrays are 1-based, and index 0 is unused.
    ''' </summary>
    Public Function interpret_aqtcomm_load(ByRef load_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef abortbutton As ToolStripButton, ByRef res As String, ByRef load_rc As Short) As String

        Dim worked As Boolean = False
        On Error GoTo localerr
        interpret_aqtcomm_load = ""
        load_rc = 0

        Dim i As Short
        Dim tcols(1) As String

        Dim tcolt(1) As String
        Dim w_count As Short


        ' The comma-separated type list is split into the shared words array, which holds up to
        ' 1000 entries in words(1) to words(w_count).
        w_count = splitup_line_simple(load_options.column_spec_types, ",", 1000, words, True, False, True, True, "", False, False, False)
        If w_count > 0 Then
            ' When there are no types, tcols keeps its first two-slot size with empty entries.
            ReDim tcols(w_count)
            For i = 1 To w_count
                tcols(i) = words(i)
            Next
        End If


        words_count = splitup_line_simple(load_options.column_null, ",", 1000, words, True, False, True, False, "", False, False, False)
        If words_count > 0 Then
            ' tcolt is sized to the larger of the two counts so that it lines up with tcols. For
            ' example, 3 types and 2 null entries give tcolt(1..3), and tcolt(3) keeps the value
            ' init_array left there.
            ReDim tcolt(maxI(words_count, w_count))

            init_array(tcolt)
            For i = 1 To words_count
                tcolt(i) = words(i)
            Next
        End If

        ' w_count tells load_data how many typed columns tcols holds. worked and load_rc come back
        ' by reference.
        res = load_data(stat, ca, False, tcols, tcolt, worked, load_rc, Nothing, Nothing, Nothing, w_count, "", Nothing, Nothing, abortbutton, Nothing, Nothing)

        ' A return code of 16, or worked coming back False, counts as failure, and "Error during
        ' load" stands in when load_data gave no text.
        If load_rc = 16 Or Not worked Then
            If res = "" Then res = "Error during load"
            Return res
        End If

        ' Source type "X" shows the xa window after a successful load, if that window exists.
        If load_options.source_type = "X" And Not xa Is Nothing Then
            xa.Visible = True
        End If

        Exit Function
' The cancel and abort controls are disabled so that the UI does not keep them active after the
' failure.
localerr:
        interpret_aqtcomm_load = "Processing error: " & Err.Description
        If Not ca Is Nothing Then ca.Enabled = False
        If abortbutton IsNot Nothing Then abortbutton.Enabled = False
    End Function
	''' <summary>
	''' Parses the statement into an AQTLoadOptionsMult and hands it to load_data_mult, whose text
	''' becomes the result. A parse error is returned before any control changes.
	''' </summary>
	Public Function interpret_aqtcomm_loadmult(ByRef load_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef res As String, ByRef abortbutton As ToolStripButton) As String


		On Error GoTo localerr

		'******* Load from a file to MULTIPLE SQL DBs *************************************

		Dim parse_res As String = ""

		Dim opt As AQTLoadOptionsMult = New AQTLoadOptionsMult

		parse_res = opt.FromString(load_string)
		If parse_res <> "" Then Return parse_res

		' The cancel button is enabled only while load_data_mult runs.
		If Not ca Is Nothing Then ca.Enabled = True

		interpret_aqtcomm_loadmult = load_data_mult(Nothing, opt, stat, Nothing, Nothing, abortbutton)

		If Not ca Is Nothing Then ca.Enabled = False

		Exit Function
localerr:
		interpret_aqtcomm_loadmult = "Processing error: " & Err.Description
		If Not ca Is Nothing Then ca.Enabled = False
	End Function
	''' <summary>
	''' Runs compare_data with the global datacomp_options. The report text goes to both res and the
	''' return value, whether or not the compare succeeded, so callers must test procok.
	''' </summary>
	Public Function interpret_aqtcomm_datacomp(ByRef load_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef res As String, ByRef procok As Boolean, ByVal abortbutton As ToolStripButton) As String

		Dim compResult As Short
		On Error GoTo localerr

		res = compare_data(True, compResult, stat, ca, Nothing, Nothing, abortbutton)

		' During a multiple compare the inner report is not logged, which leaves the reporting to
		' the outer run.
		If Not datacomp_options.doing_mult_compare And batchmode Then  'Only post to screen if not processing a mult compare
			batch_message(res, "")
		End If

		interpret_aqtcomm_datacomp = res
		' Only a compResult of 0 means success.
		procok = (compResult = 0)

		Exit Function
localerr:
		interpret_aqtcomm_datacomp = "Processing error: " & Err.Description
	End Function
	''' <summary>
	''' Parses a multiple-compare statement and runs compare_data_mult. Errors are caught with
	''' Try/Catch and set procok to False.
	''' </summary>
	Public Function interpret_aqtcomm_compmult(ByRef comp_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef result As String, ByRef procok As Boolean, ByVal abortbutton As ToolStripButton) As String

		Try

			Dim opt As AQTCompOptionsM = New AQTCompOptionsM

			' FromString returns "" when the statement is valid, and its error text is otherwise
			' returned unchanged.
			result = opt.FromString(comp_string)
			If result <> "" Then
				procok = False
				Return result
			End If

			If Not ca Is Nothing Then ca.Enabled = True

			If batchmode Then batch_message("Compare report will be written to " & opt.report_filename, "")

			Dim res_other As String
            ' compare_data_mult fills result and procok by reference and returns a second text.
            res_other = compare_data_mult(Nothing, opt, ca, stat, Nothing, True, False, result, procok, abortbutton)

			interpret_aqtcomm_compmult = result
			' On failure, that second text replaces result as the function's value.
			If Not procok Then interpret_aqtcomm_compmult = res_other

		Catch e As Exception
			interpret_aqtcomm_compmult = "Processing error: " & e.Message
			procok = False
		End Try

		' This sits outside the Try block, so the cancel button is disabled after both success and
		' a caught exception.
		If Not ca Is Nothing Then ca.Enabled = False

		Exit Function
	End Function
    ''' <summary>
    ''' Connects from CONNECT parameters: 1 is a saved connection name, 2 is DBS, 3 is the user, 4
    ''' is a plain password, 5 is an encoded password, 6 is the server, 7 is the prompt mode, 8 is
    ''' SQL and 9 is BATCHONLY. On success db is the new database, and on failure it is Nothing.
    ''' </summary>
    Public Function interpret_aqtcomm_connect(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByRef db As AQTDatabase, ByRef batchonly As Boolean) As String

        Dim promptopt As Integer
        batchonly = False
        On Error GoTo localerr
        interpret_aqtcomm_connect = ""

        Dim i As Short, dbs As String, pw As String, dbname As String, user As String, sql As String, res As String, server As String

        dbname = ""
        dbs = ""
        pw = ""
        user = ""
        sql = ""
        server = ""

        For i = 0 To numentries
            Select Case parmnum(i)
                Case 1
                    dbname = parmvalue(i)
                Case 2
                    dbs = parmvalue(i)
                Case 3
                    user = parmvalue(i)
                Case 4
                    pw = parmvalue(i)
                Case 5
                    pw = do_dec(parmvalue(i))
                    ' A non-empty encoded value that decodes to "" is rejected rather than used as
                    ' an empty password.
                    If parmvalue(i) <> "" And pw = "" Then Return "Password invalid"
                Case 6
                    server = parmvalue(i)
                Case 7
                    Dim tprompt_opt As String = "NONE,MISSING,ALWAYS"
                    ' The position in the list gives promptopt. For example, "always" is item 3,
                    ' which gives 2. promptopt stays 0 when parameter 7 is absent.
                    Select Case find_parm(tprompt_opt, parmvalue(i))
                        Case 1
                            promptopt = 0
                        Case 2
                            promptopt = 1
                        Case 3
                            promptopt = 2
                        Case Else
                            Return "Prompt " & UCase(parmvalue(i)) & " invalid. Specify one of: " & tprompt_opt
                    End Select
                Case 8
                    sql = parmvalue(i)
                Case 9
                    batchonly = is_yes(parmvalue(i))
            End Select
        Next

        If dbname = "" And dbs = "" Then
            Return "Must specify either CONN or DBS"
        End If

        If batchonly And Not batchmode Then
            Return ("Statement not run as BATCHONLY specified")
        End If

        ' newtab is cleared so that a non-Nothing value after do_connect means this connect opened
        ' a new tab.
        dbamdi.newtab = Nothing

        If Not batchmode Then System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' When a connection name is given, only that name and the prompt mode are passed, and the
        ' DBS, user, password, server and SQL values are ignored.
        If dbname = "" Then
            res = do_connect("", dbs, user, pw, server, promptopt, dbamdi, Nothing, False, False, sql, False, "", "", "", Nothing, "", Nothing, False, Nothing)
        Else
            res = do_connect(dbname, dbs, "", "", "", promptopt, dbamdi, Nothing, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Nothing)
        End If
        If Not batchmode Then System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        If res = "" Then
            ' The connection just made is taken as the last entry in Databases.
            db = Databases.GetLastDB()
            If Not dbamdi.newtab Is Nothing Then
                dbamdi.newtab.Show()
                ' The tab is shown before After_Load runs.
                dbamdi.newtab.After_Load()
            End If

        Else
            interpret_aqtcomm_connect = res
            db = Nothing
        End If

        Exit Function
localerr:
        interpret_aqtcomm_connect = "Processing error: " & Err.Description
    End Function
	''' <summary>
	''' Draws a chart from a script string, either in an interactive chart window or off screen when
	''' the chart must be written to a file.
	''' </summary>
	Public Function interpret_aqtcomm_chart(ByRef chart_string As String, ByVal db As AQTDatabase, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef res As String) As String

		On Error GoTo localerr

		interpret_aqtcomm_chart = ""
		Dim cres As String
		Dim batchmode_required As Boolean = batchmode
		' A saveas or exportfile option forces the off-screen path even outside batch, so the file
		' is produced without opening a window. The checks ignore case and need the leading comma.
		If InStr(chart_string, ",saveas=", CompareMethod.Text) > 0 Then batchmode_required = True
		If InStr(chart_string, ",exportfile=", CompareMethod.Text) > 0 Then batchmode_required = True

		Dim scriptres As String
		If Not batchmode_required Then

			' In interactive mode the whole string goes to a dbachart form shown without blocking,
			' and the function returns "".
			Dim dc As dbachart = New dbachart
			dc.db = db
			dc.xg = Nothing
			dc.setvars("", "", "", True, db, chart_string, "", "", "", False)
			dc.Show()
		Else

			Dim cc As New ChartControl
			Dim ch As AQTChart = New AQTChart(cc)
			' FromScript parses the options, and its result is passed to LoadLayoutFile as the
			' layout to apply.
			scriptres = ch.FromScript(chart_string, True)

			ch.LoadLayoutFile(cc, scriptres, False, False, True)

			ch.get_data_from_sql = True
			' Data is always taken from SQL here, and a data error stops the work before anything
			' is drawn.
			cres = ch.get_data(cc, Nothing, Nothing, Nothing, Nothing, False, Nothing)
			If cres <> "" Then Return cres

			Call ch.DrawChart(cc)

			If ch.ExportFile <> "" Then
				Dim sz As Size
				sz = New Size(800, 600) 'Default to ~  600dpi
				' ExportImageSize in the form "width,height" overrides the 800 by 600 default.
				If ch.ExportImageSize <> "" Then split_two_num(ch.ExportImageSize, ",", sz.Width, sz.Height)
				' Each chart dimension is set to an eighth of the pixel size, so 800 by 600 gives
				' 100 by 75, while the control itself gets the full pixel size.
				cc.Charts(0).Width = sz.Width / 8 'Default assumes 96 dpi - no, it's 75 * magnification
				cc.Charts(0).Height = sz.Height / 8
				cc.Size = sz
				cc.Refresh()

				cres = ch.ExportChart(cc, ch.ExportFile, sz)
				If cres <> "" Then Return cres
			End If

			' Saving runs after any export, so one statement can both export an image and save the
			' chart.
			If ch.saveFileName <> "" Then
				ch.SaveChart(cc)
			End If

		End If


		Exit Function
localerr:
		Return "Processing error: " & Err.Description
	End Function
    ''' <summary>
    ''' Collects user, SID, registration, license file and stored key details into one text. It
    ''' writes the text to the batch log or shows it in a message box, and always returns "".
    ''' </summary>
    Public Function interpret_aqtcomm_showreg() As String
        Dim msg As String = ""

        Dim sreg As String = "Register"

        msg = "User=" & My.User.Name & vbCrLf
        msg &= "SID=" & Get_User_SID() & vbCrLf
        msg &= "Reg=" & regtype & "/" & regmode & vbCrLf

        For Each lic As String In reg_get_user_uniqueids(False)
            msg &= "Id=" & lic & vbCrLf
        Next

        ' License file parameters are listed only when a license file list exists.
        If Not aqtlic_files Is Nothing Then
            For Each lfile As String In aqtlic_files
                msg &= vbCrLf & "License file: " & lfile
            Next

            If Not aqtlic_coll Is Nothing Then
                For Each tlic As aqtlic_parm In aqtlic_coll
                    msg &= vbCrLf & "Key=" & tlic.parmname & " Value=" & tlic.parmval
                Next
            End If

            msg &= vbCrLf & vbCrLf
        End If

        ' The "L" lines read through Get_Setting_reg and the "U" lines read the same key names
        ' through Get_Setting, so the two stores can be compared line by line.
        msg &= "MainL=" & enquoteD(Get_Setting_reg(sreg, "Name4")) & " " & Get_Setting_reg(sreg, "Keyh") & " " & Get_Setting_reg(sreg, "Key4") & vbCrLf
        msg &= "UpgL =" & enquoteD(Get_Setting_reg(sreg, "NameU")) & " " & Get_Setting_reg(sreg, "KeyhU") & " " & Get_Setting_reg(sreg, "KeyU") & vbCrLf
        msg &= "VerL =" & enquoteD(Get_Setting_reg(sreg, "NameV")) & " " & Get_Setting_reg(sreg, "KeyhV") & " " & Get_Setting_reg(sreg, "KeyV") & vbCrLf

        msg &= "MainU=" & enquoteD(Get_Setting(sreg, "Name4", "", False, False)) & " " & Get_Setting(sreg, "Keyh", "", False, False) & " " & Get_Setting(sreg, "Key4", "", False, False) & vbCrLf
        msg &= "UpgU =" & enquoteD(Get_Setting(sreg, "NameU", "", False, False)) & " " & Get_Setting(sreg, "KeyhU", "", False, False) & " " & Get_Setting(sreg, "KeyU", " ", False, False) & vbCrLf
        msg &= "VerU =" & enquoteD(Get_Setting(sreg, "NameV", "", False, False)) & " " & Get_Setting(sreg, "KeyhV", "", False, False) & " " & Get_Setting(sreg, "KeyV", "", False, False) & vbCrLf

        msg &= "v11UpgCode=" & Get_Setting(sreg, "v11UpgCode", "", False, False)


        Dim curr_typ As Short
        Dim curr_char As String
        Dim curr_num As Short
        Dim curr_activation_code As String

        ' Each of the prefixes k, u and v is checked in slots 1 to 20, and only slots holding an
        ' activation code are printed as key=code.
        For curr_typ = 1 To 3
            If curr_typ = 1 Then
                curr_char = "k"
            ElseIf curr_typ = 2 Then
                curr_char = "u"
            Else
                curr_char = "v"
            End If
            For curr_num = 1 To 20
                curr_activation_code = reg_get_activation_code(curr_char, curr_num)
                If curr_activation_code <> "" Then
                    msg &= vbCrLf & reg_get_regkey(curr_char, curr_num) & "=" & curr_activation_code
                End If
            Next
        Next

        If batchmode Then
            batch_message(msg, "")
        Else
            msg_box(msg, dbamdi, "This info is used by Zalvitra Associates to diagnose problems with license keys", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If

        Return ""

    End Function
	''' <summary>
	''' Parses a DDL generation statement into the module-level ddlopt, replacing the previous
	''' options, and runs adm_gen_ddl_batch with the cancel and abort controls enabled while it
	''' runs.
	''' </summary>
	Public Function interpret_aqtcomm_ddlgen(ByRef ddlgen_string As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, ByRef res As String, ByVal abortbutton As ToolStripButton) As String
		Dim discard As String = ""
		Dim enc_err As String

		On Error GoTo localerr
		enc_err = ""

		ddlopt = New ddl_options
		enc_err = ddlopt.FromString(ddlgen_string)
		If enc_err <> "" Then Return enc_err

		If Not ca Is Nothing Then ca.Enabled = True
		If Not abortbutton Is Nothing Then abortbutton.Enabled = True

		' discard receives the status text that adm_gen_ddl_batch reports when no error occurs.
		enc_err = sysadmin.adm_gen_ddl_batch(ddlopt, ca, stat, discard)

		If Not abortbutton Is Nothing Then abortbutton.Enabled = False
		If Not ca Is Nothing Then ca.Enabled = False

		If batchmode And enc_err <> "" Then
			batch_message(enc_err, "")
		End If

		interpret_aqtcomm_ddlgen = enc_err

		' The status label shows the error if there is one, and otherwise that status text.
		If Not stat Is Nothing Then stat.Text = IIf(enc_err <> "", enc_err, discard)
		Exit Function

localerr:
		' The controls are disabled here as well, so an error does not leave them enabled.
		If Not abortbutton Is Nothing Then abortbutton.Enabled = False
		If Not ca Is Nothing Then ca.Enabled = False
		Return "Processing error: " & Err.Description
	End Function

    ''' <summary>
    ''' Only parameter 1 is used, and when it is repeated the last value wins.
    ''' </summary>
    Public Function interpret_aqtcomm_writemsg(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        On Error GoTo localerr
        interpret_aqtcomm_writemsg = ""

        Dim i As Short

        Dim text As String = ""

        For i = 0 To numentries
            If parmnum(i) = 1 Then
                text = parmvalue(i)
            End If
        Next


        ' The batch log and the debug trace are separate, so in interactive mode without debug
        ' nothing is written.
        If batchmode Then
            batch_message(text, "")
        End If
        If dbug Then mod_trace(text, "", "", "", "", "", "", "", "")

        Exit Function
localerr:
        interpret_aqtcomm_writemsg = "Processing error: " & Err.Description
    End Function
    ''' <summary>
    ''' Sets a user-level environment variable from parameter 1 (name) and parameter 2 (value).
    ''' Under .NET, the User target writes to the user's stored environment but does not change this
    ''' process's own environment.
    ''' </summary>
    Public Function interpret_aqtcomm_setenv(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String) As String
        On Error GoTo localerr
        interpret_aqtcomm_setenv = ""

        Dim i As Short

        Dim envvar As String = ""
        Dim envvarval As String = ""

        For i = 0 To numentries
            Select Case parmnum(i)
                Case 1
                    envvar = parmvalue(i)
                Case 2
                    envvarval = parmvalue(i)
            End Select
        Next

        ' With an empty name nothing happens. In .NET an empty value removes the variable.
        If envvar <> "" Then System.Environment.SetEnvironmentVariable(envvar, envvarval, EnvironmentVariableTarget.User)

        Exit Function
localerr:
        interpret_aqtcomm_setenv = "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Runs parameter 1 as an operating system command through run_command, waiting for it to
    ''' finish unless parameter 2 says no. With no command the function returns "".
    ''' </summary>
    Public Function interpret_aqtcomm_oscmd(ByRef numentries As Short, ByRef parmnum() As Short, ByRef parmvalue() As String, ByVal stat As ToolStripStatusLabel) As String
        On Error GoTo localerr
        interpret_aqtcomm_oscmd = ""

        Dim i As Short

        Dim strcmd As String = ""
        Dim waitforfinish As Boolean = True

        For i = 0 To numentries
            Select Case parmnum(i)
                Case 1
                    strcmd = parmvalue(i)
                Case 2
                    waitforfinish = is_yes(parmvalue(i))
            End Select
        Next

        If strcmd <> "" Then
            If batchmode Then batch_message("Running command " & strcmd, "")
            Return run_command(strcmd, waitforfinish, stat)
        End If


        Exit Function
localerr:
        interpret_aqtcomm_oscmd = "Processing error: " & Err.Description
    End Function

    ''' <summary>
    ''' Turns an encoded string back into text in two stages. First each pair of letters becomes one
    ''' character, then up to four position shuffles are undone, chosen by the last decoded
    ''' character.
    ''' </summary>
    Public Function do_dec_old(ByVal s As String) As String
        Dim j As Short, maxlen As Short, lastpart As Short

        Dim arr(6) As String
        Dim xp(4) As Short
        Dim ival As Short
        Dim sarr As String
        Dim pos As Short
        Dim ucode As String = ""

        On Error GoTo localerr
        do_dec_old = ""
        ' A value starting with "*" gives "".
        If Left(s, 1) = "*" Then Return ""
        'can't really check for validity - spaces.

        maxlen = Len(s)

        arr(1) = "371854926"
        arr(2) = "135798642"
        arr(3) = "214365879"
        arr(4) = "321689754"
        arr(5) = "546793218"
        arr(6) = "482531976"
        Dim i As Short

        Dim s1 As String, s2 As String
        Dim i1 As Short, s3 As String

        s3 = ""
        ' In each pair, the second letter's offset from "a" gives the leading two digits and the
        ' first letter's offset from "A" gives the last digit. For example, "Bg" gives "06" and
        ' "1", so 61 and Chr(61).
        For i = 1 To maxlen / 2
            s1 = Mid(s, (i * 2) - 1, 1)
            s2 = Mid(s, i * 2, 1)
            i1 = VB6Format(Asc(s2) - 97, "00") & VB6Format(Asc(s1) - 65, "0")
            s3 = s3 & Chr(Val(i1))
        Next

        s = s3

        For i = 1 To 4
            xp(i) = 0
        Next

        ' The last decoded character's offset from "A" chooses the scheme, and anything above 10
        ' returns "".
        lastpart = Asc(Right(s, 1)) - 65
        If lastpart > 10 Then Exit Function

        ' Offsets 0 and 10 take four shuffle rows from the first four digits of get_usercode, with
        ' digits 6 to 9 reduced by 6. For example, 7 becomes 1 and then row 2. Other offsets use
        ' one row.
        If lastpart = 0 Or lastpart = 10 Then
            If lastpart = 0 Then ucode = get_usercode(False)
            If lastpart = 10 Then ucode = get_usercode(True)
            For i = 1 To 4
                ival = Val(Mid(ucode, i, 1))
                If ival >= 6 Then ival = ival - 6
                xp(i) = ival + 1
            Next
        Else
            xp(1) = lastpart
        End If

        ' The rows are applied from the fourth to the first. Each one moves character j of the
        ' first nine to the position given by digit j of its row.
        For i = 4 To 1 Step -1
            If xp(i) > 0 Then
                sarr = arr(xp(i))
                s3 = s
                For j = 1 To 9
                    pos = Val(Mid(sarr, j, 1))
                    Mid(s3, pos, 1) = Mid(s, j, 1)
                Next
                s = s3
            End If
        Next

        s3 = s3 & Mid(s, 10)

        ' The text is cut at the first Chr(1).
        i = InStr(s3, Chr(1))
        If i > 0 Then
            s3 = Left(s3, i - 1)
        End If

        Return s3
        Exit Function
localerr:
        ' On error, the error description is returned in place of the decoded text.
        do_dec_old = Err.Description

    End Function

End Module
