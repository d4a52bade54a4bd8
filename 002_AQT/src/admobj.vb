''' <summary>
''' Holds the definition of one administrable object, read from an entry in the action table,
''' together with the values later set on it. get_parms fills it. It looks up the action and, when
''' that action names an object through its "obj" parameter, switches to that object's own action
''' for the title and parameter list. It then walks each parameter string and routes every keyword
''' into a scalar field or into the queries, sql, sections, sub-object, related-object, monitor or
''' parameter collections. Sub-objects, related objects, monitor objects and the auth object are
''' further admobj instances filled by recursive get_parms calls at level+1. Class_Init, run from
''' New, must create the collections before get_parms adds to them. Set_Schema_Name later pushes
''' schema and table values into the parameters marked as schema and name.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Friend Class admobj

    Private mvarDesc As String
    Private mvartitle As String
    Private mvarobjname As String
    Private mvarCaption As String
    Private mvarMode As String
    Private mvarobj As String
    Private mvarObj_Pass_parms As String
    Private mvarCopyFrom As String
    Private mvarAuth As String
    Private mvarAltSQL As String
    Private mvarDelSQL As String
    ''' <summary>
    ''' get_parms stores up to two ADDSQL entries in slots 1 and 2, and the AddSQL property reads
    ''' only those slots, so slot 0 is never filled from the definition.
    ''' </summary>
    Private mvarAddSQL(2) As String

    Private mvarParms As String
    Private mvarDoFilter As Boolean
    Private mvarDoSelected As Boolean
    Private mvarMsg_Query As String
    Private mvarAuth_buttons As String
    Private mvarAuth_Flags As String
    Private mvarList_Query As String
    Private mvarFav_CopyList As Boolean
    Private mvarNo_Comments As Boolean
    ''' <summary>
    ''' Filled by get_parms from an AUTH entry with a separately loaded admobj for the named object;
    ''' unlike sub-objects, its ParentObj is not set to this object.
    ''' </summary>
    Private mvarAuth_ObjId As admobj
    ''' <summary>
    ''' Slots 1 to 4 come from an AUTHP entry; when AUTH is given without AUTHP, get_parms puts the
    ''' &lt;schema&gt;, &lt;name&gt; and &lt;fullname&gt; placeholders into slots 1 to 3.
    ''' </summary>
    Private mvarAuth_Parms(4) As String
    Private mvarAuth_Gen_DDL As Boolean
    Private mvarActionParm_Count As Short
    ''' <summary>
    ''' Class_Init starts this at -1, not 0.
    ''' </summary>
    Private mvarEdIndex As Short
    ''' <summary>
    ''' Declared Short but assigned True by get_parms, so it reads -1 once any parameter carries an
    ''' "en" or "alten" key, and 0 otherwise.
    ''' </summary>
    Private mvarHas_Enabler As Short
    ''' <summary>
    ''' Holds the action the definition was actually read from, which is the object's own action
    ''' when get_parms followed an "obj" redirect, not necessarily the action number passed in.
    ''' </summary>
    Private mvarActionNo As Short
    Private mvarObjParms(5) As String
    Private mvarParentObj As admobj
    ''' <summary>
    ''' 1-based position among the parameter definitions of the last one with stype "s", matching
    ''' its index in Parameters; 0 when there is none.
    ''' </summary>
    Private mvarSchema_Parmno As Short
    Private mvarSchema_Parm As admparm
    ''' <summary>
    ''' Same as the schema position, but for the last parameter with stype "n".
    ''' </summary>
    Private mvarName_Parmno As Short
    Private mvarName_Parm As admparm
    Private mvarSchema As String
    Private mvarTname As String
    Private mvarFullName As String
    ''' <summary>
    ''' get_parms sets this True on every sub-object it loads.
    ''' </summary>
    Private mvarcompare_this As Boolean
    Private mvarCompare_OK As String
    Private mvarCompare_Result As String
    ''' <summary>
    ''' Each collection below is keyed by the string of its 1-based position ("1", "2", ...), built
    ''' as Count + 1 at the moment of adding.
    ''' </summary>
    Private mvarqueries As Collection
    Private mvarsections As Collection
    Private mvarSQL As Collection
    Private mvarSubObjects As Collection
    Private mvarRelObjects As Collection
    'local copy
    Private mvarParameters As Collection
    ''' <summary>
    ''' Class_Init gives this a fresh admmonobj, so it is not Nothing after construction.
    ''' </summary>
    Private mvaradmmonobj As admmonobj
    ''' <summary>
    ''' Receives one admmonobj per MON entry; get_parms skips adding when a caller has set this to
    ''' Nothing.
    ''' </summary>
    Private mvarMonObjs As Collection
    ''' <summary>
    ''' Set from a "passquery" parameter of the calling action or a PASSQUERY entry in the
    ''' definition, whichever get_parms reaches last.
    ''' </summary>
    Private mvarPassQuery As String

    Private mvarUseCreateReplace As Boolean

    'local copy
    Private mvarParmsR As String
    'local copy
    Private mvarSaveParms As String

    Public Property MonObjs() As Collection
        Get
            MonObjs = mvarMonObjs
        End Get
        Set(ByVal Value As Collection)
            mvarMonObjs = Value
        End Set
    End Property


    Public Property admmonobj() As admmonobj
        Get
            admmonobj = mvaradmmonobj
        End Get
        Set(ByVal Value As admmonobj)
            mvaradmmonobj = Value
        End Set
    End Property


    Public Property Auth_buttons() As String
        Get
            Auth_buttons = mvarAuth_buttons
        End Get
        Set(ByVal Value As String)
            mvarAuth_buttons = Value
        End Set
    End Property

    Public Property Parameters() As Collection
        Get
            Parameters = mvarParameters
        End Get
        Set(ByVal Value As Collection)
            mvarParameters = Value
        End Set
    End Property

    Public Property passquery() As String
        Get
            passquery = mvarPassQuery
        End Get
        Set(ByVal Value As String)
            mvarPassQuery = Value
        End Set
    End Property

    Public Property UseCreateReplace() As Boolean
        Get
            UseCreateReplace = mvarUseCreateReplace
        End Get
        Set(ByVal Value As Boolean)
            mvarUseCreateReplace = Value
        End Set
    End Property

    Public Property RelObjects() As Collection
        Get
            RelObjects = mvarRelObjects
        End Get
        Set(ByVal Value As Collection)
            mvarRelObjects = Value
        End Set
    End Property


    ''' <summary>
    ''' Builds a short text dump: the title and action number on the first line, then one line per
    ''' parameter as name(type), e.g. "Tables,12" followed by "owner(text)".
    ''' </summary>
    Public Function info() As String
        Dim s As String
        Dim p As admparm
        s = mvartitle & "," & CStr(mvarActionNo)
        For Each p In mvarParameters
            s = s & vbCrLf & p.parmname & "(" & p.ParmType & ")"
        Next
        info = s
    End Function

    Public Property SubObjects() As Collection
        Get
            SubObjects = mvarSubObjects
        End Get
        Set(ByVal Value As Collection)
            mvarSubObjects = Value
        End Set
    End Property


    Public Property sql() As Collection
        Get
            sql = mvarSQL
        End Get
        Set(ByVal Value As Collection)
            mvarSQL = Value
        End Set
    End Property


    Public Property sections() As Collection
        Get
            sections = mvarsections
        End Get
        Set(ByVal Value As Collection)
            mvarsections = Value
        End Set
    End Property


    Public Property queries() As Collection
        Get
            queries = mvarqueries
        End Get
        Set(ByVal Value As Collection)
            mvarqueries = Value
        End Set
    End Property

        Public Property Compare_Result() As String
            Get
                Compare_Result = mvarCompare_Result
            End Get
            Set(Value As String)
                mvarCompare_Result = Value
            End Set
        End Property

        Public Property Compare_OK() As String
            Get
                Compare_OK = mvarCompare_OK
            End Get
            Set(Value As String)
                mvarCompare_OK = Value
            End Set
        End Property

        Public Property compare_this() As Boolean
            Get
                compare_this = mvarcompare_this
            End Get
            Set(ByVal Value As Boolean)
                mvarcompare_this = Value
            End Set
        End Property


    Public Property fullname() As String
        Get
            fullname = mvarFullName
        End Get
        Set(ByVal Value As String)
            mvarFullName = Value
        End Set
    End Property


    Public Property Tname() As String
        Get
            Tname = mvarTname
        End Get
        Set(ByVal Value As String)
            mvarTname = Value
        End Set
    End Property


    Public Property Schema() As String
        Get
            Schema = mvarSchema
        End Get
        Set(ByVal Value As String)
            mvarSchema = Value
        End Set
    End Property


    Public Property Name_Parmno() As Short
        Get
            Name_Parmno = mvarName_Parmno
        End Get
        Set(ByVal Value As Short)
            mvarName_Parmno = Value
        End Set
    End Property

    Public Property Schema_Parmno() As Short
        Get
            Schema_Parmno = mvarSchema_Parmno
        End Get
        Set(ByVal Value As Short)
            mvarSchema_Parmno = Value
        End Set
    End Property

    Public Property ParentObj() As admobj
        Get
            ParentObj = mvarParentObj
        End Get
        Set(ByVal Value As admobj)
            mvarParentObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, so obj(i) reads slot i; reads outside 1 to 5 give an empty string
    ''' instead of an array error.
    ''' </summary>
    Default Public Property ObjParms(ByVal index As Short) As String
        Get
            If index >= 1 And index <= 5 Then
                ObjParms = mvarObjParms(index)
            Else
                ObjParms = ""
            End If
        End Get
        Set(ByVal Value As String)
            If index >= 1 And index <= 5 Then
                mvarObjParms(index) = Value
            Else
                mvarObjParms(index) = ""
            End If
        End Set
    End Property

    Public Property ActionNo() As Short
        Get
            ActionNo = mvarActionNo
        End Get
        Set(ByVal Value As Short)
            mvarActionNo = Value
        End Set
    End Property

    Public Property Has_Enabler() As Short
        Get
            Has_Enabler = mvarHas_Enabler
        End Get
        Set(ByVal Value As Short)
            mvarHas_Enabler = Value
        End Set
    End Property

    Public Property EdIndex() As Short
        Get
            EdIndex = mvarEdIndex
        End Get
        Set(ByVal Value As Short)
            mvarEdIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reads as an empty string and ignores writes.
    ''' </summary>
    Private Property unused_ActionParm(ByVal index As Short) As String
        Get
            unused_ActionParm = ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Private Property ActionParm_Count() As Short
        Get
            ActionParm_Count = mvarActionParm_Count
        End Get
        Set(ByVal Value As Short)
            mvarActionParm_Count = Value
        End Set
    End Property

    Public Property Auth_Gen_DDL() As Boolean
        Get
            Auth_Gen_DDL = mvarAuth_Gen_DDL
        End Get
        Set(ByVal Value As Boolean)
            mvarAuth_Gen_DDL = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads outside 1 to 4 return an empty string.
    ''' </summary>
    Public Property Auth_Parms(ByVal index As Short) As String
        Get
            If index >= 1 And index <= 4 Then
                Auth_Parms = mvarAuth_Parms(index)
            Else
                Auth_Parms = ""
            End If
        End Get
        Set(ByVal Value As String)
            If index >= 1 And index <= 4 Then
                mvarAuth_Parms(index) = Value
            Else
                mvarAuth_Parms(index) = ""
            End If
        End Set
    End Property

    Public Property Auth_ObjId() As admobj
        Get
            Auth_ObjId = mvarAuth_ObjId
        End Get
        Set(ByVal Value As admobj)
            mvarAuth_ObjId = Value
        End Set
    End Property


    Public Property No_Comments() As Boolean
        Get
            No_Comments = mvarNo_Comments
        End Get
        Set(ByVal Value As Boolean)
            mvarNo_Comments = Value
        End Set
    End Property

    Public Property Fav_CopyList() As Boolean
        Get
            Fav_CopyList = mvarFav_CopyList
        End Get
        Set(ByVal Value As Boolean)
            mvarFav_CopyList = Value
        End Set
    End Property

    Public Property List_Query() As String
        Get
            List_Query = mvarList_Query
        End Get
        Set(ByVal Value As String)
            mvarList_Query = Value
        End Set
    End Property

    Public Property Auth_Flags() As String
        Get
            Auth_Flags = mvarAuth_Flags
        End Get
        Set(ByVal Value As String)
            mvarAuth_Flags = Value
        End Set
    End Property


    Public Property Msg_Query() As String
        Get
            Msg_Query = mvarMsg_Query
        End Get
        Set(ByVal Value As String)
            mvarMsg_Query = Value
        End Set
    End Property

    Public Property DoSelected() As Boolean
        Get
            DoSelected = mvarDoSelected
        End Get
        Set(ByVal Value As Boolean)
            mvarDoSelected = Value
        End Set
    End Property

    Public Property DoFilter() As Boolean
        Get
            DoFilter = mvarDoFilter
        End Get
        Set(ByVal Value As Boolean)
            mvarDoFilter = Value
        End Set
    End Property

    Public Property ParmsProperty() As String
        Get
            ParmsProperty = mvarParms
        End Get
        Set(ByVal Value As String)
            mvarParms = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads outside 1 to 2 return an empty string.
    ''' </summary>
    Public Property AddSQL(ByVal index As Short) As String
        Get
            If index >= 1 And index <= 2 Then
                AddSQL = mvarAddSQL(index)
            Else
                AddSQL = ""
            End If
        End Get
        Set(ByVal Value As String)
            If index >= 1 And index <= 2 Then
                mvarAddSQL(index) = Value
            Else
                mvarAddSQL(index) = ""
            End If
        End Set
    End Property

    Public Property DelSQL() As String
        Get
            DelSQL = mvarDelSQL
        End Get
        Set(ByVal Value As String)
            mvarDelSQL = Value
        End Set
    End Property


    Public Property AltSQL() As String
        Get
            AltSQL = mvarAltSQL
        End Get
        Set(ByVal Value As String)
            mvarAltSQL = Value
        End Set
    End Property

    Public Property Auth() As String
        Get
            Auth = mvarAuth
        End Get
        Set(ByVal Value As String)
            mvarAuth = Value
        End Set
    End Property


    Public Property CopyFrom() As String
        Get
            CopyFrom = mvarCopyFrom
        End Get
        Set(ByVal Value As String)
            mvarCopyFrom = Value
        End Set
    End Property

    Public Property Obj_Pass_parms() As String
        Get
            Obj_Pass_parms = mvarObj_Pass_parms
        End Get
        Set(ByVal Value As String)
            mvarObj_Pass_parms = Value
        End Set
    End Property


    Public Property obj() As String
        Get
            obj = mvarobj
        End Get
        Set(ByVal Value As String)
            mvarobj = Value
        End Set
    End Property

    Public Property Mode() As String
        Get
            Mode = mvarMode
        End Get
        Set(ByVal Value As String)
            mvarMode = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Caption = mvarCaption
        End Get
        Set(ByVal Value As String)
            mvarCaption = Value
        End Set
    End Property

    Public Property objname() As String
        Get
            objname = mvarobjname
        End Get
        Set(ByVal Value As String)
            mvarobjname = Value
        End Set
    End Property

    Public Property title() As String
        Get
            title = mvartitle
        End Get
        Set(ByVal Value As String)
            mvartitle = Value
        End Set
    End Property

    Public Property Desc() As String
        Get
            Desc = mvarDesc
        End Get
        Set(ByVal Value As String)
            mvarDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the nested admobj held by the n-th admsubobj entry, or Nothing for numbers outside 1
    ''' to the entry count.
    ''' </summary>
    Public Function GetSubObject(ByRef subobj_number As Short) As admobj
        If subobj_number >= 1 And subobj_number <= mvarSubObjects.Count Then
            GetSubObject = mvarSubObjects.Item(subobj_number).subobj
        Else
            GetSubObject = Nothing
        End If
    End Function

    Public Function ParmOK(ByRef parmno As Short) As Boolean
        ' True only for 1-based positions inside the Parameters collection; GetParm relies on this
        ' before indexing.
        ParmOK = (parmno >= 1) And (parmno <= mvarParameters.Count)
    End Function

    ''' <summary>
    ''' Drops the references to the monitor object, the auth object, the parent and the monitor
    ''' collection, breaking the parent/child links that nested objects form through ParentObj.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvaradmmonobj = Nothing
        mvarAuth_ObjId = Nothing
        mvarParentObj = Nothing
        mvarMonObjs = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when the whole definition, including any nested objects it was asked for,
    ''' loads; on a missing action, a failed nested load or nesting past level 8 it shows a message
    ''' and returns False, leaving the object partly filled. get_subobjects allows the obj redirect
    ''' and the loading of sub, auth and monitor objects; get_relobjects allows loading related
    ''' objects; Parent_Entry switches on the closing trace. object_path is passed by value, so each
    ''' branch of the recursion sees only the titles of its own ancestors.
    ''' </summary>
    Public Function get_parms(ByRef dbg As AQTDBGroup, ByRef db As AQTDatabase, ByRef action_no As Short, Optional ByRef get_subobjects As Boolean = True, Optional ByRef ignore_showif As Boolean = False, Optional ByRef Parent_Entry As Boolean = True, Optional ByRef get_object_parms As Boolean = True, Optional ByRef level As Short = 0, Optional ByRef get_relobjects As Boolean = True, Optional object_path As String = "") As Boolean

        ' Any runtime error in the body jumps to handler, which reports the message with the
        ' action number and returns False.
        On Error GoTo handler
        Dim i As Short
        Dim obj_disabled As Object
        Dim abkno As Short
        Dim count As Short
        Dim equ As Short
        Dim objname As String
        Dim ptyp As String
        Dim pval As String
        Dim pval0 As String
        Dim acid As String
        Dim parmx As String
        Dim acid_num As Short
        Dim parmno As Short
        Dim qparms As String

        Dim acid4 As String
        Dim acid5 As String
        Dim cnt2 As Short
        Dim r As Short
        Dim act As admactionobj
        Dim aparm As admparm
        Dim sect As admsection
        Dim sql1 As admsql
        Dim sub1 As admsubobj
        Dim rel1 As admrelobj
        Dim mon1 As admmonobj

        Dim runif As String
        Dim act_title As String
        Dim act_list(10) As String
        Dim nact_list As Short
        Dim pcnt As Short
        Dim abknox(5) As String
        Dim nabknox As Short
        Dim c As String

        Dim subobj_numbers() As Integer
        Const sql18 As String = "admobj_get_parms"

        objname = ""
        pval = ""
        acid5 = ""
        acid4 = ""
        obj_disabled = ""
        parmx = ""

        '--- Get defining action in admactions table

        If action_no = 0 Then
            ' Action number zero is rejected before any lookup is tried.
            MsgBox(sql18 & " called with zero action-no")
            get_parms = False
            Exit Function
        End If

        ' act1 stays the action that was asked for; later keys such as obj, parms, parmsR and mode
        ' are always read from it, even after a redirect.
        Dim act1 As admactionobj = adm_get_action(dbg, action_no)
        If act1 Is Nothing Then
            MsgBox(sql18 & " cannot find action object")
            get_parms = False
            Exit Function
        End If


        ' Each level appends its title and ">", so a top object A holding sub-object B reports
        ' "A>B>"; levels 0 through 8 load, and a ninth nested call stops here.
        object_path = object_path & act1.title & ">"
        If level > 8 Then
            MsgBox("get_parms has detected a possible recursive situation " & object_path)
            get_parms = False
            Exit Function
        End If
        If Parent_Entry Then
            i = 1
        End If

        parmx = ""


        abkno = 0


        count = 0

        ' r and act start as the requested action and change only when the redirect below
        ' succeeds.
        r = action_no
        cnt2 = 0
        act_title = ""
        act = act1

        ' Redirect: when the calling action names an object in its "obj" parameter, that object's
        ' own action supplies the title and the parameter list, while its "objparms" values fill
        ' <$$n> placeholders in them.
        If get_subobjects And get_object_parms Then
            acid5 = "obj"
            acid5 = adm_get_one_parm_obj(act1, acid5)

            If acid5 <> "" Then

                acid4 = adm_get_one_parm_obj(act1, "objparms")
                If Len(acid4) > 0 Then
                    ' Splits objparms on commas into abknox(1..5), with nabknox as the count;
                    ' without objparms the count stays 0 and no substitution happens.
                    nabknox = splitup_line_simple(acid4, ",", 5, abknox, True, False, False, False, "", False, False, False)
                End If
                ' A passquery on the calling action also makes that action's title replace the
                ' computed title at the end.
                mvarPassQuery = adm_get_one_parm_obj(act1, "passquery")
                If mvarPassQuery <> "" Then
                    act_title = act1.title
                End If


                ' Maps the object name to its action number; a name with no action leads to the
                ' message below and a False result.
                r = adm_get_action_for_obj(db, dbg, acid5)
                act = adm_get_action(dbg, r)
                If act Is Nothing Then
                    MsgBox(sql18 & " cannot find OBJ action object " & acid5)
                    get_parms = False
                    Exit Function


                End If
            End If


        End If

        ' ActionNo records the redirected action, not the one passed in.
        mvarActionNo = r

        mvarobj = adm_get_one_parm_obj(act1, "obj")

        acid5 = "title"
        acid4 = adm_get_one_parm_obj(act, acid5)

        ' Replaces <$$1> to <$$n> with the objparms values, e.g. title "Edit <$$1>" with objparms
        ' "table" gives "Edit table".
        For i = 1 To nabknox
            acid4 = Replace(acid4, "<$$" & i & ">", abknox(i))
        Next
        mvartitle = acid4

        If dbug Then

            mod_trace(sql18, "title=" & acid4, "actno=" & r, "line=" & act1.line_number, "actno2=" & act.actionno, "line2=" & act.line_number, "num parms=" & act.ActionParms.Count, "", "")

        End If

        mvarParms = adm_get_one_parm_obj(act1, "parms")

        mvarParmsR = adm_get_one_parm_obj(act1, "parmsR")

        mvarMode = adm_get_one_parm_obj(act1, "mode")
        ' Mode defaults to "prop" when the calling action gives none.
        If mvarMode = "" Then
            mvarMode = "prop"
        End If

        ' Each entry is either KEY=value or a bracketed parameter definition; the first empty
        ' entry ends the list.
        For Each objname In act.ActionParms

            If objname = "" Then Exit For
            For i = 1 To nabknox
                objname = Replace(objname, "<$$" & i & ">", abknox(i))
            Next

            ' Splits at the first "=" and upper-cases the key; a definition such as
            ' "(n=owner,t=text)" yields the key "(N", which is what the final branch detects.
            equ = InStr(objname, "=")
            If equ > 0 Then
                pval = Mid(objname, equ + 1)
                acid = AQTUcase(Left(objname, equ - 1), True)
            End If

            ' Any key starting with Q defines a query, written as name(p1,p2,p3,p4) followed by
            ' optional concat(...), concatd(...), flag(...) and runif(...) clauses.
            If Left(acid, 1) = "Q" Then
                ' The declaration with New runs on each pass, so every Q entry gets its own
                ' admquery.
                Dim qtmp As New admquery
                ' Locates the opening bracket of the argument list; without one, the whole value
                ' is the query name and no clauses are read.
                acid_num = findstring(pval, 1, outlen, "(", True, "", False, "", True, False, False, False, True)
                qtmp.adm = Me
                If acid_num > 0 Then
                    acid4 = Left(pval, acid_num - 1)
                    pval = Mid(pval, acid_num + 1)
                    parmno = InStr(1, pval, ")")
                    If parmno > 0 Then
                        qparms = Left(pval, parmno - 1)
                    Else
                        qparms = pval
                    End If
                    ' Up to four comma-separated arguments go to query slots 1 to 4, and what
                    ' follows the closing bracket is left in pval for the clause search.
                    splitup_line_simple(qparms, ",", 4, words, True, True, True, True, "", False, False, False)
                    For i = 1 To 4
                        qtmp(i) = words(i)
                    Next
                Else
                    acid4 = pval
                    pval = ""
                End If


                qtmp.Query = acid4

                If i < 1 Then
                    MsgBox("Invalid query specification: " & pval)
                End If

                ' Takes the text between "concat(" and the next ")": for "concat(ab)" at position
                ' 1 the bracket is at 10, so Mid(pval, 8, 2) gives "ab"; "concatd(" does not match
                ' here because "d" follows "concat".
                acid_num = InStr(1, pval, "concat(", CompareMethod.Text)
                If acid_num > 0 Then
                    parmno = InStr(acid_num, pval, ")")
                    If parmno > 0 Then
                        qtmp.concat = Mid$(pval, acid_num + 7, parmno - acid_num - 7)
                    End If
                End If
                acid_num = InStr(1, pval, "concatd(", CompareMethod.Text)
                If acid_num > 0 Then
                    parmno = InStr(acid_num, pval, ")")
                    If parmno > 0 Then
                        acid4 = Mid$(pval, acid_num + 8, parmno - acid_num - 8)
                        ' "<b>" stands for a blank, so a delimiter of a space can be written
                        ' without being trimmed away.
                        acid4 = Replace(acid4, "<b>", " ")
                        qtmp.concat_delim = acid4
                    End If
                End If
                acid_num = InStr(1, pval, "flag(", CompareMethod.Text)
                If acid_num > 0 Then
                    parmno = InStr(acid_num, pval, ")")
                    If parmno > 0 Then
                        acid4 = Mid$(pval, acid_num + 5, parmno - acid_num - 5)
                        qtmp.query_flag = acid4
                    End If
                End If
                acid_num = InStr(1, pval, "runif(", CompareMethod.Text)
                If acid_num > 0 Then
                    ' The closing bracket for runif is searched with findstring, starting just
                    ' after "runif(".
                    parmno = findstring(pval, acid_num + 6, outlen, ")", True, "", False, "", False, False, False, False, True)
                    If parmno > 0 Then
                        acid4 = Mid$(pval, acid_num + 6, parmno - acid_num - 6)
                        qtmp.runif = acid4
                    End If
                End If

                ' The query is stored under the next position key; qtmp is then released.
                queries.Add(qtmp, CStr(queries.Count + 1))
                qtmp = Nothing

            ElseIf acid = "CAPTION" Then
                mvarCaption = pval

            ElseIf acid = "OBJNAME" Then
                mvarobjname = pval
                ' OBJNAME is also copied into the action's title2.
                act.title2 = pval
            ElseIf acid = "PASSQUERY" Then
                mvarPassQuery = pval
            ElseIf acid = "DESC" Then
                mvarDesc = pval

            ElseIf acid = "ALTSQL" Then
                mvarAltSQL = pval

            ElseIf acid = "DELSQL" Then
                mvarDelSQL = pval

            ElseIf acid = "ADDSQL" Then
                ' Only the first two ADDSQL entries are kept; later ones are counted and dropped.
                cnt2 = cnt2 + 1
                If cnt2 <= 2 Then
                    mvarAddSQL(cnt2) = pval
                End If

            ElseIf acid = "FILTER" Then

                ' FILTER and SEL can only switch their default True off, with exactly "n"; any
                ' other value leaves them on.
                If pval = "n" Then
                    mvarDoFilter = False
                End If

            ElseIf acid = "SEL" Then

                If pval = "n" Then
                    mvarDoSelected = False
                End If

            ElseIf acid = "FAV" Then

                ' FAV and NOCOMM can only switch their default False on, with exactly "y".
                If pval = "y" Then
                    mvarFav_CopyList = True
                End If

            ElseIf acid = "NOCOMM" Then

                If pval = "y" Then
                    mvarNo_Comments = True
                End If


            ElseIf acid = "COPYFROM" Then

                mvarCopyFrom = pval

            ElseIf acid = "MQUERY" Then

                mvarMsg_Query = pval
            ElseIf acid = "AUTHB" Then

                mvarAuth_buttons = pval
            ElseIf acid = "AUTHF" Then

                mvarAuth_Flags = pval
            ElseIf acid = "LISTQ" Then
                mvarList_Query = pval

            ElseIf acid = "CREPL" Then

                ' True only for exactly "y".
                mvarUseCreateReplace = pval = "y"

            ElseIf acid = "SAVEPARMS" Then
                mvarSaveParms = pval
            ElseIf acid = "SQL" Then

                ' SQL is either plain text used for all three statements, or
                ' "(sql,ddl,redef,genif)" where an empty ddl or redef falls back to sql;
                ' "(q1,,r1)" gives ddl q1 and redef r1.
                sql1 = New admsql


                If Left(pval, 1) = "(" Then

                    pval = removebrak(pval)
                    splitup_line_simple(pval, ",", 4, words, True, True, False, True, "", True, False, False)
                    sql1.sql = words(1)
                    If words(2) = "" Then
                        sql1.sqlddl = sql1.sql
                    Else
                        sql1.sqlddl = words(2)
                    End If
                    If words(3) = "" Then
                        sql1.sqlredef = sql1.sql
                    Else
                        sql1.sqlredef = words(3)
                    End If

                    If words(4) <> "" Then sql1.GenIf = remove_enclosing_brackets(words(4))

                Else
                    sql1.sql = pval
                    sql1.sqlddl = pval
                    sql1.sqlredef = pval
                End If

                sql.Add(sql1, CStr(sql.Count + 1))
                sql1 = Nothing
            ElseIf acid = "AUTH" Then
                ' The first word names the object whose authorisation definition is loaded; an
                ' undefined name only warns, but a failed load aborts the whole call.
                pval = removebrak(pval)

                splitup_line_simple(pval, ",", 3, words, True, True, False, True, "", True, False, False)

                mvarAuth = words(1)
                If get_subobjects Then
                    i = adm_get_action_for_obj(db, dbg, words(1))
                    If i = 0 Then
                        MsgBox("Auth entry " & words(1) & " is not defined")
                    Else
                        mvarAuth_ObjId = New admobj
                        ' Loaded without sub-objects or redirect, so the auth object's own nested
                        ' objects are not built.
                        If Not mvarAuth_ObjId.get_parms(dbg, db, i, False, False, False, True, level + 1, True, object_path) Then
                            get_parms = False
                            Exit Function
                        End If

                    End If
                End If

            ElseIf acid = "AUTHP" Then
                pval = removebrak(pval)

                splitup_line_simple(pval, ",", 4, words, True, True, False, True, "", True, False, False)


                mvarAuth_Parms(1) = words(1)
                mvarAuth_Parms(2) = words(2)
                mvarAuth_Parms(3) = words(3)
                mvarAuth_Parms(4) = words(4)

            ElseIf acid = "SECTION" Then

                ' "(name,style,show)" with style and show lower-cased; missing words leave the
                ' section's own defaults.
                sect = New admsection
                pval = removebrak(pval)
                With sect
                    words_count = splitup_line_simple(pval, ",", 3, words, True, False, False, False, "", False, False, False)
                    If words_count > 0 Then
                        .SectionName = words(1)
                    End If
                    If words_count > 1 Then
                        .style = LCase(words(2))
                    End If
                    If words_count > 2 Then
                        .showsection = LCase(words(3))
                    End If

                    sections.Add(sect, CStr(sections.Count + 1))
                    sect = Nothing


                End With


            ElseIf acid = "SUBOBJ" Then


                ' SUBOBJ is "(objname,(p1,p2,p3,p4),showparm,mand,compare,showif)"; the four link
                ' values go to the admsubobj's slots 1 to 4.
                sub1 = New admsubobj

                pval = removebrak(pval)

                words_count = splitup_line_simple(pval, ",", 6, words, True, True, False, True, "", False, False, False)

                'objects
                If words_count > 0 Then
                    sub1.obj_name = LCase(words(1))
                End If
                acid4 = words(1)

                pval = removebrak(words(2))

                Dim plist(4) As String

                words_count = splitup_line_simple(pval, ",", 4, plist, True, True, False, False, "", False, False, False)
                'link parms
                For i = 1 To 4
                    sub1(i) = plist(i)
                Next i


                ' An empty showparm becomes "yyyy".
                If words(3) = "" Then
                    words(3) = "yyyy"
                End If

                sub1.showparm = words(3)
                ' StrComp gives 0 when the fourth word is "n" in any case, and -1 or 1 otherwise,
                ' including -1 for an empty word.
                sub1.mand = StrComp(words(4), "n", CompareMethod.Text)
                sub1.compare_this = words(5)
                sub1.showif = words(6)

                ' Only with get_subobjects is the nested object built; an undefined name then
                ' aborts the load.
                If get_subobjects Then
                    i = adm_get_action_for_obj(db, dbg, acid4)
                    sub1.obj_action_number = i
                    If i = 0 Then
                        MsgBox("Sub-object " & Chr(34) & acid4 & Chr(34) & " is not defined")
                        get_parms = False
                        Exit Function
                    End If
                    sub1.subobj = New admobj
                    ' The child is loaded without its own sub-objects, auth or monitor objects and
                    ' without redirect, but with its related objects.
                    If Not sub1.subobj.get_parms(dbg, db, i, False, False, False, True, level + 1, True, object_path) Then
                        MsgBox("Cannot create sub-object " & i)
                        get_parms = False
                        Exit Function
                    End If
                    sub1.subobj.ParentObj = Me
                    sub1.subobj.compare_this = True
                End If
                ' The entry is added even when no nested object was built.
                mvarSubObjects.Add(sub1, CStr(mvarSubObjects.Count + 1))
                sub1 = Nothing

            ElseIf acid = "RELOBJ" Then


                ' RELOBJ is "(objname,query(p1..p4),(cols),(order),compare,parent,dups,inline)".
                rel1 = New admrelobj

                pval = removebrak(pval)
                words_count = splitup_line_simple(pval, ",", 10, words, True, True, False, True, "", True, False, False)
                If words_count > 0 Then
                    rel1.obj_name = LCase(words(1))
                End If


                ' "5(a,b)" gives query number 5 and list parms a and b; "(a,b)" gives query 0;
                ' text without a bracket is used whole as the query number.
                i = InStr(words(2), "(")

                If i = 0 Then
                    rel1.get_list_queryno = words(2)

                Else
                    If i > 1 Then
                        rel1.get_list_queryno = Left(words(2), i - 1)
                    Else
                        rel1.get_list_queryno = 0
                    End If
                    words(2) = Mid(words(2), i)
                    words(2) = removebrak(words(2))


                    nact_list = splitup_line_simple(words(2), ",", 4, act_list, True, True, False, False, "", False, False, False)


                    For i = 1 To 4
                        rel1.get_list_parm(i) = act_list(i)
                    Next
                End If


                pval = removebrak(words(3))

                nact_list = splitup_line_simple(pval, ",", 10, act_list, True, True, False, False, "", False, False, False)


                ' Up to ten display columns are copied; disp_col_num records how many were
                ' actually given.
                For i = 1 To 10
                    rel1.disp_col(i) = act_list(i)
                Next
                rel1.disp_col_num = nact_list




                ' The order digits have commas removed, with "1234" when empty; "(2,1)" becomes
                ' "21", so slots 1 and 2 get 2 and 1, and slots 3 and 4 get Val("") = 0.
                pval = removebrak(words(4))
                pval = Replace(pval, ",", "")
                If pval = "" Then pval = "1234"
                For i = 1 To 4

                    rel1(i) = Val(Mid(pval, i, 1))
                Next

                ' Each flag is True only for exactly "y".
                rel1.compare_this = words(5) = "y"
                rel1.is_parent = words(6) = "y"
                rel1.remove_dups = words(7) = "y"
                rel1.gen_inline = words(8) = "y"

                acid4 = words(1)
                If get_relobjects Then
                    i = adm_get_action_for_obj(db, dbg, acid4)
                    rel1.obj_action_number = i

                    If i = 0 Then
                        MsgBox("Related-object " & Chr(34) & acid4 & Chr(34) & " is not defined")
                        get_parms = False
                        Exit Function
                    End If
                    rel1.relobj = New admobj
                    ' Built with sub-objects on, and with its own related objects only when this
                    ' relation is not marked as parent, so a parent link does not load the
                    ' parent's relations in turn.
                    If Not rel1.relobj.get_parms(dbg, db, i, True, False, False, True, level + 1, Not rel1.is_parent, object_path) Then
                        MsgBox("Cannot create related-object " & i)
                        get_parms = False
                        Exit Function
                    End If
                    rel1.relobj.ParentObj = Me
                End If
                mvarRelObjects.Add(rel1, CStr(mvarRelObjects.Count + 1))
                rel1 = Nothing

            ElseIf acid = "MON" Then

                ' MON is
                ' "(type,caption,objname,query,(parms),where,showif,prompt,refresh,buttstop)";
                ' double quotes are stripped from query, where, showif and prompt.
                mon1 = New admmonobj
                pval = removebrak(pval)
                splitup_line_simple(pval, ",", 10, words, True, True, False, True, "", True, False, False)
                mon1.montype = words(1)
                mon1.Caption = words(2)
                mon1.objname = words(3)
                mon1.Query = removechar(words(4), Chr(34), False)
                mon1.Parms = removebrak(words(5))
                mon1.Where = removechar(words(6), Chr(34), False)

                mon1.ShowIf = removechar(words(7), Chr(34), False)

                mon1.QueryPrompt = removechar(words(8), Chr(34), False)
                mon1.RefreshGrid = is_yes(words(9))
                mon1.ButtsAtTop = is_yes(words(10))
                ' An undefined monitor object is only reported and left as Nothing; a defined one
                ' that fails to load aborts the whole call.
                If get_subobjects And mon1.objname <> "" Then
                    i = adm_get_action_for_obj(db, dbg, mon1.objname)
                    If i = 0 Then
                        err_msg_simple("admobj.get_parms", "Monitor-object " & Chr(34) & mon1.objname & Chr(34) & " is not defined", "")
                        mon1.monobj = Nothing
                    Else
                        mon1.monobj = New admobj
                        If Not mon1.monobj.get_parms(dbg, db, i, False, False, False, True, level + 1, True, object_path) Then
                            MsgBox("Cannot create monitor-object " & i)
                            get_parms = False
                            Exit Function
                        End If
                        mon1.monobj.ParentObj = Me
                    End If
                Else
                    mon1.monobj = Nothing
                End If

                ' Skipped when a caller has set MonObjs to Nothing, so the monitor entry is then
                ' lost.
                If mvarMonObjs IsNot Nothing Then
                    mvarMonObjs.Add(mon1, CStr(mvarMonObjs.Count + 1))
                End If

                mon1 = Nothing

            ElseIf Left(acid, 1) = "(" Then

                'parameter definition

                objname = removebrak(objname)

                ' splitup_line leaves its pieces in words and words_count, which the loop below
                ' reads.
                splitup_line(objname, ",", True, True)
                'get extra parms

                abkno = abkno + 1

                ' The declaration with New runs on each definition, giving a fresh admparm each
                ' time.
                Dim c_adm As New admparm

                ' Each piece is key=value with keys matched case-insensitively; m and ro become
                ' True only for "y", and "<c>" in asql stands for a comma.
                For i = 1 To words_count

                    split_two(words(i), "=", ptyp, pval, True)
                    pval = Trim(pval)
                    Select Case LCase(ptyp)
                        Case "n"
                            c_adm.parmname = pval
                        Case "id"
                            c_adm.id = pval
                        Case "s"
                            c_adm.source = pval
                        Case "t"
                            c_adm.ParmType = pval
                        Case "v"
                            c_adm.DataVals = pval
                        Case "m"
                            c_adm.mand = LCase(pval) = "y"
                        Case "ro"
                            c_adm.ReadOnly_Renamed = LCase(pval) = "y"
                        Case "f"
                            c_adm.SectionNo = Val(pval)
                        Case "d"
                            c_adm.DataType = pval
                        Case "desc"
                            c_adm.Desc = replace_adm_strings_after(pval)
                        Case "def"
                            c_adm.DefaultVal = pval
                        Case "form"
                            c_adm.Format_Parm = pval
                        Case "asql"
                            c_adm.Alter_SQL = Replace(pval, "<c>", ",")
                        Case "show"
                            c_adm.showparm = pval
                        Case "stype"
                            acid4 = LCase(pval)

                            c_adm.Special_Type = acid4
                            ' stype "s" or "n" forces Do_Compare to "c"; a comp key placed after
                            ' stype in the definition overrides this, one placed before is
                            ' overwritten.
                            If (acid4 = "s") Or (acid4 = "n") Then
                                c_adm.Do_Compare = "c"
                            End If
                        Case "showif"
                            c_adm.showif = pval
                        Case "en"
                            c_adm.Enabled = pval
                            ' Assigning True to the Short field stores -1.
                            mvarHas_Enabler = True
                        Case "alten"
                            c_adm.Alt_Enabled = pval
                            mvarHas_Enabler = True
                        Case "comp"
                            c_adm.Do_Compare = LCase(pval)
                        Case "warn"
                            c_adm.warn = removechar(pval, Chr(34), False)
                        Case "crit"
                            c_adm.crit = removechar(pval, Chr(34), False)
                        Case "save"
                            c_adm.SaveParm = is_yes(pval)
                    End Select
                Next i

                ' A parameter can be altered only when it carries alter SQL.
                c_adm.Can_Alter = Len(c_adm.Alter_SQL) > 0

                ' Schema and name parameters are taken out of every section; a later definition
                ' with the same stype replaces the earlier one as the schema or name parameter.
                If c_adm.Special_Type = "s" Then
                    c_adm.Name_Parm = True
                    mvarSchema_Parmno = abkno
                    mvarSchema_Parm = c_adm
                    c_adm.SectionNo = 0
                ElseIf c_adm.Special_Type = "n" Then
                    c_adm.Name_Parm = True
                    mvarName_Parmno = abkno
                    mvarName_Parm = c_adm
                    c_adm.SectionNo = 0
                Else
                    c_adm.Name_Parm = False
                End If


                ' A bracketed value list holds up to 50 items of display:pass:dbvalue;
                ' "(Yes:Y,No:N:0)" gives Yes/Y/"" and No/N/"0" and sets has_dbsvals, while
                ' "(Yes,No)" passes the display text itself.
                If Left(c_adm.DataVals, 1) = "(" Then
                    acid4 = c_adm.DataVals
                    acid4 = removebrak(acid4)

                    words_count = splitup_line_simple(acid4, ",", 50, words, True, False, False, False, "", False, False, False)
                    c_adm.num_datavals = words_count


                    c_adm.has_dbsvals = False
                    For i = 1 To words_count
                        split_two(words(i), ":", pval, acid4, True)
                        c_adm.dataval_array_dispval(i) = pval
                        split_two(acid4, ":", pval, pval0, True)
                        c_adm.dataval_array_passval(i) = pval
                        c_adm(i) = pval0

                        If c_adm.dataval_array_passval(i) = "" Then c_adm.dataval_array_passval(i) = c_adm.dataval_array_dispval(i)
                        If c_adm(i) <> "" Then c_adm.has_dbsvals = True
                    Next
                End If

                'item id
                If c_adm.id = "" Then

                    ' Without an explicit id, the parameter name serves as its id.
                    c_adm.id = c_adm.parmname

                End If

                ' Matches "<id" in the caption case-insensitively, using the caption as set so
                ' far, so a CAPTION entry placed after this definition or the default caption
                ' added below is not seen.
                c_adm.in_caption = InStr(1, mvarCaption, "<" & c_adm.id, CompareMethod.Text) > 0
                ' Keeps the type as defined, so a later change of ParmType can still be compared
                ' with it.
                c_adm.Orig_Type = c_adm.ParmType

                mvarParameters.Add(c_adm, CStr(mvarParameters.Count + 1))
                c_adm = Nothing
            End If

        Next

        If mvarobjname <> "" Then

            ' Without an explicit caption, an object name gives the caption "objname <fullname>".
            If mvarCaption = "" Then
                mvarCaption = mvarobjname & " <fullname>"
            End If
        End If


        ' The title falls back from the action's title parameter to the object name, then to the
        ' calling action's title, is then passed through docase, and is finally replaced by the
        ' calling action's title when it carried a passquery.
        If mvartitle = "" Then

            mvartitle = mvarobjname
        End If

        If mvartitle = "" Then
            mvartitle = act1.title
        End If

        mvartitle = docase(mvartitle, 3, False)
        If act_title <> "" Then mvartitle = act_title


        ' An auth object with no AUTHP values defaults to passing schema, name and full name
        ' placeholders.
        If mvarAuth <> "" And mvarAuth_Parms(1) = "" Then

            mvarAuth_Parms(1) = "<schema>"
            mvarAuth_Parms(2) = "<name>"
            mvarAuth_Parms(3) = "<fullname>"
        End If

        ' Guarantees at least one section, so code that places parameters into sections always has
        ' one.
        If mvarsections.Count = 0 Then

            sect = New admsection
            mvarsections.Add(sect, CStr(mvarsections.Count + 1))
            sect = Nothing

        End If

        ' Traces the nested objects only on the outermost entry, listing each sub and related
        ' object with the loaded object name where one was built.
        If dbug And Parent_Entry Then

            acid4 = "action=" & action_no & " title=" & act1.title
            For Each sub1 In mvarSubObjects

                acid4 = acid4 & "; obj=" & sub1.obj_name
                If sub1.subobj IsNot Nothing Then
                    acid4 = acid4 & " name=" & sub1.subobj.objname
                End If

            Next

            For Each rel1 In mvarRelObjects

                acid4 = acid4 & "; obj=" & rel1.obj_name
                If rel1.relobj IsNot Nothing Then
                    acid4 = acid4 & " name=" & rel1.relobj.objname
                End If

            Next
            mod_trace(sql18, acid4, "", "", "", "", "", "", "")
            i = i

        End If

        Return True

