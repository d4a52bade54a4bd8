Imports System.IO


Friend Class AQTAuditInfo

    ''' <summary>
    ''' Builds the audit path from audit_dir and the audit_file template. It replaces
    ''' &lt;osuser&gt;, and the date tokens as well when audit_date is set.
    ''' </summary>
    Public Function SetFileName(ByVal db As AQTDatabase) As String
        Dim w_str As String
        Dim nowtime As Date
        Dim audirdir As String

        w_str = opt.audit_file(db)
        nowtime = Now
        ' adjust file name

        w_str = Replace(w_str, "<osuser>", realuser)
        If opt.audit_date(db) Then
            w_str = Replace(w_str, "yyyy", nowtime.Year.ToString)
            w_str = Replace(w_str, "mm", nowtime.Month.ToString("00"))
            ' Replace is case-sensitive by default, so both cases are mapped to the month.
            w_str = Replace(w_str, "MM", nowtime.Month.ToString("00")) ' for lower/upper case differentiation
            w_str = Replace(w_str, "dd", nowtime.Day.ToString("00"))

            If InStr(w_str, "ww") > 0 Then
                Dim jdate As Short
                ' "/" divides as Double and the Short assignment rounds. Day 10 on a Wednesday
                ' (DayOfWeek 3) gives 13/7 + 1 ≈ 2.86, stored as 3.
                jdate = (nowtime.DayOfYear - nowtime.DayOfWeek + 6) / 7 + 1
                w_str = Replace(w_str, "ww", jdate.ToString("00"))
            End If
        End If
        ' create the subdirectory if needed
        audirdir = opt.audit_dir(db)
        ' The trailing backslash lets the file name be appended directly.
        If Not Right(audirdir, 1) = "\" Then audirdir = audirdir & "\"


        ' make sure the directory exists
        Call Create_Dir_If_Doesnt_Exist(audirdir, True)


        Return audirdir & w_str
    End Function

    Function WriteLine(ByRef db As AQTDatabase, _
ByRef s As String, _
Optional ByRef write_header As Boolean = False) As String
        ' Purpose  : Write a line to the audit file
        '
        ' Inputs   : the output string
        '
        ' Outputs  : error messaage
        '
        ' Calls    : clean_text3
        '
        ' Called by: writeout
        '
        ' Comments : gets the line width from options
        ' a header will place the database, user and time into the file
        Dim ws As StreamWriter
        Dim cleanstr As String
        Dim fname As String
        Dim linewid As Integer
        Dim awidth As Short

        Try
            If db Is Nothing Then
                Return ""
            End If

            fname = ""
            fname = Me.SetFileName(db)
            ' Opens in append mode and creates the file if it is absent.
            ws = New StreamWriter(fname, True)
            If write_header Then
                cleanstr = Now & "," & db.name & ",OSUser=" & realuser & ",DBUser=" & db.dbms_user & vbNewLine
                ws.Write(cleanstr)
            End If

            ' get the line length
            linewid = opt.audit_Width(db)
            ' awidth is a Short, so widths are capped at 32000 to stay below its 32767 limit.
            If linewid > 32000 Then
                awidth = 32000
            Else
                awidth = linewid
            End If

            cleanstr = clean_text3(s, awidth, False)

            ws.Write(cleanstr & vbNewLine)
            ws.Close()

            WriteLine = ""
        Catch myex As Exception
            Call err_msg("Error writing to audit file " & fname & vbNewLine & myex.Message)
            ' ws is Nothing when the file could not be opened.
            If Not ws Is Nothing Then
                ws.Close()
                ' Exception: "The process cannot access the file '<file path>' because it is being used by another process.";
            End If
            ' Callers get the error message. Success and a missing db both return "".
            WriteLine = myex.Message
        End Try
    End Function
End Class
