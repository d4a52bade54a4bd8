Option Strict Off
Option Explicit On

Imports System.IO
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Microsoft.Win32
Imports System.Xml
Imports aqt.RTL
Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rebuilds the fixed choice lists. Each list is cleared before items are added, so calling
    ''' this again does not duplicate entries. Any exception is swallowed, so a failure part way
    ''' through silently leaves the later lists unfilled.
    ''' </summary>
    Sub load_combo_boxes()
        Dim sesslist As Collection
        Dim startSess As ComboBox
        Dim n As Short
        Try
            'list of delimiters
            cmbdelim.Items.Clear()
            ' Two choices are words ("Semicolon", "None") and the rest are literal delimiter
            ' characters or keywords, so code reading this list must handle both forms.
            cmbdelim.Items.Add("Semicolon")
            cmbdelim.Items.Add("/")
            cmbdelim.Items.Add("GO")
            cmbdelim.Items.Add("#")
            cmbdelim.Items.Add("@")
            cmbdelim.Items.Add("None")
            'list of styles

            load_style_boxes()

            'list of maximum rows
            cmbrows.Items.Clear()
            cmbrows.Items.Add("50")
            cmbrows.Items.Add("200")
            cmbrows.Items.Add("500")
            cmbrows.Items.Add("1000")
            cmbrows.Items.Add("10000")
            cmbrows.Items.Add("100000")
            ' The row list ends with a "No Limit" text entry, so its values cannot all be read as
            ' numbers.
            cmbrows.Items.Add("No Limit")

            'list of maximum cols
            cmbcols.Items.Clear()
            cmbcols.Items.Add("50")
            cmbcols.Items.Add("200")
            cmbcols.Items.Add("500")
            cmbcols.Items.Add("1000")
            cmbcols.Items.Add("10000")
            ' CStr(100000) gives "100000", the same text form used in the row list.
            cmbcols.Items.Add(CStr(100000))
            'list of NULL displays
            lstnull.Items.Clear()
            lstnull.Items.Add("(null)")
            lstnull.Items.Add("blank")
            lstnull.Items.Add("NULL")

            'list of sharedqueries
            cmbsharedqueries.Items.Clear()
            cmbsharedqueries.Items.Add("No")
            cmbsharedqueries.Items.Add("Warn")
            cmbsharedqueries.Items.Add("Yes")

            'sessions
            sesslist = sess.GetSavedSessions(True, n, False)
            ' Single-line If with colons: both statements after Then run in the Then branch, and
            ' both after Else run in the Else branch. Only the combo that matches the process
            ' bitness stays usable, and the other one is disabled.
            If is_64bit_mode() Then startSess = cmbstartsess64 : cmbstartsess32.Enabled = False Else startSess = cmbstartsess32 : cmbstartsess64.Enabled = False
            startSess.Enabled = True
            startSess.Items.Clear()
            ' The empty first item means no start session. SetSessionBoxes treats blank text as
            ' the case that enables the session-dependent groups.
            startSess.Items.Add("")
            For Each smm_sess As String In sesslist
                'may 2019 remove internal SMM setting
                If Not sess.IsSystemSession(smm_sess) Then startSess.Items.Add(smm_sess)
            Next

            SetSessionBoxes(startSess)
        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Enables the three session group boxes only when the combo text is blank after trimming. For
    ''' example, "   " trims to "" and enables them, while "Prod" disables them. Errors are
    ''' swallowed.
    ''' </summary>
    Private Sub SetSessionBoxes(ByVal cmb As ComboBox)
        Try

            Dim start_sess As Boolean = False
            If cmb.Text.Trim() = "" Then
                start_sess = True
            Else
                start_sess = False
            End If
            gbysess.Enabled = start_sess
            gbysessA.Enabled = start_sess
            gbysessO.Enabled = start_sess
        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Refills the three style combos and then restores each combo's text from its stored option.
    ''' The style-editor handlers call it after the editor closes, so new or renamed styles show up.
    ''' </summary>
    Sub load_style_boxes()
        load_styles(cmbstyle, Nothing)
        load_styles(cmbstyleX, Nothing)
        load_styles(cmbstyleXR, Nothing)

        cmbstyle.Text = opt.stylesheet_name.value
        cmbstyleX.Text = opt.stylesheet_name_dbexplorerM.value
        cmbstyleXR.Text = opt.stylesheet_name_dbexplorerR.value
    End Sub

    Private Sub dbaoptions_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub frmodbc_DragDrop(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single)
    End Sub

    Private Sub frmopt_DragDrop(ByRef index As Short, ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single)
    End Sub

    Private Sub fptrace_Check(ByRef Checked As Boolean, ByRef Cancel As Boolean)
    End Sub

    Private Sub fplobs_Check(ByRef Checked As Boolean, ByRef Cancel As Boolean)
    End Sub

    Private Sub lstdriver_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstdriver.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' While the driver checkbox is disabled, entering the driver list moves focus back to the
    ''' tree, so the user cannot work in the list.
    ''' </summary>
    Private Sub lstdriver_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstdriver.Enter
        If chkdrivers.Enabled = False Then
            tvopt.Focus()
        End If

    End Sub



    ''' <summary>
    ''' Maps the chosen element name to its four stored options. formload is raised so that setting
    ''' the bold and italic checkboxes is not recorded as a user edit. A name not listed leaves the
    ''' preview unchanged. With On Error Resume Next, a failing step is skipped and formload is
    ''' still reset.
    ''' </summary>
    Private Sub lstsyntc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstsyntc.SelectedIndexChanged
        On Error Resume Next
        formload = True
        Select Case lstsyntc.Text
            Case "Text"
                load_colors(opt.SQL_Text_ForeColor.value, opt.SQL_Text_BackColor.value, opt.SQL_Text_Bold.value, opt.SQL_Text_Italic.value)
            Case "KeyWord"
                load_colors(opt.SQL_Keyword_ForeColor.value, opt.SQL_Keyword_BackColor.value, opt.SQL_Keyword_Bold.value, opt.SQL_Keyword_Italic.value)
            Case "Comment"
                load_colors(opt.SQL_Comment_ForeColor.value, opt.SQL_Comment_BackColor.value, opt.SQL_Comment_Bold.value, opt.SQL_Comment_Italic.value)
            Case "String"
                load_colors(opt.SQL_String_ForeColor.value, opt.SQL_String_BackColor.value, opt.SQL_String_Bold.value, opt.SQL_String_Italic.value)
            Case "Number"
                load_colors(opt.SQL_Number_ForeColor.value, opt.SQL_Number_BackColor.value, opt.SQL_Number_Bold.value, opt.SQL_Number_Italic.value)
            Case "Operator"
                load_colors(opt.SQL_Operator_ForeColor.value, opt.SQL_Operator_BackColor.value, opt.SQL_Operator_Bold.value, opt.SQL_Operator_Italic.value)
            Case "Column"
                load_colors(opt.SQL_Col_ForeColor.value, opt.SQL_Col_BackColor.value, opt.SQL_Col_Bold.value, opt.SQL_Col_Italic.value)
            Case "Table"
                load_colors(opt.SQL_Tab_ForeColor.value, opt.SQL_Tab_BackColor.value, opt.SQL_Tab_Bold.value, opt.SQL_Tab_Italic.value)
        End Select

        formload = False
    End Sub

    ''' <summary>
    ''' Shows one element's colors in the preview box and builds the font style by OR-ing the two
    ''' flags. For example, b=True and i=True gives Bold Or Italic, while both False gives Regular.
    ''' IIf returns Object, which is why CType is needed.
    ''' </summary>
    Sub load_colors(ByVal fc As System.Drawing.Color, ByVal bc As System.Drawing.Color, ByVal b As Boolean, ByVal i As Boolean)
        txtsyntfor.ForeColor = fc
        txtsyntfor.BackColor = bc
        chksyntb.Checked = b
        chksyntit.Checked = i
        txtsyntfor.Font = New System.Drawing.Font(txtsyntfor.Font, _
        CType(IIf(b, FontStyle.Bold, FontStyle.Regular) Or IIf(i, FontStyle.Italic, FontStyle.Regular), FontStyle))
    End Sub

    ''' <summary>
    ''' Reverse of load_colors: it writes the preview box colors and checkbox states into whichever
    ''' element's option objects the caller passes.
    ''' </summary>
    Private Sub save_colors(ByVal fc As AQTOptionColor, ByVal bc As AQTOptionColor, ByVal b As AQTOptionBoolean, ByVal i As AQTOptionBoolean)
        fc.value = txtsyntfor.ForeColor 'color
        bc.value = txtsyntfor.BackColor 'color
        b.value = chksyntb.Checked 'boolean
        i.value = chksyntit.Checked 'boolean
    End Sub

    ''' <summary>
    ''' Resets the four options to their defaults and then reloads the preview, so the display
    ''' matches the reset values.
    ''' </summary>
    Private Sub default_colors(ByVal fc As AQTOptionColor, ByVal bc As AQTOptionColor, ByVal b As AQTOptionBoolean, ByVal i As AQTOptionBoolean)
        fc.ResetValue()
        bc.ResetValue()
        b.ResetValue()
        i.ResetValue()
        load_colors(fc.value, bc.value, b.value, i.value)
    End Sub

    ''' <summary>
    ''' Only user typing sets the flag. Text changes made while formload is set are ignored.
    ''' </summary>
    Private Sub maxtabs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If formload Then Exit Sub
        txtmaxtab_changed = True
    End Sub

    Private Sub maxtabs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The flag is not cleared here, so the warning appears on every later leave once any edit
        ' has been made.
        If txtmaxtab_changed Then MsgBox("After changing this option you must close all Query Builder windows")
    End Sub

    Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Call show_help(current_opt, Me)
    End Sub


    ''' <summary>
    ''' Only the button that becomes checked acts, so the unchecked partner does not apply a color a
    ''' second time. Indexes 0 and 1 use fixed ARGB values. Index 2 seeds the color dialog with the
    ''' current color, so cancelling the dialog keeps that color. The result becomes the form's
    ''' BackColor.
    ''' </summary>
    Private Sub opt_back_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
        Dim Checked As Boolean = eventSender.Checked

        If Checked Then
            If formload Then Exit Sub
            Select Case index
                Case 0
                    newbackcolor = System.Drawing.Color.FromArgb(CInt(-2031617))
                Case 1
                    newbackcolor = System.Drawing.Color.FromArgb(CInt(-1250856))
                Case 2
                    dlgColor.Color = newbackcolor
                    dlgColor.ShowDialog()
                    newbackcolor = dlgColor.Color
            End Select
            BackColor = newbackcolor
        End If
    End Sub

    Private Sub optcan_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub optcat_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcat_1.CheckedChanged, _optcat_0.CheckedChanged
        ' The sign-on message is skipped while formload is set, and once havedoneodbcmsg is True
        ' it is not shown again.
        If formload = False And havedoneodbcmsg = False Then
            'this needs to be a one off
            Call signon_msg()
            havedoneodbcmsg = True
        End If
    End Sub


    Private Sub optenline_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optenline_1.CheckedChanged, _optenline_0.CheckedChanged
        ' The sender is late-bound under Option Strict Off. Only the radio button that becomes
        ' checked marks the edit options as changed.
        If eventSender.Checked Then optedit_changed = True
    End Sub
    ''' <summary>
    ''' Runs nodeclick first and then any setup keyed on the node's Name. Any error is reported
    ''' under the name "tvopt_NodeClick".
    ''' </summary>
    Private Sub tvNodeChange(ByVal node As Windows.Forms.TreeNode)
        On Error GoTo err_tvNodeChange
        nodeclick(node)
        Select Case node.Name
            Case "synt"
                Call setup_synt()
            Case "diag"
                ' formload guards the refresh, so setting chkodbcon.Checked inside
                ' get_odbc_tracing does not switch tracing on or off.
                formload = True
                get_odbc_tracing()
                formload = False
            Case "lob"
                ' The label shows only when the Unicode box is fully Checked. An Indeterminate
                ' state counts as not checked.
                lblunilob.Visible = chkunicode.CheckState = CheckState.Checked
            Case "user"
                If opt_fixed_options <> "" Then
                    ' Fixed options are stored separated by semicolons and shown one per line. For
                    ' example, "a=1;b=2" becomes two lines.
                    txtfixed.Text = Replace(opt_fixed_options, ";", vbCrLf)
                    fpfixed.Visible = True
                Else
                    fpfixed.Visible = False
                End If
            Case "prof"
                txtprof1.Text = GetProfileName(db)
                ' The grid is built and loaded only while it has no rows, so returning to this
                ' page keeps the rows already loaded.
                If xgprof.DataRows.Count = 0 Then
                    Call setup_xgprof()
                    Call load_xgprof()
                End If
            Case "profopt"
                ' Same first-visit-only rule as the profile grid: setup and the profile combo load
                ' run only while the grid is empty.
                If xgprofopt.DataRows.Count = 0 Then
                    Call setup_xgprofopt()
                    Call load_cmbprof()
                End If
            Case "assoc"
                Call show_file_associations()


        End Select
        Exit Sub