' Reports the runtime error text with the action number that was being loaded and returns False.
handler:

        Dim strErrorMessage As String
        Dim strErrorNum As String

        With Err()
            strErrorMessage = .Description
            strErrorNum = Str(action_no)
        End With

        err_msg_simple(sql18, strErrorMessage, strErrorNum)
        Err.Description = strErrorMessage
        Return False

    End Function

    Public ReadOnly Property Schema_Parm() As admparm
        Get
            Schema_Parm = mvarSchema_Parm
        End Get
    End Property


    Public ReadOnly Property Name_Parm() As admparm
        Get
            Name_Parm = mvarName_Parm
        End Get
    End Property

    Public Property ParmsR() As String
        Get
            ParmsR = mvarParmsR
        End Get
        Set(ByVal Value As String)
            mvarParmsR = Value
        End Set
    End Property


    ''' <summary>
    ''' A Nothing argument leaves the current schema or table unchanged; given values are also
    ''' pushed into the schema and name parameters when those exist.
    ''' </summary>
    Public Sub Set_Schema_Name(ByVal db As AQTDatabase, ByVal Schema As String, ByVal TName As String)


        Try
            If Schema IsNot Nothing Then
                mvarSchema = Schema
                If mvarSchema_Parm IsNot Nothing Then mvarSchema_Parm.Value = Schema
            End If

            If TName IsNot Nothing Then
                mvarTname = TName
                If mvarName_Parm IsNot Nothing Then mvarName_Parm.Value = TName
            End If

            ' Class_Init starts both at empty strings and Nothing arguments do not overwrite them,
            ' so the full name is rebuilt on each call unless Schema or Tname was set to Nothing
            ' through its property; get_tabname receives the names after format_col_name.
            If mvarSchema IsNot Nothing And mvarTname IsNot Nothing Then

                mvarFullName = get_tabname(db, format_col_name(db, mvarSchema, True, False), format_col_name(db, mvarTname, True, False), False, "", False, False, "")
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the defaults get_parms relies on: DoFilter and DoSelected start True, EdIndex -1, and
    ''' every collection is created before anything is added to it.
    ''' </summary>
    Private Sub Class_Init()

        mvarSchema_Parmno = 0
        mvarName_Parmno = 0
        mvarDesc = ""
        mvarMode = ""
        mvarCaption = ""
        mvarobjname = ""
        mvarCopyFrom = ""
        mvarFullName = ""
        mvarTname = ""
        mvarSchema = ""
        mvarAltSQL = ""
        mvarDelSQL = ""
        mvarAddSQL(1) = ""
        mvarAddSQL(2) = ""
        mvarEdIndex = -1
        mvarHas_Enabler = 0
        mvarAuth_buttons = ""
        mvarAuth = ""
        mvarDoFilter = True
        mvarDoSelected = True
        mvarMsg_Query = ""
        mvarAuth_buttons = ""
        mvarAuth_Flags = ""
        mvarcompare_this = False
        mvarList_Query = ""
        mvarFav_CopyList = False
        mvarNo_Comments = False
        Dim i As Int16
        For i = 1 To 4

            mvarObjParms(i) = ""
            mvarAuth_Parms(i) = ""

        Next

        mvarAuth_ObjId = Nothing
        mvarParentObj = Nothing

        mvarqueries = New Collection

        mvarsections = New Collection

        mvarSQL = New Collection

        mvarSubObjects = New Collection

        mvarRelObjects = New Collection

        mvarParameters = New Collection

        mvarMonObjs = New Collection

        mvaradmmonobj = New admmonobj


        mvarPassQuery = ""

        mvarUseCreateReplace = False

        mvarSchema_Parm = Nothing
        mvarName_Parm = Nothing


        mvarParmsR = ""
        mvarSaveParms = ""

    End Sub


    ''' <summary>
    ''' Returns the parameter at a 1-based position, or Nothing when ParmOK rejects it.
    ''' </summary>
    Public Function GetParm(ByVal parmno As Short) As admparm

        If ParmOK(parmno) Then
            GetParm = mvarParameters.Item(parmno)
        Else
            GetParm = Nothing
        End If

    End Function


    ''' <summary>
    ''' One "name=value" line per parameter, in definition order.
    ''' </summary>
    Public Function DisplayParms() As String
        Dim str As String
        Dim pp As admparm
        str = ""
        For Each pp In mvarParameters
            str = str & pp.parmname & "=" & pp.Value & vbCrLf
        Next
        Return str
    End Function

    Public Property SaveParms() As String
        Get
            SaveParms = mvarSaveParms
        End Get
        Set(ByVal Value As String)
            mvarSaveParms = Value
        End Set
    End Property


    ''' <summary>
    ''' Element 0 of the array is skipped: parameter n gets parms(n) only while n is below the
    ''' length, so {"", "dbo", "t1"} sets the first two parameters and leaves the rest; a Nothing
    ''' array changes nothing.
    ''' </summary>
    Public Sub SetParmValues(ByVal parms() As String)
        Dim pno As Int16
        Dim parm As admparm
        pno = 0
        If parms Is Nothing Then Exit Sub
        For Each parm In mvarParameters
            pno = pno + 1
            If pno < parms.Length Then parm.Value = parms(pno)

        Next
    End Sub
    ''' <summary>
    ''' Looks ActionNo up in the database group's action list and returns that action's title, or an
    ''' empty string when the number is 0 or beyond the list.
    ''' </summary>
    Friend Function GetActTitle(ByVal db As AQTDatabase) As String

        Dim act As admactionobj

        If ActionNo > 0 And ActionNo <= db.db_group.actions.admactions.Count Then

            act = db.db_group.actions.admactions.Item(ActionNo)
            GetActTitle = act.title
        Else
            GetActTitle = ""
        End If

    End Function

    ''' <summary>
    ''' Runs Class_Init so the collections and defaults exist before get_parms or any property is
    ''' used.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Init()
    End Sub
End Class
