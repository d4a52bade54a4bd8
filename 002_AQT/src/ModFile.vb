' Provides shared file helpers: reading and writing text with an encoding chosen from byte order
' marks or a Unicode scan, and reading raw bytes, lines, or one column of a delimited text file or
' spreadsheet. It also copies, moves, deletes and lists files and directories, and drives an
' external editor, Explorer or Excel. Text reads mostly pass a name through DLGetFile and
' format_filename before touching disk, and save_file does the reverse for DL files by writing a
' local copy and handing it to DLSaveFileToRepository. get_file_encoding is the common encoding
' check that file_open, read_file and save_file rely on, so reads and appends keep whatever byte
' order mark a file already has. The long loops in read_file, read_file_binary and the editor link
' reset the global abort flag, then pump messages and test it, so code run during DoEvents can end
' them. readfile_into_grid runs get_file_datatypes_new first to fix column count and types, then
' rereads the file to fill rows.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Text
Imports System.Runtime.InteropServices
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms.Edit
Imports System.ComponentModel
Imports Xceed.Grid
Imports Xceed.Utils.Collections
Module ModFile
    ''' <summary>
    ''' Win32 FormatMessage through its ANSI entry point. With FORMAT_MESSAGE_FROM_SYSTEM it fills
    ''' lpBuffer with the system text for a message id and returns the number of characters written.
    ''' </summary>
    Declare Function FormatMessage Lib "kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByRef lpSource As Integer, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As String, ByVal nSize As Integer, ByRef Arguments As Integer) As Integer
    Public Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000
    Public Const LANG_NEUTRAL As Short = &H0
    Public Const SUBLANG_DEFAULT As Short = &H1
    Public Const ERROR_BAD_USERNAME As Short = 2202

    ''' <summary>
    ''' Links an edit control to an external editor through a temporary text file and keeps pulling
    ''' the editor's saved changes back into the control until the link is broken. The control's
    ''' text is saved, the file's timestamp string is recorded, and the editor is started without
    ''' waiting. A loop then polls every 100 ms. Whenever FileTime differs from the recorded stamp,
    ''' the file is reread, the control is updated and the caret is put back. After the loop a last
    ''' check picks up a final save, and the temp file is deleted.
    ''' </summary>
    Public Sub EditFileUsingEditor_Net(ByRef ec As EditControl, ByRef stat As ToolStripStatusLabel, ByVal ca As Button, ByVal ab As ToolStripButton)
        On Error GoTo L3
        Dim ffile As Short
        Dim fname As String
        Dim dtm As String
        Dim di As Drawing.Point = ec.CurrentPosition

        ffile = FreeFile()
        ' "hhmmss" is a 12-hour clock, so a session started at 2:05:09 PM writes aqt020509.txt in
        ' the temp directory. Doubled backslashes are collapsed in case wintempdir already ends in
        ' one.
        fname = wintempdir & "\aqt" & Now().ToString("hhmmss") & ".txt"
        fname = Replace(fname, "\\", "\")

        Dim outstring = ec.Text
        ' Text holding only LF line ends is widened to CRLF before it goes to the editor. If even
        ' one CRLF is already present, the text is written as is.
        If InStr(outstring, vbCrLf) = 0 Then
            outstring = Replace(outstring, vbLf, vbCrLf)
        End If

        Dim dosave As Boolean = False
        Dim dounicodescan As Boolean = True
        Dim fullunicodescan As Boolean = True
        Dim always_write_as_unicode As Boolean = False
        Dim file_is_not_empty As Boolean = False
        Dim message_if_error As Boolean = False
        ' The saved file is not appended to, and it is scanned fully for Unicode characters. If
        ' the scan finds any, the file is written as UTF-16, otherwise as 8-bit text. See
        ' save_file.
        save_file(fname, outstring, dosave, dounicodescan, fullunicodescan, always_write_as_unicode, file_is_not_empty, message_if_error)

        ' This stamp is the only change signal. The editor's saves are detected by comparing
        ' FileTime strings, not file contents.
        dtm = FileTime(fname)
        Dim p As Process
        If fileexists(opt.EditorProgram.value, True) Then
            Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
            psi.FileName = opt.EditorProgram.value
            Dim qname As String = fname
            If qname.Contains(" ") Then qname = enquoteD(qname)
            psi.Arguments = qname
            Dim editor_args = opt.EditorProgramArgs.value
            If editor_args <> "" Then
                ' A "<1>" placeholder in the configured arguments is replaced by the bare file
                ' name. Without a placeholder, the name is quoted if needed and appended. For
                ' example, args "-n <1>" give "-n C:\Temp\aqt020509.txt", while args "-n" give "-n
                ' " followed by the possibly quoted name.
                If InStr(editor_args, "<1>") > 0 Then
                    psi.Arguments = Replace(editor_args, "<1>", fname)
                Else
                    psi.Arguments = editor_args & " " & qname
                End If
            End If

            p = Process.Start(psi)
            ' The flag is cleared before the loop so that a leftover abort from an earlier
            ' operation does not end this link at once.
            abort = False
            ' Only an editor whose path contains \notepad.exe ends the link when its process
            ' exits. Other editors may hand the file to an already running instance, so for them
            ' the link ends only through abort or ClosingAQT.
            Dim npp_flag As Boolean = InStr(psi.FileName, "\notepad.exe", CompareMethod.Text) > 0
            If dbug Then mod_trace("EditorWait", "", "", "", "", "", "", "", "")
            ' This loop never ends on its own condition. It is left only through the GoTo L2
            ' branches below.
            Do Until False
                Sleep(100)
                If Not stat Is Nothing Then stat.Tag = Color.Yellow
                If Not stat Is Nothing Then stat.Text = "Note: AQT is linked to an external editor. Hit Save in the Editor to update the SQL in AQT. Close the link by clicking on Abort in AQT" & IIf(npp_flag, " or by closing the editor", "") & "."
                If Not ca Is Nothing Then ca.Enabled = True
                If Not ab Is Nothing Then ab.Enabled = True

                ' Pumping messages here keeps the UI responsive and lets an Abort click or
                ' application shutdown set the flags tested next.
                DoEvents()
                If npp_flag And p.HasExited Then GoTo L2
                ' If the external editor has been closed GoTo L2
                If abort Then GoTo L2
                If ClosingAQT Then GoTo L2
                If FileTime(fname) <> dtm Then
                    Dim newdata As String
                    Dim maxsamplesize As Integer = 0
                    Dim szok As Boolean = True
                    Dim is_unicode = False
                    Dim do_convert = True
                    Dim not_all_file_read As Boolean = False
                    Dim DoDoevents As Boolean = True
                    Dim errmsg = ""
                    newdata = read_file(fname, maxsamplesize, is_unicode, do_convert, not_all_file_read, szok, DoDoevents, errmsg)
                    ' The stamp is refreshed only after a successful read. A read that fails, for
                    ' example while the editor still holds the file, is retried on the next poll.
                    If szok Then
                        dtm = FileTime(fname)
                        ec.Text = newdata
                        ec.CurrentPosition = di
                    End If
                    DoEvents()
                End If
            Loop

L2:         ' Break Loop
            If Not stat Is Nothing Then stat.Tag = Nothing
            If Not stat Is Nothing Then stat.Text = ""

            ' Close only releases the Process object; it does not stop the external editor.
            p.Close()

        Else
            MsgBox("Editor program " & opt.EditorProgram.value & " not found. Set this in Options > General")
        End If

        ' Catches a save made between the last poll and the end of the loop. It also covers the
        ' path where no editor was found, in which case the stamps match and nothing is reloaded.
        If FileTime(fname) <> dtm Then
            Dim newdata As String
            Dim maxsamplesize As Integer = 0
            Dim szok As Boolean = True
            Dim is_unicode = False
            Dim do_convert = True
            Dim not_all_file_read As Boolean = False
            Dim DoDoevents As Boolean = True
            Dim errmsg = ""
            newdata = read_file(fname, maxsamplesize, is_unicode, do_convert, not_all_file_read, szok, DoDoevents, errmsg)

            If szok Then ec.Text = newdata
        End If
        ' The temp file is removed in every non-error path, including when the editor is still
        ' open. The Cancel and Abort controls are then disabled again.
        DeleteFile(fname)
        If Not ca Is Nothing Then ca.Enabled = False
        If Not ab Is Nothing Then ab.Enabled = False
        If Not stat Is Nothing Then stat.Text = ""

        Exit Sub

L3:
        FileClose(ffile)
        MsgBox("Error editing file " & fname & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Builds a shell command line that opens filename in the configured editor. The editor path is
    ''' always wrapped in double quotes; the Trim strips the space added just above. A "&lt;1&gt;"
    ''' in the arguments is replaced by the unquoted name. Otherwise a name with spaces is quoted
    ''' and appended after the arguments. For example, editor C:\Ed\ed.exe with no arguments and
    ''' file C:\My Docs\a.sql gives "C:\Ed\ed.exe" "C:\My Docs\a.sql".
    ''' </summary>
    Function Get_EditFile_Command(filename As String) As String

        Dim ExternalEditor As String = opt.EditorProgram.value & " "
        Dim ExternalEditorArgs As String = opt.EditorProgramArgs.value
        ExternalEditor = """" & Trim(ExternalEditor) & """ "
        If ExternalEditorArgs <> "" Then
            If InStr(ExternalEditorArgs, "<1>") > 0 Then
                Return ExternalEditor & Replace(ExternalEditorArgs, "<1>", filename)
            Else
                If filename.Contains(" ") Then filename = enquoteD(filename)
                Return ExternalEditor & ExternalEditorArgs & " " & filename
            End If

        Else
            If filename.Contains(" ") Then filename = enquoteD(filename)
            Return ExternalEditor & filename
        End If
    End Function
    ''' <summary>
    ''' Returns True when the directory already exists or the user agrees to create it and MkDir
    ''' succeeds. Declining returns False without a message. A blank path or a failing MkDir goes to
    ''' L1, which reports the directory above the last component as the likely missing parent. MkDir
    ''' does not create intermediate directories.
    ''' </summary>
    Public Function check_dir(ByVal fdir As String) As Boolean
        'tries to make sure a subdirectory exists
        Dim fd, fname, parentdir As String
        check_dir = False
        On Error GoTo L1
        fdir = format_filename(fdir)
        If Not direxists(fdir) Then
            Select Case MsgBox("Directory " & fdir & " does not exist. Would you like to create it?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                Case MsgBoxResult.Yes
                    If (fdir Is Nothing) Or (fdir = "") Then GoTo L1
                    MkDir(fdir)
                    check_dir = True
            End Select
        Else
            check_dir = True
        End If
        Exit Function
L1:
        fname = "\"
        fd = remove_last_char(fdir, fname)
        parentdir = file_dir(fd)
        MsgBox("Invalid directory path " & fdir & vbCrLf & "This is probably because directory " & parentdir & " doesn't exist")

    End Function
    Public Sub DeleteFile(ByVal filename As String)
        On Error Resume Next
        filename = format_filename(filename)
        ' Errors, including a missing file, are ignored by the Resume Next above, so callers can
        ' delete without checking first.
        My.Computer.FileSystem.DeleteFile(filename)
    End Sub
    ''' <summary>
    ''' Returns "" on success, or an error message. After a first failure it pumps messages once and
    ''' retries. This gives other handlers a chance to release the directory. If the retry also
    ''' fails, the retry's message is traced and the first exception's message is returned.
    ''' </summary>
    Public Function DeleteDirectory(ByVal dirname As String, ByVal delete_even_if_files As Boolean, Optional ByVal domsg As Boolean = True) As String
        Const fname As String = "DeleteDirectory"
        Dim emsg As String
        Try
            If dbug And domsg Then mod_trace(fname, dirname, "", "", "", "", "", "", "")
            dirname = format_filename(dirname)
            If Directory.Exists(dirname) Then Directory.Delete(dirname, delete_even_if_files)
            DeleteDirectory = ""
        Catch ex As Exception
            Try
                DoEvents()
                Directory.Delete(dirname, delete_even_if_files)
                DeleteDirectory = ""
            Catch ee As Exception
                emsg = ee.Message
                err_msg_debug(fname, emsg, dirname)
                ' The first error's message is returned when the retry after DoEvents also fails.
                DeleteDirectory = ex.Message
            End Try
        End Try
    End Function
    ''' <summary>
    ''' With FailIfExists set, an existing target is left untouched and the call returns quietly.
    ''' Any other failure is swallowed, so callers such as movefile check the target's size
    ''' afterwards to learn whether the copy worked.
    ''' </summary>
    Public Sub CopyFile(ByVal sourcefile As String, ByVal targetfile As String, ByVal FailIfExists As Boolean)
        Try
            sourcefile = format_filename(sourcefile)
            targetfile = format_filename(targetfile)
            If FailIfExists Then If fileexists(targetfile, True) Then Exit Sub
            My.Computer.FileSystem.CopyFile(sourcefile, targetfile)
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' A blank path is ignored. Creation errors are only traced when debugging is on, so callers
    ''' cannot tell from this call whether the directory now exists.
    ''' </summary>
    Public Sub Create_Dir_If_Doesnt_Exist(ByVal fdir As String, Optional ByVal domsg As Boolean = True)
        Try
            If fdir = "" Then Exit Sub
            fdir = format_filename(fdir)
            If Not direxists(fdir) Then
                If dbug And domsg Then mod_trace("Creating directory " & fdir, "", "", "", "", "", "", "", "")
                MkDir(fdir)
            End If
        Catch ex As Exception
            If dbug Then mod_trace("Error creating directory " & fdir, ex.Message, "", "", "", "", "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Opens an existing file in the configured editor and returns immediately; the editor is not
    ''' watched. DLGetFile is called first so that a repository name is turned into a local file
    ''' before the existence check. A missing file shows emptyfilemsg when given, otherwise a
    ''' standard message.
    ''' </summary>
    Public Sub edit_file(ByVal fname As String, Optional ByVal emptyfilemsg As String = Nothing)
        On Error GoTo L0

        fname = format_filename(fname)

        fname = DLGetFile(fname, "")  ' If a DL file get local name
        If fileexists(fname, True) Then
            If fileexists(opt.EditorProgram.value, True) Then
                Dim prcs = System.Diagnostics.Process.GetProcesses()

                Shell(Get_EditFile_Command(fname), vbNormalFocus)
            Else
                MsgBox("Editor program " & opt.EditorProgram.value & " not found")
            End If
        Else
            If emptyfilemsg Is Nothing Then
                MsgBox("File " & fname & " does not exist")
            Else
                MsgBox(emptyfilemsg)
            End If
        End If
        Exit Sub
L0:
        err_msg_simple("edit_file", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Shows at most the first 100,000 bytes of a file in a message window. read_file sets
    ''' not_complete when that limit was reached, and the caption then says only a sample is shown.
    ''' </summary>
    Public Sub view_file(ByRef fname As String, ByVal f As Form)
        On Error GoTo L0
        Dim ftext As String
        If fileexists(fname, True) Then
            Dim not_complete As Boolean = False
            ftext = read_file(fname, 100000, False, True, not_complete)
            If Len(ftext) = 0 Then
                MsgBox("File is empty")
                Exit Sub
            End If
            If not_complete Then
                msg_box(ftext, f, "Sample of " & fname & " (first 100K bytes shown)", False, False, False, False, Nothing, False, Nothing, True, 0, False, False, "", False, False, Nothing)

            Else
                msg_box(ftext, f, fname, False, False, False, False, Nothing, False, Nothing, True, 0, False, False, "", False, False, Nothing)
            End If
        Else
            MsgBox("File " & fname & " does not exist")
        End If
        Exit Sub
L0:
        err_msg_simple("view_file", Err.Description, "")
    End Sub

    ''' <summary>
    ''' A missing file counts as not read-only. On error, a message is shown and the result stays
    ''' False.
    ''' </summary>
    Public Function FileReadOnly(ByVal f As String) As Boolean
        On Error GoTo L0
        Dim fi As System.IO.FileInfo
        f = format_filename(f)
        fi = My.Computer.FileSystem.GetFileInfo(f)
        If fi.Exists Then
            FileReadOnly = fi.IsReadOnly
        Else
            FileReadOnly = False
        End If
        Exit Function
L0:
        err_msg_simple("FileRO", Err.Description, f)
    End Function

    ''' <summary>
    ''' Returns the file's date/time as a string, or "" when it cannot be read. Callers compare
    ''' these strings to detect that a file was rewritten.
    ''' </summary>
    Public Function FileTime(ByVal f As String) As String
        On Error Resume Next
        Dim fs As String
        f = format_filename(f)
        fs = ""
        fs = FileDateTimeS(f)
        FileTime = fs
    End Function
    ''' <summary>
    ''' Returns "" after writing one line with the writer's line terminator, or the exception text
    ''' on failure. The writer is left open.
    ''' </summary>
    Public Function file_write(ByVal fw As StreamWriter, ByVal outline As String) As String
        file_write = ""
        Try
            fw.WriteLine(outline)
        Catch ex As Exception
            file_write = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Opens, writes one line and closes. The result is the message from file_open, so "" means the
    ''' file was opened.
    ''' </summary>
    Public Function file_write_one_line(ByVal filename As String, ByVal outline As String, ByVal append As Boolean, ByVal unicode As Boolean) As String
        Dim fw As StreamWriter = Nothing
        file_write_one_line = ""
        Try
            filename = format_filename(filename)
            file_write_one_line = file_open(fw, filename, append, unicode)
            If Not fw Is Nothing Then
                file_write(fw, outline)
                file_close(fw)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Creates a writer and returns "" or the error text. When appending, the existing file's byte
    ''' order mark decides the encoding. Because get_file_encoding returns the 8-bit encoding for
    ''' any existing file of two bytes or more without a mark, the Unicode/ASCII choice below
    ''' applies only to new files, files shorter than two bytes, or when not appending.
    ''' </summary>
    Public Function file_open(ByRef fw As StreamWriter, ByVal fname As String, ByVal append As Boolean, ByVal unicode As Boolean) As String
        file_open = ""
        Try
            fname = format_filename(fname)
            ' Open file for writing
            Dim enc As Encoding
            If append Then
                enc = get_file_encoding(fname, False)   ' Use the existing file's encoding if possible if appending
            Else
                enc = Nothing
            End If
            If enc Is Nothing Then
                If unicode Then enc = Encoding.Unicode Else enc = Encoding.ASCII
            End If
            fw = New StreamWriter(fname, append, enc)
        Catch ex As Exception
            file_open = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' A reader uses the encoding implied by the file's byte order mark. When get_file_encoding
    ''' returns Nothing (file missing, empty or one byte), StreamReader's own default and detection
    ''' apply. Open failures come back as the returned message, leaving fr unset.
    ''' </summary>
    Public Function file_open(ByRef fr As StreamReader, ByVal fname As String) As String
        fname = format_filename(fname)
        Dim enc As Encoding = get_file_encoding(fname, False)
        file_open = ""
        Try
            If enc Is Nothing Then
                fr = New StreamReader(fname)
            Else
                fr = New StreamReader(fname, enc)
            End If
        Catch ex As Exception
            file_open = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Both overloads accept Nothing and swallow close errors, so they can be called from cleanup
    ''' paths without further checks.
    ''' </summary>
    Public Sub file_close(ByRef fw As StreamWriter)
        If Not fw Is Nothing Then
            Try
                fw.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub file_close(ByRef fw As StreamReader)
        If Not fw Is Nothing Then
            Try
                fw.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen save path, or "" on cancel. When the DL interface is enabled and the
    ''' caller allows it, the DL dialog is used instead. The shared dlgSave on dbAmDi is
    ''' reconfigured on every call, so settings from a previous use do not carry over except where
    ''' not set here, such as Title when Caption is blank. filterindex is written back even after a
    ''' cancel.
    ''' </summary>
    Public Function get_save_file_name(ByRef filename As String, ByRef filetype As String, Optional ByRef filterindex As Short = 1, Optional ByRef Caption As String = "", Optional ByVal InitialDirectory As String = "", Optional ByVal MayUseDLDirectory As Boolean = True) As String
        On Error GoTo L0

        Const fname = "get_save_filename"
        If dbug Then mod_trace(fname, filename, filetype, Caption, "", "", "", "", "")
        If opt.DLEnableInterface.value And MayUseDLDirectory Then
            Return DLShowSaveDialog(filetype, filterindex, False, "")
        End If
        dbAmDi.dlgSave.ValidateNames = False
        If InitialDirectory <> "" Then
            dbAmDi.dlgSave.InitialDirectory = InitialDirectory
        Else
            ' Without an explicit start directory, the dialog opens in the directory of the
            ' proposed file name.
            If filename <> "" Then dbAmDi.dlgSave.InitialDirectory = file_dir(format_filename(filename))
        End If
        If Caption <> "" Then dbAmDi.dlgSave.Title = Caption
        dbAmDi.dlgSave.Filter = filetype
        dbAmDi.dlgSave.FilterIndex = filterindex
        dbAmDi.dlgSave.FileName = filename
        dbAmDi.dlgSave.AddExtension = True
        dbAmDi.dlgSave.ValidateNames = False
        If dbAmDi.dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            get_save_file_name = dbAmDi.dlgSave.FileName
        Else
            get_save_file_name = ""
        End If
        filterindex = dbAmDi.dlgSave.FilterIndex
        Exit Function
L0:
        If dbug Then mod_trace(fname, Err.Description, "", "", "", "", "", "", "")
    End Function

    ''' <summary>
    ''' Returns the chosen file, or "" on cancel. The DL interface, when enabled, replaces the
    ''' standard dialog entirely and its error text is shown to the user. Name and path checks are
    ''' turned off so the user can type paths that do not yet exist. A runtime error jumps to L0 and
    ''' leaves the result at Nothing.
    ''' </summary>
    Public Function get_open_file_name(ByRef filename As String, ByRef filetype As String, Optional ByRef filterindex As Short = 1, Optional ByRef Caption As String = "", Optional ByRef dlg As OpenFileDialog = Nothing, Optional ByVal start_dir As String = "") As String
        On Error GoTo L0
        If opt.DLEnableInterface.value Then
            get_open_file_name = DLShowOpenDialog(filetype, filterindex, False, errmsg)
            If errmsg <> "" Then MsgBox(errmsg)
            Exit Function
        End If
        dbAmDi.dlgOpen.FilterIndex = filterindex
        dbAmDi.dlgOpen.Filter = filetype
        dbAmDi.dlgOpen.ValidateNames = False
        dbAmDi.dlgOpen.CheckPathExists = False
        dbAmDi.dlgOpen.FileName = filename
        If start_dir = "" Then
            dbAmDi.dlgOpen.InitialDirectory = file_dir(format_filename(filename))
        Else
            dbAmDi.dlgOpen.InitialDirectory = start_dir
        End If
        If dbAmDi.dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            get_open_file_name = dbAmDi.dlgOpen.FileName
            filterindex = dbAmDi.dlgOpen.FilterIndex
        Else
            get_open_file_name = ""
        End If
        Exit Function
L0:
    End Function
    ''' <summary>
    ''' Moves one file by copy then delete. A source of size 0, whether missing or empty, counts as
    ''' already done and returns True. An existing target returns False without copying. The source
    ''' is deleted only when delete_files is set and the copy has a non-zero size, so a failed copy
    ''' never loses the original.
    ''' </summary>
    Public Function movefile(ByRef fname As String, ByRef fromdir As String, ByRef todir As String, Optional ByRef delete_files As Boolean = True) As Boolean
        Dim f1 As String = fromdir & "\" & fname
        Dim f2 As String = todir & "\" & fname
        If FileSize(f1) = 0 Then Return True
        If fileexists(f2, False) Then Return False
        CopyFile(f1, f2, True)
        If FileSize(f2) > 0 Then
            If delete_files Then DeleteFile(f1)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Moves every file matching filemask from fromdir to todir. The first file that cannot be
    ''' moved stops the run with False. numfiles then holds how many were moved before it. For
    ''' example, with files a, b and c where b already exists in todir, a is moved, numfiles is 1
    ''' and the result is False.
    ''' </summary>
    Public Function move_files(ByRef filemask As String, ByVal fromdir As String, ByVal todir As String, Optional ByRef numfiles As Short = 0, Optional ByRef delete_files As Boolean = True) As Boolean
        Dim fname As String
        On Error GoTo L0
        fromdir = format_filename(fromdir)
        todir = format_filename(todir)
        fname = Dir(fromdir & "\" & filemask, FileAttribute.Normal)
        numfiles = 0
        While fname <> ""
            If Not movefile(fname, fromdir, todir, delete_files) Then Return False
            numfiles = numfiles + 1
            fname = Dir()
        End While
        Return True
L0:
        err_msg_simple("move_files", Err.Description, "")
        Return False
    End Function
    ''' <summary>
    ''' Counts files matching the mask. Any error, such as a missing directory, yields 0 rather than
    ''' an exception.
    ''' </summary>
    Public Function NumFilesInDir(fdir As String, ByRef filemask As String) As Short
        Dim filenames() As String

        Try
            fdir = format_filename(fdir)
            filenames = Directory.GetFiles(fdir, filemask)
            Return filenames.Length
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns full paths of matching files. An empty collection means nothing matched, while
    ''' Nothing means the directory could not be listed, so callers must test for Nothing before
    ''' iterating.
    ''' </summary>
    Public Function GetFilesInDir(fdir As String, ByRef filemask As String) As Collection
        Dim c As Collection
        Dim filenames() As String
        Try
            fdir = format_filename(fdir)
            c = New Collection
            filenames = Directory.GetFiles(fdir, filemask)
            If dbug Then mod_trace("GetFilesInDir", fdir, "Num found=" & filenames.Length.ToString, "", "", "", "", "", "")
            For Each filename As String In filenames
                c.Add(filename)
            Next
            Return c
        Catch ex As Exception
            If dbug Then mod_trace("GetFilesInDir", fdir, ex.Message, "", "", "", "", "", "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lists immediate subdirectories only, as full paths. As in GetFilesInDir, Nothing signals an
    ''' error and an empty collection signals no subdirectories.
    ''' </summary>
    Public Function GetDirectoriesInDir(fdir As String) As Collection
        Dim c As Collection
        Dim dirnames() As String
        Try
            fdir = format_filename(fdir)
            c = New Collection
            dirnames = Directory.GetDirectories(fdir)
            For Each dirname As String In dirnames
                c.Add(dirname.Replace("/", "\"))   ' Mono lists with "/": give the "\" paths the program splits on
            Next
            Return c
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sets or clears the read-only attribute. Errors, such as a missing file, are ignored.
    ''' </summary>
    Public Sub SetFileReadOnly(ByVal f As String, ByRef ro As Boolean)
        On Error Resume Next
        Dim fi As System.IO.FileInfo
        f = format_filename(f)
        fi = My.Computer.FileSystem.GetFileInfo(f)
        fi.IsReadOnly = ro
    End Sub
    ''' <summary>
    ''' Adds the System attribute while keeping every attribute the file already has, by OR-ing it
    ''' onto the current set.
    ''' </summary>
    Public Sub SetFileSystem(ByVal f As String)
        Try
            f = format_filename(f)
            File.SetAttributes(f, File.GetAttributes(f) Or FileAttributes.System)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the length in bytes, or 0 for a missing file. Callers such as movefile treat 0 as
    ''' "nothing to move", so an empty file and a missing file look the same.
    ''' </summary>
    Public Function FileSize(ByVal f As String) As Integer
        On Error Resume Next
        Dim fi As System.IO.FileInfo
        f = format_filename(f)
        fi = My.Computer.FileSystem.GetFileInfo(f)
        If fileexists(f, False) Then
            FileSize = fi.Length()
        Else
            FileSize = 0
        End If
    End Function
    Public Function read_file_old(ByRef f As String, Optional ByRef maxbytes As Integer = 0, Optional ByRef is_unicode As Boolean = False, Optional ByRef do_convert As Boolean = True, Optional ByRef not_all_file_read As Boolean = False) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns a file's text, setting readok only on success and errmsg on failure. A name that
    ''' DLGetFile cannot resolve returns "" with readok False. With maxbytes 0 the whole file is
    ''' read in one call using the encoding from its byte order mark, and is_unicode reports whether
    ''' one was found. With maxbytes set, the file is read in chunks capped at 100,000 bytes and at
    ''' maxbytes. A leading FF FE mark makes the chunks decode as UTF-16 when do_convert is set;
    ''' otherwise each byte becomes one character through enc_8bit_Ascii.
    ''' </summary>
    Public Function read_file(ByRef f As String, Optional ByRef maxbytes As Integer = 0, Optional ByRef is_unicode As Boolean = False, Optional ByRef do_convert As Boolean = True, Optional ByRef not_all_file_read As Boolean = False, Optional ByRef readok As Boolean = True, Optional DoDoevents As Boolean = True, Optional ByRef errmsg As String = "") As String
        On Error GoTo L0
        Dim s As String
        read_file = ""
        readok = False
        errmsg = ""
        If f = "" Then
            errmsg = "File name is blank"
            Return read_file
        End If
        Dim filename As String = DLGetFile(f, errmsg)
        If filename = "" Then
            readok = False
            Return read_file         'This could be true if there was a permission denied error. See the InProgress flag of the DL class
        End If
        filename = format_filename(filename)
        If Not File.Exists(filename) Then
            If batchmode Then batch_message("File not found " & filename, "")
            Return read_file
        End If
        If maxbytes = 0 Then
            Dim enc = get_file_encoding(filename, is_unicode)
            If enc Is Nothing Then
                If dbug Then mod_trace("read_file", "Cannot determine encoding of file " & filename, "", "", "", "", "", "", "")
                read_file = My.Computer.FileSystem.ReadAllText(filename)
            Else
                read_file = My.Computer.FileSystem.ReadAllText(filename, enc)
            End If
            readok = True
            Return read_file
        End If
        Dim totalbytes = 0
        is_unicode = False
        abort = False
        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        If fs Is Nothing Then Return ""
        Dim fsz = FileSize(filename)
        ' An empty file counts as a successful read of "".
        If fsz = 0 Then fs.Close() : readok = True : Return ""
        If fsz > 100000 Then fsz = 100000
        ' The chunk size is the smallest of the file size, 100,000 and maxbytes. For example,
        ' view_file reading a 250,000-byte file with maxbytes 100,000 reads one 100,000-byte
        ' chunk, then totalbytes reaches maxbytes, so the loop stops with not_all_file_read set. A
        ' 5,000-byte file reads 5,000 bytes, then a read of 0 ends the loop with not_all_file_read
        ' unchanged.
        If maxbytes > 0 And fsz > maxbytes Then fsz = maxbytes
        Dim b(fsz) As Byte ' this is the buffer to be read
        Dim endoffile As Boolean = False
        While Not (endoffile Or abort)
            Dim sz As Integer
            sz = fs.Read(b, 0, fsz)
            If sz > 0 Then
                If totalbytes = 0 Then
                    ' The byte order mark is looked for only in the first chunk, before any bytes
                    ' are counted.
                    If b(0) = 255 And b(1) = 254 Then
                        is_unicode = True
                    End If
                End If

                If do_convert And is_unicode Then
                    s = System.Text.Encoding.Unicode.GetString(b)
                    s = Left(s, sz)
                    s = Left(s, CInt(sz / 2))       ' 1/24/20 added
                Else
                    s = enc_8bit_Ascii.GetString(b)
                End If
                read_file = read_file & Left(s, sz)
                totalbytes = totalbytes + sz
            Else
                endoffile = True
            End If
            If maxbytes > 0 Then
                If Not (totalbytes < maxbytes) Then
                    endoffile = True
                    not_all_file_read = True
                End If
            End If
            If DoDoevents Then Application.DoEvents()
        End While
        fs.Close()
        If do_convert And is_unicode Then
            ' The decoded mark becomes the first character of the text, and Mid drops it.
            read_file = Mid(read_file, 2)
        End If
        readok = True
        Exit Function
L0:
        If Not fs Is Nothing Then fs.Close()
        errmsg = Err.Description
        readok = False
    End Function
    ''' <summary>
    ''' Returns the file's bytes, or the first maxbytes of them. The buffer is sized to the amount
    ''' to be read and filled in chunks of at most 100,000 bytes at the running offset. For example,
    ''' a 250,000-byte file with maxbytes 0 is read as 100,000, 100,000 and 50,000 bytes; the next
    ''' read asks for 0 bytes and ends the loop. The array is then trimmed to the bytes read. An
    ''' empty file returns Nothing with readok True.
    ''' </summary>
    Public Function read_file_binary(ByRef f As String, Optional ByRef maxbytes As Integer = 0, Optional ByRef not_all_file_read As Boolean = False, Optional ByRef readok As Boolean = True, Optional DoDoevents As Boolean = True, Optional ByRef errmsg As String = "") As Byte()
        On Error GoTo L0
        Dim b() As Byte    ' this is the buffer to be read
        readok = False
        errmsg = ""
        If f = "" Then
            errmsg = "File name is blank"
            Return read_file_binary
        End If

        If Not File.Exists(f) Then Return read_file_binary
        Dim totalbytes = 0
        abort = False
        Dim fs As New FileStream(f, FileMode.Open, FileAccess.Read)
        If fs Is Nothing Then Return read_file_binary
        Dim fsz = FileSize(f)
        If fsz = 0 Then fs.Close() : readok = True : Return Nothing
        Dim total As Integer = fsz
        If maxbytes > 0 And total > maxbytes Then total = maxbytes
        If fsz > 100000 Then fsz = 100000
        If maxbytes > 0 And fsz > maxbytes Then fsz = maxbytes
        ReDim b(total - 1)
        Dim endoffile As Boolean = False
        While Not (endoffile Or abort)
            Dim sz As Integer
            sz = fs.Read(b, totalbytes, Math.Min(fsz, total - totalbytes))
            If sz > 0 Then
                totalbytes = totalbytes + sz
            Else
                endoffile = True
            End If
            If maxbytes > 0 Then
                If Not (totalbytes < maxbytes) Then
                    endoffile = True
                    not_all_file_read = True
                End If
            End If
            If DoDoevents Then Application.DoEvents()
        End While
        readok = True
        fs.Close()
        If fsz > 0 Then ReDim Preserve b(totalbytes - 1)
        Return b
L0:
        If Not fs Is Nothing Then fs.Close()
        errmsg = Err.Description
        readok = False
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the file's lines as a collection, up to maxlines when that is positive. The file is
    ''' decoded with Encoding.Default. A name that DLGetFile cannot resolve gives an empty
    ''' collection without errmsg. A missing file gives an empty collection with errmsg set. A read
    ''' error returns the lines gathered so far, with errmsg set.
    ''' </summary>
    Public Function read_file_lines(f As String, Optional ByRef errmsg As String = "", Optional ByVal maxlines As Integer = 0) As Collection
        Dim fd As String
        Dim s As String
        Dim fs As StreamReader
        Dim c As Collection
        errmsg = ""
        On Error GoTo L0
        c = New Collection
        fd = "Read file " & f
        f = DLGetFile(f, "")
        If f = "" Then Return c
        f = format_filename(f)
        If Not fileexists(f, False) Then
            errmsg = "File does not exist"
            If dbug Then mod_trace(fd, errmsg, "", "", "", "", "", "", "")
            Return c
        End If

        fs = New StreamReader(f, Encoding.Default)      ' 3/20/2020
        Do
            s = fs.ReadLine()
            If Not s Is Nothing Then
                c.Add(s)
            End If
            If maxlines > 0 And c.Count >= maxlines Then Exit Do
        Loop Until s Is Nothing
        fs.Close()
        fs = Nothing
        If dbug Then mod_trace(fd & " lines=" & c.Count, "", "", "", "", "", "", "", "")
        Return c
L0:
        If dbug Then mod_trace(fd & " " & Err.Description, "", "", "", "", "", "", "", "")
        errmsg = Err.Description
        If Not fs Is Nothing Then fs.Close()
        Return c
    End Function
    ''' <summary>
    ''' Returns one field per line of a delimited file; colno is 1-based. A blank delim returns
    ''' whole lines. Double quotes are stripped from the chosen field. The first line that has fewer
    ''' than colno fields stops the scan, and the lines gathered before it are returned with errmsg
    ''' set.
    ''' </summary>
    Public Function read_file_lines_onecol(ByVal f As String, delim As String, colno As Integer, ByRef errmsg As String) As Collection
        Dim c As Collection
        Dim lines As Collection
        errmsg = ""
        c = New Collection
        Try
            If Not fileexists(f, True) Then
                errmsg = "File " & f & " not found"
                Exit Try
            End If
            lines = read_file_lines(f)

            For Each ln As String In lines
                Dim l As String
                If delim = "" Then
                    l = ln
                Else
                    Dim splitup = splitup_line_coll(ln, delim, False, True, False, "", False, False, False, False, False, False, False, False)
                    If colno > 0 And colno <= splitup.Count Then
                        l = splitup(colno)
                    Else
                        errmsg = "Invalid colno=" & colno
                        Exit Try
                    End If
                    l = removechar(l, """", False)
                End If
                c.Add(l)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        End Try
        Return c
    End Function
    ''' <summary>
    ''' Returns the displayed text of every cell in one column of a sheet, from row 1 to the last
    ''' used row, using a Syncfusion XlsIO engine. No Excel installation is needed. colno outside 1
    ''' to the last used column sets errmsg and returns an empty collection. The Finally block
    ''' closes the workbook and disposes the engine on every path, including errors.
    ''' </summary>
    Public Function read_file_lines_onecol_xl(ByVal f As String, ByVal sheetname As String, colno As Integer, ByRef errmsg As String) As Collection
        Dim excelApp As IApplication
        Dim ss As IWorkbook
        Dim sst As IWorksheet
        Dim lastrow As Integer
        Dim lastcol As Integer
        Dim sstr As String
        ss = Nothing
        errmsg = ""
        Dim c As New Collection
        Dim engine As ExcelEngine = Nothing
        Try
            If Not fileexists(f, True) Then
                errmsg = "File " & f & " not found"
                Exit Try
            End If
            engine = New ExcelEngine
            excelApp = engine.Excel
            excel_open_workbook(f, excelApp, ss, errmsg, Nothing, Nothing, False)
            If errmsg <> "" Then Exit Try
            sst = excel_open_sheet(ss, sheetname, errmsg)
            If errmsg <> "" Then Exit Try
            lastrow = excel_get_lastrow(sst)
            lastcol = excel_get_lastcol(sst)
            If colno < 1 Or colno > lastcol Then
                errmsg = "Invalid colno=" & colno
                Exit Try
            End If
            For i = 1 To lastrow
                sstr = sst.Range(i, colno).DisplayText
                If sstr Is Nothing Then sstr = ""
                c.Add(sstr)
            Next
        Catch ex As Exception
            errmsg = ex.Message
        Finally
            If Not ss Is Nothing Then ss.Close()
            If Not engine Is Nothing Then engine.Dispose()
        End Try
        Return c
    End Function
    Public Function save_file_old(ByRef f As String, ByVal s As String, Optional ByRef append As Boolean = False, Optional ByRef do_unicode_scan As Boolean = True, Optional ByRef full_unicode_scan As Boolean = False, Optional ByRef always_write_as_unicode As Boolean = False, Optional ByRef file_is_not_empty As Boolean = False, Optional ByRef message_if_error As Boolean = False) As String
        Return ""
    End Function
    ''' <summary>
    ''' Reads up to four bytes to classify the file. Nothing means the name is blank, the file is
    ''' missing or holds fewer than two bytes, or an error occurred. The mark tests below decide
    ''' between the Unicode encodings; any other start gives enc_8bit_Ascii. is_unicode is set only
    ''' when a mark is found.
    ''' </summary>
    Public Function get_file_encoding(fname As String, Optional ByRef is_unicode As Boolean = False) As System.Text.Encoding
        On Error GoTo L1
        get_file_encoding = Nothing
        is_unicode = False
        If fname = "" Then Exit Function
        If Not fileexists(fname, False) Then
            Return Nothing
        End If
        fname = format_filename(fname)
        Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
        If fs.CanSeek Then
            Dim sz As Integer
            Dim bytes(3) As Byte
            sz = fs.Read(bytes, 0, 4)
            If sz < 2 Then
                fs.Close()
                Exit Function
            End If
            ' These are the byte order marks for UTF-8, UTF-16 LE, UTF-16 BE and UTF-32 BE. Each
            ' yields its matching encoding, and a file with no mark gets enc_8bit_Ascii.
            If (bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF) OrElse
               (bytes(0) = &HFF AndAlso bytes(1) = &HFE) OrElse
               (bytes(0) = &HFE AndAlso bytes(1) = &HFF) OrElse
               (bytes(0) = &H0 AndAlso bytes(1) = &H0 AndAlso bytes(2) = &HFE AndAlso bytes(3) = &HFF) Then
                is_unicode = True
            End If
            If is_unicode Then
                ' The first byte alone picks the encoding, because the marks above differ there:
                ' EF is UTF-8, FE is big-endian UTF-16, 00 is big-endian UTF-32, and the remaining
                ' case, FF, is little-endian UTF-16.
                If bytes(0) = &HEF Then
                    get_file_encoding = System.Text.Encoding.UTF8
                ElseIf bytes(0) = &HFE Then
                    get_file_encoding = System.Text.Encoding.BigEndianUnicode
                ElseIf bytes(0) = &H0 Then
                    get_file_encoding = New System.Text.UTF32Encoding(True, True)
                Else
                    get_file_encoding = System.Text.Encoding.Unicode
                End If
            Else
                get_file_encoding = enc_8bit_Ascii
            End If
        End If
' The successful path falls through to this label as well, so the stream is closed exactly here on
' both normal and error exits.
L1:
        If Not fs Is Nothing Then fs.Close()

    End Function

    ''' <summary>
    ''' Writes s to a file and returns "" or an error message, which is also shown when
    ''' message_if_error is set. A DL name is written to its local copy first and then pushed to the
    ''' repository with "replace". An upload failure is reported in the return value even though the
    ''' local write succeeded.
    ''' </summary>
    Public Function save_file(ByRef f As String, ByVal s As String, Optional ByRef append As Boolean = False, Optional ByRef do_unicode_scan As Boolean = True, Optional ByRef full_unicode_scan As Boolean = False, Optional ByRef always_write_as_unicode As Boolean = False, Optional ByRef file_is_not_empty As Boolean = False, Optional ByRef message_if_error As Boolean = False) As String
        Dim fw As StreamWriter = Nothing

        Dim dataExists = False
        Dim fsz As Integer
        Dim enc As Encoding = Nothing
        Dim brd = False
        save_file = ""
        Dim is_dl_file = False
        Dim savefilename = f
        If IsDLFile(f) Then
            is_dl_file = True
            savefilename = DLGetLocalFile(f)
        End If

        savefilename = format_filename(savefilename)
        ' When appending, the existing file's mark wins. The choice below applies only to a new,
        ' empty or one-byte file, or when not appending. In that case always_write_as_unicode
        ' forces UTF-16; otherwise a scan, run only when the global do_unicode option and
        ' do_unicode_scan are both on, decides between UTF-16 and the 8-bit encoding.
        If append Then enc = get_file_encoding(savefilename, brd)
        If enc Is Nothing Then
            If always_write_as_unicode Then
                brd = True
            Else
                If opt.do_unicode.value And do_unicode_scan Then
                    If full_unicode_scan Then
                        brd = is_unicode(s, Len(s))
                    Else
                        brd = has_unicode_strings(s)
                    End If
                End If
            End If
            If brd Then
                enc = System.Text.Encoding.Unicode
            Else
                enc = enc_8bit_Ascii
            End If
        End If
        If append Then
            fsz = FileSize(savefilename)
            ' Appending to a non-empty file starts the new text on a fresh line by prefixing CRLF.
            ' The text itself is written without a trailing line break.
            If fsz > 0 Then s = vbCrLf & s
        End If
        Try
            ' StreamWriter writes the encoding's preamble only at the start of a stream. A new
            ' UTF-16 file therefore gets the FF FE mark that get_file_encoding and read_file look
            ' for, and appends do not repeat it.
            fw = New StreamWriter(savefilename, append, enc)
            fw.Write(s)
            dataExists = True
            fw.Close()
            fw = Nothing
            If is_dl_file Then
                Dim errmsg As String = ""
                DLSaveFileToRepository(savefilename, "replace", opt.DLProfileName.value, f, "", "", "", errmsg, Nothing, Nothing)
                If errmsg <> "" Then save_file = "Unable to save file to repository " & errmsg
            End If


        Catch ex As Exception
            save_file = ex.Message
            If message_if_error Then MsgBox("Unable to write to " & savefilename & vbCrLf & save_file)

        Finally
            If Not fw Is Nothing Then fw.Close()
        End Try
    End Function
    ''' <summary>
    ''' Appends one line to a history file and returns "" or the first error text. A new history
    ''' file is created as UTF-16, while an existing file keeps its own encoding through file_open.
    ''' </summary>
    Public Function save_file_history(ByVal f As String, ByVal s As String) As String
        Dim fw As StreamWriter = Nothing
        Dim e As String = ""
        On Error GoTo L1
        save_file_history = ""
        e = file_open(fw, f, True, True)
        If e <> "" Then GoTo L1
        e = file_write(fw, s)
        If e <> "" Then GoTo L1
        file_close(fw)
        Exit Function
L1:
        Return e
    End Function
    Public Sub init_SHFILEINFO_Type_unused(ByRef sh As String)

    End Sub
    ''' <summary>
    ''' Starts Explorer with the directory as its argument. Failures are ignored.
    ''' </summary>
    Public Sub OpenDirectoryInExplorer(ByVal dirname As String)
        Try
            Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo("explorer")
            dirname = format_filename(dirname)
            psi.Arguments = dirname
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Overwrites filename with one line per collection item. A StreamWriter built from a path
    ''' alone uses UTF-8 without a byte order mark. Returns "" or a message that includes the file
    ''' name.
    ''' </summary>
    Public Function save_file_coll(ByRef filename As String, coll As Collection) As String
        Dim fw As StreamWriter
        Try
            filename = format_filename(filename)
            fw = New StreamWriter(filename)
            For Each s As String In coll
                fw.WriteLine(s)
            Next
        Catch ex As Exception
            file_close(fw)
            Return "Error writing to " & filename & " " & ex.Message
        End Try
        Try
            If Not fw Is Nothing Then fw.Close()
        Catch ex As Exception
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' A blank name does nothing. A missing directory is reported to the user instead of opening
    ''' Explorer.
    ''' </summary>
    Public Sub OpenDirectory(ByVal dirname As String)
        Try
            If dirname = "" Then Return
            If direxists(dirname) Then
                OpenDirectoryInExplorer(dirname)
            Else
                MsgBox("Directory " & format_filename(dirname) & "does not exist")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Brings a workbook to the front in a visible Excel instance obtained through Office interop.
    ''' A workbook that is already open is matched by full path, ignoring case, and reused;
    ''' otherwise the file is opened. When sheetname is given, the first sheet whose name matches
    ''' it, ignoring case, is selected. No match leaves the active sheet as it was.
    ''' </summary>
    Friend Sub ActivateExcelFileSheet(ByVal filename As String, ByVal sheetname As String)
        Dim xlapp As Excel.Application
        Dim xlbook As Excel.Workbook = Nothing
        Dim xlsheet As Excel.Worksheet
        Dim i As Integer
        Dim bookopen As Boolean
        Dim errmsg As String = ""
        Const fname = "ActivateExcelFileSheet"
        Try
            If dbug Then mod_trace(fname, "Opening excel file", filename, "", "", "", "", "", "")

            If Not fileexists(filename, True) Then
                MsgBox("File " & filename & " does not exist")
                Exit Try
            End If

            xlapp = get_excel_application(errmsg, False)
            If errmsg <> "" Then
                err_msg(errmsg)
                Exit Try
            End If
            Try
                If Not xlbook Is Nothing Then
                    If StrComp(xlbook.FullName, filename, CompareMethod.Text) <> 0 Then
                        If dbug Then mod_trace("Closing Excel file", xlbook.FullName, "", "", "", "", "", "", "")
                        xlbook.Close()
                        xlbook = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
            For i = 1 To xlapp.Workbooks.Count
                If StrComp(xlapp.Workbooks.Item(i).FullName, filename, CompareMethod.Text) = 0 Then
                    If dbug Then mod_trace(fname, "Linking to open excel file", filename, "", "", "", "", "", "")
                    xlbook = xlapp.Workbooks.Item(i)
                    bookopen = True
                    Exit For
                End If
            Next

            If xlbook Is Nothing Then
                If dbug Then mod_trace(fname, "Opening excel file", filename, "", "", "", "", "", "")
                xlbook = xlapp.Workbooks.Open(filename)
            End If
            xlapp.Visible = True
            xlbook.Activate()
            If sheetname <> "" Then
                For Each xlsheet In xlbook.Sheets
                    If StrComp(xlsheet.Name, sheetname, CompareMethod.Text) = 0 Then
                        xlsheet.Select()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            err_msg_simple(fname, "Error opening file", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' newname is the new directory name only, not a full path. FileSystem.RenameDirectory rejects
    ''' a path here, and the error text comes back through errmsg.
    ''' </summary>
    Friend Sub RenameDirectory(ByVal dirname As String, newname As String, ByRef errmsg As String)
        errmsg = ""
        Try
            FileIO.FileSystem.RenameDirectory(dirname, newname)
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Returns the file's lines joined with CRLF, stopping after maxlines lines when maxlines is
    ''' positive. When Get_Encoding gives Nothing, StreamReader's default UTF-8 with mark detection
    ''' is used. Errors are swallowed, so a failure partway returns the text read up to that point.
    ''' </summary>
    Friend Function readfile_with_encoding(fname As String, encoding As String, maxlines As String) As String
        Dim sr As System.IO.StreamReader = Nothing
        readfile_with_encoding = ""
        Try
            Dim enc = Get_Encoding(encoding)
            If enc IsNot Nothing Then
                sr = New System.IO.StreamReader(fname, enc)
            Else
                sr = New System.IO.StreamReader(fname)
            End If
            Dim l As Integer
            Dim line As String
            Do Until sr.EndOfStream Or (l >= maxlines And maxlines > 0)
                line = sr.ReadLine()         ' Read a line from the file
                l = l + 1                    ' Increment the line counter
                If l > 1 Then readfile_with_encoding = readfile_with_encoding & vbCrLf
                readfile_with_encoding = readfile_with_encoding & line
            Loop
        Catch ex As Exception
        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Function


    ''' <summary>
    ''' Loads a delimited text file into an Xceed grid in two passes. First get_file_datatypes_new
    ''' scans up to 1,000 rows for column types, then the file is reread to build columns and rows.
    ''' maxlines limits data rows, not counting a header line. numerrors counts cells the grid
    ''' flagged while converting values. Fields past the column count of the first line are ignored,
    ''' and missing trailing fields leave cells unset.
    ''' </summary>
    Friend Sub readfile_into_grid(fname As String, xg As Xceed.Grid.GridControl, encoding As String, maxlines As String, delim As String, sdelim As String, first_line_has_colnames As Boolean, preview_display As Boolean, use_correct_datatypes_in_grid As Boolean, ByRef numerrors As Integer, ignore_multiple_delims As Boolean)
        Dim sr As System.IO.StreamReader = Nothing
        Dim line As String
        Dim r As Integer
        Dim lines_read As Integer
        Dim numcols As Short
        Dim col As Integer
        Dim cellval As String
        Dim dt As String
        Dim outdelim As String
        Dim splitup As Collection
        Dim dontsize As Boolean

        numerrors = 0

        Try
            Dim enc = Get_Encoding(encoding)
            ' delim is passed to get_file_datatypes_new in its raw form, which decodes it itself.
            ' The decoded form is used here for splitting rows.
            outdelim = load_delim_decode(delim)
            Dim datatypes() As String = Nothing
            Dim sz As Collection = New Collection
            get_file_datatypes_new(fname, delim, sdelim, first_line_has_colnames, datatypes, numcols, 1000, 1, use_correct_datatypes_in_grid, ignore_multiple_delims)
            xg.DataRows.Clear()
            xg.Columns.Clear()

            If enc IsNot Nothing Then
                sr = New System.IO.StreamReader(fname, enc)
            Else
                sr = New System.IO.StreamReader(fname)
            End If
            Do Until sr.EndOfStream Or (r >= maxlines And maxlines > 0)
                line = sr.ReadLine()         ' Read a line from the file
                lines_read = lines_read + 1                    ' Increment the line counter
                splitup = splitup_line_coll(line, outdelim, False, False, False, sdelim, False, False, False, False, False, False, ignore_multiple_delims, False)
                If lines_read = 1 Then
                    numcols = splitup.Count
                    For col = 1 To numcols
                        Dim colname As String
                        If first_line_has_colnames Then
                            colname = splitup(col)
                        Else
                            colname = "Column" & col
                        End If
                        If sdelim <> "" Then colname = removechar(colname, sdelim, False)
                        If colname = "" Then colname = "Column " & col
                        ' A duplicate name gets digits appended cumulatively until it is unique.
                        ' For example, if "Name" and "Name1" both exist, the loop tries "Name1"
                        ' and then "Name12", and stops at the first unused one.
                        If xg.Columns(colname) IsNot Nothing Then
                            For i As Short = 1 To 100
                                colname &= i.ToString
                                If xg.Columns(colname) Is Nothing Then
                                    Exit For
                                End If
                            Next
                        End If
                        dt = datatypes(col)
                        Select Case dt
                            ' Text and not-yet-scanned columns are created as character columns.
                            ' Cell values are still set using the scanned type code in lower case.
                            Case "T", "S"
                                dt = "C"
                        End Select
                        grid_addcol(xg, colname, dt)
                        Dim ci = New aqtdbinterface.aqtcolinfo
                        ci.colname = colname
                        ci.coltype = 1

                        xg.Columns(xg.Columns.Count - 1).Tag = ci
                    Next
                End If
                If lines_read > 1 Or Not first_line_has_colnames Then
                    r = r + 1
                    Dim x1 = xg.DataRows.AddNew
                    For col = 1 To numcols
                        If Not (col > splitup.Count) Then
                            cellval = splitup(col)
                            If isnullstring(cellval) Then
                                x1.Cells(col - 1).Value = Nothing
                            Else
                                If sdelim <> "" Then cellval = removechar(cellval, sdelim, False)
                                grid_set_cell_value(x1.Cells(col - 1), cellval, datatypes(col).ToLower)
                                If x1.Cells(col - 1).ErrorDescription <> "" Then numerrors += 1
                            End If
                        End If
                    Next
                    x1.EndEdit()
                    x1 = Nothing
                End If
                ' After the first 100 data rows, columns are sized once from those rows. dontsize
                ' then stops GridSetOptions from autosizing again over the full data.
                If r = 100 Then
                    GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
                    dontsize = True
                End If
            Loop
            GridSetOptions(xg, Not dontsize, Not preview_display)
        Catch ex As Exception
            err_msg_simple("readfile_into_grid", ex.Message, fname)
        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Scans a delimited file to set numcols from its first line and one type code per column in
    ''' DataType, indexed from 1. Columns with no typed values default to "C". When
    ''' use_correct_datatypes_in_grid is False the scan stops after the first line, so every column
    ''' becomes "C". max_scan_rows limits the rows examined, with 0 meaning no limit.
    ''' </summary>
    Friend Sub get_file_datatypes_new(ByRef fname As String, delim As String, ByRef sdelim As String, first_row_is_colnames As Boolean, ByRef DataType() As String, ByRef numcols As Short, max_scan_rows As Integer, startrow As Integer, use_correct_datatypes_in_grid As Boolean, ignore_multiple_delims As Boolean)
        Dim line As String
        Dim r As Integer
        Dim i As Short
        Dim cellval As String
        Dim vt As String
        Dim vsz As Integer
        Dim vd As Short
        Dim lngth() As Integer
        Dim dec() As Short
        Dim dts() As String
        Dim splitup As Collection
        Dim ok As Boolean
        Dim errmsg As String = ""
        Dim sr As System.IO.StreamReader = Nothing
        line = ""
        r = 0
        i = 0
        vt = ""
        vsz = 0
        vd = 0
        ReDim dts(1)
        ReDim lngth(1)
        ReDim dec(1)
        Try
            If delim = "" Then
                delim = ","
            End If
            delim = load_delim_decode(delim)
            If fname = "" Then Exit Sub
            If Not fileexists(fname, True) Then Exit Sub
            ' The True argument lets StreamReader pick the encoding from a byte order mark.
            sr = New System.IO.StreamReader(fname, True)

            r = 0
            abort = False
            Cursor.Current = Cursors.WaitCursor
            ok = True
            Do Until sr.EndOfStream
                line = sr.ReadLine()         ' Read a line from the file
                If r = 0 Then
                    splitup = splitup_line_coll(line, delim, False, False, False, sdelim, False, False, False, False, False, False, ignore_multiple_delims, False)
                    numcols = splitup.Count
                    ' Arrays are sized numcols+1 so they can be indexed from 1 to numcols,
                    ' matching the 1-based split collection.
                    ReDim dts(numcols), lngth(numcols), dec(numcols), DataType(numcols)
                    For i = 1 To numcols
                        dts(i) = ""
                        lngth(i) = 1
                        dec(i) = 0
                    Next
                    If Not use_correct_datatypes_in_grid Then Exit Do
                End If
                ' The first line also reaches this point when types are wanted, so it is counted
                ' as row 1 and is typed unless it holds column names.
                r = r + 1                  ' Increment the line counter
                splitup = splitup_line_coll(line, delim, False, False, False, sdelim, False, False, False, False, False, False, ignore_multiple_delims, False)
                If r > max_scan_rows And max_scan_rows <> 0 Then
                    ok = False
                    Exit Do
                End If
                ' And binds tighter than Or here. A row is skipped when it is the header row of a
                ' file with column names, or when it comes before startrow.
                If first_row_is_colnames And r = 1 Or r < startrow Then GoTo N0
                For i = 1 To numcols
                    If Not (i > splitup.Count) Then
                        cellval = splitup(i)
                        If sdelim <> "" Then cellval = removechar(cellval, sdelim, False)
                        get_val_datatype(cellval, vt, vsz, vd)     ' Get the value type
                        'Standard value data types are N=numeric, L=logical, C=character, S=not scanned yet"
                        If vt <> "" Then
                            ' The first non-blank type seen in a column sticks, except that any
                            ' later "C" turns the column to character. For example, values "12",
                            ' "abc", "7" give N, then C, and the column stays C. Values "12"
                            ' followed by a D-typed value keep N.
                            If dts(i) = "" Then
                                dts(i) = vt
                            Else
                                Select Case vt
                                    Case "N"
                                    Case "C" : dts(i) = "C"
                                    Case "D"
                                End Select
                            End If
                        End If
                        If vsz > lngth(i) Then lngth(i) = vsz
                        If vd > dec(i) Then dec(i) = vd
                    End If
                Next
N0:
            Loop
            ReDim DataType(numcols)
            For r = 1 To numcols
                If dts(r) = "" Then dts(r) = "C"
                DataType(r) = dts(r)
            Next
        Catch ex As Exception
            err_msg_simple("get_file_datatypes", ex.Message, "")
        Finally
            If Not sr Is Nothing Then sr.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the CSV open dialog and, on OK, loads the chosen file into a data form. When no form
    ''' is passed, a new one is created. f is passed ByVal, so that new form is not handed back to
    ''' the caller. Before loading, the form's LOB files, database links and name are reset so it no
    ''' longer refers to a previous query. Errors are swallowed silently.
    ''' </summary>
    Friend Sub Open_CSV_File(f As dbadata)
        Dim localform As Boolean
        Dim irows As Integer
        Try
            dbaopencsv.ShowDialog()
            If dbaopencsv.returnOK Then
                If f Is Nothing Then
                    f = dbAmDi.getform(True, dbaopencsv.shortname, "", dbaopencsv.shortname, "")
                    localform = True
                End If
                f.cleanup_lobfiles()
                f.dbadata_locked = opt.newdatawindow.value
                f.dbadata_dbasql = Nothing
                f.dbadata_dbagui = Nothing
                f.dbadata_dbname = ""
                f.button_id = dbaopencsv.shortname
                Dim e As String = ""
                f.OpenCSVFile(dbaopencsv.filename, dbaopencsv.shortname, False, e, irows)
                f.setvars(Nothing, Nothing, e, dbaopencsv.shortname, False, "", False, Nothing, False, "", Nothing, True, "")
                f.Show()
                f.Activate()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
