' Extends the grid's combo box viewer so that a FilterKey of the AnyValue kind can show a settable
' image when the base viewer supplies none for that cell value.
Imports Xceed.Grid
Imports Xceed.Grid.Viewers

Friend Class FilterViewer
  Inherits ComboBoxViewer

  Public Sub New()
    MyBase.New()
  End Sub 'New

  Public Property AnyImage() As Image
    Get
      Return Me.m_anyImage
    End Get
    Set(ByVal Value As Image)
      Me.m_anyImage = Value
    End Set
  End Property

  ''' <summary>
  ''' The base viewer's image always wins, and AnyImage is only a fallback; Nothing is returned for
  ''' non-FilterKey values, for other kinds, or while AnyImage is unset.
  ''' </summary>
  Protected Overrides Function GetImageCore(ByVal value As [Object], ByVal formatInfo As CellImageFormatInfo, ByVal gridElement As GridElement) As Image
    Dim image As Image = MyBase.GetImageCore(value, formatInfo, gridElement)

    If image IsNot Nothing Then
      Return image
    End If

    Dim key As FilterKey = IIf(TypeOf value Is FilterKey, value, Nothing)

    If (key IsNot Nothing) AndAlso (Me.m_anyImage IsNot Nothing) AndAlso (key.FilterKeyType = FilterKeyType.AnyValue) Then
      Return Me.m_anyImage
    Else
      Return Nothing
    End If
  End Function 'GetImageCore 

  Private m_anyImage As Image
End Class 'FilterViewer
