''' <summary>
''' Keeps every AQTDBGroup in a collection keyed by the group's Key, and finds a group by its
''' configuration file name.
''' </summary>
Class AQTDBGroups

    Public Groups As New Microsoft.VisualBasic.Collection

    Sub Add(ByVal group As AQTDBGroup)
        Me.Groups.Add(group, group.Key)
    End Sub

    Sub Remove(ByVal group As AQTDBGroup)
        Me.Groups.Remove(group.Key)
    End Sub

    Function GetGroupwithCfgFile(ByVal cfgfile As String) As AQTDBGroup
        For Each g As AQTDBGroup In Me.Groups
            ' A group with an empty inifile never matches.
            If g.inifile <> "" And g.inifile = cfgfile Then
                Return g
            End If
        Next
        Return Nothing
    End Function

End Class
