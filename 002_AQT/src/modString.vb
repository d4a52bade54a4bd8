' String, array and collection helpers shared across the program: name and file-name rewriting, a
' key/value lookup over a parameter array, index-based sorting, collection copy/sort/filter,
' quoting, hex and character-table conversion, array clearing, a byte heuristic and line wrapping.
' Most routines work on VB-style 1-based indexes, leave element 0 of their arrays alone, and
' return their input unchanged when there is nothing to do. The sorts never move the data; they
' permute an order() index array that callers set to 1..n first, as do_sort_array and
' collection_sort2 do. Several functions catch any exception and fall back to returning their
' input.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports sysadmin
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports System.Text.RegularExpressions.Regex
Imports Xceed.Grid.Reporting
Imports Xceed.Chart.Charts
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports System.ComponentModel
Imports ADODB.DataTypeEnum
Imports Xceed.Compression
Imports Xceed.SmartUI
Imports Xceed.SmartUI.Controls.DateChooser
Imports Xceed.SmartUI.Controls.TreeList
Imports Xceed.SmartUI.Controls
Imports Xceed.SmartUI.Controls.TimeChooser
Imports Xceed.SmartUI.Controls.TimeChooser.TimeText
Imports System.Data.SqlClient
Imports Xceed.SmartUI.Xaml
Imports System.IO
Imports Xceed.Words.NET
Imports Xceed.Utils.VisualStyles
Imports Xceed.Ftp
Imports Xceed.Grid.DisplayConditions
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports System.Runtime.CompilerServices
Imports aqtv11.AQT_API
Imports Syncfusion.XlsIO
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports Xceed.Grid.Editors.Date
Imports System
Imports QueryResult = aqtv11.AQT_API.QueryResult
Partial Module ModString


    ''' <summary>
    ''' Lowercases the name, then hands it to Translate with the source set " &amp;" and the target
    ''' set "__". The caller's string is not modified even though it is passed ByRef.
    ''' </summary>
    Public Function encrypt_name(ByRef uname As String) As String
        Dim new_name As String
        Dim tstring As String
        Dim rstring As String
        tstring = " &"
        rstring = "__"
        new_name = Translate(LCase(uname), tstring, rstring)
        encrypt_name = new_name
    End Function


    ''' <summary>
    ''' Parms(2) is the key to look up; Parms(3..20) hold key/value pairs at odd/even slots, so the
    ''' array must reach index 20. A key with an empty value acts as the default and ends the pair
    ''' list. Example: key "b", pairs ("a","1"), ("b","2"), then "x" with an empty value gives
    ''' last_el=5 and default "x", and the match at slot 5 returns "2"; key "z" returns "x". No
    ''' match and no default returns "".
    ''' </summary>
    Public Function do_decode(ByRef Parms() As String) As String
        Dim rc As String
        Dim i As Short
        Dim j As Short
        Dim last_el As Short
        rc = ""
        For i = 3 To 20 Step 2
            ' Pairs with an empty key are skipped without ending the scan, so last_el only marks
            ' the last complete pair seen before any default.
            If Parms(i) <> "" And Parms(i + 1) <> "" Then last_el = i
            If Parms(i) <> "" And Parms(i + 1) = "" Then rc = Parms(i) : Exit For
        Next i
        ' Only pairs up to last_el are compared, case-insensitively, and the first match wins over
        ' the default.
        For j = 3 To last_el Step 2
            If StrComp(Parms(2), Parms(j), CompareMethod.Text) = 0 Then rc = Parms(j + 1) : Exit For
        Next j
        Return rc
    End Function


    ''' <summary>
    ''' Thin wrapper over Left: a length beyond the string returns the whole string, and a negative
    ''' length throws.
    ''' </summary>
    Public Function strLeft(vString As String, vLength As Integer) As String
        Return Left(vString, vLength)
    End Function


    Public Function strRight(vString As String, vLength As Integer) As String
        Return Right(vString, vLength)
    End Function

    Friend Function IsRunFromFile(ByVal sql As String) As Boolean
        Return sql.StartsWith("<file>", StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Inserts addstring before the last dot, e.g. "report.txt" with "_1" gives "report_1.txt". A
    ''' name without a dot gets the text appended: "readme" gives "readme_1".
    ''' </summary>
    Public Function file_addtoname(ByRef fname As String, ByRef addstring As String) As String
        Dim rc As String
        Dim i As String
        i = InStrRev(fname, ".")
        If i > 0 Then
            rc = Mid(fname, 1, i - 1) & addstring & Mid(fname, i)
        Else
            rc = fname & addstring
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Exchange sort over positions 1..numvals of order(); sortstring is only read through order(),
    ''' so the caller must preload order with valid indexes, usually 1..n. Each pair (j,k) with
    ''' j&lt;k is swapped when out of order, which makes it quadratic and not stable. Numeric mode
    ''' compares Val results, so "12abc" counts as 12 and "abc" as 0; text mode is case-insensitive.
    ''' </summary>
    Public Sub do_sort(ByRef numvals As Short, ByRef sortstring() As String, ByRef order() As Short,
            Optional ByRef numeric_sort As Boolean = False, Optional ByVal SortAsc As Boolean = True)
        Dim j As Short
        Dim k As Short
        Dim temp As Short
        Dim bGT As Boolean
        For j = 1 To numvals - 1
            For k = j + 1 To numvals
                If SortAsc Then
                    If numeric_sort Then
                        bGT = (Val(sortstring(order(j))) > Val(sortstring(order(k))))
                    Else
                        bGT = (StrComp(sortstring(order(j)), sortstring(order(k)), CompareMethod.Text) > 0)
                    End If
                Else
                    ' Descending mode reuses the same swap with the comparisons flipped.
                    If numeric_sort Then
                        bGT = (Val(sortstring(order(j))) < Val(sortstring(order(k))))
                    Else
                        bGT = (StrComp(sortstring(order(j)), sortstring(order(k)), CompareMethod.Text) < 0)
                    End If
                End If
                If bGT Then
                    temp = order(j)
                    order(j) = order(k)
                    order(k) = temp
                End If
            Next k
        Next j
    End Sub

    ''' <summary>
    ''' Collection variant with Short indexes: items are compared as strings, case-insensitively,
    ''' always ascending; numeric_sort is accepted but not read.
    ''' </summary>
    Private Sub do_sort(ByRef numvals As Short, ByRef sortcoll As Collection, ByRef order() As Short,
            Optional ByRef numeric_sort As Boolean = False)
        Dim j As Integer
        Dim k As Integer
        Dim temp As Integer
        Dim bGT As Boolean
        Dim obj1 As String
        Dim obj2 As String
        For j = 1 To numvals - 1
            For k = j + 1 To numvals
                obj1 = sortcoll(order(j)).ToString
                obj2 = sortcoll(order(k)).ToString
                bGT = (StrComp(obj1, obj2, CompareMethod.Text) > 0)
                If bGT Then
                    temp = order(j)
                    order(j) = order(k)
                    order(k) = CShort(temp)
                End If
            Next k
        Next j
    End Sub

    ''' <summary>
    ''' Same sort as the Short collection overload but with Integer counts and indexes;
    ''' collection_sort2 calls this one because it passes Integer arguments.
    ''' </summary>
    Private Sub do_sort(ByRef numvals As Integer, ByRef sortcoll As Collection, ByRef order() As Integer,
            Optional ByRef numeric_sort As Boolean = False)
        Dim j As Integer
        Dim k As Integer
        Dim temp As Integer
        Dim bGT As Boolean
        Dim obj1 As String
        Dim obj2 As String
        For j = 1 To numvals - 1
            For k = j + 1 To numvals
                obj1 = sortcoll(order(j)).ToString
                obj2 = sortcoll(order(k)).ToString
                bGT = (StrComp(obj1, obj2, CompareMethod.Text) > 0)
                If bGT Then
                    temp = order(j)
                    order(j) = order(k)
                    order(k) = temp
                End If
            Next k
        Next j
    End Sub
    ''' <summary>
    ''' Sorts sortstring(1..numvals) in place by building an identity order array, sorting it
    ''' through do_sort, then copying via a holding array. The copy has to go through
    ''' sortstringHold, since writing straight into sortstring would overwrite values that later
    ''' order() entries still point to. Example: {_, "c", "a", "b"} gives order {_, 2, 3, 1} and
    ''' then {_, "a", "b", "c"}.
    ''' </summary>
    Public Sub do_sort_array(ByRef numvals As Short, ByRef sortstring() As String, Optional ByRef numeric_sort As Boolean = False)


        ' With zero items there is nothing to sort, and the loops below would still size arrays
        ' for index 0.
        If numvals = 0 Then Exit Sub
        Dim j As Short
        Dim order(numvals) As Short
        Dim sortstringHold(numvals) As String

        For j = 1 To numvals
            order(j) = j
        Next j
        do_sort(numvals, sortstring, order, numeric_sort)
        For j = 1 To numvals
            sortstringHold(j) = sortstring(order(j))
        Next j
        For j = 1 To numvals
            sortstring(j) = sortstringHold(j)
        Next j
    End Sub

    ''' <summary>
    ''' Returns a new Collection holding the same items in the same order, or Nothing for a Nothing
    ''' input. Keys are not carried over because Add is called without one, and reference-type items
    ''' are shared, not cloned.
    ''' </summary>
    Public Function collection_copy(ByVal incoll As Collection) As Collection
        Dim outcoll As Collection
        If incoll Is Nothing Then
            collection_copy = Nothing
            Exit Function
        End If
        outcoll = New Collection
        outcoll.Clear()
        For Each obj In incoll
            outcoll.Add(obj)
        Next obj
        Return outcoll
    End Function

    ''' <summary>
    ''' Sorts by copying the 1-based collection into a 0-based string array and running Array.Sort
    ''' with an AQTComparer built from IgnoreCase. A Nothing input returns Nothing and an empty
    ''' input returns a new empty collection. If any step throws, for example an item that cannot be
    ''' turned into a String, the original collection comes back unsorted.
    ''' </summary>
    Public Function collection_sort(ByVal incoll As Collection, Optional ByVal IgnoreCase As Boolean = True) As Collection
        Dim outcoll As Collection
        Dim ii As Integer
        Dim max As Integer
        Dim strs() As String
        Try
            If incoll Is Nothing Then
                collection_sort = Nothing
                Exit Function
            End If
            max = incoll.Count - 1
            outcoll = New Collection
            If max = -1 Then
                collection_sort = outcoll
                Exit Function
            End If
            ReDim strs(max)
            For ii = 0 To max
                ' Collection items are 1-based, hence ii + 1.
                strs(ii) = incoll.Item(ii + 1)
            Next ii
            Dim c As New AQTComparer(IgnoreCase)
            Array.Sort(strs, c)
            For ii = 0 To max
                outcoll.Add(strs(ii))
            Next ii
        Catch ex As Exception
            Return incoll
        End Try
        Return outcoll
    End Function


    ''' <summary>
    ''' Builds an identity index array, sorts it with the Integer do_sort overload and adds the
    ''' items to a new collection in that order, so items stay as they were instead of being
    ''' converted to strings. IgnoreCase is not passed on; the comparison is always
    ''' case-insensitive. A Nothing input throws on Count and is returned through the catch.
    ''' </summary>
    Public Function collection_sort2(ByVal incoll As Collection, Optional ByVal IgnoreCase As Boolean = True) As Collection
        Dim outcoll As Collection
        Dim i As Integer
        Dim numvals As Integer
        Dim order() As Integer

        Try
            numvals = incoll.Count
            outcoll = New Collection
            If numvals = 0 Then
                collection_sort2 = outcoll
                Exit Function
            End If
            ReDim order(numvals)
            For i = 1 To numvals
                order(i) = i
            Next i

            Call do_sort(numvals, incoll, order)

            For i = 1 To numvals
                outcoll.Add((incoll.Item(order(i))))
            Next i
        Catch ex As Exception
            Return incoll
        End Try
        Return outcoll
    End Function


    ''' <summary>
    ''' Keeps the items for which match_filter accepts the item text, in their original order. An
    ''' empty filter or the placeholder text "Filter objects" counts as no filter, and the same
    ''' collection instance is returned rather than a copy. On any error the unfiltered input is
    ''' returned.
    ''' </summary>
    Public Function collection_filter(ByVal incoll As Collection, ByVal filter As String) As Collection
        Dim outcoll As Collection
        Try
            If incoll Is Nothing Then
                collection_filter = Nothing
                Exit Function
            End If
            If filter = "" Or filter = "Filter objects" Or incoll.Count = 0 Then
                collection_filter = incoll
                Exit Function
            End If
            outcoll = New Collection
            For Each item In incoll
                Dim sitem As String = item
                If match_filter(sitem, filter) = True Then
                    outcoll.Add(sitem)
                End If
            Next
        Catch ex As Exception
            Return incoll
        End Try
        Return outcoll
    End Function


    ''' <summary>
    ''' Filters a collection of collections by the first element of each inner collection. The
    ''' filter is split on commas and the resulting array is passed to match_filter. Inner
    ''' collections with no items are always dropped. The same placeholder and empty rules as
    ''' collection_filter apply, with "Filter schemas" also treated as no filter.
    ''' </summary>
    Public Function collection_filter2(ByVal incoll As Collection, ByVal filter As String) As Collection
        Dim outcoll As Collection
        Dim filts() As String
        Try
            If incoll Is Nothing Then
                collection_filter2 = Nothing
                Exit Function
            End If
            If filter = "" Or filter = "Filter objects" Or filter = "Filter schemas" Or incoll.Count = 0 Then
                collection_filter2 = incoll
                Exit Function
            End If
            outcoll = New Collection
            filts = Split(filter, ",")
            For Each item In incoll
                Dim citem As Collection = item
                If citem.Count > 0 Then
                    Dim s As String = citem(1)
                    If match_filter(s, filts) = True Then
                        outcoll.Add(citem)

                    End If
                End If

            Next
        Catch ex As Exception
            Return incoll
        End Try
        Return outcoll
    End Function


    ''' <summary>
    ''' Wraps s in double quotes only when it contains test_string; quotes already inside s are left
    ''' as they are.
    ''' </summary>
    Public Function add_delim(ByRef s As String, ByRef test_string As String) As String
        Dim rc As String
        If InStr(s, test_string) > 0 Then
            rc = """" & s & """"
        Else
            rc = s
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Builds a 256-character lookup table from eight 32-byte hex rows via HexToStr; the character
    ''' at position n + 1 holds the mapped code for input byte n.
    ''' </summary>
    Public Function ASCII_To_EBCDIC_Table() As String
        Dim rc As String
        rc = HexToStr("00010203372D2E2F1605250B0C0D0E0F101112133C3D322618193F271C1D1E1F")
        rc = rc & HexToStr("405A7F7B5B6C507D4D5D5C4E6B604B61F0F1F2F3F4F5F6F7F8F97A5E4C7E6E6F")
        rc = rc & HexToStr("7CC1C2C3C4C5C6C7C8C9D1D2D3D4D5D6D7D8D9E2E3E4E5E6E7E8E9ADE0BD5F6D")
        rc = rc & HexToStr("79818283848586878889919293949596979899A2A3A4A5A6A7A8A9C04FD0A107")
        rc = rc & HexToStr("202122232415061728292A2B2C090A1B30311A333435360838393A3B04143EE1")
        rc = rc & HexToStr("4142434445464748495152535455565758596263646566676869707172737475")
        rc = rc & HexToStr("767778808A8B8C8D8E8F909A9B9C9D9E9FA0AAABAC4AAEAFB0B1B2B3B4B5B6B7")
        rc = rc & HexToStr("B8B9BABBBC6ABEBFCACBCCCDCECFDADBDCDDDEDFEAEBECEDEEEFFAFBFCFDFEFF")
        Return rc
    End Function


    ''' <summary>
    ''' Built the same way as ASCII_To_EBCDIC_Table: eight 32-byte hex rows giving a 256-character
    ''' table indexed by byte value + 1.
    ''' </summary>
    Public Function EBCDIC_To_ASCII_Table() As String
        Dim rc As String
        rc = HexToStr("000102039C09867F978D8E0B0C0D0E0F101112139D8508871819928F1C1D1E1F")
        rc = rc & HexToStr("80818283840A171B88898A8B8C050607909116939495960498999A9B14159E1A")
        rc = rc & HexToStr("20A0A1A2A3A4A5A6A7A8D52E3C282B7C26A9AAABACADAEAFB0B121242A293B5E")
        rc = rc & HexToStr("2D2FB2B3B4B5B6B7B8B9E52C255F3E3FBABBBCBDBEBFC0C1C2603A2340273D22")
        rc = rc & HexToStr("C3616263646566676869C4C5C6C7C8C9CA6A6B6C6D6E6F707172CBCCCDCECFD0")
        rc = rc & HexToStr("D17E737475767778797AD2D3D45BD6D7D8D9DADBDCDDDEDFE0E1E2E3E45DE6E7")
        rc = rc & HexToStr("7B414243444546474849E8E9EAEBECED7D4A4B4C4D4E4F505152EEEFF0F1F2F3")
        rc = rc & HexToStr("5C9F535455565758595AF4F5F6F7F8F930313233343536373839FAFBFCFDFEFF")
        Return rc
    End Function


    ''' <summary>
    ''' Generalised add_delim: the start and end delimiters may differ, e.g. enquote("a,b", ",",
    ''' "[", "]") gives "[a,b]", while "ab" comes back unchanged.
    ''' </summary>
    Public Function enquote(ByRef s As String, Optional ByRef delim As String = ",",
            Optional ByRef sdelim As String = """", Optional ByRef edelim As String = """") As String
        Dim rc As String
        If InStr(s, delim) > 0 Then
            rc = sdelim & s & edelim
        Else
            rc = s
        End If
        Return rc

    End Function


    Public Function enquoteD(ByRef s As String) As String
        Return """" & s & """"
    End Function


    ''' <summary>
    ''' Removes exactly one surrounding pair of double quotes, so """" becomes empty and a lone
    ''' quote character is returned as is. Strings that are quoted on one side only are not changed.
    ''' </summary>
    Public Function dequote(ByVal s As String) As String
        If Len(s) < 2 Then Return s
        If s.StartsWith("""") And s.EndsWith("""") Then
            Return Mid(s, 2, Len(s) - 2)
        Else
            Return s
        End If
    End Function


    ''' <summary>
    ''' Reads two hex digits per output character, e.g. "4142" gives "AB". An odd trailing digit is
    ''' ignored because the length is integer-divided by 2. Codes above 127 go through Chr, which
    ''' maps them via the current ANSI code page.
    ''' </summary>
    Public Function HexToStr(ByVal HexStr As String) As String
        Dim s As String
        Dim i As Integer
        Dim j As Integer
        j = Len(HexStr) \ 2
        s = Space(j)
        For i = 1 To j
            Mid(s, i, 1) = Chr(Val("&H" & Mid(HexStr, i * 2 - 1, 2)))
        Next i
        HexToStr = s
    End Function


    ''' <summary>
    ''' Hex-encodes up to maxlen characters, where 0 means no limit. Each character takes two
    ''' digits, or four in Unicode mode with AscW, with an optional blank after each value. The
    ''' output buffer is presized and filled with the Mid statement. Example: "AB" with blanks gives
    ''' a 6-character buffer "41 42 ", which the final Trim turns into "41 42". On Error Resume Next
    ''' means a failing step is skipped rather than reported.
    ''' </summary>
    Public Function StringToHex(ByRef s As String, Optional ByVal maxlen As Integer = 0,
            Optional ByVal BlankBetweenVals As Boolean = False, Optional ByVal is_unicode As Boolean = False) As String
        Dim rc As String
        Dim strlen As Short
        Dim i As Integer
        Dim iVal As Integer
        Dim sOut As String
        Dim j As Integer = 1
        On Error Resume Next
        strlen = Len(s)
        If strlen = 0 Then
            StringToHex = ""
            Exit Function
        End If
        If maxlen <> 0 And strlen > maxlen Then strlen = maxlen
        Dim hexlen As Short
        If is_unicode = True Then
            hexlen = strlen * 4
        Else
            hexlen = strlen * 2
        End If
        If BlankBetweenVals Then hexlen = hexlen + strlen
        rc = Space(hexlen)
        Dim l As String
        For i = 1 To strlen
            If is_unicode Then
                iVal = AscW(Mid(s, i))
            Else
                iVal = Asc(Mid(s, i))
            End If
            sOut = Hex(iVal)
            ' Pads odd-length hex to an even width, so 0x9 becomes "09" and 0x1F4 becomes "01F4".
            If Len(sOut) = 1 Or Len(sOut) = 3 Then sOut = "0" & sOut
            If is_unicode Then
                If Len(sOut) = 2 Then sOut = "0" & sOut
                If Len(sOut) = 3 Then sOut = "0" & sOut
            End If
            l = Len(sOut)
            ' Stops once the write position passes the presized buffer.
            If j > hexlen Then Exit For
            Mid(rc, j, l) = sOut
            j = j + l
            If BlankBetweenVals Then j = j + 1
        Next i
        StringToHex = rc.Trim
        Return StringToHex
    End Function


    ''' <summary>
    ''' Hex-encodes the first maxlen bytes, always two digits per byte, e.g. {10, 255} gives "0AFF"
    ''' or "0A FF". Unlike StringToHex, a maxlen of 0 yields "". The buffer is sized generously and
    ''' the final Trim drops the unused trailing spaces.
    ''' </summary>
    Public Function StringToHex_binary(ByRef s() As Byte, ByVal maxlen As Integer, Optional ByVal BlankBetweenVals As Boolean = False) As String
        Dim rc As String
        Dim strlength As Integer
        Dim i As Integer
        Dim j As Short
        Dim hexcode As String
        Dim k As Long
        Dim hexlen As Short
        k = 1
        strlength = s.Length
        If strlength = 0 Then
            StringToHex_binary = ""
            Exit Function
        End If
        If strlength > maxlen Then strlength = maxlen
        If BlankBetweenVals = True Then
            rc = Space(strlength * 5)
        Else
            rc = Space(strlength * 4)
        End If
        For i = 1 To strlength
            j = s(i - 1)
            hexcode = Hex(j)
            hexlen = Len(hexcode)
            If hexlen = 1 Then
                hexcode = "0" & hexcode
                hexlen = 2
            End If
            If hexlen = 3 Then
                hexcode = "0" & hexcode
                hexlen = 4
            End If
            Mid(rc, k, hexlen) = hexcode
            k = k + hexlen
            If BlankBetweenVals = True Then k = k + 1
        Next i
        StringToHex_binary = rc.Trim()
        Return StringToHex_binary
    End Function


    ''' <summary>
    ''' True as soon as any UTF-16 code unit above 256 is found; an empty string gives False.
    ''' </summary>
    Public Function HasUnicodeChars(ByRef s As String) As Boolean
        Dim rc As Boolean
        Dim i As Integer
        Dim ii As Integer
        Dim strlen As Integer
        rc = False
        strlen = Len(s)
        For i = 1 To strlen
            ii = AscW(Mid(s, i))
            If ii > 256 Then
                rc = True
                Exit For
            End If
        Next i
        Return rc

    End Function


    ''' <summary>
    ''' Resets every element 0..UBound to ""; the index counter is a Short, so the upper bound has
    ''' to fit in Short.
    ''' </summary>
    Public Sub init_array(ByRef arr() As String)
        Dim i As Short
        For i = 0 To UBound(arr)
            arr(i) = ""
        Next i
    End Sub


    Public Sub init_array_byte(ByRef arr() As Byte)
        Dim i As Integer
        For i = 0 To UBound(arr)
            arr(i) = 0
        Next i
    End Sub


    Public Sub init_array_int(ByRef arr() As Short)
        Dim i As Short
        For i = 0 To UBound(arr)
            arr(i) = 0
        Next i
    End Sub


    Public Sub init_array_long(ByRef arr() As Integer)
        Dim i As Short
        For i = 0 To UBound(arr)
            arr(i) = 0
        Next i
    End Sub


    Public Sub init_array_bool(ByRef arr() As Boolean)
        Dim i As Short
        For i = 0 To UBound(arr)
            arr(i) = False
        Next i
    End Sub


    Public Sub init_array_short(ByRef arr() As Short)
        Dim i As Short
        For i = 0 To UBound(arr)
            arr(i) = 0
        Next i
    End Sub


    ''' <summary>
    ''' Zeroes columns 1..UBound(da, 2) of every row 0..UBound(da).
    ''' </summary>
    Public Sub init_arrayTwoDim_integer(ByRef da(,) As Short)
        Dim i As Short
        Dim j As Short
        Dim iMax As Short
        Dim jMax As Short
        i = 0
        j = 0
        iMax = UBound(da)
        jMax = UBound(da, 2)
        For i = 0 To iMax
            For j = 1 To jMax
                da(i, j) = 0
            Next j
        Next i
    End Sub


    ''' <summary>
    ''' Creates an instance only when the caller's reference is Nothing; because t is ByRef, the
    ''' caller's variable receives the new object.
    ''' </summary>
    Public Sub unused_init_adm_sql_type(ByRef t As AQT_adm_sql)
        If t Is Nothing Then
            t = New AQT_adm_sql
        End If
    End Sub


    ''' <summary>
    ''' Same index ranges as init_arrayTwoDim_integer, clearing to "".
    ''' </summary>
    Public Sub init_arrayTwoDim(ByRef da(,) As String)

        Dim i As Short
        Dim j As Short
        Dim iMax As Short
        Dim jMax As Short
        i = 0
        j = 0
        iMax = UBound(da)
        jMax = UBound(da, 2)
        For i = 0 To iMax
            For j = 1 To jMax
                da(i, j) = ""
            Next j
        Next i
    End Sub


    ''' <summary>
    ''' Samples at most the first 20 bytes of v and returns True when bytes equal to 64 or at least
    ''' 125 outnumber the rest. Example: 12 such bytes out of 20 gives True, and 10 gives False.
    ''' lngth 0 returns False. Any error is reported through err_msg_simple and the function returns
    ''' False.
    ''' </summary>
    Public Function is_ebcdic(ByRef v() As Byte, ByRef lngth As Integer) As Boolean
        On Error GoTo L0
        Dim i As Short
        Dim j As Short
        Dim one_ch As Byte
        Dim asciis As Short
        Dim ebcdics As Short
        Dim maxvals As Integer
        is_ebcdic = False
        If lngth = 0 Then Exit Function
        asciis = 0 : ebcdics = 0
        maxvals = 20
        If lngth < maxvals Then maxvals = lngth
        For i = 1 To maxvals
            one_ch = v(i - 1)
            If (one_ch >= 125) Or (one_ch = 64) Then
                asciis = asciis + 1
            Else
                ebcdics = ebcdics + 1
            End If
        Next i
        If asciis > ebcdics Then
            is_ebcdic = True
        Else
            is_ebcdic = False
        End If
        Exit Function
L0:
        err_msg_simple("is_ebcdic", Err.Description, "")
        Return is_ebcdic
    End Function


    ''' <summary>
    ''' Wraps text to at most splitlen characters per line. The text is split on LF, each line's
    ''' trailing CR is removed, and each line is cut at the last break character findstring_rev_any
    ''' reports within the limit. A cut break character stays at the end of its piece. All pieces
    ''' are joined with CRLF, and a trailing CRLF on the input is kept. Input already within
    ''' splitlen is returned untouched. On error the message is shown and the input is returned.
    ''' </summary>
    Public Function split_to_len(ByRef instring As String, Optional ByRef splitlen As Short = 70) As String
        On Error GoTo L0
        Dim outstring As String
        Dim outstring_split As String
        Dim prev_string As String
        Dim ii As Integer
        Dim jj As Short
        Dim instring_len As Integer
        Dim coll As Collection
        Dim remove_char As String
        prev_string = ""
        Dim prev_len As Integer
        Dim instring_len2 As Integer
        Dim dummy_string As String
        Dim ctr As Short
        instring_len = 0
        outstring = instring
        instring_len2 = Len(outstring)
        If instring_len2 <= splitlen Then
            split_to_len = outstring
            Exit Function
        End If
        outstring_split = ""
        ctr = 0
        dummy_string = instring
        ' Splitting on LF first makes existing line breaks act as forced break points before the
        ' length rule applies.
        coll = splitup_line_coll(dummy_string, vbLf, False, False, False, "", False, False, False, False, False, False, False, False)
        For Each item In coll
            prev_string = item
            remove_char = vbCr
            prev_string = remove_last_char(prev_string, remove_char)
            ' Control characters are restored before measuring, and the adm_replace_ctl_chars
            ' calls below apply the replacement again to the joined text.
            prev_string = adm_unreplace_ctl_chars(prev_string)
            While Len(prev_string) <> 0
                Dim b As Boolean
                instring_len2 = Len(prev_string)
                If instring_len2 <= splitlen Then
                    prev_len = instring_len2
                    outstring = prev_string
                    prev_string = ""
                Else
                    prev_len = findstring_rev_any(prev_string, splitlen, " ,;()=")
                    'if nothing is found, we will have to chop in the middle of a word
                    If prev_len = 0 Then prev_len = splitlen
                    outstring = Mid(prev_string, 1, prev_len)
                    prev_string = Mid(prev_string, prev_len + 1)
                End If
                ctr = ctr + 1
                If ctr = 1 Then
                    outstring_split = adm_replace_ctl_chars(outstring)
                Else
                    outstring_split = adm_replace_ctl_chars(outstring_split)
                    outstring_split = outstring_split & vbCrLf & outstring
                End If
            End While
        Next item
        If Right(instring, 2) = vbCrLf Then outstring_split = outstring_split & vbCrLf
        ' Returning here keeps the normal path from running into the error handler below.
        Return outstring_split
