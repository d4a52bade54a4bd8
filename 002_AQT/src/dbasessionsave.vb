''' <summary>
''' A dialog that asks whether to save the current session, optionally as part of exiting AQT. The
''' caller sets ShowExitOption and showfull before showing it, then reads SaveSession, CloseAQT,
''' SessionName and SessionDesc after it closes. Load clears those results and picks a compact or
''' expanded layout through ShowMoreLess, which calls setcaptions to relabel the buttons and line
''' them up from the right edge with setpos. The Save button checks the name against sess only when
''' rb1 is checked and the expanded panel is showing.
''' </summary>
Public Class dbasessionsave
    Public ShowExitOption As Boolean
    'set when called to show exit option. 
    Public showfull As Boolean
    'Set to show detail at startup
    Public SessionName As String
    Public SessionDesc As String
    Public CloseAQT As Boolean
    Public SaveSession As Boolean
    ''' <summary>
    ''' Records which layout is currently shown; btnsave_Click reads it so that the typed name is
    ''' taken only when Panel3 is visible.
    ''' </summary>
    Dim showmorepanel As Boolean
    Private Sub dbasessionsave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnnosave.Visible = ShowExitOption
        Label2.Text = "Click Save to save your session"
        If ShowExitOption Then
            Label2.Text = Label2.Text & " and exit AQT, or Close to return to AQT"
        End If
        If SessionOpenClose = False Then
            'do not allow an option of temp or permanent session save. 
            rb1.Checked = True
            rb0.Enabled = False
        End If
        SaveSession = False
        SessionName = ""
        SessionDesc = ""
        ' The layout is expanded unless the exit option is shown without showfull: for example,
        ' ShowExitOption True with showfull False gives the compact Yes/No form, while
        ' ShowExitOption False always gives the expanded form.
        ShowMoreLess(ShowExitOption = False Or showfull = True)
    End Sub
    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        Try

            ' In the compact form, or when rb1 is unchecked, SessionName is blanked, so the caller
            ' still gets SaveSession True but with no name.
            If rb1.Checked = True And showmorepanel = True Then
                SessionName = txtsessname.Text
                SessionDesc = txtdesc.Text
                If SessionName = "" Then
                    MsgBox("Enter a Session Name")
                    txtsessname.Select()
                    Exit Sub
                End If
                If sess.IsSystemSession(SessionName) Then
                    MsgBox(sess.sysmsg())
                    txtsessname.Select()
                    Exit Sub
                End If
                If sess.SessionExists(SessionName) Then
                    ' Answering anything but Yes leaves the dialog open with SaveSession still
                    ' False.
                    If MsgBox("Session " & SessionName & " already exists. Replace it?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
                End If
            Else
                SessionName = ""
                'session not saved unless user overrides this
            End If
            SaveSession = True
            CloseAQT = True
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Wired to btnno (Close/No), so it returns to AQT without saving or exiting.
    ''' </summary>
    Private Sub btnnosave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnno.Click
        Try
            CloseAQT = False
            SaveSession = False
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnmore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmore.Click
        Try
            ' Toggles between the compact and expanded layouts.
            ShowMoreLess(showmorepanel = False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The compact branch shrinks the form, moves PictureBox1 to the top and makes Label4 a direct
    ''' child of the form so it stays visible while Panel3 is hidden.
    ''' </summary>
    Private Sub ShowMoreLess(ByVal showmore As Object)
        Try
            Dim lastrightpos As Integer
            If showmore Then
                Me.Height = 268
                Me.Width = 556
            Else
                Me.Height = 150
                Me.Width = 400
                PictureBox1.Top = 15
                lastrightpos = PictureBox1.Left + PictureBox1.Width
                Label4.Height = 70
                Label4.Left = 80
                Label4.Parent = Me
            End If
            setcaptions(showmore)
            PictureBox1.Visible = Not showmore
            Label4.Visible = Not showmore
            Panel3.Visible = showmore
            showmorepanel = showmore

        Catch ex As Exception

        End Try
    End Sub
     
    Private Sub rb1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb0.CheckedChanged, rb1.CheckedChanged
        ' The name and description fields can only be edited while rb1 is checked.
        Panel1.Enabled = rb1.Checked
        setcaptions(True)
    End Sub
    Private Sub setcaptions(ByVal showmore As Boolean)
        Try
            Dim hrightx As Integer
            Dim spc As Integer = 10
            If showmore = True Then
                btnsave.Text = "&Save"
                btnno.Text = "&Close"
            Else
                btnsave.Text = "&Yes"
                btnno.Text = "&No"
                btnmore.Text = "&More..."
            End If
            btnhelp.Visible = showmore
            ' The running position starts 20 pixels in from the form's right edge. For example,
            ' with Width 556, hrightx is 546, and a 75-pixel-wide button then gets Left 461.
            hrightx = Me.Width - spc - 10
            If showmore Then
                setpos(btnhelp, hrightx)
            End If

            If ShowExitOption = True And showfull = False And showmore = False Then
                setpos(btnmore, hrightx)
                btnmore.Visible = True
            Else
                btnmore.Visible = False
            End If
            If ShowExitOption Then
                setpos(btnnosave, hrightx)
            End If
            setpos(btnno, hrightx)
            setpos(btnsave, hrightx)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Because pos is ByRef, each call moves the shared position left by the button's width plus
    ''' 10, so buttons are laid out right to left in call order.
    ''' </summary>
    Private Sub setpos(ByVal btn As System.Windows.Forms.Button, ByRef pos As Integer)
        Dim spc = 10
        pos = pos - btn.Width - spc
        btn.Left = pos
    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        Dim hlpindex As Integer
        hlpindex = 2401
        show_help(hlpindex, Me)
    End Sub

    ''' <summary>
    ''' Exit without saving: AQT closes, but no session is stored.
    ''' </summary>
    Private Sub btnnosave_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnosave.Click
        SaveSession = False
        CloseAQT = True
        Me.Close()
    End Sub

    Private Sub dbasessionsave_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F1 opens the same help topic as the Help button.
            If e.KeyCode = Keys.F1 Then
                btnhelp_Click(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
