' Stores the description of a single item as numeric type codes, length, precision, scale, a
' nullable flag, a text value, a name, an output file name and an arbitrary Tag object. Public
' properties are open to any caller, while filename, bindprec and bindtype are Friend and so
' reachable only inside this assembly. The constructor resets every field through a private
' initializer before use, and MarshalByRefObject lets other application domains use an instance by
' reference.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute gives this class its COM registration name.
''' </summary>
<ProgId("aqtparminfo_NET.aqtparminfo")> _
Public Class aqtparminfo
    Inherits MarshalByRefObject ''dll
    Private mvarparmtype As Short
    Private mvarparmlen As Integer
    Private mvarparmprec As Integer
    Private mvarparmscale As Short
    Private mvarparmnulls As Boolean
    Private mvarparmptype As Short
    ''' <summary>
    ''' The type is held both as Short codes in parmtype and parmptype and as text here; the class
    ''' does not derive one from another, so callers set each one.
    ''' </summary>
    Private mvarparmdtype As String
    ''' <summary>
    ''' The value is held as text whatever the type codes say, and it defaults to an empty string
    ''' rather than Nothing.
    ''' </summary>
    Private mvarparmvalue As String
    Private mvarparmname As String
    Private mvarbindtype As Integer
    Private mvarbindprec As Integer
    Private mvarfilename As String
    ''' <summary>
    ''' Typed as Object so a caller can attach anything; it stays Nothing until it is set.
    ''' </summary>
    Private mvarTag As Object
    Private mvarOutFile As String
    Friend Property filename() As String
        Get
            filename = mvarfilename
        End Get
        Set(value As String)
            mvarfilename = value
        End Set
    End Property

    Friend Property bindprec() As Integer
        Get
            bindprec = mvarbindprec
        End Get
        Set(value As Integer)
            mvarbindprec = value
        End Set
    End Property

    Friend Property bindtype() As Integer
        Get
            bindtype = mvarbindtype
        End Get
        Set(value As Integer)
            mvarbindtype = value
        End Set
    End Property


    Public Property parmname() As String
        Get
            parmname = mvarparmname
        End Get
        Set(value As String)
            mvarparmname = value
        End Set
    End Property

    Public Property parmvalue() As String
        Get
            parmvalue = mvarparmvalue
        End Get
        Set(value As String)
            mvarparmvalue = value
        End Set
    End Property

    Public Property parmdtype() As String
        Get
            parmdtype = mvarparmdtype
        End Get
        Set(value As String)
            mvarparmdtype = value
        End Set
    End Property

    Public Property parmptype() As Short
        Get
            parmptype = mvarparmptype
        End Get
        Set(value As Short)
            mvarparmptype = value
        End Set
    End Property


    Public Property parmnulls() As Boolean
        Get
            parmnulls = mvarparmnulls
        End Get
        Set(value As Boolean)
            mvarparmnulls = value
        End Set
    End Property


    Public Property parmscale() As Short
        Get
            parmscale = mvarparmscale
        End Get
        Set(value As Short)
            mvarparmscale = value
        End Set
    End Property


    Public Property parmprec() As Integer
        Get
            parmprec = mvarparmprec
        End Get
        Set(value As Integer)
            mvarparmprec = value
        End Set
    End Property


    Public Property parmlen() As Integer
        Get
            parmlen = mvarparmlen
        End Get

        Set(value As Integer)
            mvarparmlen = value
        End Set
    End Property


    Public Property parmtype() As Short
        Get

            parmtype = mvarparmtype
        End Get

        Set(value As Short)
            mvarparmtype = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Tag = mvarTag
        End Get
        Set(value As Object)
            mvarTag = value
        End Set
    End Property

    Public Property OutFile() As String
        Get
            OutFile = mvarOutFile
        End Get
        Set(value As String)
            mvarOutFile = value
        End Set
    End Property

    ''' <summary>
    ''' Private and reached only from the constructor; it gives the string fields empty values, so
    ''' those properties read as empty rather than Nothing until a caller stores Nothing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarparmtype = 0
        mvarparmlen = 0
        mvarparmprec = 0
        mvarparmscale = 0
        mvarparmnulls = False
        ' parmptype is the only field that starts at a non-zero number, 1; the other numeric
        ' fields start at 0.
        mvarparmptype = 1
        mvarparmdtype = ""
        mvarparmvalue = ""
        mvarparmname = ""
        mvarfilename = ""
            mvarbindtype = 0
            mvarbindprec = 0
        mvarOutFile = ""
        mvarTag = Nothing
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
