' Lets the user edit up to ten send-to entries, each made of a description, a file type, an
' optional program path and a "default" flag. On load, entries 1 to 10 of the sendto array fill
' rows 0 to 9 of the controls, and each control's Tag gives its row index to the shared handlers.
' On OK the rows are checked, joined into one delimited string, saved as the Options/FileTypes
' setting and passed to sendto_build. Every open dbadata form is then told to rebuild its send-to
' list. The default box can be ticked only when its row has both a description and a type, and at
' most one row stays ticked.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Partial Friend Class dbasendto
	Inherits System.Windows.Forms.Form
	
	Private Sub chkdef_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Val of a non-numeric Tag gives 0, so such a control would act on row 0.
		Dim Index As Short = CShort(Val(eventSender.Tag))
		' Only a tick clears the other nine boxes, so unticking leaves no default. The cleared
		' boxes raise this event again, but as they are unchecked nothing further happens.
		If chkdef(Index).CheckState = 1 Then
			Dim n As Short
			For n = 0 To 9 
				If Not (Index = n) Then chkdef(n).CheckState = 0
			Next 
		End If
	End Sub
	
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		
		' Validate
		For i As Short = 0 To 9
			' A row with a description but no type is rejected, even if it has a program. Focus
			' moves to the empty type box before the message shows.
			If Trim(txtdesc(i).Text) <> "" And Trim(txtftype(i).Text) = "" Then
				txtftype(i).Focus()
				MsgBox("A File Type must be entered")
				Exit Sub
			End If
		Next i
		
		' Build Array
		On Error GoTo exit_app_handler
		Dim sends As String
		sends = ""
		For i As Short = 0 To 9
			' Rows with a blank description are left out without any warning, so clearing the
			' description deletes the entry.
			If Trim(txtdesc(i).Text) <> "" And (Trim(txtftype(i).Text) <> "" Or Trim(txtprog(i).Text) <> "") Then
				' Each row becomes "description,type[+],program;". For example "Text", "txt",
				' ticked, "notepad.exe" gives "Text,txt+,notepad.exe;". The "+" after the type
				' marks the default row.
				sends = sends & Trim(txtdesc(i).Text) & "," & Trim(txtftype(i).Text) & IIf(chkdef(i).CheckState = 1, "+", "") & "," & Trim(txtprog(i).Text) & ";"
			End If
		Next i
		
		Save_Setting("Options", "FileTypes", sends, False, False, False)
		' The same string that was just saved is parsed here, so the stored setting and the
		' in-memory list match.
		sendto_build(sends)
		Dim db As dbadata
		' Forms are matched by Name, so every open dbadata instance rebuilds, not only the first
		' one found.
		For i As Short = 0 To My.Application.OpenForms.Count - 1
			If My.Application.OpenForms.Item(i).Name = "dbadata" Then
				db = My.Application.OpenForms.Item(i)
				db.build_sendto()
			End If
		Next i
		Me.Close()
		Exit Sub
' Any error after validation jumps here and leaves without a message. The form stays open and
' later steps are skipped.
exit_app_handler: 
	End Sub
	
	Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(Val(eventSender.Tag))
		On Error GoTo comsel_error
		dlgOpen.Filter = "Programs (*.exe)|*.exe"
		dlgOpen.FileName = txtprog(Index).Text
		dlgOpen.FilterIndex = 2
		' The dialog result is not checked, so whatever FileName holds afterwards is copied back.
		' It was preset from the row's current text.
		dlgOpen.ShowDialog()
		txtprog(Index).Text = dlgOpen.FileName
