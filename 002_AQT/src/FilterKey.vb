' Pairs a kind (any, null, or a real value) with an optional value so that the shared AnyKey and
' NullKey placeholders can sit beside ordinary values in hashed and sorted collections. Equals and
' GetHashCode both combine the kind with the value. CompareTo puts null-kind keys first and
' any-kind keys last, then orders the rest by their values.
Imports Xceed.Grid

Friend Class FilterKey
  Implements IComparable

  Public Sub New(ByVal filterType As FilterKeyType, ByVal filterValue As Object)
    Me.m_filterKeyType = filterType
    Me.m_value = filterValue
  End Sub 'New

  Public ReadOnly Property FilterKeyType() As FilterKeyType
    Get
      Return Me.m_filterKeyType
    End Get
  End Property

  Public ReadOnly Property Value() As Object
    Get
      Return Me.m_value
    End Get
  End Property

  ''' <summary>
  ''' Any and Null kinds show fixed display text whatever value they hold; other kinds show the
  ''' value, or "NULL" when it is Nothing.
  ''' </summary>
  Public Overrides Function ToString() As String
    Select Case Me.FilterKeyType
      Case AQT.FilterKeyType.AnyValue
        Return AnyDisplayText
      Case AQT.FilterKeyType.NullValue
        Return NullDisplayText
    End Select

    If Value Is Nothing Then
      Return "NULL"
    Else
      Return Value.ToString()
    End If
  End Function 'ToString 

  ''' <summary>
  ''' The kind's integer alone is the hash when there is no value, otherwise it is XORed with the
  ''' value's hash, so keys that Equals matches hash alike.
  ''' </summary>
  Public Overrides Function GetHashCode() As Integer
    If Me.m_value Is Nothing Then
      Return Fix(Me.m_filterKeyType)
    Else
      Return Fix(Me.m_filterKeyType) Xor Me.m_value.GetHashCode()
    End If
  End Function 'GetHashCode 


  Public Overrides Function Equals(ByVal obj As [Object]) As Boolean
    ' Any argument that is not a FilterKey, including Nothing, becomes Nothing here, so Equals
    ' returns False.
    Dim key As FilterKey = IIf(TypeOf obj Is FilterKey, obj, Nothing)

    If key Is Nothing Then
      Return False
    End If

    If Me.m_filterKeyType <> key.m_filterKeyType Then
      Return False
    End If

    ' Two Nothing values count as equal; a Nothing value never equals a non-Nothing one.
    If Me.m_value Is Nothing Then
      Return (key.m_value Is Nothing)
    End If

    Return Me.m_value.Equals(key.m_value)
  End Function 'Equals 

  Public Function CompareTo(ByVal obj As [Object]) As Integer Implements IComparable.CompareTo
    If obj Is Nothing Then
      Return 1
    End If

    Dim key As FilterKey = IIf(TypeOf obj Is FilterKey, obj, Nothing)

    If key Is Nothing Then
      Throw New ArgumentException("Compared value must be a FilterKey.", "obj")
    End If

    ' Keys of the same kind compare as equal without their values being read, unless both are
    ' TrueValue, so two AnyKey instances give 0.
    If (Me.FilterKeyType = key.FilterKeyType) AndAlso (Me.FilterKeyType <> [AQT].FilterKeyType.TrueValue) Then
      Return 0
    End If

    ' AnyValue sorts after every other kind and NullValue before: AnyKey.CompareTo(NullKey)
    ' returns 1, and NullKey.CompareTo(AnyKey) returns -1.
    If Me.FilterKeyType = [AQT].FilterKeyType.AnyValue Then
      Return 1
    End If

    If Me.FilterKeyType = [AQT].FilterKeyType.NullValue Then
      Return -1
    End If

    If key.FilterKeyType = [AQT].FilterKeyType.AnyValue Then
      Return -1
    End If

    If key.FilterKeyType = [AQT].FilterKeyType.NullValue Then
      Return 1
    End If

    ' Reached only when neither key is Any or Null; this key's value decides the order and throws
    ' if it is not IComparable.
    Dim comparable As IComparable = IIf(TypeOf Me.Value Is IComparable, Me.Value, Nothing)

    If comparable Is Nothing Then
      Throw New InvalidOperationException("The value does not implement IComparable.")
    End If

    Return comparable.CompareTo(key.m_value)
  End Function 'CompareTo 


  Public Shared ReadOnly AnyKey As New FilterKey(FilterKeyType.AnyValue, Nothing)
  Public Shared ReadOnly NullKey As New FilterKey(FilterKeyType.NullValue, Nothing)

  Private Shared ReadOnly AnyDisplayText As String = "( any )"
  Private Shared ReadOnly NullDisplayText As String = "( null )"

  Private m_filterKeyType As FilterKeyType
  Private m_value As Object

End Class 'FilterKey 
