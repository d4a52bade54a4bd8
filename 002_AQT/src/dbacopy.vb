''' <summary>
''' Copy dialog for a multi-cell grid selection (do_copy_new_xg). The caller sets the grid, the
''' selection and the flags, then shows it; Copy puts the selected cells on the clipboard with
''' the copy options (copyhead, copyquote, copycoldelim, copyrowdelim, copyoptions_transpose) and
''' sets copy_msg.
''' </summary>
Friend Class dbacopy
    Inherits Form

    ''' <summary>
    ''' The caller fills xg, gridsel and the flags below before showing the dialog, because Copy
    ''' reads xg and gridsel directly to build the text.
    ''' </summary>
    Public xg As Xceed.Grid.GridControl
    Public gridsel As GridSelection
    Public copy_graphics As Boolean
    Public trimvals As Boolean
    Public trimleftval As Boolean
    Public remove_crlf As Boolean
    Public schema As String = ""

    Private WithEvents chkhead As New CheckBox
    Private WithEvents chktranspose As New CheckBox
    Private WithEvents cmbquote As New ComboBox
    Private WithEvents txtcoldelim As New TextBox
    Private WithEvents cmbrowdelim As New ComboBox
    Private WithEvents comok As New Button
    Private WithEvents comcancel As New Button

    Public Sub New()
        MyBase.New()
        Text = "Copy Selected Cells"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(330, 200)

        chkhead.Text = "Include column headings"
        chkhead.SetBounds(12, 12, 300, 22)
        chktranspose.Text = "Transpose rows and columns"
        chktranspose.SetBounds(12, 38, 300, 22)
        Dim l1 As New Label With {.Text = "Quote values:"}
        l1.SetBounds(12, 70, 110, 22)
        cmbquote.DropDownStyle = ComboBoxStyle.DropDownList
        cmbquote.Items.AddRange(New Object() {"None", "Single quotes (')", "Double quotes("")"})
        cmbquote.SetBounds(130, 67, 180, 22)
        Dim l2 As New Label With {.Text = "Column delimiter:"}
        l2.SetBounds(12, 100, 110, 22)
        txtcoldelim.SetBounds(130, 97, 60, 22)
        Dim l3 As New Label With {.Text = "Row delimiter:"}
        l3.SetBounds(12, 130, 110, 22)
        cmbrowdelim.DropDownStyle = ComboBoxStyle.DropDownList
        cmbrowdelim.Items.AddRange(New Object() {"New line", "Comma", "Semicolon"})
        cmbrowdelim.SetBounds(130, 127, 180, 22)
        comok.Text = "Copy"
        comok.SetBounds(130, 165, 85, 25)
        comcancel.Text = "Cancel"
        comcancel.DialogResult = DialogResult.Cancel
        comcancel.SetBounds(225, 165, 85, 25)
        Controls.AddRange(New Control() {chkhead, chktranspose, l1, cmbquote, l2, txtcoldelim, l3, cmbrowdelim, comok, comcancel})
        AcceptButton = comok
        CancelButton = comcancel
    End Sub

    Private Sub dbacopy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Load copies the shared copy options into the controls. A copyquote outside 0 to 2 shows
        ' "None", an empty copycoldelim shows a tab, and any row delimiter other than "," or ";"
        ' shows "New line".
        chkhead.Checked = (copyhead = 1)
        chktranspose.Checked = copyoptions_transpose
        cmbquote.SelectedIndex = IIf(copyquote >= 0 And copyquote <= 2, copyquote, 0)
        txtcoldelim.Text = IIf(copycoldelim = "", vbTab, copycoldelim)
        Select Case copyrowdelim
            Case ","
                cmbrowdelim.SelectedIndex = 1
            Case ";"
                cmbrowdelim.SelectedIndex = 2
            Case Else
                cmbrowdelim.SelectedIndex = 0
        End Select
    End Sub

    Private Sub comok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comok.Click
        ' The shared options are written back before selection_text runs, because that function
        ' and the helpers it calls read them rather than the controls. The choices are also kept
        ' for the next time the dialog opens.
        copyhead = IIf(chkhead.Checked, 1, 0)
        copyquote = cmbquote.SelectedIndex
        copycoldelim = txtcoldelim.Text
        copyoptions_transpose = chktranspose.Checked
        Select Case cmbrowdelim.SelectedIndex
            Case 1
                copyrowdelim = ","
            Case 2
                copyrowdelim = ";"
            Case Else
                ' Index 0, or no selection, maps to CR+LF, which matches how Load shows any
                ' unrecognised delimiter.
                copyrowdelim = vbCrLf
        End Select
        Try
            Dim s As String = selection_text()
            ' Empty text leaves the clipboard as it was, but the message still reports a count of
            ' 0. The count is Len(s), the number of characters.
            If s <> "" Then Clipboard.SetText(s)
            copy_msg = format_word("byte", Len(s), False) & " copied to the clipboard"
        Catch ex As Exception
            ' Any error while building or copying the text is only reported in copy_msg, and the
            ' dialog still closes with OK.
            copy_msg = "Error copying: " & ex.Message
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' The selected cells as text: rows GetStartRow..GetEndRow of the sorted rows, columns
    ''' GetStartCol..GetEndCol in displayed order.
    ''' </summary>
    Private Function selection_text() As String
        Dim rows As Object = xg.GetSortedDataRows(True)
        ' Min and Max let a selection dragged in either direction work. For example, start row 5
        ' and end row 2 give rows 2 to 5.
        Dim r0 As Integer = Math.Min(gridsel.GetStartRow, gridsel.GetEndRow)
        Dim r1 As Integer = Math.Max(gridsel.GetStartRow, gridsel.GetEndRow)
        Dim c0 As Integer = Math.Min(gridsel.GetStartCol, gridsel.GetEndCol)
        Dim c1 As Integer = Math.Max(gridsel.GetStartCol, gridsel.GetEndCol)
        ' A negative start means there is no usable selection, so nothing is built.
        If r0 < 0 Or c0 < 0 Then Return ""
        Dim cols As New List(Of Xceed.Grid.Column)
        For c As Integer = c0 To c1
            ' Selection columns are display positions. This maps each position to the column shown
            ' there.
            cols.Add(xg.Columns.GetColumnAtDisplayableIndex(c))
        Next
        ' table(i)(j): i = line, j = field, headings first
        Dim table As New List(Of List(Of String))
        ' Headings are always quoted as strings, whatever their content.
        If copyhead = 1 Then
            Dim h As New List(Of String)
            For Each col As Xceed.Grid.Column In cols
                h.Add(quote_val(col.Title, True))
            Next
            table.Add(h)
        End If
        For r As Integer = r0 To r1
            Dim line As New List(Of String)
            ' Row numbers index the sorted rows, so the copy follows the order shown on screen.
            Dim row As Xceed.Grid.DataRow = rows(r)
            For Each col As Xceed.Grid.Column In cols
                ' Cells are looked up by the column's own Index, not by its display position.
                line.Add(cell_text(row.Cells(col.Index)))
            Next
            table.Add(line)
        Next
        ' Every line has one field per column, so the table can be flipped. For example, headings
        ' plus 2 rows of 3 columns become 3 lines, each holding a title followed by 2 values.
        If copyoptions_transpose Then
            Dim tt As New List(Of List(Of String))
            For j As Integer = 0 To cols.Count - 1
                Dim line As New List(Of String)
                For Each l As List(Of String) In table
                    line.Add(l(j))
                Next
                tt.Add(line)
            Next
            table = tt
        End If
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To table.Count - 1
            ' The row delimiter goes only between lines, so there is none after the last line.
            If i > 0 Then sb.Append(copyrowdelim)
            sb.Append(String.Join(copycoldelim, table(i).ToArray))
        Next
        Return sb.ToString
    End Function

    Private Function cell_text(ByVal c As Xceed.Grid.Cell) As String
        Dim s As String
        Dim isstring As Boolean = True
        ' Null cells use the grid's NullText and are never quoted.
        If c.Value Is Nothing OrElse IsDBNull(c.Value) Then
            s = c.NullText
            isstring = False
        ElseIf copy_graphics And TypeOf c.Value Is Bitmap Then
            s = CStr(CType(c.Value, Bitmap).Tag)
        Else
            s = c.GetDisplayText()
            ' Numeric values are left unquoted, and all other display text is quoted.
            isstring = Not IsNumeric(c.Value)
        End If
        If s Is Nothing Then s = ""
        ' An empty char array makes TrimStart remove leading white space.
        If trimleftval Then s = s.TrimStart(New Char() {})
        If trimvals Then s = RTrim(s)
        ' Each CR and each LF becomes its own space, so a CR+LF pair turns into two spaces.
        If remove_crlf Then s = s.Replace(vbCr, " ").Replace(vbLf, " ")
        If copyoptions_replacex00 Then s = s.Replace(Chr(0), "")
        Return quote_val(s, isstring)
    End Function

    Private Function quote_val(ByVal s As String, ByVal isstring As Boolean) As String
        If Not isstring Then Return s
        Select Case copyquote
            Case 1
                ' Embedded quote characters are doubled. For example, O'Neil becomes 'O''Neil'.
                ' Any copyquote other than 1 or 2 leaves the text unchanged.
                Return "'" & Replace(s, "'", "''") & "'"
            Case 2
                Return """" & Replace(s, """", """""") & """"
        End Select
        Return s
    End Function
End Class
