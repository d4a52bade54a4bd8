' A search dialog that shares its state with the caller through module-level variables. On load it
' fills two combo boxes from the saved lists and checks the radio button for the current search
' style. When the form closes, datasearch_return tells the caller what happened: 0 for cancel or
' closing the window, 1 for OK with the trimmed terms saved, 2 for show all.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dbadatafind
	Inherits System.Windows.Forms.Form
	
	
	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
       
		Me.Close()
		
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		
        datasearch_string = VB.Trim(cmbsearch.Text)
        datasearch2_string = VB.Trim(cmbsearch2.Text)
		
		datasearch_return = 1
		set_list_value(datasearch_string, savefind1, 20)
		set_list_value(datasearch2_string, savefind2, 20)
		Me.Close()
		
	End Sub
	
	Private Sub comshowall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comshowall.Click
		
		datasearch_return = 2
		Me.Close()
		
	End Sub
	
	Private Sub dbadatafind_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
        On Error Resume Next
        cmbsearch.Focus()

    End Sub
	
	Private Sub dbadatafind_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

        
        Call initialise_form(Me, False)
        cmbsearch.Text = datasearch_string
        cmbsearch2.Text = datasearch2_string
        ' Reset here so that any close without OK or Show All reports 0.
        datasearch_return = 0
        ' Setting Checked raises CheckedChanged, which sets the labels and enables the second term
        ' for the loaded style.
        optsearch(datasearch_style).Checked = True
        Call load_combo_from_coll(cmbsearch, savefind1)
        Call load_combo_from_coll(cmbsearch2, savefind2)
        cmbsearch.Focus()
        Catch ex As Exception


        End Try
    End Sub


    Private Sub optsearch_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optsearch_0.CheckedChanged, _optsearch_2.CheckedChanged, _optsearch_1.CheckedChanged
        ' Both the button losing its check and the one gaining it raise this event, so only the
        ' newly checked one acts.
        If eventSender.Checked Then
            Dim temp As Short = Val(eventSender.tag)
            ' The setting is written only when the style really changes, so the check made at load
            ' does not save it again.
            If datasearch_style <> temp Then
                Save_Setting("Options", "searchstyle", CStr(temp), False, False, False)
            End If
            datasearch_style = temp
            If datasearch_style = 0 Then
                Label1.Text = "Find cells that contain"
            Else
                Label1.Text = "Find rows that contain"
            End If
            ' Style 0 searches single cells, so it takes no second term.
            Label2.Enabled = datasearch_style > 0
            cmbsearch2.Enabled = datasearch_style > 0

        End If
    End Sub

    Private Function optsearch(Index As Short) As System.Windows.Forms.RadioButton
        Select Case Index
            Case 0
                Return Me._optsearch_0
            Case 1
                Return Me._optsearch_1
            ' Any index other than 0 or 1 selects the third button.
            Case Else
                Return Me._optsearch_2
        End Select
    End Function

End Class
