' Builds the text of a SQL MERGE statement from settings held on aqtmerge and its list of
' aqtmergematch entries, shaping the syntax for Oracle, SQL Server or other databases. It also
' holds a table include/exclude filter for multi-object work, and a family of named option objects
' that keep a string value beside a string default. Merge callers fill the public fields and then
' call GenSQL, which runs CheckData first, builds the Merge, Using and On clauses, and appends one
' clause per match through GenOneAction. Option values are read through valueS: the plain form
' returns the stored string, while the form taking a database lets that database's option profile
' override it.
#Region "merge comp"
Class aqtmerge
    Public db As AQTDatabase
    Public tabname As String = ""
    ''' <summary>
    ''' Alias for the target table; it is passed through enquote and also prefixed to each target
    ''' match column in the On condition. An empty alias leaves target columns unqualified.
    ''' </summary>
    Public tabid As String = "targ"
    ''' <summary>
    ''' Comma-separated list split by splitup_line_coll; it must have as many entries as
    ''' frommatchcols.
    ''' </summary>
    Public tabmatchcols As String = ""
    'merge from data
    Public fromtab As String = ""
    Public fromtabid As String = "src"
    Public fromquery As String = ""
    Public fromisquery As Boolean = False
    ''' <summary>
    ''' When non-empty, this list is written after the source alias. Its entries then replace
    ''' frommatchcols on the right side of the On condition, paired by position. It must hold
    ''' exactly fromtab_numcols entries.
    ''' </summary>
    Public fromcolnames As String = ""
    Public frommatchcols As String = ""
    Public frommatchcols2 As String 'not used any longer
    Public fromtab_numcols As Integer = 0
    'Merge matches
    Public matches As New Collection
    'sql server options
    Public sqlserver_top As Integer = 0
    Public sqlserver_percent As Boolean = False
    Public sqlserver_output As String = ""
    'Oracle Options
    Public oracle_reject_limit As Integer = 0
    Public oracle_log_errors As Boolean = False
    Public oracle_error_table As String = ""
    Public oracle_error_reason As String = ""
    ''' <summary>
    ''' Returns the statement text, or "" with errormsg set. missing_basic_info comes from
    ''' CheckData. Example with no database, tabname "T", tabmatchcols "id", fromtab "S",
    ''' frommatchcols "id" and one match of type m with action d: "Merge into T As targ", "Using S
    ''' As src", "On (targ.id=src.id)", "When Matched Then Delete". Each alias is passed through
    ''' enquote.
    ''' </summary>
    Friend Function GenSQL(ByRef errormsg As String, ByRef missing_basic_info As Boolean) As String
        Try
            ' Oracle takes a table alias without As, so only non-Oracle targets get " As ". With
            ' no db, both flags stay False and the As form is used.
            Dim space As String = " "
            Dim is_oracle As Boolean
            Dim is_sqlserver As Boolean
            If Not (db Is Nothing) Then
                is_oracle = db.is_oracle
                is_sqlserver = db.aqt_type = "M"
            End If
            If Not is_oracle Then
                space = " As "
            End If
            ' Validation runs before any text is built, so a missing field yields "" and a message
            ' naming the first missing item.
            errormsg = CheckData(missing_basic_info)
            If errormsg <> "" Then
                errormsg = "Note: you need to specify " & errormsg
                Return ""
            End If
            Dim tabprefix As String = ""
            Dim fromprefix As String = ""
            If tabid <> "" Then
                tabprefix = enquote(tabid) & "."
            End If
            If fromtabid <> "" Then
                fromprefix = enquote(fromtabid) & "."
            End If
            Try
                Dim topphrase As String = ""
                If is_sqlserver And sqlserver_top > 0 Then
                    ' Example: top 10 with percent set gives "Merge Top (10) Percent into ...".
                    topphrase = " Top (" & sqlserver_top & ")" & IIf(sqlserver_percent, " Percent", "")
                End If
                Dim outstring As String = "Merge" & topphrase & " into " & tabname & IIf(tabid <> "", space & enquote(tabid), "") & vbCrLf
                Dim fromtable As String
                If fromisquery Then
                    ' A query source is wrapped in parentheses so it can act as a derived table
                    ' with the source alias.
                    fromtable = "(" & fromquery & ")"
                Else
                    fromtable = fromtab
                End If
                outstring = outstring & "Using " & fromtable & IIf(fromtabid <> "", space & enquote(fromtabid), "") & IIf(fromcolnames <> "", " " & "(" & fromcolnames & ")", "") & vbCrLf
                'On
                Dim matchcolsc As Collection = splitup_line_coll(tabmatchcols, ",")
                Dim frommatchc As Collection = splitup_line_coll(frommatchcols, ",")
                Dim fromnamesc As Collection
                If fromcolnames <> "" Then
                    fromnamesc = splitup_line_coll(fromcolnames, ",")
                    If fromnamesc.Count <> fromtab_numcols Then
                        errormsg = "Different Number of ""Col Names"" columns"
                        Return ""
                    End If
                Else
                    fromnamesc = Nothing
                End If
                ' The On condition pairs the two lists by index, so unequal counts are rejected
                ' rather than leaving a column without a partner.
                If matchcolsc.Count <> frommatchc.Count Then
                    errormsg = "Different number of Match Cols"
                    Return ""
                End If
                Dim matchoncond As String = ""
                ' Collections are 1-based. Example: tabmatchcols "a,b" and frommatchcols "x,y"
                ' give "targ.a=src.x And targ.b=src.y", with the aliases enquoted.
                For ptr1 As Short = 1 To matchcolsc.Count
                    If matchoncond <> "" Then
                        matchoncond = matchoncond & " And "
                    End If
                    'Right
                    Dim rightcol As String
                    If fromnamesc IsNot Nothing Then
                        rightcol = fromnamesc(ptr1)
                    Else
                        rightcol = frommatchc(ptr1)
                    End If
                    matchoncond = matchoncond & tabprefix & matchcolsc(ptr1) & "=" & fromprefix & rightcol
                Next
                outstring = outstring & "On (" & matchoncond & ")"
                Dim matchactions As String = ""
                ' A match that GenOneAction turns into "" is skipped silently, so the statement
                ' can still be returned without it.
                For Each mat As aqtmergematch In matches
                    Dim test As String = GenOneAction(db, mat)
                    If test <> "" Then
                        outstring = outstring & vbCrLf & test
                    End If
                Next
                ' SQL Server requires a MERGE statement to end with a semicolon. The Output clause
                ' has to come before it.
                If is_sqlserver Then
                    'Output
                    If sqlserver_output <> "" Then
                        outstring = outstring & vbCrLf & "Output " & sqlserver_output
                    End If
                    outstring = outstring & ";"
                End If
                If is_oracle Then
                    If oracle_log_errors Then
                        outstring = outstring & vbCrLf & "Log Errors"
                        If oracle_error_table <> "" Then
                            outstring = outstring & " Into " & oracle_error_table
                        End If
                        If oracle_error_reason <> "" Then
                            outstring = outstring & " " & "(" & oracle_error_reason & ")"
                        End If
                        If oracle_reject_limit > 0 Then
                            outstring = outstring & vbCrLf & "Reject Limit " & oracle_reject_limit
                        End If
                    End If
                End If
                Return outstring
            Catch ex2 As Exception
                errormsg = ex2.Message
                Return ""
            End Try
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds one "When ..." clause for a match entry. It returns "" for an unknown match type, an
    ''' empty action, or an update or insert with no columns. An extra condition goes on the When
    ''' line with "and" for non-Oracle databases, and becomes a trailing Where for Oracle. db2type
    ''' is reset to False right after it is read, so Update Set is emitted as name=value pairs.
    ''' </summary>
    Private Function GenOneAction(ByVal db As AQTDatabase, ByVal mat As aqtmergematch) As String
        Try
            Dim is_oracle As Boolean
            Dim db2type As Boolean
            If Not (db Is Nothing) Then
                is_oracle = db.is_oracle
                db2type = db.db2type
            End If
            db2type = False
            Dim action As String
            '******section
            Dim matchliteral As String
            ' Codes: m is matched, n is not matched, s is not matched by source.
            Select Case mat.matchtype
                Case "m"
                    matchliteral = "When Matched"
                Case "n"
                    matchliteral = "When Not Matched"
                Case "s"
                    matchliteral = "When Not Matched by Source"
                Case Else
                    Return ""
            End Select
            'match cond
            If mat.matchcond <> "" And Not is_oracle Then
                matchliteral = matchliteral & " and " & mat.matchcond
            End If
            action = matchliteral
            Dim namescol As String = ""
            Dim fromcol As String = ""
            Dim updatecol As String = ""
            ' Codes: d is delete, u is update, i is insert. Any other non-empty code matches no
            ' Case, so only the When text is kept.
            Select Case mat.matchaction
                Case "d"
                    action = action & " Then Delete"
                Case "u"
                    If mat.matchactioncols.Count = 0 Then
                        Return ""
                    End If
                    ' Each twovals holds the target column in s1 and the source column in s2. s2
                    ' gets the source alias added without enquote. Example: s1 "qty", s2 "q",
                    ' alias "src" gives "qty=src.q".
                    For Each param As twovals In mat.matchactioncols
                        Dim fromcol2 As String = param.s2
                        If fromtabid <> "" Then
                            fromcol2 = fromtabid & "." & fromcol2
                        End If
                        namescol = concat(namescol, param.s1, ",")
                        fromcol = concat(fromcol, fromcol2, ",")
                        updatecol = concat(updatecol, param.s1 & "=" & fromcol2, ",")
                    Next
                    action = action & " Then " & vbCrLf & vbTab & "Update Set "
                    If db2type Then
                        action = action & "(" & namescol & ")" & "=" & "(" & fromcol & ")"
                    Else
                        action = action & updatecol
                    End If
                Case "i"
                    If mat.matchactioncols.Count = 0 Then
                        Return ""
                    End If
                    For Each param As twovals In mat.matchactioncols
                        Dim fromcol2 As String = param.s2
                        If fromtabid <> "" Then
                            fromcol2 = fromtabid & "." & fromcol2
                        End If
                        namescol = concat(namescol, param.s1, ",")
                        fromcol = concat(fromcol, fromcol2, ",")
                    Next
                    ' Example: pairs (a,x) and (b,y) with alias "src" give "Insert (a,b)" then
                    ' "Values (src.x,src.y)".
                    action = action & " Then " & vbCrLf & vbTab & "Insert "
                    action = action & "(" & namescol & ")" & vbCrLf & vbTab & "Values (" & fromcol & ")"
                Case ""
                    Return ""
            End Select
            '*****Where
            If mat.matchcond <> "" And is_oracle Then
                action = action & vbCrLf & vbTab & "Where (" & mat.matchcond & ")"
            End If
            ' The Oracle Delete Where is only added to matched clauses with oracle_delonmatch set.
            ' CheckData makes sure its condition is not empty.
            If mat.matchtype = "m" And is_oracle And (mat.oracle_delonmatch) Then
                action = action & vbCrLf & vbTab & "Delete Where (" & mat.oracle_delcond & ")"
            End If
            Return action
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the name of the first missing item, or "" when all is present. missing_basic_info is
    ''' set True first and cleared only once the table, query and column fields are all filled, so
    ''' callers can tell gaps in those fields from gaps in the match list. The match checks cover
    ''' only matched updates, matched deletes and not-matched inserts.
    ''' </summary>
    Private Function CheckData(ByRef missing_basic_info As Boolean) As String
        Try
            missing_basic_info = True
            If tabname = "" Then Return "Merge Into table"
            If tabmatchcols = "" Then Return "Match Cols"
            If fromisquery Then
                If fromquery = "" Then Return "Query"
            Else
                If fromtab = "" Then Return "Merge From table"
            End If
            If frommatchcols = "" Then Return "From Match Cols"
            missing_basic_info = False
            If matches.Count = 0 Then
                Return "a Match or NoMatch Action"
            End If
            For Each match As aqtmergematch In matches
                Select Case match.matchtype
                    Case "m"
                        If match.matchaction = "u" And match.matchactioncols.Count = 0 Then
                            Return "Update columns"
                        End If
                        If match.oracle_delonmatch And (match.oracle_delcond = "") Then
                            Return "Delete Row"
                        End If
                    Case "n"
                        If match.matchaction = "i" And match.matchactioncols.Count = 0 Then
                            Return "Insert columns"
                        End If
                End Select
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Friend Function CheckNumber(ByRef errormsg As String) As String

    End Function
