' Stand-in for Xceed Grid for WinForms, which can't be had here.
' GridControl: holds columns, data rows, fixed rows, groups, the current row/cell and the selection,
' and shows them through a DataGridView (virtual mode) that it owns; the user sorts, selects and edits.

Namespace Xceed.Grid

    <System.ComponentModel.DesignerCategory("Code")>
    Public Class GridControl
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly m_dgv As New GridView()
        Private ReadOnly m_top As New Panel()
        Private ReadOnly m_bottom As New Panel()

        Private ReadOnly m_columns As GridControl_Columns
        Private ReadOnly m_rows As New List(Of DataRow)
        Private ReadOnly m_dataRows As Xceed.Grid.Collections.ReadOnlyDataRowList
        Private ReadOnly m_fixedHeader As GridControl_FixedHeaderRows
        Private ReadOnly m_fixedFooter As GridControl_FixedFooterRows
        Private ReadOnly m_groups As New GridControl_Groups()
        Private ReadOnly m_groupTemplates As GridControl_GroupTemplates
        Private ReadOnly m_selected As GridControl_SelectedRows
        Private ReadOnly m_sorted As GridControl_SortedColumns
        Private ReadOnly m_rowSelectorPane As New GridElement()
        Private ReadOnly m_splitter As New GridElement()
        Private ReadOnly m_sideMargin As New GridElement()
        Private ReadOnly m_root As New DetailGrid()

        Private m_view As New List(Of Row)
        Private m_dirty As Boolean = True
        Private m_flushPending As Boolean
        Private m_initCount As Integer
        Private m_syncing As Boolean

        Private m_currentRow As Row
        Private m_currentColumn As Column
        Private m_template As DataRow = New DataRow()
        Private m_editedCell As Cell
        Private m_editorControl As Control
        Private m_editorManager As Xceed.Grid.Editors.CellEditorManager
        Private ReadOnly m_defaultEditor As New Xceed.Grid.Editors.TextEditor()
        Private m_lastFirstRow As Integer = -1
        Private m_lastFirstCol As Integer = -1
        Private m_hoverCell As Cell
        Private m_alternate As New List(Of VisualGridElementStyle)

        Public Event AddingDataRow As EventHandler(Of AddingDataRowEventArgs)
        Public Event CurrentCellChanged As EventHandler
        Public Event CurrentColumnChanged As EventHandler
        Public Event CurrentRowChanged As EventHandler
        Public Event DataRowsChanged As EventHandler
        Public Event FirstVisibleColumnChanged As EventHandler
        Public Event FirstVisibleRowChanged As EventHandler
        Public Event GridLineBackColorChanged As EventHandler
        Public Event GroupAdded As EventHandler(Of GroupAddedEventArgs)
        Public Event GroupingUpdated As EventHandler
        Public Event SelectedRowsChanged As EventHandler
        Public Event Sorted As EventHandler
        Public Event SortedColumnsChanged As EventHandler

        Public Sub New()
            m_columns = New GridControl_Columns(Me)
            m_dataRows = New Xceed.Grid.Collections.ReadOnlyDataRowList(Me, m_rows, True)
            m_fixedHeader = New GridControl_FixedHeaderRows(Me)
            m_fixedFooter = New GridControl_FixedFooterRows(Me)
            m_groupTemplates = New GridControl_GroupTemplates(Me)
            m_selected = New GridControl_SelectedRows(Me)
            m_sorted = New GridControl_SortedColumns(Me)
            m_rowSelectorPane.m_grid = Me
            m_splitter.m_grid = Me
            m_root.m_grid = Me
            m_template.m_owner = Me

            m_top.Dock = DockStyle.Top
            m_top.Height = 0
            m_bottom.Dock = DockStyle.Bottom
            m_bottom.Height = 0
            With m_dgv
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = True
                .MultiSelect = True
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .RowHeadersWidth = 24
                .BackgroundColor = SystemColors.Window
                .BorderStyle = System.Windows.Forms.BorderStyle.None
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .StandardTab = True
            End With
            m_dgv.RowHeadersDefaultCellStyle.SelectionBackColor = SystemColors.Control
            m_dgv.Owner = Me
            Controls.Add(m_dgv)
            Controls.Add(m_top)
            Controls.Add(m_bottom)

            AddHandler m_dgv.CellValueNeeded, AddressOf Dgv_CellValueNeeded
            AddHandler m_dgv.CellFormatting, AddressOf Dgv_CellFormatting
            AddHandler m_dgv.CellPainting, AddressOf Dgv_CellPainting
            AddHandler m_dgv.CurrentCellChanged, AddressOf Dgv_CurrentCellChanged
            AddHandler m_dgv.SelectionChanged, AddressOf Dgv_SelectionChanged
            AddHandler m_dgv.ColumnHeaderMouseClick, AddressOf Dgv_ColumnHeaderMouseClick
            AddHandler m_dgv.ColumnHeaderMouseDoubleClick, AddressOf Dgv_ColumnHeaderMouseDoubleClick
            AddHandler m_dgv.CellClick, AddressOf Dgv_CellClick
            AddHandler m_dgv.CellMouseDoubleClick, AddressOf Dgv_CellMouseDoubleClick
            AddHandler m_dgv.CellMouseDown, AddressOf Dgv_CellMouseDown
            AddHandler m_dgv.CellMouseUp, AddressOf Dgv_CellMouseUp
            AddHandler m_dgv.CellMouseEnter, AddressOf Dgv_CellMouseEnter
            AddHandler m_dgv.CellMouseLeave, AddressOf Dgv_CellMouseLeave
            AddHandler m_dgv.CellMouseMove, AddressOf Dgv_CellMouseMove
            AddHandler m_dgv.Scroll, AddressOf Dgv_Scroll
            AddHandler m_dgv.RowPostPaint, AddressOf Dgv_RowPostPaint
            AddHandler m_dgv.RowPrePaint, AddressOf Dgv_RowPrePaint
            AddHandler m_dgv.ColumnWidthChanged, AddressOf Dgv_ColumnWidthChanged
            AddHandler m_dgv.ColumnDisplayIndexChanged, AddressOf Dgv_ColumnDisplayIndexChanged
            AddHandler m_dgv.KeyDown, AddressOf Dgv_KeyDown
            AddHandler m_dgv.KeyPress, AddressOf Dgv_KeyPress
            AddHandler m_dgv.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler m_dgv.MouseDown, Sub(s, e) OnMouseDown(ToGrid(e))
            AddHandler m_dgv.MouseUp, Sub(s, e) OnMouseUp(ToGrid(e))
            AddHandler m_dgv.MouseMove, Sub(s, e) OnMouseMove(ToGrid(e))
            AddHandler m_dgv.MouseClick, Sub(s, e) OnMouseClick(ToGrid(e))
            AddHandler m_dgv.MouseDoubleClick, Sub(s, e) OnMouseDoubleClick(ToGrid(e))
            AddHandler m_dgv.Click, Sub(s, e) OnClick(e)
            AddHandler m_dgv.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler m_dgv.MouseEnter, Sub(s, e) OnMouseEnter(e)
            AddHandler m_dgv.MouseLeave, Sub(s, e) OnMouseLeave(e)
            AddHandler m_dgv.Enter, Sub(s, e) OnEnter(e)
            AddHandler m_dgv.Leave, Sub(s, e) OnLeave(e)
            AddHandler m_dgv.GotFocus, Sub(s, e) OnGotFocus(e)
        End Sub

        Private Function ToGrid(ByVal e As MouseEventArgs) As MouseEventArgs
            Return New MouseEventArgs(e.Button, e.Clicks, e.X + m_dgv.Left, e.Y + m_dgv.Top, e.Delta)
        End Function

        ''' <summary>The DataGridView that shows the grid (read-only view of the model).</summary>
        Friend Class GridView
            Inherits DataGridView
            Friend Owner As GridControl

            ' The view has no data binding: a new binding context must not move its current cell.
            Protected Overrides Sub OnBindingContextChanged(ByVal e As EventArgs)
            End Sub
            Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
                If Owner IsNot Nothing AndAlso Owner.m_editedCell IsNot Nothing Then Return False
                Return MyBase.ProcessDialogKey(keyData)
            End Function
            ' A key that the grid's KeyDown took goes no further (the view would take Space on a check box cell as a click).
            Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
                If e.Handled Then Return True
                Return MyBase.ProcessDataGridViewKey(e)
            End Function
        End Class

#Region "Properties"

        Public Property AllowCellNavigation As Boolean = True
        Public Property BackgroundImageAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property ClipCurrentCellSelection As Boolean
        Public Property OverrideUIStyle As Boolean
        Public Property SingleClickEdit As Boolean
        Public Property SuppressRedraw As Boolean
        Public Property Title As String = ""
        Public Property Trimming As StringTrimming = StringTrimming.Character
        Public Property UIStyle As Xceed.UI.UIStyle
        Public Property VerticalAlignment As VerticalAlignment
        Public Property HorizontalAlignment As HorizontalAlignment
        Public Property WordWrap As Boolean
        Public Property ShowFocusRectangle As Boolean = True
        Public Property [ReadOnly] As Boolean

        Public Property ScrollBars As Object
            Get
                Return m_dgv.ScrollBars
            End Get
            Set(ByVal value As Object)
                m_dgv.ScrollBars = CType(CInt(value), System.Windows.Forms.ScrollBars)
            End Set
        End Property

        Public Property BorderStyle As System.Windows.Forms.BorderStyle
            Get
                Return m_dgv.BorderStyle
            End Get
            Set(ByVal value As System.Windows.Forms.BorderStyle)
                m_dgv.BorderStyle = value
            End Set
        End Property

        Public Property GridLineColor As Color
            Get
                Return m_dgv.GridColor
            End Get
            Set(ByVal value As Color)
                If m_dgv.GridColor = value Then Return
                m_dgv.GridColor = value
                RaiseEvent GridLineBackColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private m_selBack As Color = SystemColors.Highlight
        Private m_selFore As Color = SystemColors.HighlightText
        Public Property SelectionBackColor As Color
            Get
                Return m_selBack
            End Get
            Set(ByVal value As Color)
                m_selBack = value
                Repaint()
            End Set
        End Property
        Public Property SelectionForeColor As Color
            Get
                Return m_selFore
            End Get
            Set(ByVal value As Color)
                m_selFore = value
                Repaint()
            End Set
        End Property
        Public Property InactiveSelectionBackColor As Color = SystemColors.InactiveCaption
        Public Property InactiveSelectionForeColor As Color = SystemColors.InactiveCaptionText

        Private m_hideSelection As Boolean = True
        Public Property HideSelection As Boolean
            Get
                Return m_hideSelection
            End Get
            Set(ByVal value As Boolean)
                m_hideSelection = value
                Repaint()
            End Set
        End Property

        Private m_selectionMode As SelectionMode = SelectionMode.MultiExtended
        Public Property SelectionMode As SelectionMode
            Get
                Return m_selectionMode
            End Get
            Set(ByVal value As SelectionMode)
                m_selectionMode = value
                m_dgv.MultiSelect = (value = SelectionMode.MultiExtended OrElse value = SelectionMode.MultiSimple)
                If value = SelectionMode.None Then m_selected.Clear()
            End Set
        End Property

        Public ReadOnly Property Columns As GridControl_Columns
            Get
                Return m_columns
            End Get
        End Property

        Public ReadOnly Property DataRows As Xceed.Grid.Collections.ReadOnlyDataRowList
            Get
                Return m_dataRows
            End Get
        End Property

        Public ReadOnly Property FixedHeaderRows As GridControl_FixedHeaderRows
            Get
                Return m_fixedHeader
            End Get
        End Property

        ''' <summary>
        ''' In this stub HeaderRows returns the same collection as FixedHeaderRows. In Xceed Grid,
        ''' HeaderRows is a separate section whose rows scroll with the data rows, while
        ''' FixedHeaderRows stay in place above them.
        ''' </summary>
        Public ReadOnly Property HeaderRows As GridControl_FixedHeaderRows
            Get
                Return m_fixedHeader
            End Get
        End Property

        Public ReadOnly Property FixedFooterRows As GridControl_FixedFooterRows
            Get
                Return m_fixedFooter
            End Get
        End Property

        ''' <summary>
        ''' In this stub FooterRows returns the same collection as FixedFooterRows. In Xceed Grid,
        ''' FooterRows is a separate section whose rows scroll with the data rows, while
        ''' FixedFooterRows stay in place below them.
        ''' </summary>
        Public ReadOnly Property FooterRows As GridControl_FixedFooterRows
            Get
                Return m_fixedFooter
            End Get
        End Property

        Public ReadOnly Property Groups As GridControl_Groups
            Get
                If m_groupsDirty Then RebuildGroups()
                Return m_groups
            End Get
        End Property

        Public ReadOnly Property GroupTemplates As GridControl_GroupTemplates
            Get
                Return m_groupTemplates
            End Get
        End Property

        Public ReadOnly Property SelectedRows As GridControl_SelectedRows
            Get
                Return m_selected
            End Get
        End Property

        Public ReadOnly Property SortedColumns As GridControl_SortedColumns
            Get
                Return m_sorted
            End Get
        End Property

        Public ReadOnly Property RowSelectorPane As GridElement
            Get
                Return m_rowSelectorPane
            End Get
        End Property

        Public ReadOnly Property FixedColumnSplitter As GridElement
            Get
                Return m_splitter
            End Get
        End Property

        Public ReadOnly Property SideMargin As GridElement
            Get
                Return m_sideMargin
            End Get
        End Property

        Friend ReadOnly Property RootGrid As DetailGrid
            Get
                Return m_root
            End Get
        End Property

        Public Property DataRowTemplate As DataRow
            Get
                Return m_template
            End Get
            Set(ByVal value As DataRow)
                m_template = If(value, New DataRow())
                m_template.m_owner = Me
            End Set
        End Property

        Friend ReadOnly Property EditedCell As Cell
            Get
                Return m_editedCell
            End Get
        End Property

        Friend ReadOnly Property EditorControl As Control
            Get
                Return m_editorControl
            End Get
        End Property

#End Region

#Region "Current row, cell, column"

        Public Property CurrentRow As Row
            Get
                Return m_currentRow
            End Get
            Set(ByVal value As Row)
                SetCurrent(value, m_currentColumn, True)
            End Set
        End Property

        Public Property CurrentColumn As Column
            Get
                Return m_currentColumn
            End Get
            Set(ByVal value As Column)
                SetCurrent(m_currentRow, value, True)
            End Set
        End Property

        Public Property CurrentCell As Cell
            Get
                Dim cr As CellRow = TryCast(m_currentRow, CellRow)
                If cr Is Nothing OrElse m_currentColumn Is Nothing OrElse cr.m_grid IsNot Me Then Return Nothing
                Return cr.CellFor(m_currentColumn)
            End Get
            Set(ByVal value As Cell)
                If value Is Nothing Then
                    SetCurrent(m_currentRow, Nothing, True)
                Else
                    SetCurrent(value.m_row, value.m_column, True)
                End If
            End Set
        End Property

        Private Sub SetCurrent(ByVal row As Row, ByVal col As Column, ByVal moveView As Boolean)
            If col IsNot Nothing AndAlso col.m_grid IsNot Me Then col = Nothing
            If col Is Nothing AndAlso row IsNot Nothing AndAlso m_columns.Displayable.Count > 0 Then col = If(m_currentColumn, m_columns.Displayable(0))
            Dim rowChanged As Boolean = row IsNot m_currentRow
            Dim colChanged As Boolean = col IsNot m_currentColumn
            If Not rowChanged AndAlso Not colChanged Then Return
            If m_editedCell IsNot Nothing Then EndCellEdit(True)
            Dim oldRow As DataRow = TryCast(m_currentRow, DataRow)
            If rowChanged AndAlso oldRow IsNot Nothing AndAlso oldRow.IsInEdit Then oldRow.EndEdit()
            ' Leaving the insertion row commits the new row, as Enter does.
            If rowChanged AndAlso TypeOf m_currentRow Is InsertionRow Then DirectCast(m_currentRow, InsertionRow).EndEdit()
            m_currentRow = row
            m_currentColumn = col
            If moveView Then SyncDgvCurrent()
            If rowChanged Then RaiseEvent CurrentRowChanged(Me, EventArgs.Empty)
            If colChanged Then RaiseEvent CurrentColumnChanged(Me, EventArgs.Empty)
            RaiseEvent CurrentCellChanged(Me, EventArgs.Empty)
            Repaint()
        End Sub

        Private Sub SyncDgvCurrent()
            If m_dirty OrElse m_currentRow Is Nothing Then Return
            Dim ri As Integer = m_view.IndexOf(m_currentRow)
            If ri < 0 Then Return
            Dim ci As Integer = -1
            If m_currentColumn IsNot Nothing Then ci = m_columns.Displayable.IndexOf(m_currentColumn)
            If ci < 0 AndAlso m_dgv.ColumnCount > 0 Then ci = 0
            If ci < 0 Then Return
            m_syncing = True
            Try
                m_dgv.CurrentCell = m_dgv(ci, ri)
            Catch ex As Exception
            Finally
                m_syncing = False
            End Try
        End Sub

        Public Property FirstVisibleRow As DataRow
            Get
                Flush()
                Dim i As Integer = m_dgv.FirstDisplayedScrollingRowIndex
                For k As Integer = Math.Max(i, 0) To m_view.Count - 1
                    If TypeOf m_view(k) Is DataRow Then Return DirectCast(m_view(k), DataRow)
                Next
                Return If(m_rows.Count > 0, m_rows(0), Nothing)
            End Get
            Set(ByVal value As DataRow)
                Flush()
                Dim i As Integer = m_view.IndexOf(value)
                If i >= 0 Then
                    Try
                        m_dgv.FirstDisplayedScrollingRowIndex = i
                    Catch ex As Exception
                    End Try
                End If
                CheckScroll()
            End Set
        End Property

        Public Property FirstVisibleColumn As Column
            Get
                Flush()
                Dim i As Integer = m_dgv.FirstDisplayedScrollingColumnIndex
                Dim d As List(Of Column) = m_columns.Displayable
                If i >= 0 AndAlso i < d.Count Then Return d(i)
                Return If(d.Count > 0, d(0), Nothing)
            End Get
            Set(ByVal value As Column)
                Flush()
                Dim i As Integer = m_columns.Displayable.IndexOf(value)
                If i >= 0 AndAlso Not m_dgv.Columns(i).Frozen Then
                    Try
                        m_dgv.FirstDisplayedScrollingColumnIndex = i
                    Catch ex As Exception
                    End Try
                End If
                CheckScroll()
            End Set
        End Property

        Public Sub Scroll(ByVal direction As ScrollDirection)
            Flush()
            If m_dgv.RowCount = 0 Then Return
            Try
                Select Case direction
                    Case ScrollDirection.Top : m_dgv.FirstDisplayedScrollingRowIndex = 0
                    Case ScrollDirection.Bottom : m_dgv.FirstDisplayedScrollingRowIndex = m_dgv.RowCount - 1
                    Case ScrollDirection.Left : If m_dgv.ColumnCount > 0 Then m_dgv.HorizontalScrollingOffset = 0
                    Case ScrollDirection.Right : m_dgv.HorizontalScrollingOffset = Math.Max(0, m_dgv.Columns.GetColumnsWidth(DataGridViewElementStates.Visible) - m_dgv.DisplayRectangle.Width)
                End Select
            Catch ex As Exception
            End Try
            CheckScroll()
        End Sub

        Friend Sub BringIntoView(ByVal row As Row, ByVal col As Column)
            Flush()
            Try
                If row IsNot Nothing Then
                    Dim ri As Integer = m_view.IndexOf(row)
                    If ri >= 0 AndAlso Not m_dgv.Rows(ri).Displayed Then m_dgv.FirstDisplayedScrollingRowIndex = ri
                End If
                If col IsNot Nothing Then
                    Dim ci As Integer = m_columns.Displayable.IndexOf(col)
                    If ci >= 0 AndAlso Not m_dgv.Columns(ci).Frozen AndAlso Not m_dgv.Columns(ci).Displayed Then m_dgv.FirstDisplayedScrollingColumnIndex = ci
                End If
            Catch ex As Exception
            End Try
            CheckScroll()
        End Sub

        ''' <summary>Top of a text/group-by row shown above or below the data, in grid coordinates.</summary>
        Friend Function RowTop(ByVal row As Row) As Integer
            For Each p As Panel In New Panel() {m_top, m_bottom}
                For Each ctl As Control In p.Controls
                    If ctl.Tag Is row Then Return p.Top + ctl.Top
                Next
            Next
            Return 0
        End Function

