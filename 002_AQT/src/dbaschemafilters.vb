''' <summary>
''' Keeps one text file of schema filters per database, each entry holding a database name, an
''' object type and a filter string. OpenFilters loads the file into the filters collection,
''' SetFilter and GetFilterValue read and change entries through the lookup in GetFilterObj, and
''' SaveFilters writes them back. A changed flag links these steps: it is cleared on load and set
''' only when a value really changes, so SaveFilters does nothing unless SetFilter altered
''' something. OpenFilters must run before SetFilter, because filters is only created there.
''' </summary>
Public Class dbaschemafilters
    Public filters As Collection
    Dim filename As String
    Dim filterchanged As Boolean
    Const modname = "dbaschemafilters"
    Sub New(databasename As String)
        ' The database name is part of the file name, so "sales" gives "filtsales.txt" in the
        ' default directory.
        filename = opt.defdir.value & "\filt" & databasename & ".txt"
    End Sub
    Sub OpenFilters()
        'read in the filters from the file
        Dim fs As Collection
        Dim inline As String
        Try
            ' The collection is replaced before reading, so a failure partway through leaves only
            ' the entries read so far.
            filters = New Collection
            fs = read_file_lines(filename, "", 0)
            For Each inline In fs
                If inline <> "" Then
                    Dim thisfilter As New schemafilter
                    thisfilter.FromString(inline)
                    filters.Add(thisfilter)
                End If
            Next
            ' Freshly loaded entries need no saving until SetFilter changes one.
            filterchanged = False
        Catch ex As Exception
            err_msg_debug("dbaschemafilters2", ex.Message, "")
        End Try
    End Sub
    Sub SaveFilters()
        Dim fs As Collection
        Try
            If filterchanged = False Then Exit Sub
            fs = New Collection
            'save the filters
            For Each fil As schemafilter In filters
                ' Entries with an empty filter are dropped, so setting a filter to "" removes it
                ' from the file.
                If fil.filter <> "" Then
                    fs.Add(fil.ToString)
                End If
            Next
            ' When no filter is left, the file is deleted instead of being written empty.
            If fs.Count = 0 Then
                DeleteFile(filename)
            Else
                save_file_coll(filename, fs)
            End If
        Catch ex As Exception
            err_msg_debug("dbaschemafilters3", ex.Message, "")
        End Try
    End Sub
    Sub SetFilter(dbname As String, objecttype As String, filtervalue As String)
        'set the value of a filter for a given database and object type
        Try
            Dim filterobj As schemafilter = Nothing
            filterobj = GetFilterObj(dbname, objecttype)
            If filterobj Is Nothing Then
                'add the filter object
                filterobj = New schemafilter
                filterobj.dbname = dbname
                filterobj.objecttype = objecttype
                filters.Add(filterobj)
            End If
            ' A new entry starts with filter Nothing, which VB compares as equal to "", so setting
            ' "" on a missing entry adds it but does not mark a change.
            If filterobj.filter <> filtervalue Then filterchanged = True
            filterobj.filter = filtervalue
        Catch ex As Exception
            err_msg_debug("dbaschemafilters3", ex.Message, "")
        End Try
    End Sub
    Function GetFilterObj(dbname As String, objecttype As String) As schemafilter
        'get the filter object for a given database and object type
        Try
            If filters Is Nothing Then Return Nothing
            ' The scan returns the first entry matching both name and type, so later duplicates
            ' from the file are never found.
            For Each filterobj As schemafilter In filters
                If filterobj.dbname = dbname And filterobj.objecttype = objecttype Then
                    Return filterobj
                End If
            Next
            Return Nothing
        Catch ex As Exception
            err_msg_debug("dbaschemafilters4", ex.Message, "")
            Return Nothing
        End Try
    End Function
    Function GetFilterValue(dbname As String, objecttype As String) As String
        'get the value of a filter for a given database and object type
        Try
            Dim filterobj As schemafilter = GetFilterObj(dbname, objecttype)
            If filterobj IsNot Nothing Then
                Return filterobj.filter
            Else
                ' No entry is reported the same as an empty filter.
                Return ""
            End If
        Catch ex As Exception
            err_msg_debug("dbaschemafilters5", ex.Message, "")
            Return ""
        End Try
    End Function
    Public Class schemafilter
        Public dbname As String
        Public objecttype As String
        Public filter As String
        Public Overrides Function ToString() As String
            ' The three fields are written in the fixed order that FromString reads back.
            Return enquote(dbname, ",", """", """") & "," & enquote(objecttype, ",", """", """") & "," & enquote(filter, ",", """", """")
        End Function
        Public Sub FromString(inline As String)
            Dim sl As Collection
            Try
                ' Fields are numbered from 1 in the Collection, and any field not present keeps
                ' its earlier value.
                sl = splitup_line_coll(inline, ",", True, True, False, "", False, False, False, False, False, False, False, False)
                If sl Is Nothing Then Exit Sub
                If sl.Count > 0 Then dbname = removechar(sl(1), """", False)
                If sl.Count > 1 Then objecttype = removechar(sl(2), """", False)
                If sl.Count > 2 Then filter = removechar(sl(3), """", False)
            Catch ex As Exception
                err_msg_debug("dbaschemafilters1", ex.Message, "")
            End Try
        End Sub
    End Class
End Class
