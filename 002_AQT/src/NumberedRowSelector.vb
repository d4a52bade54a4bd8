' Replaces the default row selector of an Xceed grid with one that paints each non-current data
' row's position as a number. The grid clones the selector for each row through CreateInstance,
' which calls the protected copy constructor so every clone keeps the template's index type.
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Collections
Friend Class NumberedRowSelector
    Inherits RowSelector

    Private m_indexType As IndexTypeEnum = IndexTypeEnum.GroupIndex

    Public Sub New()
    End Sub
    Public Sub New(ByVal IndexType As IndexTypeEnum)
        m_indexType = IndexType
    End Sub

    Protected Sub New(ByVal template As NumberedRowSelector, ByVal parentRow As Row)
        MyBase.New(DirectCast(template, RowSelector), parentRow)
        m_indexType = template.m_indexType
    End Sub
    Protected Overrides Function CreateInstance(ByVal parentRow As Row) As RowSelector
        Return New NumberedRowSelector(Me, parentRow)
    End Function

    Protected Overrides Sub PaintForeground(ByVal e As GridPaintEventArgs)
        If TypeOf Me.Row Is DataRow Then

            Dim dr As DataRow = CType(Me.Row, DataRow)

            Dim i As Integer = 0
            ' The current row keeps the base painting instead of a number, so its usual selector
            ' look is unchanged.
            If dr.IsCurrent Then
                MyBase.PaintForeground(e)
                Return
            Else
                ' The number is the 1-based position in the grid's sorted data rows, e.g. index 4
                ' shows 5; a row that IndexOf cannot find gives -1 and shows 0.
                i = 1 + (dr.ParentGrid.GetSortedDataRows(True).IndexOf(dr))
            End If

            Dim s As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(MyBase.ForeColor)

            e.Graphics.DrawString(i.ToString(), MyBase.Font, s, MyBase.ClientRectangle)

            s.Dispose()
            Return
        Else
            MyBase.PaintForeground(e)
        End If

    End Sub 'PaintForeground 

    <Xceed.Grid.ApplyToDesigner(True)> _
    Public Property IndexType() As IndexTypeEnum
        Get
            Return m_indexType
        End Get
        Set(ByVal value As IndexTypeEnum)
            m_indexType = value
        End Set
    End Property

End Class 'NumberedRowSelector 
