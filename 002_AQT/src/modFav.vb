' Stores database "favourites" as one text line per folder or object, and shows them in a tree
' view, a combo box and an Xceed grid. favourites_info turns a line into a favobj. It accepts both
' the key=value lines written by favourites_to_string and an older positional layout. Every reader
' re-reads the whole file with read_file_lines and then filters it in memory. Writers either add
' one serialized line (favourites_add) or rebuild the whole text and write it back (delete,
' rename). Folder paths are held in memory with a leading "db" root, and that root is stripped
' again when an entry is written.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Syncfusion.Edit.Windows


Module ModFav
    ' Reading / Writing Favourites files
    ' Works in archive databases too! We use same FILE_OBJECT format.

    Public Const FAV_FOLDER As String = "node"
    ''' <summary>
    ''' Entry type for objects; also the default entry_type that favourites_import gives a line with
    ''' no type key.
    ''' </summary>
    Public Const FAV_OBJ As String = "obj"
    ''' <summary>
    ''' Key of the root tree node and the implicit top folder. favourites_import prefixes it to each
    ''' folder it reads, and favourites_to_string strips it off again.
    ''' </summary>
    Public Const FAV_ROOT As String = "db"

    ''' <summary>
    ''' Tells every open dbatab form that uses this favourites file to refresh its folders. Forms
    ''' are matched by their Name "dbatab" and then by an exact comparison of db.fav_fname with
    ''' favname.
    ''' </summary>
    Public Sub favourites_changed_folders(ByRef favname As String)
        Try
            Dim ii As Short
            Dim f As dbatab
            For ii = 0 To My.Application.OpenForms.Count - 1
                If My.Application.OpenForms.Item(ii).Name = "dbatab" Then
                    f = My.Application.OpenForms.Item(ii)
                    If f.db.fav_fname = favname Then
                        f.fav_folder_changed()
                    End If
                End If
            Next
        Catch ex As Exception
            err_msg_simple("modFav > favourites_changed_folders: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Parses one key=value; line into a favobj. Keys that are not recognised are ignored, and a
    ''' key that appears twice keeps its last value. Values are taken exactly as split_two returns
    ''' them after the "=".
    ''' </summary>
    Public Function favourites_import(ByRef inline As String, ByRef snode As String) As favobj
        On Error GoTo err_sub
        ' Syntax (all optional except type):
        '   dbs = dbs,dbs     (added in V5)
        '   type=node|obj
        '   name=node name|object name
        '   folder = cannot be more than 1 folder - EVER!
        '   objtype=50 types
        '   desc=80, to store parent node of each
        ' Object identified by: db/name/objtype
        Dim [ctype] As Short = 0
        Dim skey As String = ""
        Dim sval As String = ""
        ' Defaults for keys the line leaves out: an object entry of type "T" that sits in snode,
        ' with empty names and ids.
        Dim a As New favobj
        a.entry_type = FAV_OBJ
        a.folder = snode
        a.ObjName = ""
        a.objtype = "T"
        a.database = ""
        a.Desc = ""
        a.schema_id = ""
        a.tname_id = ""
        a.tname_id2 = ""
        ' words and words_count are not declared in this function, so each call overwrites
        ' whatever they held before; entries are read from index 1 up to words_count.
        words_count = splitup_line_simple(inline, ";", 20, words, True, False, False, False, "", False, False, False)
        For [ctype] = 1 To words_count
            ' An empty line yields the defaults above unchanged.
            If inline = "" Then Exit For
            split_two(words([ctype]), "=", skey, sval, True)
            Select Case skey
                Case "type"
                    a.entry_type = sval
                Case "folder"
                    ' The folder is nested under snode. For example, snode "db" with
                    ' "folder=Sales" gives "db\Sales", and an empty folder value leaves the folder
                    ' at snode.
                    If sval <> "" Then
                        If snode = "" Then
                            a.folder = sval
                        Else
                            a.folder = snode & "\" & sval
                        End If
                    End If
                Case "objtype"
                    a.objtype = sval
                Case "name"
                    a.ObjName = sval
                Case "dbs"
                    a.database = sval
                Case "desc"
                    a.Desc = sval
                Case "schemaid"
                    a.schema_id = sval
                Case "objid"
                    a.tname_id = sval
                Case "objid2"
                    a.tname_id2 = sval
                Case "isschema"
                    a.IsSchemaEntry = is_yes(sval)
                Case "query"
                    ' Val turns a non-numeric value into 0, which favourites_to_string then treats
                    ' as no query number.
                    a.queryno = Val(sval)
                Case "schema"
                    a.schema = sval
                Case "showpref"
                    a.showpref = is_yes(sval)
            End Select
        Next
        Return a

