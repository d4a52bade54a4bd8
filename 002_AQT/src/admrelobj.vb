' Holds the settings and generation results for one related object: a list query number with up to
' ten list parameters, up to ten display and pass columns, an Xceed GridControl, the generated SQL
' text, and a collection of generated objects, plus flags and counters. Every member is a stored
' value, with no behaviour beyond index range checks and the reset routine. Five backing fields
' are Public, so callers can reach them directly or through the matching property with the same
' effect. New sizes the three arrays before Class_Initialize_Renamed fills slots 1 to 10.
Option Strict Off
Imports Xceed.Grid

Friend Class admrelobj
    Private mvarobj_name As String
    Private mvarget_list_queryno As String
    ''' <summary>
    ''' The three arrays are sized 0 to 10 by New, and the indexed getters serve slots 1 to 10 only.
    ''' </summary>
    Private mvarget_list_parm() As String
    Private mvardisp_col() As String
    Private mvarpass_col() As Short
    Private mvarcompare_this As Boolean
    Private mvardisp_col_num As Short
    Private mvarobj_action_number As Short
    Private mvargenned_sql As String
    Private mvargen_ddl_for_this As Boolean
    ''' <summary>
    ''' Neither xg nor relobj is cleared by Class_Initialize_Renamed, so a reset keeps the grid and
    ''' related admobj references.
    ''' </summary>
    Private mvarxg As GridControl
    Private mvarcompare_to_relno As Short
    Private mvarrelobj As admobj
    Private mvarparent As Boolean
    Private mvargen_at_end As Boolean
    ''' <summary>
    ''' Writing these fields directly equals using genned_object_list, remove_dups, must_gen,
    ''' num_genned and gen_inline, since those properties add no checks.
    ''' </summary>
    Public mvargenned_object_list As Collection
    Public mvarremove_dups As Boolean
    Public mvarmust_gen As Boolean
    Public mvarnum_genned As Integer
    Public mgen_inline As Boolean

    Public Property [relobj]() As admobj
        Get
            relobj = mvarrelobj
        End Get
        Set(ByVal Value As admobj)
            mvarrelobj = Value
        End Set
    End Property

    Public Property [compare_to_relno]() As Short
        Get
            compare_to_relno = mvarcompare_to_relno
        End Get
        Set(ByVal Value As Short)
            mvarcompare_to_relno = Value
        End Set
    End Property

    Public Property [xg]() As GridControl
        Get
            xg = mvarxg
        End Get
        Set(ByVal Value As GridControl)
            mvarxg = Value
        End Set
    End Property

    Public Property [gen_ddl_for_this]() As Boolean
        Get
            gen_ddl_for_this = mvargen_ddl_for_this
        End Get
        Set(ByVal Value As Boolean)
            mvargen_ddl_for_this = Value
        End Set
    End Property

    Public Property [genned_sql]() As String
        Get
            genned_sql = mvargenned_sql
        End Get
        Set(ByVal Value As String)
            mvargenned_sql = Value
        End Set
    End Property

    Public Property [obj_action_number]() As Short
        Get
            obj_action_number = mvarobj_action_number
        End Get
        Set(ByVal Value As Short)
            mvarobj_action_number = Value
        End Set
    End Property

    Public Property [disp_col_num]() As Short
        Get
            disp_col_num = mvardisp_col_num
        End Get
        Set(ByVal Value As Short)
            mvardisp_col_num = Value
        End Set
    End Property

    Public Property [compare_this]() As Boolean
        Get
            compare_this = mvarcompare_this
        End Get
        Set(ByVal Value As Boolean)
            mvarcompare_this = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so r(i) reads pass column i. Reads outside 1 to 10 return 0 and writes
    ''' there are ignored, so a 0 result cannot be told apart from an unset slot.
    ''' </summary>
    Default Public Property [pass_col](ByVal index As Short) As Short
        Get
            If index >= 1 And index <= 10 Then
                pass_col = mvarpass_col(index)
            Else
                pass_col = 0
            End If
        End Get
        Set(ByVal Value As Short)
            If index >= 1 And index <= 10 Then
                mvarpass_col(index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads outside 1 to 10 return "", the same as an empty stored column.
    ''' </summary>
    Public Property [disp_col](ByVal index As Short) As String
        Get
            If index >= 1 And index <= 10 Then
                disp_col = mvardisp_col(index)
            Else
                disp_col = ""
            End If
        End Get
        Set(ByVal Value As String)
            If index >= 1 And index <= 10 Then
                mvardisp_col(index) = Value
            Else
                mvardisp_col(index) = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads outside 1 to 10 return "", and New leaves every valid slot as "" until assigned.
    ''' </summary>
    Public Property [get_list_parm](ByVal index As Short) As String
        Get
            If index >= 1 And index <= 10 Then
                get_list_parm = mvarget_list_parm(index)
            Else
                get_list_parm = ""
            End If
        End Get
        Set(ByVal Value As String)
            If index >= 1 And index <= 10 Then
                mvarget_list_parm(index) = Value
            Else
                mvarget_list_parm(index) = ""
            End If
        End Set
    End Property

    Public Property [get_list_queryno]() As String
        Get
            get_list_queryno = mvarget_list_queryno
        End Get
        Set(ByVal Value As String)
            mvarget_list_queryno = Value
        End Set
    End Property

    Public Property [obj_name]() As String
        Get
            obj_name = mvarobj_name
        End Get
        Set(ByVal Value As String)
            mvarobj_name = Value
        End Set
    End Property

    Public Property [is_parent]() As Boolean
        Get
            is_parent = mvarparent
        End Get
        Set(ByVal Value As Boolean)
            mvarparent = Value
        End Set
    End Property

    Public Property [gen_at_end]() As Boolean
        Get
            gen_at_end = mvargen_at_end
        End Get
        Set(ByVal Value As Boolean)
            mvargen_at_end = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps the collection reference itself, so the old and new owners share one list
    ''' object.
    ''' </summary>
    Public Property [genned_object_list]() As Collection
        Get
            genned_object_list = mvargenned_object_list
        End Get
        Set(ByVal Value As Collection)
            mvargenned_object_list = Value
        End Set
    End Property

    Public Property [remove_dups]() As Boolean
        Get
            remove_dups = mvarremove_dups
        End Get
        Set(ByVal Value As Boolean)


            mvarremove_dups = Value
        End Set
    End Property
    Public Property [must_gen]() As Boolean
        Get
            must_gen = mvarmust_gen
        End Get
        Set(ByVal Value As Boolean)
            mvarmust_gen = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer, unlike the Short indexes and numbers elsewhere in the class, and it starts at 0
    ''' after a reset.
    ''' </summary>
    Public Property [num_genned]() As Integer
        Get
            num_genned = mvarnum_genned
        End Get
        Set(ByVal Value As Integer)
            mvarnum_genned = Value
        End Set
    End Property

    Public Property [gen_inline]() As Boolean
        Get
            gen_inline = mgen_inline
        End Get
        Set(ByVal Value As Boolean)
            mgen_inline = Value
        End Set
    End Property

    ''' <summary>
    ''' Public reset. It rewrites slots 1 to 10 of every array and builds a new empty Collection, so
    ''' calling it drops any generated-object list built so far.
    ''' </summary>
    Public Sub Class_Initialize_Renamed()
        mvarobj_name = ""
        mvarget_list_queryno = ""
        For i As Short = 1 To 10
            mvarget_list_parm(i) = ""
            mvardisp_col(i) = ""
            mvarpass_col(i) = 0
        Next
        mvarcompare_this = False
        mvardisp_col_num = 0
        mvarobj_action_number = 0
        mvargenned_sql = ""
        mvargen_ddl_for_this = False
        mvarcompare_to_relno = 0
        mvarparent = False
        mvargen_at_end = False
        ' A fresh Collection per reset, so genned_object_list is never Nothing after construction.
        mvargenned_object_list = New Collection
        mvarremove_dups = False
        mvarmust_gen = False
        mvarnum_genned = 0
        mgen_inline = False
    End Sub

    Public Sub New()
        MyBase.New()
        ' ReDim(10) gives 11 elements, 0 to 10. These must come before Class_Initialize_Renamed,
        ' which writes slots 1 to 10.
        ReDim mvarget_list_parm(10)
        ReDim mvardisp_col(10)
        ReDim mvarpass_col(10)
        Class_Initialize_Renamed()
    End Sub
End Class