End Class
''' <summary>
''' One clause of a merge. matchtype and matchaction hold the single-letter codes read by
''' GenOneAction, and matchactioncols holds twovals column pairs.
''' </summary>
Class aqtmergematch
    Public matchtype As String = ""
    Public matchaction As String = ""
    Public matchactioncols As New Collection
    Public matchcond As String = ""
    Public oracle_delonmatch As Boolean = False
    Public oracle_delcond As String = ""
End Class
#End Region
''' <summary>
''' Holds user options that pick which tables a multi-object import or export handles, and a report
''' file name used when the run stops early.
''' </summary>
Public Class AQTMultObjects
    'list of tables
    Public Class objlist
        Public objname As String
        Public objfullname As String
        Public dr As Xceed.Grid.DataRow
        Public table_exists As Boolean
    End Class
    'options for user to use
    Public filter As String
    Public match_tables As String
    Public include_tables As Collection
    Public exclude_tables As Collection
    Public report_filename As String 'in case of error...
    Public actiontype As String 'i is import, e is export
    Friend default_match_tables As String

    ''' <summary>
    ''' Include list takes priority: a name found there returns True at once, even if it is also
    ''' excluded. If an include list is set and the name is absent, the result is False. With only
    ''' an exclude list, a listed name gives False. With neither list, the result is True. Double
    ''' quotes are removed only from list entries, and the comparison ignores case. Example: an
    ''' include entry written "Emp" in double quotes matches tabname EMP.
    ''' </summary>
    Public Function ShowTable(ByVal tabname As String) As Boolean
        ShowTable = True
        Try
            If Not (include_tables Is Nothing) Then
                ShowTable = False
                For Each obj1 As String In include_tables
                    obj1 = removechar(obj1, """", False)
                    If (StrComp(obj1, tabname, CompareMethod.Text) = 0) Then
                        Return True
                    End If
                Next
            End If
            If Not (exclude_tables Is Nothing) Then
                If include_tables Is Nothing Then ShowTable = True
                For Each obj1 As String In exclude_tables
                    obj1 = removechar(obj1, """", False)
                    If (StrComp(obj1, tabname, CompareMethod.Text) = 0) Then
                        Return False
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Writes the action code followed by "e aborted" (for example "ie aborted" for an import) to
    ''' the report file. It returns the result of save_file, or the exception message if the write
    ''' fails.
    ''' </summary>
    Friend Function ReportAborted() As String
        Try
            Return save_file(report_filename, actiontype & "e aborted")
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Sub New()
        SetDefaults()
    End Sub
    ''' <summary>
    ''' match_tables starts as the default pattern "&lt;name&gt;", and neither filter list is set,
    ''' so ShowTable lets every table through.
    ''' </summary>
    Private Sub SetDefaults()
        filter = ""
        default_match_tables = "<name>"
        match_tables = default_match_tables
        include_tables = Nothing
        exclude_tables = Nothing
    End Sub
