Partial Class dbamonflags
    ''' <summary>
    ''' Read-only property that returns db's db_group, read again on every access.
    ''' </summary>
    Private ReadOnly Property db_group() As AQTDBGroup
        Get
            Return db.db_group
        End Get
    End Property
End Class
