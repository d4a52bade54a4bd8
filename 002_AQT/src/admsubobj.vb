' Holds the settings of one sub-object entry: a name, display and mandatory settings, a comparison
' value, an action number, up to ten generated SQL strings, four passed parameters, a grid control
' and a nested admobj. Each property only stores and returns its field. The constructor sets the
' string fields to empty strings so they never start as Nothing. Both arrays are used one-based.
Option Strict Off
Option Explicit On

Friend Class admsubobj
	'local variable(s) to hold property value(s)
	Private mvarobj_name As String
	Private mvarshowparm As String
	
	Private mvarmand As Boolean
	Private mvarcompare_this As String
	Private mvarshowif As String
	Private mvarobj_action_number As Short
	''' <summary>
	''' Declared with bounds 0 to 10, but the property and the initializer use only elements 1 to
	''' 10.
	''' </summary>
	Private mvargenned_sql(10) As String
	Private mvarflattened_object As String
	Private mvarxg As Xceed.Grid.GridControl
	Private mvarcompare_to_subobjno As Short
	''' <summary>
	''' Bounds 0 to 4, and elements 1 to 4 are the parameter slots in use.
	''' </summary>
	Private mvarpass_parm(4) As String
	Private mvarsubobj As admobj
	
	Public Property subobj() As admobj
		Get
			subobj = mvarsubobj
		End Get
		Set(ByVal Value As admobj)
			mvarsubobj = Value
		End Set
	End Property
	
	''' <summary>
	''' This is the default property, so indexing an instance directly, as x(2), reaches
	''' pass_parm(2). Reading an index outside 1 to 4, such as 0 or 5, returns an empty string
	''' without reading the array.
	''' </summary>
	Default Public Property pass_parm(ByVal index As Short) As String
		Get
			If index >= 1 And index <= 4 Then
				pass_parm = mvarpass_parm(index)
			Else
				pass_parm = ""
			End If
		End Get
		Set(ByVal Value As String)
			If index >= 1 And index <= 4 Then
				mvarpass_parm(index) = Value
			Else
				mvarpass_parm(index) = ""
			End If
		End Set
	End Property
	
	Public Property compare_to_subobjno() As Short
		Get
			compare_to_subobjno = mvarcompare_to_subobjno
		End Get
		Set(ByVal Value As Short)
			mvarcompare_to_subobjno = Value
		End Set
	End Property
	
	Public Property xg() As Xceed.Grid.GridControl
		Get
			xg = mvarxg
		End Get
		Set(ByVal Value As Xceed.Grid.GridControl)
			mvarxg = Value
		End Set
	End Property
	
	Public Property flattened_object() As String
		Get
			flattened_object = mvarflattened_object
		End Get
		Set(ByVal Value As String)
			mvarflattened_object = Value
		End Set
	End Property
	
	
	Public Property genned_sql(ByVal index As Short) As String
		Get
			genned_sql = ""
			' Only indices 1 to 10 read the array, so genned_sql(11) returns an empty string.
			If index > 0 And index <= 10 Then
				genned_sql = mvargenned_sql(index)
			Else
				genned_sql = ""
			End If
		End Get
		Set(ByVal Value As String)
			If index > 0 And index <= 10 Then
				mvargenned_sql(index) = Value
			Else
				mvargenned_sql(index) = ""
			End If
		End Set
	End Property
	
	Public Property obj_action_number() As Short
		Get
			obj_action_number = mvarobj_action_number
		End Get
		Set(ByVal Value As Short)
			mvarobj_action_number = Value
		End Set
	End Property
	
	Public Property showif() As String
		Get
			showif = mvarshowif
		End Get
		Set(ByVal Value As String)
			mvarshowif = Value
		End Set
	End Property
	
	Public Property compare_this() As String
		Get
			' Returns a lower-case copy while the stored value keeps its case, so callers should
			' lower-case the other side of a comparison.
			compare_this = mvarcompare_this.ToLower()
		End Get
		Set(ByVal Value As String)
			mvarcompare_this = Value
		End Set
	End Property
	
	Public Property mand() As Boolean
		Get
			mand = mvarmand
		End Get
		Set(ByVal Value As Boolean)
			mvarmand = Value
		End Set
	End Property
	
	Public Property showparm() As String
		Get
			showparm = mvarshowparm
		End Get
		Set(ByVal Value As String)
			mvarshowparm = Value
		End Set
	End Property
	
	Public Property obj_name() As String
		Get
			obj_name = mvarobj_name
		End Get
		Set(ByVal Value As String)
			mvarobj_name = Value
		End Set
	End Property
	
	
	Private Sub Class_Initialize_Renamed()
		Dim index As Short
		mvarobj_name = ""
		mvarshowparm = ""
		
		mvarmand = False
		mvarcompare_this = ""
		mvarshowif = ""
		mvarobj_action_number = 0
		' Element 0 of each array is skipped, which matches the one-based checks in the
		' properties.
		For index = 1 To 10
			mvargenned_sql(index) = ""
		Next index
		mvarflattened_object = ""
		For index = 1 To 4
			mvarpass_parm(index) = ""
		Next index
	End Sub
	Public Sub New()
		MyBase.New()
		' Runs the initializer, so any property read before it is assigned gives an empty string,
		' False or 0.
		Class_Initialize_Renamed()
	End Sub
End Class
