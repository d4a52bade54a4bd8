' Shows one column value of a table row in a large text box for viewing or editing, with a side
' list of candidate values the user can pick from. On Load, the form fills its title and status
' bar, builds the toolbar, and loads the text through the reload handler. That handler also sets
' ReadOnly from locked, which Activated then reads to show or hide the editing controls. The value
' comes in through the shared dbarowcol_val and goes back through it on Return, together with
' dbarowcol_return. Line feeds are converted to CRLF for display and converted back on the way
' out.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Friend Class dbarowcol
	Inherits System.Windows.Forms.Form

    Dim fload As Boolean
    Public db As AQTDatabase
	Public tabname As String
	Public colname As String
	Public coltypef As String

	Public coldesc As String
	Public rownum As Short '=0
	Public coltype As Short
	''' <summary>
	''' Besides driving the length check in txtvalue_TextChanged, this code is passed to get_vals
	''' and get_vals_extended.
	''' </summary>
	Public coltypec As String 'C for chars, F for floats, D for dates
	Public locked As Boolean
	''' <summary>
	''' Maximum character length for "C" columns; 0 turns the red over-length warning off.
	''' </summary>
	Public collen As Integer

    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' Only sets the shared abort flag; comabort itself is also handed to get_vals and
        ' get_vals_extended.
        abort = True
    End Sub
	
	
	Private Sub comex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comex.Click
        get_vals_extended(db, colname, lstvals, _statmsg_Panel1, comabort, tabname, Me, Nothing, coltypec, Nothing)
	End Sub
	
     Private Sub comreturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comreturn.Click
        ' Undoes the conversion made in menreload, so "a" LF "b" shown as "a" CRLF "b" goes back
        ' as "a" LF "b"; new lines the user typed also become bare LF.
        dbarowcol_return = True
        If have_replaced_LF_with_CRLF Then
            dbarowcol_val = Replace(txtvalue.Text, vbCrLf, vbLf)
        Else
            dbarowcol_val = txtvalue.Text
        End If
        Me.Close()
    End Sub

    Private Sub comvals_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comvals.Click

        Dim q As QTab
        Dim qb As aqtQB
        Dim ds, fk As String
        ' With the foreign-key option on, a throwaway query builder looks up the column's foreign
        ' key; when fk comes back non-empty, values are listed from fk with ds in the column
        ' position and colname as the last argument, instead of from this table.
        If opt.UseFKsInTableEdit(db) Then
            ds = ""
            fk = ""
            qb = New aqtQB
            q = qb.AddTable(db, tabname, True)
            GetFKForColumn(db, q, colname, fk, ds)
            If fk <> "" Then
                'if there, overwrite colname
                Call get_vals(db, ds, lstvals, _statmsg_Panel1, comabort, fk, "", 500, coltypec, Nothing, True, colname)
                ' Returns here without the DoResizeH call that the plain path makes.
                Exit Sub
            End If
        End If

        get_vals(db, colname, lstvals, _statmsg_Panel1, comabort, tabname, "", 500, coltypec, Nothing, False, "")

        DoResizeH()

    End Sub

    Private Sub dbarowcol_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' Toolbar items are looked up by name, so a missing item would raise; errors are skipped
        ' so the rest of the layout is still applied.
        On Error Resume Next

        ' ReadOnly was set from locked by menreload, which Load runs before the form is activated.
        If txtvalue.ReadOnly = False Then
            sc.Panel2Collapsed = False
            comvals.Visible = True
            comex.Visible = True
            comabort.Visible = True
            menpaste.Enabled = True
            mencut.Enabled = True
            menreload.Enabled = True
            ts.Items.Item("cut").Enabled = True
            ts.Items.Item("paste").Enabled = True
        Else
            sc.Panel2Collapsed = True
            comvals.Visible = False
            comex.Visible = False
            comabort.Visible = False
            menpaste.Enabled = False
            mencut.Enabled = False
            menreload.Enabled = False
            ts.Items.Item("cut").Enabled = False
            ts.Items.Item("paste").Enabled = False
        End If
        lstvals.Text = ""
        menFindNext.Enabled = False
        ts.Items.Item("findnext").Enabled = False

        DoResize()
    End Sub
    
	Private Sub dbarowcol_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo Err_
		
		lstvals.Text = ""
		lstvals.Items.Clear()
        Dim s As String

        fload = True

        initialise_form(Me, False)

		Me.Text = "Extended edit for column " & colname
		statcol.Items(0).Text = colname
		statcol.Items(1).Text = coltypef
		statcol.Items(2).Text = coldesc
		
        s = "cut,copy,paste,find,findnext,,refresh,,fontbig,fontsmall"
        ts.ImageList = dbamdi.imglAQT
        setup_toolbar_ts(ts, "save", s, 0)
		
		' Loading through the reload handler gives the first display and the Refresh button the
		' same line-ending handling and ReadOnly setup.
		menreload_Click(menreload, New System.EventArgs())
		
		'disable Pick values button if tab is choose table
        comvals.Enabled = Len(tabname) > 0 And Strings.Left(tabname, 1) <> "("
		comex.Enabled = comvals.Enabled
		
		
		
		
		fload = False
		
		Exit Sub
Err_: 
		Call err_msg_simple("rowcol_Load", Err.Description, "")
		
	End Sub
	
	''' <summary>
	''' Replaces the current selection with pstring and puts the caret after it: for "abcdef" with
	''' SelectionStart 2 and SelectionLength 2, pasting "XY" keeps Left 2 "ab" and Mid from 5 "ef",
	''' giving "abXYef" with the caret at 4.
	''' </summary>
	Sub do_paste(ByRef pstring As String)
		
		Dim cp As Integer
		
		Dim a As String
        a = ""
		
		cp = txtvalue.SelectionStart 'cursor position
		
		txtvalue.Text = Strings.Left(txtvalue.Text, cp) & a & pstring & Mid(txtvalue.Text, cp + txtvalue.SelectionLength + 1)
		txtvalue.SelectionStart = cp + Len(pstring)
        txtvalue.SelectionLength = 0
		
		
	End Sub
	
    Private Sub dbarowcol_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        DoResize()
	End Sub
    Private Sub DoResize()
        ' Places the Return button's left edge 50 pixels left of the middle of Panel1.
        comreturn.Left = sc.Panel1.Width / 2 - 50
        If Not sc.Panel2Collapsed Then
            ' The text box matches the list height only while the list panel is showing.
            txtvalue.Height = lstvals.Height
            comvals.Left = sc.Left + sc.Panel2.Left + 10
            comex.Left = comvals.Left + comvals.Width + 10
        End If
        DoResizeH()
    End Sub
    ''' <summary>
    ''' Stretches the split container down to the top of the bottom panel, for example pnlbot.Top
    ''' 400 and sc.Top 30 give 370. Heights of 50 or less are ignored, so a very small form does not
    ''' squash the container.
    ''' </summary>
    Sub DoResizeH()
        Dim nh As Integer
        nh = pnlbot.Top - sc.Top
        If nh > 50 Then
            sc.Height = nh
        End If
    End Sub
	
	
	Private Sub lstvals_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstvals.SelectedIndexChanged

        Dim fixed_length As Short
        On Error GoTo err_
        ' A read-only value is never overwritten from the list, though the from-list flag is still
        ' set.
        If txtvalue.ReadOnly = False Then
            txtvalue.Text = lstvals.Text

            ' With quoting on, the picked value is formatted as a literal for coltype; otherwise
            ' only the "(blank)" marker is mapped to an empty string.
            If quotestrings = True Then
                fixed_length = 0
                txtvalue.Text = format_literal(db, lstvals.Text, coltype, fixed_length, False, False, False, "", False)
            Else
                If lstvals.Text = "(blank)" Then
                    txtvalue.Text = ""
                End If
            End If
        End If

        ' Setting txtvalue.Text above fires TextChanged, which clears this flag; setting it here
        ' afterwards leaves it True after a pick.
        dbarowcol_selected_fromlist = True

        Exit Sub
err_:
        Call err_msg_simple("lstvals", Err.Description, "")

    End Sub
	Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
		
		Me.Close()
	End Sub

    Public Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click

        do_copy(txtvalue.SelectedText, _statmsg_Panel1)
    End Sub

    Public Sub mencut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencut.Click

        ' The caret position is saved before copying so it can be restored after the selected text
        ' is cut out.
        Dim cp As Integer = txtvalue.SelectionStart
        mencopy_Click(mencopy, New System.EventArgs())
        ' Keeps the text before the selection and everything after SelectionStart plus
        ' SelectionLength, dropping the selected span.
        txtvalue.Text = Strings.Left(txtvalue.Text, txtvalue.SelectionStart) & Mid(txtvalue.Text, cp + txtvalue.SelectionLength + 1)
        txtvalue.SelectionStart = cp

    End Sub
    Public Sub menpaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menpaste.Click
        Dim mystring As String
        mystring = clipboard_get()
        do_paste(mystring)
    End Sub

    Public Sub menreload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreload.Click
        'Kludge to get textbox to handle CrLf correctly - if it has LF but not CrLf then CRLF it
        have_replaced_LF_with_CRLF = Not dbarowcol_val.Contains(vbCrLf) And dbarowcol_val.Contains(vbLf)
        If have_replaced_LF_with_CRLF Then
            txtvalue.Text = Replace(dbarowcol_val, vbLf, vbCrLf)
        Else
            txtvalue.Text = dbarowcol_val
        End If


        txtvalue.ReadOnly = locked


    End Sub


    Private Sub txtvalue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtvalue.TextChanged

        'format length of resulting string
        'If last editbox click on rather than from list
        'and the string length is greater than the current
        'character length of field, highlight if in red

        On Error Resume Next

        ' Updates on every edit, so the status bar always shows the current length.
        _statmsg_Panel1.Text = "Text length: " & format_word("character", Len(txtvalue.Text), True)
        DoResizeH()
        ' Only editable "C" columns are checked; with collen 10, an 11-character value turns red
        ' and 10 characters turn back to black.
        If coltypec = "C" And locked = False Then
            If Len(txtvalue.Text) > collen And collen <> 0 Then
                txtvalue.ForeColor = Color.Red
            Else
                txtvalue.ForeColor = Color.Black
            End If

        End If

        ' Any edit, typed or pasted, marks the value as no longer taken straight from the list.
        dbarowcol_selected_fromlist = False

    End Sub
    Private Sub menSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menSelectAll.Click

        txtvalue.SelectAll()

    End Sub
    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked

        On Error GoTo Err1

        Dim tsname As String

        tsname = e.ClickedItem.Name

        Select Case tsname
            Case "cut"
                mencut_Click(mencut, New System.EventArgs())
            Case "copy"
                mencopy_Click(mencopy, New System.EventArgs())
            Case "paste"
                menpaste_Click(menpaste, New System.EventArgs())
            Case "refresh"
                menreload_Click(menreload, New System.EventArgs())
            Case "fontbig"
                ' Each click changes the text box font by 2 points.
                txtvalue.Font = VB6FontChange(txtvalue.Font, txtvalue.Font.SizeInPoints + 2)
            Case "fontsmall"
                txtvalue.Font = VB6FontChange(txtvalue.Font, txtvalue.Font.SizeInPoints - 2)
            Case "find"
                Call Find(0)
            Case "findnext"
                Call Find(1)
        End Select

        Exit Sub

Err1:

        Call err_msg_simple("sm_Click", Err.Description, "")


    End Sub
    Private Sub menFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menFind.Click
        Call Find(0)
    End Sub
    Dim searchtext As String
    Dim blntxtRD As Boolean
    Dim have_replaced_LF_with_CRLF As Boolean
    ''' <summary>
    ''' Index 0 asks for new search text and searches from position 1; index 1 reuses searchtext and
    ''' starts just after the current selection, for example SelectionStart 4 with length 3 gives
    ''' startpos 8.
    ''' </summary>
    Private Sub Find(ByVal index As Integer)

        On Error Resume Next
        Dim startpos As Long
        Dim txt As String
        Dim s As Long
        startpos = txtvalue.SelectionStart + txtvalue.SelectionLength + 1
        If index = 0 Then
            searchtext = InputBox("Enter search text (scaning forward from byte " & startpos & ")")
            startpos = 1
            menFindNext.Enabled = False
            ts.Items.Item("findnext").Enabled = False
        End If
        ' A cancelled or empty prompt stops here, so Find next stays disabled after a new search
        ' with no text.
        If searchtext = "" Then Exit Sub
        menFind.Enabled = True
        ts.Items.Item("findnext").Enabled = True
        menFindNext.Enabled = True
        txt = txtvalue.Text
        If startpos = 0 Then startpos = 1

        ' InStr with CompareMethod.Text matches without regard to case and returns a 1-based
        ' position, or 0 when there is no match.
        s = InStr(startpos, txt, searchtext, CompareMethod.Text)
        If s = 0 Then
            Dim out_text As String
            out_text = "Search text is not found"
            MsgBox(out_text, MsgBoxStyle.Information)
            _statmsg_Panel1.Text = out_text
            ' Putting the caret back at 0 means the next Find next search starts again from
            ' position 1, so searching wraps to the top.
            txtvalue.SelectionStart = 0
            txtvalue.SelectionLength = 0
        Else
            ' Converts the 1-based InStr result to the 0-based SelectionStart.
            txtvalue.SelectionStart = s - 1
            txtvalue.SelectionLength = Len(searchtext)
            _statmsg_Panel1.Text = "Search text found at byte " & s
        End If
        txtvalue.Focus()

    End Sub
    Private Sub menFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menFindNext.Click
        Call Find(1)
    End Sub

    ''' <summary>
    ''' Moving the splitter or resizing the container re-runs the same layout as resizing the form.
    ''' </summary>
    Private Sub sc_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles sc.Resize
        DoResize()
    End Sub

    Private Sub sc_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles sc.SplitterMoved
        DoResize()
    End Sub
End Class
