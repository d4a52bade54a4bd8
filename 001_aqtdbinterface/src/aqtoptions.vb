' Holds a set of display and data-binding settings as private fields behind plain get/set
' properties, with defaults assigned by Class_Init, which the constructor calls. GetOptions reads
' most of the fields back into one comma-separated Name=value string for reporting. The setters
' store values unchanged, with no range checks. The ProgId attribute, from the imported
' InteropServices namespace, names the class for COM registration, and MarshalByRefObject lets
' other application domains use one instance by reference.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

'************************************************************************************************
<ProgId("aqtoptions_NET.aqtoptions")> _
Public Class aqtoptions
    Inherits MarshalByRefObject ''dll
    ''' <summary>
    ''' None of these fields has an initializer; Class_Init is the one place their defaults are set,
    ''' so any field added here needs a matching line there too.
    ''' </summary>
    Private mvardo_unicode As Boolean
    Private mvardeferred_prepare As Boolean
    Private mvarunicode_cols As Boolean
    Private mvarUse_GetData As Boolean
    Private mvarshowblob As Boolean
    Private mvarshow_blobs As Boolean
    Private mvarshow_clobs As Boolean
    Private mvarshow_longvarchar As Boolean
    Private mvarBindAsChar As Boolean
    Private mvarcont_on_fetch_err As Boolean
    Private mvaralways_use_period_delim As Boolean
    Private mvarreplace_hex00 As Boolean
    Private mvarmaxcol As Integer
    Private mvaroptbin As Short
    ''' <summary>
    ''' GetOptions reports this flag under the shorter key UseDecDelim.
    ''' </summary>
    Private mvaruse_comma_dec_delimiter As Boolean
    Private mvarshow_varchar_len As Boolean
    ''' <summary>
    ''' The default patterns are yyyy-MM-dd and HH:mm:ss; if they are read as .NET custom format
    ''' strings, case matters, with MM meaning month and mm meaning minutes.
    ''' </summary>
    Private mvardate_format As String
    Private mvartime_format As String
    Private mvarlobfiledir As String
    Private mvarshow_zero_time As Boolean
    Private mvarAsyncMode As Short
    Private mvarTimeStampFix As Boolean
    Private mvarColtypeFix As Boolean
    Private mvarSupportUnSignedColumns As Boolean
    Private mvarBindTimestampToChar As Boolean
    Private mvarshowlob_sizelimit As Long
    Private mvarbinary_addspace As Boolean
    Private mvarHexDisplayMaxSize As Integer
    Private mvarBitDisplayOption As Integer
    Private mvarODBCUseNTS As Boolean

    ''' <summary>
    ''' The directory string is kept exactly as given, with no path check, starts empty, and is not
    ''' part of the GetOptions output.
    ''' </summary>
    Public Property lobfiledir() As String
        Get
            lobfiledir = mvarlobfiledir
        End Get
        Set(value As String)
            mvarlobfiledir = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with Maxcol and puts a comma before every later pair, so the result has no trailing
    ''' separator; Booleans print as True or False. Right after construction it begins
    ''' "Maxcol=1000,BindAsChar=False,UseGetData=False,DateFormat=yyyy-MM-dd,TimeFormat=HH:mm:ss".
    ''' </summary>
    Public Function GetOptions() As String
        ''returns string with all current options settings
        GetOptions = ""
        GetOptions = GetOptions & "Maxcol=" & mvarmaxcol.ToString
        GetOptions = GetOptions & ",BindAsChar=" & mvarBindAsChar.ToString
        GetOptions = GetOptions & ",UseGetData=" & mvarUse_GetData.ToString
        GetOptions = GetOptions & ",DateFormat=" & mvardate_format
        GetOptions = GetOptions & ",TimeFormat=" & mvartime_format
        GetOptions = GetOptions & ",DoUnicode=" & mvardo_unicode.ToString
        GetOptions = GetOptions & ",UnicodeCols=" & mvarunicode_cols.ToString
        GetOptions = GetOptions & ",ShowLOBs=" & mvarshowblob.ToString
        GetOptions = GetOptions & ",ShowBlobs=" & mvarshow_blobs.ToString
        GetOptions = GetOptions & ",ShowClobs=" & mvarshow_clobs.ToString
        GetOptions = GetOptions & ",ShowLongVarchar=" & mvarshow_longvarchar.ToString
        GetOptions = GetOptions & ",ShowVarcharLen=" & mvarshow_varchar_len.ToString
        ' The concatenation turns the Long limit into text; with the default it appends
        ' ",ShowLOBsGreaterThan=5000".
        GetOptions = GetOptions & ",ShowLOBsGreaterThan=" & mvarshowlob_sizelimit
        GetOptions = GetOptions & ",OptBin=" & mvaroptbin.ToString
        GetOptions = GetOptions & ",ReplaceHex00=" & mvarreplace_hex00.ToString
        GetOptions = GetOptions & ",DeferredPrepare=" & mvardeferred_prepare.ToString
        GetOptions = GetOptions & ",ContFetchErr=" & mvarcont_on_fetch_err.ToString
        GetOptions = GetOptions & ",AlwaysUsePeriodDelim=" & mvaralways_use_period_delim.ToString
        GetOptions = GetOptions & ",UseDecDelim=" & mvaruse_comma_dec_delimiter.ToString
        ' The list ends here with twenty settings; lobfiledir, AsyncMode and the properties from
        ' TimeStampFix to ODBCUseNTS are not reported, so an option must be appended here for it
        ' to appear in the output.
        GetOptions = GetOptions & ",ShowZeroTime=" & mvarshow_zero_time.ToString
    End Function

    Public Property time_format() As String
        Get
            time_format = mvartime_format
        End Get
        Set(value As String)
            mvartime_format = value
        End Set
    End Property

    ''' <summary>
    ''' The pattern text is stored without checking; an empty or malformed pattern is kept as it is.
    ''' </summary>
    Public Property date_format() As String
        Get
            date_format = mvardate_format
        End Get
        Set(value As String)
            mvardate_format = value
        End Set
    End Property

    Public Property show_varchar_len() As Boolean
        Get
            show_varchar_len = mvarshow_varchar_len
        End Get
        Set(value As Boolean)
            mvarshow_varchar_len = value
        End Set
    End Property

    Public Property use_comma_dec_delimiter() As Boolean
        Get
            use_comma_dec_delimiter = mvaruse_comma_dec_delimiter
        End Get

        Set(value As Boolean)
            mvaruse_comma_dec_delimiter = value
        End Set
    End Property

    ''' <summary>
    ''' A Short stored without range checks; its default of 1 comes from Class_Init.
    ''' </summary>
    Public Property optbin() As Short
        Get
            optbin = mvaroptbin
        End Get
        Set(value As Short)
            mvaroptbin = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including zero or negative values; the default is 1000.
    ''' </summary>
    Public Property maxcol() As Integer
        Get
            maxcol = mvarmaxcol
        End Get

        Set(value As Integer)
            mvarmaxcol = value
        End Set
    End Property

    Public Property replace_hex00() As Boolean
        Get
            replace_hex00 = mvarreplace_hex00
        End Get

        Set(value As Boolean)
            mvarreplace_hex00 = value
        End Set
    End Property

    Public Property always_use_period_delim() As Boolean
        Get
            always_use_period_delim = mvaralways_use_period_delim
        End Get

        Set(value As Boolean)
            mvaralways_use_period_delim = value
        End Set
    End Property

    Public Property cont_on_fetch_err() As Boolean
        Get
            cont_on_fetch_err = mvarcont_on_fetch_err
        End Get

        Set(value As Boolean)
            mvarcont_on_fetch_err = value
        End Set
    End Property

    Public Property BindAsChar() As Boolean
        Get
            BindAsChar = mvarBindAsChar
        End Get
        Set(value As Boolean)
            mvarBindAsChar = value
        End Set
    End Property

    Public Property show_longvarchar() As Boolean
        Get
            show_longvarchar = mvarshow_longvarchar
        End Get
        Set(value As Boolean)
            mvarshow_longvarchar = value
        End Set
    End Property

    Public Property show_clobs() As Boolean
        Get
            show_clobs = mvarshow_clobs
        End Get

        Set(value As Boolean)
            mvarshow_clobs = value
        End Set
    End Property

    Public Property show_blobs() As Boolean
        Get
            show_blobs = mvarshow_blobs
        End Get

        Set(value As Boolean)
            mvarshow_blobs = value
        End Set
    End Property

    ''' <summary>
    ''' GetOptions reports this flag as ShowLOBs, while show_blobs below is a separate flag reported
    ''' as ShowBlobs.
    ''' </summary>
    Public Property showblob() As Boolean
        Get
            showblob = mvarshowblob
        End Get

        Set(value As Boolean)
            mvarshowblob = value
        End Set
    End Property

    Public Property Use_GetData() As Boolean
        Get
            Use_GetData = mvarUse_GetData
        End Get

        Set(value As Boolean)
            mvarUse_GetData = value
        End Set
    End Property

    Public Property unicode_cols() As Boolean
        Get
            unicode_cols = mvarunicode_cols
        End Get

        Set(value As Boolean)
            mvarunicode_cols = value
        End Set
    End Property

    Public Property deferred_prepare() As Boolean
        Get
            deferred_prepare = mvardeferred_prepare
        End Get

        Set(value As Boolean)
            mvardeferred_prepare = value
        End Set
    End Property

    Public Property do_unicode() As Boolean
        Get
            do_unicode = mvardo_unicode
        End Get

        Set(value As Boolean)
            mvardo_unicode = value
        End Set
    End Property

    Public Property show_zero_time() As Boolean
        Get
            show_zero_time = mvarshow_zero_time
        End Get
        Set(value As Boolean)
            mvarshow_zero_time = value
        End Set
    End Property

    ''' <summary>
    ''' A Short whose default of 2 is set in Class_Init; like the other options, its setter accepts
    ''' any value.
    ''' </summary>
    Public Property AsyncMode() As Short
        Get
            AsyncMode = mvarAsyncMode
        End Get
        Set(value As Short)
            mvarAsyncMode = value
        End Set
    End Property

    Public Property TimeStampFix As Boolean
        Get
            Return mvarTimeStampFix
        End Get
        Set(value As Boolean)
            mvarTimeStampFix = value
        End Set
    End Property

    Public Property ColtypeFix As Boolean
        Get
            Return mvarColtypeFix
        End Get
        Set(value As Boolean)
            mvarColtypeFix = value
        End Set
    End Property

    Public Property SupportUnSignedColumns As Boolean
        Get
            Return mvarSupportUnSignedColumns
        End Get
        Set(value As Boolean)
            mvarSupportUnSignedColumns = value
        End Set
    End Property

    Public Property BindTimestampToChar As Boolean
        Get
            Return mvarBindTimestampToChar
        End Get
        Set(value As Boolean)
            mvarBindTimestampToChar = value
        End Set
    End Property

    ''' <summary>
    ''' Shares its backing field with the ShowLOBsGreaterThan entry of GetOptions, so setting it
    ''' changes that reported value.
    ''' </summary>
    Public Property OnlyShowLOBSBiggerThan As Long
        Get
            Return mvarshowlob_sizelimit
        End Get
        Set(value As Long)
            mvarshowlob_sizelimit = value
        End Set
    End Property

    Public Property BinaryData_AddSpace As Boolean
        Get
            Return mvarbinary_addspace
        End Get
        Set(value As Boolean)
            mvarbinary_addspace = value
        End Set
    End Property

    Public Property HexDisplayMaxSize As Integer
        Get
            Return mvarHexDisplayMaxSize
        End Get
        Set(value As Integer)
            mvarHexDisplayMaxSize = value
        End Set
    End Property

    Public Property BitDisplayOption As Integer
        Get
            Return mvarBitDisplayOption
        End Get
        Set(value As Integer)
            mvarBitDisplayOption = value
        End Set
    End Property

    Public Property ODBCUseNTS As Boolean
        Get
            Return mvarODBCUseNTS
        End Get
        Set(value As Boolean)
            mvarODBCUseNTS = value
        End Set
    End Property

    ''' <summary>
    ''' Public, so a caller can call it again to put every option back to its default, which
    ''' discards earlier settings, including the date and time formats. The constructor depends on
    ''' it because the fields have no initializers: without the call, strings would stay Nothing and
    ''' numbers zero.
    ''' </summary>
    Public Sub Class_Init()
        ''entry point for class
        ''set init values
        mvardo_unicode = False
        mvardeferred_prepare = False
        mvarunicode_cols = False
        mvarUse_GetData = False
        mvarshowblob = False
        mvarshow_blobs = False
        mvarshow_clobs = False
        mvarshow_longvarchar = False
        mvarBindAsChar = False
        mvarcont_on_fetch_err = False
        mvaralways_use_period_delim = False
        mvarreplace_hex00 = False
        mvarmaxcol = 1000
        mvaroptbin = 1
        mvaruse_comma_dec_delimiter = False
        mvarshow_varchar_len = False
        mvardate_format = "yyyy-MM-dd"
        mvartime_format = "HH:mm:ss"
        ' The LOB directory starts as an empty string rather than Nothing, so concatenation and
        ' length checks on it see an empty value.
        mvarlobfiledir = ""
        mvarshow_zero_time = False
        mvarAsyncMode = 2
        mvarTimeStampFix = False
        mvarColtypeFix = False
        ' SupportUnSignedColumns is the only Boolean here that defaults to True; all the others
        ' start False.
        mvarSupportUnSignedColumns = True
        mvarBindTimestampToChar = False
        mvarshowlob_sizelimit = 5000
        mvarbinary_addspace = False
        mvarHexDisplayMaxSize = 1000
        mvarBitDisplayOption = 0
        mvarODBCUseNTS = False

    End Sub

    ''' <summary>
    ''' Calling MyBase.New first and then Class_Init means every new instance starts from the same
    ''' defaults before any property is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Init()
    End Sub
End Class
