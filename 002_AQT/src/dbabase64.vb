' Converts text between plain form and Base64, Translate_EBCDIC_Ascii output and hex, either
' between the two text boxes or between two whole files named in the file boxes. Each numbered
' button forwards a fixed index to one shared routine, and that routine picks the direction and
' conversion from the index. The txtfile and txtenc accessors map index 0 to the first box and any
' other index to the second, so source and target pair up as i and 1 - i. File conversion reads
' the whole source, converts it in memory, then writes the target.
Imports VB = Microsoft.VisualBasic
Friend Class dbabase64
    Inherits System.Windows.Forms.Form


    Private Sub comclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Indexes 0, 3 and 4 convert the first text box into the second, and 1, 2 and 5 convert the
    ''' second back into the first, replacing the target text. Translate_EBCDIC_Ascii gets True when
    ''' reading the second box and False when reading the first, the same pairing comfileenc_Click
    ''' uses for files.
    ''' </summary>
    Private Sub comencode_Click(ByVal index As Short)
        Select Case index
            Case 0
                With txtenc(0)
                    txtenc(1).Text = Base64Encode(.Text)
                End With

            Case 1
                txtenc(0).Text = Base64Decode(txtenc(1).Text)

            Case 2
                txtenc(0).Text = Translate_EBCDIC_Ascii(txtenc(1).Text, True)

            Case 3
                txtenc(1).Text = Translate_EBCDIC_Ascii(txtenc(0).Text, False)

            Case 4
                With txtenc(0)
                    txtenc(1).Text = StringToHex(.Text, 0, False, False)
                End With

            Case 5
                txtenc(0).Text = HexToStr(txtenc(1).Text)

        End Select

    End Sub

    ''' <summary>
    ''' Indexes 0 and 2 read the first file box and write the second, and 1 and 3 go the other way,
    ''' so i is the source slot and 1 - i the target. For example, index 3 gives i = 1, reads
    ''' txtfile(1), translates with True and writes txtfile(0).
    ''' </summary>
    Private Sub comfileenc_Click(ByVal index As Short)
        On Error GoTo ErrorHandler
        Dim str_out As String = ""
        Dim str_in, str As String
        Dim file_open As Boolean = False
        str_in = ""

        ' Both names are needed before anything runs, because the box that is not read is the
        ' output path.
        If txtfile(0).Text = "" Or txtfile(1).Text = "" Then
            MsgBox("File names are blank")
            Return
        End If

        Dim i As Short
        If index = 0 Or index = 2 Then i = 0 Else i = 1

        If Not (fileexists(txtfile(i).Text, True)) Then
            MsgBox("File " & txtfile(i).Text & " does not exist")
            Return
        End If

        If fileexists(txtfile(1 - i).Text, True) Then
            ' Answering No leaves the existing target untouched and writes nothing.
            If MsgBox("File " & txtfile(1 - i).Text & " already exists - do you want to overwrite this?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle)) = MsgBoxResult.No Then Exit Sub
        End If

        statmsg.Text = "reading file"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        str = read_file(txtfile(i).Text, 0, False, True, False, True, True, "")
        ' Only indexes 0 and 1 set a prefix, so for 2 and 3 str_out stays "coding " and the status
        ' reads "coding file" and later "coding complete".
        Select Case index
            Case 0
                str_out = "en"
            Case 1
                str_out = "de"
        End Select
        str_out = str_out & "coding "

        statmsg.Text = str_out & "file"

        Select Case index
            Case 0
                str_in = Base64Encode(str)
            Case 1
                str_in = Base64Decode(str)
            Case 2
                str_in = Translate_EBCDIC_Ascii(str, False)
            Case 3
                str_in = Translate_EBCDIC_Ascii(str, True)
        End Select

        statmsg.Text = "writing file"
        x = FreeFile()
        FileOpen(x, txtfile(1 - i).Text, OpenMode.Output)
        ' The flag is set only after FileOpen succeeds, so the handler closes the channel only
        ' when one was opened, and a failure in PrintLine still releases it.
        file_open = True
        ' PrintLine writes the whole converted string in one call, followed by a line terminator.
        PrintLine(x, str_in)
        FileClose(x)

        statmsg.Text = str_out & "complete"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrorHandler:
        ' Restores the cursor before reporting, so a failed read or write does not leave the wait
        ' cursor showing.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If file_open Then FileClose(x)
        err_msg_simple("comfileenc_Click", Err.Description, "")
    End Sub

    ''' <summary>
    ''' index picks which file box is filled, and the dialog starts from that box's current text.
    ''' When the other box is empty, it gets a default built from file_name of the chosen path plus
    ''' .enc for a source or .txt for an encoded file.
    ''' </summary>
    Private Sub comsel_Click(ByVal index As Integer)
        On Error GoTo ErrorHandler
        Dim str, space, filename As String
        space = ""
        Select Case index
            Case 0
                space = "encode"
            Case 1
                space = "decode"
        End Select

        str = get_open_file_name((txtfile(index).Text), "All Files (*.*)|*.*", 1, "Select file to " & space, Nothing, "")
        If str <> "" Then
            txtfile(index).Text = str
            If txtfile(1 - index).Text = "" Then
                filename = file_name(txtfile(index).Text)
                Select Case index
                    Case 0
                        txtfile(1).Text = filename & ".enc"
                    Case 1
                        txtfile(0).Text = filename & ".txt"
                End Select
            End If
        End If
        Exit Sub