End Class
''' <summary>
''' Stores an option as strings: name, current value and default. The typed subclasses turn these
''' strings into booleans, colors or file names. The changed flag tracks edits until ResetChanged is
''' called.
''' </summary>
Class AQTOptionBase
    Friend Function ExportValue() As String
        Return vname & "=" & vvalue
    End Function

    Friend Sub ResetValue()
        vvalue = vdefault
    End Sub

    Friend Sub ResetChanged()
        vchanged = False
    End Sub
    Property changed() As Boolean
        Get
            Return vchanged
        End Get
        Set(ByVal Value As Boolean)
            vchanged = Value
        End Set
    End Property
    Property CanBeDatabaseSpecificOption() As Boolean
        Get
            Return vdbopt
        End Get
        Set(ByVal Value As Boolean)
            vdbopt = Value
        End Set
    End Property
    Property DropDownType() As String
        Get
            Return vdropdowntype
        End Get
        Set(ByVal Value As String)
            vdropdowntype = Value
        End Set
    End Property
    Property Hidden() As Boolean
        Get
            Return vhidden
        End Get
        Set(ByVal Value As Boolean)
            vhidden = Value
        End Set
    End Property
#Region "old collection type junk"
    ''' <summary>
    ''' Compares the stored string with the default, ignoring any per-database override.
    ''' </summary>
    Public ReadOnly Property IsDefault() As Boolean
        Get
            Return vvalue = defaultval
        End Get
    End Property
    Public Overrides Function ToString() As String
        ToString = vname
    End Function
    Private vname As String = ""
    Friend Property name() As String
        Get
            Return vname
        End Get
        Set(ByVal Value As String)
            vname = Value
        End Set
    End Property
    Private vvalue As String = ""
    Private vdefault As String = ""
    Friend Property defaultval() As String
        Get
            Return vdefault
        End Get
        Set(ByVal Value As String)
            vdefault = Value
        End Set
    End Property
    Friend Property valueS() As String
        Get
            Return vvalue
        End Get
        Set(ByVal Value As String)
            ' changed is raised only when the new value differs, so setting an equal value does
            ' not mark the option edited.
            If vvalue <> Value Then
                changed = True
            End If
            vvalue = Value
        End Set
    End Property
    ''' <summary>
    ''' The database's option profile overrides the stored value whenever GetOption returns anything
    ''' other than Nothing, even an empty string. With no database or no profile, the stored value
    ''' is returned.
    ''' </summary>
    Friend ReadOnly Property valueS(ByVal db As AQTDatabase) As String
        Get
            valueS = vvalue
            If db Is Nothing Then Exit Property
            Dim dbopts As AQTOptionProfile = db.OptProfile
            If Not (dbopts Is Nothing) Then
                Dim test As String = dbopts.GetOption(vname)
                If Not (test Is Nothing) Then
                    valueS = test
                End If
            End If
        End Get
    End Property
    Public Property locked() As Boolean
        Get
            Return vlocked
        End Get
        Set(ByVal Value As Boolean)
            vlocked = Value
        End Set
    End Property
    Private vlocked As Boolean = False
    Private vchanged As Boolean = False
    Private vdesc As String = ""
    Public Property Description_unused() As String
        Get
            Return vdesc
        End Get
        Set(ByVal Value As String)
            vdesc = Value
        End Set
    End Property
    Private vtype As String = ""
    Public Property OptionType() As String
        Get
            ' The setter stores a one-letter code and the getter maps it to a word, so setting "b"
            ' reads back as "boolean". Unknown codes read as "".
            Select Case vtype
                Case "i"
                    Return "number"
                Case "s"
                    Return "string"
                Case "b"
                    Return "boolean"
                Case "c"
                    Return "color"
                Case Else
                    Return ""
            End Select
        End Get
        Set(ByVal Value As String)
            vtype = Value
        End Set
    End Property
    Private vdbopt As Boolean = True
    Private vdropdowntype As String = ""
    Private vhidden As Boolean = False
    ''' <summary>
    ''' First looks in Get_Setting_reg. A value found there is taken as locked and loading stops.
    ''' Otherwise Get_Setting is used, and the default applies when it returns Nothing.
    ''' HaveFoundOption is True only when one of the two sources had a value.
    ''' </summary>
    Friend Sub LoadValue(ByVal registry_section As String, ByRef HaveFoundOption As Boolean)
        Try
            Dim retval As String
            HaveFoundOption = False
            Me.vlocked = False
            retval = Get_Setting_reg(registry_section, vname)
            If Not (retval Is Nothing) Then
                vvalue = retval
                vlocked = True
                HaveFoundOption = True 'FOR SET OPTIONS, FOUND = LOCKED = TRUE
                Exit Sub
            End If
            retval = Get_Setting(registry_section, vname, Nothing)
            If retval Is Nothing Then
                vvalue = vdefault
            Else
                vvalue = retval
                HaveFoundOption = True
            End If
        Catch ex As Exception
            err_msg_simple("AQTOptionBase > LoadValue: ", ex.Message)
        End Try
    End Sub

    Friend Sub SaveValue(ByVal registry_section As String)
        ' Locked values came from the first source in LoadValue and are never written back here.
        If Me.locked Then Exit Sub
        ' A value equal to its default is saved and then removed with DeleteSetting, so no stored
        ' entry remains to override a later default.
        If vvalue = vdefault Then
            Save_Setting(registry_section, vname, vvalue, False, False, False)
            DeleteSetting("Zalvitra", registry_section, vname)
        Else
            Save_Setting(registry_section, vname, vvalue, False, False, False)
        End If
    End Sub

    Friend Function SaveLockedValue(ByVal registry_section As String) As Short
        ' A return of 0 is taken as success, and only then is the option marked locked.
        SaveLockedValue = Save_Setting(registry_section, vname, vvalue, True, True, True)
        If SaveLockedValue = 0 Then
            Me.locked = True
        End If
    End Function
    Friend Sub New()

    End Sub
