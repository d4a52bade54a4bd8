''' <summary>
''' Holds a header, six obj_type slots (0 to 5) passed to ModString.init_array, a flag and a
''' Collection of detail entries. GetDefaultEntry returns LastObjectDetailEntry when it is set.
''' Otherwise it returns the first entry whose ShowIf is empty or passes adm_showif for the
''' database, and falls back to the first entry if none passes. Only an empty collection gives
''' Nothing, traced when dbug is on.
''' </summary>
Friend Class AQTCfjObjDetail
    Public header As String = ""
    Public obj_type(5) As String
    Public flag As String = ""
    Public ObjDetailEntry As New Collection
    Public LastObjectDetailEntry As AQTCfgObjDetailEntry = Nothing

    Sub New()
        ModString.init_array(obj_type)
    End Sub

    Function GetDefaultEntry(ByVal db As AQTDatabase) As AQTCfgObjDetailEntry
        If Not Me.LastObjectDetailEntry Is Nothing Then Return Me.LastObjectDetailEntry

        If Me.ObjDetailEntry.Count > 0 Then
            Dim vObjDetailEntry As AQTCfgObjDetailEntry
            For Each vObjDetailEntry In Me.ObjDetailEntry
                If vObjDetailEntry.ShowIf = "" Then
                    Return vObjDetailEntry
                ElseIf adm_showif(db, vObjDetailEntry.ShowIf, Nothing) Then
                    Return vObjDetailEntry
                End If
            Next
            Return ObjDetailEntry.Item(1)
        End If

        If dbug Then Call mod_trace("AQTCfjObjDetail", "no entry found", "", "", "", "", "", "", "")
        Return Nothing
    End Function
End Class
