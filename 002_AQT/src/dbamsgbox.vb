' Shows one text value in a read-only viewer form, taken either from displaytext or, when xgPG is
' set, from the current grid cell through setgtext. ViewData renders it in one of ten modes:
' wrapped or unwrapped text, a byte grid, an XML tree, formatted XML, an XML grid, hex text,
' EBCDIC translation, a JSON tree, or 72-column lines. When displaytext is a file reference
' (isaqtfile), the GetText family reads that file instead, up to a byte limit, and reports the
' file size in the status bar. Every mode change re-reads the text, updates menu and toolbar check
' marks and lets setlength rewrite the status line. Copying and saving depend on IsLicensed,
' regtype and cannot_copy, and the send-to menu writes the value or file to disk and opens it with
' a configured program.
Imports System.Windows.Forms
Imports Xceed.Grid
Imports Syncfusion.Windows.Forms.Edit
Imports System.Xml
Imports Syncfusion.Windows
Imports System.IO

''' <summary>
''' The state below is shared by the view, copy and send-to handlers, and callers set the public
''' fields before the form loads.
''' </summary>
Friend Class dbamsgbox
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Passed to opt.HexDisplayMaxSize and opt.HexDisplayAddSpace to get the hex limits, and handed
	''' to the SQL form by mencopysql_Click.
	''' </summary>
	Public db As AQTDatabase
    Public cannot_copy As Boolean 'not a registered version, cannot copy
    ''' <summary>
    ''' Set in Load and used in two ways: it replaces the copied text when cannot_copy is set, and
    ''' it is added as a banner for regtype "F".
    ''' </summary>
    Dim copymsg As String
    ''' <summary>
    ''' Row and column of the xgHex cell last painted yellow, so the next cell change can paint it
    ''' back to white; viewhex resets lastrow to 0 before reloading.
    ''' </summary>
    Dim lastrow As Integer
    Dim lastcol As Integer
    Public displaytext As String 'can come from aqtsql or toolbar
    ''' <summary>
    ''' Set by setgtext and Replacex00 and cleared by GetText(maxchars); setlength reads it to
    ''' decide whether to show the hex0 note.
    ''' </summary>
    Public havereplacedx00 As Boolean 'has replaced Chr$(&H0) with "^"
    ''' <summary>
    ''' True when txtmsg uses the saved msgbox font; do_fonts recomputes it and the nonprop toolbar
    ''' button flips it.
    ''' </summary>
    Dim default_font As Boolean
    ''' <summary>
    ''' If a caller sets this before the form loads, Load keeps the caller's font instead of
    ''' applying the default, then sets it back to False.
    ''' </summary>
    Public fontSet As Boolean = False
    Dim toollist As String
    Dim default_toollist As String
    Dim toolbar_id As String
    ''' <summary>
    ''' Passed to setup_toolbar_ts when the toolbar is built in Load.
    ''' </summary>
    Dim showcaption As Boolean
    ''' <summary>
    ''' ShowXML, view_hex and ShowJSON are start-up view flags read once in Load and applied in that
    ''' order, so the last one that is set wins.
    ''' </summary>
    Public ShowXML As Boolean
    Public view_hex As Boolean
    ''' <summary>
    ''' GetText() and GetText_binary clear this when the value is not a file reference; s_Click
    ''' copies this file when it is non-empty and saves the text otherwise.
    ''' </summary>
    Public fname As String 'source file name
    Public ShowJSON As Boolean
    ''' <summary>
    ''' When set, ViewJSON shows this already-parsed collection and skips parsing the text.
    ''' </summary>
    Public jsondata As Collection

    ''' <summary>
    ''' Called from txtmsg_KeyDown only when cannot_copy is set; it shows copymsg when Ctrl or C is
    ''' pressed.
    ''' </summary>
    Private Sub keydown_Renamed(ByRef KeyCode As Short)
        If KeyCode = System.Windows.Forms.Keys.ControlKey Or KeyCode = System.Windows.Forms.Keys.C Then MsgBox(copymsg)
    End Sub
    ''' <summary>
    ''' Fills xgHex with one row per 20 characters: column 0 holds the position range, columns 1 to
    ''' 20 the hex code of each character and columns 21 to 40 the character itself. Unicode text
    ''' uses AscW, so a character can give up to four hex digits; otherwise Asc gives the code in
    ''' the current code page. Errors are reported and keep the rows filled so far.
    ''' </summary>
    Private Sub load_hex(ByRef s As String, is_unicode As Boolean)
        Dim i As Integer
        Dim u As String
        Dim startpos As Integer
        Dim endpos As Integer
        Dim l As Integer
        Dim maxrows As Integer
        Dim k As Short

        Dim e As String
        Dim dr As Xceed.Grid.DataRow

        Dim sized As Boolean
        On Error GoTo on_err
        ' Clearing first means a second call replaces the rows rather than adding to them.
        xgHex.DataRows.Clear()
        l = Len(s)
        ' "\" divides as integer, giving the last row index. For example, 45 characters gives
        ' 64\20 = 3 rows, so maxrows is 2.
        maxrows = ((l + 19) \ 20) - 1

        For i = 0 To maxrows
            dr = xgHex.DataRows.AddNew
            startpos = (i * 20) + 1
            endpos = i
            ' The label is the 1-based range of the row, so row 1 gives "21-40"; the last row
            ' shows the full range even when shorter, for example "41-60" for 45 characters.
            dr.Cells(0).Value = startpos.ToString & "-" & String.Format(startpos + 19, "")
            dr.EndEdit()

            For k = 1 To 20
                e = Mid(s, startpos + k - 1, 1)
                ' Stops at the end of the text, so with 45 characters the third row fills only
                ' five cells.
                If startpos + k - 1 > l Then Exit For
                dr.Cells(k + 20).Value = e
                If is_unicode Then
                    u = Hex(AscW(e))
                Else
                    u = Hex(Asc(e))
                End If
                ' Pads odd-length hex to an even length: "A" becomes "0A" and "3A9" becomes
                ' "03A9".
                If Len(u) = 1 Or Len(u) = 3 Then u = "0" & u
                dr.Cells(k).Value = u
            Next
            ' Column widths are set once, as soon as row 100 has been added; data with fewer rows
            ' is sized after the loop at on_xit.
            If i >= 100 And Not sized Then
                GridSetColWidth(xgHex, 50)
                sized = True
            End If
            dr = Nothing
        Next
on_xit:
        If Not sized Then GridSetColWidth(xgHex, 50)
        ' Leaves the grid hidden; viewhex shows it again after this returns.
        xgHex.Visible = False
        Exit Sub
