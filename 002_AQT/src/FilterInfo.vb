''' <summary>
''' Holds one filter drop-down entry: a FilterKey, display text and an optional image. Both
''' constructors throw ArgumentNullException for a Nothing key, and the key cannot change
''' afterwards; the text and image can. The cell-based constructor needs a cell: it takes the text
''' from GetDisplayText and, when the cell has a viewer manager, the image that manager gives for
''' the cell's value; otherwise the image stays Nothing. The other constructor uses the text and
''' image it is given. Value passes straight through to the key's Value.
''' </summary>
Friend Class FilterInfo
#Region " Construction "

    Public Sub New(ByVal filterKey As FilterKey, ByVal cell As Xceed.Grid.Cell)
        If filterKey Is Nothing Then
            Throw New ArgumentNullException("filterKey")
        End If

        m_filterKey = filterKey
        m_displayText = cell.GetDisplayText()

        Dim cellViewerManager As Xceed.Grid.Viewers.CellViewerManager = cell.CellViewerManager

        If Not cellViewerManager Is Nothing Then
            m_image = cellViewerManager.GetImage(cell.Value)
        End If
    End Sub

    Public Sub New(ByVal filterKey As FilterKey, ByVal filterDisplayText As String, ByVal filterImage As Image)
        If filterKey Is Nothing Then
            Throw New ArgumentNullException("filterKey")
        End If

        m_filterKey = filterKey
        m_displayText = filterDisplayText
        m_image = filterImage
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property Key() As FilterKey
        Get
            Return m_filterKey
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return m_filterKey.Value
        End Get
    End Property
    Public Property DisplayText() As String
        Get
            Return m_displayText
        End Get
        Set(ByVal value As String)
            m_displayText = value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return m_image
        End Get
        Set(ByVal value As Image)
            m_image = value
        End Set
    End Property


#End Region

#Region " Fields "

    Private m_filterKey As FilterKey
    Private m_displayText As String
    Private m_image As Image

#End Region
End Class
