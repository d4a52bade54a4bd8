' Provides a window for organising favourites as a tree of folders and objects, read from and
' written back to the file named by db.fav_fname. On load, read_favs keeps the file lines that
' apply to the current database (or to all databases) in entries, and show_tree builds the
' TreeView from them. Each node's Tag holds its favobj, and the tree is the working copy that the
' buttons, drag-drop, move and import handlers edit. On save, save_favs walks the tree in display
' order and regenerates every line, with folder keys taken from each node's current FullPath. The
' loading flag stops change handlers from writing back while SelectNode fills the detail fields.
Option Strict Off
Option Explicit On
Friend Class dbafavorg
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Path of the favourites file, copied from db.fav_fname in the Load handler before read_favs
	''' reads it.
	''' </summary>
	Dim fav_fname As String
	Public db As AQTDatabase
	Public dbname As String
	''' <summary>
	''' Filled only by read_favs and import_favs; saving reads the tree rather than this collection,
	''' so removing a node from the tree is enough to drop its entry.
	''' </summary>
	Private entries As Collection ' A collection of favobj objects loaded from the fav file
	' for the current database

	Private FromNode As System.Windows.Forms.TreeNode
	Dim InDrag As Boolean
	''' <summary>
	''' Set by every edit (new, rename, delete, drop, import, description or database change) and
	''' makes save_favourites also call favourites_changed_folders.
	''' </summary>
	Dim changed_folders As Boolean
	Dim fav As favobj
	''' <summary>
	''' While True, the txtdesc and chkdbs change handlers ignore events, so filling the detail
	''' fields does not change the selected favobj.
	''' </summary>
	Dim loading As Boolean
	''' <summary>
	''' Counts errors trapped in add_entry; import_favs resets it to zero and reports it after the
	''' import.
	''' </summary>
	Dim numerr As Short

	'************************************************************************************************
	'
	' Subfolder To add A New Favorite entry to the tree
	' Parameters:
	' numnotloaded=number of folders that did Not load (eg because parent did Not exist)
	' f=favobj
	'************************************************************************************************
	Private Sub add_entry(ByRef numnotloaded As Short, ByVal f As favobj)
		' A folder entry becomes a node whose Name is the full key in f.folder and whose Text is
		' the last segment; an object entry becomes a child of the node named f.folder. If the
		' parent is not found, Find(...)(0) raises an error that errhand counts.
		Dim parentkey As String
		Dim nodekey As String
		Dim newnode As System.Windows.Forms.TreeNode
		Dim objtype As String
		Dim tempfolder As String
		Dim addok As Boolean
		On Error GoTo errhand
		If f.entry_type = "node" Then
			' The parent key is the folder key without its last segment and without the trailing
			' "\", for example "db\reports\f1" gives parent "db\reports" and text "f1".
			parentkey = file_dir(f.folder)
			tempfolder = "\"
			parentkey = remove_last_char(parentkey, tempfolder)
			nodekey = file_fname(f.folder)
			addok = False
			' Find searches all levels, so the parent can be nested at any depth, but it must
			' already be in the tree when this runs.
			newnode = tv.Nodes.Find(parentkey, True)(0).Nodes.Add(f.folder, nodekey, "closed", "closed")
			If addok Then
				addok = False
				newnode = tv.Nodes.Find("db", True)(0).Nodes.Add(f.folder, nodekey, "closed", "closed")
				If addok Then
					numnotloaded = numnotloaded + 1
				End If
			End If
			newnode.Tag = f
		Else '  obj
			parentkey = f.folder
			' The image key of an object node comes from its type. Folder nodes use "closed", and
			' save_fav_entry relies on that to tell folders from objects.
			objtype = grid_get_cell_icon_xg(db.db_group, f.objtype).ToLower()
			' Object entries with no folder are placed directly under the root, which show_tree
			' names "db".
			If parentkey = "" Then
				parentkey = "db"
			End If
			' The "-1" suffix gives the object node a Name that differs from any folder key, so
			' looking up the folder key never matches an object.
			nodekey = f.folder & "\" & f.ObjName & "-1"
			addok = False
			newnode = tv.Nodes.Find(parentkey, True)(0).Nodes.Add(nodekey, f.ObjName, objtype, objtype)
			If addok Then
				newnode = tv.Nodes.Find("db", True)(0).Nodes.Add(nodekey, f.ObjName, objtype, objtype)
			End If
			newnode.Tag = f
		End If

		Exit Sub
