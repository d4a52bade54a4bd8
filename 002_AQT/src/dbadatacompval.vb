''' <summary>
''' Shows two values side by side and reports the first character position where they differ. The
''' caller must call setvars before showing the form. setvars loads file contents when a value
''' refers to a file, swaps Chr(0) for Chr(1) so the text can be displayed, and sets haschar0 when
''' it does. Each Activated event reruns compare_gridvals, which highlights the differing character
''' in both boxes and writes both lengths and the result to the status strip. Closing the form
''' clears both boxes and saves the window position.
''' </summary>
Friend Class dbadatacompval
    Inherits System.Windows.Forms.Form
    Public compare_case As Boolean
    Public haschar0 As Boolean
    Sub compare_gridvals()
        Dim val1, val2 As String
        Dim reason As String
        Dim diffpos As Integer

        val1 = unival(0).Text
        val2 = unival(1).Text
        ' A result of 0 means the values match. Otherwise the result is a 1-based position, which
        ' is used as-is by Mid and shifted to the 0-based SelectionStart below.
        diffpos = compare_vals(val1, val2, compare_case)
        If diffpos = 0 Then
            reason = "Values are the same"
        Else
            reason = "First byte where the values are different is: " & CStr(diffpos) & " (value1 has '" & Mid(val1, diffpos, 1) & "' value2 has '" & Mid(val2, diffpos, 1) & "')"
            ' If the position lies past the end of this value, nothing is selected in its box.
            ' Position 3 selects index 2, the third character.
            If diffpos <= Len(val1) Then
                unival(0).SelectionStart = diffpos - 1
                unival(0).SelectionLength = 1
            End If
            If diffpos <= Len(val2) Then
                unival(1).SelectionStart = diffpos - 1
                unival(1).SelectionLength = 1
            End If
        End If
        statmsg.Items.Item(0).Text = "Value1=" & format_word("byte", Len(val1), False) & ", value2=" & format_word("byte", Len(val2), False) & ". " & reason
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Me.Close()
    End Sub

    Private Sub dbadatacompval_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        compare_gridvals()

        If haschar0 Then
            ' msgflag(8) is cleared after the first note, so the message appears only while that
            ' flag is still set.
            If msgflag(8) Then
                msgflag(8) = False
                MsgBox("Note: in order to display your data, x'00' values have been replaced with x'01'")
            End If
        End If
    End Sub

    Private Sub dbadatacompval_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        initialise_form(Me, False)
        window_setpos_simple(Me, 3, 27, "CompareValue", False, False, 0, 0, 0, 0, False, False)
    End Sub

    Private Sub dbadatacompval_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Dim wid As Integer

        ' Layout errors are swallowed so a resize never raises.
        On Error Resume Next

        ' A form 600 wide gives boxes 280 wide, placed 10 apart. The layout changes only when the
        ' form is wider than 440.
        wid = Me.Width / 2 - 20
        If wid > 200 Then
            unival(0).Width = wid
            unival(1).Width = wid
            unival(1).Left = unival(0).Left + wid + 10
            comok.Left = (Me.Width - comok.Width) / 2
        End If
    End Sub

    Private Sub dbadatacompval_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        unival(0).Text = ""
        unival(1).Text = ""

        window_savepos_simple(Me, 3, 27, False, 0, 0)
    End Sub


    Private Sub unival_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _unival_1.Click, _unival_0.Click
        Dim unival As System.Windows.Forms.TextBox = eventSender

        ' The caret position is shown 1-based to match the difference position reported above.
        statmsg.Items.Item(1).Text = "Pos=" & unival.SelectionStart + 1
    End Sub

    Private Sub unival_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _unival_1.KeyUp, _unival_0.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim unival As System.Windows.Forms.TextBox = eventSender

        statmsg.Items.Item(1).Text = "Pos=" & unival.SelectionStart + 1
    End Sub

    Sub setvars(ByVal val1 As String, ByVal val2 As String)
        Dim ostfile As String
        Dim oa As String

        If isaqtfile(val1) Then
            ostfile = get_aqtfile(val1)
            val1 = read_file(ostfile, 0, False, True, False, True, True, "")
        End If
        If isaqtfile(val2) Then
            oa = get_aqtfile(val2)
            val2 = read_file(oa, 0, False, True, False, True, True, "")
        End If
        ' The replacement applies to both values before they reach the boxes, so compare_gridvals
        ' compares the replaced text.
        If InStr(val1, Chr(0)) > 0 Or InStr(val2, Chr(0)) > 0 Then
            haschar0 = True
            val2 = Replace(val2, Chr(0), Chr(1))
            val1 = Replace(val1, Chr(0), Chr(1))
        End If

        unival(0).Text = val1
        unival(1).Text = val2
    End Sub

    ''' <summary>
    ''' Index 0 returns the first box; every other index returns the second.
    ''' </summary>
    Friend Function unival(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _unival_0
        End Select
        Return _unival_1
    End Function
End Class
