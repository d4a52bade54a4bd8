Imports System.IO

''' <summary>
''' Cache of result files kept in CacheColl in use order: oldest first, most recently used last.
''' Past MaxItems the oldest files are deleted from disk. The index file is rewritten after every
''' WriteFreq uses.
''' </summary>
Friend Class DiskCache

    Dim CacheColl As Collection = New Collection() 'the cache is a collection of filenames
    Private Base_File_Name As String
    Private CacheIndexFileName As String  'not stored in cache 

    Dim MaxItems As Short
    Dim WriteFreq As Short 'how often does the index file get written
    Dim UseCounter As Short  'how many times has the cache index been used since the index was last written

    Sub New(ByVal BaseFileName As String, ByVal MaxCacheItems As Short, ByVal WriteFrequency As Short)
        UseCounter = 0
        MaxItems = MaxCacheItems
        WriteFreq = WriteFrequency
        Base_File_Name = BaseFileName
        ' The index file starts with the base name, so the ReadDir search pattern also finds it.
        ' ReadDir skips it by comparing names.
        CacheIndexFileName = BaseFileName & "_index"
        ' Order matters. Files on disk are added first in directory order, then each index entry
        ' is moved to the end in index order, so the saved order decides which files are oldest.
        ' Index entries with no file on disk are added too.
        ReadDir()
        ReadIndex()
    End Sub

    Private Sub UseFile(ByVal filename As String)
        'NOTE: the index is not written here
        'move the file spec to the current item
        'if doesn't exist, add it to the collection
        'if collection is now too big delete the necessary file
        Dim findex As Integer
        findex = GetFileIndex(filename)
        ' Collection positions start at 1, so 0 means not found.
        If findex > 0 Then
            'remove it so can be added to end of the collection
            CacheColl.Remove(findex)
        End If
        CacheColl.Add(filename)
        Dim toomany As Integer, remove_this_entry As Short
        ' Example: MaxItems 20 with 23 entries gives toomany 3, so positions 3, 2 and 1 (the three
        ' oldest) are removed and their files deleted.
        toomany = CacheColl.Count - MaxItems
        If toomany > 0 Then 'then delete some files
            Dim strfilename As String
            For remove_this_entry = toomany To 1 Step -1 'note go backwards so numbers dont change
                strfilename = CacheColl(remove_this_entry)
                CacheColl.Remove(remove_this_entry)  'remove from the collection
                DeleteFile(strfilename)
            Next
        End If
        UseCounter = UseCounter + 1
        ' A WriteFreq of 0 or less writes the index on every use.
        If UseCounter >= WriteFreq Then
            WriteIndex()
            UseCounter = 0
        End If
    End Sub

    Private Sub ReadIndex()
        'read the index file and get the list of files
        'and create the collection of files
        Dim lines As Collection
        Try
            ' With no index file the read throws and is ignored, and the cache keeps the directory
            ' order only.
            lines = read_file_lines(CacheIndexFileName, "", 0)
            Dim line As String
            Dim oldindex As Short
            For Each line In lines
                oldindex = GetFileIndex(line)
                If oldindex > 0 Then
                    'remove it so can be added to end of the collection
                    CacheColl.Remove(oldindex)
                End If

                CacheColl.Add(line)
            Next
            If dbug Then
                mod_trace("ReadCacheIndex", CacheIndexFileName, lines.Count)
            End If
        Catch ex As Exception
            'just skip it - no index file!

        End Try
    End Sub

    Private Sub WriteIndex()
        'NOTE: it is okay if the index is written many times - it helps restore the last state if the db is shutdown without closing "properly"
        'write out the index file

        save_file_coll(CacheIndexFileName, CacheColl)

        If dbug Then
            mod_trace("WriteCacheIndex", CacheIndexFileName, CacheColl.Count)
        End If
    End Sub

    Public Sub CloseCache()
        WriteIndex()
    End Sub

    Public Function cache_read(ByVal fname As String, ByRef querycols As Collection, ByRef errmsg As String) As Collection
        'read the file associated with the query and return the row collection and set the col names
        Dim mytm As New aqttimer(1)
        Dim modname As String = "cache_read"

        Dim cachedata As Collection = New Collection()
        querycols = New Collection()

        Dim sr As StreamReader = Nothing
        errmsg = ""

        Try
            ' Unicode must match the encoding cache_write uses.
            sr = New StreamReader(fname, System.Text.Encoding.Unicode)
            Dim linenum As Integer = 0
            Do
                Dim line As String = sr.ReadLine
                If line Is Nothing Then
                    Exit Do
                End If
                linenum = linenum + 1 '1 based
                Dim fields As Collection = splitup_line_coll(line, ";", True, True, False, "", False, False, True, False, False, False, False, False)
                Select Case linenum
                    Case 1
                        ' A file without the tag returns no rows, leaves errmsg empty and skips
                        ' UseFile, so the file's place in the cache is unchanged.
                        If fields(1) <> "aqtv10" Then
                            sr.Close()
                            GoTo EndSub
                        End If
                    Case 2
                        'coldef codes
                        For Each line In fields
                            Dim colfields As Collection = splitup_line_coll(line, ":", True, True, False, "", False, False, False, False, False, False, False, False)
                            Dim newcolinfo As New aqtdbinterface.aqtcolinfo
                            If colfields.Count >= 1 Then
                                newcolinfo.colname = colfields(1)
                            End If
                            If colfields.Count >= 2 Then
                                newcolinfo.coltype = colfields(2)
                            End If
                            querycols.Add(newcolinfo)
                        Next
                    Case Else
                        cachedata.Add(fields)
                End Select
            Loop
        Catch ex As Exception
            If dbug Then
                mod_trace(modname, ex.Message)
            End If

            ' Rows read before the error are still returned. If the open itself failed, sr is
            ' Nothing, Close throws below and UseFile is skipped.
            errmsg = "Unable to read the cache file " & fname & " " & ex.Message
        End Try

        ' An empty file gives no columns and no rows but is still marked used.
        Try
            sr.Close()
            UseFile(fname)
            If dbug Then
                mod_trace(modname, fname, "rows=" & cachedata.Count, mytm.GetElapsed)
            End If
        Catch ex As Exception

        End Try

EndSub:
        cache_read = cachedata
    End Function

    Public Sub cache_write(ByVal fname As String, ByVal querycols As Collection, ByVal coll As Collection)
        'write the cachedata to the file
        Dim mytm As New aqttimer(1)
        Dim sw As StreamWriter = Nothing
        Dim outline As String
        Dim force_once As Boolean
        Dim write_ok As Boolean
        Dim rowno As Integer
        Dim modname As String = "cache_write"

Retry:
        Try
            ' A Nothing querycols writes no file and leaves the cache list untouched.
            If querycols Is Nothing Then
                Exit Sub
            End If
            sw = My.Computer.FileSystem.OpenTextFileWriter(fname, False, System.Text.Encoding.Unicode)
            outline = "aqtv10"
            sw.WriteLine(outline)
            outline = ""
            Dim colinfo As aqtdbinterface.aqtcolinfo
            For Each colinfo In querycols
                outline = outline & """" & colinfo.colname & """:" & colinfo.coltype & ";"
            Next
            sw.WriteLine(outline)
            rowno = 0
            For Each row As Collection In coll
                Dim rowline As String = collection_tostring(row, ";", True, True, False)
                sw.WriteLine(rowline)
                rowno = rowno + 1
            Next
            write_ok = True
        Catch ex1 As System.IO.DirectoryNotFoundException
            ' The directory is created on the first DirectoryNotFoundException, then the whole
            ' write restarts from the top.
            If Not force_once Then
                force_once = True
                MkDir(file_dir(fname))
                GoTo Retry
            End If
        Catch ex As Exception
            If dbug Then
                mod_trace(modname, ex.Message)
            End If
        End Try

        Try
            If Not sw Is Nothing Then
                sw.Close()
            End If
            ' The file is marked used only when the whole write completed; a partly written file is
            ' dropped from the cache list and deleted.
            If write_ok Then
                UseFile(fname)
            ElseIf Not sw Is Nothing Then
                Dim oldindex As Integer = GetFileIndex(fname)
                If oldindex > 0 Then
                    CacheColl.Remove(oldindex)
                End If
                DeleteFile(fname)
            End If
        Catch ex As Exception

        End Try

        If dbug Then
            mod_trace(modname, fname, "rows=" & rowno, mytm.GetElapsed)
        End If
    End Sub

    Public Function GetFilename(ByVal db As AQTDatabase, ByVal queryno As Short, ByVal parm1 As String, ByVal parm2 As String, ByVal parm3 As String) As String
        'given the database, query and parms, return the cache filename 
        Dim x As String = parm3
        ' Empty trailing parms are dropped, empty middle ones keep their slot. Example: queryno 5
        ' with parms "A", "", "C" gives base & "+5+A++C", and with "A", "", "" gives base &
        ' "+5+A".
        x = parm2 & IIf(x <> "", "+" & x, "")
        x = parm1 & IIf(x <> "", "+" & x, "")
        x = queryno & IIf(x <> "", "+" & x, "")
        x = IIf(x <> "", "+" & x, "")
        GetFilename = Base_File_Name & x
    End Function

    Public Sub cache_delete_file(ByVal filename As String)
        'delete this file from the disk cache directory
        DeleteFile(filename)
    End Sub

    Private Sub ReadDir()
        'read the dir info into the collection
        Dim dirinfo As New System.IO.DirectoryInfo(file_dir(Base_File_Name))
        ' Any file whose name starts with the base file name joins the cache.
        Dim srchstr As String = file_fname(Base_File_Name) & "*.*"
        For Each fileinfo As System.IO.FileInfo In dirinfo.GetFiles(srchstr)
            If fileinfo.FullName <> (CacheIndexFileName) Then
                CacheColl.Add(fileinfo.FullName)
            End If
        Next
    End Sub

    Private Function GetFileIndex(ByVal filename As String) As Short
        'return the collection index of the filename (by filespec)..0 if none
        Dim i As Short
        Dim foundfile As String
        For i = 1 To CacheColl.Count
            foundfile = CacheColl(i)
            If foundfile = filename Then
                Return i
            End If
        Next
        Return 0
    End Function

    Public Sub DeleteFileFromCache(ByVal FileName As String)
        'if the file is in the cache list, delete it
        Try
            Dim FileIndex As Short
            FileIndex = GetFileIndex(FileName)
            ' Only files in the list are deleted here; cache_delete_file deletes without checking
            ' the list.
            If FileIndex > 0 Then
                CacheColl.Remove(FileIndex)
                DeleteFile(FileName)                    'and delete it off the disk 
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
