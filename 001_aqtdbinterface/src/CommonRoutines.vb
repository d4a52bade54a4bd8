' Shared helpers for string cleanup, EBCDIC/ASCII translation, moving strings and integers to and
' from unmanaged memory and byte arrays, formatting binary data as text, and small message-box and
' event-log wrappers. Most routines work on 1-based VB strings through Mid, InStr and Left. The
' one piece of shared state several of them rely on is enc_8bit_Ascii: BufferToString,
' StringToBuffer and IntegerToString use it for non-Unicode text, so it has to be assigned before
' those calls. Translate_EBCDIC_Ascii chooses one of the two table builders, and both build their
' 256-character tables through HexToStr.
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Module CommonRoutines
    Public errmsg As String
    Public Const AQTFILE As String = "<aqtfile>"
    Public Const AQTNULLB As String = "(null)"
    Public Const DQUOTE As String = """"
    Public Const SQUOTE As String = "'"
    ''' <summary>
    ''' Encoding used for every non-Unicode conversion in this module; it is not assigned here, so
    ''' non-Unicode calls need it set first.
    ''' </summary>
    Public enc_8bit_Ascii As System.Text.Encoding

    Public Const NULLPTR As Integer = 0
    Public Const NULLCHAR As String = Chr(0)
    Public INTLEN As Integer = 4
    ''' <summary>
    ''' Copies up to ByteLen characters as single bytes, then zeroes positions Length through
    ''' ByteLen inclusive, so return_buffer must hold at least ByteLen+1 elements.
    ''' </summary>
    Public Sub Unused_StringByte(ByRef Data As String, ByRef ByteLen As Integer, ByRef return_buffer() As Byte)
        Dim Count As Integer
        Dim Length As Integer
        Length = Len(Data)
        If Length > ByteLen Then Length = ByteLen
        For Count = 0 To Length - 1
            return_buffer(Count) = Asc(Mid(Data, Count + 1, 1))
        Next Count
        For Count = Length To ByteLen
            return_buffer(Count) = 0
        Next
    End Sub
    ''' <summary>
    ''' Writes each character as two bytes, low byte at the even index and high byte at the odd one,
    ''' so a character with code 65 gives bytes 65 and 0. Zeroing then runs from Length*2 to
    ''' ByteLen.
    ''' </summary>
    Public Sub Unused_StringByteW(ByRef Data As String, ByRef ByteLen As Integer, ByRef return_buffer() As Byte)
        Dim Count As Integer
        Dim Length As Integer
        Length = Len(Data)
        If Length > ByteLen Then Length = ByteLen
        For Count = 0 To Length - 1
            Dim tmp As Double, asc_lo, asc_hi As Short
            Dim hextmp As String
            tmp = AscW(Mid(Data, Count + 1, 1))
            hextmp = Hex(AscW(Mid(Data, Count + 1, 1)))
            asc_hi = Int(tmp / 256)
            asc_lo = tmp Mod 256
            If tmp < 0 Then
                asc_hi = asc_hi + 256
                asc_lo = asc_lo + 256
            End If
            return_buffer(Count * 2 + 1) = asc_hi
            return_buffer(Count * 2) = asc_lo
        Next Count
        For Count = Length * 2 To ByteLen
            return_buffer(Count) = 0
        Next
    End Sub
    Public Sub DeleteFile(ByVal fname As String)
        ' Any failure, such as a missing file or a locked file, is ignored.
        On Error Resume Next
        File.Delete(fname)
    End Sub

    ''' <summary>
    ''' Removes one trailing occurrence of t, so ("a,b,", ",") gives "a,b". It returns "" when
    ''' either argument is empty, even if s is not.
    ''' </summary>
    Public Function remove_last_char(ByRef s As String, ByRef t As String) As String
        Remove_last_char = ""
        If Len(s) = 0 Then Exit Function
        If Len(t) = 0 Then Exit Function
        If (Right(s, Len(t)) = t) Then
            Remove_last_char = Left(s, Len(s) - Len(t))
        Else
            Remove_last_char = s
        End If
    End Function
    ''' <summary>
    ''' Keeps the trailing backslash: "C:\x\y.txt" gives "C:\x\". A name with no backslash gives "".
    ''' </summary>
    Public Function file_dir(ByRef fname As String) As String
        Dim s As Short
        s = InStrRev(fname, "\")
        If s > 0 Then file_dir = Left(fname, s) Else file_dir = ""
    End Function
    ''' <summary>
    ''' Removes every bracketed segment, brackets included, always rescanning from the first "[":
    ''' "[x][y] err" gives " err". An unmatched "[" stops the loop and leaves the rest as it is.
    ''' </summary>
    Public Function clean_errmsg(ByVal s As String) As String
        Dim pos As Short
        Dim end_pos As Short
        pos = InStr(s, "[")
        While (pos)
            end_pos = InStr(pos + 1, s, "]")
            If end_pos > 0 Then
                If pos > 1 Then
                    s = Mid(s, 1, pos - 1) + Mid(s, end_pos + 1)
                Else
                    s = Mid(s, end_pos + 1)
                End If
                pos = InStr(s, "[")
            Else
                pos = 0
            End If
        End While
        clean_errmsg = s
    End Function

    Public Function clean_text(ByRef s As String, Optional ByRef maxlen As Short = 200) As String
        Dim rs As String

        ' Trim runs before the replacements, so a leading tab becomes a space and is kept. A CRLF
        ' pair turns into two spaces.
        rs = Replace(Trim(s), Chr(9), " ")
        rs = Replace(rs, Chr(13), " ")
        rs = Replace(rs, Chr(10), " ")
        ' A maxlen of 0 means no length limit.
        If maxlen = 0 Then
            clean_text = rs
        Else
            clean_text = Left(rs, maxlen)
        End If
    End Function

    Public Function Translate_EBCDIC_Ascii(ByVal InText As String, ByRef ebcdic_to_ascii As Boolean) As String
        Dim Out As String
        Dim Table As String
        Dim cnt As Integer
        If ebcdic_to_ascii Then
            Table = EBCDIC_To_ASCII_Table()
        Else
            Table = ASCII_To_EBCDIC_Table()
        End If

        ' The output has the same length as the input. Each character's code plus one indexes the
        ' 256-character table, so code 0 maps to table position 1.
        Out = Space(Len(InText))

        For cnt = 1 To Len(InText)
            Mid(Out, cnt, 1) = Mid(Table, Asc(Mid(InText, cnt, 1)) + 1, 1)
        Next cnt

        Return Out

    End Function

    Public Function EBCDIC_To_ASCII_Table() As String
        Dim Table As String

        ' Eight chunks of 64 hex digits give 32 characters each, 256 in all: one entry for each
        ' input code from 0 to 255.
        Table = HexToStr("000102039C09867F978D8E0B0C0D0E0F101112139D8508871819928F1C1D1E1F") +
            HexToStr("80818283840A171B88898A8B8C050607909116939495960498999A9B14159E1A") +
            HexToStr("20A0A1A2A3A4A5A6A7A8D52E3C282B7C26A9AAABACADAEAFB0B121242A293B5E") +
            HexToStr("2D2FB2B3B4B5B6B7B8B9E52C255F3E3FBABBBCBDBEBFC0C1C2603A2340273D22") +
            HexToStr("C3616263646566676869C4C5C6C7C8C9CA6A6B6C6D6E6F707172CBCCCDCECFD0") +
            HexToStr("D17E737475767778797AD2D3D45BD6D7D8D9DADBDCDDDEDFE0E1E2E3E45DE6E7") +
            HexToStr("7B414243444546474849E8E9EAEBECED7D4A4B4C4D4E4F505152EEEFF0F1F2F3") +
            HexToStr("5C9F535455565758595AF4F5F6F7F8F930313233343536373839FAFBFCFDFEFF")

        Return Table
    End Function

    Public Function HexToStr(ByVal HexStr As String) As String
        Dim Out As String
        Dim cnt, len_out As Integer
        ' Each pair of hex digits becomes one character, so "4142" gives the codes 65 and 66.
        ' Integer division drops a trailing odd digit.
        len_out = Len(HexStr) \ 2
        Out = Space(len_out)

        For cnt = 1 To len_out
            Mid(Out, cnt, 1) = Chr(Val("&H" + Mid(HexStr, cnt * 2 - 1, 2)))
        Next cnt

        Return Out
    End Function

    Public Function ASCII_To_EBCDIC_Table() As String
        Dim Table As String

        Table = HexToStr("00010203372D2E2F1605250B0C0D0E0F101112133C3D322618193F271C1D1E1F") +
HexToStr("405A7F7B5B6C507D4D5D5C4E6B604B61F0F1F2F3F4F5F6F7F8F97A5E4C7E6E6F") +
HexToStr("7CC1C2C3C4C5C6C7C8C9D1D2D3D4D5D6D7D8D9E2E3E4E5E6E7E8E9ADE0BD5F6D") +
HexToStr("79818283848586878889919293949596979899A2A3A4A5A6A7A8A9C04FD0A107") +
HexToStr("202122232415061728292A2B2C090A1B30311A333435360838393A3B04143EE1") +
HexToStr("4142434445464748495152535455565758596263646566676869707172737475") +
HexToStr("767778808A8B8C8D8E8F909A9B9C9D9E9FA0AAABAC4AAEAFB0B1B2B3B4B5B6B7") +
HexToStr("B8B9BABBBC6ABEBFCACBCCCDCECFDADBDCDDDEDFEAEBECEDEEEFFAFBFCFDFEFF")

        Return Table
    End Function
    ''' <summary>
    ''' Outside quotes, it turns tab, CR and LF into spaces, collapses runs of spaces and drops a
    ''' space at position 1. Text inside single or double quotes is copied unchanged.
    ''' </summary>
    Public Function unused_clean_text3(ByRef s As String, Optional ByRef maxlen As Short = 200, Optional ByRef remove_comments As Boolean = False) As String
        Dim i As Integer
        Dim schar, rs2 As String
        Dim out_char As Boolean
        Dim quote As Boolean
        Dim squote As Boolean
        Dim bquote As Boolean
        Dim comment As Boolean
        Dim [cchar] As String
        Dim l As Integer
        rs2 = ""
        [cchar] = ""
        ' Output stops once it reaches l characters; maxlen 0 uses the full input length.
        If maxlen = 0 Then
            l = Len(s)
        Else
            l = maxlen
        End If
        For i = 1 To Len(s)
            schar = Mid(s, i, 1)
            out_char = True
            If (squote) Then
                If schar = "'" Then squote = False
            Else
                If quote Then
                    If schar = """" Then quote = False
                Else
                    If Not squote And Not quote Then
                        If Mid(s, i, 2) = "/*" Then comment = True
                        If i > 2 Then If Mid(s, i - 2, 2) = "*/" Then comment = False
                    End If
                    If Not squote And Not quote Then
                        If Mid(s, i, 2) = "--" Then bquote = True
                        If i > 2 Then If Mid(s, i - 2, 2) = vbCrLf Then bquote = False
                    End If
                    ' Skipped characters bypass the update of [cchar], so the space-collapsing
                    ' check compares against the last character that was not skipped.
                    If remove_comments And (comment = True Or bquote = True) Then GoTo skip_char
                    If schar = "'" Then
                        ' A quote character inside a block comment does not open a quoted section.
                        If Not comment Then squote = True
                    ElseIf schar = """" Then
                        If Not comment Then quote = True
                    ElseIf schar = vbTab OrElse schar = vbCr OrElse schar = vbLf Then
                        schar = " "
                    End If
                    If schar = " " Then
                        If i > 1 Then
                            If [cchar] = " " Then out_char = False
                        Else
                            out_char = False
                        End If
                    End If
                End If
            End If
            If out_char Then rs2 = rs2 + schar
            If Len(rs2) >= l Then Exit For
            [cchar] = schar
skip_char:
        Next
        unused_clean_text3 = rs2
    End Function


    Public Function minL(ByRef a As Integer, ByRef b As Integer) As Integer

        ' Returns the smaller value; on a tie it returns b, which is the same number.
        If Val(a) < Val(b) Then
            minL = Val(a)
        Else
            minL = Val(b)
        End If
    End Function
    Public Sub Sleep(dwMilliseconds As Integer)
        ' Blocks the calling thread; on a UI thread the form stops responding for that long.
        System.Threading.Thread.Sleep(dwMilliseconds)
    End Sub
    Public Function hexdump(ByRef s As String) As String
        Dim i As Short
        hexdump = ""
        ' The first line holds each UTF-16 code unit in hex without zero-padding, and the second
        ' line holds the characters themselves, so "AB" gives "41 42 " CRLF "A B ".
        For i = 1 To Len(s)
            hexdump = hexdump + Hex(AscW(Mid(s, i, 1))) + " "
        Next i
        hexdump = hexdump + vbCrLf
        For i = 1 To Len(s)
            hexdump = hexdump + Mid(s, i, 1) + " "
        Next i
    End Function
    ''' <summary>
    ''' Pluralises with "es" after a final "x" and with "s" otherwise, unless num is 1: ("box", 2)
    ''' gives "2 boxes", and num 0 gives "No boxes" or "no boxes".
    ''' </summary>
    Public Function unused_format_word(ByRef txt As String, ByRef num As Integer, Optional ByRef lcaseno As Boolean = False) As String
        Dim out As String
        out = txt
        If num <> 1 Then
            If Right(txt, 1) = "x" Then
                out = out + "es"
            Else
                out = out + "s"
            End If
        End If
        If num = 0 Then
            unused_format_word = IIf(lcaseno, "no ", "No ") & out
        Else
            unused_format_word = num & " " & out

        End If
    End Function
    Public Function RemoveParm(ByVal inparm As String, ByVal inclause As String) As String
        Try
            Dim pos1, pos2 As Short
            Dim out1, out2 As String
            ' The match ignores case and removes from "name=" through the next ";", so
            ' ("DSN=a;UID=b;PWD=c", "UID") gives "DSN=a;PWD=c". With no following ";", everything
            ' to the end is dropped.
            pos1 = InStr(inparm, inclause & "=", CompareMethod.Text)
            If pos1 = 0 Then
                RemoveParm = inparm
                Exit Function
            End If
            out1 = Left(inparm, pos1 - 1)
            pos2 = InStr(pos1, inparm, ";", CompareMethod.Text)
            If pos2 > 0 Then
                out2 = Mid(inparm, pos2 + 1)
            Else
                out2 = ""
            End If
            RemoveParm = out1 + out2
        Catch ex As Exception
            RemoveParm = inparm
        End Try
    End Function

    Public Function BufferToString(charptr As IntPtr, len As Integer, do_unicode As Boolean) As String
        ' The VB upper bound makes the array len+1 bytes, and its last byte stays zero. Left then
        ' cuts the decoded text back to len/2 characters for Unicode and len characters otherwise.
        Dim return_bytes(len) As Byte
        System.Runtime.InteropServices.Marshal.Copy(charptr, return_bytes, 0, len)
        If do_unicode Then
            BufferToString = Left(System.Text.Encoding.Unicode.GetString(return_bytes), len / 2)
        Else
            BufferToString = Left(enc_8bit_Ascii.GetString(return_bytes), len)
        End If

    End Function
    ''' <summary>
    ''' Returns unmanaged memory from AllocHGlobal that the caller must release with
    ''' Marshal.FreeHGlobal. It copies exactly the character count, or twice that for Unicode, and
    ''' adds no terminating zero, so "abc" in Unicode becomes 6 bytes.
    ''' </summary>
    Public Function StringToBuffer(ByVal sql As String, ByVal do_unicode As Boolean) As IntPtr
        Dim buflen As Integer
        buflen = Len(sql)
        If do_unicode Then buflen = buflen * 2
        Dim return_bytes(buflen) As Byte
        If do_unicode Then
            return_bytes = System.Text.Encoding.Unicode.GetBytes(sql)
        Else
            return_bytes = enc_8bit_Ascii.GetBytes(sql)
        End If
        StringToBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(buflen)
        System.Runtime.InteropServices.Marshal.Copy(return_bytes, 0, StringToBuffer, buflen)
    End Function
    Public Function IntegerToBuffer(ByVal intval As Integer) As IntPtr
        Dim buflen As Integer
        buflen = 4
        Dim return_bytes(buflen) As Byte
        ' Assigning to a Byte requires intval to be 0-255; the other three of the four copied
        ' bytes stay zero.
        return_bytes(0) = intval
        IntegerToBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(buflen)
        System.Runtime.InteropServices.Marshal.Copy(return_bytes, 0, IntegerToBuffer, buflen)
    End Function

    Public Sub msg_box(ByVal msg As String)

        ' DefaultDesktopOnly shows the box on the active desktop without needing an owner window.
        MessageBox.Show(msg, "AQT DB Interface",
          MessageBoxButtons.OK, MessageBoxIcon.Information,
          MessageBoxDefaultButton.Button1,
          MessageBoxOptions.DefaultDesktopOnly, False)

    End Sub
    Public Sub EventLogMessage(ByVal Msg As String)
        Try
            Dim Src = "AQTDBInterface"
            Dim logname = "Application"
            Dim Msgtext = Msg
            Dim srvr = "."
            Dim evt As EventSourceCreationData

            ' The source is registered under the Application log on the local machine (".") the
            ' first time it is needed.
            If Not EventLog.SourceExists(Src, srvr) Then
                evt = New EventSourceCreationData(Src, logname)
                EventLog.CreateEventSource(evt)
            End If

            Using Elog As New EventLog(logname, srvr, Src)

                Elog.WriteEntry(Msgtext)
            End Using
        Catch e As Exception
        End Try
    End Sub
    Public Function text_before(ByVal s As String, ByVal delim As String) As String
        Dim pos As Short
        pos = InStr(s, delim)
        ' Returns s unchanged when delim is absent or starts the string: ("abc=1", "=") gives
        ' "abc".
        If pos < 2 Then text_before = s Else text_before = Left(s, pos - 1)
    End Function
    Friend Function coltypename(coltype As Integer) As String
        ' Codes not listed here give "".
        Select Case coltype
            Case 1
                Return "Char"
            Case 2
                Return "Numeric"
            Case 3
                Return "Decimal"
            Case 4
                Return "Integer"
            Case 5
                Return "Smallint"
            Case 6
                Return "Float"
            Case 7
                Return "Real"
            Case 8
                Return "Double"
            Case 9
                Return "Date"
            Case 10
                Return "Time"
            Case 11
                Return "Timestamp"
            Case 12
                Return "Varchar"
            Case -4
                Return "Longvarbinary"
            Case -2
                Return "Binary"
            Case -3
                Return "Varbinary"
            Case -1
                Return "Longvarchar"
            Case -5
                Return "Bigint"
            Case -6
                Return "Tinyint"
            Case -7
                Return "Bit"
            Case -8
                Return "WChar"
            Case -98
                Return "Blob"
            Case -99
                Return "Clob"
            Case -370
                Return "Xml"
            Case Else
                Return ""
        End Select
    End Function

    Public Function GetStringType(ByRef instring As Byte(), l As Integer) As Short
        Dim i As Integer
        Dim c As Integer
        GetStringType = 0
        ' Returns 0 when every one of the first l bytes lies between 8 and 126, and 1 as soon as
        ' any byte falls outside that range.
        For i = 1 To l
            c = instring(i - 1)
            If c < 8 Or c > 126 Then GetStringType = 1
            If c > 256 Then
                GetStringType = 2
                Exit Function
            End If
        Next

    End Function

    Friend Function BinaryToString(ByRef instring As Byte(), l As Integer, StringFormat As Short, BlankBetweenVals As Boolean) As String
        Dim i As Integer
        Dim c As Integer
        Dim outstring As String
        Dim outptr As Long = 1
        Dim outlen As Integer
        If l = 0 Then
            Return ""
        End If
        ' The buffer is sized for the widest form of each format: 3 decimal digits, 2 hex digits
        ' or 4 hex digits per byte, plus one blank per byte when requested.
        If StringFormat = 0 Then 'numeric
            outlen = l * 3
        Else If StringFormat = 1 Then 'hex
            outlen = l * 2
        Else
            outlen = l * 4
        End If
        If BlankBetweenVals Then outlen = outlen + l
        BinaryToString = Space(outlen)
        For i = 1 To l
            c = instring(i - 1)
            If StringFormat = 0 Then 'numeric
                outstring = c
            Else If StringFormat = 1 Then 'hex
                outstring = Hex(c)
                If Len(outstring) < 2 Then outstring = "0" + outstring
            Else
                outstring = Hex(c)
                If Len(outstring) = 1 Then outstring = "000" & outstring
                If Len(outstring) = 2 Then outstring = "00" & outstring
                If Len(outstring) = 3 Then outstring = "0" & outstring
            End If
            Dim slen As Short = Len(outstring)
            ' Mid overwrites the pre-filled spaces. Shorter decimal values leave trailing padding
            ' that the final Trim removes: {10,255} as hex with blanks gives "0A FF".
            If outptr > outlen Then Exit For
            Mid(BinaryToString, outptr, slen) = outstring
            outptr = outptr + slen
            If (BlankBetweenVals) Then
                outptr = outptr + 1
            End If
        Next
        BinaryToString = BinaryToString.Trim()

    End Function
    Friend Function is_unicode(ByRef s As String, Optional ByRef maxlen As Integer = 100) As Boolean
        Dim i As Integer
        Dim l As Integer
        is_unicode = False
        l = Len(s)
        If l > maxlen Then l = maxlen
        ' Checks only the first maxlen characters. It returns True on any code above 255, except
        ' U+FFFD, the replacement character.
        For i = 1 To l
            Dim c As Integer
            c = AscW(Mid(s, i, 1))
            If (c > 255 Or c < 0) And Not (c = &HFFFD) Then
                is_unicode = True
                Exit For
            End If
        Next
    End Function
    Friend Function StringToInteger(ByVal s As String) As Integer
        Dim ba(100) As Byte
        ' The appended null makes an empty string return 0. Otherwise it returns the low byte of
        ' the first character's UTF-16 code, so "A" gives 65.
        ba = System.Text.Encoding.Unicode.GetBytes(s & vbNullChar)
        StringToInteger = ba(0)
        Return StringToInteger
    End Function
    Friend Function IntegerToString(ByVal intval As Integer) As String
        Dim ba(100) As Byte
        ' intval must fit in a byte. The result is four characters: that code followed by three
        ' code-0 characters from the zeroed array.
        ba(0) = intval
        Return enc_8bit_Ascii.GetString(ba, 0, 4)
    End Function
End Module
