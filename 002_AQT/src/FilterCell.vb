' Builds a filter-row grid cell whose drop-down lists the values found in its column, each tied to
' a FilterKey. Every cell owns a keyed FilterInfo list, a FilterEditor and a FilterViewer.
' FillFilterList rebuilds the list from the owning group's sorted data rows and keeps the current
' selection. FillViewerAndEditor then binds both managers to the list and restores the cell value.
' Choosing a value in the editor, or leaving edit mode, makes the owning FilterRow apply its
' filters.
#Region " Imports "

Imports Xceed.Grid
Imports Xceed.Utils
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Viewers
Imports Xceed.UI

#End Region

Friend Class FilterCell
    Inherits ValueCell

#Region " Construction "

    Public Sub New()
        MyBase.New()

        InitializeInstance()
    End Sub

    Public Sub New(ByVal parentColumn As Column)
        MyBase.New(parentColumn)

        InitializeInstance()
    End Sub

    ''' <summary>
    ''' Copies made through CreateInstance come here and run InitializeInstance for their own managers.
    ''' </summary>
    Public Sub New(ByVal template As FilterCell)
        MyBase.New(template)

        InitializeInstance()
    End Sub

    ''' <summary>
    ''' Every constructor ends here, so each cell, and each copy, gets its own list and managers;
    ''' FillViewerAndEditor runs last, once the handler is attached.
    ''' </summary>
    Private Sub InitializeInstance()
        m_singleOccurancyList = New SingleOccuranceFilterInfoList()

        ' Create the manager instance just once for memory efficiency
        m_filterEditorManager = New FilterEditor()
        m_filterViewerManager = New FilterViewer()

        ' The drop-down is sized to 150 by 150 pixels; the cast expects the template control to be
        ' a WinTextBox or to derive from it.
        CType(m_filterEditorManager.TemplateControl, WinTextBox).DropDownSize = New Size(150, 150)

        AddHandler m_filterEditorManager.TemplateControl.SelectedValueChanged, AddressOf Me.TemplateControl_SelectedValueChanged

        FillViewerAndEditor()
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The getter reads from the editor manager only; the setter pushes the image to both managers
    ''' and to the AnyKey entry, then rebinds so the change shows.
    ''' </summary>
    Public Property AnyImage() As Image
        Get
            Return m_filterEditorManager.AnyImage
        End Get
        Set(ByVal value As Image)
            m_filterEditorManager.AnyImage = value
            m_filterViewerManager.AnyImage = value

            m_singleOccurancyList(FilterKey.AnyKey).Image = value

            FillViewerAndEditor()
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' A new list replaces the old one, so FilterInfo objects already taken from the old list stay
    ''' usable; FillFilterList depends on this.
    ''' </summary>
    Public Sub ClearFilterList()
        m_singleOccurancyList = New SingleOccuranceFilterInfoList()
    End Sub

    Public Sub FillFilterList()
        ' The cell must sit in a FilterRow; if it does not, ownerRow is Nothing and the next line
        ' fails.
        Dim ownerRow As FilterRow = CType(IIf(TypeOf Me.ParentRow Is FilterRow, Me.ParentRow, Nothing), FilterRow)
        Dim ownerGroup As GroupBase = ownerRow.ParentGroup
        Dim childrenDataRows As Xceed.Grid.Collections.ReadOnlyDataRowList = ownerGroup.GetSortedDataRows(True)
        Dim counter As Integer = 0
        Dim dataRowCount As Integer = childrenDataRows.Count

        ' A group that is itself a DetailGrid is used directly; otherwise the group's ParentGrid
        ' is used.
        Dim ownerGrid As DetailGrid = CType(IIf(TypeOf ownerGroup Is DetailGrid, ownerGroup, Nothing), DetailGrid)

        If ownerGrid Is Nothing Then
            ownerGrid = ownerGroup.ParentGrid
        End If

        Dim visibleColumnCount As Integer = ownerGrid.Columns.Count
        ' The current selection is captured before the list is replaced and added back below, so
        ' it survives even when no row still holds it; it must not be Nothing, because
        ' AddToFilterList reads its Key.
        Dim currentFilters As FilterInfo = m_singleOccurancyList(CType(IIf(TypeOf Me.Value Is FilterKey, Me.Value, Nothing), FilterKey))

        Me.ClearFilterList()

        For counter = 0 To dataRowCount - 1
            Me.AddToFilterList(childrenDataRows(counter).Cells(Me.FieldName))
        Next

        Me.AddToFilterList(currentFilters)

        ' A hidden cell keeps the rebuilt list but skips rebinding, so its managers still show the
        ' previous entries until FillViewerAndEditor next runs.
        If Not Me.Visible Then
            Return
        End If

        Me.FillViewerAndEditor()
    End Sub

#End Region

#Region " Overrides "

    Protected Overrides ReadOnly Property DefaultCellEditorManager() As CellEditorManager
        Get
            Return m_filterEditorManager
        End Get
    End Property

    ''' <summary>
    ''' Returning False here and for the viewer makes the grid treat the per-cell managers as this
    ''' cell's own.
    ''' </summary>
    Public Overrides ReadOnly Property IsCellEditorManagerAmbient() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultCellViewerManager() As CellViewerManager
        Get
            Return m_filterViewerManager
        End Get
    End Property

    Public Overrides ReadOnly Property IsCellViewerManagerAmbient() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Function CreateInstance() As Cell
        Return New FilterCell(Me)
    End Function

    ''' <summary>
    ''' Filters are applied when editing ends, before the base handling; outside a FilterRow only
    ''' the base handling runs.
    ''' </summary>
    Protected Overrides Sub OnEditLeft(ByVal e As Xceed.Grid.EditLeftEventArgs)
        Dim ownerRow As FilterRow = CType(IIf(TypeOf Me.ParentRow Is FilterRow, Me.ParentRow, Nothing), FilterRow)

        If Not ownerRow Is Nothing Then
            ownerRow.ApplyFilters()
        End If

        MyBase.OnEditLeft(e)
    End Sub

#End Region

#Region " Internal Properties and Methods "

    Friend ReadOnly Property FilterInfo() As FilterInfo
        Get
            ' A Value that is not a FilterKey gives a Nothing key for the lookup.
            Dim key As FilterKey = CType(IIf(TypeOf Me.Value Is FilterKey, Me.Value, Nothing), FilterKey)
            Return m_singleOccurancyList(key)
        End Get
    End Property

    Friend Sub AddToFilterList(ByVal cell As Cell)
        ' Nothing and DBNull both become the single null entry; any other value gets a TrueValue
        ' key, with the cell's display text and image.
        If cell.Value Is Nothing OrElse cell.Value Is DBNull.Value Then
            m_singleOccurancyList.AddNullFilterEntry()
        Else
            Dim key As New FilterKey(FilterKeyType.TrueValue, cell.Value)
            Dim newFilterInfo As New FilterInfo(key, cell)
            m_singleOccurancyList.Add(key, newFilterInfo)
        End If
    End Sub

    Friend Sub AddToFilterList(ByVal cellFilterInfo As FilterInfo)
        m_singleOccurancyList.Add(cellFilterInfo.Key, cellFilterInfo)
    End Sub

    Friend Sub FillViewerAndEditor()
        ' Ensure that the SelectedValue is reset when the items are reset, otherwise
        ' the ComboBox rips and resets the SelectedIndex each time.
        Dim actualSelectedValue As Object = Me.Value
        ' Both managers bind to the same array, so the editor and the viewer list the same entries
        ' in the same order.
        Dim filterInfoArray As FilterInfo() = m_singleOccurancyList.GetFilterInfoArray()

        ' ComboBox editor
        m_filterEditorManager.TemplateControl.SelectedItem = Nothing

        m_filterEditorManager.SetDataBinding(filterInfoArray, String.Empty)

        ' With Key as ValueMember, the cell's Value is a FilterKey, which is what the FilterInfo
        ' property and FillFilterList look up.
        m_filterEditorManager.ValueMember = "Key"
        m_filterEditorManager.DisplayFormat = "%DisplayText%"

        ' Only the display text, and the image when present, stay visible in the drop-down.
        m_filterEditorManager.TemplateControl.DropDownControl.Columns("Key").Visible = False
        m_filterEditorManager.TemplateControl.DropDownControl.Columns("Value").Visible = False

        ' TextBox viewer
        m_filterViewerManager.SetDataBinding(filterInfoArray, String.Empty)

        m_filterViewerManager.ValueMember = "Key"
        m_filterViewerManager.DisplayFormat = "%DisplayText%"

        m_filterEditorManager.TemplateControl.DropDownControl.Columns("Image").Visible = False

        ' Image settings are cleared first, so if images disappear from the list, no image area is
        ' left over from an earlier fill.
        m_filterEditorManager.ResetImageMember()
        m_filterEditorManager.ResetImageSize()
        m_filterEditorManager.ResetImageStyle()
        m_filterEditorManager.ResetImagePosition()

        m_filterViewerManager.ResetImageMember()
        m_filterViewerManager.ResetImageSize()
        m_filterViewerManager.ResetImageStyle()
        m_filterViewerManager.ResetImageArea()

        ' A 24-by-24 left image area is set up when an AnyImage exists or when any entry carries
        ' an image.
        If Not Me.AnyImage Is Nothing OrElse m_singleOccurancyList.ContainsImage Then
            m_filterEditorManager.ImageSize = New Size(24, 24)
            m_filterEditorManager.ImageStyle = Xceed.UI.ImageStyle.AutoDetect
            m_filterEditorManager.ImagePosition = Xceed.Editors.ImagePosition.Left

            m_filterViewerManager.ImageSize = New Size(24, 24)
            m_filterViewerManager.ImageStyle = Xceed.Grid.ImageStyle.AutoDetect
            m_filterViewerManager.ImageArea = Xceed.Grid.ImageArea.Left
        End If

        ' The Image member is bound, and its column is shown first at fitted width, only when the
        ' entries themselves have images.
        If m_singleOccurancyList.ContainsImage Then
            m_filterEditorManager.ImageMember = "Image"
            m_filterViewerManager.ImageMember = "Image"

            Dim imageColumn As Column = m_filterEditorManager.TemplateControl.DropDownControl.Columns("Image")

            imageColumn.Visible = True
            imageColumn.VisibleIndex = 0
            imageColumn.CellViewerManager.ImageSize = New Size(24, 24)

            imageColumn.Width = imageColumn.GetFittedWidth()
        End If

        ' An empty cell falls back to the AnyKey entry.
        If actualSelectedValue Is Nothing Then
            actualSelectedValue = FilterKey.AnyKey
        End If

        Me.Value = actualSelectedValue
    End Sub

    Friend Function GetEditorFilterInfo() As FilterInfo
        ' Call this only while the cell is being edited; otherwise comboBox is Nothing and reading
        ' SelectedValue fails. A lookup result that is not a FilterInfo gives Nothing.
        Dim comboBox As WinComboBox = CType(IIf(TypeOf Me.CellEditorControl Is WinComboBox, Me.CellEditorControl, Nothing), WinComboBox)

        Return CType(IIf(TypeOf m_singleOccurancyList(comboBox.SelectedValue) Is FilterInfo, m_singleOccurancyList(comboBox.SelectedValue), Nothing), FilterInfo)
    End Function

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Each selection change in this cell's editor control applies the filters straight away,
    ''' without waiting for the edit to end.
    ''' </summary>
    Private Sub TemplateControl_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ownerRow As FilterRow = CType(IIf(TypeOf Me.ParentRow Is FilterRow, Me.ParentRow, Nothing), FilterRow)

        If Not ownerRow Is Nothing Then
            ownerRow.ApplyFilters()
        End If
    End Sub

#End Region

#Region " Fields "

    ''' <summary>
    ''' The list is replaced by ClearFilterList; the two managers are created once per cell, in
    ''' InitializeInstance.
    ''' </summary>
    Private m_singleOccurancyList As SingleOccuranceFilterInfoList

    Private m_filterEditorManager As FilterEditor
    Private m_filterViewerManager As FilterViewer

#End Region

End Class
