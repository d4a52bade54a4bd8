''' <summary>
''' Represents one saved workspace session as a folder under the main session directory, named by
''' sessid, plus a few named parameters (date, description, ended flag, active window) held in
''' sessionparms. SaveSession walks the open database explorer, SQL, data display and query builder
''' windows, creates a child session object for each through the Add*Session methods, lets each
''' window write itself into its own subfolder, records which one was the active MDI child, and then
''' writes sessioninfo.txt. Reading works the other way: OpenSessionFile refills the parameters, and
''' the Get*Names methods read each child's file from the sorted list built by
''' GetSessionSubDirectories. Create, delete, rename and clear all act on SessionDir.
''' </summary>
Friend Class AQT_Session
  Friend sessid As String

  Friend sessdate As aqtparm
  Friend sessdesc As aqtparm
  Friend sessended As aqtparm
  Friend sessionparms As Collection
  Friend ActiveForm As aqtparm

  Sub New(ByVal sess_id As String, ByVal openexisting As Boolean)
    If sess_id = "" Then
      ' The generated id is "$" followed by a 14-digit local timestamp, so two sessions created in
      ' the same second get the same id.
      sess_id = "$" & Now.ToString("yyyyMMddHHmmss")  'start with $ so it is sorted at the beginning of the list
    End If
    sessid = sess_id
    ' init must run before SetSessionDateTime because sessdate is created there; when opening an
    ' existing session, the date is left empty until OpenSessionFile reads it.
    init()
    If Not openexisting Then
      SetSessionDateTime()
    End If
  End Sub

  ''' <summary>
  ''' Each parameter object is held both in its own field and in sessionparms. Setting a field's
  ''' parmvalue therefore changes what SaveSessionFile writes, and values read into the collection
  ''' show up through the fields.
  ''' </summary>
  Private Sub init()
    sessionparms = New Collection
    sessdate = AddParm("SessionDate")
    sessdesc = AddParm("SessionDesc")
    sessended = AddParm("SessionEnded")
    ActiveForm = AddParm("ActiveForm")
  End Sub
  Private Sub SetSessionDateTime()
    sessdate.parmvalue = Now.ToString("yyyy-MM-dd HH:mm:ss")
  End Sub
  ''' <summary>
  ''' Returns the same instance that was added to the collection, not a copy, which is what keeps
  ''' the field and the collection entry linked.
  ''' </summary>
  Private Function AddParm(ByVal ParmName As String) As aqtparm
    Dim p As New aqtparm
    p.parmname = ParmName
    sessionparms.Add(p)
    Return p
  End Function
  Friend Function AddDBSession(ByVal f As dbatab) As DBsession
    ' The child is numbered by the window's own session number and keeps a reference to the
    ' window, so the window can later save into the child's folder.
    Dim x As New DBsession(Me, f.dbsessnum)
    x.f = f
    Return x
  End Function
  Friend Function AddSQLSession(ByVal f As dbasql) As sqlsession
    Dim x As New sqlsession(Me, f.sqlsessnum)
    x.f = f
    Return x
  End Function
  Friend Function AddQBSession(ByVal f As dbagui) As qbsession
    Dim x As New qbsession(Me, f.qbsessnum) With {.f = f}
    Return x
  End Function
  Friend Function AddDataSession(ByVal f As dbadata) As datasession
    Dim x As New datasession(Me, f.datasessnum) With {.f = f}
    Return x
  End Function
  Friend Sub SetSessionId(ByVal sess_id As String)
    ' Only the id changes; SessionDir and the file names are recomputed on every read and follow
    ' the new id, but no folder is moved.
    sessid = sess_id
  End Sub
  Friend ReadOnly Property SessionDir As String
    Get
      ' The main directory is joined directly to sessid, so it must end with a path separator for
      ' the result to be a subfolder.
      Return sess.MainSessionDir & sessid
    End Get
  End Property
  Friend ReadOnly Property AQTSessionFileName As String
    Get
      Return SessionDir & "\sessioninfo.txt"
    End Get
  End Property
  Friend ReadOnly Property AQTSessionParmsFile As String
    Get
      Return SessionDir & "\parms.txt"
    End Get
  End Property
  Public Sub CreateSessionDir()
    Try
      Create_Dir_If_Doesnt_Exist(SessionDir, True)
    Catch ex As Exception

    End Try
  End Sub
  Friend Sub DeleteSession(ByVal do_errmsg As Boolean)
    ' DeleteDirectory returns an empty string on success; any other text is shown only when the
    ' caller asks for it.
    Dim msg As String = DeleteDirectory(SessionDir, True, True)
    If Not msg = "" And do_errmsg Then
      MsgBox("Note: unable to delete session " & sessid & ". " & msg)
    End If
  End Sub
  Friend Sub ClearSession()
    'clear a session back to its original creation state; used when reloading previously closed forms from a session
    'it is easiest to simply delete each sessio subdirectory and let the routines to rewrite the session store it again as needed
    Try
      ' Without this guard an empty id would make SessionDir equal the main session directory, and
      ' every other session's folder would be deleted.
      If Not sessid = "" And Not sessid Is Nothing Then
        Dim subdirs As Collection = GetDirectoriesInDir(SessionDir)
        If Not subdirs Is Nothing Then
          For Each s As String In subdirs
            DeleteDirectory(s, True, False)
          Next
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub
  Friend Sub RenameSession(ByVal newname As String, ByVal do_errmsg As Boolean)
    RenameDirectory(SessionDir, newname, errmsg)
    If Not errmsg = "" And do_errmsg Then
      MsgBox("Note: unable to rename session " & sessid & " to " & newname & " " & errmsg)
    End If
  End Sub
  Friend Sub SaveSession(ByVal statmsg As ToolStripStatusLabel, ByVal Session_HasEnded As Boolean)
    Dim procname As String = "AQTSession>SaveSession"
    Try

      Dim statdef As String = "Saving Session"
      Dim curform As Form = Nothing

        Dim dblist As Collection = dbamdi.GetDBExplorerForms()
        Dim sqllist As Collection = dbamdi.GetSQLForms()
        Dim qblist As Collection = dbamdi.GetQBForms()
        Dim dispslist As Collection = dbamdi.GetDataForms()
      If dbug Then
        mod_trace(procname, sessid, SessionDir, "", "", "", "", "", "")
      End If

      ' The session folder has to exist before each child creates its own subfolder inside it.
      Create_Dir_If_Doesnt_Exist(SessionDir, True)


      If Not statmsg Is Nothing Then
        statmsg.Text = statdef & ". Database windows...."
      End If

      'save DB Sessions
      Dim x1 As dbatab
      For Each x1 In dblist
        curform = x1
        Dim dbsess As DBsession = AddDBSession(x1)
        ' The child folder is created before the window saves, because SessSaveSession writes into
        ' it.
        dbsess.CreateSessionDir()
        x1.SessSaveSession(dbsess, False, False)
        ' ActiveForm keeps the id of whichever window matched, so on reload the window that had
        ' focus can be identified; a match in a later loop overwrites an earlier one.
        If dbamdi.ActiveMdiChild Is x1 Then
          ActiveForm.parmvalue = dbsess.sessionid
        End If
      Next
      If Not statmsg Is Nothing Then
        statmsg.Text = statdef & ". SQL windows...."
      End If
      Dim x2 As dbasql
      For Each x2 In sqllist
        curform = x2
        Dim sqlsess As sqlsession = AddSQLSession(x2)
        sqlsess.CreateSessionDir()
        x2.SessSaveSession(sqlsess, False, False)
        If dbamdi.ActiveMdiChild Is x2 Then
          ActiveForm.parmvalue = sqlsess.sessionid
        End If
      Next
      If Not statmsg Is Nothing Then
        statmsg.Text = statdef & ". Data Display windows...."
      End If
      Dim x4 As dbadata
      For Each x4 In dispslist
        curform = x4
        Dim dispsess As datasession = AddDataSession(x4)
        dispsess.CreateSessionDir()
        x4.SessSaveSession(dispsess, False, False)
        If dbamdi.ActiveMdiChild Is x4 Then
          ActiveForm.parmvalue = dispsess.sessionid
        End If
      Next
      If Not statmsg Is Nothing Then
        statmsg.Text = statdef & ". Query Bulder windows...."
      End If
      Dim x3 As dbagui
      For Each x3 In qblist
        curform = x3
        Dim qbsess As qbsession = AddQBSession(x3)
        qbsess.CreateSessionDir()
        x3.SessSaveSession(qbsess, False, False)
        If dbamdi.ActiveMdiChild Is x3 Then
          ActiveForm.parmvalue = qbsess.sessionid
        End If
      Next
      ' The ended flag is only ever set here, never cleared, so a session saved once as ended
      ' stays marked ended.
      If Session_HasEnded Then
        sessended.parmvalue = "y"
      End If
      ' The date is restamped just before writing, so the file records the time of the last save
      ' rather than the time of creation.
      SetSessionDateTime()
      SaveSessionFile()

      If Not statmsg Is Nothing Then
        statmsg.Text = "Session Saved"
      End If
    Catch ex As Exception
      ' A failure in any window skips the remaining windows and the session file, but the error is
      ' reported instead of being raised.
      err_msg_debug(procname, ex.Message, "")
    End Try
  End Sub
  Friend Sub SaveSessionParameters()
    Try
      ' The old file is deleted first, so that with the option off no stale parameters remain for
      ' OpenSessionFile to reload.
      DeleteFile(AQTSessionParmsFile)
      If opt.RememberParms.value Then
        parms_write_global(AQTSessionParmsFile)
      End If
    Catch ex As Exception

    End Try
  End Sub
  Friend Sub SaveSessionFile()
    Try
      Dim filen As String = AQTSessionFileName
      sess.SaveSessionParms(filen, sessionparms)
    Catch ex As Exception
      ' Rethrown so that SaveSession's handler reports the failure.
      Throw
    End Try
  End Sub
  Friend Sub OpenSessionFile()
    Try
      Dim filen As String = AQTSessionFileName
      Dim linesIn As Collection = read_file_lines(filen, "", 0)
      ' Values are matched into the existing parameter objects, which also updates sessdate,
      ' sessdesc, sessended and ActiveForm.
      Update_parms_from_lines(linesIn, sessionparms)
      If opt.RememberParms.value Then  'reload parameters read if the option is turned on. otherwise use values in options file as final default
        parms_read(AQTSessionParmsFile)
      End If
    Catch ex As Exception

    End Try
  End Sub
  Friend Sub GetNumSubEntries_unused(ByRef numdb As Integer, ByRef numsql As Integer, ByRef numdisp As Integer, ByRef numqb As Integer)
    Try
      numdb = 0 : numsql = 0 : numdisp = 0 : numqb = 0
      Dim subdirs As Collection = GetDirectoriesInDir(SessionDir)
      If Not subdirs Is Nothing Then
        For Each f As String In subdirs
          ' Counts by prefix of the lowercased folder name; "db" and "data" do not overlap, so
          ' each folder adds to at most one counter.
          f = file_fname(f).ToLower
          If f.StartsWith("db") Then
            numdb += 1
          End If
          If f.StartsWith("sql") Then
            numsql += 1
          End If
          If f.StartsWith("data") Then
            numdisp += 1
          End If
          If f.StartsWith("qb") Then
            numqb += 1
          End If
        Next
      End If
    Catch ex As Exception

    End Try
  End Sub

  Friend Function GetSessionSubDirectories() As Collection
    Dim x As New Collection
    Try
      Dim subdirs As Collection = GetDirectoriesInDir(SessionDir)
      If subdirs Is Nothing Then
        Return x
      End If
      ' Each entry pairs the full path (s1) with the name returned by file_fname (s2); the
      ' Get*Names methods filter on s2.
      Dim subdirs_sorted As Collection = collection_sort(subdirs, True)
      For Each f As String In subdirs_sorted
        Dim x2 As New twovals(f, file_fname(f))
        x.Add(x2)
      Next
    Catch ex As Exception

    End Try
    Return x
  End Function

  Friend Function GetDBNames(ByVal SubDirs As Collection) As String
    GetDBNames = ""
    Try
      For Each d As twovals In SubDirs
        ' Folders whose short name starts with DB in any case are read as database sessions. For
        ' example, two such folders whose database names are A and B give "A, B".
        If d.s2.StartsWith("DB", StringComparison.OrdinalIgnoreCase) Then

          Dim dbsess As New DBsession(Me, d.s2)
          dbsess.ReadDBSessionFile()
          If Not GetDBNames = "" Then
            GetDBNames = GetDBNames & ", "
          End If
          GetDBNames = GetDBNames & dbsess.dbname2.parmvalue
        End If
      Next
    Catch ex As Exception

    End Try
  End Function
  Friend Function GetSQLNames(ByVal SubDirs As Collection) As String
    GetSQLNames = ""
    Try
      For Each d As twovals In SubDirs
        If d.s2.StartsWith("SQL", StringComparison.OrdinalIgnoreCase) Then

          Dim sqlsess As New sqlsession(Me, d.s2)
          sqlsess.ReadSQLSessionFile()
          If Not GetSQLNames = "" Then
            GetSQLNames = GetSQLNames & ", "
          End If
          GetSQLNames = GetSQLNames & sqlsess.caption.parmvalue
        End If
      Next
    Catch ex As Exception

    End Try
  End Function
  Friend Function GetQBNames(ByVal SubDirs As Collection) As String
    GetQBNames = ""
    Try
      For Each d As twovals In SubDirs
        If d.s2.StartsWith("QB", StringComparison.OrdinalIgnoreCase) Then

          Dim qbsess As New qbsession(Me, d.s2)
          qbsess.ReadSQLSessionFile()
          If Not GetQBNames = "" Then
            GetQBNames = GetQBNames & ", "
          End If
          GetQBNames = GetQBNames & qbsess.caption.parmvalue
        End If
      Next
    Catch ex As Exception

    End Try
  End Function
  Friend Function GetDataNames(ByVal SubDirs As Collection) As String
    GetDataNames = ""
    Try
      For Each d As twovals In SubDirs
        If d.s2.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then

          Dim Datasess As New datasession(Me, d.s2)
          Datasess.ReadDataSessionFile()
          If Not GetDataNames = "" Then
            GetDataNames = GetDataNames & ", "
          End If
          GetDataNames = GetDataNames & Datasess.caption.parmvalue
        End If
      Next
    Catch ex As Exception

    End Try
  End Function
  Friend Sub CheckSessionExists(ByVal stat As ToolStripStatusLabel)
    Try
      ' A save happens only when the folder is missing, and it is never marked as ended, so an
      ' existing session is left untouched.
      If Not direxists(SessionDir) Then
        If dbug Then
          mod_trace("Session Directory not found. Session will be saved.", "", "", "", "", "", "", "", "")
        End If
        SaveSession(stat, False)
      End If
    Catch ex As Exception

    End Try
  End Sub
  Friend Sub SaveMDIWindowState_unused(ByVal f As Form, ByVal OnlySaveChanges As Boolean, Optional ByVal SaveFile As Boolean = True)

  End Sub
End Class