#End Region

#Region "Rows, sorting, grouping"

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            m_initCount += 1
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            If m_initCount > 0 Then m_initCount -= 1
            If m_initCount = 0 Then MarkDirty()
        End Sub

        ''' <summary>Removes the data rows and the columns.</summary>
        Public Sub Clear()
            ClearDataRows()
            m_columns.Clear()
        End Sub

        Friend Function AddNewDataRow() As DataRow
            If m_editedCell IsNot Nothing Then EndCellEdit(True)
            Dim r As New DataRow(m_template.TemplateSelector)
            r.m_grid = Me
            r.CopyTemplate(m_template)
            m_rows.Add(r)
            DataChanged(True)
            RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
            Return r
        End Function

        Friend Sub InsertFrom(ByVal ins As InsertionRow)
            Dim r As New DataRow(m_template.TemplateSelector)
            r.m_grid = Me
            r.CopyTemplate(m_template)
            For Each col As Column In m_columns.List
                ' Each value typed into the insertion row is a change of the new row's cell (CellValueChanged).
                r.CellFor(col).Value = ins.CellFor(col).Value
            Next
            RaiseEvent AddingDataRow(Me, New AddingDataRowEventArgs(r))
            m_rows.Add(r)
            DataChanged(True)
            RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub ClearDataRows()
            If m_editedCell IsNot Nothing Then EndCellEdit(False)
            If m_rows.Count = 0 AndAlso m_currentRow Is Nothing Then Return
            For Each r As DataRow In m_rows
                r.m_grid = Nothing
            Next
            m_rows.Clear()
            m_selected.Clear()
            If TypeOf m_currentRow Is DataRow OrElse m_currentRow Is Nothing Then
                m_currentRow = Nothing
                RaiseEvent CurrentRowChanged(Me, EventArgs.Empty)
                RaiseEvent CurrentCellChanged(Me, EventArgs.Empty)
            End If
            DataChanged(True)
            RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub RemoveRow(ByVal row As Row)
            Dim dr As DataRow = TryCast(row, DataRow)
            If dr IsNot Nothing AndAlso m_rows.Contains(dr) Then
                If m_editedCell IsNot Nothing AndAlso m_editedCell.m_row Is dr Then EndCellEdit(False)
                Dim idx As Integer = GetSortedRows().IndexOf(dr)
                m_rows.Remove(dr)
                m_selected.RemoveRow(dr)
                If m_currentRow Is dr Then
                    Dim sorted As List(Of DataRow) = GetSortedRows()
                    m_currentRow = If(sorted.Count = 0, Nothing, sorted(Math.Min(idx, sorted.Count - 1)))
                    RaiseEvent CurrentRowChanged(Me, EventArgs.Empty)
                    RaiseEvent CurrentCellChanged(Me, EventArgs.Empty)
                End If
                dr.m_grid = Nothing
                DataChanged(True)
                RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
            ElseIf m_fixedHeader.List.Contains(row) Then
                m_fixedHeader.Remove(row)
            ElseIf m_fixedFooter.List.Contains(row) Then
                m_fixedFooter.Remove(row)
            End If
        End Sub

        Friend Sub ColumnsChanged()
            LayoutChanged()
        End Sub

        Friend Sub ColumnsCleared()
            If m_editedCell IsNot Nothing Then EndCellEdit(False)
            m_sorted.List.Clear()
            If m_currentColumn IsNot Nothing Then
                m_currentColumn = Nothing
                RaiseEvent CurrentColumnChanged(Me, EventArgs.Empty)
            End If
            LayoutChanged()
        End Sub

        ''' <summary>Data rows in display order: by the group keys, then by the sorted columns.</summary>
        Public Function GetSortedDataRows(ByVal recursive As Object) As Xceed.Grid.Collections.ReadOnlyDataRowList
            ' This stub ignores the recursive argument and returns only this grid's own data rows.
            ' In Xceed Grid, passing true also brings in the data rows of the detail grids.
            Return New Xceed.Grid.Collections.ReadOnlyDataRowList(Me, GetSortedRows())
        End Function

        Private m_sortedCache As List(Of DataRow)

        Friend Function GetSortedRows() As List(Of DataRow)
            If m_sortedCache Is Nothing Then m_sortedCache = ComputeSortedRows()
            Return New List(Of DataRow)(m_sortedCache)
        End Function

        Private Function ComputeSortedRows() As List(Of DataRow)
            Dim keys As New List(Of KeyValuePair(Of Column, Integer))
            For Each g As Group In m_groupTemplates.List
                Dim c As Column = m_columns.Find(g.GroupBy)
                If c IsNot Nothing Then keys.Add(New KeyValuePair(Of Column, Integer)(c, If(c.SortDirection = SortDirection.Descending, -1, 1)))
            Next
            For Each c As Column In m_sorted.List
                keys.Add(New KeyValuePair(Of Column, Integer)(c, If(c.SortDirection = SortDirection.Descending, -1, 1)))
            Next
            Dim order As New Dictionary(Of DataRow, Integer)
            For i As Integer = 0 To m_rows.Count - 1
                order(m_rows(i)) = i
            Next
            Dim list As New List(Of DataRow)(m_rows)
            If keys.Count = 0 Then Return list
            list.Sort(Function(a, b)
                          For Each k In keys
                              Dim r As Integer = CompareValues(a.CellFor(k.Key).Value, b.CellFor(k.Key).Value) * k.Value
                              If r <> 0 Then Return r
                          Next
                          Return order(a).CompareTo(order(b))
                      End Function)
            Return list
        End Function

        Private Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            Dim an As Boolean = a Is Nothing OrElse a Is DBNull.Value
            Dim bn As Boolean = b Is Nothing OrElse b Is DBNull.Value
            If an OrElse bn Then Return If(an AndAlso bn, 0, If(an, -1, 1))
            If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCultureIgnoreCase)
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
            If IsNumeric(a) AndAlso IsNumeric(b) AndAlso Not TypeOf a Is String Then Return CDbl(a).CompareTo(CDbl(b))
            Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Friend Sub SetColumnSort(ByVal col As Column, ByVal dir As SortDirection, ByVal append As Boolean)
            If dir = SortDirection.None Then
                m_sorted.List.Remove(col)
            ElseIf Not m_sorted.List.Contains(col) Then
                m_sorted.List.Add(col)
            End If
            col.SetSortDirectionCore(dir)
            SortChanged()
        End Sub

        Friend Sub ClearSort()
            If m_sorted.List.Count = 0 Then Return
            For Each c As Column In m_sorted.List.ToArray()
                c.SetSortDirectionCore(SortDirection.None)
            Next
            m_sorted.List.Clear()
            SortChanged()
        End Sub

        Private Sub SortChanged()
            MarkDirty()
            RaiseEvent SortedColumnsChanged(Me, EventArgs.Empty)
            RaiseEvent Sorted(Me, EventArgs.Empty)
        End Sub

        Friend Sub GroupingChanged()
            UpdateGrouping()
        End Sub

        ''' <summary>Builds the groups from the group templates (one level per GroupBy field).</summary>
        Public Sub UpdateGrouping()
            RebuildGroups()
            MarkDirty()
            RaiseEvent GroupingUpdated(Me, EventArgs.Empty)
        End Sub

        Private Sub CollectGroups(ByVal list As List(Of Group), ByVal path As String, ByVal into As Dictionary(Of String, Group))
            For Each g As Group In list
                Dim p As String = path & "|" & Convert.ToString(g.m_key)
                into(p) = g
                CollectGroups(g.m_groups, p, into)
            Next
        End Sub

        Private Sub BuildGroups(ByVal into As List(Of Group), ByVal rows As List(Of DataRow), ByVal level As Integer, ByVal path As String, ByVal old As Dictionary(Of String, Group))
            Dim tpl As Group = m_groupTemplates.List(level)
            Dim col As Column = m_columns.Find(tpl.GroupBy)
            If col Is Nothing Then Return
            Dim current As Group = Nothing
            For Each r As DataRow In rows
                Dim key As Object = r.CellFor(col).Value
                If current Is Nothing OrElse CompareValues(current.m_key, key) <> 0 Then
                    Dim prev As Group = Nothing
                    If old.TryGetValue(path & "|" & Convert.ToString(key), prev) AndAlso prev.GroupBy = tpl.GroupBy Then
                        current = prev
                        current.m_rows.Clear()
                        current.m_groups.Clear()
                        into.Add(current)
                    Else
                        current = New Group(tpl.GroupBy)
                        current.m_grid = Me
                        current.m_key = key
                        For Each fr As Row In tpl.m_footerRows
                            current.FooterRows.Add(fr)
                        Next
                        current.m_headerRow.TitleFormat = tpl.m_headerRow.TitleFormat
                        into.Add(current)
                        RaiseEvent GroupAdded(Me, New GroupAddedEventArgs(current))
                    End If
                End If
                current.m_rows.Add(r)
            Next
            If level + 1 < m_groupTemplates.List.Count Then
                For Each g As Group In into
                    BuildGroups(g.m_groups, g.m_rows, level + 1, path & "|" & Convert.ToString(g.m_key), old)
                Next
            End If
        End Sub

        Private Sub RebuildGroups()
            Dim old As New Dictionary(Of String, Group)
            CollectGroups(m_groups.List, "", old)
            m_groups.List.Clear()
            If m_groupTemplates.List.Count > 0 Then BuildGroups(m_groups.List, GetSortedRows(), 0, "", old)
            m_groupsDirty = False
        End Sub

        Friend Sub OnCellValueChangedCore(ByVal c As Cell)
            If TypeOf c.m_row Is DataRow AndAlso (m_sorted.List.Contains(c.m_column) OrElse m_groupTemplates.List.Count > 0) Then
                DataChanged(True)
            Else
                Repaint()
            End If
            If TypeOf c.m_row Is DataRow Then RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub SelectionChangedCore()
            Repaint()
            RaiseEvent SelectedRowsChanged(Me, EventArgs.Empty)
        End Sub

#End Region

#Region "View"

        Friend Sub DataChanged(ByVal structural As Boolean)
            If structural Then MarkDirty() Else Repaint()
        End Sub

        Friend Sub LayoutChanged()
            MarkDirty()
        End Sub

        Friend Sub Repaint()
            If Not m_dirty AndAlso Not SuppressRedraw Then m_dgv.Invalidate()
        End Sub

        Private m_groupsDirty As Boolean

        Private Sub MarkDirty()
            m_sortedCache = Nothing
            m_dirty = True
            m_groupsDirty = True
            If m_initCount > 0 OrElse m_flushPending OrElse Not IsHandleCreated Then Return
            m_flushPending = True
            Try
                BeginInvoke(New MethodInvoker(AddressOf Flush))
            Catch ex As Exception
                m_flushPending = False
            End Try
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            m_dgv.BackgroundColor = BackColor
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If Not m_dgv.Focused AndAlso m_editedCell Is Nothing Then m_dgv.Focus()
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            Flush()
        End Sub

        ''' <summary>Brings the DataGridView in line with the model (columns, rows in display order).</summary>
        Friend Sub Flush()
            m_flushPending = False
            If Not m_dirty Then Return
            m_dirty = False
            m_syncing = True
            Try
                Dim cols As List(Of Column) = m_columns.Displayable
                If m_groupsDirty Then RebuildGroups()

                ' Display rows: header insertion rows, data rows (grouped or sorted), footer insertion rows.
                Dim view As New List(Of Row)
                For Each r As Row In m_fixedHeader.List
                    If TypeOf r Is CellRow AndAlso Not TypeOf r Is ColumnManagerRow AndAlso r.Visible Then view.Add(r)
                Next
                If m_groups.List.Count > 0 Then
                    AddGroupRows(view, m_groups.List)
                Else
                    view.AddRange(GetSortedRows().Where(Function(r) r.Visible))
                End If
                For Each r As Row In m_fixedFooter.List
                    If TypeOf r Is CellRow AndAlso Not TypeOf r Is ColumnManagerRow AndAlso r.Visible Then view.Add(r)
                Next
                m_view = view

                ' Columns
                Dim same As Boolean = m_dgv.ColumnCount = cols.Count
                If same Then
                    For i As Integer = 0 To cols.Count - 1
                        If m_dgv.Columns(i).Tag IsNot cols(i) Then same = False : Exit For
                    Next
                End If
                If Not same Then
                    m_dgv.RowCount = 0
                    m_dgv.Columns.Clear()
                    For Each c As Column In cols
                        Dim dc As DataGridViewColumn
                        If c.DataType IsNot Nothing AndAlso GetType(Image).IsAssignableFrom(c.DataType) Then
                            dc = New DataGridViewImageColumn()
                        ElseIf c.DataType Is GetType(Boolean) Then
                            dc = New DataGridViewCheckBoxColumn()
                        Else
                            dc = New DataGridViewTextBoxColumn()
                        End If
                        dc.Tag = c
                        dc.SortMode = DataGridViewColumnSortMode.Programmatic
                        m_dgv.Columns.Add(dc)
                    Next
                End If
                For i As Integer = 0 To cols.Count - 1
                    Dim c As Column = cols(i), dc As DataGridViewColumn = m_dgv.Columns(i)
                    dc.HeaderText = c.Title
                    dc.Width = Math.Max(c.Width, 5)
                    dc.Frozen = c.Fixed
                    dc.DefaultCellStyle.WrapMode = If(c.WordWrap OrElse WordWrap, DataGridViewTriState.True, DataGridViewTriState.False)
                    If c.Font IsNot Nothing Then dc.DefaultCellStyle.Font = c.Font
                    dc.HeaderCell.SortGlyphDirection = If(c.SortDirection = SortDirection.Ascending, System.Windows.Forms.SortOrder.Ascending, If(c.SortDirection = SortDirection.Descending, System.Windows.Forms.SortOrder.Descending, System.Windows.Forms.SortOrder.None))
                Next

                Dim cmr As ColumnManagerRow = ColumnManager()
                m_dgv.ColumnHeadersVisible = cmr IsNot Nothing AndAlso cmr.Visible
                If cmr IsNot Nothing AndAlso cmr.Font IsNot Nothing Then m_dgv.ColumnHeadersDefaultCellStyle.Font = cmr.Font
                m_dgv.AllowUserToOrderColumns = cmr Is Nothing OrElse cmr.AllowColumnReorder
                m_dgv.AllowUserToResizeColumns = cmr Is Nothing OrElse cmr.AllowColumnResize
                m_dgv.RowHeadersVisible = m_rowSelectorPane.Visible
                ' Rows are as high as the template asks and its font needs; rows made before take the new height too.
                Dim rh As Integer = Math.Max(Math.Max(m_template.Height, m_template.MinHeight), TextRenderer.MeasureText(" ", If(m_template.Font, Font)).Height + 4)
                If m_dgv.RowTemplate.Height <> rh Then m_dgv.RowTemplate.Height = rh : m_dgv.RowCount = 0

                ' With no column to show the view shows no rows (it would make a column of its own).
                m_dgv.RowCount = If(cols.Count = 0, 0, view.Count)
                LayoutTextRows()

                SyncDgvCurrent()
                SyncDgvSelection()
            Finally
                m_syncing = False
            End Try
            m_dgv.Invalidate()
            CheckScroll()
        End Sub

        Private Sub AddGroupRows(ByVal view As List(Of Row), ByVal groups As List(Of Group))
            For Each g As Group In groups
                g.m_headerRow.m_grid = Me
                view.Add(g.m_headerRow)
                If g.Collapsed Then
                    For Each fr As Row In g.m_footerRows
                        If TypeOf fr Is SummaryRow AndAlso DirectCast(fr, SummaryRow).VisibleWhenCollapsed Then view.Add(fr)
                    Next
                    Continue For
                End If
                If g.m_groups.Count > 0 Then AddGroupRows(view, g.m_groups) Else view.AddRange(g.m_rows.Where(Function(r) r.Visible))
                For Each fr As Row In g.m_footerRows
                    If TypeOf fr Is SummaryRow Then DirectCast(fr, SummaryRow).Recompute(g.m_rows)
                    If fr.Visible AndAlso Not TypeOf fr Is CellRow Then view.Add(fr)
                Next
            Next
        End Sub

        Private Function ColumnManager() As ColumnManagerRow
            For Each r As Row In m_fixedHeader.List
                If TypeOf r Is ColumnManagerRow Then Return DirectCast(r, ColumnManagerRow)
            Next
            Return Nothing
        End Function

        ''' <summary>Text, group-by and summary rows are shown as lines above/below the data.</summary>
        Private Sub LayoutTextRows()
            LayoutPanel(m_top, m_fixedHeader.List)
            LayoutPanel(m_bottom, m_fixedFooter.List)
        End Sub

        Private Sub LayoutPanel(ByVal p As Panel, ByVal rows As List(Of Row))
            p.SuspendLayout()
            p.Controls.Clear()
            Dim h As Integer = 0
            For Each r As Row In rows
                If Not r.Visible OrElse TypeOf r Is CellRow Then Continue For
                If TypeOf r Is SummaryRow Then DirectCast(r, SummaryRow).Recompute(m_rows)
                Dim lbl As New Label()
                lbl.AutoSize = False
                lbl.Text = If(TypeOf r Is GroupByRow, "", r.DisplayText())
                If TypeOf r Is GroupByRow Then AddHandler lbl.Paint, AddressOf GroupByRow_Paint
                Dim tr As TextRow = TryCast(r, TextRow)
                If tr IsNot Nothing AndAlso tr.Font IsNot Nothing Then lbl.Font = tr.Font
                If Not r.BackColor.IsEmpty Then lbl.BackColor = r.BackColor
                If Not r.ForeColor.IsEmpty Then lbl.ForeColor = r.ForeColor
                Dim ha As Object = r.HorizontalAlignment
                If ha IsNot Nothing AndAlso CInt(ha) = CInt(Xceed.Grid.HorizontalAlignment.Center) Then lbl.TextAlign = ContentAlignment.MiddleCenter
                lbl.Height = Math.Max(r.Height, TextRenderer.MeasureText(If(lbl.Text = "", " ", lbl.Text), lbl.Font).Height + 4)
                lbl.Dock = DockStyle.Top
                lbl.Tag = r
                AddHandler lbl.MouseDown, Sub(s, e) DirectCast(DirectCast(s, Label).Tag, Row).RaiseMouseDown(e)
                AddHandler lbl.MouseUp, Sub(s, e) DirectCast(DirectCast(s, Label).Tag, Row).RaiseMouseUp(e)
                p.Controls.Add(lbl)
                lbl.BringToFront()
                h += lbl.Height
            Next
            p.Height = h
            p.ResumeLayout()
        End Sub

        Private Sub GroupByRow_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim lbl As Label = DirectCast(sender, Label)
            Dim gbr As GroupByRow = DirectCast(lbl.Tag, GroupByRow)
            Dim cells As GroupByRow.GroupByCell() = gbr.GetCells()
            If cells.Length = 0 Then
                TextRenderer.DrawText(e.Graphics, "(no grouping)", lbl.Font, New Point(4, 2), SystemColors.GrayText)
                Return
            End If
            Dim dy As Integer = RowTop(gbr) - 0
            For Each c As GroupByRow.GroupByCell In cells
                Dim r As New Rectangle(c.DisplayRectangle.X, c.DisplayRectangle.Y - dy + 1, c.DisplayRectangle.Width, lbl.Height - 3)
                e.Graphics.FillRectangle(SystemBrushes.Control, r)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r)
                TextRenderer.DrawText(e.Graphics, c.Title, lbl.Font, r, lbl.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

        Private Sub SyncDgvSelection()
            If m_selectionMode = SelectionMode.None Then Return
            m_dgv.ClearSelection()
            For Each r As DataRow In m_selected.List
                Dim i As Integer = m_view.IndexOf(r)
                If i >= 0 Then m_dgv.Rows(i).Selected = True
            Next
        End Sub

        Private Function ViewRow(ByVal index As Integer) As Row
            If index < 0 OrElse index >= m_view.Count Then Return Nothing
            Return m_view(index)
        End Function

        Private Function ViewColumn(ByVal index As Integer) As Column
            If index < 0 OrElse index >= m_dgv.ColumnCount Then Return Nothing
            Return TryCast(m_dgv.Columns(index).Tag, Column)
        End Function

        Private Function ViewCell(ByVal ri As Integer, ByVal ci As Integer) As Cell
            Dim cr As CellRow = TryCast(ViewRow(ri), CellRow)
            Dim col As Column = ViewColumn(ci)
            If cr Is Nothing OrElse col Is Nothing Then Return Nothing
            Return cr.CellFor(col)
        End Function

        Private Sub CheckScroll()
            If m_dirty Then Return
            Dim fr As Integer = m_dgv.FirstDisplayedScrollingRowIndex
            Dim fc As Integer = m_dgv.FirstDisplayedScrollingColumnIndex
            If fr <> m_lastFirstRow Then
                m_lastFirstRow = fr
                RaiseEvent FirstVisibleRowChanged(Me, EventArgs.Empty)
            End If
            If fc <> m_lastFirstCol Then
                m_lastFirstCol = fc
                RaiseEvent FirstVisibleColumnChanged(Me, EventArgs.Empty)
            End If
        End Sub

        ''' <summary>The row, cell or column title at a point of the grid (client coordinates).</summary>
        Public Function GetVisualGridElementAtPoint(ByVal pt As Point) As Object
            Flush()
            For Each pnl As Panel In New Panel() {m_top, m_bottom}
                For Each ctl As Control In pnl.Controls
                    If ctl.Bounds.Contains(pt.X - pnl.Left, pt.Y - pnl.Top) Then Return ctl.Tag
                Next
            Next
            Dim p As New Point(pt.X - m_dgv.Left, pt.Y - m_dgv.Top)
            Dim hit As DataGridView.HitTestInfo = m_dgv.HitTest(p.X, p.Y)
            If hit.Type = DataGridViewHitTestType.ColumnHeader Then
                Dim cmr As ColumnManagerRow = ColumnManager()
                If cmr IsNot Nothing Then Return cmr.CellFor(ViewColumn(hit.ColumnIndex))
            ElseIf hit.Type = DataGridViewHitTestType.Cell Then
                Dim c As Cell = ViewCell(hit.RowIndex, hit.ColumnIndex)
                If c IsNot Nothing Then Return c
                Return ViewRow(hit.RowIndex)
            ElseIf hit.Type = DataGridViewHitTestType.RowHeader Then
                Dim dr As DataRow = TryCast(ViewRow(hit.RowIndex), DataRow)
                If dr IsNot Nothing Then Return dr.RowSelector
                Return ViewRow(hit.RowIndex)
            End If
            Return Nothing
        End Function

        Public Sub ApplyStyleSheet(ByVal sheet As StyleSheet)
            If sheet Is Nothing Then Return
            With sheet.Grid
                If Not .BackColor.IsEmpty Then BackColor = .BackColor : m_dgv.BackgroundColor = .BackColor
                If Not .ForeColor.IsEmpty Then ForeColor = .ForeColor
                If .Font IsNot Nothing Then Font = .Font
                If Not .GridLineColor.IsEmpty Then GridLineColor = .GridLineColor
                If Not .SelectionBackColor.IsEmpty Then SelectionBackColor = .SelectionBackColor
                If Not .SelectionForeColor.IsEmpty Then SelectionForeColor = .SelectionForeColor
                If Not .InactiveSelectionBackColor.IsEmpty Then InactiveSelectionBackColor = .InactiveSelectionBackColor
                If Not .InactiveSelectionForeColor.IsEmpty Then InactiveSelectionForeColor = .InactiveSelectionForeColor
                BorderStyle = .BorderStyle
                ShowFocusRectangle = .ShowFocusRectangle
                ClipCurrentCellSelection = .ClipCurrentCellSelection
            End With
            If Not sheet.ColumnManagerRow.BackColor.IsEmpty Then m_dgv.ColumnHeadersDefaultCellStyle.BackColor = sheet.ColumnManagerRow.BackColor
            If Not sheet.ColumnManagerRow.ForeColor.IsEmpty Then m_dgv.ColumnHeadersDefaultCellStyle.ForeColor = sheet.ColumnManagerRow.ForeColor
            If sheet.ColumnManagerRow.Font IsNot Nothing Then m_dgv.ColumnHeadersDefaultCellStyle.Font = sheet.ColumnManagerRow.Font
            If Not sheet.RowSelectorPane.BackColor.IsEmpty Then m_dgv.RowHeadersDefaultCellStyle.BackColor = sheet.RowSelectorPane.BackColor : m_dgv.RowHeadersDefaultCellStyle.SelectionBackColor = sheet.RowSelectorPane.BackColor
            m_dgv.EnableHeadersVisualStyles = sheet.ColumnManagerRow.BackColor.IsEmpty
            m_alternate = sheet.DataRows.List.ToList()
            For Each r As Row In m_fixedHeader.List
                If TypeOf r Is InsertionRow Then
                    If Not sheet.InsertionRow.BackColor.IsEmpty Then r.BackColor = sheet.InsertionRow.BackColor
                    If Not sheet.InsertionRow.ForeColor.IsEmpty Then r.ForeColor = sheet.InsertionRow.ForeColor
                ElseIf Not TypeOf r Is ColumnManagerRow Then
                    If Not sheet.FixedHeader.BackColor.IsEmpty Then r.BackColor = sheet.FixedHeader.BackColor
                    If Not sheet.FixedHeader.ForeColor.IsEmpty Then r.ForeColor = sheet.FixedHeader.ForeColor
                End If
            Next
            For Each r As Row In m_fixedFooter.List
                If Not sheet.FixedFooter.BackColor.IsEmpty Then r.BackColor = sheet.FixedFooter.BackColor
                If Not sheet.FixedFooter.ForeColor.IsEmpty Then r.ForeColor = sheet.FixedFooter.ForeColor
            Next
            MarkDirty()
        End Sub

        ''' <summary>Rows as they are shown, for exporters and printing: title row then display texts.</summary>
        Friend Function DisplayedTable() As List(Of String())
            Dim cols As List(Of Column) = m_columns.Displayable
            Dim t As New List(Of String())
            t.Add(cols.Select(Function(c) c.Title).ToArray())
            For Each r As DataRow In GetSortedRows()
                t.Add(cols.Select(Function(c) r.CellFor(c).GetDisplayText()).ToArray())
            Next
            Return t
        End Function

#End Region

#Region "DataGridView events"

        Private Sub Dgv_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
            Dim r As Row = ViewRow(e.RowIndex)
            If r Is Nothing Then Return
            Dim cr As CellRow = TryCast(r, CellRow)
            If cr Is Nothing Then
                e.Value = If(e.ColumnIndex = 0, r.DisplayText(), Nothing)
                Return
            End If
            Dim c As Cell = cr.CellFor(ViewColumn(e.ColumnIndex))
            If c Is Nothing Then Return
            Dim dc As DataGridViewColumn = m_dgv.Columns(e.ColumnIndex)
            If TypeOf dc Is DataGridViewImageColumn Then
                e.Value = TryCast(c.Value, Image)
            ElseIf TypeOf dc Is DataGridViewCheckBoxColumn Then
                e.Value = TypeOf c.Value Is Boolean AndAlso CBool(c.Value)
            Else
                e.Value = c.GetDisplayText()
            End If
        End Sub

        Private Sub Dgv_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            Dim r As Row = ViewRow(e.RowIndex)
            If r Is Nothing Then Return
            Dim st As DataGridViewCellStyle = e.CellStyle
            If TypeOf r Is DataRow AndAlso m_alternate.Count > 0 Then
                Dim alt As VisualGridElementStyle = m_alternate(Math.Max(0, e.RowIndex) Mod m_alternate.Count)
                If Not alt.BackColor.IsEmpty Then st.BackColor = alt.BackColor
                If Not alt.ForeColor.IsEmpty Then st.ForeColor = alt.ForeColor
            End If
            If Not m_template.BackColor.IsEmpty AndAlso TypeOf r Is DataRow Then st.BackColor = m_template.BackColor
            If Not m_template.ForeColor.IsEmpty AndAlso TypeOf r Is DataRow Then st.ForeColor = m_template.ForeColor
            Dim col As Column = ViewColumn(e.ColumnIndex)
            If col IsNot Nothing Then
                If Not col.BackColor.IsEmpty Then st.BackColor = col.BackColor
                If Not col.ForeColor.IsEmpty Then st.ForeColor = col.ForeColor
                Select Case col.HorizontalAlignment
                    Case Xceed.Grid.HorizontalAlignment.Center : st.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case Xceed.Grid.HorizontalAlignment.Right, Xceed.Grid.HorizontalAlignment.Far : st.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
            End If
            If Not r.BackColor.IsEmpty Then st.BackColor = r.BackColor
            If Not r.ForeColor.IsEmpty Then st.ForeColor = r.ForeColor
            If TypeOf r Is GroupManagerRow Then st.Font = New Font(If(st.Font, Font), FontStyle.Bold)
            Dim dr As DataRow = TryCast(r, DataRow)
            If dr IsNot Nothing AndAlso dr.Font IsNot Nothing Then st.Font = dr.Font
            Dim cr As CellRow = TryCast(r, CellRow)
            If cr IsNot Nothing AndAlso col IsNot Nothing Then
                Dim c As Cell = cr.CellFor(col)
                If Not c.BackColor.IsEmpty Then st.BackColor = c.BackColor
                If Not c.ForeColor.IsEmpty Then st.ForeColor = c.ForeColor
                If c.Font IsNot Nothing Then st.Font = c.Font
            End If
            Dim sel As Boolean = dr IsNot Nothing AndAlso dr.IsSelected
            If sel AndAlso (Focused OrElse m_dgv.Focused OrElse Not m_hideSelection) Then
                st.SelectionBackColor = If(m_dgv.Focused, m_selBack, InactiveSelectionBackColor)
                st.SelectionForeColor = If(m_dgv.Focused, m_selFore, InactiveSelectionForeColor)
            Else
                st.SelectionBackColor = st.BackColor
                st.SelectionForeColor = st.ForeColor
            End If
        End Sub

        Private Sub Dgv_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_syncing OrElse m_dgv.CurrentCell Is Nothing Then Return
            ' Only the user moves the current row through the view; the view's own moves are undone.
            If (Not m_dgv.ContainsFocus AndAlso Control.MouseButtons = MouseButtons.None) OrElse (m_editorControl IsNot Nothing AndAlso m_editorControl.ContainsFocus) Then
                If m_currentRow IsNot Nothing Then BeginInvoke(New MethodInvoker(AddressOf SyncDgvCurrent))
                Return
            End If
            Dim r As Row = ViewRow(m_dgv.CurrentCell.RowIndex)
            Dim c As Column = ViewColumn(m_dgv.CurrentCell.ColumnIndex)
            If r Is Nothing OrElse Not r.CanBeCurrent Then Return
            SetCurrent(r, c, False)
        End Sub

        Private Sub Dgv_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_syncing OrElse m_selectionMode = SelectionMode.None Then Return
            Dim rows As New List(Of DataRow)
            Dim idx As New SortedSet(Of Integer)
            For Each c As DataGridViewCell In m_dgv.SelectedCells
                idx.Add(c.RowIndex)
            Next
            For Each dgr As DataGridViewRow In m_dgv.SelectedRows
                idx.Add(dgr.Index)
            Next
            For Each i As Integer In idx
                Dim dr As DataRow = TryCast(ViewRow(i), DataRow)
                If dr IsNot Nothing Then rows.Add(dr)
            Next
            If m_selectionMode = SelectionMode.One AndAlso rows.Count > 1 Then rows = rows.Take(1).ToList()
            m_selected.SetAll(rows)
        End Sub

        Private Sub Dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            Dim cmr As ColumnManagerRow = ColumnManager()
            If cmr IsNot Nothing Then
                cmr.RaiseClick()
                Dim hc As Cell = cmr.CellFor(ViewColumn(e.ColumnIndex))
                If hc IsNot Nothing Then hc.RaiseClick()
            End If
            If e.Button <> MouseButtons.Left Then Return
            Dim col As Column = ViewColumn(e.ColumnIndex)
            If col Is Nothing OrElse Not col.CanBeSorted OrElse (cmr IsNot Nothing AndAlso Not cmr.AllowSort) Then Return
            Dim nextDir As SortDirection = If(col.SortDirection = SortDirection.Ascending, SortDirection.Descending, SortDirection.Ascending)
            If (Control.ModifierKeys And Keys.Shift) = 0 Then
                For Each c As Column In m_sorted.List.ToArray()
                    If c IsNot col Then
                        m_sorted.List.Remove(c)
                        c.SetSortDirectionCore(SortDirection.None)
                    End If
                Next
            End If
            SetColumnSort(col, nextDir, True)
            Flush()
        End Sub

        Private Sub Dgv_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            Dim cmr As ColumnManagerRow = ColumnManager()
            If cmr IsNot Nothing Then cmr.RaiseDoubleClick()
        End Sub

        Private Sub Dgv_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            Dim r As Row = ViewRow(e.RowIndex)
            Dim gm As GroupManagerRow = TryCast(r, GroupManagerRow)
            If gm IsNot Nothing AndAlso gm.m_group IsNot Nothing Then
                If gm.m_group.Collapsed Then gm.m_group.Expand() Else gm.m_group.Collapse()
                Return
            End If
            Dim c As Cell = ViewCell(e.RowIndex, e.ColumnIndex)
            If c Is Nothing Then Return
            c.RaiseClick()
            If c.IsEditable() AndAlso IsCheckCell(c) Then
                ' A check box cell is edited through its check box editor: the click starts it and ticks its box.
                BeginCellEdit(c)
                Dim cb As CheckBox = TryCast(m_editorControl, CheckBox)
                If m_editedCell Is c AndAlso cb IsNot Nothing Then cb.Checked = Not cb.Checked
            ElseIf SingleClickEdit OrElse (TypeOf r Is CellRow AndAlso Not TypeOf r Is DataRow) Then
                BeginCellEdit(c)
            End If
        End Sub

        ''' <summary>Whether the cell is edited through a check box editor (its control a WinCheckBox).</summary>
        Private Function IsCheckCell(ByVal c As Cell) As Boolean
            Return TypeOf c.CellEditorManager Is Xceed.Grid.Editors.CheckBoxEditor
        End Function

        Private Sub Dgv_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 Then Return
            Dim dr As DataRow = TryCast(ViewRow(e.RowIndex), DataRow)
            Dim c As Cell = ViewCell(e.RowIndex, e.ColumnIndex)
            If c IsNot Nothing Then c.RaiseDoubleClick(New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta))
            If dr IsNot Nothing Then dr.RaiseDoubleClick()
            If c IsNot Nothing AndAlso Not SingleClickEdit AndAlso Not IsCheckCell(c) Then BeginCellEdit(c)
        End Sub

        Private Function ElementAt(ByVal ri As Integer, ByVal ci As Integer) As VisualGridElement
            If ri < 0 Then
                Dim cmr As ColumnManagerRow = ColumnManager()
                If cmr Is Nothing Then Return Nothing
                If ci < 0 Then Return cmr
                Return cmr.CellFor(ViewColumn(ci))
            End If
            Dim r As Row = ViewRow(ri)
            If ci < 0 Then
                Dim dr As DataRow = TryCast(r, DataRow)
                If dr IsNot Nothing Then Return dr.RowSelector
                Return r
            End If
            Dim c As Cell = ViewCell(ri, ci)
            Return If(CType(c, VisualGridElement), r)
        End Function

        Private Sub Dgv_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            Dim el As VisualGridElement = ElementAt(e.RowIndex, e.ColumnIndex)
            Dim me2 As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            If el IsNot Nothing Then el.RaiseMouseDown(me2)
            If TypeOf el Is Cell AndAlso DirectCast(el, Cell).m_row IsNot Nothing Then DirectCast(el, Cell).m_row.RaiseMouseDown(me2)
            ' A click makes its row current, also the first row, which the view may already hold as its current cell.
            If e.RowIndex >= 0 Then
                Dim r As Row = ViewRow(e.RowIndex)
                If r IsNot Nothing AndAlso r.CanBeCurrent Then SetCurrent(r, ViewColumn(e.ColumnIndex), e.Button = MouseButtons.Right)
            End If
        End Sub

        Private Sub Dgv_CellMouseUp(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            Dim el As VisualGridElement = ElementAt(e.RowIndex, e.ColumnIndex)
            Dim me2 As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            If el IsNot Nothing Then el.RaiseMouseUp(me2)
            If TypeOf el Is Cell AndAlso DirectCast(el, Cell).m_row IsNot Nothing Then DirectCast(el, Cell).m_row.RaiseMouseUp(me2)
        End Sub

        Private Sub Dgv_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then
                Dim cmr As ColumnManagerRow = ColumnManager()
                If cmr IsNot Nothing Then cmr.RaiseMouseEnter()
                Return
            End If
            Dim c As Cell = ViewCell(e.RowIndex, e.ColumnIndex)
            m_hoverCell = c
            If c IsNot Nothing Then c.RaiseMouseEnter()
            Dim dr As DataRow = TryCast(ViewRow(e.RowIndex), DataRow)
            If dr IsNot Nothing Then
                Dim p As Point = m_dgv.PointToClient(Control.MousePosition)
                dr.RaiseMouseEnter(New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0))
            End If
        End Sub

        Private Sub Dgv_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then
                Dim cmr As ColumnManagerRow = ColumnManager()
                If cmr IsNot Nothing Then cmr.RaiseMouseLeave()
                Return
            End If
            Dim c As Cell = ViewCell(e.RowIndex, e.ColumnIndex)
            If c IsNot Nothing Then c.RaiseMouseLeave()
            m_hoverCell = Nothing
        End Sub

        Private Sub Dgv_CellMouseMove(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            Dim c As Cell = ViewCell(e.RowIndex, e.ColumnIndex)
            If c IsNot Nothing Then c.RaiseMouseMove(New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta))
        End Sub

        Private Sub Dgv_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
            If m_editedCell IsNot Nothing Then EndCellEdit(True)
            CheckScroll()
        End Sub

        ''' <summary>A struck-out font's line is drawn through the text here, as this platform's text drawing leaves it out.</summary>
        Private Sub Dgv_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.CellStyle.Font Is Nothing OrElse Not e.CellStyle.Font.Strikeout OrElse Convert.ToString(e.FormattedValue) = "" Then Return
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim w As Integer = Math.Min(TextRenderer.MeasureText(Convert.ToString(e.FormattedValue), e.CellStyle.Font).Width, e.CellBounds.Width - 4)
            Dim x As Integer = If(e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleRight, e.CellBounds.Right - 2 - w, If(e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter, e.CellBounds.Left + (e.CellBounds.Width - w) \ 2, e.CellBounds.Left + 2))
            Using p As New Pen(e.CellStyle.ForeColor)
                e.Graphics.DrawLine(p, x, e.CellBounds.Top + e.CellBounds.Height \ 2, x + w, e.CellBounds.Top + e.CellBounds.Height \ 2)
            End Using
            e.Handled = True
        End Sub

        Private Sub Dgv_RowPostPaint(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs)
            If Not m_dgv.RowHeadersVisible Then Return
            Dim dr As DataRow = TryCast(ViewRow(e.RowIndex), DataRow)
            If dr Is Nothing Then Return
            Dim b As New Rectangle(e.RowBounds.Left + 2, e.RowBounds.Top + 2, m_dgv.RowHeadersWidth - 4, e.RowBounds.Height - 4)
            dr.RowSelector.Paint(e.Graphics, b)
        End Sub

        ''' <summary>Group headings, text and summary rows are drawn as one line across the row.</summary>
        Private Sub Dgv_RowPrePaint(ByVal sender As Object, ByVal e As DataGridViewRowPrePaintEventArgs)
            Dim r As Row = ViewRow(e.RowIndex)
            If r Is Nothing OrElse TypeOf r Is CellRow Then Return
            Dim left As Integer = If(m_dgv.RowHeadersVisible, m_dgv.RowHeadersWidth, 0)
            Dim b As New Rectangle(e.RowBounds.Left + left, e.RowBounds.Top, Math.Max(e.RowBounds.Width - left, 1), e.RowBounds.Height)
            Dim back As Color = If(r.BackColor.IsEmpty, SystemColors.Control, r.BackColor)
            Dim fore As Color = If(r.ForeColor.IsEmpty, SystemColors.ControlText, r.ForeColor)
            Using br As New SolidBrush(back)
                e.Graphics.FillRectangle(br, b)
            End Using
            If m_dgv.RowHeadersVisible Then
                Using br As New SolidBrush(m_dgv.RowHeadersDefaultCellStyle.BackColor)
                    e.Graphics.FillRectangle(br, New Rectangle(e.RowBounds.Left, e.RowBounds.Top, left, e.RowBounds.Height))
                End Using
            End If
            Dim f As Font = If(TypeOf r Is GroupManagerRow, New Font(Font, FontStyle.Bold), If(TryCast(r, TextRow)?.Font, Font))
            Dim gm As GroupManagerRow = TryCast(r, GroupManagerRow)
            Dim t As String = r.DisplayText()
            If gm IsNot Nothing AndAlso gm.m_group IsNot Nothing Then t = If(gm.m_group.Collapsed, "[+] ", "[-] ") & t
            TextRenderer.DrawText(e.Graphics, t, f, b, fore, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            Using p As New Pen(m_dgv.GridColor)
                e.Graphics.DrawLine(p, b.Left, b.Bottom - 1, b.Right, b.Bottom - 1)
            End Using
            e.Handled = True
        End Sub

        Private Sub Dgv_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
            If m_syncing Then Return
            Dim c As Column = TryCast(e.Column.Tag, Column)
            If c IsNot Nothing Then c.Width = e.Column.Width
        End Sub

        Private Sub Dgv_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
            If m_syncing Then Return
            Dim c As Column = TryCast(e.Column.Tag, Column)
            If c Is Nothing Then Return
            Dim d As List(Of Column) = m_columns.Displayable
            Dim target As Integer = e.Column.DisplayIndex
            If target >= 0 AndAlso target < d.Count Then
                m_syncing = True
                Try
                    m_columns.MoveTo(c, m_columns.DisplayOrder.IndexOf(d(target)))
                Finally
                    m_syncing = False
                End Try
            End If
        End Sub

        Private Sub Dgv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            OnKeyDown(e)
            If e.Handled Then Return
            Dim dr As DataRow = TryCast(m_currentRow, DataRow)
            If dr IsNot Nothing Then
                dr.RaiseKeyDown(e)
                If e.Handled Then Return
            End If
            Dim c As Cell = CurrentCell
            If c Is Nothing Then Return
            If e.KeyCode = Keys.F2 Then
                BeginCellEdit(c)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Escape AndAlso dr IsNot Nothing AndAlso dr.IsInEdit Then
                dr.CancelEdit()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Space AndAlso c.IsEditable() AndAlso IsCheckCell(c) Then
                ' Space starts the check box editor and goes on to its box, which ticks itself as the key comes up.
                BeginCellEdit(c)
                Dim cb As Xceed.Editors.WinCheckBox = TryCast(m_editorControl, Xceed.Editors.WinCheckBox)
                If m_editedCell Is c AndAlso cb IsNot Nothing Then cb.PressKey(New KeyEventArgs(Keys.Space))
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub Dgv_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) Then Return
            Dim c As Cell = CurrentCell
            If c Is Nothing OrElse Not c.IsEditable() Then Return
            BeginCellEdit(c)
            If m_editorControl IsNot Nothing Then
                Dim tb As TextBox = EditorTextBox(m_editorControl)
                If tb IsNot Nothing Then
                    tb.Text = e.KeyChar.ToString()
                    tb.SelectionStart = tb.TextLength
                    e.Handled = True
                End If
            End If
        End Sub

