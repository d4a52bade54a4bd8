' Sizes the main window's toolbar buttons and the sign-on child form, keeps a window-list
' close-button option in step with its menu item, and asks open database windows to refresh their
' mode after a transaction change. set_button_widths reads optmdisize to choose 40- or 20-pixel
' buttons, and reads the toolbar's dock side to choose between per-button widths and one shared
' width. Resize_Signon_Window finds each dbaconnect2 among the form's controls and passes it to
' Signon_Size, which sizes and centres it. mentit and menstate map an index onto fixed menu items.
' SetTransactionMessage matches forms to a database with Object.Equals and calls setmode on each
' match.
Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    Private Sub set_button_widths()
        Dim sz As Short
        ' When optmdisize is 0, buttons are 40 pixels high and GetSize is passed True; any other
        ' value gives 20 pixels and False.
        If optmdisize = 0 Then sz = 40 Else sz = 20
        'check for vertical or horizontal menu
        If ts.Dock = DockStyle.Top Or ts.Dock = DockStyle.Bottom Then
            ' Docked top or bottom: each visible button takes its own width from the buttontag in
            ' its Tag, and hidden buttons are left unchanged.
            For Each b As ToolStripItem In ts.Items
                If b.Visible Then
                    b.Width = (CType(b.Tag, buttontag)).GetSize(optmdisize = 0)
                    b.Height = sz
                End If
            Next
        Else
            ' For any other dock, a first pass finds the widest visible button so the column lines
            ' up; widths 30, 55 and 42 give w = 55.
            Dim w As Short = 0
            For Each b As ToolStripItem In ts.Items
                If b.Visible Then
                    Dim w2 As Short
                    w2 = (CType(b.Tag, buttontag)).GetSize(optmdisize = 0)
                    If w2 > w Then w = w2
                End If
            Next
            'set width in all buttons
            If w > 0 Then
                For Each b As ToolStripItem In ts.Items
                    If b.Visible Then
                        b.Width = w
                        ' The toolstrip may not accept the width, and a mismatch is only written
                        ' to debug output.
                        If b.Width <> w Then
                            Debug.Print(b.Text & " actual=" & b.Width & " set=" & w)
                        End If
                    End If
                    ' In this branch the height is set on hidden items too.
                    b.Height = sz
                Next
            End If
        End If
    End Sub


    Private Sub menbut_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles menbut.CheckStateChanged
        ' Comparing first avoids a save and redraw when menoptx_DropDownOpening sets Checked to
        ' the stored value, since that can also raise CheckStateChanged.
        If menbut.Checked <> opt.WindowListBarCloseButton.value Then
            opt.WindowListBarCloseButton.value = menbut.Checked
            opt.WindowListBarCloseButton.SaveValue("Options")
            redraw_buttons()
        End If
    End Sub
    Private Sub menoptx_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menoptx.DropDownOpening
        menbut.Visible = True
        menbutD.Visible = True
        ' Each time the menu opens, the check mark is reloaded from the stored option.
        menbut.Checked = opt.WindowListBarCloseButton.value
    End Sub
    Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Resize_Signon_Window()
        For Each cchild As System.Windows.Forms.Control In Me.Controls
            If TypeOf (cchild) Is dbaconnect2 Then
                Signon_Size(CType(cchild, System.Windows.Forms.Form))
            End If
        Next
    End Sub

#Disable Warning BC40001 ' Control arrays are not CLS-Compliant.
    Private Sub Signon_Size(ByVal f As Form)
#Enable Warning BC40001 ' Control arrays are not CLS-Compliant.
        Try
            ' The sign-on form is capped at 800x580, and smaller main windows leave a 100-pixel
            ' height and 60-pixel width margin. A 1000x900 main window gives 800x580 at left 100
            ' and top (900-580)/2-20 = 140.
            If Me.Height > 680 Then
                f.Height = 580
            Else
                f.Height = Me.Height - 100
            End If
            If Me.Width > 860 Then
                f.Width = 800
            Else
                f.Width = Me.Width - 60
            End If
            Dim ws = CInt((Me.Width - f.Width) / 2)
            Dim hs = CInt((Me.Height - f.Height) / 2 - 20)
            ' Offsets are kept at 30 or more, so on a 700x600 window the 640x500 form is placed at
            ' 30,30.
            If hs < 30 Then hs = 30
            If ws < 30 Then ws = 30
            If ws > 10 Then f.Left = ws
            If hs > 10 Then f.Top = hs
        Catch ex As Exception
        End Try
    End Sub

#Disable Warning BC40001 ' Control arrays are not CLS-Compliant.
    Private Function mentit(ByVal index As Short) As System.Windows.Forms.ToolStripMenuItem
#Enable Warning BC40001 ' Control arrays are not CLS-Compliant.
        ' Index 0 gives _mentit_0, and every other index, including negative ones, gives
        ' _mentit_1.
        Select Case index
            Case 0
                Return _mentit_0
            Case Else
                Return _mentit_1
        End Select
    End Function

#Disable Warning BC40001 ' Control arrays are not CLS-Compliant.
    Private Function menstate(ByVal index As Short) As System.Windows.Forms.ToolStripMenuItem
#Enable Warning BC40001 ' Control arrays are not CLS-Compliant.
        ' Indexes 0 and 1 map directly, and any other value gives _menstate_2.
        Select Case index
            Case 0
                Return _menstate_0
            Case 1
                Return _menstate_1
            Case Else
                Return _menstate_2
        End Select
    End Function

    Private Sub ManageSessionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensessM.Click
        sess.ManageSessions()
    End Sub


    Friend Sub SetTransactionMessage(ByVal db As AQTDatabase)
        Try
            'Set the Transaction message in DBExplorer dialogs
            For Each dbfrm As dbatab In GetDBExplorerForms()
                ' With Object.Equals, a form whose db is Nothing matches only when db is also
                ' Nothing.
                If Object.Equals(dbfrm.db, db) Then
                    dbfrm.setmode()
                End If
            Next
            For Each sq As dbasql In GetSQLForms()
                If Object.Equals(sq.db, db) Then
                    sq.setmode()
                End If
            Next
            For Each d As dbadata In GetDataForms()
                If Object.Equals(d.db, db) Then
                    d.setmode()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private Delegate Sub dlgCloseForm(f As Form)

    Public Sub Handler_SessionEnding_unused(sender As Object, e As Microsoft.Win32.SessionEndedEventArgs)
        If e.Reason = Microsoft.Win32.SessionEndReasons.Logoff _
            Or Microsoft.Win32.SessionEndReasons.SystemShutdown Then

            If dbug Then mod_trace("System Shutdown detected", "", "", "", "", "", "", "", "")
            ' When no session is open, nothing is saved.
            If AQTSession IsNot Nothing Then
                'save the session status
                sess.SaveSession(AQTSession.sessid, "System Shutdown", False, Nothing)
            End If
        End If
    End Sub
End Class
