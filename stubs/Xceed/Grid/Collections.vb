' Stand-in for Xceed Grid for WinForms, which can't be had here.
' The grid's collections: data rows, columns, fixed rows, groups, selection and sort.

Namespace Xceed.Grid.Collections

    ''' <summary>A list of data rows: the grid's own (live) list, or a sorted snapshot of it.</summary>
    Public Class ReadOnlyDataRowList
        Implements IEnumerable(Of Xceed.Grid.DataRow)

        Private ReadOnly m_grid As Xceed.Grid.GridControl
        Friend ReadOnly m_list As List(Of Xceed.Grid.DataRow)
        Private ReadOnly m_live As Boolean

        Friend Sub New(ByVal grid As Xceed.Grid.GridControl, ByVal list As List(Of Xceed.Grid.DataRow), Optional ByVal live As Boolean = False)
            m_grid = grid
            m_list = If(live, list, New List(Of Xceed.Grid.DataRow)(list))
            m_live = live
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Xceed.Grid.DataRow
            Get
                Return m_list(CInt(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        ''' <summary>Adds a new row to the grid (made from its DataRowTemplate); EndEdit commits it.</summary>
        Public ReadOnly Property AddNew As Xceed.Grid.DataRow
            Get
                Return m_grid.AddNewDataRow()
            End Get
        End Property

        Public Sub Clear()
            If m_live Then m_grid.ClearDataRows() Else m_list.Clear()
        End Sub

        Public Function IndexOf(ByVal row As Object) As Integer
            Dim r As Xceed.Grid.DataRow = TryCast(row, Xceed.Grid.DataRow)
            If r Is Nothing Then Return -1
            Return m_list.IndexOf(r)
        End Function

        Public Sub Remove(ByVal row As Object)
            Dim r As Xceed.Grid.DataRow = TryCast(row, Xceed.Grid.DataRow)
            If r Is Nothing Then Return
            If m_live Then m_grid.RemoveRow(r) Else m_list.Remove(r)
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            Remove(m_list(index))
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Xceed.Grid.DataRow) Implements IEnumerable(Of Xceed.Grid.DataRow).GetEnumerator
            Return New List(Of Xceed.Grid.DataRow)(m_list).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Xceed.Grid

    ''' <summary>The grid's columns, by index or field name, with their display order.</summary>
    Public Class GridControl_Columns
        Implements IEnumerable(Of Column)

        Private ReadOnly m_grid As GridControl
        Friend ReadOnly List As New List(Of Column)
        Friend ReadOnly DisplayOrder As New List(Of Column)

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Column
            Get
                Return Find(index)
            End Get
        End Property

        Friend Function Find(ByVal index As Object) As Column
            If index Is Nothing Then Return Nothing
            If TypeOf index Is Column Then Return DirectCast(index, Column)
            If TypeOf index Is String Then
                Dim s As String = DirectCast(index, String)
                ' A key matches in its own case only: "parms" and "Parms" are two columns.
                For Each c As Column In List
                    If String.Equals(c.FieldName, s, StringComparison.Ordinal) Then Return c
                Next
                Return Nothing
            End If
            Dim i As Integer = CInt(index)
            If i < 0 OrElse i >= List.Count Then Throw New ArgumentOutOfRangeException("index")
            Return List(i)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Add(ByVal col As Column) As Integer
            col.m_grid = m_grid
            List.Add(col)
            Dim vi As Integer = col.m_visibleIndex
            If vi >= 0 AndAlso vi < DisplayOrder.Count Then DisplayOrder.Insert(vi, col) Else DisplayOrder.Add(col)
            If col.SortDirection <> SortDirection.None Then m_grid.SetColumnSort(col, col.SortDirection, True)
            m_grid.ColumnsChanged()
            Return List.Count - 1
        End Function

        Public Sub Clear()
            For Each c As Column In List
                c.m_grid = Nothing
            Next
            List.Clear()
            DisplayOrder.Clear()
            m_grid.ColumnsCleared()
        End Sub

        Public Function IndexOf(ByVal col As Object) As Integer
            Dim c As Column = TryCast(col, Column)
            If c Is Nothing AndAlso TypeOf col Is String Then c = Find(col)
            Return List.IndexOf(c)
        End Function

        Friend ReadOnly Property Displayable As List(Of Column)
            Get
                Dim fixedCols = DisplayOrder.Where(Function(c) c.Visible AndAlso c.Fixed)
                Return fixedCols.Concat(DisplayOrder.Where(Function(c) c.Visible AndAlso Not c.Fixed)).ToList()
            End Get
        End Property

        Public ReadOnly Property DisplayableColumnCount As Integer
            Get
                Return Displayable.Count
            End Get
        End Property

        Public Function GetColumnAtDisplayableIndex(ByVal index As Object) As Column
            Dim d As List(Of Column) = Displayable
            Dim i As Integer = CInt(index)
            If i < 0 OrElse i >= d.Count Then Return Nothing
            Return d(i)
        End Function

        Public Function GetColumnAtVisibleIndex(ByVal index As Integer) As Column
            If index < 0 OrElse index >= DisplayOrder.Count Then Return Nothing
            Return DisplayOrder(index)
        End Function

        Friend Sub MoveTo(ByVal col As Column, ByVal index As Integer)
            Dim old As Integer = DisplayOrder.IndexOf(col)
            If old < 0 Then Return
            index = Math.Max(0, Math.Min(index, DisplayOrder.Count - 1))
            If old = index Then Return
            DisplayOrder.RemoveAt(old)
            DisplayOrder.Insert(index, col)
            m_grid.LayoutChanged()
            For Each c As Column In List.ToArray()
                c.RaiseVisibleIndexChanged()
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Column) Implements IEnumerable(Of Column).GetEnumerator
            Return New List(Of Column)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Rows fixed above or below the data rows (column titles, insertion row, text rows...).</summary>
    Public Class GridControl_FixedHeaderRows
        Implements IEnumerable(Of Row)

        Private ReadOnly m_grid As GridControl
        Friend ReadOnly List As New List(Of Row)

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Row
            Get
                Return List(CInt(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Sub Add(ByVal row As Object)
            Insert(List.Count, row)
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal row As Object)
            Dim r As Row = DirectCast(row, Row)
            If r.m_grid IsNot Nothing AndAlso r.m_grid IsNot m_grid Then r.Remove()
            List.Remove(r)
            r.m_grid = m_grid
            List.Insert(Math.Min(Math.Max(index, 0), List.Count), r)
            m_grid.LayoutChanged()
        End Sub

        Public Sub Remove(ByVal row As Object)
            Dim r As Row = TryCast(row, Row)
            If r IsNot Nothing AndAlso List.Remove(r) Then
                r.m_grid = Nothing
                m_grid.LayoutChanged()
            End If
        End Sub

        Public Sub Clear()
            For Each r As Row In List
                r.m_grid = Nothing
            Next
            List.Clear()
            m_grid.LayoutChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return New List(Of Row)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class GridControl_FixedFooterRows
        Inherits GridControl_FixedHeaderRows

        Friend Sub New(ByVal grid As GridControl)
            MyBase.New(grid)
        End Sub

        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return List(index)
            End Get
        End Property
    End Class

    Public Class GridControl_Groups
        Implements IEnumerable(Of Group)

        Friend ReadOnly List As New List(Of Group)

        Default Public ReadOnly Property Item(ByVal index As Integer) As Group
            Get
                Return List(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Group) Implements IEnumerable(Of Group).GetEnumerator
            Return New List(Of Group)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The grouping levels: one Group per field the rows are grouped by.</summary>
    Public Class GridControl_GroupTemplates
        Inherits GridControl_Groups

        Private ReadOnly m_grid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Public Sub Add(ByVal group As Group)
            group.m_grid = m_grid
            List.Add(group)
            m_grid.GroupingChanged()
        End Sub

        Public Sub Clear()
            List.Clear()
            m_grid.GroupingChanged()
        End Sub

        Public Sub Remove(ByVal group As Group)
            If List.Remove(group) Then m_grid.GroupingChanged()
        End Sub
    End Class

    Public Class GridControl_SelectedRows
        Implements IEnumerable(Of DataRow)

        Private ReadOnly m_grid As GridControl
        Friend ReadOnly List As New List(Of DataRow)

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As DataRow
            Get
                Return List(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Sub Add(ByVal row As Object)
            Dim r As DataRow = TryCast(row, DataRow)
            If r Is Nothing OrElse List.Contains(r) OrElse Not r.CanBeSelected Then Return
            List.Add(r)
            r.SetSelectedCore(True)
            m_grid.SelectionChangedCore()
        End Sub

        Friend Sub RemoveRow(ByVal r As DataRow)
            If List.Remove(r) Then
                r.SetSelectedCore(False)
                m_grid.SelectionChangedCore()
            End If
        End Sub

        Public Sub Clear()
            If List.Count = 0 Then Return
            For Each r As DataRow In List
                r.SetSelectedCore(False)
            Next
            List.Clear()
            m_grid.SelectionChangedCore()
        End Sub

        Friend Sub SetAll(ByVal rows As IEnumerable(Of DataRow))
            Dim newList = rows.Where(Function(r) r.CanBeSelected).ToList()
            If newList.SequenceEqual(List) Then Return
            For Each r As DataRow In List
                r.SetSelectedCore(False)
            Next
            List.Clear()
            List.AddRange(newList)
            For Each r As DataRow In List
                r.SetSelectedCore(True)
            Next
            m_grid.SelectionChangedCore()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DataRow) Implements IEnumerable(Of DataRow).GetEnumerator
            Return New List(Of DataRow)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The columns the rows are sorted by, in order of precedence.</summary>
    Public Class GridControl_SortedColumns
        Implements IEnumerable(Of Column)

        Private ReadOnly m_grid As GridControl
        Friend ReadOnly List As New List(Of Column)

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return List(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Sub Add(ByVal column As Object)
            Add(column, True)
        End Sub

        Public Sub Add(ByVal column As Object, ByVal ascending As Boolean)
            Dim c As Column = m_grid.Columns.Find(column)
            If c Is Nothing Then Return
            m_grid.SetColumnSort(c, If(ascending, SortDirection.Ascending, SortDirection.Descending), True)
        End Sub

        Public Sub Clear()
            m_grid.ClearSort()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Column) Implements IEnumerable(Of Column).GetEnumerator
            Return New List(Of Column)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
