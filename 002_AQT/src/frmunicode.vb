' Shows a grid of UTF-16 code units, 32 per row over 2048 rows covering 0 to FFFF, and builds text
' from the cells the user picks. load_grid fills the grid and highlights the first cell. The
' current-cell handler moves that gray highlight through m_previousCurrentCell, inserts the picked
' character at the text box caret and shows its code. Command1 copies the built text with
' clipboard_copy.
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Friend Class frmunicode

    Private m_previousCurrentCell As Cell

    Public Sub load_grid()
        On Error Resume Next

        ModGrid.grid_setup_xg(Me.xg, True, True, "simple")
        GroupByRow1.Visible = False
        xg.Columns.Add(New Xceed.Grid.Column(" "))
        Dim col As Short
        For col = 1 To 32
            xg.Columns.Add(New Xceed.Grid.Column(Hex(col - 1)))
            xg.Columns(col).Width = 40
        Next
        xg.Columns(0).ReadOnly = True
        xg.Columns(0).Width = 80
        xg.Columns(0).Fixed = True

        Dim i As Integer
        For i = 0 To 2047
            Dim nr As CellRow = Me.xg.DataRows.AddNew
            nr.EndEdit()
            ' Labels row i with its range, so row 2 reads "40-5F".
            Me.xg.DataRows(i).Cells(0).Value = Hex((i * 32) + 0) & "-" & Hex((i * 32) + 31)

            Dim j As Short
            For j = 1 To 32
                ' Column j of row i holds code (i*32)+j-1, so row 2, column 1 holds character
                ' &H40.
                Me.xg.DataRows(i).Cells(j).Value = ChrW((i * 32) + j - 1).ToString()
            Next
        Next
        Me.xg.CurrentCell = Me.xg.DataRows(0).Cells(0)
        ToolStripStatusLabel1.Text = ""

        If xg.CurrentCell IsNot Nothing Then
            xg.CurrentCell.BackColor = Color.LightGray
            m_previousCurrentCell = xg.CurrentCell
        End If
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        clipboard_copy((UniText1.Text))
    End Sub

    Private Sub frmunicode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        load_grid()

    End Sub
    Private Sub frmunicode_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
        On Error Resume Next
        ' The highlight only moves after load_grid has stored a first cell here.
        If m_previousCurrentCell IsNot Nothing Then
            m_previousCurrentCell.BackColor = Color.White
            m_previousCurrentCell = xg.CurrentCell
            xg.CurrentCell.BackColor = Color.LightGray
        End If

        ' Column 0 holds range labels, so picking it inserts nothing.
        If xg.Columns.IndexOf(xg.CurrentColumn) = 0 Then Exit Sub
        Dim ss As Integer = Me.UniText1.SelectionStart
        Dim s1, s2 As String
        If ss = 0 Then
            s1 = ""
            s2 = Me.UniText1.Text
        Else
            s1 = Strings.Left(Me.UniText1.Text, ss)
            s2 = Mid(Me.UniText1.Text, ss + 1)
        End If
        Me.UniText1.Text = s1 & Me.xg.CurrentCell.Value & s2
        ' Puts the caret just after the inserted character.
        Me.UniText1.SelectionStart = Len(s1) + 1
        Me.UniText1.SelectionLength = 0
        Dim code As Integer = AscW(Me.xg.CurrentCell.Value)
        ' Adds 65536 to a negative code, so -1 becomes 65535 and shows as FFFF.
        If code < 0 Then
            code = 32767 + code + 1
            code += 32767 + 1
        End If
        ToolStripStatusLabel1.Text = "hex=" & Hex(code) & " dec=" & code
    End Sub
End Class
