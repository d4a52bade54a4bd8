' Stand-in for Xceed Grid for WinForms, which can't be had here.
' The grid's elements: panes, columns, cells and their styles.

Namespace Xceed.Grid

    ''' <summary>Base of every grid element: it can be shown or hidden.</summary>
    Public Class RowSelectorPane
        Private m_visible As Boolean = True
        Friend m_grid As GridControl

        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                If m_visible = value Then Return
                m_visible = value
                OnVisibleChangedCore()
            End Set
        End Property

        Friend Overridable Sub OnVisibleChangedCore()
            If m_grid IsNot Nothing Then m_grid.LayoutChanged()
        End Sub
    End Class

    Public Class GridElement
        Inherits RowSelectorPane

        Private m_backColor As Color = Color.Empty
        Private m_foreColor As Color = Color.Empty

        Public Event VisibleChanged As EventHandler

        Friend Overrides Sub OnVisibleChangedCore()
            MyBase.OnVisibleChangedCore()
            RaiseEvent VisibleChanged(Me, EventArgs.Empty)
        End Sub

        Public Property AllowRowResize As Boolean = True

        Private m_readOnly As Boolean
        Friend m_readOnlySet As Boolean
        ''' <summary>Set (True or False) on a cell, row or column, it holds there over the grid's own ReadOnly.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return m_readOnly
            End Get
            Set(ByVal value As Boolean)
                m_readOnly = value
                m_readOnlySet = True
            End Set
        End Property
        Public Property Tag As Object
        Public Overridable Property Width As Integer = 100

        Public Property BackColor As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
                If m_grid IsNot Nothing Then m_grid.Repaint()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return m_foreColor
            End Get
            Set(ByVal value As Color)
                m_foreColor = value
                If m_grid IsNot Nothing Then m_grid.Repaint()
            End Set
        End Property

        Public Sub ResetBackColor()
            BackColor = Color.Empty
        End Sub

        Friend Sub ResetForeColorCore()
            ForeColor = Color.Empty
        End Sub

        ''' <summary>Takes the look and the event handlers of a template element (DataRowTemplate and its cells).</summary>
        Friend Overridable Sub CopyTemplate(ByVal src As GridElement)
            m_backColor = src.m_backColor
            m_foreColor = src.m_foreColor
            m_readOnly = src.m_readOnly
            m_readOnlySet = src.m_readOnlySet
            VisibleChangedEvent = src.VisibleChangedEvent
        End Sub
    End Class

    Public Class GridElementStyle
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
    End Class

    Public Class VisualGridElementStyle
        Inherits GridElementStyle
    End Class

    Public Class VisualGridElement
        Inherits GridElement

        Private ReadOnly m_hot As New GridElementStyle()

        Public Property BackgroundImage As Image
        Public Property BackgroundImageAlignment As ContentAlignment = ContentAlignment.MiddleCenter

        Public ReadOnly Property HotVisualStyle As GridElementStyle
            Get
                Return m_hot
            End Get
        End Property

        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler

        Friend Sub RaiseMouseDown(ByVal e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Friend Overrides Sub CopyTemplate(ByVal src As GridElement)
            MyBase.CopyTemplate(src)
            Dim v As VisualGridElement = TryCast(src, VisualGridElement)
            If v Is Nothing Then Return
            MouseDownEvent = v.MouseDownEvent
            MouseUpEvent = v.MouseUpEvent
            BackgroundImage = v.BackgroundImage
            BackgroundImageAlignment = v.BackgroundImageAlignment
        End Sub
        Friend Sub RaiseMouseUp(ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub
    End Class

    ''' <summary>A column of the grid: name, type, title, width, order, sorting and format.</summary>
    Public Class Column
        Inherits GridElement

        Private ReadOnly m_fieldName As String
        Private ReadOnly m_dataType As Type
        Private m_title As String
        Private m_sortDirection As SortDirection = SortDirection.None
        Private m_fixed As Boolean
        Friend m_visibleIndex As Integer = -1

        Public Sub New()
            Me.New("", GetType(Object))
        End Sub

        Public Sub New(ByVal fieldName As String)
            Me.New(fieldName, GetType(Object))
        End Sub

        Public Sub New(ByVal fieldName As String, ByVal dataType As Type)
            m_fieldName = If(fieldName, "")
            m_dataType = If(dataType, GetType(Object))
            m_title = m_fieldName
            ' A column of Boolean values is edited through a check box.
            If m_dataType Is GetType(Boolean) Then CellEditorManager = New Xceed.Grid.Editors.CheckBoxEditor()
        End Sub

        Public Event FixedChanged As EventHandler
        Public Event SortDirectionChanged As EventHandler
        Public Event VisibleIndexChanged As EventHandler

        Public ReadOnly Property FieldName As String
            Get
                Return m_fieldName
            End Get
        End Property

        Public ReadOnly Property DataType As Type
            Get
                Return m_dataType
            End Get
        End Property

        Public ReadOnly Property GridControl As GridControl
            Get
                Return m_grid
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If m_grid Is Nothing Then Return -1
                Return m_grid.Columns.IndexOf(Me)
            End Get
        End Property

        Public Property Title As String
            Get
                Return m_title
            End Get
            Set(ByVal value As String)
                m_title = value
                If m_grid IsNot Nothing Then m_grid.LayoutChanged()
            End Set
        End Property

        Public Property CanBeSorted As Boolean = True
        Public Property CellEditorDisplayConditions As CellEditorDisplayConditions
        Public Property CellEditorManager As Xceed.Grid.Editors.CellEditorManager = New Xceed.Grid.Editors.TextEditor()
        Public Property CellViewerManager As Xceed.Grid.Viewers.CellViewerManager
        Private m_font As Font
        ''' <summary>The column's own font, or its grid's while none is set.</summary>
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
        Public Property FormatProvider As System.Globalization.DateTimeFormatInfo
        Public Property FormatSpecifier As String = ""
        Public Property HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Default
        Public Property MinWidth As Integer
        Public Property NullText As String = ""
        Public Property Trimming As StringTrimming = StringTrimming.Character
        Public Property WordWrap As Boolean

        Public Overrides Property Width As Integer
            Get
                Return MyBase.Width
            End Get
            Set(ByVal value As Integer)
                MyBase.Width = Math.Max(value, MinWidth)
                If m_grid IsNot Nothing Then m_grid.LayoutChanged()
            End Set
        End Property

        Public Property Fixed As Boolean
            Get
                Return m_fixed
            End Get
            Set(ByVal value As Boolean)
                If m_fixed = value Then Return
                m_fixed = value
                If m_grid IsNot Nothing Then m_grid.LayoutChanged()
                RaiseEvent FixedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub ResetFormatSpecifier()
            FormatSpecifier = ""
        End Sub

        ''' <summary>Ascending/Descending puts the column into the grid's sort; None takes it out.</summary>
        Public Property SortDirection As SortDirection
            Get
                Return m_sortDirection
            End Get
            Set(ByVal value As SortDirection)
                If m_grid IsNot Nothing Then
                    m_grid.SetColumnSort(Me, value, False)
                Else
                    SetSortDirectionCore(value)
                End If
            End Set
        End Property

        Friend Sub SetSortDirectionCore(ByVal value As SortDirection)
            If m_sortDirection = value Then Return
            m_sortDirection = value
            RaiseEvent SortDirectionChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Position among all the columns in display order.</summary>
        Public Property VisibleIndex As Integer
            Get
                If m_grid Is Nothing Then Return m_visibleIndex
                Return m_grid.Columns.DisplayOrder.IndexOf(Me)
            End Get
            Set(ByVal value As Integer)
                If m_grid Is Nothing Then
                    m_visibleIndex = value
                Else
                    m_grid.Columns.MoveTo(Me, value)
                End If
            End Set
        End Property

        Friend Sub RaiseVisibleIndexChanged()
            RaiseEvent VisibleIndexChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Position among the visible columns; -1 when hidden.</summary>
        Public ReadOnly Property DisplayableIndex As Integer
            Get
                If m_grid Is Nothing OrElse Not Visible Then Return -1
                Return m_grid.Columns.Displayable.IndexOf(Me)
            End Get
        End Property

        ''' <summary>Width that fits the title and every data cell's text.</summary>
        Public ReadOnly Property GetFittedWidth As Integer
            Get
                Dim f As Font = If(Me.Font, If(m_grid IsNot Nothing, m_grid.Font, Control.DefaultFont))
                Dim w As Integer = TextRenderer.MeasureText(If(m_title, ""), f).Width + 16
                If m_grid IsNot Nothing Then
                    For Each r As DataRow In m_grid.DataRows
                        w = Math.Max(w, r.Cells(Me.Index).GetFittedWidth)
                    Next
                End If
                Return w
            End Get
        End Property

        Public Sub BringIntoView()
            If m_grid IsNot Nothing Then m_grid.BringIntoView(Nothing, Me)
        End Sub

        Friend Function Format(ByVal value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return NullText
            If TypeOf value Is IFormattable AndAlso Not String.IsNullOrEmpty(FormatSpecifier) Then
                Try
                    Return DirectCast(value, IFormattable).ToString(FormatSpecifier, FormatProvider)
                Catch ex As FormatException
                End Try
            End If
            If TypeOf value Is Date AndAlso FormatProvider IsNot Nothing Then Return DirectCast(value, Date).ToString(FormatProvider)
            Return Convert.ToString(value)
        End Function

        Friend Function Coerce(ByVal value As Object) As Object
            If value Is Nothing OrElse value Is DBNull.Value Then Return value
            If m_dataType Is GetType(Object) OrElse m_dataType.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso DirectCast(value, String) = "" AndAlso m_dataType IsNot GetType(String) Then Return Nothing
            Try
                If TypeOf value Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(m_dataType) Then
                    Return Convert.ChangeType(value, m_dataType, System.Globalization.CultureInfo.CurrentCulture)
                End If
            Catch ex As Exception
            End Try
            Return value
        End Function
    End Class

    ''' <summary>One cell of a row: holds its value, its editor and its look.</summary>
    Public Class Cell
        Inherits VisualGridElement

        Friend m_row As Row
        Friend m_column As Column
        Private m_value As Object
        Private m_nullText As String
        Private m_editorManager As Xceed.Grid.Editors.CellEditorManager

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal parentColumn As Column)
            m_column = parentColumn
        End Sub

        Public Event Click As EventHandler
        Public Event DoubleClick As MouseEventHandler
        Public Event MouseEnter As EventHandler
        Public Event MouseLeave As EventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event ValueChanged As EventHandler

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseDoubleClick(ByVal e As MouseEventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
        Friend Sub RaiseMouseEnter()
            RaiseEvent MouseEnter(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseMouseLeave()
            RaiseEvent MouseLeave(Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseMouseMove(ByVal e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub

        Public Property Value As Object
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                If m_column IsNot Nothing Then value = m_column.Coerce(value)
                If Object.Equals(m_value, value) Then Return
                m_value = value
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
                Dim cr As CellRow = TryCast(m_row, CellRow)
                If cr IsNot Nothing Then cr.OnCellValueChanged(Me)
            End Set
        End Property

        Friend Sub SetValueSilently(ByVal value As Object)
            m_value = value
        End Sub

        Friend Overrides Sub CopyTemplate(ByVal src As GridElement)
            MyBase.CopyTemplate(src)
            Dim c As Cell = TryCast(src, Cell)
            If c Is Nothing Then Return
            ClickEvent = c.ClickEvent
            DoubleClickEvent = c.DoubleClickEvent
            MouseEnterEvent = c.MouseEnterEvent
            MouseLeaveEvent = c.MouseLeaveEvent
            MouseMoveEvent = c.MouseMoveEvent
            ValueChangedEvent = c.ValueChangedEvent
            m_editorManager = c.m_editorManager
            m_nullText = c.m_nullText
            Font = c.Font
            CanBeCurrent = c.CanBeCurrent
            CellViewerManager = c.CellViewerManager
        End Sub

        Public Property CanBeCurrent As Boolean = True
        Public Property ErrorDescription As String = ""
        Private m_font As Font
        ''' <summary>The cell's own font; else, as the grid shows it, its data row's or its grid's.</summary>
        Public Property Font As Font
            Get
                If m_font IsNot Nothing Then Return m_font
                Dim dr As DataRow = TryCast(m_row, DataRow)
                If dr IsNot Nothing AndAlso dr.Font IsNot Nothing Then Return dr.Font
                If m_row IsNot Nothing AndAlso m_row.m_grid IsNot Nothing Then Return m_row.m_grid.Font
                Return Control.DefaultFont
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property
        Public Property CellViewerManager As Xceed.Grid.Viewers.CellViewerManager

        Public Property CellEditorManager As Xceed.Grid.Editors.CellEditorManager
            Get
                If m_editorManager IsNot Nothing Then Return m_editorManager
                Dim d As Xceed.Grid.Editors.CellEditorManager = DefaultEditorManager()
                If d IsNot Nothing Then Return d
                If m_column IsNot Nothing Then Return m_column.CellEditorManager
                Return Nothing
            End Get
            Set(ByVal value As Xceed.Grid.Editors.CellEditorManager)
                m_editorManager = value
            End Set
        End Property

        Friend Overridable Function DefaultEditorManager() As Xceed.Grid.Editors.CellEditorManager
            Return Nothing
        End Function

        Public Sub ResetCellEditorManager()
            m_editorManager = Nothing
        End Sub

        Public Sub ResetErrorDescription()
            ErrorDescription = ""
        End Sub

        Public Sub ResetForeColor()
            ResetForeColorCore()
        End Sub

        Public Sub ResetBackgroundImage()
            BackgroundImage = Nothing
        End Sub

        Public Property NullText As String
            Get
                If m_nullText IsNot Nothing Then Return m_nullText
                If m_column IsNot Nothing Then Return m_column.NullText
                Return ""
            End Get
            Set(ByVal value As String)
                m_nullText = value
            End Set
        End Property

        Public ReadOnly Property ParentColumn As Column
            Get
                Return m_column
            End Get
        End Property

        Public ReadOnly Property ParentRow As Row
            Get
                Return m_row
            End Get
        End Property

        Public ReadOnly Property GridControl As GridControl
            Get
                If m_row IsNot Nothing AndAlso m_row.m_grid IsNot Nothing Then Return m_row.m_grid
                If m_column IsNot Nothing Then Return m_column.GridControl
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ParentGrid As Object
            Get
                Return GridControl
            End Get
        End Property

        Public ReadOnly Property FieldName As String
            Get
                If m_column Is Nothing Then Return ""
                Return m_column.FieldName
            End Get
        End Property

        Public ReadOnly Property IsBackColorAmbient As Boolean
            Get
                Return BackColor.IsEmpty
            End Get
        End Property

        Public ReadOnly Property IsForeColorAmbient As Boolean
            Get
                Return ForeColor.IsEmpty
            End Get
        End Property

        Public ReadOnly Property IsCurrent As Boolean
            Get
                Dim g As GridControl = GridControl
                Return g IsNot Nothing AndAlso g.CurrentCell Is Me
            End Get
        End Property

        Public ReadOnly Property IsBeingEdited As Boolean
            Get
                Dim g As GridControl = GridControl
                Return g IsNot Nothing AndAlso g.EditedCell Is Me
            End Get
        End Property

        ''' <summary>The control that edits the cell while it is being edited, else Nothing.</summary>
        Public ReadOnly Property CellEditorControl As Control
            Get
                Dim g As GridControl = GridControl
                If g Is Nothing OrElse g.EditedCell IsNot Me Then Return Nothing
                Return g.EditorControl
            End Get
        End Property

        Public Function GetDisplayText() As String
            If m_column Is Nothing Then
                If m_value Is Nothing OrElse m_value Is DBNull.Value Then Return NullText
                Return Convert.ToString(m_value)
            End If
            If m_value Is Nothing OrElse m_value Is DBNull.Value Then Return NullText
            Return m_column.Format(m_value)
        End Function

        Public ReadOnly Property GetFittedWidth As Integer
            Get
                Dim f As Font = If(Me.Font, If(GridControl IsNot Nothing, GridControl.Font, Control.DefaultFont))
                Return TextRenderer.MeasureText(GetDisplayText(), f).Width + 8
            End Get
        End Property

        Public Sub BringIntoView()
            Dim g As GridControl = GridControl
            If g IsNot Nothing Then g.BringIntoView(m_row, m_column)
        End Sub

        Public Sub EnterEdit()
            Dim g As GridControl = GridControl
            If g IsNot Nothing Then g.BeginCellEdit(Me)
        End Sub

        Public Sub LeaveEdit(ByVal commit As Boolean)
            Dim g As GridControl = GridControl
            If g IsNot Nothing AndAlso g.EditedCell Is Me Then g.EndCellEdit(commit)
        End Sub

        Friend Overridable Sub OnLeavingEdit(ByVal e As LeavingEditEventArgs)
        End Sub

        Friend Overridable Sub OnEditLeftCore(ByVal e As EditLeftEventArgs)
        End Sub

        Friend Function IsEditable() As Boolean
            If [ReadOnly] Then Return False
            If m_column IsNot Nothing AndAlso m_column.ReadOnly Then Return False
            If m_row IsNot Nothing AndAlso m_row.ReadOnly Then Return False
            Dim g As GridControl = GridControl
            ' A read-only grid's data cells are read-only unless the cell, its row or its column was set otherwise.
            Dim setHere As Boolean = m_readOnlySet OrElse (m_column IsNot Nothing AndAlso m_column.m_readOnlySet) OrElse (m_row IsNot Nothing AndAlso m_row.m_readOnlySet)
            If g IsNot Nothing AndAlso g.ReadOnly AndAlso TypeOf m_row Is DataRow AndAlso Not setHere Then Return False
            Return True
        End Function
    End Class

    Public Class ValueCell
        Inherits Cell

        Public Sub New()
        End Sub

        Public Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub

        Protected Sub New(ByVal template As ValueCell)
            MyBase.New(If(template IsNot Nothing, template.ParentColumn, Nothing))
        End Sub

        Protected Overridable Function CreateInstance() As Cell
            Return New ValueCell(Me)
        End Function

        Protected Overridable ReadOnly Property DefaultCellEditorManager As Xceed.Grid.Editors.CellEditorManager
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable ReadOnly Property DefaultCellViewerManager As Xceed.Grid.Viewers.CellViewerManager
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Always True in this stub, even after CellEditorManager is set on the cell, unlike the
        ''' library, where an "Ambient" property reports whether the value is inherited rather than
        ''' set on the element itself.
        ''' </summary>
        Public Overridable ReadOnly Property IsCellEditorManagerAmbient As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Always True in this stub, whatever CellViewerManager holds, unlike the library, which
        ''' reports False once the cell has its own viewer.
        ''' </summary>
        Public Overridable ReadOnly Property IsCellViewerManagerAmbient As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides Function DefaultEditorManager() As Xceed.Grid.Editors.CellEditorManager
            Return DefaultCellEditorManager
        End Function

        Protected Overridable Sub OnEditLeft(ByVal e As EditLeftEventArgs)
        End Sub

        Friend Overrides Sub OnEditLeftCore(ByVal e As EditLeftEventArgs)
            OnEditLeft(e)
        End Sub
    End Class

    Public Class DataCell
        Inherits ValueCell
        Friend Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub
    End Class

    Public Class ColumnManagerCell
        Inherits Cell
        Friend Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub
    End Class

    Public Class InsertionCell
        Inherits ValueCell

        Friend Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub

        Private m_idleValue As Object

        ''' <summary>The value the cell holds while its insertion row is not being edited.</summary>
        Public Property IdleValue As Object
            Get
                Return m_idleValue
            End Get
            Set(ByVal value As Object)
                m_idleValue = value
                Dim r As InsertionRow = TryCast(m_row, InsertionRow)
                If r Is Nothing OrElse r.EditOpen() Then Return
                SetValueSilently(value)
                If r.m_grid IsNot Nothing Then r.m_grid.Repaint()
            End Set
        End Property

        Public Event LeavingEdit As LeavingEditEventHandler

        Friend Overrides Sub OnLeavingEdit(ByVal e As LeavingEditEventArgs)
            RaiseEvent LeavingEdit(Me, e)
        End Sub
    End Class

    Public Class SummaryCell
        Inherits Cell

        Public Sub New()
        End Sub

        Friend Sub New(ByVal parentColumn As Column)
            MyBase.New(parentColumn)
        End Sub

        Private m_statFunction As Integer
        ''' <summary>The statistic; set in a group's summary row, the value is computed at once over the group's rows.</summary>
        Public Property StatFunction As Integer
            Get
                Return m_statFunction
            End Get
            Set(ByVal value As Integer)
                m_statFunction = value
                Dim sr As SummaryRow = TryCast(m_row, SummaryRow)
                If sr IsNot Nothing AndAlso sr.m_group IsNot Nothing Then Compute(sr.m_group.m_rows)
            End Set
        End Property

        Public ReadOnly Property FormatSpecifier As String
            Get
                If m_column Is Nothing Then Return ""
                Return m_column.FormatSpecifier
            End Get
        End Property

        ''' <summary>Computes the statistic over the data rows of the summary row's group.</summary>
        Friend Sub Compute(ByVal rows As IEnumerable(Of DataRow))
            If m_column Is Nothing Then Return
            Dim n As Integer = 0, sum As Double = 0, mn As Object = Nothing, mx As Object = Nothing
            For Each r As DataRow In rows
                Dim v As Object = r.Cells(m_column.Index).Value
                If v Is Nothing OrElse v Is DBNull.Value Then Continue For
                n += 1
                If IsNumeric(v) Then sum += CDbl(v)
                If mn Is Nothing OrElse Comparer.Default.Compare(v, mn) < 0 Then mn = v
                If mx Is Nothing OrElse Comparer.Default.Compare(v, mx) > 0 Then mx = v
            Next
            Select Case CType(StatFunction, StatFunction)
                Case Xceed.Grid.StatFunction.Sum : SetValueSilently(sum)
                Case Xceed.Grid.StatFunction.Avg : SetValueSilently(If(n = 0, CObj(DBNull.Value), sum / n))
                Case Xceed.Grid.StatFunction.Min : SetValueSilently(mn)
                Case Xceed.Grid.StatFunction.Max : SetValueSilently(mx)
                Case Xceed.Grid.StatFunction.Count : SetValueSilently(n)
            End Select
        End Sub
    End Class

End Namespace
