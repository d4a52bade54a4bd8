' Stand-in for Microsoft DAO (Data Access Objects, the Jet/Access database engine), which can't be had here: the members
' the code calls. With no Jet engine the saved query definitions of an Access file can't be read, so a database opens
' only a file that exists, and asking it for a query definition is DAO's "item not found" error.
Namespace DAO

    Public Class Workspace
        Private ReadOnly m_open As New List(Of Database)

        Public Function OpenDatabase(name As String, exclusive As Boolean, [readOnly] As Boolean, connect As String) As Database
            Dim f As String = name
            If IO.Path.DirectorySeparatorChar <> "\"c Then f = f.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(f) Then Throw New IO.FileNotFoundException("Could not find file '" & name & "'.", name)
            Dim db As New Database(Me, IO.Path.GetFullPath(f))
            m_open.Add(db)
            Return db
        End Function

        Friend Sub Forget(db As Database)
            m_open.Remove(db)
        End Sub

        Public Sub Close()
            For Each db As Database In m_open.ToArray()
                db.Close()
            Next
        End Sub
    End Class

    Public Class Database
        Private ReadOnly m_ws As Workspace
        Private ReadOnly m_name As String
        Private m_closed As Boolean

        Friend Sub New(ws As Workspace, name As String)
            m_ws = ws
            m_name = name
        End Sub

        Public Function QueryDefs(name As String) As QueryDef
            If m_closed Then Throw New InvalidOperationException("Object invalid or no longer set.")
            ' no engine here reads the file's saved queries
            Throw New KeyNotFoundException("Item not found in this collection: " & name & " (no Jet engine to read the queries of " & m_name & ")")
        End Function

        Public Sub Close()
            m_closed = True
            m_ws.Forget(Me)
        End Sub
    End Class

    Public Class QueryDef
        Private ReadOnly m_sql As String

        Friend Sub New(sql As String)
            m_sql = sql
        End Sub

        Public ReadOnly Property SQL As String
            Get
                Return m_sql
            End Get
        End Property
    End Class

End Namespace
