''' <summary>
''' What the VB6 upgrade left for the DAO calls: the default DAO engine instance, whose
''' Workspaces(0) is the default workspace (get_access_viewdefn).
''' </summary>
Friend Module UpgradeSupport
    Friend DAODBEngine_definst As New DAODBEngine

    Friend Class DAODBEngine
        Private ReadOnly m_workspaces As New Dictionary(Of Integer, DAO.Workspace)

        Public Function Workspaces(ByVal index As Integer) As DAO.Workspace
            If Not m_workspaces.ContainsKey(index) Then m_workspaces(index) = New DAO.Workspace
            Return m_workspaces(index)
        End Function
    End Class
End Module
