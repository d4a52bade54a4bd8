''' <summary>
''' Holds a set of string settings, two Boolean flags and one admobj reference, exposing each
''' through a read/write property that simply stores and returns its backing field. Construction
''' runs an initializer that sets every string field to an empty string and the admobj reference to
''' Nothing. The class contains no other logic, so any meaning of these values comes from the code
''' that reads them.
''' </summary>
Friend Class admmonobj
    Private mvarmontype As String 'local copy
    Private mvarCaption As String 'local copy
    Private mvarobjname As String 'local copy
    Private mvarmonobj As admobj 'local copy
    Private mvarQuery As String
    Private mvarParms As String
    Private mvarWhere As String
    Private mvarShowIf As String
    Private mvarQueryPrompt As String
    ''' <summary>
    ''' Neither this flag nor ButtsAtTop is touched by the initializer, so both start as False, the
    ''' Boolean default.
    ''' </summary>
    Private mvarRefreshGrid As Boolean
    Private mvarButtsAtTop As Boolean
    ''' <summary>
    ''' Like every property here, the setter does no validation or trimming, so Nothing or any
    ''' string assigned is returned unchanged.
    ''' </summary>
    Public Property QueryPrompt() As String
        Get
            QueryPrompt = mvarQueryPrompt
        End Get
        Set(ByVal value As String)
            mvarQueryPrompt = value
        End Set
    End Property
    Public Property Where() As String
        Get
            Where = mvarWhere
        End Get
        Set(ByVal value As String)
            mvarWhere = value
        End Set
    End Property
    Public Property ShowIf() As String
        Get
            ShowIf = mvarShowIf
        End Get
        Set(ByVal value As String)
            mvarShowIf = value
        End Set
    End Property
    Public Property Parms() As String
        Get
            Parms = mvarParms
        End Get
        Set(ByVal value As String)
            mvarParms = value
        End Set
    End Property
    Public Property Query() As String
        Get
            Query = mvarQuery
        End Get
        Set(ByVal value As String)
            mvarQuery = value
        End Set
    End Property
    ''' <summary>
    ''' The reference is held as given and can be reset to Nothing at any time.
    ''' </summary>
    Public Property monobj() As admobj
        Get
            monobj = mvarmonobj
        End Get
        Set(ByVal value As admobj)
            mvarmonobj = value
        End Set
    End Property
    Public Property objname() As String
        Get
            objname = mvarobjname
        End Get
        Set(ByVal value As String)
            mvarobjname = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Caption = mvarCaption
        End Get
        Set(ByVal value As String)
            mvarCaption = value
        End Set
    End Property
    Public Property montype() As String
        Get
            montype = mvarmontype
        End Get
        Set(ByVal value As String)
            mvarmontype = value
        End Set
    End Property
    Public Property RefreshGrid() As Boolean
        Get
            RefreshGrid = mvarRefreshGrid
        End Get
        Set(ByVal value As Boolean)
            mvarRefreshGrid = value
        End Set
    End Property

    Public Property ButtsAtTop() As Boolean
        Get
            ButtsAtTop = mvarButtsAtTop
        End Get
        Set(ByVal value As Boolean)
            mvarButtsAtTop = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the strings to "" means a getter returns an empty string rather than Nothing when
    ''' the property has never been set, so callers can compare or concatenate without a null check.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarmontype = ""
        mvarCaption = ""
        mvarobjname = ""
        mvarmonobj = Nothing
        mvarQuery = ""
        mvarParms = ""
        mvarWhere = ""
        mvarShowIf = ""
        mvarQueryPrompt = ""
    End Sub
    ''' <summary>
    ''' Calling the initializer right after base construction gives every new instance the same
    ''' starting values.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
