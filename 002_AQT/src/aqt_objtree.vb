Class aqt_objtree
    'Class to hold the structure of the objects eg Reports/Queries/etc
    'showing in the aqt Reports Tree etc

    'In a storage file the objects are stored as
    'aqtuser_objtree  file has
    '+"creator"+"creatorid"+"creationstring"+key+Is_Parentitem+imagekey
    'objprop_  file has

    '+key string=string ... properties of the object

    '-----new style with keys just being sequence numbers 1,2,3 in display order----

    Public objkey As Short = 0    'Only needed ofr UI purposes to identify object
    Public is_parentitem As Boolean = False
    Public creator As String = ""     'Revision, Autocode, User, Brandnew...attempting to identify the route it took to creator this ojet
    Public creatorid As String = ""     'in many casess this will be the Revision no or the code position in the user list
    Public nodefilter As String = ""
    Public imagekey As String = ""

    Public tag As Object

    ''' <summary>
    ''' The field order must match FromString: creator, creatorid, nodefilter, objkey, Y/N flag,
    ''' imagekey. Only the first three are passed through enquote.
    ''' </summary>
    Public Overrides Function ToString() As String
        'writes out the storage structure for the treeview objects
        Return enquote(creator, "+", """", """") & "+" & enquote(creatorid, "+", """", """") & "+" & enquote(nodefilter, "+", """", """") & "+" & CStr(objkey) & "+" & set_yn(is_parentitem, False) & "+" & imagekey
    End Function

    Friend Sub FromString(instring As String)
        'Used in particular to read from the rev file
        Try
            Dim linex As String = instring
            ' Missing trailing fields keep their defaults. A non-numeric or out-of-range objkey
            ' (Short, up to 32767) throws, which is swallowed: earlier fields stay set and later
            ' ones keep their defaults.
            Dim pno As Collection = splitup_line_coll(linex, "+", True, True, False, "", False, False, False, False, False, False, False, False)
            If pno.Count > 0 Then creator = dequote(CType(pno.Item(1), String))
            If pno.Count > 1 Then creatorid = dequote(CType(pno.Item(2), String))
            If pno.Count > 2 Then nodefilter = dequote(CType(pno.Item(3), String))
            If pno.Count > 3 Then objkey = CType(pno.Item(4), Short)
            If pno.Count > 4 Then is_parentitem = is_yes(CType(pno.Item(5), String))
            If pno.Count > 5 Then imagekey = CType(pno.Item(6), String)
        Catch ex As Exception

        End Try
    End Sub

End Class
