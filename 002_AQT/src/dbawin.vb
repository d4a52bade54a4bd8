' A dialog that lists the MDI children of dbamdi in a checked list, then either tiles or closes
' the ones the user ticks, depending on Mode. Load fills lstwin and form_array in the same order,
' so list index K and form_array(K) refer to the same window. The selection buttons and the
' database combo change only check marks, through that shared index. Mode and f must be set before
' the form is shown, because Load reads them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Xceed
Imports Xceed.Shared
Imports Xceed.Grid
Imports Xceed.Grid.Reporting
Friend Class dbawin
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Parallel to the lstwin items. It is filled once in Load and read by index in every other
    ''' handler.
    ''' </summary>
    Private form_array() As Form
    ''' <summary>
    ''' This window is ticked when the list loads, and comseldataX leaves it unticked.
    ''' </summary>
    Public f As Form
    ''' <summary>
    ''' Filled by comok only when Mode is not "tile". The caller must close these windows after the
    ''' dialog returns.
    ''' </summary>
    Public closeforms As New List(Of Form)
    ''' <summary>
    ''' Passed to LayoutMdi. As MdiLayout values, 0 is Cascade, 1 TileHorizontal and 2 TileVertical.
    ''' It stays 0 unless an option button fires.
    ''' </summary>
    Private tilemode As Short
	''' <summary>
	''' Load and comok test this for "tile". Any other value gives close behaviour on OK.
	''' </summary>
	Public Mode As String
	
	''' <summary>
	''' Replaces the whole selection rather than adding to it. For example, index 1 ticks every
	''' window named dbasql and unticks all others. An index outside 0 to 3 leaves F_type empty, so
	''' nothing named dbatab, dbasql, dbadata or dbagui stays ticked.
	''' </summary>
	Private Sub SelectFormType(ByVal index As Integer)

		On Error GoTo errhand
		
        Dim L As Short
        Dim F_type As String = ""
        
        Select Case index
            Case 0
                F_type = "dbatab"
            Case 1
                F_type = "dbasql"
            Case 2
                F_type = "dbadata"
            Case 3
                F_type = "dbagui"
        End Select

        For L = 0 To lstwin.Items.Count - 1
            If Not form_array(L) Is Nothing Then
                lstwin.SetItemChecked(L, form_array(L).Name = F_type)
            End If
        Next
		
		Exit Sub
errhand: 
		err_msg_simple("comalld", Err.Description)
	End Sub
	
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		On Error GoTo errhand
        Dim K As Short
        Dim focusform As Form = Nothing

        ' Tile mode acts on the windows immediately. Close mode only records which windows to
        ' close.
        Dim tileit As Boolean = Mode = "tile"

        For K = 0 To lstwin.Items.Count - 1
            If Not form_array(K) Is Nothing Then
                If Not lstwin.GetItemChecked(K) Then
                    ' In tile mode, windows left unticked are minimised so they stay out of the
                    ' layout.
                    If tileit Then
                        form_array(K).WindowState = System.Windows.Forms.FormWindowState.Minimized
                    Else
                        If focusform Is Nothing Then
                            focusform = form_array(K)
                        End If
                        If form_array(K).Name = "dbasql" Then 'only want to minimise sql windows
                            form_array(K).WindowState = System.Windows.Forms.FormWindowState.Minimized
                        End If
                    End If
                Else
                    ' Ticked windows are restored before LayoutMdi runs. The last ticked window
                    ' becomes focusform.
                    If tileit Then
                        form_array(K).WindowState = System.Windows.Forms.FormWindowState.Normal
                        focusform = form_array(K)
                    Else
                        ' The caller closes these once the dialog has returned: under Mono a window
                        ' that this modal dialog has disabled ignores Close.
                        closeforms.Add(form_array(K))
                    End If
                End If
            End If
        Next

        ' The layout runs once, after every window's state has been set.
        If tileit Then
            dbamdi.LayoutMdi(tilemode)
        End If
		
		Me.Close()
		
		Exit Sub
errhand: 
		MsgBox("Error at comok_click: " & Err.Description)
	End Sub
	
	Private Sub dbawin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo format_error
        Dim k As Short
        Dim next_index As Short
        initialise_form(Me)
        ' ReDim to Length gives Length+1 slots. The last slot is never filled, and every loop
        ' stops at the list count minus one.
        ReDim form_array(dbamdi.MdiChildren.Length)

        Select Case Mode
            Case "tile"
                Me.Text = "Tile Selected Windows"
                Label1.Text = "This window allows you to Tile particular windows. The others will be minimised."
                FramePlus1.Visible = True
            Case "close"
                Me.Text = "Close Selected Windows"
                Label1.Text = "Select the Windows you wish to close"
        End Select

        ' This line decides the frame's visibility for every Mode, including values the Select
        ' does not handle.
        FramePlus1.Visible = (Mode = "tile")

        lstwin.Items.Clear()
        next_index = -1
        next_index = 0
        For Each cc As Form In dbamdi.MdiChildren
            ' k records the child currently being added, so the error handler can report which one
            ' failed.
            k = next_index
            lstwin.Items.Add(cc.Text)
            form_array(next_index) = cc
            If Not f Is Nothing Then
                ' Matches f by window handle, so only that exact window starts ticked.
                If cc.Handle.ToInt32 = f.Handle.ToInt32 Then
                    lstwin.SetItemChecked(lstwin.Items.Count() - 1, True)
                End If
            End If
            next_index = next_index + 1
        Next

        ' Fills cmbdbs. Its selection later drives cmbdbs_SelectedIndexChanged.
        load_cmbdbs(cmbdbs, Nothing)

        Exit Sub
format_error:
        MsgBox("Error loading info: " & Err.Description)
        ' Extra detail is shown only when philc is set. It uses k from the iteration that failed.
        If philc Then
            MsgBox("Form name is: " & dbamdi.MdiChildren(k).Name)
        End If
    End Sub

    Private Sub _comall_0_Click(sender As Object, e As EventArgs) Handles _comall_0.Click
        Dim l As Short

        For l = 0 To lstwin.Items.Count() - 1
            lstwin.SetItemChecked(l, True)
        Next

    End Sub

    Private Sub _comall_1_Click(sender As Object, e As EventArgs) Handles _comall_1.Click
        Dim l As Short

        For l = 0 To lstwin.Items.Count() - 1
            lstwin.SetItemChecked(l, False)
        Next
    End Sub

    Private Sub _comalld_0_Click(sender As Object, e As EventArgs) Handles _comalld_0.Click
        SelectFormType(0)
    End Sub


    Private Sub _comalld_1_Click(sender As Object, e As EventArgs) Handles _comalld_1.Click
        SelectFormType(1)
    End Sub

    Private Sub _comalld_2_Click(sender As Object, e As EventArgs) Handles _comalld_2.Click
        SelectFormType(2)
    End Sub

    Private Sub _opttile_0_CheckedChanged(sender As Object, e As EventArgs) Handles _opttile_0.CheckedChanged
        tilemode = 0
    End Sub

    Private Sub _opttile_1_CheckedChanged(sender As Object, e As EventArgs) Handles _opttile_1.CheckedChanged
        tilemode = 1
    End Sub

    Private Sub _opttile_2_CheckedChanged(sender As Object, e As EventArgs) Handles _opttile_2.CheckedChanged
        tilemode = 2
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SelectFormType(3)
    End Sub

    Private Sub cmbdbs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbdbs.SelectedIndexChanged
        ' Any exception is swallowed. Windows checked before the failure keep their new marks, and
        ' the rest keep their old ones.
        Try
            Dim dbname As String = cmbdbs.Text
            Dim adb As AQTDatabase
            Dim doit As Boolean
            Dim frm As Form

            ' Each combo entry is expected to carry its AQTDatabase in Data.
            Dim li As ListItemObj = cmbdbs.SelectedItem
            adb = li.Data

            ' Ticks each window bound to the chosen database and unticks every other window.
            ' Window types not tested below always end up unticked.
            For l As Short = 0 To lstwin.Items.Count() - 1
                If Not form_array(l) Is Nothing Then
                    doit = False
                    frm = form_array(l)
                    If TypeOf frm Is dbachart Then
                        doit = Object.Equals(CType(frm, dbachart).db, adb)
                    ElseIf TypeOf frm Is dbadata Then
                        doit = Object.Equals(CType(frm, dbadata).db, adb)
                    ElseIf TypeOf frm Is dbasql Then
                        doit = Object.Equals(CType(frm, dbasql).db, adb)
                    ElseIf TypeOf frm Is dbagui Then
                        doit = Object.Equals(CType(frm, dbagui).db, adb)
                    ElseIf TypeOf frm Is admmon Then
                        doit = Object.Equals(CType(frm, admmon).db, adb)
                    ElseIf TypeOf frm Is dbatab Then
                        doit = Object.Equals(CType(frm, dbatab).db, adb)
                    End If
                    lstwin.SetItemChecked(l, doit)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub comseldataX_Click(sender As Object, e As EventArgs) Handles comseldataX.Click
        On Error GoTo errhand
        Dim l As Short

        ' Ticks every dbadata window except f and unticks every other window. For example, with
        ' three dbadata windows where one is f, two end up ticked.
        For l = 0 To lstwin.Items.Count() - 1
            If Not form_array(l) Is Nothing Then
                If form_array(l).Name = "dbadata" Then
                    lstwin.SetItemChecked(l, Not Object.Equals(form_array(l), f))
                Else
                    lstwin.SetItemChecked(l, False)
                End If
            End If
        Next
        Exit Sub
errhand:
        err_msg_simple("comseldataX", Err.Description, "")
    End Sub

End Class
