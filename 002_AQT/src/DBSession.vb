' Holds the saved state of one database tab inside an AQT_Session: a fixed set of named aqtparm
' values, a directory under the session directory named by sessionid, and the dbatab it reopens.
' The constructors set sessionid and build sessionparms, and each entry there is the same object
' held by one of the named fields, so filling a parm through the collection also fills the field.
' To restore a tab, OpenSavedSession calls ReadDBSessionFile to load sessioninfo.txt into those
' parms, then OpenDBSession connects with the stored connection string and database name and keeps
' the new tab in f. Remove deletes the session directory.
Imports System.IO

Class DBsession
    ''' <summary>
    ''' Name of this session's folder under aqtsess.SessionDir, either DB plus a two-digit number or
    ''' a short name given by the caller.
    ''' </summary>
    Friend sessionid As String
    Friend aqtsess As AQT_Session
    ''' <summary>
    ''' Every parm made by AddParm, in creation order; ReadDBSessionFile hands it to
    ''' Update_parms_from_lines, and SaveDBSession_unused writes it out.
    ''' </summary>
    Friend sessionparms As Collection

    'Session variables
    Friend dbname As aqtparm
    Friend dbname2 As aqtparm
    Friend connstring As aqtparm
    Friend tv_item As aqtparm
    Friend tvfav_item As aqtparm
    Friend tvquery_item As aqtparm
    Friend tv_top As aqtparm
    Friend tvfav_top As aqtparm
    Friend tvquery_top As aqtparm
    ''' <summary>
    ''' Set to Nothing on construction and assigned only after OpenDBSession gets a tab back from
    ''' do_connect.
    ''' </summary>
    Friend f As dbatab
    Friend displaytype As aqtparm
    Friend filterobj As aqtparm
    Friend filterschema As aqtparm
    Friend objlistitem As aqtparm
    Friend objdetailitem As aqtparm
    Friend searchtext As aqtparm
    Friend searchopt As aqtparm
    Friend searchuc As aqtparm
    Friend searchobjs As aqtparm
    Friend panelvert As aqtparm
    Friend usedb As aqtparm
    Friend buttoncaption As aqtparm
    Friend buttonid As aqtparm


    Sub New(sess As AQT_Session, dbnum As Short)

        ' The format pads the number to two digits, so dbnum 3 gives DB03, 12 gives DB12 and 123
        ' gives DB123.
        sessionid = "DB" + Format(dbnum, "00")
        aqtsess = sess
        AddSessionParms()

    End Sub

    ''' <summary>
    ''' Takes the directory name as given instead of building it from a number.
    ''' </summary>
    Sub New(sess As AQT_Session, dirshortname As String)

        sessionid = dirshortname
        aqtsess = sess
        AddSessionParms()

    End Sub

    ''' <summary>
    ''' Starts a new collection, so calling it again would replace every parm with a new one. The
    ''' names given to AddParm are the parm names, which differ from some field names, such as conn
    ''' for connstring and tvitem for tv_item.
    ''' </summary>
    Private Sub AddSessionParms()
        Dim a As aqtparm

        sessionparms = New Collection

        a = AddParm("dbname")
        dbname = a

        a = AddParm("dbname2")
        dbname2 = a

        a = AddParm("conn")
        connstring = a

        a = AddParm("tvitem")
        tv_item = a

        a = AddParm("tvfitem")
        tvfav_item = a

        a = AddParm("tvqitem")
        tvquery_item = a

        a = AddParm("tvtop")
        tv_top = a

        a = AddParm("tvftop")
        tvfav_top = a

        a = AddParm("tvqtop")
        tvquery_top = a

        a = AddParm("displaytype")
        displaytype = a

        a = AddParm("filterobj")
        filterobj = a

        a = AddParm("filterschema")
        filterschema = a

        a = AddParm("objlistitem")
        objlistitem = a

        a = AddParm("objdetailitem")
        objdetailitem = a

        a = AddParm("searchtext")
        searchtext = a


        a = AddParm("searchopt")
        searchopt = a

        a = AddParm("searchuc")
        searchuc = a

        a = AddParm("searchobjs")
        searchobjs = a

        a = AddParm("panelvert")
        panelvert = a

        a = AddParm("usedb")
        usedb = a

        a = AddParm("ButtonCaption")
        buttoncaption = a

        a = AddParm("buttonid")
        buttonid = a

        f = Nothing
    End Sub

    ''' <summary>
    ''' Returns the same instance it adds to sessionparms, which is how the fields and the
    ''' collection stay linked.
    ''' </summary>
    Private Function AddParm(ParmName As String) As aqtparm

        Dim sessparm As aqtparm

        sessparm = New aqtparm
        sessparm.parmname = ParmName
        sessionparms.Add(sessparm)
        AddParm = sessparm

    End Function

    Friend Function GetDBSessionDirName() As String

        ' For sessionid DB03 this gives SessionDir\DB03; the session and tv file names below are
        ' built inside it.
        GetDBSessionDirName = aqtsess.SessionDir + "\" + sessionid

    End Function
    Friend Function GetDBSessionFileName() As String

        GetDBSessionFileName = GetDBSessionDirName() + "\sessioninfo.txt"

    End Function
    Friend Function GetDBTvFileName() As String

        GetDBTvFileName = GetDBSessionDirName() + "\tv.txt"

    End Function

    ''' <summary>
    ''' Returns Nothing when the session file is missing or fails to read, or when the connection
    ''' fails; errors go to err_msg_debug instead of being thrown.
    ''' </summary>
    Friend Function OpenSavedSession(fulldirname As String, stat As System.Windows.Forms.ToolStripStatusLabel) As dbatab
        Dim tmp As Boolean

        Const errcontext As String = "DBSession>OpenSavedSession"

        Try
            ' The parms must be loaded first, because OpenDBSession reads connstring and dbname
            ' from them.
            tmp = ReadDBSessionFile()

            If Not tmp Then
                OpenSavedSession = Nothing
                Exit Function
            End If

            OpenSavedSession = OpenDBSession(stat)

        Catch ex As Exception
            err_msg_debug(errcontext, ex.Message, "")
            OpenSavedSession = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Any exception from creating the directory is caught and dropped, so this never throws.
    ''' </summary>
    Friend Sub CreateSessionDir()

        Try
            Create_Dir_If_Doesnt_Exist(GetDBSessionDirName(), False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes one line per parm, in sessionparms order, using each parm's ToString, to the path
    ''' from GetDBSessionFileName. On error it closes the file and shows a message box.
    ''' </summary>
    Friend Sub SaveDBSession_unused(filename As String)
        Dim file As StreamWriter = Nothing
        Dim p As aqtparm
        Try

            filename = GetDBSessionFileName()
            file_open(file, filename, False, True)

            For Each p In sessionparms

                file_write(file, p.ToString())
            Next

            file_close(file)

        Catch ex As Exception
            file_close(file)
            MsgBox("Unable to save session " + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when sessioninfo.txt exists and its lines were read and applied to
    ''' sessionparms. A missing file or any exception is reported through err_msg_debug and gives
    ''' False.
    ''' </summary>
    Friend Function ReadDBSessionFile() As Boolean

        Dim l As Collection
        Dim filename, errcontext, errmsg, t As String
        Try
            filename = GetDBSessionFileName()

            If fileexists(filename, False) Then
                l = ModFile.read_file_lines(filename, "", 0)

                Update_parms_from_lines(l, sessionparms)
            Else
                errcontext = "ReadDBSessionFile"
                errmsg = "DB Session file does not exist"

                err_msg_debug(errcontext, errmsg, filename)

                ReadDBSessionFile = False
                Exit Function
            End If


            ReadDBSessionFile = True
        Catch ex As Exception
            errcontext = "ReadDBSessionFile"
            errmsg = ex.Message
            t = ""

            err_msg_debug(errcontext, errmsg, t)

            ReadDBSessionFile = False
            Exit Function
        End Try


    End Function

    Friend Function OpenDBSession(stat As System.Windows.Forms.ToolStripStatusLabel) As dbatab
        Dim connresult As String
        Const errcontext As String = "OpenDBSession"
        Try
            ' Clearing newtab first means the check below sees only a tab made by this do_connect
            ' call, not one left over from an earlier connection.
            dbamdi.newtab = Nothing

            ' The connection string and database name come from the parms loaded by
            ' ReadDBSessionFile, and this session is passed as the last argument.
            connresult = do_connect(EncConnectionString(connstring.parmvalue, False, "", ""), dbname.parmvalue, "", "", "", 0, Nothing, stat, False, False, "", False, "", "", "", Nothing, "", Nothing, False, Me)

            ' Success depends only on whether newtab was set; the returned string is used just to
            ' build the error text.
            If dbamdi.newtab Is Nothing Then
                Dim m As String
                m = "Unable to connect to database " + connresult
                err_msg_debug(errcontext, m, "")
                OpenDBSession = Nothing
                Exit Function
            End If

            f = dbamdi.newtab
            OpenDBSession = f
        Catch ex As Exception
            err_msg_debug(errcontext, ex.Message, "")
            OpenDBSession = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deletes the session directory and whatever it contains; any exception is caught and dropped,
    ''' so this never throws.
    ''' </summary>
    Public Sub Remove()

        Try
            DeleteDirectory(GetDBSessionDirName(), True, True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Passes the call to the owning AQT_Session and discards any exception it raises.
    ''' </summary>
    Friend Sub CheckSessionExists(stat As System.Windows.Forms.ToolStripStatusLabel)


        Try
            aqtsess.CheckSessionExists(stat)
        Catch ex As Exception

        End Try

    End Sub

End Class