errhand:
		numerr = numerr + 1
		' Shows at most four messages for one load or import; later failures are only counted.
		If numerr < 5 Then
			err_msg_simple("add_entry obj=" & f.ObjName & " folder=" & nodekey & " parent=" & parentkey, Err.Description, "")
		End If
	End Sub

	'**************************************************************************************************
	' When user renames A folder, need To update Tag property of all favorite objects which are in folder
	'**************************************************************************************************
	Private Sub change_folder_name(ByRef oname As String, ByRef nname As String)
		' Only entries whose folder matches oname exactly (case-sensitive) are renamed; the tree
		' nodes themselves are not touched.
		Dim entry As favobj
		' Go through favorites collection, renaming occurrences
		For Each entry In entries
			If entry.folder = oname Then
				entry.folder = nname
			End If
		Next entry
	End Sub

	'************************************************************************************************
	' Fav Sub To remove favourite entries from fav file, if they Do Not apply To Current database
	' Parameters:
	' fav_fname = name of favorites file
	' dbname=name of database
	'************************************************************************************************
	Private Sub fav_remove_dbs(ByRef fav_fname As String, ByRef dbname As String)
		' Rewrites the favourites file so it holds only lines for other databases; save_favourites
		' calls this before writing the current database's lines.
		Dim tempfav As String
		Dim tempobj As String
		Dim b As favobj

		tempfav = ""
		tempobj = ""
		Dim davec As Collection
		Dim da As String
		davec = read_file_lines((fav_fname), "", 0)
		For Each da In davec
			tempobj = da

			' Empty lines and lines starting with an apostrophe are treated as comments and
			' dropped.
			If tempobj <> "" And strLeft(tempobj, 1) <> "'" Then
				b = favourites_info(tempobj)
				'Only keep entries that belong to other databases
				If StrComp(b.database, dbname, CompareMethod.Text) <> 0 And b.database <> "" Then
					tempfav = concat(tempfav, tempobj, vbCrLf)
				End If

			End If
		Next da

		Call save_file(fav_fname, tempfav, False, True, False, False, False, False)
	End Sub

	'*****************************************************************
	' Returns number of children under this node
	'*****************************************************************
	Private Function get_num_children(ByRef nd As System.Windows.Forms.TreeNode) As Short
		' Adds the direct child count to the recursive count of each child. For a folder with two
		' subfolders, each holding one object, the result is 2 + 1 + 1 = 4.
		Try
			Dim retval As Short
			retval = nd.GetNodeCount(False)
			Dim child As System.Windows.Forms.TreeNode
			child = nd.FirstNode
			Do While Not child Is Nothing
				retval = retval + get_num_children(child)
				child = child.NextNode
			Loop
			get_num_children = retval
		Catch excep As Exception
			err_msg_simple("dbafavorg > get_num_children: ", excep.Message, "")
			get_num_children = 0
		End Try
	End Function

	'******************************************************************************
	' Returns Type of node, either "node" or "obj" depends on value of
	' Node.tag, which is an object For favourites objets
	'******************************************************************************
	Private Function GetNodeType(ByRef nodetag As Object) As String
		GetNodeType = ""
		Try
            ' Untagged nodes, such as the root "db" node, are reported as folders, so the root
            ' accepts drops, imports and new folders. The function returns "" only when an
            ' exception is caught.
            If nodetag Is Nothing Or Not TypeOf nodetag Is favobj Then
                GetNodeType = "node"
            Else
                Dim f As favobj
                f = nodetag
                GetNodeType = f.entry_type
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > GetNodeType: ", excep.Message, "")
        End Try
    End Function

    '***************************************************************'
    ' Checks if a node exists with a specified key
    ' Returns true if node exists, displays error msg
    '***************************************************************'
    Private Function node_exists(ByRef nodekey As String, Optional ByRef do_msg As Boolean = True) As Boolean
        ' Looks only at the top-level collection of tv; node_exists_net searches every level.
        node_exists = False
        Try
            Dim i As Short
            For i = 0 To tv.Nodes.Count - 1
                If tv.Nodes(i).Name = nodekey Then
                    node_exists = True
                    If do_msg Then
                        MsgBox("A folder of this name already exists")
                    End If
                    Exit Function
                End If
            Next
        Catch excep As Exception
            err_msg_simple("dbafavorg > node_exists: ", excep.Message, "")
        End Try
    End Function

    Private Function node_exists_net(ByRef nodekey As String, Optional ByRef do_msg As Boolean = True) As Boolean
        node_exists_net = False
        Try
            Dim result As Boolean
            ' result starts False and RecurseNodes only ever sets it to True, so one match
            ' anywhere in the tree is enough.
            Call RecurseNodes(tv.Nodes, nodekey, result)
            If result Then
                If do_msg Then
                    MsgBox("A folder of this name already exists")
                End If
                node_exists_net = True
                Exit Function
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > node_exists_net: ", excep.Message, "")
        End Try
    End Function

    Private Sub RecurseNodes(ByVal col As System.Windows.Forms.TreeNodeCollection, ByVal nodekey As String, ByRef result As Boolean)
        Try
            For Each child As System.Windows.Forms.TreeNode In col
                ' Compares node Names, which hold full keys such as "db\reports\f1", so folders
                ' with the same text under different parents do not clash.
                If child.Name = nodekey Then
                    result = True
                    ' Exit For leaves only the current level; outer levels keep looping, but
                    ' result stays True.
                    Exit For
                End If
                If child.Nodes.Count > 0 Then
                    Call RecurseNodes(child.Nodes, nodekey, result)
                End If
            Next
        Catch excep As Exception
            err_msg_simple("dbafavorg > RecurseNodes: ", excep.Message, "")
        End Try
    End Sub

    '******************************************************************
    ' Checks if object already exists in this node
    '******************************************************************
    Private Function object_exists_in_node(ByVal nd As System.Windows.Forms.TreeNode, ByRef objname As String) As Boolean
        object_exists_in_node = False
        Try
            ' Walks forward from nd through its later siblings, comparing display text, and shows
            ' a message on the first match.
            While Not nd Is Nothing
                If nd.Text = objname Then
                    object_exists_in_node = True
                    MsgBox("Object '" & objname & "' already exists in this folder")
                    GoTo done
                End If
                nd = nd.NextNode
            End While
        Catch excep As Exception
            err_msg_simple("dbafavorg > object_exists_in_node: ", excep.Message, "")
        End Try
        Exit Function
