''' <summary>
''' Holds the settings for one DDL generation run and turns them into, and back from, a single
''' comma-separated line that starts with --aqt genddl, so they can be saved and reloaded. New
''' resets every field through Initvars, then takes the output directory, file mask and type mapping
''' from stored settings. To_String always writes db, objname and gendropddl, and writes the other
''' keys only when they are set or apply to the chosen output type. FromString checks the prefix,
''' resets to defaults with Initvars and then applies each key it finds, so keys left out of the
''' string fall back to their defaults. GetActualFileName fills the placeholders in fname.
''' </summary>
Class ddl_options
    Public gendropddl As Boolean
    Public gen72 As Boolean
    Public output_type As Integer 'o=none,1=file,2=dir
    Public fname As String
    ''' <summary>
    ''' actual_filename is filled only by GetActualFileName. delim is the statement terminator, and
    ''' the go and / styles are stored with a leading CRLF.
    ''' </summary>
    Public actual_filename, fdir, delim, mask, genned_ddl As String
    Public appendmode, donefilewrite As Boolean
    Public typemapping As String
    Public format_view_defn As Boolean
    Public include_commit As Boolean

    ''' <summary>
    ''' Written as parenthesized comma lists under the items= and genatend= keys.
    ''' </summary>
    Public ddl_checked_items As Collection
    Public ddl_genatend_items As Collection
    Public dbname, objname, schema, save_filename, generate_ddl_for As String
    Public filter As String
    Public gen_comments, inc_recent_list As Boolean


    ''' <summary>
    ''' Initvars first sets fdir to defdir\DDL, and the saved directory setting below then replaces
    ''' it.
    ''' </summary>
    Sub New()
        Initvars()

        'fdir uses the options that are saved independently
        'of the other ddl options
        If ddldir = "" Then
            ' ddldir and ddlmask are not members of this class, so once they hold a value later
            ' instances reuse it without reading the setting again.
            ddldir = Get_Setting("Options", "DDLDir", opt.defdir.value + "\DDL\", False, False)
        End If

        fdir = ddldir
        If ddlmask = "" Then
            ddlmask = Get_Setting("Options", "DDLMask", "<obj>.ddl", False, False)
        End If

        mask = ddlmask

        ' typemapping is read from the Settings section on every construction, unlike the
        ' directory and mask.
        Me.typemapping = Get_Setting("Settings", "DDLMapping", "", False, False)

    End Sub

    ''' <summary>
    ''' Shared by New and FromString. mask and typemapping are not reset here, so they keep their
    ''' earlier values unless a parsed string supplies them.
    ''' </summary>
    Private Sub Initvars()

        ddl_checked_items = New Collection
        ddl_genatend_items = New Collection
        gendropddl = True
        gen72 = False
        output_type = 0
        delim = ";"
        genned_ddl = ""
        appendmode = False
        donefilewrite = False
        format_view_defn = False
        include_commit = False
        save_filename = ""
        generate_ddl_for = ""
        dbname = ""
        objname = ""
        schema = ""
        filter = ""

        ' The <db>, <objtype> and <schema> placeholders stay in fname until GetActualFileName
        ' replaces them.
        fname = opt.defdir.value + "\ddl_<db>_<objtype>_<schema>.txt"
        fdir = opt.defdir.value + "\DDL"
        gen_comments = True
        inc_recent_list = True
    End Sub

    ''' <summary>
    ''' SaveAll adds fname, append, dir and mask whatever the output type, and also allows increc=n.
    ''' Example with SaveAll False: dbname SALES, objname Tables, output_type 1 and no schema or
    ''' filter gives --aqt genddl,db=SALES,objname=Tables,output=file,fname= followed by the
    ''' enquoted fname, then gendropddl and any later keys.
    ''' </summary>
    Public Function To_String(SaveAll As Boolean) As String
        Dim s As String
        Dim formatss As String
        Dim d As String

        s = "--aqt genddl"

        s = s + ",db=" + dbname

        If schema <> "" Then
            s = s + ",schema=" + schema
        End If

        ' objname is written even when it is empty, so the key is always present.
        s = s + ",objname=" + objname + ""

        If filter <> "" Then
            s = s + ",filter=" + filter
        End If


        If output_type <> 0 Then
            If output_type = 1 Then
                formatss = "file"
            Else
                formatss = "dir"
            End If
            s = s + ",output=" + formatss

        End If

        If SaveAll Or output_type = 1 Then
            If fname <> "" Then
                ' fname, dir and mask go through enquote with the comma and double quote, and
                ' FromString removes the double quotes again when it reads these keys.
                s = s + ",fname=" + enquote(fname, ",", """", """")
            End If

            If appendmode Then s += ",append=y"
        End If

        If SaveAll Or output_type = 2 Then
            If fdir <> "" Then
                s = s + ",dir=" + enquote(fdir, ",", """", """")
            End If

            If mask <> "" Then
                s = s + ",mask=" + enquote(mask, ",", """", """")
            End If

        End If

        ' Only a terminator other than the default semicolon is written. The CRLF-prefixed forms
        ' are written as plain go or /, which FromString turns back into the CRLF forms, and any
        ' other delimiter is written unchanged.
        If delim <> ";" Then
            d = delim
            Select Case delim
                Case vbCrLf + "go"
                    d = "go"
                Case vbCrLf + "/"
                    d = "/"
                Case Else

            End Select
            s = s + ",delim=" + d
        End If


        s += ",gendropddl=" + set_yn(gendropddl, False)
        If gen72 Then s += ",gen72=y"
        If typemapping <> "" Then
            s += ",typemapping=(" + typemapping + ")"
        End If
        If format_view_defn Then s += ",formatview=y"
        If include_commit Then s += ",includecommit=y"

        ' genfor is left out when it equals dbname, so reloading such a string leaves
        ' generate_ddl_for empty.
        If generate_ddl_for <> "" And generate_ddl_for <> dbname Then
            s = s + ",genfor=" + generate_ddl_for
        End If

        If ddl_checked_items.Count > 0 Then
            s = s + ",items=" + "(" + collection_tostring(ddl_checked_items, ",", False, False, False) + ")"
        End If

        If ddl_genatend_items.Count > 0 Then
            s = s + ",genatend=" + "(" + collection_tostring(ddl_genatend_items, ",", False, False, False) + ")"
        End If

        If Not gen_comments Then s += ",gencomments=n"
        ' increc=n is written only when SaveAll is set.
        If SaveAll And Not inc_recent_list Then s += ",increc=n"

        Return s

    End Function

    ''' <summary>
    ''' Returns an empty string on success. It returns a message when the line lacks the --aqt
    ''' genddl, prefix or when an exception occurs. Keys it does not recognize are ignored.
    ''' </summary>
    Public Function FromString(OptionString As String) As String
        Dim p As String
        Dim l As Collection
        Dim i As String
        Dim ia As String
        Dim msg As String
        Try

            i = ""
            ia = ""
            msg = ""

            If Left(OptionString, 13) = "--aqt genddl," Then
                ' Mid counts from 1, so position 14 starts right after the 13-character prefix.
                OptionString = Mid(OptionString, 14)

            Else
                msg = "Not a saved DDL Options file"
                GoTo abend
            End If

            ' Runs only after the prefix check passes, so a rejected string leaves the current
            ' settings unchanged.
            Initvars()

            l = splitup_line_coll(OptionString, ",", True, True, True, "", False, False, False, False, False, False, False, False)

            For Each p In l
                ' split_two puts the key into i and the value into ia.
                split_two(p, "=", i, ia, True)

                Select Case i
                    Case "db"
                        dbname = ia
                    Case "schema"
                        schema = ia
                    Case "objname"
                        objname = ia
                    Case "filter"
                        filter = ia

                    Case "dir"
                        fdir = removechar(ia, """", False)

                    Case "fname"
                        fname = removechar(ia, """", False)

                    Case "delim"
                        delim = ia

                        ' semi, go and / are matched in any case and turned into the stored
                        ' terminators; any other value stays as written.
                        Select Case ia.ToLower
                            Case "semi"
                                delim = ";"
                            Case "go"
                                delim = vbCrLf + "go"
                            Case "/"
                                delim = vbCrLf + "/"
                            Case Else

                        End Select
                    Case "gendropddl"
                        gendropddl = is_yes(ia)
                    Case "gen72"
                        gen72 = is_yes(ia)
                    Case "output"
                        ' An unrecognized output value falls back to 0.
                        Select Case ia.ToLower
                            Case "file"
                                output_type = 1
                            Case "dir"
                                output_type = 2
                            Case Else
                                output_type = 0
                        End Select

                    Case "append"
                        appendmode = is_yes(ia)

                    Case "mask"
                        mask = removechar(ia, """", False)

                    Case "formatview"
                        format_view_defn = is_yes(ia)

                    Case "includecommit"
                        include_commit = is_yes(ia)

                    Case "genfor"
                        generate_ddl_for = ia

                    Case "items"

                        ' removebrak takes off the parentheses that To_String puts around the list
                        ' before the list is split on commas.
                        ddl_checked_items = splitup_line_coll(removebrak(ia), ",", True, True, True, "", False, False, False, False, False, False, False, False)

                    Case "genatend"
                        ddl_genatend_items = splitup_line_coll(removebrak(ia), ",", True, True, True, "", False, False, False, False, False, False, False, False)

                    Case "gencomments"
                        gen_comments = is_yes(ia)

                    Case "increc"
                        inc_recent_list = is_yes(ia)


                End Select

            Next

            Return ""

' Reached only through the GoTo for a missing prefix, with msg already holding the reason.
abend:

            Return msg

        Catch ex As Exception
            msg = ex.Message
            Return msg
        End Try


    End Function

    ''' <summary>
    ''' Example: fname ending in ddl_&lt;db&gt;_&lt;objtype&gt;_&lt;schema&gt;.txt, with dbname
    ''' SALES, objname All Tables and an empty schema, becomes ddl_SALES_AllTables_.txt, and the
    ''' cleanup below turns it into ddl_SALES_AllTables.txt.
    ''' </summary>
    Friend Sub GetActualFileName()
        Dim savefname As String
        savefname = Replace(fname, "<db>", dbname)
        savefname = Replace(savefname, "<objtype>", Replace(objname, " ", ""))
        savefname = Replace(savefname, "<schema>", schema)

        ' Empty placeholders leave doubled underscores or an underscore before the extension. Each
        ' Replace makes a single pass, so three underscores in a row become two.
        savefname = Replace(savefname, "__", "_")
        savefname = Replace(savefname, "_.", ".")
        actual_filename = savefname
    End Sub


End Class
