' Stand-in for Xceed Grid for WinForms (Xceed Editors part), which can't be had here.
' Editor controls (text box, combo box, check box, panel) over their WinForms counterparts,
' and the grid's editor and viewer managers that put them into cells.

Namespace Xceed.Editors

    ''' <summary>A control around a TextBox (its TextBoxArea); buttons added to it sit at its right.</summary>
    <System.ComponentModel.DesignerCategory("Code")>
    Public Class WinTextBoxBase
        Inherits UserControl

        Private ReadOnly m_textBox As New Xceed.Editors.TextBoxArea()

        Public Sub New()
            m_textBox.BorderStyle = System.Windows.Forms.BorderStyle.None
            m_textBox.Dock = DockStyle.Fill
            BackColor = SystemColors.Window
            Controls.Add(m_textBox)
            Height = m_textBox.PreferredHeight + 2
            AddHandler m_textBox.TextChanged, Sub(s, e) OnTextChanged(e)
            AddHandler m_textBox.KeyDown, Sub(s, e) OnKeyDown(e)
        End Sub

        Public ReadOnly Property TextBoxArea As Xceed.Editors.TextBoxArea
            Get
                Return m_textBox
            End Get
        End Property

        <System.ComponentModel.Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return m_textBox.Text
            End Get
            Set(ByVal value As String)
                m_textBox.Text = value
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is ButtonBase Then
                e.Control.Dock = DockStyle.Right
                e.Control.Width = Math.Min(e.Control.Width, Math.Max(Height, 20))
                e.Control.SendToBack()
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            m_textBox.Focus()
        End Sub
    End Class

    ''' <summary>The text box inside the editors.</summary>
    Public Class TextBoxArea
        Inherits TextBox
    End Class

    ''' <summary>Text box; with items it offers them in a drop-down list.</summary>
    Public Class WinTextBox
        Inherits WinTextBoxBase

        Private m_grid As Xceed.Grid.GridControl
        Private m_selectedItem As Object
        Private m_dropDownSize As New Size(150, 150)

        Public Event QueryImage As EventHandler(Of QueryImageEventArgs)
        Public Event SelectedValueChanged As EventHandler

        Public Sub New()
            Me.New(EnhancedBorderStyle.Default)
        End Sub

        Public Sub New(ByVal borderStyle As EnhancedBorderStyle)
            Me.BorderStyle = If(borderStyle = EnhancedBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
        End Sub

        Public Property DropDownSize As Size
            Get
                Return m_dropDownSize
            End Get
            Set(ByVal value As Size)
                m_dropDownSize = value
            End Set
        End Property

        ''' <summary>The grid shown in the drop-down (its columns describe the items).</summary>
        Public ReadOnly Property DropDownControl As Xceed.Grid.GridControl
            Get
                ' The grid is only built here and given four columns. OpenDropDown never shows it
                ' and lists the item texts in a plain ListBox instead. In Xceed's WinComboBox, the
                ' drop-down is this grid control.
                If m_grid Is Nothing Then
                    m_grid = New Xceed.Grid.GridControl()
                    For Each n As String In New String() {"Key", "Value", "Image", "DisplayText"}
                        m_grid.Columns.Add(New Xceed.Grid.Column(n))
                    Next
                End If
                Return m_grid
            End Get
        End Property

        Public Property SelectedItem As Object
            Get
                Return m_selectedItem
            End Get
            Set(ByVal value As Object)
                SetSelected(value, True)
            End Set
        End Property

        Friend Overridable Sub SetSelected(ByVal value As Object, ByVal updateText As Boolean)
            If Object.Equals(m_selectedItem, value) Then Return
            m_selectedItem = value
            If updateText Then TextBoxArea.Text = If(value Is Nothing, "", ItemText(value))
            OnSelectedChanged()
        End Sub

        Friend Overridable Sub OnSelectedChanged()
            RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
            Dim q As New QueryImageEventArgs()
            RaiseEvent QueryImage(Me, q)
        End Sub

        Friend Shared Function ItemText(ByVal item As Object) As String
            Dim it As WinComboBox_Items_Item = TryCast(item, WinComboBox_Items_Item)
            If it IsNot Nothing Then Return it.ToString()
            Return Convert.ToString(item)
        End Function
    End Class

    ''' <summary>Combo box: a text box with a drop-down list of items.</summary>
    Public Class WinComboBox
        Inherits WinTextBox

        Private ReadOnly m_items As New WinComboBox_Items()
        Private ReadOnly m_button As New DropButton()

        Private Class DropButton
            Inherits Button
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
            End Sub
        End Class
        Private m_list As ListBox

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            m_button.Text = ChrW(&H25BC)
            m_button.FlatStyle = FlatStyle.Flat
            m_button.FlatAppearance.BorderSize = 0
            m_button.Font = New Font(FontFamily.GenericSansSerif, 6)
            m_button.TabStop = False
            Controls.Add(m_button)
            AddHandler m_button.Click, Sub(s, e) OpenDropDown()
            AddHandler TextBoxArea.KeyDown, AddressOf Text_KeyDown
            AddHandler TextBoxArea.KeyPress, AddressOf Text_KeyPress
            AddHandler TextBoxArea.TextChanged, AddressOf Text_Changed
        End Sub

        Public Property AllowFreeText As Boolean = True
        Public Property SearchMode As SearchMode = SearchMode.StartsWith

        Public ReadOnly Property Items As WinComboBox_Items
            Get
                Return m_items
            End Get
        End Property

        Public ReadOnly Property SelectedValue As Object
            Get
                Dim it As WinComboBox_Items_Item = TryCast(SelectedItem, WinComboBox_Items_Item)
                If it IsNot Nothing Then Return it.Values(0)
                Return SelectedItem
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return m_items.IndexOfItem(SelectedItem)
            End Get
            Set(ByVal value As Integer)
                SelectedItem = If(value >= 0 AndAlso value < m_items.Count, m_items(value), Nothing)
            End Set
        End Property

        Friend Overrides Sub OnSelectedChanged()
            MyBase.OnSelectedChanged()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property DroppedDown As Boolean
            Get
                Return m_list IsNot Nothing AndAlso m_list.Visible
            End Get
        End Property

        ''' <summary>A list that never takes the focus, so the text box keeps it while the list is open.</summary>
        Private Class DropList
            Inherits ListBox
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
                IntegralHeight = False
            End Sub
        End Class

        ''' <summary>Shows the items in a list under the box, on the form the box sits on.</summary>
        Public Sub OpenDropDown()
            If DroppedDown Then Return
            Dim host As Control = If(CType(FindForm(), Control), Parent)
            If host Is Nothing Then Return
            Dim l As New DropList()
            l.Size = New Size(Math.Max(DropDownSize.Width, Width), DropDownSize.Height)
            For i As Integer = 0 To m_items.Count - 1
                l.Items.Add(m_items(i).ToString())
            Next
            Dim si As Integer = SelectedIndex
            If si >= 0 AndAlso si < l.Items.Count Then l.SelectedIndex = si
            AddHandler l.MouseClick, Sub(s, e) PickFromList()
            Dim p As Point = host.PointToClient(PointToScreen(New Point(0, Height)))
            If p.Y + l.Height > host.ClientSize.Height Then p.Y = Math.Max(0, p.Y - Height - l.Height)
            l.Location = p
            host.Controls.Add(l)
            l.BringToFront()
            m_list = l
            TextBoxArea.Focus()
        End Sub

        Private Sub CloseDropDown()
            If m_list Is Nothing Then Return
            Dim l As ListBox = m_list
            m_list = Nothing
            If l.Parent IsNot Nothing Then l.Parent.Controls.Remove(l)
            l.Dispose()
        End Sub

        Private Sub PickFromList()
            If m_list Is Nothing Then Return
            Dim i As Integer = m_list.SelectedIndex
            CloseDropDown()
            If i >= 0 Then SelectedItem = m_items(i)
            TextBoxArea.Focus()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If DroppedDown Then
                Select Case keyData
                    Case Keys.Enter
                        PickFromList()
                        Return True
                    Case Keys.Escape
                        CloseDropDown()
                        Return True
                    Case Keys.Up, Keys.Down
                        Dim i As Integer = m_list.SelectedIndex + If(keyData = Keys.Down, 1, -1)
                        If i >= 0 AndAlso i < m_list.Items.Count Then m_list.SelectedIndex = i
                        Return True
                End Select
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If m_list IsNot Nothing AndAlso Not m_list.Bounds.Contains(m_list.Parent.PointToClient(Control.MousePosition)) Then CloseDropDown()
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            If Not Visible Then CloseDropDown()
            MyBase.OnVisibleChanged(e)
        End Sub

        Private Sub Text_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Down AndAlso e.Alt Then
                OpenDropDown()
                e.Handled = True
            ElseIf e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up Then
                If m_items.Count = 0 Then Return
                Dim i As Integer = SelectedIndex + If(e.KeyCode = Keys.Down, 1, -1)
                SelectedIndex = Math.Max(0, Math.Min(m_items.Count - 1, i))
                e.Handled = True
            End If
        End Sub

        Private Sub Text_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If AllowFreeText OrElse Char.IsControl(e.KeyChar) Then Return
            ' Without free text, typing picks the first item that starts with what was typed.
            Dim tb As TextBox = TextBoxArea
            Dim typed As String = tb.Text.Substring(0, tb.SelectionStart) & e.KeyChar
            For i As Integer = 0 To m_items.Count - 1
                Dim t As String = m_items(i).ToString()
                If t.StartsWith(typed, StringComparison.CurrentCultureIgnoreCase) Then
                    SelectedItem = m_items(i)
                    tb.SelectionStart = typed.Length
                    tb.SelectionLength = Math.Max(0, t.Length - typed.Length)
                    Exit For
                End If
            Next
            e.Handled = True
        End Sub

        Private Sub Text_Changed(ByVal sender As Object, ByVal e As EventArgs)
            ' Text typed by the user that matches an item selects it.
            Dim t As String = TextBoxArea.Text
            If SelectedItem IsNot Nothing AndAlso ItemText(SelectedItem) = t Then Return
            For i As Integer = 0 To m_items.Count - 1
                If m_items(i).ToString() = t Then
                    SetSelected(m_items(i), False)
                    Return
                End If
            Next
            If SelectedItem IsNot Nothing AndAlso AllowFreeText Then SetSelected(Nothing, False)
        End Sub
    End Class

    ''' <summary>Items of a combo box; an item is one value or an array of values (columns).</summary>
    Public Class WinComboBox_Items
        Private ReadOnly m_list As New List(Of WinComboBox_Items_Item)

        Public Sub Add(ByVal item As Object)
            m_list.Add(New WinComboBox_Items_Item(item))
        End Sub

        Friend Sub AddWithText(ByVal value As Object, ByVal text As String)
            m_list.Add(New WinComboBox_Items_Item(New Object() {value}) With {.m_display = text})
        End Sub

        Public Sub Clear()
            m_list.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As WinComboBox_Items_Item
            Get
                Return m_list(index)
            End Get
        End Property

        Friend Function IndexOfItem(ByVal item As Object) As Integer
            Dim it As WinComboBox_Items_Item = TryCast(item, WinComboBox_Items_Item)
            If it IsNot Nothing Then Return m_list.IndexOf(it)
            For i As Integer = 0 To m_list.Count - 1
                If Object.Equals(m_list(i).Values(0), item) Then Return i
            Next
            Return -1
        End Function

        Friend Function FindByValue(ByVal value As Object) As WinComboBox_Items_Item
            Dim s As String = Convert.ToString(value)
            For Each it In m_list
                If Object.Equals(it.Values(0), value) OrElse it.ToString() = s Then Return it
            Next
            Return Nothing
        End Function
    End Class

    Public Class WinComboBox_Items_Item
        Private ReadOnly m_values As Object()
        Friend m_display As String

        Friend Sub New(ByVal item As Object)
            If TypeOf item Is Object() Then m_values = DirectCast(item, Object()) Else m_values = New Object() {item}
        End Sub

        Default Public ReadOnly Property Values(ByVal index As Integer) As Object
            Get
                Return m_values(index)
            End Get
        End Property

        Public Overrides Function ToString() As String
            If m_display IsNot Nothing Then Return m_display
            Return Convert.ToString(If(m_values.Length > 0, m_values(0), ""))
        End Function
    End Class

    Public Class WinCheckBox
        Inherits CheckBox

        ''' <summary>A key the grid passes on to the box as its editor starts (Space presses it; it ticks as the key comes up).</summary>
        Friend Sub PressKey(ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub
    End Class

    Public Class WinPanel
        Inherits Panel
    End Class

End Namespace

Namespace Xceed.Grid.Editors

    Public Class CellEditorEventArgs
        Inherits System.EventArgs

        Private ReadOnly m_control As Control
        Private ReadOnly m_cell As Xceed.Grid.Cell

        Public Sub New(ByVal control As Control, ByVal cell As Xceed.Grid.Cell)
            m_control = control
            m_cell = cell
        End Sub

        Public ReadOnly Property Control As Object
            Get
                Return m_control
            End Get
        End Property

        Public ReadOnly Property Cell As Xceed.Grid.Cell
            Get
                Return m_cell
            End Get
        End Property
    End Class

    Public Delegate Sub CellEditorEventHandler(ByVal sender As Object, ByVal e As CellEditorEventArgs)

    ''' <summary>Puts an editor control into a cell and moves the value between them.</summary>
    Public Class CellEditorManager

        Friend m_template As Control

        Public Event ActivatingControl As CellEditorEventHandler
        Public Event DeactivatingControl As CellEditorEventHandler

        Protected Friend Sub New(ByVal template As Control)
            m_template = template
        End Sub

        Public ReadOnly Property TemplateControl As Object
            Get
                Return m_template
            End Get
        End Property

        Friend Overridable Function EditorControl() As Control
            Return m_template
        End Function

        Friend Sub RaiseActivating(ByVal ctl As Control, ByVal cell As Xceed.Grid.Cell)
            RaiseEvent ActivatingControl(Me, New CellEditorEventArgs(ctl, cell))
        End Sub

        Friend Sub RaiseDeactivating(ByVal ctl As Control, ByVal cell As Xceed.Grid.Cell)
            RaiseEvent DeactivatingControl(Me, New CellEditorEventArgs(ctl, cell))
        End Sub

        Friend Sub LoadValue(ByVal ctl As Control, ByVal value As Object)
            If TypeOf ctl Is CheckBox Then
                ' A cell of text (an option grid's "True"/"False") is ticked by its text.
                DirectCast(ctl, CheckBox).Checked = (TypeOf value Is Boolean AndAlso CBool(value)) OrElse String.Equals(TryCast(value, String), "True", StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf ctl Is Xceed.Editors.WinComboBox Then
                Dim cb As Xceed.Editors.WinComboBox = DirectCast(ctl, Xceed.Editors.WinComboBox)
                Dim it As Object = cb.Items.FindByValue(value)
                If it IsNot Nothing Then
                    cb.SetSelected(it, True)
                Else
                    cb.SetSelected(Nothing, False)
                    cb.TextBoxArea.Text = If(value Is Nothing OrElse value Is DBNull.Value, "", Convert.ToString(value))
                End If
            ElseIf TypeOf ctl Is Xceed.Editors.WinTextBoxBase Then
                DirectCast(ctl, Xceed.Editors.WinTextBoxBase).TextBoxArea.Text = If(value Is Nothing OrElse value Is DBNull.Value, "", Convert.ToString(value))
            Else
                ctl.Text = If(value Is Nothing OrElse value Is DBNull.Value, "", Convert.ToString(value))
            End If
        End Sub

        ''' <summary>Whether text that is none of the combo's items can become the cell's value.</summary>
        Friend Overridable Function TakesFreeText() As Boolean
            Return True
        End Function

        Friend Function ReadValue(ByVal ctl As Control, ByVal oldValue As Object) As Object
            If TypeOf ctl Is CheckBox Then Return DirectCast(ctl, CheckBox).Checked
            Dim text As String
            If TypeOf ctl Is Xceed.Editors.WinComboBox Then
                Dim cb As Xceed.Editors.WinComboBox = DirectCast(ctl, Xceed.Editors.WinComboBox)
                If cb.SelectedItem IsNot Nothing Then Return cb.SelectedValue
                If Not cb.AllowFreeText OrElse Not TakesFreeText() Then Return oldValue
                text = cb.TextBoxArea.Text
            ElseIf TypeOf ctl Is Xceed.Editors.WinTextBoxBase Then
                text = DirectCast(ctl, Xceed.Editors.WinTextBoxBase).TextBoxArea.Text
            Else
                text = ctl.Text
            End If
            If text = "" AndAlso (oldValue Is Nothing OrElse oldValue Is DBNull.Value) Then Return oldValue
            Return text
        End Function
    End Class

    ''' <summary>Edits cells with a combo box (and is the base of the text and check box editors).</summary>
    Public Class ComboBoxEditor
        Inherits CellEditorManager

        Private m_created As Control

        Public Sub New()
            Me.New(New Xceed.Editors.WinComboBox())
        End Sub

        Public Sub New(ByVal template As Xceed.Editors.WinComboBox)
            MyBase.New(template)
        End Sub

        Protected Friend Sub New(ByVal template As Control)
            MyBase.New(template)
        End Sub

        Public Shadows ReadOnly Property TemplateControl As Xceed.Editors.WinComboBox
            Get
                Return TryCast(m_template, Xceed.Editors.WinComboBox)
            End Get
        End Property

        Public ReadOnly Property Items As Xceed.Editors.WinComboBox_Items
            Get
                Dim cb As Xceed.Editors.WinComboBox = TemplateControl
                If cb Is Nothing Then Return New Xceed.Editors.WinComboBox_Items()
                Return cb.Items
            End Get
        End Property

        Protected Overridable Function CreateControl() As Control
            Return m_template
        End Function

        Protected Overridable ReadOnly Property CreateControlMode As Xceed.Grid.CreateControlMode
            Get
                Return Xceed.Grid.CreateControlMode.Shared
            End Get
        End Property

        Friend Overrides Function EditorControl() As Control
            If m_created Is Nothing OrElse m_created.IsDisposed Then m_created = If(CreateControl(), m_template)
            Return m_created
        End Function

        ' Items bound to a list of objects: the value is the ValueMember property, the text is
        ' DisplayFormat with %Property% replaced (or the object's text).
        Private ReadOnly m_binding As New DataBinding()

        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            ' The dataMember argument is ignored, and the source itself is enumerated as the list
            ' of items. Xceed uses dataMember to pick the list within the source, such as one
            ' table of a DataSet.
            m_binding.Source = dataSource
            Refill()
        End Sub

        ''' <summary>Bound to a list, the cell takes only the value of one of its items.</summary>
        Friend Overrides Function TakesFreeText() As Boolean
            Return m_binding.Source Is Nothing
        End Function

        Public Property ValueMember As String
            Get
                Return m_binding.ValueMember
            End Get
            Set(ByVal value As String)
                m_binding.ValueMember = value
                Refill()
            End Set
        End Property

        Public Property DisplayFormat As String
            Get
                Return m_binding.DisplayFormat
            End Get
            Set(ByVal value As String)
                m_binding.DisplayFormat = value
                Refill()
            End Set
        End Property

        Public Property ImageMember As String = ""
        Public Property ImageSize As Size
        Public Property ImageStyle As Xceed.UI.ImageStyle
        Public Property ImagePosition As Xceed.Editors.ImagePosition

        Public Sub ResetImageMember()
            ImageMember = ""
        End Sub
        Public Sub ResetImageSize()
            ImageSize = Size.Empty
        End Sub
        Public Sub ResetImageStyle()
            ImageStyle = Xceed.UI.ImageStyle.AutoDetect
        End Sub
        Public Sub ResetImagePosition()
            ImagePosition = Xceed.Editors.ImagePosition.Left
        End Sub

        Private Sub Refill()
            Dim cb As Xceed.Editors.WinComboBox = TemplateControl
            If cb Is Nothing OrElse m_binding.Source Is Nothing Then Return
            cb.Items.Clear()
            For Each o As Object In m_binding.Rows()
                cb.Items.AddWithText(m_binding.ValueOf(o), m_binding.TextOf(o))
            Next
        End Sub
    End Class

    ''' <summary>A list of objects with a value member and a display format.</summary>
    Friend Class DataBinding
        Friend Source As Object
        Friend ValueMember As String = ""
        Friend DisplayFormat As String = ""

        Friend Function Rows() As IEnumerable(Of Object)
            Dim en As IEnumerable = TryCast(Source, IEnumerable)
            If en Is Nothing OrElse TypeOf Source Is String Then Return New Object() {}
            Return en.Cast(Of Object)().ToList()
        End Function

        Private Shared Function Prop(ByVal o As Object, ByVal name As String) As Object
            If o Is Nothing OrElse String.IsNullOrEmpty(name) Then Return o
            Dim pi = o.GetType().GetProperty(name)
            If pi IsNot Nothing Then Return pi.GetValue(o, Nothing)
            Dim fi = o.GetType().GetField(name)
            If fi IsNot Nothing Then Return fi.GetValue(o)
            Return Nothing
        End Function

        Friend Function ValueOf(ByVal o As Object) As Object
            Return Prop(o, ValueMember)
        End Function

        Friend Function TextOf(ByVal o As Object) As String
            If String.IsNullOrEmpty(DisplayFormat) Then Return Convert.ToString(o)
            Return System.Text.RegularExpressions.Regex.Replace(DisplayFormat, "%(\w+)%", Function(m) Convert.ToString(Prop(o, m.Groups(1).Value)))
        End Function
    End Class

    Public Class TextEditor
        Inherits ComboBoxEditor

        Public Sub New()
            Me.New(New Xceed.Editors.WinTextBox(Xceed.Editors.EnhancedBorderStyle.None))
        End Sub

        Public Sub New(ByVal template As Xceed.Editors.WinTextBox)
            MyBase.New(DirectCast(template, Control))
        End Sub

        Public Shadows ReadOnly Property TemplateControl As Xceed.Editors.WinTextBox
            Get
                Return TryCast(m_template, Xceed.Editors.WinTextBox)
            End Get
        End Property
    End Class

    Public Class CheckBoxEditor
        Inherits ComboBoxEditor

        ''' <summary>Its own box shows its tick in the middle of the cell, as the grid draws a check box cell.</summary>
        Public Sub New()
            Me.New(New Xceed.Editors.WinCheckBox() With {.CheckAlign = ContentAlignment.MiddleCenter, .BackColor = SystemColors.Window})
        End Sub

        Public Sub New(ByVal template As Xceed.Editors.WinCheckBox)
            MyBase.New(DirectCast(template, Control))
        End Sub

        Public Shadows ReadOnly Property TemplateControl As Xceed.Editors.WinCheckBox
            Get
                Return TryCast(m_template, Xceed.Editors.WinCheckBox)
            End Get
        End Property
    End Class

End Namespace

Namespace Xceed.Grid.Viewers

    Public Class CellImageFormatInfo
    End Class

    ''' <summary>Gives the image that a cell shows for a value (none by default).</summary>
    Public Class CellViewerManager
        Protected Friend m_template As Control

        Public Sub New()
        End Sub

        Public Property ImageSize As Size

        Public Function GetImage(ByVal value As Object) As Image
            Return GetImageCore(value, New CellImageFormatInfo(), Nothing)
        End Function

        Protected Overridable Function GetImageCore(ByVal value As Object, ByVal formatInfo As CellImageFormatInfo, ByVal gridElement As Xceed.Grid.GridElement) As Image
            Return TryCast(value, Image)
        End Function
    End Class

    Public Class CheckBoxViewer
        Inherits CellViewerManager
        Public Sub New()
            Me.New(New Xceed.Editors.WinCheckBox())
        End Sub
        Public Sub New(ByVal template As Xceed.Editors.WinCheckBox)
            m_template = template
        End Sub
    End Class

    ''' <summary>Shows a value as the text (and image) of the bound item whose value it is.</summary>
    Public Class ComboBoxViewer
        Inherits CellViewerManager

        Private ReadOnly m_binding As New Xceed.Grid.Editors.DataBinding()

        Public Sub New()
        End Sub

        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            ' As in the editor, dataMember is ignored and the whole source is enumerated, whereas
            ' Xceed uses it to pick the list within the source.
            m_binding.Source = dataSource
        End Sub

        Public Property ValueMember As String
            Get
                Return m_binding.ValueMember
            End Get
            Set(ByVal value As String)
                m_binding.ValueMember = value
            End Set
        End Property

        Public Property DisplayFormat As String
            Get
                Return m_binding.DisplayFormat
            End Get
            Set(ByVal value As String)
                m_binding.DisplayFormat = value
            End Set
        End Property

        Public Property ImageMember As String = ""
        Public Property ImageStyle As Xceed.Grid.ImageStyle
        Public Property ImageArea As Xceed.Grid.ImageArea

        Public Sub ResetImageArea()
            ImageArea = Xceed.Grid.ImageArea.Left
        End Sub
        Public Sub ResetImageMember()
            ImageMember = ""
        End Sub
        Public Sub ResetImageSize()
            ImageSize = Size.Empty
        End Sub
        Public Sub ResetImageStyle()
            ImageStyle = Xceed.Grid.ImageStyle.AutoDetect
        End Sub

        Protected Overrides Function GetImageCore(ByVal value As Object, ByVal formatInfo As CellImageFormatInfo, ByVal gridElement As Xceed.Grid.GridElement) As Image
            If String.IsNullOrEmpty(ImageMember) Then Return Nothing
            For Each o As Object In m_binding.Rows()
                If Object.Equals(m_binding.ValueOf(o), value) Then
                    Dim pi = o.GetType().GetProperty(ImageMember)
                    If pi IsNot Nothing Then Return TryCast(pi.GetValue(o, Nothing), Image)
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class TextViewer
        Inherits CellViewerManager
        Public Sub New()
            Me.New(New Xceed.Editors.WinTextBox())
        End Sub
        Public Sub New(ByVal template As Xceed.Editors.WinTextBox)
            m_template = template
        End Sub
    End Class

End Namespace
