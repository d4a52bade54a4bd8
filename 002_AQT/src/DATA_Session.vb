' Keeps the saved state of one data window as named parameters stored in its own directory under
' the parent session directory, plus the SQL text and exported grid files kept beside them. Each
' named field and its entry in sessionparms are the same object, so reading the session file fills
' the fields and saving the collection writes them. Restoring runs ReadDataSessionFile and then
' OpenDataSession, which builds the form from those values. Most methods catch exceptions and
' return Nothing, False or an empty collection, or do nothing, instead of throwing.
Imports AQTAdv.PromptResults
Imports AQT.ModFile
Imports System.Windows.Forms
Imports AQTAdv
Imports System.Management
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' Settings for a search over data results; by default it is a case-insensitive Contains search
''' that clears earlier results, with ORSearch set.
''' </summary>
Friend Class datafindoptions
    Public SearchString As Collection = New Collection
    Public ClearResults As Boolean = True
    Public Filter As String = ""
    Public CaseInsensitive As Boolean = True
    Public SearchType As String = "Contains"
    Public ColTypes As New Collection
    Public ORSearch As Boolean = True
End Class
Friend Class datasession

    'session data
    Friend sessionid As String
    Friend aqtsess As AQT_Session 'associated AQT session root object
    Friend sessionparms As Collection
    Friend f As dbadata 'associated data form object
    Friend dbname As aqtparm
    Friend caption As aqtparm
    Friend showlinkedgrid As aqtparm
    Friend queryname As aqtparm
    Friend querytime As aqtparm
    Friend currenttab As aqtparm
    Friend show_related As aqtparm
    Friend related_query As aqtparm
    Friend Currentrow As aqtparm
    Friend buttoncaption As aqtparm
    Friend buttonid As aqtparm
    Friend pivotdisplay As aqtparm
    Friend multresultsets As aqtparm
    Friend showparmspanel As aqtparm
    Friend displayingfile As aqtparm
    Friend layoutfile As aqtparm

    Public Sub New(sess As AQT_Session, datanum As Short)
        ' For datanum 3 the id, and so the directory name, is DATA03; values of 100 or more only
        ' get more digits, since the format pads and never truncates.
        sessionid = "DATA" & datanum.ToString("00")
        aqtsess = sess
        AddSessionParms()
    End Sub

    Public Sub New(sess As AQT_Session, dirshortname As String)
        ' Any exception is swallowed, so the object may be left without its parameters.
        Try
            sessionid = dirshortname
            aqtsess = sess
            AddSessionParms()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Building the collection here gives every parameter both a field reference and a collection
    ''' entry.
    ''' </summary>
    Private Sub AddSessionParms()
        sessionparms = New Collection
        dbname = AddParm("dbname")
        showlinkedgrid = AddParm("showgrid")
        queryname = AddParm("queryname")
        querytime = AddParm("querytime")
        currenttab = AddParm("tab")
        caption = AddParm("caption")
        show_related = AddParm("showrelated")
        related_query = AddParm("relquery")
        buttoncaption = AddParm("buttoncaption")
        buttonid = AddParm("buttonid")
        pivotdisplay = AddParm("pivot")
        multresultsets = AddParm("multresults")
        Currentrow = AddParm("currrow")
        showparmspanel = AddParm("showparmspanel")
        displayingfile = AddParm("dispfile")
        layoutfile = AddParm("layoutfile")
        ' No form is attached until a caller sets one.
        f = Nothing
    End Sub

    Private Function AddParm(ParmName As String) As aqtparm
        Dim parm As New aqtparm
        parm.parmname = ParmName
        sessionparms.Add(parm)
        Return parm
    End Function

    Friend Function GetDataSessionDirName() As String
        Return aqtsess.SessionDir & "\" & sessionid
    End Function

    Friend Function GetDataSessionFileName() As String
        Return GetDataSessionDirName() & "\sessioninfo.txt"
    End Function

    Friend Function GetDataFileName() As String
        Return GetDataSessionDirName() & "\sql.txt"
    End Function

    Friend Function GetDataGridFileName(gridno As Short) As String
        ' For gridno 1 this gives the session directory followed by \grid01.grd.
        Return GetDataSessionDirName() & "\grid" & gridno.ToString("00") & ".grd"
    End Function

    Friend Function GetDataGridLayoutFileName(gridno As Short) As String
        Return GetDataSessionDirName() & "\grid" & gridno.ToString("00") & "_layout.txt"
    End Function

    Friend Function GetDataGridLayoutFileNamexx(export_file As String) As String
        Try
            ' Every ".grd" in the path is replaced, so C:\x\grid01.grd becomes
            ' C:\x\grid01_layout.txt.
            GetDataGridLayoutFileNamexx = Replace(export_file, ".grd", "_layout.txt")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Friend Function OpenSavedSession(fulldirname As String, stat As ToolStripStatusLabel) As dbadata
        Dim err_source As String = "DATASession>OpenSavedSession"
        Try
            ' If the session file cannot be read, no form is opened and Nothing is returned.
            If ReadDataSessionFile() Then
                Return OpenDataSession(stat)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            err_msg_debug(err_source, ex.Message, "")
            Return Nothing
        End Try
    End Function

    Friend Function ReadDataSessionFile() As Boolean
        Dim err_source As String = "ReadDataSessionFile"
        Dim Sessionlines As Collection

        Try   'Read Data Session file
            Dim dsfn As String = GetDataSessionFileName()
            ' A missing file is logged and reported as False, leaving the parameter values
            ' unchanged.
            If fileexists(dsfn, False) Then
                Sessionlines = ModFile.read_file_lines(dsfn, "", 0)
                ' Lines are matched to the parameters in sessionparms, which are also the field
                ' objects.
                Update_parms_from_lines(Sessionlines, sessionparms)
            Else
                err_msg_debug(err_source, "Data Session file does not exist", "")
                Return False
            End If
            Return True
        Catch ex As Exception
            err_msg_debug(err_source, ex.Message, "")
            Return False
        End Try

    End Function

    Friend Function OpenDataSession(stat As ToolStripStatusLabel) As dbadata
        Dim err_source As String = "OpenDataSession"
        Dim newdata As dbadata

        Try
            Dim db As AQTDatabase = Databases.GetDBWithName(dbname.parmvalue)
            ' The form is created first and stays locked while the saved grid and settings are
            ' applied.
            newdata = dbamdi.getform(True, "", "", buttoncaption.parmvalue, "")
            With newdata
                .dbadata_locked = True
                .SessLoadGrid(Me)
                ' The grid info is read after SessLoadGrid, so the caption passed to setvars comes
                ' from the loaded grid.
                Dim agi As aqtsqlgridinfo = CType(CType(.GetXG(), Control).Tag, aqtsqlgridinfo)
                ' The highlights loaded with the grid are kept here and put back after setvars, so
                ' they survive that call.
                Dim highlights As Collection = .cellhighlights
                .setvars(Nothing, db, "", caption.parmvalue, CBool(multresultsets.parmvalueB), "", CBool(pivotdisplay.parmvalueB), Nothing, False, agi.grid_caption, Nothing, False, dbname.parmvalue) 'must do db here
                .cellhighlights = highlights
                .Show()
                ' The saved window layout is applied only after the form is shown.
                .SessSetWindowFromSession(Me)
                .set_buttons()
                .Activate()
            End With
            Return newdata
        Catch ex As Exception
            err_msg_debug(err_source, ex.Message, "")
            Return Nothing
        End Try

    End Function

    Friend Function GetExportedGridFiles() As Collection
        Dim FileList As New Collection
        Try
            ' Only .grd files are listed; if listing fails, the names gathered so far are
            ' returned.
            For Each filename As String In ModFile.GetFilesInDir(GetDataSessionDirName(), "*.grd")
                FileList.Add(filename)
            Next
        Catch ex As Exception
        End Try
        Return FileList
    End Function

    Public Sub SaveSessionParms()
        ' Writes all parameters in sessionparms to sessioninfo.txt in this session's directory.
        AQT.sess.SaveSessionParms(GetDataSessionFileName(), sessionparms)

    End Sub

    Public Sub SaveSQL(sql As String)
        save_file(GetDataFileName(), sql, False, True, False, False, False, False)
    End Sub

    Public Sub CreateSessionDir()
        Try
            Create_Dir_If_Doesnt_Exist(GetDataSessionDirName(), False)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Remove()
        Try
            ' The whole session directory is deleted, including the SQL text, the grid files and
            ' the session file.
            ModFile.DeleteDirectory(GetDataSessionDirName(), True, True)
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub RemoveLinkedGrid()
        Try
            ' Only grid 1 and its layout file are deleted; other grid files stay.
            ModFile.DeleteFile(GetDataGridFileName(1))
            ModFile.DeleteFile(GetDataGridLayoutFileName(1))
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
