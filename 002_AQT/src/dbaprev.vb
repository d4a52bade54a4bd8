''' <summary>
''' Shows generated SQL in an editable preview so the user can adjust it before running it, saving
''' it or moving it to a SQL window. The caller sets db, sql_text, f and dbaprev_tabname before the
''' form loads, and Load copies sql_text into txtprev. The load, save and run handlers all work on
''' txtprev rather than on sql_text, and only mereset goes back to the original. The load and save
''' handlers use either the standard file dialogs or the dbasave form, depending on opt.dialog(db).
''' The shared dbasave_fname and dbasave_ok values pass the user's choice between them. When a run
''' succeeds, the owning dbarownew form is marked as having no pending changes.
''' </summary>
Friend Class dbaprev
	Inherits System.Windows.Forms.Form
    Public db As AQTDatabase
    Public sql_text As String
    Public f As dbarownew
    Public dbaprev_tabname As String
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' Sets the shared abort flag. comabort is the button passed to do_sql_new while a run is
        ' in progress.
        abort = True
    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

	Private Sub dbaprev_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call initialise_form(Me)

        ' Chr(0) is shown as "^" only in the text box, so running or saving the preview uses "^"
        ' in its place.
        If InStr(Me.sql_text, Chr(0)) > 0 Then
            Me.txtprev.Text = Replace(Me.sql_text, Chr(0), "^")
            Me.statmsg.Text = "Note: data contains hex0 characters, which have been replaced with '^'"
        Else
            Me.txtprev.Text = Me.sql_text
        End If

        Me.Text = "Preview SQL - " & db.name

        ' An empty table name only produces a warning, and the form still opens.
        If Me.dbaprev_tabname = "" Then
            MsgBox("Note: unable to determine the name of the table you are changing. Add this manually to your SQL.")
        End If

        Call init_menubar(Me.MainMenu1)

	End Sub
    Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub
    Sub menget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menget.Click
        ' Errors end the handler with a message.
        On Error GoTo err_handler

        Dim savesql As String

        savesql = ""

        ' With the file dialog, dbasave_runfromfile is forced to False so the chosen file is read
        ' below through query_read.
        If opt.dialog(db) Then

            Me.dlgOpen.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Me.dlgSave.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Me.dlgOpen.FileName = ""
            Me.dlgSave.FileName = ""
            Me.dlgOpen.FilterIndex = 1
            Me.dlgSave.FilterIndex = 1

            Me.dlgOpen.ShowDialog()

            Me.dlgSave.FileName = Me.dlgOpen.FileName
            dbasave_fname = Me.dlgOpen.FileName
            dbasave_runfromfile = False

        Else

            dbasave_fname = ""

            ' Mode "R" opens dbasave for retrieval, and a cancelled dbasave (dbasave_ok False)
            ' leaves the preview unchanged.
            dbasave.smode = "R"
            dbasave.db = db
            dbasave.ShowDialog()

            If Not dbasave_ok Then
                Exit Sub
            End If

        End If

        If dbasave_runfromfile Then
            Me.txtprev.Text = dbasave.retrieved_text
        Else

            Dim success As Boolean

            ' query_read fills savesql and success, and txtprev is replaced only when success is
            ' True.
            Call query_read(dbasave_fname, True, savesql, success)
            If success Then
                Me.txtprev.Text = savesql
            End If

        End If

        Exit Sub

err_handler:
        Call err_msg_simple("prev>menget", Err.Description)

    End Sub
	Private Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
        On Error GoTo err_handler

        Dim no_rows_affected As Integer
        Dim errmsg As String
        Dim s, w As Short

        errmsg = ""

        Dim success As Boolean
        Dim src As String
        Dim blank As String

        src = "prev>menrun"
        blank = ""

        success = False

        Me.statmsg.Text = "Running SQL..."


        ' Splits the preview on CRLF into words(1) to words(words_count).
        call splitup_line(Me.txtprev.Text,vbCrLf,true,false)

        For s = 1 To words_count

            blank = ""

            ' A line that isaqtcomm recognises runs on its own. The first other line starts one
            ' batch made of every remaining line, and setting s to words_count ends the outer loop
            ' after that batch. For the lines "cmd", "update t", "set x=1", where only "cmd" is
            ' recognised, there are two runs: "cmd", then "update t" and "set x=1" joined by CRLF.
            If isaqtcomm(words(s)) Then

                blank = words(s)

            Else

                For w = s To words_count
                    blank = concat(blank, words(w), vbCrLf)
                    s = words_count
                Next

            End If

            do_sql_new ( _
            db, _
            blank, _
            src, _
            opt.maxrows(db), _
            opt.maxcol(db), _
            Nothing, _
            "N", _
            success, _
            errmsg, _
            no_rows_affected, _
            False, _
            Me.statmsg, _
            Me.comabort)


        Next

        Me.statmsg.Text = Replace(errmsg, vbCrLf, " ")

        ' With transaction prompting on, the user gets the do_msg(4) message whenever the run
        ' leaves an open transaction with updated rows.
        If db IsNot Nothing And opt.prompt_tran.value Then

            If db.dbobj.InTransaction() And db.dbobj.NumRowsUpdated > 0 Then
                Dim msgflags As Short
                msgflags = 4
                MsgBox(do_msg(msgflags, db))
            End If

        End If


        Me.statmsg.Text = Replace(errmsg, vbCrLf, " ")

        ' A successful run clears the owning row form's change flag and refreshes its caption.
        If success Then
            f.has_made_changes = False
            f.set_caption()
        End If

        Exit Sub

err_handler:
            Call err_msg_simple(src, Err.Description)

    End Sub
    Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click

        On Error GoTo err_handler

        Dim src As String

        ' Cleared first so the save dialog opens with no file name.
        dbasave_fname = ""

        ' savesql is not declared here, so this writes the shared variable that query_save
        ' receives.
        savesql = Me.txtprev.Text

        src = ""

        If opt.dialog(db) Then

            Me.dlgOpen.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Me.dlgSave.Filter = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Me.dlgOpen.FileName = dbasave_fname
            Me.dlgSave.FileName = dbasave_fname
            Me.dlgOpen.FilterIndex = 1
            Me.dlgSave.FilterIndex = 1

            Me.dlgSave.ShowDialog()
            Me.dlgOpen.FileName = Me.dlgSave.FileName
            dbasave_fname = Me.dlgOpen.FileName

        Else


            ' Mode "S" opens dbasave for saving, and the save is skipped if the user cancels it
            ' (dbasave_ok False).
            dbasave.smode = "S"
            dbasave.db = db
            dbasave.ShowDialog()
            If Not dbasave_ok Then
                Exit Sub
            End If

        End If

        Call query_save(dbasave_fname, src, savesql)

        Exit Sub

err_handler:
        Call err_msg_simple("prev>mensave", Err.Description)

    End Sub

    Public Sub mereset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mereset.Click
        ' Restores the raw sql_text, including any Chr(0) characters that Load replaced with "^".
        Me.txtprev.Text = Me.sql_text
    End Sub

    Private Sub statmsg_Click(sender As Object, e As EventArgs) Handles statmsg.Click
        ' Only status messages longer than 20 characters open in a message box.
        If Len(Me.statmsg.Text) > 20 Then
            msg_box(Me.statmsg.Text, Me, "", True)
        End If
    End Sub

    Private Sub statmsg_TextChanged(sender As Object, e As EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(Me.statmsg)
    End Sub

    Private Sub mencopysql_Click(sender As Object, e As EventArgs) Handles mencopysql.Click

        On Error Resume Next

        Dim sqlf As dbasql
        sqlf = dbamdi.getsqlform
        ' When check_file_save returns True, the SQL form is left alone and this form stays open.
        If sqlf.check_file_save Then
            Exit Sub
        End If
        With sqlf
            .setvars(Me.txtprev.Text, db, "", "", "", "", "")
            ' This form closes before the SQL form is shown, and DoEvents lets the close be
            ' processed before Show and Activate run.
            Me.Close()
            System.Windows.Forms.Application.DoEvents()
            .Show()
            .Activate()
        End With

    End Sub
End Class