#End Region
End Class
''' <summary>
''' Stores the flag as "y" or "n" and reads it back with is_yes. The indexed forms apply any
''' per-database override.
''' </summary>
Class AQTOptionBoolean : Inherits AQTOptionBase
    Public Property value() As Boolean
        Get
            Return is_yes(ValueS)
        End Get
        Set(ByVal bval As Boolean)
            ValueS = IIf(bval, "y", "n")
        End Set
    End Property
    Public ReadOnly Property value(ByVal db As AQTDatabase) As Boolean
        Get
            Return is_yes(ValueS(db))
        End Get
    End Property
    ''' <summary>
    ''' As the default member, this lets callers write option(db) to get the value for a database.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal db As AQTDatabase) As Boolean
        Get
            Return value(db)
        End Get
    End Property
    Public Sub New(ByVal Name As String, ByVal Defaultval As Boolean, ByVal CanBeDbsSpecificOption As Boolean, ByVal Hidden As Boolean)
        Me.name = Name
        Me.defaultval = IIf(Defaultval, "y", "n")
        OptionType = "b"
        CanBeDatabaseSpecificOption = CanBeDbsSpecificOption
        DropDownType = "b"
        Me.Hidden = Hidden
    End Sub
End Class
''' <summary>
''' Stores named colors by name and others as ARGB integer text. Example: Color.Red is stored as
''' "Red", while FromArgb(255,1,2,3) is stored as "-16711165". If reading fails, the default string
''' is used.
''' </summary>
Class AQTOptionColor : Inherits AQTOptionBase
    Public Property value() As Color
        Get
            On Error GoTo err
            Return GetColorFromString(ValueS)
            Exit Property
err:
            Return GetColorFromString(defaultval)
        End Get
        Set(ByVal c As Color)
            ValueS = SetColorString(c)
        End Set
    End Property
    Public ReadOnly Property value(ByVal db As AQTDatabase) As Color
        Get
            On Error GoTo err
            Return GetColorFromString(ValueS(db))
            Exit Property
err:
            Return GetColorFromString(defaultval)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal db As AQTDatabase) As Color
        Get
            Return value(db)
        End Get
    End Property

    Public Sub New(ByVal Name As String, ByVal Defaultval As Color, ByVal CanBeDbsSpecificOption As Boolean, ByVal Hidden As Boolean)
        Me.name = Name
        Me.defaultval = SetColorString(Defaultval)
        OptionType = "c"
        CanBeDatabaseSpecificOption = CanBeDbsSpecificOption
        DropDownType = "c"
        Me.Hidden = Hidden
    End Sub
    ''' <summary>
    ''' Numeric text is read as ARGB and any other text as a color name. If an error occurs, White
    ''' is returned.
    ''' </summary>
    Private Function GetColorFromString(ByVal colorstring As String) As Color
        On Error GoTo err
        If IsNumeric(colorstring) Then
            Return Color.FromArgb(CInt(colorstring))
        Else
            Return Color.FromName(colorstring)
        End If
        Exit Function

err:
        Return Color.White
    End Function
    Private Function SetColorString(ByVal c As Color) As String
        If c.IsNamedColor Then
            Return c.Name
        Else
            Return c.ToArgb.ToString
        End If
    End Function
    Public ReadOnly Property DefaultColor() As Color
        Get
            On Error GoTo err
            Return GetColorFromString(defaultval)
            Exit Property
err:
        End Get
    End Property
End Class
Class AQTOptionFile : Inherits AQTOptionBase
    ''' <summary>
    ''' The parameterless getter formats the name and also drops one trailing backslash. The
    ''' per-database form only formats it.
    ''' </summary>
    Public Property value() As String
        Get
            value = ValueS
            value = format_filename(value)
            If value.EndsWith("\") Then 'need in up_logs
                value = Left(value, Len(value) - 1)
            End If
        End Get
        Set(ByVal Value As String)
            ValueS = Value
        End Set
    End Property
    Public ReadOnly Property value(ByVal db As AQTDatabase) As String
        Get
            value = ValueS(db)
            value = format_filename(value)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal db As AQTDatabase) As String
        Get
            Return value(db)
        End Get
    End Property
    ''' <summary>
    ''' Options built here keep an empty DropDownType, unlike the boolean and color options.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Defaultval As String, ByVal CanBeDbsSpecificOption As Boolean, ByVal Hidden As Boolean)
        Me.name = Name
        Me.defaultval = Defaultval
        OptionType = "s"
        CanBeDatabaseSpecificOption = CanBeDbsSpecificOption
        Me.Hidden = Hidden
    End Sub
End Class