on_err:
        err_msg_simple("load_hex", Err.Description)
    End Sub

    ''' <summary>
    ''' Same layout as load_hex, but from raw bytes, so each hex cell has at most two digits and the
    ''' character column shows ChrW of the byte value, a code point from 0 to 255.
    ''' </summary>
    Private Sub load_hex_binary(ByRef s() As Byte)
        Dim i As Integer
        Dim startpos As Integer
        Dim endpos As Integer
        Dim l As Integer
        Dim maxrows As Integer
        Dim k As Short
        Dim c As Byte

        Dim u As String
        Dim dr As Xceed.Grid.DataRow

        Dim sized As Boolean
        On Error GoTo on_err
        xgHex.DataRows.Clear()
        l = s.Length
        maxrows = ((l + 19) \ 20) - 1

        For i = 0 To maxrows
            dr = xgHex.DataRows.AddNew
            startpos = (i * 20) + 1
            endpos = i
            dr.Cells(0).Value = startpos.ToString & "-" & String.Format(startpos + 19, "")
            dr.EndEdit()

            For k = 1 To 20
                ' startpos + k - 2 is the zero-based byte index, so row 1 with k = 1 reads byte 21
                ' + 1 - 2 = 20. Cells past the end are skipped instead of leaving the loop.
                If startpos + k - 2 < l Then
                    c = s(startpos + k - 2)
                    dr.Cells(k + 20).Value = ChrW(c).ToString()
                    u = Hex(c)
                    ' Hex of a byte has one or two digits, so only the one-digit case applies
                    ' here, for example 7 becomes "07".
                    If Len(u) = 1 Or Len(u) = 3 Then u = "0" & u
                    dr.Cells(k).Value = u
                End If
            Next
            If i >= 100 And Not sized Then
                GridSetColWidth(xgHex, 50)
                sized = True
            End If
            dr = Nothing
        Next
on_xit:
        If Not sized Then GridSetColWidth(xgHex, 50)
        xgHex.Visible = False
        Exit Sub
