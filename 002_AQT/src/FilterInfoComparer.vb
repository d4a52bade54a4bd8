''' <summary>
''' Orders FilterInfo entries with any-value keys first, then null-value keys, then all other
''' entries by DisplayText, ignoring case. Two any-value keys compare equal, and so do two
''' null-value keys. If either argument is not a FilterInfo, Compare throws ArgumentException. For
''' example, entries shown as "b", null, any and "A" sort as any, null, "A", "b", because "A" and
''' "b" are compared without regard to case.
''' </summary>
Friend Class FilterInfoComparer
    Implements System.Collections.IComparer

#Region " Construction "
    Public Sub New()

    End Sub

#End Region

#Region " Overrides "


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim filterInfo1 As FilterInfo = CType(IIf(TypeOf x Is FilterInfo, x, Nothing), FilterInfo)
        Dim filterInfo2 As FilterInfo = CType(IIf(TypeOf y Is FilterInfo, y, Nothing), FilterInfo)

        If filterInfo1 Is Nothing OrElse filterInfo2 Is Nothing Then
            Throw New ArgumentException("An attempt was made to compare two objects when one of them was not a FilterInfo.")
        End If

        Dim filterKey1 As FilterKey = filterInfo1.Key
        Dim filterKey2 As FilterKey = filterInfo2.Key

        If filterKey1.FilterKeyType = FilterKeyType.AnyValue Then
            If filterKey2.FilterKeyType = FilterKeyType.AnyValue Then
                Return 0
            Else
                Return -1
            End If
        End If

        If filterKey2.FilterKeyType = FilterKeyType.AnyValue Then
            Return 1
        End If

        If filterKey1.FilterKeyType = FilterKeyType.NullValue Then
            If filterKey2.FilterKeyType = FilterKeyType.NullValue Then
                Return 0
            Else
                Return -1
            End If
        End If

        If filterKey2.FilterKeyType = FilterKeyType.NullValue Then
            Return 1
        End If


        Dim cic As New System.Collections.CaseInsensitiveComparer()
        Return cic.Compare(filterInfo1.DisplayText, filterInfo2.DisplayText)
    End Function


#End Region

End Class
