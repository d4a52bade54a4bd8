''' <summary>
''' Describes one query-builder session saved beneath the main session's directory. Its folder is
''' named by sessionid and holds sessioninfo.txt for the parameter values, sql.txt for the query
''' text, and grid exports named gridNN.grd with matching _layout.txt files. Each named parameter
''' field is created by AddParm, which also adds it to sessionparms. ReadSQLSessionFile fills values
''' through that collection, and OpenQBSession then reads dbname and rundb from the fields.
''' Restoring goes through OpenSavedSession, which opens the window only after the parameter file
''' has loaded. Saving goes through SaveSessionParms and SaveSQL.
''' </summary>
Friend Class qbsession
    Friend sessionid As String
    Friend aqtsess As AQT_Session
    Friend sessionparms As Collection 'aqtparm
    Friend f As dbagui
    Friend dbname As aqtparm 'filename to be opened in QB
    Friend rundb As aqtparm 'db used for running the query
    Friend caption As aqtparm 'session caption
    Friend buttoncaption As aqtparm
    Friend buttonid As aqtparm
    Friend showgrid As aqtparm 'whether sql has been executed to create lower grid
    Friend queryname As aqtparm
    Friend querytime As aqtparm 'most recent execution of query
    Friend currenttab As aqtparm 'tab index on grid
    Friend maxrows As aqtparm 'max rows for retrieval.  Need this to see if different from actual prior query results
    Friend sessnum As aqtparm 'sess num
    Friend parentwindow As aqtparm 'parent window
    Friend parentexpr As aqtparm
    Friend union_showall As aqtparm 'union with duplicates or not
    Friend union_exprno As aqtparm 'current union expr number

    Public Sub New(ByVal sess As AQT_Session, ByVal sqlnum As Short)
        ' The id is "QB" plus at least two digits: sqlnum 3 gives "QB03" and 12 gives "QB12".
        sessionid = "QB" & sqlnum.ToString("00")
        aqtsess = sess
        AddSessionParms()
    End Sub
    ''' <summary>
    ''' The given directory short name becomes the id unchanged, so GetQBSessionDirName points at
    ''' that existing folder.
    ''' </summary>
    Public Sub New(ByVal sess As AQT_Session, ByVal dirshortname As String)
        Try
            sessionid = dirshortname
            aqtsess = sess
            AddSessionParms()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Starts a fresh collection each time. The parmname strings, not the field names, identify
    ''' each value in sessionparms; for example currenttab is "tab" and parentwindow is "parent".
    ''' </summary>
    Private Sub AddSessionParms()
        sessionparms = New Collection
        dbname = AddParm("dbname")
        rundb = AddParm("rundb")
        showgrid = AddParm("showgrid")
        queryname = AddParm("queryname")
        querytime = AddParm("querytime")
        currenttab = AddParm("tab")
        maxrows = AddParm("maxrows")
        caption = AddParm("caption")
        buttoncaption = AddParm("ButtonCaption")
        buttonid = AddParm("buttonid")
        parentwindow = AddParm("parent")
        parentexpr = AddParm("parentexpr")
        union_showall = AddParm("unionall")
        union_exprno = AddParm("unionexpr")
        sessnum = AddParm("sessnum")
        f = Nothing
    End Sub
    Private Function AddParm(ParmName As String) As aqtparm
        Dim p As New aqtparm
        p.parmname = ParmName
        ' Added without a key, so the collection keeps insertion order and does not reject a
        ' repeated name.
        sessionparms.Add(p)
        AddParm = p
    End Function

    Friend Function GetQBSessionDirName() As String
        GetQBSessionDirName = aqtsess.SessionDir & "\" & sessionid
    End Function
    Friend Function GetQBSessionFileName() As String
        GetQBSessionFileName = GetQBSessionDirName() & "\sessioninfo.txt"
    End Function
    Friend Function GetQBFileName() As String
        GetQBFileName = GetQBSessionDirName() & "\sql.txt"
    End Function
    Friend Function GetQBGridFileName(ByVal gridno As Short) As String
        ' For gridno 1 this gives "<session dir>\QB03\grid01.grd", and the layout overload below
        ' gives "grid01_layout.txt" in the same folder.
        GetQBGridFileName = GetQBSessionDirName() & "\grid" & gridno.ToString("00") & ".grd"
    End Function
    Friend Function GetQBGridLayoutFileName(ByVal gridno As Short) As String
        GetQBGridLayoutFileName = GetQBSessionDirName() & "\grid" & gridno.ToString("00") & "_layout.txt"
    End Function
    Friend Function GetQBGridLayoutFileName(ByVal export_file As String) As String
        Try
            ' Every ".grd" in the path is replaced, and a path without ".grd" comes back
            ' unchanged; any exception yields "".
            GetQBGridLayoutFileName = Replace(export_file, ".grd", "_layout.txt")
        Catch ex As Exception
            GetQBGridLayoutFileName = ""
        End Try
    End Function

    Friend Function OpenSavedSession(fulldirname As String, stat As ToolStripStatusLabel) As dbagui
        Dim rout As String = "QBSession>OpenSavedSession"
        Try
            If ReadSQLSessionFile() Then
                ' The window is opened only when the parameter file was read; a missing file or
                ' any error returns Nothing.
                OpenSavedSession = OpenQBSession(stat)
            Else
                OpenSavedSession = Nothing
            End If
        Catch ex As Exception
            err_msg_debug(rout, ex.Message, "")
            OpenSavedSession = Nothing
        End Try
    End Function
    Friend Function ReadSQLSessionFile() As Boolean
        Dim rout As String = "ReadQBSessionFile"
        Try
            Dim file As String = GetQBSessionFileName()
            If fileexists(file, False) Then
                Dim lines As Collection = read_file_lines(file, "", 0)
                Update_parms_from_lines(lines, Me.sessionparms)
            Else
                ' A missing sessioninfo.txt is logged and returns False, so no window is opened
                ' for a folder without saved parameters.
                err_msg_debug(rout, "QB Session file does not exist", "")
                Return False
            End If
            Return True
        Catch ex As Exception
            err_msg_debug(rout, ex.Message, "")
            Return False
        End Try
    End Function
    Friend Function OpenQBSession(stat As ToolStripStatusLabel) As dbagui
        Dim rout As String = "OpenQBSession"
        Dim dbgui As dbagui
        Dim db As AQTDatabase
        Dim dbrun As AQTDatabase = Nothing
        OpenQBSession = Nothing
        Try
            Dim file As String = GetQBFileName()
            Dim filecontents As String = read_file(file, 0, False, True, False, True, True, "")
            db = Databases.GetDBWithName(dbname.parmvalue)
            If rundb.parmvalue <> "" Then dbrun = Databases.GetDBWithName(rundb.parmvalue)
            ' Only the edit database is required; a blank rundb is simply not looked up. If the
            ' database cannot be found, the user is told and Nothing is returned.
            If db Is Nothing Then
                MsgBox("Query Builder window cannot be restored as database connection was closed or cannot be reestablished")
                Exit Function
            End If
            dbgui = dbamdi.getguiform(True, True)
            With dbgui
                ' setgui receives the database, the saved SQL text and this session object. The
                ' saved window settings are applied only after Show.
                .setgui(db, filecontents, 0, Me, False)
                .Show()
                .SessSetWindowFromSession(Me)
                .Activate()
            End With
            OpenQBSession = dbgui
        Catch ex As Exception
            err_msg_debug(rout, ex.Message, "")
            Exit Function
        End Try
    End Function
    Friend Function GetExportedGridFiles() As Collection
        GetExportedGridFiles = New Collection
        Try
            Dim f As String
            ' Collects the full paths of all .grd exports in the session folder; an error returns
            ' whatever was gathered, possibly an empty collection.
            For Each f In GetFilesInDir(GetQBSessionDirName(), "*.grd")
                GetExportedGridFiles.Add(f)
            Next
        Catch ex As Exception
        End Try
    End Function

    Public Sub SaveSessionParms()
        ' Writes sessionparms to sessioninfo.txt through sess.SaveSessionParms.
        sess.SaveSessionParms(GetQBSessionFileName(), sessionparms)
    End Sub
    Public Sub SaveSQL(sql As String)
        save_file(GetQBFileName(), sql, False, True, False, False, False, False)
    End Sub
    Public Sub CreateSessionDir()
        Try
            Create_Dir_If_Doesnt_Exist(GetQBSessionDirName(), False)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Remove()
        Try
            ' Deletes the whole session folder, including SQL, parameters and grid exports; errors
            ' are ignored.
            ModFile.DeleteDirectory(GetQBSessionDirName(), True, False)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub CheckSessionExists(stat As ToolStripStatusLabel)
        Try
            aqtsess.CheckSessionExists(stat)
        Catch ex As Exception
        End Try
    End Sub
End Class