#End Region

#Region "Cell editing"

        Private Shared Function EditorTextBox(ByVal ctl As Control) As TextBox
            If TypeOf ctl Is Xceed.Editors.WinTextBoxBase Then Return DirectCast(ctl, Xceed.Editors.WinTextBoxBase).TextBoxArea
            Return TryCast(ctl, TextBox)
        End Function

        ''' <summary>Puts the cell's editor control over the cell, loaded with the cell's value.</summary>
        Friend Sub BeginCellEdit(ByVal c As Cell)
            If c Is Nothing OrElse m_editedCell Is c Then Return
            If Not c.IsEditable() Then Return
            If m_editedCell IsNot Nothing Then EndCellEdit(True)
            Flush()
            If c.m_row IsNot m_currentRow OrElse c.m_column IsNot m_currentColumn Then SetCurrent(c.m_row, c.m_column, True)
            Dim ri As Integer = m_view.IndexOf(c.m_row)
            Dim ci As Integer = m_columns.Displayable.IndexOf(c.m_column)
            If ri < 0 OrElse ci < 0 Then Return

            Dim dr As DataRow = TryCast(c.m_row, DataRow)
            If dr IsNot Nothing Then
                dr.BeginEdit()
                If Not dr.IsInEdit Then Return
            End If
            Dim ir As InsertionRow = TryCast(c.m_row, InsertionRow)
            If ir IsNot Nothing Then ir.NoteEditBegun()

            Dim mgr As Xceed.Grid.Editors.CellEditorManager = If(c.CellEditorManager, m_defaultEditor)
            Dim ctl As Control = mgr.EditorControl()
            m_editedCell = c
            m_editorManager = mgr
            m_editorControl = ctl
            mgr.LoadValue(ctl, c.Value)
            mgr.RaiseActivating(ctl, c)
            Try
                m_dgv.FirstDisplayedScrollingRowIndex = If(m_dgv.Rows(ri).Displayed, m_dgv.FirstDisplayedScrollingRowIndex, ri)
            Catch ex As Exception
            End Try
            Dim rect As Rectangle = m_dgv.GetCellDisplayRectangle(ci, ri, False)
            If ctl.Parent IsNot m_dgv Then
                If ctl.Parent IsNot Nothing Then ctl.Parent.Controls.Remove(ctl)
                m_dgv.Controls.Add(ctl)
            End If
            ctl.Bounds = rect
            ctl.Visible = True
            ctl.BringToFront()
            Dim tb As TextBox = EditorTextBox(ctl)
            If tb IsNot Nothing Then
                tb.SelectAll()
                tb.Focus()
            Else
                ctl.Focus()
            End If
            AddHandler ctl.Leave, AddressOf Editor_Leave
        End Sub

        ''' <summary>Enter commits the edit (and the row), Escape cancels it, Tab commits and moves on.</summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If m_editedCell IsNot Nothing AndAlso m_editorControl IsNot Nothing AndAlso m_editorControl.ContainsFocus Then
                Dim tb As TextBox = EditorTextBox(m_editorControl)
                Select Case keyData
                    Case Keys.Enter
                        If tb IsNot Nothing AndAlso tb.Multiline AndAlso tb.AcceptsReturn Then Exit Select
                        Dim row As CellRow = TryCast(m_editedCell.m_row, CellRow)
                        EndCellEdit(True)
                        If row IsNot Nothing Then row.EndEdit()
                        m_dgv.Focus()
                        Return True
                    Case Keys.Escape
                        EndCellEdit(False)
                        m_dgv.Focus()
                        Return True
                    Case Keys.Tab, Keys.Tab Or Keys.Shift
                        EndCellEdit(True)
                        m_dgv.Focus()
                        MoveCurrentColumn(If(keyData = Keys.Tab, 1, -1))
                        Return True
                End Select
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub MoveCurrentColumn(ByVal delta As Integer)
            Dim d As List(Of Column) = m_columns.Displayable
            Dim i As Integer = d.IndexOf(m_currentColumn) + delta
            If i >= 0 AndAlso i < d.Count Then SetCurrent(m_currentRow, d(i), True)
        End Sub

        ''' <summary>Focus that leaves the editor (not for its own drop-down list) commits the edit.</summary>
        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            If m_editedCell IsNot Nothing AndAlso sender Is m_editorControl AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf CheckEditorFocus))
        End Sub

        Private Sub CheckEditorFocus()
            If m_editedCell Is Nothing OrElse m_editorControl Is Nothing OrElse m_editorControl.ContainsFocus Then Return
            Dim cb As Xceed.Editors.WinComboBox = TryCast(m_editorControl, Xceed.Editors.WinComboBox)
            If cb IsNot Nothing AndAlso cb.DroppedDown Then Return
            EndCellEdit(True)
        End Sub

        ''' <summary>Takes the editor away; with commit the edited value goes into the cell.</summary>
        Friend Sub EndCellEdit(ByVal commit As Boolean)
            Dim c As Cell = m_editedCell
            If c Is Nothing Then Return
            Dim ctl As Control = m_editorControl
            Dim mgr As Xceed.Grid.Editors.CellEditorManager = m_editorManager
            m_editedCell = Nothing
            m_editorControl = Nothing
            m_editorManager = Nothing
            RemoveHandler ctl.Leave, AddressOf Editor_Leave
            If commit Then
                Dim v As Object = mgr.ReadValue(ctl, c.Value)
                c.OnLeavingEdit(New LeavingEditEventArgs(v))
                c.Value = v
            End If
            mgr.RaiseDeactivating(ctl, c)
            ctl.Visible = False
            If ctl.Parent Is m_dgv Then m_dgv.Controls.Remove(ctl)
            c.OnEditLeftCore(New EditLeftEventArgs(commit))
            Repaint()
        End Sub

#End Region

    End Class

End Namespace
