Partial Class dbavisexplain
    ''' <summary>
    ''' Formats the explained plan chosen in cmbexpl with the DB2 plan formatter (db2exfmt, or the
    ''' command the configuration gives) and shows its output, as RunIndexAdvisor runs db2advis.
    ''' </summary>
    Private Sub RunDb2PlanFormatter()
        Dim d As AQTDBGroup = db.db_group
        Try
            Dim commandfname As String = wintempdir & "aqtdb2f.bat"
            Dim outfile As String = wintempdir & "aqtexfmt.txt"
            ' Any earlier output is deleted first, so a run that writes nothing cannot open the
            ' previous run's plan.
            DeleteFile(outfile)
            ' With a user id and disable_save_pwd set, nothing runs, because the default template
            ' below writes <pwd> into the batch file.
            If db.uid <> "" And opt.disable_save_pwd.value Then
                MsgBox("For security reasons, this function can not be run")
                Exit Sub
            End If
            ' This text fills <timestamp>, which db2exfmt takes through -w to pick the explained
            ' statement.
            Dim timestamp As String = cmbexpl.Text.Trim
            If timestamp = "" Then
                MsgBox("Choose an explained statement first")
                Exit Sub
            End If
            Dim options As String = d.db2exfmt
            If options = "" Then
                options = "db2exfmt -d <dbname> [-u <uid> <pwd>] -w <timestamp> -n <expschema> -s <expsource> -g TIC -# 0 -o <outfile>"
            End If
            Dim cmd As String = "rem Running DB2 plan formatter" & vbCrLf & "echo off" & vbCrLf &
                replace_dbparms(options, "", outfile, timestamp, "%%", "%%") & vbCrLf
            save_file(commandfname, cmd, False, True, False, False, False, False)
            ' The output is opened only when RunCommandFile reports success.
            If RunCommandFile(commandfname) Then
                edit_file(outfile, Nothing)
            End If
            ' The batch file is removed whether or not the run succeeded, but an exception skips
            ' this step.
            If fileexists(commandfname, True) Then DeleteFile(commandfname)
        Catch ex As Exception
            MsgBox("Error during processing" & ex.Message)
        End Try
    End Sub
End Class