' On any error the favobj is returned with whatever fields had been set before the failure.
err_sub:
        err_msg_simple("favourites_import", Err.Description, "")
        Return a
    End Function

    Private Sub favourites_save_msg(ByRef savemsg As String, ByRef favfile As String)
        If Len(savemsg) > 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the favourites file. Only folder lines, and schema entries when
    ''' ShowSchemaEntries is set, become nodes; plain objects are listed in the grid instead.
    ''' dbname, when not empty, keeps only entries whose database matches it, ignoring case.
    ''' </summary>
    Public Sub favourites_show_tree(ByRef db As AQTDatabase, ByRef tv As TreeView, _
                                    ByRef dbname As String, ByVal ShowSchemaEntries As Boolean, _
                                    Optional ByRef showtype As String = "%")
        ' fav file has dbname on the line. Use "dbname" to filter it.
        On Error GoTo err_sub
        Dim sline As String
        Dim tn As TreeNode
        Dim sfolder As String = ""
        Dim tname As String = ""
        Dim tdesc As String = ""
        tv.ImageList = dbamdi.imagetab
        ' The file is read again on each call, so the tree always reflects the file as it stands
        ' now.
        Dim favlist As Collection = read_file_lines(db.fav_fname, "", 0)
        tv.Nodes.Clear()
        ' The root node's key is FAV_ROOT ("db") and its text is the database name, so folders
        ' stored as "db\..." find it as their parent.
        tn = tv.Nodes.Add(FAV_ROOT, db.name, "fav", "fav")
        tn.EnsureVisible()
        ' A folder node is attached under its parent's key, so a folder's line must come before
        ' the lines of anything inside it. Otherwise Find returns no node and the entry is
        ' skipped.
        For Each sline In favlist
            ' Insert folders first
            If sline = "" Or Left(sline, 1) = "'" Then Continue For
            Dim fav As favobj = favourites_info(sline)

            If fav.entry_type = FAV_FOLDER Or (fav.IsSchemaEntry And ShowSchemaEntries) Then
                If dbname = "" Or StrComp(fav.database, dbname, vbTextCompare) = 0 Then
                    ' For a folder such as "db\Sales\Reports", the parent key comes from file_dir
                    ' with its trailing backslash removed, and the label comes from file_fname.
                    ' The node's own key is the full folder string, which later lines look up with
                    ' Find.
                    sfolder = file_dir(fav.folder)
                    sfolder = remove_last_char(sfolder, "\")
                    tname = file_fname(fav.folder)
                    If fav.IsSchemaEntry Then                        ' change branch to "db\" and leave name as is.
                        sfolder = fav.folder
                        tname = fav.ObjName
                        ' showtype "%" shows every schema entry, "Z" or "" shows only table types,
                        ' and any other value must equal objtype exactly.
                        If showtype <> "%" Then
                            Dim display_obj As Boolean
                            If showtype = "Z" Or showtype = "" Then
                                display_obj = is_tabletype(fav.objtype)
                            Else
                                display_obj = (showtype = fav.objtype)
                            End If
                            If display_obj = False Then
                                Continue For
                            End If
                        End If
                    End If
                    ' An entry whose parent key works out empty is skipped without a node.
                    If sfolder <> "" Then ' node exists.
                        tdesc = get_objdesc_from_type(db.db_group, fav.objtype)
                        Dim parentnodes As TreeNode() = tv.Nodes.Find(sfolder, True)
                        If parentnodes.Length = 0 Then Continue For
                        If fav.IsSchemaEntry Then
                            ' Schema entries take their image from the object type's description,
                            ' while folders use the "closed"/"open" images. Both are keyed by
                            ' fav.folder.
                            tn = parentnodes(0).Nodes.Add(fav.folder, tname, tdesc, tdesc)
                        Else
                            tn = parentnodes(0).Nodes.Add(fav.folder, tname, "closed", "open")
                        End If
                        ' The full favobj is kept in the node tag so that later handlers can read
                        ' the entry without parsing the file again.
                        Dim tag As New aqt_objtree
                        tag.creator = fav.ObjName           ' table that did creating.
                        tag.creatorid = fav.schema_id
                        tag.nodefilter = ""
                        tag.tag = fav
                        tn.Tag = tag
                        If tn.Parent IsNot Nothing Then
                            If tn.Parent.Name = FAV_ROOT Then
                                tn.EnsureVisible()
                            End If
                        End If
                        Continue For
                    End If
                End If
            End If
        Next
        Exit Sub

err_sub:
        err_msg_simple("show_tree", Err.Description, "")
        ' Resume Next reports the error and carries on with the statement after the one that
        ' failed, so a single bad line does not stop the tree being built.
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills a combo with the root key followed by every folder path, filtered by database in the
    ''' same way as the tree, and selects the root.
    ''' </summary>
    Public Sub favourites_show_nodes(ByRef db As AQTDatabase, ByRef cmb As ComboBox, ByRef dbname As String)
        On Error GoTo err_sub
        Dim sline As String
        Dim favlist As Collection = read_file_lines(db.fav_fname, "", 0)
        Dim fav As favobj
        cmb.Items.Clear()
        cmb.Items.Add(FAV_ROOT)
        For Each sline In favlist
            fav = favourites_info(sline)
            If fav.entry_type = FAV_FOLDER And (dbname = "" Or StrComp(fav.database, dbname, vbTextCompare) = 0) Then
                cmb.Items.Add(fav.folder)
            End If
        Next
        cmb.SelectedIndex = 0

        Exit Sub
err_sub:
        err_msg_simple("show_nodes", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Builds a favobj from the arguments and writes its serialized line to favfile. It does not
    ''' check for duplicates; callers can use favourites_object_exists for that first.
    ''' </summary>
    Public Sub favourites_add(ByRef favfile As String, ByRef parentfolder As String, ByRef dbname As String, _
                ByRef ObjName As String, _
                ByRef objtype As String, ByRef objdesc As String, ByRef schema_id As String, ByRef name_id As String, ByRef name_id2 As String, _
                Optional ByVal IsSchemaEntry As Boolean = False, Optional ByVal queryno As Short = 0, _
                Optional ByVal schema As String = "", Optional ByVal showpref As Boolean = False)
        Try

            ' An object without a name is never written.
            If ObjName = "" Then Exit Sub
            Dim fav As New favobj
            fav.entry_type = FAV_OBJ
            fav.folder = parentfolder
            fav.database = dbname
            fav.ObjName = ObjName
            fav.objtype = objtype
            fav.Desc = objdesc
            fav.schema_id = schema_id
            fav.tname_id = clean_text(name_id, 200)
            fav.tname_id2 = clean_text(name_id2, 200)
            fav.IsSchemaEntry = IsSchemaEntry
            fav.queryno = queryno
            fav.schema = schema
            fav.showpref = showpref
            Dim toadd As String = favourites_to_string(fav)
            ' Hands save_file a single line with a different set of flags from the whole-file
            ' rewrites done by favourites_delete_entry and favourites_rename_delete_file.
            save_file(favfile, toadd, True, False, False, False, False, True)
        Catch ex As Exception
            err_msg_simple("modFav > favourites_add: ", ex.Message, "")
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the file without the matching lines. For a folder, every line whose folder equals
    ''' foldername is dropped; that covers the folder line and the objects directly inside it, but
    ''' not deeper subfolders. For an object, only the first line that matches is dropped.
    ''' </summary>
    Public Sub favourites_delete_entry(ByRef favfile As String, ByRef entrytype As String, ByRef foldername As String, ByRef entry_name As String, ByRef objtype As String)
        On Error GoTo err_sub
        Dim sline As String
        Dim todelete As Boolean = False
        Dim favlist As Collection = read_file_lines(favfile, "", 0)
        Dim fav As favobj
        Dim newlist As String
        newlist = ""
        For Each sline In favlist
            ' Once an object has been removed, the remaining lines are copied without being
            ' parsed.
            If todelete = False Then
                fav = favourites_info(sline)
                If fav.entry_type = FAV_FOLDER Then
                    If entrytype = FAV_FOLDER Then
                        If foldername = fav.folder Then
                            Continue For
                        End If
                    End If
                Else
                    If entrytype = FAV_FOLDER Then
                        If foldername = fav.folder Then
                            Continue For
                        End If
                    Else
                        ' Folder and objtype must match exactly, while the object name is compared
                        ' without regard to case.
                        If foldername = fav.folder And StrComp(entry_name, fav.ObjName, vbTextCompare) = 0 And objtype = fav.objtype Then
                            todelete = True
                            Continue For
                        End If
                    End If
                End If
            End If
            newlist = newlist & sline & vbNewLine
        Next
        ' The whole file is rewritten from newlist, one line per kept entry.
        save_file(favfile, newlist, False, True, False, False, False, False)

        Exit Sub
