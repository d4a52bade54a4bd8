''' <summary>
''' Stores FilterInfo values under FilterKey keys and holds each key only once: Add ignores a key
''' that is already present and rejects keys or values of other types. A flag records whether any
''' stored FilterInfo has an Image. Add sets the flag, Remove rescans the remaining values to clear
''' it, and Clear resets it. A new list starts with the AnyKey entry, and GetFilterInfoArray returns
''' the values sorted.
''' </summary>
Class SingleOccuranceFilterInfoList
    Inherits Hashtable


    Private m_containsImage As Boolean

    Public Sub New()
        MyBase.New()
        ' Seeds the list with the AnyKey entry, so a fresh list has Count 1 and ContainsImage
        ' False, since that entry has no Image.
        AddAnyFilterEntry()
    End Sub
    Public ReadOnly Property ContainsImage() As Boolean

        Get
            Return m_containsImage
        End Get

    End Property

    Public Function GetFilterInfoArray() As FilterInfo()

        Dim elementCount As Integer = Me.Count
        ' Count is zero after Clear, which also removes the AnyKey entry, and in that case an
        ' empty array is returned.
        If elementCount = 0 Then
            Return New FilterInfo() {}
        Else
            Dim filterInfos(elementCount - 1) As FilterInfo
            Me.Values.CopyTo(filterInfos, 0)

            Dim list As New ArrayList(filterInfos)

            ' Hashtable order is unspecified, so the values are sorted with FilterInfoComparer to
            ' give callers a fixed order.
            list.Sort(New FilterInfoComparer())

            Dim result As FilterInfo() = _
                CType(IIf( _
                    TypeOf (list.ToArray(GetType(FilterInfo))) Is FilterInfo(), _
                    list.ToArray(GetType(FilterInfo)), _
                    Nothing), FilterInfo())

            Return result
        End If

    End Function

    Public Overrides Sub Add(ByVal key As Object, ByVal value As Object)

        ' A duplicate key is dropped without error and the existing value is kept, which is what
        ' keeps each key single.
        If Me.ContainsKey(key) Then
            Return
        End If

        Dim newKey As FilterKey = CType(IIf(TypeOf (key) Is FilterKey, key, Nothing), FilterKey)

        If newKey Is Nothing Then
            Throw New ArgumentException("The key must be a FilterKey.", "key")
        End If

        Dim newInfo As FilterInfo = CType(IIf(TypeOf (value) Is FilterInfo, value, Nothing), FilterInfo)

        If newInfo Is Nothing Then
            Throw New ArgumentException("Value is not a FilterInfo", "value")
        End If

        If newInfo.Image IsNot Nothing Then
            Me.m_containsImage = True
        End If

        MyBase.Add(newKey, newInfo)

    End Sub

    Public Overrides Sub Remove(ByVal key As Object)

        Dim removedInfo As FilterInfo = CType(Me(key), FilterInfo)
        Dim wasImageCondition As Boolean = _
            (removedInfo IsNot Nothing AndAlso removedInfo.Image IsNot Nothing AndAlso _
            Me.m_containsImage = True)

        MyBase.Remove(key)

        ' The remaining values are scanned only when the removed entry had an Image. The flag
        ' stays True if any other entry still has one, so removing one of two image entries leaves
        ' it True.
        If wasImageCondition Then

            Dim elementCount As Integer = Me.Count
            Dim filterInfos(elementCount - 1) As FilterInfo
            Values.CopyTo(filterInfos, 0)
            Dim i As Integer
            For i = 0 To elementCount - 1
                If filterInfos(i).Image IsNot Nothing Then
                    Return
                End If
            Next i

            m_containsImage = False

        End If

    End Sub

    Public Overrides Sub Clear()

        MyBase.Clear()
        m_containsImage = False

    End Sub

    Friend Sub AddAnyFilterEntry()
        Add(FilterKey.AnyKey, New FilterInfo(FilterKey.AnyKey, FilterKey.AnyKey.ToString(), Nothing))
    End Sub

    Public Sub AddNullFilterEntry()
        Add(FilterKey.NullKey, New FilterInfo(FilterKey.NullKey, FilterKey.NullKey.ToString(), Nothing))
    End Sub

    Default Public Overrides Property Item(ByVal key As Object) As Object

        Get
            If Not (TypeOf key Is FilterKey) Then

                Throw New InvalidCastException("The key must be a FilterKey")

            End If

            Return MyBase.Item(key)

        End Get

        Set(ByVal value As Object)

            If Not (TypeOf key Is FilterKey) Then

                Throw New InvalidCastException("The key must be a FilterKey")

            End If

            MyBase.Item(key) = value

        End Set

    End Property


    Default Public Overloads Property Item(ByVal filterKey As FilterKey) As FilterInfo
        Get
            Return CType(MyBase.Item(filterKey), FilterInfo)
        End Get
        Set(ByVal Value As FilterInfo)
            MyBase.Item(filterKey) = Value
        End Set
    End Property

End Class
