Imports System.IO

Module ModDocLoc

    Public Const DLModeReplace As String = "replace"
    Public Const DLModeCreateCopy As String = "createcopy"
    Public Const DLModeCreateVersion As String = "createversion"
    Public Const DLModeSkip As String = "skip"
    Public Const DLModeCancel As String = "cancel"
    Public Const DLModeAutoIncrement As String = "autoinc"
    Public Const DLModeDef As String = "default"
    Public Const DLModePrompt As String = "prompt"

    ''' <summary>
    ''' The ProgID lookup returns Nothing when the component is not registered, and creation errors
    ''' are reported through err_msg. Callers must test for Nothing. Members of the returned Object
    ''' are late-bound and resolved only at run time.
    ''' </summary>
    Private Function DLGetShellDialogsObject() As Object

        Dim ShellDialogs As Object = Nothing

        Try
            Dim ProgID As String = "CSSShellDialogs.cShellDialogs"
            Dim t As Type = Type.GetTypeFromProgID(ProgID)

            If t Is Nothing Then
                err_msg("Cannot find type CSSShellDialogs.cShellDialogs")
                Return Nothing
            End If

            ShellDialogs = Activator.CreateInstance(t)

        Catch ex As Exception

            err_msg("DllShellDialogs " & ex.Message)

        End Try

        Return ShellDialogs

    End Function

    Private Function DLGetLocalFileObject() As Object
        Dim LocalFile As Object = Nothing

        Try
            Dim ProgID As String = "CSSCheckUtils.cLocalFiles"
            Dim t As Type = Type.GetTypeFromProgID(ProgID)

            If t Is Nothing Then
                err_msg("Cannot find type CSSCheckUtils.cLocalFiles")
                Return Nothing
            End If

            LocalFile = Activator.CreateInstance(t)

        Catch ex As Exception

            err_msg("DLLocalFile " & ex.Message)

        End Try

        Return LocalFile
    End Function

    Private Function DLGetLatestVersionObject() As Object

        Dim GLV As Object = Nothing

        Try
            Dim ProgID As String = "CSSDBLIB.GetLatestVersion"
            Dim t As Type = Type.GetTypeFromProgID(ProgID)

            If t Is Nothing Then
                err_msg("Cannot find type CSSDBLIB.GetLatestVersion")
                Return Nothing
            End If

            GLV = Activator.CreateInstance(t)

        Catch ex As Exception

            err_msg("DLGetLatestVersion " & ex.Message)

        End Try

        Return GLV

    End Function

    Private Function DLGetImportObject() As Object
        Dim RepImport As Object = Nothing

        Try
            Dim ProgID As String = "CSSDBLIB.Import"
            Dim t As Type = Type.GetTypeFromProgID(ProgID)

            If t Is Nothing Then
                err_msg("Cannot find type CSSDBLIB.Import")
                Return Nothing
            End If

            RepImport = Activator.CreateInstance(t)

        Catch ex As Exception

            err_msg("DLGetImport " & ex.Message)

        End Try

        Return RepImport
    End Function

    Private Function DLGetViewObject() As Object
        Dim VwFile As Object = Nothing

        Try
            Dim ProgID As String = "CSSDBLIB.View"
            Dim t As Type = Type.GetTypeFromProgID(ProgID)

            If t Is Nothing Then
                err_msg("Cannot find type CSSDBLIB.View")
                Return Nothing
            End If

            VwFile = Activator.CreateInstance(t)

        Catch ex As Exception

            err_msg("GetViewObject " & ex.Message)

        End Try

        Return VwFile

    End Function

    ''' <summary>
    ''' ReleaseComObject decrements the wrapper's count. Setting o to Nothing clears only this ByVal
    ''' copy, so the caller's variable still points to the released wrapper and must not be used
    ''' again.
    ''' </summary>
    Private Sub DLDestroyObject(ByVal o As Object)

        If Not o Is Nothing Then

            'release reference
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
            o = Nothing

        End If
    End Sub

    ''' <summary>
    ''' FinalReleaseComObject drops the count to zero in one call, releasing the wrapper even if
    ''' other variables share it.
    ''' </summary>
    Private Sub DLFinalReleaseyObject(ByVal o As Object)

        If Not o Is Nothing Then

            'release reference and memory
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
            o = Nothing

        End If
    End Sub

    Friend Function DLSelectFolder() As String

        Dim ShellDialogs As Object = Nothing
        Dim DLselectedFolder As String = ""

        Try

            ShellDialogs = DLGetShellDialogsObject()

            If Not ShellDialogs Is Nothing Then

                ShellDialogs.ModalNewFolder = True
                ShellDialogs.InitialPath = "::{ECB21A33-7D03-4344-96DC-BCB34AC085DB}\\VelroNo Corporation\\Documents"

                ShellDialogs.InitialPath = "" 'blank try no specific path that may not be there (needed for windows 10)

                ShellDialogs.UsePreviousFolder = True

                DLselectedFolder = ShellDialogs.ShowFolderBrowser
                If ShellDialogs.cancel Then
                    DLDestroyObject(ShellDialogs)
                    Return ""
                End If

                'add local folder designator (DL)
                DLselectedFolder = Replace(DLselectedFolder, "Document Locator\", "(DL)")

                ' The "(DL)" prefix gives the form that IsDLFile and DLInterpretFilename expect.
                ' DLFileExists turns it back into "Document Locator\".
                DLDestroyObject(ShellDialogs)
                Return DLselectedFolder

            Else

                DLDestroyObject(ShellDialogs)
                Return DLselectedFolder

            End If

        Catch ex As Exception

            DLDestroyObject(ShellDialogs)
            ' On an exception this returns Nothing rather than "", unlike the cancel and
            ' missing-object paths.
            Return Nothing

        End Try

    End Function

    Friend Function DLShowOpenDialog(ByVal sfilter As String, ByVal FilterIndex As Short, ByVal mustbeDLfile As Boolean, ByRef errmsg As String) As String

        Dim ShellDialogs As Object = Nothing
        Dim selectedFile As String = ""
        Dim SelectedLocalDir As String = ""
        Dim SelectedRepositoryDir As String = ""
        Dim SelectedRepositoryFile As String = ""
        Dim SelectedLocalFile As String = ""
        Dim LocalOnly As Boolean = False

        Try

            errmsg = ""

            ShellDialogs = DLGetShellDialogsObject()

            If ShellDialogs Is Nothing Then
                errmsg = "Unable to activate Document Locator"
                Return ""
            End If

            ShellDialogs.DialogTitle = "Select Input File"
            ShellDialogs.Filter = sfilter
            ShellDialogs.FilterIndex = FilterIndex - 1 'account for 0 based filter list
            ShellDialogs.flags = &H81800 'use old style dialog
            ShellDialogs.InitialPath = "::{ECB21A33-7D03-4344-96DC-BCB34AC085DB}\\VelroNo Corporation\\Documents"
            ShellDialogs.ShowOpenDialog()

            If ShellDialogs.Cancel Then Return "" 'user changed his mind

            ' SelectedItems is indexed from 1, and only the first selection is used.
            selectedFile = ShellDialogs.SelectedItems(1).FullName

            ' A managed selection is returned as "(DL)" + repository path + short name, the form
            ' DLInterpretFilename parses. An unmanaged one keeps the local full path.
            If ShellDialogs.ManagedSaveLocation Then
                'this is a managed file

                selectedFile = "(DL)" & ShellDialogs.RepositoryPath & "\" & ShellDialogs.SelectedItems(1).ShortName

            Else

                If mustbeDLfile Then
                    errmsg = "The file that you have selected is not managed by Document Locator.  Please select another file and retry."
                    Return ""
                End If

            End If

        Catch ex As Exception

            selectedFile = ""
            errmsg = ex.Message

        Finally

            ' Finally runs on every Return inside Try, so the dialog object is released on the
            ' cancel and error paths too.
            DLDestroyObject(ShellDialogs)

        End Try

        Return selectedFile

    End Function

    Friend Function DLShowSaveDialog(ByVal sfilter As String, ByVal filterindex As Short, ByVal mustbeDLfile As Boolean, ByRef LocalFileName As String) As String

        Dim DLselectedFolder As String = ""
        Dim SelectedLocalDir As String = ""
        Dim SelectedRepositoryDir As String = ""
        Dim SelectedRepositoryFile As String = ""
        Dim SelectedLocalFile As String = ""
        Dim LocalOnly As Boolean = False

        'complete dialog logic, or selecting a .HD3 file is going to be a problem
        Dim ShellDialogs As Object = Nothing

        Dim selectedFile As String = ""
        LocalFileName = ""

        Try

            ShellDialogs = DLGetShellDialogsObject()

            If ShellDialogs Is Nothing Then
                errmsg = "Unable to activate Document Locator"
                Return ""
            End If

            ShellDialogs.DialogTitle = "Save File To:"
            ShellDialogs.Filter = sfilter
            ShellDialogs.FilterIndex = filterindex - 1 'account for 0 based filter list
            ShellDialogs.flags = &H81800 'use old style dialog
            ShellDialogs.InitialPath = "::{ECB21A33-7D03-4344-96DC-BCB34AC085DB}\\VelroNo Corporation\\Documents"
            ShellDialogs.ShowSaveDialog()

            If ShellDialogs.Cancel Then Exit Try 'user changed his mind

            'get all the properties about the file returned to me from Document locator
            LocalFileName = ShellDialogs.SelectedItems(1).FullName

            ' LocalFileName is set before the managed check. It therefore holds the local path
            ' even when "" is returned for an unmanaged file with mustbeDLfile set.
            If ShellDialogs.ManagedSaveLocation Then
                'this is a managed file

                selectedFile = "(DL)" & ShellDialogs.RepositoryPath & "\" & ShellDialogs.SelectedItems(1).ShortName

                Exit Try
            End If

            If mustbeDLfile Then
                err_msg("The file that you have selected is not managed by Document Locator.  Please select another file and retry.")
                Exit Try 'must return a DL file name
            End If

            selectedFile = ShellDialogs.SelectedItems(1).FullName

        Catch ex As Exception

            err_msg("DLShowSaveDialog " & ex.Message)

        Finally

            DLDestroyObject(ShellDialogs)

        End Try

        ' The Catch reports any exception through err_msg, and selectedFile is then still "".
        Return selectedFile
    End Function

    Friend Function IsDLFile(ByVal fname As String) As Boolean
        ' This is a case-insensitive prefix test, and a Nothing name throws.
        Return fname.ToLower.StartsWith("(dl)")
    End Function

    Public Function DLSaveFileToRepository(ByVal LocalFileName As String, ByVal FileMode As String, ByVal ProfileName As String, ByVal RepositoryFileName As String, ByVal Description As String, ByVal Keywords As String, ByVal Properties As String, ByRef errmsg As String, Optional ByVal ImportFiles As Collection = Nothing, Optional ByVal stat As ToolStripStatusLabel = Nothing) As String

        Dim DLRepositoryName As String = ""
        Dim DLRepositoryPath As String = ""
        Dim LocalAutoCadFFor As String = ""
        Dim LocalPath As String = ""

        ' Nothing is saved when there is neither a repository name nor import files. An empty
        ' LocalFileName with import files still proceeds.
        If RepositoryFileName = "" And ImportFiles Is Nothing Then
            'Not saving anything since neither PATH or IMPORT FILE are specified
            Return ""
        End If

        ' LocalAutoCadFFor receives the bare file name, and LocalPath the folder below the
        ' repository's first level.
        DLInterpretFilename(RepositoryFileName, DLRepositoryName, DLRepositoryPath, LocalAutoCadFFor, LocalPath)

        If Not stat Is Nothing Then stat.Text = "Saving " & LocalAutoCadFFor & " to the Document Locator repository"

        Return DLSaveFileToRepository(LocalFileName, FileMode, ProfileName, DLRepositoryName, DLRepositoryPath, LocalAutoCadFFor, Description, Keywords, Properties, errmsg, ImportFiles)

    End Function

    Public Sub DLInterpretFilename(ByVal filename As String, ByRef DLRepository As String, ByRef DLPath As String, ByRef DLFileName As String, ByRef LocalPath As String)
        'convert a file designated as (DL) either as a full path,  Repository Path or just the file name
        'into the repository name, repository path, local path and local file name
        Dim i As Integer, j As Integer

        ' LocalPath is not reset here, so a name without the (DL) prefix leaves the caller's value
        ' unchanged. Any exception, such as one from a Nothing name, is swallowed and leaves the
        ' other outputs blank.
        DLRepository = ""
        DLPath = ""
        DLFileName = ""

        Try
            'Only process if this is a managed file
            If Not filename.ToLower.StartsWith("(dl)") Then Exit Sub

            ' Mid is 1-based, so starting at 5 drops the four characters of the "(DL)" prefix.
            filename = Mid(filename, 5)

            i = InStr(filename, "\") 'to get the repository name
            If i > 0 Then DLRepository = Left$(filename, i - 1)

            j = InStrRev(filename, "\") 'to get the local path
            If j > 0 Then

                DLPath = Left$(filename, j - 1)
                DLFileName = Mid$(filename, j + 1)

            End If

            ' Example: "(DL)Repo\Lib\Sub\file.dwg" gives repository "Repo", DLPath "Repo\Lib\Sub"
            ' and file "file.dwg". Dropping "Repo\" leaves "Lib\Sub", and dropping up to the next
            ' slash leaves "Sub", returned as "Sub\". "(DL)Repo\file.dwg" or a name with no slash
            ' gives an empty LocalPath.
            LocalPath = Mid(DLPath, i + 1) 'finding local path relative to repository name i contains the slash after the repository name + 1
            i = InStr(LocalPath, "\")
            LocalPath = Mid(LocalPath, i + 1)

            If LocalPath <> "" And Not LocalPath.EndsWith("\") Then LocalPath += "\"

        Catch ex As Exception

        End Try

    End Sub

    Private Function DLSaveFileToRepository(ByVal UploadFile As String, ByVal FileMode As String, ByVal ProfileName As String, ByVal DLRepository As String, ByVal DLPath As String, ByVal DLFileName As String, ByVal Description As String, ByVal Keywords As String, ByVal Properties As String, ByRef errmsg As String, ByVal ImportFiles As Collection) As String

        Dim MUFile As String = ""
        Dim RepImport As Object = Nothing
        Dim FilesObj As Object
        Dim i As Short
        Dim ImportFilesErrors As New Collection
        Dim MUPrompt, MUListing As Boolean
        Dim MultiImports As Boolean = False 'No multiple import files specified. Added 06/26/2014

        ' Every path through this function returns "", and the outcome of the upload is reported
        ' only through errmsg.
        DLSaveFileToRepository = ""
        errmsg = ""

        Try

            'Create a collection for the properties
            ImportFilesErrors = splitup_line_coll(Properties, ",", True, False, False, "", False, False, False, False, False, False, False, False)

            RepImport = DLGetImportObject()

            If RepImport Is Nothing Then
                errmsg = "Unable to activate Document Locator"
                Return ""
            End If

            If RepImport.Connect(DLRepository) Then
                'we connected to the repository

                RepImport.Clear()
                RepImport.DeleteImportedFiles = True 'we won't get the files out of the repository since whatever we just imported is already local.  07/26/2010

                ' The configured default is substituted before the Select, so it must itself be
                ' one of the mode strings. "autoinc" and any unknown value fall through to Case
                ' Else.
                If FileMode = DLModeDef Then FileMode = opt.DLDefaultMode.value 'if default is given then use the configured default mode
                'set the replace flag according to the file mode
                Select Case FileMode
                    Case DLModeReplace 'overwrite the existing file
                        'we want to overwrite the file
                        RepImport.ExistingFileAction = 1

                    Case DLModeCreateCopy 'create a copy
                        'we want to save it as a copy
                        RepImport.ExistingFileAction = 2

                    Case DLModeCreateVersion 'save as a new version of the existing file
                        'we want to save a new version of the existing file
                        RepImport.ExistingFileAction = 8

                    Case DLModeSkip 'skip the import if the file skip mode is set
                        'we want tp skip the import process if the file exists
                        RepImport.ExistingFileAction = 16

                    Case DLModeCancel 'process cancel
                        RepImport.ExistingFileAction = 32

                    ' This case sets no ExistingFileAction. Its only effect is passing
                    ' MultiImports = True to Execute.
                    Case DLModePrompt
                        'prompt for the file action if the file exists only if we are saving a single file
                        'if there are multiple import files, uploading to DL is automatic

                        MultiImports = True

                    Case Else
                        'we need to prompt for overwrite
                        RepImport.ExistingFileAction = 64


                End Select

                If UploadFile <> "" Then

                    FilesObj = RepImport.Files.Add(UploadFile)

                    With FilesObj
                        .Profile.Name = ProfileName
                        .RepositoryImportPath = DLPath

                        .EnableFullTextSearch = True
                        .CreateNewVersionOnCheckIn = True
                        .FileName = DLFileName
                        .Description = Description
                        .Keywords = Keywords

                        ' Each entry from Properties is split at "=" into a property name and a
                        ' value. Double quotes are stripped from the value before it is added to
                        ' the profile.
                        For Each MUFile In ImportFilesErrors

                            Dim MUName As String = ""
                            Dim MUValue As String = ""
                            split_two(MUFile, "=", MUName, MUValue, True)
                            .Profile.Properties.Add(MUName, removechar(MUValue, """", False), "")

                        Next

                    End With

                End If

                If Not ImportFiles Is Nothing Then

                    'now the import files create objects for them and add them to the collection
                    For Each f As twovals In ImportFiles
                        ' Import files that do not exist locally are skipped without adding
                        ' anything to errmsg.
                        If fileexists(f.s1, True) Then
                            'loop through all the files with the import files collection
                            'get the profile, revision, importpath and description of each file

                            FilesObj = RepImport.Files.Add(f.s1)

                            Dim ImpFileName As String = ""
                            Dim ImpRepository As String = ""
                            Dim ImpLocalPath As String = ""

                            'get the file name.  We don't want the path
                            DLInterpretFilename(f.s2, ImpRepository, DLPath, ImpFileName, ImpLocalPath)

                            'add the properties of each file to be imported
                            With FilesObj
                                .Profile.Name = ProfileName
                                ' DLInterpretFilename writes into DLPath ByRef, so each import
                                ' file overwrites the path used for the main upload. The main file
                                ' was added to Files above with the original path. Moving that
                                ' block below this loop would send it to the last import file's
                                ' folder.
                                .RepositoryImportPath = DLPath

                                .EnableFullTextSearch = True
                                .CreateNewVersionOnCheckIn = True
                                .FileName = ImpFileName
                                .Description = Description
                                .Keywords = Keywords

                                For Each MUFile In ImportFilesErrors

                                    Dim MUName As String = ""
                                    Dim MUValue As String = ""
                                    split_two(MUFile, "=", MUName, MUValue, True)
                                    .Profile.Properties.Add(MUName, removechar(MUValue, """", False), "")

                                Next

                            End With

                        End If

                    Next

                End If

                'Make sure we have something to import.  If the following is true, nothing is selected for import
                If RepImport.Files.count = 0 Then

                    ' Returns without a message when neither the main file nor any existing import
                    ' file was added.
                    Return ""

                Else
                    'Perform the import

                    MUPrompt = opt.DLPromptImportOptions.value And Not batchmode
                    MUListing = opt.DLShowImportProgressBox.value And Not batchmode

                    ' MUPrompt and MUListing are forced off in batch mode, so no validation
                    ' prompt, import dialog or progress listing appears.
                    RepImport.PerformExtendedPropertyValidation = MUPrompt
                    RepImport.ShowImportDialog = MUPrompt

                    RepImport.Execute(MUListing, MultiImports)

                    If RepImport.Errors.Count > 0 Then

                        ' Errors is indexed from 1, and all descriptions are joined with spaces
                        ' into errmsg.
                        For i = 1 To RepImport.errors.count
                            errmsg &= RepImport.Errors.Item(i).ErrDescription & " "
                        Next

                    End If

                End If

            Else

                errmsg = "Cannot connect to the Document Locator repository " & DLRepository
                Exit Function

            End If

        Catch ex As Exception

            errmsg = ex.Message

        Finally
            ' Finally also runs on the early returns inside Try, so the import object is released
            ' on every path.
            DLDestroyObject(RepImport)
        End Try

        Return ""

    End Function

    Public Function DLGetFileFromRepository(ByVal filename As String, ByRef errmsg As String, Optional ByVal DoNotGetIfLocalFile As Boolean = False) As String

        Dim DLRepository As String = ""
        Dim DLPath As String = ""
        Dim DLfilename As String = ""
        Dim LocalFilePath As String = ""
        Dim LocalDir As String

        DLInterpretFilename(filename, DLRepository, DLPath, DLfilename, LocalFilePath)
        ' Example: DLLocalDir "C:\Work\<repository>" with "(DL)Repo\Lib\Sub\file.dwg" gives
        ' "C:\Work\Repo\" plus "Sub\", so the file is fetched into "C:\Work\Repo\Sub\".
        LocalDir = DLGetLocalDirectory(DLRepository) + LocalFilePath

        Return DLGetFileFromRepository(DLRepository, DLPath, DLfilename, LocalDir, errmsg, DoNotGetIfLocalFile)

    End Function

    Private Function DLGetFileFromRepository(ByVal DLRepository As String, ByVal DLPath As String, ByVal DLfilename As String, ByVal LocalFilePath As String, ByRef errmsg As String, ByVal DoNotGetIfLocalFile As Boolean) As String

        Dim GLV As Object = Nothing
        Dim LatestFile As String = ""

        DLGetFileFromRepository = ""
        errmsg = ""

        Try

            ' Built before any fetch, so the early local check and the final return use the same
            ' path.
            LatestFile = LocalFilePath & IIf(LocalFilePath.EndsWith("\"), "", "\") & DLfilename

            'first check is file is already local when that flag is set.
            If DoNotGetIfLocalFile Then
                ' With the flag set, an existing local copy is returned without contacting the
                ' repository, so it may be older than the latest version.
                If fileexists(LatestFile, True) Then Return LatestFile
            End If

            GLV = DLGetLatestVersionObject()

            If GLV Is Nothing Then
                errmsg = "Unable to activate Document Locator"
                Return ""
            End If

            If GLV.Connect(DLRepository) Then

                GLV.Files.Clear()
                GLV.Launch = False
                GLV.DisableMessageQue = True
                GLV.IncludeDependantFiles = False
                GLV.WriteSessionFile = False

                'Add the file to the list
                GLV.Files.Add(DLPath & "\\" & DLfilename, 0)

                GLV.WorkingPath = LocalFilePath 'set just the folder that contains the file, not the folder that contains the repository folder

                GLV.Execute(False, False)

                If GLV.Errors.Count > 0 Then

                    'there was some error
                    For i As Short = 1 To GLV.Errors.Count
                        errmsg &= GLV.Errors(i).ErrDescription & " "
                    Next

                Else

                    'clear attributes since this is coming from the Repository
                    File.SetAttributes(LatestFile, FileAttributes.Normal)

                End If

            Else

                errmsg = "Cannot connect to the Document Locator repository " & DLRepository

            End If

            ' The local path is returned even when the connection failed or the repository
            ' reported errors. Only an exception or a missing GLV object yields "", so callers
            ' must check errmsg as well as the result.
            Return LatestFile

        Catch ex As Exception

            errmsg = ex.Message

        Finally

            If Not GLV Is Nothing Then DLDestroyObject(GLV)

        End Try

    End Function

    Friend Function DLGetLocalDirectory(ByVal repositoryname As String) As String

        ' Replace is case-sensitive, so only the lowercase token "<repository>" is substituted.
        ' The trailing backslash is added before the substitution, so the result always ends with
        ' one.
        DLGetLocalDirectory = opt.DLLocalDir.value
        'finding local directory from opt to .ini file setting. if not use Client\project folder.
        If DLGetLocalDirectory = "" Then DLGetLocalDirectory = opt.defdir.value

        'add trailing \ if missing
        If Not DLGetLocalDirectory.EndsWith("\") Then DLGetLocalDirectory = DLGetLocalDirectory & "\"

        'Change <REPOSITORY> to its value
        DLGetLocalDirectory = Replace(DLGetLocalDirectory, "<repository>", repositoryname)

    End Function
    ''' <summary>
    ''' This only builds the expected local path and fetches nothing. It yields the same path
    ''' DLGetFileFromRepository returns for the same name.
    ''' </summary>
    Friend Function DLGetLocalFile(ByVal filename As String) As String

        Dim dldir As String, reponame As String = "", fname As String = "", lpath As String = ""
        Dim repfname As String = ""

        Call DLInterpretFilename(filename, reponame, repfname, fname, lpath)

        'figure out where the local directory is that is mapped to the repository
        'add the repository path to the local folder
        dldir = DLGetLocalDirectory(reponame)

        'add trailing \ if missing
        If Not dldir.EndsWith("\") Then dldir = dldir & "\"

        'Returns the full file name and path on User's PC
        DLGetLocalFile = dldir & lpath & fname

    End Function

    Friend Function DLGetFile(ByVal fname As String, Optional ByRef errmsg As String = "") As String

        'check if this is a DL file
        Dim DLFileCheckedOut As String = ""

        DLGetFile = fname
        errmsg = ""

        If IsDLFile(fname) Then

            'it is a DL file. Check if it is checked out
            DLFileCheckedOut = DLGetFileFromRepository(fname, errmsg, False)

            ' This empty check only catches an exception or a missing GLV object. Repository
            ' errors still return the local path, with errmsg set.
            If DLFileCheckedOut = "" Then
                'could not check out file name; return blank name and do not attempt to open the file
                If dbug Then mod_trace("read_file", "f: cannot get file " & fname & " from repository ", errmsg, "", "", "", "", "", "")
                DLGetFile = "" 'return blank name when the local file could not be extracted from the repository
            Else
                'file obtained from the DL repository
                DLGetFile = DLFileCheckedOut

            End If

        Else
            'not a DL file return name as is
            DLGetFile = fname

        End If

    End Function

    ''' <summary>
    ''' For a (DL) name, filename becomes the local copy's path and DLFilename keeps the repository
    ''' name. Otherwise DLFilename is cleared and filename is left unchanged.
    ''' </summary>
    Friend Sub DLGetFileNames(ByRef filename As String, ByRef DLFilename As String)

        If IsDLFile(filename) Then
            DLFilename = filename
            filename = DLGetLocalFile(DLFilename)
        Else
            DLFilename = ""
        End If

    End Sub

    Friend Sub DLViewFile(ByVal filename As String)

        Dim DLRepository As String = ""
        Dim DLPath As String = ""
        Dim DLfilename As String = ""

        Dim VwFile As Object = Nothing
        Dim VFiles As Object = Nothing
        Dim VFileItem As Object = Nothing
        Dim DLErr As Object = Nothing
        Dim DLErrMsg As String = String.Empty

        Dim ErrCount As Short, i As Short

        Dim DLErrorMsg As String = ""

        Try

            'Get a view object
            VwFile = DLGetViewObject()
            If VwFile Is Nothing Then
                DLErrorMsg = "Unable to activate Document Locator"
                Exit Try
            End If

            'From a pathname get the secondary name of the repository and the lib/path/file
            Call DLInterpretFilename(filename, DLRepository, DLPath, DLfilename, "")

            If VwFile Is Nothing = False Then

                'make connection to the repository
                If VwFile.Connect(DLRepository) Then

                    'clear list of files in view list
                    VFiles = VwFile.Files
                    VFiles.Clear()

                    'Add the the file
                    VFileItem = VFiles.Add(DLPath & "\\" & DLfilename, 0)

                    'Request the latest version, the pri version
                    VwFile.PriorVersionView = False
                    VwFile.Launch = True

                    'perform get operation
                    VwFile.Execute(False, False)

                    DLErr = VwFile.Errors
                    ErrCount = DLErr.Count
                    For i = 1 To ErrCount
                        DLErrorMsg &= DLErr(i).ErrDescription & " "
                    Next

                End If

            End If

        Catch ex As Exception

            DLErrorMsg = ex.ToString

        Finally
            'destroy obects created in this subroutine

            DLDestroyObject(VFileItem)
            DLDestroyObject(VFiles)

            DLDestroyObject(VwFile)


        End Try

        ' The message box comes after Finally, so the viewer objects are already released while it
        ' is shown.
        If DLErrorMsg <> "" Then MsgBox(DLErrorMsg)

    End Sub

    Friend Function DLFileExists(ByVal fname As String, ByRef errmsg As String) As Boolean

        Dim Cs As Object = Nothing
        Dim t As Type
        Dim i As String

        errmsg = ""

        DLFileExists = False

        Try

            'check if this is a DL file

            If IsDLFile(fname) Then fname = "Document Locator\" & Mid(fname, 5)

            ' GetFileID is given the "Document Locator\" form, the inverse of the Replace in
            ' DLSelectFolder.
            t = Type.GetTypeFromProgID("CSSDBLIB.RepositoryUtils")
            If t Is Nothing Then
                errmsg = "Cannot find type CSSDBLIB.RepositoryUtils"
                Return False
            End If

            Cs = Activator.CreateInstance(t)

            If IsDLFile(fname) Then fname = "Document Locator\" & Mid(fname, 5)

            'get the file id from the repository
            i = CStr(Cs.GetFileID(fname))

            'a blank id means the file does not exist
            DLFileExists = (i <> "")

        Catch ex As Exception

            errmsg = ex.Message

        Finally

            DLDestroyObject(Cs)

        End Try

    End Function

End Module