err_sub:
        err_msg_simple("fav_del_entry", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Parses a favourites line in either layout. Lines with an "=" among their first 10 characters
    ''' go through favourites_import with FAV_ROOT as the base folder. Any other line is read by
    ''' position.
    ''' </summary>
    Public Function favourites_info(ByRef inline As String) As favobj
        Dim words(10) As String
        Dim ss As String
        Dim fav As favobj = Nothing
        Try
            init_array(words)
            ss = ""
            ss = Left(inline, 10)
            ' For example, "type=obj;folder=Sales;name=Orders;objtype=T;" has "=" in its first 10
            ' characters, so it is parsed by keys and ends up with folder "db\Sales".
            If InStr(ss, "=") > 0 Then ' V5 names; / is prohibited
                fav = favourites_import(inline, FAV_ROOT)
            Else ' special v2 names for backwards compatibility
                splitup_line_simple(inline, ";", 10, words, True, True, False, False, "", False, False, False)
                fav = New favobj
                ' In the positional layout, field 1 is the entry type, 2 the database, 3 the
                ' folder, 4 the objtype and 5 the name, followed by the description and the ids.
                ' The folder is used exactly as stored, without the "db" prefix being added.
                If words(1) = FAV_OBJ Then ' fav_obj;file;name;objtype;desc;schemaid;objid;objid2;schema;show
                    fav.entry_type = words(1)
                    fav.database = words(2)
                    fav.folder = words(3)
                    fav.objtype = words(4)
                    fav.ObjName = words(5)
                    fav.Desc = words(6)
                    fav.schema_id = words(7)
                    fav.tname_id = words(8)
                    fav.tname_id2 = words(9)
                ElseIf words(1) = FAV_FOLDER Then
                    fav.entry_type = words(1)
                    fav.database = words(2)
                    fav.folder = words(3)
                    fav.objtype = ""
                    fav.ObjName = ""
                    fav.Desc = ""
                    fav.schema_id = ""
                    fav.tname_id = ""
                    fav.tname_id2 = ""
                End If
            End If
        Catch ex As Exception
            err_msg_simple("modFav > favourites_info: ", ex.Message, "")
        End Try
        Return fav
    End Function

    ''' <summary>
    ''' Reports whether the file holds a folder, or an object, at this address. Folders match on
    ''' folder path alone; objects match on folder, name and objtype, all compared exactly. An empty
    ''' dbname matches any database.
    ''' </summary>
    Public Function favourites_object_exists(ByRef favfile As String, _
                                             ByRef dbname As String, _
                                             ByRef entrytype As String, _
                                             ByRef foldername As String, _
                                             ByRef ObjName As String, _
                                             ByRef objtype As String) As Boolean
        ' Find if we already have an object with this address. Otherwise drop it.
        Dim favexists As Boolean = False
        Try
            ' The root folder is never stored as a line, so it always counts as existing.
            If entrytype = FAV_FOLDER And foldername = FAV_ROOT Then
                Return True
            End If
            Dim sline As String
            Dim fav As favobj
            Dim favlist As Collection = read_file_lines(favfile, "", 0)
            For Each sline In favlist
                fav = favourites_info(sline)
                ' When a dbname is given, it is compared with the entry's database without regard
                ' to case.
                If dbname = "" Or StrComp(fav.database, dbname, vbTextCompare) = 0 Then
                    If fav.entry_type = FAV_FOLDER Then     ' check folder for objects, db for nodes.
                        If entrytype = FAV_FOLDER Then   ' folders, db for objects
                            If foldername = fav.folder Then
                                Return True
                            End If
                        End If
                    Else
                        If entrytype = FAV_OBJ Then         ' folders, db for objects
                            If foldername = fav.folder And ObjName = fav.ObjName And objtype = fav.objtype Then
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            err_msg_simple("modFav > favourites_object_exists: ", ex.Message, "")
        End Try
        ' Reached only when nothing matched or an error occurred, so the result is False.
        Return favexists
    End Function

    ''' <summary>
    ''' Uses the same matching rules as favourites_object_exists but returns the first matching
    ''' favobj.
    ''' </summary>
    Public Function favourites_get_entry(ByRef favfile As String, _
                                             ByRef dbname As String, _
                                             ByRef entrytype As String, _
                                             ByRef foldername As String, _
                                             ByRef ObjName As String, _
                                             ByRef objtype As String) As favobj
        ' Find if we already have an object with this address. Otherwise drop it.
        Try
            Dim sline As String
            Dim fav As favobj
            Dim favlist As Collection = read_file_lines(favfile, "", 0)
            For Each sline In favlist
                fav = favourites_info(sline)
                If dbname = "" Or StrComp(fav.database, dbname, vbTextCompare) = 0 Then
                    If fav.entry_type = FAV_FOLDER Then     ' check folder for objects, db for nodes.
                        If entrytype = FAV_FOLDER Then   ' folders, db for objects
                            If foldername = fav.folder Then
                                Return fav
                            End If
                        End If
                    Else
                        If entrytype = FAV_OBJ Then         ' folders, db for objects
                            If foldername = fav.folder And ObjName = fav.ObjName And objtype = fav.objtype Then
                                Return fav
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            err_msg_simple("modFav > favourites_object_exists: ", ex.Message, "")
            Return Nothing
        End Try
        ' Nothing is returned when no line matches.
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the grid with the non-schema object entries whose folder equals nodekey exactly. An
    ''' entry with an empty database is shown whatever dbname is.
    ''' </summary>
    Public Sub favourites_show_objects_in_node_xg(ByRef db As AQTDatabase, _
                                                    ByRef nodekey As String, _
                                                    ByRef xg As GridControl, _
                                                    ByRef showtype As String, ByRef dbname As String)
        On Error GoTo err_sub
        Dim show_obj As Boolean = False
        Dim sline As String
        Dim oldobjtype As String = ""
        Dim imgname As String = ""
        Dim img1 As Bitmap = Nothing
        Dim showfixed As String = ""
        Dim db_group As AQTDBGroup = db.db_group
        Dim fav As favobj
        Dim favlist As Collection = read_file_lines(db.fav_fname, "", 0)
        xg.DataRows.Clear()
        xg.Visible = False
        Dim x As Xceed.Grid.DataRow
        For Each sline In favlist
            fav = favourites_info(sline)
            If fav.entry_type = FAV_OBJ And fav.IsSchemaEntry = False Then
                If fav.folder = nodekey Then
                    If dbname = "" Or StrComp(dbname, fav.database, vbTextCompare) = 0 Or fav.database = "" Then
                        ' showtype "%" shows everything, "" or "Z" shows only table types, and any
                        ' other value is matched against objtype.
                        If showtype = "%" Then
                            show_obj = True
                        ElseIf showtype = "" Or showtype = "Z" Then ' show all types in TABLES only
                            show_obj = is_tabletype(fav.objtype)
                        Else
                            If showfixed = "Z" Then
                                show_obj = is_tabletype(showtype)
                            Else
                                show_obj = (showtype = fav.objtype)
                            End If
                        End If
                        If show_obj = True Then
                            x = xg.DataRows.AddNew
                            ' Queries, saved results and charts show file_fname of their stored
                            ' name with a fixed type label. Other types get their description from
                            ' the database group.
                            If fav.objtype = "query" Then
                                x.Cells(0).Value = file_fname(fav.ObjName) ' query3.TXT -> Query3
                                x.Cells(1).Value = "Query"
                            ElseIf fav.objtype = "grd" Then
                                x.Cells(0).Value = file_fname(fav.ObjName) ' query3.TXT -> Query3
                                x.Cells(1).Value = "Saved Results"
                            ElseIf fav.objtype = "xcf" Then
                                x.Cells(0).Value = file_fname(fav.ObjName) ' query3.TXT -> Query3
                                x.Cells(1).Value = "Chart"
                            Else
                                x.Cells(0).Value = fav.ObjName
                                x.Cells(1).Value = get_objdesc_from_type(db_group, fav.objtype)
                            End If
                            ' Cells 2 to 5 follow the column order set up by favorites_setup_xg:
                            ' description, schema id and the two object ids. The row tag keeps the
                            ' raw objtype.
                            x.Cells(2).Value = fav.Desc
                            x.Cells(3).Value = fav.schema_id
                            x.Cells(4).Value = fav.tname_id
                            x.Cells(5).Value = fav.tname_id2
                            x.Tag = fav.objtype
                            ' The icon name is looked up only when objtype differs from the
                            ' previous row's. When the type changes, img1 is reset; otherwise it
                            ' is passed on unchanged to the next grid_set_image call.
                            If fav.objtype <> "" Then
                                If fav.objtype <> oldobjtype Or oldobjtype = "" Then
                                    imgname = grid_get_cell_icon_xg(db_group, fav.objtype).ToLower
                                    oldobjtype = fav.objtype
                                    img1 = Nothing
                                End If
                                grid_set_image(x.Cells(0), imgname, img1)
                            End If
                            x.EndEdit()
                            x = Nothing
                        End If
                    End If
                End If
            End If
        Next

        '--- now finetune it
        xg.CurrentRow = Nothing
        ' The grid stays hidden while rows are added and is shown again only after the rows have
        ' been resized.
        grid_resize_rows_xg(xg, db)
        xg.Visible = True
        ' Column widths are capped by the maxwidthSys option stored for this database.
        GridSetColWidth(xg, opt.maxwidthSys.Item(db), False, -1, False, Nothing)
        Exit Sub

err_sub:
        err_msg_simple("fav_show_obj_in_node", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Clears the grid and defines the six columns that favourites_show_objects_in_node_xg fills by
    ''' position. The three id columns get "f" in the spec, where Name, Type and Description get
    ''' "t".
    ''' </summary>
    Public Sub favorites_setup_xg(ByRef xg As GridControl, gridstyle As String)
        Try
            xg.DataRows.Clear()
            xg.Columns.Clear()
            grid_setup_xg(xg, True, True, gridstyle)
            grid_lines_xg(xg, False)
            grid_setcols_xg(xg, "Name,Type,Description,schemaid,tabid,tabid2", "", False, "s,s,s,s,s,s", "t,t,t,f,f,f", "", True, "", False, "")
            With xg
                .Trimming = StringTrimming.Character
            End With
        Catch ex As Exception
            err_msg_simple("modFav > favorites_setup_xg: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Serializes a favobj as key=value; pairs that favourites_import reads back. For example,
    ''' folder "db\Sales", name "Orders", objtype "T" and database "Main" give
    ''' "type=obj;folder=Sales;name=Orders;objtype=T;dbs=Main;".
    ''' </summary>
    Public Function favourites_to_string(ByRef fav As favobj) As String
        On Error GoTo err_sub
        Dim outline As String
        outline = "type=" & fav.entry_type & ";"
        Dim sfolder As String = fav.folder
        ' The "db\" prefix, or a bare "db", is removed, so a root-level object gets no folder key
        ' and is placed back under "db" when the line is read.
        If Left(sfolder, 3) = "db\" Then
            sfolder = Mid(sfolder, 4)
        ElseIf sfolder = FAV_ROOT Then
            sfolder = ""
        End If
        '--- add again
        If fav.entry_type = FAV_FOLDER Then
            ' Folder lines always carry a folder key, even when it is empty.
            outline = outline & "folder=" & sfolder & ";"
        Else
            If sfolder <> "" Then outline = outline & "folder=" & sfolder & ";"
            outline = outline & "name=" & fav.ObjName & ";"
            ' objtype goes here:
            outline = outline & "objtype=" & fav.objtype & ";"
            '--- V5 new - desc goes here
            If fav.Desc <> "" Then
                ' Semicolons in the description become commas, because a semicolon ends each
                ' field.
                outline = outline & "desc=" & Replace(fav.Desc, ";", ",") & ";"
            End If
            If fav.schema_id <> "" Then
                outline = outline & "schemaid=" & fav.schema_id & ";"
            End If
            If fav.tname_id <> "" Then
                outline = outline & "objid=" & fav.tname_id & ";"
            End If
            If fav.tname_id2 <> "" Then
                outline = outline & "objid2=" & fav.tname_id2 & ";"
            End If
            ' The query number, schema and showpref keys are written only for schema entries.
            If fav.IsSchemaEntry = True Then            '---V6 new
                outline = outline & "isschema=y;"
                If fav.queryno > 0 Then
                    outline = outline & "query=" & fav.queryno & ";"
                End If
                If fav.schema <> "" Then
                    outline = outline & "schema=" & fav.schema & ";"
                End If
                If fav.showpref = True Then
                    outline = outline & "showpref=Y;"
                End If
            End If
        End If
        ' The database key comes last and is left out when it is empty.
        If fav.database <> "" Then
            outline = outline & "dbs=" & fav.database & ";"
        End If
        Return outline

err_sub:
        err_msg_simple("fav_to_string", Err.Description, "")
    End Function
    ''' <summary>
    ''' Renames, or removes when newname is empty, every object entry whose tname_id equals
    ''' oldnamefull.
    ''' </summary>
    Public Sub favourites_rename_delete_file(favfile As String _
                                    , oldnamefull As String _
                                    , newnamefull As String _
                                    , newname As String)
        On Error GoTo err_sub
        Dim sline As String
        Dim todelete As Boolean = False
        Dim favlist As Collection = read_file_lines(favfile, "", 0)
        ' An empty or missing file is left alone.
        If favlist.Count = 0 Then Exit Sub
        Dim fav As favobj
        Dim newlist As String
        newlist = ""
        For Each sline In favlist
            fav = favourites_info(sline)
            If fav.entry_type = FAV_OBJ Then
                If fav.tname_id = oldnamefull Then
                    If newname <> "" Then
                        fav.ObjName = newname
                        fav.tname_id = newnamefull
                        ' A renamed line is written back in key=value form, even if it was stored
                        ' in the positional layout before.
                        sline = favourites_to_string(fav)
                    Else
                        sline = ""
                    End If
                    todelete = True
                End If
            End If
            ' Emptied lines are dropped, so blank lines already in the file disappear whenever the
            ' file is rewritten.
            If sline <> "" Then
                newlist = newlist & sline & vbNewLine
            End If
        Next
        ' The file is written only when at least one entry was renamed or removed.
        If todelete Then save_file(favfile, newlist, False, True, False, False, False, False)

        Exit Sub
err_sub:
        err_msg_simple("fav_rename_delete", Err.Description, "")
    End Sub

End Module
