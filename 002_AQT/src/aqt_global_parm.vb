''' <summary>
''' Holds a named global parameter value, adding the "&lt;aqtenc&gt;" marker and encoding it on read
''' when flagged as a password, decoding it on write, and masking it in batch-mode messages.
''' </summary>
Class aqt_global_parm
    Public Name As String
    Public Value As String
    Public pwd As Boolean
    Friend Function GetValue() As String
        If Value Is Nothing Then Return ""
        If pwd Then
            Return "<aqtenc>" & do_enc(Value, 2)
        Else
            Return Value
        End If
    End Function
    Friend Sub SetValue(s As String)

        If s Is Nothing Then
            Value = ""
        ElseIf s.StartsWith("<aqtenc>") Then
            ' The "<aqtenc>" marker is eight characters, so Mid from position 9 passes only the
            ' encoded remainder to do_dec.
            Value = do_dec(Mid(s, 9))
        Else
            Value = s
        End If
    End Sub

    Friend Sub ParmMessage()
        ' Outside batch mode, nothing is reported.
        If Not batchmode Then Exit Sub

        Dim vm As String
        If pwd Then
            vm = "******"
        Else
            vm = clean_text(Value, 200)
        End If
        batch_message("Parameter " & Name & " set to: " & vm, "")
    End Sub


End Class
