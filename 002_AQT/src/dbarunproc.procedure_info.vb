Partial Class dbarunproc
    ''' <summary>
    ''' Reads the parameters of the routine (proc_creator.proc_name, or the chosen section of an
    ''' Oracle package) into parminfo, one aqtparminfo each, in the routine's order.
    ''' </summary>
    Private Sub get_proc_info()
        Try
            procnamefull = get_tabname(db, proc_creator, proc_name, True)
            parminfo = New Collection
            IsFunction = proc_id2 <> "" AndAlso proc_id2.StartsWith("F", StringComparison.OrdinalIgnoreCase)
            If db Is Nothing Then Exit Sub
            Dim tname As String = proc_name
            If IsOraclePackage And SectionName <> "" Then tname = proc_name & "." & SectionName
            ' The catalogue file's parameter query (procparms) is used when it has one, else the driver's list.
            Dim pq As ExSysQuery = Get_System_Query(db, db.db_group.proc_query)
            If pq IsNot Nothing Then
                sql_parms_value(1) = proc_creator
                sql_parms_value(2) = tname
                disp_colinfo_array_new(db, amend_system_query(db, pq.text, "", ""), statlabel, comabort, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
                procparmnum_disp = query_results_rows
            Else
                getODBCProcCols(db, proc_creator, tname, "")
            End If
            For row As Integer = 1 To query_results_rows
                Dim p As New aqtdbinterface.aqtparminfo
                p.parmname = query_results(row, 1) & ""
                p.parmptype = CShort(Val(query_results(row, 2)))
                p.parmtype = CShort(Val(query_results(row, 3)))
                p.parmprec = CInt(Val(query_results(row, 4)))
                p.parmdtype = query_results(row, 5) & ""
                p.parmscale = CShort(Val(query_results(row, 6)))
                p.parmnulls = (query_results(row, 7) = "Y")
                p.parmvalue = ""
                parminfo.Add(p)
            Next
            procparmnum = parminfo.Count
        Catch ex As Exception
            err_msg_simple("dbarunproc > get_proc_info", ex.Message, "")
        End Try
    End Sub
End Class
