''' <summary>
''' Holds the definition and current editing state of one parameter as get/set properties over
''' private fields, with almost no logic of its own. New sizes three parallel string arrays and then
''' calls Class_Initialize_Renamed to load every default, so that method may only run once the
''' arrays exist. Value, Original_Value, Formatted_Value and changed are stored independently, and
''' no member here updates one from another. The three dataval arrays use the same 1-to-20 index
''' rule, and nothing here keeps num_datavals in step with them.
''' </summary>
Friend Class admparm

    Private mvarcontrol_index As Short
    ''' <summary>
    ''' mvarcontrol, mvarextended_combo and mvarcombutton are never touched by
    ''' Class_Initialize_Renamed, so a reset leaves these control references in place.
    ''' </summary>
    Private mvarcontrol As Control
    Private mvarin_caption As Boolean
    Private mvarsource_qno As Short
    Private mvarhas_dbsvals As Boolean
    Private mvarsource_colno As Short
    Private mvarsource_func As String
    Private mvaris_displayed As Boolean
    Private mvarwarn As String
    Private mvarcompare_to_parmno As Short
    Private mvarcrit As String

    ''' <summary>
    ''' Any Short can be stored here; nothing ties it to the dataval arrays, which hold at most 20
    ''' usable entries.
    ''' </summary>
    Private mvarnum_datavals As Short

    Private mvarextended_combo_id As Short
    Private mvarextended_combo As Control
    Private mvarcombutton_index As Short
    Private mvarcombutton As Button
    Private mvarparmname As String
    Private mvarid As String
    Private mvarsource As String
    Private mvarDefaultVal As String
    Private mvarParmType As String
    Private mvarOrig_Type As String
    Private mvarDataVals As String
    Private mvarmand As Boolean
    Private mvarDesc As String
    Private mvarReadOnly As Boolean
    Private mvarDataType As String
    Private mvarSectionNo As Short
    Private mvarshowparm As String
    Private mvarCan_Alter As Boolean
    Private mvarAlter_SQL As String
    Private mvarSpecial_Type As String
    Private mvarshowif As String
    ''' <summary>
    ''' Enabled and Alt_Enabled are free strings, separate from the Boolean Is_Enabled; no member
    ''' here derives one from another.
    ''' </summary>
    Private mvarEnabled As String
    Private mvarAlt_Enabled As String
    Private mvarFormat_Parm As String
    Private mvarDo_Compare As String
    Private mvarValue As String
    ' The value parameter prior to change
    Private mvarOriginal_Value As String
    Private mvarchanged As Boolean
    'If the parameter has been changed.  This can be true even if Original_Value and Value are identical.


    Private mvarFormatted_Value As String
    ' The value parameter as printed
    Private mvarIs_Enabled As Boolean
    'Ignored, used for temporary storage 
    Private mvarName_Parm As Boolean

    ''' <summary>
    ''' New sizes each array to 0..20. Slot 0 exists, but the indexed properties never read or write
    ''' it, so slots 1 to 20 are the only usable ones.
    ''' </summary>
    Private mvardataval_array_dispval() As String
    Private mvardataval_array_passval() As String
    Private mvardataval_array_dbsval() As String

    Public Property [control_index]() As Short
        Get
            control_index = mvarcontrol_index
        End Get

        Set(ByVal Value As Short)
            mvarcontrol_index = Value
        End Set
    End Property

    Public Property [control]() As Control
        Get
            control = mvarcontrol
        End Get

        Set(ByVal Value As Control)
            mvarcontrol = Value
        End Set
    End Property

    Public Property [in_caption]() As Boolean
        Get
            in_caption = mvarin_caption
        End Get

        Set(ByVal Value As Boolean)
            mvarin_caption = Value
        End Set
    End Property

    Public Property [has_dbsvals]() As Boolean
        Get
            has_dbsvals = mvarhas_dbsvals
        End Get

        Set(ByVal Value As Boolean)
            mvarhas_dbsvals = Value
        End Set
    End Property

    Public Property [is_displayed]() As Boolean
        Get
            is_displayed = mvaris_displayed
        End Get

        Set(ByVal Value As Boolean)
            mvaris_displayed = Value
        End Set
    End Property

    Public Property [warn]() As String
        Get
            warn = mvarwarn
        End Get

        Set(ByVal Value As String)
            mvarwarn = Value
        End Set
    End Property

    Public Property [crit]() As String
        Get
            crit = mvarcrit
        End Get

        Set(ByVal Value As String)
            mvarcrit = Value
        End Set
    End Property

    Public Property [num_datavals]() As Short
        Get
            num_datavals = mvarnum_datavals
        End Get

        Set(ByVal Value As Short)
            mvarnum_datavals = Value
        End Set
    End Property

    Public Property [extended_combo_id]() As Short
        Get
            extended_combo_id = mvarextended_combo_id
        End Get

        Set(ByVal Value As Short)
            mvarextended_combo_id = Value
        End Set
    End Property

    Public Property [extended_combo]() As Control
        Get
            extended_combo = mvarextended_combo
        End Get

        Set(ByVal Value As Control)
            mvarextended_combo = Value
        End Set
    End Property

    Public Property [combutton_index]() As Short
        Get
            combutton_index = mvarcombutton_index
        End Get

        Set(ByVal Value As Short)
            mvarcombutton_index = Value
        End Set
    End Property

    Public Property [combutton]() As Button
        Get
            combutton = mvarcombutton
        End Get

        Set(ByVal Value As Button)
            mvarcombutton = Value
        End Set
    End Property

    Public Property [changed]() As Boolean
        Get
            changed = mvarchanged
        End Get

        Set(ByVal Value As Boolean)
            mvarchanged = Value
        End Set
    End Property

    Public Property [Name_Parm]() As Boolean
        Get
            Name_Parm = mvarName_Parm
        End Get

        Set(ByVal Value As Boolean)
            mvarName_Parm = Value
        End Set
    End Property

    Public Property [Is_Enabled]() As Boolean
        Get
            Is_Enabled = mvarIs_Enabled
        End Get

        Set(ByVal Value As Boolean)
            mvarIs_Enabled = Value
        End Set
    End Property

    Public Property [Formatted_Value]() As String
        Get
            Formatted_Value = mvarFormatted_Value
        End Get

        Set(ByVal Value As String)
            mvarFormatted_Value = Value
        End Set
    End Property

    Public Property [Original_Value]() As String
        Get
            Original_Value = mvarOriginal_Value
        End Get

        Set(ByVal Value As String)
            mvarOriginal_Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Value leaves changed, Original_Value and Formatted_Value untouched, so any caller
    ''' that edits the value must maintain those itself.
    ''' </summary>
    Public Property [Value]() As String
        Get
            Value = mvarValue
        End Get

        Set(ByVal Value As String)
            mvarValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so p(i) on an admparm reads or writes database-value slot i. Indexes
    ''' outside 1 to 20 read as "" and writes to them are dropped without error: after p(21) = "x",
    ''' p(21) still returns "". The same applies to p(0).
    ''' </summary>
    Default Public Property [dataval_array_dbsval](ByVal index As Short) As String
        Get
            If index >= 1 And index <= 20 Then
                dataval_array_dbsval = mvardataval_array_dbsval(index)
            Else
                dataval_array_dbsval = ""
            End If
        End Get

        Set(ByVal Value As String)
            If index >= 1 And index <= 20 Then
                mvardataval_array_dbsval(index) = Value
            Else
                Exit Property
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same 1-to-20 rule as the default property, but it must be called by name. An out-of-range
    ''' read returns "", which cannot be told apart from an empty stored slot.
    ''' </summary>
    Public Property [dataval_array_dispval](ByVal index As Short) As String
        Get
            If index >= 1 And index <= 20 Then
                dataval_array_dispval = mvardataval_array_dispval(index)
            Else
                dataval_array_dispval = ""
            End If
        End Get

        Set(ByVal Value As String)
            If index >= 1 And index <= 20 Then
                mvardataval_array_dispval(index) = Value
            Else
                Exit Property
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passed-value counterpart of the two arrays above, with the same range rule and the same
    ''' silent drop of out-of-range writes.
    ''' </summary>
    Public Property [dataval_array_passval](ByVal index As Short) As String
        Get
            If index >= 1 And index <= 20 Then
                dataval_array_passval = mvardataval_array_passval(index)
            Else
                dataval_array_passval = ""
            End If
        End Get

        Set(ByVal Value As String)
            If index >= 1 And index <= 20 Then
                mvardataval_array_passval(index) = Value
            Else
                Exit Property
            End If
        End Set
    End Property

    Public Property [Do_Compare]() As String
        Get
            Do_Compare = mvarDo_Compare
        End Get

        Set(ByVal Value As String)
            mvarDo_Compare = Value
        End Set
    End Property

    Public Property [Format_Parm]() As String
        Get
            Format_Parm = mvarFormat_Parm
        End Get

        Set(ByVal Value As String)
            mvarFormat_Parm = Value
        End Set
    End Property

    Public Property [Alt_Enabled]() As String
        Get
            Alt_Enabled = mvarAlt_Enabled
        End Get

        Set(ByVal Value As String)
            mvarAlt_Enabled = Value
        End Set
    End Property

    Public Property [Enabled]() As String
        Get
            Enabled = mvarEnabled
        End Get

        Set(ByVal Value As String)
            mvarEnabled = Value
        End Set
    End Property

    Public Property [showif]() As String
        Get
            showif = mvarshowif
        End Get

        Set(ByVal Value As String)
            mvarshowif = Value
        End Set
    End Property

    Public Property [Special_Type]() As String
        Get
            Special_Type = mvarSpecial_Type
        End Get

        Set(ByVal Value As String)
            mvarSpecial_Type = Value
        End Set
    End Property

    Public Property [Alter_SQL]() As String
        Get
            Alter_SQL = mvarAlter_SQL
        End Get

        Set(ByVal Value As String)
            mvarAlter_SQL = Value
        End Set
    End Property

    Public Property [Can_Alter]() As Boolean
        Get
            Can_Alter = mvarCan_Alter
        End Get

        Set(ByVal Value As Boolean)
            mvarCan_Alter = Value
        End Set
    End Property

    Public Property [showparm]() As String
        Get
            showparm = mvarshowparm
        End Get

        Set(ByVal Value As String)
            mvarshowparm = Value
        End Set
    End Property

    Public Property [SectionNo]() As Short
        Get
            SectionNo = mvarSectionNo
        End Get

        Set(ByVal Value As Short)
            mvarSectionNo = Value
        End Set
    End Property

    Public Property [DataType]() As String
        Get
            DataType = mvarDataType
        End Get

        Set(ByVal Value As String)
            mvarDataType = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mvarReadOnly and starts as False, so a parameter is editable until a caller sets
    ''' this.
    ''' </summary>
    Public Property [ReadOnly_Renamed]() As Boolean
        Get
            ReadOnly_Renamed = mvarReadOnly
        End Get

        Set(ByVal Value As Boolean)
            mvarReadOnly = Value
        End Set
    End Property

    Public Property [Desc]() As String
        Get
            Desc = mvarDesc
        End Get

        Set(ByVal Value As String)
            mvarDesc = Value
        End Set
    End Property

    Public Property [mand]() As Boolean
        Get
            mand = mvarmand
        End Get

        Set(ByVal Value As Boolean)
            mvarmand = Value
        End Set
    End Property

    Public Property [DataVals]() As String
        Get
            DataVals = mvarDataVals
        End Get

        Set(ByVal Value As String)
            mvarDataVals = Value
        End Set
    End Property

    Public Property [Orig_Type]() As String
        Get
            Orig_Type = mvarOrig_Type
        End Get

        Set(ByVal Value As String)
            mvarOrig_Type = Value
        End Set
    End Property

    Public Property [ParmType]() As String
        Get
            ParmType = mvarParmType
        End Get

        Set(ByVal Value As String)
            mvarParmType = Value
        End Set
    End Property

    Public Property [DefaultVal]() As String
        Get
            DefaultVal = mvarDefaultVal
        End Get

        Set(ByVal Value As String)
            mvarDefaultVal = Value
        End Set
    End Property

    Public Property [source]() As String
        Get
            source = mvarsource
        End Get

        Set(ByVal Value As String)
            mvarsource = Value
        End Set
    End Property

    Public Property [source_func]() As String
        Get
            source_func = mvarsource_func
        End Get

        Set(ByVal Value As String)
            mvarsource_func = Value
        End Set
    End Property

    Public Property [source_qno]() As Short
        Get
            source_qno = mvarsource_qno
        End Get

        Set(ByVal Value As Short)
            mvarsource_qno = Value
        End Set
    End Property

    Public Property [source_colno]() As Short
        Get
            source_colno = mvarsource_colno
        End Get

        Set(ByVal Value As Short)
            mvarsource_colno = Value
        End Set
    End Property

    Public Property [compare_to_parmno]() As Short
        Get
            compare_to_parmno = mvarcompare_to_parmno
        End Get

        Set(ByVal Value As Short)
            mvarcompare_to_parmno = Value
        End Set
    End Property

    Public Property [id]() As String
        Get
            id = mvarid
        End Get

        Set(ByVal Value As String)
            mvarid = Value
        End Set
    End Property

    Public Property [parmname]() As String
        Get
            parmname = mvarparmname
        End Get

        Set(ByVal Value As String)
            mvarparmname = Value
        End Set
    End Property
    Private mvarsaveparm As Boolean
    ''' <summary>
    ''' Reset to False by Class_Initialize_Renamed, like the fields declared at the top.
    ''' </summary>
    Public Property SaveParm() As Boolean
        Get
            SaveParm = mvarsaveparm
        End Get
        Set(ByVal Value As Boolean)
            mvarsaveparm = Value
        End Set
    End Property
    ''' <summary>
    ''' Case-insensitive match on the whole name: "Type", "TYPE" and "type" give True, while "types"
    ''' or " type" give False. parmname must not be Nothing, because ToLower is called on it
    ''' directly; Class_Initialize_Renamed sets it to "".
    ''' </summary>
    Public ReadOnly Property IsTypeParm() As Boolean
        Get
            IsTypeParm = parmname.ToLower = "type"
        End Get
    End Property

    ''' <summary>
    ''' Public, so a caller can run it again to return the object to its defaults. It overwrites
    ''' every stored value and flag except the three control references. It writes into the dataval
    ''' arrays, so it depends on New having sized them first.
    ''' </summary>
    Public Sub Class_Initialize_Renamed()
        mvarparmname = ""
        mvarid = ""
        mvarsource = ""
        mvarDefaultVal = ""
        mvarParmType = ""
        mvarOrig_Type = ""
        mvarDataVals = ""
        ' A new parameter therefore starts mandatory, alterable, enabled and in section 1, with
        ' DataType "c" and Do_Compare "y".
        mvarmand = True
        mvarDesc = ""
        mvarReadOnly = False
        mvarDataType = "c"
        mvarSectionNo = 1
        mvarshowparm = ""
        mvarCan_Alter = True
        mvarAlter_SQL = ""
        mvarSpecial_Type = ""
        mvarshowif = ""
        mvarEnabled = ""
        mvarAlt_Enabled = ""
        mvarFormat_Parm = ""
        mvarDo_Compare = "y"
        mvarValue = ""
        mvarOriginal_Value = ""
        mvarFormatted_Value = ""
        mvarIs_Enabled = True
        mvarName_Parm = False
        mvarcontrol_index = 0
        ' Set to -1, unlike the 0 given to control_index and extended_combo_id, so a test for an
        ' unset button index must compare against -1.
        mvarcombutton_index = -1
        mvarextended_combo_id = 0
        mvarchanged = False
        mvarnum_datavals = 0
        mvarhas_dbsvals = False
        mvarin_caption = False
        mvaris_displayed = False
        mvarcrit = ""
        mvarwarn = ""
        ' Entries 1 to 20 are cleared here, so their getters return "" until assigned.
        For i As Short = 1 To 20
            mvardataval_array_dispval(i) = ""
            mvardataval_array_passval(i) = ""
            mvardataval_array_dbsval(i) = ""
        Next
        mvarcompare_to_parmno = 0

        mvarsource_qno = 0
        mvarsource_colno = 0
        mvarsource_func = ""
        mvarsaveparm = False
    End Sub

    Public Sub New()
        MyBase.New()
        ' ReDim(20) gives 21 elements, 0 to 20. These must come before Class_Initialize_Renamed,
        ' which writes slots 1 to 20 and would fail on unsized arrays.
        ReDim mvardataval_array_dispval(20)
        ReDim mvardataval_array_passval(20)
        ReDim mvardataval_array_dbsval(20)
        Class_Initialize_Renamed()
    End Sub
End Class