err_tvNodeChange:
        Call err_msg_simple("tvopt_NodeClick", Err.Description, "")
    End Sub

    Private Sub txtaudcols_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtaudcols.TextChanged
        ' Val keeps only the leading number. "12abc" becomes "12" and "abc" becomes "0". Writing
        ' back the same text does not raise TextChanged again.
        txtaudcols.Text = Val(txtaudcols.Text)
    End Sub

    Private Sub txtaudrow_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtaudrow.TextChanged
        txtaudrow.Text = Val(txtaudrow.Text)
    End Sub
    Private Sub txtdateformat_Leave(ByVal index As Integer)
        ' All three substrings must be present, otherwise the box reverts to the stored date
        ' format. "MMM" passes because it contains "MM". "dd/MM/yy" fails because it lacks "yyyy".
        If InStr(txtdateformat(index).Text, "yyyy") = 0 Or InStr(txtdateformat(index).Text, "MM") = 0 Or InStr(txtdateformat(index).Text, "dd") = 0 Then
            MsgBox("Date format must have: yyyy, MM (or MMM) and dd")
            txtdateformat(index).Text = opt.date_format.value
        End If
    End Sub

    Private Sub txtdisc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdisc.Leave
        ' Clamps the value to 0 through 1440, which is 24*60. For example, "2000" becomes 1440,
        ' "-5" becomes 0 and non-numeric text becomes 0.
        Dim idisc As Integer = Val(txtdisc.Text)
        If idisc < 0 Then idisc = 0
        If idisc > (24 * 60) Then idisc = (24 * 60)
        txtdisc.Text = idisc
    End Sub
    Private Sub txthistname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txthistname.TextChanged
        opthist_changed = True
    End Sub
    Private Sub txthistproc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txthistproc.TextChanged
        opthist_changed = True
    End Sub
    Private Sub txtmaxcol_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        txtmaxcol_changed = True
    End Sub
    Private Sub txtmaxcol_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub txtmaxcolwidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        txtmaxcolwidth.Text = Val(txtmaxcolwidth.Text)
    End Sub

    Private Sub txtmaxrowheight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        txtmaxrowheight.Text = Val(txtmaxrowheight.Text)
    End Sub
    ''' <summary>
    ''' Reads the current trace switch and file through ByRef arguments. The clear button is enabled
    ''' only while tracing is off, so the file is not cleared during an active trace.
    ''' </summary>
    Private Sub get_odbc_tracing()
        'THIS SHOWS IF ALREADY ON
        On Error GoTo err_get_otrace
        Dim switch As Boolean
        Dim file_name As String = ""
        dbenv.GetODBCTraceInfo(switch, file_name)
        txtotrc.Text = file_name
        chkodbcon.Checked = switch
        comtracclr.Enabled = switch = False

