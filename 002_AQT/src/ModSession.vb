''' <summary>
''' Keeps saved sessions as folders under a sessions directory that differs for 32-bit and 64-bit
''' runs. It saves the current or a named session, lists and counts saved sessions, reopens a
''' session's windows in a fixed order by type, and renames or deletes session folders.
''' GetSessionDirectory appends the session id to MainSessionDir, so lookup, rename and delete all
''' resolve the same folder for a given id. Ids starting with "$" are system sessions, and that
''' prefix drives the filtering, counting and deletion below. Most methods catch exceptions and
''' return "", False or Nothing instead of throwing. aqtparm holds one name=value parameter and
''' records whether its value changed.
''' </summary>
Friend Class ModSession
    Private SessionId As String
    Friend Session_dbnum As Integer
    Friend Session_sqlnum As Integer
    Friend Session_datanum As Integer
    Friend Session_qbnum As Integer


    Friend ReadOnly Property MainSessionDir() As String
        Get
            ' Bitness picks the folder, so 32-bit and 64-bit runs keep separate session sets; with
            ' defdir value D in 64-bit mode this gives D\Sessions64\. The trailing backslash lets
            ' GetSessionDirectory append an id directly.
            MainSessionDir = opt.defdir.value & "\Sessions" & IIf(is_64bit_mode, "64", "32") & "\"
        End Get
    End Property


    Friend Sub SaveSession_old(ByVal SessionName As String, ByVal SessionDesc As String, ByVal DeleteAutoSavedSession As Boolean)
    End Sub
    ''' <summary>
    ''' An empty sessname saves into the global AQTSession and creates it first if needed, so
    ''' repeated unnamed saves reuse one object. A non-empty name builds a new AQT_Session for that
    ''' name each time.
    ''' </summary>
    Friend Sub SaveSession(sessname As String, sessdesc As String, sessended As Boolean, statmsg As ToolStripStatusLabel)
        Dim fname As String = "SaveSession"
        Dim session As AQT_Session
        Dim msg, t1, t2, t3, t4, t5, t6 As String
        Try
            If dbug Then
                msg = "Saving session"
                t1 = ""
                t2 = ""
                t3 = ""
                t4 = ""
                t5 = ""
                t6 = ""
                mod_trace(fname, msg, sessname, t1, t2, t3, t4, t5, t6)
            End If

            If sessname <> "" Then
                session = New AQT_Session(sessname, False)
            Else
                If AQTSession Is Nothing Then
                    AQTSession = New AQT_Session("", False)
                End If
                session = AQTSession
            End If
            session.sessdesc.parmvalue = sessdesc
            session.ClearSession()

            ' Windows are saved before the session parameters are written. Exceptions are caught;
            ' with dbug off a failed save is shown in a message box.
            session.SaveSession(statmsg, sessended)
            session.SaveSessionParameters()

            If dbug Then
                t6 = "Saved session"
                t5 = ""
                t4 = ""
                t3 = ""
                t2 = ""
                t1 = ""
                msg = ""
                ' The trace text is held in t6 here and passed in the message position; all the
                ' other arguments are empty.
                mod_trace(fname, t6, sessname, t5, t4, t3, t2, t1, msg)
            End If
        Catch ex As Exception
            If dbug Then
                msg = ex.Message
                t1 = ""
                t2 = ""
                t3 = ""
                t4 = ""
                t5 = ""
                t6 = ""
                ' On failure the session name goes in the message position and the exception text
                ' follows it.
                mod_trace(fname, sessname, msg, t1, t2, t3, t4, t5, t6)
            Else
                MsgBox("Cannot save session: " & ex.Message)
            End If
        End Try
    End Sub
    Friend Function SessionExists(ByVal SessionName As String) As Boolean
        Try
            ' Any exception while building the path or checking the folder yields False rather
            ' than propagating.
            SessionExists = direxists(GetSessionDirectory(SessionName))
        Catch ex As Exception
            SessionExists = False
        End Try
    End Function
    Private Sub SaveDBSession_unused(ByVal sess As AQT_Session, ByVal dbsess As DBsession)

    End Sub
    Private Sub OpenDBSession_unused(ByVal sess As AQT_Session, ByVal dbsess As DBsession)
    End Sub

    ''' <summary>
    ''' Returns session folder names from MainSessionDir in collection_sort order, leaving out the
    ''' active session. A folder is listed only if it has subfolders; with AllSessions False only
    ''' "$" system sessions are listed. NumActiveSessions counts system sessions whose saved
    ''' sessended value is not "y". Any exception ends the scan and returns what was collected so
    ''' far.
    ''' </summary>
    Friend Function GetSavedSessions(ByVal AllSessions As Boolean, Optional ByRef NumActiveSessions As Short = 0, Optional ByVal DeleteEmptySessions As Boolean = False) As Collection
        Dim sessions As New Collection, coll As Collection
        Dim sessfname As String
        Dim actsess As String = ""
        Dim avdir As String
        NumActiveSessions = 0
        Try
            avdir = MainSessionDir
            coll = GetDirectoriesInDir(avdir)
            If coll Is Nothing Then Exit Try

            If AQTSession IsNot Nothing Then
                actsess = AQTSession.sessid
            End If

            coll = collection_sort(coll, True)

            For Each pdir As String In coll
                sessfname = file_fname(pdir)
                Dim subs As Collection = GetDirectoriesInDir(pdir)
                ' Nothing here stops the whole scan, not just this entry, so the returned
                ' collection may hold only the earlier names.
                If subs Is Nothing Then Exit Try
                Dim sysess As Boolean = sess.IsSystemSession(sessfname)
                ' The active session is never listed or deleted here, but it can still be counted
                ' below.
                If actsess <> sessfname Then

                    'if parm files found, then don't delete
                    If subs.Count > 0 Then
                        If AllSessions Then
                            sessions.Add(sessfname)
                        Else
                            If sysess Then    'if set to not show all sessions, show just autosave sessions
                                sessions.Add(sessfname)
                            End If
                        End If
                    Else
                        If DeleteEmptySessions Then ' if params to delete sessions with no dirs is set to true, delete
                            DeleteDirectory(pdir, True, True)
                            ' Clearing pdir marks the folder as deleted so the counting step below
                            ' skips it.
                            pdir = ""

                        End If
                    End If
                End If


                ' Each remaining system session is loaded from disk to read sessended; for
                ' example, two "$" sessions with sessended "n" and "y" give NumActiveSessions 1.
                If sysess And pdir <> "" Then
                    Dim tsess As AQT_Session = sess.OpenSavedSession(sessfname)
                    If tsess IsNot Nothing AndAlso tsess.sessended.parmvalue <> "y" Then
                        NumActiveSessions += 1
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return sessions

    End Function
    ''' <summary>
    ''' Restores windows from the session's subfolders, whose names (s2) are sorted by
    ''' collection_sort2. Four passes by name prefix open DB explorer windows, then SQL, Query
    ''' Builder and Data Display windows. The window whose subfolder name matches the saved
    ''' ActiveForm value is activated last. Only the DB pass increments numreopened, so a session
    ''' holding only SQL windows returns False.
    ''' </summary>
    Friend Function OpenSavedSession(sessid As String, ts As ToolStrip, stat As ToolStripLabel, delete_on_finish As Boolean) As Boolean
        Dim fname As String = "OpenSavedSession"
        Dim numreopened As Short
        Dim sess As AQT_Session = Nothing
        Dim mform As Form = Nothing, aform As Form = Nothing

        Dim Msg As String = "Restoring "
        Try
            sess = New AQT_Session(sessid, True)
            sess.OpenSessionFile()

            Dim subd As Collection = sess.GetSessionSubDirectories()
            ' Returning here happens before the toolbar is shown, so ts needs no reset on this
            ' path.
            If subd Is Nothing Then Return False
            subd = collection_sort2(subd, True)

            ' The toolbar is visible only while DB windows are restored.
            If ts IsNot Nothing Then
                ts.Visible = True
            End If
            For Each d As twovals In subd
                If d.s2.StartsWith("DB") Then
                    Dim dbsess As DBsession = New DBsession(sess, d.s2)
                    Dim db As dbatab = dbsess.OpenSavedSession(d.s1, stat)
                    mform = db
                    If db IsNot Nothing Then
                        numreopened += 1
                        ' aform changes only when the DB window actually opened.
                        If sess.ActiveForm.parmvalue = d.s2 Then aform = db
                    End If
                End If
            Next
            If ts IsNot Nothing Then
                ts.Visible = False
            End If
            stat.Text = Msg & "SQL windows"
            For Each s As twovals In subd
                If s.s2.StartsWith("SQL") Then
                    Dim sesq As sqlsession = New sqlsession(sess, s.s2)
                    Dim sq As dbasql = sesq.OpenSavedSession(s.s1, stat)
                    mform = sq
                    If sess.ActiveForm.parmvalue = s.s2 And (sq IsNot Nothing) Then aform = sq
                End If
            Next
            stat.Text = ""
            stat.Text = Msg & "Query Bulder windows"
            For Each s As twovals In subd
                If s.s2.StartsWith("QB") Then
                    Dim sesq As qbsession = New qbsession(sess, s.s2)
                    Dim sq As dbagui = sesq.OpenSavedSession(s.s1, stat)
                    mform = sq
                    If sess.ActiveForm.parmvalue = s.s2 And (sq IsNot Nothing) Then aform = sq
                End If
            Next
            stat.Text = ""
            stat.Text = Msg & "Data Display windows"
            For Each d As twovals In subd
                If d.s2.StartsWith("DATA") Then
                    Dim ses As datasession = New datasession(sess, d.s2)
                    Dim dat As dbadata = ses.OpenSavedSession(d.s1, stat)
                    mform = dat
                    If sess.ActiveForm.parmvalue = d.s2 And (dat IsNot Nothing) Then aform = dat
                End If
            Next
            stat.Text = ""

            If aform IsNot Nothing Then
                aform.Activate()
            End If

        Catch ex As Exception
            err_msg_debug(fname, ex.Message, "")
            ' Any failure during the restore resets the count, so the caller gets False even if
            ' some windows opened.
            numreopened = 0
        End Try
        Try

            If Not sess Is Nothing Then
                ' This runs in its own Try so it also runs after a failed restore. With
                ' delete_on_finish, system sessions ("$") are deleted once opened; named sessions
                ' are kept.
                If delete_on_finish And sessid.StartsWith("$") Then
                    sess.DeleteSession(False)
                End If
            End If
            If ts IsNot Nothing Then
                ts.Visible = False
            End If
        Catch ex As Exception

        End Try

        Return numreopened > 0
    End Function

    ''' <summary>
    ''' Shows dbasessions in open mode 1 with all sessions listed and returns the chosen name. It
    ''' returns "" on cancel or when the user declines to close the open MDI children. Children are
    ''' closed before returning, and when session_autosave is on, ClearSession is called on the
    ''' current AQTSession.
    ''' </summary>
    Friend Function OpenSessionDialog() As String
        Dim sessname As String = "", fname As String
        Try
            dbasessions.selected_session = ""
            dbasessions.openmode = 1
            dbasessions.ShowAll = True
            dbasessions.ShowDialog()
            If dbasessions.ResponseOK And dbasessions.selected_session <> "" Then
                If dbamdi.MdiChildren.Length > 0 Then
                    If MsgBox("This will close all your existing windows. Do you want to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                        sessname = ""
                        ' Leaving here keeps sessname "", so the caller opens nothing.
                        Exit Try
                    End If
                    Dim frm As Form
                    For Each frm In dbamdi.MdiChildren
                        frm.Close()
                    Next
                End If

                If session_autosave And AQTSession IsNot Nothing Then
                    AQTSession.ClearSession()
                End If


                sessname = dbasessions.selected_session
            End If

        Catch ex As Exception
            fname = "OpenSessionDialog"
            err_msg_debug(fname, ex.Message, "")
        End Try

        Return sessname
    End Function
    ''' <summary>
    ''' Builds an unnamed session, creates its folder and writes its session file; any failure
    ''' returns Nothing.
    ''' </summary>
    Friend Function CreateSession() As AQT_Session
        Try
            Dim sess As New AQT_Session("", False)
            sess.CreateSessionDir()
            sess.SaveSessionFile()
            Return sess
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the four-argument overload, this loads only the session file and restores no windows;
    ''' it returns Nothing on failure.
    ''' </summary>
    Friend Function OpenSavedSession(sessid As String) As AQT_Session
        Dim sess As AQT_Session

        Try
            sess = New AQT_Session(sessid, True)
            sess.OpenSessionFile()
            Return sess
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes each parameter as one name=value line through aqtparm.ToString and skips empty
    ''' values, so those do not appear in the file. If the file cannot be opened it returns quietly,
    ''' with a debug message only when dbug is on. Closing happens in a separate Try so the writer
    ''' is closed even when a write throws.
    ''' </summary>
    Friend Sub SaveSessionParms(ByVal filename As String, ByVal sessionparms As Collection)
        Dim pfile As IO.StreamWriter = Nothing
        Dim openmsg, fname, msg As String
        Try
            openmsg = file_open(pfile, filename, False, True)
            If pfile Is Nothing Then
                If dbug Then
                    msg = ""
                    fname = "Unable to save session parms"
                    err_msg_debug(msg, fname, openmsg)
                End If

                Exit Sub
            End If
            For Each v As aqtparm In sessionparms

                If v.parmvalue <> "" Then
                    file_write(pfile, v.ToString)
                End If
            Next
        Catch ex As Exception
            If dbug Then
                fname = "SaveSessionParms"
                msg = ex.Message
                mod_trace(fname, msg, "", "", "", "", "", "", "")
            Else
                MsgBox("Cannot save session parms: " & ex.Message)
            End If
        End Try
        Try
            If Not pfile Is Nothing Then
                file_close(pfile)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Function GetSessionDirectory(sessid As String) As String
        Return MainSessionDir & sessid
    End Function
    ''' <summary>
    ''' Errors from RenameDirectory come back through errmsg; any exception is swallowed.
    ''' </summary>
    Friend Sub RenameExistingSession(ByVal oldname As String, ByVal newname As String, ByRef errmsg As String)
        Try
            RenameDirectory(GetSessionDirectory(oldname), newname, errmsg)
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub DeleteSession(sessid As String, showerrmsg As Boolean)
        Dim r As Object

        Try
            ' An empty id would make GetSessionDirectory return MainSessionDir itself, so it is
            ' rejected before any delete.
            If sessid <> "" And sessid IsNot Nothing Then
                r = DeleteDirectory(GetSessionDirectory(sessid), True, True)
                ' A non-empty r means the delete failed; it is shown only when showerrmsg is set.
                If showerrmsg And r <> "" Then MsgBox("Cannot delete session: " & r)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mode 2 opens the same dialog for managing sessions rather than picking one to open.
    ''' </summary>
    Friend Sub ManageSessions()
        Try
            dbasessions.openmode = 2
            dbasessions.ShowAll = True
            dbasessions.ShowDialog()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' True when any DB explorer, SQL or Query Builder window is open; Data Display windows are not
    ''' counted. Any exception yields False.
    ''' </summary>
    Friend Function SessionHasSomethingToSave() As Boolean
        Dim found As Boolean = False

        Try
            Dim db As Collection = dbamdi.GetDBExplorerForms
            Dim sqls As Collection = dbamdi.GetSQLForms
            Dim qb As Collection = dbamdi.GetQBForms
            found = db.Count > 0 Or sqls.Count > 0 Or qb.Count > 0
        Catch ex As Exception

        End Try

        Return found
    End Function

    ''' <summary>
    ''' Nothing or "" gives False; otherwise the "$" prefix alone decides.
    ''' </summary>
    Friend Function IsSystemSession(sessid As String) As Boolean
        Try
            If sessid Is Nothing Or sessid = "" Then Return False
            Return sessid.StartsWith("$")
        Catch ex As Exception

        End Try
        Return False


    End Function
    ''' <summary>
    ''' Text for rejecting user-chosen names, since "$" marks system sessions throughout this class.
    ''' </summary>
    Friend Function sysmsg() As String
        Return "Session Name cannot start with a $, as this is reserved for system-saved sessions"
    End Function

End Class

    ''' <summary>
    ''' HasChanged is set only through the parmvalue setter and is never reset in this class;
    ''' writing vparmvalue directly bypasses the tracking.
    ''' </summary>
    Friend Class aqtparm
        Friend vparmname As String
        Friend vparmvalue As String
        Friend HasChanged As Boolean
        Public Property parmname() As String
            Get
                Return vparmname

            End Get
            Set(ByVal value As String)
                vparmname = value
            End Set
        End Property
        Public Property parmvalue() As String
            Get
                Return vparmvalue

            End Get
            Set(ByVal value As String)
                ' Assigning an equal value leaves HasChanged as it was; for example, setting "y"
                ' over "y" keeps it False.
                If vparmvalue <> value Then
                    HasChanged = True
                End If
                vparmvalue = value
            End Set
        End Property
        Public ReadOnly Property parmvalueB() As String
            Get
                Return is_yes(vparmvalue)
            End Get
        End Property
        Public Property parmvalueI() As Integer
            Get
                ' Non-numeric or empty values give 0; "12" gives 12, and "12.6" is numeric, so
                ' CInt rounds it to 13.
                If IsNumeric(parmvalue) Then
                    Return CInt(parmvalue)
                End If
                Return 0
            End Get
            Set(ByVal value As Integer)
                ' Going through parmvalue keeps change tracking for integer writes.
                parmvalue = value.ToString
            End Set
        End Property
        ''' <summary>
        ''' SaveSessionParms writes parameter files in this name=value form.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return vparmname & "=" & vparmvalue
        End Function
        Friend ReadOnly Property IsTrue() As Boolean
            Get
                Return is_yes(vparmvalue)
            End Get
        End Property

    End Class

