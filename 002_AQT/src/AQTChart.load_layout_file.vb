Partial Class AQTChart
    ''' <summary>
    ''' Loads a chart that SaveChart wrote: the chart control's state from the file and, from the
    ''' chart script SaveChart attached as the last "--aqt chart" footer, the chart's own settings
    ''' (with SetSQL also its query). The script footer is taken off the chart again. A name
    ''' without a folder is looked for in the query folder.
    ''' </summary>
    Public Sub LoadLayoutFile(ByVal xc As Xceed.Chart.ChartControl, ByVal fname As String, Optional ByVal SetChart As Boolean = True,
                              Optional ByVal SetSQL As Boolean = True, Optional ByVal SetScriptAttributes As Boolean = False)
        Dim filename As String = fname
        Try
            If filename = "" Then Exit Sub
            If IsDLFile(filename) Then filename = DLGetLocalFile(filename)
            If file_dir(filename) = "" Then filename = opt.querydir.value & "\" & filename
            If Not fileexists(filename, True) Then
                err_msg_simple("AQTChart > LoadLayoutFile: ", "Chart file not found", filename)
                Exit Sub
            End If
            xc.State.LoadFromFile(filename)
            Dim script As String = ""
            For i As Integer = xc.Labels.Count - 1 To 0 Step -1
                Dim t As String = xc.Labels(i).Text & ""
                If t.StartsWith("--aqt chart", StringComparison.OrdinalIgnoreCase) Then
                    script = t
                    xc.Labels.RemoveAt(i)
                    Exit For
                End If
            Next
            If script <> "" And (SetChart Or SetScriptAttributes) Then
                Dim r As String = FromScript(script, SetSQL)
                If r <> "" And dbug Then mod_trace("LoadLayoutFile", r, filename)
            End If
            If SetChart Then Me.saveFileName = fname
        Catch ex As Exception
            err_msg_simple("AQTChart > LoadLayoutFile: ", ex.Message, filename)
        End Try
    End Sub
End Class