exit_get_otrace:
        Exit Sub

err_get_otrace:
        Call err_msg_simple("get_otrace", Err.Description, "")
    End Sub

    Private Sub txtminrowheight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        txtminrowheight.Text = Val(txtminrowheight.Text)
    End Sub


    Private Sub txtsynts_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsynts.TextChanged
        If formload Then Exit Sub
        ed_options_changed = True
    End Sub
    Private Sub txttimeformat_Leave(ByVal index As Integer)
        If InStr(txttimeformat(index).Text, "HH") = 0 Or InStr(txttimeformat(index).Text, "mm") = 0 Or InStr(txttimeformat(index).Text, "ss") = 0 Then
            MsgBox("Date format must have: HH, mm and ss")
            txttimeformat(index).Text = opt.time_format.value
        End If
    End Sub

    ''' <summary>
    ''' Turning tracing off makes one call. Turning it on optionally deletes the trace file, then
    ''' sets the file, then switches tracing on, in that order. Afterwards the control state is
    ''' re-read under the formload guard so this handler does not fire again.
    ''' </summary>
    Private Sub chkodbcon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkodbcon.CheckedChanged
        Try
            If formload Then Exit Sub
            Dim init_disp As Boolean = False
            Dim rval As Short
            If chkodbcon.Checked = False Then
                rval = dbenv.SetODBCTrace(False)
            Else
                'clear down the file
                If MsgBox("This switches on a detailed ODBC trace." + vbCrLf + _
                       "Only switch this on if requested by the developers to diagnose a problem. " + vbCrLf + vbCrLf + _
                       "Do you want to clear the contents of the trace file now?", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    DeleteFile(Me.txtotrc.Text)
                End If
                'set the ODBC tracing of file only
                rval = dbenv.SetODBCTraceFile(txtotrc.Text)
                'on
                rval = dbenv.SetODBCTrace(True)
            End If
            ' Return codes 0 and 1 count as success. When tracing is switched on, only the result
            ' of the final call is checked.
            If rval = 0 Or rval = 1 Then
            Else
                MsgBox("Error switching on trace " + dbenv.GetError)
            End If
            formload = True
            get_odbc_tracing()
            formload = False
        Catch x As Exception
            MsgBox("Processing error: " & x.Message)
        End Try
    End Sub

    Private Sub cmbstyle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chklobs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklobs.CheckedChanged
        fplobs.Enabled = chklobs.Checked
    End Sub

    Private Sub cmbstyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbstyle.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Lets the user pick a stylesheet file and records it in cmbstyle. It then tries to load the
    ''' file as an Xceed grid stylesheet, and a load failure produces the invalid-stylesheet
    ''' message.
    ''' </summary>
    Private Sub comstylef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comstylef.Click
        Try
            Dim file_name As String = opt.defdir.value + "\style_AQT1.xml"
            Dim filetypes As String = "Stylesheet Files (style_*.xml)|style_*.xml|All Styles (*.xml)|*.xml"
            file_name = get_open_file_name(file_name, filetypes, 1, "", Nothing, "")
            If file_name = "" Then Exit Sub
            Dim dir As String = file_dir(file_name)
            ' remove_last_char drops a trailing backslash, so "C:\aqt\" matches a default
            ' directory of "C:\aqt". The text comparison ignores case.
            If StrComp(remove_last_char(dir, "\"), opt.defdir.value, CompareMethod.Text) = 0 Then
                cmbstyle.Text = "<file>" + file_fname(file_name)
            Else
                cmbstyle.Text = "<file>" + file_name
            End If
            Dim newstyle As New Xceed.Grid.StyleSheet
            If fileexists(file_name, True) Then
                Try
                    newstyle = Xceed.Grid.StyleSheet.Load(file_name)
                Catch ex As Exception
                    MsgBox("This file is not a valid stylesheet. Please choose another.", MsgBoxStyle.Exclamation)
                End Try
            End If
        Catch ex As Exception
            Call err_msg_simple("comstylef_Click", Err.Description, "")
        End Try
    End Sub

    ''' <summary>
    ''' Joins the text of each checked driver, with a ";" after every one. For example, checked A
    ''' and C give "A;C;", and no checked drivers give "".
    ''' </summary>
    Function get_driverlist() As String
        get_driverlist = ""
        For i As Short = 0 To lstdriver.Items.Count - 1
            If lstdriver.GetItemChecked(i) Then
                get_driverlist = get_driverlist & VB6GetItemString(lstdriver, i) & ";"
            End If
        Next
    End Function
    ''' <summary>
    ''' Index 0 uses the plan table name and its script, and index 1 uses the code table name and
    ''' its script. Any other index leaves the name blank. Work is done only when connected with
    ''' aqt_type "C". For index 0 that connection only shows a see-your-DBA message. Every other
    ''' path ends in the must-be-connected message.
    ''' </summary>
    Private Sub IDMS_Create(ByVal Index As Integer)
        'Create the EXPLAIN table
        Dim sql As String = ""
        Dim script_file As String = ""

        Select Case Index
            Case 0
                sql = txtidmsplan.Text
                script_file = "idms_access_plan.sql"
            Case 1
                sql = txtidmscode.Text
                script_file = "idms_access_code.sql"
        End Select
        'see if we are connected to IDMS or not
        If db Is Nothing Then
        Else
            If db.aqt_type = "C" Then
                If Index = 0 Then
                    MsgBox("Please see your DBA to assist you with creating this table", MsgBoxStyle.Information)
                    Exit Sub
                End If
                If sql = "" Then
                    MsgBox("Table name cannot be blank", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                'show the SQL - log window + execute button
                script_file = My.Application.Info.DirectoryPath + "\" + script_file
                If fileexists(script_file, True) Then
                    ' The script is read from the application directory and has the user's table
                    ' name substituted in before it is split up.
                    Dim script_sql As String = read_file(script_file, 0, False, True, False, True, True, "")
                    script_sql = amend_idms_explain_sql(script_sql, sql, sql)
                    ' The script is split on ";" into a collection of statements, which the log
                    ' window shows for the user to run.
                    Dim coll As Collection = splitup_line_coll(script_sql, ";", True, True, False, "", False, False, False, False, False, False, False, False)
                    Dim dbalog As New dbalog
                    dbalog.setvars(db, "S", Nothing, "", "", "", False, Nothing, Nothing, Nothing, Nothing, Nothing)
                    dbalog.loadgrid_xg(";", False, False, "", 1, coll, False)
                    dbalog.ShowDialog()
                Else
                    MsgBox("Error: script file " & script_file & " could not be found", MsgBoxStyle.Critical)
                End If
                Exit Sub
            End If

        End If
        MsgBox("You must be connected to IDMS to do this", MsgBoxStyle.Exclamation)

    End Sub
    Private Sub comexpcr1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comexpcr1.Click
        Call IDMS_Create(0)
    End Sub

    Private Sub comexpcr2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comexpcr2.Click
        Call IDMS_Create(1)
    End Sub

    ''' <summary>
    ''' Checks that the current style resolves to a stylesheet before opening the editor. When
    ''' GridStyleSheet returns Nothing, the editor is not shown.
    ''' </summary>
    Private Sub comstylee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comstylee.Click
        'style - simple
        Try
            dbastyle.init_style = cmbstyle.Text
            Dim newstyle As New Xceed.Grid.StyleSheet
            newstyle = GridStyleSheet(dbastyle.init_style, "simple")
            If newstyle Is Nothing Then
                MsgBox("This file is not a valid stylesheet. Please choose another.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            dbastyle.ShowDialog()
            load_style_boxes()
        Catch e1 As Exception
            Call err_msg_simple("comstylee_Click", e1.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike comstylee_Click, this opens the editor for cmbstyleX without checking the stylesheet
    ''' first.
    ''' </summary>
    Private Sub comstyle2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comstyle2.Click
        'style - modal
        dbastyle.init_style = cmbstyleX.Text
        dbastyle.ShowDialog()
        load_style_boxes()
    End Sub

    Private Sub comstylel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comstylel2.Click
        comstyleX(cmbstyleX)
    End Sub
    Sub comstyleX(ByVal cmb As ComboBox)
        On Error GoTo err_load_styleX
        Dim file_name As String = opt.defdir.value + "\style.xml"
        Dim filetypes As String = "Stylesheet Files (style_*.xml)|style_*.xml"

        file_name = get_open_file_name(file_name, filetypes, 1, "", Nothing, "")
        If file_name = "" Then
            Exit Sub
        End If
        Dim dir As String = file_dir(file_name)
        If StrComp(remove_last_char(dir, "\"), opt.defdir.value, CompareMethod.Text) = 0 Then
            cmb.Text = "<file>" + file_fname(file_name)
        Else
            cmb.Text = "<file>" + file_name
        End If
        Exit Sub

err_load_styleX:
        Call err_msg_simple("Load_styleX", Err.Description, "")

    End Sub


End Class
