' Reconciles a settings store of 51 numbered database slots (0 to 50), each described by dbs, ini,
' adm and type keys read and written through Get_Setting and Save_Setting on INIFILES.
' config_check first scans every slot, flagging which database products are present by type code
' or by text in the dbs value and listing the empty slots, then hands each missing product the
' next listed empty slot through config_add_entry, or through config_add_entry_new for products
' checked by type code. One counter, empty_slot_no, walks that list in order, so the order of the
' product checks decides which slot each product gets. The module also builds column type strings
' with length and scale for a target database, and deletes temporary files from a folder.
Imports System.Management
Imports aqt_db_interface
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Imports AQTUtil
Imports AQT.SQL_info

Partial Module Module1

#Region "Module level vars"

#End Region

    Sub config_check()
        Dim dbtype, dbsize As String
        ' Holds 51 elements, one per slot, but index 0 is never filled because the counter is raised before each
        ' store. A value of 0 therefore means no free slot was recorded.
        Dim empty_slot(50) As Short
        ' empty_slot_no counts free slots during the scan and is then reset and reused as the read
        ' position in empty_slot. empty_slot_in_use holds the slot given to the current product,
        ' and adaptive_slot holds the last slot whose dbs value starts with "Adap".
        Dim empty_slot_no, empty_slot_in_use, adaptive_slot As Short
        ' Each flag becomes True once its product is seen in any slot; the flags only decide which
        ' entries are added after the scan.
        Dim g_found, f_found, e_found, i_found, ld_found, db2400_found, gupta_found, lz_found, adaptive_found, nz_found, sy_found As Boolean
        Dim sybase_found As Boolean
        Dim idms_found, hpe_mx_found, rbrk_found, opn_found, mp_found, exa_found, tera_found, iq_found As Boolean
        Dim sqlite_found, ingres_found As Boolean
        Dim i As Short

        Dim ini_file As String

        g_found = False
        f_found = False
        e_found = False
        i_found = False
        ld_found = False
        iq_found = False
        gupta_found = False
        lz_found = False
        sy_found = False
        nz_found = False
        adaptive_found = False

        db2400_found = False
        idms_found = False
        hpe_mx_found = False
        rbrk_found = False
        opn_found = False
        mp_found = False
        exa_found = False
        tera_found = False
        sybase_found = False
        sqlite_found = False
        ingres_found = False

        empty_slot_no = 0
        empty_slot_in_use = 0
        i = 0
        Do
            ' A slot whose type reads as the empty string is recorded as free below.
            dbtype = Get_Setting(INIFILES, "type" & i, "", False, False)
            dbsize = Get_Setting(INIFILES, "dbs" & i, "", False, False)
            ' Type codes are matched without regard to case because of LCase, but "s" only counts
            ' as Adaptive when dbs begins with "Adap" in exactly that case.
            Select Case LCase(dbtype)
                Case "v"
                    f_found = True
                Case "i"
                    g_found = True
                Case "p"
                    e_found = True
                Case "a"
                    i_found = True
                Case "x"
                    ld_found = True
                Case "f"
                    sy_found = True
                Case "z"
                    lz_found = True
                Case "n"
                    nz_found = True
                Case "s"
                    If Left(dbsize, 4) = "Adap" Then
                        adaptive_found = True
                        adaptive_slot = i
                    End If
                Case ""
                    ' SQL_ODBC_VER caps the count of recorded free slots at 10. Entries past it
                    ' stay 0, so later missing products write nothing.
                    If empty_slot_no < SQL_ODBC_VER Then
                        empty_slot_no += 1
                        empty_slot(empty_slot_no) = i
                    End If
            End Select
            ' The checks below look for text anywhere in dbs, ignoring case and independent of
            ' type, so one name can set several flags. For example, "Sybase IQ" sets both iq_found
            ' and sybase_found, while "Sybase SQL IQ" sets iq_found only.
            If InStr(1, dbsize, "iq", CompareMethod.Text) Then
                iq_found = True
            End If
            If InStr(1, dbsize, "gupta", CompareMethod.Text) Then
                gupta_found = True
            End If
            If InStr(1, dbsize, "db2/4", CompareMethod.Text) Then
                db2400_found = True
            End If
            If InStr(1, dbsize, "idms", CompareMethod.Text) Then
                idms_found = True
            End If
            If InStr(1, dbsize, "SQL/MX", CompareMethod.Text) Then
                hpe_mx_found = True
            End If
            If InStr(1, dbsize, "RedBrick", CompareMethod.Text) Then
                rbrk_found = True
            End If
            If InStr(1, dbsize, "OpenEdge", CompareMethod.Text) Then
                opn_found = True
            End If
            If InStr(1, dbsize, "Nonstop", CompareMethod.Text) Then
                mp_found = True
            End If
            If InStr(1, dbsize, "ExaSol", CompareMethod.Text) Then
                exa_found = True
            End If
            If InStr(1, dbsize, "teradata", CompareMethod.Text) Then
                tera_found = True
            End If
            If InStr(1, dbsize, "sybase iq", CompareMethod.Text) Then
                sybase_found = True
            End If
            If InStr(1, dbsize, "sqlite", CompareMethod.Text) Then
                sqlite_found = True
            End If
            If InStr(1, dbsize, "ingres", CompareMethod.Text) Then
                ingres_found = True
            End If
            i = i + 1

            'read dbms strings; mark types that are found.
        Loop Until i > 50

        ' The counter is pre-incremented before each read, so the first missing product reads
        ' empty_slot(1). For example, if only slots 12 and 13 were free, Informix gets 12 and
        ' Pervasive gets 13. Every later product reads 0 and is skipped, although the counter
        ' still advances.
        empty_slot_no = 0
        If Not g_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            ' The test rejects list entries past those recorded. It also rejects a free slot 0,
            ' because that slot is stored in the list as the value 0.
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "INFORMIX", "informix", "informix_adm", "I")

            End If
        End If
        If Not f_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Pervasive", "pervasive", "pervasive_adm", "V")
            End If
        End If
        If Not e_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Postgres", "postgresql", "postgresql_adm", "P")
            End If
        End If
        If Not i_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Access", "", "access_adm", "A")
            End If
        End If
        If Not ld_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "XDB", "db2390", "db2390_adm", "X")
            End If
        End If
        If Not iq_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Sybase SQL IQ", "sybaseiq", "sybaseiq_adm", "Q")
            End If
        End If
        If Not sy_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Firebird", "interbase", "", "F")
            End If
            ' Interbase shares type F and ini with Firebird. It takes another list entry whether
            ' or not Firebird was written.
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Interbase", "interbase", "", "F")
            End If
        End If
        If Not lz_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Maxdb", "maxdb", "", "Z")
            End If
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "SAP", "maxdb", "", "Z")
            End If
        End If
        If adaptive_found Then
            ' Only the last matching Adaptive slot is renamed, because adaptive_slot is
            ' overwritten on each match during the scan.
            Save_Setting(INIFILES, "dbs" & adaptive_slot, "Adaptive Server", False, False, False)
        End If
        'filling the empty slots with unused dbs.
        If Not nz_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Netezza", "netezza", "", "N")
            End If

        End If

        If Not gupta_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Gupta", "sqlbase", "sqlbase_adm", "B")
            End If
        End If
        'ensuring ini and adm slots are not orphaned...
        For i = 0 To SQL_ODBC_SQL_CONFORMANCE
            ' A slot with an ini value but no adm value gets "<ini>_adm". This runs after the
            ' entries above are written, so Firebird, which is written with an empty adm, becomes
            ' "interbase_adm" if its slot falls in range. Entries added after this loop keep an
            ' empty adm for this call, and Access, which has an empty ini, gets nothing.
            ini_file = Get_Setting(INIFILES, "ini" & i, "", False, False)

            If Len(ini_file) > 0 Then
                If Get_Setting(INIFILES, "adm" & i, "", False, False) = "" Then
                    Save_Setting(INIFILES, "adm" & i, ini_file & "_adm", False, False, False)

                End If
            End If
        Next


        ' DB2/4 always ends up in slot 0. For example, if the next free slot is 8, slots 0 to 7
        ' move to 1 to 8. empty_slot is filled in ascending order, so the later list entries lie
        ' above the shifted range and stay free for the products that follow.
        If Not db2400_found Then
            ' Shifts the entries below the next free slot up one slot, from the top down so each
            ' slot is copied before it is overwritten, which frees slot 0 for DB2/4. With no free
            ' slot left, every entry shifts and slot 50 is overwritten by slot 49. A slot whose
            ' dbs value is empty is not copied.
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use = 0 Then empty_slot_in_use = 50
            For i = empty_slot_in_use To 1 Step -1
                dbsize = Get_Setting(INIFILES, "dbs" & i - 1, "", False, False)
                If dbsize <> "" Then
                    ' dbtype is reused here to carry the ini value of the slot being copied.
                    dbtype = Get_Setting(INIFILES, "ini" & i - 1, "", False, False)
                    Dim adm_fname As String = Get_Setting(INIFILES, "adm" & i - 1, "", False, False)
                    Dim t_pe As String = Get_Setting(INIFILES, "type" & i - 1, "", False, False)
                    Save_Setting(INIFILES, "dbs" & i, dbsize, False, False, False)
                    Save_Setting(INIFILES, "ini" & i, dbtype, False, False, False)
                    Save_Setting(INIFILES, "adm" & i, adm_fname, False, False, False)
                    Save_Setting(INIFILES, "type" & i, t_pe, False, False, False)
                End If
            Next
            Dim k As Short = 0
            config_add_entry(k, "DB2/4", "db2400", "db2400_adm", "4")
        End If

        If Not idms_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "CA-IDMS", "idms", "", "C")
            End If
        End If

        If Not hpe_mx_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "*SQL/MX", "hpsqlmx", "", "H")
            End If
        End If

        If Not rbrk_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "RedBrick", "redbrick", "", "RB")
            End If
        End If
        If Not opn_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "OpenEdge", "progress", "", "PR")
            End If
        End If

        If Not mp_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Tandem NonStop SQL", "hpsqlmp", "", "MP")
            End If
        End If

        If Not exa_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "EXASol", "exasol", "", "EX")
            End If
        End If

        If Not tera_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "teradata", "teradata", "", "R")
            End If
        End If

        If Not sybase_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "Sybase IQ", "sybaseiq", "sybaseiq_adm", "Q")
            End If
        End If

        If Not sqlite_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "sqlite", "sqlite", "sqlite_adm", "SL")
            End If
        End If

        If Not ingres_found Then
            empty_slot_no += 1
            empty_slot_in_use = empty_slot(empty_slot_no)
            If empty_slot_in_use > 0 Then
                config_add_entry(empty_slot_in_use, "ingres", "ingres", "ingres_adm", AQT_IN)
            End If
        End If
        ' The remaining products check for an existing type code and do not advance the counter if
        ' one is found. Across every product check in this method, the counter reaches at most 28,
        ' which is within the 50-entry array.
        config_add_entry_new(empty_slot, empty_slot_no, GREENPLUM, GREENPLUM.ToLower, "postgresql_adm", "G")

        config_add_entry_new(empty_slot, empty_slot_no, MARIADB, MARIADB.ToLower, "mariadb_adm", "YY")
        config_add_entry_new(empty_slot, empty_slot_no, SNOWFLAKE, SNOWFLAKE.ToLower, "", "SF")
        config_add_entry_new(empty_slot, empty_slot_no, REDSHIFT, REDSHIFT.ToLower, REDSHIFT.ToLower & "_adm", "RS")
        config_add_entry_new(empty_slot, empty_slot_no, "Spark", DATABRICKS.ToLower, "", "DB")
    End Sub


    ''' <summary>
    ''' Overwrites all four keys of the slot. When dbs is empty, nothing is written. The ByRef
    ''' parameters are never reassigned, so the callers' values are unchanged.
    ''' </summary>
    Sub config_add_entry(ByRef slotno As Short, ByRef dbs As String, ByRef ini As String, ByRef adm As String, ByRef typ As String)
        If Len(dbs) > 0 Then
            Save_Setting(INIFILES, "dbs" & slotno, dbs, False, False, False)
            Save_Setting(INIFILES, "ini" & slotno, ini, False, False, False)
            Save_Setting(INIFILES, "adm" & slotno, adm, False, False, False)
            Save_Setting(INIFILES, "type" & slotno, typ, False, False, False)

        End If
    End Sub

    ''' <summary>
    ''' The duplicate test compares type codes without regard to case across slots 0 to 50,
    ''' including entries written earlier in the same config_check call. Because empty_slot_no is
    ''' ByRef, each call advances the caller's counter. If the list entry read is 0, the counter
    ''' still moves on and nothing is written.
    ''' </summary>
    Sub config_add_entry_new(empty_slot() As Short, ByRef empty_slot_no As Short, ByRef dbs As String, ByRef ini As String, ByRef adm As String, ByRef typ As String)
        ' Locate an empty slot in the config_dialog table.
        For i As Integer = 0 To 50
            If StrComp(typ, Get_Setting(INIFILES, "type" & i, "", False, False), CompareMethod.Text) = 0 Then
                Return ' Dont want to add anything as the slot by this type already exists
            End If
        Next
        empty_slot_no += 1
        Dim empty_slot_in_use As Integer = empty_slot(empty_slot_no)
        If empty_slot_in_use > 0 Then
            config_add_entry(empty_slot_in_use, dbs, ini, adm, typ)
        End If
    End Sub

    ''' <summary>
    ''' Returns coltype with a length, a scale or both inserted in parentheses. The ODBC type found
    ''' for the database group decides whether each applies and where it goes. When no type is
    ''' found, a positive collen or colscale serves as the signal instead.
    ''' </summary>
    Public Function format_col_type_new(ByRef db As AQTDatabase, coltype As String, ByRef collen As Integer, ByRef colscale As Short) As String

        Dim num_open, start_clip As Short
        Dim fmt_result As String


        Dim grp_db_prefs As AQTDBGroup = db.db_group


        num_open = 0

        fmt_result = coltype
        ' convert the tpname in the conig table add a (n,n) mask to the field type also find out if decimal places is required
        Dim timefound As Boolean = db.aqt_type = "O" And Left(coltype, 4) = "TIME"
        ' The spelled-out form is used only for the lookup, so "CHAR(10)" is looked up as
        ' "character(10)". The result is still built from coltype or from the found type's Name.
        Dim temp_coltype = Replace(LCase(coltype), "char(", "character(")
        temp_coltype = Replace(temp_coltype, "char ", "character ")
        ' A zero length returns coltype as given, unless it is a timefound type with a nonzero
        ' scale.
        If collen = 0 And (Not timefound Or colscale = 0) Then
            'use the type without length

            'In SQL_Server and Azure... varchar without a length defaults to 1
            'We don't want all new varchars becoming single characters
            ' resulting in truncation or (worse) duplicate primary keys.


            If db.aqt_type = "M" And collen = 0 And coltype.ToLower.StartsWith("nv") Then
                ' Only types starting with "nv" are changed here, so "nvarchar" becomes
                ' "nvarchar(max)" while "varchar" stays as it is.
                fmt_result = coltype & "(max)"
            End If
        Else

            Dim odbc_dType As ODBC_ColType = get_column_typeno(grp_db_prefs, temp_coltype)
            Dim has_len, has_scale, two_length_fields As Boolean
            Dim startotype As String
            Dim start_endtype As Short

            If Not odbc_dType Is Nothing Then
                has_len = odbc_dType.has_length
                has_scale = odbc_dType.has_scale
                two_length_fields = odbc_dType.two_length_fields

                startotype = odbc_dType.Name
                ' start_clip is the position just after the first "(" and start_endtype the
                ' position just after the last one. With no "(", InStr gives 0 and start_clip
                ' becomes 1, which triggers the "()" append below.
                start_clip = InStr(startotype, "(") + 1
                start_endtype = InStrRev(startotype, "(") + 1
            Else
                ' With no matching ODBC type, start_endtype stays 0, so the two-field branch
                ' cannot run.
                has_len = collen > 0
                has_scale = colscale > 0
                two_length_fields = False
                startotype = coltype
                start_clip = 1
            End If


            ' A type without length returns coltype unchanged, even when a type Name was found.
            ' The only exception is a timefound type with scale.
            If Not has_len And (Not timefound Or Not has_scale) Then
                ' Do not truncate a COLUMN that is not a candidate. Note this function is also used because the TPNAME stored in the metabase might have a length designation encoded in it.
            Else

                ' For example, "decimal" becomes "decimal()" with length 9. start_clip is then 9,
                ' the position of ")", so Left(…, 8) ends with "(".
                If start_clip = 1 Then
                    startotype &= "()"
                    start_clip = Len(startotype)
                End If
                If has_scale And (Not has_len) And timefound Then
                    ' For example, "TIMESTAMP" with colscale 6 gives "TIMESTAMP(6)".
                    fmt_result = Left(startotype, start_clip - 1) & colscale & Mid(startotype, start_clip)

                Else

                    If two_length_fields And start_endtype > start_clip Then
                        ' For a Name of "DAY() TO SECOND()", start_clip is 5 and start_endtype is
                        ' 17. With collen 2 and colscale 6, the result is "DAY(2) TO SECOND(6)".
                        fmt_result = Left(startotype, start_clip - 1) & collen & Mid(startotype, start_clip, start_endtype - start_clip) & colscale & Mid(startotype, start_endtype)

                    Else
                        If colscale = 0 Then
                            Dim collen_str As String
                            ' For target type M, collen -1 is written as the word max instead of a
                            ' number.
                            If db.aqt_type = "M" And collen = -1 Then
                                'then this is a varchar whose source was SQL_SERVER's MAX designator
                                collen_str = "max"
                            Else
                                collen_str = collen.ToString
                            End If
                            ' For example, "varchar" with no matching type and collen 20 gives
                            ' "varchar(20)".
                            fmt_result = Left(startotype, start_clip - 1) & collen_str & Mid(startotype, start_clip)

                        Else
                            ' For example, "decimal" with collen 10 and colscale 2 gives
                            ' "decimal(10,2)", or "decimal(10, 2)" when dec_delimiter_is_comma is
                            ' set. Without has_scale, the result is "decimal(10)" even though
                            ' colscale is nonzero.
                            fmt_result =
                            Left(startotype, start_clip - 1) & collen &
                            IIf(has_scale, "," & IIf(dec_delimiter_is_comma, " ", "") & colscale, "") & Mid(startotype, start_clip)
                        End If
                    End If
                End If
            End If
        End If
        Return fmt_result
    End Function

    Sub purgedir(ByRef dname As String, ByRef fseq As Short) 'if fseq=0 purge ALL AQT files in the folder else purge only those beginning with "aqt<fseq>"
        ' Any error is skipped, such as a missing folder or a file that cannot be deleted, and the
        ' loop continues with the next name.
        On Error Resume Next

        If dbug Then
            mod_trace("purgedir", dname, fseq, "", "", "", "", "", "")
        End If
        Dim FSO_file_name As String
        If fseq = 0 Then
            FSO_file_name = Dir(dname & "\aqt*.*")
        Else
            ' fseq is padded to two digits, so fseq 3 deletes files matching "aqt03*.*".
            FSO_file_name = Dir(dname & "\aqt" & fseq.ToString("00") & "*.*")
        End If
        Do While FSO_file_name <> ""
            DeleteFile(dname & "\" & FSO_file_name)
            ' Dir with no arguments returns the next match of the last pattern, and returns the
            ' empty string when no matches remain.
            FSO_file_name = Dir()
        Loop
    End Sub

End Module
