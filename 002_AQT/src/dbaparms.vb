' Dialog that shows a query's parameters, lets the user edit their values and returns them to the
' caller. Load reads db, queryparms and the flags, so these must be set before the form loads. It
' builds an AQTParms helper that fills Panel1 with one row per parameter, then sizes the form and
' lines up the column headers. The OK handler copies the edited values back into queryparms and
' checks any "<aqtfile>" values. It then either lists the values (testmode) or saves them
' globally, and sets parmsOK. The row buttons all route through comparm_Click, which reads a
' cominfo from the button's Tag to choose a file, text or date editor.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports System.Windows.Forms

Friend Class dbaparms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to the AQTParms helper and the date dialog; OK also reads its aqt_type, and Load
    ''' reads supports_SQLDescribeParam.
    ''' </summary>
    Public db As AQTDatabase
    ''' <summary>
    ''' Passed to the panel loader, and together with db decides whether Load shows the
    ''' parameter-type warning.
    ''' </summary>
    Public called_from_dosql As Boolean
    ''' <summary>
    ''' When True, OK skips SaveParmsToGlobal, so the edited values stay in queryparms only.
    ''' </summary>
    Public showing_odbc_parms As Boolean
    ''' <summary>
    ''' Holds aqt_query_parm items; the panel is built from them, and after SaveParms their Value
    ''' fields hold the user's entries.
    ''' </summary>
    Public queryparms As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Set to True only when OK runs to the end; Cancel sets it to False.
    ''' </summary>
    Public parmsOK As Boolean
    ''' <summary>
    ''' Changes the OK caption to "Test" and makes OK list the values in a message box instead of
    ''' saving them globally.
    ''' </summary>
    Public testmode As Boolean
    Private passwordRowNum As Integer = -1
    Private password As String
    Private textboxes As Microsoft.VisualBasic.Collection
    Private parmdescboxes As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Created in Load; set_widths checks it for Nothing because Panel1.Resize may fire while it is
    ''' still unset.
    ''' </summary>
    Private aqtp As AQTParms ' added 10.4

    'Added in version 8.6d
    Private HasParmType As Boolean
    ''' <summary>
    ''' No code in this form assigns it; it is passed to LoadParmsIntoPanel and then on to
    ''' set_widths.
    ''' </summary>
    Private HasButtons As Boolean
    '---------------------------------------------------------------------------------