' Any error ends the selection with no message shown.
ErrorHandler:
    End Sub

    Private Sub dbabase64_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
    End Sub
    Private Sub btnhexviewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhexviewer.Click
        ' Shows the first text box's content in the shared viewer without converting it.
        msg_box(txtenc(0).Text, Me, "View Value", True, True, False, True, Nothing, False, Nothing, False, 0, False, False, "", True, False, Nothing)
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo ErrorHandler

        If txtfile(0).Text = "" Then Exit Sub
        statmsg.Text = "reading file"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim str As String
        ' Reads only the first file box, passing 100000 as the second argument where
        ' comfileenc_Click passes 0, and shows the text in the viewer.
        str = read_file(txtfile(0).Text, 100000, False, True, False, True, True, "")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        msg_box(str, Me, "View File " & txtfile(0).Text, True, True, False, True, Nothing, False, Nothing, False, 0, False, False, "", True, False, Nothing)

        Exit Sub
ErrorHandler:
        err_msg_simple("Button1_Click", Err.Description, "")
    End Sub


    Private Sub _comview_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comview_0.Click
        ' Opens the named file through edit_file, and it does not check whether the box is empty.
        edit_file(txtfile(0).Text, Nothing)
    End Sub


    Private Sub _comview_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comview_1.Click
        edit_file(txtfile(1).Text, Nothing)
    End Sub


    Private Sub _comsel_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comsel_0.Click
        comsel_Click(0)
    End Sub


    Private Sub _comsel_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comsel_1.Click
        comsel_Click(1)
    End Sub


    ''' <summary>
    ''' Any index other than 0 returns the second box, so both 1 - i and the Integer index from
    ''' comsel_Click resolve to a real control.
    ''' </summary>
    Private Function txtfile(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtfile_0
            Case Else
                Return _txtfile_1
        End Select
    End Function


    Private Function txtenc(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtenc_0
            Case Else
                Return _txtenc_1
        End Select
    End Function


    ''' <summary>
    ''' Each wrapper binds one designer button to a fixed index of the shared handler, and that
    ''' index decides both the conversion and which box is source and which is target.
    ''' </summary>
    Private Sub _comfileenc_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comfileenc_0.Click
        comfileenc_Click(0)
    End Sub


    Private Sub _comfileenc_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comfileenc_1.Click
        comfileenc_Click(1)
    End Sub


    Private Sub _comfileenc_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comfileenc_2.Click
        comfileenc_Click(2)
    End Sub


    Private Sub _comfileenc_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comfileenc_3.Click
        comfileenc_Click(3)
    End Sub


    Private Sub _comencode_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_0.Click
        comencode_Click(0)
    End Sub


    Private Sub _comencode_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_1.Click
        comencode_Click(1)
    End Sub


    Private Sub _comencode_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_2.Click
        comencode_Click(2)
    End Sub


    Private Sub _comencode_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_3.Click
        comencode_Click(3)
    End Sub


    Private Sub _comencode_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_4.Click
        comencode_Click(4)
    End Sub


    Private Sub _comencode_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comencode_5.Click
        comencode_Click(5)
    End Sub

End Class
