' Holds one configuration's DDL, query and action collections, with flags for whether it was
' loaded, whether it is the default and whether a monitor is on; has_monitor reads and writes
' vhas_monitor. The removal methods scan their 1-based Collection for the given object and remove
' the first match, and any exception is swallowed, so a missing object leaves the collection as it
' was.
Imports Xceed.Grid
Imports Xceed.Grid.Persistence
Imports Syncfusion.Windows.Forms
Imports Microsoft.Win32
Imports System
Imports Xceed.Editors
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.XlsIO
Imports Syncfusion.Drawing
Imports Syncfusion.WinForms.Input
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.WinForms.DataGrid
Imports Syncfusion.WinForms.DataGrid.Enums

''' <summary>
''' class to hold actions and associated monitor, and whether a monitor has actness turned on
''' </summary>
Friend Class AQTCfgActions
    Public loaded_cfg As Boolean = False
    Public filename As String = ""
    Public default_cfg As Boolean = False
    Public vhas_monitor As Boolean = False
    Public admddls As New Collection
    Public admqueries As New Collection
    Public admactions As New Collection

    Public Property has_monitor() As Boolean
        Get
            has_monitor = vhas_monitor
        End Get
        Set(ByVal Value As Boolean)
            vhas_monitor = Value

        End Set
    End Property

    ''' <summary>
    ''' Matching uses the shared Object.Equals, so an object matches by its own Equals override or
    ''' else by reference, and only the first match goes.
    ''' </summary>
    Sub RemoveQuery(ByVal admq As admqueryobj)
        Try
            Dim i As Short
            For i = 1 To admqueries.Count
                If Equals(admq, admqueries.Item(i)) Then
                    admqueries.Remove(i)
                    ' Leaving at once is needed because the loop bound was fixed before Remove
                    ' shrank the collection, so the next Item call could run past the end.
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Sub RemoveAction(ByVal admact As admactionobj)
        Try
            Dim i As Short
            For i = 1 To admactions.Count
                If Equals(admact, admactions.Item(i)) Then
                    admactions.Remove(i)
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