#Region "Unused routines - not deleted in case they prove useful in future"

    Private Sub grid_Setup_unused()
        Exit Sub
    End Sub
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Exit Sub
    End Sub

    Private Sub unused_editor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub unused_editor_leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub unused_CellEditorManager_ActivatingControlDate(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Exit Sub
    End Sub
    Private Sub unused_CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns False to stop. An empty file always stops; a file longer than p.parm_len stops only
    ''' if the user answers No. For example, a 5000 byte file for a 4000 byte parameter prompts.
    ''' check_file is True before anything can fail, so an error is reported and True comes back.
    ''' </summary>
    Private Function check_file(ByVal p As aqt_query_parm, ByRef f As String, Optional ByRef checklen As Boolean = True) As Boolean

        On Error GoTo errhandler

        ' returns false if you should quit, true if you want to continue

        Dim fs As Integer
        check_file = True

        fs = FileSize(f)
        If fs = 0 Then
            MsgBox("File " & f & " is empty - cannot be used", MsgBoxStyle.OkOnly)
            check_file = False
        Else
            ' checklen defaults to True, and comok relies on that default, so the size prompt is
            ' always possible there.
            If fs > p.parm_len And checklen Then
                If MsgBox("File " & f & " (" & fs & " bytes)" & " is larger than your parameter (" & p.parm_len & " bytes)" & " - do you want to proceed?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    check_file = False
                End If
            End If
        End If

        Exit Function
errhandler:
        err_msg_simple("check_file", Err.Description, "")

    End Function

    Private Sub unused_RedoDropDowns(ByVal changed_parm As aqt_query_parm)
        Exit Sub
    End Sub
    Private Sub unused_do_dropdown(ByRef db As AQTDatabase, ByRef cmb As System.Windows.Forms.ComboBox, ByRef ddown As String, ByVal idparm As String)
        Exit Sub
    End Sub
    Private Sub unused2_do_dropdown(ByRef db As AQTDatabase, ByRef cmb As Xceed.Editors.WinComboBox, ByRef ddown As String)
        Exit Sub
    End Sub
    Private Sub unused_xgload_text()
        Exit Sub
    End Sub
    Private Sub unused_xgload_text_v10()
        Exit Sub
    End Sub
    Private Sub unused_xgload_text_xg()
        Exit Sub
    End Sub
    Private Sub unused_DateButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub
    Private Sub unused_BlobButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub
    Private Sub unused_DetailButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

#End Region
    'Added in version 4.1e, handles all cases seen so far
    Friend Class cominfo
        ''' <summary>
        ''' Stored in each parameter button's Tag; comparm_Click reads it to find the target text
        ''' box and the kind of editor to open.
        ''' </summary>
        Public txt As TextBox
        ''' <summary>
        ''' "F", "FILEOPEN" and "FILESAVE" pick file dialogs and "" picks the free-text editor; any
        ''' other value is passed to the date dialog as its datatype.
        ''' </summary>
        Public commandtype As String
        Public filedir As String
        Public filetype As String
    End Class

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        parmsOK = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' SaveParms must run first so that p.Value reflects what is in the panel before the file
    ''' checks and the saving steps read it.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Dim filen, filen2 As String
        Dim s As String
        Dim p As aqt_query_parm

        Try

            aqtp.SaveParms(Panel1)

            ' check if any aqtfile types and check file size
            For Each p In queryparms
                filen = p.Value
                ' "<aqtfile>" is 9 characters, so shorter values are skipped before Substring.
                ' "<aqtfile>C:\a.txt" yields "C:\a.txt".
                If filen.Length >= 9 Then
                    If isaqtfile(filen) Then
                        filen2 = filen.Substring(9, filen.Length - 9)
                        ' VB's And does not short-circuit, so check_file and its prompts run even
                        ' when aqt_type is "O"; for "O" the result is ignored. Otherwise a False
                        ' result leaves the form open with parmsOK unchanged.
                        If Not check_file(p, filen2) And db.aqt_type <> "O" Then
                            Exit Sub
                        End If
                    End If
                End If
            Next

            If testmode Then
                s = ""
                For Each p In queryparms
                    s = concat(s, "Parm=" & p.Name & " Value=" & p.Value, vbCrLf)
                Next

                MsgBox(s)
            Else
                ' Save to global variables unless used to modify an ODBC query
                If Not showing_odbc_parms Then
                    aqtp.SaveParmsToGlobal(True)
                End If
            End If

            ' The session parameters are saved in test mode as well as in normal runs.
            If Not AQTSession Is Nothing Then
                AQTSession.SaveSessionParameters()
            End If

            parmsOK = True
            ' The global gotparms flag is set alongside parmsOK.
            gotparms = True
            Me.Close()

        Catch ex As Exception
            err_msg_simple("dbaparms > comok_click: ", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' The sender must be a Button whose Tag is a cominfo, or the DirectCasts throw.
    ''' </summary>
    Private Sub comparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim cominfo As cominfo
        Dim cob As Button = DirectCast(eventSender, Button)

        cominfo = DirectCast(cob.Tag, cominfo)
        Dim txt As TextBox = cominfo.txt
        Dim commandtype As String = cominfo.commandtype

        Dim filen As String
        ' A value carrying the "<aqtfile>" prefix always gets the plain file picker, whatever
        ' commandtype says. Mid is 1-based, so position 10 skips the 9-character prefix.
        If isaqtfile(txt.Text) Then
            commandtype = "f"
            filen = Mid(txt.Text, 10)
        Else
            filen = ""
        End If

        Select Case commandtype.ToUpper
            Case "F" ' file picker open
                filen = get_open_file_name(filen, "All Files (*.*)|*.*", 1, "Select File", Nothing, "")
                If filen <> "" Then
                    txt.Text = "<aqtfile>" & filen
                End If

            Case "FILEOPEN"
                filen = txt.Text
                ' The default folder filedir is used only when the box is empty; otherwise the
                ' dialog starts from the existing name.
                filen = get_open_file_name(filen, cominfo.filetype, 1, "Select File", Nothing, If(filen = "", cominfo.filedir, ""))
                If filen <> "" Then
                    txt.Text = filen
                End If

            Case "FILESAVE"
                filen = txt.Text
                filen = get_save_file_name(filen, cominfo.filetype, 1, "Select File", If(filen = "", cominfo.filedir, ""), True)
                If filen <> "" Then
                    txt.Text = filen
                End If

            Case "" ' free text entry
                ' The text is exchanged with dbatxtdetail through the global txtdetail, before and
                ' after the modal dialog.
                txtdetail = txt.Text
                dbatxtdetail.ShowDialog()
                txt.Text = txtdetail

            Case Else ' date
                dbadate.db = db
                dbadate.colprecision = 26
                dbadate.datatype = cominfo.commandtype
                dbadate.indate = txt.Text
                dbadate.ShowDialog()
                ' An empty dbadate_result means no date was chosen, and the text box is left as it
                ' was.
                If dbadate_result = "" Then Exit Sub 'return value from the aqtdate form
                txt.Text = dbadate_result

        End Select

    End Sub

    Private Sub dbaparms_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Order matters: the helper is configured and the panel loaded before the labels are aligned
    ''' to its offsets and the form is sized from Panel1's resulting height.
    ''' </summary>
    Private Sub dbaparms_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Added in version 8.6d - new way to load parameters
        Try
            Call initialise_form(Me, False)

            If testmode Then
                comok.Text = "Test"
            Else
                comok.Text = "Run"
            End If

            aqtp = New AQTParms
            With aqtp
                .db = db
                .tsl = tsl
                .leftposD = 15

                .leftposV = 150
                .leftposT = 150
            End With

            HasParmType = False
            ' One parameter with a non-empty parm_type is enough to show the type column and
            ' narrow the value column in set_widths.
            For Each p As aqt_query_parm In queryparms
                If p.parm_type <> "" Then
                    HasParmType = True
                End If
            Next

            'Version 8.7 added paramdescwidth
            aqtp.LoadParmsIntoPanel(queryparms, Panel1, called_from_dosql, Nothing, Nothing, False, showing_odbc_parms, True, StringLength(lblparmdesc), HasButtons)

            'position based on Panel1 Left
            lblparmdesc.Left = Panel1.Left + aqtp.leftposD
            ' The header labels use the same offsets the helper was given (150 for value and
            ' type), so the headers line up with the rows.
            lblparmvalue.Left = Panel1.Left + aqtp.leftposV
            lblparmtype.Left = Panel1.Left + aqtp.leftposT

            'Size form to height of OK button plus parameters plus string length
            Dim newheight As Integer = Panel1.Top + Panel1.Height + comok.Height + 90
            ' Panel1's loaded height is kept and restored after the form height changes, so the
            ' form resize does not alter the panel.
            Dim paneldefaultheight As Integer = Panel1.Height
            ' For example, Panel1.Top 40 + Height 300 + button 25 + 90 gives 455. Any result of
            ' 2000 or more is capped at 2000.
            If newheight < 2000 Then
                Me.Height = newheight
            Else
                Me.Height = 2000
            End If
            Panel1.Height = paneldefaultheight

            lblparmtype.Visible = HasParmType

            'resize based on field widths
            set_widths(HasParmType, HasButtons)

            ' The warning appears only when parameters come from a SQL run against a database that
            ' cannot describe them.
            If Not db Is Nothing And called_from_dosql Then
                If db.supports_SQLDescribeParam = False Then
                    tsl.Text = "Note: your database does not report on the Type of your parameters. This could give unpredictable results."
                End If
            End If

        Catch ex As Exception
            err_msg_simple("dbaparms > dbaparms_Load: ", ex.Message, "")
        End Try

    End Sub
    Private Sub menexit_Click()
        Me.Close()
    End Sub
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsl.Click
        Try
            ' Status texts longer than 30 characters are shown in full in a message box when
            ' clicked.
            If Len(tsl.Text) > 30 Then
                msg_box((tsl.Text), Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            End If
        Catch ex As Exception
            err_msg_simple("dbaparms > ToolStripStatusLabel1_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub unused_xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub
    Private Sub unused_MaskPassword()
        Exit Sub
    End Sub

    Private Sub unused_txtvalue_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_txtvalue_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_cmbvalue_GotFocus_unused(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_cmbvalue_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_txtvalue_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_cmbvalue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_cmbvalue_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_txtvalue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    Private Sub unused_txtdesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Exit Sub
    End Sub

    ' Modified to add parmtype box 8.6d
    Public Sub set_widths(ByVal HasParmType As Boolean, ByVal HasButtons As Boolean)
        Dim valuewidth As Integer
        ' check that aqtp is valid...
        Try
            ' The type header sits 120 px left of the panel's right edge, and the value column
            ' fills up to it less 10. With Panel1.Left 10 and Width 600, the type header is at 490
            ' and the value header at 160, so the width is 320. Without a type column the width is
            ' 600 − 160 − 10 = 430.
            If aqtp IsNot Nothing Then
                lblparmtype.Left = Panel1.Width + Panel1.Left - 120
                If HasParmType Then
                    valuewidth = lblparmtype.Left - lblparmvalue.Left - 10
                Else
                    valuewidth = Panel1.Width - lblparmvalue.Left - 10
                End If
                aqtp.set_widths(Panel1, lblparmvalue.Left, valuewidth, HasParmType, HasButtons)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the column widths whenever the panel changes size, using the flags that Load
    ''' stored.
    ''' </summary>
    Private Sub Panel1_Resize(sender As Object, e As EventArgs) Handles Panel1.Resize
        Call set_widths(HasParmType, HasButtons)
    End Sub
End Class