done:
    End Function

    '**********************************************************************
    ' Function checks if an object with this name & parent node key exists,
    ' returns true if it does
    '***********************************************************************
    Private Function object_exists(ByVal objfolder As String, ByRef objname As String, ByRef objtype As String) As Boolean
        ' Scans only the top-level nodes; object_exists_net applies the same test to every level.
        object_exists = False
        Try
            Dim child As System.Windows.Forms.TreeNode
            Dim f As favobj
            For Each child In tv.Nodes
                If Not child.Tag Is Nothing Then
                    f = child.Tag
                    ' All four fields must match exactly, so one name can appear in the same
                    ' folder under different object types.
                    If f.entry_type = "obj" And f.folder = objfolder And f.ObjName = objname And f.objtype = objtype Then
                        object_exists = True
                        Exit Function
                    End If
                End If
            Next
        Catch excep As Exception
            err_msg_simple("dbafavorg > object_exists: ", excep.Message, "")
        End Try
    End Function


    Private Function object_exists_net(ByVal objfolder As String, ByRef objname As String, ByRef objtype As String) As Boolean
        Dim result As Boolean
        object_exists_net = False
        Try
            Call RecurseNodesObjects(tv.Nodes, objfolder, objname, objtype, result)
            If result Then
                object_exists_net = True
                Exit Function
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > object_exists_net: ", excep.Message, "")
        End Try
    End Function

    Private Sub RecurseNodesObjects(ByVal col As System.Windows.Forms.TreeNodeCollection, ByVal objfolder As String, ByRef objname As String, ByRef objtype As String, ByRef result As Boolean)
        Try
            Dim f As favobj
            For Each child As System.Windows.Forms.TreeNode In col
                If Not child.Tag Is Nothing Then
                    f = child.Tag
                    ' Same four-field test as object_exists, applied recursively. Exit Sub stops
                    ' only this level, but result stays True once set.
                    If f.entry_type = "obj" And f.folder = objfolder And f.ObjName = objname And f.objtype = objtype Then
                        result = True
                        Exit Sub
                    End If
                End If
                If child.Nodes.Count > 0 Then
                    Call RecurseNodesObjects(child.Nodes, objfolder, objname, objtype, result)
                End If
            Next
        Catch excep As Exception
            err_msg_simple("dbafavorg > RecurseNodesObjects: ", excep.Message, "")
        End Try
    End Sub

    'This fn is only To be called when entries collection is empty
    '*********************************************************************************************
    Private Sub read_favs()
        ' reads items from fav file into the entries collection
        Try
            ' Rebuilds entries from scratch, so calling it again discards anything added since the
            ' last read.
            Dim objline As String
            Dim temptext As String = ""
            Dim fdata As Collection
            ' Per the existing note, a missing file gives an empty collection and therefore an
            ' empty tree below the root.
            fdata = read_file_lines(fav_fname, temptext, 0) ' Returns empty collection if no file
            entries = New Collection
            For Each objline In fdata
                If objline <> "" Then
                    fav = favourites_info(objline)
                    ' Add obj If it applies To this database
                    If fav.database = "" Or StrComp(dbname, fav.database, CompareMethod.Text) = 0 Then
                        entries.Add(fav)
                    End If
                End If
            Next objline
        Catch excep As Exception
            Dim temptext As String
            temptext = "dbafavorg > red_favs(): "
            err_msg_simple(temptext, excep.Message, "")
        End Try
    End Sub

    '********************************************************
    ' Import favourites to populate empty given node
    '********************************************************
    Private Sub import_favs(ByRef fname As String, ByRef startkey As String)
        ' Each line is checked against the live tree and added straight away, so a folder line
        ' must come before the lines that refer to it. The first failed check stops the import,
        ' and entries already added stay in place.
        Dim dataline As String = ""
        Dim num_loaded As Integer = 0
        Dim temptext As String = ""
        Dim nodes_not_loaded As Short = 0
        Dim davec As Collection
        davec = read_file_lines((fname), "", 0)
        num_loaded = 0
        numerr = 0
        For Each dataline In davec
            If dataline <> "" And strLeft(dataline, 1) <> "'" Then
                ' favourites_import receives the key of the folder chosen as the import target,
                ' together with the line.
                fav = favourites_import(dataline, startkey)
                If fav.entry_type = "node" Then
                    ' Import refuses to merge into an existing folder; any folder entry whose key
                    ' is already present stops the import.
                    If node_exists_net(fav.folder, False) Then ' check node does not already exist
                        MsgBox("AQT cannot create folder " & fav.folder & ", as this folder already exists", MsgBoxStyle.Exclamation)
                        GoTo aborted
                    End If
                Else
                    ' An object is accepted only if its folder exists, either already or because
                    ' an earlier line in this file created it.
                    If Not node_exists_net(fav.folder, False) Then ' check folder exists
                        MsgBox("AQT cannot import " & fav.ObjName & ", as folder " & fav.folder & " does not exist", MsgBoxStyle.Exclamation)
                        GoTo aborted
                    End If
                    If object_exists_net(fav.folder, fav.ObjName, fav.objtype) Then ' check object does not already exist
                        MsgBox("AQT cannot import " & fav.ObjName & ", as already exists in folder " & fav.folder, MsgBoxStyle.Exclamation)
                        GoTo aborted
                    End If
                End If
                ' Counted before add_entry runs, so an entry that add_entry fails to place is
                ' still counted here and also shows up in numerr.
                num_loaded = num_loaded + 1 'Only increment this when favobj successfully added to entries collection and treeview
                entries.Add(fav)
                Call add_entry(nodes_not_loaded, fav)
            End If
        Next dataline
        MsgBox(num_loaded & " entries imported")

        ' Show any errors picked up in add_entry
        If numerr > 0 Then
            MsgBox("There were " & numerr & " errors loading the Favorites. This could indicate that the favorite file is corrupt", MsgBoxStyle.Exclamation)
        End If

        Exit Sub
