''' <summary>
''' A dialog that lets the user tick which columns of a table make up its unique key. The choice is
''' stored in slot 3 of the shared index arrays (indname, indnum, index_tabname, index_dbname,
''' indunique), and dbapk_return is set. The caller fills db, Tname and the flags before showing the
''' form. Load lists the columns from get_colinfo and re-ticks an earlier slot-3 choice for the same
''' table. OK may also save the key through pk_remove and pk_add.
''' </summary>
Friend Class dbapk
	Inherits System.Windows.Forms.Form
	Public db As AQTDatabase
	Public Tname As String 'name of table
	Public called_by_data As Boolean 'called by the show data function
	Public ask_to_save_pk As Boolean
	Public auto_save_pk As Boolean
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		On Error GoTo err_handler
		Dim ans_user, k As Short
        Dim password As String = ""
		ans_user = 0
		For k = 0 To chkcol.Items.Count - 1
            If chkcol.GetItemChecked(k) Then
                ans_user = ans_user + 1
                ' Names are stored from position 1, so the first ticked column goes to indname(3,
                ' 1) and ans_user ends as the count.
                indname(3, ans_user) = VB6GetItemString(chkcol, k)
                If ans_user = 40 Then Exit For 'truncate extra columns silently....
            End If
		Next 
		If ans_user = 0 Then
			MsgBox("You have not selected any columns")
			Exit Sub
		End If
		Tname = clean_text3(Tname, 0, False)
		indnum(3) = ans_user
		index_tabname(3) = Tname
		index_dbname(3) = db.name
		indunique(3) = False
		' Load resets this to False, so closing by Cancel or with nothing ticked leaves it False.
		dbapk_return = True
		If auto_save_pk Then 'save the keys in PRIMARY KEYS table for future use
			GoTo save_pk
		Else
			If ask_to_save_pk Then 'User wished to be asked before saving the keys
				If MsgBox("Do you want AQT to remember these columns as the Unique Key of this table?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then GoTo save_pk
			End If
		End If
		GoTo close_form
save_pk: 
		' Any key already stored for the table is removed first, so pk_add replaces it instead of
		' adding beside it.
		If pk_get(db, Tname, db.logon_database, password) Then
			pk_remove(db, Tname, db.logon_database)
		End If
		' The 3 names the index slot just filled above.
		pk_add(db, Tname, db.logon_database, 3)
close_form: 
		Me.Close()
		Exit Sub
		
err_handler: 
		err_msg_simple("comok_Click", Err.Description, "")
	End Sub
	
	Private Sub dbapk_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo err_handler
		Dim v As Short
		Dim w, loop1, colnum As Short
		Dim msg As String
		initialise_form(Me, False)
		Me.Text = "Specify Key for " & Strings.Left(Tname, 50)
		If called_by_data Then
			Label1.Text = "In order to edit " & Tname & " you must specify the unique columns"
		Else
			msg = Tname
			' A name starting with "(" is shown as a query; a 100-character name shows its first
			' 80 characters plus "...)".
			If Strings.Left(Tname, 1) = "(" Then msg = "query " & Strings.Left(Tname, 80) & IIf(Len(Tname) > 80, "...)", "")
			Label1.Text = "Specify the unique columns for " & msg
		End If
		chkcol.Items.Clear()
		dbapk_return = False 
        
		w = get_colinfo(db, Tname, "", "", "", "", "", ToolStripStatusLabel1, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
		' A result of 0 means the column lookup failed, so the list stays empty.
		If w = 0 Then Exit Sub
		If tabinfo(w).cols.Count = 0 Then
            MsgBox("Warning: unable to find the columns for your table. Reason=" & colinfo_err)
            Exit Sub
        End If
		colnum = 0
		For Each col As column_type In tabinfo(w).cols
			colnum = colnum + 1
			chkcol.Items.Add(col.Name)
			' colnum - 1 is the zero-based index of the item just added.
			chkcol.SetItemChecked(colnum - 1, False)
		Next


		' Both comparisons ignore case, so a previous selection is restored only when both table
		' and database match.
		If StrComp(Tname, index_tabname(3), CompareMethod.Text) = 0 And StrComp(db.name, index_dbname(3), CompareMethod.Text) = 0 Then 'if existing setting, show it
			For loop1 = 1 To indnum(3)
				For v = 0 To chkcol.Items.Count - 1
					If indname(3, loop1) = VB6GetItemString(chkcol, v) Then
						chkcol.SetItemChecked(v, True)
						Exit For
					End If
				Next v
			Next loop1
		End If
		Exit Sub
		
err_handler: 
		err_msg_simple("Form_Load", Err.Description, "")
	End Sub
	
	Private Sub statmsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.Click
		' Only status texts longer than 30 characters open in a message box.
		If Len(ToolStripStatusLabel1.Text) > 30 Then msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
	End Sub
	
	Private Sub statmsg_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles statmsg.ItemClicked
		
	End Sub
End Class
