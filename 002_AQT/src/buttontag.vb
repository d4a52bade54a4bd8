' Holds per-button data tied to a form: text and original sizes, hover state, a saved tooltip and
' a flag.
Option Explicit On

Public Class buttontag
    Public f As Form
    Public textsize As Short
    Public originalsize As Short
    Public MouseIsOver As Boolean
    Public SaveToolTip As String
    Public flag1 As Boolean

    Public Sub New(ByVal frm As Form)
        f = frm
        textsize = 0
        originalsize = 0
        MouseIsOver = False
        SaveToolTip = ""
        flag1 = False
    End Sub

    ''' <summary>
    ''' In narrow mode, textsize is raised to at least 40 (25 gives 40, 55 stays 55); otherwise
    ''' originalsize is returned.
    ''' </summary>
    Public Function GetSize(ByVal NarrowButton As Boolean) As Short
        If (NarrowButton) Then
            If (textsize < 40) Then Return 40 Else Return textsize
        End If
        Return originalsize
    End Function
End Class
