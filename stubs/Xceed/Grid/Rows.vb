' Stand-in for Xceed Grid for WinForms, which can't be had here.
' Rows: data rows with their cells, the fixed header/footer rows, row selectors and groups.

Namespace Xceed.Grid

    Public Class Row
        Inherits VisualGridElement

        Public Property AutoHeightMode As AutoHeightMode = AutoHeightMode.None
        Public Property CanBeCurrent As Boolean = True
        Public Property Height As Integer = 18
        Public Property HorizontalAlignment As Object = Xceed.Grid.HorizontalAlignment.Default
        Public Property MaxHeight As Integer
        Public Property MinHeight As Integer
        Public Property WordWrap As Boolean

        Public Sub BringIntoView()
            If m_grid IsNot Nothing Then m_grid.BringIntoView(Me, Nothing)
        End Sub

        ''' <summary>The group the row sits in: the grid's own rows (fixed header and footer rows) sit in the grid itself.</summary>
        Public ReadOnly Property ParentGroup As GroupBase
            Get
                ' Every row that is in a grid gives the root grid here, even a data row inside a
                ' group. In Xceed Grid, a row's ParentGroup is the group that holds it.
                If m_grid Is Nothing Then Return Nothing
                Return m_grid.RootGrid
            End Get
        End Property

        ''' <summary>Takes the row out of the grid (data rows, header or footer rows).</summary>
        Public Sub Remove()
            If m_grid IsNot Nothing Then m_grid.RemoveRow(Me)
        End Sub

        Friend Overridable Function DisplayText() As String
            Return ""
        End Function
    End Class

    ''' <summary>A row holding one cell per column of its grid.</summary>
    Public Class CellRow
        Inherits Row

        Private ReadOnly m_cells As New Dictionary(Of Column, Cell)
        Private m_selected As Boolean
        Friend m_owner As GridControl

        Friend ReadOnly Property OwnerGrid As GridControl
            Get
                Return If(m_grid, m_owner)
            End Get
        End Property

        Friend Overrides Sub CopyTemplate(ByVal src As GridElement)
            MyBase.CopyTemplate(src)
            Dim t As CellRow = TryCast(src, CellRow)
            If t Is Nothing Then Return
            CellValueChangedEvent = t.CellValueChangedEvent
            EditEndedEvent = t.EditEndedEvent
            EndingEditEvent = t.EndingEditEvent
            FitHeightToEditors = t.FitHeightToEditors
            For Each kv In t.m_cells
                CellFor(kv.Key).CopyTemplate(kv.Value)
            Next
        End Sub

        Public Event CellValueChanged As EventHandler
        Public Event EditEnded As EventHandler
        Public Event EndingEdit As System.ComponentModel.CancelEventHandler

        Public Property FitHeightToEditors As Boolean

        Public ReadOnly Property Cells As CellRow_Cells
            Get
                Return New CellRow_Cells(Me)
            End Get
        End Property

        Protected Overridable Function CreateCell(ByVal parentColumn As Column) As Cell
            Return New DataCell(parentColumn)
        End Function

        Friend Function CellFor(ByVal col As Column) As Cell
            If col Is Nothing Then Return Nothing
            Dim c As Cell = Nothing
            If Not m_cells.TryGetValue(col, c) Then
                c = CreateCell(col)
                c.m_row = Me
                c.m_column = col
                m_cells(col) = c
            End If
            Return c
        End Function

        Friend Function Columns() As List(Of Column)
            If OwnerGrid Is Nothing Then Return New List(Of Column)()
            Return OwnerGrid.Columns.List
        End Function

        Friend Overridable Sub OnCellValueChanged(ByVal c As Cell)
            RaiseEvent CellValueChanged(Me, EventArgs.Empty)
            If m_grid IsNot Nothing Then m_grid.OnCellValueChangedCore(c)
        End Sub

        Public ReadOnly Property IsBeingEdited As Boolean
            Get
                If TypeOf Me Is DataRow AndAlso DirectCast(Me, DataRow).IsInEdit Then Return True
                Return m_grid IsNot Nothing AndAlso m_grid.EditedCell IsNot Nothing AndAlso m_grid.EditedCell.m_row Is Me
            End Get
        End Property

        Public Property IsSelected As Boolean
            Get
                Return m_selected
            End Get
            Set(ByVal value As Boolean)
                If m_grid IsNot Nothing AndAlso TypeOf Me Is DataRow Then
                    If value Then m_grid.SelectedRows.Add(Me) Else m_grid.SelectedRows.RemoveRow(DirectCast(Me, DataRow))
                Else
                    m_selected = value
                End If
            End Set
        End Property

        Friend Sub SetSelectedCore(ByVal value As Boolean)
            m_selected = value
        End Sub

        ''' <summary>Commits the row: any cell being edited is committed, then EditEnded is raised.</summary>
        Public Overridable Sub EndEdit()
            If Not EditOpen() Then Return
            TakeTemplateHandlers()
            Dim e As New System.ComponentModel.CancelEventArgs()
            RaiseEvent EndingEdit(Me, e)
            ' A CancelEdit called from EndingEdit has ended the edit: nothing is left to commit.
            If Not EditOpen() Then Return
            ' A refused data row raises ValidationError, whose CancelEdit drops the row's changes.
            If e.Cancel Then
                If TypeOf Me Is DataRow Then DirectCast(Me, DataRow).RaiseValidationError(Nothing)
                Return
            End If
            If m_grid IsNot Nothing AndAlso m_grid.EditedCell IsNot Nothing AndAlso m_grid.EditedCell.m_row Is Me Then m_grid.EndCellEdit(True)
            OnEndEditCore()
            RaiseEvent EditEnded(Me, EventArgs.Empty)
        End Sub

        Friend Overridable Sub OnEndEditCore()
            If m_grid IsNot Nothing Then m_grid.Repaint()
        End Sub

        ''' <summary>Whether EndEdit has an edit to end (an insertion row only while it is being edited).</summary>
        Friend Overridable Function EditOpen() As Boolean
            Return True
        End Function

        ''' <summary>A data row also raises the handlers added to its grid's DataRowTemplate after the row was made.</summary>
        Friend Overridable Sub TakeTemplateHandlers()
            Dim t As CellRow = If(TypeOf Me Is DataRow AndAlso m_grid IsNot Nothing, m_grid.DataRowTemplate, Nothing)
            If t Is Nothing OrElse t Is Me Then Return
            EndingEditEvent = WithTemplate(EndingEditEvent, t.EndingEditEvent)
            EditEndedEvent = WithTemplate(EditEndedEvent, t.EditEndedEvent)
        End Sub

        Friend Shared Function WithTemplate(Of T As Class)(ByVal own As T, ByVal template As T) As T
            Dim d = TryCast(own, [Delegate])
            If template Is Nothing Then Return own
            For Each h In DirectCast(CObj(template), [Delegate]).GetInvocationList()
                If d Is Nothing OrElse Array.IndexOf(d.GetInvocationList(), h) < 0 Then d = [Delegate].Combine(d, h)
            Next
            Return DirectCast(CObj(d), T)
        End Function
    End Class

    ''' <summary>The cells of a row, by column index or field name.</summary>
    Public Class CellRow_Cells
        Implements IEnumerable(Of Cell)

        Private ReadOnly m_row As CellRow

        Friend Sub New(ByVal row As CellRow)
            m_row = row
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Cell
            Get
                If m_row.OwnerGrid Is Nothing Then Return Nothing
                Dim col As Column = m_row.OwnerGrid.Columns.Find(index)
                Return m_row.CellFor(col)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_row.Columns().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Cell) Implements IEnumerable(Of Cell).GetEnumerator
            Return m_row.Columns().Select(Function(c) m_row.CellFor(c)).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A row of data.</summary>
    Public Class DataRow
        Inherits CellRow
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly m_selector As RowSelector
        Private m_editing As Boolean
        Private m_saved As Dictionary(Of Column, Object)

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Public Sub New(ByVal rowSelector As RowSelector)
            m_selector = If(rowSelector, New RowSelector())
        End Sub

        Public Event BeginningEdit As System.ComponentModel.CancelEventHandler
        Public Event DoubleClick As EventHandler
        Public Event EditBegun As EventHandler
        Public Event EditCanceled As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event MouseEnter As MouseEventHandler
        Public Event ValidationError As EventHandler(Of RowValidationErrorEventArgs)

        Friend Sub RaiseDoubleClick()
            RaiseEvent DoubleClick(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseKeyDown(ByVal e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Friend Sub RaiseMouseEnter(ByVal e As MouseEventArgs)
            RaiseEvent MouseEnter(Me, e)
        End Sub

        Public Property CanBeSelected As Boolean = True
        Private m_font As Font
        ''' <summary>The row's own font, or its grid's while none is set (a template's, its owner's).</summary>
        Public Property Font As Font
            Get
                If m_font IsNot Nothing Then Return m_font
                If OwnerGrid IsNot Nothing Then Return OwnerGrid.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property
        Public Property OverrideUIStyle As Boolean
        Public Property ShowFixedColumnSplitter As ShowFixedColumnSplitter
        Public Property Trimming As StringTrimming = StringTrimming.Character
        Public Property VerticalAlignment As VerticalAlignment

        Public ReadOnly Property RowSelector As RowSelector
            Get
                If m_grid Is Nothing Then Return m_selector
                Return m_selector.InstanceFor(Me)
            End Get
        End Property

        Friend ReadOnly Property TemplateSelector As RowSelector
            Get
                Return m_selector
            End Get
        End Property

        Public ReadOnly Property GridControl As GridControl
            Get
                Return m_grid
            End Get
        End Property

        Public ReadOnly Property ParentGrid As GridControl
            Get
                Return m_grid
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If m_grid Is Nothing Then Return -1
                Return m_grid.DataRows.IndexOf(Me)
            End Get
        End Property

        Public ReadOnly Property IsCurrent As Boolean
            Get
                Return m_grid IsNot Nothing AndAlso m_grid.CurrentRow Is Me
            End Get
        End Property

        Public Sub ResetForeColor()
            ResetForeColorCore()
        End Sub

        Public Sub ResetHeight()
            Height = 18
        End Sub

        Public Function GetFittedHeight(ByVal mode As AutoHeightMode) As Integer
            Dim h As Integer = 0
            Dim f As Font = If(Me.Font, If(m_grid IsNot Nothing, m_grid.Font, Control.DefaultFont))
            For Each c As Cell In Cells
                Dim t As String = c.GetDisplayText()
                If mode = AutoHeightMode.None Then t = t.Split(ControlChars.Lf)(0)
                h = Math.Max(h, TextRenderer.MeasureText(If(t = "", " ", t), f).Height + 4)
            Next
            If MaxHeight > 0 Then h = Math.Min(h, MaxHeight)
            Return Math.Max(h, MinHeight)
        End Function

        ''' <summary>Starts an edit of the row: its values are kept so that CancelEdit can restore them.</summary>
        Public Sub BeginEdit()
            If m_editing Then Return
            TakeTemplateHandlers()
            Dim e As New System.ComponentModel.CancelEventArgs()
            RaiseEvent BeginningEdit(Me, e)
            If e.Cancel Then Return
            m_editing = True
            m_saved = New Dictionary(Of Column, Object)
            For Each col As Column In Columns()
                m_saved(col) = CellFor(col).Value
            Next
            RaiseEvent EditBegun(Me, EventArgs.Empty)
        End Sub

        Public Sub CancelEdit()
            If m_grid IsNot Nothing AndAlso m_grid.EditedCell IsNot Nothing AndAlso m_grid.EditedCell.m_row Is Me Then m_grid.EndCellEdit(False)
            If m_saved IsNot Nothing Then
                For Each kv In m_saved
                    CellFor(kv.Key).SetValueSilently(kv.Value)
                Next
            End If
            m_saved = Nothing
            m_editing = False
            RaiseEvent EditCanceled(Me, EventArgs.Empty)
            If m_grid IsNot Nothing Then m_grid.Repaint()
        End Sub

        Friend Overrides Sub OnEndEditCore()
            m_editing = False
            m_saved = Nothing
            If m_grid IsNot Nothing Then m_grid.DataChanged(False)
        End Sub

        Friend ReadOnly Property IsInEdit As Boolean
            Get
                Return m_editing
            End Get
        End Property

        Friend Overrides Sub TakeTemplateHandlers()
            MyBase.TakeTemplateHandlers()
            Dim t = If(m_grid IsNot Nothing, m_grid.DataRowTemplate, Nothing)
            If t Is Nothing OrElse t Is Me Then Return
            EditBegunEvent = WithTemplate(EditBegunEvent, t.EditBegunEvent)
            EditCanceledEvent = WithTemplate(EditCanceledEvent, t.EditCanceledEvent)
            ValidationErrorEvent = WithTemplate(ValidationErrorEvent, t.ValidationErrorEvent)
        End Sub

        Friend Sub RaiseValidationError(ByVal ex As Exception)
            Dim e As New RowValidationErrorEventArgs(ex)
            RaiseEvent ValidationError(Me, e)
            If e.CancelEdit Then CancelEdit()
        End Sub

        Friend Overrides Sub CopyTemplate(ByVal src As GridElement)
            MyBase.CopyTemplate(src)
            Dim t As DataRow = TryCast(src, DataRow)
            If t Is Nothing Then Return
            BeginningEditEvent = t.BeginningEditEvent
            DoubleClickEvent = t.DoubleClickEvent
            EditBegunEvent = t.EditBegunEvent
            EditCanceledEvent = t.EditCanceledEvent
            KeyDownEvent = t.KeyDownEvent
            MouseEnterEvent = t.MouseEnterEvent
            ValidationErrorEvent = t.ValidationErrorEvent
            m_font = t.m_font
            Height = t.Height
            MinHeight = t.MinHeight
            MaxHeight = t.MaxHeight
            AutoHeightMode = t.AutoHeightMode
            CanBeSelected = t.CanBeSelected
            CanBeCurrent = t.CanBeCurrent
            Trimming = t.Trimming
            VerticalAlignment = t.VerticalAlignment
            HorizontalAlignment = t.HorizontalAlignment
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The row of column titles: clicking a title sorts by that column.</summary>
    Public Class ColumnManagerRow
        Inherits CellRow
        Implements System.ComponentModel.ISupportInitialize

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseDoubleClick()
            RaiseEvent DoubleClick(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseMouseEnter()
            RaiseEvent MouseEnter(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseMouseLeave()
            RaiseEvent MouseLeave(Me, EventArgs.Empty)
        End Sub

        Public Property AllowColumnReorder As Boolean = True
        Public Property AllowColumnResize As Boolean = True
        Public Property AllowSort As Boolean = True
        Private m_font As Font
        ''' <summary>The row's own font, or its grid's while none is set.</summary>
        Public Property Font As Font
            Get
                If m_font IsNot Nothing Then Return m_font
                If m_grid IsNot Nothing Then Return m_grid.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property
        Public Property ShowFixedColumnSplitter As ShowFixedColumnSplitter

        Protected Overrides Function CreateCell(ByVal parentColumn As Column) As Cell
            Return New ColumnManagerCell(parentColumn)
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The row where the user types a new data row; EndEdit adds it to the grid.</summary>
    Public Class InsertionRow
        Inherits CellRow
        Implements System.ComponentModel.ISupportInitialize

        Public Event EditBegun As EventHandler
        Public Event EditCanceled As EventHandler

        Public Property Trimming As StringTrimming = StringTrimming.Character
        Public Property VerticalAlignment As VerticalAlignment

        Private m_begun As Boolean

        Protected Overrides Function CreateCell(ByVal parentColumn As Column) As Cell
            Return New InsertionCell(parentColumn)
        End Function

        Friend Sub NoteEditBegun()
            If m_begun Then Return
            m_begun = True
            RaiseEvent EditBegun(Me, EventArgs.Empty)
        End Sub

        Friend Overrides Function EditOpen() As Boolean
            Return m_begun
        End Function

        Friend Overrides Sub OnEndEditCore()
            If m_grid Is Nothing Then Return
            Dim any As Boolean = False
            For Each c As Cell In Cells
                If c.Value IsNot Nothing AndAlso Not Object.Equals(c.Value, DirectCast(c, InsertionCell).IdleValue) Then any = True
            Next
            If any Then m_grid.InsertFrom(Me)
            ResetCells()
            m_begun = False
        End Sub

        Public Sub CancelEdit()
            If m_grid IsNot Nothing AndAlso m_grid.EditedCell IsNot Nothing AndAlso m_grid.EditedCell.m_row Is Me Then m_grid.EndCellEdit(False)
            ResetCells()
            m_begun = False
            RaiseEvent EditCanceled(Me, EventArgs.Empty)
        End Sub

        Private Sub ResetCells()
            For Each c As Cell In Cells
                c.SetValueSilently(DirectCast(c, InsertionCell).IdleValue)
            Next
            If m_grid IsNot Nothing Then m_grid.Repaint()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ValueRow
        Inherits CellRow
        Public Property AccessibleName As String
        Private m_font As Font

        ''' <summary>Unless set, the font of the grid the row is in.</summary>
        Public Property Font As Font
            Get
                If m_font IsNot Nothing Then Return m_font
                If m_grid IsNot Nothing Then Return m_grid.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property

        Protected Overrides Function CreateCell(ByVal parentColumn As Column) As Cell
            Return New ValueCell(parentColumn)
        End Function
    End Class

    ''' <summary>A row showing one line of text (titles, notes).</summary>
    Public Class TextRow
        Inherits Row

        Private m_text As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            m_text = text
        End Sub

        Public Property AccessibleName As String
        Public Property Font As Font
        Public Property OverrideUIStyle As Boolean
        Public Property VisibleWhenCollapsed As Boolean = True

        Public Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
                If m_grid IsNot Nothing Then m_grid.LayoutChanged()
            End Set
        End Property

        Friend Overrides Function DisplayText() As String
            Return m_text
        End Function
    End Class

    Public Class SpacerRow
        Inherits Row
    End Class

    ''' <summary>The row that shows which columns the grid is grouped by.</summary>
    Public Class GroupByRow
        Inherits Row

        Public Class GroupByCell
            Inherits Cell

            Private ReadOnly m_title As String
            Private ReadOnly m_rect As Rectangle

            Friend Sub New(ByVal title As String, ByVal rect As Rectangle)
                m_title = title
                m_rect = rect
            End Sub

            Public ReadOnly Property Title As String
                Get
                    Return m_title
                End Get
            End Property

            Public ReadOnly Property DisplayRectangle As Rectangle
                Get
                    Return m_rect
                End Get
            End Property
        End Class

        ''' <summary>One cell per grouping level, laid out from the left of the row.</summary>
        Public Function GetCells() As GroupByCell()
            Dim list As New List(Of GroupByCell)
            If m_grid Is Nothing Then Return list.ToArray()
            Dim x As Integer = 4
            For Each g As Group In m_grid.GroupTemplates
                Dim col As Column = m_grid.Columns.Find(g.GroupBy)
                Dim t As String = If(col IsNot Nothing, col.Title, g.GroupBy)
                Dim w As Integer = TextRenderer.MeasureText(t, m_grid.Font).Width + 12
                list.Add(New GroupByCell(t, New Rectangle(x, m_grid.RowTop(Me), w, Height)))
                x += w + 4
            Next
            Return list.ToArray()
        End Function

        Friend Overrides Function DisplayText() As String
            Return String.Join("  >  ", GetCells().Select(Function(c) c.Title))
        End Function
    End Class

    ''' <summary>The header row of a group: shows the group's key and row count.</summary>
    Public Class GroupManagerRow
        Inherits Row

        Friend m_group As Group

        Public Property TitleFormat As String = "%GroupTitle%: %GroupKey% (%DataRowCount% rows)"

        Friend Overrides Function DisplayText() As String
            If m_group Is Nothing Then Return ""
            Return TitleFormat.Replace("%GroupTitle%", m_group.GroupByRowTitle).Replace("%GroupKey%", Convert.ToString(m_group.Key)).Replace("%DataRowCount%", m_group.DataRowCount.ToString())
        End Function
    End Class

    ''' <summary>A footer row of statistics over the data rows (of its group or of the grid).</summary>
    Public Class SummaryRow
        Inherits Row
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly m_cells As New Dictionary(Of String, SummaryCell)(StringComparer.OrdinalIgnoreCase)
        Friend m_group As Group

        Public Property VisibleWhenCollapsed As Boolean = True

        Public Function Cells(ByVal fieldName As String) As SummaryCell
            Dim c As SummaryCell = Nothing
            If Not m_cells.TryGetValue(fieldName, c) Then
                Dim col As Column = If(m_grid IsNot Nothing, m_grid.Columns.Find(fieldName), Nothing)
                If col Is Nothing AndAlso m_group IsNot Nothing AndAlso m_group.m_grid IsNot Nothing Then col = m_group.m_grid.Columns.Find(fieldName)
                c = New SummaryCell(col)
                c.m_row = Me
                m_cells(fieldName) = c
            End If
            Return c
        End Function

        Friend Sub Recompute(ByVal rows As IEnumerable(Of DataRow))
            For Each c As SummaryCell In m_cells.Values
                c.Compute(rows)
            Next
        End Sub

        Friend Overrides Function DisplayText() As String
            Return String.Join("   ", m_cells.Values.Where(Function(c) c.StatFunction <> 0).Select(Function(c) c.FieldName & ": " & c.GetDisplayText()))
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The selector at the left of a row. A template makes one instance per row.</summary>
    Public Class RowSelector
        Inherits VisualGridElement

        Private m_row As Row
        Private m_instances As Dictionary(Of Row, RowSelector)

        Public Sub New()
        End Sub

        Protected Sub New(ByVal template As RowSelector, ByVal parentRow As Row)
            m_row = parentRow
            If template IsNot Nothing Then
                BackColor = template.BackColor
                ForeColor = template.ForeColor
            End If
        End Sub

        Protected Overridable Function CreateInstance(ByVal parentRow As Row) As RowSelector
            Return New RowSelector(Me, parentRow)
        End Function

        Friend Function InstanceFor(ByVal parentRow As Row) As RowSelector
            If m_row Is parentRow Then Return Me
            If m_instances Is Nothing Then m_instances = New Dictionary(Of Row, RowSelector)
            Dim r As RowSelector = Nothing
            If Not m_instances.TryGetValue(parentRow, r) Then
                r = CreateInstance(parentRow)
                r.m_row = parentRow
                r.CopyTemplate(Me)
                m_instances(parentRow) = r
            End If
            Return r
        End Function

        Public ReadOnly Property Row As Row
            Get
                Return m_row
            End Get
        End Property

        Friend m_bounds As RectangleF

        Public ReadOnly Property ClientRectangle As RectangleF
            Get
                Return m_bounds
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If m_row IsNot Nothing AndAlso m_row.m_grid IsNot Nothing Then Return m_row.m_grid.Font
                Return Control.DefaultFont
            End Get
        End Property

        Protected Overridable Sub PaintForeground(ByVal e As GridPaintEventArgs)
            If m_row IsNot Nothing AndAlso m_row.m_grid IsNot Nothing AndAlso m_row.m_grid.CurrentRow Is m_row Then
                Using b As New SolidBrush(If(ForeColor.IsEmpty, Color.Black, ForeColor))
                    e.Graphics.DrawString(ChrW(&H25BA), Font, b, m_bounds)
                End Using
            End If
        End Sub

        Friend Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle)
            m_bounds = bounds
            PaintForeground(New GridPaintEventArgs(g))
        End Sub
    End Class

    Public Class GroupBase
        Inherits GridElement

        Friend ReadOnly m_rows As New List(Of DataRow)

        ''' <summary>The group's data rows in the grid's sort order.</summary>
        Public Function GetSortedDataRows(ByVal recursive As Boolean) As Xceed.Grid.Collections.ReadOnlyDataRowList
            If TypeOf Me Is DetailGrid AndAlso m_grid IsNot Nothing Then Return m_grid.GetSortedDataRows(recursive)
            Return New Xceed.Grid.Collections.ReadOnlyDataRowList(m_grid, m_rows)
        End Function

        Public ReadOnly Property ParentGrid As DetailGrid
            Get
                If TypeOf Me Is DetailGrid Then Return DirectCast(Me, DetailGrid)
                If m_grid IsNot Nothing Then Return m_grid.RootGrid
                Return Nothing
            End Get
        End Property
    End Class

    Public Class DetailGrid
        Inherits GroupBase

        Private ReadOnly m_columns As New List(Of Column)

        Public Sub ApplyStyleSheet(ByVal sheet As StyleSheet)
            If sheet Is Nothing Then Return
            BackColor = sheet.Grid.BackColor
            ForeColor = sheet.Grid.ForeColor
        End Sub

        Public ReadOnly Property Columns As List(Of Column)
            Get
                If m_grid IsNot Nothing Then Return m_grid.Columns.List
                Return m_columns
            End Get
        End Property
    End Class

    ''' <summary>A grouping level (template) or a group of rows sharing one key.</summary>
    Public Class Group
        Inherits GroupBase

        Private ReadOnly m_groupBy As String
        Private m_collapsed As Boolean
        Friend m_key As Object
        Friend ReadOnly m_groups As New List(Of Group)
        Friend ReadOnly m_footerRows As New List(Of Row)
        Friend ReadOnly m_headerRow As New GroupManagerRow()

        Public Sub New(ByVal groupBy As String)
            m_groupBy = groupBy
            m_headerRow.m_group = Me
        End Sub

        Public Sub New()
            Me.New("")
        End Sub

        Public ReadOnly Property GroupBy As String
            Get
                Return m_groupBy
            End Get
        End Property

        Friend ReadOnly Property Key As Object
            Get
                Return m_key
            End Get
        End Property

        Friend ReadOnly Property DataRowCount As Integer
            Get
                Return m_rows.Count
            End Get
        End Property

        Public ReadOnly Property GroupByRowTitle As String
            Get
                If m_grid IsNot Nothing Then
                    Dim col As Column = m_grid.Columns.Find(m_groupBy)
                    If col IsNot Nothing Then Return col.Title
                End If
                Return m_groupBy
            End Get
        End Property

        Public ReadOnly Property Collapsed As Boolean
            Get
                Return m_collapsed
            End Get
        End Property

        Public Sub Collapse()
            m_collapsed = True
            If m_grid IsNot Nothing Then m_grid.LayoutChanged()
        End Sub

        Public Sub Expand()
            m_collapsed = False
            If m_grid IsNot Nothing Then m_grid.LayoutChanged()
        End Sub

        Public ReadOnly Property Groups As Group_Groups
            Get
                Return New Group_Groups(m_groups)
            End Get
        End Property

        Public ReadOnly Property FooterRows As Group_FooterRows
            Get
                Return New Group_FooterRows(Me)
            End Get
        End Property

        ''' <summary>
        ''' Every index gives the group's one manager row in this stub. In Xceed Grid, HeaderRows is
        ''' a list that can hold several header rows.
        ''' </summary>
        Public Function HeaderRows(ByVal index As Integer) As GroupManagerRow
            Return m_headerRow
        End Function
    End Class

    Public Class Group_Groups
        Implements IEnumerable(Of Group)

        Private ReadOnly m_list As List(Of Group)

        Friend Sub New(ByVal list As List(Of Group))
            m_list = list
        End Sub

        Public Function Item(ByVal index As Integer) As Group
            Return m_list(index)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Group) Implements IEnumerable(Of Group).GetEnumerator
            Return m_list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class Group_FooterRows
        Implements IEnumerable(Of Row)

        Private ReadOnly m_group As Group

        Friend Sub New(ByVal group As Group)
            m_group = group
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Object) As Row
            Get
                Return m_group.m_footerRows(CInt(index))
            End Get
        End Property

        Public Sub Add(ByVal row As Object)
            Dim r As Row = DirectCast(row, Row)
            If TypeOf r Is SummaryRow Then DirectCast(r, SummaryRow).m_group = m_group
            r.m_grid = m_group.m_grid
            m_group.m_footerRows.Add(r)
            If m_group.m_grid IsNot Nothing Then m_group.m_grid.LayoutChanged()
        End Sub

        Public Sub Clear()
            m_group.m_footerRows.Clear()
            If m_group.m_grid IsNot Nothing Then m_group.m_grid.LayoutChanged()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_group.m_footerRows.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return m_group.m_footerRows.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_group.m_footerRows.GetEnumerator()
        End Function
    End Class

End Namespace
