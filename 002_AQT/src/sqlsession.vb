''' <summary>
''' Represents one saved SQL window within an AQT_Session, stored in its own subdirectory, named by
''' sessionid, under the session directory. The constructor builds a Collection of named aqtparm
''' settings. ReadSQLSessionFile fills them from sessioninfo.txt, and OpenSQLSession uses them with
''' the text of sql.txt to open and show a dbasql form. SaveSessionParms and SaveSQL write them
''' back. OpenSavedSession runs the read and open steps in that order. Exported grids and their
''' layouts sit as numbered files in the same directory.
''' </summary>
Friend Class sqlsession
    Friend sessionid As String			'identifier for this session
    Friend aqtsess As AQT_Session			'session object that this sqlsession class
    'belogns to
    Friend sessionparms As Collection			'parameters in the session file
    Friend f As dbasql			'form
    Friend dbname As aqtparm
    Friend caption As aqtparm
    Friend buttoncaption As aqtparm
    Friend buttonid As aqtparm
    Friend listboxpos As aqtparm
    Friend showgrid As aqtparm
    Friend showmultgrids As aqtparm
    Friend linenumbers As aqtparm
    Friend linewrap As aqtparm
    Friend tablename As aqtparm
    Friend queryname As aqtparm
    Friend querytime As aqtparm
    Friend currenttab As aqtparm
    Friend maxrows As aqtparm
    Friend IsActiveForm As aqtparm
    Friend IsModified As aqtparm

    'constructor
    Public Sub New(ByVal sess As AQT_Session, ByVal sqlnum As Short)
        ' The number is padded to two digits, so sqlnum 3 gives sessionid SQL03 and, below the
        ' session directory, the folder SQL03.
        sessionid = "SQL" & sqlnum.ToString("00")

        aqtsess = sess

        Call AddSessionParms()
    End Sub

    'constructor with specific session id
    Public Sub New(ByVal sess As AQT_Session, ByVal dirshortname As String)
        ' The id, and so the folder name, is the given directory name unchanged.
        sessionid = dirshortname

        aqtsess = sess

        Call AddSessionParms()
    End Sub

    ''' <summary>
    ''' Each setting is registered under the key text used in the session file, which differs from
    ''' some field names: currenttab is stored as tab and IsActiveForm as IsActive.
    ''' </summary>
    Private Sub AddSessionParms()
        sessionparms = New Collection
        dbname = AddParm("dbname")
        listboxpos = AddParm("listboxpos")
        showgrid = AddParm("showgrid")
        showmultgrids = AddParm("showmultgrids")
        linenumbers = AddParm("linenumbers")
        linewrap = AddParm("linewrap")
        tablename = AddParm("tablename")
        queryname = AddParm("queryname")
        querytime = AddParm("querytime")
        currenttab = AddParm("tab")
        maxrows = AddParm("maxrows")
        caption = AddParm("caption")
        IsActiveForm = AddParm("IsActive")
        IsModified = AddParm("IsModified")
        buttoncaption = AddParm("ButtonCaption")
        buttonid = AddParm("buttonid")

        f = Nothing
    End Sub

    Private Function AddParm(ByVal ParmName As String) As aqtparm
        Dim p As New aqtparm
        p.parmname = ParmName
        ' Adding the setting to sessionparms is what lets the file reader and SaveSessionParms see
        ' it; a field created without AddParm would be neither loaded nor saved.
        sessionparms.Add(p)
        Return p
    End Function

    Friend Function GetSQLSessionDirName() As String
        Return aqtsess.SessionDir & "\" & sessionid
    End Function

    Friend Function GetSQLSessionFileName() As String
        Return GetSQLSessionDirName() & "\sessioninfo.txt"
    End Function

    Friend Function GetSQLFileName() As String
        Return GetSQLSessionDirName() & "\sql.txt"
    End Function

    Friend Function GetSQLGridFileName(ByVal gridno As Short) As String
        ' A gridno of 1 yields grid01.grd inside the session folder.
        Return GetSQLSessionDirName() & "\grid" & gridno.ToString("00") & ".grd"
    End Function

    Friend Function GetSQLGridLayoutFileName(ByVal gridno As Short) As String
        Return GetSQLSessionDirName() & "\grid" & gridno.ToString("00") & "_layout.txt"
    End Function

    Friend Function GetSQLGridLayoutFileName(ByVal export_file As String) As String
        Dim gridbasename As String

        Try
            ' Derives the layout name from an export path, so grid02.grd becomes
            ' grid02_layout.txt; an exception leaves an empty string.
            gridbasename = Replace(export_file, ".grd", "_layout.txt")
        Catch ex As Exception
            gridbasename = ""
        End Try

        Return gridbasename

    End Function
    Friend Function OpenSavedSession(ByVal fulldirname As String, ByVal stat As System.Windows.Forms.ToolStripStatusLabel) As dbasql
        Dim procname As String = "SQLSession>OpenSavedSession"
        Dim f As dbasql

        Try

            ' The session file must be read first so that dbname, tablename and the other settings
            ' are set before the form is built; a missing file returns Nothing.
            If ReadSQLSessionFile() Then
                f = OpenSQLSession(stat)
            Else
                Return Nothing
            End If

            Return f

        Catch ex As Exception
            err_msg_debug(procname, ex.Message, "")
            Return Nothing
        End Try

    End Function


    Friend Function ReadSQLSessionFile() As Boolean
        Dim procname As String = "ReadSQLSessionFile"

        Try
            'check for existence of sql file
            Dim filename As String = GetSQLSessionFileName()

            If fileexists(filename, False) Then
                Dim lines As Collection = read_file_lines(filename, "", 0)
                Call Update_parms_from_lines(lines, sessionparms)

            Else
                err_msg_debug(procname, "SQL Session file does not exist", "")
                Return False
            End If

            Return True
        Catch ex As Exception
            err_msg_debug(procname, ex.Message, "")
            Return False
        End Try

    End Function

    Friend Function OpenSQLSession(ByVal stat As System.Windows.Forms.ToolStripStatusLabel) As dbasql
        Dim procname As String = "OpenSQLSession"
        Dim f As dbasql

        Try
            'get sql from sql file
            Dim sql As String = read_file(GetSQLFileName, 0, False, True, False, True, True, "")

            'open sql form with sql and all window settings from sessionfile
            Dim db As AQTDatabase = Databases.GetDBWithName(dbname.parmvalue)

            ' The database is looked up by the stored dbname. setvars gets the saved SQL, table,
            ' query and the list box and grid flags, and then the window layout is applied from
            ' this session before Show.
            f = dbamdi.getsqlform(True, True)
            With f
                .setvars(sql, db, tablename.parmvalue, "", "", queryname.parmvalue, querytime.parmvalue, False, True, True, listboxpos.IsTrue, showgrid.IsTrue, False)

                'set window parms
                .SessSetWindowFromSession(Me)
                .Show()
                .Activate()
            End With

            Return f
        Catch ex As Exception
            err_msg_debug(procname, ex.Message, "")
            Return Nothing
        End Try
    End Function

    Friend Function GetExportedGridFiles() As Collection
        Dim grdcoll As New Collection


        Try

            ' Lists every .grd file in the session folder; any failure is swallowed and returns
            ' the files found so far, possibly none.
            For Each filename As String In ModFile.GetFilesInDir(GetSQLSessionDirName, "*.grd")
                grdcoll.Add(filename)
            Next

        Catch ex As Exception

        End Try

        Return grdcoll

    End Function

    Public Sub SaveSessionParms()
        ' Writes every registered setting to sessioninfo.txt.
        sess.SaveSessionParms(GetSQLSessionFileName, sessionparms)
    End Sub

    Public Sub SaveSQL(ByVal sql As String)
        save_file(GetSQLFileName, sql, False, True, False, False, False, False)
    End Sub
    Public Sub CreateSessionDir()

        Try

            Create_Dir_If_Doesnt_Exist(GetSQLSessionDirName, False)

        Catch ex As Exception

        End Try

    End Sub
    Public Sub Remove()

        Try

            ' Deletes the whole session folder, including the SQL text, the settings and any
            ' exported grids.
            DeleteDirectory(GetSQLSessionDirName, True, False)

        Catch ex As Exception

        End Try

    End Sub

    Friend Sub CheckSessionExists(ByVal stat As System.Windows.Forms.ToolStripStatusLabel)

        Try
            aqtsess.CheckSessionExists(stat)
        Catch ex As Exception

        End Try

    End Sub
End Class
