''' <summary>
''' Holds one action's settings as public fields, with two read-only properties giving the entry
''' counts of its parameter and object-type collections.
''' </summary>
Friend Class admactionobj
    Public actionno As Short = 0
    Public objtypes As New Collection
    Public title As String = "" 'Full File name
    Public title2 As String = ""  'Nick Name
    Public actiontype As String = ""
    Public menu_group As String = ""
    Public ShowIf As String = ""
    Public image As String = ""
    Public ActionParms As New Collection
    Public user_entry As Boolean = False
    ''' <summary>
    ''' Can refer to another action object; it is Nothing by default.
    ''' </summary>
    Public system_entry As admactionobj = Nothing
    Public line_number As Short
    Public ReadOnly Property ActionParm_Count As Short
        Get
            ' Collection.Count is an Integer and is narrowed to Short on return.
            Return ActionParms.Count
        End Get
    End Property
    Public ReadOnly Property num_objtypes() As Short
        Get
            Return objtypes.Count
        End Get
    End Property
End Class