aborted:
        MsgBox("Import aborted after importing " & num_loaded & " entries")
    End Sub

    '***************************************************************************************************
    ' Fn To save favourites list
    ' Recursive fn saving Favorites To String temp
    '***************************************************************************************************
    Private Sub save_favourites()
        ' Writes the current tree to the file in one pass, keeping lines for other databases when
        ' a database name is set.
        Try
            Dim temp As String
            ' Starts at the first child of the root, so the root node itself is never written.
            temp = save_favs(tv.Nodes.Item(0).FirstNode, dbname)
            ' NB save_Favs() already adds "db" Node
            If dbname <> "" Then ' this ensures that favourite entries for OTHER databases are not lost
                ' fav_remove_dbs runs first so the file holds only other databases' lines when the
                ' tree's lines are saved. The two branches differ only in the third argument to
                ' save_file.
                fav_remove_dbs(fav_fname, dbname)
                Call save_file(fav_fname, temp, True, True, False, False, False, True)
            Else
                Call save_file(fav_fname, temp, False, True, False, False, False, True)
            End If

            'Save changes made to folders
            If changed_folders Then
                favourites_changed_folders(fav_fname)
            End If

            Exit Sub
        Catch excep As Exception
            err_msg_simple("dbafavorg > save_favourites(): ", excep.Message, "")
        End Try
    End Sub

    '**************************************************************************************************'
    ' Recursive fn that builds string of Favorites entries
    '**************************************************************************************************'
    Private Function save_favs(ByVal nd As System.Windows.Forms.TreeNode, ByRef dbname As String) As String
        ' Walks nd and its later siblings. Each favobj-tagged node is written before its children,
        ' so on reload a parent folder line precedes the lines nested in it. Untagged nodes are
        ' skipped together with their subtrees.
        Dim temp As String = ""
        Dim templine As String = ""
        Dim f As favobj
        Try
            While Not nd Is Nothing
                ' Check that node is Not "db" key as well: "db" key now used for ALL databases
                If TypeOf nd.Tag Is favobj Then
                    f = nd.Tag
                    templine = save_fav_entry(nd, f, dbname)
                    temp = concat(temp, templine, vbCrLf)
                    ' GetNodeCount(False) counts only direct children; deeper levels come from the
                    ' recursive call.
                    If nd.GetNodeCount(False) > 0 Then
                        templine = save_favs(nd.FirstNode, dbname)
                        temp = concat(temp, templine, vbCrLf)
                    End If
                End If
                nd = nd.NextNode
            End While
            save_favs = temp
        Catch excep As Exception
            err_msg_simple("dabfavorg > save_favs: ", excep.Message, "")
        End Try
    End Function

    '**************************************************************************************************'
    ' Recursive fn that builds string of exported Favorites entries
    '**************************************************************************************************'
    Private Function export_favs(ByVal nd As System.Windows.Forms.TreeNode, ByRef toplevelnode As Boolean, ByRef len_of_parentkey As Short) As String
        ' With toplevelnode True, only nd and its subtree are exported, not its later siblings. A
        ' level-0 start jumps to the root's first child and clears the flag, so every top-level
        ' folder is exported.
        Dim temp As String = ""
        Dim templine As String = ""
        export_favs = ""
        Try
            While Not nd Is Nothing
                If nd.Level = 0 Then
                    nd = nd.FirstNode
                    toplevelnode = False
                End If
                If TypeOf nd.Tag Is favobj Then
                    Dim f As favobj
                    f = nd.Tag
                    templine = export_fav_entry(nd, f, len_of_parentkey)
                    temp = concat(temp, templine, vbCrLf)
                    If nd.GetNodeCount(False) > 0 Then
                        ' Recursive calls pass False so that all siblings at lower levels are
                        ' included.
                        templine = export_favs(nd.FirstNode, False, len_of_parentkey)
                        temp = concat(temp, templine, vbCrLf)
                    End If
                End If
                ' For a selected folder this stops after its own subtree, so sibling folders are
                ' left out of the export.
                If toplevelnode = True Then
                    Exit While
                End If
                nd = nd.NextNode
            End While
            export_favs = temp
        Catch excep As Exception
            err_msg_simple("dabfavorg > export_favs: ", excep.Message, "")
        End Try
    End Function

    '************************************************************************************
    ' Converts node to favobj and returns String
    ' params:
    ' nd= conatins node to save
    ' dbname = current database name
    '************************************************************************************
    Private Function save_fav_entry(ByRef nd As System.Windows.Forms.TreeNode, ByRef fav As favobj, ByRef dbname As String) As String
        ' Changes the favobj held in the node's Tag, so the saved folder keys reflect renames and
        ' moves made in the tree.
        save_fav_entry = ""
        Try
            ' Folders are recognised by their "closed" image key, set by add_entry and
            ' comnew_Click.
            If nd.ImageKey = "closed" Then ' it is a folder
                fav.entry_type = "node"
                ' Folders are stamped with the current database. Objects keep their own database
                ' field, which chkdbs_CheckedChanged can set to empty for all databases.
                fav.database = dbname
                fav.folder = get_node_key(nd)
            Else ' it is an object
                ' An object's folder is its parent's key, derived from FullPath, so an object
                ' moved by drag-drop is saved under its new folder.
                fav.folder = get_node_key(nd.Parent)
            End If
            ' Convert favobj to string
            save_fav_entry = favourites_to_string(fav)
        Catch excep As Exception
            err_msg_simple("dabfavorg > save_fav_entry: ", excep.Message, "")
        End Try
    End Function

    '************************************************************************************
    ' Converts node to favobj and returns String
    ' params:
    ' nd= node to save
    ' len_of_parentnode = number of chars to snip off node key to get snipped key
    ' eg node key = \db\reports\folder1\subfolder2
    ' parent node key = \db\reports\
    ' len_of_parentkey = 10
    ' snipped key = \folder1\subfolder2
    '************************************************************************************
    Private Function export_fav_entry(ByRef nd As System.Windows.Forms.TreeNode, ByRef fav As favobj, ByRef len_of_parentkey As Short) As String
        On Error GoTo errhand
        export_fav_entry = ""
        ' Root and other untagged nodes have no favobj; they return an empty line.
        If fav Is Nothing Then
            Exit Function
        End If
        Dim nodekey As String
        If nd.ImageKey = "closed" Then ' it is a folder
            nodekey = get_node_key(nd)
            If len_of_parentkey > 0 Then
                ' Mid starts after the parent key and its "\" separator. With node key
                ' "db\reports\folder1" and parent key "db\reports" (10 characters), Mid from 12
                ' gives "folder1".
                nodekey = Mid(nodekey, len_of_parentkey + 2)
            End If
            fav.entry_type = "node"
            fav.folder = nodekey
        Else ' it is an object
            fav.entry_type = "obj"
            ' The object's folder is its parent's key, cut the same way, so the export holds keys
            ' relative to the exported folder.
            nodekey = get_node_key(nd.Parent)
            If len_of_parentkey > 0 Then
                nodekey = Mid(nodekey, len_of_parentkey + 2)
            End If
            fav.folder = nodekey
        End If
        export_fav_entry = favourites_to_string(fav)
        Exit Function
