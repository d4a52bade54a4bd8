' Defines typed option objects and registry-backed option profiles. The integer and string options
' build on a shared base class that keeps each value as text in valueS, with a per-database
' overload valueS(db). The integer option clamps that text to its bounds on every read and on
' SetValue. A profile is built from a semicolon-separated description. LoadProfileOptions must
' then be called to fill OptionList from the registry values under the profile's subkey, before
' GetOption can return anything.
Option Explicit On

Friend Class AQTOptionInteger
    Inherits AQTOptionBase
    ''' <summary>
    ''' A bound of zero means that side is unchecked, and the constructor sets both bounds to zero,
    ''' so nothing is clamped until a caller assigns a nonzero bound.
    ''' </summary>
    Friend MinValue As Integer
    Friend MaxValue As Integer
    ''' <summary>
    ''' The getter checks the stored text again on every read. Non-numeric text yields 0, and
    ''' out-of-range values are clamped; for example, with MaxValue 100 a stored "250" reads as 100
    ''' without changing the stored text.
    ''' </summary>
    Public Property value() As Integer
        Get
            Dim Valstr As String = valueS

            If Not IsNumeric(Valstr) Then
                value = 0
            ElseIf MaxValue <> 0 And Val(Valstr) > MaxValue Then
                Value = MaxValue
            ElseIf MinValue <> 0 And Val(Valstr) < MinValue Then
                value = MinValue
            Else
                ' CInt rounds rather than truncating, so a stored "3.7" reads as 4.
                value = CInt(Val(Valstr))
            End If

        End Get
        Set(ByVal Value As Integer)
            valueS = Value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Applies the same clamping as the parameterless getter, but to the per-database text returned
    ''' by the base class.
    ''' </summary>
    Public ReadOnly Property value(ByVal db As AQTDatabase) As Integer
        Get
            Dim Valstr As String = MyBase.valueS(db)

            If Not IsNumeric(Valstr) Then
                Return 0
            ElseIf MaxValue <> 0 And Val(Valstr) > MaxValue Then
                Return MaxValue
            ElseIf MinValue <> 0 And Val(Valstr) < MinValue Then
                Return MinValue
            Else
                Return CInt(Val(Valstr))
            End If

        End Get
    End Property
    ''' <summary>
    ''' As the default property, it lets callers write opt(db) instead of opt.value(db).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal db As AQTDatabase) As Integer
        Get
            Return value(db)
        End Get
    End Property
    ''' <summary>
    ''' Normalizes the text before storing it, so later reads find a number within bounds. For
    ''' example, with MinValue 5 the input "2" stores "5" and writes a trace line when dbug is set.
    ''' </summary>
    Public Sub SetValue(ByVal value As String)

        Dim Newvalue As integer
        ' The fallback is set before the Try. Any conversion error, such as CInt overflowing on
        ' "1e20" when MaxValue is 0, is swallowed and leaves the default to be stored.
        Newvalue = defaultval
        Dim msg As String = "Option " & name & "=" & value
        Try
            If IsNumeric(Value) Then
                If MaxValue <> 0 And Val(Value) > MaxValue Then
                    If dbug Then
                        mod_trace(msg & " is greater than the maximum value of " & MaxValue, "", "", "", "", "", "", "", "")
                    End If
                    Newvalue = MaxValue
                ElseIf MinValue <> 0 And Val(Value) < MinValue Then
                    If dbug Then
                        mod_trace(msg & " is less than the minimum value of " & MinValue, "", "", "", "", "", "", "", "")
                    End If
                    Newvalue = MinValue
                Else
                    Newvalue = CInt(Val(Value))
                End If
            Else
                If dbug Then
                    mod_trace(msg & " is not numeric", "", "", "", "", "", "", "", "")
                End If
                Newvalue = defaultval

            End If
        Catch ex As Exception
        End Try
        ' Runs whether or not the Try block failed, so SetValue always overwrites the stored
        ' value.
        valueS = Newvalue.ToString
    End Sub

    Public Sub New(ByVal Name As String, _
          ByVal Defaultval As Integer, ByVal CanBeDbsSpecificOption As Boolean, ByVal Hidden As Boolean)
        Me.name = Name
        ' The integer default is kept as text, matching the string storage used by the base class.
        Me.defaultval = CStr(Val(Defaultval))
        Me.MinValue = 0
        Me.MaxValue = 0
        Me.OptionType = "i"
        Me.CanBeDatabaseSpecificOption = CanBeDbsSpecificOption
        Me.Hidden = Hidden

    End Sub
End Class


Friend Class AQTOptionProfile

    Public ProfileName As String
    Public DSN As String
    Public DBType As String
    Public Database As String
    Public UserId As String
    Public OraclePriv As String
    Dim LocalMachine As Boolean
    Dim RegKeyHighLevelName As String

    Public OptionList As Collection

    ''' <summary>
    ''' The description is split on ";" into fields 1 to 6, which are read in the order name, DSN,
    ''' type, database, user, privilege. Element 0 of the array is not read.
    ''' </summary>
    Public Sub New(ByVal ProfileDetails As String, ByVal Local_Machine As Boolean)

        Dim axProfile(6) As String
        splitup_line_simple(ProfileDetails, ";", 6, axProfile, True, True, True, False, "", False, False, False)
        ProfileName = axProfile(1)
        DSN = axProfile(2)
        DBType = axProfile(3)
        Database = axProfile(4)
        UserId = axProfile(5)
        OraclePriv = axProfile(6)
        LocalMachine = Local_Machine
        If Local_Machine = True Then
            RegKeyHighLevelName = LocalMachineRegName
        Else
            RegKeyHighLevelName = CurrentUserRegName
        End If
        ' Each profile's options live under RegKeyHighLevelName plus "\" plus ProfileName. Profile
        ' description strings are written as named values directly on this key.
        RegKeyHighLevelName += "\Profiles"
        'Create new Collection
        OptionList = New Collection

    End Sub

    Public Sub AddOption(ByVal OptionName As String, ByVal OptionValue As String)

        Dim newOption As New AQTOptionProfValue
        newOption.OptionName = OptionName
        newOption.OptionValue = OptionValue
        OptionList.Add(newOption)

    End Sub
    ''' <summary>
    ''' This is a linear scan where the first match wins; AddOption does not reject duplicate names.
    ''' It returns Nothing when no option matches.
    ''' </summary>
    Public Function GetOption(ByVal OptionName As String) As String
        Dim Option1 As AQTOptionProfValue
        For Each Option1 In OptionList
            If Option1.OptionName = OptionName Then
                Return Option1.OptionValue
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The list is cleared first, so if the profile's subkey is missing the method exits with an
    ''' empty list.
    ''' </summary>
    Public Sub LoadProfileOptions()
        'populate the option collection with the current options for we are going to manipulate these 
        'before updating the tables
        OptionList.Clear()
        Dim curRegKey As String = RegKeyHighLevelName + "\" + ProfileName
        Dim aKeyArray() As String
        Dim iLoop As Int16
        Dim DSNName As String
        Dim curKey As Microsoft.Win32.RegistryKey

        If LocalMachine = True Then
            curKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(curRegKey)
        Else
            curKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(curRegKey)
        End If
        If curKey Is Nothing Then Exit Sub


        ' The count is held in an Int16, which matches the loop counter type.
        Dim ValCount As Int16 = curKey.ValueCount
        If ValCount > 0 Then
            ReDim aKeyArray(ValCount)
            ' GetValueNames returns a new array that replaces the one sized by ReDim. Names and
            ' values are then paired by index.
            aKeyArray = curKey.GetValueNames
            For iLoop = 0 To ValCount - 1
                DSNName = CStr(curKey.GetValue(aKeyArray(iLoop)))
                ' Each registry value is stored as text through CStr, whatever its registry type.
                AddOption(aKeyArray(iLoop), DSNName)
            Next
        End If
        curKey.Close()

    End Sub

    Private Sub LoadProfileDetails(ByVal keyvalue As String)
        Dim max_fields As Int16
        Dim delim As String
        Dim Profile(6) As String
        max_fields = 6
        delim = ";"
        splitup_line_simple(keyvalue, delim, max_fields, Profile, True, True, True, False, "", False, False, False)
        ProfileName = Profile(1)
        DSN = Profile(2)
        DBType = Profile(3)
        Database = Profile(4)
        UserId = Profile(5)
        OraclePriv = Profile(6)

    End Sub

    ''' <summary>
    ''' Only current-user profiles are affected; for a local-machine profile nothing is deleted.
    ''' CreateSubKey opens the Profiles key, creating it if it is absent, and errors are swallowed.
    ''' </summary>
    Public Sub DeleteProfile()
        'Now Update the registry
        Try
            Dim curRegKey As String = RegKeyHighLevelName
            If LocalMachine = False Then
                Dim rKey As Microsoft.Win32.RegistryKey = _
                    Microsoft.Win32.Registry.CurrentUser.CreateSubKey(curRegKey)
                If Not rKey.GetValue(ProfileName) Is Nothing Then
                    rKey.DeleteValue(ProfileName)
                End If
                rKey.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub RenameProfile(ByVal newname As String)

    End Sub
    ''' <summary>
    ''' The stored text uses the same field order the constructor parses, ending with a trailing
    ''' ";". The write happens only for current-user profiles.
    ''' </summary>
    Private Sub SaveProfile(ByVal ProfileKey As String)
        'Now Update the registry
        Try
            Dim curRegKey As String = RegKeyHighLevelName
            Dim keyvalue As String = ProfileName + ";" + _
                            DSN + ";" + _
                            DBType + ";" + _
                            Database + ";" + _
                            UserId + ";" + _
                            OraclePriv + ";"
            If LocalMachine = False Then
                Dim rKey As Microsoft.Win32.RegistryKey = _
                    Microsoft.Win32.Registry.CurrentUser.CreateSubKey(curRegKey)
                rKey.SetValue(ProfileKey, keyvalue)
                rKey.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class

Friend Class AQTOptionProfValue
    Public OptionName As String
    Public OptionValue As String
End Class

Friend Class AQTOptionString
    Inherits AQTOptionBase

    ''' <summary>
    ''' A plain pass-through to the base text, with no validation.
    ''' </summary>
    Public Property value() As String
        Get
            Return valueS
        End Get
        Set(ByVal Value As String)
            valueS = Value
        End Set
    End Property

    Public ReadOnly Property value(ByVal db As AQTDatabase) As String
        Get
            Return MyBase.valueS(db)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal db As AQTDatabase) As String
        Get
            Return value(db)
        End Get
    End Property

    ''' <summary>
    ''' True when the per-database value is Nothing, empty, or only whitespace.
    ''' </summary>
    Public ReadOnly Property IsBlank(ByVal db As AQTDatabase) As Boolean
        Get
            If Me.value(db) Is Nothing Then
                Return True
            Else
                Return Me.value(db).Trim = ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same test as the per-database overload, applied to the base value.
    ''' </summary>
    Public ReadOnly Property IsBlank() As Boolean
        Get
            If Me.valueS Is Nothing Then
                Return True
            Else
                Return Me.valueS.Trim = ""
            End If
        End Get
    End Property
    Public Sub New(ByVal Name As String, _
          ByVal Defaultval As String, ByVal CanBeDbsSpecificOption As Boolean, ByVal Hidden As Boolean)
        Me.name = Name
        Me.defaultval = Defaultval
        Me.OptionType = "s"
        Me.CanBeDatabaseSpecificOption = CanBeDbsSpecificOption
        Me.Hidden = Hidden
    End Sub
End Class
