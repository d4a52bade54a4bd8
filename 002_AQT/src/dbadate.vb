' Provides a dialog for picking a date, time or timestamp value and returns the formatted text in
' dbadate_result. The caller sets datatype, db, colprecision and indate before showing the form.
' On load, indate is parsed into the month calendar (mc) and time picker (dtp), and the check
' boxes are set from the datatype. Every later change to mc, dtp, txtfrac or a check box re-runs
' format_datetime, which rebuilds txtdate from the controls. OK copies txtdate to dbadate_result
' and Exit sets it to an empty string.
Option Strict Off
Option Explicit On
Friend Class dbadate
    Inherits System.Windows.Forms.Form
    Public datatype As String
    Public db As AQTDatabase
    Public colprecision As Integer
    Public indate As String

    ''' <summary>
    ''' Builds date, time and timestamp values from mc and dtp, then formats the one that datatype
    ''' selects into txtdate. Any error, such as a fraction too large for CInt, goes to the handler
    ''' and leaves txtdate unchanged.
    ''' </summary>
    Public Sub format_datetime()
        On Error GoTo L3

        Dim dateout As Database.date_type
        Dim timeout As Database.time_type
        Dim timestampout As Database.timestamp_type
        Dim framely As Boolean
        Dim second_length As Short
        dateout = New Database.date_type
        timeout = New Database.time_type
        timestampout = New Database.timestamp_type
        dateout.yy = CShort(Me.mc.SelectionStart.Year)
        dateout.mm = CShort(Me.mc.SelectionStart.Month)
        dateout.dd = CShort(Me.mc.SelectionStart.Day)
        timeout.hh = CShort(Me.dtp.Value.Hour)
        timeout.nn = CShort(Me.dtp.Value.Minute)
        timeout.ss = CShort(Me.dtp.Value.Second)
        timestampout.yy = CShort(Me.mc.SelectionStart.Year)
        timestampout.mm = CShort(Me.mc.SelectionStart.Month)
        timestampout.dd = CShort(Me.mc.SelectionStart.Day)
        ' The timestamp only takes the picker's hours, minutes and seconds when the time box is
        ' checked.
        If chktime.CheckState = System.Windows.Forms.CheckState.Checked Then
            timestampout.hh = timeout.hh
            timestampout.nn = timeout.nn
            timestampout.ss = timeout.ss
        End If

        If chkfrac.CheckState = System.Windows.Forms.CheckState.Checked And Me.txtfrac.Text <> "" Then
            timestampout.fraction = CInt(Strings.Left(Me.txtfrac.Text, 10))
            second_length = CShort(Len(Me.txtfrac.Text))
        Else
            second_length = 0
        End If
        second_length = 0
        ' The fraction is appended as text after formatting, so "123456" gives a suffix of
        ' ".123456" whatever format_timestamp produces.
        framely = chkfrac.CheckState = System.Windows.Forms.CheckState.Checked And Me.txtfrac.Text <> ""
        Select Case LCase(datatype)
            Case "s"
                txtdate.Text = format_timestamp(timestampout, True, colprecision, second_length, 0, db, framely)
            Case "t"
                txtdate.Text = format_time(timeout, True, db)
            Case "d"
                txtdate.Text = format_date(dateout, True, db)
        End Select
        If framely Then
            txtdate.Text = txtdate.Text & "." & txtfrac.Text
        End If
        Exit Sub
L3:
        Call err_msg_simple("format_datetime", Err.Description, "")

    End Sub


    Private Sub chkdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdate.CheckStateChanged
        Call format_datetime()
    End Sub

    Private Sub chkfrac_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkfrac.CheckStateChanged
        Call format_datetime()
    End Sub

    Private Sub chktime_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktime.CheckStateChanged
        ' Clearing the time box also clears the fraction box, because a fraction has no meaning
        ' without a time.
        If Me.chktime.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Me.chkfrac.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Call format_datetime()
    End Sub


    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        dbadate_result = ""
        Me.Close()
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        dbadate_result = Me.txtdate.Text
        Me.Close()
    End Sub


    ''' <summary>
    ''' Splits indate into its parts and loads them into the controls. It then sets the check boxes,
    ''' whose change events call format_datetime to fill txtdate.
    ''' </summary>
    Private Sub dbadate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L13

        Dim indatetime As Date
        Dim framely As Boolean
        Dim delimloc As Short
        Call initialise_form(Me, False)
        Me.txtfrac.Text = "000000"
        Select Case LCase(datatype)
            Case "s"
                ' Only a timestamp longer than 19 characters can carry a fraction. For example,
                ' "2020-01-15 10:30:00.123456" puts "123456" in txtfrac and leaves "2020-01-15
                ' 10:30:00". This split must happen before the dot-to-colon replacement below, or
                ' the fraction's dot would be replaced too.
                If Len(indate) > 19 Then
                    delimloc = CShort(InStrRev(indate, "."))
                    If delimloc > 0 Then
                        Me.txtfrac.Text = Mid(indate, delimloc + 1)
                        indate = strLeft(indate, delimloc - 1)
                    End If
                Else
                    Me.txtfrac.Text = ""
                End If
                If Not (db Is Nothing) Then
                    ' With a "-" delimiter, character 11 becomes a space, so "2020-01-15-10.30.00"
                    ' becomes "2020-01-15 10.30.00". The next step then turns it into "2020-01-15
                    ' 10:30:00".
                    If db.tsdelim = "-" And Len(indate) > 11 Then
                        Mid(indate, 11, 1) = " "
                    End If
                End If
        End Select
        If LCase(datatype) = "s" Or LCase(datatype) = "t" Then
            indate = Replace(indate, ".", ":")
        End If
        ' Text that cannot be parsed falls back to the current date and time.
        If IsDate(indate) Then
            indatetime = CDate(indate)
        Else
            indatetime = Now
        End If
        Call Me.mc.SetDate(indatetime)
        If LCase(datatype) = "t" Then
            ' A time-only value is placed on today's date so it can be parsed. If parsing fails,
            ' the error is skipped and dtp takes the time from the earlier value.
            On Error Resume Next
            indatetime = CDate(Now.ToString("yyyy-MM-dd ") & indate)
            Me.dtp.Value = DateTime.Parse(indatetime.ToLongTimeString)
            On Error GoTo L13
        Else
            Me.dtp.Value = indatetime
        End If


        If Not db Is Nothing Then
            Select Case db.aqt_type
                Case "A"
                    framely = False
                Case "O"
                    ' For this database type, the fraction box starts checked only when the column
                    ' precision exceeds 19.
                    framely = colprecision > 19
                Case Else
                    framely = True
            End Select
        Else
            framely = True
        End If


        Select Case LCase(datatype)
            Case "s", "timestamp", "datetime"
                chkdate.Checked = True
                chktime.Checked = True
                chkfrac.Checked = framely
            Case "t", "time"
                chkdate.Checked = False
                chktime.Checked = True
                chkfrac.CheckState = System.Windows.Forms.CheckState.Unchecked
            Case "d", "date"
                chkdate.Checked = True
                chktime.Checked = False
                chkfrac.CheckState = System.Windows.Forms.CheckState.Unchecked
        End Select

        ' Each frame's enabled state comes from its check box, as set in the step above.
        fpdate.Enabled = Me.chkdate.Checked
        fptime.Enabled = Me.chktime.Checked
        fpfrac.Enabled = Me.chkfrac.Checked
        Exit Sub
L13:
        Call err_msg_simple("dbadate_Load", Err.Description, "")

    End Sub

    Private Sub txtfrac_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfrac.TextChanged
        Call format_datetime()
    End Sub


    Private Sub dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtp.ValueChanged
        Call format_datetime()
    End Sub

    Private Sub mc_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mc.DateChanged
        Call format_datetime()
    End Sub
End Class