errhand:
        err_msg_simple("export_fav_entry", Err.Description, "")
    End Function

    '************************************************************************************
    ' Gets key For node nd
    '************************************************************************************
    Private Function get_node_key(ByRef nd As System.Windows.Forms.TreeNode) As String
        Try
            ' Builds the key from the display path rather than the node's Name, so nodes that were
            ' renamed or moved still give their current position.
            Dim fulpath As String
            Dim temp As Short
            fulpath = nd.FullPath
            ' Replaces the root's display text with "db". With FullPath "MyDb - x\reports\f1", the
            ' first "\" is found and the result is "db\reports\f1"; the root itself gives "db".
            temp = InStr(fulpath, "\")
            If temp = 0 Then
                get_node_key = "db"
            Else
                get_node_key = "db" & Mid(fulpath, temp)
            End If
            Exit Function
        Catch excep As Exception
            err_msg_simple("dabfavorg > get_node_key: ", excep.Message, "")
            get_node_key = ""
        End Try
    End Function

	'****************************************************************************************
	' Populates treeview with favourites
	'****************************************************************************************
	Private Sub show_tree()
		'Shows favorites tree
		' folders are added first, then the objects inside them
        Dim node As System.Windows.Forms.TreeNode
        ' Any error skips to the next statement (errhand does Resume Next), so one bad entry does
        ' not stop the tree being built.
        Dim temp As String = ""
		Dim numnotloaded As Integer
		On Error GoTo errhand
		numnotloaded = 0
		' Node image keys such as "closed", "fav" and the object types are looked up in this
		' shared image list.
		tv.ImageList = My.Forms.dbamdi.imagetab
		tv.Nodes.Clear()
		' Update title node text
		temp = db.name
		If dbname <> "" Then
			temp = temp & " - " & dbname
		End If

		' The root's Name is "db", the key that add_entry and get_node_key use for top-level
		' entries.
		node = tv.Nodes.Add("db", temp, "fav", "fav")
		node.EnsureVisible()
		Dim e As favobj
        ' All folders are added before any object so that each object's folder exists. Nested
        ' folders still depend on the file listing parents first, which save_favs ensures.
        For Each e In entries
            If e.entry_type = "node" Then
                Call add_entry(numnotloaded, e)
            End If
        Next e

        For Each e In entries
            If e.entry_type = "obj" Then
                Call add_entry(numnotloaded, e)
            End If
        Next e

		tv.Nodes(0).Expand() ' expand top-level node

		If tv.Nodes(0) IsNot Nothing Then
			tv.SelectedNode = tv.Nodes(0)
		End If
		' The count passed to add_entry is increased only inside add_entry's fallback branch.
		If numnotloaded > 1 Then
            MsgBox("Error loading Favourites - " & numnotloaded & " folders could not be loaded")
		End If
		Exit Sub
errhand:
		Resume Next
	End Sub

	'**********************************************************************************************
	' PROPERTY: 	nodekey (string)
	' PURPOSE: 	If node with given nodekey exists, expands and shows that note
	'**********************************************************************************************
	Private Sub show_node(ByRef nodekey As String)
		' Checks only top-level nodes, comparing Names against nodekey.
		Dim child As System.Windows.Forms.TreeNode

		On Error GoTo errhand
		For Each child In tv.Nodes
			If child.Name = nodekey Then
				child.Expand()
				Exit Sub
			End If
		Next child

		Exit Sub
errhand:
		err_msg_simple("show_node", Err.Description, "")
	End Sub

	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Removes the selected node and its whole subtree from the tree. The file changes only when
	''' favourites are saved.
	''' </summary>
	Private Sub comdelf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelf.Click
		' delete currently selected node
		Dim child As Short
		Dim nd As System.Windows.Forms.TreeNode
        Dim newnode As System.Windows.Forms.TreeNode
		Dim temptext As String

		Try
			' Check that node has no children
            nd = tv.SelectedNode
            If nd Is Nothing Then Exit Sub
			' The root is protected, so every other node always keeps a parent to fall back to.
			If nd.Level = 0 Then
				MsgBox("Cannot delete the top-level entry")
				Exit Sub
			End If
			' Asks for confirmation only when the node has descendants; an empty folder or a
			' single entry is deleted at once.
			child = get_num_children(nd)
			If child > 0 Then
				If MsgBox("Delete this folder and " & format_word("item", child, False) & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
					Exit Sub
				End If
			End If
			' Get new selected node
			newnode = nd.NextNode
			' The new selection is the next sibling, else the previous one, else the parent; it is
			' chosen before Remove while the links still exist.
			If newnode Is Nothing Then newnode = nd.PrevNode
            If newnode Is Nothing Then newnode = nd.Parent
			nd.Remove()
			tv.SelectedNode = newnode
			' Need to manually update treenode Properties: not fired in event below
			Call tv_NodeClick(tv, New System.Windows.Forms.TreeNodeMouseClickEventArgs(newnode, Windows.Forms.MouseButtons.None, 0, 0, 0))
			changed_folders = True
		Catch excep As Exception
			temptext = "dbafavorg > comdelf: "
			err_msg_simple(temptext, excep.Message, "")
		End Try
	End Sub

	'*****************************************************************************
	' Fn To create A New folder
	'*****************************************************************************
	Private Sub comnew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnew.Click
		' Creates new folder
		Const DELIM As String = "\"
        ' Adds a folder under the selected folder, or under the root when nothing is selected. It
        ' is refused when the target is an object or the key already exists anywhere in the tree.
        Dim fname As String
        Dim nodekey As String
        Dim newnode As System.Windows.Forms.TreeNode
		Dim f As favobj
		On Error GoTo errhand
		newnode = tv.SelectedNode
		If newnode Is Nothing Then newnode = tv.Nodes(0)

		' "closed" marks folders and "fav" marks the root; object nodes cannot hold folders.
		If newnode.ImageKey <> "closed" And newnode.ImageKey <> "fav" Then
			Exit Sub ' do nothing if not a folder
		End If

		fname = InputBox("Enter new folder name")
		If fname = "" Then Exit Sub
		' need to rule out invalid Strings For fname here
		fname = Replace(fname, ";", " ")
		fname = Replace(fname, "\", "/")

		' For example, new folder "f1" under root gives key "db\f1", and under that folder gives
		' "db\f1\f1".
		nodekey = get_node_key(newnode) & DELIM & fname
		If node_exists_net(nodekey, True) Then
			Exit Sub ' Do nothing If folder already exists
		End If

		' Create New node & favourites object
        newnode = tv.Nodes.Find(newnode.Name, True)(0).Nodes.Add(nodekey, fname, "closed", "closed")
		' The new favobj is not put into entries; save_favs picks it up from the tree's Tag.
		f = New favobj
		f.entry_type = "node"
		f.folder = nodekey
		newnode.Tag = f
		newnode.EnsureVisible()

		'Folders have been changed
		changed_folders = True
		Exit Sub
errhand:
		err_msg_simple("Unable to create new folder ", Err.Description, "")
	End Sub

	''' <summary>
	''' Saves before closing. save_favourites catches its own errors, so the form closes even if
	''' saving fails.
	''' </summary>
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		' Store favourites and close
		Try
			save_favourites()
			Me.Close()
		Catch excep As Exception
			err_msg_simple("dbafavorg > comok_Click: ", excep.Message, "")
		End Try
	End Sub

    ''' <summary>
    ''' Changes only the selected node's Text and Name. Children keep Names with the old prefix, but
    ''' saving uses FullPath, so their saved keys follow the new name.
    ''' </summary>
    Private Sub comrenf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrenf.Click
        On Error GoTo errhand
        Dim nd As System.Windows.Forms.TreeNode
        Dim ptext As String
        Dim newname As String
        Dim newnodekey As String
        nd = tv.SelectedNode
        If nd Is Nothing Then Exit Sub
        If nd.Level = 0 Then
            MsgBox("Cannot rename the top-level entry")
            Exit Sub
        End If
        ptext = nd.Text
        newname = InputBox("Enter new name for folder " & ptext)
        ' Reselects the node in case the dialog changed the selection, so later code acts on it.
        tv.SelectedNode = nd 'Make sure node is still selected after dialog has been displayed
        If newname = "" Then Exit Sub
        If newname = ptext Or newname = "" Then Exit Sub

        ' Built from the parent's Name, so a duplicate is detected against siblings that have the
        ' same full key.
        newnodekey = nd.Parent.Name & "\" & newname

        If node_exists_net(newnodekey, True) Then
            Exit Sub ' Do nothing If folder already exists
        End If
        nd.Text = newname
        nd.Name = newnodekey
        'Folders have been changed
        changed_folders = True
        Exit Sub
errhand:
        err_msg_simple("Unable to rename folder ", Err.Description, "")
    End Sub

    ''' <summary>
    ''' The order matters: fav_fname must be set before read_favs, and read_favs must fill entries
    ''' before show_tree builds the tree from them.
    ''' </summary>
    Private Sub dbafavorg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' called On form load
        Try
            initialise_form(Me, False)
            loading = True
            fav_fname = db.fav_fname
            Me.Text = "Organize Favorites" & " (" & fav_fname & ")"
            ' The checkbox that marks an entry as shared by all databases is shown only when
            ' db.dbsysowner is non-empty.
            chkdbs.Visible = (db.dbsysowner <> "")
            read_favs()
            show_tree()
            ' Called directly so the detail fields show the root's state on first display.
            Call tv_NodeClick(tv, New System.Windows.Forms.TreeNodeMouseClickEventArgs(tv.Nodes(0), Windows.Forms.MouseButtons.None, 0, 0, 0))
            loading = False
        Catch excep As Exception
            err_msg_simple("dbafavorg > dbafavorg_Load: ", excep.Message, "")
        End Try
    End Sub

    Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        comcan_Click(comcan, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Exports the selected folder's subtree, or all top-level folders when the root or nothing is
    ''' selected, to a text file the user picks.
    ''' </summary>
    Public Sub menexport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexport.Click
        Dim fname As String
        Dim result As String
        Try
            fname = opt.defdir.value & "\favexport_" & db.basename & ".txt"
            fname = get_save_file_name(fname, "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", 1, "", "", True)
            If fname = "" Then Exit Sub
            If tv.SelectedNode Is Nothing Then tv.SelectedNode = tv.Nodes(0)
            Dim snipkeylen As Short
            ' The root key "db" is two characters long, so top-level keys are cut to the part
            ' after "db\".
            If tv.SelectedNode.Parent Is Nothing Then
                snipkeylen = 2
            Else
                ' The parent's key length is used so exported keys start with the selected
                ' folder's own name.
                snipkeylen = Len(get_node_key(tv.SelectedNode.Parent))
            End If
            result = export_favs(tv.SelectedNode, True, snipkeylen)
            save_file(fname, result, False, True, False, False, False, False)
        Catch excep As Exception
            err_msg_simple("dbafavorg > menexport_Click: ", excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Imports a file into the selected folder, or into the folder that holds the selected object.
    ''' </summary>
    Public Sub menimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menimport.Click
        On Error GoTo errhand
        Dim fname As String
        fname = opt.defdir.value & "\favexport_" & db.basename & ".txt"
        fname = get_open_file_name(fname, "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", 1, "", Nothing, "")
        If fname = "" Then
            Exit Sub
        End If

        'Make sure node is selected
        If tv.SelectedNode Is Nothing Then tv.SelectedNode = tv.Nodes(0)

        Dim startnodekey As String
        ' Untagged nodes count as folders, so the root gives start key "db".
        Select Case GetNodeType(tv.SelectedNode.Tag)
            Case "node"
                startnodekey = get_node_key(tv.SelectedNode)
            Case Else
                startnodekey = get_node_key(tv.SelectedNode.Parent)
        End Select
        import_favs(fname, startnodekey)
        ' Set even when the import was aborted or the dialog returned early inside import_favs.
        changed_folders = True
        Exit Sub
errhand:
        err_msg_simple("menimport", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Saves without closing and shows the file path.
    ''' </summary>
    Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Try
            save_favourites()
            MsgBox("Favorites saved to " & fav_fname)
        Catch excep As Exception
            err_msg_simple("dbafavorg > mensave_Click: ", excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the dragged node, with its subtree, into the folder under the drop point, then
    ''' removes the original when the effect is Move. Drops onto objects are ignored.
    ''' </summary>
    Private Sub tv_DragDrop1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv.DragDrop
        Try
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                Dim FromNode As System.Windows.Forms.TreeNode
                Dim nodetype As String
                Dim pt As System.Drawing.Point
                Dim DestNode As System.Windows.Forms.TreeNode
                ' e.X and e.Y are screen coordinates, so they are converted to the tree's client
                ' coordinates before the hit test.
                pt = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
                DestNode = CType(sender, TreeView).GetNodeAt(pt)
                If DestNode Is Nothing Then Exit Sub
                nodetype = GetNodeType(DestNode.Tag)
                Select Case nodetype
                    Case "node" 'Can't drop objects into objects
                        FromNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                        If DestNode.Level <> 0 Then 'Can't drop anything into the first folder
                            ' Compares display text only: the drop is ignored when the target
                            ' folder's parent has the same text as the dragged node.
                            If DestNode.Parent.Text = FromNode.Text Then 'Do not drag item into other item within the same parent folder
                                Exit Sub
                            End If
                        End If
                        ' Dropping a node onto itself or one of its own descendants would make it
                        ' its own ancestor, so such drops are ignored.
                        If Not is_same_or_descendant(DestNode, FromNode) Then
                            DestNode.Nodes.Add(CType(FromNode.Clone, TreeNode))
                            DestNode.Expand()
                            ' tv_DragEnter sets the effect to the allowed effect, which
                            ' tv_ItemDrag limits to Move, so a completed drop removes the source
                            ' node.
                            If e.Effect = DragDropEffects.Move Then
                                FromNode.Remove()
                            End If
                            'Folders have been changed
                            changed_folders = True
                        End If
                End Select
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > tv_DragDrop1: ", excep.Message, "")
        End Try
    End Sub

    Private Function is_same_or_descendant(ByVal nd As TreeNode, ByVal ancestor As TreeNode) As Boolean
        Do While nd IsNot Nothing
            ' Walks up from nd through its parents; reaching ancestor means nd is that node or
            ' lies below it.
            If nd.Equals(ancestor) Then Return True
            nd = nd.Parent
        Loop
        Return False
    End Function

    Private Sub tv_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv.DragEnter
        e.Effect = e.AllowedEffect
    End Sub

    Private Sub tv_DragOver1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv.DragOver
        Try
            ' Exits when the selected node is at root level, so hover selection does not happen
            ' then.
            If tv.SelectedNode.Level = 0 Then
                Exit Sub
            End If
            Dim DestNode As System.Windows.Forms.TreeNode
            Dim pt As System.Drawing.Point
            pt = tv.PointToClient(System.Windows.Forms.Cursor.Position)
            ' Selecting the node under the cursor highlights the drop target and, through
            ' AfterSelect, refreshes the detail fields.
            DestNode = tv.GetNodeAt(pt)
            If DestNode Is Nothing Then Exit Sub
            If DestNode IsNot Nothing Then
                tv.SelectedNode = DestNode
            End If

        Catch excep As Exception
            err_msg_simple("dbafavorg > tv_DragOver1: ", excep.Message, "")
        End Try
    End Sub

    Private Sub tv_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tv.ItemDrag
        ' Only Move is allowed, which tv_DragEnter copies into the drag effect.
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub tv_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseClick
        Dim Node As System.Windows.Forms.TreeNode = eventArgs.Node
        SelectNode(Node)
    End Sub

    'Displays object details once a node is selected
    Private Sub SelectNode(ByVal node As System.Windows.Forms.TreeNode)
        ' Fills the detail fields and enables buttons for the node's type. An untagged node counts
        ' as a folder.
        loading = True 'Prevents adding details while node object details are being loaded into form
        Try
            Dim nodetype As String
            Dim fav As favobj
            If Not node.Tag Is Nothing And TypeOf node.Tag Is favobj Then
                fav = node.Tag
            Else
                fav = Nothing
            End If
            Dim othertype As String
            nodetype = GetNodeType(node.Tag)
            ' Disabled only for a first node at level 0, which is the root.
            comdelf.Enabled = node.Index >= 1 Or node.Level >= 1
            ' The move buttons are enabled only when there is a sibling to swap with.
            btnMoveUp.Enabled = (node.PrevNode IsNot Nothing)
            btnMoveDown.Enabled = (node.NextNode IsNot Nothing)
            Select Case nodetype
                Case "node"
                    txtname.Text = ""
                    txtdesc.Text = ""
                    txttype.Text = ""
                    txtquery.Text = ""
                    comdelf.Text = "Delete Folder"
                Case "obj"
                    If Not fav Is Nothing Then
                        txtname.Text = ""
                        txtdesc.Text = ""
                        txtname.Text = fav.ObjName
                        txtdesc.Text = fav.Desc
                        If fav.objtype = "query" Then
                            othertype = "Query"
                        ElseIf fav.objtype = "grd" Then
                            othertype = "Saved Results"
                        ElseIf fav.objtype = "xcf" Then
                            othertype = "Chart"
                        Else
                            othertype = get_objdesc_from_type(db.db_group, fav.objtype)
                        End If
                        txttype.Text = othertype
                        txtquery.Text = ""
                        If fav.objtype = "query" Or fav.objtype = "grd" Then
                            txtquery.Text = fav.tname_id
                        End If

                        chkschema.Checked = fav.IsSchemaEntry

                        txtq.Text = fav.queryno

                        txtdesc.Enabled = Not fav.IsSchemaEntry

                        If chkdbs.Visible Then
                            ' Checked means the entry has an empty database and so loads for every
                            ' database.
                            chkdbs.Checked = fav.database = ""
                        End If

                    End If
                    comdelf.Text = "Delete Entry"
            End Select
            ' New folder, rename and export are enabled only for folders and the root.
            comnew.Enabled = False
            comrenf.Enabled = False
            menexport.Enabled = False
            If nodetype = "node" Then
                comnew.Enabled = True
                comrenf.Enabled = True
                menexport.Enabled = True
            End If
            loading = False
        Catch excep As Exception
            err_msg_simple("dbafavorg > SelectNode: ", excep.Message, "")
        End Try
    End Sub

    Private Sub txtdesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdesc.TextChanged
        Try
            If loading Then Exit Sub
            If tv.SelectedNode IsNot Nothing And TypeOf tv.SelectedNode.Tag Is favobj Then
                Dim fav As favobj
                fav = CType(tv.SelectedNode.Tag, favobj)
                ' Semicolons are stripped from the description, the same character comnew_Click
                ' removes from folder names.
                fav.Desc = Replace(txtdesc.Text, ";", "")
                changed_folders = True
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > txtdesc_TextChanged: ", excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected node one place up among its siblings; the new order is kept because
    ''' saving follows tree order.
    ''' </summary>
    Private Sub _comup_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Try
            Dim upnode As System.Windows.Forms.TreeNode = tv.SelectedNode
            Dim code As String = upnode.Name
            If upnode.Level = 0 Then
                Exit Sub
            End If

            If Not upnode Is Nothing Then
                Dim prevnode As System.Windows.Forms.TreeNode = upnode.PrevNode
                If Not prevnode Is Nothing Then
                    upnode.Remove()
                    If Not prevnode.Parent Is Nothing Then
                        ' After upnode is removed, prevnode's index is unchanged, so inserting
                        ' there puts upnode before it. For siblings A(0), B(1) with B selected,
                        ' the order becomes B, A.
                        prevnode.Parent.Nodes.Insert(prevnode.Index, upnode)
                    Else
                        tv.Nodes.Insert(prevnode.Index, upnode)
                    End If
                    tv.SelectedNode = upnode
                    tv.Focus()
                Else
                    tv.Focus()
                End If
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > _comup_0: ", excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected node one place down by taking its next sibling out and inserting it
    ''' before the selected node.
    ''' </summary>
    Private Sub _comup_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Try
            Dim upnode As System.Windows.Forms.TreeNode = tv.SelectedNode
            Dim code As String = upnode.Name
            If upnode.Level = 0 Then
                Exit Sub
            End If
            Dim nextnode As System.Windows.Forms.TreeNode
            If Not upnode Is Nothing Then
                nextnode = upnode.NextNode
                If Not nextnode Is Nothing Then
                    nextnode.Remove()
                    If Not upnode.Parent Is Nothing Then
                        ' For siblings A(0), B(1) with A selected, B is removed and inserted at
                        ' A's index 0, giving B, A with A still selected.
                        upnode.Parent.Nodes.Insert(upnode.Index, nextnode)
                    Else
                        tv.Nodes.Insert(upnode.Index, nextnode)
                    End If
                    tv.SelectedNode = upnode
                    tv.Focus()
                Else
                    tv.Focus()
                End If
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > _comup_1_Click: ", excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the detail fields in step with selection changes made by keyboard, code or drag-over.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If Not tv.SelectedNode Is Nothing Then
            SelectNode(tv.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Switches the selected entry between all databases (empty database) and the current dbname;
    ''' save writes whichever value is set.
    ''' </summary>
    Private Sub chkdbs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdbs.CheckedChanged
        Try
            If loading Then Exit Sub
            If tv.SelectedNode IsNot Nothing And TypeOf tv.SelectedNode.Tag Is favobj Then
                Dim fav As favobj
                fav = CType(tv.SelectedNode.Tag, favobj)
                If chkdbs.Checked Then
                    fav.database = ""
                Else
                    fav.database = dbname
                End If
                changed_folders = True
            End If
        Catch excep As Exception
            err_msg_simple("dbafavorg > chkdbs: ", excep.Message, "")
        End Try
    End Sub
End Class
