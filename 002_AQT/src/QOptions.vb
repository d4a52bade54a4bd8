' Holds a set of option fields and moves them to and from stored settings under the "Options"
' section. Most options are packed into one digit string under the "gui" key, one character per
' option. LoadOptions unpacks that string by position and SaveOptions rebuilds it in position
' order. The four tabid character counts and tabid_opt each have their own key. LoadOptions takes
' a database whose type can override the saved outer_jtype.
Option Strict Off
Option Explicit On
Friend Class QOptions
    Public ordnames As Short
    Public groupnames As Short
    Public outer_jtype As Short
    Public inner_jtype As Short
    Public colnames_case As Short
    Public keywords_case As Short
    Public qual As Boolean
    Public qualcase As Boolean
    Public selast As Boolean
    Public colb As Short
    Public onb As Short
    Public tabnames As Short
    Public keyb As Short
    Public whereb As Short
    Public tabb As Short
    Public newcols As Boolean
    Public tabid_opt As Short
    Public tabid_numchars As Short
    Public tabid_numchars_off As Short
    Public tabid_numchars_end As Short
    Public tabid_numchars_end_off As Short
    Public savepos As Boolean
    Public sortcols As Boolean
    Public useAS As Boolean = True
    Public QualCol As Boolean
    Public WithGenCols As Boolean
    Public format_case As Boolean
    Public show_correl_first As Boolean
    Public comma_before_colname As Boolean
    ''' <summary>
    ''' On any error control jumps to L0, so fields assigned before the failure keep their new
    ''' values and later ones keep whatever they held.
    ''' </summary>
    Sub LoadOptions(ByVal db As AQTDatabase)
        On Error GoTo L0

        Dim qopt As String

        ' The default string has 23 characters. A position past the end gives "" from Mid, which
        ' Val reads as 0 and which never equals "1", so comma_before_colname (position 24) is
        ' False until it is saved.
        qopt = Get_Setting("Options", "gui", "00100111111011001011010", False, False)

        colnames_case = CShort(Val(Mid(qopt, 1, 1)))
        tabnames = CShort(Val(Mid(qopt, 2, 1)))
        keywords_case = CShort(Val(Mid(qopt, 3, 1)))
        inner_jtype = CShort(Val(Mid(qopt, 4, 1)))
        outer_jtype = CShort(Val(Mid(qopt, 5, 1)))

        If Not db Is Nothing Then
            ' A database of type "B" sets outer_jtype to 1, whatever was saved.
            If db.aqt_type = "B" Then outer_jtype = 1
        End If

        keyb = CShort(Val(Mid(qopt, 6, 1)))
        whereb = CShort(Val(Mid(qopt, 7, 1)))
        ' qual is True for any nonzero digit, while qualcase needs exactly "1".
        qual = CBool(Val(Mid(qopt, 8, 1)))
        qualcase = (Mid(qopt, 9, 1) = "1")
        colb = CShort(Val(Mid(qopt, 10, 1)))
        ordnames = CShort(Val(Mid(qopt, 11, 1)))
        groupnames = CShort(Val(Mid(qopt, 12, 1)))
        selast = (Mid(qopt, 13, 1) = "1")
        tabb = CShort(Val(Mid(qopt, 14, 1)))
        onb = CShort(Val(Mid(qopt, 15, 1)))
        ' Positions 16 and 17 are read out of order, but SaveOptions writes savepos at 16 and
        ' newcols at 17. With "<> "0"", a missing position counts as True: a 16-character string
        ' gives newcols True.
        newcols = (Mid(qopt, 17, 1) <> "0")

        tabid_numchars = CShort(Get_Setting("Options", "TabidChars", "3", False, False))
        tabid_numchars_off = CShort(Get_Setting("Options", "TabidCharsO", "0", False, False))
        tabid_numchars_end = CShort(Get_Setting("Options", "TabidCharsE", "3", False, False))
        tabid_numchars_end_off = CShort(Get_Setting("Options", "TabidCharsEO", "0", False, False))
        ' A stored 0 falls back to 3, so these counts never load as zero.
        If tabid_numchars = 0 Then tabid_numchars = 3
        If tabid_numchars_end = 0 Then tabid_numchars_end = 3
        tabid_opt = CShort(Get_Setting("Options", "TabidOpt", "0", False, False))
        savepos = (Mid(qopt, 16, 1) = "1")
        sortcols = (Mid(qopt, 18, 1) = "1")
        useAS = (Mid(qopt, 19, 1) <> "0")
        QualCol = (Mid(qopt, 20, 1) <> "0")
        WithGenCols = (Mid(qopt, 21, 1) <> "0")
        format_case = (Mid(qopt, 22, 1) <> "0")
        show_correl_first = (Mid(qopt, 23, 1) = "1")
        comma_before_colname = (Mid(qopt, 24, 1) = "1")

        Exit Sub
L0:
        err_msg_simple("load_options", Err.Description, "")
    End Sub
    Sub SaveOptions()
        Dim qopt As String
        ' The order must match the positions LoadOptions reads, and each boolean becomes 1 or 0.
        qopt = CStr(colnames_case) & CStr(tabnames) & CStr(keywords_case) & CStr(inner_jtype) & CStr(outer_jtype) & CStr(keyb) & CStr(whereb) & IIf(qual, 1, 0) & IIf(qualcase, 1, 0) & CStr(colb) & CStr(ordnames) & CStr(groupnames) & IIf(selast, 1, 0) & CStr(tabb) & CStr(onb) & IIf(savepos, 1, 0) & IIf(newcols, 1, 0) & IIf(sortcols, 1, 0) & IIf(useAS, 1, 0) & IIf(QualCol, 1, 0) & IIf(WithGenCols, 1, 0) & IIf(format_case, 1, 0) & IIf(show_correl_first, 1, 0) & IIf(comma_before_colname, 1, 0)
        Save_Setting("Options", "gui", qopt, False, False, False)
        ' Str puts a leading space before a non-negative number, for example " 2", and CShort
        ' still parses it on load.
        Save_Setting("Options", "TabidOpt", Str(tabid_opt), False, False, False)
        Save_Setting("Options", "TabidChars", CStr(Val(CStr(tabid_numchars))), False, False, False)
        Save_Setting("Options", "TabidCharsO", CStr(Val(CStr(tabid_numchars_off))), False, False, False)
        Save_Setting("Options", "TabidCharsE", CStr(Val(CStr(tabid_numchars_end))), False, False, False)
        Save_Setting("Options", "TabidCharsEO", CStr(Val(CStr(tabid_numchars_end_off))), False, False, False)
    End Sub
End Class