' Dialog errors, for example from an unusable preset FileName, are silently ignored.
comsel_error: 
	End Sub
	
	Private Sub dbasendto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		initialise_form(Me, False)
		
		' Load the data from the sendto array
		Dim n As Short
		' The sendto array is read from index 1, while rows run from 0. The handlers are attached
		' here because their declarations have no Handles clause.
		For n = 1 To 10
            AddHandler txtdesc(n - 1).TextChanged, AddressOf txtdesc_TextChanged
			AddHandler txtftype(n - 1).TextChanged, AddressOf txtftype_TextChanged
			AddHandler comsel(n - 1).Click, AddressOf comsel_Click
			AddHandler chkdef(n - 1).CheckStateChanged, AddressOf chkdef_CheckStateChanged
            ' Setting Text raises TextChanged, which already calls SetEnab for this row.
            txtdesc(n - 1).Text = sendto(n).descr
            txtftype(n - 1).Text = sendto(n).fType
            txtprog(n - 1).Text = sendto(n).prog
            chkdef(n - 1).CheckState = IIf(sendto(n).default_Renamed, 1, 0)
            ' This overrides SetEnab using untrimmed lengths, so a description made only of spaces
            ' still enables the box at load.
            chkdef(n - 1).Enabled = Len(sendto(n).descr) > 0 And Len(sendto(n).fType) > 0
		Next n
	End Sub
	Private Sub txtdesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(Val(eventSender.Tag))
		SetEnab(Index)
	End Sub
	
	Private Sub txtftype_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(Val(eventSender.Tag))
		SetEnab(Index)
	End Sub
	Private Sub SetEnab(ByVal index As Short)
		' The values are trimmed, so whitespace-only text counts as empty. The rule is the same
		' one the OK validation uses.
		Dim ena As Boolean = txtdesc(index).Text.Trim <> "" And txtftype(index).Text.Trim <> ""
		chkdef(index).Enabled = ena
	End Sub

    ''' <summary>
    ''' Maps a row index to its control. Any index other than 0 to 8, including negative ones,
    ''' returns row 9.
    ''' </summary>
    Private Function txtdesc(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtdesc_0
            Case 1
                Return _txtdesc_1
            Case 2
                Return _txtdesc_2
            Case 3
                Return _txtdesc_3
            Case 4
                Return _txtdesc_4
            Case 5
                Return _txtdesc_5
            Case 6
                Return _txtdesc_6
            Case 7
                Return _txtdesc_7
            Case 8
                Return _txtdesc_8
            Case Else
                Return _txtdesc_9
        End Select
    End Function

    ''' <summary>
    ''' Same mapping as txtdesc; indexes outside 0 to 8 fall to row 9.
    ''' </summary>
    Private Function txtftype(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtftype_0
            Case 1
                Return _txtftype_1
            Case 2
                Return _txtftype_2
            Case 3
                Return _txtftype_3
            Case 4
                Return _txtftype_4
            Case 5
                Return _txtftype_5
            Case 6
                Return _txtftype_6
            Case 7
                Return _txtftype_7
            Case 8
                Return _txtftype_8
            Case Else
                Return _txtftype_9
        End Select
    End Function

    ''' <summary>
    ''' Program path boxes. This field is optional when saving.
    ''' </summary>
    Private Function txtprog(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtprog_0
            Case 1
                Return _txtprog_1
            Case 2
                Return _txtprog_2
            Case 3
                Return _txtprog_3
            Case 4
                Return _txtprog_4
            Case 5
                Return _txtprog_5
            Case 6
                Return _txtprog_6
            Case 7
                Return _txtprog_7
            Case 8
                Return _txtprog_8
            Case Else
                Return _txtprog_9
        End Select
    End Function

    ''' <summary>
    ''' Default-flag boxes; the Case Else fallback is the same as the others.
    ''' </summary>
    Private Function chkdef(ByVal index As Short) As System.Windows.Forms.CheckBox
        Select Case index
            Case 0
                Return _chkdef_0
            Case 1
                Return _chkdef_1
            Case 2
                Return _chkdef_2
            Case 3
                Return _chkdef_3
            Case 4
                Return _chkdef_4
            Case 5
                Return _chkdef_5
            Case 6
                Return _chkdef_6
            Case 7
                Return _chkdef_7
            Case 8
                Return _chkdef_8
            Case Else
                Return _chkdef_9
        End Select
    End Function

    ''' <summary>
    ''' Browse buttons, whose Tag is read by comsel_Click.
    ''' </summary>
    Private Function comsel(ByVal index As Short) As System.Windows.Forms.Button
        Select Case index
            Case 0
                Return _comsel_0
            Case 1
                Return _comsel_1
            Case 2
                Return _comsel_2
            Case 3
                Return _comsel_3
            Case 4
                Return _comsel_4
            Case 5
                Return _comsel_5
            Case 6
                Return _comsel_6
            Case 7
                Return _comsel_7
            Case 8
                Return _comsel_8
            Case Else
                Return _comsel_9
        End Select
    End Function
End Class
