''' <summary>
''' Lets the user view and edit the shared txtdetail string in a text box, copying it in on load and
''' on refresh. OK writes the edited text back and sets flag1 True, while cancel and close leave
''' both values unchanged. Every text change updates a status-bar length count.
''' </summary>
Friend Class dbatxtdetail
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' When True, the length is counted by GetParmTextLength instead of Len.
	''' </summary>
	Public Recognize_Hex_Literal As Boolean
	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
		'CLOSE CURRENT INSTANCE OF THE FORM
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		txtdetail = txtvalue.Text
		flag1 = True
		Me.Close()
	End Sub
	
	Private Sub comrefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrefresh.Click
		' Discards unsaved edits, because only OK changes txtdetail.
		txtvalue.Text = txtdetail
	End Sub
	
	Private Sub dbatxtdetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
		txtvalue.Text = txtdetail
		len_msg()
		
	End Sub
	
	Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
		Me.Close()
	End Sub
	
	Public Sub menfontb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontb.Click
        ' CInt rounds the new size, so 9.75 points plus 2 becomes 12.
        txtvalue.Font = VB6FontChange(txtvalue.Font, CInt(txtvalue.Font.SizeInPoints + 2))

    End Sub
	
	Public Sub menfonts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfonts.Click
        txtvalue.Font = VB6FontChange(txtvalue.Font, CInt(txtvalue.Font.SizeInPoints - 2))

    End Sub
	
	Private Sub txtvalue_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtvalue.TextChanged
		len_msg()
	End Sub
	
    Public Sub len_msg()
        Dim n As Integer
        Try
            If Recognize_Hex_Literal = True Then
                n = GetParmTextLength(txtvalue.Text)
            Else
                n = Len(txtvalue.Text)
            End If
            ' Any exception while counting leaves the previous status text shown.
            ToolStripStatusLabel1.Text = "Text length: " & format_word("character", n, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
