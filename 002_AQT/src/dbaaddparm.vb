' A dialog that creates or edits one query parameter, held in the public qp field. Before the form
' loads, qp, db and modify_mode must be set, because init reads them on Load. init fills the
' combos, then loads the controls from qp or fills in defaults. Change events then rebuild the
' value text as date tokens, $env(...) or $list(...) strings, and SetFormHeight restacks the
' visible group boxes. SetQP checks the input and writes it back into qp; Save and Test both call
' it, and Cancel sets qp to Nothing.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO
Friend Class dbaaddparm
    ''' <summary>
    ''' Works as both input and output. init reads it, SetQP creates it if it is Nothing and fills
    ''' it, and btncan_Click clears it.
    ''' </summary>
    Public qp As aqt_query_parm
    Public db As AQTDatabase
    ''' <summary>
    ''' Only has an effect when qp is not Nothing; the pair decides whether the save button reads
    ''' Update or Add.
    ''' </summary>
    Public modify_mode As Boolean
    ''' <summary>
    ''' SetDateValue adds a :format(...) part only when the chosen format differs from this one.
    ''' </summary>
    Dim default_date_format As String = "yyyy-MM-dd"
    ''' <summary>
    ''' Placeholder text for txtselect. It stays Nothing until cmbseltype_SelectedIndexChanged
    ''' assigns it, and txtselect is compared against it to tell the placeholder from real input.
    ''' </summary>
    Dim default_list_text As String
    ''' <summary>
    ''' Placeholder for txtquery; SetListValue turns it into an empty sql value.
    ''' </summary>
    Dim default_list_text2 As String = "Enter a Select statement"
    ''' <summary>
    ''' Placeholder for txtvalue, used only while cmbfunc is on "Result of a query" (index 1).
    ''' </summary>
    Dim default_list_text3 As String = "Enter a Select statement which returns a single value"
    Dim doing_modify As Boolean
    Private Sub dbaaddparm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        init()

    End Sub
    Sub init()
        Try

            Me.Width = 670

            Load_cmbfunc()
            Load_cmbenv()

            load_cmbdbs(cmbdbs, Nothing)

            ' Both operands are plain Booleans, so the non-short-circuit And is harmless here.
            doing_modify = (qp IsNot Nothing) And modify_mode

            ' If this changes the index, cmbseltype_SelectedIndexChanged runs and assigns
            ' default_list_text, which the edit branch below copies into txtselect.
            cmbseltype.SelectedIndex = 0
            ' The sample queries use the configured parameter character as the prefix, so they
            ' match how parameters are actually written.
            Label29.Text = "select * from CustomerTable where CustomerName  = '" & opt.ParmCharacter.value & "custname'"
            Label28.Text = "select * from CustomerTable where CustomerName in (" & opt.ParmCharacter.value & "custlist)"

            chkdate1.Checked = False
            chkdate2.Checked = False
            cmbdateformat.SelectedIndex = 0

            cmbdate.SelectedIndex = 3
            chkprev.Checked = False

            txtcolno.Text = "1"
            txtdelim.Text = ","
            txtstartrow.Text = "1"
            txtmaxrows.Text = "0"
            chkquotes.Checked = True


            ' Editing an existing parameter: copy its fields into the controls. Setting the radio
            ' buttons fires rbtype_CheckedChanged.
            If qp IsNot Nothing Then
                rbtype1.Checked = Not qp.IsQueryParm
                rbtype2.Checked = qp.IsQueryParm
                txtparmname.Text = qp.Name
                ' The name cannot be edited while editing, so the object keeps its identity.
                txtparmname.ReadOnly = True

                txtvalue.Text = qp.queryparms_value


                ' A dropdown wrapped in parentheses is the form SetQP writes for selection type 1,
                ' a select or value list. The index is set before txtselect is filled, because the
                ' index change handler overwrites txtselect with the placeholder.
                If qp.dropdown.StartsWith("(") Then

                    cmbseltype.SelectedIndex = 1
                    txtselect.Text = removebrak(qp.dropdown)
                    chklimit.Checked = qp.AllowFreeText
                    txtidparm.Text = qp.idparm

                Else

                    txtselect.Text = default_list_text

                    ' Maps each keyword back to the cmbseltype index that SetQP uses to write it.
                    ' Any other value leaves the index at 0.
                    Select Case (qp.dropdown.ToLower())
                        Case "date"
                            cmbseltype.SelectedIndex = 2
                        Case "time"
                            cmbseltype.SelectedIndex = 3
                        Case "timestamp"
                            cmbseltype.SelectedIndex = 4
                        Case "fileopen"
                            cmbseltype.SelectedIndex = 5
                        Case "filesave"
                            cmbseltype.SelectedIndex = 6
                    End Select
                    chklimit.Checked = False
                    txtidparm.Text = ""
                End If

                txtdesc.Text = qp.Desc
                chkpwd.Checked = qp.pwd

                txtfiledir.Text = qp.filedir
                txtfiletype.Text = qp.filetype

            Else

                ' New parameter: a set parameter with empty fields.
                rbtype1.Checked = True
                txtparmname.Text = ""
                txtparmname.ReadOnly = False


                txtvalue.Text = ""
                txtselect.Text = ""
                chklimit.Checked = True
                txtidparm.Text = ""

                txtdesc.Text = ""
                chkpwd.Checked = False


                ' New file parameters start in the query directory option, with a filter string in
                ' OpenFileDialog's description|pattern format.
                txtfiledir.Text = opt.querydir.value
                txtfiletype.Text = " csv files|*.csv|Text Files|*.txt|All Files|*.*"

                ' Runs the focus-entry logic for both text boxes once, just as focus entry would.
                txtselect_Enter(Nothing, Nothing)
                txtquery_Enter(Nothing, Nothing)

            End If

            ' Called directly so the labels and visibility are right even when no Checked
            ' assignment above changed state.
            rbtype_CheckedChanged(Nothing, Nothing)

            If doing_modify Then
                btnsave.Text = " Update Parameter"
            Else
                btnsave.Text = " Add Parameter"
            End If

            SetButtonImage(btnsave, "OK", Nothing, False)
            SetButtonImage(btncan, "cancel", Nothing, False)


            Me.ActiveControl = txtparmname
            SetFormHeight()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub Load_lstvaltype_unused()

    End Sub
    ''' <summary>
    ''' The item order matters: index 1 wraps the value in parentheses, 2 is the date builder, 5 the
    ''' environment picker and 8 the list builder, and the other handlers test those indexes.
    ''' </summary>
    Private Sub Load_cmbfunc()
        Try
            cmbfunc.Items.Clear()
            cmbfunc.Items.Add("(select function)")
            cmbfunc.Items.Add("Result of a query")
            cmbfunc.Items.Add("Current Date")
            cmbfunc.Items.Add("Current Time")
            cmbfunc.Items.Add("Current Timestamp")
            cmbfunc.Items.Add("Environment Variable")
            cmbfunc.Items.Add("Query Directory")
            cmbfunc.Items.Add("Export Directory")
            cmbfunc.Items.Add("List of Values")
            cmbfunc.DropDownStyle = ComboBoxStyle.DropDownList
            cmbfunc.SelectedIndex = 0

            cmbfunc.Text = ""

        Catch ex As Exception
        End Try
    End Sub
    Private Sub Load_cmbenv()
        Try
            cmbenv.Items.Clear()

            ' Collects the names of the process environment variables and sorts them. DropDown
            ' style still lets the user type a name that is not listed.
            Dim c As New Collection
            Dim de As DictionaryEntry

            For Each de In Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Process)
                c.Add(de.Key)
            Next

            c = collection_sort(c, True)

            load_combo_from_coll(cmbenv, c)

            cmbenv.DropDownStyle = ComboBoxStyle.DropDown

            cmbenv.SelectedIndex = -1
            cmbenv.Text = ""



        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so one switch runs it twice: once for the button that clears and
    ''' once for the one that sets.
    ''' </summary>
    Private Sub rbtype_CheckedChanged(sender As Object, e As EventArgs) Handles rbtype2.CheckedChanged, rbtype1.CheckedChanged
        Try
            ' The list builder only applies to a set parameter whose function is "List of Values".
            gblist.Visible = rbtype1.Checked And (cmbfunc.SelectedIndex = 8)

            gbQuery.Visible = rbtype2.Checked

            Dim brk As String = ""

            If rbtype2.Checked Then
                brk = "Default "
                ' A $list(...) value means nothing as a query parameter's default, so it is
                ' cleared when switching to a query parameter.
                If txtvalue.Text.StartsWith("$list(") Then txtvalue.Text = ""
            End If


            lblvalue.Text = "Parameter " & brk & "Value"

            SetPos()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetPos()
        Try
            SetFormHeight()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the list source between query and Excel file. The Excel panel takes the query
    ''' panel's location, so the two overlap, and the $list text is rebuilt.
    ''' </summary>
    Private Sub rbq1_CheckedChanged(sender As Object, e As EventArgs) Handles rbq1.CheckedChanged, rbq2.CheckedChanged
        Try
            pnlq.Visible = rbq1.Checked
            pnlxl.Visible = rbq2.Checked
            pnlxl.Location = pnlq.Location
            SetListValueT()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btncan_Click(sender As Object, e As EventArgs) Handles btncan.Click
        ' Nothing in qp tells whoever reads it after the close that the dialog was cancelled. When
        ' editing, this only drops the form's own reference.
        qp = Nothing
        Me.Close()

    End Sub

    Private Sub btnsave_Click(sender As Object, e As EventArgs) Handles btnsave.Click
        ' On failed validation the form stays open, and SetQP has already moved focus to the bad
        ' field.
        If SetQP() Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Checks the name and list-source fields and returns False on the first problem. Otherwise it
    ''' writes the controls into qp, creating qp if needed. Any exception also returns False.
    ''' </summary>
    Private Function SetQP() As Boolean
        Try
            If txtparmname.Text = "" Then
                MsgBox("Parameter name must be given")
                Me.ActiveControl = txtparmname
                Return False
            End If
            If rbtype1.Checked And cmbfunc.SelectedIndex = 8 Then
                If rbq1.Checked Then
                    If Not txtquery.Text.StartsWith("select", StringComparison.CurrentCultureIgnoreCase) Then
                        MsgBox("You must specify a query")
                        Me.ActiveControl = txtquery
                        Return False
                    End If
                Else
                    If txtexcel.Text = "" Then
                        MsgBox("Excel file name must be given")
                        Me.ActiveControl = txtexcel
                        Return False
                    End If
                    If cmbsheet.Text = "" Then
                        MsgBox("Worksheet must be given")
                        Me.ActiveControl = cmbsheet
                        Return False
                    End If
                End If
            End If
            Dim s As String

            ' "Result of a query" values are stored in parentheses. For example, "select max(id)
            ' from t" becomes "(select max(id) from t)".
            If cmbfunc.SelectedIndex = 1 Then
                s = "(" & txtvalue.Text & ")"
            Else
                s = txtvalue.Text
            End If

            If qp Is Nothing Then qp = New aqt_query_parm
            qp.Name = txtparmname.Text
            ' queryparms_value is written for both parameter types. Value is set only for set
            ' parameters.
            qp.queryparms_value = s

            qp.IsSetParm = rbtype1.Checked
            If rbtype1.Checked Then
                Dim cs = cmbfunc.Text
                qp.Value = s
                qp.IsQueryParm = False
            Else
                Dim s1 = txtselect.Text

                ' If the placeholder is still showing, the select is empty, so type 1 stores "()".
                If txtselect.Text = default_list_text Then s1 = ""

                ' Index 0 matches no case, so an existing dropdown value is kept as it is.
                Select Case (cmbseltype.SelectedIndex)
                    Case 1
                        qp.dropdown = "(" & s1 & ")"
                    Case 2
                        qp.dropdown = "date"
                    Case 3
                        qp.dropdown = "time"
                    Case 4
                        qp.dropdown = "timestamp"
                    Case 5
                        qp.dropdown = "fileopen"
                    Case 6
                        qp.dropdown = "filesave"
                End Select
                qp.Desc = txtdesc.Text
                ' A blank description falls back to the parameter name.
                If qp.Desc = "" Then qp.Desc = qp.Name
                qp.pwd = chkpwd.Checked
                qp.IsQueryParm = True
                Dim z = chklimit.Checked
                qp.AllowFreeText = z
                qp.idparm = txtidparm.Text


                ' Only fileopen (5) and filesave (6) keep a directory and file filter.
                If cmbseltype.SelectedIndex >= 5 Then
                    qp.filedir = txtfiledir.Text
                    qp.filetype = txtfiletype.Text
                End If

            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds txtvalue from the chosen function. For example, Current Date with no options gives
    ''' "&lt;date&gt;". "Result of a query" and index 0 clear the value. A list is built only for
    ''' set parameters. txtvalue_Leave then applies or removes the placeholder colouring.
    ''' </summary>
    Private Sub cmbfunc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbfunc.SelectedIndexChanged
        Try
            Dim s As String = ""

            SetDatePanelVis()
            Select Case cmbfunc.SelectedIndex
                Case 1
                    s = ""
                Case 2
                    s = SetDateValue()
                Case 3
                    s = "<time>"
                Case 4
                    s = "<timestamp>"
                Case 5
                    s = "$env()"
                Case 6
                    s = "$option(querydir)"
                Case 7
                    s = "$option(exportdir)"
                Case 8
                    If rbtype1.Checked Then s = SetListValue()
            End Select
            gbdate.Visible = (cmbfunc.SelectedIndex = 2)
            pnlenv.Visible = (cmbfunc.SelectedIndex = 5)
            gblist.Visible = (cmbfunc.SelectedIndex = 8)
            txtvalue.Text = s
            txtvalue_Leave(Nothing, Nothing)
            SetFormHeight()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub lstvaltype_SelectedIndexChanged_unused(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmbseltype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbseltype.SelectedIndexChanged
        Try

            ' Assigned on every selection type change, so switching types replaces whatever was
            ' typed in txtselect with the placeholder.
            default_list_text = "Enter a Select statement or a comma-separated list of values"

            If default_list_text <> "" Then
                txtselect.Text = default_list_text
            End If

            pnlsellist.Visible = (cmbseltype.SelectedIndex = 1)
            pnlfile.Visible = (cmbseltype.SelectedIndex >= 5)
            ' The sub-panels sit just under the combo, and gbQuery grows to fit. For example, with
            ' combo Top 20 and Height 21, t is 46, plus pnlsellist.Height for type 1.
            Dim t As Integer = cmbseltype.Top + cmbseltype.Height + 5

            Dim p As New Point(6, t)
            pnlsellist.Location = p
            pnlfile.Location = p
            If cmbseltype.SelectedIndex = 1 Then
                t = t + pnlsellist.Height
            End If
            If cmbseltype.SelectedIndex >= 5 Then
                t = t + pnlfile.Height
            End If

            gbQuery.Height = t + 5
            SetFormHeight()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btntest_Click(sender As Object, e As EventArgs) Handles btntest.Click
        Try
            Dim s, emsg As String
            emsg = ""
            s = ""
            ' SetQP runs first, so testing also writes the current input into qp.
            If SetQP() Then

                If rbtype1.Checked Then
                    s = txtvalue.Text
                    ' Applies the same parentheses wrapping as SetQP, then resolves the value
                    ' against db. Any error text comes back through emsg.
                    If cmbfunc.SelectedIndex = 1 Then s = "(" & s & ")"


                    s = interpret_aqtcomm_parmvalue(db, s, True, emsg)

                    If emsg <> "" Then
                        MsgBox("Error: " + emsg)
                    Else

                        MsgBox("Parameter value: " & s)
                    End If


                Else

                    ' A query parameter is tested by opening the parameter prompt dialog in test
                    ' mode with a collection holding only this parameter.
                    Dim c As New Collection
                    c.Add(qp)
                    dbaparms.queryparms = c
                    dbaparms.showing_odbc_parms = False
                    dbaparms.testmode = True
                    dbaparms.db = db
                    dbaparms.called_from_dosql = False
                    dbaparms.ShowDialog()


                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmbvaltype_SelectedIndexChanged_unused(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Builds a date token from the first letter of the cmbdate text. For example, "Month" with
    ''' start-of, previous and format dd/MM/yyyy gives
    ''' "&lt;date:startof(m):sub(m,1):format(dd/MM/yyyy)&gt;". The previous-period part is used only
    ''' when start-of or end-of is checked.
    ''' </summary>
    Private Function SetDateValue() As String
        Try
            Dim s, d, prev, brk, df As String
            brk = ""
            d = ""
            s = ""
            prev = ""
            df = ""


            d = Microsoft.VisualBasic.Left(cmbdate.Text, 1).ToLower

            If chkprev.Checked Then
                prev = ":sub(" + d + ",1)"
            End If


            If chkdate1.Checked Then
                s = ":startof(" & d & ")" & prev
            End If
            ' If both boxes were checked, end-of would win, but their handlers keep them mutually
            ' exclusive.
            If chkdate2.Checked Then
                s = ":endof(" & d & ")" & prev
            End If

            If cmbdateformat.Text <> "" And cmbdateformat.Text <> default_date_format Then
                df = ":format(" & cmbdateformat.Text & ")"
            End If

            Return "<date" & s & df & ">"

        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub cmbdate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbdate.SelectedIndexChanged
        Try

            ' Keeps the checkbox caption in step with the period, for example "Previous Month".
            chkprev.Text = "Previous " & cmbdate.Text

            If cmbfunc.SelectedIndex = 2 Then
                txtvalue.Text = SetDateValue()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtselect_TextChanged(sender As Object, e As EventArgs) Handles txtselect.TextChanged
        Try
            If txtselect.Text = default_list_text Then
                ' Grey text marks the placeholder.
                txtselect.ForeColor = Color.Gray

            Else
                txtselect.ForeColor = SystemColors.ControlText

            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtselect_Enter(sender As Object, e As EventArgs) Handles txtselect.Enter
        TextEnter(txtselect, default_list_text)
    End Sub

    Private Sub txtselect_Leave(sender As Object, e As EventArgs) Handles txtselect.Leave
        TextLeave(txtselect, default_list_text)
    End Sub

    Private Sub chkdate1_CheckedChanged(sender As Object, e As EventArgs) Handles chkdate1.CheckedChanged
        Try
            ' Unchecking chkdate2 fires its own handler, which also rebuilds the value. Unlike the
            ' cmbdate handler, this one writes txtvalue whatever function is selected.
            If chkdate1.Checked Then
                chkdate2.Checked = False
            End If
            txtvalue.Text = SetDateValue()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkdate2_CheckedChanged(sender As Object, e As EventArgs) Handles chkdate2.CheckedChanged
        Try
            If chkdate2.Checked Then
                chkdate1.Checked = False
            End If
            txtvalue.Text = SetDateValue()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnlist_Click(sender As Object, e As EventArgs) Handles btnlist.Click
        TextShowDetail(txtselect, default_list_text)

    End Sub

    Private Sub chkprev_CheckedChanged(sender As Object, e As EventArgs) Handles chkprev.CheckedChanged
        txtvalue.Text = SetDateValue()
    End Sub

    Private Sub cmbenv_TextChanged(sender As Object, e As EventArgs) Handles cmbenv.TextChanged
        Try
            Dim s As String = cmbenv.Text
            If cmbenv.Text = "" Then
                txtvalue.Text = ""
            Else
                ' For example, typing PATH gives "$env(PATH)"; clearing the box clears the value.
                txtvalue.Text = "$env(" & s & ")"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkfunc_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub SetDatePanelVis()
        Try
            Dim x = gbdate.Visible

            gbdate.Visible = (cmbfunc.SelectedIndex = 2)
            ' The form is only resized when the date panel's visibility actually changes.
            If x <> gbdate.Visible Then SetFormHeight()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkenv_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub chklist_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Stacks the visible group boxes under gbGeneral with 5-pixel gaps, at gbGeneral's left and
    ''' width, then sizes the form. For example, Top 30 plus Height 150 gives row 185; a date box
    ''' 100 high moves it to 290, and the form becomes 370.
    ''' </summary>
    Private Sub SetFormHeight()
        Try
            If pnlenv.Visible Then
                gbGeneral.Height = 175
            Else
                gbGeneral.Height = 150
            End If
            Dim row As Integer = gbGeneral.Top + gbGeneral.Height + 5


            If gbdate.Visible Then
                gbdate.Top = row
                gbdate.Left = gbGeneral.Left
                gbdate.Width = gbGeneral.Width
                row = row + gbdate.Height + 5


            End If
            If gblist.Visible Then
                gblist.Top = row
                gblist.Left = gbGeneral.Left
                gblist.Width = gbGeneral.Width
                row = row + gblist.Height + 5
            End If
            If rbtype2.Checked Then
                gbQuery.Top = row
                gbQuery.Left = gbGeneral.Left
                gbQuery.Width = gbGeneral.Width
                row = row + gbQuery.Height + 5
            End If
            Me.Height = row + 80
        Catch ex As Exception
        End Try
    End Sub

#Region "textbox"

    Private Sub txtquery_Enter(sender As Object, e As EventArgs) Handles txtquery.Enter
        TextEnter(txtquery, default_list_text2)
    End Sub

    Private Sub txtquery_Leave(sender As Object, e As EventArgs) Handles txtquery.Leave
        TextLeave(txtquery, default_list_text2)
    End Sub


#End Region
    Private Sub btnlist2_Click(sender As Object, e As EventArgs) Handles btnlist2.Click
        TextShowDetail(txtquery, default_list_text2)
    End Sub
    Private Sub btnseldir_Click(sender As Object, e As EventArgs) Handles btnseldir.Click
        Try
            Dim s As String

            ' An empty result, as from a cancelled dialog, keeps the current directory.
            Dim y As String = get_directory("Select Directory", txtfiledir.Text, False)
            s = y
            If s <> "" Then
                txtfiledir.Text = s
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnselxl_Click(sender As Object, e As EventArgs) Handles btnselxl.Click
        Try
            Dim fin As String = txtexcel.Text
            Dim dir As String

            ' The dialog starts in the folder of the current workbook, or in the query directory
            ' if none is set. Filter index 2 preselects the Excel 2007 formats.
            If fin = "" Then
                dir = opt.querydir.value

            Else
                dir = file_dir(fin)
            End If
            Dim filter As String = "Excel Files (*.xls)|*.xls|" & "Excel 2007 Files (*.xlsx,*.xlsm,*.xlsb)|*.xlsx;*.xlsm;*.xlsb"

            Dim index As Short = 2, title As String = ""
            Dim od As OpenFileDialog = Nothing

            fin = get_open_file_name(fin, filter, index, title, od, dir)


            If fin <> "" Then
                txtexcel.Text = fin
                ' After a file is picked, its sheet names are loaded into cmbsheet.
                LoadSheets(fin)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Lists the workbook's sheet names in cmbsheet. The Finally block closes the workbook even if
    ''' listing fails.
    ''' </summary>
    Private Sub LoadSheets(fname As String)
        Dim wb As Syncfusion.XlsIO.IWorkbook = Nothing
        Try
            Dim excel As Syncfusion.XlsIO.ExcelEngine
            excel = New Syncfusion.XlsIO.ExcelEngine

            cmbsheet.Items.Clear()


            wb = excel_open_workbook(fname, excel.Excel, wb, errmsg, xa, Nothing, False)

            If errmsg = "" And (wb IsNot Nothing) Then
                For Each iws As Syncfusion.XlsIO.IWorksheet In wb.Worksheets
                    cmbsheet.Items.Add(iws.Name)
                Next
            End If

            ' The sheet is cleared, so the user has to choose one; SetQP rejects an empty sheet.
            cmbsheet.Text = ""
        Catch ex As System.Exception
        Finally
            If wb IsNot Nothing Then
                wb.Close()
                wb = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the $list(...) token, leaving out every option still at its default: column 1, comma
    ''' delimiter, quotes on, start row 1, max rows 0, or blank. For example, a query "select n from
    ''' t" on db dev with column 2 gives $list(sql="select n from t",db=dev,colno=2).
    ''' </summary>
    Private Function SetListValue() As String
        Try
            Dim s, sq As String
            s = "$list("

            If rbq1.Checked Then
                sq = txtquery.Text
                If sq = default_list_text2 Then sq = ""
                s = s & "sql=""" & sq & """"
                If cmbdbs.Text <> "" Then
                    s = s & ",db=" & cmbdbs.Text
                End If
            Else
                ' The file name is wrapped in double quotes directly, while the sheet name and
                ' delimiter are passed through enquote with comma and double quote arguments.
                s = s & "xlfile=""" & txtexcel.Text & """"

                s = s & ",sheet=" & enquote(cmbsheet.Text, ",", """", """")

            End If

            If txtcolno.Text <> "1" And txtcolno.Text <> "" Then
                s = s & ",colno=" & txtcolno.Text
            End If

            If txtdelim.Text <> "," And txtdelim.Text <> "" Then
                s = s & ",delim=" & enquote(txtdelim.Text, ",", """", """")
            End If
            If chkquotes.Checked = False Then
                s = s & ",quote=n"
            End If
            If txtstartrow.Text <> "1" And txtstartrow.Text <> "" Then
                s = s & ",startrow=" & txtstartrow.Text
            End If
            If txtmaxrows.Text <> "0" And txtmaxrows.Text <> "" Then
                s = s & ",maxrows=" & txtmaxrows.Text
            End If

            s = s & ")"
            Return s
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Sub SetListValueT()
        ' The value is only replaced while a set parameter uses "List of Values", so the other
        ' modes are left alone.
        If rbtype1.Checked And (cmbfunc.SelectedIndex = 8) Then
            txtvalue.Text = SetListValue()
        End If

    End Sub
    ''' <summary>
    ''' Every list-builder input routes here, so txtvalue stays in step with the $list options.
    ''' </summary>
    Private Sub listvalues_TextChanged(sender As Object, e As EventArgs) Handles txtexcel.TextChanged, cmbdbs.TextChanged, txtcolno.TextChanged, txtstartrow.TextChanged, txtdelim.TextChanged, chkquotes.CheckedChanged, txtmaxrows.TextChanged, cmbsheet.SelectedIndexChanged, txtquery.TextChanged
        SetListValueT()
    End Sub


#Region "textbox"

    Private Sub btnval_Click(sender As Object, e As EventArgs) Handles btnval.Click
        TextShowDetail(txtvalue, default_list_text3)
    End Sub

    Private Sub cmbdateformat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbdateformat.SelectedIndexChanged
        Try
            If cmbfunc.SelectedIndex = 2 Then txtvalue.Text = SetDateValue()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtvalue_Enter(sender As Object, e As EventArgs) Handles txtvalue.Enter
        ' The placeholder is used only for "Result of a query". In other modes, leftover
        ' placeholder text is cleared on entry.
        If cmbfunc.SelectedIndex = 1 Then
            TextEnter(txtvalue, default_list_text3)
        Else
            If txtvalue.Text = default_list_text3 Then
                txtvalue.Text = ""
            Else
                txtvalue.ForeColor = SystemColors.ControlText
            End If
        End If
    End Sub
    Private Sub txtvalue_Leave(sender As Object, e As EventArgs) Handles txtvalue.Leave
        If cmbfunc.SelectedIndex = 1 Then
            TextLeave(txtvalue, default_list_text3)
        Else
            txtvalue.ForeColor = SystemColors.ControlText

        End If
    End Sub

#End Region
    Private Sub tshelp_Click(sender As Object, e As EventArgs) Handles tshelp.Click
        Try
            Dim n As Integer
            ' The help topic depends on which parameter type is selected.
            If rbtype1.Checked Then
                n = 2475
            Else
                n = 2480
            End If
            show_help(n, Me)

        Catch ex As Exception
        End Try
    End Sub

End Class
