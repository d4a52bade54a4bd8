''' <summary>
''' Edits a filter string held in dbatabfilt_value, which the load handler decodes into the form's
''' controls and the OK handler encodes back from them. The string is built as an optional "#" for
''' the all-cells box, then an optional "-" for the not box, then one mode character (".", "+", "*"
''' or none), then the filter text. Cancel closes without touching the value.
''' </summary>
Friend Class dbatabfilt
    Inherits System.Windows.Forms.Form
    Public dbatabfilt_title As String

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Dim s As String
        ' Empty text gets no mode character, but "-" and "#" can still be added below.
        If optmode0.Checked Or txtfilt.Text = "" Then
            s = ""
        ElseIf optmode1.Checked Then
            s = "."
        ElseIf optmode2.Checked Then
            s = "+"
        Else
            s = "*"
        End If
        dbatabfilt_value = s & txtfilt.Text
        If chknot.Checked Then
            dbatabfilt_value = "-" & dbatabfilt_value
        End If
        ' "#" is prepended last, so it is outermost: not plus all-cells, mode 2 and "abc" give
        ' "#-+abc".
        If chkallcells.Checked Then
            dbatabfilt_value = "#" & dbatabfilt_value
        End If
        Me.Close()

    End Sub

    Private Sub dbatabfilt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L4
        initialise_form(Me, False)

        If InStr(dbatabfilt_title, " ") > 0 Then dbatabfilt_title = Chr(34) & dbatabfilt_title & Chr(34)
        Label1.Text = "The display of " & dbatabfilt_title & " will be restricted to entries containing this text."

        Dim s As String
        s = dbatabfilt_value
        ' Prefixes are stripped in the reverse of the order comok_Click adds them.
        If Microsoft.VisualBasic.Strings.Left(s, 1) = "#" Then
            chkallcells.Checked = True
            s = Mid(s, 2)
        End If
        If Microsoft.VisualBasic.Strings.Left(s, 1) = "-" Then
            chknot.Checked = True
            s = Mid(s, 2)
        End If
        Select Case Microsoft.VisualBasic.Strings.Left(s, 1)
            Case "." : optmode1.Checked = True : s = Mid(s, 2)
            Case "+" : optmode2.Checked = True : s = Mid(s, 2)
            Case "*" : optmode3.Checked = True : s = Mid(s, 2)
            ' No recognised mode character, so the rest of the string is kept as the text.
            Case Else : optmode0.Checked = True
        End Select
        txtfilt.Text = s


        Exit Sub
L4:     err_msg_simple("Form_Load", Err.Description, "")
    End Sub

End Class