L0:
        err_msg_simple("split_to_len", Err.Description, "")
        Return instring
    End Function


    ''' <summary>
    ''' Single-pass variant that keeps existing line breaks as ordinary text. It limits each break
    ''' search to the position returned by find_start_of_last_quote and also accepts ], ' and " as
    ''' break characters. Pieces are joined with CRLF, and any exception returns the input after
    ''' reporting it.
    ''' </summary>
    Public Function split_to_len_simple(ByRef instring As String, Optional ByRef splitlen As Short = 70) As String
        Dim outstring_orig As String
        Dim ii As Integer
        Dim match As Boolean
        Dim startstring As String
        Dim endstring As String
        Dim outstring As String
        Dim prev_len As Integer
        Dim instring_len2 As Integer
        Dim prev_string As String
        Dim outstring_split As String
        Dim qoute_pointer As Integer
        Dim remove_char As String
        Dim instring_len As Integer

        Try
            If Len(instring) <= splitlen Then split_to_len_simple = instring : Exit Function
            ii = 0
            match = False
            startstring = "" : endstring = ""
            outstring = ""
            prev_len = 0
            outstring_split = ""
            prev_string = ""
            instring_len = 0
            prev_len = 0
            outstring_split = ""
            prev_string = instring
            While Len(prev_string) <> 0
                instring_len2 = Len(prev_string)
                If instring_len2 <= splitlen Then
                    prev_len = instring_len2
                    outstring = prev_string
                    prev_string = ""
                Else
                    qoute_pointer = find_start_of_last_quote(prev_string, splitlen)
                    prev_len = findstring_rev_any(prev_string, qoute_pointer, " ,;()]='""")
                    'if nothing is found, we will have to chop in the middle of a word
                    If prev_len = 0 Then prev_len = splitlen
                    outstring = Mid(prev_string, 1, prev_len)
                    prev_string = Mid(prev_string, prev_len + 1)
                End If
                If (outstring_split = "") Then
                    outstring_split = outstring
                Else
                    outstring_split = outstring_split & vbCrLf & outstring
                End If
            End While
            split_to_len_simple = outstring_split
        Catch ex As Exception
            err_msg_simple("split_to_len_simple", ex.Message, "")
            split_to_len_simple = instring
        End Try
        Exit Function
    End Function


    ''' <summary>
    ''' Cuts into fixed-width pieces without looking for break characters, e.g. 150 characters with
    ''' splitlen 72 give lines of 72, 72 and 6 joined by CRLF. Shorter input is returned unchanged,
    ''' and any exception returns the input after reporting it.
    ''' </summary>
    Public Function split_to_len_simpler(ByRef instring As String, Optional ByRef splitlen As Short = 72) As String
        Try
            If Len(instring) <= splitlen Then
                split_to_len_simpler = instring
                Exit Function
            End If


            Dim prev_string As String
            Dim outstring_split As String
            Dim outstring As String
            outstring_split = ""
            prev_string = instring

            Do Until prev_string = ""
                outstring = Left(prev_string, splitlen)
                prev_string = Mid(prev_string, splitlen + 1)
                If (outstring_split = "") Then
                    outstring_split = outstring
                Else
                    outstring_split = outstring_split & vbCrLf & outstring
                End If
            Loop
            split_to_len_simpler = outstring_split
        Catch ex As Exception
            err_msg_simple("split_to_len_simpler", ex.Message, "")
            split_to_len_simpler = instring
        End Try
        Exit Function
    End Function


End Module
