''' <summary>
''' Three integer-backed filter key kinds: any value, null value, true value.
''' </summary>
Public Enum FilterKeyType As Integer
   AnyValue = 0
   NullValue = 1
   TrueValue = 2
End Enum