on_err:
        err_msg_simple("load_hex", Err.Description)
    End Sub

    ''' <summary>
    ''' Switches txtmsg to 8-point Courier New and marks the font as not default; do_fonts then
    ''' passes it on to lblmsg, tv and the menus. The nonprop button and the 72-column view both
    ''' call this.
    ''' </summary>
    Public Sub set_mono()
        Try
            txtmsg.Font = New System.Drawing.Font("Courier New", 8)
            default_font = False
            do_fonts()
        Catch ex As Exception
            err_msg_simple("dbamsgbox > set_mono: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Shows one menu item for each of sendto entries 1 to 10 that has a description and hides the
    ''' others. The Tag holds the entry number as text, for example "3" for entry 3, and s_Click
    ''' converts it back to look up sendto(3).
    ''' </summary>
    Private Sub build_sendto()
        Dim i As Short

        'set up the menu items for each "send to" command
        Try
            For i = 1 To 10
                If Len(sendto(i).descr) > 0 Then
                    s(i).Text = sendto(i).descr
                    s(i).Tag = CStr(Val(CStr(i)))
                    s(i).Visible = True
                Else
                    s(i).Visible = False
                End If
            Next
        Catch ex As Exception
            err_msg_simple("dbamsgbox > build_sendto: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the shown value to fname and returns True on success. For a file reference the target
    ''' is deleted and the source file is copied over it; otherwise save_file writes the text, and
    ''' an empty return from it means success. Exceptions are reported and return False.
    ''' </summary>
    Private Function save_to_file(ByRef fname As String) As Boolean
        Dim e As Boolean
        Dim e_msg As String
        Try
            e_msg = ""
            If isaqtfile(displaytext) Then
                Dim s As String
                s = get_aqtfile(displaytext)
                DeleteFile(fname)
                CopyFile(s, fname, False)
            Else
                e_msg = save_file(fname, displaytext, False, True, False, False, False, False)
            End If

            ' True only when e_msg is empty; the copy branch never sets e_msg, so it counts as
            ' success unless it raised an exception.
            e = e_msg = ""
        Catch ex As Exception
            err_msg_simple("dbamsgbox > save_to_file: ", ex.Message, "")
            e = False
        End Try
        save_to_file = e
    End Function
    ''' <summary>
    ''' Enables the row and column buttons from the current position in xgPG, or hides them when
    ''' there is no grid. Rows are located in the sorted row list, so up is disabled on the first
    ''' sorted row and down on the last; left and right use the column's displayable index. On Error
    ''' Resume Next lets missing toolbar items be skipped.
    ''' </summary>
    Private Sub setgrows()
        On Error Resume Next
        If xgPG Is Nothing Then
            ts.Items("down").Visible = False
            ts.Items("up").Visible = False
            ts.Items("left").Visible = False
            ts.Items("right").Visible = False
        Else
            If Not ts.Items("down") Is Nothing Then ts.Items("down").Enabled = (xgPG.GetSortedDataRows(True).IndexOf(xgPG.CurrentRow) < xgPG.DataRows.Count - 1)
            If Not ts.Items("up") Is Nothing Then ts.Items("up").Enabled = (xgPG.GetSortedDataRows(True).IndexOf(xgPG.CurrentRow) > 0)
            If xgPG.Columns.Count > 0 Then
                If Not ts.Items("left") Is Nothing Then ts.Items("left").Enabled = (xgPG.CurrentColumn.DisplayableIndex > 0)
            End If
            If Not ts.Items("right") Is Nothing Then ts.Items("right").Enabled = (xgPG.CurrentColumn.DisplayableIndex < xgPG.Columns.Count - 1)

        End If
        ' The send-to menu appears only when values come from a grid.
        mensendto.Visible = Not xgPG Is Nothing
    End Sub
    ''' <summary>
    ''' Loads the current xgPG cell into displaytext and txtmsg, then refreshes the status line, the
    ''' navigation buttons and whichever view is checked, so stepping through cells keeps the chosen
    ''' mode.
    ''' </summary>
    Private Sub setgtext()
        'write text of current cell to form
        Dim ih As Boolean
        Dim text As String
        Dim idx As Short

        Dim needshow As Boolean
        On Error GoTo on_err
        ih = False
        displaytext = xgPG.CurrentCell.GetDisplayText
        havereplacedx00 = False
        ' A value with nulls is shown directly with each null as "^". Otherwise GetText reads up
        ' to 100000 characters, which for a file reference reads the file, and any nulls found
        ' there are replaced too.
        If InStr(displaytext, Chr(0)) > 0 Then
            txtmsg.Text = Replace(displaytext, vbNullChar, "^")
            havereplacedx00 = True
        Else
            Dim t As String = GetText(100000)
            If InStr(t, Chr(0)) > 0 Then
                havereplacedx00 = True
                t = Replace(t, vbNullChar, "^")
            End If
            txtmsg.Text = t
        End If
        setgrows()
        setlength()
        ' Each checked view is redrawn for the new cell; ViewData re-reads the text itself.
        If xgHex.Visible Then viewhex()
        If menxmlf.Checked Then FormatXML()
        If menxmlG.Checked Then ViewData(5)
        If menviewhex.Checked Then ViewData(6)
        If menebcdic.Checked Then ViewData(7)
        If menjson.Checked Then ViewData(8)
        If men72.Checked Then ViewData(9)
        show_xml_buttons()
        ' The JSON menu, separator and button appear only when is_json_value accepts the text now
        ' in txtmsg.
        needshow = is_json_value(txtmsg.Text)
        menjson.Visible = needshow
        tsj.Visible = needshow
        butt_setvis(ts, "json", needshow)
on_xit:
        Exit Sub
on_err:
        err_msg_simple("setgtext", Err.Description, "")
        Resume on_xit
    End Sub

    ''' <summary>
    ''' Shows the XML menus and buttons only when the value is XML. For a file reference the test
    ''' uses the loaded txtmsg text, because displaytext holds only the reference. If tv is showing
    ''' something other than JSON, it switches to the XML tree or back to wrapped text to match.
    ''' </summary>
    Private Sub show_xml_buttons()
        Dim needshow As Boolean = is_xml_value(displaytext)
        If isaqtfile(displaytext) Then needshow = is_xml_value(txtmsg.Text)
        menxml.Visible = needshow
        tss1.Visible = needshow
        menxml2.Visible = needshow
        menxmlG.Visible = needshow
        butt_setvis(ts, "xml", needshow)
        menxmlf.Visible = needshow
        butt_setvis(ts, "xmlformat", needshow)
        butt_setvis(ts, "xmlgrid", needshow)
        If tv.Visible And Not menjson.Checked Then
            If needshow Then ViewData(3) Else ViewData(0)
        End If

    End Sub
    ''' <summary>
    ''' Reads at most 100000 characters and sets fullfile to True when fewer came back, for example
    ''' for a 40000-character file. A missing or unreadable file returns a message in place of the
    ''' content instead of raising an error.
    ''' </summary>
    Private Function getfile(ByRef fname As String, ByRef fullfile As Boolean) As String
        On Error GoTo on_err
        If Not fileexists(fname) Then getfile = "Cannot find file " & fname : Exit Function
        getfile = ModFile.read_file(fname, 100000)
        fullfile = Len(getfile) < 100000
on_xit:
        Exit Function
on_err:
        getfile = "Unable to access file " & fname & vbCrLf & Err.Description
        Resume on_xit
    End Function
    ''' <summary>
    ''' Builds the status line: the row position and column title when a grid is attached, then, if
    ''' msgboxshowlen is on, either a note that only the first 100000 bytes are shown or the length.
    ''' When the value contains nulls, a note replaces the whole line unless view_hex was requested.
    ''' </summary>
    Private Sub setlength()
        On Error Resume Next
        If xgPG Is Nothing Then
            ToolStripStatusLabel1.Text = ""
        Else
            ' IndexOf is zero-based, so 1 is added: the third sorted row shows "Row 3 of" followed
            ' by the column title.
            ToolStripStatusLabel1.Text = "Row " & (xgPG.GetSortedDataRows(True).IndexOf(xgPG.CurrentRow) + 1).ToString() & " of " & xgPG.CurrentColumn.Title
        End If

        If msgboxshowlen Then
            If Len(ToolStripStatusLabel1.Text) > 0 Then ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & ". "
            If Len(txtmsg.Text) >= 100000 Then
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & "First " & 100000 & " bytes shown"
            Else
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & "Text length is " & format_word("byte", Len(txtmsg.Text))
            End If
        End If

        If (InStr(displaytext, Chr(0)) > 0 Or havereplacedx00) And Not view_hex Then
            ToolStripStatusLabel1.Text = "Note: data contains hex0 characters, which have been replaced with '^'. Use View > Hex Viewer to see the value in full"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the xgHex columns (a Byte label column 100 wide, 20 hex columns 20 wide, then 20
    ''' untitled character columns 25 wide) and loads at most opt.HexDisplayMaxSize(db) characters.
    ''' A file reference with a Unicode encoding is loaded as text and other files as raw bytes.
    ''' Plain values go through modunicode.is_unicode to choose between AscW and Asc.
    ''' </summary>
    Private Sub viewhex()
        Dim col As Short
        Dim j As Integer
        Dim s As String
        Dim maxchars As Integer

        Dim c As String

        Dim is_unicode As Boolean

        Try

            xgHex.Visible = True
            grid_setup_xg(xgHex, True, True, "simple")
            xgHex.SelectionBackColor = Color.Transparent
            xgHex.SelectionForeColor = Color.Black

            xgHex.Columns.Clear()
            grid_setcols_xg(xgHex, "Byte", 100, False, "s", "t", "t", True, "", False, "")
            For col = 1 To 20
                grid_setcols_xg(xgHex, CStr(col), "20", False, "s", "", "t", True, "", True, "t")
            Next
            For col = 21 To 40
                grid_setcols_xg(xgHex, CStr(col), "25", False, "s", "", "t", True, "", True, "t")
                xgHex.Columns(CStr(col)).Title = ""
            Next
            ' Resets the highlight tracking because the old rows are about to be cleared.
            lastrow = 0
            maxchars = opt.HexDisplayMaxSize(db)
            If isaqtfile(displaytext) Then
                get_file_encoding(get_aqtfile(displaytext), is_unicode)
                If is_unicode Then
                    s = GetText(maxchars)
                    load_hex(s, is_unicode)
                Else
                    Dim sb() As Byte
                    sb = GetText_binary(maxchars)
                    load_hex_binary(sb)
                End If
            Else
                c = GetText(maxchars)
                load_hex(c, modunicode.is_unicode(c, maxchars))
            End If
            ' Shown again here because load_hex and load_hex_binary hide the grid on exit.
            xgHex.Visible = True
            txtmsg.Visible = False
        Catch ex As Exception
            err_msg_simple("dbamsgbox > viewhex: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text of the file named by the reference t, or t itself when get_aqtfile gives no
    ''' name. maxbytes limits the read, with 0 meaning the whole file, and the status bar reports
    ''' the file size. A missing file returns t unchanged, and a failure returns an error message as
    ''' the text.
    ''' </summary>
    Public Function get_aqtfile_text(t As String, maxbytes As Integer) As String
        Dim text As String = t
        Try
            Dim f As String = get_aqtfile(t)
            If f = "" Then Return t
            Dim full_file As Boolean
            If fileexists(f, True) Then
                Dim flen As Long = FileLen(f)
                text = read_file(f, maxbytes, False, True, False, True, True, "")
                ' For a 5000-byte file and maxbytes 1000, full_file is False and the status reads
                ' "First 1000 bytes of file ... shown. File size is 5000 bytes".
                full_file = flen <= maxbytes Or maxbytes = 0
                Dim fs As String
                If full_file Then fs = "F" Else fs = "First " & maxbytes & " bytes of f"
                ToolStripStatusLabel1.Text = fs & "ile " & f & " shown. File size is " & flen & " bytes"
            Else
                ToolStripStatusLabel1.Text = "File " & f & " does not exist"
            End If
        Catch ex As Exception
            text = "Unable to access file" & vbCrLf & ex.Message
        End Try
        Return text
    End Function
    ''' <summary>
    ''' Byte counterpart of get_aqtfile_text with the same status messages; if the file is missing
    ''' or reading fails, the function returns Nothing, its default value.
    ''' </summary>
    Public Function get_aqtfile_text_binary(t As String, maxbytes As Integer) As Byte()
        Try
            Dim f As String = get_aqtfile(t)
            If fileexists(f, True) Then
                Dim flen As Long = FileLen(f)
                get_aqtfile_text_binary = read_file_binary(f, maxbytes, False, True, True, "")
                Dim full_file As Boolean = flen <= maxbytes Or maxbytes = 0
                Dim fs As String
                If full_file Then fs = "F" Else fs = "First " & maxbytes & " bytes of f"
                ToolStripStatusLabel1.Text = fs & "ile " & f & " shown. File size is " & flen & " bytes"
            Else
                ToolStripStatusLabel1.Text = "File " & f & " does not exist"
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Debug.Print(Now & " Click")
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each click adds 2 points through VB6FontChange, then do_fonts brings the other controls into
    ''' line.
    ''' </summary>
    Private Sub fontbig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fontbig.Click
		On Error Resume Next
		txtmsg.Font = VB6FontChange(txtmsg.Font, txtmsg.Font.SizeInPoints + 2)
		do_fonts()
	End Sub
	Private Sub fontsmall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fontsmall.Click
		On Error Resume Next
		' Shrinks only while the font is above 2 points, so the size stays positive: 3 goes to 1
		' and then stops.
		If txtmsg.Font.SizeInPoints > 2 Then
			txtmsg.Font = New System.Drawing.Font(txtmsg.Font.FontFamily, txtmsg.Font.SizeInPoints - 2)
			do_fonts()
		End If
	End Sub
	''' <summary>
	''' Applies msgbox_fontname and msgbox_fontsize, the values that mensetfont_Click stores.
	''' </summary>
	Private Sub set_default_font()
		Try
			txtmsg.Font = New System.Drawing.Font(msgbox_fontname, msgbox_fontsize)
			default_font = True
			do_fonts()
		Catch ex As Exception
			err_msg_simple("dbamsgbox > set_default_font: ", ex.Message, "")
		End Try
	End Sub
	Private Sub dbamsgbox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Try
		Catch ex As Exception
			err_msg_simple("dbamsgbox > dbamsgbox_Activated: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' The order matters: window position and font come before the toolbar, and the starting view
	''' is set before build_sendto and the text load. ViewData first picks wrap or no wrap from
	''' dbamsgwrap, then ShowXML, view_hex and ShowJSON each override it, so with both ShowXML and
	''' ShowJSON set the JSON tree is shown.
	''' </summary>
	Private Sub dbamsgbox_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'setup form
		Dim col_def As String
        Dim si As Short
        Dim msg_position As String
        Dim temp As String

        On Error GoTo on_err
        initialise_form(Me, False)

        window_setpos_simple(Me, 3, 19, "MessageBox", False, False, 0, 0, 0, 0, False, False)
		copymsg = "You can only copy this text if you are licensed for the Extended Edition of AQT"

		xgHex.Visible = False
		formload = True
        If IsNothing(displaytext) Then displaytext = ""

        ' A caller that already set a font (fontSet True) keeps it.
        If Not fontSet Then set_default_font()

        formload = False
		ToolStripStatusLabel1.Text = ""
		' The names match the Case labels in ts_ItemClicked, which handles the clicks.
		default_toollist = "save,,copy,,nonprop,,fontbig,fontsmall,,wrap,nowrap,hex,xmlformat,xml,xmlgrid,json,,down,up,left,right"

		ts.ImageList = dbamdi.imglAQT
		init_ts(ts)
		setup_toolbar_ts(ts, "msg", default_toollist, showcaption)
		toollist = default_toollist

		init_ec(ec, True, Nothing, True)
		ec.ReadOnly = True
        ViewData(IIf(dbamsgwrap, 0, 1))
        If ShowXML Then ViewData(3)
        If view_hex Then ViewData(2)
        If ShowJSON Then ViewData(8)
        build_sendto()
        ' With a grid, setgtext loads the current cell; otherwise the caller's displaytext is used
        ' as it is.
        If Not xgPG Is Nothing Then
            setgtext()
        Else
            setlength()
            setgrows()
        End If
        ' Reset so that the next load uses the default font unless a caller sets a font again.
        fontSet = False
        show_xml_buttons()
        txtmsg.Select(0, 0)
on_xit:
        Exit Sub
on_err:
        err_msg_simple("dbamsgbox > dbamsgbox_Load: ", Err.Description, "")
        Resume on_xit
    End Sub
	Private Sub dbamsgbox_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.LostFocus
		Debug.Print(Now & " LostFocus")
	End Sub
	''' <summary>
	''' Saves the position under the same ids, 3 and 19, that Load restores from.
	''' </summary>
	Private Sub dbamsgbox_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		window_savepos_simple(Me, 3, 19, False, 0, 0)
	End Sub




    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click

        Me.Close()
    End Sub
    ''' <summary>
    ''' Parameterless copy routine: for regtype "F" it puts copymsg between two 60-dash lines in
    ''' front of the text, and cannot_copy replaces everything with copymsg.
    ''' </summary>
    Private Sub mencopyall_Click()
        Dim c As String
        Try
            c = txtmsg.Text
            If regtype = "F" Then c = New String("-"c, 60) & vbCrLf & copymsg & vbCrLf & New String("-"c, 60) & vbCrLf & c
            If cannot_copy Then c = copymsg
            do_copy(c, ToolStripStatusLabel1)
        Catch ex As Exception
            err_msg_simple("dbamsgbox > mencopyall_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Copies only the selected text, with the same regtype "F" banner in front.
    ''' </summary>
    Private Sub mencopysel_Click()
        Dim c As String
        Try
            c = txtmsg.SelectedText
            If regtype = "F" Then c = New String("-"c, 60) & vbCrLf & copymsg & vbCrLf & New String("-"c, 60) & vbCrLf & c
            do_copy(c, ToolStripStatusLabel1)
        Catch ex As Exception
            err_msg_simple("dbamsgbox > mencopysel_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' When ec is visible, edit_item_clicked handles the copy; otherwise copytext(0) copies the
    ''' txtmsg selection. Exceptions are ignored.
    ''' </summary>
    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click
        Try
            If ec.Visible Then
                edit_item_clicked(Nothing, ec, "copy", ToolStripStatusLabel1, Nothing, Nothing, Nothing)

            Else
                copytext(0)
            End If

        Catch ex As Exception

        End Try
    End Sub

	''' <summary>
	''' Moves the shown text into a SQL window from dbamdi.getsqlform; nothing happens if
	''' check_file_save returns True. This form closes before the SQL form is shown, with DoEvents
	''' in between to process pending window messages.
	''' </summary>
	Private Sub mencopysql_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopysql.Click
		Dim sq As dbasql
		'put text in an sql statement
		On Error Resume Next
		sq = dbamdi.getsqlform(False, True)
		If sq.check_file_save() Then Exit Sub
		sq.setvars(txtmsg.Text, db, "", "", "", "", "", 0, 1, True, 0, False, True)
		Me.Close()
		System.Windows.Forms.Application.DoEvents()
		sq.Show()
		sq.Activate()
	End Sub
	Private Sub menfontd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontd.Click
		set_default_font()
	End Sub
	''' <summary>
	''' Copies the txtmsg font to lblmsg and tv and updates the font menu and the nonprop button.
	''' default_font is recomputed by comparing the name and whole-point size with the saved font,
	''' so sizes 9.75 and 9 both count as 9. menfontpor ends up checked exactly when the font is
	''' Courier New.
	''' </summary>
	Private Sub do_fonts()
        On Error Resume Next
        lblmsg.Font = New System.Drawing.Font(txtmsg.Font.FontFamily, txtmsg.Font.Size)

        menfontd.Checked = default_font
        menfontpor.Checked = Not default_font
        default_font = (txtmsg.Font.Name = msgbox_fontname) And Int(txtmsg.Font.Size) = Int(msgbox_fontsize)
        CType(ts.Items("nonprop"), ToolStripButton).Checked = lblmsg.Font.Name = "Courier New"
        menfontpor.Checked = lblmsg.Font.Name = "Courier New"
        tv.Font = lblmsg.Font
    End Sub
    Private Sub menfontpor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontpor.Click
        set_mono()
    End Sub


    ''' <summary>
    ''' Unlicensed users get only the unreg message. The dialog starts at the last saved name, or at
    ''' "output" in the query folder, and the chosen name is kept in msgfilename for next time. HTML
    ''' files can be opened in the browser through ShellExecute; other types only get a
    ''' confirmation.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Dim filt As String
        Dim ix As Short
        Dim f As String
        Dim msg As String
        On Error GoTo on_err
        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If
        If Len(msgfilename) = 0 Then msgfilename = opt.querydir.value & "\output"
        filt = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|SQL Files (*.sql)|*.sql|DDL Files (*.ddl)|*.ddl|HTML Files (*.html)|*.html|XML Files (*.xml)|*.xml"
        f = get_save_file_name(msgfilename, filt, 2, "", "", True)
        If f <> "" Then
            msgfilename = f
            If Not save_to_file(msgfilename) Then Exit Sub
            msg = "Text saved to file " & msgfilename
            ' Comparing the first three letters of the extension matches both htm and html.
            If Strings.Left(file_ext(msgfilename), 3) = "htm" Then
                If MsgBox(msg & "." & vbCrLf & "Do you wish to view the file in your web browser?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ix = ShellExecute(Me.Handle.ToInt32, "open", msgfilename, "1", vbNullString, 1)
                End If
            Else
                MsgBox(msg)
            End If
        End If
        Exit Sub
on_err:
        If (Err.Description = CStr(32755.0#)) = False Then
            MsgBox("Saved failed. The file could be in use by another program." & vbCrLf & Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' When ec is visible, edit_item_clicked selects the text; otherwise txtmsg selects everything
    ''' and the status shows SelectionLength through format_word.
    ''' </summary>
    Private Sub mensel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensel.Click
        'Select all text in message
        Try
            If ec.Visible Then
                edit_item_clicked(Nothing, ec, "selall", ToolStripStatusLabel1, Nothing, Nothing, Nothing)

            Else
                txtmsg.Focus()
                txtmsg.SelectAll()
                ToolStripStatusLabel1.Text = format_word("byte", txtmsg.SelectionLength, False) & " selected"
            End If
        Catch ex As Exception
            err_msg_debug("dbamsgbox > mensel_Click: ", ex.Message, "")
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub
	''' <summary>
	''' Opens dbasendto with dbamdi as owner, then rebuilds the send-to menu from sendto.
	''' </summary>
	Private Sub mensendanother_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensendanother.Click
		dbasendto.Show(dbamdi)
		build_sendto()
	End Sub

	''' <summary>
	''' Applies the chosen font and saves its name and size under Fonts/msgname and Fonts/msgsize,
	''' making it the new default. A cancelled dialog changes nothing, and errors are ignored.
	''' </summary>
	Private Sub mensetfont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensetfont.Click
		Dim s As String
        Dim t As String
        On Error GoTo on_err

        dlgFont.Font = txtmsg.Font
        If dlgFont.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        txtmsg.Font = dlgFont.Font
        msgbox_fontname = dlgFont.Font.Name
        msgbox_fontsize = dlgFont.Font.Size
        s = "Fonts"
        t = "msgname"
        Save_Setting(s, t, msgbox_fontname, False, False, False)
        t = "msgsize"
        Save_Setting(s, t, CStr(msgbox_fontsize), False, False, False)
        default_font = True
        do_fonts()
        Exit Sub
on_err:
    End Sub
    Private Sub menwrap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Sends the value to the clicked send-to entry. With a source file, a copy with the entry's
    ''' extension is made next to it (skipped when the names match ignoring case); otherwise the
    ''' text is saved as aqt.&lt;type&gt; in wintempdir. The file is then opened by its associated
    ''' program through ShellExecute, or passed in quotes to the configured program.
    ''' </summary>
    Private Sub s_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _s_1.Click, _s_2.Click, _s_3.Click, _s_4.Click, _s_5.Click, _s_6.Click, _s_7.Click, _s_8.Click, _s_9.Click, _s_10.Click
        Dim menu_item As System.Windows.Forms.ToolStripMenuItem = CType(eventSender, System.Windows.Forms.ToolStripMenuItem)
        Dim newf As String
        Dim di As Short
        Dim i As Short
        On Error GoTo on_err
        i = CShort(menu_item.Tag)
        If i = 0 Then Exit Sub

        ' Entries with no type default to txt, and this default is written back into sendto.
        If sendto(i).fType = "" Then sendto(i).fType = "txt"
        If fname <> "" Then
            ' InStrRev finds the last dot in the file name. With fType "txt", "data.xml" becomes
            ' "data.txt".
            di = InStrRev(fname, ".")
            ' The dot must come after the last backslash, so "C:\my.dir\data" gets the extension
            ' appended, giving "C:\my.dir\data.txt".
            If di > 0 And di > InStrRev(fname, "\") Then
                newf = Strings.Left(fname, di) & sendto(i).fType
            Else
                newf = fname & "." & sendto(i).fType
            End If
            If Not String.Equals(newf, fname, StringComparison.OrdinalIgnoreCase) Then
                DeleteFile(newf)
                CopyFile(fname, newf, False)
            End If
        Else
            newf = wintempdir & "aqt." & sendto(i).fType
            If Not save_to_file(newf) Then
                MsgBox("Saved failed")
                Exit Sub
            End If
        End If
        Dim t As String = sendto(i).prog
        If t = "" Then
            ShellExecute(Me.Handle.ToInt32, "open", newf, 1, vbNullString, 1)
        Else
            If fileexists(t, True) Then
                Shell(t & " """ & newf & """", AppWinStyle.NormalFocus)
            Else
                MsgBox("File viewer program """ & t & """ does not exist")
            End If
        End If


on_xit:

        Exit Sub
on_err:
        err_msg_simple("s_Click", Err.Description, "")
        Resume on_xit
    End Sub


    ''' <summary>
    ''' Shows copymsg only when cannot_copy is set; the key itself is not suppressed.
    ''' </summary>
    Private Sub txtmsg_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtmsg.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If cannot_copy Then keydown_Renamed(KeyCode)
    End Sub


    Private Sub txtmsg_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtmsg.MouseDown

        ' MouseButtons.Right is &H200000, so integer division by &H100000 gives 2 for the right
        ' button and 1 for the left.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Button = 2 And cannot_copy Then
            MsgBox(copymsg)
            Exit Sub
        Else
            'you can copy, so do default copy
        End If
    End Sub

    ''' <summary>
    ''' Dispatches toolbar buttons by name to the menu handlers or to ViewData indexes. Each
    ''' navigation case moves within xgPG and then reloads the cell with setgtext; both calls sit
    ''' inside the single-line If, so neither runs when there is no grid.
    ''' </summary>
    Private Sub ts_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        On Error GoTo on_err
        Select Case e.ClickedItem.Name
            Case "save" : mensave_Click(mensave, New System.EventArgs)
            Case "copy" : mencopysel_Click()
            Case "nonprop"
                ' The nonprop button toggles between the saved default font and Courier New.
                default_font = Not default_font
                If default_font Then
                    set_default_font()
                Else
                    set_mono()
                End If
            Case "fontbig" : fontbig_Click(fontbig, New System.EventArgs)
            Case "fontsmall" : fontsmall_Click(fontsmall, New System.EventArgs)
            Case "wrap" : ViewData(0)
            Case "nowrap" : ViewData(1)
            Case "hex" : ViewData(2)
            Case "xml" : ViewData(3)
            Case "xmlformat" : ViewData(4)
            Case "xmlgrid" : ViewData(5)
            Case "up" : If xgPG IsNot Nothing Then move_prev_row() : setgtext()
            Case "down" : If xgPG IsNot Nothing Then move_next_row() : setgtext()
            Case "left" : If xgPG IsNot Nothing Then move_col_left() : setgtext()
            Case "right" : If xgPG IsNot Nothing Then move_col_right() : setgtext()
            Case "json" : ViewData(8)
            ' Unknown buttons are reported only when philc is set.
            Case Else : If philc Then
                    If e.ClickedItem.Text <> "" Then
                        MsgBox("Unknown option: " & e.ClickedItem.Text)
                    End If
                End If
        End Select
        Exit Sub
on_err:
    err_msg_simple("dbamsgbox > ItemClicked: ", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Walks back through the sorted rows from the current one, skips hidden rows and makes the
    ''' first visible row current. If no visible row is found, the current row stays, and errors are
    ''' ignored.
    ''' </summary>
    Sub move_prev_row()
        'move backwards in xgPG until you find a visible row
        Dim d As Xceed.Grid.DataRow
        Dim i As Integer
        Try
            Dim l As Xceed.Grid.Collections.ReadOnlyDataRowList = xgPG.GetSortedDataRows(True)
            i = l.IndexOf(xgPG.CurrentRow)
            Do While i > 0
                i -= 1
                d = l(i)
                If d.Visible Then
                    xgPG.CurrentRow = d
                    d.BringIntoView()
                    Exit Do
                End If
            Loop
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Walks forward through the sorted rows, skips hidden rows and makes the first visible row
    ''' current; otherwise the current row stays, and errors are ignored.
    ''' </summary>
    Sub move_next_row()
        'move forwards in xgPG until you find a visible row
        Dim d As Xceed.Grid.DataRow
        Dim i As Integer
        Try
            Dim l As Xceed.Grid.Collections.ReadOnlyDataRowList = xgPG.GetSortedDataRows(True)
            i = l.IndexOf(xgPG.CurrentRow)
            Do While i < xgPG.DataRows.Count - 1
                i += 1
                d = l(i)
                If d.Visible Then
                    xgPG.CurrentRow = d
                    d.BringIntoView()
                    Exit Do
                End If
            Loop
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Moves by displayable index, so moves follow screen order and skip hidden columns; with no
    ''' visible column to the left, nothing changes.
    ''' </summary>
    Sub move_col_left()
        'move left in xgPG until you find a visible column
        Dim i As Short
        Try
            If xgPG.Columns.Count > 0 Then
                i = xgPG.CurrentColumn.DisplayableIndex
                Do While i > 0
                    i -= 1
                    If xgPG.Columns.GetColumnAtDisplayableIndex(i).Visible Then
                        xgPG.CurrentColumn = xgPG.Columns.GetColumnAtDisplayableIndex(i)
                        xgPG.CurrentColumn.BringIntoView()
                        Exit Do
                    End If
                Loop
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Moves right in displayable order to the next visible column; with none to the right, the
    ''' current column stays.
    ''' </summary>
    Sub move_col_right()
        'move right in xgPG until you find a visible column
        Dim i As Short
        Try
            If xgPG.Columns.Count > 0 Then
                i = xgPG.CurrentColumn.DisplayableIndex
                Do While i < xgPG.Columns.Count - 1
                    i += 1
                    If xgPG.Columns.GetColumnAtDisplayableIndex(i).Visible Then
                        xgPG.CurrentColumn = xgPG.Columns.GetColumnAtDisplayableIndex(i)
                        xgPG.CurrentColumn.BringIntoView()
                        Exit Do
                    End If
                Loop
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Highlights the partner of the selected cell: a hex cell in column k pairs with the character
    ''' in column k+20 and the other way round, so selecting column 25 lights column 5. The earlier
    ''' highlight stored in lastrow and lastcol is reset to white first, and selecting the label
    ''' column only clears it.
    ''' </summary>
    Private Sub xgHex_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgHex.CurrentCellChanged
        Dim Index As Short
        On Error Resume Next
        If xgHex.CurrentRow Is Nothing Then Exit Sub
        If xgHex.CurrentColumn Is Nothing Then Exit Sub
        Index = xgHex.CurrentColumn.Index
        ' The bound check covers a stored row that no longer exists after the rows were reloaded.
        If lastrow <= xgHex.DataRows.Count - 1 Then CType(xgHex.DataRows(lastrow).Cells(lastcol), Xceed.Grid.Cell).BackColor = Color.White
        lastrow = xgHex.DataRows(xgHex.DataRows.IndexOf(xgHex.CurrentRow)).Index
        If Index > 20 Then
            lastcol = Index - 20
            CType(xgHex.DataRows(lastrow).Cells(lastcol), Xceed.Grid.Cell).BackColor = Color.Yellow
        ElseIf Index > 0 Then
            lastcol = Index + 20
            CType(xgHex.DataRows(lastrow).Cells(lastcol), Xceed.Grid.Cell).BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Copy-all counterpart of mencopy_Click, using copytext(1) when ec is not visible.
    ''' </summary>
    Private Sub mencopyall_Click(sender As Object, e As EventArgs) Handles mencopyall.Click
        Try
            If ec.Visible Then
                edit_item_clicked(Nothing, ec, "copyall", ToolStripStatusLabel1, Nothing, Nothing, Nothing)

            Else
                copytext(1)
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' copymode 0 copies the selection and any other value copies the whole text; cannot_copy
    ''' replaces either with copymsg.
    ''' </summary>
    Private Sub copytext(copymode As Short)
        Dim c As String
        Try
            If copymode = 0 Then
                c = txtmsg.SelectedText
            Else
                c = txtmsg.Text
            End If
            If cannot_copy Then c = copymsg
            do_copy(c, ToolStripStatusLabel1)
        Catch ex As Exception
            err_msg_simple("dbamsgbox > mencopy_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Turns each line feed into a carriage return plus line feed, so "a" LF "b" becomes "a" CRLF
    ''' "b".
    ''' </summary>
    Private Sub mencr_Click(sender As Object, e As EventArgs) Handles mencr.Click
        txtmsg.Text = Replace(txtmsg.Text, vbLf, vbCrLf)
    End Sub

    ''' <summary>
    ''' Recolors the status label each time its text changes.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(sender As Object, e As EventArgs) Handles ToolStripStatusLabel1.TextChanged
        set_toolstrip_color(ToolStripStatusLabel1)
    End Sub

    Private Sub menxml_Click(sender As Object, e As EventArgs) Handles menxml.Click
        ViewData(3)
    End Sub
    ''' <summary>
    ''' Parses the text from its first "&lt;", dropping anything before it, with XmlDocument first,
    ''' so malformed XML raises an exception and its message goes to the status bar. Setting
    ''' XmlResolver to Nothing stops external references from being resolved during that parse.
    ''' XML_ShowData then fills tv; a non-empty return is shown as an error and the view falls back
    ''' to unwrapped text.
    ''' </summary>
    Private Sub ViewXML(CompactMode As Boolean)
        Try
            Dim s As String
            Dim i As Integer
            Dim t As String

            Dim xd As XmlDocument
            t = GetText(0)
            tv.Nodes.Clear()
            i = InStr(t, "<")
            If i > 0 Then t = Mid(t, i)

            xd = New XmlDocument
            xd.XmlResolver = Nothing
            xd.LoadXml(t)

            s = XML_ShowData(t, tv, CompactMode)

            If s <> "" Then
                MsgBox("Unable to display XML data " & s)
                ViewData(1)
                Exit Sub
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Switches the display mode: 0 wrap, 1 no wrap, 2 byte grid, 3 XML tree, 4 formatted XML, 5
    ''' XML grid, 6 hex text, 7 EBCDIC, 8 JSON tree, 9 72-column lines. It first reloads txtmsg with
    ''' up to 100000 characters, nulls shown as "^", so each mode starts from the original text
    ''' rather than the output of an earlier mode. txtmsg is visible for 0, 1, 6, 7 and 9, xgHex for
    ''' 2 and 5, tv for 3 and 8, and ec for 4.
    ''' </summary>
    Private Sub ViewData(index As Short)
        On Error Resume Next 'added because of some odd json format errors
        txtmsg.Text = Replacex00(GetText(100000))
        setlength()
        Dim wasvis As Boolean
        wasvis = xgHex.Visible
        txtmsg.Visible = index < 2 Or index = 6 Or index = 7 Or index = 9
        xgHex.Visible = index = 2 Or index = 5
        tv.Visible = index = 3 Or index = 8
        mencopyt.Enabled = Not (index = 3)
        ec.Visible = index = 4
        ' Scroll bars change only for modes 0 and 1; the other modes keep the last setting.
        If index = 0 Then
            txtmsg.ScrollBars = ScrollBars.Vertical
        ElseIf index = 1 Then
            txtmsg.ScrollBars = ScrollBars.Both
        End If

        ' Exactly one of the view menu items is checked, the one matching index.
        _menwrap_0.Checked = (index = 0)
        _menwrap_1.Checked = index = 1
        _menwrap_2.Checked = index = 2
        menxml.Checked = index = 3
        menxmlf.Checked = index = 4
        menxmlG.Checked = index = 5
        menviewhex.Checked = index = 6
        menebcdic.Checked = index = 7
        menjson.Checked = index = 8
        men72.Checked = index = 9
        Select Case index
            Case 0 : txtmsg.WordWrap = True
            Case 1 : txtmsg.WordWrap = False
            Case 2 : viewhex()
            Case 3
                ViewXML(menxml2.Checked)
            Case 4 : FormatXML()
            Case 5 : Dim t As String
                t = GetText()
                XML_ShowInGrid(t, xgHex, "", "", ToolStripStatusLabel1)
            Case 6
                Dim t As String
                Dim ts As String
                Dim maxbytes As Integer
                Dim is_unicode_aqt As Boolean
                ' For a Unicode file, the text is read up to the limit and converted with
                ' StringToHex; other files go through bytes. Plain values use StringToHex with the
                ' limit and the result of is_unicode.
                maxbytes = opt.HexDisplayMaxSize(db)
                If isaqtfile(displaytext) Then
                    Dim fname As String
                    fname = get_aqtfile(displaytext)
                    get_file_encoding(fname, is_unicode_aqt)
                    If is_unicode_aqt Then
                        ts = read_file(fname, maxbytes, True, True, False, True, True, "")
                        t = StringToHex(ts, 0, opt.HexDisplayAddSpace(db), is_unicode_aqt)
                    Else
                        Dim bytestr() As Byte
                        ' GetText_binary with no argument reads the whole file; StringToHex_binary
                        ' applies maxbytes afterwards.
                        bytestr = GetText_binary()
                        t = StringToHex_binary(bytestr, maxbytes, opt.HexDisplayAddSpace(db))
                    End If
                Else
                    t = StringToHex(displaytext, maxbytes, opt.HexDisplayAddSpace(db), is_unicode(displaytext, maxbytes))
                End If
                txtmsg.Text = Replacex00(t)
                txtmsg.WordWrap = True
            Case 7 : txtmsg.Text = Translate_EBCDIC_Ascii(GetText(0), True) : txtmsg.WordWrap = True
            Case 8 : ViewJSON()
            Case 9
                ' Splits the text reloaded at the top of ViewData into 72-character lines and
                ' switches to Courier New so the columns line up.
                txtmsg.Text = split_to_len_simpler(txtmsg.Text, 72)
                txtmsg.WordWrap = False
                set_mono()
        End Select
        ' When a grid cell holds a file reference and the view returns to text mode from the byte
        ' grid, setgtext reloads the cell.
        If Not xgPG Is Nothing And isaqtfile(displaytext) And index < 2 And wasvis Then setgtext()
        ' The toolbar buttons mirror the menu check marks; modes 6, 7 and 9 have no button.
        butt_setchecked(ts, "wrap", index = 0)
        butt_setchecked(ts, "nowrap", index = 1)
        butt_setchecked(ts, "hex", index = 2)
        butt_setchecked(ts, "xml", index = 3)
        butt_setchecked(ts, "xmlformat", index = 4)
        butt_setchecked(ts, "xmlgrid", index = 5)
        butt_setchecked(ts, "json", index = 8)
    End Sub
    Private Sub menxml2_Click(sender As Object, e As EventArgs) Handles menxml2.Click
        ViewData(3)
    End Sub


    Private Sub menxmlf_Click(sender As Object, e As EventArgs) Handles menxmlf.Click
        ViewData(4)
    End Sub
    ''' <summary>
    ''' Puts the trimmed output of XML_Reformat into ec and scrolls to the start; exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub FormatXML()
        Dim file_text As String
        Try
            file_text = GetText()
            ec.Text = Trim(XML_Reformat(file_text))
            ec.AutoScroll = True
            ec.MoveToBeginning()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Full text with no size limit. For plain values it also clears fname, so s_Click later saves
    ''' the text instead of copying a file.
    ''' </summary>
    Private Function GetText() As String
        If isaqtfile(displaytext) Then
            Return get_aqtfile_text(displaytext, 0)
        Else
            fname = ""
            Return displaytext
        End If
    End Function
    Private Sub menxmlG_Click(sender As Object, e As EventArgs) Handles menxmlG.Click
        ViewData(5)
    End Sub


    Private Sub _menwrap_0_Click(sender As Object, e As EventArgs) Handles _menwrap_0.Click
        ViewData(0)
    End Sub

    Private Sub _menwrap_1_Click(sender As Object, e As EventArgs) Handles _menwrap_1.Click
        ViewData(1)
    End Sub

    Private Sub _menwrap_2_Click(sender As Object, e As EventArgs) Handles _menwrap_2.Click
        ViewData(2)
    End Sub

    ''' <summary>
    ''' Maps an entry number to its menu item; any value other than 1 to 9 gives _s_10.
    ''' </summary>
    Private Function s(index As Short) As ToolStripMenuItem
        Select Case index
            Case 1 : s = _s_1
            Case 2 : s = _s_2
            Case 3 : s = _s_3
            Case 4 : s = _s_4
            Case 5 : s = _s_5
            Case 6 : s = _s_6
            Case 7 : s = _s_7
            Case 8 : s = _s_8
            Case 9 : s = _s_9
            Case Else : s = _s_10
        End Select
    End Function

    Private Sub menviewhex_Click(sender As Object, e As EventArgs) Handles menviewhex.Click
        ViewData(6)
    End Sub

    ''' <summary>
    ''' Limited read used for display. It resets havereplacedx00, which Replacex00 or setgtext set
    ''' again, and unlike GetText() it leaves fname as it is.
    ''' </summary>
    Private Function GetText(maxchars As Long) As String
        havereplacedx00 = False
        If isaqtfile(displaytext) Then
            Dim t As String
            t = get_aqtfile_text(displaytext, maxchars)
            Return t
        Else
            Return displaytext
        End If
    End Function
    ''' <summary>
    ''' Replaces each null with "^" and records that in havereplacedx00 for the status note; text
    ''' without nulls comes back unchanged.
    ''' </summary>
    Public Function Replacex00(t As String) As String
        If InStr(t, Chr(0)) > 0 Then
            t = Replace(t, Chr(0), "^")
            havereplacedx00 = True
        End If
        Return t
    End Function
    ''' <summary>
    ''' Plain values come back as UTF-16 little-endian bytes from Encoding.Unicode, two per
    ''' character, so "A" gives 41 00.
    ''' </summary>
    Private Function GetText_binary(Optional maxchars As Long = 0) As Byte()
        If isaqtfile(displaytext) Then
            Dim t As Byte()
            t = get_aqtfile_text_binary(displaytext, maxchars)
            Return t
        Else
            fname = ""
            Return System.Text.Encoding.Unicode.GetBytes(displaytext)
        End If
    End Function


    Private Sub menebcdic_Click(sender As Object, e As EventArgs) Handles menebcdic.Click
        ViewData(7)
    End Sub

    Private Sub menjson_Click(sender As Object, e As EventArgs) Handles menjson.Click
        ViewData(8)
    End Sub
    ''' <summary>
    ''' Shows JSON in tv under a root node named JSON. Without jsondata, tabs become spaces and the
    ''' text is trimmed; if it is wrapped in braces and findstring returns 0 for ":", the outer
    ''' braces are removed before clean_text4 and JSON_Parse_new build the collection. An error from
    ''' parsing or from JSON_ShowInTree shows a message and falls back to ViewData(1).
    ''' </summary>
    Private Sub ViewJSON()
        Dim errmsg As String
        Try
            tv.Nodes.Clear()

            Dim t As String
            Dim j As Collection
            If jsondata Is Nothing Then
                t = GetText(0)
                t = Replace(t, vbTab, " ")
                t = t.Trim

                If t.StartsWith("{") And t.EndsWith("}") Then
                    If findstring(t, 1, outlen, ":", True, "", False, "", True, False, True, False, True) = 0 Then t = Mid(t, 2, Len(t) - 2)
                End If
                j = New Collection
                Dim idx As Integer = 1
                t = clean_text4(t)
                JSON_Parse_new(j, t, idx, ToolStripStatusLabel1)
            Else
                j = jsondata
            End If
            ' The tree stays hidden while it is filled and is shown, fully expanded, only on
            ' success.
            tv.Visible = False
            tv.Nodes.Clear()
            tv.ImageList = dbamdi.imglAQT
            Dim tn As TreeNode = New TreeNode("json".ToUpper)
            tn.ImageKey = "json"
            tn.SelectedImageKey = "json"
            tv.Nodes.Add(tn)
            errmsg = JSON_ShowInTree(j, tn)
            If errmsg <> "" Then
                MsgBox("Unable to display JSON data " & errmsg)
                ViewData(1)
            Else
                tv.Visible = True
                tv.ExpandAll()
                tn.EnsureVisible()
            End If
        Catch ex As Exception
            MsgBox("Unable to display JSON data " & ex.Message)
            ViewData(1)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Passes the clicked item's Tag to edit_item_clicked as the command to run on ec.
    ''' </summary>
    Private Sub cm_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cm.ItemClicked
        edit_item_clicked(Nothing, ec, e.ClickedItem.Tag, ToolStripStatusLabel1, Nothing, Nothing, Nothing)
    End Sub


    Private Sub men72_Click(sender As Object, e As EventArgs) Handles men72.Click
        ViewData(9)
    End Sub
End Class
